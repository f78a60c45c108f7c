' Finds solid parts whose names mark them as drills, tests them for interference against the other
' parts of the scene, and inserts a copy of each drill into every part it crosses as a cutting
' feature; it can also delete holes made earlier. The drag-and-drop entry points resolve the host
' application and check the licence, then hand over to StartDrillElaboration or
' RemoveDrillHolesOfSelection. A run keeps its state in the class fields: the page, the host
' application object, the status dialog's controls and the interrupt flag that StopElaboration
' sets. Each run deletes old holes, unsuppresses the drills so the interference tests can see
' them, inserts the new holes, then suppresses the drills again and restores the features it
' suppressed while searching.
Imports System.Windows.Forms
Imports IronCADCOMInterop

''' <summary>
''' Exposes the class to COM under a fixed GUID and ProgId. With ClassInterfaceType.None, no class
''' interface is generated for it.
''' </summary>
<Global.System.Runtime.InteropServices.Guid("C49EFF8A-59A5-45b4-8F5D-C2A5646FAEA1")> _
<Global.System.Runtime.InteropServices.ClassInterface(Global.System.Runtime.InteropServices.ClassInterfaceType.None)> _
<Global.System.Runtime.InteropServices.ProgId("IPRODrill.IPRODrill")> _
Public Class IPRODrill


#Region "Private properties"
    ''' <summary>
    ''' The host application object, resolved by the drag-drop entry points. XFormTShapeToIZElement
    ''' reads its ActiveDoc, so element lookups and the drill run need it to be set.
    ''' </summary>
    Private m_cIZBaseApp As interop.ICApiIronCAD.IZBaseApp
    ''' <summary>
    ''' Late-bound page that the current operation works on. Each public operation resets it before
    ''' use, and ApplyHolesToElement calls its CheckInterference.
    ''' </summary>
    Private m_objPage As Object
    ''' <summary>
    ''' Polled after each DoEvents call in the long loops. Once it is True, the loops clean up and
    ''' return at the next check.
    ''' </summary>
    Private m_bInterruptRequest As Boolean
    ''' <summary>
    ''' True from the start of StartDrillElaboration until elaborateDrill finishes, a bad selection
    ''' aborts the run, or a stop is requested.
    ''' </summary>
    Private m_bPRODrillIsWorking As Boolean
    ''' <summary>
    ''' Dialog controls cached by StartDrillElaboration. They stay Nothing on the ApplyDrillHoles
    ''' path, which is why ApplyHolesToElement tests m_cProgressBar before updating any of them.
    ''' </summary>
    Private m_cProgressBar As ProgressBar
    Private m_cLblDrillCount As Label
    Private m_cLblHolesCount As Label
    Private m_clblStatus As ToolStripLabel
    ''' <summary>
    ''' Count of holes inserted in the current elaborateDrill call. It is reset to 0 at the start of
    ''' each call and shown in m_cLblHolesCount.
    ''' </summary>
    Private m_lCntHoles As Long
    ''' <summary>
    ''' Status dialog created anew for each run. It is closed, disposed and set to Nothing when
    ''' StartDrillElaboration ends.
    ''' </summary>
    Private m_dlgDrillStatus As dlgDrillStatus
    Private m_cLblAcisWarning As Label
    Private m_cErrProvider As ErrorProvider
#End Region

#Region "properties"
    ''' <summary>
    ''' Returns the page of the most recent operation, or Nothing before any operation has run.
    ''' </summary>
    Public ReadOnly Property ICPage() As Object
        Get
            ICPage = m_objPage
        End Get
    End Property
    Public ReadOnly Property PRODrillIsWorking() As Boolean
        Get
            Return m_bPRODrillIsWorking
        End Get
    End Property

    ''' <summary>
    ''' Setting True also clears PRODrillIsWorking at once. Setting False only clears the request
    ''' and leaves the working flag unchanged.
    ''' </summary>
    Public WriteOnly Property StopElaboration() As Boolean
        Set(ByVal value As Boolean)
            m_bInterruptRequest = value
            If m_bInterruptRequest Then m_bPRODrillIsWorking = False
        End Set
    End Property

#End Region

#Region "Public functions"
    ''' <summary>
    ''' Licence-gated entry for hole removal. It exits silently when the licence check fails.
    ''' </summary>
    Public Sub OnDragDropRemoveDrillHoles(ByVal pDragDropHook As Object)
        Dim cLic As New IPROMain.IPROLic
        Dim lRetCode As Long = 0
        Dim nDaysLeft As Long = 0
        Dim bLicense As Boolean = False
        Dim cApp As Object = pDragDropHook.application

        Try
            ' Tries ZIronCADApp first, then ZInovateApp. Errors are swallowed, so if both lookups
            ' fail m_cIZBaseApp keeps whatever value it already had, possibly Nothing.
            m_cIZBaseApp = cApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If m_cIZBaseApp Is Nothing Then m_cIZBaseApp = cApp.ZInovateApp
        Catch ex As Exception
        End Try
        ' In the add-in build the licence passes only when VerifyIronCADAddInLicense returns one
        ' of the two listed types; any other result leaves bLicense False.
        If cLic.IsIronCADAddinVersion Then
            cLic.SilentMode = False
            Select Case cLic.VerifyIronCADAddInLicense(m_cIZBaseApp)
                Case IPROMain.IPROLic.LicenseAddinType.IPROFLOOR, IPROMain.IPROLic.LicenseAddinType.IPRODRAFTINGLITE
                    bLicense = True
            End Select
        Else
            cLic.SilentMode = False
            ' Otherwise the licence file in the application folder is checked. The check passes
            ' only when the return code minus the days left equals the fixed constant.
            lRetCode = cLic.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", nDaysLeft)
            If lRetCode - nDaysLeft <> 15061985 Then
                bLicense = False
            Else
                bLicense = True
            End If
        End If
        cLic = Nothing
        If Not bLicense Then Exit Sub
        RemoveDrillHolesOfSelection(pDragDropHook)
    End Sub

    ''' <summary>The removal that follows a passed licence check.</summary>
    Friend Sub RemoveDrillHolesOfSelection(ByVal pDragDropHook As Object)
        ' Uses the current selection when there is one, otherwise the whole page.
        m_objPage = pDragDropHook.page
        If m_objPage.SelectedItems(32).Count > 0 Then
            ' Only selected items whose instance shape is type 1 are cleared. Other selected items
            ' are skipped without a message, unlike the drilling path, which aborts.
            For i = 1 To m_objPage.SelectedItems(32).count
                Dim objTItem = m_objPage.SelectedItems(32).item(i)
                If objTItem.instanceshape.type = 1 Then
                    objTItem = m_objPage.SelectedItems(32).item(i)
                    RemoveDrillHoles(objTItem)
                End If
            Next
        Else
            ' With nothing selected, holes are removed under the page's root shape when it has
            ' children, and the page is then updated.
            If m_objPage.shape.ChildShapes.Count > 0 Then
                RemoveDrillHoles(m_objPage.shape)
                m_objPage.update()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Deletes every hole found below the shape's children, recursing through sub-assemblies and
    ''' profile parts.
    ''' </summary>
    Private Sub RemoveDrillHoles(ByVal objTShape As Object)
        Dim pChildShapes As Object = objTShape.ChildShapes
        deleteDrillHoles(pChildShapes)
    End Sub
    ''' <summary>
    ''' Removes only the holes whose ID attribute matches objTShape.tsid. The search covers the
    ''' whole active page reached through objTShape's application, not just objTShape's own
    ''' children.
    ''' </summary>
    Public Sub RemoveDrillHolesCreatedByTShape(ByVal objTShape As Object)

        Dim collHoles As Collection = New Collection
        getCollectionOfHolesUsingID(objTShape.instanceshape.application.activePage.shape.ChildShapes, objTShape.tsid, collHoles)
        If collHoles.Count > 0 Then
            Dim cTUtil As New ICAOCommon.SceneUtils
            Try
                Dim i As Integer
                Dim cItem
                ' All matches are suppressed first and then deleted, both walking from the last
                ' item to the first.
                For i = collHoles.Count To 1 Step -1
                    cItem = collHoles.Item(i)
                    cItem.suppressed = True
                Next
                For i = collHoles.Count To 1 Step -1
                    Try
                        ' A failed delete is swallowed so the remaining holes are still processed.
                        cTUtil.DeleteShape(collHoles.Item(i))
                    Catch ex As Exception

                    End Try
                Next
            Catch ex As Exception

            End Try
            collHoles.Clear()
            cTUtil = Nothing
        End If
        collHoles = Nothing
    End Sub
    ''' <summary>
    ''' Recurses into type 1 and type 3 shapes. For any other positive type it adds the instance
    ''' shape when its first type-34 attribute component is labelled "PRODrillHole" and its
    ''' variable(1,0) equals lID. Holes labelled only "HWDrillHole" are not collected here.
    ''' </summary>
    Private Sub getCollectionOfHolesUsingID(ByVal pChildShapes As Object, ByVal lID As Long, ByVal objHoleCollection As Collection)
        Dim oItem
        Dim i As Integer
        Dim childAttributes As Object
        If (Not (pChildShapes) Is Nothing) Then
            For i = 1 To pChildShapes.Count
                oItem = pChildShapes.Item(CInt(i))
                'Recursive cycle on Subassembly 
                If oItem.InstanceShape.Type = 1 Then
                    Call getCollectionOfHolesUsingID(oItem.ChildShapes, lID, objHoleCollection)
                Else
                    'Search Profile and/or Compound Features
                    oItem = pChildShapes.Item(CInt(i))
                    If oItem.InstanceShape.Type = 3 Then
                        Call getCollectionOfHolesUsingID(oItem.ChildShapes, lID, objHoleCollection)
                    Else
                        'Search Other Part/Features 
                        oItem = pChildShapes.Item(CInt(i))
                        If oItem.InstanceShape.Type > 0 Then
                            ' Verify if the CHILD SHAPES Exist 
                            If oItem.InstanceShape.Components(CType(34, EyeShapeComponentTypes)).Count > 0 Then
                                oItem = pChildShapes.Item(CInt(i))
                                childAttributes = oItem.InstanceShape.Components(CType(34, EyeShapeComponentTypes)).Item(1)
                                ' Verify if the Attibute is HWDRILL
                                If (childAttributes.Variable(CType(2, EyeVariableComponentVariables), 1).Value = "PRODrillHole") Then
                                    If childAttributes.Variable(CType(1, EyeVariableComponentVariables), 0).Value = lID Then objHoleCollection.Add(pChildShapes.Item(CInt(i)).InstanceShape)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' No licence check is made here. Without a dialog, m_cProgressBar is Nothing and
    ''' ApplyHolesToElement skips all progress updates. Nothing entries in the array are skipped.
    ''' The container's drills are suppressed at the end.
    ''' </summary>
    Public Sub ApplyDrillHoles(ByVal objTShapeDrilling As Object, ByVal objTShapesToDrill() As Object)
        ' m_objPage must be set here, because ApplyHolesToElement calls
        ' m_objPage.CheckInterference.
        m_objPage = objTShapeDrilling.instanceshape.page
        ' Each target is drilled only by objTShapeDrilling's own direct drill children.
        For i As Integer = 0 To objTShapesToDrill.Length - 1
            Dim objItem As Object = objTShapesToDrill(i)
            If Not objItem Is Nothing Then
                ApplyHolesToElement(objItem, objTShapeDrilling)
            End If
        Next
        ' Suppresses the non-"#" drill children of the drilling part. The returned list is not
        ' used.
        getArrayOfDrillingTShapes(objTShapeDrilling.childshapes)

    End Sub
