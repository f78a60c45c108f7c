Imports IronCADCOMInterop

''' <summary>The helpers the holder rings call that the linked UTILS (017's, 003's and 014's) does not hold.</summary>
Partial Module UTILS

    ' The registry key of the library helpers (Utils.Library.vb, 017's), and the folder and INI they fall back on without it.
    Friend Const PartKey As String = "ANTenuta"
    Friend Const PartFolder As String = "AnelliTenuta"

    ' A holder ring carries "ANTenuta" in text slot 1 of its equation component, with 0 in numeric slot 0.
    Public Function isAnIronPROHolderRing(ByVal objShape As Object) As Boolean
        If objShape.Components(EyeShapeComponentTypes.eEquationComponent).Count = 0 Then Return False
        Dim objequation As Object = objShape.Components(EyeShapeComponentTypes.eEquationComponent).Item(1)
        Return objequation.Variable(EyeVariableComponentVariables.eTextVariable, 1).Value = "ANTenuta" And _
            objequation.Variable(EyeVariableComponentVariables.eNumericVariable, 0).Value = 0
    End Function

End Module

' 1 keeps the ring between Z 0 and its thickness; Forward (0) puts it below the placement.
Public Enum eDirectionType
    Forward = 0
    Backward = 1
End Enum

' The items of the dialog's part number combo, in their order.
Public Enum eModePartNumber
    Automatic = 0
    Custom = 1
    OnlyPartNumber = 2
    OnlyDescription = 3
End Enum

' The items of the dialog's part name combo: part number, description (PARTNUMBER names the part after the BOM description), keep the name.
Public Enum ModeNamePart
    PARTNAME = 0
    PARTNUMBER = 1
    DONTUSEPARTNAME = 2
End Enum

' The ring sections, as the dialog's ring buttons tag them (1 to 3).
Public Enum eHolderRingsType
    A1 = 1
    A2 = 2
    A3 = 3
End Enum
