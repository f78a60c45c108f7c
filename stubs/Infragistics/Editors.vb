' Stands in for Infragistics.Win.UltraWinEditors (Infragistics WinForms): the check, colour,
' combo and text editors, and the drop-down button of a text editor.

Imports Infragistics.Win.Misc

Namespace Infragistics.Win.UltraWinEditors

    ''' <summary>A check box drawn as a box, a button or a toggle.</summary>
    Public Class UltraCheckEditor
        Inherits CheckBox
        Implements ISupportInitialize

        Private m_appearance As New Infragistics.Win.Appearance
        Private m_checkedAppearance As New Infragistics.Win.Appearance
        Private m_style As EditCheckStyle
        Private m_normalBack As Color = Color.Empty

        Public Shadows Property Appearance As Infragistics.Win.Appearance
            Get
                Return m_appearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_appearance = If(value, New Infragistics.Win.Appearance)
                ApplyLook()
            End Set
        End Property

        Public Property CheckedAppearance As Infragistics.Win.Appearance
            Get
                Return m_checkedAppearance
            End Get
            Set(ByVal value As Infragistics.Win.Appearance)
                m_checkedAppearance = If(value, New Infragistics.Win.Appearance)
                ApplyLook()
            End Set
        End Property

        Public Property BackColorInternal As Color
            Get
                Return BackColor
            End Get
            Set(ByVal value As Color)
                BackColor = value
            End Set
        End Property

        ''' <summary>
        ''' This stub only stores ButtonStyle; nothing here reads it, so it changes nothing on
        ''' screen. In Infragistics it sets how the button is drawn.
        ''' </summary>
        Public Property ButtonStyle As UIElementButtonStyle

        ''' <summary>Button and Toggle show the editor as a push button that stays down while checked.</summary>
        Public Property Style As EditCheckStyle
            Get
                Return m_style
            End Get
            Set(ByVal value As EditCheckStyle)
                m_style = value
                MyBase.Appearance = If(value = EditCheckStyle.Button OrElse value = EditCheckStyle.Toggle,
                                       System.Windows.Forms.Appearance.Button, System.Windows.Forms.Appearance.Normal)
            End Set
        End Property

        Protected Overrides Sub OnCheckedChanged(ByVal e As EventArgs)
            ApplyLook()
            MyBase.OnCheckedChanged(e)
        End Sub

        Private Sub ApplyLook()
            Dim a As Infragistics.Win.Appearance = If(Checked AndAlso m_checkedAppearance.Image IsNot Nothing, m_checkedAppearance, m_appearance)
            Dim img As Image = a.GetImage(Nothing)
            If img IsNot Nothing Then Image = img
            If Checked AndAlso Not m_checkedAppearance.BackColor.IsEmpty Then
                If m_normalBack.IsEmpty Then m_normalBack = BackColor
                BackColor = m_checkedAppearance.BackColor
            ElseIf Not m_normalBack.IsEmpty Then
                BackColor = m_normalBack
            End If
            If Not m_appearance.ForeColor.IsEmpty Then ForeColor = m_appearance.ForeColor
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ApplyLook()
        End Sub
    End Class

    ''' <summary>A button showing a colour; a click opens the colour dialog.</summary>
    Public Class UltraColorPicker
        Inherits Button
        Implements ISupportInitialize

        Private m_color As Color = Color.Black
        Private m_text As String = ""

        Public Event ColorChanged As EventHandler

        Public Property Color As Color
            Get
                Return m_color
            End Get
            Set(ByVal value As Color)
                If value = m_color Then Return
                m_color = value
                m_text = ""
                Invalidate()
                RaiseEvent ColorChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>The name shown beside the swatch: the colour's own until one is set (a new colour clears it).</summary>
        Public Overrides Property Text As String
            Get
                Return m_text
            End Get
            Set(ByVal value As String)
                m_text = If(value, "")
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' A click here opens the Windows ColorDialog. The real UltraColorPicker drops down its own
        ''' colour palette under the control.
        ''' </summary>
        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            Using dlg As New ColorDialog()
                dlg.Color = m_color
                If dlg.ShowDialog(FindForm()) = DialogResult.OK Then Color = dlg.Color
            End Using
        End Sub

        ''' <summary>The button's face, the swatch and one name beside it (not the button's own centred text as well).</summary>
        Protected Overrides Sub OnPaint(ByVal pevent As PaintEventArgs)
            ControlPaint.DrawButton(pevent.Graphics, ClientRectangle, If(Enabled, ButtonState.Normal, ButtonState.Inactive))
            Dim r As New Rectangle(4, 4, Math.Max(1, Height - 8), Math.Max(1, Height - 8))
            Using b As New SolidBrush(m_color)
                pevent.Graphics.FillRectangle(b, r)
            End Using
            pevent.Graphics.DrawRectangle(Pens.Black, r)
            TextRenderer.DrawText(pevent.Graphics, If(m_text = "", m_color.Name, m_text), Font, New Point(r.Right + 4, (Height - Font.Height) \ 2), If(Enabled, ForeColor, SystemColors.GrayText))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>The list of a combo editor; kept in step with the combo box's own items.</summary>
    Public Class ValueListItemsCollection
        Implements IEnumerable

        Private ReadOnly m_owner As UltraComboEditor
        Private ReadOnly m_items As New List(Of ValueListItem)

        Friend Sub New(ByVal owner As UltraComboEditor)
            m_owner = owner
        End Sub

        Public Function Add(ByVal dataValue As Object) As ValueListItem
            Return Add(New ValueListItem(dataValue))
        End Function

        Public Function Add(ByVal dataValue As Object, ByVal displayText As String) As ValueListItem
            Return Add(New ValueListItem(dataValue, displayText))
        End Function

        Public Function Add(ByVal item As ValueListItem) As ValueListItem
            m_items.Add(item)
            m_owner.BaseItems.Add(item)
            Return item
        End Function

        Public Sub AddRange(ByVal items() As ValueListItem)
            For Each it As ValueListItem In items
                Add(it)
            Next
        End Sub

        Public Sub Clear()
            m_items.Clear()
            m_owner.BaseItems.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As ValueListItem
            Get
                Return m_items(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_items.GetEnumerator()
        End Function
    End Class

    ''' <summary>A combo box of ValueListItems (value and text).</summary>
    Public Class UltraComboEditor
        Inherits ComboBox
        Implements ISupportInitialize

        Private ReadOnly m_items As ValueListItemsCollection
        Private m_updating As Integer

        Public Event ValueChanged As EventHandler

        Public Sub New()
            m_items = New ValueListItemsCollection(Me)
        End Sub

        Friend ReadOnly Property BaseItems As ComboBox.ObjectCollection
            Get
                Return MyBase.Items
            End Get
        End Property

        Public Shadows ReadOnly Property Items As ValueListItemsCollection
            Get
                Return m_items
            End Get
        End Property

        Public Shadows Property SelectedItem As ValueListItem
            Get
                Return TryCast(MyBase.SelectedItem, ValueListItem)
            End Get
            Set(ByVal value As ValueListItem)
                MyBase.SelectedItem = value
            End Set
        End Property

        ''' <summary>The data value of the selected item, or the text typed.</summary>
        Public Property Value As Object
            Get
                Dim it As ValueListItem = SelectedItem
                If it IsNot Nothing Then Return it.DataValue
                Return Text
            End Get
            Set(ByVal value As Object)
                For i As Integer = 0 To m_items.Count - 1
                    If Object.Equals(m_items(i).DataValue, value) Then
                        SelectedIndex = i
                        Return
                    End If
                Next
                Text = If(value Is Nothing, "", value.ToString())
            End Set
        End Property

        Public Shadows Property DropDownStyle As Infragistics.Win.DropDownStyle
            Get
                Return If(MyBase.DropDownStyle = ComboBoxStyle.DropDownList, Infragistics.Win.DropDownStyle.DropDownList, Infragistics.Win.DropDownStyle.DropDown)
            End Get
            Set(ByVal value As Infragistics.Win.DropDownStyle)
                MyBase.DropDownStyle = If(value = Infragistics.Win.DropDownStyle.DropDownList, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property

        Public ReadOnly Property IsUpdating As Boolean
            Get
                Return m_updating > 0
            End Get
        End Property

        Public Shadows Sub BeginUpdate()
            m_updating += 1
            MyBase.BeginUpdate()
        End Sub

        Public Shadows Sub EndUpdate()
            If m_updating > 0 Then m_updating -= 1
            MyBase.EndUpdate()
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            RaiseEvent ValueChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            If MyBase.SelectedIndex < 0 AndAlso MyBase.DropDownStyle <> ComboBoxStyle.DropDownList Then RaiseEvent ValueChanged(Me, EventArgs.Empty)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class BeforeEditorButtonDropDownEventArgs
        Inherits CancelEventArgs

        Public Sub New(ByVal button As EditorButtonBase)
            Me.Button = button
        End Sub

        Public ReadOnly Property Button As EditorButtonBase
    End Class

    ''' <summary>A button at an edge of a text editor.</summary>
    Public MustInherit Class EditorButtonBase
        Friend Owner As UltraTextEditor
        Public Property Key As String
        Public Property Tag As Object
        Public Property Text As String
        Friend MustOverride Sub OnButtonClick()
    End Class

    ''' <summary>A button that drops its Control down under the text editor.</summary>
    Public Class DropDownEditorButton
        Inherits EditorButtonBase

        Private ReadOnly m_popup As New UltraPopupControlContainer()

        Public Sub New()
        End Sub

        Public Sub New(ByVal key As String)
            Me.Key = key
        End Sub

        Public Property Control As Control
            Get
                Return m_popup.PopupControl
            End Get
            Set(ByVal value As Control)
                m_popup.PopupControl = value
            End Set
        End Property

        Public ReadOnly Property IsDroppedDown As Boolean
            Get
                Return m_popup.IsDisplayed
            End Get
        End Property

        Public Sub DropDown()
            If Owner Is Nothing OrElse IsDroppedDown Then Return
            If Not Owner.RaiseBeforeDropDown(Me) Then Return
            If Control IsNot Nothing AndAlso Control.Width < Owner.Width Then Control.Width = Owner.Width
            m_popup.Show(Owner)
        End Sub

        Public Sub CloseUp()
            m_popup.Close()
        End Sub

        Friend Overrides Sub OnButtonClick()
            If IsDroppedDown Then CloseUp() Else DropDown()
        End Sub
    End Class

    ''' <summary>The buttons at the right edge of a text editor.</summary>
    Public Class EditorButtonsCollection
        Implements IEnumerable

        Private ReadOnly m_owner As UltraTextEditor
        Private ReadOnly m_items As New List(Of EditorButtonBase)

        Friend Sub New(ByVal owner As UltraTextEditor)
            m_owner = owner
        End Sub

        Public Function Add(ByVal button As EditorButtonBase) As EditorButtonBase
            button.Owner = m_owner
            m_items.Add(button)
            m_owner.ShowButtons()
            Return button
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return m_items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As EditorButtonBase
            Get
                Return m_items(index)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_items.GetEnumerator()
        End Function
    End Class

    ''' <summary>A text box with buttons at its right edge.</summary>
    Public Class UltraTextEditor
        Inherits TextBox
        Implements ISupportInitialize

        Private ReadOnly m_buttonsRight As EditorButtonsCollection
        Private ReadOnly m_buttonPanel As New FlowLayoutPanel

        Public Event BeforeEditorButtonDropDown(ByVal sender As Object, ByVal e As BeforeEditorButtonDropDownEventArgs)

        Public Sub New()
            m_buttonsRight = New EditorButtonsCollection(Me)
            m_buttonPanel.Width = 0
            m_buttonPanel.Margin = Padding.Empty
            m_buttonPanel.Padding = Padding.Empty
            m_buttonPanel.FlowDirection = FlowDirection.RightToLeft
            m_buttonPanel.Visible = False
        End Sub

        ' The buttons lie over the right edge of the text box, on its parent.
        Private Sub PlaceButtons()
            ' The real UltraTextEditor draws its buttons inside its own border. Here they are a
            ' separate panel on the parent, so the panel must follow every parent, move, resize
            ' and visibility change of the text box. Text typed near the right edge can also run
            ' under the buttons.
            If m_buttonPanel.Parent IsNot Parent Then
                If m_buttonPanel.Parent IsNot Nothing Then m_buttonPanel.Parent.Controls.Remove(m_buttonPanel)
                If Parent IsNot Nothing Then Parent.Controls.Add(m_buttonPanel)
            End If
            If Parent Is Nothing Then Return
            m_buttonPanel.Height = Math.Max(1, Height - 4)
            m_buttonPanel.Location = New Point(Right - 2 - m_buttonPanel.Width, Top + 2)
            m_buttonPanel.Visible = Visible AndAlso m_buttonsRight.Count > 0
            m_buttonPanel.BringToFront()
        End Sub

        Protected Overrides Sub OnParentChanged(ByVal e As EventArgs)
            MyBase.OnParentChanged(e)
            PlaceButtons()
        End Sub

        Protected Overrides Sub OnLocationChanged(ByVal e As EventArgs)
            MyBase.OnLocationChanged(e)
            PlaceButtons()
        End Sub

        Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
            MyBase.OnSizeChanged(e)
            PlaceButtons()
        End Sub

        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            PlaceButtons()
        End Sub

        Public ReadOnly Property ButtonsRight As EditorButtonsCollection
            Get
                Return m_buttonsRight
            End Get
        End Property

        Friend Sub ShowButtons()
            m_buttonPanel.Controls.Clear()
            For Each b As EditorButtonBase In m_buttonsRight
                Dim btn As New Button()
                If TypeOf b Is DropDownEditorButton Then
                    btn.Image = Arrow()
                Else
                    btn.Text = If(b.Text, "...")
                End If
                btn.Margin = Padding.Empty
                btn.FlatStyle = FlatStyle.Flat
                btn.FlatAppearance.BorderSize = 0
                btn.Size = New Size(18, Math.Max(12, Height - 4))
                Dim target As EditorButtonBase = b
                AddHandler btn.Click, Sub(s, ev) target.OnButtonClick()
                m_buttonPanel.Controls.Add(btn)
            Next
            m_buttonPanel.Width = 18 * m_buttonsRight.Count
            PlaceButtons()
        End Sub

        Private Shared Function Arrow() As Image
            Dim bm As New Bitmap(9, 5)
            Using g As Graphics = Graphics.FromImage(bm)
                g.FillPolygon(Brushes.Black, New Point() {New Point(0, 0), New Point(8, 0), New Point(4, 4)})
            End Using
            Return bm
        End Function

        Friend Function RaiseBeforeDropDown(ByVal button As EditorButtonBase) As Boolean
            Dim e As New BeforeEditorButtonDropDownEventArgs(button)
            RaiseEvent BeforeEditorButtonDropDown(Me, e)
            Return Not e.Cancel
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
