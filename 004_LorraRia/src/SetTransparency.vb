' Toggles IronCAD parts between a fixed transparency of 0.3 and their earlier value, and records
' which parts are fully opaque so that this can be replayed later. Control enters through
' OnDragDropSetTransparencyState, which caches the active scene document; most other public
' methods read that cache, so the handler must have run first. A right-click opens one shared
' dialog that is handed a reference to this object. Every change starts from the document's
' top-level children and recurses through assemblies down to parts, sheet-metal parts and facet
' parts.
Imports System.Collections.Generic
Imports interop

''' <summary>
''' Switches parts of the active IronCAD document between solid and transparent. Named
''' transparency states, with their camera, are kept as attributes of the scene document. A
''' part's value from before it was made transparent is kept in its own
''' "GARSAVIKSetTransparency" attribute set and put back when the part is made solid.
''' </summary>
Public Class SetTransparency
    ''' <summary>
    ''' Created empty in the constructor and returned by reference through ElementToDisplay, so
    ''' callers that change the returned list change this one.
    ''' </summary>
    Private m_cIZElementsToDisplay As ArrayList
    Private m_cIZCurrentVisibleElements As ArrayList
    ''' <summary>
    ''' Application object from the constructor. ActiveDoc, the frame window handle and the
    ''' application-level attribute set that holds the dialog are all reached through it.
    ''' </summary>
    Private m_cIZBase As ICApiIronCAD.IZBaseApp
    ''' <summary>
    ''' Scene document cached by OnDragDropSetTransparencyState and assigned nowhere else.
    ''' SetSelectionSolid, SetSelectionTransparent, the state methods and SelectionIsActive
    ''' therefore need that handler to have run first. Activate and DeActivate read ActiveDoc on
    ''' their own.
    ''' </summary>
    Private m_cIZsceneDoc As ICApiIronCAD.IZSceneDoc

    ''' <summary>
    ''' Snapshot of the active camera, filled as a group by GetCurrentCameraSettings. Position,
    ''' CenterOfInterest, Direction and Up are held as the untyped values the camera returns.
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

    Private m_iDinamicVisibilityIndex As Integer
    ''' <summary>
    ''' Transparency given to every part that is made transparent. A part already at exactly this
    ''' value counts as already transparent, so its stored earlier value is not replaced. A part
    ''' whose own value happened to be 0.3 stores nothing and comes back as 1.0 when made solid.
    ''' </summary>
    Private m_iTranspValue As Double = 0.3

    ''' <summary>
    ''' Only stores the application object; no document is touched until a handler or method runs.
    ''' </summary>
    Public Sub New(ByVal cIZBase As ICApiIronCAD.IZBaseApp)
        m_cIZBase = cIZBase
        m_cIZElementsToDisplay = New ArrayList
        m_cIZCurrentVisibleElements = New ArrayList
    End Sub

    Public ReadOnly Property ElementToDisplay() As ArrayList
        Get
            Return m_cIZElementsToDisplay
        End Get
    End Property

    ''' <summary>
    ''' Handles a drop on the scene. The hook is late-bound, so RightButtonDown and HitElement are
    ''' resolved at run time. The right button opens the state dialog. Otherwise the selection, or
    ''' the part under the cursor when nothing is selected, stays solid and everything else turns
    ''' transparent. A drop on empty space with nothing selected makes every part solid again.
    ''' </summary>
    Public Sub OnDragDropSetTransparencyState(ByVal pDragDropHook As Object)
        Try
            Dim bAltPress As Boolean = pDragDropHook.AltPressed
            Dim bRightButton As Boolean = pDragDropHook.RightButtonDown

            ' Refreshed on every drop, so later calls to the other public methods work on the
            ' document that was active at the last drop.
            m_cIZsceneDoc = m_cIZBase.ActiveDoc

            If bRightButton Then
                ShowTransparencyDialog()
            Else

                Dim rgObjects
                ' With no selection, the hit part is selected first, so the shared code below can
                ' work from the selection alone.
                If (m_cIZsceneDoc.SelectionMgr.SelectionsAvailable = False) Then
                    If pDragDropHook.HitElement Is Nothing Then
                        DeActivate()
                        Exit Sub
                    End If

                    Dim pPart As Object
                    ' The part under the cursor is turned into an IZElement by looking up its tsid
                    ' through the document's IZSceneDocUtility interface. The selection manager is
                    ' then given that IZElement.
                    pPart = pDragDropHook.HitElement.Part(True)
                    Dim liId As Integer
                    liId = pPart.tsid
                    Dim m_pIZScene As ICApiIronCAD.IZSceneDocUtility
                    ' Assigning the scene document to this interface type gives the same document
                    ' object through its IZSceneDocUtility interface, which provides
                    ' GetElementById.
                    m_pIZScene = m_cIZsceneDoc
                    Dim m_pElement As ICApiIronCAD.IZElement
                    m_pElement = m_pIZScene.GetElementById(liId)
                    m_cIZsceneDoc.SelectionMgr.AddElementToSelection(m_pElement, True)
                End If
                ' rgObjects is untyped, so length and indexing are resolved at run time.
                rgObjects = m_cIZsceneDoc.SelectionMgr.GetSelectedElements
                If (rgObjects.length > 0) Then
                    'Attivo solido trasparente
                    Activate()

                    ' Runs after Activate. Each selected element, and every part below a selected
                    ' assembly, gets back the value Activate just saved for it, so only the
                    ' selection ends up solid. In the reverse order the selection would be left
                    ' transparent as well.
                    For idx As Integer = 0 To rgObjects.length - 1
                        Dim pElement As ICApiIronCAD.IZElement = rgObjects(idx)
                        EvaluateElement(pElement, False)
                    Next
                    ' Repaints once after the whole selection has been restored, since
                    ' ApplyTransparencyToPart only marks graphics as dirty.
                    m_cIZsceneDoc.Redraw()
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Makes every part in the document transparent, saving each part's earlier value first unless
    ''' it is already 0.3. Calling it twice leaves the stored values as they were after the first
    ''' call, because the second pass finds 0.3 everywhere.
    ''' </summary>
    Public Sub Activate()
        Cursor.Current = Cursors.WaitCursor
        ' Quando lo metto trasparente mi salvo il valore precendete

        Dim m_pIZScene As ICApiIronCAD.IZSceneDoc
        ' Reads ActiveDoc itself rather than the cached document, so it works even before any drop
        ' has been handled.
        m_pIZScene = m_cIZBase.ActiveDoc

        Dim pElem As ICApiIronCAD.IZElement = m_pIZScene.GetFirstChild
        ' GetNextChild takes no argument, so the iteration position is held by the document
        ' itself. Nested assemblies are reached through EvaluateElement's recursion, not through
        ' this loop.
        While Not pElem Is Nothing
            EvaluateElement(pElem, True)
            pElem = m_pIZScene.GetNextChild
        End While
        m_pIZScene.Redraw()

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Restores the saved value of every selected part, and of all parts below selected assemblies,
    ''' then redraws. With an empty selection nothing happens. It uses the cached document.
    ''' </summary>
    Public Sub SetSelectionSolid()
        Dim rgObjects = m_cIZsceneDoc.SelectionMgr.GetSelectedElements
        If (rgObjects.length > 0) Then
            For idx As Integer = 0 To rgObjects.length - 1
                Dim pElement As ICApiIronCAD.IZElement = rgObjects(idx)
                EvaluateElement(pElement, False)
            Next
            m_cIZsceneDoc.Redraw()
        End If
    End Sub

    ''' <summary>
    ''' Counterpart of SetSelectionSolid: sets the selected parts, and parts inside selected
    ''' assemblies, to 0.3, saving their earlier values first.
    ''' </summary>
    Public Sub SetSelectionTransparent()
        Dim rgObjects = m_cIZsceneDoc.SelectionMgr.GetSelectedElements
        If (rgObjects.length > 0) Then
            'Attivo solido trasparente
            For idx As Integer = 0 To rgObjects.length - 1
                Dim pElement As ICApiIronCAD.IZElement = rgObjects(idx)
                EvaluateElement(pElement, True)
            Next
            m_cIZsceneDoc.Redraw()
        End If
    End Sub

    ''' <summary>
    ''' Makes every part solid by putting back its saved value, or 1.0 for a part with none. It also
    ''' removes the per-part attribute sets, so a later Activate saves fresh values.
    ''' </summary>
    Public Sub DeActivate()

        Cursor.Current = Cursors.WaitCursor


        Dim m_pIZScene As ICApiIronCAD.IZSceneDoc
        m_pIZScene = m_cIZBase.ActiveDoc

        Dim pElem As ICApiIronCAD.IZElement = m_pIZScene.GetFirstChild
        While Not pElem Is Nothing
            EvaluateElement(pElem, False)
            pElem = m_pIZScene.GetNextChild
        End While
        m_pIZScene.Redraw()

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Dispatches one element. Assemblies are walked child by child, recursing into sub-assemblies.
    ''' Part, sheet-metal and facet elements go to ApplyTransparencyToPart. Any other element type
    ''' is left alone. bState True means transparent; False means restore.
    ''' </summary>
    Private Sub EvaluateElement(ByVal cIZElement As ICApiIronCAD.IZElement, ByVal bState As Boolean)
        Try
            If (cIZElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY) Then
                Dim rgElements = cIZElement.GetChildren
                For iSub As Integer = 0 To rgElements.length - 1

                    ' Each child has its own Try, so an error on one child skips only that child
                    ' and the loop goes on with its siblings.
                    Try

                        Dim pSubElement As ICApiIronCAD.IZElement = rgElements(iSub)
                        If (pSubElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY) Then
                            EvaluateElement(pSubElement, bState)
                        ElseIf (pSubElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or
                           pSubElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Or
                           pSubElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART) Then
                            ApplyTransparencyToPart(pSubElement, bState)
                        End If
                    Catch ex As Exception

                    End Try
                Next iSub

            ElseIf (cIZElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or
                    cIZElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Or
                    cIZElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART) Then

                ApplyTransparencyToPart(cIZElement, bState)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies or reverses the 0.3 value on one part. Example: a part at 1.0 made transparent
    ''' stores 1.0 and gets 0.3. A second transparent call finds 0.3 and stores nothing. Making the
    ''' part solid reads back 1.0, sets it, and deletes the attribute set.
    ''' </summary>
    Private Sub ApplyTransparencyToPart(ByVal cIZElement As ICApiIronCAD.IZElement, ByVal bState As Boolean)

        Dim pSurfFinish As ICApiIronCAD.IZSurfaceFinish = Nothing
        ' Facet parts expose SurfaceFinish through IZFacetPart; parts and sheet-metal parts are
        ' both cast to IZPart.
        If (cIZElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART) Then
            Dim pFPart As ICApiIronCAD.IZFacetPart = cIZElement
            pSurfFinish = pFPart.SurfaceFinish
        Else
            Dim pPart As ICApiIronCAD.IZPart = cIZElement
            pSurfFinish = pPart.SurfaceFinish
        End If

        ' A part with no surface finish is skipped entirely: no attribute is written or removed
        ' and no dirty flag is set.
        If (Not pSurfFinish Is Nothing) Then
            If (bState = True) Then
                ' This check keeps a repeated transparent call from overwriting the stored
                ' original with 0.3.
                If (pSurfFinish.Transparency <> m_iTranspValue) Then
                    StoreCurrentTransparency(cIZElement, pSurfFinish.Transparency)
                End If
                pSurfFinish.Transparency = m_iTranspValue
            Else
                ' The stored value is read before the attribute set is removed; in the other order
                ' the part would always get the 1.0 default.
                pSurfFinish.Transparency = GetStoredTransparency(cIZElement)
                RemoveTransparencyAttribute(cIZElement)
            End If
            ' Marks only the element's graphics as dirty; every caller does one Redraw after the
            ' whole batch.
            cIZElement.SetDirtyFlag(ICApiIronCAD.eZDirtyFlag.Z_DIRTY_GRAPHICS)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the value under CurrentTransparency in the part's own attribute set, creating the set
    ''' when it is missing. It is called only when the value differs from 0.3.
    ''' </summary>
    Private Sub StoreCurrentTransparency(ByVal cIZElement As ICApiIronCAD.IZElement, ByVal dblTransarency As Double)
        Dim pAttrSet As ICApiIronCAD.IZAttributeSet = Nothing
        Try
            ' GetAttributeSet is wrapped so that an exception for a missing set is treated the
            ' same as a Nothing result.
            pAttrSet = cIZElement.AttributeMgr.GetAttributeSet("GARSAVIKSetTransparency")
        Catch ex As Exception
        End Try
        If (pAttrSet Is Nothing) Then
            pAttrSet = cIZElement.AttributeMgr.CreateAttributeSet("GARSAVIKSetTransparency")
        End If
        If (Not pAttrSet Is Nothing) Then
            If (Not pAttrSet Is Nothing) Then
                pAttrSet.Add("CurrentTransparency", dblTransarency)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the value StoreCurrentTransparency kept for the part, parsed with Val. It returns
    ''' 1.0 when the set or the attribute is missing or reading fails.
    ''' </summary>
    Private Function GetStoredTransparency(ByVal cIZElement As ICApiIronCAD.IZElement) As Double
        Dim dblCurValue As Double = 1.0
        Dim pAttrSet As ICApiIronCAD.IZAttributeSet = Nothing
        Try
            pAttrSet = cIZElement.AttributeMgr.GetAttributeSet("GARSAVIKSetTransparency")
            If (Not pAttrSet Is Nothing) Then
                dblCurValue = Val(pAttrSet.Item("CurrentTransparency").AttributeValue)
            End If
        Catch ex As Exception
        End Try
        Return dblCurValue
    End Function

    ''' <summary>
    ''' Deletes the part's attribute set once its value has been put back. A missing set or a failed
    ''' removal is ignored.
    ''' </summary>
    Private Sub RemoveTransparencyAttribute(ByVal cIZElement As ICApiIronCAD.IZElement)
        Dim pAttrSet As ICApiIronCAD.IZAttributeSet = Nothing
        pAttrSet = Nothing
        Try
            pAttrSet = cIZElement.AttributeMgr.GetAttributeSet("GARSAVIKSetTransparency")
        Catch ex As Exception
        End Try
        If (Not pAttrSet Is Nothing) Then
            Try
                cIZElement.AttributeMgr.RemoveAttributeSet("GARSAVIKSetTransparency")
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Keeps at most one dialog open. The dialog object itself is stored as the value of an
    ''' attribute in an application-level set. A second right-click finds it, restores it from
    ''' minimized and brings it forward instead of opening another.
    ''' </summary>
    Private Sub ShowTransparencyDialog()
        Try
            Dim window As Win32HWNDWrapper
            ' The IronCAD frame handle is wrapped so that the dialog is shown owned by the main
            ' window.
            Dim iHwnd As Integer = CInt(m_cIZBase.Frame.hwnd)

            window = New Win32HWNDWrapper(iHwnd)
            Dim dlgMain As dlgTransparencyList = Nothing
            Try
                Dim pAttrSet As ICApiIronCAD.IZAttributeSet = m_cIZBase.AttributeMgr.GetAttributeSet("GARSAVIKTransparencyList")

                If (Not pAttrSet Is Nothing) Then
                    Dim pAtt As ICApiIronCAD.IZAttribute = pAttrSet.Item("GARSAVIKTransparencyList")
                    dlgMain = pAtt.AttributeValue
                    dlgMain.WindowState = FormWindowState.Normal
                    dlgMain.Activate()
                    dlgMain.Focus()
                End If
            Catch ex As Exception

            End Try

            ' No dialog was found, or looking it up failed. All parts are made transparent, and a
            ' new dialog is given a reference to this object through IPROSetTransparency. The
            ' dialog is recorded in the attribute set and then shown.
            If dlgMain Is Nothing Then

                Cursor.Current = Cursors.WaitCursor

                Activate()

                dlgMain = New dlgTransparencyList
                dlgMain.IPROSetTransparency = Me

                ' Created through the application's attribute manager, the same one the lookup
                ' above reads, so the next right-click finds this dialog whichever document is
                ' active.
                Dim pSubsetInfo As ICApiIronCAD.IZAttributeSet = m_cIZBase.AttributeMgr.CreateAttributeSet("GARSAVIKTransparencyList")
                pSubsetInfo.Add("GARSAVIKTransparencyList", dlgMain)
                dlgMain.Show(window)

                Cursor.Current = Cursors.Default
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Removes the dialog entry so the next right-click builds a new dialog, then returns keyboard
    ''' focus to the IronCAD frame window through the Win32 SetFocus call. Each step has its own
    ''' Try, so the second runs even if the first fails.
    ''' </summary>
    Public Sub Terminate(ByVal bRestoreCamera As Boolean)
        Try
            m_cIZBase.AttributeMgr.RemoveAttributeSet("GARSAVIKTransparencyList")
        Catch ex As Exception
        End Try

        Try
            Dim hwnd As Integer
            hwnd = CInt(m_cIZBase.Frame.hwnd)
            apiSetFocus(hwnd)
        Catch ex As Exception
        End Try
    End Sub

    '***************************************************** Gestisce la lista degli stati di trasparenza

    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer

    ''' <summary>
    ''' Copies every setting of the cached document's active camera into the member fields as one
    ''' snapshot.
    ''' </summary>
    Private Sub GetCurrentCameraSettings()
        Dim pCamera As ICApiIronCAD.IZCamera
        pCamera = m_cIZsceneDoc.CameraMgr.ActiveCamera
        m_cCameraPosition = pCamera.Position
        m_cCenterOfInterest = pCamera.CenterOfInterest
        m_cDirection = pCamera.Direction
        m_cUp = pCamera.Up
        m_dFieldOfView = pCamera.FieldOfView
        m_dFar = pCamera.Far
        m_dNear = pCamera.Near
        m_iPanoramicMode = pCamera.PanoramicMode
        m_bPerspective = pCamera.Perspective
        m_dScale = pCamera.Scale
    End Sub

    ''' <summary>
    ''' Layout in the scene document: set "GARSAVIKTransparencyState", then one attribute
    ''' "TransparencyState_&lt;guid&gt;" per state with the display name as value. Under each
    ''' state, ElementSolid_0..n hold element ids and CameraSettings holds the view.
    ''' </summary>
    Private Function SaveNewTransparencyState(ByVal cIZSceneDoc As ICApiIronCAD.IZSceneDoc, ByVal cElementSolidList As List(Of ICApiIronCAD.IZElement), ByVal iIndex As Integer) As Boolean
        ' Writes a new state holding the given part ids and the active camera. It returns True
        ' once everything is written and False on any exception. On failure, attributes added
        ' before the error stay in the document.
        SaveNewTransparencyState = False
        Dim pIZAttributeMgr As ICApiIronCAD.ZAttributeMgr
        pIZAttributeMgr = cIZSceneDoc.AttributeMgr
        Dim pAttriSet As ICApiIronCAD.IZAttributeSet = Nothing

        Try
            ' A missing set may come back as an exception or as Nothing; both lead to creating it
            ' below.
            pAttriSet = pIZAttributeMgr.GetAttributeSet("GARSAVIKTransparencyState")
        Catch ex As Exception
        End Try

        Try
            If (pAttriSet Is Nothing) Then
                pAttriSet = pIZAttributeMgr.CreateAttributeSet("GARSAVIKTransparencyState")
            End If
            Dim strAttriNAme As String
            ' A new GUID makes the attribute key unique, so two states with the same display name
            ' never collide. The key, not the display name, is what the other methods match on.
            strAttriNAme = Guid.NewGuid.ToString

            ' The display name is the SN_VISIBILITY_STATE resource text followed by iIndex. The
            ' attribute is added with the extra True argument and read back. Its AttributeSet then
            ' holds this state's element ids and camera.
            pAttriSet.Add("TransparencyState_" & strAttriNAme, My.Resources.SN_VISIBILITY_STATE & CStr(iIndex), True)
            Dim pAttribute As ICApiIronCAD.IZAttribute = pAttriSet.Item("TransparencyState_" & strAttriNAme)
            pAttribute.AttributeValue = My.Resources.SN_VISIBILITY_STATE & CStr(iIndex)
            Dim pSubsetInfo As ICApiIronCAD.IZAttributeSet = pAttribute.AttributeSet
            ' The counter advances only after a successful Add, so the ElementSolid_ names stay
            ' consecutive even when one element's id cannot be read.
            Dim iIndexElement As Integer = 0
            For Each pElem As ICApiIronCAD.IZElement In cElementSolidList
                Try
                    pSubsetInfo.Add("ElementSolid_" & CStr(iIndexElement), pElem.Id)
                    iIndexElement = iIndexElement + 1
                Catch ex As Exception

                End Try
            Next
            ' CameraSettings is another attribute with its own nested set, created the same way as
            ' the state attribute.
            pSubsetInfo.Add("CameraSettings", Nothing, True)
            Dim pcameraAttribute As ICApiIronCAD.IZAttribute = pSubsetInfo.Item("CameraSettings")
            Dim pSubsetCameraInfo As ICApiIronCAD.IZAttributeSet = pcameraAttribute.AttributeSet

            Dim pCamera As ICApiIronCAD.IZCamera = cIZSceneDoc.CameraMgr.ActiveCamera
            Dim strCameraString(3) As String
            Dim Pos = pCamera.Position
            ' Each vector component is rounded to six decimals and any comma is changed to a dot,
            ' so the stored text is the same under a comma-decimal culture and Val can read it
            ' back. Example: Position (1.23456789, 0, -2.5) becomes 1.234568|0|-2.5.
            strCameraString(0) = Math.Round(Pos(0), 6).ToString.Replace(",", ".")
            strCameraString(1) = Math.Round(Pos(1), 6).ToString.Replace(",", ".")
            strCameraString(2) = Math.Round(Pos(2), 6).ToString.Replace(",", ".")
            pSubsetCameraInfo.Add("CameraPosition", strCameraString(0) & "|" & strCameraString(1) & "|" & strCameraString(2))
            Pos = (pCamera.CenterOfInterest)
            strCameraString(0) = Math.Round(Pos(0), 6).ToString.Replace(",", ".")
            strCameraString(1) = Math.Round(Pos(1), 6).ToString.Replace(",", ".")
            strCameraString(2) = Math.Round(Pos(2), 6).ToString.Replace(",", ".")
            pSubsetCameraInfo.Add("CenterOfInterest", strCameraString(0) & "|" & strCameraString(1) & "|" & strCameraString(2))
            Pos = (pCamera.Direction)
            strCameraString(0) = Math.Round(Pos(0), 6).ToString.Replace(",", ".")
            strCameraString(1) = Math.Round(Pos(1), 6).ToString.Replace(",", ".")
            strCameraString(2) = Math.Round(Pos(2), 6).ToString.Replace(",", ".")
            pSubsetCameraInfo.Add("Direction", strCameraString(0) & "|" & strCameraString(1) & "|" & strCameraString(2))
            Pos = (pCamera.Up)
            strCameraString(0) = Math.Round(Pos(0), 6).ToString.Replace(",", ".")
            strCameraString(1) = Math.Round(Pos(1), 6).ToString.Replace(",", ".")
            strCameraString(2) = Math.Round(Pos(2), 6).ToString.Replace(",", ".")
            pSubsetCameraInfo.Add("Up", strCameraString(0) & "|" & strCameraString(1) & "|" & strCameraString(2))
            ' Scalar settings are stored as their own values, not as text.
            pSubsetCameraInfo.Add("CameraFieldOfView", pCamera.FieldOfView)
            pSubsetCameraInfo.Add("CameraFar", pCamera.Far)
            pSubsetCameraInfo.Add("CameraNear", pCamera.Near)
            pSubsetCameraInfo.Add("Panoramic", pCamera.PanoramicMode)
            pSubsetCameraInfo.Add("Scale", pCamera.Scale)
            ' Perspective is stored as an Integer. VB converts True to -1 and False to 0, and
            ' ApplyTransparencyState turns any nonzero value back into True.
            pSubsetCameraInfo.Add("Perspective", CInt(pCamera.Perspective))

            SaveNewTransparencyState = True
        Catch ex As Exception
            SaveNewTransparencyState = False
        End Try
    End Function

    ''' <summary>
    ''' Rewrites the state whose attribute key equals strName with a new part list and the current
    ''' camera, keeping its key and display name. It also returns True when no key matches, and
    ''' creates an empty state set if none exists.
    ''' </summary>
    Private Function UpdateVisibilityState(ByVal cIZSceneDoc As ICApiIronCAD.IZSceneDoc, ByVal cElementSolidList As List(Of ICApiIronCAD.IZElement), ByVal strName As String) As Boolean
        UpdateVisibilityState = False
        Dim pIZAttributeMgr As ICApiIronCAD.ZAttributeMgr
        pIZAttributeMgr = cIZSceneDoc.AttributeMgr
        Dim pAttriSet As ICApiIronCAD.IZAttributeSet = Nothing

        Try
            pAttriSet = pIZAttributeMgr.GetAttributeSet("GARSAVIKTransparencyState")
        Catch ex As Exception
        End Try

        Try
            If (pAttriSet Is Nothing) Then
                pAttriSet = pIZAttributeMgr.CreateAttributeSet("GARSAVIKTransparencyState")
            End If

            If Not pAttriSet Is Nothing Then
                Dim iCount As Integer = pAttriSet.Count
                ' Attribute collections are indexed from 1 to Count here.
                For ii As Integer = 1 To iCount
                    Dim pAtt As ICApiIronCAD.IZAttribute = pAttriSet.ByIndex(ii)
                    If pAtt.AttributeName = strName Then
                        Dim pSubsetInfo As ICApiIronCAD.IZAttributeSet = pAtt.AttributeSet
                        Dim iAttrCount2 As Integer = pSubsetInfo.Count
                        ' Entries are deleted from the last index down, so each deletion does not
                        ' shift the indexes still to be visited.
                        For iii As Integer = iAttrCount2 To 1 Step -1
                            pSubsetInfo.Delete(pSubsetInfo.ByIndex(iii).AttributeName)
                        Next
                        ' From here the subset is rebuilt exactly as SaveNewTransparencyState
                        ' builds it.
                        Dim iIndexElement As Integer = 0
                        For Each pElem As ICApiIronCAD.IZElement In cElementSolidList
                            Try
                                pSubsetInfo.Add("ElementSolid_" & CStr(iIndexElement), pElem.Id)
                                iIndexElement = iIndexElement + 1
                            Catch ex As Exception

                            End Try
                        Next
                        pSubsetInfo.Add("CameraSettings", Nothing, True)
                        Dim pcameraAttribute As ICApiIronCAD.IZAttribute = pSubsetInfo.Item("CameraSettings")
                        Dim pSubsetCameraInfo As ICApiIronCAD.IZAttributeSet = pcameraAttribute.AttributeSet

                        Dim pCamera As ICApiIronCAD.IZCamera = cIZSceneDoc.CameraMgr.ActiveCamera
                        Dim strCameraString(3) As String
                        Dim Pos = pCamera.Position
                        strCameraString(0) = Math.Round(Pos(0), 6).ToString.Replace(",", ".")
                        strCameraString(1) = Math.Round(Pos(1), 6).ToString.Replace(",", ".")
                        strCameraString(2) = Math.Round(Pos(2), 6).ToString.Replace(",", ".")
                        pSubsetCameraInfo.Add("CameraPosition", strCameraString(0) & "|" & strCameraString(1) & "|" & strCameraString(2))
                        Pos = (pCamera.CenterOfInterest)
                        strCameraString(0) = Math.Round(Pos(0), 6).ToString.Replace(",", ".")
                        strCameraString(1) = Math.Round(Pos(1), 6).ToString.Replace(",", ".")
                        strCameraString(2) = Math.Round(Pos(2), 6).ToString.Replace(",", ".")
                        pSubsetCameraInfo.Add("CenterOfInterest", strCameraString(0) & "|" & strCameraString(1) & "|" & strCameraString(2))
                        Pos = (pCamera.Direction)
                        strCameraString(0) = Math.Round(Pos(0), 6).ToString.Replace(",", ".")
                        strCameraString(1) = Math.Round(Pos(1), 6).ToString.Replace(",", ".")
                        strCameraString(2) = Math.Round(Pos(2), 6).ToString.Replace(",", ".")
                        pSubsetCameraInfo.Add("Direction", strCameraString(0) & "|" & strCameraString(1) & "|" & strCameraString(2))
                        Pos = (pCamera.Up)
                        strCameraString(0) = Math.Round(Pos(0), 6).ToString.Replace(",", ".")
                        strCameraString(1) = Math.Round(Pos(1), 6).ToString.Replace(",", ".")
                        strCameraString(2) = Math.Round(Pos(2), 6).ToString.Replace(",", ".")
                        pSubsetCameraInfo.Add("Up", strCameraString(0) & "|" & strCameraString(1) & "|" & strCameraString(2))
                        pSubsetCameraInfo.Add("CameraFieldOfView", pCamera.FieldOfView)
                        pSubsetCameraInfo.Add("CameraFar", pCamera.Far)
                        pSubsetCameraInfo.Add("CameraNear", pCamera.Near)
                        pSubsetCameraInfo.Add("Panoramic", pCamera.PanoramicMode)
                        pSubsetCameraInfo.Add("Scale", pCamera.Scale)
                        pSubsetCameraInfo.Add("Perspective", CInt(pCamera.Perspective))
                    End If
                Next
            End If
            UpdateVisibilityState = True
        Catch ex As Exception
            UpdateVisibilityState = False
        End Try
    End Function

    ''' <summary>
    ''' Lists every saved state as its attribute key, a '|', then its display name. The key is made
    ''' from a GUID and carries no '|', so callers can split at the first '|'. Returns Nothing when
    ''' there is no state set or reading fails.
    ''' </summary>
    Public Function GetTransparencyStatesSaved() As String()
        GetTransparencyStatesSaved = Nothing
        Dim pIZAttributeMgr As ICApiIronCAD.ZAttributeMgr
        pIZAttributeMgr = m_cIZsceneDoc.AttributeMgr
        Dim pAttriSet As ICApiIronCAD.IZAttributeSet = Nothing

        Try
            pAttriSet = pIZAttributeMgr.GetAttributeSet("GARSAVIKTransparencyState")
        Catch ex As Exception
        End Try

        Try
            If Not pAttriSet Is Nothing Then
                ' An empty set gives an upper bound of -1, which declares a zero-length array, so
                ' an existing but empty set yields an empty array rather than Nothing.
                Dim astrAttrs(pAttriSet.Count - 1) As String
                Dim iCount As Integer = pAttriSet.Count
                For ii As Integer = 1 To iCount
                    Dim pAtt As ICApiIronCAD.IZAttribute = pAttriSet.ByIndex(ii)
                    astrAttrs(ii - 1) = pAtt.AttributeName + "|" + pAtt.AttributeValue
                Next
                GetTransparencyStatesSaved = astrAttrs
                Exit Function
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Changes only the display name of the state whose key is strAttrName. The key stays, so the
    ''' state is still found by it. Returns False when no key matches or on error.
    ''' </summary>
    Public Function RenameTransparencyState(ByVal strAttrName As String, ByVal strNewName As String) As Boolean
        RenameTransparencyState = False
        Dim pIZAttributeMgr As ICApiIronCAD.ZAttributeMgr
        pIZAttributeMgr = m_cIZsceneDoc.AttributeMgr
        Dim pAttriSet As ICApiIronCAD.IZAttributeSet = Nothing

        Try
            pAttriSet = pIZAttributeMgr.GetAttributeSet("GARSAVIKTransparencyState")
        Catch ex As Exception
        End Try

        Try
            If Not pAttriSet Is Nothing Then
                Dim iCount As Integer = pAttriSet.Count
                For ii As Integer = 1 To iCount
                    Dim pAtt As ICApiIronCAD.IZAttribute = pAttriSet.ByIndex(ii)
                    If pAtt.AttributeName = strAttrName Then
                        pAtt.AttributeValue = strNewName
                        RenameTransparencyState = True
                        Exit Function
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Removes the whole state set in one call. Returns True only when the set existed; per-part
    ''' attribute sets are not touched.
    ''' </summary>
    Public Function DeleteAllTransparencyStates() As Boolean
        DeleteAllTransparencyStates = False
        Dim pIZAttributeMgr As ICApiIronCAD.ZAttributeMgr
        pIZAttributeMgr = m_cIZsceneDoc.AttributeMgr
        Dim pAttriSet As ICApiIronCAD.IZAttributeSet = Nothing

        Try
            pAttriSet = pIZAttributeMgr.GetAttributeSet("GARSAVIKTransparencyState")
            If Not pAttriSet Is Nothing Then
                pIZAttributeMgr.RemoveAttributeSet("GARSAVIKTransparencyState")
                pAttriSet = Nothing
                DeleteAllTransparencyStates = True
                Exit Function
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Deletes one state by its key and returns True only when a match was deleted.
    ''' </summary>
    Public Function DeleteTransparencyState(ByVal strName As String) As Boolean
        DeleteTransparencyState = False
        Dim pIZAttributeMgr As ICApiIronCAD.ZAttributeMgr
        pIZAttributeMgr = m_cIZsceneDoc.AttributeMgr
        Dim pAttriSet As ICApiIronCAD.IZAttributeSet = Nothing

        Try
            pAttriSet = pIZAttributeMgr.GetAttributeSet("GARSAVIKTransparencyState")
        Catch ex As Exception
        End Try

        Try
            If Not pAttriSet Is Nothing Then
                Dim iCount As Integer = pAttriSet.Count
                For ii As Integer = 1 To iCount
                    Dim pAtt As ICApiIronCAD.IZAttribute = pAttriSet.ByIndex(ii)
                    If pAtt.AttributeName = strName Then
                        ' Leaves the loop right after deleting, so the shrunken collection is
                        ' never indexed with the old Count.
                        pAttriSet.Delete(pAtt.AttributeName)
                        DeleteTransparencyState = True
                        Exit Function
                    End If
                Next
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Applies a saved state. Activate first makes every part transparent. Then each part id stored
    ''' under ElementSolid_ is looked up and restored to its saved value, or 1.0. Returns True only
    ''' when the key matches and the state has at least one attribute.
    ''' </summary>
    Public Function ApplyTransparencyState(ByVal strName As String, ByVal bUpdateCamera As Boolean) As Boolean
        ApplyTransparencyState = False
        Dim pIZAttributeMgr As ICApiIronCAD.ZAttributeMgr
        pIZAttributeMgr = m_cIZsceneDoc.AttributeMgr
        Dim pAttriSet As ICApiIronCAD.IZAttributeSet = Nothing

        Try
            pAttriSet = pIZAttributeMgr.GetAttributeSet("GARSAVIKTransparencyState")
        Catch ex As Exception
        End Try

        Try
            If Not pAttriSet Is Nothing Then
                ' Runs before the key is searched, so the scene is left fully transparent even
                ' when no state matches.
                Activate()
                Dim iCount As Integer = pAttriSet.Count
                For ii As Integer = 1 To iCount
                    Dim pAtt As ICApiIronCAD.IZAttribute = pAttriSet.ByIndex(ii)
                    If pAtt.AttributeName = strName Then
                        Dim pSubSet As ICApiIronCAD.IZAttributeSet = pAtt.AttributeSet
                        Dim pZSMUtil As ICApiIronCAD.IZSceneDocUtility
                        pZSMUtil = m_cIZsceneDoc
                        If pSubSet.Count > 0 Then
                            For iii As Integer = 1 To pSubSet.Count
                                Try
                                    Dim pAttribute As ICApiIronCAD.IZAttribute = pSubSet.ByIndex(iii)
                                    If pAttribute.AttributeName.StartsWith("ElementSolid_") = True Then
                                        ' The stored id is converted back to Integer and resolved
                                        ' with GetElementById. A failure for one entry is caught
                                        ' by its own Try, so the remaining entries are still
                                        ' processed.
                                        Dim iId As Integer = pAttribute.AttributeValue
                                        Dim pElem As ICApiIronCAD.IZElement
                                        pElem = pZSMUtil.GetElementById(iId)
                                        ' Called directly, without EvaluateElement, because the
                                        ' saved ids were collected by GetTransparencyStateOfPart
                                        ' from parts only.
                                        ApplyTransparencyToPart(pElem, False)
                                    End If
                                Catch ex As Exception
                                End Try
                            Next
                            ' Update, Redraw and DoEvents let the new transparencies be processed
                            ' and painted before the camera is moved.
                            m_cIZsceneDoc.Update()
                            m_cIZsceneDoc.Redraw()
                            System.Windows.Forms.Application.DoEvents()
                            ' Camera errors are caught here, so a state with missing or unreadable
                            ' camera values still counts as applied.
                            Try
                                If (bUpdateCamera) Then
                                    Dim pCameraAttribute As ICApiIronCAD.IZAttribute = pSubSet.Item("CameraSettings")
                                    Dim pCameraSubSet As ICApiIronCAD.IZAttributeSet = pCameraAttribute.AttributeSet
                                    ' Each vector is read as three '|'-separated components. Val
                                    ' reads only '.' as the decimal separator, so commas are
                                    ' changed to dots first, matching how the values were written.
                                    Dim strVal As String = pCameraSubSet.Item("CameraPosition").AttributeValue
                                    Dim strValues() As String = strVal.Split("|")
                                    Dim m_dCameraPosition(3) As Double
                                    m_dCameraPosition(0) = Val(strValues(0).Replace(",", "."))
                                    m_dCameraPosition(1) = Val(strValues(1).Replace(",", "."))
                                    m_dCameraPosition(2) = Val(strValues(2).Replace(",", "."))
                                    strVal = pCameraSubSet.Item("CenterOfInterest").AttributeValue
                                    strValues = strVal.Split("|")
                                    Dim m_dCenterOfInterest(3) As Double
                                    m_dCenterOfInterest(0) = Val(strValues(0).Replace(",", "."))
                                    m_dCenterOfInterest(1) = Val(strValues(1).Replace(",", "."))
                                    m_dCenterOfInterest(2) = Val(strValues(2).Replace(",", "."))
                                    strVal = pCameraSubSet.Item("Direction").AttributeValue
                                    strValues = strVal.Split("|")
                                    Dim dDirection(3) As Double
                                    dDirection(0) = Val(strValues(0).Replace(",", "."))
                                    dDirection(1) = Val(strValues(1).Replace(",", "."))
                                    dDirection(2) = Val(strValues(2).Replace(",", "."))
                                    strVal = pCameraSubSet.Item("Up").AttributeValue
                                    strValues = strVal.Split("|")
                                    Dim dUp(3) As Double
                                    dUp(0) = Val(strValues(0).Replace(",", "."))
                                    dUp(1) = Val(strValues(1).Replace(",", "."))
                                    dUp(2) = Val(strValues(2).Replace(",", "."))
                                    Dim m_dCameraFieldOfView As Double = pCameraSubSet.Item("CameraFieldOfView").AttributeValue
                                    Dim m_dCameraFar As Double = pCameraSubSet.Item("CameraFar").AttributeValue
                                    Dim m_dCameraNear As Double = pCameraSubSet.Item("CameraNear").AttributeValue
                                    Dim dCameraScale As Double = pCameraSubSet.Item("Scale").AttributeValue
                                    ' These two locals have the same names as member fields and
                                    ' hide them, so the fields keep their values.
                                    Dim m_iPanoramicMode As Integer = pCameraSubSet.Item("Panoramic").AttributeValue
                                    ' Perspective was saved as -1 or 0, and any nonzero value
                                    ' converts to True.
                                    Dim m_bPerspective As Boolean = pCameraSubSet.Item("Perspective").AttributeValue
                                    m_cIZsceneDoc.CameraMgr.ActiveCamera.Position = m_dCameraPosition
                                    m_cIZsceneDoc.CameraMgr.ActiveCamera.CenterOfInterest = m_dCenterOfInterest
                                    m_cIZsceneDoc.CameraMgr.ActiveCamera.Direction = dDirection
                                    m_cIZsceneDoc.CameraMgr.ActiveCamera.Up = dUp
                                    m_cIZsceneDoc.CameraMgr.ActiveCamera.FieldOfView = m_dCameraFieldOfView
                                    m_cIZsceneDoc.CameraMgr.ActiveCamera.Far = m_dCameraFar
                                    m_cIZsceneDoc.CameraMgr.ActiveCamera.Near = m_dCameraNear
                                    m_cIZsceneDoc.CameraMgr.ActiveCamera.Scale = dCameraScale
                                    m_cIZsceneDoc.CameraMgr.ActiveCamera.PanoramicMode = m_iPanoramicMode
                                    m_cIZsceneDoc.CameraMgr.ActiveCamera.Perspective = m_bPerspective
                                    m_cIZsceneDoc.Redraw()
                                End If
                            Catch ex As Exception
                            End Try
                            ApplyTransparencyState = True
                            Exit Function
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' Only errors outside the per-entry and camera handlers reach here; they are shown to
            ' the user and the method returns False.
            MessageBox.Show(ex.Message)
            ApplyTransparencyState = False
        End Try
    End Function

    ''' <summary>
    ''' Saves the current scene as a new state. Every part whose transparency is exactly 1.0 is
    ''' collected, starting from the top-level children, then written together with the active
    ''' camera. iIndex is used only to form the display name.
    ''' </summary>
    Public Sub SaveNewTransparencyStatus(ByVal iIndex As Integer)
        Cursor.Current = Cursors.WaitCursor
        Dim cElementSolidList As New List(Of ICApiIronCAD.IZElement)
        Dim pElem As ICApiIronCAD.IZElement = m_cIZsceneDoc.GetFirstChild
        While Not pElem Is Nothing
            GetTransparencyStateOfElements(pElem, cElementSolidList)
            pElem = m_cIZsceneDoc.GetNextChild
        End While

        SaveNewTransparencyState(m_cIZsceneDoc, cElementSolidList, iIndex)
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Uses the same collection as SaveNewTransparencyStatus, but overwrites the existing state
    ''' whose key is strName.
    ''' </summary>
    Public Sub UpdateTransparencyStatus(ByVal strName As String)
        Cursor.Current = Cursors.WaitCursor
        Dim cElementSolidList As New List(Of ICApiIronCAD.IZElement)
        Dim pElem As ICApiIronCAD.IZElement = m_cIZsceneDoc.GetFirstChild
        While Not pElem Is Nothing
            GetTransparencyStateOfElements(pElem, cElementSolidList)
            pElem = m_cIZsceneDoc.GetNextChild
        End While

        UpdateVisibilityState(m_cIZsceneDoc, cElementSolidList, strName)
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reports whether the cached document currently has a selection.
    ''' </summary>
    Public Function SelectionIsActive() As Boolean
        SelectionIsActive = m_cIZsceneDoc.SelectionMgr.SelectionsAvailable
    End Function

    ''' <summary>
    ''' Follows the same walk as EvaluateElement, but adds qualifying parts to cSolidList instead of
    ''' changing them; each child again has its own Try.
    ''' </summary>
    Private Sub GetTransparencyStateOfElements(ByVal cIZElement As ICApiIronCAD.IZElement, ByVal cSolidList As List(Of ICApiIronCAD.IZElement))
        Try
            If (cIZElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY) Then
                Dim rgElements = cIZElement.GetChildren
                For iSub As Integer = 0 To rgElements.length - 1

                    Try

                        Dim pSubElement As ICApiIronCAD.IZElement = rgElements(iSub)
                        If (pSubElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY) Then
                            GetTransparencyStateOfElements(pSubElement, cSolidList)
                        ElseIf (pSubElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or
                           pSubElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Or
                           pSubElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART) Then

                            GetTransparencyStateOfPart(pSubElement, cSolidList)
                        End If
                    Catch ex As Exception

                    End Try
                Next iSub

            ElseIf (cIZElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_PART Or
                    cIZElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Or
                    cIZElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART) Then

                GetTransparencyStateOfPart(cIZElement, cSolidList)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds the part when its transparency is exactly 1.0. A part at any other value, such as 0.3
    ''' after Activate or 0.9, is left out, so applying the state makes only the listed parts solid
    ''' again.
    ''' </summary>
    Private Sub GetTransparencyStateOfPart(ByVal cIZElement As ICApiIronCAD.IZElement, ByVal cSolidList As List(Of ICApiIronCAD.IZElement))

        Dim pSurfFinish As ICApiIronCAD.IZSurfaceFinish = Nothing
        If (cIZElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_FACET_PART) Then
            Dim pFPart As ICApiIronCAD.IZFacetPart = cIZElement
            pSurfFinish = pFPart.SurfaceFinish
        Else
            Dim pPart As ICApiIronCAD.IZPart = cIZElement
            pSurfFinish = pPart.SurfaceFinish
        End If

        If (Not pSurfFinish Is Nothing) Then
            ' The comparison is exact, with no tolerance.
            If (pSurfFinish.Transparency = 1.0) Then
                cSolidList.Add(cIZElement)
            End If
        End If
    End Sub
End Class
