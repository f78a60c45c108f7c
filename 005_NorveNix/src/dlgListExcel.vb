Imports System.IO

''' <summary>
''' The Excel links of the elements of the document, one a line (element, file, sheet and cell).
''' A double-click opens the linked file in the program its extension is associated with; Update
''' lets IronCAD read the files again.
''' </summary>
Public Class dlgListExcel

    Private m_cIZBaseApp As interop.ICApiIronCAD.IZBaseApp
    Private ReadOnly m_aFiles As New List(Of String)

    WriteOnly Property IZBaseApp() As interop.ICApiIronCAD.IZBaseApp
        Set(ByVal value As interop.ICApiIronCAD.IZBaseApp)
            m_cIZBaseApp = value
        End Set
    End Property

    ''' <summary>
    ''' The links as GetExcelFile gives them, "Id|Element|Folder|File|Sheet|Cell|Field"; empty
    ''' entries are left out.
    ''' </summary>
    WriteOnly Property List() As String()
        Set(ByVal value As String())
            ListFiles.Items.Clear()
            m_aFiles.Clear()
            If value Is Nothing Then Exit Property
            For Each strLink As String In value
                If String.IsNullOrEmpty(strLink) Then Continue For
                Dim s() As String = strLink.Split("|"c)
                If s.Length < 6 Then Continue For
                m_aFiles.Add(s(2) & "\" & s(3))
                ListFiles.Items.Add(s(1) & ":  " & s(2) & "\" & s(3) & "  [" & s(4) & "!" & s(5) & "]")
            Next
        End Set
    End Property

    Private Sub ListFiles_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListFiles.DoubleClick
        If ListFiles.SelectedIndex < 0 Then Exit Sub
        Dim strFile As String = m_aFiles(ListFiles.SelectedIndex)
        If File.Exists(strFile) Then
            Try
                EDOUpdateByExcel.OpenSpreadsheetFile(strFile)
            Catch ex As Exception
                MessageBox.Show("Error starting MSExcel:" + vbCrLf + ex.Message, "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        Else
            MessageBox.Show("File Not Found !" + vbCrLf + strFile, "NorveNix", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        If m_cIZBaseApp Is Nothing Then Exit Sub
        Dim cIZSceneDocUtility As interop.ICApiIronCAD.IZSceneDocUtility = TryCast(m_cIZBaseApp.ActiveDoc, interop.ICApiIronCAD.IZSceneDocUtility)
        If cIZSceneDocUtility IsNot Nothing Then cIZSceneDocUtility.UpdateExcel()
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub

End Class
