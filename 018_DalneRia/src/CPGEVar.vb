''' <summary>
''' Integer codes for camera commands and view navigation commands.
''' </summary>
Public Enum commandType As Integer
	Cmd_None = 0
	Cmd_PlaceCamera = 6
	Cmd_ActivateCamera = 8
End Enum

''' <summary>
''' View codes run consecutively from 0 to 4.
''' </summary>
Public Enum commandView As Integer
	Cmd_None = 0
	Cmd_ZoomIn = 1
	Cmd_ZoomOut = 2
	Cmd_Fit = 3
	Cmd_Pan = 4
End Enum
