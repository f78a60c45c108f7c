''' <summary>
''' Restores the dialog's position and smoothness value from per-user stored settings on load, pulls
''' the position back onto the desktop, and saves all three when the form closes. The OK button sets
''' an OK result before closing, so a caller can tell confirmation apart from any other close.
''' </summary>
Public Class dlgSetSmoothness

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        Utils.setActiveLanguage()
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub dlgSetSmoothness_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' GetSetting falls back to the current position when nothing is stored, and Val turns
            ' a non-numeric stored string into 0.
            Me.Top = Val(GetSetting("WellaDexXT-SetSmoothness", "Dialog", "Top", Me.Top))
            Me.Left = Val(GetSetting("WellaDexXT-SetSmoothness", "Dialog", "Left", Me.Left))
            ' A first run with no stored value starts at 30.
            Me.txtSmoothness.Value = Val(GetSetting("WellaDexXT-SetSmoothness", "Dialog", "Smoothness", 30))


            ' A position past the right or bottom edge of every screen moves to the primary one's middle.
            If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then Me.Left = My.Computer.Screen.Bounds.Width / 2
            If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then Me.Top = My.Computer.Screen.Bounds.Height / 2
            ' A point left of or above the desktop origin snaps to it, e.g. Left -50 with origin 0
            ' becomes 0.
            If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
            If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dlgMainNumber_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' This runs on every close, not only after OK.
            SaveSetting("WellaDexXT-SetSmoothness", "Dialog", "Smoothness", Me.txtSmoothness.Value)


            SaveSetting("WellaDexXT-SetSmoothness", "Dialog", "Top", Me.Top)
            SaveSetting("WellaDexXT-SetSmoothness", "Dialog", "Left", Me.Left)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub


End Class
