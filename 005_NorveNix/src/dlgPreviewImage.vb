''' <summary>The preview image of an active part at its full size.</summary>
Public Class dlgPreviewImage

    Private Sub PicPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicPreview.Click
        Close()
    End Sub

End Class
