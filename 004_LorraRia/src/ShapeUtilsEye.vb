' Handles drag-and-drop commands on an IronCAD scene. They hide the selection or a hit part
' together with its internally linked elements, isolate the selection by hiding everything else,
' hand transparency to a helper, reset part size boxes, and start placing a shape along selected
' wires. Each public OnDragDrop handler works in the same order: it resolves the IronCAD
' application from the hook (ZIronCADApp first, then ZInovateApp), checks the licence, and only on
' success calls a Friend worker that does the scene work. The workers use the active document's
' selection first. When nothing is selected they fall back to the hit element or the whole scene.
' They report a count in a message box built from a resource string.
Imports System.Windows.Forms
Imports interop
Imports IronCADCOMInterop
Partial Public Class ShapeUtils

#Region "SETISOLATIONSTATE"
    ''' <summary>
    ''' Entry point for the hide and isolate drop. It returns without a message when the licence
    ''' check fails, so nothing in the scene changes.
    ''' </summary>
    Public Sub OnDragDropSetHiddenState(ByVal pDragDropHook As Object)
        Dim objIPROLic As IPROMain.IPROLic = New IPROMain.IPROLic
        Dim llicRet As Long = 0
        Dim llicDate As Long = 0
        Dim bLicOk As Boolean = False
        Dim LApp As Object

        LApp = pDragDropHook.application
        Dim m_cIC As ICApiIronCAD.IZBaseApp = Nothing
        ' Each lookup has its own Try, so a host that lacks ZIronCADApp can still be reached
        ' through ZInovateApp. If both lookups fail, m_cIC stays Nothing and is passed on as it
        ' is.
        Try
            m_cIC = LApp.ZIronCADApp
        Catch exc As Exception
        End Try
        Try
            If m_cIC Is Nothing Then
                m_cIC = LApp.ZInovateApp
            End If
        Catch exc As Exception
        End Try
        ' There are two licence paths. Add-in builds ask the host for an add-in licence, and only
        ' VB_ADDIN or VB_ADDIN_FULL count as valid; any other result leaves bLicOk False. Other
        ' builds verify the licence file in the application folder.
        If objIPROLic.IsIronCADAddinVersion = True Then
            objIPROLic.SilentMode = False
            Select Case objIPROLic.VerifyIronCADAddInLicense(m_cIC)
                Case IPROMain.IPROLic.LicenseAddinType.VB_ADDIN
                    bLicOk = True
                Case IPROMain.IPROLic.LicenseAddinType.VB_ADDIN_FULL
                    bLicOk = True
            End Select
        Else
            objIPROLic.SilentMode = False
            ' verifyLicense returns a value and also fills llicDate by reference. The licence is
            ' accepted only when the returned value minus llicDate equals the fixed constant
            ' tested on the next line.
            llicRet = objIPROLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", llicDate)
            If ((llicRet - llicDate) = 15061985) = False Then
                bLicOk = False
            Else
                bLicOk = True
            End If
        End If
        objIPROLic = Nothing
        If bLicOk = False Then
            Exit Sub
        End If
        ' m_cIC is passed on rather than looked up again, and the worker reads ActiveDoc from it.
        SetHiddenStateOfDrop(pDragDropHook, m_cIC)
    End Sub

    ''' <summary>What the drop does once the licence check has passed (tries and tests start here).</summary>
    Friend Sub SetHiddenStateOfDrop(ByVal pDragDropHook As Object, ByVal m_cIC As ICApiIronCAD.IZBaseApp)
        ' All steps run inside one Try with an empty Catch. A failure part-way therefore leaves
        ' whatever selection and hidden state was already applied, and no message is shown.
        Try
            Dim bRightButtonDown As Boolean = pDragDropHook.RightButtonDown
            Dim m_cIZSceneDoc As ICApiIronCAD.IZSceneDoc = m_cIC.ActiveDoc
            Dim oCurrentIZElem As ICApiIronCAD.IZElement = Nothing
            ' ni counts the affected elements for the status message. It is typed Object, so the
            ' additions below are late-bound.
            Dim ni As Object = 0
            Dim collSelectedElems As ICApiIronCAD.IZArray = m_cIZSceneDoc.SelectionMgr.GetSelectedElementsZArray
            Dim lSelElems As Long = 0
            ' Count fills lSelElems by reference instead of returning it.
            collSelectedElems.Count(lSelElems)
            If lSelElems > 0 Then
                ' A left-button drop with a selection collects each selected element plus its
                ' internally linked elements into the selection. A single HideSelectedElements
                ' call after the loops then hides all of them.
                If bRightButtonDown = False Then
                    For idx As Integer = 0 To lSelElems - 1
                        collSelectedElems.Get(idx, oCurrentIZElem)
                        ni = ni + 1
                        Dim psAssy As ICApiIronCAD.IZSceneElement = oCurrentIZElem
                        Dim collChildrenElems As Object = psAssy.GetInternallyLinkedElements
                        For i As Integer = 0 To collChildrenElems.length - 1
                            Dim oElemChild As ICApiIronCAD.IZElement = collChildrenElems(i)
                            m_cIZSceneDoc.SelectionMgr.AddElementToSelection(oElemChild, True)
                            If oCurrentIZElem.Id <> oElemChild.Id Then
                                ' A selected element counts once, and its linked elements count
                                ' only when their Id differs from it. Example: a selected element
                                ' whose linked list is [itself, A, B] adds 1 + 2 = 3 to ni.
                                ni = ni + 1
                            End If
                        Next
                    Next
                    m_cIZSceneDoc.SelectionMgr.HideSelectedElements()
                Else
                    ' A right-button drop with a selection isolates it. The steps are: unhide all,
                    ' select all top-level elements, swap each ancestor of the kept elements for
                    ' that ancestor's other children, hide what is selected, then reselect the
                    ' originals and clear IsHidden on them and their parents.
                    m_cIZSceneDoc.SelectionMgr.UnhideAllElements()
                    m_cIZSceneDoc.SelectionMgr.RemoveAllFromSelection()
                    m_cIZSceneDoc.SelectionMgr.SelectAllTopLevelElements()
                    ' collSelectedElems was read before the selection changed, so it still holds
                    ' the user's original elements in each of these loops.
                    For idx As Integer = 0 To lSelElems - 1
                        collSelectedElems.Get(idx, oCurrentIZElem)
                        m_cIZSceneDoc.SelectionMgr.RemoveElementFromSelection(oCurrentIZElem)
                        ' Walks up from the kept element, replacing each assembly ancestor in the
                        ' selection with its other children. The hide then covers the siblings but
                        ' not the branch that leads to the kept element.
                        ManageSelectionElements(oCurrentIZElem, m_cIZSceneDoc)
                    Next
                    m_cIZSceneDoc.SelectionMgr.HideSelectedElements()
                    m_cIZSceneDoc.SelectionMgr.RemoveAllFromSelection()
                    ' The third pass puts the original elements back into the selection and makes
                    ' them visible again.
                    For idx As Integer = 0 To lSelElems - 1
                        collSelectedElems.Get(idx, oCurrentIZElem)
                        m_cIZSceneDoc.SelectionMgr.AddElementToSelection(oCurrentIZElem, 1)
                        Try
                            ' Assemblies and other elements are cast to different interfaces to
                            ' reach IsHidden. If a cast fails, the inner Catch swallows the error
                            ' and the loop moves on to the next element.
                            If oCurrentIZElem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                                Dim cIZAsy As ICApiIronCAD.IZAssembly = oCurrentIZElem
                                cIZAsy.IsHidden = False
                                ' Passing False clears IsHidden on every assembly ancestor up the
                                ' chain, so the kept element does not stay inside a hidden parent.
                                SetParentVisibility(oCurrentIZElem, False)
                            Else
                                Dim cIZPrt As ICApiIronCAD.IZPart = oCurrentIZElem
                                cIZPrt.IsHidden = False
                                SetParentVisibility(oCurrentIZElem, False)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                End If
            Else
                ' With no selection and no hit element, only a right-button drop does anything,
                ' and it unhides all. A left-button drop on empty space leaves ni at 0, so no
                ' message appears.
                If pDragDropHook.HitElement Is Nothing Then
                    If bRightButtonDown = True Then
                        m_cIZSceneDoc.SelectionMgr.UnhideAllElements()
                    End If
                Else
                    Dim oTmpElem As Object
                    Dim lId As Long
                    ' The hit part's tsid is used as the element Id. The matching IZElement is
                    ' looked up through the document's IZSceneDocUtility interface.
                    oTmpElem = pDragDropHook.HitElement.Part(True)
                    lId = oTmpElem.tsid
                    Dim cIZScenedocu As ICApiIronCAD.IZSceneDocUtility
                    cIZScenedocu = m_cIZSceneDoc
                    Dim mElem As ICApiIronCAD.IZElement
                    mElem = cIZScenedocu.GetElementById(lId)
                    m_cIZSceneDoc.SelectionMgr.AddElementToSelection(mElem, True)
                    ' The hit element counts once, and its linked elements are counted in the same
                    ' way as in the selection branch.
                    ni = ni + 1
                    Dim psAssy As ICApiIronCAD.IZSceneElement = mElem
                    Dim collChildrenElems As Object = psAssy.GetInternallyLinkedElements
                    For i As Integer = 0 To collChildrenElems.length - 1
                        Dim oElemChild As ICApiIronCAD.IZElement = collChildrenElems(i)
                        m_cIZSceneDoc.SelectionMgr.AddElementToSelection(oElemChild, True)
                        If oElemChild.Id <> mElem.Id Then
                            ni = ni + 1
                        End If
                    Next
                    m_cIZSceneDoc.SelectionMgr.HideSelectedElements()
                End If
            End If
            ' The message appears only when something was counted. The right-button isolate
            ' branches never increment ni, so they show nothing.
            If ni > 0 Then
                Dim sMsg As String
                sMsg = My.Resources.SN_HIDESTATUS
                ' "%i" in the resource text is replaced by the count. Example: with ni = 3, every
                ' "%i" becomes "3".
                sMsg = sMsg.Replace("%i", ni)
                MessageBox.Show(sMsg, "LorraRia")
            End If
        Catch ex As Exception
        End Try
    End Sub
    'Metodi aggiunti per gestire selezione figli di assiemi
    Private Sub ManageSelectionElements(ByVal cIZElem As ICApiIronCAD.IZElement, _
                                              ByVal cIZsceneDoc As ICApiIronCAD.IZSceneDoc)
        ' Both this wrapper and its callee swallow exceptions. A failure therefore only stops the
        ' upward walk for this one element, and the caller's loop continues.
        Try
            SetParentSelectionStatus(cIZElem, cIZsceneDoc)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Climbs from cIZElem through consecutive assembly parents. At each one it removes the parent
    ''' from the selection, adds all of the parent's children except the one on the path, and then
    ''' repeats for the parent. Example: with Top &gt; Sub &gt; Part, a call on Part deselects Sub
    ''' and selects Sub's other children, then deselects Top and selects Top's children other than
    ''' Sub.
    ''' </summary>
    Private Sub SetParentSelectionStatus(ByVal cIZElem As ICApiIronCAD.IZElement, _
                                              ByVal cIZsceneDoc As ICApiIronCAD.IZSceneDoc)
        Try
            Dim cParent As ICApiIronCAD.IZElement = cIZElem.GetParent
            If Not (cParent Is Nothing) Then
                If cParent.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    cIZsceneDoc.SelectionMgr.RemoveElementFromSelection(cParent)
                    'add all children to selection
                    Dim cCild As ICApiIronCAD.IZElement = cParent.GetFirstChild
                    ' Iteration uses GetFirstChild and GetNextChild on the same parent object, so
                    ' the parent keeps the position between calls. The recursion on the line after
                    ' the loop runs only once the loop is finished.
                    Do While Not (cCild Is Nothing)
                        If cCild.Id <> cIZElem.Id Then
                            cIZsceneDoc.SelectionMgr.AddElementToSelection(cCild, True)
                        End If
                        cCild = cParent.GetNextChild
                    Loop
                    SetParentSelectionStatus(cParent, cIZsceneDoc)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Climbs through consecutive assembly parents and removes each one from the selection, without
    ''' adding any siblings. It stops at the root or at the first parent that is not an assembly.
    ''' </summary>
    Private Sub FixParentSelectionStatus(ByVal cIZElem As ICApiIronCAD.IZElement, _
                                              ByVal cIZsceneDoc As ICApiIronCAD.IZSceneDoc)
        Try
            Dim cParent As ICApiIronCAD.IZElement = cIZElem.GetParent
            If Not (cParent Is Nothing) Then
                If cParent.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    cIZsceneDoc.SelectionMgr.RemoveElementFromSelection(cParent)
                    FixParentSelectionStatus(cParent, cIZsceneDoc)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets IsHidden to bStatus on the ancestors of cIZElem. It keeps climbing while the current
    ''' element is an assembly, part or sheet-metal part. The climb ends at the root, at an element
    ''' of another type, or at the first exception, because the inner Catch exits the loop. Example:
    ''' a parent that cannot be cast to IZAssembly ends the loop.
    ''' </summary>
    Private Sub SetParentVisibility(ByVal cIZElem As ICApiIronCAD.IZElement, _
                                              ByVal bStatus As Boolean)
        Try
            Dim oCurrentIZElem As ICApiIronCAD.IZElement = cIZElem
            Do
                Try
                    If oCurrentIZElem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Or _
                            oCurrentIZElem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or _
                            oCurrentIZElem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then

                        ' The element itself is never changed. Only its parents are, starting one
                        ' level up.
                        oCurrentIZElem = oCurrentIZElem.GetParent
                        If Not (oCurrentIZElem Is Nothing) Then
                            Dim cIZAsy As ICApiIronCAD.IZAssembly = oCurrentIZElem
                            cIZAsy.IsHidden = bStatus
                        Else
                            Exit Do
                        End If
                    Else
                        Exit Do
                    End If
                Catch ex As Exception
                    Exit Do
                End Try
            Loop While Not oCurrentIZElem Is Nothing
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "SETHIDDENSTATE"
    ''' <summary>
    ''' Delegates entirely to IPROSetVisibility.OnDragDropSetHiddenState with the same hook. No app
    ''' lookup or licence check is done in this class for this path.
    ''' </summary>
    Public Sub OnDragDropSetIsolateState(ByVal pDragDropHook As Object)
        Dim cIROHideL As IPROSetVisibility
        cIROHideL = New IPROSetVisibility
        cIROHideL.OnDragDropSetHiddenState(pDragDropHook)
    End Sub
