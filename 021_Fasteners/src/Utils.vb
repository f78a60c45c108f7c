Imports interop.ICApiIronCAD
Imports ICAOCommon
Imports IronCADCOMInterop

''' <summary>
''' The fasteners' own part of Utils (the shared helpers are the bearing add-in's Utils.vb, linked): the
''' library folders under their key, the family and unique id their SetData writes, and the fastener
''' helpers. Shapes are passed as late-bound objects, and components are taken from index 1, so the
''' first component of each type is the one used throughout.
''' </summary>
Partial Module Utils
    ' The fasteners' key under the suite's, where the shared norm list reader looks.
    Friend Const PartKey As String = "Fasteners"

    Public Function GetLibraryDataFolder(ByVal iIDNorma As Integer) As String
        Dim strNormeFolder As String = GetNormeFolder()
        Dim folder As String = ""
        Dim iniFolder As String = Nothing
        ' prendo il path delle preferenze
        Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\Fasteners\\")
        If Not (rKey Is Nothing) Then
            ' prendo la cartella dati della libraria corrente
            iniFolder = rKey.GetValue("Norme Dir#" & iIDNorma)
            ' The registry value is appended as is, with no separator added. If the value is
            ' absent, the result is just the norme folder.
            folder = strNormeFolder & iniFolder
        Else
            'di default se non impostato
            iniFolder = "\Norme\UNI\"
            folder = strNormeFolder & iniFolder
        End If
        Return folder
    End Function
    Public Function GetLibraryCompFolder(ByVal iIDFamily As Integer) As String
        Dim folder As String = ""
        Dim iniFolder As String = ""
        ' prendo il path delle preferenze
        Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\Fasteners\\")
        If Not (rKey Is Nothing) Then
            ' prendo la cartella dati della libraria corrente
            iniFolder = rKey.GetValue("Data#" & iIDFamily)
            ' The value is returned as read. When the Fasteners key exists but the value does not,
            ' the result is Nothing. The default applies only when the key itself is absent.
            folder = iniFolder
        Else
            'di default se non impostato
            iniFolder = "Seeger\"
            folder = iniFolder
        End If
        Return folder
    End Function
    Public Function GetLibraryINIFile(ByVal iIDFamily As Integer) As String
        Dim folder As String = ""
        Dim iniFile As String = ""
        ' prendo il path delle preferenze
        Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\Fasteners\\")
        If Not (rKey Is Nothing) Then
            ' prendo il file Ini della libraria corrente
            iniFile = rKey.GetValue("File INI#" & iIDFamily)
            ' Same rule as GetLibraryCompFolder: the default file name is used only when the
            ' Fasteners key is absent.
            folder = iniFile
        Else
            'di default se non impostato
            iniFile = "Seeger.ini"
            folder = iniFile
        End If
        Return folder
    End Function

    Public Function GetUniqueIDOfComponent(ByVal objShape As Object) As Long
        If GetFamilyOfComponent(objShape) < 0 Then Return -1
        Return CLng(objShape.Components(EyeShapeComponentTypes.triVariable).Item(1).Variable(EyeVariableComponentVariables.triNumber, 2).Value)
    End Function
    ' The family (0 bolt ... 4 nut) of a fastener, -1 for anything else (an automatic hole is tagged
    ' "IronPRO" too, with its hole type in that slot).
    Public Function GetFamilyOfComponent(ByVal objShape As Object) As Integer
        Dim strName As String = ""
        Dim iFamily As Integer = GetFastenerTag(objShape, strName)
        Return If(iFamily >= 0 AndAlso iFamily <= 4, iFamily, -1)
    End Function

    Public Sub SetSurfaceFinishThread(ByVal objIShape As Object, _
                                       ByVal dblXPoint As Double, _
                                       ByVal dblYPoint As Double, _
                                       ByVal dblZPoint As Double, _
                                       ByVal dDiam As Double, _
                                       ByVal dPitch As Double)


        Const c_strTextureName As String = "3iaoftt.jpg"

        Dim objBaseShape As Object
        Dim objShape As Object
        Dim dDirX As Double
        Dim dDirY As Double
        Dim dDirZ As Double

        Dim app As String = Utils.GetAppFolder

        Dim strImagePath As String = app & "\Images\" & c_strTextureName

        ' Without the texture image the thread face gets no texture, and no error is raised.
        If Not My.Computer.FileSystem.FileExists(strImagePath) Then
            Exit Sub
        End If

        ' The first texture component is reused if there is one, so repeated calls don't stack up
        ' extra components.
        If objIShape.Components(EyeShapeComponentTypes.eShpCompTextures).Count = 0 Then
            objBaseShape = objIShape.Components(EyeShapeComponentTypes.eShpCompTextures).Add()
        Else
            objBaseShape = objIShape.Components(EyeShapeComponentTypes.eShpCompTextures).Item(1)
        End If

        ' The shape normal becomes the texture's up direction further down.
        objIShape.GetNormal(dDirX, dDirY, dDirZ)
        objIShape.Update()

        ' Errors stay suppressed until On Error GoTo 0, so failures in the property sets below are
        ' ignored as well.
        On Error Resume Next
        'Add a surface finish corresponding to the coordinates 

        objShape = objBaseShape.SurfaceFinish(dblXPoint, dblYPoint, dblZPoint, -1, -1, 0)

        If Err.Number = 0 Then

            objShape.TextureFile = strImagePath
            objShape.ProjectionType(1) = EyeTextureProjectionTypes.eTexProjTypePlanar
            objShape.VerticalRatio(1) = 1
            objShape.HorizontalRatio(1) = 1
            ' The width is the thread circumference, so one image width wraps once around the
            ' diameter; a diameter of 10 gives about 31.42.
            objShape.ProjectionWidth(1) = PI * dDiam
            ' If InchesToPageUnits(objIShape.Page, 1) is 1 and dPitch is 0.25, objPitch is 4 and the
            ' height is InchesToPageUnits of 6.25 / 4 = 1.5625.
            Dim objPitch As Object = Utils.InchesToPageUnits(objIShape.Page, 1) / dPitch
            objShape.ProjectionHeight(1) = Utils.InchesToPageUnits(objIShape.Page, 6.25 / objPitch)

            'The projection width direction should correspond to thread diameter.
            objShape.SetUpDirection(1, dDirX, dDirY, dDirZ)
            objShape.Flip(1) = True

            objIShape.Update()

            ' Height, up direction and flip are set again after Update, so keep both passes the
            ' same when changing either.
            objShape.ProjectionHeight(1) = Utils.InchesToPageUnits(objIShape.Page, 6.25 / objPitch)
            'The projection width direction should correspond to thread diameter.
            objShape.SetUpDirection(1, dDirX, dDirY, dDirZ)
            objShape.Flip(1) = True


        End If

        ' Restores normal error raising for code after this method.
        On Error GoTo 0


    End Sub

    Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object) As ICAOCommon.ICMatrix4d

        Dim l_DblMat(3, 3) As Double
        Dim iUtils As New ICAOCommon.UnitUtils
        Dim l_Icm As New ICAOCommon.ICMatrix4d()

        iUtils.Page = objPage
        l_DblMat(0, 0) = mtx(0)
        l_DblMat(0, 1) = mtx(1)
        l_DblMat(0, 2) = mtx(2)
        l_DblMat(0, 3) = mtx(3)
        l_DblMat(1, 0) = mtx(4)
        l_DblMat(1, 1) = mtx(5)
        l_DblMat(1, 2) = mtx(6)
        l_DblMat(1, 3) = mtx(7)
        l_DblMat(2, 0) = mtx(8)
        l_DblMat(2, 1) = mtx(9)
        l_DblMat(2, 2) = mtx(10)
        l_DblMat(2, 3) = mtx(11)
        ' Input is 16 values in row order; only the translation in mtx(12..14) is converted from
        ' system units to page units, the rest is copied as is.
        l_DblMat(3, 0) = iUtils.ConvertUnits(Nothing, mtx(12), ICAOCommon.UnitUtils.ICUnit.ICUnitSystemUnit, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
        l_DblMat(3, 1) = iUtils.ConvertUnits(Nothing, mtx(13), ICAOCommon.UnitUtils.ICUnit.ICUnitSystemUnit, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
        l_DblMat(3, 2) = iUtils.ConvertUnits(Nothing, mtx(14), ICAOCommon.UnitUtils.ICUnit.ICUnitSystemUnit, ICAOCommon.UnitUtils.ICUnit.ICUnitSystemPageUnit)
        l_DblMat(3, 3) = mtx(15)

        l_Icm.SetMatrix(l_DblMat)
        GetMatrix4dFromArray = l_Icm

    End Function

   Public Sub SetSurfaceFinish(ByVal cIZPart As IZPart, ByVal strTexture As String)

      Dim objTexture As ZSurfaceFinish



      Dim strProgFilesFolder As String = UTILS.GetAppFolder()
      If My.Computer.FileSystem.FileExists(strProgFilesFolder & "\Images\" & strTexture) Then


         objTexture = cIZPart.SurfaceFinish
         objTexture.CreateTexture(strProgFilesFolder & "\Images\" & strTexture)
         cIZPart.Regenerate()

      Else
         If My.Computer.FileSystem.FileExists(strTexture) Then
            objTexture = cIZPart.SurfaceFinish
            objTexture.CreateTexture(strTexture)
            cIZPart.Regenerate()

         Else


            Dim strRGB() As String
            Dim ir As Integer
            Dim ig As Integer
            Dim ib As Integer

            strRGB = Split(strTexture, ",")
            If UBound(strRGB) > 1 Then
               ir = Val(strRGB(0))
               ig = Val(strRGB(1))
               ib = Val(strRGB(2))

               objTexture = cIZPart.SurfaceFinish
               objTexture.RemoveTexture()
               objTexture.Color = RGB(ir, ig, ib)
               cIZPart.Regenerate()

            End If

         End If

      End If

   End Sub


    ' The helpers below are the fastener add-in's own; near copies of those above come from 015, 022, 024 and 003.

    Public Sub RemoveSurfaceFinish(ByVal cIZPart As IZPart)
        cIZPart.SurfaceFinish.RemoveTexture()
        cIZPart.Regenerate()
    End Sub

    Public Function ConvertFromUnitToUnit(ByVal objPage As Object, ByVal value As Double, ByVal iFrom As ICAOCommon.UnitUtils.ICUnit, ByVal iTo As ICAOCommon.UnitUtils.ICUnit) As Double
        Dim iUtils As New ICAOCommon.UnitUtils
        iUtils.Page = objPage
        ConvertFromUnitToUnit = iUtils.ConvertUnits(Nothing, value, iFrom, iTo)
    End Function

    Public Function MMToPageUnits(ByVal objPage As Object, ByVal value As Double) As Double
        MMToPageUnits = ConvertToSceneUnit(objPage, value, ICAOCommon.UnitUtils.ICUnit.icMillimeters)
    End Function

    Public Function GetPointDistance(ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double) As Double
        GetPointDistance = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2 + (z2 - z1) ^ 2)
    End Function


    Public Const PI As Double = Math.PI

    Public Enum ComponentFamily
        BOLT = 0
        SCREW = 1
        SCREWNOHEAD = 2
        WASHER = 3
        NUT = 4
    End Enum

    ' The add-in's drilling switch (the dialogs' Auto toggle): HKCU Software\Prirevo\IronPROXT\Fasteners, HoleElaboration.
    Public Function IsHoleElaborationActive() As Boolean
        Dim oKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\Prirevo\IronPROXT\Fasteners")
        If oKey Is Nothing Then Return True
        Return CStr(oKey.GetValue("HoleElaboration", "1")) <> "0"
    End Function

    ' Name slot 1 and number slot 0 of the shape's variable component, as each fastener's SetData writes them.
    Private Function GetFastenerTag(ByVal objShape As Object, ByRef strName As String) As Integer
        strName = ""
        Try
            If objShape.Components(EyeShapeComponentTypes.triVariable).Count = 0 Then Return -1
            Dim objVar As Object = objShape.Components(EyeShapeComponentTypes.triVariable).Item(1)
            If objVar.Variable(EyeVariableComponentVariables.triName, 0).Value <> "IronPRO" Then Return -1
            strName = objVar.Variable(EyeVariableComponentVariables.triName, 1).Value
            Return CInt(objVar.Variable(EyeVariableComponentVariables.triNumber, 0).Value)
        Catch ex As Exception
            Return -1
        End Try
    End Function

    Public Function isAnIronPROFastener(ByVal objShape As Object) As Boolean
        Return GetFamilyOfComponent(objShape) >= 0
    End Function

    ' Bolts and screws drill holes along their axis.
    Public Function isAnIronPRODrillingFastener(ByVal objShape As Object) As Boolean
        Dim iFamily As Integer = GetFamilyOfComponent(objShape)
        Return iFamily = ComponentFamily.BOLT Or iFamily = ComponentFamily.SCREW
    End Function

    Public Function IsPartAWasher(ByVal objShape As Object) As Boolean
        Return GetFamilyOfComponent(objShape) = ComponentFamily.WASHER
    End Function

    ' An assembly of fasteners (bolt, washers, nut) is a group whose children are all fasteners
    ' sharing one unique id (a user's assembly that holds a fastener among its parts is not one).
    Public Function isAnIronPROAssemblyFastener(ByVal objShape As Object) As Boolean
        Try
            If objShape.ChildShapes Is Nothing OrElse objShape.ChildShapes.Count = 0 Then Return False
            Dim lID As Long = -1
            For Each oChild As Object In objShape.ChildShapes
                If Not isAnIronPROFastener(oChild) Then Return False
                If lID <> -1 AndAlso GetUniqueIDOfComponent(oChild) <> lID Then Return False
                lID = GetUniqueIDOfComponent(oChild)
            Next
            Return True
        Catch ex As Exception
        End Try
        Return False
    End Function

    ' The bolt or screw of a fastener assembly (or the shape itself).
    Public Function GetBoltScrewShape(ByVal objShape As Object) As Object
        If isAnIronPRODrillingFastener(objShape) Then Return objShape
        Try
            For Each oChild As Object In objShape.ChildShapes
                If isAnIronPRODrillingFastener(oChild) Then Return oChild
            Next
        Catch ex As Exception
        End Try
        Return objShape
    End Function

    Public Sub SetUniqueIDOfComponent(ByVal objShape As Object, ByVal lID As Long)
        If objShape.Components(EyeShapeComponentTypes.triVariable).Count = 0 Then Exit Sub
        objShape.Components(EyeShapeComponentTypes.triVariable).Item(1).Variable(EyeVariableComponentVariables.triNumber, 2).Value = CDbl(lID)
    End Sub

    ' The washers of the same assembly (same unique id) that sit under the head.
    Public Function GetWasherUnderHead(ByVal objShape As Object, ByRef lCount As Long) As Object()
        Dim lst As New List(Of Object)
        Try
            Dim lID As Long = GetUniqueIDOfComponent(objShape)
            For Each oChild As Object In objShape.Parent.ChildShapes
                If IsPartAWasher(oChild) AndAlso GetUniqueIDOfComponent(oChild) = lID Then lst.Add(oChild)
            Next
        Catch ex As Exception
        End Try
        lCount = lst.Count
        Return lst.ToArray()
    End Function

    ' Washer data as Washer.SetData writes it: number slot 10 the diameter, 11 the thickness.
    Public Function GetThicknessOfWashersUnderHead(ByVal objShape As Object, ByRef lCount As Long) As Double
        Dim dSum As Double = 0
        For Each oW As Object In GetWasherUnderHead(objShape, lCount)
            dSum += oW.Components(EyeShapeComponentTypes.triVariable).Item(1).Variable(EyeVariableComponentVariables.triNumber, 11).Value
        Next
        Return dSum
    End Function

    Public Function GetDiameterOfWashersUnderHead(ByVal objShape As Object, ByRef lCount As Long) As Double
        Dim dMax As Double = 0
        For Each oW As Object In GetWasherUnderHead(objShape, lCount)
            dMax = Math.Max(dMax, CDbl(oW.Components(EyeShapeComponentTypes.triVariable).Item(1).Variable(EyeVariableComponentVariables.triNumber, 10).Value))
        Next
        Return dMax
    End Function

    ' The length along the axis: the height of the shank's sizebox (the "Body" shape the geometry
    ' builds, which Bolt's PreUpdate reads too), else of the shape's own.
    Public Function GetRealLengthOfScrew(ByVal objShape As Object) As Double
        Try
            Dim objShapes As Object = objShape.Components(EyeShapeComponentTypes.triHistory).Item(1).Shapes
            For i As Integer = 1 To objShapes.Count
                If objShapes.Item(i).Name = "Body" Then Return CDbl(objShapes.Item(i).Components(EyeShapeComponentTypes.triSizeBox).Item(1).Variable(EyeSizeboxComponentVariables.triHeight).Value)
            Next
        Catch ex As Exception
        End Try
        Return Val(objShape.Components(EyeShapeComponentTypes.triSizeBox).Item(1).Variable(EyeSizeboxComponentVariables.triHeight).Value)
    End Function

    Public Function GetShapeAnchorZ(ByVal objShape As Object) As Double
        Dim dX As Double, dY As Double, dZ As Double
        Dim objICShape As New ICAOCommon.ICShape
        objICShape.Shape = objShape
        Dim mtx As ICAOCommon.ICMatrix4d = objICShape.AnchorTransform
        mtx.GetTranslation(dX, dY, dZ)
        Return dZ
    End Function

    Public Sub SetPartName(ByVal cIZElement As IZElement, ByVal strName As String)
        cIZElement.Name = strName
    End Sub

    ' Joins the fastener's extension object (copy/move/delete handling) to the element.
    Public Sub AddEDOToElm(ByVal cIZElement As IZElement)
        Dim cExt As IZExtensibility = cIZElement
        cExt.AddExtensionObject("Fasteners.EDOMoveCopy", True)
    End Sub

End Module
