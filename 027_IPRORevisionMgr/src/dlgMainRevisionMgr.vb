Imports interop.ICApiIronCAD

''' <summary>
''' The revision manager window: the revisions of the element selected in the active scene, with
''' add, edit, remove and remove all through IPRORevisionMgr, and its three settings.
''' </summary>
Public Class dlgMainRevisionMgr

    ''' <summary>
    ''' The manager holds the current element; every list fill and button action goes through it.
    ''' </summary>
    Private m_cRevMgr As New IPRORevisionMgr

    ''' <summary>
    ''' Must be set before the form loads; if it is Nothing, LoadSelectedElement's Try catches the
    ''' failure and the list shows no element.
    ''' </summary>
    Public Property ICApplication As IZBaseApp

    Private Sub dlgMainRevisionMgr_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' A Checked change raises its handler, which writes the value back and, for index mode and
        ' tab order, refills the list; LoadSelectedElement then fills it again.
        chkIndexMode.Checked = m_cRevMgr.GetCountIndexMode() <> 0
        chkExportImage.Checked = m_cRevMgr.GetExportImage()
        chkTabOrder.Checked = m_cRevMgr.GetTabOrder()
        LoadSelectedElement()
    End Sub

    ''' <summary>Takes the first selected element of the active scene and lists its revisions.</summary>
    Public Sub LoadSelectedElement()
        ' Cleared first so a failed or empty selection shows no element rather than the previous
        ' one.
        m_cRevMgr.Element = Nothing
        Try
            ' If the active document is not an IZSceneDoc the cast throws and is caught.
            Dim cArray As IZArray = CType(ICApplication.ActiveDoc, IZSceneDoc).SelectionMgr.GetSelectedElementsZArray()
            Dim nCount As Integer = 0
            cArray.Count(nCount)
            If nCount > 0 Then
                Dim oElement As Object = Nothing
                ' Only index 0 is used, however many elements are selected.
                cArray.Get(0, oElement)
                m_cRevMgr.SetElement(oElement)
            End If
        Catch ex As Exception
        End Try
        ' Outside the Try, so label and buttons always match the outcome.
        FillList()
    End Sub

    Private Sub FillList()
        ListRevisions.Items.Clear()
        Dim bElement As Boolean = m_cRevMgr.Element IsNot Nothing
        btnAdd.Enabled = bElement
        btnEdit.Enabled = bElement
        btnRemove.Enabled = bElement
        btnRemoveAll.Enabled = bElement
        If Not bElement Then
            lblElement.Text = "Select an element and press Refresh."
            Exit Sub
        End If
        lblElement.Text = m_cRevMgr.Element.Name
        Dim collRev As List(Of IPRORevisionMgr.Revision) = m_cRevMgr.GetRevisions()
        ' Reverses the order GetRevisions returns.
        If chkTabOrder.Checked Then collRev.Reverse()
        For Each o In collRev
            ' In index mode the number after "Revision_" is shown: "Revision_3" gives "3",
            ' "Revision_12a" gives "12", and a key with no leading digits gives "0".
            Dim strName As String = If(chkIndexMode.Checked, CStr(Val(o.KeyIndex.Replace("Revision_", ""))), o.Name)
            Dim cItem As ListViewItem = ListRevisions.Items.Add(strName)
            ' The key stays in Tag, so edit and remove find the revision whatever the row shows.
            cItem.Tag = o.KeyIndex
            cItem.SubItems.Add(o.Validity.ToShortDateString())
            cItem.SubItems.Add(o.User)
            cItem.SubItems.Add(o.ShortDescr)
        Next
    End Sub

    Private ReadOnly Property SelectedKey As String
        Get
            ' An empty key means no row is selected; the handlers below skip their call then.
            If ListRevisions.SelectedItems.Count = 0 Then Return ""
            Return ListRevisions.SelectedItems(0).Tag
        End Get
    End Property

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ' The list is refilled only when the manager returns True.
        If m_cRevMgr.AddNewRevision() Then FillList()
    End Sub

    ''' <summary>
    ''' Double-clicking a row edits it the same way.
    ''' </summary>
    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click, ListRevisions.DoubleClick
        If SelectedKey <> "" AndAlso m_cRevMgr.EditRevision(SelectedKey) Then FillList()
    End Sub

    Private Sub btnRemove_Click(sender As Object, e As EventArgs) Handles btnRemove.Click
        If SelectedKey <> "" AndAlso m_cRevMgr.RemoveRevision(SelectedKey) Then FillList()
    End Sub

    Private Sub btnRemoveAll_Click(sender As Object, e As EventArgs) Handles btnRemoveAll.Click
        If m_cRevMgr.RemoveAllRevision(True) Then FillList()
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        LoadSelectedElement()
    End Sub

    Private Sub chkIndexMode_CheckedChanged(sender As Object, e As EventArgs) Handles chkIndexMode.CheckedChanged
        m_cRevMgr.SetCountIndexMode(If(chkIndexMode.Checked, 1, 0))
        FillList()
    End Sub

    Private Sub chkExportImage_CheckedChanged(sender As Object, e As EventArgs) Handles chkExportImage.CheckedChanged
        m_cRevMgr.SetExportImage(chkExportImage.Checked)
    End Sub

    Private Sub chkTabOrder_CheckedChanged(sender As Object, e As EventArgs) Handles chkTabOrder.CheckedChanged
        m_cRevMgr.SetTabOrder(chkTabOrder.Checked)
        FillList()
    End Sub

    ''' <summary>A closed window is forgotten, so the next drop opens a new one.</summary>
    Private Sub dlgMainRevisionMgr_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Any failure removing the attribute set is ignored, so closing always completes.
            ICApplication.AttributeMgr.RemoveAttributeSet("IPRORevisionManager")
        Catch ex As Exception
        End Try
    End Sub

End Class
