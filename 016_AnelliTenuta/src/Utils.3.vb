Imports IronCADCOMInterop

''' <summary>The helpers the holder rings call that the linked UTILS (003's and 014's) does not hold.</summary>
Partial Module UTILS

    Public Function GetNormeFolder() As String
        Dim folder As String = ""
        Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not (rKey Is Nothing) Then folder = rKey.GetValue("NormeDir")
        If (folder = "") Then folder = GetAppFolder()
        Return folder
    End Function

    Public Function GetLibraryDataFolder(ByVal iIDNorma As Integer) As String
        Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\ANTenuta\\")
        If Not (rKey Is Nothing) Then Return GetNormeFolder() & rKey.GetValue("Norme Dir#" & iIDNorma)
        Return GetNormeFolder() & "\Norme\UNI\"
    End Function

    Public Function GetLibraryCompFolder(Optional ByVal iIDFamily As Integer = 0) As String
        Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\ANTenuta\\")
        If Not (rKey Is Nothing) Then Return rKey.GetValue("Data#" & iIDFamily)
        Return "AnelliTenuta\"
    End Function

    Public Function GetLibraryINIFile(Optional ByVal iIDFamily As Integer = 0) As String
        Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\ANTenuta\\")
        If Not (rKey Is Nothing) Then Return rKey.GetValue("File INI#" & iIDFamily)
        Return "AnelliTenuta.ini"
    End Function

    Public Function IsICMechanical() As Boolean
        Try
            Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not (rKey Is Nothing) Then Return CStr(rKey.GetValue("NameVersion")).EndsWith("ICM")
        Catch ex As Exception
        End Try
        Return False
    End Function

    ' A holder ring carries "ANTenuta" in text slot 1 of its equation component, with 0 in numeric slot 0.
    Public Function isAnIronPROHolderRing(ByVal objShape As Object) As Boolean
        If objShape.Components(EyeShapeComponentTypes.eEquationComponent).Count = 0 Then Return False
        Dim objequation As Object = objShape.Components(EyeShapeComponentTypes.eEquationComponent).Item(1)
        Return objequation.Variable(EyeVariableComponentVariables.eTextVariable, 1).Value = "ANTenuta" And _
            objequation.Variable(EyeVariableComponentVariables.eNumericVariable, 0).Value = 0
    End Function

    Public Sub SetSurfaceNormal(ByVal objShape As Object)
        If Not objShape Is Nothing Then
            Dim objSurfaces As Object = objShape.Components(EyeShapeComponentTypes.eSurfaces)
            Dim objNewSurface As Object
            If objSurfaces.Count = 0 Then
                objNewSurface = objSurfaces.Add
            Else : objNewSurface = objSurfaces.Item(1)
            End If
            Dim objCompo As Object = objNewSurface.SurfaceFinish
            objCompo.SurfaceColor = 0
            objCompo.Transparency = 0
            objShape.Update()
        End If
    End Sub

    Public Sub SetTriBallPosition(ByVal shape As Object, ByVal x As Double, ByVal Y As Double, ByVal z As Double)
        Dim objTRiBall As Object
        If shape.Components(EyeShapeComponentTypes.eTriBall).Count > 0 Then
            objTRiBall = shape.Components(EyeShapeComponentTypes.eTriBall).Item(1)
        Else
            objTRiBall = shape.Components(EyeShapeComponentTypes.eTriBall).Add
        End If
        objTRiBall.Variable(EyeTriBallComponentVariables.eXTranslation).value = x
        objTRiBall.Variable(EyeTriBallComponentVariables.eYTranslation).value = Y
        objTRiBall.Variable(EyeTriBallComponentVariables.eZTranslation).value = z
    End Sub

    ' The "#Title=Value" fields of the table row, kept "|"-joined in value slot 125 of the custom data.
    Public Sub SetCustomDataFileData(ByVal objShape As Object, ByVal strData() As String)
        Dim objCustomData As Object
        If (objShape.Components(EyeShapeComponentTypes.eExternalVariables).Count = 0) Then
            objCustomData = objShape.Components(EyeShapeComponentTypes.eExternalVariables).add
        Else
            objCustomData = objShape.Components(EyeShapeComponentTypes.eExternalVariables).item(1)
        End If
        Dim strCustomData As String = ""
        If Not strData Is Nothing Then
            For i As Integer = 0 To strData.Length - 1
                strCustomData = strCustomData & strData(i) & "|"
            Next
        End If
        objCustomData.Variable(EyeVariableComponentVariables.eVariableValue, 125).Value = strCustomData
    End Sub

    Public Function GetCustomDataFileData(ByVal objShape As Object) As String()
        If (objShape.Components(EyeShapeComponentTypes.eExternalVariables).Count > 0) Then
            Dim strCustomData As String = objShape.Components(EyeShapeComponentTypes.eExternalVariables).item(1).Variable(EyeVariableComponentVariables.eVariableValue, 125).Value
            If (strCustomData <> "") Then Return strCustomData.Split("|")
        End If
        Return Nothing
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
