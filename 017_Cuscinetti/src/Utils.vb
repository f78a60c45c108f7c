' Helpers for a CAD add-in that read its settings from the registry and act on late-bound scene
' shapes. The registry helpers give preference, application and standards folders, with fallbacks
' for missing values, and report which edition is installed from the machine key. The shape
' helpers use a reuse-or-add pattern on each component collection, so repeated calls edit the
' first component instead of stacking new ones. The global position and rotation helpers climb the
' parent chain and multiply each ancestor's transform into one matrix. The element converters go
' between page shapes and IronCAD API elements by way of the tree shape's system id or a temporary
' selection that is then restored.
Imports ICAOCommon
Imports IronCADCOMInterop

''' <summary>
''' Shared helpers for the bearing add-in. Shapes are passed as late-bound objects, and components
''' are taken from index 1, so the first component of each type is the one used throughout.
''' </summary>
' Linked also by 003, 010, 014, 016, 021, 026 and 028, which keep their own helpers in another Partial Module Utils;
' the library helpers stand in Utils.Library.vb, the custom data's unique id in Utils.UniqueID.vb, the
' bearings' own in Utils.Bearings.vb.
Module Utils
    'Serve ad impostare la lingua attiva, di default è impostata E_us, nella funzione set non dobbiamo effettuare controlli particolari, ma impostare semplicemente
    ' la lingua corrente.
    Public Sub setActiveLanguage()
        ' importo regional settings
        Dim Lingua As String = ""
        ' Errors are swallowed, so an unreadable key or a culture name the framework rejects
        ' leaves the current UI culture unchanged.
        Try
            ' prendo il path delle preferenze
            Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not (rKey Is Nothing) Then
                ' A missing value comes back as Nothing, which VB compares equal to "", so the
                ' culture change below is skipped.
                Lingua = rKey.GetValue("Language")
            End If
            If (Lingua <> "") Then
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(Lingua)
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the preferences folder from the user registry key, expanding a %APPDATA% token and
    ''' otherwise falling back to a fixed default path.
    ''' </summary>
    Public Function GetPrefsFolder() As String
        Dim folder As String = ""
        ' prendo il path delle preferenze
        Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not (rKey Is Nothing) Then
            ' If the value is absent, GetValue yields Nothing, and the Nothing check and the later
            ' comparison with "" both treat it as empty.
            folder = rKey.GetValue("PrefsDir")
            rKey.Close()

            ' caso new formato : %APPDATA%\Prirevo\IronPROXT\Prefs\
            If Not folder Is Nothing AndAlso folder.Contains("%APPDATA%") = True Then
                ' For example, "%APPDATA%\Prefs\" becomes the current user's roaming
                ' application-data folder followed by "\Prefs\"; only this token is expanded.
                Dim strAPPDATA As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
                folder = folder.Replace("%APPDATA%", strAPPDATA)
            End If
        End If

        ' VB compares Nothing equal to "", so both a missing key and a missing value land on the
        ' default.
        If (folder = "") Then
            'di default se non impostato
            folder = "C:\IronPROXT\Prefs"
        End If

        Return folder
    End Function

    ''' <summary>
    ''' Opens the key one level at a time, closing each parent as soon as its child is open, and
    ''' reads ApplDir from the last level.
    ''' </summary>
    Public Function GetAppFolder() As String
        Dim folder As String
        ' prendo il path delle preferenze
        Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software")
        ' Starts as Nothing so that any missing level drops through to the default below.
        folder = Nothing
        If Not (rKey Is Nothing) Then
            Dim rSub As Microsoft.Win32.RegistryKey = rKey.OpenSubKey("Prirevo")
            rKey.Close()
            rKey = rSub
            If Not (rKey Is Nothing) Then
                rSub = rKey.OpenSubKey("IronPROXT")
                rKey.Close()
                rKey = rSub
                If Not (rKey Is Nothing) Then
                    folder = rKey.GetValue("ApplDir")
                    rKey.Close()
                End If
            End If
        End If

        If (folder = "") Then
            'di default se non impostato
            folder = "C:\IronPROXT\"
        End If

        Return folder
    End Function

    ''' <summary>
    ''' Reads NormeDir and, when it is missing or empty, falls back to GetAppFolder, which in turn
    ''' has its own default, so a non-empty path is always returned.
    ''' </summary>
    Public Function GetNormeFolder() As String
        Dim folder As String = ""
        ' prendo il path delle preferenze
        Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not (rKey Is Nothing) Then
            folder = rKey.GetValue("NormeDir")
            rKey.Close()
        End If
        If (folder = "") Then
            'di default se non impostato Folder di installazione di IronPROXT
            folder = GetAppFolder()
        End If
        Return folder
    End Function

    ''' <summary>
    ''' Reads the installed edition name from the machine-wide key; a name ending in "PL" gives
    ''' True.
    ''' </summary>
    Public Function IsICVellavik() As Boolean
        Dim bRes As Boolean = False
        Try
            ' prendo il path delle preferenze
            Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            ' If NameVersion is missing, strVersion is Nothing and EndsWith throws; the Catch
            ' turns that into False.
            If Not (rKey Is Nothing) Then
                Dim strVersion As String
                ' prendo la versione installata
                strVersion = rKey.GetValue("NameVersion")
                ' solo versione pl non autocad
                If (strVersion.EndsWith("PL") = True) Then
                    bRes = True
                    ' Exit Try leaves the block at once; bRes already holds the result.
                    Exit Try
                End If
            End If
        Catch ex As Exception

        End Try
        Return bRes
    End Function
    ''' <summary>
    ''' Same lookup as IsICVellavik, but True only for an edition name ending in "ICM"; the two
    ''' checks use different suffixes on the same value.
    ''' </summary>
    Public Function IsICMechanical() As Boolean
        Dim bRes As Boolean = False
        Try
            ' prendo il path delle preferenze
            Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If Not (rKey Is Nothing) Then
                Dim strVersion As String
                ' prendo la versione installata
                strVersion = rKey.GetValue("NameVersion")
                ' solo versione M non autocad
                If (strVersion.EndsWith("ICM") = True) Then
                    ' Reaching this line is the only way bRes becomes True; any exception leaves
                    ' it False.
                    bRes = True
                    Exit Try
                End If
            End If
        Catch ex As Exception

        End Try
        Return bRes
    End Function

    'inizializza i valori del box per l'anello esterno
    Public Sub InitializeSizebox(ByVal shape As Object, ByVal lung As Double, ByVal Width As Double, ByVal alt As Double)
        ' The first sizebox component is used and is not added here.
        With shape.Components(EyeShapeComponentTypes.eSizeboxComponent).Item(1)
            ' Length, width and height are written as given; the caller supplies them already in
            ' scene units.
            .Variable(EyeSizeboxComponentVariables.eBoxLength).Value = lung
            .Variable(EyeSizeboxComponentVariables.eBoxWidth).Value = Width 'larghezza
            .Variable(EyeSizeboxComponentVariables.eBoxHeight).Value = alt 'spessore
            ' Handles visible, colour code and extent-axes flags are all set to 1, and dimensions
            ' are labelled by name.
            .Variable(EyeSizeboxComponentVariables.eHandlesVisible).Value = 1
            .Variable(EyeSizeboxComponentVariables.eColorCode).Value = 1
            .Variable(EyeSizeboxComponentVariables.eHackExtentAxes).Value = 1
            .Variable(EyeSizeboxComponentVariables.eDimensionDisplay).Value = EyeSizeboxDisplayTypes.eDisplayName

            ' Anchoring the link handle at the minimum corner keeps that corner fixed when the box
            ' is resized, so the box grows toward positive X, Y and Z.
            .Variable(EyeSizeboxComponentVariables.eAnchorLinkHandle).Value = EyeSizeboxLinkHandles.eXMin_YMin_ZMin
        End With
    End Sub
    'imposta la rotazione dell'anchor
    Public Sub SetShapeAnchorRotation(ByVal shape As Object, ByVal RotX As Double, ByVal RotY As Double, ByVal RotZ As Double, ByVal RotAngle As Double)
        ' Writes to the anchor component, not the position component; GetShapeRotation reads the
        ' position component, so it does not return values set here.
        With shape.Components(EyeShapeComponentTypes.eAnchorPosition).Item(1)
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationX).Value = RotX
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationY).Value = RotY
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationZ).Value = RotZ
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationAngle).Value = RotAngle
        End With
    End Sub


    'imposta la posizione
    Public Sub SetShapePosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)
        ' Translation is written to the first position component only; rotation variables are left
        ' untouched.
        With shape.Components(EyeShapeComponentTypes.ePosition).Item(1)
            .Variable(EyePositionAndAnchorComponentVariables.eXTranslation).Value = X
            .Variable(EyePositionAndAnchorComponentVariables.eYTranslation).Value = y
            .Variable(EyePositionAndAnchorComponentVariables.eZTranslation).Value = z
        End With
    End Sub

    'ritorna la posizione dello shape
    Public Sub GetShapePosition(ByVal shape As Object, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)
        ' Reads the same three translation variables that SetShapePosition writes, so a set
        ' followed by a get returns the same numbers in local coordinates.
        Dim objPos As Object
        objPos = shape.Components(EyeShapeComponentTypes.ePosition).Item(1)
        X = objPos.Variable(EyePositionAndAnchorComponentVariables.eXTranslation).Value
        Y = objPos.Variable(EyePositionAndAnchorComponentVariables.eYTranslation).Value
        Z = objPos.Variable(EyePositionAndAnchorComponentVariables.eZTranslation).Value
    End Sub

    'RESTITUISCE LA ROTAZIONE DI UNO SHAPE
    Public Sub GetShapeRotation(ByVal shape As Object, ByRef RotX As Double, ByRef RotY As Double, ByRef RotZ As Double, ByRef RotAngle As Double)
        ' Reads axis and angle from the position component, which makes it the counterpart of
        ' SetShapeRotation rather than SetShapeAnchorRotation.
        Dim objPos As Object
        objPos = shape.Components(EyeShapeComponentTypes.ePosition).Item(1)
        RotX = objPos.Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationX).Value
        RotY = objPos.Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationY).Value
        RotZ = objPos.Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationZ).Value
        RotAngle = objPos.Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationAngle).Value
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
        ' Axis components and angle are written as four separate values; the angle's units are
        ' whatever the position component expects.
        With shape.Components(EyeShapeComponentTypes.ePosition).Item(1)
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationX).Value = RotX
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationY).Value = RotY
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationZ).Value = RotZ
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationAngle).Value = RotAngle
        End With
    End Sub
    ' convert from unit to cent
    Public Function PageUnitsToCent(ByVal objPage As Object, ByVal dblValue As Double) As Double
        ' Treats the input as meters and returns centimeters via the page, so 1.5 gives 150.
        Dim tmp As Double
        Dim objUnit As New ICAOCommon.UnitUtils
        tmp = objUnit.ConvertUnits(objPage, dblValue, ICAOCommon.UnitUtils.ICUnit.ic_Meter, ICAOCommon.UnitUtils.ICUnit.ic_Centimeter)
        objUnit = Nothing
        Return tmp
    End Function
    '
    Public Function InchesToPageUnits(ByVal objPage As Object, ByVal dblValue As Double) As Double
        Dim objUnit As New ICAOCommon.UnitUtils
        Dim tmp As Double
        ' Converts inches to meters via the page, so 1 inch yields 0.0254.
        tmp = objUnit.ConvertUnits(objPage, dblValue, ICAOCommon.UnitUtils.ICUnit.ic_ImperialInches, ICAOCommon.UnitUtils.ICUnit.ic_Meter)
        Return tmp
    End Function
    ' gestione del behavior
    Public Sub SetShapeBehavior(ByVal objShape As Object, ByVal strClassID As String)
        ' Makes the shape keep its position on move and do nothing on undeletion or removal, then
        ' binds it to the add-on class given by strClassID.
        Dim objBehavior As Object
        Dim objAddOn As Object
        ' Reuse-or-add: the first behaviour component is edited when one exists, so repeated calls
        ' never create duplicates.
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
            ' Same reuse-or-add rule for the add-on component that carries the class id.
            objAddOn = objShape.Components(EyeShapeComponentTypes.eAddOn).Add
        Else : objAddOn = objShape.Components(EyeShapeComponentTypes.eAddOn).Item(1)
        End If
        objAddOn.Variable(EyeAddOnComponentVariables.eClassID).Value = strClassID

    End Sub
    ''' <summary>
    ''' Removes the first behaviour and first add-on component when present; a shape without them is
    ''' left as is.
    ''' </summary>
    Public Sub ResetShapeBehavior(ByVal objShape As Object)
        Dim objBehavior As Object
        Dim objAddOn As Object
        ' Count guards keep Item(1) from being called on an empty collection.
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
    Public Function XformIZElementToTShape(ByVal objPage As Object, ByVal cIZElem As interop.ICApiIronCAD.IZElement) As Object
        ' Maps an API element to its page shape by selecting it and reading the page's shape
        ' selection, then puts the user's earlier selection back.
        Dim piSelMgr As interop.ICApiIronCAD.IZSelectionMgr
        Dim piSceneDoc As interop.ICApiIronCAD.IZSceneDoc
        Dim piSelArray As interop.ICApiIronCAD.IZArray = Nothing
        Dim piSelElem As interop.ICApiIronCAD.IZElement = Nothing
        Dim nCount As Long
        Dim objShape As Object = Nothing


        ' The scene document is taken from the element itself rather than the active document.
        piSceneDoc = CType(cIZElem.OwningDoc, interop.ICApiIronCAD.IZSceneDoc)
        Try
            piSelMgr = piSceneDoc.SelectionMgr

            If Not piSelMgr Is Nothing Then
                ' Save the current selection
                piSelArray = piSelMgr.GetSelectedElementsZArray()
            End If

            ' Select the element
            piSelMgr.RemoveAllFromSelection()

            ' After clearing, the element is the only selected item, so the first shape in the
            ' page's selection is the one sought.
            piSelMgr.AddElementToSelection(cIZElem, True)

            ' Find the newly created shape
            Dim objSelection As Object
            ' Only shapes are counted; if the element is not a shape, the selection is empty and
            ' Nothing is returned.
            objSelection = objPage.SelectedItems(EyeSelectedItemsTypes.eShapesOnly)

            ' With several shapes selected, the first one wins.
            If objSelection.Count > 0 Then
                objShape = objSelection.item(1)
            End If

            ' Restore the selection
            piSelMgr.RemoveAllFromSelection()
            ' Count is returned through its argument; the saved elements are added back in their
            ' original order, from 0 to nCount - 1.
            piSelArray.Count(nCount)

            If nCount > 0 Then
                Dim i As Integer
                For i = 0 To nCount - 1
                    piSelArray.Get(i, piSelElem)
                    piSelMgr.AddElementToSelection(piSelElem, True)
                Next i
            End If
        Catch ex As Exception

        End Try
        ' Any error inside the Try, including one while restoring the selection, is swallowed, and
        ' objShape holds whatever was found before it.
        Return objShape
    End Function
    ''' <summary>
    ''' XformShapeToIZElement - converts Eyeshape to IZElement
    ''' </summary>
    ''' <param name="objShape"> shape to be converted</param>
    ''' <returns>the IZElement that corresponds to the eyeshape</returns>
    ''' <remarks>uses IronCAD COM API</remarks>
    Public Function XformShapeToIZElement(ByVal objShape As Object) As interop.ICApiIronCAD.IZElement
        ' Up to the tree-shape lookup, errors propagate to the caller; after the On Error Resume
        ' Next below they are skipped.
        On Error GoTo 0
        Dim piElement As interop.ICApiIronCAD.IZElement = Nothing

        Dim objSelection As Object = objShape.application.activePage.SelectedItems(EyeSelectedItemsTypes.eShapesOnly)
        Dim objTreeShape As Object


        ' Searches the whole tree from the page's root shape, since the tree shape holds the
        ' system id the API needs.
        objTreeShape = XFormShapeToTreeShape(objShape.application.activePage.shape.ChildShapes, objShape)

        If objTreeShape Is Nothing Then
            Exit Function
        End If

        Dim lSystemID As Long
        Dim piUnk As Object
        Dim piIronCAD As interop.ICApiIronCAD.IZBaseApp
        Dim piSceneDoc As interop.ICApiIronCAD.IZSceneDoc
        Dim piSceneDocUtil As interop.ICApiIronCAD.IZSceneDocUtility


        ' The tree shape's tsid is the id GetElementById expects; it is read before error
        ' suppression begins, so a shape without it raises an error.
        lSystemID = CLng(objTreeShape.tsid)

        On Error Resume Next
        ' Tries the IronCAD application object first and the Inovate one second; with errors
        ' suppressed, a missing property leaves piUnk Nothing.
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
        ' Ids of zero or below are not looked up, and the function returns Nothing.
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
        ' Depth-first search through tree shapes for the one whose InstanceShape is the same
        ' object as pShape.
        Dim pTShape As Object = Nothing

        If Not pChildShapes Is Nothing Then
            Dim count As Long

            Dim i As Long
            count = CLng(pChildShapes.Count)

            ' Collections here are 1-based, so the loop runs from 1 to Count.
            For i = 1 To count
                ' Is compares object identity, so only the very same shape object matches, not an
                ' equal copy.
                If pChildShapes.Item(i).InstanceShape Is pShape Then
                    pTShape = pChildShapes.Item(i)
                    Exit For
                End If
                If Not pTShape Is Nothing Then
                    Exit For
                End If

                ' Only parts and assemblies are searched further; the first match found in a
                ' subtree ends the loop.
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

    ''' <summary>
    ''' Builds a path of names from the outermost parent down to the shape, joined by carriage
    ''' returns (Chr(13)).
    ''' </summary>
    Public Function GetShapePathName(ByVal objShape As Object) As String
        Dim strPath As String
        Dim objSceneUtil As New ICAOCommon.SceneUtils
        Dim shapeParent As Object
        ' The shape's own name is always included, even when it has no parent.
        strPath = objShape.name
        shapeParent = objShape
        Dim lShapeID As Long
        ' Climbs one parent per pass and stops when a parent is missing or has SystemID 0, so the
        ' root is left out; for example, shape "B" under "A" under the root gives "A" & Chr(13) &
        ' "B".
        Do
            lShapeID = 0
            shapeParent = objSceneUtil.GetShapeParent(shapeParent)
            If Not shapeParent Is Nothing Then
                lShapeID = shapeParent.SystemID
                If (lShapeID > 0) Then strPath = shapeParent.Name & Chr(13) & strPath
            End If
        Loop While (lShapeID > 0)

        GetShapePathName = strPath
        objSceneUtil = Nothing
    End Function

    ''' <summary>
    ''' Date.Now.Ticks counts 100-nanosecond units, so dividing by 60 gives a value that changes
    ''' every 6 microseconds; calls within the same 6 microseconds return the same number.
    ''' </summary>
    Public Function GenerateUniqueID() As Long
        ' serve solo ad un controllo di esistenza del file
        Return (Date.Now.Ticks / 60)
    End Function

    ''' <summary>
    ''' Returns the shape's global matrix by starting from its position transform and multiplying in
    ''' each ancestor's sizebox-to-parent transform.
    ''' </summary>
    Public Function GetGlobalMtrxOfShape(ByVal objShape As Object) As ICAOCommon.ICMatrix4d
        Dim objICShape As New ICAOCommon.ICShape
        Dim objSceneUtil As New ICAOCommon.SceneUtils
        objICShape.Shape = objShape
        ' Starts from the shape's own position transform, which is then accumulated in place.
        Dim objAnchorMtrx As ICAOCommon.ICMatrix4d = objICShape.PositionTransform
        Dim shapeParent As Object
        ' caso di copy, la root riporterebbe le coordinate relative, non è corretto
        ' devo partire dal padre di RootShape
        shapeParent = objShape
        ' Each pass moves up one parent while the current shape has a non-zero SystemID and
        ' multiplies in that parent's transform; the loop ends once a shape with SystemID 0 has
        ' been multiplied in.
        Do
            If shapeParent.SystemID <> 0 Then
                shapeParent = objSceneUtil.GetShapeParent(shapeParent)
                objICShape.Shape = shapeParent
            End If
            ' If the starting shape itself has SystemID 0, it is not replaced, and its own
            ' sizebox-to-parent transform is multiplied in once.
            Dim objSizeboxToParent As ICAOCommon.ICMatrix4d = objICShape.SizeboxToParentTransform
            objAnchorMtrx.MultiplySelfByMatrix(objSizeboxToParent)
        Loop While (shapeParent.SystemID <> 0)
        objSceneUtil = Nothing
        objICShape = Nothing
        Return objAnchorMtrx
    End Function
    ''' <summary>
    ''' Returns the anchor transform of the shape alone, with no parent transforms applied.
    ''' </summary>
    Public Function GetAnchorMtrx(ByVal shape As Object) As ICAOCommon.ICMatrix4d
        Dim objICShape As New ICAOCommon.ICShape
        objICShape.Shape = shape
        Dim objAnchorMtrx As ICAOCommon.ICMatrix4d = objICShape.AnchorTransform
        objICShape = Nothing
        Return objAnchorMtrx
    End Function

    ' imposta utilizzando quelle del test
    Public Sub SetSurfacePreview(ByVal objShape As Object)
        ' Colours the first surface component red at 50 transparency; a Nothing shape is ignored.
        If Not objShape Is Nothing Then
            ' Set custom preview options for shape
            Dim objSurfaces As Object
            Dim objNewSurface As Object
            Dim objCompo As Object
            ' Reuse-or-add on surfaces, so the first surface is recoloured rather than a new one
            ' stacked.
            objSurfaces = objShape.Components(EyeShapeComponentTypes.eSurfaces)

            If objSurfaces.Count = 0 Then
                objNewSurface = objSurfaces.Add
            Else : objNewSurface = objSurfaces.Item(1)
            End If
            objCompo = objNewSurface.SurfaceFinish
            ' RGB(255, 0, 0) is pure red.
            objCompo.SurfaceColor = RGB(255, 0, 0)
            objCompo.Transparency = 50
            ' Update is needed to show the change on screen.
            objShape.Update()
        End If
    End Sub
    ''' <summary>
    ''' Counterpart of SetSurfacePreview: sets colour 0, which is black, and transparency 0 on the
    ''' same first surface.
    ''' </summary>
    Public Sub SetSurfaceNormal(ByVal objShape As Object)
        If Not objShape Is Nothing Then
            ' Set custom preview options for shape
            Dim objSurfaces As Object
            Dim objNewSurface As Object
            Dim objCompo As Object
            objSurfaces = objShape.Components(EyeShapeComponentTypes.eSurfaces)

            If objSurfaces.Count = 0 Then
                objNewSurface = objSurfaces.Add
            Else : objNewSurface = objSurfaces.Item(1)
            End If
            objCompo = objNewSurface.SurfaceFinish
            objCompo.SurfaceColor = 0
            objCompo.Transparency = 0
            objShape.Update()
        End If
    End Sub

    ' vers nuova che fa riferimento alla globale
    Public Sub GetShapeGlobalPosition(ByVal shape As Object, ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)


        ' Computes global translation with the same parent walk as GetGlobalMtrxOfShape, then
        ' extracts only the translation.
        Dim objICShape As New ICAOCommon.ICShape
        Dim objSceneUtil As New ICAOCommon.SceneUtils
        objICShape.Shape = shape
        ' Position transform as the starting matrix, matching GetGlobalMtrxOfShape, so both give
        ' the same translation.
        Dim objAnchorMtrx As ICAOCommon.ICMatrix4d = objICShape.PositionTransform
        Dim shapeParent As Object
        ' caso di copy, la root riporterebbe le coordinate relative, non è corretto
        ' devo partire dal padre di RootShape
        shapeParent = shape
        ' Climbs parents until one with SystemID 0 has been applied; each ancestor contributes its
        ' sizebox-to-parent transform once.
        Do
            If shapeParent.SystemID <> 0 Then
                shapeParent = objSceneUtil.GetShapeParent(shapeParent)
                objICShape.Shape = shapeParent
            End If
            Dim objSizeboxToParent As ICAOCommon.ICMatrix4d = objICShape.SizeboxToParentTransform
            objAnchorMtrx.MultiplySelfByMatrix(objSizeboxToParent)
        Loop While (shapeParent.SystemID <> 0)


        ' Ottengo i parametri di traslazione 
        objAnchorMtrx.GetTranslation(dx, dy, dz)
    End Sub
    ''' <summary>
    ''' Global rotation as axis and angle, from the same parent walk as GetShapeGlobalPosition.
    ''' </summary>
    Public Sub GetShapeGlobalRotation(ByVal shape As Object, ByRef drx As Double, ByRef dry As Double, ByRef drz As Double, ByRef drangle As Double)


        Dim objICShape As New ICAOCommon.ICShape
        Dim objSceneUtil As New ICAOCommon.SceneUtils
        objICShape.Shape = shape
        ' Starts from the anchor transform, unlike the position walk, which starts from the
        ' position transform.
        Dim objAnchorMtrx As ICAOCommon.ICMatrix4d = objICShape.AnchorTransform
        Dim shapeParent As Object
        ' caso di copy, la root riporterebbe le coordinate relative, non è corretto
        ' devo partire dal padre di RootShape
        shapeParent = shape
        Do
            If shapeParent.SystemID <> 0 Then
                shapeParent = objSceneUtil.GetShapeParent(shapeParent)
                objICShape.Shape = shapeParent
            End If
            Dim objSizeboxToParent As ICAOCommon.ICMatrix4d = objICShape.SizeboxToParentTransform
            objAnchorMtrx.MultiplySelfByMatrix(objSizeboxToParent)
        Loop While (shapeParent.SystemID <> 0)




        ' Extracts axis and angle from the accumulated matrix into the four ByRef outputs.
        objAnchorMtrx.GetAxisAndAngle(drx, dry, drz, drangle)
    End Sub
    ' test set positiontri ball
    Public Sub SetTriBallPosition(ByVal shape As Object, ByVal x As Double, ByVal Y As Double, ByVal z As Double)
        ' Places the first TriBall component, adding one if the shape has none.
        Dim objTRiBall As Object
        ' Reuse-or-add, so repeated calls move the same TriBall.
        If shape.Components(EyeShapeComponentTypes.eTriBall).Count > 0 Then
            objTRiBall = shape.Components(EyeShapeComponentTypes.eTriBall).Item(1)
        Else
            objTRiBall = shape.Components(EyeShapeComponentTypes.eTriBall).Add
        End If
        objTRiBall.Variable(EyeTriBallComponentVariables.eXTranslation).value = x
        objTRiBall.Variable(EyeTriBallComponentVariables.eYTranslation).value = Y
        objTRiBall.Variable(EyeTriBallComponentVariables.eZTranslation).value = z
    End Sub

    ''' <summary>
    ''' resetta interattori 
    ''' </summary>
    ''' <param name="objPage"></param>
    ''' <remarks>per risolvere il problema che con 2015 non funziona correttamente il lancio da chiave di registro</remarks>
    Public Sub ResetInteractor(ByVal objPage As Object)
        ' perchè spesso ci sono problem con il riferimento, ad alcuni esterall ti
        On Error Resume Next
        ' With On Error Resume Next active, every failing call is skipped, and the Nothing checks
        ' below decide whether to go on.
        Dim objApp As Object
        ' Tries the IronCAD application first and the Inovate one second, as XformShapeToIZElement
        ' does.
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
        ' Clears the selection before the interactor is made, so it starts with nothing selected.
        piSelMgr.RemoveAllFromSelection()
        Dim piScreenIntr As interop.ICApiIronCAD.IZInteractor
        ' The interactor comes from the selection manager; if none is returned, the sub leaves
        ' without starting it.
        piScreenIntr = piSelMgr.CreateInteractor
        If piScreenIntr Is Nothing Then
            Exit Sub
        End If
        ' Started and at once stopped; no other call is made on it.
        piScreenIntr.Start()
        piScreenIntr.Stop()
        piScreenIntr = Nothing
        piIronCAD = Nothing
        On Error GoTo 0
    End Sub


    ''' <summary>
    ''' Any array index listed in IndexesNotToConvert is copied unchanged instead of being
    ''' converted from millimeters to meters.
    ''' </summary>
    Public Sub ConverArrayFromMMToScene(ByVal objPage As Object, ByVal dblFromArray() As Double, ByRef dblToArray() As Double, ByVal ParamArray IndexesNotToConvert() As Double)
        ' Copies dblFromArray into dblToArray, converting millimeters to meters except at the
        ' indexes listed.
        Dim iLow As Long
        Dim iUp As Long
        Dim lb As Long
        Dim ub As Long
        Dim i As Long
        Dim j As Long
        Dim bConvert As Boolean

        ' Bounds of the excluded-index list; an empty ParamArray has UBound below LBound, so the
        ' inner loop never runs and every entry is converted.
        iLow = LBound(dblFromArray)
        iUp = UBound(dblFromArray)
        lb = LBound(IndexesNotToConvert)
        ub = UBound(IndexesNotToConvert)
        ' ReDim drops whatever dblToArray held and sizes it from 0 to the source upper bound.
        ReDim dblToArray(iUp)
        ' Every source index is written, converted unless listed in IndexesNotToConvert.
        For i = iLow To iUp
            ' For example, with a 4-element source and IndexesNotToConvert = {2}, indexes 0, 1 and
            ' 3 are divided by 1000 and index 2 is copied unchanged.
            bConvert = True
            ' Each listed index is checked for every element; a repeated entry has the same effect
            ' as a single one.
            For j = lb To ub
                If i = IndexesNotToConvert(j) Then bConvert = False
            Next
            If bConvert Then
                dblToArray(i) = ConvertMMtoScene(objPage, dblFromArray(i))
            Else
                ' Debug.Print only writes in debug builds; the copy below happens either way.
                Debug.Print("Unit Not Converted : " & i)
                dblToArray(i) = dblFromArray(i)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Millimeters to meters via the page, so 25 becomes 0.025.
    ''' </summary>
    Public Function ConvertMMtoScene(ByVal objPage As Object, ByVal value As Double) As Double
        Dim tmp As Double
        Dim objUnit As New ICAOCommon.UnitUtils
        tmp = objUnit.ConvertUnits(objPage, value, ICAOCommon.UnitUtils.ICUnit.ic_Millimeters, ICAOCommon.UnitUtils.ICUnit.ic_Meter)
        objUnit = Nothing
        Return tmp
    End Function

    ''' <summary>
    ''' Delegates to SceneUtils and returns its history object unchanged.
    ''' </summary>
    Public Function GetShapeHistory(ByVal Shape As Object) As Object
        Dim objSceneUtil As New SceneUtils
        GetShapeHistory = objSceneUtil.GetShapeHistory(Shape)
        objSceneUtil = Nothing
    End Function

    ''' <summary>
    ''' Writes three sizebox variable indexes on the component returned by ICShape.Component for
    ''' eUDC, each set to 1.
    ''' </summary>
    Public Sub TurnOffSizeboxHandles(ByVal Shape As Object)
        Dim TBCompo As Object
        Dim objIC As New ICAOCommon.ICShape

        objIC.Shape = Shape
        ' The True argument is passed to ICShape.Component along with the component type.
        TBCompo = objIC.Component(EyeShapeComponentTypes.eUDC, True)

        TBCompo.Variable(EyeSizeboxComponentVariables.eHandlesVisible).value = 1
        TBCompo.Variable(EyeSizeboxComponentVariables.eState).value = 1
        TBCompo.Variable(EyeSizeboxComponentVariables.eSceneState).value = 1


        objIC = Nothing
    End Sub

    ''' <summary>
    ''' From height h and length L, works out two radii and returns the second radius divided by the
    ''' chord.
    ''' </summary>
    Public Function GetEllipticalRatio(ByVal dblHeight As Double, ByVal dblLength As Double) As Double

        Dim dblRadiusOne As Double
        Dim A As Double
        Dim dblB As Double
        Dim dblC As Double
        Dim dblRadiusTwo As Double
        Dim dblChord As Double
        Dim dblRoot1 As Double

        ' Give the height and the base of the path, return the ratio of the radius to the base of an ellipse

        Debug.Print("GetEllipticalRatio(" & dblHeight & "," & dblLength & ")")

        ' Both inputs must be positive, since the first radius divides by 2 * dblHeight.
        Debug.Assert(dblHeight > 0 And dblLength > 0)

        ' First radius (L^2 + h^2) / (2h); for h = 1, L = 1 this gives 1.
        dblRadiusOne = (dblLength ^ 2 + dblHeight ^ 2) / (2 * dblHeight)

        ' Chord is the straight-line distance sqrt(h^2 + L^2); for h = 1, L = 1 this gives about
        ' 1.4142.
        dblChord = (dblHeight ^ 2 + dblLength ^ 2) ^ 0.5

        A = 1
        dblB = -2 * (dblRadiusOne)
        dblC = (dblChord / 2) ^ 2
        ' Smaller root of x^2 - 2R1*x + (chord/2)^2 = 0; with R1 = 1 and (chord/2)^2 = 0.5 it is
        ' (2 - sqrt 2) / 2, about 0.2929.
        dblRoot1 = (-dblB - ((dblB ^ 2 - 4 * A * dblC) ^ 0.5)) / (2 * A)
        dblRadiusTwo = dblRoot1


        ' For h = 1, L = 1 the ratio is 0.2929 / 1.4142, about 0.2071.
        Return (dblRadiusTwo / dblChord)

    End Function

    ''' <summary>
    ''' Selects the shape through its tree shape, replacing the current selection; a shape not found
    ''' in the tree changes nothing.
    ''' </summary>
    Public Sub SelectShapeInScene(ByVal objShape As Object)
        Dim objTreeShape As Object
        objTreeShape = XFormShapeToTreeShape(objShape.application.activePage.shape.ChildShapes, objShape)
        If Not objTreeShape Is Nothing Then
            ' select void localization
            objShape.application.activePage.SelectItem(objTreeShape, EyeSelectActionType.eReplaceList)
            ' Page update so the new selection is drawn.
            objShape.application.activePage.Update()
        End If
    End Sub
    ''' <summary>
    ''' Any given unit to meters via the page; ConvertFromPageUnitToUnit is its reverse.
    ''' </summary>
    Public Function ConvertToSceneUnit(ByVal objPage As Object, ByVal value As Double, ByVal iUnit As ICAOCommon.UnitUtils.ICUnit) As Double
        Dim tmp As Double
        Dim objUnit As New ICAOCommon.UnitUtils
        tmp = objUnit.ConvertUnits(objPage, value, iUnit, ICAOCommon.UnitUtils.ICUnit.ic_Meter)
        objUnit = Nothing
        Return tmp
    End Function
    ''' <summary>
    ''' Meters to the given unit, so a round trip through ConvertToSceneUnit returns the starting
    ''' value.
    ''' </summary>
    Public Function ConvertFromPageUnitToUnit(ByVal objPage As Object, ByVal value As Double, ByVal iUnit As ICAOCommon.UnitUtils.ICUnit) As Double
        Dim tmp As Double
        Dim objUnit As New ICAOCommon.UnitUtils
        tmp = objUnit.ConvertUnits(objPage, value, ICAOCommon.UnitUtils.ICUnit.ic_Meter, iUnit)
        objUnit = Nothing
        Return tmp
    End Function

    ''' <summary>
    ''' Stores the strings as one value on the first external-variables component, each followed by
    ''' "|".
    ''' </summary>
    Public Sub SetCustomDataFileData(ByVal objShape As Object, ByVal strData() As String)
        Dim objCustomData As Object
        ' Reuse-or-add, so the data always goes to the first external-variables component.
        If (objShape.Components(EyeShapeComponentTypes.eExternalVariables).Count = 0) Then
            objCustomData = objShape.Components(EyeShapeComponentTypes.eExternalVariables).add
        Else
            objCustomData = objShape.Components(EyeShapeComponentTypes.eExternalVariables).item(1)
        End If
        ' Nothing or an empty array is stored as "", which GetCustomDataFileData reads back as
        ' Nothing.
        Dim strCustomData As String = ""
        If (Not strData Is Nothing) Then
            If (strData.Length > 0) Then
                Dim i As Integer
                ' For example, {"a", "b"} is stored as "a|b|"; strings that contain "|" themselves
                ' do not come back as they went in.
                For i = 0 To strData.Length - 1
                    strCustomData = strCustomData & strData(i) & "|"
                Next

            End If
        End If
        ' The second argument, 125, selects the stored value and must match the one used in
        ' GetCustomDataFileData.
        objCustomData.Variable(EyeVariableComponentVariables.eVariableValue, 125).Value = strCustomData
    End Sub

    ''' <summary>
    ''' Reads back what SetCustomDataFileData stored, split on "|".
    ''' </summary>
    Public Function GetCustomDataFileData(ByVal objShape As Object) As String()
        Dim objCustomData As Object
        Dim Result As String() = Nothing
        ' A shape with no external-variables component gives Nothing, not an empty array.
        If (objShape.Components(EyeShapeComponentTypes.eExternalVariables).Count > 0) Then
            objCustomData = objShape.Components(EyeShapeComponentTypes.eExternalVariables).item(1)
            Dim strCustomData As String
            strCustomData = objCustomData.Variable(EyeVariableComponentVariables.eVariableValue, 125).Value
            ' An empty stored value also gives Nothing.
            If (strCustomData <> "") Then
                ' Because each element was followed by "|", the result has one extra empty string
                ' at the end: "a|b|" gives {"a", "b", ""}.
                Result = strCustomData.Split("|")
            End If
        End If
        Return Result
    End Function
End Module
