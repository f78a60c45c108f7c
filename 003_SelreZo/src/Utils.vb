Imports ICAOCommon
Imports IronCADCOMInterop

''' <summary>
''' Shared helpers of the steel profiles (called as UTILS or Utils). Most bodies are those of the
''' bearings' Utils (017), the library and material folders those of 005, the anchor reading that
''' of 004; the steel-specific ones (connector lookup, update events, cut-angle titles) are this
''' part's own. Shapes are late-bound objects, and the first component of each type is used.
''' </summary>
Module UTILS
    Public Sub setActiveLanguage()
        ' importo regional settings
        Dim Lingua As String = ""
        Try
            ' prendo il path delle preferenze
            Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not (rKey Is Nothing) Then
                ' GetValue returns Nothing for an absent value, and VB compares Nothing as equal
                ' to "". An absent value therefore leaves the UI culture unchanged. An unknown
                ' culture name throws inside the Try and is ignored as well.
                Lingua = rKey.GetValue("Language")
            End If
            If (Lingua <> "") Then
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(Lingua)
            End If

        Catch ex As Exception

        End Try
    End Sub

    Public Function GetPrefsFolder() As String
        Dim folder As String = ""
        ' prendo il path delle preferenze
        Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not (rKey Is Nothing) Then
            folder = rKey.GetValue("PrefsDir")

            ' caso new formato : %APPDATA%\Prirevo\IronPROXT\Prefs\
            If Not folder Is Nothing AndAlso folder.Contains("%APPDATA%") = True Then
                Dim strAPPDATA As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
                folder = folder.Replace("%APPDATA%", strAPPDATA)
            End If
        End If

        ' Nothing also compares equal to "" here, so an absent key and an absent value both fall
        ' back to the default.
        If (folder = "") Then
            'di default se non impostato
            folder = "C:\IronPROXT\Prefs"
        End If

        Return folder
    End Function

    Public Function GetAppFolder() As String
        Dim folder As String
        ' prendo il path delle preferenze
        Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
        folder = Nothing
        If Not (rKey Is Nothing) Then
            rKey = rKey.OpenSubKey("Prirevo")
            If Not (rKey Is Nothing) Then
                rKey = rKey.OpenSubKey("IronPROXT")
                If Not (rKey Is Nothing) Then
                    folder = rKey.GetValue("ApplDir")
                End If
            End If
        End If

        If (folder = "") Then
            'di default se non impostato
            folder = "C:\IronPROXT\"
        End If

        Return folder
    End Function
    Public Function GetLibraryFolder() As String
        Dim ret As String = ""

        Try
            Dim regkey As Microsoft.Win32.RegistryKey
            regkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If regkey IsNot Nothing Then
                ret = regkey.GetValue("MelneToDir")
            End If
        Catch ex As Exception
            Return ""
        End Try

        Return ret
    End Function
    Public Function GetMaterialFolder() As String

        Dim ret As String = ""

        Dim regkey As Microsoft.Win32.RegistryKey
        regkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        ' Returns Nothing when the value is absent but the key exists.
        If regkey IsNot Nothing Then
            ret = regkey.GetValue("MaterialDir")
        End If

        Return ret
    End Function

    Public Function IsICVellavik() As Boolean
        Dim bRes As Boolean = False
        Try
            ' prendo il path delle preferenze
            Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not (rKey Is Nothing) Then
                Dim strVersion As String
                ' prendo la versione installata
                strVersion = rKey.GetValue("NameVersion")
                ' solo versione pl non autocad
                If (strVersion.EndsWith("PL") = True) Then
                    bRes = True
                    Exit Try
                End If
            End If
        Catch ex As Exception

        End Try
        Return bRes
    End Function
    'imposta la posizione
    Public Sub SetShapePosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)
        With shape.Components(EyeShapeComponentTypes.ePosition).Item(1)
            .Variable(EyePositionAndAnchorComponentVariables.eXTranslation).Value = X
            .Variable(EyePositionAndAnchorComponentVariables.eYTranslation).Value = y
            .Variable(EyePositionAndAnchorComponentVariables.eZTranslation).Value = z
        End With
    End Sub

    'ritorna la posizione dello shape
    Public Sub GetShapePosition(ByVal shape As Object, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)
        Dim objPos As Object
        objPos = shape.Components(EyeShapeComponentTypes.ePosition).Item(1)
        X = objPos.Variable(EyePositionAndAnchorComponentVariables.eXTranslation).Value
        Y = objPos.Variable(EyePositionAndAnchorComponentVariables.eYTranslation).Value
        Z = objPos.Variable(EyePositionAndAnchorComponentVariables.eZTranslation).Value
    End Sub

    'imposta la posizione
    Public Sub SetShapeAnchorPosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)
        With shape.Components(EyeShapeComponentTypes.eAnchorPosition).Item(1)
            .Variable(EyePositionAndAnchorComponentVariables.eXTranslation).Value = X
            .Variable(EyePositionAndAnchorComponentVariables.eYTranslation).Value = y
            .Variable(EyePositionAndAnchorComponentVariables.eZTranslation).Value = z
        End With
    End Sub

    'imposta la posizione
    Public Sub SetShapeRotation(ByVal shape As Object, ByVal RotX As Double, ByVal RotY As Double, ByVal RotZ As Double, ByVal RotAngle As Double)
        With shape.Components(EyeShapeComponentTypes.ePosition).Item(1)
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationX).Value = RotX
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationY).Value = RotY
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationZ).Value = RotZ
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationAngle).Value = RotAngle
        End With
    End Sub
    Public Sub GetShapeAnchorPosition(ByVal shape As Object, ByRef X As Double, ByRef y As Double, ByRef z As Double)
        'primo component della shape
        Dim comp As Object
        comp = shape.Components(CType(5, IronCADCOMInterop.EyeShapeComponentTypes)).Item(1)


        'leggo i valori

        X = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentXPosition).Value
        y = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentYPosition).Value
        z = comp.Variable(IronCADCOMInterop.EyePositionAndAnchorComponentVariables.ePositionAndAnchorComponentZPosition).Value

    End Sub
    Public Sub SetShapeBehavior(ByVal objShape As Object, ByVal strClassID As String)
        Dim objBehavior As Object
        Dim objAddOn As Object
        ' The first existing behavior and add-on components are reused, so a repeat call
        ' overwrites the settings and class ID instead of adding duplicates.
        If objShape.Components(EyeShapeComponentTypes.eBehavior).Count = 0 Then
            objBehavior = objShape.Components(EyeShapeComponentTypes.eBehavior).Add
        Else : objBehavior = objShape.Components(EyeShapeComponentTypes.eBehavior).Item(1)
        End If
        ' Imposto le variabili standard
        objBehavior.Variable(EyeBehaviorComponentVariables.eOnUndeletionBehavior).Value = EyeEventActions.eDoNothing
        objBehavior.Variable(EyeBehaviorComponentVariables.eOnRemoveBehavior).Value = EyeEventActions.eDoNothing
        objBehavior.Variable(EyeBehaviorComponentVariables.eOnMoveBehavior).Value = EyeMoveBehaviorTypes.eMaintainPosition
        ' Imposto la classe dell'addon
        If objShape.Components(EyeShapeComponentTypes.eAddOn).Count = 0 Then
            objAddOn = objShape.Components(EyeShapeComponentTypes.eAddOn).Add
        Else : objAddOn = objShape.Components(EyeShapeComponentTypes.eAddOn).Item(1)
        End If
        objAddOn.Variable(EyeAddOnComponentVariables.eClassID).Value = strClassID

    End Sub
    Public Sub ResetShapeBehavior(ByVal objShape As Object)
        Dim objBehavior As Object
        Dim objAddOn As Object
        ' Only the first behavior component and the first add-on component are removed.
        If objShape.Components(EyeShapeComponentTypes.eBehavior).Count > 0 Then
            objBehavior = objShape.Components(EyeShapeComponentTypes.eBehavior).Item(1)
            objShape.Components(EyeShapeComponentTypes.eBehavior).remove(objBehavior)
        End If
        If objShape.Components(EyeShapeComponentTypes.eAddOn).Count > 0 Then
            objAddOn = objShape.Components(EyeShapeComponentTypes.eAddOn).Item(1)
            objShape.Components(EyeShapeComponentTypes.eAddOn).remove(objAddOn)
        End If
    End Sub


    ' conversione da IZElement a shape
    ' conversione da IZElement a shape
    Public Function XformIZElementToTShape(ByVal objPage As Object, ByVal cIZElem As interop.ICApiIronCAD.IZElement) As Object
        Dim piSelMgr As interop.ICApiIronCAD.IZSelectionMgr
        Dim piSceneDoc As interop.ICApiIronCAD.IZSceneDoc
        Dim piSelArray As interop.ICApiIronCAD.IZArray = Nothing
        Dim piSelElem As interop.ICApiIronCAD.IZElement = Nothing
        Dim nCount As Long
        Dim objShape As Object = Nothing


        piSceneDoc = CType(cIZElem.OwningDoc, interop.ICApiIronCAD.IZSceneDoc)
        Try
            piSelMgr = piSceneDoc.SelectionMgr

            If Not piSelMgr Is Nothing Then
                ' Save the current selection
                piSelArray = piSelMgr.GetSelectedElementsZArray()
            End If

            ' Select the element
            piSelMgr.RemoveAllFromSelection()

            piSelMgr.AddElementToSelection(cIZElem, True)

            ' Find the newly created shape
            Dim objSelection As Object
            objSelection = objPage.SelectedItems(EyeSelectedItemsTypes.eShapesOnly)

            If objSelection.Count > 0 Then
                ' Only the first selected shape is used.
                objShape = objSelection.item(1)
            End If

            ' Restore the selection
            piSelMgr.RemoveAllFromSelection()
            piSelArray.Count(nCount)

            If nCount > 0 Then
                Dim i As Integer
                ' The saved array is indexed from 0, unlike the 1-based shape collections.
                For i = 0 To nCount - 1
                    piSelArray.Get(i, piSelElem)
                    piSelMgr.AddElementToSelection(piSelElem, True)
                Next i
            End If
        Catch ex As Exception

        End Try
        Return objShape
    End Function
    ''' <summary>
    ''' XformShapeToIZElement - converts Eyeshape to IZElement
    ''' </summary>
    ''' <param name="objShape"> shape to be converted</param>
    ''' <returns>the IZElement that corresponds to the eyeshape</returns>
    ''' <remarks>uses IronCAD COM API</remarks>
    Public Function XformShapeToIZElement(ByVal objShape As Object) As interop.ICApiIronCAD.IZElement
        ' Errors up to the tree-shape lookup reach the caller. From the On Error Resume Next below
        ' they are ignored.
        On Error GoTo 0
        Dim piElement As interop.ICApiIronCAD.IZElement = Nothing

        Dim objSelection As Object = objShape.application.activePage.SelectedItems(EyeSelectedItemsTypes.eShapesOnly)
        Dim objTreeShape As Object


        ' The search covers the active page only, so a shape on another page gives Nothing.
        objTreeShape = XFormShapeToTreeShape(objShape.application.activePage.shape.ChildShapes, objShape)

        If objTreeShape Is Nothing Then
            Exit Function
        End If

        Dim lSystemID As Long
        Dim piUnk As Object
        Dim piIronCAD As interop.ICApiIronCAD.IZBaseApp
        Dim piSceneDoc As interop.ICApiIronCAD.IZSceneDoc
        Dim piSceneDocUtil As interop.ICApiIronCAD.IZSceneDocUtility


        lSystemID = CLng(objTreeShape.tsid)

        On Error Resume Next
        ' With errors ignored, a host without ZIronCADApp leaves piUnk as Nothing, and ZInovateApp
        ' is tried next.
        piUnk = objShape.Application.ZIronCADApp

        If piUnk Is Nothing Then
            piUnk = objShape.Application.ZInovateApp

        End If

        If piUnk Is Nothing Then
            Exit Function

        End If


        piIronCAD = CType(piUnk, interop.ICApiIronCAD.IZBaseApp)
        piSceneDoc = piIronCAD.ActiveDoc
        piSceneDocUtil = CType(piSceneDoc, interop.ICApiIronCAD.IZSceneDocUtility)
        ' A system ID of 0 or less is not looked up. Any failure in the cast or the lookup also
        ' leaves the result as Nothing.
        If lSystemID > 0 Then
            piElement = piSceneDocUtil.GetElementById((lSystemID))
        End If
        Return piElement
    End Function

    ''' <summary>
    ''' XFormShapeToTreeShape - finds the tree shape that corresponds to an eyeshape
    ''' </summary>
    ''' <param name="pChildShapes"> the child shapes of the tree to be searched</param>
    ''' <param name="pShape"> the shape to be found</param>
    ''' <returns>the tree shape</returns>
    ''' <remarks>uses IronCAD COM API</remarks>
    Public Function XFormShapeToTreeShape(ByVal pChildShapes As Object, ByVal pShape As Object) As Object
        ' Depth-first search that matches shapes by reference (Is) and descends only into parts
        ' and assemblies. Returns Nothing when the shape is not found.
        Dim pTShape As Object = Nothing

        If Not pChildShapes Is Nothing Then
            Dim count As Long

            Dim i As Long
            count = CLng(pChildShapes.Count)

            For i = 1 To count
                If pChildShapes.Item(i).InstanceShape Is pShape Then
                    pTShape = pChildShapes.Item(i)
                    Exit For
                End If
                If Not pTShape Is Nothing Then
                    Exit For
                End If

                If pChildShapes.Item(i).InstanceShape.Type = EyeShapeTypes.ePart Or pChildShapes.Item(i).InstanceShape.Type = EyeShapeTypes.eAssembly Then
                    pTShape = XFormShapeToTreeShape(pChildShapes.Item(i).ChildShapes, pShape)
                    If Not pTShape Is Nothing Then
                        Exit For
                    End If
                End If
            Next i
        End If

        Return pTShape
    End Function
    Public Function GenerateUniqueID() As Long
        ' serve solo ad un controllo di esistenza del file
        Return (Date.Now.Ticks / 60)
    End Function
    Public Function GetUniqueIDOfComponent(ByVal objShape As Object) As Long
        Dim lComponentID As Long = -1
        If (objShape.Components(EyeShapeComponentTypes.eExternalVariables).Count > 0) Then
            Dim objCustomData As Object = objShape.Components(EyeShapeComponentTypes.eExternalVariables).Item(1)
            ' The ID comes from the name slot at index 2 and must convert to Long. -1 means the
            ' shape has no custom data.
            lComponentID = CLng(objCustomData.Variable(EyeVariableComponentVariables.eVariableName, 2).Value)
        Else
            ' Non ci sono Custom Data....
        End If
        Return lComponentID
    End Function
    Public Sub ResetInteractor(ByVal objPage As Object)
        ' perchè spesso ci sono problem con il riferimento, ad alcuni esterall ti
        On Error Resume Next
        Dim objApp As Object
        objApp = objPage.Application.ZIronCADApp

        If objApp Is Nothing Then
            objApp = objPage.Application.ZInovateApp

        End If

        If objApp Is Nothing Then
            Exit Sub

        End If

        Dim piIronCAD As interop.ICApiIronCAD.IZBaseApp
        piIronCAD = CType(objApp, interop.ICApiIronCAD.IZBaseApp)
        Dim piSceneDoc As interop.ICApiIronCAD.IZSceneDoc
        Dim piSelMgr As interop.ICApiIronCAD.IZSelectionMgr
        piSceneDoc = piIronCAD.ActiveDoc
        If piSceneDoc Is Nothing Then
            Exit Sub
        End If
        piSelMgr = piSceneDoc.SelectionMgr
        If piSelMgr Is Nothing Then
            Exit Sub
        End If
        piSelMgr.RemoveAllFromSelection()
        Dim piScreenIntr As interop.ICApiIronCAD.IZInteractor
        piScreenIntr = piSelMgr.CreateInteractor
        If piScreenIntr Is Nothing Then
            Exit Sub
        End If
        piScreenIntr.Start()
        piScreenIntr.Stop()
        piScreenIntr = Nothing
        piIronCAD = Nothing
        On Error GoTo 0
    End Sub
    Public Function ConvertMMtoScene(ByVal objPage As Object, ByVal value As Double) As Double
        Dim tmp As Double
        Dim objUnit As New ICAOCommon.UnitUtils
        tmp = objUnit.ConvertUnits(objPage, value, ICAOCommon.UnitUtils.ICUnit.ic_Millimeters, ICAOCommon.UnitUtils.ICUnit.ic_Meter)
        objUnit = Nothing
        Return tmp
    End Function
    Public Sub SelectShapeInScene(ByVal objShape As Object)
        Dim objTreeShape As Object
        objTreeShape = XFormShapeToTreeShape(objShape.application.activePage.shape.ChildShapes, objShape)
        If Not objTreeShape Is Nothing Then
            ' select void localization
            objShape.application.activePage.SelectItem(objTreeShape, EyeSelectActionType.eReplaceList)
            objShape.application.activePage.Update()
        End If
    End Sub
    ' serve per saoer se uno Shape dipende da IronPROBearing
    Public Function ConvertToSceneUnit(ByVal objPage As Object, ByVal value As Double, ByVal iUnit As ICAOCommon.UnitUtils.ICUnit) As Double
        Dim tmp As Double
        Dim objUnit As New ICAOCommon.UnitUtils
        tmp = objUnit.ConvertUnits(objPage, value, iUnit, ICAOCommon.UnitUtils.ICUnit.ic_Meter)
        objUnit = Nothing
        Return tmp
    End Function
    Public Function ConvertFromPageUnitToUnit(ByVal objPage As Object, ByVal value As Double, ByVal iUnit As ICAOCommon.UnitUtils.ICUnit) As Double
        Dim tmp As Double
        Dim objUnit As New ICAOCommon.UnitUtils
        tmp = objUnit.ConvertUnits(objPage, value, ICAOCommon.UnitUtils.ICUnit.ic_Meter, iUnit)
        objUnit = Nothing
        Return tmp
    End Function
    Public Function CalcPointDistance(ByVal dblX1 As Double, ByVal dblY1 As Double, ByVal dblZ1 As Double, ByVal dblX2 As Double, ByVal dblY2 As Double, ByVal dblZ2 As Double) As Double
        Dim dblXDiff As Double
        Dim dblYDiff As Double
        Dim dblZDiff As Double
        Dim dblDistance As Double

        dblXDiff = dblX1 - dblX2
        dblYDiff = dblY1 - dblY2
        dblZDiff = dblZ1 - dblZ2

        dblDistance = System.Math.Sqrt((dblXDiff ^ 2) + (dblYDiff ^ 2) + (dblZDiff ^ 2))

        Return dblDistance
    End Function

    ''' <summary>
    ''' A steel profile of this add-in is a part whose first variable component holds "IronPRO" in
    ''' string slot 0 and "CustomSteel" in slot 1 (SelreZo.SetData).
    ''' </summary>
    Public Function isAnIronPROSteel(ByVal objShape As Object) As Boolean
        Dim bRes As Boolean = False
        Try
            If objShape.Type = EyeShapeTypes.eyeShapePart Then
                If objShape.Components(EyeShapeComponentTypes.eyeVariableComponent).Count > 0 Then
                    Dim objVar As Object = objShape.Components(EyeShapeComponentTypes.eyeVariableComponent).Item(1)
                    If objVar.Variable(EyeVariableComponentVariables.eyeVariableStringVariable, 1).Value = "CustomSteel" Then bRes = True
                End If
            End If
        Catch ex As Exception
        End Try
        Return bRes
    End Function

    ''' <summary>Index (from 0) of the element's connector with that name, or -1.</summary>
    Public Function GetConnectorIndexByName(ByVal cIZElement As interop.ICApiIronCAD.IZElement, ByVal strName As String) As Integer
        Try
            Dim cConnMgr As interop.ICApiIronCAD.IZConnectorMgr = cIZElement
            For i As Integer = 0 To cConnMgr.GetConnectorsCount - 1
                If cConnMgr.GetConnectorNameByIndex(i) = strName Then Return i
            Next
        Catch ex As Exception
        End Try
        Return -1
    End Function

    ''' <summary>Locks the position and rotation variables of the shape's anchor-and-position component.</summary>
    Public Sub SetLockPosition(ByVal shape As Object)
        With shape.Components(EyeShapeComponentTypes.ePosition).Item(1)
            .Variable(EyePositionAndAnchorComponentVariables.eXTranslation).Lock = True
            .Variable(EyePositionAndAnchorComponentVariables.eYTranslation).Lock = True
            .Variable(EyePositionAndAnchorComponentVariables.eZTranslation).Lock = True
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationX).Lock = True
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationY).Lock = True
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationZ).Lock = True
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationAngle).Lock = True
        End With
    End Sub

    Public Sub SetShapeAnchorPositionX(ByVal shape As Object, ByVal X As Double)
        shape.Components(EyeShapeComponentTypes.eAnchorPosition).Item(1).Variable(EyePositionAndAnchorComponentVariables.eXTranslation).Value = X
    End Sub

    Public Sub SetShapeAnchorPositionY(ByVal shape As Object, ByVal Y As Double)
        shape.Components(EyeShapeComponentTypes.eAnchorPosition).Item(1).Variable(EyePositionAndAnchorComponentVariables.eYTranslation).Value = Y
    End Sub

    Public Sub SetShapeAnchorPositionZ(ByVal shape As Object, ByVal Z As Double)
        shape.Components(EyeShapeComponentTypes.eAnchorPosition).Item(1).Variable(EyePositionAndAnchorComponentVariables.eZTranslation).Value = Z
    End Sub

    ''' <summary>The host's post-update callback stays off while the shape updates itself.</summary>
    Public Sub DisableUpdateEvent(ByVal objShape As Object)
        SetPostUpdateAction(objShape, EyeEventActions.eyeEventActionDoNothing)
    End Sub

    Public Sub EnableUpdateEvent(ByVal objShape As Object)
        SetPostUpdateAction(objShape, EyeEventActions.eyeUseDelegate)
    End Sub

    Private Sub SetPostUpdateAction(ByVal objShape As Object, ByVal iAction As EyeEventActions)
        If objShape.Components(EyeShapeComponentTypes.eBehavior).Count > 0 Then
            objShape.Components(EyeShapeComponentTypes.eBehavior).Item(1).Variable(EyeBehaviorComponentVariables.eyePostUpdateAction).Value = iAction
        End If
    End Sub

    ' Titles of the end-cut custom properties.
    Public Function GetStartCutAngleName() As String
        Return "Start cut angle"
    End Function

    Public Function GetEndCutAngleName() As String
        Return "End cut angle"
    End Function

    Public Function GetStartOrientationCutAngleName() As String
        Return "Start cut orientation"
    End Function

    Public Function GetEndOrientationCutAngleName() As String
        Return "End cut orientation"
    End Function
End Module
