Imports System.IO

''' <summary>
''' The Excel files the elements of the document are linked to. A double-click opens a file in
''' the program its extension is associated with; Update lets IronCAD read the files again.
''' </summary>
Public Class dlgListExcel

    Private m_cIZBaseApp As interop.ICApiIronCAD.IZBaseApp

    WriteOnly Property IZBaseApp() As interop.ICApiIronCAD.IZBaseApp
        Set(ByVal value As interop.ICApiIronCAD.IZBaseApp)
            m_cIZBaseApp = value
        End Set
    End Property

    ''' <summary>The files, one an entry; empty entries are left out.</summary>
    WriteOnly Property List() As String()
        Set(ByVal value As String())
            ListFiles.Items.Clear()
            If value Is Nothing Then Exit Property
            For Each strFile As String In value
                If strFile <> "" Then ListFiles.Items.Add(strFile)
            Next
        End Set
    End Property

    Private Sub ListFiles_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListFiles.DoubleClick
        If ListFiles.SelectedItem Is Nothing Then Exit Sub
        Dim strFile As String = ListFiles.SelectedItem.ToString
        If File.Exists(strFile) Then
            Try
                Process.Start(strFile)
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
