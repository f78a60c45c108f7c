Imports ICAOCommon
Imports ICAOCommon.UnitUtils
Imports IronCADCOMInterop

''' <summary>
''' Shared helpers of the retaining rings. The bodies are those of the bearings' Utils (017), the
''' material folder and matrix reading those of the gears' Utils (022, the translation kept in
''' model units as the shapes take it); the ring test, the unit
''' conversion and the matrix print are this part's own. Shapes are late-bound objects, and the
''' first component of each type is used.
''' </summary>
Module Utils
    'Serve ad impostare la lingua attiva, di default è impostata E_us, nella funzione set non dobbiamo effettuare controlli particolari, ma impostare semplicemente
    ' la lingua corrente.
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

    Public Function GetNormeFolder() As String
        Dim folder As String = ""
        ' prendo il path delle preferenze
        Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not (rKey Is Nothing) Then
            folder = rKey.GetValue("NormeDir")
        End If
        ' An empty or absent value falls back to the install folder from GetAppFolder.
        If (folder = "") Then
            'di default se non impostato Folder di installazione di IronPROXT
            folder = GetAppFolder()
        End If
        Return folder
    End Function

    Public Function GetLibraryDataFolder(ByVal iIDNorma As Integer) As String
        Dim strNormeFolder As String = GetNormeFolder()
        Dim folder As String = ""
        Dim iniFolder As String = Nothing
        ' prendo il path delle preferenze
        Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\" & PartKey & "\\")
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
        Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\" & PartKey & "\\")
        If Not (rKey Is Nothing) Then
            ' prendo la cartella dati della libraria corrente
            iniFolder = rKey.GetValue("Data#" & iIDFamily)
            ' The value is returned as read. When the Bearings key exists but the value does not,
            ' the result is Nothing. The default applies only when the key itself is absent.
            folder = iniFolder
        Else
            'di default se non impostato
            iniFolder = PartKey & "\"
            folder = iniFolder
        End If
        Return folder
    End Function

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
                    bRes = True
                    Exit Try
                End If
            End If
        Catch ex As Exception

        End Try
        Return bRes
    End Function

    Public Function GetLibraryINIFile(ByVal iIDFamily As Integer) As String
        Dim folder As String = ""
        Dim iniFile As String = ""
        ' prendo il path delle preferenze
        Dim rKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\" & PartKey & "\\")
        If Not (rKey Is Nothing) Then
            ' prendo il file Ini della libraria corrente
            iniFile = rKey.GetValue("File INI#" & iIDFamily)
            ' Same rule as GetLibraryCompFolder: the default file name is used only when the
            ' Bearings key is absent.
            folder = iniFile
        Else
            'di default se non impostato
            iniFile = PartKey & ".ini"
            folder = iniFile
        End If
        Return folder
    End Function

    'inizializza i valori del box per l'anello esterno
    Public Sub InitializeSizebox(ByVal shape As Object, ByVal lung As Double, ByVal Width As Double, ByVal alt As Double)
        ' The first sizebox component is used and is not added here.
        With shape.Components(EyeShapeComponentTypes.eSizeboxComponent).Item(1)
            .Variable(EyeSizeboxComponentVariables.eBoxLength).Value = lung
            .Variable(EyeSizeboxComponentVariables.eBoxWidth).Value = Width 'larghezza
            .Variable(EyeSizeboxComponentVariables.eBoxHeight).Value = alt 'spessore
            .Variable(EyeSizeboxComponentVariables.eHandlesVisible).Value = 1
            .Variable(EyeSizeboxComponentVariables.eColorCode).Value = 1
            .Variable(EyeSizeboxComponentVariables.eHackExtentAxes).Value = 1
            .Variable(EyeSizeboxComponentVariables.eDimensionDisplay).Value = EyeSizeboxDisplayTypes.eDisplayName

            .Variable(EyeSizeboxComponentVariables.eAnchorLinkHandle).Value = EyeSizeboxLinkHandles.eXMin_YMin_ZMin
        End With
    End Sub

    'imposta la rotazione dell'anchor
    Public Sub SetShapeAnchorRotation(ByVal shape As Object, ByVal RotX As Double, ByVal RotY As Double, ByVal RotZ As Double, ByVal RotAngle As Double)
        ' This writes the anchor component, while SetShapeRotation writes the position component.
        ' The rotation is the axis (RotX, RotY, RotZ) plus RotAngle.
        With shape.Components(EyeShapeComponentTypes.eAnchorPosition).Item(1)
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationX).Value = RotX
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationY).Value = RotY
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationZ).Value = RotZ
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationAngle).Value = RotAngle
        End With
    End Sub

    'imposta la posizione
    Public Sub SetShapePosition(ByVal shape As Object, ByVal X As Double, ByVal y As Double, ByVal z As Double)
        With shape.Components(EyeShapeComponentTypes.ePosition).Item(1)
            .Variable(EyePositionAndAnchorComponentVariables.eXTranslation).Value = X
            .Variable(EyePositionAndAnchorComponentVariables.eYTranslation).Value = y
            .Variable(EyePositionAndAnchorComponentVariables.eZTranslation).Value = z
        End With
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

    ' gestione del behavior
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

    Public Function GenerateUniqueID() As Long
        ' serve solo ad un controllo di esistenza del file
        Return (Date.Now.Ticks / 60)
    End Function

    ' imposta utilizzando quelle del test
    Public Sub SetSurfacePreview(ByVal objShape As Object)
        If Not objShape Is Nothing Then
            ' Set custom preview options for shape
            Dim objSurfaces As Object
            Dim objNewSurface As Object
            Dim objCompo As Object
            objSurfaces = objShape.Components(EyeShapeComponentTypes.eSurfaces)

            ' The first surface component is reused if present; otherwise one is added.
            If objSurfaces.Count = 0 Then
                objNewSurface = objSurfaces.Add
            Else : objNewSurface = objSurfaces.Item(1)
            End If
            objCompo = objNewSurface.SurfaceFinish
            objCompo.SurfaceColor = RGB(255, 0, 0)
            objCompo.Transparency = 50
            objShape.Update()
        End If
    End Sub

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

    ' test set positiontri ball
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

    ''' <summary>
    ''' resetta interattori 
    ''' </summary>
    ''' <param name="objPage"></param>
    ''' <remarks>per risolvere il problema che con 2015 non funziona correttamente il lancio da chiave di registro</remarks>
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
    Private Function IsPartShape(ByVal objShape As Object) As Boolean
        ' A ring holds "IronPRO"/PartKey in the string slots 0-1 of its first user-defined
        ' component, with 0 in property slot 0 (as Seeger.SetData writes them).
        If objShape.Components(EyeShapeComponentTypes.eUserDefinedComponent).Count = 0 Then Return False
        Dim objVar As Object = objShape.Components(EyeShapeComponentTypes.eUserDefinedComponent).Item(1)
        Return objVar.Variable(EyeVariableComponentVariables.eCustomStringVariable, 0).Value = "IronPRO" And _
            objVar.Variable(EyeVariableComponentVariables.eCustomStringVariable, 1).Value = PartKey And _
            objVar.Variable(EyeVariableComponentVariables.eComponentPropertyVariable, 0).Value = 0
    End Function

    Public Function ConvertUnit(ByVal objPage As Object, ByVal value As Double, ByVal iFromUnit As ICAOCommon.UnitUtils.ICUnit, ByVal iToUnit As ICAOCommon.UnitUtils.ICUnit) As Double
        Return New ICAOCommon.UnitUtils().ConvertUnits(objPage, value, iFromUnit, iToUnit)
    End Function

    Public Sub printMatrix(ByVal cMtrx As ICAOCommon.ICMatrix4d, Optional ByVal strName As String = "")
        Debug.Print("**** Matrix of " & strName & " ***")
        Debug.Print(cMtrx.Value(0, 0) & "   " & cMtrx.Value(0, 1) & "   " & cMtrx.Value(0, 2) & "   " & cMtrx.Value(0, 3))
        Debug.Print(cMtrx.Value(1, 0) & "   " & cMtrx.Value(1, 1) & "   " & cMtrx.Value(1, 2) & "   " & cMtrx.Value(1, 3))
        Debug.Print(cMtrx.Value(2, 0) & "   " & cMtrx.Value(2, 1) & "   " & cMtrx.Value(2, 2) & "   " & cMtrx.Value(2, 3))
        Debug.Print(cMtrx.Value(3, 0) & "   " & cMtrx.Value(3, 1) & "   " & cMtrx.Value(3, 2) & "   " & cMtrx.Value(3, 3))
        Debug.Print("")
        Debug.Print("")
    End Sub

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

    Public Sub SetCustomDataFileData(ByVal objShape As Object, ByVal strData() As String)
        Dim objCustomData As Object
        ' The custom data component is added if absent. The readers in this module never add it.
        If (objShape.Components(EyeShapeComponentTypes.eExternalVariables).Count = 0) Then
            objCustomData = objShape.Components(EyeShapeComponentTypes.eExternalVariables).add
        Else
            objCustomData = objShape.Components(EyeShapeComponentTypes.eExternalVariables).item(1)
        End If
        Dim strCustomData As String = ""
        If (Not strData Is Nothing) Then
            If (strData.Length > 0) Then
                Dim i As Integer
                For i = 0 To strData.Length - 1
                    ' Every item gets a trailing "|", so {"a", "b"} is stored as "a|b|". An item
                    ' that itself contains "|" comes back as several items.
                    strCustomData = strCustomData & strData(i) & "|"
                Next

            End If
        End If
        ' GetCustomDataFileData reads the same value slot 125. A Nothing or empty array stores "".
        objCustomData.Variable(EyeVariableComponentVariables.eVariableValue, 125).Value = strCustomData
    End Sub

    Public Function GetCustomDataFileData(ByVal objShape As Object) As String()
        Dim objCustomData As Object
        Dim Result As String() = Nothing
        If (objShape.Components(EyeShapeComponentTypes.eExternalVariables).Count > 0) Then
            objCustomData = objShape.Components(EyeShapeComponentTypes.eExternalVariables).item(1)
            Dim strCustomData As String
            strCustomData = objCustomData.Variable(EyeVariableComponentVariables.eVariableValue, 125).Value
            If (strCustomData <> "") Then
                ' Because of the trailing separator the result ends with an empty item: "a|b|"
                ' gives {"a", "b", ""}. An empty slot, or a shape without custom data, returns
                ' Nothing rather than an empty array.
                Result = strCustomData.Split("|")
            End If
        End If
        Return Result
    End Function

    Public Function GetMaterialFolder() As String
        Dim strMaterialPath As String
        strMaterialPath = ""
        Dim oKey As Microsoft.Win32.RegistryKey
        oKey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If Not oKey Is Nothing Then
            strMaterialPath = CStr(oKey.GetValue("MaterialDir"))
        End If
        If strMaterialPath = "" Then
            ' The suffix is appended directly, so NormeDir or ApplDir must end with a backslash.
            ' The built-in default does.
            strMaterialPath = GetNormeFolder() + "Norme\Materials\"
        End If
        GetMaterialFolder = strMaterialPath
    End Function

    ''' <summary>
    ''' mtx must hold at least 16 values in row order. Only the translation row (indices 12 to 14)
    ''' is converted from system to scene units. The rotation and scale terms and index 15 are
    ''' copied unchanged.
    ''' </summary>
    Public Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object) As ICMatrix4d
        Dim dblData(3, 3) As Double
        Dim cUnitsUtils As UnitUtils = New UnitUtils
        Dim objFinalMtrx As ICMatrix4d = New ICMatrix4d
        cUnitsUtils.Page = objPage

        dblData(0, 0) = mtx(0)
        dblData(0, 1) = mtx(1)
        dblData(0, 2) = mtx(2)
        dblData(0, 3) = mtx(3)

        dblData(1, 0) = mtx(4)
        dblData(1, 1) = mtx(5)
        dblData(1, 2) = mtx(6)
        dblData(1, 3) = mtx(7)

        dblData(2, 0) = mtx(8)
        dblData(2, 1) = mtx(9)
        dblData(2, 2) = mtx(10)
        dblData(2, 3) = mtx(11)

        ' The page is set on the converter above, and Nothing is passed as the page for each call.
        dblData(3, 0) = cUnitsUtils.ConvertUnits(Nothing, mtx(12), ICUnit.icSystemUnit, ICUnit.ICModelUnits)
        dblData(3, 1) = cUnitsUtils.ConvertUnits(Nothing, mtx(13), ICUnit.icSystemUnit, ICUnit.ICModelUnits)
        dblData(3, 2) = cUnitsUtils.ConvertUnits(Nothing, mtx(14), ICUnit.icSystemUnit, ICUnit.ICModelUnits)
        dblData(3, 3) = mtx(15)

        objFinalMtrx.SetMatrix(dblData)

        Return objFinalMtrx
    End Function
End Module