#End Region

#Region "SETTRANSPARENCYSTATE"
    ''' <summary>
    ''' Uses the same app lookup and licence steps as the hide handler. On success, the resolved app
    ''' is handed to a new SetTransparency instance, which handles the drop.
    ''' </summary>
    Public Sub OnDragDropSetTransparencyState(ByVal pDragDropHook As Object)
        Dim objIPROLic As IPROMain.IPROLic = New IPROMain.IPROLic
        Dim llicRet As Long = 0
        Dim llicDate As Long = 0
        Dim bLicOk As Boolean = False
        Dim LApp As Object

        LApp = pDragDropHook.application
        Dim m_cIC As ICApiIronCAD.IZBaseApp = Nothing
        Try
            m_cIC = LApp.ZIronCADApp
        Catch exc As Exception
        End Try
        Try
            If m_cIC Is Nothing Then
                m_cIC = LApp.ZInovateApp
            End If
        Catch exc As Exception
        End Try
        If objIPROLic.IsIronCADAddinVersion = True Then
            objIPROLic.SilentMode = False
            Select Case objIPROLic.VerifyIronCADAddInLicense(m_cIC)
                Case IPROMain.IPROLic.LicenseAddinType.VB_ADDIN
                    bLicOk = True
                Case IPROMain.IPROLic.LicenseAddinType.VB_ADDIN_FULL
                    bLicOk = True
            End Select
        Else
            objIPROLic.SilentMode = False
            llicRet = objIPROLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", llicDate)
            If ((llicRet - llicDate) = 15061985) = False Then
                bLicOk = False
            Else
                bLicOk = True
            End If
        End If
        objIPROLic = Nothing
        If bLicOk = False Then
            Exit Sub
        End If
        Dim cSetTransparency As SetTransparency
        cSetTransparency = New SetTransparency(m_cIC)
        cSetTransparency.OnDragDropSetTransparencyState(pDragDropHook)
    End Sub
