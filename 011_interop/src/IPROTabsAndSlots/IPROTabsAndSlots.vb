' Places evenly spaced or custom-spaced copies of a group of tab features along a straight edge of
' a part in the host CAD application, and cuts matching slots in parts linked to it. Each public
' entry point checks a licence and then fills shared fields: m_cIZElement (the part), the edge id,
' and m_cTabs, a list of feature arrays with one array per copy. InitPlacement must run on a body
' whose tab features are suppressed, and it must run before DoPlacement positions the copies.
' ConfirmPlacement then tags the first copy with attributes, which PopulateTabList later uses to
' regroup the set for edit, update or delete. SuppressFeatures and UnSuppressFeatures must be used
' as a pair, because they mark features with a name prefix.
Imports Infragistics.Win
Imports System.Runtime.InteropServices
Imports interop
Imports IronCADCOMInterop
Imports IPROTabsAndSlots.Utils
Imports System.Windows.Forms

Namespace IPROTabsAndSlots
''' <summary>
''' Exposes the class to COM under this GUID and ProgId, with no generated class interface. CLASS_ID
''' repeats the GUID in braces, so the two must change together.
''' </summary>
<Guid("C6F76BD4-3159-4AA1-B17B-E84B8ACB4215")> _
<ClassInterface(ClassInterfaceType.None)> _
<ProgId("IPROTabsAndSlots.IPROTabsAndSlots")> _
Public Class IPROTabsAndSlots

    '******************************************************************************
    '** Key required to register in IronCAD's CLS INI instead of using REGASM.EXE
    '** The IC_CLS @ CLASS_ID @ INPROC_SERVER32
    '**   should be set to c:\windows\system32\mscoree.dll
    '******************************************************************************
    Private Const CLASS_ID As String = "{C6F76BD4-3159-4AA1-B17B-E84B8ACB4215}"

