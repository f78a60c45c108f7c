''' <summary>
''' A standard of Grooves.ini (line id|standard|datafile|label|form): the combo shows its name,
''' the readers take the table file from FileData.
''' </summary>
Public Class NormativeData
    Public Name As String
    Public FileData As String
    Public Label As String
    Public Form As Integer

    Public Sub New(ByVal strName As String, ByVal strFileData As String, ByVal strLabel As String, ByVal iForm As Integer)
        Name = strName
        FileData = strFileData
        Label = strLabel
        Form = iForm
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class

''' <summary>
''' A groove type of one standard: ID of its Grooves.ini line, label, form f (1 E, 2 F, 3 G, 4 H,
''' 5 A/B) and its table file.
''' </summary>
Public Class FormType
    Public ID As Integer
    Public Name As String
    Public f As Integer
    Public FileData As String

    Public Sub New(ByVal iID As Integer, ByVal strName As String, ByVal iForm As Integer, ByVal strFileData As String)
        ID = iID
        Name = strName
        f = iForm
        FileData = strFileData
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class

''' <summary>A profile point of a collar (declared by the form builders).</summary>
Public Structure Collar_Data
    Public X As Double
    Public Y As Double
End Structure

Namespace Global.IPRODeclares
End Namespace
