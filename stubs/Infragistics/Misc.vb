' Stands in for Infragistics.Win.Misc (Infragistics WinForms): UltraDropDownButton with its
' UltraPopupControlContainer, UltraPanel and UltraSplitter.

Namespace Infragistics.Win.Misc

    Public Enum SplitButtonDisplayStyle
        [Default] = 0
        DropDownButtonOnly
        WithoutDropDown
        ShowSplitButton
    End Enum

    ''' <summary>Shows a control of the form as a drop-down under a button.</summary>
    Public Class UltraPopupControlContainer
        Inherits Component

        Private m_popupControl As Control
        Private m_dropDown As ToolStripDropDown
        Private m_host As ToolStripControlHost
        Private m_oldParent As Control
        Private m_oldLocation As Point
        Private m_ownerBounds As Rectangle
        ' The drop-downs open, in the order they opened (one can open from a control in another).
        Private Shared ReadOnly s_open As New List(Of UltraPopupControlContainer)
        Private Shared ReadOnly s_closer As New Closer()

        Public Event AfterDropDownResize As EventHandler
        Friend Event Closed As EventHandler

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Public Property DropDownResizeHandleStyle As DropDownResizeHandleStyle
        Public Property PreferredDropDownSize As Size = Size.Empty

        ''' <summary>The control shown in the drop-down; it stays hidden on its form.</summary>
        Public Property PopupControl As Control
            Get
                Return m_popupControl
            End Get
            Set(ByVal value As Control)
                m_popupControl = value
                If value IsNot Nothing Then value.Visible = False
            End Set
        End Property

        Friend ReadOnly Property IsDisplayed As Boolean
            Get
                Return m_dropDown IsNot Nothing AndAlso m_dropDown.Visible
            End Get
        End Property

        ''' <summary>Opens the drop-down under the owner control.</summary>
        Friend Sub Show(ByVal owner As Control)
            If m_popupControl Is Nothing OrElse IsDisplayed Then Return
            m_ownerBounds = owner.RectangleToScreen(owner.ClientRectangle)
            m_oldParent = m_popupControl.Parent
            m_oldLocation = m_popupControl.Location
            ' The host keeps the control's place on its form: it goes to the drop-down's corner.
            m_popupControl.Location = Point.Empty
            ' The control keeps the font it had on its form.
            m_popupControl.Font = m_popupControl.Font
            Dim sz As Size = If(PreferredDropDownSize.IsEmpty, m_popupControl.Size, PreferredDropDownSize)
            m_popupControl.Size = sz
            m_popupControl.Visible = True
            ' One drop-down and host serve every opening: disposing them would dispose the control.
            If m_host Is Nothing Then
                m_host = New ToolStripControlHost(m_popupControl)
                m_host.AutoSize = False
                m_host.Margin = Padding.Empty
                m_host.Padding = Padding.Empty
                m_dropDown = New ToolStripDropDown()
                m_dropDown.Padding = Padding.Empty
                AddHandler m_dropDown.Closed, AddressOf OnDropDownClosed
            End If
            m_host.Size = sz
            ' Adding the host puts the control into the drop-down.
            m_dropDown.Items.Add(m_host)
            m_dropDown.Show(owner, New Point(0, owner.Height))
            s_open.Add(Me)
            If s_open.Count = 1 Then Application.AddMessageFilter(s_closer)
        End Sub

        Friend Sub Close()
            If m_dropDown IsNot Nothing Then m_dropDown.Close()
        End Sub

        Private Sub OnDropDownClosed(ByVal sender As Object, ByVal e As ToolStripDropDownClosedEventArgs)
            m_dropDown.Items.Remove(m_host)
            s_open.Remove(Me)
            If s_open.Count = 0 Then Application.RemoveMessageFilter(s_closer)
            If m_popupControl IsNot Nothing Then
                Dim sz As Size = m_popupControl.Size
                m_popupControl.Visible = False
                If m_oldParent IsNot Nothing AndAlso Not m_oldParent.IsDisposed Then
                    m_oldParent.Controls.Add(m_popupControl)
                    m_popupControl.Location = m_oldLocation
                End If
                If sz <> PreferredDropDownSize Then
                    PreferredDropDownSize = sz
                    RaiseEvent AfterDropDownResize(Me, EventArgs.Empty)
                End If
            End If
            RaiseEvent Closed(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Closes the drop-downs on a click outside them or on Escape. Mono's ToolStripDropDown
        ''' closes so only in Application.Run's loop, which raises its app click and gives it the
        ''' keys; a loop of DoEvents (the host's) runs the message filters alone.
        ''' </summary>
        Private Class Closer
            Implements IMessageFilter

            Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
                Const WM_KEYDOWN As Integer = &H100, WM_LBUTTONDOWN As Integer = &H201, WM_RBUTTONDOWN As Integer = &H204, WM_MBUTTONDOWN As Integer = &H207
                If m.Msg = WM_KEYDOWN AndAlso m.WParam.ToInt32() = Keys.Escape Then
                    s_open(s_open.Count - 1).Close()
                    Return True
                End If
                If m.Msg <> WM_LBUTTONDOWN AndAlso m.Msg <> WM_RBUTTONDOWN AndAlso m.Msg <> WM_MBUTTONDOWN Then Return False
                ' A click leaves open the drop-down it is in or whose button it is on (or over, as a
                ' text editor's arrow), and those opened before; one in a list of its own (a
                ' combo's) leaves all open.
                Dim keep As Integer = s_open.FindLastIndex(Function(p) p.m_ownerBounds.Contains(Control.MousePosition))
                Dim c As Control = Control.FromHandle(m.HWnd)
                While c IsNot Nothing
                    Dim ctl As Control = c
                    keep = Math.Max(keep, s_open.FindIndex(Function(p) p.m_dropDown Is ctl))
                    If c.Parent Is Nothing AndAlso Not TypeOf c Is Form AndAlso keep < 0 Then keep = s_open.Count - 1
                    c = c.Parent
                End While
                For i As Integer = s_open.Count - 1 To keep + 1 Step -1
                    s_open(i).Close()
                Next
                Return False
            End Function
        End Class
    End Class

    ''' <summary>A button that opens its popup (an UltraPopupControlContainer's control) below itself.</summary>
    Public Class UltraDropDownButton
        Inherits Button

        Private m_provider As UltraPopupControlContainer
        Private ReadOnly m_appearance As New Appearance
        Private m_onArrow As Boolean

        Public Event ClosedUp As EventHandler
        Public Event DroppingDown As CancelEventHandler

        Public Sub New()
            AddHandler m_appearance.Changed, AddressOf OnAppearanceChanged
            TextImageRelation = TextImageRelation.ImageBeforeText
        End Sub

        Public Shadows Property Appearance As Appearance
            Get
                Return m_appearance
            End Get
            Set(ByVal value As Appearance)
                If value Is Nothing Then Return
                m_appearance.Image = value.Image
                m_appearance.BackColor = value.BackColor
                m_appearance.ForeColor = value.ForeColor
            End Set
        End Property

        Public Property ButtonStyle As UIElementButtonStyle
        Public Property ImageSize As Size = New Size(16, 16)
        Public Property PopupItemKey As String
        Public Property RightAlignPopup As DefaultableBoolean
        Public Property ShowOutline As Boolean = True
        Public Property Style As SplitButtonDisplayStyle
        Public Property UseOsThemes As DefaultableBoolean

        Public Property PopupItemProvider As UltraPopupControlContainer
            Get
                Return m_provider
            End Get
            Set(ByVal value As UltraPopupControlContainer)
                If m_provider IsNot Nothing Then RemoveHandler m_provider.Closed, AddressOf OnPopupClosed
                m_provider = value
                If m_provider IsNot Nothing Then AddHandler m_provider.Closed, AddressOf OnPopupClosed
            End Set
        End Property

        Public ReadOnly Property IsDroppedDown As Boolean
            Get
                Return m_provider IsNot Nothing AndAlso m_provider.IsDisplayed
            End Get
        End Property

        Public Sub DropDown()
            If m_provider Is Nothing OrElse IsDroppedDown Then Return
            Dim e As New CancelEventArgs()
            RaiseEvent DroppingDown(Me, e)
            If e.Cancel Then Return
            m_provider.Show(Me)
        End Sub

        Public Sub CloseUp()
            If m_provider IsNot Nothing Then m_provider.Close()
        End Sub

        ''' <summary>A split button's arrow part, its right 16 pixels, drops it down; the rest clicks as a button.</summary>
        Protected Overrides Sub OnMouseUp(ByVal mevent As MouseEventArgs)
            m_onArrow = Style <> SplitButtonDisplayStyle.DropDownButtonOnly AndAlso Style <> SplitButtonDisplayStyle.WithoutDropDown AndAlso mevent.X >= Width - 16
            ' Raises the click.
            MyBase.OnMouseUp(mevent)
            m_onArrow = False
        End Sub

        ''' <summary>A button without the drop-down arrow drops its popup down wherever it is clicked.</summary>
        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            If Not m_onArrow Then MyBase.OnClick(e)
            If m_onArrow OrElse Style = SplitButtonDisplayStyle.DropDownButtonOnly OrElse Style = SplitButtonDisplayStyle.WithoutDropDown Then
                If IsDroppedDown Then CloseUp() Else DropDown()
            End If
        End Sub

        Private Sub OnPopupClosed(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent ClosedUp(Me, EventArgs.Empty)
        End Sub

        ''' <summary>A drop-down button shows an arrow at its right edge.</summary>
        Protected Overrides Sub OnPaint(ByVal pevent As PaintEventArgs)
            MyBase.OnPaint(pevent)
            If Style = SplitButtonDisplayStyle.WithoutDropDown Then Return
            If Style <> SplitButtonDisplayStyle.DropDownButtonOnly Then pevent.Graphics.DrawLine(SystemPens.ControlDark, Width - 16, 4, Width - 16, Height - 5)
            Dim x As Integer = Width - 12, y As Integer = Height \ 2 - 2
            pevent.Graphics.FillPolygon(If(Enabled, Brushes.Black, Brushes.Gray), New Point() {New Point(x, y), New Point(x + 7, y), New Point(x + 3, y + 4)})
        End Sub

        Private Sub OnAppearanceChanged(ByVal sender As Object, ByVal e As EventArgs)
            Dim img As Image = m_appearance.GetImage(ImageList)
            If img IsNot Nothing Then
                MyBase.Image = img
            ElseIf m_appearance.Image IsNot Nothing AndAlso ImageList IsNot Nothing AndAlso IsNumeric(m_appearance.Image) Then
                ImageIndex = CInt(m_appearance.Image)
            End If
            m_appearance.ApplyTo(Me)
        End Sub
    End Class

    ''' <summary>A panel whose child controls lie in its ClientArea.</summary>
    Public Class UltraPanel
        Inherits Panel

        Private ReadOnly m_clientArea As New Panel

        Public Sub New()
            m_clientArea.Dock = DockStyle.Fill
            Controls.Add(m_clientArea)
        End Sub

        Public ReadOnly Property ClientArea As Panel
            Get
                Return m_clientArea
            End Get
        End Property
    End Class

    ''' <summary>A splitter between docked controls.</summary>
    Public Class UltraSplitter
        Inherits Splitter

        Public Property RestoreExtent As Integer
    End Class

End Namespace
