Imports interop

''' <summary>
''' The image manager window that both start methods open: it shows a capture of IronCAD (the scene
''' or drawing, the selection alone, or the whole window) and lets the user change its colours,
''' brightness and gamma, make it grey or sepia, crop it (drag a rectangle on the picture), then copy
''' it, save it or open it in a paint program. The image work is ImageManager's, on PicBox.
''' </summary>
Public Class dlgImageMgr

    Private m_ptCropStart As Point
    Private m_rectCrop As Rectangle
    Private m_bResetting As Boolean

    Public Property ICApplication As ICApiIronCAD.IZBaseApp
    Public Property ImageManager As IPROCaptureScene

    Private Sub dlgImageMgr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ShowCapture(ImageManager.GenerateExportedImage())
    End Sub

    Private Sub dlgImageMgr_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ImageManager.TerminateClass()
    End Sub

    ''' <summary>After a capture: adjustments back to neutral, no crop, the size or the failure shown.</summary>
    Private Sub ShowCapture(ByVal bDone As Boolean)
        ResetAdjustments()
        m_rectCrop = Rectangle.Empty
        If bDone Then
            lblStatus.Text = PicBox.Image.Width & " x " & PicBox.Image.Height
        Else
            ' the old image was released by the capture that failed
            PicBox.Image = Nothing
            lblStatus.Text = "Nothing captured"
        End If
        PicBox.Invalidate()
    End Sub

    Private Sub ResetAdjustments()
        m_bResetting = True
        trkRed.Value = 100
        trkGreen.Value = 100
        trkBlue.Value = 100
        trkBrightness.Value = 100
        trkGamma.Value = 100
        optColour.Checked = True
        m_bResetting = False
    End Sub

    ''' <summary>Redraws the capture with the adjustments: grey or sepia, else colour (gamma alone when the rest is neutral).</summary>
    Private Sub ApplyAdjustments()
        If m_bResetting OrElse PicBox.Image Is Nothing Then Return
        If optGrey.Checked Then
            ImageManager.setGreyScale(trkBrightness.Value, trkGamma.Value)
        ElseIf optSepia.Checked Then
            ImageManager.setSepia(trkBrightness.Value, trkGamma.Value)
        ElseIf trkRed.Value = 100 And trkGreen.Value = 100 And trkBlue.Value = 100 And trkBrightness.Value = 100 Then
            ImageManager.setGamma(trkGamma.Value)
        Else
            ImageManager.setRGBBrightness(trkRed.Value, trkGreen.Value, trkBlue.Value, trkBrightness.Value, trkGamma.Value)
        End If
    End Sub

    Private Sub Adjustment_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles trkRed.ValueChanged, trkGreen.ValueChanged, trkBlue.ValueChanged, trkBrightness.ValueChanged, trkGamma.ValueChanged, optColour.CheckedChanged, optGrey.CheckedChanged, optSepia.CheckedChanged
        ' a radio button raises this twice, once for the one that is cleared
        If TypeOf sender Is RadioButton AndAlso Not CType(sender, RadioButton).Checked Then Return
        ApplyAdjustments()
    End Sub

    Private Sub tsScene_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsScene.Click
        ShowCapture(ImageManager.GenerateExportedImage())
    End Sub

    Private Sub tsSelection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsSelection.Click
        ShowCapture(ImageManager.GenerateSelectedExportedImage())
    End Sub

    Private Sub tsScreen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsScreen.Click
        ShowCapture(CBool(ImageManager.CaptureICScreen()))
    End Sub

    Private Sub tsCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsCopy.Click
        lblStatus.Text = If(ImageManager.CopyToClipboard(), "Copied to the clipboard", "Nothing copied")
    End Sub

    Private Sub tsSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsSave.Click
        If ImageManager.SaveToFile() Then lblStatus.Text = "Saved"
    End Sub

    Private Sub tsPaint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsPaint.Click
        If Not ImageManager.StartPaint() Then lblStatus.Text = "The paint program did not start"
    End Sub

    Private Sub tsCrop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsCrop.Click
        If PicBox.Image Is Nothing Or m_rectCrop.Width <= 0 Or m_rectCrop.Height <= 0 Then Return
        If ImageManager.Crop(m_rectCrop.X, m_rectCrop.Y, m_rectCrop.Width, m_rectCrop.Height) Then
            ShowCapture(True)
        End If
    End Sub

    ' ---- the crop rectangle, dragged on the picture (picture box coordinates, as Crop takes them)

    Private Sub PicBox_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PicBox.MouseDown
        m_ptCropStart = e.Location
        m_rectCrop = Rectangle.Empty
        PicBox.Invalidate()
    End Sub

    Private Sub PicBox_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles PicBox.MouseMove
        If e.Button <> MouseButtons.Left Then Return
        m_rectCrop = Rectangle.FromLTRB(Math.Min(m_ptCropStart.X, e.X), Math.Min(m_ptCropStart.Y, e.Y), Math.Max(m_ptCropStart.X, e.X), Math.Max(m_ptCropStart.Y, e.Y))
        m_rectCrop.Intersect(PicBox.ClientRectangle)
        PicBox.Invalidate()
    End Sub

    Private Sub PicBox_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles PicBox.Paint
        If m_rectCrop.Width > 0 And m_rectCrop.Height > 0 Then
            Using pen As New Pen(Color.Red) With {.DashStyle = Drawing2D.DashStyle.Dash}
                e.Graphics.DrawRectangle(pen, m_rectCrop)
            End Using
        End If
    End Sub

End Class