#End Region

#Region "InterovateMVx Events Hooking"


    ''' <summary>
    ''' Licence-gated entry for a drill run. It uses the same application lookup and licence rules
    ''' as OnDragDropRemoveDrillHoles.
    ''' </summary>
    Public Sub OnDragDropStartDrillElaboration(ByVal pDragDropHook As Object)

        'Verify Licence
        Dim cLic As New IPROMain.IPROLic
        Dim lRetCode As Long = 0
        Dim nDaysLeft As Long = 0
        Dim bLicense As Boolean = False
        Dim cApp As Object = pDragDropHook.application

        Try
            m_cIZBaseApp = cApp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If m_cIZBaseApp Is Nothing Then m_cIZBaseApp = cApp.ZInovateApp
        Catch ex As Exception
        End Try
        If cLic.IsIronCADAddinVersion Then
            cLic.SilentMode = False
            Select Case cLic.VerifyIronCADAddInLicense(m_cIZBaseApp)
                Case IPROMain.IPROLic.LicenseAddinType.IPROFLOOR, IPROMain.IPROLic.LicenseAddinType.IPRODRAFTINGLITE
                    bLicense = True
            End Select
        Else
            cLic.SilentMode = False
            lRetCode = cLic.verifyLicense(Utils.GetAppFolder & "\IronPROXT.lic", "", nDaysLeft)
            If lRetCode - nDaysLeft <> 15061985 Then
                bLicense = False
            Else
                bLicense = True
            End If
        End If
        cLic = Nothing
        If Not bLicense Then Exit Sub
        StartDrillElaboration(pDragDropHook)
    End Sub

    ''' <summary>The drill run that follows a passed licence check.</summary>
    Friend Sub StartDrillElaboration(ByVal pDragDropHook As Object)
        Dim cApp As Object
        Dim ZSceneWin As Win32HWNDWrapper
        Dim lHWND As Integer
        ' Clears any earlier stop request and marks the run as working before the dialog exists.
        m_bInterruptRequest = False
        m_bPRODrillIsWorking = True
        ' The dialog gets a reference back to this object, and its controls are cached so the
        ' helpers can report progress.
        m_dlgDrillStatus = New dlgDrillStatus()
        m_dlgDrillStatus.IPRODrill = Me
        m_cProgressBar = m_dlgDrillStatus.ProgressBar
        m_cLblDrillCount = m_dlgDrillStatus.lblDrillingElms
        m_cLblHolesCount = m_dlgDrillStatus.lblHoles
        m_clblStatus = m_dlgDrillStatus.tsLblStatus
        m_cLblAcisWarning = m_dlgDrillStatus.lblAcisPart
        m_cErrProvider = m_dlgDrillStatus.ErrorProvider

        'Get IZPage 
        m_objPage = pDragDropHook.page
        'Define the IWin32wrapper for the creation of the startElaboration mask.

        cApp = pDragDropHook.application
        ' The host window handle is wrapped so the status dialog can be shown modeless with the
        ' host as its owner.
        lHWND = cApp.hwnd
        ZSceneWin = New Win32HWNDWrapper(lHWND)

        'Start the object drill elaboration
        If m_cIZBaseApp IsNot Nothing Then

            If m_objPage.SelectedItems(32).Count > 0 Then
                m_dlgDrillStatus.Show(ZSceneWin)
                ' Each selected type 1 item is drilled in turn. The interrupt flag is checked
                ' before each one.
                For i = 1 To m_objPage.SelectedItems(32).count
                    If m_bInterruptRequest Then Exit For
                    Dim objTItem = m_objPage.SelectedItems(32).item(i)
                    If objTItem.instanceshape.type = 1 Then
                        objTItem = m_objPage.SelectedItems(32).item(i)
                        Call elaborateDrill(objTItem)
                        If m_bInterruptRequest Then m_dlgDrillStatus.Close()
                    Else
                        ' A selected item that is not type 1 stops the whole loop and shows a
                        ' message. Items drilled before it keep their holes.
                        m_bInterruptRequest = True
                        m_bPRODrillIsWorking = False
                        m_dlgDrillStatus.Close()
                        MessageBox.Show(My.Resources.SN_BADSELECTION, "IPRODrill", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit For
                    End If
                Next
            Else
                ' With nothing selected, the page's root shape is drilled. If no drilling elements
                ' were counted, the user sees the not-found message.
                If m_objPage.shape.ChildShapes.Count > 0 Then
                    m_dlgDrillStatus.Show(ZSceneWin)
                    Call elaborateDrill(m_objPage.shape)
                    If m_bInterruptRequest Then
                        m_dlgDrillStatus.Close()
                    ElseIf m_dlgDrillStatus.NumberOfDrillingElements = 0 Then
                        m_dlgDrillStatus.Close()
                        MessageBox.Show(My.Resources.SN_DRILLNOTFOUND, "IPRODrill", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                End If
            End If


        End If
        ' Close may already have run on one of the paths above, so the Close/Dispose pair sits in
        ' a Try.
        Try
            m_dlgDrillStatus.Close()
            m_dlgDrillStatus.Dispose()
            m_dlgDrillStatus = Nothing
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' For each drilling part in the collection, getArrayOfDrillingTShapes with its default
    ''' bSuppress=True suppresses that part's direct drill children whose names do not start with
    ''' "#". The returned lists are discarded.
    ''' </summary>
    Private Sub suppressAllHWDrills(ByVal cCollTShapeDrill As Collection)
        For i As Integer = 1 To cCollTShapeDrill.Count
            Dim objTShapeDrill As Object = cCollTShapeDrill.Item(i)
            Dim arrDrills As ArrayList = getArrayOfDrillingTShapes(objTShapeDrill.childshapes)
            arrDrills.Clear()
        Next
    End Sub
    ''' <summary>
    ''' Deletes old holes under objTShape, then gathers the drilling parts from the whole page. It
    ''' tests each direct child of objTShape against each drilling part and inserts holes into every
    ''' element they interfere with. Finally it restores suppressed features and suppresses the
    ''' drills again.
    ''' </summary>
    Private Sub elaborateDrill(ByVal objTShape As Object)
        Dim pChildShapes As Object

        m_lCntHoles = 0
        pChildShapes = objTShape.ChildShapes
        ' DoEvents lets the dialog handle a Cancel click before the next step starts.
        System.Windows.Forms.Application.DoEvents()
        deleteDrillHoles(pChildShapes)
        If m_bInterruptRequest Then Exit Sub
        Dim cCollDrill As New Collection
        ' Collecting the drilling parts also unsuppresses their drills and suppresses the features
        ' that verifyChildrenFeatures selects. The cleanup calls below undo both changes.
        getCollOfTShapesDrill(m_objPage.shape.ChildShapes, cCollDrill)

        ' Updates the page so the deletions and suppression changes are in place before the
        ' interference checks.
        m_objPage.update()

        If cCollDrill.Count > 0 Then
            m_cLblDrillCount.Text = cCollDrill.Count
            m_cLblDrillCount.Refresh()
            m_clblStatus.Text = My.Resources.SN_APPLYHOLES
            m_clblStatus.Owner.Refresh()
            m_cProgressBar.Value = 0
            ' The maximum starts at twice the drill count: 3 drilling parts give 6.
            ' ApplyHolesToElement then adds to the value or the maximum as it works.
            m_cProgressBar.Maximum = cCollDrill.Count * 2
            m_cProgressBar.Refresh()
            For i As Integer = 1 To pChildShapes.count
                Dim objTPartToDrill As Object = pChildShapes.Item(CInt(i))
                Dim cIZPartToDrill As interop.ICApiIronCAD.IZElement = XFormTShapeToIZElement(objTPartToDrill)

                System.Windows.Forms.Application.DoEvents()
                ' On cancel, the features are restored and the drills suppressed before returning.
                ' The caller closes the dialog.
                If m_bInterruptRequest Then
                    UnsuppressInvalidElements(m_objPage.shape.ChildShapes)
                    suppressAllHWDrills(cCollDrill)
                    Exit Sub
                End If
                For j As Integer = 1 To cCollDrill.Count
                    System.Windows.Forms.Application.DoEvents()
                    If m_bInterruptRequest Then
                        UnsuppressInvalidElements(m_objPage.shape.ChildShapes)
                        suppressAllHWDrills(cCollDrill)
                        Exit Sub
                    End If
                    Dim objTDrill As Object = cCollDrill.Item(j)
                    Dim cIZDrillSh As interop.ICApiIronCAD.IZPart = XFormTShapeToIZElement(objTDrill)
                    Dim bInterference As Boolean = False
                    Dim cIZArray As interop.ICApiIronCAD.IZArray = Nothing
                    Dim nCntArray As Integer = 0
                    Dim cIZDrillEl As interop.ICApiIronCAD.IZElement = cIZDrillSh
                    ' Profile (sketch) parts cannot be drilled, so they are skipped for every
                    ' drilling part.
                    If cIZPartToDrill.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_PROFILE_PART Then
                        'Can not stamp a sketch !
                        Continue For
                    End If
                    Try
                        ' Asks the drilling part for the elements it interferes with. If that
                        ' throws, the check is retried from the other element, and the pair is
                        ' skipped if the retry also fails.
                        cIZDrillSh.CheckInterference(cIZPartToDrill, bInterference, cIZArray)
                    Catch ex As Exception
                        Try
                            cIZDrillSh = cIZPartToDrill
                            cIZDrillSh.CheckInterference(cIZDrillEl, bInterference, cIZArray)
                        Catch
                            Continue For
                        End Try
                    End Try


                    If Not cIZArray Is Nothing Then
                        cIZArray.Count(nCntArray)
                        ' Each interfering element that is not an assembly is mapped back to its
                        ' tree shape by tsid and drilled by this drilling part.
                        For k As Integer = 0 To nCntArray - 1
                            Dim cIZElem As interop.ICApiIronCAD.IZElement = Nothing
                            cIZArray.Get(k, cIZElem)
                            Dim bIZAsm As Boolean = False
                            If cIZElem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then bIZAsm = True
                            If Not bIZAsm Then
                                Dim objPart As Object = XformIZElementToTShape(m_objPage, cIZElem)
                                Call ApplyHolesToElement(objPart, objTDrill)
                            End If
                        Next
                        cIZArray = Nothing
                        '-------------------------------------------------------------------------------
                    End If
                Next
            Next
        Else
        End If
        ' Cleanup errors are swallowed, so a failure here cannot stop the caller from closing the
        ' dialog.
        Try

            '========================================================================
            ' I MUST FIND THE DRILLING TSHAPES to deactivate (suppress)
            '========================================================================
            UnsuppressInvalidElements(m_objPage.shape.ChildShapes)
            suppressAllHWDrills(cCollDrill)
            cCollDrill.Clear()
            cCollDrill = Nothing
            m_clblStatus.Text = ""
            m_cProgressBar.Value = m_cProgressBar.Maximum
            m_clblStatus.Owner.Refresh()
            ' Relabels the dialog's Cancel button with the SN_CLOSE text, because the run has
            ' finished.
            m_dlgDrillStatus.btnCancel.Text = My.Resources.SN_CLOSE
            m_bPRODrillIsWorking = False
            m_objPage.Update()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Forces the parameters of the shape's instance to recompute.
    ''' </summary>
    Private Sub UpdateParameters(ByVal objTShape As Object)
        Dim objTreeShape As Object = objTShape.instanceshape
        Try
            If objTreeShape.type = CType(3, EyeShapeTypes) Then
                Dim objBomTCS As Object = objTreeShape.Components(CType(23, EyeShapeComponentTypes))
                If objBomTCS.count > 0 Then
                    Dim objBomTC As Object
                    Dim objBomTCSG As Object = objBomTCS.Item(1).Shapes
                    Dim cnt As Integer = objBomTCSG.count
                    Dim i As Integer
                    For i = 1 To cnt
                        objBomTC = objBomTCSG.Item(i)
                    Next i
                End If
            End If
        Catch ex As Exception

        End Try
        Dim arrayParams As ArrayList
        arrayParams = New ArrayList
        Try
            ' GetParamsInShape is called with True and fills arrayParams with the parameter
            ' holders of the instance shape.
            ParamUtils.GetParamsInShape(objTreeShape, arrayParams, True)
            For k As Integer = 0 To arrayParams.Count - 1
                Dim objItem As Object = arrayParams(k)
                For j As Integer = 1 To objItem.NumberOfParameters
                    Try
                        Dim nParameterId As Long = objItem.GetParameterAt(j)
                        Dim sParameterName As String = objItem.ParameterName(nParameterId)
                        ' Only parameters without an expression and with a positive value are
                        ' nudged: 10 is set to 11 and then back to 10. Zero and negative values
                        ' are left alone, and any failure on a parameter is skipped.
                        If objItem.ParameterExpression(nParameterId) = "" Then
                            Dim dValue As Double = objItem.ParameterValue(nParameterId)
                            If dValue > 0 Then
                                objItem.ParameterValue(nParameterId) = dValue + 1.0
                                objItem.ParameterValue(nParameterId) = dValue
                            End If
                        End If
                    Catch ex As Exception

                    End Try
                Next
            Next
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Inserts into objTPartToDrill a positioned copy of each qualifying drill child of
    ''' objTDrillingPart. Before inserting, it checks the naming rules, the drill type, whether the
    ''' hole was already applied, and interference.
    ''' </summary>
    Private Sub ApplyHolesToElement(ByVal objTPartToDrill As Object, ByVal objTDrillingPart As Object)
        ' The drills stay as they are: the next part's interference check must still see them.
        Dim arrayDrillElementTShapes As ArrayList = getArrayOfDrillingTShapes(objTDrillingPart.childshapes, False)

        ' Progress is only touched when a dialog exists. With fewer than 2 drills the value grows
        ' by 1. With more than 2 the maximum grows by the excess, so 5 drills add 3. Exactly 2
        ' changes nothing.
        Dim bNoActionWithPB As Boolean = True
        If Not m_cProgressBar Is Nothing Then bNoActionWithPB = False
        If Not bNoActionWithPB Then
            If arrayDrillElementTShapes.Count < 2 Then
                If m_cProgressBar.Value < m_cProgressBar.Maximum Then m_cProgressBar.Value += 1
            ElseIf arrayDrillElementTShapes.Count > 2 Then
                m_cProgressBar.Maximum += (arrayDrillElementTShapes.Count - 2)
            End If
            m_cProgressBar.Refresh()
        End If
        Dim bSuppressPart As Boolean = False
        ' A part whose name, or any ancestor's name, starts or ends with "_" accepts only drills
        ' whose name contains "+".
        If (objTPartToDrill.instanceshape.Name.StartsWith("_") Or objTPartToDrill.instanceshape.Name.EndsWith("_")) Then
            bSuppressPart = True
        Else
            Dim objParent As Object = objTPartToDrill.parent
            Try
                ' Ancestors are walked only when the direct parent has a positive tsid. The walk
                ' stops when GetParent throws or returns Nothing.
                If objParent.tsid > 0 Then
                    Do
                        If objParent.instanceshape.Name.StartsWith("_") Or objParent.instanceshape.Name.EndsWith("_") Then
                            bSuppressPart = True
                            Exit Do
                        End If
                        Try
                            objParent = objParent.GetParent
                        Catch ex As Exception
                            'GET PARENT in case of TShape(Group)
                            Exit Do
                        End Try
                    Loop Until (objParent Is Nothing)
                End If
            Catch ex As Exception

            End Try
        End If
        For i As Integer = 0 To arrayDrillElementTShapes.Count - 1
            System.Windows.Forms.Application.DoEvents()
            If m_bInterruptRequest Then Exit Sub
            Dim objDrillShape As Object = arrayDrillElementTShapes(i)
            If bSuppressPart Then
                If Not objDrillShape.instanceshape.name.ToString.Contains("+") Then
                    Continue For
                End If
            End If
            ' getDrillType gives 1 or 2 for names such as "#1…" or "#2…". Type 1 drills only parts
            ' in the drill's own assembly chain, type 2 only parts outside it, and any other value
            ' drills everywhere.
            Dim nDrillType As Integer = getDrillType(objDrillShape)
            If nDrillType <> 0 Then
                Dim nParentID As Integer = 0
                Try
                    ' nParentID stays 0 when the part has no parent.
                    nParentID = objTPartToDrill.parent.tsid
                Catch ex As Exception

                End Try
                If IsShapeInTheSameAssembly(objDrillShape, nParentID) Then
                    If nDrillType = 2 Then
                        Continue For
                    End If
                Else
                    If nDrillType = 1 Then
                        Continue For
                    End If
                End If
            End If
            Debug.Print("Foratura di " & objTPartToDrill.instanceshape.name & " con " & objDrillShape.instanceshape.name)
            ' A drill is not applied to its own parent part.
            If objDrillShape.parent.tsid <> objTPartToDrill.tsid Then
                Dim bDrillAlreadyApplied As Boolean = False
                '
                ' CHECK IF THE DRILL has been already applied to the shape !!!
                '
                Dim objTitem As Object = objDrillShape.parent
                ' Skips the drill when the target's instance shape already appears in the links of
                ' the drill's parent instance. This keeps repeated passes from inserting the same
                ' hole twice.
                Dim objLinks As Object = objTitem.instanceshape.Links
                If Not objLinks Is Nothing Then
                    For k As Integer = 1 To objLinks.Count
                        Dim objItem As Object = objLinks.Item(k)
                        If objItem Is objTPartToDrill.instanceshape Then
                            bDrillAlreadyApplied = True
                            Exit For
                        End If
                    Next
                End If
                If bDrillAlreadyApplied Then Continue For
                ' Only parts that really interfere with this drill shape on the page are drilled.
                If m_objPage.CheckInterference(objTPartToDrill, objDrillShape) Then

                    ' The part must have a type-23 component. Its first item receives the inserted
                    ' copy.
                    If objTPartToDrill.InstanceShape.Components(CType(23, EyeShapeComponentTypes)).Count > 0 Then
                        Dim childAttributes As Object
                        Dim holes As Object
                        childAttributes = objTPartToDrill.InstanceShape.Components(CType(23, EyeShapeComponentTypes)).Item(1)
                        holes = New ICAOCommon.ICPosition
                        ' The copy's placement is computed in the part's frame before insertion.
                        ' See setDrillPosition.
                        Call setDrillPosition(objTPartToDrill, objDrillShape, holes)
                        Dim objDrillPartShapeO As Object = Nothing

                        Dim objPart As Object = objDrillShape.InstanceShape
                        Dim nCount As Integer
                        nCount = objTPartToDrill.InstanceShape.Components(CType(23, EyeShapeComponentTypes)).Count

                        'I insert a copy of the drill object inside the inserted part
                        objDrillPartShapeO = childAttributes.InsertShape(objPart)
                        ' The hole counter and progress value advance only when a dialog is
                        ' present, and the value never goes past Maximum.
                        If Not bNoActionWithPB Then
                            m_lCntHoles += 1
                            m_cLblHolesCount.Text = m_lCntHoles
                            m_cLblHolesCount.Refresh()
                            If m_cProgressBar.Value < m_cProgressBar.Maximum Then
                                m_cProgressBar.Value += 1
                                m_cProgressBar.Refresh()
                            End If
                        End If

                        ' Renames the copy to "Hole" and clears its position expressions, so the
                        ' explicit position values written below take effect.
                        objDrillPartShapeO.Name = "Hole"
                        Utils.ClearShapeExpressionPosition(objDrillPartShapeO)
                        Dim objTreeDrillShape As Object = Nothing
                        '
                        'Now I must check the type of the objDrillPartShapeO
                        '
                        If objDrillPartShapeO.Type = CType(5, EyeShapeTypes) Or objDrillPartShapeO.Type = CType(6, EyeShapeTypes) Or objDrillPartShapeO.Type = CType(4, EyeShapeTypes) Then
                            objTreeDrillShape = objDrillPartShapeO.Components(CType(14, EyeShapeComponentTypes)).Item(1)
                        ElseIf objDrillPartShapeO.Type = CType(7, EyeShapeTypes) Then
                            objTreeDrillShape = objDrillPartShapeO.Components(CType(30, EyeShapeComponentTypes)).Item(1)
                        ElseIf objDrillPartShapeO.Type = CType(3, EyeShapeTypes) Then
                            objTreeDrillShape = objDrillPartShapeO.Components(CType(12, EyeShapeComponentTypes)).Item(1)
                        ElseIf objDrillPartShapeO.Type = CType(8, EyeShapeTypes) Then
                            objTreeDrillShape = objDrillPartShapeO.Components(CType(11, EyeShapeComponentTypes)).Item(1)
                        End If
                        objTreeDrillShape.Variable(CType(1, EyeSolidComponentVariables)) = CType(1, EyeShapeOperationTypes)
                        ' Records the source drill's system path and the drilling part's tsid on
                        ' the copy via Utils.SetIDData.
                        Dim sShapeID As String = Utils.GetShapeSystemPath(objDrillShape.InstanceShape)
                        Call Utils.SetIDData(objDrillPartShapeO, sShapeID, objTDrillingPart.tsid)
                        ' The source drill can be suppressed (by an earlier run), so the inserted copy can
                        ' arrive suppressed and must be switched back on.
                        If objDrillPartShapeO.Suppressed = True Then objDrillPartShapeO.Suppressed = False
                        '--------------------------------------------------------------------
                        '
                        '  Set positions for InsertedShape 
                        '
                        '--------------------------------------------------------------------
                        Dim oPositions As Object
                        ' Writes the rotation axis, angle and position computed by
                        ' setDrillPosition into the copy's position component (variables 4–7, then
                        ' 1–3).
                        oPositions = objDrillPartShapeO.Components(CType(4, EyeShapeComponentTypes)).Item(1)
                        oPositions.Variable(CType(4, EyePositionAndAnchorComponentVariables)).Value = holes.RotX
                        oPositions.Variable(CType(5, EyePositionAndAnchorComponentVariables)).Value = holes.RotY
                        oPositions.Variable(CType(6, EyePositionAndAnchorComponentVariables)).Value = holes.RotZ
                        oPositions.Variable(CType(7, EyePositionAndAnchorComponentVariables)).Value = holes.RotAngle
                        oPositions.Variable(CType(1, EyePositionAndAnchorComponentVariables)).Value = holes.PosX
                        oPositions.Variable(CType(2, EyePositionAndAnchorComponentVariables)).Value = holes.PosY
                        oPositions.Variable(CType(3, EyePositionAndAnchorComponentVariables)).Value = holes.PosZ
                        'Verify if exists mirroring
                        Dim nMirrorState As Integer
                        ' When the part, through itself or its ancestors, is mirrored, the copy's
                        ' transform is mirrored the same way. The rotation and translation are
                        ' then read back and overwrite the values written above.
                        nMirrorState = isTShapeMirrored(objTPartToDrill)
                        If nMirrorState <> 0 Then
                            Dim objICShape As New ICAOCommon.ICShape
                            objICShape.Shape = objDrillPartShapeO
                            Dim objICMtrx As ICAOCommon.ICMatrix4d
                            objICMtrx = objICShape.PositionTransform

                            Dim nXOffset As Double
                            Dim nYOffset As Double
                            Dim nZOffset As Double
                            Dim nAxisX As Double
                            Dim nAxisY As Double
                            Dim nAxisZ As Double
                            Dim nAngleR As Double
                            Call Utils.mirrorTheMatrix(objICMtrx, nMirrorState)
                            'gives the info about the matrix mov and rot
                            Call objICMtrx.GetTranslation(nXOffset, nYOffset, nZOffset)
                            Call objICMtrx.GetAxisAndAngle(nAxisX, nAxisY, nAxisZ, nAngleR)

                            oPositions.Variable(CType(4, EyePositionAndAnchorComponentVariables)).Value = nAxisX
                            oPositions.Variable(CType(5, EyePositionAndAnchorComponentVariables)).Value = nAxisY
                            oPositions.Variable(CType(6, EyePositionAndAnchorComponentVariables)).Value = nAxisZ
                            oPositions.Variable(CType(7, EyePositionAndAnchorComponentVariables)).Value = nAngleR

                            oPositions.Variable(CType(1, EyePositionAndAnchorComponentVariables)).Value = nXOffset
                            oPositions.Variable(CType(2, EyePositionAndAnchorComponentVariables)).Value = nYOffset
                            oPositions.Variable(CType(3, EyePositionAndAnchorComponentVariables)).Value = nZOffset
                            'Set Mirroring
                            If isTShapeMirrored(objDrillShape) = 0 Then
                                oPositions.Variable(CType(9, EyePositionAndAnchorComponentVariables)).Value = nMirrorState
                            End If
                        Else
                            ' When the part is not mirrored but the drill is, the drill's mirror
                            ' state goes onto the copy unchanged.
                            nMirrorState = isTShapeMirrored(objDrillShape)
                            If nMirrorState <> 0 Then
                                oPositions.Variable(CType(9, EyePositionAndAnchorComponentVariables)).Value = nMirrorState
                            End If
                        End If
                    End If
                End If
            End If
        Next
        arrayDrillElementTShapes.Clear()
        arrayDrillElementTShapes = Nothing

    End Sub
    ''' <summary>
    ''' Combines with XOR the mirror states of the shape and each ancestor that has a nonzero tsid.
    ''' For example, states 1 and 1 give 0, so two mirrors cancel, while 1 and 0 give 1.
    ''' </summary>
    Private Function isTShapeMirrored(ByVal objTreeShape) As Long
        Dim objTS As Object

        Dim nStandardMirrorState As Integer = 0
        Dim lRetVal As Long
        ' Add first exists mirroring
        lRetVal = isShapeMirrored(objTreeShape.InstanceShape)
        nStandardMirrorState = nStandardMirrorState Xor lRetVal
        ' Check anche the parents for the mirroring value.
        objTS = objTreeShape

        Dim tsID As Long
        ' Under On Error Resume Next, a failing Parent or tsid lookup leaves tsID at 0, which ends
        ' the loop through Exit Do.
        On Error Resume Next
        Do
            tsID = 0
            objTS = objTS.Parent
            tsID = objTS.tsid
            If tsID <> 0 Then

                If Err.Number = 0 Then
                    lRetVal = isShapeMirrored(objTS.InstanceShape)
                    nStandardMirrorState = nStandardMirrorState Xor lRetVal
                End If
            Else
                Exit Do
            End If
        Loop Until tsID = 0 And Err.Number <> 0
        On Error GoTo 0
        isTShapeMirrored = nStandardMirrorState

    End Function
    ''' <summary>
    ''' Returns variable 9 of the first position component. If any access fails, the Long function
    ''' returns its default of 0, meaning not mirrored.
    ''' </summary>
    Private Function isShapeMirrored(ByVal ctShape) As Long

        Try
            Dim oPositions As Object = ctShape.Components(CType(4, EyeShapeComponentTypes)).Item(1)
            isShapeMirrored = oPositions.Variable(CType(9, EyePositionAndAnchorComponentVariables)).Value
        Catch ex As Exception

        End Try


    End Function
    ''' <summary>
    ''' Recurses through type 1 sub-assemblies and restores the features that verifyChildrenFeatures
    ''' suppressed in each type 3 part. It does not descend into a type 3 part's children.
    ''' </summary>
    Private Sub UnsuppressInvalidElements(ByVal pChildShapes As Object)
        Dim i As Integer
        Dim oItem As Object
        If (Not (pChildShapes) Is Nothing) Then
            For i = 1 To pChildShapes.count
                oItem = pChildShapes.Item(CInt(i))
                'Recursive cycle on Subassembly 
                If oItem.InstanceShape.Type = 1 Then
                    Call UnsuppressInvalidElements(oItem.ChildShapes)
                Else
                    'Search Profile Part
                    oItem = pChildShapes.Item(CInt(i))
                    If oItem.InstanceShape.Type = 3 Then
                        'Search Compound feature 
                        oItem = pChildShapes.Item(CInt(i))
                        UnsuppressChildrenFeatures(oItem)
                    End If

                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' Suppresses the children of a part that could hide drills from the interference test: type 10
    ''' children, and features that are unknown or compound along with their own children. Each
    ''' suppressed child gets the "_SuppressedByIPRODrill_" marker so that
    ''' UnsuppressChildrenFeatures can undo exactly these.
    ''' </summary>
    Private Sub verifyChildrenFeatures(ByVal objTPartToDrill As Object)
        Dim bAtLeastOnceSuppressed As Boolean = False
        Try
            ' Walks the children from last to first. Any error abandons the rest of the walk.
            For i As Integer = objTPartToDrill.childshapes.count To 1 Step -1
                Dim objItem As Object = objTPartToDrill.childshapes.item(i)
                Dim cIZElem As interop.ICApiIronCAD.IZElement = XFormTShapeToIZElement(objItem)
                If objItem.instanceshape.type = CType(10, EyeShapeTypes) Then
                    ' Features that are already suppressed get no marker, so they stay suppressed
                    ' after cleanup.
                    If objItem.instanceshape.suppressed = False Then
                        objItem.instanceshape.name = objItem.instanceshape.name & "_SuppressedByIPRODrill_"
                        objItem.instanceshape.suppressed = True
                        bAtLeastOnceSuppressed = True
                    End If
                Else
                    If Not cIZElem Is Nothing Then
                        If cIZElem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_UNKNOWN Or cIZElem.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_FEATURE_COMPOUND Then
                            If objItem.instanceshape.suppressed = False Then
                                objItem.instanceshape.name = objItem.instanceshape.name & "_SuppressedByIPRODrill_"
                                Dim lChildren As Integer = objItem.childshapes.count
                                For j As Integer = lChildren To 1 Step -1
                                    Try
                                        Dim objTreeShape As Object = objItem.childshapes.item(j)
                                        objTreeShape.instanceshape.suppressed = True
                                    Catch ex As Exception

                                    End Try
                                Next
                                objItem.instanceshape.suppressed = True
                                bAtLeastOnceSuppressed = True
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception

        End Try
        ' The display is refreshed only when something was suppressed.
        If bAtLeastOnceSuppressed Then m_objPage.updatedisplay()
    End Sub
    ''' <summary>
    ''' Reverses verifyChildrenFeatures for direct children whose name ends with the marker. For
    ''' example, "Cut1_SuppressedByIPRODrill_" becomes "Cut1", its children are unsuppressed, and
    ''' then the feature itself is unsuppressed.
    ''' </summary>
    Private Sub UnsuppressChildrenFeatures(ByVal objTPartToDrill As Object)
        Dim bAtLeastOnceSuppressed As Boolean = False
        Try
            For i As Integer = 1 To objTPartToDrill.childshapes.count
                Dim objItem As Object = objTPartToDrill.childshapes.item(i)
                Dim strName As String = objItem.instanceshape.name
                If strName.EndsWith("_SuppressedByIPRODrill_") Then
                    ' Replace removes every occurrence of the marker, not only the trailing one.
                    strName = strName.Replace("_SuppressedByIPRODrill_", "")
                    objItem.instanceshape.name = strName
                    Try
                        For j As Integer = 1 To objItem.childshapes.count
                            Try
                                Dim objDrillShape As Object = objItem.childshapes.item(j)
                                objDrillShape.instanceshape.suppressed = False
                            Catch ex As Exception

                            End Try
                        Next
                    Catch ex As Exception

                    End Try
                    objItem.instanceshape.suppressed = False
                    bAtLeastOnceSuppressed = True
                End If
            Next
        Catch ex As Exception

        End Try
        If bAtLeastOnceSuppressed Then m_objPage.updatedisplay()
    End Sub
    ''' <summary>
    ''' Returns every drill child, whether or not its name starts with "#". As a side effect (unless
    ''' bSuppress is False), it suppresses the drills without that prefix and leaves "#" drills in
    ''' their current state.
    ''' </summary>
    Private Function getArrayOfDrillingTShapes(ByVal pChildShapes As Object, Optional ByVal bSuppress As Boolean = True) As ArrayList
        Dim childAttributes As Object
        Dim i As Integer
        Dim cArrayOfDrilling As New ArrayList

        If (Not (pChildShapes) Is Nothing) Then

            ' Looks only at direct children, with no recursion. Children whose instance type is 0
            ' or negative are ignored.
            For i = 1 To pChildShapes.Count()

                'Verify if the CHILD SHAPES Exist

                If (pChildShapes.Item(CInt(i)).InstanceShape.Type > 0) Then


                    childAttributes = pChildShapes.Item(CInt(i))

                    If isShapeADrill(childAttributes) Then


                        'Check if suppressed
                        If childAttributes.instanceshape.name.ToString.StartsWith("#") Then

                            'I want to consider elements already suppressed. Principal reason to use of the hash at the begin of the name.

                        ElseIf bSuppress Then
                            pChildShapes.Item(CInt(i)).instanceshape.suppressed = True
                        End If

                        cArrayOfDrilling.Add(pChildShapes.Item(CInt(i)))

                    End If
                End If

            Next
        End If

        Return cArrayOfDrilling
    End Function
    ''' <summary>
    ''' Collects every hole below pChildShapes, then deletes them from last to first. A failed
    ''' delete is swallowed.
    ''' </summary>
    Private Sub deleteDrillHoles(ByVal pChildShapes As Object)

        Dim cDST As New ICAOCommon.SceneUtils
        Dim k As Integer
        Dim cArrayHoles As New ArrayList

        'Search Holes in childrens of selected element
        getDrillHoles(pChildShapes, cArrayHoles)
        'Delete Holes 
        If cArrayHoles.Count > 0 Then

            Try
                For k = cArrayHoles.Count - 1 To 0 Step -1
                    Try
                        cDST.DeleteShape(cArrayHoles.Item(k))
                    Catch
                    End Try

                Next
            Catch

            End Try
            cArrayHoles.Clear()
        End If
        cArrayHoles = Nothing
        cDST = Nothing


    End Sub


    ''' <summary>
    ''' Recurses through type 1 and type 3 shapes. Any other positive-type shape with ID data counts
    ''' as a hole: its solid component is suppressed and its instance shape collected. Under On
    ''' Error Resume Next, a failing item is skipped instead of ending the walk.
    ''' </summary>
    Private Sub getDrillHoles(ByVal pChildShapes As Object, ByVal cArrayHoles As ArrayList)
        On Error Resume Next
        If (Not (pChildShapes) Is Nothing) Then
            For l = 1 To pChildShapes.Count()
                Dim objItemSh As Object = pChildShapes.Item(CInt(l))
                'Recursive cycle on Subassembly 
                If objItemSh.InstanceShape.Type = 1 Then
                    Call getDrillHoles(objItemSh.ChildShapes, cArrayHoles)
                Else
                    'Search Shape Profile 
                    If pChildShapes.Item(CInt(l)).InstanceShape.Type = 3 Then
                        Call getDrillHoles(pChildShapes.Item(CInt(l)).ChildShapes, cArrayHoles)
                    Else
                        If (pChildShapes.Item(CInt(l)).InstanceShape.Type > 0) Then
                            Dim tmpItem As Object = pChildShapes.Item(CInt(l))
                            ' Search Hole Drill 
                            If ( _
                                isShapeAnHoleDrill(tmpItem)) Then
                                'Remove Drill from Childs of selected element
                                tmpItem.InstanceShape.Components(eyeShapeComponentTypes.eyeSolidComponent).Item(1).Suppressed = True
                                Call cArrayHoles.Add(tmpItem.InstanceShape)
                            End If
                        End If
                    End If
                End If
            Next
        End If

    End Sub
    ''' <summary>
    ''' A shape is a hole when GetIDData returns a non-empty string.
    ''' </summary>
    Private Function isShapeAnHoleDrill(ByVal objTreeShape As Object) As Boolean
        Dim bRetVal As Boolean = False
        Dim sIDData As String
        sIDData = GetIDData(objTreeShape.InstanceShape)
        If (sIDData <> "") Then bRetVal = True
        isShapeAnHoleDrill = bRetVal
    End Function

    ''' <summary>
    ''' Returns the second text variable of the first type-34 attribute component when that
    ''' component is labelled "PRODrillHole" or "HWDrillHole". Otherwise, or when there is no such
    ''' component, it returns "".
    ''' </summary>
    Public Function GetIDData(ByVal objShape As Object) As String


        Dim sRetVal As String = ""
        If objShape.Components(CType(34, EyeShapeComponentTypes)).Count > 0 Then
            Dim objChildAttributes As Object
            objChildAttributes = objShape.Components(CType(34, EyeShapeComponentTypes)).Item(1)
            ' Verify if the Attibute is HWDRILL
            If objChildAttributes.Variable(CType(2, EyeVariableComponentVariables), 1).Value = "PRODrillHole" Or objChildAttributes.Variable(CType(2, EyeVariableComponentVariables), 1).Value = "HWDrillHole" Then
                sRetVal = objChildAttributes.Variable(CType(2, EyeVariableComponentVariables), 2).Value
            End If
        End If
        GetIDData = sRetVal
    End Function

    ''' <summary>
    ''' Walks the scene and collects the parent part of each drill, keyed by the parent's tsid as a
    ''' string. A part with several drills is therefore added only once. Along the way it updates
    ''' the dialog, so it needs the controls cached by StartDrillElaboration.
    ''' </summary>
    Private Sub getCollOfTShapesDrill(ByVal pChildShapes As Object, ByVal cTShapeColl As Collection)
        Dim i As Integer

        If (Not (pChildShapes) Is Nothing) Then
            For i = 1 To pChildShapes.Count()
                If m_bInterruptRequest Then Exit Sub
                m_clblStatus.Text = My.Resources.SN_SEARCHDRILLS
                m_clblStatus.Owner.Refresh()
                ' The progress bar only shows that work is going on: it counts up to Maximum, then
                ' wraps back to 1.
                If m_cProgressBar.Value < m_cProgressBar.Maximum Then
                    m_cProgressBar.Value += 1
                Else
                    m_cProgressBar.Value = 1
                End If
                m_cProgressBar.Refresh()
                m_cLblDrillCount.Text = cTShapeColl.Count
                m_cLblDrillCount.Refresh()

                If pChildShapes.Item(CInt(i)).InstanceShape.Type = 1 Then
                    Call getCollOfTShapesDrill(pChildShapes.Item(CInt(i)).ChildShapes, cTShapeColl)
                Else
                    'Search Shape Profile 
                    If pChildShapes.Item(CInt(i)).InstanceShape.Type = 3 Then
                        ' A type 3 part with kernel type 2 makes the dialog's warning label
                        ' visible and attaches the SN_ACISPARTFOUND message to it.
                        If pChildShapes.Item(CInt(i)).InstanceShape.kerneltype = CType(2, EyeShapeKernelTypes) Then
                            m_cLblAcisWarning.Visible = True
                            m_cErrProvider.SetError(m_cLblAcisWarning, My.Resources.SN_ACISPARTFOUND)
                        End If
                        ' Features of profile parts are suppressed before their children are
                        ' searched, so they do not block the later interference tests.
                        Call verifyChildrenFeatures(pChildShapes.Item(CInt(i)))
                        Call getCollOfTShapesDrill(pChildShapes.Item(CInt(i)).ChildShapes, cTShapeColl)
                    Else
                        'Search Part/feature 
                        If pChildShapes.Item(CInt(i)).InstanceShape.Type > 0 Then
                            If isShapeADrill(pChildShapes.Item(CInt(i))) Then
                                ' Drills are unsuppressed so the interference checks can see them.
                                ' suppressAllHWDrills suppresses them again at the end.
                                pChildShapes.Item(CInt(i)).instanceshape.suppressed = False
                                ' Parameterised drills have their parent's parameters nudged, then
                                ' the drill is updated so it reflects the current values.
                                If ParamUtils.AreThereParameters(pChildShapes.Item(CInt(i)).instanceshape) Then
                                    UpdateParameters(pChildShapes.Item(CInt(i)).parent)
                                    pChildShapes.Item(CInt(i)).instanceshape.update()
                                End If
                                If Not cTShapeColl.Contains(pChildShapes.Item(CInt(i)).parent.tsid.ToString) Then
                                    cTShapeColl.Add(pChildShapes.Item(CInt(i)).parent, pChildShapes.Item(CInt(i)).parent.tsid.ToString, , )
                                End If
                            End If
                        End If
                    End If
                End If

            Next

        End If

    End Sub
    ''' <summary>
    ''' The test ignores case and needs both a drill name prefix and a solid shape type of 4, 5, 6
    ''' or 7. For example, "Drill_8mm" becomes "DRILL_8MM" and matches, while "MyDrill" does not.
    ''' </summary>
    Private Function isShapeADrill(ByVal objTreeShape As Object) As Boolean
        Dim bRetVal As Boolean = False
        Dim strName As String

        strName = objTreeShape.InstanceShape.Name.ToString.ToUpper

        If (strName.StartsWith("HWDRILL") Or strName.StartsWith("DRILL") Or strName.StartsWith("#HWDRILL") Or strName.StartsWith("#DRILL")) Then

            If (objTreeShape.InstanceShape.Type = CType(5, EyeShapeTypes) Or _
                objTreeShape.InstanceShape.Type = CType(6, EyeShapeTypes) Or _
                objTreeShape.InstanceShape.Type = CType(7, EyeShapeTypes) Or _
                objTreeShape.InstanceShape.Type = CType(4, EyeShapeTypes)) Then
                bRetVal = True
            End If
        End If
        isShapeADrill = bRetVal
    End Function
    ''' <summary>
    ''' True when the shape's first type-34 attribute is labelled "HWComponent". The parent is
    ''' checked only when the shape has such a component with another label.
    ''' </summary>
    Private Function isShapeAnHardwareComponent(ByVal objTreeShape As Object) As Boolean
        Dim bRetVal As Boolean = False
        If objTreeShape.InstanceShape.Components(CType(34, EyeShapeComponentTypes)).Count > 0 Then
            Dim objChildAttributes As Object
            objChildAttributes = objTreeShape.InstanceShape.Components(CType(34, EyeShapeComponentTypes)).Item(1)
            If (objChildAttributes.Variable(CType(2, EyeVariableComponentVariables), 1).Value = "HWComponent") Then
                bRetVal = True
            Else
                If objTreeShape.Parent.InstanceShape.Components(CType(34, EyeShapeComponentTypes)).Count > 0 Then
                    objChildAttributes = objTreeShape.Parent.InstanceShape.Components(CType(34, EyeShapeComponentTypes)).Item(1)
                    If (objChildAttributes.Variable(CType(2, EyeVariableComponentVariables), 1).Value = "HWComponent") Then
                        bRetVal = True
                    End If
                End If
            End If

        End If
        Return bRetVal
    End Function
    ''' <summary>
    ''' Maps a host element to its tree shape by matching the element Id against tsid on the page.
    ''' Returns Nothing when there is no match.
    ''' </summary>
    Public Function XformIZElementToTShape(ByVal objPage As Object, ByVal cIZElem As interop.ICApiIronCAD.IZElement) As Object
        Dim lID As Long
        Dim objTShape As Object

        lID = cIZElem.Id()

        objTShape = findTShapeInScene(objPage.shape.ChildShapes, lID)

        Return objTShape
    End Function
    ''' <summary>
    ''' Depth-first search that only descends into type 1 sub-assemblies. Shapes nested inside other
    ''' shape types are not found. The first match ends the search at every level.
    ''' </summary>
    Private Function findTShapeInScene(ByVal pChildShapes As Object, ByVal lID As Long) As Object
        Dim i As Long
        Dim oItem = Nothing
        Dim retVal = Nothing

        If Not pChildShapes Is Nothing Then
            For i = 1 To pChildShapes.Count
                oItem = pChildShapes.Item(CInt(i))
                If oItem.TSID = lID Then ' il valore sembra il TSID !
                    'Match found
                    retVal = pChildShapes.Item(CInt(i))
                    Exit For
                Else
                    If Not retVal Is Nothing Then Exit For
                    oItem = pChildShapes.Item(CInt(i))
                    'Recursive cycle on Subassembly 
                    If oItem.InstanceShape.Type = 1 Then
                        retVal = findTShapeInScene(oItem.ChildShapes, lID)
                    End If
                End If
                If Not retVal Is Nothing Then Exit For
            Next
        End If
        findTShapeInScene = retVal


    End Function
    ''' <summary>
    ''' Maps a tree shape to its host element through the active document's GetElementById, using
    ''' the shape's tsid. Returns Nothing if m_cIZBaseApp is unset or any step fails.
    ''' </summary>
    Public Function XFormTShapeToIZElement(ByVal objTShape As Object) As interop.ICApiIronCAD.IZElement
        Dim cIZCompElem As interop.ICApiIronCAD.IZElement = Nothing
        Try

            Dim cDoc As interop.ICApiIronCAD.IZSceneDoc = m_cIZBaseApp.ActiveDoc

            Dim lId As Long = objTShape.tsid

            Dim cZUtil As interop.ICApiIronCAD.IZSceneDocUtility = cDoc
            cIZCompElem = cZUtil.GetElementById(lId)

        Catch ex As Exception

        End Try
        Return cIZCompElem
    End Function
    ''' <summary>
    ''' Computes the drill's placement in the part's frame. The offset between the drill's and the
    ''' part's global translations is rotated by the inverse of the part's global rotation, then by
    ''' the part's anchor rotation, and the anchor translation is added. For example, a part at
    ''' (100,0,0) with no rotation and an anchor at (5,0,0), and a drill at (130,20,0), give
    ''' (35,20,0).
    ''' </summary>
    Private Sub setDrillPosition(ByVal objTreePartToDrill As Object, ByVal objTreeDrillingShape As Object, ByRef objPos As ICAOCommon.ICPosition)
        Dim objPartToDrill As interop.ICApiIronCAD.IZSceneElement = objTreePartToDrill.instanceshape
        Dim objDrillingShape As interop.ICApiIronCAD.IZSceneElement = objTreeDrillingShape.instanceshape
        Dim objPartMatrix As ICAOCommon.ICMatrix4d
        Dim objDrillOpMatrix As ICAOCommon.ICMatrix4d
        Dim nAngle As Double
        Dim ICRotAxis As ICAOCommon.ICVector4d = Nothing
        Dim nInitialX As Double
        Dim nInitialY As Double
        Dim nInitialZ As Double
        Dim nAngleInit As Double
        Dim ICInitialRotAxis As ICAOCommon.ICVector4d = Nothing

        Dim nDestX As Double
        Dim nDestY As Double
        Dim nDestZ As Double

        Dim nQuatAngle As Double
        Dim ptPos As ICAOCommon.ICVector4d

        Dim nLocX As Double
        Dim nLocY As Double
        Dim nLocZ As Double

        Dim nRotX As Double
        Dim nRotY As Double
        Dim nRotZ As Double

        objPartMatrix = Utils.GetGlobalMtrxOfShape(objTreePartToDrill)
        ' The part's global rotation axis and angle are undone later by rotating through -nAngle.
        objPartMatrix.GetVectorAxisAndAngle(ICRotAxis, nAngle)
        objPartMatrix.GetTranslation(nLocX, nLocY, nLocZ)

        ' Utils.GetAnchorMtrx supplies the part's anchor rotation and translation, which are
        ' re-applied to both the rotation and the position.
        objDrillOpMatrix = Utils.GetAnchorMtrx(objTreePartToDrill.InstanceShape)
        objDrillOpMatrix.GetVectorAxisAndAngle(ICInitialRotAxis, nAngleInit)
        objDrillOpMatrix.GetTranslation(nInitialX, nInitialY, nInitialZ)

        objPartMatrix = Utils.GetGlobalMtrxOfShape1(objTreePartToDrill)
        Dim nGlobalPartX As Double
        Dim nGlobalPartY As Double
        Dim nGlobalPartZ As Double
        objPartMatrix.GetTranslation(nGlobalPartX, nGlobalPartY, nGlobalPartZ)

        objDrillOpMatrix = Utils.GetGlobalMtrxOfShape(objTreeDrillingShape)
        objDrillOpMatrix.GetTranslation(nDestX, nDestY, nDestZ)
        ' The rotation is built from the drill's global matrix, with the part's rotation removed
        ' and the anchor matrix multiplied in. The resulting axis and angle go into objPos.
        objDrillOpMatrix.SetRotationAboutArbitraryAxis(ICRotAxis, -nAngle, True)

        objDrillOpMatrix.MultiplySelfByMatrix(Utils.GetAnchorMtrx(objTreePartToDrill.InstanceShape))
        objDrillOpMatrix.GetAxisAndAngle(nRotX, nRotY, nRotZ, nQuatAngle)
        '
        'Save info about Rotation
        '
        objPos.RotX = nRotX
        objPos.RotY = nRotY
        objPos.RotZ = nRotZ
        objPos.RotAngle = (nQuatAngle)


        ptPos = New ICAOCommon.ICVector4d
        ' Starts from the world-space offset between the drill and the part, so only the relative
        ' position is rotated.
        ptPos.SetPosition(nDestX - nLocX, nDestY - nLocY, nDestZ - nLocZ)
        ptPos.RotateAboutArbitraryAxis(ICRotAxis, -nAngle)
        ptPos.RotateAboutArbitraryAxis(ICInitialRotAxis, nAngleInit)
        ptPos.GetPosition(nDestX, nDestY, nDestZ)
        '
        'Save info about Position
        '
        objPos.PosX = (nDestX + nInitialX)
        objPos.PosY = (nDestY + nInitialY)
        objPos.PosZ = (nDestZ + nInitialZ)


    End Sub
    ''' <summary>
    ''' Alternative placement: takes the drill's global matrix and multiplies in the inverse of the
    ''' transform-to-parent of the target's parent and of each assembly above it, then reads
    ''' translation and axis-angle into objPos.
    ''' </summary>
    Private Sub setDrillPositionNew(ByVal objTreePartToDrill As Object, ByVal objTreeDrillingShape As Object, ByRef objPos As ICAOCommon.ICPosition)
        Dim cIzeTarget As interop.ICApiIronCAD.IZElement = XFormTShapeToIZElement(objTreePartToDrill)
        Dim cIzeDrill As interop.ICApiIronCAD.IZElement = XFormTShapeToIZElement(objTreeDrillingShape)

        Dim cDrillMtrx As ICAOCommon.ICMatrix4d = GetGlobalMatrixOfElement(cIzeDrill)
        Dim arrComponents(0) As interop.ICApiIronCAD.IZElement

        'Get all the parents in order to calculate the compound transformation
        ' The first element of the array is the TShape that contains the code (PART2DRILL).
        Dim cIzeCurr As interop.ICApiIronCAD.IZElement = cIzeTarget.GetParent
        arrComponents(0) = cIzeCurr
        Do
            Try
                cIzeCurr = cIzeCurr.GetParent
            Catch ex As Exception
                cIzeCurr = Nothing
            End Try

            If Not cIzeCurr Is Nothing Then
                If cIzeCurr.Type = interop.ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                    Array.Resize(arrComponents, arrComponents.Length + 1)
                    arrComponents(arrComponents.Length - 1) = cIzeCurr
                End If
            End If
        Loop Until cIzeCurr Is Nothing

        'Go backward from the outermost parent to the nearest one
        For i As Integer = arrComponents.Length - 1 To 0 Step -1
            Dim cIzeCurrTemp As interop.ICApiIronCAD.IZElement = arrComponents(i)
            Dim cMtrxCurr As ICAOCommon.ICMatrix4d = GetICMtrxTransformToParent(cIzeCurrTemp)
            cMtrxCurr.Invert()
            cDrillMtrx.MultiplySelfByMatrix(cMtrxCurr)
        Next

        Dim nXTransl As Double
        Dim nYTransl As Double
        Dim nZTransl As Double

        cDrillMtrx.GetTranslation(nXTransl, nYTransl, nZTransl)
        objPos.PosX = nXTransl
        objPos.PosY = nYTransl
        objPos.PosZ = nZTransl

        Dim nX As Double
        Dim nY As Double
        Dim nZ As Double
        Dim nAngle As Double
        cDrillMtrx.GetAxisAndAngle(nX, nY, nZ, nAngle)

        objPos.RotX = nX
        objPos.RotY = nY
        objPos.RotZ = nZ
        objPos.RotAngle = nAngle


    End Sub

    ''' <summary>
    ''' Copies the element's 4×4 global transform from its 16-value Data array into an ICMatrix4d,
    ''' row by row. The last row's first three entries are multiplied by 1000, so a stored 0.25
    ''' becomes 250.
    ''' </summary>
    Private Function GetGlobalMatrixOfElement(ByVal cIZSceneElm As interop.ICApiIronCAD.IZSceneElement) As ICAOCommon.ICMatrix4d

        'Get the Translation matrix
        Dim cIZMat As interop.ICApiIronCAD.IZMathMatrix = cIZSceneElm.GetTransformToGlobal
        Dim cICMat As New ICAOCommon.ICMatrix4d
        Dim vtData

        'Get the translation
        Dim nX As Double
        Dim nY As Double
        Dim nZ As Double
        cIZMat.GetTranslation(nX, nY, nZ)


        'Mirrored
        Dim bMirrored As Boolean = cIZMat.Mirrored

        'Translation matrix
        vtData = cIZMat.Data

        'Rotation matrix
        cICMat.Value(0, 0) = vtData(0)
        cICMat.Value(0, 1) = vtData(1)
        cICMat.Value(0, 2) = vtData(2)
        cICMat.Value(0, 3) = vtData(3)
        'Translation matrix + Scale
        cICMat.Value(1, 0) = vtData(4)
        cICMat.Value(1, 1) = vtData(5)
        cICMat.Value(1, 2) = vtData(6)
        cICMat.Value(1, 3) = vtData(7)
        'Rotation matrix
        cICMat.Value(2, 0) = vtData(8)
        cICMat.Value(2, 1) = vtData(9)
        cICMat.Value(2, 2) = vtData(10)
        cICMat.Value(2, 3) = vtData(11)
        'Scale matrix
        cICMat.Value(3, 0) = vtData(12) * 1000.0
        cICMat.Value(3, 1) = vtData(13) * 1000.0
        cICMat.Value(3, 2) = vtData(14) * 1000.0
        cICMat.Value(3, 3) = vtData(15)

        Return cICMat

    End Function

    ''' <summary>
    ''' Copies the element's transform to its parent in the same layout and scaling as
    ''' GetGlobalMatrixOfElement, so the two matrices can be combined.
    ''' </summary>
    Private Function GetICMtrxTransformToParent(ByVal cIZElement As interop.ICApiIronCAD.IZElement) As ICAOCommon.ICMatrix4d
        Dim cICMat As New ICAOCommon.ICMatrix4d
        Dim Matrix(15) As Double
        Dim vtData As Object

        'Get The local Transformation matrix with respect to its parent
        Dim cIZSceneElem As interop.ICApiIronCAD.IZSceneElement = cIZElement
        Dim cIZMat As interop.ICApiIronCAD.ZMathMatrix = cIZSceneElem.GetTransformToParent

        vtData = cIZMat.Data

        'Rotation matrix
        cICMat.Value(0, 0) = vtData(0)
        cICMat.Value(0, 1) = vtData(1)
        cICMat.Value(0, 2) = vtData(2)
        cICMat.Value(0, 3) = vtData(3)

        'Translation matrix + Scale
        cICMat.Value(1, 0) = vtData(4)
        cICMat.Value(1, 1) = vtData(5)
        cICMat.Value(1, 2) = vtData(6)
        cICMat.Value(1, 3) = vtData(7)

        'Rotation matrix
        cICMat.Value(2, 0) = vtData(8)
        cICMat.Value(2, 1) = vtData(9)
        cICMat.Value(2, 2) = vtData(10)
        cICMat.Value(2, 3) = vtData(11)

        'Scale matrix
        cICMat.Value(3, 0) = vtData(12) * 1000.0
        cICMat.Value(3, 1) = vtData(13) * 1000.0
        cICMat.Value(3, 2) = vtData(14) * 1000.0
        cICMat.Value(3, 3) = vtData(15)

        Return cICMat

    End Function

    ''' <summary>
    ''' Writes the matrix to the debug output one row per line, under a heading with the given name.
    ''' </summary>
    Private Sub printMatrix(ByVal cMtrx As ICAOCommon.ICMatrix4d, Optional ByVal strName As String = "")
        Debug.Print("**** Matrix of " & strName & " ***")
        Debug.Print(cMtrx.Value(0, 0) & "   " & cMtrx.Value(0, 1) & "   " & cMtrx.Value(0, 2) & "   " & cMtrx.Value(0, 3))
        Debug.Print(cMtrx.Value(1, 0) & "   " & cMtrx.Value(1, 1) & "   " & cMtrx.Value(1, 2) & "   " & cMtrx.Value(1, 3))
        Debug.Print(cMtrx.Value(2, 0) & "   " & cMtrx.Value(2, 1) & "   " & cMtrx.Value(2, 2) & "   " & cMtrx.Value(2, 3))
        Debug.Print(cMtrx.Value(3, 0) & "   " & cMtrx.Value(3, 1) & "   " & cMtrx.Value(3, 2) & "   " & cMtrx.Value(3, 3))
        Debug.Print("")
        Debug.Print("")
    End Sub
    ''' <summary>
    ''' Returns the number after the first "#" in the drill's name, read with Val. For example,
    ''' "Drill#2" gives 2, while "#HWDRILL" gives 0 because Val stops at the first non-digit. A name
    ''' without "#" also gives 0.
    ''' </summary>
    Private Function getDrillType(ByVal objTDrillShape As Object) As Integer

        'Verify if the drill Must be executed always
        Dim nType As Integer = 0
        Dim strShapeName As String = objTDrillShape.instanceshape.name
        If strShapeName.Contains("#") Then
            Dim nValue As Integer
            Dim nPos As Integer = strShapeName.IndexOf("#")
            nValue = Val(strShapeName.Substring(nPos + 1))
            nType = nValue
        End If
        Return nType


    End Function
    ''' <summary>
    ''' True when any ancestor of the drill, starting with its direct parent, has tsid iIDParent.
    ''' Returns False if the walk ends or a lookup throws first.
    ''' </summary>
    Private Function IsShapeInTheSameAssembly(ByVal objTDrillShape As Object, ByVal iIDParent As Integer) As Boolean
        Dim bInTheSameAssembly As Boolean = False
        Try
            'Check if it is nested in the same assembly where the element is located
            Dim objParent As Object = objTDrillShape.parent
            Do
                If iIDParent = objParent.tsid Then
                    bInTheSameAssembly = True
                    Exit Do

                End If
                objParent = objParent.parent
            Loop Until objParent Is Nothing

        Catch ex As Exception

        End Try
        Return bInTheSameAssembly
    End Function

#End Region


End Class
