' Stands in for Infragistics.Win.UltraWinTabControl (Infragistics WinForms): UltraTabControl on
' a TabControl whose tabs (UltraTab) show their pages, can be hidden or disabled, and carry the
' controls of the shared page onto the selected page.

Imports Infragistics.Win.UltraWinTabs

Namespace Infragistics.Win.UltraWinTabControl

    Public Enum UltraTabControlStyle
        [Default] = 0
        Flat
        PropertyPage
        Wizard
        Excel
        VisualStudio
        VisualStudio2005
        Office2007Ribbon
    End Enum

    Public Class SelectedTabChangedEventArgs
        Inherits EventArgs

        Public Sub New(ByVal previousSelectedTab As UltraTab, ByVal tab As UltraTab)
            Me.PreviousSelectedTab = previousSelectedTab
            Me.Tab = tab
        End Sub

        Public ReadOnly Property PreviousSelectedTab As UltraTab
        Public ReadOnly Property Tab As UltraTab
    End Class

    ''' <summary>The page of a tab.</summary>
    Public Class UltraTabPageControl
        Inherits TabPage

        Public Sub New()
            UseVisualStyleBackColor = True
        End Sub

        Public Property Tab As UltraTab
    End Class

    ''' <summary>The page whose controls show on every tab.</summary>
    Public Class UltraTabSharedControlsPage
        Inherits TabPage
    End Class

    ''' <summary>A tab: text, page, visibility and state.</summary>
    Public Class UltraTab
        Friend Owner As UltraTabControl
        Private m_page As UltraTabPageControl
        Private m_text As String = ""
        Private m_visible As Boolean = True
        Private m_enabled As Boolean = True

        Public Sub New()
        End Sub

        Public Sub New(ByVal key As String, ByVal text As String)
            Me.Key = key
            Me.Text = text
        End Sub

        Public Property Key As String
        Public Property Tag As Object
        ''' <summary>
        ''' RebuildPages uses only the Image of this appearance, as the tab's picture; its colours
        ''' and font are ignored, whereas Infragistics draws the tab with them.
        ''' </summary>
        Public Property Appearance As Appearance
        ''' <summary>
        ''' The stub only stores ToolTipText and shows no tool tip for the tab, unlike Infragistics,
        ''' where hovering the tab shows this text.
        ''' </summary>
        Public Property ToolTipText As String

        ''' <summary>Set by the designer's ApplyResources; the resources themselves are applied through the properties.</summary>
        Public Property ForceApplyResources As String

        Public Property TabPage As UltraTabPageControl
            Get
                Return m_page
            End Get
            Set(ByVal value As UltraTabPageControl)
                m_page = value
                If value IsNot Nothing Then
                    value.Tab = Me
                    ' A tab whose code gives it no text shows its page's (the page's resources set it first).
                    If m_text = "" Then m_text = value.Text Else value.Text = m_text
                End If
                If Owner IsNot Nothing Then Owner.RebuildPages()
            End Set
        End Property

        Public Property Text As String
            Get
                Return m_text
            End Get
            Set(ByVal value As String)
                m_text = If(value, "")
                If m_page IsNot Nothing Then m_page.Text = m_text
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return m_visible
            End Get
            Set(ByVal value As Boolean)
                If value = m_visible Then Return
                m_visible = value
                If Owner IsNot Nothing Then Owner.RebuildPages()
            End Set
        End Property

        ''' <summary>A disabled tab cannot be selected, and its page's controls are disabled.</summary>
        Public Property Enabled As Boolean
            Get
                Return m_enabled
            End Get
            Set(ByVal value As Boolean)
                m_enabled = value
                If m_page IsNot Nothing Then m_page.Enabled = value
            End Set
        End Property

        Public Property Selected As Boolean
            Get
                Return Owner IsNot Nothing AndAlso Owner.SelectedTab Is Me
            End Get
            Set(ByVal value As Boolean)
                If value AndAlso Owner IsNot Nothing Then Owner.SelectedTab = Me
            End Set
        End Property

        Public Property Active As Boolean
            Get
                Return Selected
            End Get
            Set(ByVal value As Boolean)
                Selected = value
            End Set
        End Property

        Public ReadOnly Property Index As Integer
            Get
                If Owner Is Nothing Then Return -1
                Return Owner.Tabs.IndexOf(Me)
            End Get
        End Property
    End Class

    Public Class UltraTabsCollection
        Implements IEnumerable

        Private ReadOnly m_owner As UltraTabControl
        Private ReadOnly m_items As New List(Of UltraTab)

        Friend Sub New(ByVal owner As UltraTabControl)
            m_owner = owner
        End Sub

        Public Function Add(ByVal key As String, ByVal text As String) As UltraTab
            Dim t As New UltraTab(key, text)
            t.TabPage = New UltraTabPageControl()
            AddRange(New UltraTab() {t})
            Return t
        End Function

        Public Sub AddRange(ByVal tabs() As UltraTab)
            For Each t As UltraTab In tabs
                t.Owner = m_owner
                m_items.Add(t)
            Next
            m_owner.RebuildPages()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraTab
            Get
                Return m_items(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As UltraTab
            Get
                Return m_items.Find(Function(t) t.Key = key)
            End Get
        End Property

        Public Function IndexOf(ByVal tab As UltraTab) As Integer
            Return m_items.IndexOf(tab)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_items.GetEnumerator()
        End Function
    End Class

    ''' <summary>The shared controls, kept on the shared page until a tab is shown.</summary>
    Public Class SharedControlsCollection
        Private ReadOnly m_owner As UltraTabControl

        Friend Sub New(ByVal owner As UltraTabControl)
            m_owner = owner
        End Sub

        Public Sub AddRange(ByVal controls() As Control)
            m_owner.SharedControlsPage.Controls.AddRange(controls)
            m_owner.ShowSharedControls()
        End Sub

        Public Sub Add(ByVal control As Control)
            AddRange(New Control() {control})
        End Sub
    End Class

    ''' <summary>The tab control: a TabControl showing the pages of its visible tabs, in the order of Tabs.</summary>
    Public Class UltraTabControl
        Inherits TabControl
        Implements ISupportInitialize

        Private m_sharedPage As UltraTabSharedControlsPage
        Private ReadOnly m_shared As New List(Of Control)
        Private m_lastSelected As UltraTab
        Private m_rebuilding As Boolean
        Private m_orientation As TabOrientation

        Public Event SelectedTabChanged(ByVal sender As Object, ByVal e As SelectedTabChangedEventArgs)

        Public Sub New()
            Tabs = New UltraTabsCollection(Me)
            SharedControls = New SharedControlsCollection(Me)
        End Sub

        Public ReadOnly Property Tabs As UltraTabsCollection
        Public ReadOnly Property SharedControls As SharedControlsCollection
        ''' <summary>
        ''' The stub only stores Style and draws a standard TabControl; in Infragistics, Style
        ''' changes how the tabs and client area are drawn.
        ''' </summary>
        Public Property Style As UltraTabControlStyle
        ''' <summary>
        ''' These three appearances are only stored in this stub and never drawn, unlike
        ''' Infragistics, which paints the active tab, the client area and the control with them.
        ''' </summary>
        Public Property ActiveTabAppearance As Appearance
        Public Property ClientAreaAppearance As Appearance
        Public Property Appearance As Appearance
        ''' <summary>
        ''' The stub stores MinTabWidth but does not apply it to the tabs' size; Infragistics keeps
        ''' each tab at least this wide.
        ''' </summary>
        Public Property MinTabWidth As Integer

        Public Property TabOrientation As TabOrientation
            Get
                Return m_orientation
            End Get
            Set(ByVal value As TabOrientation)
                m_orientation = value
                ' Only the side of the orientation reaches the TabControl, so for example LeftTop
                ' and LeftBottom both give TabAlignment.Left; in Infragistics the second part also
                ' decides the end of that side where the tabs start.
                Select Case value
                    Case TabOrientation.BottomLeft, TabOrientation.BottomRight
                        Alignment = TabAlignment.Bottom
                    Case TabOrientation.LeftTop, TabOrientation.LeftBottom
                        Alignment = TabAlignment.Left
                    Case TabOrientation.RightTop, TabOrientation.RightBottom
                        Alignment = TabAlignment.Right
                    Case Else
                        Alignment = TabAlignment.Top
                End Select
            End Set
        End Property

        Public Property SharedControlsPage As UltraTabSharedControlsPage
            Get
                If m_sharedPage Is Nothing Then m_sharedPage = New UltraTabSharedControlsPage()
                Return m_sharedPage
            End Get
            Set(ByVal value As UltraTabSharedControlsPage)
                m_sharedPage = value
                RebuildPages()
            End Set
        End Property

        ''' <summary>The selected tab; setting it shows its page.</summary>
        Public Shadows Property SelectedTab As UltraTab
            Get
                Dim p As UltraTabPageControl = TryCast(MyBase.SelectedTab, UltraTabPageControl)
                Return If(p Is Nothing, Nothing, p.Tab)
            End Get
            Set(ByVal value As UltraTab)
                If value Is Nothing OrElse value.TabPage Is Nothing Then Return
                If Not value.Visible Then Return
                MyBase.SelectedTab = value.TabPage
                ShowSharedControls()
            End Set
        End Property

        ''' <summary>Puts the pages of the visible tabs into the TabControl, in the order of Tabs.</summary>
        Friend Sub RebuildPages()
            If m_rebuilding Then Return
            m_rebuilding = True
            Try
                Dim want As New List(Of TabPage)
                For Each t As UltraTab In Tabs
                    If t.Visible AndAlso t.TabPage IsNot Nothing Then want.Add(t.TabPage)
                    ' A tab shows its appearance's picture (some tabs show nothing else).
                    If t.TabPage IsNot Nothing AndAlso t.TabPage.ImageIndex < 0 AndAlso t.Appearance IsNot Nothing AndAlso TypeOf t.Appearance.Image Is Image Then
                        If ImageList Is Nothing Then ImageList = New ImageList()
                        ImageList.Images.Add(DirectCast(t.Appearance.Image, Image))
                        t.TabPage.ImageIndex = ImageList.Images.Count - 1
                    End If
                Next
                Dim same As Boolean = (want.Count = TabPages.Count)
                If same Then
                    For i As Integer = 0 To want.Count - 1
                        If TabPages(i) IsNot want(i) Then same = False : Exit For
                    Next
                End If
                If Not same Then
                    CollectShared()
                    Dim sel As TabPage = MyBase.SelectedTab
                    SuspendLayout()
                    TabPages.Clear()
                    TabPages.AddRange(want.ToArray())
                    If sel IsNot Nothing AndAlso want.Contains(sel) Then MyBase.SelectedTab = sel
                    ResumeLayout()
                End If
                ' Mono takes the tabs' height from the first tab's text: without text they were 3 px high.
                ' Set, the height stays when texts arrive, so it is the usual one: a line (or image) and the padding.
                If TabPages.Count > 0 AndAlso TabPages(0).Text = "" Then ItemSize = New Size(0, Math.Max(TextRenderer.MeasureText("a", Font).Height, If(ImageList Is Nothing, 0, ImageList.ImageSize.Height)) + 2 * Padding.Y)
            Finally
                m_rebuilding = False
            End Try
            ShowSharedControls()
            RaiseIfChanged()
        End Sub

        Private Sub CollectShared()
            If m_sharedPage Is Nothing Then Return
            For Each c As Control In m_sharedPage.Controls
                If Not m_shared.Contains(c) Then m_shared.Add(c)
            Next
        End Sub

        ''' <summary>Moves the shared controls onto the selected page.</summary>
        Friend Sub ShowSharedControls()
            CollectShared()
            Dim page As TabPage = MyBase.SelectedTab
            If page Is Nothing OrElse page Is m_sharedPage Then Return
            For Each c As Control In m_shared
                If c.Parent IsNot page Then
                    page.Controls.Add(c)
                    c.BringToFront()
                End If
            Next
        End Sub

        Private Sub RaiseIfChanged()
            If m_rebuilding Then Return
            Dim cur As UltraTab = SelectedTab
            If cur IsNot m_lastSelected Then
                Dim prev As UltraTab = m_lastSelected
                m_lastSelected = cur
                RaiseEvent SelectedTabChanged(Me, New SelectedTabChangedEventArgs(prev, cur))
            End If
        End Sub

        Protected Overrides Sub OnSelecting(ByVal e As TabControlCancelEventArgs)
            MyBase.OnSelecting(e)
            Dim p As UltraTabPageControl = TryCast(e.TabPage, UltraTabPageControl)
            If Not m_rebuilding AndAlso p IsNot Nothing AndAlso p.Tab IsNot Nothing AndAlso Not p.Tab.Enabled Then e.Cancel = True
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            If m_rebuilding Then Return
            ShowSharedControls()
            RaiseIfChanged()
        End Sub

        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            ' The shared page is never shown as a tab.
            If Not m_rebuilding AndAlso TypeOf e.Control Is UltraTabSharedControlsPage Then
                m_sharedPage = DirectCast(e.Control, UltraTabSharedControlsPage)
                BeginInvokeRebuild()
            End If
        End Sub

        Private Sub BeginInvokeRebuild()
            If Tabs.Count > 0 Then RebuildPages()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            RebuildPages()
        End Sub

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            RebuildPages()
        End Sub
    End Class

End Namespace
