' Stands in for Infragistics.Win.UltraWinToolTip and Infragistics.Win.UltraWinProgressBar
' (Infragistics WinForms): tool tips with a title and an image, and a progress bar.

Namespace Infragistics.Win.UltraWinToolTip

    ''' <summary>The text, title and image of a control's tool tip.</summary>
    Public Class UltraToolTipInfo
        Public Sub New()
        End Sub

        Public Sub New(ByVal toolTipText As String, ByVal toolTipImage As ToolTipImage, ByVal toolTipTitle As String, ByVal enabled As DefaultableBoolean)
            Me.ToolTipText = toolTipText
            Me.ToolTipImage = toolTipImage
            Me.ToolTipTitle = toolTipTitle
            Me.Enabled = enabled
        End Sub

        Public Property ToolTipText As String
        Public Property ToolTipTitle As String
        Public Property ToolTipImage As ToolTipImage
        Public Property Enabled As DefaultableBoolean
    End Class

    ''' <summary>Shows the UltraToolTipInfo set for each control through a WinForms ToolTip.</summary>
    Public Class UltraToolTipManager
        Inherits Component

        Private ReadOnly m_tip As New ToolTip()
        Private ReadOnly m_infos As New Dictionary(Of Control, UltraToolTipInfo)

        Public Sub New()
            AddHandler m_tip.Popup, AddressOf OnPopup
        End Sub

        Public Sub New(ByVal container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property ContainingControl As ContainerControl

        Public Sub SetUltraToolTip(ByVal control As Control, ByVal info As UltraToolTipInfo)
            m_infos(control) = info
            If info Is Nothing OrElse info.Enabled = DefaultableBoolean.False Then
                m_tip.SetToolTip(control, Nothing)
            Else
                ' Only the text goes into the ToolTip here, so later changes to the info's text,
                ' including on an info handed out by GetUltraToolTip, show only after
                ' SetUltraToolTip runs again; in Infragistics the UltraToolTipInfo stays the
                ' control's live tool tip.
                m_tip.SetToolTip(control, info.ToolTipText)
            End If
        End Sub

        Public Function GetUltraToolTip(ByVal control As Control) As UltraToolTipInfo
            Dim info As UltraToolTipInfo = Nothing
            If Not m_infos.TryGetValue(control, info) Then
                info = New UltraToolTipInfo()
                m_infos(control) = info
            End If
            Return info
        End Function

        Private Sub OnPopup(ByVal sender As Object, ByVal e As PopupEventArgs)
            Dim info As UltraToolTipInfo = Nothing
            If e.AssociatedControl Is Nothing OrElse Not m_infos.TryGetValue(e.AssociatedControl, info) Then Return
            m_tip.ToolTipTitle = If(info.ToolTipTitle, "")
            Select Case info.ToolTipImage
                Case ToolTipImage.Info
                    m_tip.ToolTipIcon = ToolTipIcon.Info
                Case ToolTipImage.Error
                    m_tip.ToolTipIcon = ToolTipIcon.Error
                Case ToolTipImage.Warning
                    m_tip.ToolTipIcon = ToolTipIcon.Warning
                Case Else
                    m_tip.ToolTipIcon = ToolTipIcon.None
            End Select
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then m_tip.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace

Namespace Infragistics.Win.UltraWinProgressBar

    ''' <summary>A progress bar that shows its percentage as text.</summary>
    Public Class UltraProgressBar
        Inherits ProgressBar

        Private m_textVisible As Boolean = True

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        Public Property TextVisible As Boolean
            Get
                Return m_textVisible
            End Get
            Set(ByVal value As Boolean)
                m_textVisible = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim r As Rectangle = ClientRectangle
            e.Graphics.Clear(SystemColors.Control)
            Dim range As Integer = Math.Max(1, Maximum - Minimum)
            Dim frac As Double = Math.Max(0, Math.Min(1, (Value - Minimum) / range))
            Dim w As Integer = CInt((r.Width - 2) * frac)
            If w > 0 Then e.Graphics.FillRectangle(SystemBrushes.Highlight, r.Left + 1, r.Top + 1, w, r.Height - 2)
            e.Graphics.DrawRectangle(SystemPens.ControlDark, r.Left, r.Top, r.Width - 1, r.Height - 1)
            If m_textVisible Then
                TextRenderer.DrawText(e.Graphics, CInt(frac * 100) & "%", Font, r, ForeColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            End If
        End Sub
    End Class

End Namespace