#End Region

#Region "RESETSIZEBOX"
    ''' <summary>
    ''' Uses the same app lookup and licence steps as the hide handler, then runs ResetSizeBoxes.
    ''' </summary>
    Public Sub OnDragDropResetSizeBox(ByVal pDragDropHook As Object)
        Dim objIPROLic As IPROMain.IPROLic = New IPROMain.IPROLic
        Dim llicRet As Long = 0
        Dim llicDate As Long = 0
        Dim bLicOk As Boolean = False
        Dim LApp As Object

        LApp = pDragDropHook.application
        Dim m_cIC As ICApiIronCAD.IZBaseApp = Nothing
        Try
            m_cIC = LApp.ZIronCADApp
        Catch exc As Exception
        End Try
        Try
            If m_cIC Is Nothing Then
                m_cIC = LApp.ZInovateApp
            End If
        Catch exc As Exception
        End Try
        If objIPROLic.IsIronCADAddinVersion = True Then
            objIPROLic.SilentMode = False
            Select Case objIPROLic.VerifyIronCADAddInLicense(m_cIC)
                Case IPROMain.IPROLic.LicenseAddinType.VB_ADDIN
                    bLicOk = True
                Case IPROMain.IPROLic.LicenseAddinType.VB_ADDIN_FULL
                    bLicOk = True
            End Select
        Else
            objIPROLic.SilentMode = False
            llicRet = objIPROLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", llicDate)
            If ((llicRet - llicDate) = 15061985) = False Then
                bLicOk = False
            Else
                bLicOk = True
            End If
        End If
        objIPROLic = Nothing
        If bLicOk = False Then
            Exit Sub
        End If
        ResetSizeBoxes(pDragDropHook, m_cIC)
    End Sub

    ''' <summary>What the drop does once the licence check has passed (tries and tests start here).</summary>
    Friend Sub ResetSizeBoxes(ByVal pDragDropHook As Object, ByVal m_cIC As ICApiIronCAD.IZBaseApp)
        ' A Nothing app is checked here, so the drop does nothing when neither host property
        ' resolved.
        If Not m_cIC Is Nothing Then
            Dim m_cIZSceneDoc As ICApiIronCAD.IZSceneDoc = m_cIC.ActiveDoc
            Dim oCurrentIZElem As ICApiIronCAD.IZElement = Nothing
            Dim collSelectedElems As ICApiIronCAD.IZArray = m_cIZSceneDoc.SelectionMgr.GetSelectedElementsZArray
            Dim lSelElems As Long = 0
            collSelectedElems.Count(lSelElems)
            Dim lElaborated As Long = 0
            ' The targets are chosen in this order: the current selection if there is one;
            ' otherwise the hit part; otherwise every top-level element of the document.
            If lSelElems > 0 Then
                For idx As Integer = 0 To lSelElems - 1
                    collSelectedElems.Get(idx, oCurrentIZElem)
                    ' lElaborated is passed ByRef and accumulates across all calls, so nested
                    ' assemblies add to one shared total.
                    ResetSizebox(oCurrentIZElem, lElaborated)
                Next
            Else
                If pDragDropHook.HitElement Is Nothing Then
                    Dim oCurrentElem As ICApiIronCAD.IZElement
                    ' GetFirstChild and GetNextChild on the document enumerate its top-level
                    ' elements. ResetSizebox then recurses into any assemblies among them.
                    oCurrentElem = m_cIZSceneDoc.GetFirstChild
                    Do While Not (oCurrentElem Is Nothing)
                        ResetSizebox(oCurrentElem, lElaborated)
                        oCurrentElem = m_cIZSceneDoc.GetNextChild
                    Loop
                Else
                    Dim oTmpElem As Object
                    Dim lId As Long
                    oTmpElem = pDragDropHook.HitElement.Part(True)
                    lId = oTmpElem.tsid
                    Dim cIZScenedocu As ICApiIronCAD.IZSceneDocUtility
                    cIZScenedocu = m_cIZSceneDoc
                    Dim mElem As ICApiIronCAD.IZElement
                    mElem = cIZScenedocu.GetElementById(lId)
                    ResetSizebox(mElem, lElaborated)
                End If
            End If
            ' The message appears only when at least one size box was reset, and "%i" becomes the
            ' total.
            If lElaborated > 0 Then
                Dim sMsg As String
                sMsg = My.Resources.SN_RESETSBOX
                sMsg = sMsg.Replace("%i", lElaborated)
                MessageBox.Show(sMsg, "LorraRia")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Resets the size box of parts and facet parts and counts each success. Assemblies are walked
    ''' recursively through their children, and other element types are skipped. Example: an
    ''' assembly holding two parts and a sub-assembly with one part adds 3 to lElaborated when every
    ''' reset succeeds.
    ''' </summary>
    Private Sub ResetSizebox(ByVal cIZelem As ICApiIronCAD.IZElement, _
                                           ByRef lElaborated As Long)
        Try
            If Not (cIZelem Is Nothing) Then
                If cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or _
                        cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART Then
                    ' If a part's cast to IZSizeBox fails or its Reset throws, the error is caught
                    ' here. That part is not counted, and the walk continues with its siblings.
                    Try
                        Dim cIZSizeBox As ICApiIronCAD.IZSizeBox
                        cIZSizeBox = cIZelem
                        cIZSizeBox.Reset(1)
                        lElaborated += 1
                    Catch ex As Exception
                    End Try
                ElseIf cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Dim cCild As ICApiIronCAD.IZElement = cIZelem.GetFirstChild
                    Do While Not (cCild Is Nothing)
                        ResetSizebox(cCild, lElaborated)
                        ' The recursive call walks a different element (cCild), so this loop's
                        ' GetNextChild sequence on cIZelem keeps its place.
                        cCild = cIZelem.GetNextChild()
                    Loop
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "PLACEELEMENTALONGWIRE"
    ''' <summary>
    ''' Uses the same app lookup and licence steps as the other handlers. Before the licence check,
    ''' it exits if the host still has dialogs open.
    ''' </summary>
    Public Sub OnDragDropPlaceElementAlongWire(ByVal pDragDropHook As Object)
        Dim objIPROLic As IPROMain.IPROLic = New IPROMain.IPROLic
        Dim llicRet As Long = 0
        Dim llicDate As Long = 0
        Dim bLicOk As Boolean = False
        Dim LApp As Object

        LApp = pDragDropHook.application
        Dim m_cIC As ICApiIronCAD.IZBaseApp = Nothing
        Try
            m_cIC = LApp.ZIronCADApp
        Catch exc As Exception
        End Try
        Try
            If m_cIC Is Nothing Then
                m_cIC = LApp.ZInovateApp
            End If
        Catch exc As Exception
        End Try

        ' The host's process ID is passed to AreAllDialogsClosed. While it reports an open dialog,
        ' the drop is ignored before any licence prompt can appear.
        Dim ppid As Integer = m_cIC.GetProcessID
        Dim oOpenDialogs As IPROGetICOpenDialogs.GetICOpenWindows
        oOpenDialogs = New IPROGetICOpenDialogs.GetICOpenWindows
        If Not oOpenDialogs.AreAllDialogsClosed(ppid) Then
            Exit Sub
        End If

        If objIPROLic.IsIronCADAddinVersion = True Then
            objIPROLic.SilentMode = False
            Select Case objIPROLic.VerifyIronCADAddInLicense(m_cIC)
                Case IPROMain.IPROLic.LicenseAddinType.VB_ADDIN
                    bLicOk = True
                Case IPROMain.IPROLic.LicenseAddinType.VB_ADDIN_FULL
                    bLicOk = True
            End Select
        Else
            objIPROLic.SilentMode = False
            llicRet = objIPROLic.verifyLicense(Utils.GetAppFolder() & "\IronPROXT.lic", "", llicDate)
            If ((llicRet - llicDate) = 15061985) = False Then
                bLicOk = False
            Else
                bLicOk = True
            End If
        End If
        objIPROLic = Nothing
        If bLicOk = False Then
            Exit Sub
        End If
        PlaceElementAlongWire(pDragDropHook)
    End Sub

    ''' <summary>What the drop does once the licence check has passed (tries and tests start here).</summary>
    Friend Sub PlaceElementAlongWire(ByVal pDragDropHook As Object)
        ' bLicOk is set True on this line, so the guard always passes. The licence is checked by
        ' OnDragDropPlaceElementAlongWire before it calls this method.
        Dim bLicOk As Boolean = True
        If bLicOk = True Then
            ' More than one selected wire is required. With zero or one, a warning from a resource
            ' string is shown instead.
            If pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.EyeSelectedWires).Count > 1 Then
                Dim bRightButtonDown As Boolean = pDragDropHook.RightButtonDown
                Dim oApp As Object = pDragDropHook.application
                Dim cIROPlaceAlongWire As GARSAVIKPlaceShapeAlongWire
                cIROPlaceAlongWire = New GARSAVIKPlaceShapeAlongWire
                ' The selected wires are read from the page again and passed to the command along
                ' with the late-bound application object.
                If cIROPlaceAlongWire.StartShapeAlongWireCmd(oApp, pDragDropHook.Page.SelectedItems(EyeSelectedItemsTypes.EyeSelectedWires)) Then
                End If
            Else
                MessageBox.Show(My.Resources.SN_NOVALIDSELECTION_ALONGWIRE, "LorraRia", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
    End Sub
#End Region

End Class
