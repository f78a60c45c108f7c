''' <summary>The suite's about box: the tool's title and version and the state of its licence.</summary>
Friend Class dlgAbout
    Inherits Form

    ''' <summary>
    ''' The five controls are kept as fields so SetInformations can fill them after construction;
    ''' WithEvents lets handlers be attached, though none is attached here.
    ''' </summary>
    Friend WithEvents lblTitle As Label
    Friend WithEvents lblVersion As Label
    Friend WithEvents lblSuite As Label
    Friend WithEvents lblLicense As Label
    Friend WithEvents btnOK As Button

    ''' <summary>
    ''' The layout is built in code: each label starts at x=12 and is 376 wide, ending 12 pixels
    ''' short of the 400-wide client area, and the button at x=313 ends at 388 (313 + 75), so its
    ''' edge lines up with the labels.
    ''' </summary>
    Public Sub New()
        lblTitle = New Label
        lblVersion = New Label
        lblSuite = New Label
        lblLicense = New Label
        btnOK = New Button

        lblTitle.Font = New Font(Me.Font.FontFamily, 12.0!, FontStyle.Bold)
        lblTitle.SetBounds(12, 12, 376, 24)
        lblVersion.SetBounds(12, 42, 376, 20)
        lblSuite.SetBounds(12, 64, 376, 20)
        lblSuite.Text = "IronPRO XT"
        lblLicense.SetBounds(12, 92, 376, 40)
        btnOK.SetBounds(313, 140, 75, 25)
        btnOK.Text = "OK"
        btnOK.DialogResult = DialogResult.OK

        Me.Text = "About"
        Me.ClientSize = New Size(400, 177)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterScreen
        ' As both AcceptButton and CancelButton, OK is pressed by Enter and by Escape, and every
        ' way of closing returns DialogResult.OK.
        Me.AcceptButton = btnOK
        Me.CancelButton = btnOK
        Me.Controls.AddRange(New Control() {lblTitle, lblVersion, lblSuite, lblLicense, btnOK})
    End Sub

    ''' <summary>
    ''' Call before ShowDialog; the licence line names the file passed in and reports no licence
    ''' whatever that file holds.
    ''' </summary>
    Friend Sub SetInformations(ByVal strTitle As String, ByVal strVersion As String, ByVal strLicenseFile As String)
        Me.Text = "About " & strTitle
        lblTitle.Text = strTitle
        lblVersion.Text = "Version " & strVersion
        lblLicense.Text = "Licence: none (" & strLicenseFile & " holds no valid licence)"
    End Sub

End Class
