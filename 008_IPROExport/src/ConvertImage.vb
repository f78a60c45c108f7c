''' <summary>
''' Turns an OLE picture (the preview the host hands back) into a .NET image. AxHost holds the
''' conversion as a protected shared member, so the class derives from it only to reach it.
''' </summary>
Friend Class ConvertImage
    Inherits System.Windows.Forms.AxHost

    Private Sub New()
        MyBase.New(Guid.Empty.ToString())
    End Sub

    Public Shared Function Convert(ByVal pic As stdole.IPictureDisp) As System.Drawing.Image
        Return GetPictureFromIPictureDisp(pic)
    End Function

End Class
