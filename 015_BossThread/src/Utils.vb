' Shared helper routines with no module-level state. One group reads settings under a fixed
' per-user or machine registry key, each call opening and closing its own keys, to set the
' thread's UI culture, detect a product variant and resolve folders with hard-coded fallbacks. The
' folder lookups chain, GetLibraryDBFolder calling GetNormeFolder, which falls back to
' GetAppFolder. Another group works on late-bound COM shape objects: it reads or writes position,
' anchor, rotation, sizebox and parameter values through the first component of each type, and
' selects a shape by building its parent path.
Imports Microsoft.Win32

Module Utils

    Public Sub setActiveLanguage()
        ' Starts empty so that a missing key or value leaves the culture untouched.
        Dim lang As String = ""

        Try
            Dim rk As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If (Not (rk Is Nothing)) Then
                ' A missing value comes back as Nothing, which VB compares equal to "", so the
                ' test below skips it.
                lang = rk.GetValue("Language")
                rk.Close()
            End If

            If ((lang <> "")) Then
                ' Only the calling thread's UI culture changes; an unknown culture name throws,
                ' the empty Catch swallows it and the culture stays as it was.
                Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(lang)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Function IsICMechanical() As Boolean

        Dim bIsMechanical As Boolean = False
        Try
            Dim rk As RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If (Not (rk Is Nothing)) Then
                ' If the value is missing, EndsWith throws on Nothing and the Catch turns that
                ' into a False result.
                Dim strNameVersion As String = rk.GetValue("NameVersion")
                rk.Close()
                If (strNameVersion.EndsWith("ICM")) Then
                    bIsMechanical = True
                End If
            End If
        Catch ex As Exception
        End Try

        Return bIsMechanical
    End Function

    Public Sub SetShapeAnchorRotation(ByVal shape As Object, ByVal RotX As Double, ByVal RotY As Double, ByVal RotZ As Double, ByVal RotAngle As Double)
        Dim comp As Object
        ' COM component collections are 1-based, so Item(1) is the first anchor component; a shape
        ' without one makes this call fail, and the error reaches the caller.
        comp = shape.Components(IRONCADCOMInterop.EyeShapeComponentTypes.eyePositionAnchorComponent).Item(1)
        comp.Variable(IRONCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeAnchorRotX).Value = RotX
        comp.Variable(IRONCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeAnchorRotY).Value = RotY
        comp.Variable(IRONCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeAnchorRotZ).Value = RotZ
        comp.Variable(IRONCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeAnchorRotA).Value = RotAngle
    End Sub

    Public Sub SetShapePosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)
        Dim comp As Object
        ' Writes the shape's own position component, unlike SetShapeAnchorPosition, which writes
        ' the anchor component.
        comp = shape.Components(IRONCADCOMInterop.EyeShapeComponentTypes.eyeShapePositionComponent).Item(1)
        comp.Variable(IRONCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeShapePosX).Value = X
        comp.Variable(IRONCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeShapePosY).Value = y
        comp.Variable(IRONCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeShapePosZ).Value = z
    End Sub

    Public Sub SetShapeAnchorPosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)
        Dim comp As Object
        comp = shape.Components(IRONCADCOMInterop.EyeShapeComponentTypes.eyePositionAnchorComponent).Item(1)
        comp.Variable(IRONCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeAnchorPosX).Value = X
        comp.Variable(IRONCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeAnchorPosY).Value = y
        comp.Variable(IRONCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeAnchorPosZ).Value = z
    End Sub

    Public Sub SetShapeRotation(ByVal shape As Object, ByVal RotX As Double, ByVal RotY As Double, ByVal RotZ As Double, ByVal RotAngle As Double)

        Dim comp As Object
        ' Same position component as SetShapePosition; rotation is stored as three components plus
        ' an angle.
        comp = shape.Components(IRONCADCOMInterop.EyeShapeComponentTypes.eyeShapePositionComponent).Item(1)
        comp.Variable(IRONCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeShapeRotX).Value = RotX
        comp.Variable(IRONCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeShapeRotY).Value = RotY
        comp.Variable(IRONCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeShapeRotZ).Value = RotZ
        comp.Variable(IRONCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeShapeRotA).Value = RotAngle

    End Sub

    Public Sub GetShapePosition(ByVal shape As Object, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)

        Dim comp As Object
        comp = shape.Components(IRONCADCOMInterop.EyeShapeComponentTypes.eyeShapePositionComponent).Item(1)
        ' Late-bound Value results are converted to Double on assignment to the ByRef outputs.
        X = comp.Variable(IRONCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeShapePosX).Value
        Y = comp.Variable(IRONCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeShapePosY).Value
        Z = comp.Variable(IRONCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeShapePosZ).Value

    End Sub

    Public Sub GetShapeRotation(ByVal shape As Object, ByRef RotX As Double, ByRef RotY As Double, ByRef RotZ As Double, ByRef RotAngle As Double)
        Dim comp As Object
        comp = shape.Components(IRONCADCOMInterop.EyeShapeComponentTypes.eyeShapePositionComponent).Item(1)
        RotX = comp.Variable(IRONCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeShapeRotX).Value
        RotY = comp.Variable(IRONCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeShapeRotY).Value
        RotZ = comp.Variable(IRONCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeShapeRotZ).Value
        RotAngle = comp.Variable(IRONCADCOMInterop.EyePositionAndAnchorComponentVariables.eyeShapeRotA).Value
    End Sub

    Public Sub InitializeSizebox(ByVal shape As Object, ByVal lung As Double, ByVal Width As Double, ByVal alt As Double)

        Dim comp As Object
        ' The three sizes are set first, then fixed flag values are written to the same sizebox
        ' component.
        comp = shape.Components(IRONCADCOMInterop.EyeShapeComponentTypes.eyeSizeboxComponent).Item(1)
        comp.Variable(IRONCADCOMInterop.EyeSizeboxComponentVariables.eyeSizeboxSizeX).Value = lung
        comp.Variable(IRONCADCOMInterop.EyeSizeboxComponentVariables.eyeSizeboxSizeY).Value = Width
        comp.Variable(IRONCADCOMInterop.EyeSizeboxComponentVariables.eyeSizeboxSizeZ).Value = alt

        ' The constants 1, 3 and 1 below are written unconditionally and do not depend on the
        ' arguments.
        comp.Variable(IRONCADCOMInterop.EyeSizeboxComponentVariables.eyeSizeboxExtendMaxX).Value = 1
        comp.Variable(IRONCADCOMInterop.EyeSizeboxComponentVariables.eyeSizeboxExtendMaxY).Value = 1
        comp.Variable(IRONCADCOMInterop.EyeSizeboxComponentVariables.eyeSizeboxExtendMaxZ).Value = 1

        comp.Variable(IRONCADCOMInterop.EyeSizeboxComponentVariables.eyeSizeboxDisplay).Value = 3

        comp.Variable(IRONCADCOMInterop.EyeSizeboxComponentVariables.eyeSizeboxLinkHandles).Value = 1

    End Sub

    ''' <summary>
    ''' Page units to centimetres: 25 mm gives 2.5.
    ''' </summary>
    Public Function PageUnitsToCent(ByVal objPage As Object, ByVal dblValue As Double) As Double
        ' A fresh UnitUtils is made per call, and the page object is passed along with the value
        ' on every conversion.
        Dim unitUtils As ICAOCommon.UnitUtils = New ICAOCommon.UnitUtils()
        Dim ret As Double = unitUtils.ConvertUnits(objPage, dblValue, ICAOCommon.UnitUtils.ICUnit.icUnitMillimeters, ICAOCommon.UnitUtils.ICUnit.icUnitCentimeters)
        unitUtils = Nothing
        Return ret
    End Function

    ''' <summary>
    ''' Inches to page units: 2 gives 50.8 in a scene in millimetres.
    ''' </summary>
    Public Function InchesToPageUnits(ByVal objPage As Object, ByVal dblValue As Double) As Double
        Dim unitUtils As ICAOCommon.UnitUtils = New ICAOCommon.UnitUtils()
        Dim ret As Double = unitUtils.ConvertUnits(objPage, dblValue, ICAOCommon.UnitUtils.ICUnit.icUnitInches, ICAOCommon.UnitUtils.ICUnit.icUnitMillimeters)
        unitUtils = Nothing
        Return ret
    End Function

    ''' <summary>
    ''' Millimetres to page units: 2 gives 0.0787 in a scene in inches.
    ''' </summary>
    Public Function MillimetersToPageUnits(ByVal objPage As Object, ByVal dblValue As Double) As Double
        Return New ICAOCommon.UnitUtils().ConvertUnits(objPage, dblValue, ICAOCommon.UnitUtils.ICUnit.icMillimeters, ICAOCommon.UnitUtils.ICUnit.icUserPageUnits)
    End Function

    Public Function GetLibraryDBFolder() As String
        ' GetNormeFolder already falls back to the application folder, and this appends the Norme
        ' subfolder to whatever it returns.
        Dim strFolder As String = GetNormeFolder()

        If (strFolder = "") Then
            strFolder = "C:\IronPROXT\Norme"
        Else
            strFolder = strFolder & "\Norme"
        End If

        If (strFolder.EndsWith("\")) Then
            strFolder = strFolder.Substring(0, strFolder.Length - 1)
        End If

        Return strFolder
    End Function

    Public Function GetNormeFolder() As String
        Dim strFolder As String = ""

        ' The per-user NormeDir value wins; an absent key or value sends the lookup on to
        ' GetAppFolder.
        Dim rk As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If (Not (rk Is Nothing)) Then
            strFolder = rk.GetValue("NormeDir")
            rk.Close()
        End If

        If (strFolder = "") Then
            strFolder = GetAppFolder()
        End If

        Return strFolder
    End Function

    Public Function GetAppFolder() As String
        Dim strFolder As String
        ' Opens the key path one level at a time, closing each parent once its child has been
        ' opened, so only the last key opened is still open when it is read.
        Dim rk As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")

        strFolder = Nothing

        If (Not (rk Is Nothing)) Then
            Dim rkSoftware As RegistryKey = rk
            rk = rk.OpenSubKey("Prirevo")
            rkSoftware.Close()

            If (Not (rk Is Nothing)) Then
                Dim rkPrirevo As RegistryKey = rk
                rk = rk.OpenSubKey("IronPROXT")
                rkPrirevo.Close()

                If (Not (rk Is Nothing)) Then
                    strFolder = rk.GetValue("ApplDir")
                    rk.Close()
                End If
            End If

        End If

        ' Nothing from a missing key or value also matches "", giving the default folder, which
        ' ends with a backslash.
        If strFolder = "" Then
            strFolder = "C:\IronPROXT\"
        End If
        Return strFolder
    End Function

    Public Function GetPrefsFolder() As String

        Dim strFolder As String = ""

        Dim rk As RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If (Not (rk Is Nothing)) Then
            strFolder = rk.GetValue("PrefsDir")
            rk.Close()

            ' Only the literal %APPDATA% token is expanded: a value of %APPDATA%\Prefs becomes the
            ' roaming application-data folder followed by \Prefs, and other environment tokens are
            ' left as they are.
            If (strFolder IsNot Nothing AndAlso strFolder.Contains("%APPDATA%")) Then
                Dim strRoamingAppFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)

                strFolder = strFolder.Replace("%APPDATA%", strRoamingAppFolder)
            End If
        End If

        If (strFolder = "") Then
            strFolder = "C:\IronPROXT\Prefs"
        End If

        Return strFolder

    End Function

    Public Sub SelectShapeInScene(ByVal objShape As Object)


        Dim strShapeName As String = objShape.name
        ' The shape gets a fresh GUID as its name, so the path built next ends in that GUID rather
        ' than in the original name.
        objShape.name = Guid.NewGuid.ToString

        Dim strShapePath As String = GetShapePathName(objShape)

        ' eyeSelectClear makes this shape the only selection; the original name is restored only
        ' after SelectItem returns, so these steps must stay in this order.
        objShape.Page.SelectItem(strShapePath, IRONCADCOMInterop.EyeSelectActionType.eyeSelectClear)

        objShape.name = strShapeName

        ' The page is refreshed after the name has been restored.
        objShape.page.update()

    End Sub

    ''' <summary>
    ''' Builds a path of names from the outermost ancestor down to the shape, joined by vbCr, for
    ''' use by SelectItem.
    ''' </summary>
    Private Function GetShapePathName(ByVal objShape As Object) As String


        Dim objUtils As ICAOCommon.SceneUtils = New ICAOCommon.SceneUtils()

        Dim objParent As Object = Nothing
        Dim strPath As String = ""
        Dim lLevel As Long = 0

        ' A Nothing shape gives an empty path.
        GetShapePathName = ""
        If objShape Is Nothing Then
            Exit Function
        End If

        strPath = objShape.name
        objParent = objShape
        ' Climbs through GetShapeParent until it reaches an object whose SystemID is 0, and that
        ' object's name is not included: a shape Bolt inside Asm, directly under such a root,
        ' gives Asm, vbCr, Bolt.
        Do
            objParent = objUtils.GetShapeParent(objParent)
            If objParent.SystemID <> 0 Then
                strPath = objParent.name & vbCr & strPath
            End If
        Loop While objParent.SystemID <> 0

        GetShapePathName = strPath
        objUtils = Nothing

    End Function

    ''' <summary>
    ''' Returns the matching parameter's number, or -1 when the shape has no parameter component or
    ''' no parameter of that name; the ByRef value and expression are written only on a match.
    ''' </summary>
    Public Function GetParamInShape(ByVal objShape As Object, ByVal strParName As String, Optional ByRef dValue As Double = 0, Optional ByRef dExpression As String = "") As Long

        GetParamInShape = -1
        If objShape.Components(IRONCADCOMInterop.EyeShapeComponentTypes.eyeParameterComponent).Count > 0 Then
            Dim compPar As Object
            compPar = objShape.Components(IRONCADCOMInterop.EyeShapeComponentTypes.eyeParameterComponent).Item(1)

            Dim lParNum As Long
            Dim lCnt As Integer
            ' Parameters are visited by position from 1 to NumberOfParameters, and GetParameterAt
            ' maps each position to the parameter number used by the name, expression and value
            ' lookups.
            For lCnt = 1 To compPar.NumberOfParameters
                lParNum = compPar.GetParameterAt(lCnt)
                ' Names are compared case-insensitively, so "Length" matches a parameter named
                ' "length"; the first match ends the loop.
                If compPar.ParameterName(lParNum).ToString.ToLower = strParName.ToLower Then
                    dExpression = compPar.ParameterExpression(lParNum)
                    dValue = compPar.ParameterValue(lParNum)
                    GetParamInShape = lParNum
                    Exit For
                End If
            Next
        End If

    End Function

End Module