#Region " PUBLIC VARIABLES "
    ''' <summary>
    ''' Host application object. Each public entry point reassigns it, and every document access in
    ''' this class goes through its ActiveDoc.
    ''' </summary>
    Private m_cIZBase As ICApiIronCAD.IZBaseApp
    ''' <summary>
    ''' Part under the cursor at drop time, as the hook's part object. It is converted to an element
    ''' before use.
    ''' </summary>
    Private m_objTPartOverDrop As Object
    ''' <summary>
    ''' Part whose children hold the tab features. ApplyDrills replaces it with each linked part in
    ''' turn, so code that continues after ConfirmPlacement must set it back, as UpdateTabsOnPart
    ''' does.
    ''' </summary>
    Private m_cIZElement As ICApiIronCAD.IZElement
    ''' <summary>
    ''' The current body seen through its edge interface. InitPlacement assigns it, and getEdgePoint
    ''' and GetThickness read edge and face data through it.
    ''' </summary>
    Private m_cIZBodyEdge As ICApiIronCAD.IZBodyEdge
    Private m_cPtEdgeStart As ICApiIronCAD.ZMathPoint
    ''' <summary>
    ''' Tab orientation built by InitPlacement. PlaceTabs reuses it for every copy and only replaces
    ''' its translation, so all copies share one rotation.
    ''' </summary>
    Private m_cTabMtrx As ICApiIronCAD.IZMathMatrix
    ''' <summary>
    ''' Normal of the smaller of the two faces meeting at the edge, or of the first face when the
    ''' areas are equal. It is passed to the drill routines.
    ''' </summary>
    Private m_cVecFaceNormal As ICApiIronCAD.ZMathVector
    ''' <summary>
    ''' Edge direction and start point in the model's system length units, as read from the body.
    ''' PlaceTabs converts the point to page units before moving it along the direction.
    ''' </summary>
    Private m_cICEdgeDirection As ICAOCommon.ICVector4d
    Private m_cICEdgeStartPnt As ICAOCommon.ICVector4d
    ''' <summary>
    ''' Position of the edge within the body's GetEdgeIds array while tab features are suppressed.
    ''' It is saved as the EdgeIndex attribute so the edge can be found again after a rebuild;
    ''' m_iEdgeSelected holds the edge id itself.
    ''' </summary>
    Private m_iEdgeIndex As Integer
    Private m_iEdgeSelected As Integer
    ''' <summary>
    ''' Set by InitPlacement from GetThickness, then negated when the rotated tab Z axis points the
    ''' same way as the larger face normal.
    ''' </summary>
    Private m_dblThickness As Double
    ''' <summary>
    ''' Straight-line edge length in page units, from getEdgeLength. DoPlacement converts it to
    ''' system units.
    ''' </summary>
    Private m_dblEdgeLength As Double

    ''' <summary>
    ''' Stretched tab length for placement mode 4, in system units. CalcTabLength returns it in page
    ''' units.
    ''' </summary>
    Private m_dblTabLengthCalc As Double
    ''' <summary>
    ''' Tab dimensions and slot tolerances in page units. GetParameters and VerifyExistingParameters
    ''' fill them from the profile parameters of the first copy; they can also be set through the
    ''' properties.
    ''' </summary>
    Private m_dblTabLength As Double
    Private m_dblTabHeight As Double
    ''' <summary>
    ''' Added to the H parameter value whenever GetParameters reads the tab height, and stored with
    ''' the tab attributes.
    ''' </summary>
    Private m_dblTabHeightReduction As Object
    Private m_dblTabRoundT As Double
    Private m_dblTabRHole As Double
    Private m_dblSlotTollH As Double
    Private m_dblSlotTollL As Double
    Private m_dblSlotTollW As Double
    ''' <summary>
    ''' Set by VerifyExistingParameters. Each flag is True when the matching profile parameter has
    ''' an empty expression.
    ''' </summary>
    Private m_bParLengthDefined As Boolean
    Private m_bParHeightDefined As Boolean
    Private m_bParRoundTDefined As Boolean
    Private m_bParHolesRDefined As Boolean
    Private m_bParSlotTHDefined As Boolean
    Private m_bParSlotTLDefined As Boolean

    ''' <summary>
    ''' Placement inputs in page units, read back from the attributes by GetAttributes. DoPlacement
    ''' converts them to system units for its arithmetic.
    ''' </summary>
    Private m_dblStartOffset As Double
    Private m_dblEndOffset As Double
    Private m_dblStartDistance As Double
    ''' <summary>
    ''' Selects the DoPlacement layout: 0 fixed count, 1 as many as fit at a distance, 2 fixed count
    ''' at a distance, 3 centred at a distance, 4 one stretched tab, 5 custom positions.
    ''' </summary>
    Private m_iMode As Integer
    ''' <summary>
    ''' Requested number of copies. DoPlacement overwrites it in modes 1 and 4, and PopulateTabList
    ''' divides the stored features by it.
    ''' </summary>
    Private m_iTabNum As Integer
    Private m_dblDist As Double
    ''' <summary>
    ''' Results of DoPlacement: the number of copies placed and the pitch between their starts, the
    ''' pitch in system units.
    ''' </summary>
    Private m_iCalcNum As Integer
    Private m_dblCalcDist As Double

    ''' <summary>
    ''' Key shared by every feature of one tab set. ConfirmPlacement refuses to run while it is
    ''' empty.
    ''' </summary>
    Private m_strTabID As String
    Private m_strTabModelName As String
    ''' <summary>
    ''' Features of the first copy. DoPlacement creates each new copy by linking each of these, so
    ''' this must be set before the count can grow.
    ''' </summary>
    Private m_cTabFeatures() As ICApiIronCAD.IZElement
    ''' <summary>
    ''' One IZElement array per copy, index 0 being the first copy. Within an array, each position
    ''' matches the FeatureID order rebuilt by GetTabElements.
    ''' </summary>
    Private m_cTabs As ArrayList

    ''' <summary>
    ''' Reference point for custom positions in mode 5: 0 is the edge start, 1 centres the tab on
    ''' the edge middle, and 2 puts the tab flush with the edge end, counting backwards.
    ''' </summary>
    Private m_iCustomStartFromIdx As Integer
    ''' <summary>
    ''' Custom spacings in page units. Each is added to the running total before its tab is placed,
    ''' so the first value also shifts the first tab.
    ''' </summary>
    Private m_dCustomDistances() As Double
    Private m_bApplySlots As Boolean

    ''' <summary>
    ''' True when the tab set holds no feature whose name contains DRILL, in which case
    ''' ConfirmPlacement applies no slots. IsThereAutoSlotInTab returns this value unchanged.
    ''' </summary>
    Private m_bNoAutoSlotInTabs As Boolean

    ''' <summary>
    ''' Mirrors the layout from the far end of the edge. DoPlacement changes only the starting
    ''' offset, never the edge direction.
    ''' </summary>
    Private m_bInvertDirection As Boolean


#End Region

#Region " PROPERTIES "
    Public ReadOnly Property ICApplication() As ICApiIronCAD.IZBaseApp
        Get
            Return m_cIZBase
        End Get
    End Property

    Public ReadOnly Property IZPartSelected() As ICApiIronCAD.IZElement
        Get
            Return m_cIZElement
        End Get
    End Property

    Public Property InvertDirection() As Boolean
        Get
            Return m_bInvertDirection
        End Get
        Set(value As Boolean)
            m_bInvertDirection = value
        End Set
    End Property

    Public WriteOnly Property ApplySlots() As Boolean
        Set(value As Boolean)
            m_bApplySlots = value
        End Set
    End Property

    ''' <summary>
    ''' Page units, valid after InitPlacement.
    ''' </summary>
    Public ReadOnly Property EdgeLength() As Double
        Get
            Return m_dblEdgeLength
        End Get
    End Property

    ''' <summary>
    ''' True when the L parameter of the first copy has no expression; refreshed by
    ''' VerifyExistingParameters.
    ''' </summary>
    Public ReadOnly Property IsParameterLDefined() As Boolean
        Get
            Return m_bParLengthDefined
        End Get
    End Property


    ''' <summary>
    ''' Returns m_bNoAutoSlotInTabs unchanged, so True means no DRILL feature was found in the set.
    ''' </summary>
    Public ReadOnly Property IsThereAutoSlotInTab() As Boolean
        Get
            Return m_bNoAutoSlotInTabs
        End Get
    End Property
    Public ReadOnly Property IsParameterHDefined() As Boolean
        Get
            Return m_bParHeightDefined
        End Get
    End Property
    Public ReadOnly Property IsParameterRDefined() As Boolean
        Get
            Return m_bParRoundTDefined
        End Get
    End Property
    Public ReadOnly Property IsParameterRHDefined() As Boolean
        Get
            Return m_bParHolesRDefined
        End Get
    End Property
    Public ReadOnly Property IsParameterTHDefined() As Boolean
        Get
            Return m_bParSlotTHDefined
        End Get
    End Property
    Public ReadOnly Property IsParameterTLDefined() As Boolean
        Get
            Return m_bParSlotTLDefined
        End Get
    End Property

    ''' <summary>
    ''' Count chosen by the last DoPlacement, which can differ from Copies only before that call.
    ''' </summary>
    Public ReadOnly Property CalcCopies() As Integer
        Get
            Return m_iCalcNum
        End Get
    End Property

    ''' <summary>
    ''' Converts the pitch to page units and subtracts the tab length, giving the free gap between
    ''' tabs: a pitch of 30 with a tab of 20 reports 10.
    ''' </summary>
    Public ReadOnly Property CalcDistance() As Double
        Get
            Dim iUnits As New IPROUnits(m_cIZElement)
            Return iUnits.ConvertUnits(Nothing, m_dblCalcDist, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS) - m_dblTabLength
        End Get
    End Property
    Public ReadOnly Property CalcTabLength() As Double
        Get
            Dim iUnits As New IPROUnits(m_cIZElement)
            Return iUnits.ConvertUnits(Nothing, m_dblTabLengthCalc, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
        End Get
    End Property

    ''' <summary>
    ''' DoPlacement replaces this value in modes 1 and 4 with the count it computes.
    ''' </summary>
    Public Property Copies() As Integer
        Get
            Return m_iTabNum
        End Get
        Set(ByVal Value As Integer)
            m_iTabNum = Value
        End Set
    End Property
    ''' <summary>
    ''' Page units. DoPlacement returns at once when this is zero or negative in every mode,
    ''' including those that ignore it.
    ''' </summary>
    Public Property Distance() As Double
        Get
            Return m_dblDist
        End Get
        Set(ByVal Value As Double)
            m_dblDist = Value
        End Set
    End Property
    ''' <summary>
    ''' Must hold at least one value before DoPlacement runs in mode 5, whose copy count is this
    ''' array's length.
    ''' </summary>
    Public Property CustomDistances() As Double()
        Get
            Return m_dCustomDistances
        End Get
        Set(ByVal Value As Double())
            m_dCustomDistances = Value
        End Set
    End Property

    Public Property CustomStartFrom() As Integer
        Get
            Return m_iCustomStartFromIdx
        End Get
        Set(ByVal Value As Integer)
            m_iCustomStartFromIdx = Value
        End Set
    End Property


    Public Property PlacementMode() As Integer
        Get
            Return m_iMode
        End Get
        Set(ByVal Value As Integer)
            m_iMode = Value
        End Set
    End Property
    Public Property TabModelName() As String
        Get
            Return m_strTabModelName
        End Get
        Set(ByVal Value As String)
            m_strTabModelName = Value
        End Set
    End Property
    Public Property StartOffset() As Double
        Get
            Return m_dblStartOffset
        End Get
        Set(ByVal Value As Double)
            m_dblStartOffset = Value
        End Set
    End Property
    Public Property EndOffset() As Double
        Get
            Return m_dblEndOffset
        End Get
        Set(ByVal Value As Double)
            m_dblEndOffset = Value
        End Set
    End Property
    Public Property TabLength() As Double
        Get
            Return m_dblTabLength
        End Get
        Set(ByVal Value As Double)
            m_dblTabLength = Value
        End Set
    End Property
    Public Property TabHeight() As Double
        Get
            Return m_dblTabHeight
        End Get
        Set(ByVal Value As Double)
            m_dblTabHeight = Value
        End Set
    End Property
    ''' <summary>
    ''' Page units, added to the H value read by GetParameters.
    ''' </summary>
    Public Property TabHeightReduction() As Double
        Get
            Return m_dblTabHeightReduction
        End Get
        Set(ByVal Value As Double)
            m_dblTabHeightReduction = Value
        End Set
    End Property
    Public Property TabCornerRadius() As Double
        Get
            Return m_dblTabRoundT
        End Get
        Set(ByVal Value As Double)
            m_dblTabRoundT = Value
        End Set
    End Property
    Public Property TabHoleRadius() As Double
        Get
            Return m_dblTabRHole
        End Get
        Set(ByVal Value As Double)
            m_dblTabRHole = Value
        End Set
    End Property
    Public Property SlotTollHeight() As Double
        Get
            Return m_dblSlotTollH
        End Get
        Set(ByVal Value As Double)
            m_dblSlotTollH = Value
        End Set
    End Property
    Public Property SlotTollLength() As Double
        Get
            Return m_dblSlotTollL
        End Get
        Set(ByVal Value As Double)
            m_dblSlotTollL = Value
        End Set
    End Property
    Public Property SlotTollWidth() As Double
        Get
            Return m_dblSlotTollW
        End Get
        Set(ByVal Value As Double)
            m_dblSlotTollW = Value
        End Set
    End Property

#End Region

#Region " PUBLIC SUBS "

    '************************************************************
    'CREATE NEW TABS
    '************************************************************
    Public Sub OnDragDropCreateTabsAndSlots(ByVal pDragDropHook As Object)
        Dim IPROLic As New IPROMain.IPROLic
        Dim lAppID As Long = 0
        Dim lSignCode As Long = 0
        Dim bLicense As Boolean = False
        ' The hook is late bound; its application object exposes the API object under one of two
        ' property names.
        Dim ICapp As Object = pDragDropHook.application
        m_cIZBase = Nothing

        ' Each lookup is tried on its own and failures are ignored, so m_cIZBase is left as
        ' Nothing when neither property exists.
        Try
            m_cIZBase = ICapp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If m_cIZBase Is Nothing Then m_cIZBase = ICapp.ZInovateApp
        Catch ex As Exception
        End Try

        ' Add-in builds accept either of the two licence types the verifier returns. Other builds
        ' read a licence file in the application folder and require the returned app id minus the
        ' sign code to equal a fixed constant.
        If IPROLic.IsIronCADAddinVersion Then
            IPROLic.SilentMode = False
            Select Case IPROLic.VerifyIronCADAddInLicense(m_cIZBase)
                Case IPROMain.IPROLic.LicenseAddinType.LIC_ADDIN_IRONPROXT
                    bLicense = True
                Case IPROMain.IPROLic.LicenseAddinType.LIC_ADDIN_FREE
                    bLicense = True
            End Select
        Else
            IPROLic.SilentMode = False
            lAppID = IPROLic.verifyLicense(GetAppFolder() + "\IronPROXT.lic", "", lSignCode)
            If (lAppID - lSignCode) <> 15061985 Then
                bLicense = False
            Else
                bLicense = True
            End If
        End If
        If Not bLicense Then Exit Sub
        CreateTabsAndSlots(pDragDropHook)
    End Sub

    ''' <summary>The drop that follows a passed licence check (m_cIZBase set from the hook).</summary>
    Friend Sub CreateTabsAndSlots(ByVal pDragDropHook As Object)
        Dim ICapp As Object

        ' Nothing happens when the drop hit no element. A hit on anything other than an edge shows
        ' the bad-selection message.
        If pDragDropHook.HitElement IsNot Nothing Then
            m_objTPartOverDrop = pDragDropHook.HitElement.part(True)
            If pDragDropHook.HitElementType = EyeHitElementTypes.triElementHitTypeEdge Then
                Dim objSelEdge As Object = pDragDropHook.HitElement
                ' Persistent id of the edge on the body as currently shown, before any
                ' suppression.
                m_iEdgeSelected = pDragDropHook.HitElement.PersID
                Dim cIZDoc As ICApiIronCAD.IZDoc = m_cIZBase.ActiveDoc
                m_cIZElement = XFormTShapeToIZElement(cIZDoc, m_objTPartOverDrop)
                Dim cIZPart As ICApiIronCAD.IZPart = m_cIZElement
                Dim cIZBody As ICApiIronCAD.IZBody = cIZPart.GetBody(True)
                Dim cIZEdge As ICApiIronCAD.IZBodyEdge = cIZBody
                Dim cVecDir As ICApiIronCAD.ZMathVector = Nothing
                Dim cPtFix As ICApiIronCAD.ZMathPoint = Nothing
                ' The start point and direction are read now because suppressing the tab features
                ' rebuilds the body, and its edge ids can change. These two values identify the
                ' same edge afterwards.
                cIZEdge.GetEdgeStartInfo(m_iEdgeSelected, cPtFix, cVecDir)
                ' Suppresses existing tab features and everything created after them, so the edge
                ' is taken on the bare part. Every exit path below unsuppresses them again.
                SuppressFeatures()
                cIZPart.Update()
                cIZBody = cIZPart.GetBody(True)
                cIZEdge = cIZBody
                m_iEdgeIndex = -1
                Dim ccVecDir As ICApiIronCAD.ZMathVector = Nothing
                Dim ccPtFix As ICApiIronCAD.ZMathPoint = Nothing
                ' Matches on direction rounded to three decimals and on the exact start point; for
                ' example, 0.70712 and 0.70708 both round to 0.707. The first match gives both the
                ' array position and the new edge id.
                Dim omnitest As Object = cIZBody.GetEdgeIds
                For i As Integer = 0 To omnitest.length - 1
                    cIZEdge.GetEdgeStartInfo(omnitest(i), ccPtFix, ccVecDir)
                    If Math.Round(ccVecDir.X, 3) = Math.Round(cVecDir.X, 3) And _
                        Math.Round(ccVecDir.Y, 3) = Math.Round(cVecDir.Y, 3) And _
                        Math.Round(ccVecDir.Z, 3) = Math.Round(cVecDir.Z, 3) Then
                        If ccPtFix.X = cPtFix.X And ccPtFix.Y = cPtFix.Y And ccPtFix.Z = cPtFix.Z Then
                            m_iEdgeIndex = i
                            m_iEdgeSelected = omnitest(m_iEdgeIndex)
                            Exit For
                        End If
                    End If
                Next
                If m_iEdgeIndex = -1 Then
                    UnSuppressFeatures()
                    MessageBox.Show(My.Resources.Resources.SN_NOVALIDEDGE, "IPROTabsAndSlots", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                Try
                    m_cIZBodyEdge = cIZBody
                    ' Only straight edges are accepted, since the placement maths treats the edge
                    ' as a line between its end points.
                    If m_cIZBodyEdge.EdgeType(m_iEdgeSelected) = ICApiIronCAD.eZCurve3DType.Z_CURVE3D_LINE Then

                        ' InitPlacement runs on the suppressed body so its frame matches the edge
                        ' index just found.
                        If InitPlacement() Then
                            UnSuppressFeatures()
                            ' The dialog starts with an empty copy list and works through this
                            ' object's public members.
                            m_cTabs = New ArrayList
                            Dim cWnd As Win32HWNDWrapper
                            Dim dlgTabsNSlots As New dlgTabsAndSlots
                            ICapp = pDragDropHook.application
                            ' The host window handle becomes the owner of the modeless dialog.
                            ' Show returns immediately, so this object's fields stay in use after
                            ' this method ends.
                            Dim hwnd As Integer = ICapp.hwnd
                            cWnd = New Win32HWNDWrapper(hwnd)
                            dlgTabsNSlots.IPROTabsAndSlots = Me
                            dlgTabsNSlots.Show(cWnd)
                        Else
                            UnSuppressFeatures()
                            MessageBox.Show(My.Resources.Resources.SN_NOVALIDEDGE, "IPROTabsAndSlots", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    Else
                        UnSuppressFeatures()
                        MessageBox.Show(My.Resources.Resources.SN_BADSELECTION, "IPROTabsAndSlots", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                Catch ex As Exception
                    ' Any API failure during setup restores the suppressed features before the
                    ' message is shown.
                    UnSuppressFeatures()
                    MessageBox.Show(My.Resources.Resources.SN_NOVALIDEDGE, "IPROTabsAndSlots", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End Try
            Else
                MessageBox.Show(My.Resources.Resources.SN_BADSELECTION, "IPROTabsAndSlots", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
    End Sub
    '************************************************************
    'END - CREATE NEW TABS
    '************************************************************

    '************************************************************
    'UPDATE ALL SLOTS
    '************************************************************
    Public Sub OnDragDropUpdateAllSlots(ByVal pDragDropHook As Object)
        Dim IPROLic As New IPROMain.IPROLic
        Dim lAppID As Long = 0
        Dim lSignCode As Long = 0
        Dim bLicense As Boolean = False
        Dim ICapp As Object = pDragDropHook.application
        m_cIZBase = Nothing

        Try
            m_cIZBase = ICapp.ZIronCADApp
        Catch ex As Exception
        End Try
        Try
            If m_cIZBase Is Nothing Then m_cIZBase = ICapp.ZInovateApp
        Catch ex As Exception
        End Try

        ' Same licence rule as for creating tabs.
        If IPROLic.IsIronCADAddinVersion Then
            IPROLic.SilentMode = False
            Select Case IPROLic.VerifyIronCADAddInLicense(m_cIZBase)
                Case IPROMain.IPROLic.LicenseAddinType.LIC_ADDIN_IRONPROXT
                    bLicense = True
                Case IPROMain.IPROLic.LicenseAddinType.LIC_ADDIN_FREE
                    bLicense = True
            End Select
        Else
            IPROLic.SilentMode = False
            lAppID = IPROLic.verifyLicense(GetAppFolder() + "\IronPROXT.lic", "", lSignCode)
            If (lAppID - lSignCode) <> 15061985 Then
                bLicense = False
            Else
                bLicense = True
            End If
        End If
        IPROLic = Nothing
        If Not bLicense Then Exit Sub
        UpdateAllSlots(pDragDropHook)
    End Sub

    ''' <summary>The update that follows a passed licence check (m_cIZBase set from the hook).</summary>
    Friend Sub UpdateAllSlots(ByVal pDragDropHook As Object)
        ' Requires the application object found by the licence step; without it nothing is
        ' updated.
        If m_cIZBase Is Nothing Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        Dim cIZSDoc As ICApiIronCAD.IZSceneDoc = m_cIZBase.ActiveDoc
        ' Three scopes are handled. Selected tree shapes are walked through the selection manager;
        ' otherwise the part under the cursor is used when the hook has a shape path; otherwise
        ' every part in the document.
        If pDragDropHook.Page.SelectedItems(IronCADCOMInterop.EyeSelectedItemsTypes.triTreeShape).Count > 0 Then
            Dim cIZSelMngr As ICApiIronCAD.IZSelectionMgr = cIZSDoc.SelectionMgr
            If cIZSelMngr IsNot Nothing Then
                'VERIFY THAT A PART HAVING A SLOT IS SELECTED
                Dim NumSel As Long = 0
                Dim cIZElm As ICApiIronCAD.IZElement = Nothing
                ' The array's Count fills NumSel through its argument.
                Dim cIZArray As ICApiIronCAD.IZArray = cIZSelMngr.GetSelectedElementsZArray
                'VERIFY THAT THE SELECTION HAVE AT LEAST 1 ELEMENT
                cIZArray.Count(NumSel)
                If NumSel > 0 Then
                    'GET ALL SELECTED PARTS OR ASSEMBLIES WHICH CONTAINS AT LEAST 1 PARTS WITH TABS
                    Dim cIZElms() As ICApiIronCAD.IZElement = GetSelectedPartsHavingTabs()
                    ' Nothing is returned when no part qualifies, so both checks guard the loop.
                    If cIZElms IsNot Nothing Then
                        If cIZElms.Length > 0 Then
                            'UPDATE ALL TABS FOR EACH ELEMENT
                            For i As Integer = 0 To cIZElms.Length - 1
                                UpdateTabsOnPart(cIZElms(i))
                            Next
                        End If
                    End If
                End If
            End If
        Else
            If pDragDropHook.ShapePath.Count > 0 Then
                Dim cIZDoc As ICApiIronCAD.IZDoc = m_cIZBase.ActiveDoc
                Dim cIZPSceneDocUtlty As ICApiIronCAD.IZSceneDocUtility = m_cIZBase.ActiveDoc
                Dim selPartID As Long = 0
                ' The hook's part object is matched to its scene element by TSID. Only parts and
                ' sheet metal parts are updated.
                Dim omni As Object = pDragDropHook.HitElement.Part(True)
                selPartID = omni.TSID
                Dim OmniElm As ICApiIronCAD.IZElement = cIZPSceneDocUtlty.GetElementById(selPartID)
                'VERIFY THAT PARTS IS CORRECT
                If OmniElm.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART _
                    Or OmniElm.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_PART Then
                    'UPDATE ALL TABS
                    UpdateTabsOnPart(OmniElm)
                End If
            Else
                'GET ALL PARTS OR ASSEMBLIES WHICH CONTAINS AT LEAST 1 PARTS WITH TABS
                Dim cIZElms() As ICApiIronCAD.IZElement = GetAllPartsHavingTabs()
                If cIZElms IsNot Nothing Then
                    If cIZElms.Length > 0 Then
                        'UPDATE ALL TABS FOR EACH ELEMENT
                        For i As Integer = 0 To cIZElms.Length - 1
                            UpdateTabsOnPart(cIZElms(i))
                        Next
                    End If
                End If
            End If
        End If

        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Collects qualifying parts from the current selection, descending into assemblies through
    ''' EvaluateElement. Returns Nothing when none qualify.
    ''' </summary>
    Private Function GetSelectedPartsHavingTabs() As ICApiIronCAD.IZElement()
        Dim TabElms() As ICApiIronCAD.IZElement = Nothing
        Dim cIZDoc As ICApiIronCAD.IZSceneDoc = m_cIZBase.ActiveDoc
        Dim cIZElm As ICApiIronCAD.IZElement = Nothing
        Dim cIZSelMngr As ICApiIronCAD.IZSelectionMgr = cIZDoc.SelectionMgr
        Dim cIZArray As ICApiIronCAD.IZArray = cIZSelMngr.GetSelectedElementsZArray
        Dim NumSel As Integer = 0
        cIZArray.Count(NumSel)
        If NumSel > 0 Then
            For i As Integer = 0 To NumSel - 1
                ' Get fills an Object argument, so the element passes through an Object variable
                ' and is then cast back.
                Dim obj As Object = cIZElm
                cIZArray.Get(i, obj)
                cIZElm = obj
                EvaluateElement(cIZElm, TabElms)
            Next
        End If
        GetSelectedPartsHavingTabs = TabElms
    End Function

    ''' <summary>
    ''' Walks the document's top-level children with GetFirstChild and GetNextChild and collects
    ''' qualifying parts, including those inside assemblies.
    ''' </summary>
    Private Function GetAllPartsHavingTabs() As ICApiIronCAD.IZElement()
        Dim cIZElm As ICApiIronCAD.IZElement
        Dim cIZDoc As ICApiIronCAD.IZSceneDoc
        Dim TabElms() As ICApiIronCAD.IZElement = Nothing

        cIZDoc = m_cIZBase.ActiveDoc
        cIZElm = cIZDoc.GetFirstChild

        Do While Not cIZElm Is Nothing
            EvaluateElement(cIZElm, TabElms)
            cIZElm = cIZDoc.GetNextChild
        Loop
        GetAllPartsHavingTabs = TabElms
    End Function


    ''' <summary>
    ''' Appends parts and sheet metal parts that pass IsValid to the ByRef array, growing it by one
    ''' each time. Assemblies are searched recursively, and other element types are ignored. The
    ''' array stays Nothing until the first part is added.
    ''' </summary>
    Private Sub EvaluateElement(ByVal cIZelem As ICApiIronCAD.IZElement, ByRef cIZElements() As ICApiIronCAD.IZElement)
        Dim cIZElm As ICApiIronCAD.IZElement
        Dim Idx As Integer = 0
        If cIZElements IsNot Nothing Then Idx = cIZElements.Length
        If Not cIZelem Is Nothing Then
            If cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART _
                Or cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_PART Then
                'IT'S A BODY
                'VERIFY IF THE ELEMENT HAS TABS 
                If IsValid(cIZelem, cIZElements) Then
                    Array.Resize(cIZElements, Idx + 1)
                    cIZElements(Idx) = cIZelem
                End If
            ElseIf cIZelem.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_ASSEMBLY Then
                cIZElm = cIZelem.GetFirstChild
                Do While Not cIZElm Is Nothing
                    EvaluateElement(cIZElm, cIZElements)
                    cIZElm = cIZelem.GetNextChild
                Loop
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decides whether a part should be updated, given the parts already collected. The first part
    ''' is always accepted. Later parts are rejected when any of their internally linked elements
    ''' was already collected, so a group of linked parts is handled only once.
    ''' </summary>
    Private Function IsValid(ByVal cIZElem As ICApiIronCAD.IZElement, ByRef cIZElements() As ICApiIronCAD.IZElement) As Boolean
        'IS VALID IF cIZElem HAS NO INTERNALLY LINKED ELEMENTS
        'INTERNALLY LINKED ELEMENTS ARE TABS
        'DRILLS ARE LINKED INTERNALLY TO A PART.
        'PLATES ARE NOT LINKED TO A PART
        'TABS ARE NOT LINKED TO A PLATE
        'IF SOME TABS ARE REMOVED FROM A PLATE THEN SOME TABS AND DRILLS ARE INTERNALLY LINKED TO THE PART
        'IN THIS CASE A PART IS VALID AFTER SOME OF THE TABS ARE REMOVED
        'ONLY FOR SLOTS IS REQUIRED TO VERIFY THAT THE ELEMENT HAS A PARENT ALREADY PROCESSED


        If cIZElements Is Nothing Then Return True
        Dim bValid As Boolean = False
        Dim omni As Object = Nothing
        Dim cOmniElm As ICApiIronCAD.IZSceneElement
        Dim obj As Object
        Try
            Dim ciz As ICApiIronCAD.IZExtensibility = cIZElem
            Try
                omni = ciz.GetExtensionObject("IPROTabsAndSlots.IPROTabsAndSlotsEDO", True)
            Catch ex As Exception
            End Try
            If Not omni Is Nothing Then
                bValid = True
            End If
        Catch ex As Exception
        End Try

        cOmniElm = cIZElem
        obj = cOmniElm.GetInternallyLinkedElements

        ' The linked list starts with the element itself, so scanning begins at index 1, and a
        ' length of one means no links. Example: parts A and B are linked and A is collected
        ' first; B's list holds A, so B is rejected.
        If obj.length > 1 Then
            Dim bAlreadyProcessed As Boolean = False
            For i As Integer = 1 To obj.length - 1
                Dim cLinkedElm As ICApiIronCAD.IZElement = obj(i)
                Try
                    Dim ID As Integer = cLinkedElm.Id
                    For j As Integer = 0 To cIZElements.Length - 1
                        If cIZElements(j).Id = ID Then
                            bAlreadyProcessed = True
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try
            Next
            If bAlreadyProcessed Then
                bValid = False
            Else
                bValid = True
            End If
        Else
            'NO INTERNALLY LINKED ELEMENTS
            bValid = True
        End If
        Return bValid

    End Function
    '************************************************************
    'END - UPDATE ALL SLOTS
    '************************************************************

    '************************************************************
    'EDIT TABS
    '************************************************************
    Public Sub Edit(ByVal cIZElement As ICApiIronCAD.IZElement)
        ' Same licence rule as the drag-drop entry points, with the application taken from the
        ' element.
        m_cIZBase = cIZElement.Application
        Dim IPROLic As New IPROMain.IPROLic
        Dim lAppID As Long = 0
        Dim lSignCode As Long = 0
        Dim bLicense As Boolean = False
        If IPROLic.IsIronCADAddinVersion Then
            IPROLic.SilentMode = False
            Select Case IPROLic.VerifyIronCADAddInLicense(m_cIZBase)
                Case IPROMain.IPROLic.LicenseAddinType.LIC_ADDIN_IRONPROXT
                    bLicense = True
                Case IPROMain.IPROLic.LicenseAddinType.LIC_ADDIN_FREE
                    bLicense = True
            End Select
        Else
            IPROLic.SilentMode = False
            lAppID = IPROLic.verifyLicense(GetAppFolder() + "\IronPROXT.lic", "", lSignCode)
            If (lAppID - lSignCode) <> 15061985 Then
                bLicense = False
            Else
                bLicense = True
            End If
        End If
        If Not bLicense Then Exit Sub
        EditTabs(cIZElement)
    End Sub

    ''' <summary>The edit that follows a passed licence check.</summary>
    Friend Sub EditTabs(ByVal cIZElement As ICApiIronCAD.IZElement)
        ' Starts from one tab feature. GetAttributes loads the stored placement settings into the
        ' fields and returns the set's TabID; the feature's parent is the part.
        m_cIZBase = cIZElement.Application
        'GET THE TABID OF THE SELECTED TAB
        Try
            m_strTabID = GetAttributes(cIZElement)
            'VERIFY THE DEFINITION OF THE ATTRIBUTES OF THE TAB
            If m_strTabID <> "" Then
                'GET THE PARENT OF THE TAB
                m_cIZElement = cIZElement.GetParent
                'POPULATE TAB LIST
                If PopulateTabList(m_strTabID) Then
                    'REMOVE TABS FEATURES FOR A BETTER REAL TIME OPERATION
                    SuppressFeatures()
                    ' The stored EdgeIndex was taken with tab features suppressed, so the edge id
                    ' is looked up in the same state.
                    Try
                        Dim cIZPart As ICApiIronCAD.IZPart = m_cIZElement
                        Dim cIZBody As ICApiIronCAD.IZBody = cIZPart.GetBody(True)
                        Dim omni As Object = cIZBody.GetEdgeIds
                        m_iEdgeSelected = omni(m_iEdgeIndex)
                    Catch ex As Exception
                        UnSuppressFeatures()
                        Exit Sub
                    End Try
                    Try
                        If Not InitPlacement() Then
                            UnSuppressFeatures()
                            Exit Sub
                        End If
                    Catch ex As Exception
                        UnSuppressFeatures()
                        Exit Sub
                    End Try
                    ' With the features restored, VerifyExistingParameters and GetParameters read
                    ' the tab size from the first copy. DoPlacement then lays the copies out again
                    ' before the dialog opens in edit mode.
                    UnSuppressFeatures()
                    VerifyExistingParameters()
                    GetParameters()
                    DoPlacement()
                    'LAUNCH THE MCD
                    Dim cWnd As Win32HWNDWrapper
                    Dim dlgTabsNSlots As New dlgTabsAndSlots
                    ' There is no drag hook here, so the owner window comes from the application
                    ' frame.
                    Dim hwnd As Integer = m_cIZBase.Frame.HWND
                    cWnd = New Win32HWNDWrapper(hwnd)
                    dlgTabsNSlots.OnEdit = True
                    dlgTabsNSlots.IPROTabsAndSlots = Me
                    dlgTabsNSlots.Show(cWnd)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    '************************************************************
    'EDIT TABS
    '************************************************************

    '************************************************************
    'DELETE ALL TABS
    '************************************************************
    Public Sub DeleteTabs(ByVal cIZElement As ICApiIronCAD.IZElement)
        ' Removes every copy of the set the given tab feature belongs to. It then removes the
        ' automatic slots keyed by that TabID from the part and from each element linked to it.
        ' Any failure ends the method without a message.
        m_cIZBase = cIZElement.Application
        'GET THE TABID OF THE SELECTED TAB
        Try
            Dim strTabID As String = GetAttributes(cIZElement)
            'VERIFY THE DEFINITION OF THE ATTRIBUTES OF THE TAB
            If strTabID <> "" Then
                'GET THE PARENT OF THE TAB
                m_cIZElement = cIZElement.GetParent
                'POPULATE TAB LIST
                If PopulateTabList(strTabID) Then
                    ' DiscardPlacement removes all the features PopulateTabList just grouped into
                    ' m_cTabs.
                    DiscardPlacement()
                    Dim cIronProDrillSlots As New IPRODrillSlots(m_cIZBase)
                    Dim cSElm As ICApiIronCAD.IZSceneElement = m_cIZElement
                    Dim omni As Object = cSElm.GetInternallyLinkedElements
                    If omni IsNot Nothing Then
                        For i As Integer = 0 To omni.length - 1
                            Dim SElm As ICApiIronCAD.IZElement = omni(i)
                            cIronProDrillSlots.RemoveAutomaticSlots(strTabID, SElm.Id)
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    '************************************************************
    'END- DELETE ALL TABS
    '************************************************************

    '************************************************************
    'UPDATE ALL TABS
    '************************************************************


    Public Sub UpdateAllTabsOnPart(ByVal cIZElement As ICApiIronCAD.IZElement)

        'CHECK LICENSE
        m_cIZBase = cIZElement.Application
        ' Same licence rule as the other entry points.
        Dim IPROLic As New IPROMain.IPROLic
        Dim lAppID As Long = 0
        Dim lSignCode As Long = 0
        Dim bLicense As Boolean = False
        If IPROLic.IsIronCADAddinVersion Then
            IPROLic.SilentMode = False
            Select Case IPROLic.VerifyIronCADAddInLicense(m_cIZBase)
                Case IPROMain.IPROLic.LicenseAddinType.LIC_ADDIN_IRONPROXT
                    bLicense = True
                Case IPROMain.IPROLic.LicenseAddinType.LIC_ADDIN_FREE
                    bLicense = True
            End Select
        Else
            IPROLic.SilentMode = False
            lAppID = IPROLic.verifyLicense(GetAppFolder() + "\IronPROXT.lic", "", lSignCode)
            If (lAppID - lSignCode) <> 15061985 Then
                bLicense = False
            Else
                bLicense = True
            End If
        End If
        If Not bLicense Then Exit Sub
        UpdateTabsOnPart(cIZElement)
    End Sub

    ''' <summary>The update that follows a passed licence check.</summary>
    Friend Sub UpdateTabsOnPart(ByVal cIZElement As ICApiIronCAD.IZElement)
        ' Suppresses every tab feature, then regenerates each tab set found among the part's
        ' children once, keyed by TabID. When no set is found, the part loses its tab extension
        ' object.
        m_cIZElement = cIZElement
        'GET ALL CHILDREN OF CURRENT PART
        Dim omni As Object = cIZElement.GetChildren

        'EVALUATE FEATURE BY FEATURE
        Cursor.Current = Cursors.WaitCursor

        SuppressFeatures()

        ' TabIDs already regenerated. A set has many features, and without this list it would be
        ' rebuilt once per feature.
        Dim strElaborated() As String = Nothing
        Dim iNumElab As Integer = 0
        For i As Integer = 0 To omni.length - 1
            Dim cIZElm As ICApiIronCAD.IZElement = omni(i)
            Dim strTabID As String = GetAttributes(cIZElm)
            If strTabID <> "" Then
                If Not IsElaborated(strElaborated, strTabID) Then
                    m_strTabID = strTabID
                    'UPDATE THE ELEMENTS OF THIS TAB
                    UpdateElement(cIZElm, m_strTabID)
                    ' ConfirmPlacement leaves m_cIZElement on the last linked element: back to this part.
                    m_cIZElement = cIZElement
                    Array.Resize(strElaborated, iNumElab + 1)
                    strElaborated(iNumElab) = m_strTabID
                    iNumElab += 1
                End If
            End If
        Next
        ' Restores the suppressed features before deciding about the extension object.
        UnSuppressFeatures()
        ' No tab set is left on this part, so the extension object that ConfirmPlacement adds is
        ' removed.
        If iNumElab = 0 Then
            RemoveEDOToElm(m_cIZElement)
        End If


        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Linear search of the processed TabIDs; a Nothing list means none have been processed yet.
    ''' </summary>
    Private Function IsElaborated(ByRef strElaborated() As String, ByVal strKey As String) As Boolean
        If strElaborated Is Nothing Then Return False
        For i As Integer = 0 To strElaborated.Length - 1
            If strElaborated(i) = strKey Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Rebuilds one tab set. PopulateTabList regroups the copies, and the part is updated with its
    ''' tab features suppressed by the caller. The edge is found again by its stored index, then the
    ''' placement is recomputed, applied and confirmed. Any failure skips the set silently.
    ''' </summary>
    Private Sub UpdateElement(ByVal cIZElement As ICApiIronCAD.IZElement, ByVal strTabID As String)

        Try
            'VERIFY THE DEFINITION OF THE ATTRIBUTES OF THE TAB
            If strTabID <> "" Then
                'POPULATE TAB LIST
                If PopulateTabList(strTabID) Then
                    'UPDATE THE ELEMENT
                    Dim cIZPart As ICApiIronCAD.IZPart = m_cIZElement
                    cIZPart.Update()
                    Dim cIZBody As ICApiIronCAD.IZBody = cIZPart.GetBody(True)
                    Dim omni As Object = cIZBody.GetEdgeIds
                    m_iEdgeSelected = omni(m_iEdgeIndex)
                    Try
                        ' Only an exception stops the update here; a False result from
                        ' InitPlacement does not.
                        InitPlacement()
                    Catch ex As Exception
                        Exit Sub
                    End Try

                    GetParameters()
                    DoPlacement()
                    ApplyParameters()
                    ConfirmPlacement()
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    '************************************************************
    'END - UPDATE TABS
    '************************************************************

    '************************************************************
    'CONFIRM PLACEMENT
    '************************************************************
    Public Sub ConfirmPlacement()
        ' Requires m_strTabID and a non-empty m_cTabs. Only the first copy's features get the
        ' attributes, with FeatureID set to each feature's position in the copy array;
        ' GetTabElements relies on that position to regroup.
        If m_strTabID = "" Then
            MessageBox.Show("NO TABId Set !!!!")
        Else
            If m_cTabs.Count > 0 Then
                'ATTRIBUTES AND EDO TO THE FEATURES OF THE FIRST TAB
                Dim cElms() As ICApiIronCAD.IZElement = m_cTabs(0)
                For i As Integer = cElms.Length - 1 To 0 Step -1
                    Dim cIZElm As ICApiIronCAD.IZElement = cElms(i)
                    AddEDOToElm(cIZElm)
                    SetAttributes(cIZElm, m_strTabID, i)
                Next
                ' The part itself also carries the extension object.
                AddEDOToElm(m_cIZElement)
                ' Slots are applied only when the set holds a feature named with DRILL.
                If Not m_bNoAutoSlotInTabs Then
                    'APPLY THE SLOTS TO THE LINKED PARTS
                    Dim cSElm As ICApiIronCAD.IZSceneElement = m_cIZElement
                    Dim omni As Object = cSElm.GetInternallyLinkedElements
                    If omni IsNot Nothing Then
                        For i As Integer = 0 To omni.length - 1
                            ' The list holds the part itself first, then its links. ApplyDrills
                            ' replaces m_cIZElement and m_cTabs with those of each element, so
                            ' after this loop they refer to the last one.
                            ApplyDrills(omni(i))
                        Next
                    End If
                End If
            End If
        End If
    End Sub
    '************************************************************
    'END - CONFIRM PLACEMENT
    '************************************************************
#End Region

#Region " INTERNAL SUBS "
    ''' <summary>
    ''' Regenerates the automatic slots in one part. Old slots for this TabID are removed, and the
    ''' tab set is regrouped from this part's children. Each DRILL feature of every copy then cuts
    ''' into the part to a depth of tab height plus height tolerance, for example 3 + 0.2 = 3.2 page
    ''' units. When this part holds no feature of the set, PopulateTabList fails and the previous
    ''' grouping is used.
    ''' </summary>
    Private Sub ApplyDrills(ByVal cIZPartElm As ICApiIronCAD.IZElement)
        m_cIZElement = cIZPartElm
        'REMOVE THE PREVIOUSLY APPLIED DRILLS
        Dim cIronProDrillSlots As New IPRODrillSlots(m_cIZBase)
        cIronProDrillSlots.RemoveAutomaticSlots(m_strTabID, cIZPartElm.Id)
        'PUT IRONPRO COMMON PARAMETERS IN PROPERTIES
        PopulateTabList(m_strTabID)
        For i As Integer = 0 To m_cTabs.Count - 1
            Dim cElms() As ICApiIronCAD.IZElement = m_cTabs(i)
            For j As Integer = 0 To cElms.Length - 1
                Dim cIZElm As ICApiIronCAD.IZElement = cElms(j)
                If cIZElm.Name.ToUpper.Contains("DRILL") Then
                    cIronProDrillSlots.ApplyDrillsToInterference(cIZPartElm, m_cVecFaceNormal, cIZElm, m_dblTabHeight + m_dblSlotTollH)
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Needs at least one copy in m_cTabs. It asks, for each DRILL feature of the first copy in
    ''' order, for the sheet metal thickness of the part that feature hits. The first positive value
    ''' becomes the tab height, and the function returns True.
    ''' </summary>
    Public Function GetSMThicknessOfPartToDrill() As Boolean
        Dim bReturnValue As Boolean = False
        Dim cIronProDrillSlots As New IPRODrillSlots(m_cIZBase)
        Dim cElms() As ICApiIronCAD.IZElement = m_cTabs(0)
        For j As Integer = 0 To cElms.Length - 1
            Dim cIZElm As ICApiIronCAD.IZElement = cElms(j)
            If cIZElm.Name.ToUpper.Contains("DRILL") Then
                Dim thk As Double = cIronProDrillSlots.GetSMThicknessOfpartToDrill(m_cIZElement, m_cVecFaceNormal, cIZElm, 10)
                If thk > 0 Then
                    m_dblTabHeight = thk
                    bReturnValue = True
                    Exit For
                End If
            End If
        Next
        Return bReturnValue
    End Function

    ''' <summary>
    ''' Replaces the selection with every feature of every copy, then refreshes the view.
    ''' </summary>
    Public Sub SelectFeatures()
        'SELECT ALL TABS PRODUCED BY THIS ADDIN
        Dim cIZDoc As ICApiIronCAD.IZSceneDoc = m_cIZBase.ActiveDoc
        Dim cIZSelMngr As ICApiIronCAD.IZSelectionMgr = cIZDoc.SelectionMgr
        'DESELECT ALL PREVIOUSLY SELECTED ITEMS
        cIZSelMngr.RemoveAllFromSelection()
        If m_cTabs.Count > 0 Then
            For i As Integer = 0 To m_cTabs.Count - 1
                Dim cElms() As ICApiIronCAD.IZElement = m_cTabs(i)
                For j As Integer = cElms.Length - 1 To 0 Step -1
                    Dim cIZElm As ICApiIronCAD.IZElement = cElms(j)
                    cIZSelMngr.AddElementToSelection(cIZElm, True)
                Next
            Next
            UpdatePage()
        End If
    End Sub
    Public Sub DeSelectFeatures()
        'DESELECT ALL TABS PRODUCED BY THIS ADDIN
        Dim cIZDoc As ICApiIronCAD.IZSceneDoc = m_cIZBase.ActiveDoc
        Dim cIZSelMngr As ICApiIronCAD.IZSelectionMgr = cIZDoc.SelectionMgr
        'DESELECT ALL PREVIOUSLY SELECTED ITEMS
        cIZSelMngr.RemoveAllFromSelection()
        UpdatePage()
    End Sub
    ''' <summary>
    ''' Each step has its own Try, so a failed selection clear still lets the features be removed.
    ''' Afterwards m_cTabs is empty and m_cTabFeatures is Nothing, so PopulateTabList must run
    ''' before DoPlacement can add copies again.
    ''' </summary>
    Public Sub DiscardPlacement()
        Try
            Dim cIZDoc As ICApiIronCAD.IZSceneDoc = m_cIZBase.ActiveDoc
            Dim cIZSelMngr As ICApiIronCAD.IZSelectionMgr = cIZDoc.SelectionMgr
            cIZSelMngr.RemoveAllFromSelection()
        Catch ex As Exception
        End Try
        Try
            RemoveElements()
            m_cTabFeatures = Nothing
            UpdatePage()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Removes copies from last to first, and each copy's features in reverse order.
    ''' </summary>
    Private Sub RemoveElements()
        For i As Integer = m_cTabs.Count - 1 To 0 Step -1
            Dim cElms() As ICApiIronCAD.IZElement = m_cTabs(i)
            For j As Integer = cElms.Length - 1 To 0 Step -1
                Dim cIZElm As ICApiIronCAD.IZElement = cElms(j)
                cIZElm.Remove()
            Next
            m_cTabs.RemoveAt(i)
        Next
        m_cTabs.Clear()
    End Sub
    ''' <summary>
    ''' All spacing maths uses system length units. dblOffset stays in page units because PlaceTabs
    ''' adds it after converting the distance back to page units.
    ''' </summary>
    Public Sub DoPlacement()
        If m_cTabs Is Nothing Then Exit Sub
        ' Distance must be positive even for modes that do not use it.
        If m_dblDist <= 0 Then Exit Sub
        Dim iUnits As New IPROUnits(m_cIZElement)
        Dim dblStartOffset As Double = iUnits.ConvertUnits(Nothing, m_dblStartOffset, IPROUnits.ICUnit.UNIT_PAGEUNITS, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        Dim dblEndOffset As Double = iUnits.ConvertUnits(Nothing, m_dblEndOffset, IPROUnits.ICUnit.UNIT_PAGEUNITS, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        Dim dblTabLength As Double = iUnits.ConvertUnits(Nothing, m_dblTabLength, IPROUnits.ICUnit.UNIT_PAGEUNITS, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        Dim dblEdgeLength As Double = iUnits.ConvertUnits(Nothing, m_dblEdgeLength, IPROUnits.ICUnit.UNIT_PAGEUNITS, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
        m_dblStartDistance = 0
        Dim dblOffset As Double = m_dblStartOffset
        ' Free length available for tab starts: the edge less both offsets and one tab length.
        Dim dblArea As Double = dblEdgeLength - dblStartOffset - dblEndOffset - dblTabLength
        Select Case m_iMode
            ' Mode 0 example: edge 100, start offset 5, end offset 15, tab 20, three tabs. The
            ' free length is 60 and the pitch 30, so the starts are 5, 35 and 65, and the last tab
            ' ends at 85. Inverted, the offset becomes 15 and the starts 15, 45 and 75, mirroring
            ' the layout. A single tab takes the whole free length as its pitch and sits at the
            ' start offset.
            Case 0
                'FIXED NUMBER
                m_iCalcNum = m_iTabNum
                If m_iCalcNum > 1 Then
                    m_dblCalcDist = dblArea / (m_iCalcNum - 1)
                Else
                    m_dblCalcDist = dblArea
                End If
                If m_bInvertDirection Then
                    dblOffset = m_dblEndOffset
                    ' A single inverted tab is placed one start offset from the far end: 100 - 20
                    ' - 5 = 75.
                    If m_iCalcNum = 1 Then dblOffset = m_dblEdgeLength - m_dblTabLength - m_dblStartOffset
                End If
            Case 1
                'FIXED DISTANCE USING START OFFSET
                dblArea = dblEdgeLength - dblStartOffset - dblEndOffset
                m_dblCalcDist = iUnits.ConvertUnits(Nothing, m_dblDist, IPROUnits.ICUnit.UNIT_PAGEUNITS, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
                ' As many tabs as fit between the offsets: the starts lie within the free length
                ' less one tab. Free length 80 with distance 30 and a 20 tab gives 3 tabs at 10,
                ' 40, 70 (the last ends at 90); 105 gives 3 too, as a 4th would end at 110. The
                ' result also replaces Copies.
                m_iCalcNum = Int((dblArea - dblTabLength) / m_dblCalcDist + 0.000001) + 1
                ' The computed count overwrites Copies. When the distance exceeds the room, the
                ' quotient is negative and Int rounds it down, giving a count of 0. For example,
                ' free 15 and tab 20 give Int(-0.17) + 1 = 0, so DoPlacement stops before touching
                ' the copies.
                m_iTabNum = m_iCalcNum
                ' Inverted, the first start is chosen so the last tab ends one start offset short
                ' of the far end. With edge 100, three tabs 30 apart, tab 20 and start offset 5,
                ' this gives 100 - 60 - 20 - 5 = 15.
                If m_bInvertDirection Then
                    dblOffset = m_dblEdgeLength - (m_iTabNum - 1) * m_dblDist - m_dblTabLength - m_dblStartOffset
                End If
            ' Count and pitch are both taken as given; the run, (count - 1) times distance plus
            ' one tab, does not depend on the edge length.
            Case 2
                'FIXED DISTANCE USING FIXED NUMBER
                m_iCalcNum = m_iTabNum
                m_dblCalcDist = iUnits.ConvertUnits(Nothing, m_dblDist, IPROUnits.ICUnit.UNIT_PAGEUNITS, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
                If m_bInvertDirection Then
                    dblOffset = m_dblEdgeLength - (m_iTabNum - 1) * m_dblDist - m_dblTabLength - m_dblStartOffset
                End If
            ' Centres the group in the free length. Odd example: free 100, three tabs 30 apart,
            ' tab 10 gives 50 - 30 - 5 = 15, so the starts are 15, 45 and 75 and the group spans
            ' 15 to 85. Even example, two tabs: 50 - 15 - 0 - 5 = 30, so the starts are 30 and 60
            ' and the group spans 30 to 70.
            Case 3
                'CENETERED WITH DISTANCE
                dblArea = dblEdgeLength - dblStartOffset - dblEndOffset
                m_dblCalcDist = iUnits.ConvertUnits(Nothing, m_dblDist, IPROUnits.ICUnit.UNIT_PAGEUNITS, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
                m_iCalcNum = m_iTabNum
                ''CALCULATE STARTDISTANCE BASED ON NUMBER OF UNITS
                If m_iTabNum Mod 2 <> 0 Then
                    'Tabs are odd
                    m_dblStartDistance = dblArea / 2 - Int(m_iTabNum / 2) * m_dblCalcDist - dblTabLength / 2
                Else
                    'Tabs are even
                    m_dblStartDistance = dblArea / 2 - m_dblCalcDist / 2 - Int((m_iTabNum - 2) / 2) * m_dblCalcDist - dblTabLength / 2
                End If
                ' Inverted, the centred group is measured from the end offset instead of the start
                ' offset.
                If m_bInvertDirection Then
                    dblOffset = m_dblEndOffset
                End If
            ' One tab spans the free length. The length is only recorded in m_dblTabLengthCalc,
            ' and the tab is placed at the start offset with zero pitch.
            Case 4
                'CENTERED AND STRETCHED
                m_iTabNum = 1
                m_iCalcNum = 1
                m_dblCalcDist = 0
                m_dblTabLengthCalc = dblEdgeLength - dblStartOffset - dblEndOffset
                If m_bInvertDirection Then
                    dblOffset = m_dblEndOffset
                End If
            ' Custom positions ignore both offsets and keep the edge direction. The start point is
            ' the edge start, the tab centred on the middle, or the tab flush with the end. The
            ' count is the custom array's length.
            Case 5
                dblArea = dblEdgeLength
                m_iCalcNum = m_dCustomDistances.Length
                Select Case m_iCustomStartFromIdx
                    Case 0
                        m_dblStartDistance = 0
                    Case 1
                        m_dblStartDistance = dblArea / 2 - dblTabLength / 2
                    Case 2
                        m_dblStartDistance = dblEdgeLength - dblTabLength
                End Select
        End Select
        ' A zero count leaves the existing copies untouched.
        If m_iCalcNum = 0 Then Exit Sub
        DeSelectFeatures()
        ' Surplus copies are removed from the end. The first copy is never removed, since the
        ' count is at least one here.
        If m_cTabs.Count > m_iCalcNum Then
            For i As Integer = m_cTabs.Count - 1 To m_iCalcNum Step -1
                Dim cElms() As ICApiIronCAD.IZElement = m_cTabs(i)
                For j As Integer = cElms.Length - 1 To 0 Step -1
                    Dim cIZElm As ICApiIronCAD.IZElement = cElms(j)
                    cIZElm.Remove()
                Next
                m_cTabs.RemoveAt(i)
            Next

        ElseIf m_cTabs.Count < m_iCalcNum Then
            ' Missing copies are made by linking every feature of the first copy once with an
            ' identity matrix. Empty slots stay empty, so positions keep matching the FeatureID
            ' order.
            For i As Integer = m_cTabs.Count To m_iCalcNum - 1
                Dim cIZElements(0 To m_cTabFeatures.Length - 1) As ICApiIronCAD.IZElement
                For j As Integer = 0 To m_cTabFeatures.Length - 1
                    If Not m_cTabFeatures(j) Is Nothing Then

                        Dim cSElm As ICApiIronCAD.IZSceneElement = m_cTabFeatures(j)
                        Dim cZMatrx As ICApiIronCAD.ZMathMatrix = New ICApiIronCAD.ZMathMatrix
                        Dim omni As Object = cSElm.CreateLinks(1, cZMatrx)
                        cIZElements(j) = omni(0)
                    End If
                Next
                m_cTabs.Add(cIZElements)

            Next
        End If


        ' Each copy starts at the offset plus its index times the pitch plus the centring start
        ' distance.
        If m_iMode <> 5 Then
            For i As Integer = 0 To m_iCalcNum - 1
                Dim cIZElements() As ICApiIronCAD.IZElement = m_cTabs(i)
                PlaceTabs(cIZElements, dblOffset, m_dblCalcDist * i + m_dblStartDistance)
            Next
        Else
            ' Running total of custom spacings, subtracted when counting from the end. For
            ' example, counting from the end with edge 100, tab 10 and spacings 0 and 20 gives
            ' starts of 90 and 70.
            Dim dblDistTotal As Double = 0
            For i As Integer = 0 To m_iCalcNum - 1
                If m_iCustomStartFromIdx = 2 Then
                    dblDistTotal -= iUnits.ConvertUnits(Nothing, m_dCustomDistances(i), IPROUnits.ICUnit.UNIT_PAGEUNITS, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
                Else
                    dblDistTotal += iUnits.ConvertUnits(Nothing, m_dCustomDistances(i), IPROUnits.ICUnit.UNIT_PAGEUNITS, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
                End If
                Dim cIZElements() As ICApiIronCAD.IZElement = m_cTabs(i)
                PlaceTabs(cIZElements, 0, m_dblStartDistance + dblDistTotal)
            Next
        End If

        UpdatePage()
    End Sub

    ''' <summary>
    ''' Moves one copy. The edge start point, in page units, is shifted along the edge direction by
    ''' distance plus offset, converted back to system units and set as the translation of the
    ''' shared matrix. That matrix is then applied to each feature of the copy. A failure leaves the
    ''' copy where it was.
    ''' </summary>
    Private Sub PlaceTabs(ByVal cTabFeatures() As ICApiIronCAD.IZElement, ByVal dOffset As Double, ByVal dDistance As Double)
        Dim cZPoint As ICApiIronCAD.ZMathPoint = Nothing
        Dim cVector As ICApiIronCAD.ZMathVector = Nothing
        Dim ciVector As New ICAOCommon.ICVector4d
        Dim ciVectorD As New ICAOCommon.ICVector4d
        Try
            Dim iUnits As New IPROUnits(m_cIZElement)
            Dim Dist As Double = iUnits.ConvertUnits(Nothing, dDistance, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            Dim PointX As Double = iUnits.ConvertUnits(Nothing, m_cICEdgeStartPnt.X, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            Dim PointY As Double = iUnits.ConvertUnits(Nothing, m_cICEdgeStartPnt.Y, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            Dim PointZ As Double = iUnits.ConvertUnits(Nothing, m_cICEdgeStartPnt.Z, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)

            ciVector.SetPosition(PointX, PointY, PointZ)
            ciVectorD.SetPosition(m_cICEdgeDirection.X, m_cICEdgeDirection.Y, m_cICEdgeDirection.Z)
            ciVector.MoveAlongVector(ciVectorD, Dist + dOffset)
            PointX = iUnits.ConvertUnits(Nothing, ciVector.X, IPROUnits.ICUnit.UNIT_PAGEUNITS, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            PointY = iUnits.ConvertUnits(Nothing, ciVector.Y, IPROUnits.ICUnit.UNIT_PAGEUNITS, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            PointZ = iUnits.ConvertUnits(Nothing, ciVector.Z, IPROUnits.ICUnit.UNIT_PAGEUNITS, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS)
            m_cTabMtrx.SetTranslation(PointX, PointY, PointZ)
            For i As Integer = 0 To cTabFeatures.Length - 1
                If Not cTabFeatures(i) Is Nothing Then
                    Dim cSElm As ICApiIronCAD.IZSceneElement = cTabFeatures(i)
                    cSElm.SetPositionTransform(m_cTabMtrx)
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads the tab dimensions from the profile parameters of each feature of the first copy,
    ''' matching names case-insensitively. A later feature overrides an earlier one, and features
    ''' that are not extrusions are skipped by the inner Try.
    ''' </summary>
    Public Sub GetParameters()
        Try
            Dim cElms() As ICApiIronCAD.IZElement = m_cTabs(0)
            Dim iUnits As New IPROUnits(m_cIZElement)
            For i As Integer = 0 To cElms.Length - 1
                Try
                    Dim cIZExtrudeFeature As ICApiIronCAD.IZExtrudeFeature = cElms(i)
                    Dim cIZProfile As ICApiIronCAD.IZProfile = cIZExtrudeFeature.CrossSection
                    Dim cSElm As ICApiIronCAD.IZSceneElement = cIZProfile
                    Dim cIZParamMMgr As ICApiIronCAD.IZParameterMgr = cSElm.ParameterMgr
                    For j As Integer = 0 To cIZParamMMgr.Count - 1
                        Dim cIZParam As ICApiIronCAD.IZParameter = cIZParamMMgr.GetParameter(j)
                        ' H on SMDRILL features is ignored so a drill cannot set the tab height.
                        ' The stored reduction is added to the height.
                        If Not cElms(i).Name.ToUpper.Contains("SMDRILL") Then
                            'HEIGHT
                            If cIZParam.Name.ToUpper = "H" Then
                                m_dblTabHeight = iUnits.ConvertUnits(Nothing, cIZParam.Value, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS) + m_dblTabHeightReduction
                            End If
                        End If
                        'LENGTH
                        If cIZParam.Name.ToUpper = "L" Then
                            m_dblTabLength = iUnits.ConvertUnits(Nothing, cIZParam.Value, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
                        ElseIf cIZParam.Name.ToUpper = "R" Then
                            'CORNER
                            m_dblTabRoundT = iUnits.ConvertUnits(Nothing, cIZParam.Value, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
                        ElseIf cIZParam.Name.ToUpper = "RH" Then
                            'HOLE
                            m_dblTabRHole = iUnits.ConvertUnits(Nothing, cIZParam.Value, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
                        ElseIf cIZParam.Name.ToUpper = "TH" Then
                            'TOLL. H.
                            m_dblSlotTollH = iUnits.ConvertUnits(Nothing, cIZParam.Value, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
                        ElseIf cIZParam.Name.ToUpper = "TL" Then
                            'TOLL. L.
                            m_dblSlotTollL = iUnits.ConvertUnits(Nothing, cIZParam.Value, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
                        End If
                    Next
                    ' The slot width tolerance is the smaller of the two values the drill
                    ' extrusion gives for the forward and backward directions.
                    If cElms(i).Name.ToUpper.Contains("SMDRILL") Then
                        Dim D1 As Double = cIZExtrudeFeature(ICApiIronCAD.eZExtrudeDirectionType.Z_EXTRUDE_DIRECTION_FORWARD)
                        Dim D2 As Double = cIZExtrudeFeature(ICApiIronCAD.eZExtrudeDirectionType.Z_EXTRUDE_DIRECTION_BACKWARD)
                        m_dblSlotTollW = iUnits.ConvertUnits(Nothing, Math.Min(D1, D2), IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
                    End If
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Marks which profile parameters of the first copy have an empty expression, and takes the R
    ''' and RH values from those parameters. The flags accumulate across features, so a name found
    ''' once stays marked.
    ''' </summary>
    Private Sub VerifyExistingParameters()
        m_bParLengthDefined = False
        m_bParHeightDefined = False
        m_bParRoundTDefined = False
        m_bParHolesRDefined = False
        m_bParSlotTHDefined = False
        m_bParSlotTLDefined = False
        Try
            Dim cElms() As ICApiIronCAD.IZElement = m_cTabs(0)
            Dim iUnits As New IPROUnits(m_cIZElement)
            For i As Integer = 0 To cElms.Length - 1
                Try
                    Dim cIZExtrudeFeature As ICApiIronCAD.IZExtrudeFeature = cElms(i)
                    Dim cIZProfile As ICApiIronCAD.IZProfile = cIZExtrudeFeature.CrossSection
                    Dim cSElm As ICApiIronCAD.IZSceneElement = cIZProfile
                    Dim cIZParamMMgr As ICApiIronCAD.IZParameterMgr = cSElm.ParameterMgr
                    For j As Integer = 0 To cIZParamMMgr.Count - 1
                        Dim cIZParam As ICApiIronCAD.IZParameter = cIZParamMMgr.GetParameter(j)
                        If cIZParam.Expression = "" Then
                            'HEIGHT
                            If cIZParam.Name.ToUpper = "H" Then
                                m_bParHeightDefined = True
                                'LENGTH
                            ElseIf cIZParam.Name.ToUpper = "L" Then
                                m_bParLengthDefined = True
                                'CORNER
                            ElseIf cIZParam.Name.ToUpper = "R" Then
                                m_bParRoundTDefined = True
                                m_dblTabRoundT = iUnits.ConvertUnits(Nothing, cIZParam.Value, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
                                'HOLE
                            ElseIf cIZParam.Name.ToUpper = "RH" Then
                                m_bParHolesRDefined = True
                                m_dblTabRHole = iUnits.ConvertUnits(Nothing, cIZParam.Value, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
                                'TOLL. H.
                            ElseIf cIZParam.Name.ToUpper = "TH" Then
                                m_bParSlotTHDefined = True
                                'TOLL. L.
                            ElseIf cIZParam.Name.ToUpper = "TL" Then
                                m_bParSlotTLDefined = True
                            End If
                        End If
                    Next

                    ' While H or L is still unmarked, a feature that has faces and is not
                    ' suppressed supplies the tab length and height from its size box Length and
                    ' Width.
                    If Not m_bParHeightDefined Or Not m_bParLengthDefined Then
                        Dim cIZElm As ICApiIronCAD.IZElement = cIZExtrudeFeature
                        If Not cIZElm.GetStateStatus(ICApiIronCAD.eZElementState.Z_NOFACE) And Not cIZElm.GetStateStatus(ICApiIronCAD.eZElementState.Z_SUPPRESSED) Then
                            Dim isb As ICApiIronCAD.IZSizeBox = cIZExtrudeFeature
                            m_dblTabLength = iUnits.ConvertUnits(Nothing, isb.Length, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
                            m_dblTabHeight = iUnits.ConvertUnits(Nothing, isb.Width, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
                        End If
                    End If

                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub
    'ELABORATES A MATRIX TO ROTATE A TAB FEATURE
    Private Function GetFaceRotationMtrx(ByVal nX As Double, ByVal nY As Double, ByVal nZ As Double) As ICAOCommon.ICMatrix4d
        ' Rotation at the origin that takes the +Z axis onto the normalised face normal.
        ' InitPlacement uses it to bring the edge into the XY plane.
        Dim FaceNormal As New ICAOCommon.ICVector4d
        FaceNormal.SetPosition(nX, nY, nZ)
        FaceNormal.Normalize()
        Dim cZAxis As New ICAOCommon.ICVector4d
        Dim cStartPoint As New ICAOCommon.ICVector4d
        cZAxis.SetPosition(0, 0, 1)
        cStartPoint.SetPosition(0, 0, 0)
        Dim cICTabMtrx As New ICAOCommon.ICMatrix4d
        'SETS ROTATION ABOUT TAB ORIGIN
        cICTabMtrx.SetRotationFromPtAndVecToPtAndVec(cStartPoint, cZAxis, cStartPoint, FaceNormal)
        Return cICTabMtrx
    End Function


    'GET TWO POINTS FROM THE EDGE (START, MIDDLE OR END)
    Private Function getEdgePoint(ByVal lEdgeID As Long, ByVal iPoint As Integer, ByVal dOffset As Double) As ICAOCommon.ICVector4d
        ' Returns the start point (0), the middle point (1) or, for any other value, the end point
        ' of an edge in page units. A non-zero offset moves the point along the edge tangent
        ' there, reversed at the end point. Callers in this class pass 0.
        Dim cPt As ICApiIronCAD.ZMathPoint = Nothing
        Dim cVec As ICApiIronCAD.ZMathVector = Nothing
        Dim cEndPoint As New ICAOCommon.ICVector4d
        Dim cEndVector As New ICAOCommon.ICVector4d
        Dim iUnits As New IPROUnits(m_cIZElement)
        'GET TAB DIRECTION
        If iPoint = 0 Then
            'START POINT
            m_cIZBodyEdge.GetEdgeStartInfo(lEdgeID, cPt, cVec)
            Dim X As Double = iUnits.ConvertUnits(Nothing, cPt.X, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            Dim Y As Double = iUnits.ConvertUnits(Nothing, cPt.Y, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            Dim Z As Double = iUnits.ConvertUnits(Nothing, cPt.Z, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            cEndPoint.SetPosition(X, Y, Z)
            If dOffset <> 0 Then
                cEndVector.SetPosition(cVec.X, cVec.Y, cVec.Z)
                cEndPoint.MoveAlongVector(cEndVector, dOffset)
            End If
            Return cEndPoint
        ElseIf iPoint = 1 Then
            'MID POINT
            m_cIZBodyEdge.GetEdgeMidInfo(lEdgeID, cPt, cVec)
            Dim X As Double = iUnits.ConvertUnits(Nothing, cPt.X, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            Dim Y As Double = iUnits.ConvertUnits(Nothing, cPt.Y, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            Dim Z As Double = iUnits.ConvertUnits(Nothing, cPt.Z, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            cEndPoint.SetPosition(X, Y, Z)
            If dOffset <> 0 Then
                cEndVector.SetPosition(cVec.X, cVec.Y, cVec.Z)
                cEndPoint.MoveAlongVector(cEndVector, dOffset)
            End If
            Return cEndPoint
        Else
            'END POINT AND NORMAL TO TABDIRECT
            m_cIZBodyEdge.GetEdgeEndInfo(lEdgeID, cPt, cVec)
            Dim X As Double = iUnits.ConvertUnits(Nothing, cPt.X, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            Dim Y As Double = iUnits.ConvertUnits(Nothing, cPt.Y, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            Dim Z As Double = iUnits.ConvertUnits(Nothing, cPt.Z, IPROUnits.ICUnit.UNIT_SYSTEM_LENGTH_UNITS, IPROUnits.ICUnit.UNIT_PAGEUNITS)
            cEndPoint.SetPosition(X, Y, Z)
            If dOffset <> 0 Then
                cEndVector.SetPosition(cVec.X, cVec.Y, cVec.Z)
                cEndPoint.MoveAlongVector(cEndVector, -dOffset)
            End If
            Return cEndPoint
        End If
    End Function
    'GETS THE LENGTH OF THE SELECTED EDGE
    Private Function getEdgeLength() As Double
        ' Straight distance between the edge's end points in page units. This is the true length
        ' because only line edges reach placement.
        Dim dEdgeLength As Double = 0
        Dim ciEdgeStartPoint As ICAOCommon.ICVector4d
        ciEdgeStartPoint = getEdgePoint(m_iEdgeSelected, 0, 0)
        Dim ciEdgeEndPoint As ICAOCommon.ICVector4d = getEdgePoint(m_iEdgeSelected, 2, 0)
        dEdgeLength = Utils.GetPointDistance(ciEdgeStartPoint.X, ciEdgeStartPoint.Y, ciEdgeStartPoint.Z, _
                                                ciEdgeEndPoint.X, ciEdgeEndPoint.Y, ciEdgeEndPoint.Z)
        Return dEdgeLength
    End Function
    'GETS THE THICKNESS OF THE SELECTED SURFACE ON SELECTED EDGE
    Private Function GetThickness(ByVal iSelectedFace As Integer) As Double
        ' Sheet metal parts report their own thickness. For other parts, the larger of the two
        ' faces at the edge is taken. Another face whose area differs by less than 0.001 and whose
        ' normal points the opposite way then gives the thickness as the distance between the two
        ' face midpoints. Returns 0 when no face matches.
        Dim dblThickness As Double = 0

        If m_cIZElement.Type = ICApiIronCAD.eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
            Dim oSMPart As ICApiIronCAD.IZSheetMetalPart = m_cIZElement
            Dim iUnits As New IPROUnits(m_cIZElement)
            dblThickness = oSMPart.Thickness
        Else
            Dim omniFaces As Object = Nothing
            m_cIZBodyEdge.GetEdgeFaceIds(m_iEdgeSelected, omniFaces)
            Dim dx, dy As Double
            Dim dblArea1, dblArea2 As Double
            dblArea1 = 0
            dblArea2 = 0
            Dim ciBodyFace As ICApiIronCAD.IZBodyFace = m_cIZBodyEdge

            Dim cIZFace As ICApiIronCAD.IZFace = ciBodyFace.GetFace(omniFaces(0))
            cIZFace.GetArea(0.001, dx, dblArea1)
            cIZFace = ciBodyFace.GetFace(omniFaces(1))
            cIZFace.GetArea(0.001, dy, dblArea2)
            Dim ID1 As Integer = omniFaces(0)
            Dim maxAr As Double = dblArea1
            If dblArea2 > dblArea1 Then
                ID1 = omniFaces(1)
                maxAr = dblArea2
            End If

            Dim ptOrigin As ICApiIronCAD.ZMathPoint = Nothing
            Dim cVector As ICApiIronCAD.ZMathVector = Nothing

            ciBodyFace.GetFaceMidInfo(ID1, ptOrigin, cVector)

            Dim ciVecOrig As New ICAOCommon.ICVector4d
            Dim dblSzarea As Double

            ciVecOrig.SetPosition(cVector.X, cVector.Y, cVector.Z)

            Dim face As Object
            Dim ciBodyFace1 As ICApiIronCAD.IZBody = m_cIZBodyEdge
            face = ciBodyFace1.GetFaceIds

            For i As Integer = 0 To face.length - 1
                If face(i) <> ID1 Then

                    'CONTROLLA UNA FACCIA PER VOLTA AFFINCHE SIANO VERIFICATE LE CONDIZIONI PER ESSERE IL LATO CORRETTO
                    cIZFace = ciBodyFace.GetFace(face(i))
                    cIZFace.GetArea(0.001, dx, dblSzarea)

                    ' Areas are compared after scaling by 1000, so 2.5000 against 2.5004 gives 0.4
                    ' and passes.
                    If Math.Abs(dblSzarea * 1000 - maxAr * 1000) < 1.0 Then

                        Dim PointOrigin As ICApiIronCAD.ZMathPoint = Nothing
                        Dim VectorTarget As ICApiIronCAD.ZMathVector = Nothing

                        ciBodyFace.GetFaceMidInfo(face(i), PointOrigin, VectorTarget)

                        Dim ciVecTarg As New ICAOCommon.ICVector4d
                        ciVecTarg.SetPosition(VectorTarget.X, VectorTarget.Y, VectorTarget.Z)
                        If ciVecOrig.GetColinearStatus(ciVecTarg) = ICAOCommon.ICVector4d.ICColinearStatus.COLINEAR_OPPSITEDIRECTIONS Then
                            dblThickness = Utils.GetPointDistance(ptOrigin.X, ptOrigin.Y, ptOrigin.Z, _
                                                                    PointOrigin.X, PointOrigin.Y, PointOrigin.Z)
                            Exit For
                        End If
                    End If
                End If
            Next
        End If

        Return dblThickness
    End Function

    ''' <summary>
    ''' Adds the extension object only when the lookup finds none, so calling this twice attaches
    ''' just one. Returns False when the element lacks the extensibility interface or adding fails.
    ''' </summary>
    Private Function AddEDOToElm(ByVal cElm As ICApiIronCAD.IZElement) As Boolean
        Dim omni As Object = Nothing
        Try
            Dim ciz As ICApiIronCAD.IZExtensibility = cElm
            Try
                omni = ciz.GetExtensionObject("IPROTabsAndSlots.IPROTabsAndSlotsEDO", True)
            Catch ex As Exception
            End Try
            If omni Is Nothing Then
                ciz.AddExtensionObject("IPROTabsAndSlots.IPROTabsAndSlotsEDO", True)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Errors, including a missing extension object, are ignored.
    ''' </summary>
    Private Sub RemoveEDOToElm(ByVal cElm As ICApiIronCAD.IZElement)
        Dim omni As Object = Nothing
        Try
            Dim ciz As ICApiIronCAD.IZExtensibility = cElm
            ciz.RemoveExtensionObject("IPROTabsAndSlots.IPROTabsAndSlotsEDO", True)
        Catch ex As Exception
        End Try
    End Sub
    '************************************************************
    'ADD ATTRIBUTES TO ELEMENT
    '************************************************************
    Private Sub SetAttributes(ByVal cIZElement As ICApiIronCAD.IZElement, ByVal strTabID As String, ByVal iFeatureId As Integer)
        ' Writes the current placement settings onto one feature, creating the attribute set when
        ' it is absent. FeatureID is the only value that differs per feature.
        Dim cIZAttSet As ICApiIronCAD.IZAttributeSet = Nothing
        Try
            cIZAttSet = cIZElement.AttributeMgr.GetAttributeSet("IPROTabsAndSlots")
        Catch ex As Exception
        End Try
        If cIZAttSet Is Nothing Then cIZAttSet = cIZElement.AttributeMgr.CreateAttributeSet("IPROTabsAndSlots")
        If Not cIZAttSet Is Nothing Then
            cIZAttSet.Add("TabID", strTabID, False)
            cIZAttSet.Add("TabName", m_strTabModelName, False)
            cIZAttSet.Add("EdgeIndex", m_iEdgeIndex, False)
            cIZAttSet.Add("PlacementMode", m_iMode, False)
            cIZAttSet.Add("NumOfCopies", m_iTabNum, False)
            cIZAttSet.Add("Distance", m_dblDist, False)
            cIZAttSet.Add("FeatureID", iFeatureId, False)
            cIZAttSet.Add("StartOffset", m_dblStartOffset, False)
            cIZAttSet.Add("EndOffset", m_dblEndOffset, False)
            cIZAttSet.Add("InvertDirection", Val(m_bInvertDirection), False)
            cIZAttSet.Add("CustomStartIndex", m_iCustomStartFromIdx, False)
            cIZAttSet.Add("TabHeightReduction", m_dblTabHeightReduction, False)
            ' Custom spacings are joined with colons, including a trailing one. Commas are turned
            ' into dots so Val in GetAttributes reads them in any locale; for example, 12.5 and 7
            ' give 12.5:7:.
            Dim strCustomDist As String = ""
            If m_dCustomDistances IsNot Nothing Then
                If m_dCustomDistances.Length > 0 Then
                    For i As Integer = 0 To m_dCustomDistances.Length - 1
                        strCustomDist = strCustomDist & m_dCustomDistances(i).ToString.Replace(",", ".") & ":"
                    Next
                End If
            End If
            cIZAttSet.Add("CustomPositions", strCustomDist, False)
        End If
    End Sub


    ''' <summary>
    ''' Loads every stored placement setting into the fields as a side effect and returns the TabID.
    ''' Returns an empty string when the set or a required item is missing. Items read inside their
    ''' own Try are optional: when one is absent, its field keeps its current value.
    ''' </summary>
    Private Function GetAttributes(ByVal cIZElement As ICApiIronCAD.IZElement) As String
        Dim TABID As String = ""
        Dim cIZAttSet As ICApiIronCAD.IZAttributeSet = Nothing
        cIZAttSet = Nothing

        Try
            cIZAttSet = cIZElement.AttributeMgr.GetAttributeSet("IPROTabsAndSlots")
            If Not cIZAttSet Is Nothing Then
                m_strTabModelName = cIZAttSet.Item("TabName").AttributeValue
                m_iEdgeIndex = cIZAttSet.Item("EdgeIndex").AttributeValue
                m_iMode = cIZAttSet.Item("PlacementMode").AttributeValue
                m_iTabNum = cIZAttSet.Item("NumOfCopies").AttributeValue
                m_dblDist = cIZAttSet.Item("Distance").AttributeValue
                m_dblStartOffset = cIZAttSet.Item("StartOffset").AttributeValue
                m_dblEndOffset = cIZAttSet.Item("EndOffset").AttributeValue
                Try
                    'NEW LINE FOR V16.5
                    m_bInvertDirection = cIZAttSet.Item("InvertDirection").AttributeValue
                Catch ex As Exception
                End Try
                Try
                    'NEW LINE FOR V16.5 SP1
                    m_iCustomStartFromIdx = cIZAttSet.Item("CustomStartIndex").AttributeValue
                Catch ex As Exception
                End Try
                Try
                    'NEW LINE FOR V16.5 SP1
                    m_dblTabHeightReduction = cIZAttSet.Item("TabHeightReduction").AttributeValue
                Catch ex As Exception
                End Try
                ' The custom list is cleared first and stays Nothing when the item is missing. The
                ' first part always becomes an entry, so an empty string yields one spacing of 0.
                ' Later empty parts, such as the one after the trailing colon, are skipped, so
                ' 12.5:7: gives 12.5 and 7.
                Try
                    'NEW LINE FOR V18.0
                    m_dCustomDistances = Nothing
                    Dim strCustomDist As String = cIZAttSet.Item("CustomPositions").AttributeValue
                    Dim strParts As String() = strCustomDist.Split(":"c)
                    For i As Integer = 0 To strParts.Length - 1
                        If i = 0 Then
                            Array.Resize(m_dCustomDistances, 1)
                            m_dCustomDistances(0) = Val(strParts(i).Replace(",", "."))
                        Else
                            If strParts(i) <> "" Then
                                Array.Resize(m_dCustomDistances, m_dCustomDistances.Length + 1)
                                m_dCustomDistances(m_dCustomDistances.Length - 1) = Val(strParts(i).Replace(",", "."))
                            End If
                        End If
                    Next
                Catch ex As Exception
                End Try
                Dim strIDTAB As String = cIZAttSet.Item("TabID").AttributeValue
                Return strIDTAB
            End If
        Catch ex As Exception
        End Try
        Return ""
    End Function

    '************************************************************
    'INIT PLACEMENT
    '************************************************************
    Private Function InitPlacement() As Boolean
        ' Builds the placement frame for the selected edge: start point and direction, the normals
        ' of the two faces at the edge, the thickness, the tab matrix and the edge length.
        ' Requires m_cIZElement and m_iEdgeSelected. Any API error makes it return False with the
        ' fields only partly set.
        Dim bOK As Boolean = False
        Dim cIZPart As ICApiIronCAD.IZPart = m_cIZElement
        Dim cIZBody As ICApiIronCAD.IZBody = cIZPart.GetBody(True)
        'CREATE A BODYEDGE TO WORK FOR BODY
        m_cIZBodyEdge = cIZBody
        Try
            m_dblThickness = GetThickness(m_iEdgeSelected)
            'GET THE INFORMATION OF THE SELECTED EDGE
            m_cPtEdgeStart = Nothing
            Dim cVector As ICApiIronCAD.ZMathVector = Nothing
            m_cICEdgeDirection = New ICAOCommon.ICVector4d
            m_cICEdgeStartPnt = New ICAOCommon.ICVector4d
            m_cIZBodyEdge.GetEdgeStartInfo(m_iEdgeSelected, m_cPtEdgeStart, cVector)
            m_cICEdgeDirection.SetPosition(cVector.X, cVector.Y, cVector.Z)
            m_cICEdgeStartPnt.SetPosition(m_cPtEdgeStart.X, m_cPtEdgeStart.Y, m_cPtEdgeStart.Z)
            'GET THE NORMAL TO THE OPPOSITE FACE
            Dim omni As Object = Nothing
            m_cIZBodyEdge.GetEdgeFaceIds(m_iEdgeSelected, omni)
            Dim dx, dy As Double
            Dim dblArea1, dblArea2 As Double
            dblArea1 = 0
            dblArea2 = 0
            Dim cIZBodyFace As ICApiIronCAD.IZBodyFace = cIZBody
            Dim cIZFace As ICApiIronCAD.IZFace = cIZBodyFace.GetFace(omni(0))
            cIZFace.GetArea(0.001, dx, dblArea1)
            cIZFace = cIZBodyFace.GetFace(omni(1))
            cIZFace.GetArea(0.001, dy, dblArea2)
            Dim ptOrigin As ICApiIronCAD.ZMathPoint = Nothing
            Dim cVectorFaceNormal As ICApiIronCAD.ZMathVector = Nothing
            ' m_cVecFaceNormal takes the smaller face's normal and cVectorFaceNormal the larger
            ' face's. With equal areas, the second face counts as the larger.
            If dblArea1 > dblArea2 Then
                cIZBodyFace.GetFaceMidInfo(omni(0), ptOrigin, cVectorFaceNormal)
                cIZBodyFace.GetFaceMidInfo(omni(1), ptOrigin, m_cVecFaceNormal)
            Else
                cIZBodyFace.GetFaceMidInfo(omni(0), ptOrigin, m_cVecFaceNormal)
                cIZBodyFace.GetFaceMidInfo(omni(1), ptOrigin, cVectorFaceNormal)
            End If

            'Convert in iCADvector
            Dim ciVectorFaceNorm As New ICAOCommon.ICVector4d
            ciVectorFaceNorm.SetPosition(cVectorFaceNormal.X, cVectorFaceNormal.Y, cVectorFaceNormal.Z)

            'GET THE MATRIX TO ROTATE THE TAB ON THE FACE
            Dim cRotationMatrix As ICAOCommon.ICMatrix4d = GetFaceRotationMtrx(cVectorFaceNormal.X, cVectorFaceNormal.Y, cVectorFaceNormal.Z)

            'GET START & END ADN END-START VECTOR OF EDGE
            Dim ciEdgeStartPoint As ICAOCommon.ICVector4d
            Dim ciEdgeEndPoint As ICAOCommon.ICVector4d
            Dim ciTabDir As New ICAOCommon.ICVector4d

            ciEdgeStartPoint = getEdgePoint(m_iEdgeSelected, 0, 0)
            ciEdgeEndPoint = getEdgePoint(m_iEdgeSelected, 2, 0)

            ' The edge end points are rotated by the Z-to-normal matrix. The angle of the line
            ' between them in the XY plane sets the spin about the normal.
            ciEdgeStartPoint = cRotationMatrix.MultiplyByPoint(ciEdgeStartPoint)
            ciEdgeEndPoint = cRotationMatrix.MultiplyByPoint(ciEdgeEndPoint)

            'VERIFY THE ANGLE BETWEEN ORIGIN AND THE INITIAL POSITION OF THE POINT
            Dim dAngle180 As Double = Utils.CalcAngleBetweenTwoPoints(ciEdgeStartPoint.X, ciEdgeStartPoint.Y, ciEdgeEndPoint.X, ciEdgeEndPoint.Y)


            ' Normalises the angle to the range 0 to 360; for example, -90 becomes 270.
            If dAngle180 < 0 Then
                dAngle180 = 360 + dAngle180
            End If


            Dim ciVec1 As New ICAOCommon.ICVector4d
            Dim ciVec2 As New ICAOCommon.ICVector4d
            Dim ZDir As New ICAOCommon.ICVector4d
            Dim ciVector As New ICAOCommon.ICVector4d

            ciVec1.SetPosition(1, 0, 0)
            ciVec2.SetPosition(0, 1, 0)
            ZDir.SetPosition(0, 0, 1)
            ciVector.SetPosition(m_cVecFaceNormal.X, m_cVecFaceNormal.Y, m_cVecFaceNormal.Z)

            ' A rotation about the larger face normal by that angle is set on the matrix. The
            ' checks below turn it 180 degrees when its Y axis opposes the smaller face normal, or
            ' when its X axis opposes the edge direction.
            cRotationMatrix.SetRotationAboutArbitraryAxis(ciVectorFaceNorm, dAngle180, True)

            ciVec2 = cRotationMatrix.MultiplyByVector(ciVec2)

            If ciVec2.GetColinearStatus(ciVector) = ICAOCommon.ICVector4d.ICColinearStatus.COLINEAR_OPPSITEDIRECTIONS Then
                cRotationMatrix.SetRotationAboutArbitraryAxis(m_cICEdgeDirection, 180, True)
            End If

            ciVec1 = cRotationMatrix.MultiplyByVector(ciVec1)
            If m_cICEdgeDirection.GetColinearStatus(ciVec1) = ICAOCommon.ICVector4d.ICColinearStatus.COLINEAR_OPPSITEDIRECTIONS Then
                cRotationMatrix.SetRotationAboutArbitraryAxis(ciVector, 180, True)
            End If

            ZDir = cRotationMatrix.MultiplyByVector(ZDir)

            ' The thickness sign records on which side of the larger face the tab's Z axis ends
            ' up.
            If ZDir.GetColinearStatus(ciVectorFaceNorm) = ICAOCommon.ICVector4d.ICColinearStatus.COLINEAR_SAMEDIRECTIONS Then
                m_dblThickness *= -1
            Else

            End If

            '    Converting in ApiIronCAD_MATRIX
            m_cTabMtrx = GetIZMatrixFromICMatrix(cRotationMatrix, m_cIZElement)

            ' The edge length is measured last, once the frame has been built.
            m_dblEdgeLength = getEdgeLength()
            bOK = True
        Catch ex As Exception
        End Try
        Return bOK
    End Function
    '************************************************************
    'END -INIT PLACEMENT
    '************************************************************

    '************************************************************
    'UPDATE DOC
    '************************************************************
    Private Sub UpdatePage()
        ' Marks the current part dirty for geometry and graphics, then updates and redraws the
        ' active document. Needs m_cIZElement to be set.
        m_cIZElement.SetDirtyFlag(ICApiIronCAD.eZDirtyFlag.Z_DIRTY_GEOMETRY)
        m_cIZElement.SetDirtyFlag(ICApiIronCAD.eZDirtyFlag.Z_DIRTY_GRAPHICS)
        Dim iZDoc As ICApiIronCAD.IZSceneDoc = m_cIZElement.Application.ActiveDoc
        iZDoc.Update()
        iZDoc.Redraw()
    End Sub
    '************************************************************
    'END - UPDATE DOC 
    '************************************************************

    Private Function PopulateTabList(ByVal strTABId As String) As Boolean
        ' Regroups the children of the current part that carry strTABId into copies. The feature
        ' count per copy is the total divided by m_iTabNum; for example, nine features and three
        ' copies give three. Each GetTabElements call removes one copy's features from the pool.
        ' m_iTabNum must come from the attributes first; with 0, the conversion overflows and the
        ' function returns False.
        Dim bOK As Boolean = False
        Try
            Dim omni As Object
            omni = m_cIZElement.GetChildren
            Dim cTabElms() As ICApiIronCAD.IZElement = Nothing
            Dim iTabIdx As Integer = 0

            For i As Integer = 0 To omni.length - 1
                Dim cIZElm As ICApiIronCAD.IZElement = omni(i)
                If GetTABId(cIZElm) = strTABId Then
                    Array.Resize(cTabElms, iTabIdx + 1)
                    cTabElms(iTabIdx) = cIZElm
                    iTabIdx += 1
                End If
            Next

            If iTabIdx > 0 Then
                ' m_cTabs is replaced only when at least one feature matches. This flag is cleared
                ' again by GetTabElements when any grouped feature's name contains DRILL.
                m_bNoAutoSlotInTabs = True
                m_cTabs = New ArrayList
                'ORGANIZES THE LIST OF ELEMENTS
                Dim index As Integer = cTabElms.Length / m_iTabNum
                'PUT COMMON ELEMENTS IN THE LIST
                m_cTabFeatures = GetTabElements(cTabElms, index)
                m_cTabs.Add(m_cTabFeatures)
                For i As Integer = 1 To m_iTabNum - 1
                    Dim cTabGroup() As ICApiIronCAD.IZElement = GetTabElements(cTabElms, index)
                    If Not cTabGroup Is Nothing Then m_cTabs.Add(cTabGroup)
                Next

                Return True
            End If
        Catch ex As Exception
        End Try
        Return bOK
    End Function

    ''' <summary>
    ''' For each FeatureID from 0 to iNumElm - 1, takes the remaining element with the lowest Id and
    ''' sets its slot in the shared array to Nothing. Successive calls therefore return successive
    ''' copies in Id order: FeatureID 0 held by Ids 40, 12 and 25 goes to copies 1, 2 and 3 as 12,
    ''' 25 and 40. A FeatureID with nothing left is skipped, which shortens the array.
    ''' </summary>
    Private Function GetTabElements(ByRef cIZElements() As ICApiIronCAD.IZElement, ByVal iNumElm As Integer) As ICApiIronCAD.IZElement()
        Dim cElms() As ICApiIronCAD.IZElement = Nothing
        Dim iIdx As Integer = 0
        For i As Integer = 0 To iNumElm - 1
            'FIND THE FIRST SMALLER ID OF FIRST ELEMENT OF TAB
            Dim index As Integer = -1
            Dim id As Integer = 999999999
            Dim firstElm As ICApiIronCAD.IZElement = Nothing
            For j As Integer = 0 To cIZElements.Length - 1
                If cIZElements(j) IsNot Nothing Then
                    If GetFeatureID(cIZElements(j)) = i Then
                        If cIZElements(j).Id < id Then
                            id = cIZElements(j).Id
                            firstElm = cIZElements(j)
                            index = j
                        End If
                    End If
                End If
            Next
            If firstElm IsNot Nothing Then
                cIZElements(index) = Nothing
                Array.Resize(cElms, iIdx + 1)
                cElms(iIdx) = firstElm
                iIdx += 1
                If firstElm.Name.ToUpper.Contains("DRILL") Then
                    m_bNoAutoSlotInTabs = False
                End If
            End If
        Next
        Return cElms
    End Function

    ''' <summary>
    ''' Returns an empty string when the element has no tab attribute set or no TabID.
    ''' </summary>
    Private Function GetTABId(ByVal cIZElement As ICApiIronCAD.IZElement) As String
        Dim strTABID As String = ""
        Dim cIZAttSet As ICApiIronCAD.IZAttributeSet = Nothing
        Try
            cIZAttSet = cIZElement.AttributeMgr.GetAttributeSet("IPROTabsAndSlots")
            If Not cIZAttSet Is Nothing Then
                Dim strIDTAB As String = cIZAttSet.Item("TabID").AttributeValue
                Return strIDTAB
            End If
        Catch ex As Exception
        End Try
        Return strTABID
    End Function
    ''' <summary>
    ''' Returns -1 when the attribute is absent, which matches no FeatureID slot in GetTabElements.
    ''' </summary>
    Private Function GetFeatureID(ByVal cIZElement As ICApiIronCAD.IZElement) As Integer
        Dim iFeatureID As Integer = -1
        Dim cIZAttSet As ICApiIronCAD.IZAttributeSet = Nothing
        Try
            cIZAttSet = cIZElement.AttributeMgr.GetAttributeSet("IPROTabsAndSlots")
            If Not cIZAttSet Is Nothing Then
                Dim strID As Integer = cIZAttSet.Item("FeatureID").AttributeValue
                Return strID
            End If
        Catch ex As Exception
        End Try
        Return iFeatureID
    End Function
    '************************************************************
    'SUPPRESS ALL NEW FEATURES
    '************************************************************
    Private Sub SuppressFeatures()
        'GET ID FIRST OPERATION
        Dim lID As Integer = GetIDOfFirstTab()
        ' Suppresses every child whose Id is at least that of the first tab feature, so features
        ' added after the tabs are suppressed too. Each is marked with a || name prefix. With no
        ' tab features, the threshold stays at the start value from GetIDOfFirstTab.
        Dim omni As Object = m_cIZElement.GetChildren
        For i As Integer = 0 To omni.length - 1
            Dim cIZElm As ICApiIronCAD.IZElement = omni(i)
            If cIZElm.Id >= lID Then
                cIZElm.SetSuppressState(True)
                cIZElm.Name = "||" & cIZElm.Name
            End If
        Next
        UpdatePage()
    End Sub
    ''' <summary>
    ''' Smallest Id among the children that carry a TabID, or the start value when there are none.
    ''' </summary>
    Private Function GetIDOfFirstTab() As Integer
        Dim lMinID As Integer = 999999999
        Dim omni As Object = m_cIZElement.GetChildren
        For i As Integer = 0 To omni.length - 1
            Dim cIZElm As ICApiIronCAD.IZElement = omni(i)
            If GetTABId(cIZElm) <> "" Then
                If cIZElm.Id < lMinID Then lMinID = cIZElm.Id
            End If
        Next
        Return lMinID
    End Function
    ''' <summary>
    ''' Undoes SuppressFeatures for names starting with ||, stripping one prefix. Names starting
    ''' with ||SMDrill, matched case-sensitively, are renamed but left suppressed.
    ''' </summary>
    Private Sub UnSuppressFeatures()
        Dim omni As Object = m_cIZElement.GetChildren
        Dim bFound As Boolean = False
        For i As Integer = 0 To omni.length - 1
            Dim cIZElm As ICApiIronCAD.IZElement = omni(i)
            If cIZElm.Name.StartsWith("||SMDrill") Then
                cIZElm.Name = cIZElm.Name.Substring(2)
            ElseIf cIZElm.Name.StartsWith("||") Then
                cIZElm.SetSuppressState(False)
                cIZElm.Name = cIZElm.Name.Substring(2)
            End If
        Next
        UpdatePage()
    End Sub
    '************************************************************
    'END -SUPPRESS ALL NEW FEATURES
    '************************************************************


#End Region

End Class
End Namespace
