''' <summary>
''' An item of the project and series combos: the name it shows and the number it stands for
''' (a project's number, the first part of every part number; a series' start).
''' </summary>
Public Class ComboNumbering

    Public Property Name As String
    Public Property Number As String

    Public Sub New(ByVal strName As String, ByVal strNumber As String)
        Name = strName
        Number = strNumber
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function

End Class
