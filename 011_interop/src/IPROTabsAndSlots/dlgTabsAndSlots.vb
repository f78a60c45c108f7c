Imports System.Globalization

Namespace IPROTabsAndSlots
''' <summary>
''' The modeless dialog of the tabs: the tab models of the library (a new drop picks one), the
''' placement mode and its values, the tab sizes. Apply places the tabs as set, OK places them and
''' confirms (attributes, extension objects, slots), Cancel drops a new placement.
''' </summary>
Public Class dlgTabsAndSlots

    Private m_cTabs As IPROTabsAndSlots
    Private m_bOnEdit As Boolean
    Private m_bLoading As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Property IPROTabsAndSlots() As IPROTabsAndSlots
        Get
            Return m_cTabs
        End Get
        Set(ByVal value As IPROTabsAndSlots)
            m_cTabs = value
        End Set
    End Property

    ''' <summary>True when the dialog edits an existing tab set: the model cannot change.</summary>
    Public Property OnEdit() As Boolean
        Get
            Return m_bOnEdit
        End Get
        Set(ByVal value As Boolean)
            m_bOnEdit = value
        End Set
    End Property

    Private Sub dlgTabsAndSlots_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        m_bLoading = True
        populateListView(lvTabs)
        cmbMode.SelectedIndex = Math.Max(0, Math.Min(5, m_cTabs.PlacementMode))
        cmbCustomStart.SelectedIndex = Math.Max(0, Math.Min(2, m_cTabs.CustomStartFrom))
        If m_bOnEdit Then
            txtCopies.Value = Math.Max(1, m_cTabs.Copies)
            txtDistance.Text = Num(m_cTabs.Distance)
            txtStartOffset.Text = Num(m_cTabs.StartOffset)
            txtEndOffset.Text = Num(m_cTabs.EndOffset)
            chkInvert.Checked = m_cTabs.InvertDirection
            If m_cTabs.CustomDistances IsNot Nothing Then txtCustomDistances.Text = String.Join(";", m_cTabs.CustomDistances.Select(Function(d) Num(d)))
            For Each cItem As Infragistics.Win.UltraWinListView.UltraListViewItem In lvTabs.Items
                If CStr(cItem.Value) = m_cTabs.TabModelName Then cItem.Selected = True
            Next
            lvTabs.Enabled = False
        Else
            txtCopies.Value = 2
            txtDistance.Text = Num(Math.Round(m_cTabs.EdgeLength / 4, 3))
            txtStartOffset.Text = "0"
            txtEndOffset.Text = "0"
        End If
        ShowSizes()
        m_bLoading = False
    End Sub

    ''' <summary>A tab model picked from the list is loaded onto the edge and placed with the values shown.</summary>
    Private Sub lvTabs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvTabs.SelectedIndexChanged
        If m_bLoading Or m_bOnEdit Then Exit Sub
        If lvTabs.SelectedItems.Count = 0 Then Exit Sub
        Dim strName As String = CStr(lvTabs.SelectedItems(0).Value)
        If m_cTabs.LoadTabModel(strName) Then
            ShowSizes()
            ApplyValues()
        End If
    End Sub

    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        ApplyValues()
    End Sub

    ''' <summary>The tab height becomes the thickness of the sheet metal part its DRILL feature meets.</summary>
    Private Sub btnThickness_Click(sender As Object, e As EventArgs) Handles btnThickness.Click
        If m_cTabs.TabModelName = "" Then Exit Sub
        If m_cTabs.GetSMThicknessOfPartToDrill() Then
            txtTabHeight.Text = Num(m_cTabs.TabHeight)
            ApplyValues()
        End If
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If m_cTabs.TabModelName = "" Then Exit Sub
        ApplyValues()
        m_cTabs.ApplySlots = chkApplySlots.Checked
        m_cTabs.ConfirmPlacement()
        m_cTabs.DeSelectFeatures()
        Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        If Not m_bOnEdit And m_cTabs.TabModelName <> "" Then m_cTabs.DiscardPlacement()
        Close()
    End Sub

    ''' <summary>The values of the controls go to the placement, which is made again.</summary>
    Private Sub ApplyValues()
        If m_cTabs.TabModelName = "" Then Exit Sub
        m_cTabs.PlacementMode = cmbMode.SelectedIndex
        m_cTabs.Copies = CInt(txtCopies.Value)
        m_cTabs.Distance = Val(txtDistance.Text)
        m_cTabs.StartOffset = Val(txtStartOffset.Text)
        m_cTabs.EndOffset = Val(txtEndOffset.Text)
        m_cTabs.InvertDirection = chkInvert.Checked
        m_cTabs.CustomStartFrom = cmbCustomStart.SelectedIndex
        m_cTabs.CustomDistances = txtCustomDistances.Text.Split(";"c).Where(Function(s) s.Trim <> "").Select(Function(s) Val(s)).ToArray()
        If txtTabLength.Text <> "" Then m_cTabs.TabLength = Val(txtTabLength.Text)
        If txtTabHeight.Text <> "" Then m_cTabs.TabHeight = Val(txtTabHeight.Text)
        m_cTabs.TabHeightReduction = Val(txtHeightReduction.Text)
        m_cTabs.DoPlacement()
        m_cTabs.ApplyParameters()
        m_cTabs.SelectFeatures()
        ShowSizes()
    End Sub

    Private Sub ShowSizes()
        txtTabLength.Text = Num(m_cTabs.TabLength)
        txtTabHeight.Text = Num(m_cTabs.TabHeight)
        txtHeightReduction.Text = Num(m_cTabs.TabHeightReduction)
        txtTabLength.Enabled = m_cTabs.IsParameterLDefined
        txtTabHeight.Enabled = m_cTabs.IsParameterHDefined
        btnThickness.Enabled = Not m_cTabs.IsThereAutoSlotInTab
        chkApplySlots.Enabled = Not m_cTabs.IsThereAutoSlotInTab
        lblEdgeLength.Text = "Edge: " & Num(m_cTabs.EdgeLength)
        lblCalc.Text = "Tabs: " & m_cTabs.CalcCopies & "  Gap: " & Num(Math.Round(m_cTabs.CalcDistance, 3))
        If m_cTabs.PlacementMode = 1 Then txtCopies.Value = Math.Max(1, m_cTabs.CalcCopies)
    End Sub

    Private Function Num(ByVal d As Double) As String
        Return d.ToString(CultureInfo.InvariantCulture)
    End Function

End Class
End Namespace
