' Hides and shows parts and assemblies of the active IronCAD scene from a drag-drop hook, and
' stores visibility snapshots in attribute sets inside the document. A plain drop isolates the
' current selection, or hides it when Alt is held. Before each such drop it saves a numbered
' "dynamic" snapshot, so a drop on empty space with nothing selected steps back one level; the
' number of the newest snapshot is kept in its own attribute set between calls. A right-button
' drop opens a modeless list dialog, cached in an application-level attribute set, which calls
' back into the public methods to save, update, rename, delete and apply named states that also
' carry camera settings. Visibility is always changed by loading elements into the selection
' manager and calling show or hide on the selection, so these operations replace whatever the user
' had selected.
Imports ICADAPI = Interop.ICApiIronCAD
Imports System.Runtime.InteropServices

Public Class IPROSetVisibility

    ''' <summary>
    ''' Active scene document, refreshed on every drop in SetVisibilityOfDrop; every other method
    ''' reads it, so a drop must have been handled before the dialog calls any public method.
    ''' </summary>
    Private m_cIZsceneDoc As ICADAPI.IZSceneDoc
    ''' <summary>
    ''' Host application resolved from the hook in OnDragDropSetHiddenState; also owns the
    ''' application-level attribute set that caches the dialog.
    ''' </summary>
    Private m_cIZBaseApp As ICADAPI.IZBaseApp

    ''' <summary>
    ''' Snapshot taken by GetListOfVisibleElements when the dialog is first opened, restored by
    ''' ApplyCurrentVisibilityState and cleared by Terminate; both lists stay Nothing until that
    ''' first snapshot.
    ''' </summary>
    Private m_cCurrentVisibleElms As List(Of ICADAPI.IZElement)
    Private m_cCurrentHiddenElms As List(Of ICADAPI.IZElement)

    ''' <summary>
    ''' Camera state captured together with the snapshot lists by GetCurrentCameraSettings and
    ''' written back only when a restore asks for the camera; vectors are kept as Object because the
    ''' camera returns them untyped.
    ''' </summary>
    Private m_cCameraPosition As Object
    Private m_cCenterOfInterest As Object
    Private m_cDirection As Object
    Private m_cUp As Object
    Private m_dFieldOfView As Double
    Private m_dFar As Double
    Private m_dNear As Double
    Private m_iPanoramicMode As Integer
    Private m_bPerspective As Boolean
    Private m_dScale As Double

    ''' <summary>
    ''' Number of the newest dynamic snapshot for the current document; 0 means there is nothing to
    ''' step back to. It is reread from and written to the "IPROVisibilityIndex" attribute set so
    ''' the value persists between drops.
    ''' </summary>
    Private m_iDinamicVisibilityIndex As Integer

    ''' <summary>
    ''' Win32 SetFocus, used by Terminate to hand keyboard focus back to the main frame window.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Entry point called by the drag-drop hook: resolves the host application, rejects API
    ''' versions below 20, checks the licence, and only then passes the hook on to
    ''' SetVisibilityOfDrop.
    ''' </summary>
    Public Sub OnDragDropSetHiddenState(ByVal pDragDropHook As Object)

        Dim cLicenseCnx As New IPROMain.IPROLic
        Dim lRetorno As Long = 0
        Dim lValidationCode As Long = 0
        Dim iLicense As Boolean = False

        ' The hook is late-bound, so its members are resolved at run time.
        Dim cApplication = pDragDropHook.application

        m_cIZBaseApp = Nothing
        ' The ZIronCADApp property is tried first; any exception it throws is swallowed so the
        ' ZInovateApp property can be tried next.
        Try
            m_cIZBaseApp = cApplication.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            ' The fallback is used only when the first property yielded nothing.
            If (m_cIZBaseApp Is Nothing) Then
                m_cIZBaseApp = cApplication.ZInovateApp
            End If
        Catch ex As Exception
        End Try

        ' Val reads the leading number of the version string, so "21.0" gives 21 and passes, while
        ' "19" shows the error and ends the drop.
        If (Val(m_cIZBaseApp.ApiVersion) < 20) Then
            'Si la versión de IronCAD, vuelvo sin hacer nada
            MessageBox.Show(My.Resources.SNICVERSIONNOTVALID, "LorraRia", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        ' Two licence paths: an add-in licence checked against the running application, or a
        ' licence file next to the application.
        If (cLicenseCnx.IsIronCADAddinVersion = True) Then
            cLicenseCnx.SilentMode = False
            ' Only the professional and mechanical design add-in types enable the feature; any
            ' other result leaves iLicense False.
            Select Case cLicenseCnx.VerifyIronCADAddInLicense(m_cIZBaseApp)
                Case IPROMain.IPROLic.LicenseAddinType.IPRO_ADDIN_PROFESIONAL, IPROMain.IPROLic.LicenseAddinType.IPRO_ADDIN_MECHANICAL_DESIGN
                    iLicense = True
            End Select
        Else
            'Licencia de la version de aplicacion
            cLicenseCnx.SilentMode = False
            ' The check passes only when the returned value minus lValidationCode equals the fixed
            ' constant on the next line; any other result leaves the drop with no effect.
            lRetorno = cLicenseCnx.verifyLicense(GetAppFolder() & "\" & "IronPROXT.lic", "", lValidationCode)
            If (lRetorno - lValidationCode <> 15061985) Then
                iLicense = False
            Else
                iLicense = True
            End If
        End If

        cLicenseCnx = Nothing
        ' A failed licence ends the drop silently here; any message has to come from the licence
        ' object itself.
        If (iLicense = False) Then
            Exit Sub
        End If
        SetVisibilityOfDrop(pDragDropHook)
    End Sub

    ''' <summary>What the drop does once the licence check has passed (tries and tests start here).</summary>
    Friend Sub SetVisibilityOfDrop(ByVal pDragDropHook As Object)

        ' The whole drop is wrapped so that any COM or late-binding error is swallowed and the
        ' drop simply does nothing more.
        Try
            ' Both modifier flags are read before anything else, because they decide between the
            ' dialog, isolate and hide.
            Dim bAltPressed As Boolean = pDragDropHook.AltPressed
            Dim bRightButtonDown As Boolean = pDragDropHook.RightButtonDown

            ' The active document is fetched on every drop, so the class always works on whichever
            ' document is current.
            m_cIZsceneDoc = m_cIZBaseApp.ActiveDoc

            'If user is pressing the right button, show the dialog with the visibility property
            If (bRightButtonDown = True) Then
                ' A right-button drop only opens or refreshes the list dialog and changes no
                ' visibility.
                ShowVisibilityDialog()
            Else

                'Get the id of the dynamic visibility index
                GetCurrentDynamicVisibilityIndex()

                Dim vSelectedElms As Object


                ' With nothing selected, the element under the cursor becomes the target; if there
                ' is none either, the drop is treated as "step back".
                If (m_cIZsceneDoc.SelectionMgr.SelectionsAvailable() = False) Then
                    If (pDragDropHook.HitElement Is Nothing) Then
                        ' Step back: with index 3, snapshot 3 (the state saved before the third
                        ' hide) is restored, then the index drops to 2 and is stored. At index 0
                        ' nothing happens.
                        If (m_iDinamicVisibilityIndex > 0) Then
                            'Recover de last visibility state available
                            RestoreDynamicVisibilityState()
                            m_iDinamicVisibilityIndex -= 1
                            'Store the index
                            Call StoreCurrentDynamicVisibilityIndex()
                        End If
                        ' An empty drop never goes on to hide anything, even when there was no
                        ' snapshot to restore.
                        Exit Sub
                    End If
                    ' Part(True) gives the part that owns the hit element; its tsid is then used
                    ' to fetch the matching IZElement from the document.
                    Dim cHitPart = pDragDropHook.HitElement.Part(True)

                    Dim idSelectedPart As Integer
                    idSelectedPart = cHitPart.tsid

                    Dim cIZSceneDocUtility As ICADAPI.IZSceneDocUtility
                    ' The same document object is used through its utility interface, which
                    ' provides element lookup by id and show/hide on the selection.
                    cIZSceneDocUtility = m_cIZsceneDoc

                    Dim cSelectedElem As ICADAPI.IZElement
                    cSelectedElem = cIZSceneDocUtility.GetElementById(idSelectedPart)

                    ' Selecting the hit part lets the rest of the method treat it exactly like a
                    ' user selection.
                    m_cIZsceneDoc.SelectionMgr.AddElementToSelection(cSelectedElem, True)

                End If


                ' The selection is captured before hiding because it is cleared and rebuilt
                ' afterwards.
                vSelectedElms = m_cIZsceneDoc.SelectionMgr.GetSelectedElements

                ' length is resolved late-bound on the array returned by the selection manager; an
                ' empty selection changes nothing and saves no snapshot.
                If (vSelectedElms.length > 0) Then

                    ' Increment, store, then save: the snapshot is named with the new number.
                    ' Example: index 0 becomes 1 and "DynamicVisibilityState_1" records the state
                    ' before this hide, so a later empty drop restores _1 and returns to 0.
                    m_iDinamicVisibilityIndex += 1
                    'Store the index
                    Call StoreCurrentDynamicVisibilityIndex()

                    Call SaveNewDynamicVisibilityStatus()

                    Dim cIZSceneDocUtility As ICADAPI.IZSceneDocUtility
                    cIZSceneDocUtility = m_cIZsceneDoc

                    ' Without Alt everything except the selection is hidden (isolate); with Alt
                    ' the selection itself is hidden.
                    If (bAltPressed = False) Then
                        cIZSceneDocUtility.HideUnSelected()
                    Else
                        cIZSceneDocUtility.HideSelected()
                    End If

                    ' The selection is cleared and refilled from the captured elements so the user
                    ' keeps the same selection after the hide.
                    m_cIZsceneDoc.SelectionMgr.RemoveAllFromSelection()

                    For iElem As Integer = 0 To vSelectedElms.length - 1
                        Dim cElem As ICADAPI.IZElement
                        cElem = vSelectedElms(iElem)

                        m_cIZsceneDoc.SelectionMgr.AddElementToSelection(cElem, True)
                    Next


                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Recursively sorts an element into the visible or hidden list by its IsHidden flag and
    ''' descends into assemblies only when they are visible, so children of a hidden assembly are
    ''' not recorded one by one. Any element that is not an assembly is treated as a part; if that
    ''' cast or IsHidden fails, the exception is swallowed and the element is left out of both
    ''' lists, but the descent check below still runs.
    ''' </summary>
    Private Sub GetVibilityStateOfElements(ByVal cIZelem As ICADAPI.IZElement, ByRef cElementVisibleList As List(Of ICADAPI.IZElement), ByRef cElementHiddenList As List(Of ICADAPI.IZElement))

        If (cIZelem Is Nothing = False) Then

            'Store the visibility state o the element
            Try
                ' Assemblies and parts expose IsHidden through different interfaces, so the
                ' element is cast by its type before reading it.
                If (cIZelem.Type = ICADAPI.eZElementType.Z_ELEMENT_ASSEMBLY) Then
                    Dim cAssembly As ICADAPI.IZAssembly = cIZelem
                    If (cAssembly.IsHidden = False) Then
                        cElementVisibleList.Add(cIZelem)
                    Else
                        cElementHiddenList.Add(cIZelem)
                    End If
                Else
                    Dim cPart As ICADAPI.IZPart = cIZelem
                    If (cPart.IsHidden = False) Then
                        cElementVisibleList.Add(cIZelem)
                    Else
                        cElementHiddenList.Add(cIZelem)
                    End If
                End If

            Catch ex As Exception

            End Try

            ' The descent test is outside the try above, so an error here is thrown to the caller.
            If (cIZelem.Type = ICADAPI.eZElementType.Z_ELEMENT_ASSEMBLY) Then
                Dim cAssembly As ICADAPI.IZAssembly = cIZelem
                If (cAssembly.IsHidden = False) Then

                    Dim cChildElem As ICADAPI.IZElement

                    ' Children are walked with GetFirstChild/GetNextChild on the parent until
                    ' Nothing is returned; each child is classified and, if it is a visible
                    ' assembly, descended into.
                    cChildElem = cIZelem.GetFirstChild()
                    Do While (cChildElem Is Nothing = False)
                        GetVibilityStateOfElements(cChildElem, cElementVisibleList, cElementHiddenList)

                        cChildElem = cIZelem.GetNextChild()
                    Loop

                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Reads the persisted snapshot number into m_iDinamicVisibilityIndex; a missing attribute set
    ''' or any read error leaves it at 0.
    ''' </summary>
    Private Sub GetCurrentDynamicVisibilityIndex()

        m_iDinamicVisibilityIndex = 0

        Try
            Dim cAttributeSet As ICADAPI.IZAttributeSet = m_cIZsceneDoc.AttributeMgr.GetAttributeSet("IPROVisibilityIndex")
            If (cAttributeSet Is Nothing = False) Then
                Dim cAttribute As ICADAPI.IZAttribute

                cAttribute = cAttributeSet("IPROVisibilityIndex")
                ' The attribute value is converted implicitly to Integer.
                m_iDinamicVisibilityIndex = cAttribute.AttributeValue
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes m_iDinamicVisibilityIndex into the "IPROVisibilityIndex" attribute set under the same
    ''' name that GetCurrentDynamicVisibilityIndex reads. Errors are ignored, so a failed write
    ''' means the next drop reads an older number or 0.
    ''' </summary>
    Private Sub StoreCurrentDynamicVisibilityIndex()

        Try
            Dim cAttributeSet As ICADAPI.IZAttributeSet = m_cIZsceneDoc.AttributeMgr.CreateAttributeSet("IPROVisibilityIndex")
            cAttributeSet.Add("IPROVisibilityIndex", m_iDinamicVisibilityIndex, False)
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Collects the visibility of every element reachable from the document's top-level children
    ''' and saves it as the dynamic snapshot numbered m_iDinamicVisibilityIndex; the wait cursor
    ''' covers the traversal.
    ''' </summary>
    Public Sub SaveNewDynamicVisibilityStatus()

        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

        Dim cElementVisibleList As New List(Of ICADAPI.IZElement)
        Dim cElementHiddenList As New List(Of ICADAPI.IZElement)

        Dim cChildElem As ICADAPI.IZElement
        cChildElem = m_cIZsceneDoc.GetFirstChild()
        Do While (cChildElem Is Nothing = False)

            GetVibilityStateOfElements(cChildElem, cElementVisibleList, cElementHiddenList)

            cChildElem = m_cIZsceneDoc.GetNextChild()
        Loop

        SaveNewDynamicVisibilityState(cElementVisibleList, cElementHiddenList)

        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Stores one dynamic snapshot under the "IPRODynamicVisibilityState" set, creating that set on
    ''' first use. Each snapshot is an attribute named DynamicVisibilityState_N whose nested set
    ''' holds ElementVisible_i and ElementHidden_i entries with element ids. It returns True once
    ''' every entry has been attempted; failures on single elements do not change the result.
    ''' </summary>
    Private Function SaveNewDynamicVisibilityState(ByVal cElementVisibleList As List(Of ICADAPI.IZElement), ByVal cElementHiddenList As List(Of ICADAPI.IZElement)) As Boolean
        SaveNewDynamicVisibilityState = False


        Dim zAttributeMgr As ICADAPI.ZAttributeMgr = m_cIZsceneDoc.AttributeMgr
        Dim cAttributeSet As ICADAPI.IZAttributeSet = Nothing
        Try
            cAttributeSet = zAttributeMgr.GetAttributeSet("IPRODynamicVisibilityState")
        Catch ex As Exception

        End Try

        Try
            If (cAttributeSet Is Nothing = True) Then
                cAttributeSet = zAttributeMgr.CreateAttributeSet("IPRODynamicVisibilityState")
            End If
            Dim strUniqueID As String
            strUniqueID = Guid.NewGuid.ToString

            ' Name and value are both DynamicVisibilityState_N (for example
            ' DynamicVisibilityState_2). The True argument is what gives the attribute the nested
            ' set read two lines below, and RestoreDynamicVisibilityState looks the snapshot up by
            ' this exact name.
            cAttributeSet.Add("DynamicVisibilityState_" & m_iDinamicVisibilityIndex, "DynamicVisibilityState_" & m_iDinamicVisibilityIndex, True)
            Dim cZAttributeStatus As ICADAPI.IZAttribute = cAttributeSet.Item("DynamicVisibilityState_" & m_iDinamicVisibilityIndex)
            cZAttributeStatus.AttributeValue = "DynamicVisibilityState_" & m_iDinamicVisibilityIndex

            Dim cZAttributeSetSaved As ICADAPI.IZAttributeSet = cZAttributeStatus.AttributeSet

            Dim iIndex As Integer
            iIndex = 0
            ' The counter advances only after a successful Add, so the keys stay consecutive
            ' (ElementVisible_0, _1, …) even when an element's id cannot be stored.
            For Each cElem As ICADAPI.IZElement In cElementVisibleList
                Try
                    cZAttributeSetSaved.Add("ElementVisible_" & iIndex, cElem.Id, False)
                    iIndex += 1
                Catch ex As Exception

                End Try
            Next

            ' Hidden entries restart at 0 under their own prefix; the restore code tells the two
            ' groups apart only by prefix.
            iIndex = 0
            For Each cElem As ICADAPI.IZElement In cElementHiddenList
                Try
                    cZAttributeSetSaved.Add("ElementHidden_" & iIndex, cElem.Id, False)
                    iIndex += 1
                Catch ex As Exception

                End Try
            Next

            ' Reached only if creating or reading the snapshot attribute did not throw.
            SaveNewDynamicVisibilityState = True

        Catch ex As Exception
            SaveNewDynamicVisibilityState = False
        End Try


    End Function

    ''' <summary>
    ''' Applies the dynamic snapshot whose name matches the current m_iDinamicVisibilityIndex in two
    ''' passes: it first shows every recorded visible element, then hides every recorded hidden one.
    ''' It returns True only when a matching snapshot is found; an error outside the per-element
    ''' loops shows its message and returns False.
    ''' </summary>
    Private Function RestoreDynamicVisibilityState() As Boolean

        RestoreDynamicVisibilityState = False

        Dim zAttributeMgr As ICADAPI.ZAttributeMgr = m_cIZsceneDoc.AttributeMgr
        Dim cAttributeSet As ICADAPI.IZAttributeSet = Nothing
        Try
            cAttributeSet = zAttributeMgr.GetAttributeSet("IPRODynamicVisibilityState")
        Catch ex As Exception

        End Try

        Try
            If (cAttributeSet Is Nothing = False) Then
                Dim iCount As Integer = cAttributeSet.Count
                ' Attribute sets are indexed from 1 to Count here, both in this loop and in the
                ' nested ones.
                For iIndex As Integer = 1 To iCount
                    Dim cZAttributeSetSaved As ICADAPI.IZAttribute = cAttributeSet.ByIndex(iIndex)

                    If (cZAttributeSetSaved.AttributeName = "DynamicVisibilityState_" & m_iDinamicVisibilityIndex) Then

                        Dim cZAttributeSet As ICADAPI.IZAttributeSet = cZAttributeSetSaved.AttributeSet
                        Dim cSelMgr As ICADAPI.IZSelectionMgr = m_cIZsceneDoc.SelectionMgr
                        ' Show and hide act on the selection, so it is emptied first so that no
                        ' earlier selection leaks into the show pass.
                        cSelMgr.RemoveAllFromSelection()

                        Dim cIZSceneDocUtility As ICADAPI.IZSceneDocUtility
                        cIZSceneDocUtility = m_cIZsceneDoc

                        If (cZAttributeSet.Count() > 0) Then
                            Dim iCountElementos As Integer
                            iCountElementos = cZAttributeSet.Count()
                            For iIndexElem As Integer = 1 To iCountElementos
                                Try
                                    Dim cIZattrib As ICADAPI.IZAttribute = cZAttributeSet.ByIndex(iIndexElem)
                                    ' Only the visible entries are used in this pass; an id that
                                    ' no longer resolves only skips that entry.
                                    If (cIZattrib.AttributeName.StartsWith("ElementVisible_") = True) Then


                                        Dim idElement As Integer
                                        ' The stored id comes back as the attribute value and is
                                        ' converted implicitly to Integer for the lookup.
                                        idElement = cIZattrib.AttributeValue
                                        Dim cElement As ICADAPI.IZElement
                                        cElement = cIZSceneDocUtility.GetElementById(idElement)

                                        cSelMgr.AddElementToSelection(cElement, True)
                                    End If
                                Catch ex As Exception
                                End Try
                            Next

                            ' ShowSelected is called only if at least one recorded element could
                            ' be selected.
                            If (cSelMgr.SelectionsAvailable() = True) Then
                                cIZSceneDocUtility.ShowSelected()
                            End If

                            ' Update, Redraw and DoEvents let the show take effect on screen
                            ' before the selection is rebuilt for the hide pass.
                            m_cIZsceneDoc.Update()
                            m_cIZsceneDoc.Redraw()
                            System.Windows.Forms.Application.DoEvents()

                            ' Cleared again so that the elements just shown are not hidden by the
                            ' second pass.
                            cSelMgr.RemoveAllFromSelection()

                            iCountElementos = cZAttributeSet.Count()
                            For iIndexElem As Integer = 1 To iCountElementos
                                Try
                                    Dim cIZattrib As ICADAPI.IZAttribute = cZAttributeSet.ByIndex(iIndexElem)
                                    If (cIZattrib.AttributeName.StartsWith("ElementHidden_") = True) Then


                                        Dim idElement As Integer
                                        idElement = cIZattrib.AttributeValue
                                        Dim cElement As ICADAPI.IZElement
                                        cElement = cIZSceneDocUtility.GetElementById(idElement)

                                        cSelMgr.AddElementToSelection(cElement, True)
                                    End If
                                Catch ex As Exception
                                End Try
                            Next

                            ' After this hide the selection is left holding the hidden elements.
                            If (cSelMgr.SelectionsAvailable() = True) Then
                                cIZSceneDocUtility.HideSelected()
                            End If

                            RestoreDynamicVisibilityState = True

                            'Break the for
                            Exit Function
                        End If
                    End If
                Next
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message)
            RestoreDynamicVisibilityState = False
        End Try


    End Function

    ''' <summary>
    ''' Opens the visibility list dialog or brings back the one already open. The single instance is
    ''' kept as the value of an application-level attribute set, "IPROVisibilityList". A new dialog
    ''' is created only if that lookup fails; before that, the current visibility and camera are
    ''' recorded so they can be restored when the dialog ends.
    ''' </summary>
    Private Sub ShowVisibilityDialog()

        Try

            Dim cHandle As Int32

            ' The main frame's window handle is wrapped so it can be passed as the owner to
            ' Form.Show, which keeps the dialog above the application.
            cHandle = m_cIZBaseApp.Frame.HWND

            Dim window As New Win32HWNDWrapper(CType(cHandle, IntPtr))


            Dim cForm As dlgVisibilityList = Nothing

            Try
                Dim cZAttributeSet As ICADAPI.IZAttributeSet = m_cIZBaseApp.AttributeMgr.GetAttributeSet("IPROVisibilityList")
                If cZAttributeSet Is Nothing = False Then
                    Dim cAttrib As ICADAPI.IZAttribute = cZAttributeSet("IPROVisibilityList")
                    ' The attribute value holds the form object itself, not a name or id.
                    cForm = cAttrib.AttributeValue
                    'Utilizado para poner en primer plano si estaba en un icono
                    cForm.WindowState = FormWindowState.Normal
                    ' The existing dialog reloads its list so states changed since it was last
                    ' shown appear.
                    cForm.UpdateList()

                    cForm.Activate()
                    cForm.Focus()
                End If
            Catch ex As Exception

            End Try

            ' cForm is still Nothing when the cache set is missing or reading it threw, and only
            ' then is a new dialog built.
            If cForm Is Nothing = True Then

                Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                'Si no existe la instancia la creo
                Call Me.GetListOfVisibleElements()

                cForm = New dlgVisibilityList
                ' Back-reference through which the dialog calls the public save, apply, rename and
                ' delete methods of this instance.
                cForm.IPROSetVisibility = Me

                Dim cZattrSet As ICADAPI.IZAttributeSet = m_cIZBaseApp.AttributeMgr.CreateAttributeSet("IPROVisibilityList")
                ' Caching the form means the next right-button drop reuses it instead of opening a
                ' second one.
                cZattrSet.Add("IPROVisibilityList", cForm, False)

                'Mostramos la ventana con el modelo
                cForm.Show(window)

                Cursor.Current = System.Windows.Forms.Cursors.Default

            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Ends a dialog session: drops the cached dialog so the next right-button drop creates a new
    ''' one, restores the visibility (and optionally the camera) recorded when the dialog opened,
    ''' clears that record and returns focus to the main frame. It relies on
    ''' GetListOfVisibleElements having run; otherwise the lists are Nothing.
    ''' </summary>
    Public Sub Terminate(ByVal bRestoreCamera As Boolean)
        Try
            m_cIZBaseApp.AttributeMgr.RemoveAttributeSet("IPROVisibilityList")
        Catch ex As Exception

        End Try

        ' Must run before the lists are cleared, since it reads them.
        Call Me.ApplyCurrentVisibilityState(bRestoreCamera)

        m_cCurrentVisibleElms.Clear()
        m_cCurrentHiddenElms.Clear()

        Try
            Dim handle As Integer
            handle = m_cIZBaseApp.Frame.HWND

            ' Focus is handed back to the main frame window; any failure here is ignored.
            Call apiSetFocus(handle)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Replaces the snapshot lists with fresh ones built from the document's top-level children,
    ''' then records the active camera, giving the state ApplyCurrentVisibilityState returns to.
    ''' </summary>
    Public Sub GetListOfVisibleElements()

        m_cCurrentVisibleElms = New List(Of ICADAPI.IZElement)
        m_cCurrentHiddenElms = New List(Of ICADAPI.IZElement)

        Dim cChildElem As ICADAPI.IZElement
        cChildElem = m_cIZsceneDoc.GetFirstChild()
        Do While (cChildElem Is Nothing = False)

            GetVibilityStateOfElements(cChildElem, m_cCurrentVisibleElms, m_cCurrentHiddenElms)

            cChildElem = m_cIZsceneDoc.GetNextChild()
        Loop

        Call Me.GetCurrentCameraSettings()
    End Sub

    ''' <summary>
    ''' Copies every restorable camera property into the fields; ApplyCurrentVisibilityState writes
    ''' them back in the same order.
    ''' </summary>
    Private Sub GetCurrentCameraSettings()

        Dim cCamera As ICADAPI.IZCamera

        cCamera = m_cIZsceneDoc.CameraMgr.ActiveCamera

        m_cCameraPosition = cCamera.Position
        m_cCenterOfInterest = cCamera.CenterOfInterest
        m_cDirection = cCamera.Direction
        m_cUp = cCamera.Up
        m_dFieldOfView = cCamera.FieldOfView
        m_dFar = cCamera.Far
        m_dNear = cCamera.Near
        m_iPanoramicMode = cCamera.PanoramicMode
        m_bPerspective = cCamera.Perspective
        m_dScale = cCamera.Scale

    End Sub

    ''' <summary>
    ''' Adds a new named state under "IPROVisibilityState". Its key is VisibilityState_ plus a new
    ''' GUID, so every save creates a new entry; its value is the display name, the resource prefix
    ''' followed by iIndex. Its nested set holds the element ids plus a nested "CameraSettings" set.
    ''' It returns False if anything outside the per-element loops throws.
    ''' </summary>
    Private Function SaveNewVisibilityState(ByVal cIZSceneDoc As ICADAPI.IZSceneDoc, ByVal cElementVisibleList As List(Of ICADAPI.IZElement), ByVal cElementHiddenList As List(Of ICADAPI.IZElement), ByVal iIndex As Integer) As Boolean
        SaveNewVisibilityState = False


        Dim zAttributeMgr As ICADAPI.ZAttributeMgr = cIZSceneDoc.AttributeMgr
        Dim cAttributeSet As ICADAPI.IZAttributeSet = Nothing
        Try
            cAttributeSet = zAttributeMgr.GetAttributeSet("IPROVisibilityState")
        Catch ex As Exception

        End Try

        Try
            If (cAttributeSet Is Nothing = True) Then
                cAttributeSet = zAttributeMgr.CreateAttributeSet("IPROVisibilityState")
            End If
            Dim strUniqueID As String
            strUniqueID = Guid.NewGuid.ToString

            ' Example: with iIndex 3 the display value is the resource text followed by "3";
            ' RenameVisibilityState changes only this value, never the GUID key.
            cAttributeSet.Add("VisibilityState_" & strUniqueID, My.Resources.SN_VISIBILITY_STATE & iIndex, True)
            Dim cZAttributeStatus As ICADAPI.IZAttribute = cAttributeSet.Item("VisibilityState_" & strUniqueID)
            cZAttributeStatus.AttributeValue = My.Resources.SN_VISIBILITY_STATE & iIndex

            Dim cZAttributeSetSaved As ICADAPI.IZAttributeSet = cZAttributeStatus.AttributeSet

            Dim iIndexElem As Integer
            iIndexElem = 0
            For Each cElem As ICADAPI.IZElement In cElementVisibleList
                Try
                    cZAttributeSetSaved.Add("ElementVisible_" & iIndexElem, cElem.Id, False)
                    iIndexElem += 1
                Catch ex As Exception

                End Try
            Next
            iIndexElem = 0
            For Each cElem As ICADAPI.IZElement In cElementHiddenList
                Try
                    cZAttributeSetSaved.Add("ElementHidden_" & iIndexElem, cElem.Id, False)
                    iIndexElem += 1
                Catch ex As Exception

                End Try
            Next

            'Add a sub-attribute set with the configuration of the camera
            cZAttributeSetSaved.Add("CameraSettings", Nothing, True)
            ' The camera set nests one level below the element entries, which ApplyVisibilityState
            ' expects when it reads the "CameraSettings" attribute.
            Dim cZattributeCameraSet As ICADAPI.IZAttribute = cZAttributeSetSaved.Item("CameraSettings")

            Dim cZAttributeCameraSetSaved As ICADAPI.IZAttributeSet = cZattributeCameraSet.AttributeSet

            Dim cCamera As ICADAPI.IZCamera

            cCamera = cIZSceneDoc.CameraMgr.ActiveCamera

            ' The bound 3 gives four slots (0–3); only the first three are filled for each vector.
            Dim arrStr(3) As String
            Dim vPosition As Object
            vPosition = cCamera.Position
            ' Each coordinate is rounded to 6 decimals and any comma is turned into a dot, so Val
            ' can read it back under any culture. Example: 12.3456789 becomes "12.345679", and the
            ' stored text looks like "12.345679|0|-2.5".
            arrStr(0) = Math.Round(vPosition(0), 6).ToString.Replace(",", ".")
            arrStr(1) = Math.Round(vPosition(1), 6).ToString.Replace(",", ".")
            arrStr(2) = Math.Round(vPosition(2), 6).ToString.Replace(",", ".")
            cZAttributeCameraSetSaved.Add("CameraPosition", arrStr(0) & "|" & arrStr(1) & "|" & arrStr(2), False)

            Dim vCenterOfInterest As Object
            vCenterOfInterest = cCamera.CenterOfInterest
            arrStr(0) = Math.Round(vCenterOfInterest(0), 6).ToString.Replace(",", ".")
            arrStr(1) = Math.Round(vCenterOfInterest(1), 6).ToString.Replace(",", ".")
            arrStr(2) = Math.Round(vCenterOfInterest(2), 6).ToString.Replace(",", ".")
            cZAttributeCameraSetSaved.Add("CenterOfInterest", arrStr(0) & "|" & arrStr(1) & "|" & arrStr(2), False)

            Dim vDirection As Object
            vDirection = cCamera.Direction
            arrStr(0) = Math.Round(vDirection(0), 6).ToString.Replace(",", ".")
            arrStr(1) = Math.Round(vDirection(1), 6).ToString.Replace(",", ".")
            arrStr(2) = Math.Round(vDirection(2), 6).ToString.Replace(",", ".")
            cZAttributeCameraSetSaved.Add("Direction", arrStr(0) & "|" & arrStr(1) & "|" & arrStr(2), False)

            Dim vUp As Object
            vUp = cCamera.Up
            arrStr(0) = Math.Round(vUp(0), 6).ToString.Replace(",", ".")
            arrStr(1) = Math.Round(vUp(1), 6).ToString.Replace(",", ".")
            arrStr(2) = Math.Round(vUp(2), 6).ToString.Replace(",", ".")
            cZAttributeCameraSetSaved.Add("Up", arrStr(0) & "|" & arrStr(1) & "|" & arrStr(2), False)


            ' Scalars are stored as numbers rather than text; Perspective goes in as CInt, so True
            ' is stored as -1 and False as 0.
            cZAttributeCameraSetSaved.Add("CameraFieldOfView", cCamera.FieldOfView, False)
            cZAttributeCameraSetSaved.Add("CameraFar", cCamera.Far, False)
            cZAttributeCameraSetSaved.Add("CameraNear", cCamera.Near, False)
            cZAttributeCameraSetSaved.Add("Panoramic", cCamera.PanoramicMode, False)
            cZAttributeCameraSetSaved.Add("Scale", cCamera.Scale, False)
            cZAttributeCameraSetSaved.Add("Perspective", CInt(cCamera.Perspective), False)

            SaveNewVisibilityState = True

        Catch ex As Exception
            SaveNewVisibilityState = False
        End Try


    End Function

    ''' <summary>
    ''' Rewrites the state whose key equals strName: it empties that state's nested set, then writes
    ''' the given lists and the active camera in the same layout as SaveNewVisibilityState. If no
    ''' key matches, nothing is written but True is still returned; False comes only from an
    ''' exception.
    ''' </summary>
    Private Function UpdateVisibilityState(ByVal cIZSceneDoc As ICADAPI.IZSceneDoc, ByVal cElementVisibleList As List(Of ICADAPI.IZElement), ByVal cElementHiddenList As List(Of ICADAPI.IZElement), ByVal strName As String) As Boolean
        UpdateVisibilityState = False


        Dim zAttributeMgr As ICADAPI.ZAttributeMgr = cIZSceneDoc.AttributeMgr
        Dim cAttributeSet As ICADAPI.IZAttributeSet = Nothing
        Try
            cAttributeSet = zAttributeMgr.GetAttributeSet("IPROVisibilityState")
        Catch ex As Exception

        End Try

        Try
            If (cAttributeSet Is Nothing = True) Then
                cAttributeSet = zAttributeMgr.CreateAttributeSet("IPROVisibilityState")
            End If
            If (cAttributeSet Is Nothing = False) Then

                Dim iCount As Integer = cAttributeSet.Count
                For iIndex As Integer = 1 To iCount
                    Dim cZAttributeSetSaved As ICADAPI.IZAttribute = cAttributeSet.ByIndex(iIndex)

                    If (cZAttributeSetSaved.AttributeName = strName) Then

                        Dim cZAttributeSet As ICADAPI.IZAttributeSet = cZAttributeSetSaved.AttributeSet

                        'Delete all elements of the attribute just found
                        For iIndexDelete As Integer = cZAttributeSet.Count To 1 Step -1
                            ' Deleting from the last index down keeps the indexes of the remaining
                            ' entries valid while the set shrinks.
                            cZAttributeSet.Delete(cZAttributeSet.ByIndex(iIndexDelete).AttributeName)
                        Next

                        Dim iIndexElem As Integer
                        iIndexElem = 0
                        For Each cElem As ICADAPI.IZElement In cElementVisibleList
                            Try
                                cZAttributeSet.Add("ElementVisible_" & iIndexElem, cElem.Id, False)
                                iIndexElem += 1
                            Catch ex As Exception

                            End Try
                        Next

                        iIndexElem = 0
                        For Each cElem As ICADAPI.IZElement In cElementHiddenList
                            Try
                                cZAttributeSet.Add("ElementHidden_" & iIndexElem, cElem.Id, False)
                                iIndexElem += 1
                            Catch ex As Exception

                            End Try
                        Next

                        'Add a sub-attribute set with the configuration of the camera
                        cZAttributeSet.Add("CameraSettings", Nothing, True)
                        ' The camera settings are rebuilt because the delete loop above removed
                        ' the old "CameraSettings" entry with everything else.
                        Dim cZattributeCameraSet As ICADAPI.IZAttribute = cZAttributeSet.Item("CameraSettings")

                        Dim cZAttributeCameraSetSaved As ICADAPI.IZAttributeSet = cZattributeCameraSet.AttributeSet

                        Dim cCamera As ICADAPI.IZCamera

                        cCamera = cIZSceneDoc.CameraMgr.ActiveCamera

                        Dim arrStr(3) As String
                        Dim vPosition As Object
                        vPosition = cCamera.Position
                        arrStr(0) = Math.Round(vPosition(0), 6).ToString.Replace(",", ".")
                        arrStr(1) = Math.Round(vPosition(1), 6).ToString.Replace(",", ".")
                        arrStr(2) = Math.Round(vPosition(2), 6).ToString.Replace(",", ".")
                        cZAttributeCameraSetSaved.Add("CameraPosition", arrStr(0) & "|" & arrStr(1) & "|" & arrStr(2), False)

                        Dim vCenterOfInterest As Object
                        vCenterOfInterest = cCamera.CenterOfInterest
                        arrStr(0) = Math.Round(vCenterOfInterest(0), 6).ToString.Replace(",", ".")
                        arrStr(1) = Math.Round(vCenterOfInterest(1), 6).ToString.Replace(",", ".")
                        arrStr(2) = Math.Round(vCenterOfInterest(2), 6).ToString.Replace(",", ".")
                        cZAttributeCameraSetSaved.Add("CenterOfInterest", arrStr(0) & "|" & arrStr(1) & "|" & arrStr(2), False)

                        Dim vDirection As Object
                        vDirection = cCamera.Direction
                        arrStr(0) = Math.Round(vDirection(0), 6).ToString.Replace(",", ".")
                        arrStr(1) = Math.Round(vDirection(1), 6).ToString.Replace(",", ".")
                        arrStr(2) = Math.Round(vDirection(2), 6).ToString.Replace(",", ".")
                        cZAttributeCameraSetSaved.Add("Direction", arrStr(0) & "|" & arrStr(1) & "|" & arrStr(2), False)

                        Dim vUp As Object
                        vUp = cCamera.Up
                        arrStr(0) = Math.Round(vUp(0), 6).ToString.Replace(",", ".")
                        arrStr(1) = Math.Round(vUp(1), 6).ToString.Replace(",", ".")
                        arrStr(2) = Math.Round(vUp(2), 6).ToString.Replace(",", ".")
                        cZAttributeCameraSetSaved.Add("Up", arrStr(0) & "|" & arrStr(1) & "|" & arrStr(2), False)

                        cZAttributeCameraSetSaved.Add("CameraFieldOfView", cCamera.FieldOfView, False)
                        cZAttributeCameraSetSaved.Add("CameraFar", cCamera.Far, False)
                        cZAttributeCameraSetSaved.Add("CameraNear", cCamera.Near, False)
                        cZAttributeCameraSetSaved.Add("Panoramic", cCamera.PanoramicMode, False)
                        cZAttributeCameraSetSaved.Add("Scale", cCamera.Scale, False)
                        cZAttributeCameraSetSaved.Add("Perspective", CInt(cCamera.Perspective), False)
                    End If
                Next
            End If

            UpdateVisibilityState = True

        Catch ex As Exception
            UpdateVisibilityState = False
        End Try


    End Function

    ''' <summary>
    ''' Lists the saved named states as "key|display name" strings, in attribute-set order. It
    ''' returns Nothing when the set is missing or reading fails, and an empty array when the set
    ''' exists but holds no states.
    ''' </summary>
    Public Function GetVisibilityStatesSaved() As String()
        GetVisibilityStatesSaved = Nothing


        Dim zAttributeMgr As ICADAPI.ZAttributeMgr = Me.m_cIZsceneDoc.AttributeMgr
        Dim cAttributeSet As ICADAPI.IZAttributeSet = Nothing
        Try
            cAttributeSet = zAttributeMgr.GetAttributeSet("IPROVisibilityState")

        Catch ex As Exception

        End Try

        Try
            If (cAttributeSet Is Nothing = False) Then

                ' An upper bound of Count - 1 gives exactly one slot per state; with Count 0 the
                ' array is empty.
                Dim arrStrVisibilities(cAttributeSet.Count - 1) As String

                Dim iCount As Integer = cAttributeSet.Count
                For iIndex As Integer = 1 To iCount
                    Dim cZAttributeSetSaved As ICADAPI.IZAttribute = cAttributeSet.ByIndex(iIndex)
                    ' Example entry: "VisibilityState_<guid>|" followed by the display name; the
                    ' key part is what the other methods take as strName.
                    arrStrVisibilities(iIndex - 1) = (cZAttributeSetSaved.AttributeName & "|") + cZAttributeSetSaved.AttributeValue
                Next

                GetVisibilityStatesSaved = arrStrVisibilities
            End If


        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Changes only the display value of the state with key strAttrName; the key stays the same, so
    ''' later lookups by key still work. It returns False if no key matches.
    ''' </summary>
    Public Function RenameVisibilityState(ByVal strAttrName As String, ByVal strNewName As String) As Boolean
        RenameVisibilityState = False


        Dim zAttributeMgr As ICADAPI.ZAttributeMgr = Me.m_cIZsceneDoc.AttributeMgr
        Dim cAttributeSet As ICADAPI.IZAttributeSet = Nothing
        Try
            cAttributeSet = zAttributeMgr.GetAttributeSet("IPROVisibilityState")

        Catch ex As Exception

        End Try

        Try
            If (cAttributeSet Is Nothing = False) Then
                Dim iCount As Integer = cAttributeSet.Count
                For iIndex As Integer = 1 To iCount
                    Dim cZAttributeSetSaved As ICADAPI.IZAttribute = cAttributeSet.ByIndex(iIndex)
                    If (cZAttributeSetSaved.AttributeName = strAttrName) Then
                        cZAttributeSetSaved.AttributeValue = strNewName
                        RenameVisibilityState = True
                        Exit Function
                    End If
                Next
            End If


        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Removes the whole "IPROVisibilityState" set, and with it every named state; it returns False
    ''' when the set did not exist or the call threw.
    ''' </summary>
    Public Function DeleteAllVisibilityStates() As Boolean
        DeleteAllVisibilityStates = False


        Dim zAttributeMgr As ICADAPI.ZAttributeMgr = Me.m_cIZsceneDoc.AttributeMgr
        Dim cAttributeSet As ICADAPI.IZAttributeSet = Nothing
        Try
            cAttributeSet = zAttributeMgr.GetAttributeSet("IPROVisibilityState")

            If (cAttributeSet Is Nothing = False) Then
                'Delete the attribute set
                zAttributeMgr.RemoveAttributeSet("IPROVisibilityState")
                cAttributeSet = Nothing
                DeleteAllVisibilityStates = True
                Exit Function
            End If

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Deletes the single state whose key equals strName; the method exits right after the delete,
    ''' so the loop never reads the shifted indexes. It returns False if no key matches.
    ''' </summary>
    Public Function DeleteVisibilityState(ByVal strName As String) As Boolean
        DeleteVisibilityState = False


        Dim zAttributeMgr As ICADAPI.ZAttributeMgr = Me.m_cIZsceneDoc.AttributeMgr
        Dim cAttributeSet As ICADAPI.IZAttributeSet = Nothing
        Try
            cAttributeSet = zAttributeMgr.GetAttributeSet("IPROVisibilityState")

        Catch ex As Exception

        End Try

        Try
            If (cAttributeSet Is Nothing = False) Then
                Dim iCount As Integer = cAttributeSet.Count
                For iIndex As Integer = 1 To iCount
                    Dim cZAttributeSetSaved As ICADAPI.IZAttribute = cAttributeSet.ByIndex(iIndex)
                    If (cZAttributeSetSaved.AttributeName = strName) Then
                        cAttributeSet.Delete(cZAttributeSetSaved.AttributeName)
                        DeleteVisibilityState = True
                        Exit Function
                    End If
                Next
            End If

        Catch ex As Exception

        End Try


    End Function

    ''' <summary>
    ''' Applies a named state with the same two-pass show-then-hide as RestoreDynamicVisibilityState
    ''' and, if bUpdateCamera is set, rebuilds the active camera from the nested "CameraSettings"
    ''' set. Camera errors are caught separately, so visibility is still applied and True returned
    ''' even when the camera data is missing or unreadable.
    ''' </summary>
    Public Function ApplyVisibilityState(ByVal strName As String, ByVal bUpdateCamera As Boolean) As Boolean
        ApplyVisibilityState = False

        Dim zAttributeMgr As ICADAPI.ZAttributeMgr = Me.m_cIZsceneDoc.AttributeMgr
        Dim cAttributeSet As ICADAPI.IZAttributeSet = Nothing
        Try
            cAttributeSet = zAttributeMgr.GetAttributeSet("IPROVisibilityState")

        Catch ex As Exception

        End Try

        Try
            If (cAttributeSet Is Nothing = False) Then
                Dim iCount As Integer = cAttributeSet.Count
                For iIndex As Integer = 1 To iCount
                    Dim cZAttributeSetSaved As ICADAPI.IZAttribute = cAttributeSet.ByIndex(iIndex)

                    If (cZAttributeSetSaved.AttributeName = strName) Then

                        Dim cZAttributeSet As ICADAPI.IZAttributeSet = cZAttributeSetSaved.AttributeSet
                        Dim cSelMgr As ICADAPI.IZSelectionMgr = m_cIZsceneDoc.SelectionMgr
                        ' Emptying the selection first keeps earlier picks out of the show pass.
                        cSelMgr.RemoveAllFromSelection()

                        Dim cIZSceneDocUtility As ICADAPI.IZSceneDocUtility
                        cIZSceneDocUtility = m_cIZsceneDoc

                        If (cZAttributeSet.Count() > 0) Then
                            Dim iCountElementos As Integer
                            iCountElementos = cZAttributeSet.Count()
                            For iIndexElem As Integer = 1 To iCountElementos
                                Try
                                    Dim cIZattrib As ICADAPI.IZAttribute = cZAttributeSet.ByIndex(iIndexElem)
                                    If (cIZattrib.AttributeName.StartsWith("ElementVisible_") = True) Then


                                        Dim idElement As Integer
                                        idElement = cIZattrib.AttributeValue
                                        Dim cElement As ICADAPI.IZElement
                                        cElement = cIZSceneDocUtility.GetElementById(idElement)

                                        cSelMgr.AddElementToSelection(cElement, True)
                                    End If
                                Catch ex As Exception
                                End Try
                            Next

                            ' Show only when at least one recorded element could be selected.
                            If (cSelMgr.SelectionsAvailable() = True) Then
                                cIZSceneDocUtility.ShowSelected()
                            End If

                            ' The show is flushed to the screen before the selection is rebuilt
                            ' for the hide pass.
                            m_cIZsceneDoc.Update()
                            m_cIZsceneDoc.Redraw()
                            System.Windows.Forms.Application.DoEvents()

                            cSelMgr.RemoveAllFromSelection()

                            iCountElementos = cZAttributeSet.Count()
                            For iIndexElem As Integer = 1 To iCountElementos
                                Try
                                    Dim cIZattrib As ICADAPI.IZAttribute = cZAttributeSet.ByIndex(iIndexElem)
                                    If (cIZattrib.AttributeName.StartsWith("ElementHidden_") = True) Then


                                        Dim idElement As Integer
                                        idElement = cIZattrib.AttributeValue
                                        Dim cElement As ICADAPI.IZElement
                                        cElement = cIZSceneDocUtility.GetElementById(idElement)

                                        cSelMgr.AddElementToSelection(cElement, True)
                                    End If
                                Catch ex As Exception
                                End Try
                            Next

                            ' Hide only when at least one recorded hidden element still exists.
                            If (cSelMgr.SelectionsAvailable() = True) Then
                                cIZSceneDocUtility.HideSelected()
                            End If

                            Try

                                If (bUpdateCamera = True) Then

                                    ' The default indexer finds the nested camera attribute by
                                    ' name; a state without it throws into the inner catch.
                                    Dim cZAttributeCameraSet As ICADAPI.IZAttribute = cZAttributeSet("CameraSettings")
                                    Dim cZAttributeCameraSetSaved As ICADAPI.IZAttributeSet = cZAttributeCameraSet.AttributeSet

                                    Dim strAux As String = cZAttributeCameraSetSaved.Item("CameraPosition").AttributeValue
                                    Dim arrStr() As String
                                    ' The "x|y|z" text is split and read with Val, which expects a
                                    ' dot as the decimal point. Example: "1.5|0|-2.25" gives 1.5,
                                    ' 0 and -2.25; the comma replacement also covers values that
                                    ' were stored with commas.
                                    arrStr = strAux.Split("|")
                                    Dim arrNum(3) As Double
                                    arrNum(0) = Val(arrStr(0).Replace(",", "."))
                                    arrNum(1) = Val(arrStr(1).Replace(",", "."))
                                    arrNum(2) = Val(arrStr(2).Replace(",", "."))

                                    strAux = cZAttributeCameraSetSaved.Item("CenterOfInterest").AttributeValue
                                    arrStr = strAux.Split("|")
                                    Dim arrNum1(3) As Double
                                    arrNum1(0) = Val(arrStr(0).Replace(",", "."))
                                    arrNum1(1) = Val(arrStr(1).Replace(",", "."))
                                    arrNum1(2) = Val(arrStr(2).Replace(",", "."))

                                    strAux = cZAttributeCameraSetSaved.Item("Direction").AttributeValue
                                    arrStr = strAux.Split("|")
                                    Dim arrNum2(3) As Double
                                    arrNum2(0) = Val(arrStr(0).Replace(",", "."))
                                    arrNum2(1) = Val(arrStr(1).Replace(",", "."))
                                    arrNum2(2) = Val(arrStr(2).Replace(",", "."))

                                    strAux = cZAttributeCameraSetSaved.Item("Up").AttributeValue
                                    arrStr = strAux.Split("|")
                                    Dim arrNum3(3) As Double
                                    arrNum3(0) = Val(arrStr(0).Replace(",", "."))
                                    arrNum3(1) = Val(arrStr(1).Replace(",", "."))
                                    arrNum3(2) = Val(arrStr(2).Replace(",", "."))

                                    Dim dFieldOfView As Double = cZAttributeCameraSetSaved.Item("CameraFieldOfView").AttributeValue
                                    Dim dFar As Double = cZAttributeCameraSetSaved.Item("CameraFar").AttributeValue
                                    Dim dNear As Double = cZAttributeCameraSetSaved.Item("CameraNear").AttributeValue
                                    Dim dScale As Double = cZAttributeCameraSetSaved.Item("Scale").AttributeValue
                                    Dim iPanoramicMode As Integer = cZAttributeCameraSetSaved.Item("Panoramic").AttributeValue
                                    ' The stored integer converts to Boolean, so -1 gives True and
                                    ' 0 gives False.
                                    Dim bPerspective As Boolean = cZAttributeCameraSetSaved.Item("Perspective").AttributeValue

                                    ' The vectors are assigned first, then the scalar settings,
                                    ' and a single Redraw at the end shows the result.
                                    m_cIZsceneDoc.CameraMgr.ActiveCamera.Position = arrNum
                                    m_cIZsceneDoc.CameraMgr.ActiveCamera.CenterOfInterest = arrNum1
                                    m_cIZsceneDoc.CameraMgr.ActiveCamera.Direction = arrNum2
                                    m_cIZsceneDoc.CameraMgr.ActiveCamera.Up = arrNum3

                                    m_cIZsceneDoc.CameraMgr.ActiveCamera.FieldOfView = dFieldOfView
                                    m_cIZsceneDoc.CameraMgr.ActiveCamera.Far = dFar
                                    m_cIZsceneDoc.CameraMgr.ActiveCamera.Near = dNear
                                    m_cIZsceneDoc.CameraMgr.ActiveCamera.Scale = dScale
                                    m_cIZsceneDoc.CameraMgr.ActiveCamera.PanoramicMode = iPanoramicMode
                                    m_cIZsceneDoc.CameraMgr.ActiveCamera.Perspective = bPerspective

                                    m_cIZsceneDoc.Redraw()

                                End If


                            Catch ex As Exception

                            End Try

                            ApplyVisibilityState = True

                            'Break the For
                            Exit Function
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            ' Unexpected errors are shown to the user, and the function reports failure.
            MessageBox.Show(ex.Message)
            ApplyVisibilityState = False
        End Try

    End Function

    ''' <summary>
    ''' Restores the visibility, and if asked the camera, recorded by GetListOfVisibleElements: it
    ''' shows the recorded visible elements, then hides the recorded hidden ones. Elements that can
    ''' no longer be selected are skipped one by one. It needs both lists to exist; an empty list
    ''' just skips its pass.
    ''' </summary>
    Public Sub ApplyCurrentVisibilityState(ByVal bRestoreCamera As Boolean)

        Dim cIZSceneDocUtility As ICADAPI.IZSceneDocUtility
        cIZSceneDocUtility = m_cIZsceneDoc

        Dim cSelMgr As ICADAPI.IZSelectionMgr = m_cIZsceneDoc.SelectionMgr
        cSelMgr.RemoveAllFromSelection()

        If (m_cCurrentVisibleElms.Count > 0) Then
            For iIndex As Integer = 0 To m_cCurrentVisibleElms.Count - 1
                Try
                    ' Each add is guarded separately so one element that has since been deleted
                    ' does not stop the rest.
                    cSelMgr.AddElementToSelection(m_cCurrentVisibleElms(iIndex), True)
                Catch ex As Exception

                End Try
            Next

            If (cSelMgr.SelectionsAvailable() = True) Then
                cIZSceneDocUtility.ShowSelected()
                ' Update, Redraw and DoEvents run only when something was shown, so the show is on
                ' screen before the hide pass.
                m_cIZsceneDoc.Update()
                m_cIZsceneDoc.Redraw()
                System.Windows.Forms.Application.DoEvents()
            End If
        End If

        ' Cleared so the hide pass selects only the recorded hidden elements.
        cSelMgr.RemoveAllFromSelection()

        If (m_cCurrentHiddenElms.Count > 0) Then
            For iIndex As Integer = 0 To m_cCurrentHiddenElms.Count - 1
                Try
                    cSelMgr.AddElementToSelection(m_cCurrentHiddenElms(iIndex), True)
                Catch ex As Exception

                End Try
            Next

            If (cSelMgr.SelectionsAvailable() = True) Then
                cIZSceneDocUtility.HideSelected()
            End If
        End If

        ' The camera is written back from the recorded fields; any failure is ignored and leaves
        ' the current view as it is.
        If bRestoreCamera = True Then
            Try

                m_cIZsceneDoc.CameraMgr.ActiveCamera.Position = m_cCameraPosition
                m_cIZsceneDoc.CameraMgr.ActiveCamera.CenterOfInterest = m_cCenterOfInterest
                m_cIZsceneDoc.CameraMgr.ActiveCamera.Direction = m_cDirection
                m_cIZsceneDoc.CameraMgr.ActiveCamera.Up = m_cUp

                m_cIZsceneDoc.CameraMgr.ActiveCamera.FieldOfView = m_dFieldOfView
                m_cIZsceneDoc.CameraMgr.ActiveCamera.Far = m_dFar
                m_cIZsceneDoc.CameraMgr.ActiveCamera.Near = m_dNear
                m_cIZsceneDoc.CameraMgr.ActiveCamera.Scale = m_dScale
                m_cIZsceneDoc.CameraMgr.ActiveCamera.PanoramicMode = m_iPanoramicMode
                m_cIZsceneDoc.CameraMgr.ActiveCamera.Perspective = m_bPerspective

                m_cIZsceneDoc.Redraw()

            Catch ex As Exception

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Shows the currently selected elements, and does nothing when the selection is empty.
    ''' </summary>
    Public Sub ShowSelectedElement()

        Try
            Dim i As Long

            Dim oSelElemAr As ICADAPI.IZArray
            Dim oElem As ICADAPI.IZElement = Nothing

            'Obtenemos el conjunto de elementos seleccionados en el modelo
            oSelElemAr = m_cIZsceneDoc.SelectionMgr.GetSelectedElementsZArray()
            ' Count returns the number of elements through its argument.
            oSelElemAr.Count(i)
            If (i > 0) Then
                Dim cIZSceneDocUtility As ICADAPI.IZSceneDocUtility
                cIZSceneDocUtility = m_cIZsceneDoc
                cIZSceneDocUtility.ShowSelected()
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Hides the current selection through the selection manager's own hide call, and only when
    ''' something is selected.
    ''' </summary>
    Public Sub HideSelectedElement()

        Try
            Dim i As Long

            Dim oSelElemAr As ICADAPI.IZArray
            Dim oElem As ICADAPI.IZElement = Nothing
            'Obtenemos el conjunto de elementos seleccionados en el modelo
            oSelElemAr = m_cIZsceneDoc.SelectionMgr.GetSelectedElementsZArray()
            oSelElemAr.Count(i)
            If (i > 0) Then
                'Ocultamos los componentes seleccionados
                m_cIZsceneDoc.SelectionMgr.HideSelectedElements()
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Hides everything except the current selection, and only when something is selected, so an
    ''' empty selection never hides the whole model.
    ''' </summary>
    Public Sub HideUnSelectedElement()

        Try
            Dim i As Long

            Dim oSelElemAr As ICADAPI.IZArray
            Dim oElem As ICADAPI.IZElement = Nothing
            'Obtenemos el conjunto de elementos seleccionados en el modelo
            oSelElemAr = m_cIZsceneDoc.SelectionMgr.GetSelectedElementsZArray()
            oSelElemAr.Count(i)
            If (i > 0) Then

                Dim cIZSceneDocUtility As ICADAPI.IZSceneDocUtility
                cIZSceneDocUtility = m_cIZsceneDoc
                cIZSceneDocUtility.HideUnSelected()
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Records the current visibility of every element reachable from the top-level children and
    ''' saves it as a new named state whose display name ends in iIndex; the success flag of the
    ''' save is not returned.
    ''' </summary>
    Public Sub SaveNewVisibilityStatus(ByVal iIndex As Integer)

        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

        Dim cElementVisibleList As New List(Of ICADAPI.IZElement)
        Dim cElementHiddenList As New List(Of ICADAPI.IZElement)

        Dim cChildElem As ICADAPI.IZElement

        'Get the visibility status of all the elements
        cChildElem = m_cIZsceneDoc.GetFirstChild()
        Do While (cChildElem Is Nothing = False)

            GetVibilityStateOfElements(cChildElem, cElementVisibleList, cElementHiddenList)

            cChildElem = m_cIZsceneDoc.GetNextChild()
        Loop

        SaveNewVisibilityState(m_cIZsceneDoc, cElementVisibleList, cElementHiddenList, iIndex)

        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Re-records the current visibility and camera into the existing named state whose key is
    ''' strName, with the same traversal as SaveNewVisibilityStatus.
    ''' </summary>
    Public Sub UpdateVisibilityStatus(ByVal strName As String)

        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor

        Dim cElementVisibleList As New List(Of ICADAPI.IZElement)
        Dim cElementHiddenList As New List(Of ICADAPI.IZElement)

        Dim cChildElem As ICADAPI.IZElement

        'Get the visibility status of all the elements
        cChildElem = m_cIZsceneDoc.GetFirstChild()
        Do While (cChildElem Is Nothing = False)

            GetVibilityStateOfElements(cChildElem, cElementVisibleList, cElementHiddenList)

            cChildElem = m_cIZsceneDoc.GetNextChild()
        Loop

        UpdateVisibilityState(m_cIZsceneDoc, cElementVisibleList, cElementHiddenList, strName)

        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Returns True when the document has a selection; otherwise the function ends without Return
    ''' and yields the default False.
    ''' </summary>
    Public Function SelectionIsActive() As Boolean

        If (m_cIZsceneDoc.SelectionMgr.SelectionsAvailable() = True) Then
            Return True
        End If

    End Function
End Class
