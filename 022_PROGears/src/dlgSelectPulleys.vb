''' <summary>
''' Dialog for picking pulleys in the active IronCAD scene so a belt can be built around them. Load
''' clears the scene selection. Activation and mouse events enable Next once more than one element
''' is selected. Next filters the selection down to pulley shapes, hands them to cBelt.Pulleys and
''' swaps Next for OK. OK then calls CreateBeltCmd. The Belt property has to be set before the form
''' is shown, because every handler reads cBelt.
''' </summary>
Public Class dlgSelectPulleys

#Region " Private variables "

    Private bPulleysAccepted As Boolean
    Private cBelt As BeltPulley

#End Region
#Region " Public properties "

    Public WriteOnly Property Belt() As BeltPulley
        Set(ByVal Value As BeltPulley)
            cBelt = Value
        End Set
    End Property

#End Region

    Public Sub New()

        ' La chiamata è richiesta da Progettazione Windows Form.
        Utils.setActiveLanguage()

        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

    Private Sub dlgSelectPulleys_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Restores the saved dialog position, falling back to the current position when nothing is
        ' stored.
        Me.Top = Val(GetSetting("IronPROXT-Gears", "Dialog", "Top", CStr(Me.Top)))
        Me.Left = Val(GetSetting("IronPROXT-Gears", "Dialog", "Left", CStr(Me.Left)))

        bPulleysAccepted = False

        ' The dialog opens in the selection step, with OK hidden and Next disabled.
        btnOk.Visible = False
        btnNext.Enabled = False

        lblInfo.Text = My.Resources.SN_SELECTION

        Try
            Dim IZActiveDoc As interop.ICApiIronCAD.IZSceneDoc = cBelt.IZBaseApp.ActiveDoc
            Dim IZSelMgr As interop.ICApiIronCAD.IZSelectionMgr = IZActiveDoc.SelectionMgr

            ' Starts from an empty selection, and any failure here is silently ignored by the
            ' empty Catch.
            IZSelMgr.RemoveAllFromSelection()

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Re-reads the scene selection whenever the form is activated or the mouse enters, leaves or
    ''' hovers over it.
    ''' </summary>
    Private Sub dlgSelectPulleys_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated, Me.MouseLeave, Me.MouseEnter, Me.MouseHover
        If Not bPulleysAccepted Then

            Dim IZActiveDoc As interop.ICApiIronCAD.IZSceneDoc = cBelt.IZBaseApp.ActiveDoc
            Dim IZSelMgr As interop.ICApiIronCAD.IZSelectionMgr = IZActiveDoc.SelectionMgr

            Dim ics1 = IZSelMgr.GetSelectedElements()

            ' Counts all selected elements, not only pulleys. For example, two selected parts
            ' enable Next and one disables it, while the pulley check happens in btnNext_Click.
            If ics1.length > 1 Then

                btnNext.Enabled = True

            Else

                btnNext.Enabled = False

            End If

        End If
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

        If Not bPulleysAccepted Then

            Try
                Dim IZActiveDoc As interop.ICApiIronCAD.IZSceneDoc = cBelt.IZBaseApp.ActiveDoc
                Dim IZSelMgr As interop.ICApiIronCAD.IZSelectionMgr = IZActiveDoc.SelectionMgr

                Dim shapes() As Object = Nothing
                Dim i As Integer = 0

                Dim ics1 = IZSelMgr.GetSelectedElements()
                ' Each element that converts to a shape and passes isPulley is appended, so shapes
                ' grows by one and i counts the matches.
                For j As Integer = 0 To ics1.length - 1
                    Dim zcurrent = Utils.XformIZElementToTShape(cBelt.ICPage, ics1(j))
                    If Not zcurrent Is Nothing Then
                        If cBelt.isPulley(zcurrent.instanceshape) Then
                            ReDim Preserve shapes(i)
                            shapes(i) = zcurrent.instanceshape
                            i = i + 1
                        End If
                    End If
                Next

                ' shapes stays Nothing when no pulley matched, which triggers the warning. With
                ' exactly one pulley, Next is only disabled.
                If Not shapes Is Nothing Then
                    If shapes.Length > 1 Then

                        cBelt.Pulleys = shapes
                        btnNext.Visible = False
                        btnOk.Visible = True

                        ' Disposes the old preview image before replacing it.
                        If Not PicturePreview.Image Is Nothing Then
                            PicturePreview.Image.Dispose()
                        End If

                        PicturePreview.Image = My.Resources.cinghie_01

                    Else

                        btnNext.Enabled = False

                    End If

                Else

                    MessageBox.Show(My.Resources.SN_NOVALIDSELECTION, "IPROGears", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    Exit Sub

                End If

            Catch ex As Exception

            End Try

        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' Builds the belt from the pulleys stored earlier, then closes the dialog.
        cBelt.CreateBeltCmd()
        Me.Close()
    End Sub
End Class
