Imports interop.ICApiIronCAD
Imports ICAOCommon
Imports IronCADCOMInterop

''' <summary>
''' Shared helpers of the fastener add-in (taken from the bearing add-in's Utils). Shapes are passed as late-bound objects, and components
''' are taken from index 1, so the first component of each type is the one used throughout.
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

    'inizializza i valori del box per l'anello esterno
    Public Sub InitializeSizebox(ByVal shape As Object, ByVal lung As Double, ByVal Width As Double, ByVal alt As Double)
        ' The first sizebox component is used and is not added here (the variable component, where
        ' the fasteners keep their data, took these values before: 010's mend).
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

    'ritorna la posizione dello shape
    Public Sub GetShapePosition(ByVal shape As Object, ByRef X As Double, ByRef Y As Double, ByRef Z As Double)
        Dim objPos As Object
        objPos = shape.Components(EyeShapeComponentTypes.ePosition).Item(1)
        X = objPos.Variable(EyePositionAndAnchorComponentVariables.eXTranslation).Value
        Y = objPos.Variable(EyePositionAndAnchorComponentVariables.eYTranslation).Value
        Z = objPos.Variable(EyePositionAndAnchorComponentVariables.eZTranslation).Value
    End Sub

    'RESTITUISCE LA ROTAZIONE DI UNO SHAPE
    Public Sub GetShapeRotation(ByVal shape As Object, ByRef RotX As Double, ByRef RotY As Double, ByRef RotZ As Double, ByRef RotAngle As Double)
        Dim objPos As Object
        ' Reads the position component, the one SetShapeRotation writes, not the anchor set by
        ' SetShapeAnchorRotation.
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
        With shape.Components(EyeShapeComponentTypes.ePosition).Item(1)
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationX).Value = RotX
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationY).Value = RotY
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationZ).Value = RotZ
            .Variable(EyePositionAndAnchorComponentVariables.eAngleAxisRotationAngle).Value = RotAngle
        End With
    End Sub
    ' convert from unit to cent
    Public Function PageUnitsToCent(ByVal objPage As Object, ByVal dblValue As Double) As Double
        Dim tmp As Double
        Dim objUnit As New ICAOCommon.UnitUtils
        ' The input is taken as meters and converted to centimeters.
        tmp = objUnit.ConvertUnits(objPage, dblValue, ICAOCommon.UnitUtils.ICUnit.ic_Meter, ICAOCommon.UnitUtils.ICUnit.ic_Centimeter)
        objUnit = Nothing
        Return tmp
    End Function
    '
    Public Function InchesToPageUnits(ByVal objPage As Object, ByVal dblValue As Double) As Double
        Dim objUnit As New ICAOCommon.UnitUtils
        Dim tmp As Double
        ' Converts inches to meters, the same target unit the other scene conversions use.
        tmp = objUnit.ConvertUnits(objPage, dblValue, ICAOCommon.UnitUtils.ICUnit.ic_ImperialInches, ICAOCommon.UnitUtils.ICUnit.ic_Meter)
        Return tmp
    End Function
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

    Public Function GetShapePathName(ByVal objShape As Object) As String
        Dim strPath As String
        Dim objSceneUtil As New ICAOCommon.SceneUtils
        Dim shapeParent As Object
        ' Names are joined with carriage returns from outermost to innermost. A shape "Ball" under
        ' "Bearing" gives "Bearing" & Chr(13) & "Ball".
        strPath = objShape.name
        shapeParent = objShape
        Dim lShapeID As Long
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

    Public Function GenerateUniqueID() As Long
        ' serve solo ad un controllo di esistenza del file
        Return (Date.Now.Ticks / 60)
    End Function

    Public Function GetGlobalMtrxOfShape(ByVal objShape As Object) As ICAOCommon.ICMatrix4d
        Dim objICShape As New ICAOCommon.ICShape
        Dim objSceneUtil As New ICAOCommon.SceneUtils
        objICShape.Shape = objShape
        Dim objAnchorMtrx As ICAOCommon.ICMatrix4d = objICShape.PositionTransform
        Dim shapeParent As Object
        ' caso di copy, la root riporterebbe le coordinate relative, non è corretto
        ' devo partire dal padre di RootShape
        shapeParent = objShape
        ' When the shape's SystemID is nonzero, the first pass moves to the parent before
        ' multiplying, so the shape's own sizebox-to-parent transform is skipped. Each ancestor's
        ' transform is then multiplied in, up to and including the one with SystemID 0.
        Do
            If shapeParent.SystemID <> 0 Then
                shapeParent = objSceneUtil.GetShapeParent(shapeParent)
                objICShape.Shape = shapeParent
            End If
            Dim objSizeboxToParent As ICAOCommon.ICMatrix4d = objICShape.SizeboxToParentTransform
            objAnchorMtrx.MultiplySelfByMatrix(objSizeboxToParent)
        Loop While (shapeParent.SystemID <> 0)
        objSceneUtil = Nothing
        objICShape = Nothing
        Return objAnchorMtrx
    End Function
    Public Function GetAnchorMtrx(ByVal shape As Object) As ICAOCommon.ICMatrix4d
        Dim objICShape As New ICAOCommon.ICShape
        objICShape.Shape = shape
        Dim objAnchorMtrx As ICAOCommon.ICMatrix4d = objICShape.AnchorTransform
        objICShape = Nothing
        Return objAnchorMtrx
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
        If GetFamilyOfComponent(objShape) < 0 Then Return -1
        Return CLng(objShape.Components(EyeShapeComponentTypes.triVariable).Item(1).Variable(EyeVariableComponentVariables.triNumber, 2).Value)
    End Function
    ' vers nuova che fa riferimento alla globale
    Public Sub GetShapeGlobalPosition(ByVal shape As Object, ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)


        Dim objICShape As New ICAOCommon.ICShape
        Dim objSceneUtil As New ICAOCommon.SceneUtils
        objICShape.Shape = shape
        ' Same walk as GetGlobalMtrxOfShape. Only the translation of the result is returned.
        Dim objAnchorMtrx As ICAOCommon.ICMatrix4d = objICShape.PositionTransform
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


        ' Ottengo i parametri di traslazione 
        objAnchorMtrx.GetTranslation(dx, dy, dz)
    End Sub
    Public Sub GetShapeGlobalRotation(ByVal shape As Object, ByRef drx As Double, ByRef dry As Double, ByRef drz As Double, ByRef drangle As Double)


        Dim objICShape As New ICAOCommon.ICShape
        Dim objSceneUtil As New ICAOCommon.SceneUtils
        objICShape.Shape = shape
        ' This starts from AnchorTransform, while GetShapeGlobalPosition starts from
        ' PositionTransform, so the two results can refer to different frames.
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




        objAnchorMtrx.GetAxisAndAngle(drx, dry, drz, drangle)
    End Sub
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


    ''' <summary>
    ''' ValuesNotToConvert holds array indexes, not values. Any index listed there is copied
    ''' unchanged instead of being converted from millimeters to meters.
    ''' </summary>
    Public Sub ConverArrayFromMMToScene(ByVal objPage As Object, ByVal dblFromArray() As Double, ByRef dblToArray() As Double, ByVal ParamArray ValuesNotToConvert() As Double)
        Dim iLow As Long
        Dim iUp As Long
        Dim lb As Long
        Dim ub As Long
        Dim i As Long
        Dim j As Long
        Dim bConvert As Boolean

        iLow = LBound(dblFromArray)
        iUp = UBound(dblFromArray)
        lb = LBound(ValuesNotToConvert)
        ub = UBound(ValuesNotToConvert)
        ' ReDim drops whatever dblToArray held and sizes it from 0 to the source upper bound plus
        ' one, one slot longer than the source.
        ReDim dblToArray(iUp + 1)
        ' The loop always starts at 1 and ends one short of the source upper bound, so index 0,
        ' the last source index and the extra slot stay 0. With a source UBound of 5 the result
        ' has indexes 0 to 6, and only 1 to 4 are written.
        iLow = 1
        For i = iLow To iUp - 1
            bConvert = True
            For j = lb To ub
                If i = ValuesNotToConvert(j) Then bConvert = False
            Next
            If bConvert Then
                dblToArray(i) = ConvertMMtoScene(objPage, dblFromArray(i))
            Else
                Debug.Print("Unit Not Converted : " & i)
                dblToArray(i) = dblFromArray(i)
            End If
        Next
    End Sub
    Public Function ConvertMMtoScene(ByVal objPage As Object, ByVal value As Double) As Double
        Dim tmp As Double
        Dim objUnit As New ICAOCommon.UnitUtils
        tmp = objUnit.ConvertUnits(objPage, value, ICAOCommon.UnitUtils.ICUnit.ic_Millimeters, ICAOCommon.UnitUtils.ICUnit.ic_Meter)
        objUnit = Nothing
        Return tmp
    End Function

    Public Function GetBallBearingBottomOffset(ByVal BallDiameter As Double, ByVal BearingDiameter As Double, ByVal InsideRingOuterDiameter As Double, ByVal Thickness As Double, Optional ByVal bDoubleRow As Boolean = False) As Double
        Dim result As Double

        ' Compute the radius of the ellipse that keeps the ring centered on the ball
        result = ((BallDiameter / 2.0) ^ 2 - (BearingDiameter / 2.0 - InsideRingOuterDiameter / 2.0) ^ 2) ^ 0.5

        ' Find how much smaller the ring is than the ellipse
        If bDoubleRow Then
            ' Double row: two chord widths are taken out of the thickness and the rest is split
            ' into three equal gaps, two outer and one between rows. With thickness 20 and a
            ' half-width of 4 this gives (20 − 16) / 3 ≈ 1.33. A negative result means the chords
            ' are wider than the thickness.
            result = (Thickness - (result * 4.0)) / 3.0
        Else
            ' Single row: one chord width is taken out and the rest is split over the two sides.
            ' With thickness 20 and a half-width of 4 this gives (20 − 8) / 2 = 6.
            result = (Thickness - (result * 2.0)) / 2.0
        End If

        Return result
    End Function

    Public Function GetBallBearingIntersection(ByVal BallDiameter As Double, ByVal BearingDiameter As Double, ByVal InsideRingOuterDiameter As Double)
        ' Compute the value of the x coordinate of the intersection point (y = 0)
        '  of the ellipse that keeps the ring centered on the ball
        Dim result As Double

        ' Example: ring OD 44, bearing 50 and ball 10 give 22 − (25 − 5) = 2.
        result = (InsideRingOuterDiameter / 2.0) - ((BearingDiameter / 2.0) - (BallDiameter / 2.0))

        Return result

    End Function
    Public Function GetShapeHistory(ByVal Shape As Object) As Object
        Dim objSceneUtil As New SceneUtils
        GetShapeHistory = objSceneUtil.GetShapeHistory(Shape)
        objSceneUtil = Nothing
    End Function

    Public Function GetBallBearingCount(ByVal BallDiameter As Double, ByVal MeanBearingDiameter As Double) As Long
        Dim theta As Double
        Dim dblCount As Double
        Dim lCount As Long

        ' The assertion runs only in debug builds. In release, zero or negative inputs go straight
        ' into the formula.
        Debug.Assert(BallDiameter > 0 And MeanBearingDiameter > 0)

        ' (BallDiameter / 2) / (MeanBearingDiameter / 2) is just BallDiameter /
        ' MeanBearingDiameter. The arctangent is about half the angle one ball spans on the mean
        ' circle, and the factor 1.5 leaves spacing between balls. Example: a ball of 10 on a mean
        ' diameter of 50 gives atan(0.2) = 0.197 rad, times 1.5 = 0.296.
        theta = System.Math.Atan(BallDiameter / 2.0 / (MeanBearingDiameter / 2.0)) * 1.5

        ' 2π / θ / 2 is π / θ, so each ball is given 2θ of the circle. For θ = 0.296 this is
        ' 10.61.
        dblCount = Math.PI * 2.0 / theta / 2.0

        ' Int truncates, so 10.61 becomes 10. The count is never rounded up.
        lCount = Int(dblCount)

        ' Be sure we are an even number
        ' - - - - - - - - - - - - - - -

        If lCount Mod 2 Then                    ' if it is odd, subtract 1 ( ull force to even)
            lCount = lCount - 1
        End If

        Return lCount

    End Function

    Public Sub TurnOffSizeboxHandles(ByVal Shape As Object)
        Dim TBCompo As Object
        Dim objIC As New ICAOCommon.ICShape

        objIC.Shape = Shape
        TBCompo = objIC.Component(EyeShapeComponentTypes.eUDC, True)

        TBCompo.Variable(EyeSizeboxComponentVariables.eHandlesVisible).value = 1
        TBCompo.Variable(EyeSizeboxComponentVariables.eState).value = 1
        TBCompo.Variable(EyeSizeboxComponentVariables.eSceneState).value = 1


        objIC = Nothing
    End Sub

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

        Debug.Assert(dblHeight > 0 And dblLength > 0)

        ' Radius of the circle whose arc rises dblHeight above a base of half-width dblLength.
        ' Example: height 3 and length 4 give (16 + 9) / 6 ≈ 4.167.
        dblRadiusOne = (dblLength ^ 2 + dblHeight ^ 2) / (2 * dblHeight)

        ' Straight distance from one end of the base to the top of the arc. For 3 and 4 this is 5.
        dblChord = (dblHeight ^ 2 + dblLength ^ 2) ^ 0.5

        A = 1
        dblB = -2 * (dblRadiusOne)
        dblC = (dblChord / 2) ^ 2
        ' The smaller root of x² − 2R·x + (c/2)² = 0 is R − √(R² − (c/2)²), the rise of the arc
        ' over chord c. The larger root would be the far side of the circle. For R ≈ 4.167 and c =
        ' 5 the root is 0.833, so the function returns 0.833 / 5 ≈ 0.167.
        dblRoot1 = (-dblB - ((dblB ^ 2 - 4 * A * dblC) ^ 0.5)) / (2 * A)
        dblRadiusTwo = dblRoot1


        Return (dblRadiusTwo / dblChord)

    End Function

    Public Function GetRollerBearingCount(ByVal RollerDiameter As Double, ByVal MeanRollerDiameter As Double) As Long
        ' Uses the ball formula unchanged, so roller counts follow the same 1.5 spacing,
        ' truncation and even rule.
        Return (GetBallBearingCount(RollerDiameter, MeanRollerDiameter))
    End Function
    Public Function GetRollerDiameter(ByVal BoreDiameter As Double, ByVal OutsideDiameter As Double) As Double
        ' The result is 60% of the radial section, which is half the difference of the diameters.
        ' Example: bore 20 and outside 52 give 16 × 0.6 = 9.6.
        GetRollerDiameter = ((OutsideDiameter - BoreDiameter) / 2.0) * 0.6
    End Function
    Public Function GetEllipticalRatioFromSegmentLength(ByVal SegmentLength As Double, ByVal CircleRadius As Double) As Double

        Dim SegmentRadiusY As Double
        Dim SegmentInsetY As Double
        Dim Result As Double

        ' given the total width of a segment, and the radius of the cylinder, find the scaling ratio to 
        ' circulize the point of the ellipse

        Debug.Assert(SegmentLength <= (CircleRadius * 2.0) And SegmentLength > 0)

        SegmentRadiusY = (CircleRadius ^ 2 - (SegmentLength / 2.0) ^ 2) ^ 0.5 ' from x^2 + y^2 = r^2; x = SegmentLength / 2

        SegmentInsetY = CircleRadius - SegmentRadiusY

        ' Example: radius 5 and segment 8 give √(25 − 16) = 3, an inset of 2 and a ratio of 0.25.
        ' In release builds a segment longer than the diameter makes the root NaN.
        Result = SegmentInsetY / SegmentLength  ' Return the inset divided by the width of the segment

        Return Result
    End Function

    'Da linea e punto restituisce punto specolare
    Public Function GetCylindricalThrustRollerCount(ByVal RollerDiameter As Double, ByVal InsideRollerRadius As Double) As Long
        Dim theta As Double
        Dim TotalCount As Double
        Dim dblRollerCount As Long

        Debug.Assert(RollerDiameter > 0 And InsideRollerRadius > 0)

        ' Here the half angle is doubled explicitly before the 1.5 spacing factor. Example: a
        ' roller of 10 on radius 50 gives 2·atan(0.1) = 0.199 rad, times 1.5 = 0.299, and 2π /
        ' 0.299 = 21.01.
        theta = Math.Atan(RollerDiameter / 2.0 / InsideRollerRadius) * 2.0

        theta = theta * 1.5

        TotalCount = 2.0 * Math.PI / theta

        ' CInt rounds to the nearest integer, unlike the truncating Int in GetBallBearingCount, so
        ' 21.6 would become 22 here. 21.01 gives 21, which the odd check below lowers to 20.
        dblRollerCount = CInt(TotalCount)

        If dblRollerCount Mod 2 Then
            dblRollerCount = dblRollerCount - 1
        End If

        Return (dblRollerCount)

    End Function

    ' The family (0 bolt ... 4 nut) of a fastener, -1 for anything else (an automatic hole is tagged
    ' "IronPRO" too, with its hole type in that slot).
    Public Function GetFamilyOfComponent(ByVal objShape As Object) As Integer
        Dim strName As String = ""
        Dim iFamily As Integer = GetFastenerTag(objShape, strName)
        Return If(iFamily >= 0 AndAlso iFamily <= 4, iFamily, -1)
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
    Public Function isAnIronPROBearing(ByVal objShape As Object) As Boolean
        Dim bRes As Boolean = False
        ' controllo che lo shape abbia custom data (BearingCode e IPBearings)
        ' controllo Family
        If (objShape.Type = EyeShapeTypes.eAssembly) Or (objShape.Type = EyeShapeTypes.ePart) Then
            If (objShape.Components(EyeShapeComponentTypes.eExternalVariables).Count > 0) Then
                Dim objCustomData As Object
                objCustomData = objShape.Components(EyeShapeComponentTypes.eExternalVariables).Item(1)
                ' Parts and assemblies qualify (shape type 0 builds parts), and any type ending in
                ' "Bearing" is accepted. That is wider than the three names GetFamilyOfComponent
                ' checks. Both sides of And are always evaluated.
                If (objCustomData.Variable(EyeVariableComponentVariables.eVariableValue, 0).Value = "IronPRO") And (objCustomData.Variable(EyeVariableComponentVariables.eVariableValue, 1).Value.ToString.EndsWith("Bearing")) Then bRes = True
            End If
        End If
        Return bRes
    End Function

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
    Function GetLibraryDBFolder() As String
        Dim sz As String = GetNormeFolder()
        ' Adds the separator only when absent, e.g. "D:\X" becomes "D:\X\Norme".
        If sz.EndsWith("\") = False Then
            sz = sz & "\"
        End If
        GetLibraryDBFolder = sz & "Norme"
    End Function

    Public Sub ResetSurfaceFinish(ByVal objShape As Object)

        Dim cSurfFinish As New ICSurfaceFinish
        cSurfFinish.Shape = objShape
        cSurfFinish.AssignDefaults()
        cSurfFinish = Nothing

    End Sub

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

    Function XFormTShapeToIZElement(ByVal TreeShape As Object) As interop.ICApiIronCAD.IZElement

        XFormTShapeToIZElement = Nothing

        If Not TreeShape Is Nothing Then
            Dim objApp As Object
            Dim l_pID As Long

            l_pID = TreeShape.TSID
            On Error Resume Next
            objApp = TreeShape.Application.ZIronCADApp
            If objApp Is Nothing Then
                objApp = TreeShape.Application.ZInovateApp
            End If
            If objApp Is Nothing Then
                Exit Function
            End If
            Dim l_pIApp As interop.ICApiIronCAD.IZBaseApp = objApp
            Dim l_pSceneDoc As interop.ICApiIronCAD.IZSceneDoc = l_pIApp.ActiveDoc
            Dim l_pSceneDocUtility As interop.ICApiIronCAD.IZSceneDocUtility = l_pSceneDoc
            If l_pID > 0 Then
                XFormTShapeToIZElement = l_pSceneDocUtility.GetElementById(l_pID)
            End If
        End If

    End Function

    ' A matrix of the host as 16 values in row order. The smart API's matrices (ZMathMatrix.Data)
    ' hold the scene's metres and are copied; the drop hook's GetFastenerParent gives its
    ' translation in millimetres (as 003 reads it), converted when bFromMillimetres.
    Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object, Optional ByVal bFromMillimetres As Boolean = False) As ICAOCommon.ICMatrix4d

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
        Dim eFrom As ICAOCommon.UnitUtils.ICUnit = If(bFromMillimetres, ICAOCommon.UnitUtils.ICUnit.ICMM, ICAOCommon.UnitUtils.ICUnit.ic_Meter)
        l_DblMat(3, 0) = iUtils.ConvertUnits(Nothing, mtx(12), eFrom, ICAOCommon.UnitUtils.ICUnit.ic_Meter)
        l_DblMat(3, 1) = iUtils.ConvertUnits(Nothing, mtx(13), eFrom, ICAOCommon.UnitUtils.ICUnit.ic_Meter)
        l_DblMat(3, 2) = iUtils.ConvertUnits(Nothing, mtx(14), eFrom, ICAOCommon.UnitUtils.ICUnit.ic_Meter)
        l_DblMat(3, 3) = mtx(15)

        l_Icm.SetMatrix(l_DblMat)
        GetMatrix4dFromArray = l_Icm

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
