''' <summary>A custom property of a shape: its title and value.</summary>
Public Structure tCustomData
    Public strTitle As String
    Public strValue As String
End Structure
