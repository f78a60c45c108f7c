' Helpers for a CAD add-in that read per-user registry settings, map between page scene shapes and
' CAD API elements, and collect parameter components from a shape. Their main job is a variant
' table stored in the element's "IPROActivePart" attribute set. AddAttributeElementToGrid and
' GetPROActiveDataSource load that table. UpdatePROActivePartByRow writes one row back as
' parameter values, BOM fields and custom properties. UpdateBOMAndCustomsUsingParameters finds the
' row that matches the current parameters. GetParamsInShape is the shared source of parameter
' components, and EvaluateTags expands <...> tags, while table values use the unit code from
' GetUOM plus one.
Imports System.Globalization
Imports System.Threading

Imports IPROHoles
Imports System.IO
Imports System.Drawing.Bitmap
Imports IronCADCOMInterop

Partial Friend Module Utils

    ''' <summary>
    ''' Reads the "Language" value from the per-user application key and, when it is present and
    ''' non-empty, applies it as the UI culture. This must run before resources are read on the
    ''' thread, because My.Resources lookups use the current UI culture. Any failure is swallowed.
    ''' </summary>
    Public Sub setActiveLanguage()

        Dim strlang As String = ""

        Try
            Dim regkey As Microsoft.Win32.RegistryKey
            regkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If regkey IsNot Nothing Then
                ' GetValue returns Nothing for a missing value, and Nothing compares equal to ""
                ' in VB, so the test below then skips the change.
                strlang = regkey.GetValue("Language")
            End If

            If (strlang <> "") Then
                ' Only the calling thread changes. A string that is not a valid culture name
                ' throws, and the empty Catch leaves the culture as it was.
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(strlang)
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Returns the "ApplDir" value from the per-user application key. The result is "" when the key
    ''' is absent or reading throws, and Nothing when only the value is absent; callers comparing
    ''' with "" see both as empty.
    ''' </summary>
    Public Function GetAppFolder() As String

        Dim ret As String = ""

        Try
            Dim regkey As Microsoft.Win32.RegistryKey
            regkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If regkey IsNot Nothing Then
                ret = regkey.GetValue("ApplDir")
            End If
        Catch ex As Exception
            Return ""
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Returns the preferences folder from the same key, with a %APPDATA% token expanded and a
    ''' fixed fallback folder when nothing usable is stored. There is no Try, so a registry access
    ''' error reaches the caller.
    ''' </summary>
    Public Function GetPrefsFolder() As String

        Dim ret As String = ""

        Dim regkey As Microsoft.Win32.RegistryKey
        regkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
        If regkey IsNot Nothing Then
            ret = regkey.GetValue("PrefsDir")
            ' Only the literal token %APPDATA% is expanded; other environment variables stay as
            ' written. For example, "%APPDATA%\Prefs" becomes the roaming application-data folder
            ' followed by "\Prefs".
            If ret IsNot Nothing AndAlso ret.Contains("%APPDATA%") Then
                Dim appDataFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                ret = ret.Replace("%APPDATA%", appDataFolder)
            End If
        End If
        ' This covers both a missing key and a missing value, because a Nothing ret also equals ""
        ' here.
        If (ret = "") Then
            ret = "C:\IronPROXT\Prefs"
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Returns the pipe library folder, built from the "MelneToDir" value with a "Pipes\" subfolder
    ''' appended, or "" if reading the registry throws.
    ''' </summary>
    Public Function GetPipeLibraryFolder() As String

        Dim ret As String = ""

        Try
            Dim regkey As Microsoft.Win32.RegistryKey
            regkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\IronPROXT\\")
            If regkey IsNot Nothing Then
                ' The subfolder is appended with no separator check, so the stored value must end
                ' with a backslash: "D:\Lib\" gives "D:\Lib\Pipes\". If the value is absent, &
                ' treats Nothing as empty and the result is the relative path "Pipes\".
                ret = regkey.GetValue("MelneToDir") & "Pipes\"
            End If
        Catch ex As Exception
            Return ""
        End Try

        Return ret
    End Function


    ''' <summary>
    ''' Reads the "AdditionalSearchFolders" string from a separate per-user key, the one
    ''' SetExcelSearchFolders writes. The string is passed through unparsed. The result is "" when
    ''' the key is missing and Nothing when the value is missing, and registry errors are not
    ''' caught.
    ''' </summary>
    Public Function GetExcelSearchFolders() As String

        Dim ret As String = ""

        Dim regkey As Microsoft.Win32.RegistryKey
        regkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\NorveNix\\")
        If regkey IsNot Nothing Then
            ret = regkey.GetValue("AdditionalSearchFolders")
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Stores the folder list under the same key and value that GetExcelSearchFolders reads,
    ''' creating the key on first use. Any failure is swallowed, so the caller cannot tell whether
    ''' the value was saved.
    ''' </summary>
    Public Sub SetExcelSearchFolders(ByVal strFolders As String)

        Try
            Dim regkey As Microsoft.Win32.RegistryKey
            ' The key is opened writable (second argument True), because SetValue on a key opened
            ' read-only throws.
            regkey = My.Computer.Registry.CurrentUser.OpenSubKey("Software\\Prirevo\\NorveNix\\", True)
            If (regkey Is Nothing) Then
                ' CreateSubKey also creates any missing parent keys and returns the new key opened
                ' for writing.
                regkey = My.Computer.Registry.CurrentUser.CreateSubKey("Software\\Prirevo\\NorveNix\\")
            End If

            regkey.SetValue("AdditionalSearchFolders", strFolders)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows a modal open dialog limited to spreadsheet files (.xls and .xlsx together in one
    ''' filter entry). It returns the chosen full path, or "" when the user cancels or closes the
    ''' dialog.
    ''' </summary>
    Public Function SelectFileExcelToImport() As String

        Dim cOpenFileDialog As OpenFileDialog = New OpenFileDialog

        ' Makes the dialog restore the process's current directory after it closes, so relative
        ' paths elsewhere keep resolving as before.
        cOpenFileDialog.RestoreDirectory = True
        cOpenFileDialog.Title = My.Resources.SN_IMPORT_XLS
        cOpenFileDialog.Filter = "All Excel Files (*.xls; *.xlsx)|*.xls;*.xlsx"

        If cOpenFileDialog.ShowDialog() = DialogResult.OK Then
            Return cOpenFileDialog.FileName
        End If

        Return ""
    End Function

    ''' <summary>
    ''' Maps a page shape to its CAD API element in the given document by looking up the shape's
    ''' tsid. The two assignments from cIZDoc are COM interface casts. If either cast fails, or the
    ''' shape has no tsid, the exception is swallowed and the result stays Nothing.
    ''' </summary>
    Public Function XFormTShapeToIZElement(ByVal cIZDoc As interop.ICApiIronCAD.IZDoc, ByVal objTShape As Object) As interop.ICApiIronCAD.IZElement

        XFormTShapeToIZElement = Nothing

        Try
            Dim cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc
            Dim cScnDocUtils As interop.ICApiIronCAD.IZSceneDocUtility

            cIZSceneDoc = cIZDoc
            Dim lTSID As Long
            ' Late-bound read; objShape must expose a tsid property, or the Catch below returns
            ' Nothing.
            lTSID = objTShape.tsid

            cScnDocUtils = cIZSceneDoc
            XFormTShapeToIZElement = cScnDocUtils.GetElementById(lTSID)

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Finds a shape's CAD element without being given a document. It selects the shape on its page
    ''' and reads the tsid of the first selected item. It then looks that id up in the active
    ''' document of the application behind the page, and finally restores the page's previous
    ''' selection.
    ''' </summary>
    Public Function XformShapeToIZElement(ByVal objShape As Object) As interop.ICApiIronCAD.IZElement
        ' Disables any unstructured handler, so errors up to the On Error Resume Next further down
        ' propagate to the caller.
        On Error GoTo 0
        XformShapeToIZElement = Nothing

        Dim objCompCol As Object
        Dim objThisApp As Object
        Dim cIZBaseApp As interop.ICApiIronCAD.IZBaseApp
        Dim cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc
        Dim cScnDocUtils As interop.ICApiIronCAD.IZSceneDocUtility
        Dim lTSID As Long

        Dim strTempName As String = objShape.name
        ' During selection the shape's name is a fresh GUID, so the last segment of the path built
        ' next matches only this shape even if siblings share its name. The real name is put back
        ' right after SelectItem.
        objShape.name = System.Guid.NewGuid.ToString
        Dim strPathName As String = GetShapePathName(objShape)
        ' The current selection is saved before this shape is selected, so it can be reselected
        ' item by item at the end.
        objCompCol = objShape.Page.SelectedItems(EyeSelectedItemsTypes.eSelectedItemsFilter_PLM_Objects)
        objShape.Page.SelectItem(strPathName, 0)
        objShape.name = strTempName

        Dim objCompSelected As Object
        ' Item(1) takes the first selected item, which relies on the SelectItem call above having
        ' made this shape the first selected item.
        objCompSelected = objShape.Page.SelectedItems(EyeSelectedItemsTypes.eSelectedItemsFilter_PLM_Objects).Item(1)
        If objCompSelected IsNot Nothing Then
            lTSID = objCompSelected.tsid
            ' From here on errors are skipped. If reading ZIronCADApp fails or gives Nothing, the
            ' next line tries ZInovateApp instead.
            On Error Resume Next
            objThisApp = objShape.Application.ZIronCADApp
            If objThisApp Is Nothing Then objThisApp = objShape.Application.ZInovateApp

            If objThisApp Is Nothing Then
                Return Nothing
            Else
                cIZBaseApp = CType(objThisApp, interop.ICApiIronCAD.IZBaseApp)
                cIZSceneDoc = CType(cIZBaseApp.ActiveDoc, interop.ICApiIronCAD.IZSceneDoc)
                cScnDocUtils = CType(cIZSceneDoc, interop.ICApiIronCAD.IZSceneDocUtility)
                ' A tsid of 0 or less is treated as having no element, and the result stays
                ' Nothing.
                If lTSID > 0 Then XformShapeToIZElement = cScnDocUtils.GetElementById(lTSID)
            End If
        End If

        ' The temporary selection is cleared and each saved item is selected again with the flag
        ' 1, one by one with 1-based indexes.
        objShape.Page.ClearSelectedItems()

        If objCompCol IsNot Nothing Then
            Dim iNumItems As Integer = objCompCol.count
            For iIndex As Integer = 1 To iNumItems
                objShape.Page.SelectItem(objCompCol.item(iIndex), 1)
            Next

        End If


    End Function

    ''' <summary>
    ''' Reverse of the shape-to-element mapping: searches the page's whole scene tree for the shape
    ''' whose TSID equals the element's Id. Returns Nothing when no shape matches.
    ''' </summary>
    Public Function XformIZElementToTShape(ByVal objPage As Object, ByVal cIZElem As interop.ICApiIronCAD.IZElement) As Object

        Dim lTempId = cIZElem.Id

        XformIZElementToTShape = findTShapeInScene(objPage.shape.ChildShapes, lTempId)

    End Function

    ''' <summary>
    ''' Depth-first search over a 1-based child collection. It returns the first shape whose TSID
    ''' equals lID, or Nothing, and it only descends into children whose InstanceShape is an
    ''' assembly or a part. For example, with children [A(TSID 5, assembly containing B(TSID 9)),
    ''' C(TSID 9)], searching for 9 returns B, not C.
    ''' </summary>
    Public Function findTShapeInScene(ByVal pChildShapes As Object, ByVal lID As Long) As Object

        Dim i As Long
        Dim lCount As Long
        Dim objTShape As Object

        findTShapeInScene = Nothing

        If Not (pChildShapes Is Nothing) Then
            lCount = pChildShapes.Count
            For i = 1 To lCount
                objTShape = pChildShapes.Item(i)
                ' A direct match ends the loop at once; otherwise the child's own subtree is
                ' searched before the next sibling is looked at.
                If objTShape.TSID = lID Then
                    objTShape = pChildShapes.Item(i)
                    findTShapeInScene = objTShape
                    Exit For
                Else
                    If (findTShapeInScene Is Nothing) Then
                        objTShape = pChildShapes.Item(i)
                        If (objTShape.InstanceShape.Type = EyeShapeTypes.eShapeType_Assembly Or
                        objTShape.InstanceShape.Type = EyeShapeTypes.eShapeType_Part) Then
                            objTShape = pChildShapes.Item(i)
                            findTShapeInScene = findTShapeInScene(objTShape.ChildShapes, lID)
                        End If
                    End If
                End If

                ' This stops the loop as soon as a recursive call has found a match, so later
                ' siblings cannot overwrite it.
                If (Not (findTShapeInScene Is Nothing)) Then Exit For
            Next
        End If


    End Function

    ''' <summary>
    ''' Selects a shape on its page by path, using the same temporary GUID name as
    ''' XformShapeToIZElement so the path matches only this shape. Unlike that method, it leaves the
    ''' shape selected and does not restore any earlier selection.
    ''' </summary>
    Public Sub SelectShapeInScene(ByVal objShape As Object)
        ' Code to select shape in IC
        Dim strTempName As String = objShape.name
        objShape.name = System.Guid.NewGuid.ToString
        Dim strPathName As String = GetShapePathName(objShape)

        'Select the item in IC
        objShape.Page.SelectItem(strPathName, 0)

        'Set the name to original 
        objShape.name = strTempName

        ' Refreshes the page after the selection and the name restore, so both show.
        objShape.Page.Update()

    End Sub

    ''' <summary>
    ''' Builds the path SelectItem expects: ancestor names from the top down, each joined with a
    ''' carriage return, ending with the shape's own name. For example, part "P" inside assembly
    ''' "A1" at the scene root gives "A1" &amp; vbCr &amp; "P". A Nothing shape gives "".
    ''' </summary>
    Private Function GetShapePathName(ByVal objShape As Object) As String

        Dim us As New ICAOCommon.SceneUtils
        Dim objCurrent As Object = Nothing
        Dim strRetPath As String = ""
        Dim strPath As String = ""
        Dim lLvl As Long = 0
        GetShapePathName = ""

        If (objShape Is Nothing) Then Exit Function

        strPath = objShape.name
        objCurrent = objShape

        Do
            objCurrent = us.GetShapeParent(objCurrent)
            ' The walk stops at the first ancestor whose SystemID is 0, and that ancestor's name
            ' is not added to the path.
            If objCurrent.SystemID <> 0 Then
                strPath = objCurrent.name & vbCr & strPath
            End If
        Loop While objCurrent.SystemID <> 0

        GetShapePathName = strPath
        us = Nothing
    End Function

    ''' <summary>
    ''' Gets the active document's selection manager from the application behind the page, creates
    ''' an interactor on it, and immediately starts and stops it. With On Error Resume Next in
    ''' force, any failing call is skipped, and the Nothing checks decide which later steps run.
    ''' </summary>
    Public Sub ResetInteractor(ByVal objPage As Object)

        Dim objThisApp As Object
        Dim cIZBaseApp As interop.ICApiIronCAD.IZBaseApp
        Dim cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc
        Dim cIZSelMgr As interop.ICApiIronCAD.IZSelectionMgr
        Dim cIZInteractor As interop.ICApiIronCAD.IZInteractor

        On Error Resume Next
        objThisApp = objPage.Application.ZIronCADApp
        ' This falls back to ZInovateApp when ZIronCADApp is unavailable; if neither yields an
        ' application, the sub exits with nothing done.
        If objThisApp Is Nothing Then objThisApp = objPage.Application.ZInovateApp

        If objThisApp Is Nothing Then
            Exit Sub
        End If


        cIZBaseApp = CType(objThisApp, interop.ICApiIronCAD.IZBaseApp)
        cIZSceneDoc = cIZBaseApp.ActiveDoc
        If Not (cIZSceneDoc Is Nothing) Then
            cIZSelMgr = cIZSceneDoc.SelectionMgr
            If Not (cIZSelMgr Is Nothing) Then
                cIZInteractor = cIZSelMgr.CreateInteractor

                If Not (cIZInteractor Is Nothing) Then
                    cIZInteractor.Start()
                    cIZInteractor.Stop()
                    cIZInteractor = Nothing
                    objThisApp = Nothing
                End If
            End If
        End If

        ' Turns the unstructured handler off again before returning.
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Shared parameter collector. It appends each parameter component found to cArrayParam and
    ''' returns the sum of their NumberOfParameters. Every caller in this module passes False, so
    ''' only the shape's own ParamSolid component is collected, not its children's. Callers then
    ''' walk each component with GetParameterAt, ParameterName and ParameterExpression. A Nothing
    ''' shape returns 0 and leaves the list unchanged.
    ''' </summary>
    Public Function GetParamsInShape(ByVal pShape As Object, ByVal cArrayParam As ArrayList, ByVal bTraverseShapes As Boolean) As Integer
        GetParamsInShape = 0

        If pShape IsNot Nothing Then
            ' The dispatch is by shape type: parts and assemblies have their own walkers, and
            ' every other type goes to GetParamsInIntlShape.
            If (pShape.Type = EyeShapeTypes.eShapeType_Part) Then
                GetParamsInShape = GetParamsInPart(pShape, cArrayParam, bTraverseShapes)
            ElseIf (pShape.Type = EyeShapeTypes.eShapeType_Assembly) Then
                GetParamsInShape = GetParamsInAssembly(pShape, cArrayParam, bTraverseShapes)
            Else
                GetParamsInShape = GetParamsInIntlShape(pShape, cArrayParam, bTraverseShapes)
            End If
        End If
    End Function

    ''' <summary>
    ''' Adds the part's first ParamSolid component when it has at least one parameter. When
    ''' traversal is on, it also adds the parameters of each shape in the first Shape component,
    ''' through GetParamsInIntlShape. The result is the sum of the counts of the components added.
    ''' </summary>
    Private Function GetParamsInPart(ByVal pShape As Object, ByVal cArrayParam As ArrayList, ByVal bTraverseTreeShape As Boolean) As Integer
        Dim pParamSC As Object
        Dim pComp As Object
        Dim pCompTree As Object
        Dim pShapeTreeComp As Object
        Dim pShapesInTreeComp As Object
        Dim pShapeInTreeComp As Object
        Dim i As Integer
        Dim lCount As Integer
        Dim iResult As Integer

        ' ------------------- PART --------------------
        iResult = 0
        ' Only Item(1) is used, so any further ParamSolid components on the same part are ignored.
        If pShape.Components(EyeShapeComponentTypes.eShapeComponentType_ParamSolid).Count > 0 Then
            pParamSC = pShape.Components(EyeShapeComponentTypes.eShapeComponentType_ParamSolid).Item(1)
            If pParamSC.NumberOfParameters > 0 Then
                iResult = pParamSC.NumberOfParameters
                cArrayParam.Add(pParamSC)
                printParamsName(pParamSC)
            End If
        End If

        ' --------------------- TREE -----------------------
        If bTraverseTreeShape Then
            If pShape.Components(EyeShapeComponentTypes.eShapeComponentType_Shape).Count > 0 Then
                pShapeTreeComp = pShape.Components(EyeShapeComponentTypes.eShapeComponentType_Shape).Item(1)
                pShapesInTreeComp = pShapeTreeComp.Shapes
                lCount = pShapesInTreeComp.Count
                For i = 1 To lCount
                    pShapeInTreeComp = pShapesInTreeComp.Item(i)
                    ' Each shape in the tree goes through the intelligent-shape walker with the
                    ' same traversal flag, and its count is added to the part's.
                    iResult = iResult + GetParamsInIntlShape(pShapeInTreeComp, cArrayParam, bTraverseTreeShape)
                Next
            End If
        End If

        GetParamsInPart = iResult
    End Function

    ''' <summary>
    ''' Collects parameter components for a shape that is neither a part nor an assembly. Unlike the
    ''' part and assembly walkers, it adds the own ParamSolid component even when it holds zero
    ''' parameters, so the list can contain components that add 0 to the count. With traversal on,
    ''' it also collects from three nested sources, each only through their first ParamSolid
    ''' component.
    ''' </summary>
    Private Function GetParamsInIntlShape(ByVal objIntlShape As Object, ByVal cArrayParam As ArrayList, ByVal bTraverseTreeShape As Boolean) As Integer


        ' --------------- PARAM SOLID --------------

        Dim j, i, iResult As Integer

        iResult = 0

        Dim cParamSC, pComponent, pProfile As Object
        Dim pDirec1Component As Object
        Dim cAsyCompShp, cAsyCompBook, pShape As Object
        Dim iCountBooks As Integer
        Dim iCountShps As Integer

        If (objIntlShape.Components(EyeShapeComponentTypes.eShapeComponentType_ParamSolid).Count > 0) Then
            cParamSC = objIntlShape.Components(EyeShapeComponentTypes.eShapeComponentType_ParamSolid).Item(1)

            iResult = iResult + cParamSC.NumberOfParameters

            cArrayParam.Add(cParamSC)
            printParamsName(cParamSC)
        End If


        If (bTraverseTreeShape) Then
            ' --------------- SHAPE --------------
            If objIntlShape.Components(CType(15, EyeShapeComponentTypes)).Count > 0 Then
                ' Each component of the kind cast from 15 contributes the first ParamSolid of its
                ' Profile, if there is one; components without one add nothing.
                iCountShps = objIntlShape.Components(CType(15, EyeShapeComponentTypes)).Count
                For i = 1 To iCountShps
                    pComponent = objIntlShape.Components(CType(15, EyeShapeComponentTypes)).Item(i)
                    pProfile = pComponent.Profile

                    If (pProfile.Components(EyeShapeComponentTypes.eShapeComponentType_ParamSolid).Count > 0) Then
                        pDirec1Component = pProfile.Components(EyeShapeComponentTypes.eShapeComponentType_ParamSolid).Item(1)
                        iResult = iResult + pDirec1Component.NumberOfParameters

                        cArrayParam.Add(pDirec1Component)
                        printParamsName(pDirec1Component)
                    End If
                Next
            End If

            ' ---------------  ASSYSHAPE -------------------
            If objIntlShape.Components(EyeShapeComponentTypes.eShapeComponentType_AssyShape).Count > 0 Then
                ' The same rule applies to each AssyShape component: the first ParamSolid of its
                ' Profile, if present, is counted and listed.
                iCountBooks = objIntlShape.Components(EyeShapeComponentTypes.eShapeComponentType_AssyShape).Count
                For i = 1 To iCountBooks
                    cAsyCompBook = objIntlShape.Components(EyeShapeComponentTypes.eShapeComponentType_AssyShape).Item(i)

                    pShape = cAsyCompBook.Profile
                    If (pShape.Components(EyeShapeComponentTypes.eShapeComponentType_ParamSolid).Count > 0) Then
                        pDirec1Component = pShape.Components(EyeShapeComponentTypes.eShapeComponentType_ParamSolid).Item(1)
                        iResult = iResult + pDirec1Component.NumberOfParameters

                        cArrayParam.Add(pDirec1Component)
                        printParamsName(pDirec1Component)
                    End If

                Next
            End If


            ' --------------- ELEMENT SHAPE --------------
            If objIntlShape.Components(EyeShapeComponentTypes.eShapeComponentType_IDoc).Count > 0 Then
                ' Only the first IDoc component is read. Its shapes are filtered by the shape type
                ' cast from 9, and each one that has a ParamSolid contributes it.
                cAsyCompBook = objIntlShape.Components(EyeShapeComponentTypes.eShapeComponentType_IDoc).Item(1)

                iCountShps = cAsyCompBook.Shapes(CType(9, EyeShapeTypes)).Count

                For i = 1 To iCountShps
                    pShape = cAsyCompBook.Shapes(CType(9, EyeShapeTypes)).Item(i)
                    If (pShape.Components(EyeShapeComponentTypes.eShapeComponentType_ParamSolid).Count > 0) Then
                        pDirec1Component = pShape.Components(EyeShapeComponentTypes.eShapeComponentType_ParamSolid).Item(1)
                        iResult = iResult + pDirec1Component.NumberOfParameters

                        cArrayParam.Add(pDirec1Component)
                        printParamsName(pDirec1Component)
                    End If
                Next
            End If
        End If

        ' The count returned equals the sum of NumberOfParameters over every component appended to
        ' cArrayParam in this call.
        GetParamsInIntlShape = iResult
    End Function

    ''' <summary>
    ''' Adds the assembly's own first ParamSolid component when it has parameters, then, with
    ''' traversal on, walks the children of its first Book component. Child assemblies recurse into
    ''' this method, and all other children go to GetParamsInPart. A child is skipped when
    ''' isShapeLinked finds its name among the links of a sibling already processed.
    ''' </summary>
    Private Function GetParamsInAssembly(ByVal pShape As Object, ByVal cArrayParam As ArrayList, ByVal bTraverseTreeShape As Boolean) As Integer

        Dim i As Integer
        Dim iResult As Integer
        Dim pParamSC As Object
        Dim pComponent As Object
        Dim pComponentTree As Object
        ' Six empty slots (indexes 0 to 5) hold the link collections of processed children;
        ' isShapeLinked grows the array through ByRef. The array is local to this call, so link
        ' checks only compare children of the same assembly, never shapes at other levels.
        Dim aShapesInTreeComp As Object() = New Object(5) {}
        Dim lID As Long = 0
        Dim pShapeInTreeComp As Object


        ' --------------------------  ASSEMBLY ----------------------------
        ' --------------- PARAM SOLID --------------
        If (pShape.Components(EyeShapeComponentTypes.eShapeComponentType_ParamSolid).Count > 0) Then
            pParamSC = pShape.Components(EyeShapeComponentTypes.eShapeComponentType_ParamSolid).Item(1)
            If pParamSC.NumberOfParameters > 0 Then
                ' When there is no ParamSolid with parameters, iResult keeps the Integer default
                ' of 0.
                iResult = pParamSC.NumberOfParameters
                cArrayParam.Add(pParamSC)
                printParamsName(pParamSC)
            End If
        End If


        ' ----------------- SHAPE TREE --------------- 
        If (bTraverseTreeShape) Then

            If pShape.Components(EyeShapeComponentTypes.eShapeComponentType_Book).Count > 0 Then
                pComponentTree = pShape.Components(EyeShapeComponentTypes.eShapeComponentType_Book).Item(1)

                Dim iCountShapes As Integer
                iCountShapes = pComponentTree.Shapes.Count

                Dim pShapesInTreeComp As Object
                pShapesInTreeComp = pComponentTree.Shapes

                For i = 1 To iCountShapes
                    pShapeInTreeComp = pShapesInTreeComp.Item(i)

                    ' Skip the shapes linked to a shape already processed
                    If Not isShapeLinked(pShapeInTreeComp, aShapesInTreeComp) Then
                        ' Only assemblies recurse here; every other child type, not just parts, is
                        ' handled as a part.
                        If pShapeInTreeComp.Type = EyeShapeTypes.eShapeType_Assembly Then
                            iResult = iResult + GetParamsInAssembly(pShapeInTreeComp, cArrayParam, bTraverseTreeShape)
                        Else
                            iResult = iResult + GetParamsInPart(pShapeInTreeComp, cArrayParam, bTraverseTreeShape)
                        End If
                    End If
                Next i
            End If

        End If

        GetParamsInAssembly = iResult

        ' -------------------------------------------------------------------
    End Function

    ''' <summary>
    ''' Tells whether objShape appears in the links of a sibling processed earlier, and records
    ''' objShape's own links when it does not. Returns True as soon as any stored link has the same
    ''' Name and SystemName as objShape. Otherwise its Links(True) collection goes into the first
    ''' empty slot of objLinks.
    ''' </summary>
    Private Function isShapeLinked(ByVal objShape As Object, ByRef objLinks() As Object) As Boolean
        'VALIDATE ITEMS IN LIST
        Dim lIndex, k As Long
        Dim objLinksComp As Object

        lIndex = 0

        isShapeLinked = False
        objLinksComp = objShape.Links(True)
        ' A shape with no links collection, or an empty one, is neither reported as linked nor
        ' recorded.
        If objLinksComp Is Nothing Then Exit Function
        If objLinksComp.Count <= 0 Then Exit Function


        While objLinks(lIndex) IsNot Nothing
            For k = 1 To objLinks(lIndex).Count
                ' A match needs both Name and SystemName to be equal; both comparisons are
                ' evaluated, because And does not short-circuit.
                If objLinks(lIndex).Item(k).Name = objShape.Name And objLinks(lIndex).Item(k).SystemName = objShape.SystemName Then
                    isShapeLinked = True
                    Exit Function
                End If
            Next k
            lIndex = lIndex + 1
            ' Once the index reaches the upper bound, the array grows by five slots. ReDim
            ' Preserve keeps the stored collections, and because objLinks is ByRef the caller's
            ' array is replaced too.
            If lIndex >= UBound(objLinks) Then
                ReDim Preserve objLinks(lIndex + 5)
            End If
        End While

        ' This runs only when no slot matched, so the loop above has stopped at the first Nothing
        ' slot.
        objLinks(lIndex) = objLinksComp
    End Function

    Private Sub printParamsName(ByVal pParamSC As Object)

    End Sub

    ''' <summary>
    ''' Straight-line distance between two 3D points, in whatever unit the coordinates use. For
    ''' example, (1,2,3) and (4,6,3) give differences -3, -4 and 0, so the result is √(9+16) = 5.
    ''' </summary>
    Public Function GetPointDistance(ByVal dblX1 As Double, ByVal dblY1 As Double, ByVal dblZ1 As Double, ByVal dblX2 As Double, ByVal dblY2 As Double, ByVal dblZ2 As Double) As Double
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
    ''' Loads the element's variant table into the grid's UltraDataSource. It first adds one String
    ''' column per stored column entry, then applies the stored visible positions, then adds one
    ''' data row per stored row. When a preview picture is stored, it is decoded into cImage.
    ''' Returns True once columns and rows are loaded, and False when the element has no
    ''' "IPROActivePart" set or the column and row loading throws.
    ''' </summary>
    Public Function AddAttributeElementToGrid(ByVal cIZElement As interop.ICApiIronCAD.IZElement, ByVal objShape As Object, ByVal cGrid As Infragistics.Win.UltraWinGrid.UltraGrid, ByRef cImage As Image) As Boolean
        AddAttributeElementToGrid = False
        Dim cAttrSet As interop.ICApiIronCAD.IZAttributeSet = Nothing
        Dim cAttr As interop.ICApiIronCAD.IZAttribute
        Try
            ' Whether the set is missing or GetAttributeSet throws, cAttrSet stays Nothing and the
            ' function returns False.
            cAttrSet = cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart")
        Catch ex As Exception
        End Try

        Try
            If Not cAttrSet Is Nothing Then
                Dim cIPDS As Infragistics.Win.UltraWinDataSource.UltraDataSource
                ' The grid's DataSource must be an UltraDataSource; otherwise the cast throws and
                ' the outer Catch returns False.
                cIPDS = cGrid.DataSource

                cAttr = cAttrSet.Item("IColumns")
                Dim cIZAttrSetColumns As interop.ICApiIronCAD.IZAttributeSet = cAttr.AttributeSet
                ' The first attribute of the nested IColumns set holds the whole column list.
                cAttr = cIZAttrSetColumns.get_ByIndex(1)
                Dim strAllColumns As String = cAttr.AttributeValue
                Dim delimiters2() As String = {"|"}
                Dim listColumns() As String
                Dim delimeterCol() As String = {";"}
                ' Entries are "key;title;type" separated by "|" with a trailing "|". For example,
                ' "A;x;Parameter|B;y;Custom|" splits into three parts, the last one empty, so the
                ' loop reads only indexes 0 and 1.
                listColumns = strAllColumns.Split(delimiters2, StringSplitOptions.None)

                Dim cIZAttrSet As interop.ICApiIronCAD.IZAttributeSet

                For index1 = 0 To listColumns.Length - 2
                    Dim listDivCol() As String
                    ' An entry with fewer than three ";" parts throws here; the outer Catch then
                    ' returns False, with earlier columns already added.
                    listDivCol = listColumns(index1).Split(delimeterCol, StringSplitOptions.None)
                    Dim col As String = listDivCol(0)
                    Dim title As String = listDivCol(1)
                    Dim typeColumn As String = listDivCol(2)

                    Dim ultraColumn As Infragistics.Win.UltraWinDataSource.UltraDataColumn = Nothing
                    Dim ImgColumn As Bitmap = My.Resources.Param
                    If typeColumn = "Parameter" Then
                        ' Both branches add a String column keyed by the title. The Parameter
                        ' branch also marks the header with the exclamation image when the shape
                        ' no longer has a driving parameter of that name.
                        ultraColumn = cIPDS.Band.Columns.Add(title, GetType(System.String))
                        If Not objShape Is Nothing Then
                            If ParameterExist(objShape, col) = False Then
                                ImgColumn = My.Resources.exclamation
                            End If
                        End If
                    Else
                        ultraColumn = cIPDS.Band.Columns.Add(title, GetType(System.String))
                    End If

                    ultraColumn.ReadOnly = Infragistics.Win.DefaultableBoolean.False
                    ultraColumn.AllowDBNull = Infragistics.Win.DefaultableBoolean.True
                    ' The column type is kept in Tag; UpdatePROActivePartByRow later picks its
                    ' handling for each column from this tag.
                    ultraColumn.Tag = typeColumn

                    Try
                        Select Case typeColumn
                            Case "Custom"
                                ' Grid columns are looked up by a backslash-wrapped key:
                                ' "\_CUSTOM_name\" for Custom and "\name\" for the others. If no
                                ' column has that key, the empty Catch leaves the header
                                ' unchanged. Types other than these four get no header change.
                                cGrid.DisplayLayout.Bands(0).Columns.Item("\_CUSTOM_" & col & "\").Header.Caption = col
                                cGrid.DisplayLayout.Bands(0).Columns.Item("\_CUSTOM_" & col & "\").Header.Appearance.Image = My.Resources.BOMCustom
                            Case "Parameter"
                                cGrid.DisplayLayout.Bands(0).Columns.Item("\" & col & "\").Header.Caption = col
                                cGrid.DisplayLayout.Bands(0).Columns.Item("\" & col & "\").Header.Appearance.Image = ImgColumn
                            Case "PartNumber"
                                cGrid.DisplayLayout.Bands(0).Columns.Item("\" & col & "\").Header.Caption = My.Resources.SN_PARTNUMBER
                                cGrid.DisplayLayout.Bands(0).Columns.Item("\" & col & "\").Header.Appearance.Image = My.Resources.BOMData
                            Case "Description"
                                cGrid.DisplayLayout.Bands(0).Columns.Item("\" & col & "\").Header.Caption = My.Resources.SN_DESCRIPTION
                                cGrid.DisplayLayout.Bands(0).Columns.Item("\" & col & "\").Header.Appearance.Image = My.Resources.BOMData
                        End Select

                    Catch ex As Exception
                    End Try
                Next

                'Ordering the columns of the grid
                Try
                    ' The second attribute holds visible positions separated by "|", one per grid
                    ' column in index order. Val turns an unreadable entry into 0, and any failure
                    ' only skips the reordering.
                    cAttr = cIZAttrSetColumns.get_ByIndex(2)
                    Dim strAllColumnsIndex As String = cAttr.AttributeValue
                    Dim listColIndex() As String
                    Dim delimeterColIndex() As String = {"|"}
                    listColIndex = strAllColumnsIndex.Split(delimeterColIndex, StringSplitOptions.None)

                    For idxCI = 0 To listColIndex.Length - 2
                        cGrid.DisplayLayout.Bands(0).Columns(idxCI).Header.VisiblePosition = Val(listColIndex(idxCI))
                    Next
                Catch ex As Exception
                End Try

                'Fill the rows on the grid
                Dim delimeterRows() As String = {"|"}
                cAttr = cAttrSet.Item("IRows")
                cIZAttrSet = cAttr.AttributeSet

                For index2 = 0 To cIZAttrSet.Count - 1
                    ' Rows are read by name, "Row0" up to "Row" & (Count - 1), so the stored names
                    ' must run from 0 with no gaps.
                    cAttr = cIZAttrSet.Item("Row" & index2)
                    Dim strRow As String = cAttr.AttributeValue

                    Dim dataRow As Infragistics.Win.UltraWinDataSource.UltraDataRow = cIPDS.Rows.Add()

                    Dim listDataRow() As String
                    listDataRow = strRow.Split(delimeterRows, StringSplitOptions.None)
                    For indNRD = 0 To listDataRow.Length - 2
                        Try
                            ' Cells are filled by position; extra values beyond the last column,
                            ' or values the column rejects, fail one by one without stopping the
                            ' row.
                            dataRow.SetCellValue(indNRD, listDataRow(indNRD))
                        Catch ex As Exception
                        End Try

                    Next
                Next

                cIZAttrSet = Nothing
                Try
                    ' A missing preview set leaves cIZAttrSet Nothing, and cImage is not touched.
                    cIZAttrSet = cIZElement.AttributeMgr.GetAttributeSet("IPROActivePartPreview")
                Catch ex As Exception
                End Try

                Try
                    If Not cIZAttrSet Is Nothing Then
                        cAttr = cIZAttrSet.Item("IPicture")
                        Dim cIZAttrSetPreview As interop.ICApiIronCAD.IZAttributeSet = cAttr.AttributeSet
                        cAttr = cIZAttrSetPreview.get_ByIndex(1)

                        ' cImage changes only when the stored picture value is not Nothing. It
                        ' then gets the decoded image, or Nothing if the bytes cannot be decoded.
                        If Not cAttr.AttributeValue Is Nothing Then
                            Dim aPicture() As Byte = cAttr.AttributeValue
                            cImage = ConvertByteArrayToImage(aPicture)
                        End If
                    End If
                Catch ex As Exception
                End Try

                ' True means columns and rows were loaded, even if the reordering or the preview
                ' step failed.
                AddAttributeElementToGrid = True
            End If

        Catch ex As Exception
            AddAttributeElementToGrid = False
        End Try

        Exit Function

    End Function

    ''' <summary>
    ''' Brings grid columns in line with the shape's driving parameters, those with an empty
    ''' expression. A parameter with no column caption equal to its name gets a new Parameter
    ''' column. A parameter whose name matches a caption has its matching custom column, if any,
    ''' re-keyed and retagged as a Parameter column.
    ''' </summary>
    Public Sub verifyExistingParameters(ByVal objShape As Object, ByVal cGrid As Infragistics.Win.UltraWinGrid.UltraGrid)
        ' Obtain en cParams the params that exist in the assembly
        Dim cParams As New ArrayList()
        Dim pComp, pParamSC As Object
        Dim lNumPars As Integer
        Dim iLastParam As Integer
        Dim strParamName As String
        Dim bFoundOnGrid As Boolean
        Dim lnInd As Long
        Dim strExpr As String
        Dim strPName As String

        ' False restricts the check to the shape's own parameter component, not its children's.
        GetParamsInShape(objShape, cParams, False)

        ' Obtain the columns of type Parameter
        For iCountParams = 0 To cParams.Count - 1
            pComp = cParams.Item(iCountParams)
            lNumPars = pComp.NumberOfParameters

            For i = 1 To lNumPars
                ' pComp.GetParameterAt(i) --> get 3 params, first the pos of the last parameter, second the position of the parameter in the array of parameters, third pos of the parameter to update
                lnInd = pComp.GetParameterAt(i)
                strExpr = pComp.ParameterExpression(lnInd).ToString

                ' Parameters defined by an expression are never added or converted; only driving
                ' parameters are.
                If strExpr = "" Then
                    strPName = pComp.ParameterName(lnInd)

                    ' Verify that the param is in the IC grid of contents
                    bFoundOnGrid = False
                    For i1 = 0 To cGrid.DisplayLayout.Bands(0).Columns.Count - 1

                        ' The match is by header caption. A Custom column whose caption is the
                        ' parameter name therefore counts as found and is handled by the Else
                        ' branch below.
                        If cGrid.DisplayLayout.Bands(0).Columns(i1).Header.Caption = strPName Then
                            bFoundOnGrid = True
                            Exit For
                        End If
                    Next

                    ' If the param is not in the IC grid, add it to the grid
                    If Not bFoundOnGrid Then
                        ' The new String column is keyed "\name\" and tagged Parameter, then its
                        ' grid header gets the name as caption and the Param image.
                        Dim cIPDS As Infragistics.Win.UltraWinDataSource.UltraDataSource
                        cIPDS = cGrid.DataSource

                        ' Find the colum in the datasource that does not exist in the grid
                        Dim ultraColumn As Infragistics.Win.UltraWinDataSource.UltraDataColumn = Nothing

                        Dim pValue As Double = Math.Round(pComp.Parametervalue(lnInd), 3)

                        ' Add new column
                        ultraColumn = cIPDS.Band.Columns.Add("\" & strPName & "\", GetType(System.String))
                        ultraColumn.ReadOnly = Infragistics.Win.DefaultableBoolean.False
                        ultraColumn.AllowDBNull = Infragistics.Win.DefaultableBoolean.True
                        ultraColumn.Tag = "Parameter"

                        cGrid.DisplayLayout.Bands(0).Columns.Item("\" & strPName & "\").Header.Caption = strPName
                        cGrid.DisplayLayout.Bands(0).Columns.Item("\" & strPName & "\").Header.Appearance.Image = My.Resources.Param

                    Else
                        Dim cIPDS As Infragistics.Win.UltraWinDataSource.UltraDataSource
                        cIPDS = cGrid.DataSource

                        Dim pValue As Double = Math.Round(pComp.Parametervalue(lnInd), 3)

                        ' Turn a custom column with the name of the param into a parameter column
                        Dim ultraColumn As Infragistics.Win.UltraWinDataSource.UltraDataColumn = Nothing
                        Try
                            ' Only a column keyed as custom is converted. Re-keying keeps its data
                            ' and lets later "\name\" lookups find it. If no such column exists,
                            ' the Nothing check or the Catch leaves the grid unchanged.
                            ultraColumn = cIPDS.Band.Columns("\_CUSTOM_" & strPName & "\")
                            If ultraColumn IsNot Nothing Then
                                ultraColumn.Key = "\" & strPName & "\"
                                ultraColumn.Tag = "Parameter"

                                cGrid.DisplayLayout.Bands(0).Columns.Item("\" & strPName & "\").Header.Caption = strPName
                                cGrid.DisplayLayout.Bands(0).Columns.Item("\" & strPName & "\").Header.Appearance.Image = My.Resources.Param
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                End If

            Next
        Next

    End Sub

    ''' <summary>
    ''' DataGridView version of the check, where parameters are rows with their name in cell 0
    ''' instead of columns. The first pass removes named rows that no longer match a driving
    ''' parameter of the shape, and the second pass appends a row for each driving parameter not yet
    ''' listed.
    ''' </summary>
    Public Sub verifyExistingExcelFieldParameters(ByVal objShape As Object, ByVal cGrid As DataGridView)
        ' Obtain en cParams the params that exist in the assembly
        Dim cParams As New ArrayList()
        Dim pComp, pParamSC As Object
        Dim lNumPars As Integer
        Dim iLastParam As Integer
        Dim strParamName As String
        Dim bFoundOnGrid As Boolean
        Dim lnInd As Long
        Dim strExpr As String
        Dim strPName As String

        GetParamsInShape(objShape, cParams, False)

        'Removes from the grid the parameters that don't exist on the shape
        For idx = cGrid.Rows.Count - 1 To 0 Step -1
            Dim strRowName As String = cGrid.Rows(idx).Cells(0).Value
            ' Rows whose first cell is empty or Nothing are kept, since Nothing compares equal to
            ' "" here.
            If strRowName <> "" Then
                Dim param_existing As Boolean = False
                For iCountParams = 0 To cParams.Count - 1
                    pComp = cParams.Item(iCountParams)
                    lNumPars = pComp.NumberOfParameters

                    For i = 1 To lNumPars
                        ' pComp.GetParameterAt(i) --> get 3 params, first the pos of the last parameter, second the position of the parameter in the array of parameters, third pos of the parameter to update
                        lnInd = pComp.GetParameterAt(i)
                        strExpr = pComp.ParameterExpression(lnInd).ToString

                        If strExpr = "" Then
                            ' A row survives only when its name equals a driving parameter's name;
                            ' a parameter that now has an expression counts as missing.
                            If strRowName = pComp.ParameterName(lnInd) Then
                                param_existing = True
                                Exit For
                            End If
                        End If
                    Next
                    If param_existing Then
                        Exit For
                    End If
                Next
                If Not param_existing Then
                    cGrid.Rows.RemoveAt(idx)
                End If
            End If
        Next

        ' Obtain the columns of type Parameter
        For iCountParams = 0 To cParams.Count - 1
            pComp = cParams.Item(iCountParams)
            lNumPars = pComp.NumberOfParameters

            For i = 1 To lNumPars
                ' pComp.GetParameterAt(i) --> get 3 params, first the pos of the last parameter, second the position of the parameter in the array of parameters, third pos of the parameter to update
                lnInd = pComp.GetParameterAt(i)
                strExpr = pComp.ParameterExpression(lnInd).ToString

                If strExpr = "" Then
                    strPName = pComp.ParameterName(lnInd)

                    ' Verify that the param is in the grid of contents
                    bFoundOnGrid = False
                    For i1 = 0 To cGrid.Rows.Count - 1
                        If cGrid.Rows(i1).Cells(0).Value = strPName Then
                            bFoundOnGrid = True
                            Exit For
                        End If
                    Next

                    ' If the param is not in the grid, add it to the grid
                    If Not bFoundOnGrid Then
                        ' Rows.Add(1) appends one blank row; only its name cell is filled, and the
                        ' other cells stay empty.
                        cGrid.Rows.Add(1)
                        Dim lastRowIdx = cGrid.Rows.Count - 1
                        cGrid.Rows(lastRowIdx).Cells(0).Value = strPName
                    End If
                End If
            Next
        Next

        ' Unwire all Items in the list.
        cParams.Clear()
        cGrid.ClearSelection()
    End Sub

    ''' <summary>
    ''' Called before a cell is unlocked: if its column is read-only, the lock goes from the column
    ''' onto each of the column's cells, as .NET's DataGridView does itself on the unlock.
    ''' </summary>
    Public Sub MoveColumnLockToCells(ByVal cCell As DataGridViewCell)
        ' Mono's DataGridView edits no cell of a read-only column, whatever the cell's own ReadOnly.
        If cCell.OwningColumn.ReadOnly Then
            cCell.OwningColumn.ReadOnly = False
            For Each cRow As DataGridViewRow In cCell.DataGridView.Rows
                cRow.Cells(cCell.ColumnIndex).ReadOnly = True
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns True, boxed in an Object, only when the shape's own parameter component has a
    ''' driving parameter named strName. A parameter defined by an expression counts as missing.
    ''' </summary>
    Public Function ParameterExist(ByVal objShape As Object, ByVal strName As String) As Object
        Dim bExist As Object
        bExist = False

        ' Obtains the params that exist in the assembly
        Dim cParams As New ArrayList()
        Dim pComp As Object
        Dim lNumPars As Integer
        Dim lnInd As Long

        GetParamsInShape(objShape, cParams, False)

        ' Obtains the columns of type Parameter
        For iCountParams = 0 To cParams.Count - 1
            pComp = cParams.Item(iCountParams)
            lNumPars = pComp.NumberOfParameters

            For i = 1 To lNumPars
                ' pComp.GetParameterAt(i) --> get 3 params, first the pos of the last parameter, second the position of the parameter in the array of parameters, third pos of the parameter to update
                lnInd = pComp.GetParameterAt(i)
                Dim strExpr As String = pComp.ParameterExpression(lnInd).ToString

                If strExpr = "" Then
                    Dim strPName As String = pComp.ParameterName(lnInd)
                    If strName = strPName Then
                        bExist = True
                        Exit For
                    End If
                End If

            Next
            ' Leaves the outer loop too, once the inner loop has found the name.
            If bExist Then Exit For
        Next
        Return bExist
    End Function


    ''' <summary>
    ''' Encodes the image into a byte array in its own RawFormat, so a PNG stays PNG. Returns
    ''' Nothing if the image is Nothing or saving throws.
    ''' </summary>
    Public Function ConvertImageToByteArray(ByVal imageToConvert As Image) As Byte()
        ConvertImageToByteArray = Nothing

        Try
            Using ms As New IO.MemoryStream()
                imageToConvert.Save(ms, imageToConvert.RawFormat)
                ConvertImageToByteArray = ms.ToArray()
            End Using
        Catch ex As Exception
            ConvertImageToByteArray = Nothing
        End Try

    End Function


    ''' <summary>
    ''' Decodes bytes stored by ConvertImageToByteArray back into an Image. A Nothing array makes
    ''' the MemoryStream constructor throw, and undecodable bytes make FromStream throw; both return
    ''' Nothing.
    ''' </summary>
    Public Function ConvertByteArrayToImage(ByVal byteArrayIn As Byte()) As System.Drawing.Image
        ConvertByteArrayToImage = Nothing

        Try
            Using ms As New MemoryStream(byteArrayIn)
                Dim returnImage As Image = Image.FromStream(ms)
                ConvertByteArrayToImage = returnImage
            End Using
        Catch ex As Exception
            ConvertByteArrayToImage = Nothing

        End Try

    End Function

    ''' <summary>
    ''' Applies one table row to the element. Parameter columns (only when bApplyParamValues) set
    ''' driving parameter values. PartNumber and Description set the BOM fields of an assembly or
    ''' part, and Custom columns add custom properties, each after EvaluateTags has expanded
    ''' &lt;...&gt; tags. The non-parameter columns are then written a second time, then the element
    ''' regenerates and the scene updates and redraws.
    ''' </summary>
    Public Sub UpdatePROActivePartByRow(ByVal objShape As Object, ByVal cIZElement As interop.ICApiIronCAD.IZElement, ByVal cDataSource As Infragistics.Win.UltraWinDataSource.UltraDataSource, ByVal iRowIndex As Integer, ByVal bApplyParamValues As Boolean)

        Dim i As Integer
        For i = 0 To cDataSource.Band.Columns.Count - 1
            Dim strType As String = cDataSource.Band.Columns(i).Tag
            Dim strColumnKey = cDataSource.Band.Columns(i).Key

            ' The column key becomes the parameter or property name: "\_CUSTOM_Mat\" becomes
            ' "Mat", and "\Len\" becomes "Len".
            Dim strColName As String = strColumnKey.Replace("\", "")
            strColName = strColName.Replace("_CUSTOM_", "")

            If strType = "Parameter" Then
                If bApplyParamValues Then
                    ' A DBNull cell is skipped, so that parameter keeps its current value.
                    If Not IsDBNull(cDataSource.Rows(iRowIndex).GetCellValue(i)) Then

                        ' Val reads only a leading number and takes only "." as the decimal point.
                        ' A plain "12,5" is therefore applied as 12; only the range form below
                        ' replaces commas.
                        Dim strValue As String = cDataSource.Rows(iRowIndex).GetCellValue(i)
                        ' A leading "_" is dropped before the prefix checks, so "_@25" is handled
                        ' as "@25".
                        If strValue.StartsWith("_") Then
                            strValue = strValue.Substring(1)
                        End If

                        ' "@25" applies 25. A bare "@" is ignored and leaves the parameter
                        ' unchanged.
                        If strValue.StartsWith("@") Then
                            If strValue.Length > 1 Then
                                updateParameterValue(objShape, cIZElement, strColName, Val(strValue.Substring(1)))
                            End If
                        ElseIf strValue.StartsWith("[") Then
                            ' List form: "[10;20;30]" loses its brackets and applies the first
                            ' entry, 10.
                            Dim strCheck As String = strValue
                            strCheck = strCheck.Replace("[", "")
                            strCheck = strCheck.Replace("]", "")
                            Dim delimiters() As String = {";"}
                            Dim listValues() As String
                            listValues = strCheck.Split(delimiters, StringSplitOptions.None)

                            If listValues.Length > 0 Then
                                updateParameterValue(objShape, cIZElement, strColName, Val(listValues(0)))
                            End If

                        ElseIf strValue.ToString.StartsWith("<") Then
                            ' Range
                            Dim strCheck As String = strValue.ToString
                            ' Range form: "<5,5;8>" becomes "5,5;8"; the first entry, with comma
                            ' turned into point, gives the lower bound 5.5, which is the value
                            ' applied.
                            strCheck = strCheck.Replace("<", "")
                            strCheck = strCheck.Replace(">", "")
                            Dim delimiters() As String = {";"}
                            Dim listValues() As String
                            listValues = strCheck.Split(delimiters, StringSplitOptions.None)

                            Dim dblLowerVal As Double = Val(listValues(0).Replace(",", "."))
                            Dim dblUpperVal As Double = Val(listValues(listValues.Length - 1).Replace(",", "."))

                            updateParameterValue(objShape, cIZElement, strColName, dblLowerVal)

                        Else
                            ' Value by default
                            updateParameterValue(objShape, cIZElement, strColName, Val(strValue))
                        End If
                    End If
                End If
            ElseIf strType = "PartNumber" Then
                Try
                    Dim strPartNumber As String = ""

                    If Not IsDBNull(cDataSource.Rows(iRowIndex).GetCellValue(i)) Then
                        ' The cell value is converted to String by the assignment.
                        strPartNumber = cDataSource.Rows(iRowIndex).GetCellValue(i)
                    End If

                    ' We can find patterns of IC tags to be replaced sorround with < >
                    strPartNumber = EvaluateTags(strPartNumber, cIZElement, objShape)

                    ' Only an assembly or one of the four part types gets the BOM part number;
                    ' other element types are skipped, although the tags were still evaluated.
                    If cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                        Dim cIZAssembly As interop.ICApiIronCAD.IZAssembly
                        cIZAssembly = cIZElement
                        cIZAssembly.BOMPartNumber = strPartNumber
                    ElseIf cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Or
                        cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or
                        cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Or
                        cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                        Dim cIZPart As interop.ICApiIronCAD.IZPart
                        cIZPart = cIZElement
                        cIZPart.BOMPartNumber = strPartNumber
                    End If
                Catch ex As Exception
                End Try
            ElseIf strType = "Description" Then
                Dim strDescription As String = ""

                If Not IsDBNull(cDataSource.Rows(iRowIndex).GetCellValue(i)) Then
                    strDescription = cDataSource.Rows(iRowIndex).GetCellValue(i)
                End If

                strDescription = EvaluateTags(strDescription, cIZElement, objShape)

                If cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Dim cIZAssembly As interop.ICApiIronCAD.IZAssembly
                    cIZAssembly = cIZElement
                    cIZAssembly.BOMDescription = strDescription
                ElseIf cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Or
                        cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or
                        cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Or
                        cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                    Dim cIZPart As interop.ICApiIronCAD.IZPart
                    cIZPart = cIZElement
                    cIZPart.BOMDescription = strDescription
                End If
                '--------------------------------------------------------------------------
            ElseIf strType = "Custom" Then

                Dim strCustomPropValue As String = ""

                If Not IsDBNull(cDataSource.Rows(iRowIndex).GetCellValue(i)) Then
                    strCustomPropValue = cDataSource.Rows(iRowIndex).GetCellValue(i)
                End If

                strCustomPropValue = EvaluateTags(strCustomPropValue, cIZElement, objShape)

                ' An empty result is written as a single space rather than an empty string.
                If strCustomPropValue = "" Then
                    strCustomPropValue = " "
                End If

                Try
                    Dim cIZCustPropMgr As interop.ICApiIronCAD.IZCustomPropMgr
                    cIZCustPropMgr = cIZElement.CustomPropMgr
                    cIZCustPropMgr.AddCustomProp(strColName, strCustomPropValue, True)
                Catch ex As Exception

                End Try

            End If
        Next

        ' Update the BOM data and the custom properties once more
        For i = 0 To cDataSource.Band.Columns.Count - 1
            ' This second pass runs after every Parameter column has been written, so tags that
            ' read parameter values see the new values whatever the column order.
            Dim strType As String = cDataSource.Band.Columns(i).Tag
            Dim strColumnKey = cDataSource.Band.Columns(i).Key

            Dim strColName As String = strColumnKey.Replace("\", "")
            strColName = strColName.Replace("_CUSTOM_", "")

            If strType = "PartNumber" Then
                ' --------------------------------------------------
                ' Part Number
                Try
                    Dim strPartNumber As String = ""

                    If Not IsDBNull(cDataSource.Rows(iRowIndex).GetCellValue(i)) Then
                        strPartNumber = cDataSource.Rows(iRowIndex).GetCellValue(i)
                    End If

                    ' We can find patterns of IC tags to be replaced sorround with < >
                    strPartNumber = EvaluateTags(strPartNumber, cIZElement, objShape)

                    If cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                        Dim cIZAssembly As interop.ICApiIronCAD.IZAssembly
                        cIZAssembly = cIZElement
                        cIZAssembly.BOMPartNumber = strPartNumber
                    ElseIf cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Or
                        cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or
                        cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Or
                        cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                        Dim cIZPart As interop.ICApiIronCAD.IZPart
                        cIZPart = cIZElement
                        cIZPart.BOMPartNumber = strPartNumber
                    End If
                Catch ex As Exception
                End Try
            ElseIf strType = "Description" Then
                ' --------------------------------------------------
                ' Description
                Dim strDescription As String = ""

                If Not IsDBNull(cDataSource.Rows(iRowIndex).GetCellValue(i)) Then
                    strDescription = cDataSource.Rows(iRowIndex).GetCellValue(i)
                End If

                ' We can find patterns of IC tags to be replaced sorround with < >
                strDescription = EvaluateTags(strDescription, cIZElement, objShape)

                If cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Dim cIZAssembly As interop.ICApiIronCAD.IZAssembly
                    cIZAssembly = cIZElement
                    cIZAssembly.BOMDescription = strDescription
                ElseIf cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Or
                        cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or
                        cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Or
                        cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                    Dim cIZPart As interop.ICApiIronCAD.IZPart
                    cIZPart = cIZElement
                    cIZPart.BOMDescription = strDescription
                End If
            ElseIf strType = "Custom" Then
                ' --------------------------------------------------
                ' Custom property
                Dim strCustomPropValue As String = ""

                If Not IsDBNull(cDataSource.Rows(iRowIndex).GetCellValue(i)) Then
                    strCustomPropValue = cDataSource.Rows(iRowIndex).GetCellValue(i)
                End If

                strCustomPropValue = EvaluateTags(strCustomPropValue, cIZElement, objShape)

                If strCustomPropValue = "" Then
                    strCustomPropValue = " "
                End If

                Try
                    Dim cIZCustPropMgr As interop.ICApiIronCAD.IZCustomPropMgr
                    cIZCustPropMgr = cIZElement.CustomPropMgr
                    cIZCustPropMgr.AddCustomProp(strColName, strCustomPropValue, True)
                Catch ex As Exception

                End Try
            End If
        Next


        ' Regenerate
        If cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
            Dim cIZAssembly As interop.ICApiIronCAD.IZAssembly
            cIZAssembly = cIZElement
            ' Assemblies regenerate their parts, and the four part types regenerate themselves.
            ' Other types skip regeneration, but the scene is still updated and redrawn.
            cIZAssembly.RegenerateParts(True)
        ElseIf cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Or
                cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or
                cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Or
                cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
            Dim cIZPart As interop.ICApiIronCAD.IZPart
            cIZPart = cIZElement
            cIZPart.Regenerate()
        End If

        ' Update Scene
        Dim cIZScene As interop.ICApiIronCAD.IZSceneDoc
        ' The owning document is cast to the scene document so that Update and Redraw can be
        ' called on it.
        cIZScene = CType(cIZElement.OwningDoc, interop.ICApiIronCAD.IZSceneDoc)
        cIZScene.Update()
        cIZScene.Redraw()

    End Sub
    Private Function EvaluateTags(ByVal strValue As String, ByVal cIZElement As interop.ICApiIronCAD.IZElement, ByVal objShape As Object) As String
        EvaluateTags = strValue

        Dim strResult As String
        strResult = strValue

        ' A value with no "<" is returned unchanged without any lookups.
        If strResult.Contains("<") Then
            Dim i As Integer = 0 'index cursor to move on string
            Dim ModifyOnce As Integer = 0 'to avoid infinite loop

            Do
                ' The search always restarts at index 0. A tag that cannot be replaced, such as
                ' "<>", an unknown SB_ tag or a failed property lookup, is therefore found again
                ' each time until the cap ends the loop.
                i = strResult.IndexOf("<", 0)
                If i >= 0 Then
                    Dim j = strResult.IndexOf(">", i)
                    ' A "<" with no ">" after it ends the expansion, leaving the rest as it is.
                    If j > 0 Then
                        Dim sc = strResult.Substring(i + 1, j - i - 1)
                        If sc <> "" Then
                            If sc.StartsWith("@") Then
                                Try
                                    ' Every "@" in the tag is removed, not just the leading one.
                                    Dim strCustomProp As String = sc.Replace("@", "")
                                    Dim cIZCustPropMgr As interop.ICApiIronCAD.IZCustomPropMgr
                                    cIZCustPropMgr = cIZElement.CustomPropMgr
                                    Dim strCPVal As String = cIZCustPropMgr.GetValueByName(strCustomProp)
                                    ' Replace swaps every copy of this tag in the string, so a
                                    ' repeated tag is resolved in one step.
                                    strResult = strResult.Replace("<" + sc + ">", strCPVal)
                                Catch ex As Exception

                                End Try
                            Else
                                If sc.StartsWith("SB_") Then
                                    ' Dimensions validations
                                    Dim cIPROElementBoundingBox As IPROElementBoundingBox
                                    cIPROElementBoundingBox = New IPROElementBoundingBox(cIZElement)
                                    ' The bounding box is computed again for each SB_ tag. If the
                                    ' calculation fails, the tag stays as written.
                                    If cIPROElementBoundingBox.CalculateBoundingBox() Then
                                        Dim dHeight = cIPROElementBoundingBox.DistZ
                                        Dim dWidth = cIPROElementBoundingBox.DistY
                                        Dim dLength = cIPROElementBoundingBox.DistX

                                        If sc = "SB_H" Then
                                            Dim strH As String = dHeight.ToString.Replace(",", ".")
                                            strResult = strResult.Replace("<" + sc + ">", strH)
                                        ElseIf sc = "SB_W" Then
                                            Dim strW As String = dWidth.ToString.Replace(",", ".")
                                            strResult = strResult.Replace("<" + sc + ">", strW)
                                        ElseIf sc = "SB_L" Then
                                            Dim strL As String = dLength.ToString.Replace(",", ".")
                                            strResult = strResult.Replace("<" + sc + ">", strL)
                                        End If
                                    End If
                                Else
                                    Dim nparamval As Double = 0
                                    ' Any tag not starting with "@" or "SB_" is taken as a
                                    ' parameter name of objShape, and the value GetParamInShape
                                    ' puts into nparamval replaces it.
                                    ParamUtils.GetParamInShape(objShape, sc, nparamval, "")
                                    Dim strparamval As String = nparamval.ToString.Replace(",", ".")
                                    strResult = strResult.Replace("<" + sc + ">", strparamval)
                                End If
                            End If
                        End If
                    Else
                        Exit Do
                    End If

                Else
                    Exit Do
                End If

                ' At most 20 passes are made; the loop also ends when the last "<" position lies
                ' past the end of the string as it now stands.
                ModifyOnce += 1
            Loop Until ModifyOnce = 20 OrElse i >= strResult.Length
        End If

        Return strResult
    End Function
    ''' <summary>
    ''' Builds a new UltraDataSource, not bound to any grid, from the element's stored table. It
    ''' adds the same String columns as AddAttributeElementToGrid with the type in Tag, then one row
    ''' per stored row. Returns Nothing when the element has no "IPROActivePart" set or any step
    ''' throws.
    ''' </summary>
    Public Function GetPROActiveDataSource(ByVal cIZElement As interop.ICApiIronCAD.IZElement) As Infragistics.Win.UltraWinDataSource.UltraDataSource
        GetPROActiveDataSource = Nothing
        Dim cAttrSet As interop.ICApiIronCAD.IZAttributeSet = Nothing
        Dim cAttr As interop.ICApiIronCAD.IZAttribute
        Try
            cAttrSet = cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart")
        Catch ex As Exception
        End Try

        Try
            If Not cAttrSet Is Nothing Then
                Dim cIPDS As Infragistics.Win.UltraWinDataSource.UltraDataSource
                cIPDS = New Infragistics.Win.UltraWinDataSource.UltraDataSource

                cAttr = cAttrSet.Item("IColumns")
                Dim cIZAttrSetColumns As interop.ICApiIronCAD.IZAttributeSet = cAttr.AttributeSet
                cAttr = cIZAttrSetColumns.get_ByIndex(1)
                Dim strAllColumns As String = cAttr.AttributeValue
                Dim delimiters2() As String = {"|"}
                Dim listColumns() As String
                Dim delimeterCol() As String = {";"}
                listColumns = strAllColumns.Split(delimiters2, StringSplitOptions.None)

                Dim cIZAttrSet As interop.ICApiIronCAD.IZAttributeSet

                For index1 = 0 To listColumns.Length - 2
                    Dim listDivCol() As String
                    listDivCol = listColumns(index1).Split(delimeterCol, StringSplitOptions.None)
                    Dim col As String = listDivCol(0)
                    Dim title As String = listDivCol(1)
                    Dim typeColumn As String = listDivCol(2)

                    Dim ultraColumn As Infragistics.Win.UltraWinDataSource.UltraDataColumn = Nothing

                    If typeColumn = "Parameter" Then
                        ' Both branches add a String column keyed by the title, so the table's
                        ' column keys are exactly the stored titles.
                        ultraColumn = cIPDS.Band.Columns.Add(title, GetType(System.String))
                    Else
                        ultraColumn = cIPDS.Band.Columns.Add(title, GetType(System.String))
                    End If

                    ultraColumn.ReadOnly = Infragistics.Win.DefaultableBoolean.False
                    ultraColumn.AllowDBNull = Infragistics.Win.DefaultableBoolean.True
                    ultraColumn.Tag = typeColumn

                Next

                'Fill the rows on the grid
                Dim delimeterRows() As String = {"|"}
                cAttr = cAttrSet.Item("IRows")
                cIZAttrSet = cAttr.AttributeSet
                ' Rows are read here by 1-based position, not by their "RowN" names.
                For index2 = 1 To cIZAttrSet.Count
                    cAttr = cIZAttrSet.get_ByIndex(index2)
                    Dim strRow As String = cAttr.AttributeValue

                    Dim dataRow As Infragistics.Win.UltraWinDataSource.UltraDataRow = cIPDS.Rows.Add()

                    Dim listDataRow() As String
                    listDataRow = strRow.Split(delimeterRows, StringSplitOptions.None)
                    For indNRD = 0 To listDataRow.Length - 2
                        Try
                            dataRow.SetCellValue(indNRD, listDataRow(indNRD))
                        Catch ex As Exception
                        End Try

                    Next
                Next

                'Return the datasource
                GetPROActiveDataSource = cIPDS
            End If

        Catch ex As Exception
            GetPROActiveDataSource = Nothing
        End Try

    End Function


    ''' <summary>
    ''' Finds the table row whose Parameter cells all equal the shape's current parameter values,
    ''' taken from page units to the table's unit (GetUOM + 1). It then writes that row's
    ''' PartNumber, Description and Custom values and regenerates. Returns True only when a row
    ''' matched.
    ''' </summary>
    Public Function UpdateBOMAndCustomsUsingParameters(ByVal objPage As Object, ByVal cIZElement As interop.ICApiIronCAD.IZElement, ByVal bUpdateNamePart As Boolean, ByVal iPartNameMode As Integer) As Boolean
        UpdateBOMAndCustomsUsingParameters = False
        Dim objItem As Object = XformIZElementToTShape(objPage, cIZElement)
        ' The instance shape behind the page shape is what parameters are read from and tags are
        ' evaluated against.
        Dim objTShape As Object = objItem.instanceshape

        Dim cAttrSet As interop.ICApiIronCAD.IZAttributeSet = Nothing
        Try
            cAttrSet = cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart")
        Catch ex As Exception
        End Try

        If Not cAttrSet Is Nothing Then
            Dim cAppOptns As interop.ICApiIronCAD.IZBaseAppOptions = cIZElement.Application
            ' The application's dialog precision sets how many decimals the parameter is rounded
            ' to before it is compared with the cell.
            Dim iDPres = cAppOptns.General.DialogPrecision

            ' STEP 1: Find the corresponding row on the DS
            Dim cRowDS As Infragistics.Win.UltraWinDataSource.UltraDataSource = GetPROActiveDataSource(cIZElement)

            If Not cRowDS Is Nothing Then
                Dim iThisRowDS As Integer = -1

                Dim i, j As Integer
                For i = 0 To cRowDS.Rows.Count - 1
                    Dim bEqualRow As Boolean = True
                    For j = 0 To cRowDS.Band.Columns.Count - 1
                        Dim cUDColumn = cRowDS.Band.Columns(j)
                        Dim columnType = cUDColumn.Tag
                        If columnType = "Parameter" Then
                            Dim strColName As String = cUDColumn.Key.Replace("\", "")
                            ' For example, a parameter of 25.0004 in the table unit, rounded at
                            ' precision 3, gives 25; a cell holding "25" then matches.
                            Dim dValParam As Double = GetParameterValueInTableUnit(objTShape, cIZElement, strColName)
                            Dim dValCell As Double = Val(cRowDS.Rows(i).GetCellValue(j))
                            If dValCell <> Math.Round(dValParam, iDPres) Then
                                bEqualRow = False
                                Exit For
                            End If
                        End If
                    Next

                    ' The search takes the first matching row; later rows with the same parameter
                    ' values are never used.
                    If bEqualRow Then
                        ' Found Row
                        iThisRowDS = i
                        Exit For
                    End If
                Next

                If iThisRowDS >= 0 Then
                    ' We found the row

                    ' STEP 2: Update the ICAttributes
                    Dim cIZSceneDoc As interop.ICApiIronCAD.IZSceneDoc

                    For i = 0 To cRowDS.Band.Columns.Count - 1
                        Dim strType As String = cRowDS.Band.Columns(i).Tag

                        Dim strColumnKey = cRowDS.Band.Columns(i).Key

                        Dim strColName As String = strColumnKey.Replace("\", "")
                        strColName = strColName.Replace("_CUSTOM_", "")

                        If strType = "PartNumber" Then
                            Try
                                Dim strPartNumber As String = ""

                                ' A DBNull cell writes "" to the element without any tag
                                ' evaluation.
                                If Not IsDBNull(cRowDS.Rows(iThisRowDS).GetCellValue(i)) Then
                                    strPartNumber = cRowDS.Rows(iThisRowDS).GetCellValue(i)

                                    ' We can find patterns of IC tags to be replaced sorround with < >
                                    strPartNumber = EvaluateTags(strPartNumber, cIZElement, objTShape)
                                End If

                                ' Assign value to element
                                If cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                                    Dim cIZAssembly As interop.ICApiIronCAD.IZAssembly
                                    cIZAssembly = cIZElement
                                    cIZAssembly.BOMPartNumber = strPartNumber
                                ElseIf cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Or
                                        cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or
                                        cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Or
                                        cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                                    Dim cIZPart As interop.ICApiIronCAD.IZPart
                                    cIZPart = cIZElement
                                    cIZPart.BOMPartNumber = strPartNumber
                                End If

                                ' Update name
                                If bUpdateNamePart Then
                                    ' With bUpdateNamePart set, mode 0 renames the element to the
                                    ' part number and mode 1 to the description; any other mode
                                    ' leaves the name unchanged.
                                    If iPartNameMode = 0 Then
                                        cIZElement.Name = strPartNumber
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                        ElseIf strType = "Description" Then
                            Try
                                Dim strDescription As String = ""

                                If Not IsDBNull(cRowDS.Rows(iThisRowDS).GetCellValue(i)) Then
                                    strDescription = cRowDS.Rows(iThisRowDS).GetCellValue(i)

                                    ' We can find patterns of IC tags to be replaced sorround with < >
                                    strDescription = EvaluateTags(strDescription, cIZElement, objTShape)
                                End If

                                ' Assign value to element
                                If cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                                    Dim cIZAssembly As interop.ICApiIronCAD.IZAssembly
                                    cIZAssembly = cIZElement
                                    cIZAssembly.BOMDescription = strDescription
                                ElseIf cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Or
                                        cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or
                                        cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Or
                                        cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                                    Dim cIZPart As interop.ICApiIronCAD.IZPart
                                    cIZPart = cIZElement
                                    cIZPart.BOMDescription = strDescription
                                End If

                                ' Update name
                                If bUpdateNamePart Then
                                    If iPartNameMode = 1 Then
                                        cIZElement.Name = strDescription
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                        ElseIf strType = "Custom" Then
                            Try
                                Dim strCustomPropValue As String = ""

                                If Not IsDBNull(cRowDS.Rows(iThisRowDS).GetCellValue(i)) Then
                                    strCustomPropValue = cRowDS.Rows(iThisRowDS).GetCellValue(i)

                                    ' We can find patterns of IC tags to be replaced sorround with < >
                                    strCustomPropValue = EvaluateTags(strCustomPropValue, cIZElement, objTShape)
                                End If

                                If strCustomPropValue = "" Then
                                    strCustomPropValue = " "
                                End If

                                Try
                                    Dim cIZCustPropMgr As interop.ICApiIronCAD.IZCustomPropMgr
                                    cIZCustPropMgr = cIZElement.CustomPropMgr
                                    cIZCustPropMgr.AddCustomProp(strColName, strCustomPropValue, True)
                                Catch ex As Exception

                                End Try

                            Catch ex As Exception
                            End Try
                        End If
                    Next

                    ' Regenerate
                    If cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                        Dim cIZAssembly As interop.ICApiIronCAD.IZAssembly
                        cIZAssembly = cIZElement
                        cIZAssembly.RegenerateParts(True)
                    ElseIf cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Or
                            cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or
                            cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Or
                            cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                        Dim cIZPart As interop.ICApiIronCAD.IZPart
                        cIZPart = cIZElement
                        cIZPart.Regenerate()
                    End If

                    ' Update Scene
                    cIZSceneDoc = cIZElement.OwningDoc
                    cIZSceneDoc.Update()
                    cIZSceneDoc.Redraw()

                    UpdateBOMAndCustomsUsingParameters = True
                Else
                    ' When no row matches, the BOM part number and description are cleared. Custom
                    ' properties are kept, nothing is regenerated, and the result stays False.
                    If cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                        Dim cIZAssembly As interop.ICApiIronCAD.IZAssembly
                        cIZAssembly = cIZElement
                        cIZAssembly.BOMPartNumber = ""
                        cIZAssembly.BOMDescription = ""
                    ElseIf cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Or
                            cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or
                            cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Or
                            cIZElement.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                        Dim cIZPart As interop.ICApiIronCAD.IZPart
                        cIZPart = cIZElement
                        cIZPart.BOMPartNumber = ""
                        cIZPart.BOMDescription = ""
                    End If

                End If
            End If
        End If

    End Function


    ''' <summary>
    ''' Returns the value of the first parameter named strParNameToSet in the shape's own parameter
    ''' component, in page units, or 0.0 when none matches. Unlike the other lookups here,
    ''' parameters defined by an expression are included.
    ''' </summary>
    Public Function GetParameterValue(ByVal objShape As Object, ByVal strParNameToSet As String) As Double
        GetParameterValue = 0.0

        Dim cParams As New ArrayList
        Dim pComp As Object
        Dim lNumPars As Integer
        Dim strPName As String
        Dim lnInd As Long

        ' Obtains the params that exist in the assembly
        If (GetParamsInShape(objShape, cParams, False) > 0) Then

            For iCountParams = 0 To cParams.Count - 1
                pComp = cParams.Item(iCountParams)
                lNumPars = pComp.NumberOfParameters

                For i = 1 To lNumPars
                    ' pComp.GetParameterAt(i) --> get 3 params, first the pos of the last parameter, second the position of the parameter in the array of parameters, third pos of the parameter to update
                    lnInd = pComp.GetParameterAt(i)
                    strPName = pComp.ParameterName(lnInd)


                    If strParNameToSet = strPName Then
                        GetParameterValue = pComp.ParameterValue(lnInd)
                        Exit Function
                    End If

                Next

            Next
        End If
    End Function

    ''' <summary>GetParameterValue taken from page units to the unit of the element's table (GetUOM + 1).</summary>
    Public Function GetParameterValueInTableUnit(ByVal objShape As Object, ByVal cIZElement As interop.ICApiIronCAD.IZElement, ByVal strName As String) As Double
        Return New IPROUnits(cIZElement).ConvertUnits(Nothing, GetParameterValue(objShape, strName), IPROUnits.ICUnit.UNIT_PAGEUNITS, GetUOM(cIZElement) + 1)
    End Function

    ''' <summary>
    ''' Sets every driving parameter named strParNameToSet in the shape's own component. dblVal is
    ''' given in the table's unit (GetUOM + 1) and is converted to page units first. The loop does
    ''' not stop at the first match, so every parameter with that name is updated.
    ''' </summary>
    Private Sub updateParameterValue(ByVal objShape As Object, ByVal cIZElm As interop.ICApiIronCAD.IZElement, ByVal strParNameToSet As String, dblVal As Double)

        Dim iUOM As Integer = GetUOM(cIZElm) + 1

        ' Obtain en cParams the params that exist in the assembly
        Dim cParams As New ArrayList
        Dim pComp As Object
        Dim lNumPars As Integer
        Dim strPName As String
        Dim lnInd As Long

        ' Obtains the params that exist in the assembly
        If (GetParamsInShape(objShape, cParams, False) > 0) Then

            For iCountParams = 0 To cParams.Count - 1
                pComp = cParams.Item(iCountParams)
                lNumPars = pComp.NumberOfParameters

                For i = 1 To lNumPars
                    ' pComp.GetParameterAt(i) --> get 3 params, first the pos of the last parameter, second the position of the parameter in the array of parameters, third pos of the parameter to update
                    lnInd = pComp.GetParameterAt(i)
                    strPName = pComp.ParameterName(lnInd)
                    If strParNameToSet = strPName Then
                        ' Modify the value

                        Dim cIPROUnits = New IPROUnits(cIZElm)
                        Dim dblValuePageUnits As Double
                        dblValuePageUnits = cIPROUnits.ConvertUnits(Nothing, dblVal, iUOM, IPROUnits.ICUnit.UNIT_PAGEUNITS)
                        ' A parameter with an expression is left unchanged, with no error
                        ' reported.
                        If pComp.ParameterExpression(lnInd) = "" Then
                            pComp.ParameterValue(lnInd) = dblValuePageUnits
                        End If
                    End If
                Next
            Next
        End If
    End Sub


    ''' <summary>
    ''' Returns the unit code stored in the "UOM" attribute. It returns 0 when the set or attribute
    ''' is missing or reading throws; GetUOMName reports that 0 as millimetres.
    ''' </summary>
    Public Function GetUOM(ByVal cIZElement As interop.ICApiIronCAD.IZElement) As Integer
        GetUOM = 0

        Dim cAttrSet As interop.ICApiIronCAD.IZAttributeSet = Nothing

        Try
            cAttrSet = cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart")
        Catch ex As Exception
        End Try

        Try
            If Not cAttrSet Is Nothing Then
                ' Read the unit of measure
                Dim cAttr As interop.ICApiIronCAD.IZAttribute
                cAttr = cAttrSet.Item("UOM")

                GetUOM = cAttr.AttributeValue
            End If
        Catch ex As Exception
            GetUOM = 0
        End Try

    End Function

    ''' <summary>
    ''' Returns the localized unit name for the stored code: codes 0 to 5 map to the millimetre,
    ''' centimetre, metre, inch, foot and yard resources. Any other code, a missing attribute or an
    ''' error keeps the millimetre default.
    ''' </summary>
    Public Function GetUOMName(ByVal cIZElement As interop.ICApiIronCAD.IZElement) As String
        GetUOMName = My.Resources.UOM_MILLIMETERS

        Dim cAttrSet As interop.ICApiIronCAD.IZAttributeSet = Nothing

        Try
            cAttrSet = cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart")
        Catch ex As Exception
        End Try

        Try
            If Not cAttrSet Is Nothing Then
                ' Read the unit of measure
                Dim cAttr As interop.ICApiIronCAD.IZAttribute
                cAttr = cAttrSet.Item("UOM")

                Select Case (cAttr.AttributeValue)
                    Case 0
                        GetUOMName = My.Resources.UOM_MILLIMETERS
                        Exit Function
                    Case 1
                        GetUOMName = My.Resources.UOM_CENTIMETERS
                        Exit Function
                    Case 2
                        GetUOMName = My.Resources.UOM_METERS
                        Exit Function
                    Case 3
                        GetUOMName = My.Resources.UOM_INCHES
                        Exit Function
                    Case 4
                        GetUOMName = My.Resources.UOM_FEETS
                        Exit Function
                    Case 5
                        GetUOMName = My.Resources.UOM_YARDS
                        Exit Function
                End Select
            End If
        Catch ex As Exception
            GetUOMName = My.Resources.UOM_MILLIMETERS
        End Try
    End Function

    ''' <summary>
    ''' Replaces the "UOM" attribute with iUOM by deleting it and adding it again. Nothing happens
    ''' when the element has no "IPROActivePart" set, and all errors are swallowed.
    ''' </summary>
    Public Sub SetUOM(ByVal cIZElement As interop.ICApiIronCAD.IZElement, ByVal iUOM As Integer)
        Dim cAttrSet As interop.ICApiIronCAD.IZAttributeSet = Nothing

        Dim cAttr As interop.ICApiIronCAD.IZAttribute = Nothing

        Try
            cAttrSet = cIZElement.AttributeMgr.GetAttributeSet("IPROActivePart")
        Catch ex As Exception
        End Try

        Try
            If Not cAttrSet Is Nothing Then
                Try
                    ' If reading the attribute throws, cAttr stays Nothing and the delete is
                    ' skipped.
                    cAttr = cAttrSet.Item("UOM")
                Catch ex As Exception

                End Try

                If Not cAttr Is Nothing Then
                    cAttrSet.Delete("UOM")
                End If

                cAttrSet.Add("UOM", iUOM, False)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Converts a value from the page's units to iUnit, using the given page to find out what the
    ''' page units are.
    ''' </summary>
    Public Function ConvertFromPageUnitToUnit(ByVal objPage As Object, ByVal value As Double, ByVal iUnit As ICAOCommon.UnitUtils.ICUnit) As Double
        Dim cIUnitUtils As New ICAOCommon.UnitUtils()
        ConvertFromPageUnitToUnit = cIUnitUtils.ConvertUnits(objPage, value, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS, iUnit)
        cIUnitUtils = Nothing
    End Function

    ''' <summary>
    ''' Builds a 4x4 matrix from 16 values in row order, so mtx needs at least 16 elements. Only
    ''' elements 12 to 14 are converted from the API's length unit (metres) to page units; for
    ''' example, 0.01 becomes 10 when page units are millimetres.
    ''' </summary>
    Public Function GetMatrix4dFromArray(ByVal mtx() As Double, ByVal objPage As Object) As ICAOCommon.ICMatrix4d
        Dim arTempMatrix(3, 3) As Double
        Dim cIUnitUtils As New ICAOCommon.UnitUtils
        Dim cIMatrix As New ICAOCommon.ICMatrix4d

        ' The page is set on the converter before the row 3 conversions, which pass Nothing as
        ' their page argument.
        cIUnitUtils.Page = objPage

        arTempMatrix(0, 0) = mtx(0)
        arTempMatrix(0, 1) = mtx(1)
        arTempMatrix(0, 2) = mtx(2)
        arTempMatrix(0, 3) = mtx(3)
        arTempMatrix(1, 0) = mtx(4)
        arTempMatrix(1, 1) = mtx(5)
        arTempMatrix(1, 2) = mtx(6)
        arTempMatrix(1, 3) = mtx(7)
        arTempMatrix(2, 0) = mtx(8)
        arTempMatrix(2, 1) = mtx(9)
        arTempMatrix(2, 2) = mtx(10)
        arTempMatrix(2, 3) = mtx(11)
        arTempMatrix(3, 0) = cIUnitUtils.ConvertUnits(Nothing, mtx(12), ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        arTempMatrix(3, 1) = cIUnitUtils.ConvertUnits(Nothing, mtx(13), ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        arTempMatrix(3, 2) = cIUnitUtils.ConvertUnits(Nothing, mtx(14), ICAOCommon.UnitUtils.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, ICAOCommon.UnitUtils.ICUnit.UNIT_PAGEUNITS)
        arTempMatrix(3, 3) = mtx(15)

        cIMatrix.SetMatrix(arTempMatrix)

        Return cIMatrix

    End Function
    ' Obtains the rotation values of the TShape
    ' Params:    shape   --> TShape
    ' Result:    RotX, RotY, RotZ, RotAngle --> Values of the TShape rotation
    Public Sub GetShapeRotation(ByVal shape As Object, ByRef RotX As Double, ByRef RotY As Double, ByRef RotZ As Double, ByRef RotAngle As Double)

        ' Only the first positioning component is read; the four values are returned as stored,
        ' with no unit conversion.
        Dim pTrfShape = shape.Components(EyeShapeComponentTypes.eShapeComponentType_TrfShape).Item(1)

        RotX = pTrfShape.Variable(EyePositionAndAnchorComponentVariables.ePosComVariable_RX).Value
        RotY = pTrfShape.Variable(EyePositionAndAnchorComponentVariables.ePosComVariable_RY).Value
        RotZ = pTrfShape.Variable(EyePositionAndAnchorComponentVariables.ePosComVariable_RZ).Value
        RotAngle = pTrfShape.Variable(EyePositionAndAnchorComponentVariables.ePosComVariable_A).Value

    End Sub


End Module
