' Stands in for Infragistics.Win.UltraWinListView (Infragistics WinForms): UltraListView on a
' ListView, with items, sub-items in sub-item columns, groups, selection and activation.

Namespace Infragistics.Win.UltraWinListView

    Public Enum UltraListViewStyle
        Details = 0
        List
        Icons
        Thumbnails
        Tiles
    End Enum

    Public Enum SelectionType
        [Default] = 0
        None
        [Single]
        Extended
    End Enum

    Public Enum AutoFitColumns
        [Default] = 0
        None
        ResizeAllColumns
    End Enum

    <Flags>
    Public Enum ColumnAutoSizeMode
        [Default] = -1
        None = 0
        Header = 1
        VisibleItems = 2
        AllItems = 4
    End Enum

    Public Class ItemActivatedEventArgs
        Inherits EventArgs

        Public Sub New(ByVal item As UltraListViewItem)
            Me.Item = item
        End Sub

        Public ReadOnly Property Item As UltraListViewItem
    End Class

    ''' <summary>The main column or a sub-item column: header text, width and sort comparer.</summary>
    Public MustInherit Class UltraListViewColumnBase
        Friend Owner As UltraListView
        ' Mono's header says "ColumnHeader" until a text is set.
        Friend Header As New System.Windows.Forms.ColumnHeader With {.Text = ""}
        Private m_text As String = ""

        Public Property Key As String

        Public Property Text As String
            Get
                Return m_text
            End Get
            Set(ByVal value As String)
                m_text = value
                Header.Text = value
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return Header.Width
            End Get
            Set(ByVal value As Integer)
                Header.Width = value
            End Set
        End Property

        ''' <summary>Compares two UltraListViewItems when the list is sorted on this column.</summary>
        Public Property SortComparer As IComparer
        Public Property Tag As Object
    End Class

    Public Class UltraListViewMainColumn
        Inherits UltraListViewColumnBase

        Friend Sub New()
            Width = 200
        End Sub
    End Class

    Public Class UltraListViewSubItemColumn
        Inherits UltraListViewColumnBase

        Private ReadOnly m_subItemAppearance As New Appearance

        Public Sub New()
            Width = 100
            AddHandler m_subItemAppearance.Changed, Sub(s, e) Header.TextAlign = If(m_subItemAppearance.TextHAlign = HAlign.Right, HorizontalAlignment.Right, If(m_subItemAppearance.TextHAlign = HAlign.Center, HorizontalAlignment.Center, HorizontalAlignment.Left))
        End Sub

        Public Sub New(ByVal key As String)
            Me.New()
            Me.Key = key
            Text = key
        End Sub

        Public Property DataType As Type = GetType(String)
        ''' <summary>The format string of the values shown (as in String.Format's "{0:...}").</summary>
        Public Property Format As String

        Public ReadOnly Property SubItemAppearance As Appearance
            Get
                Return m_subItemAppearance
            End Get
        End Property

        Public ReadOnly Property Index As Integer
            Get
                If Owner Is Nothing Then Return -1
                Return Owner.SubItemColumns.IndexOf(Me)
            End Get
        End Property

        Friend Function FormatValue(ByVal v As Object) As String
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return ""
            If Not String.IsNullOrEmpty(Format) AndAlso TypeOf v Is IFormattable Then
                Return DirectCast(v, IFormattable).ToString(Format, Nothing)
            End If
            Return v.ToString()
        End Function
    End Class

    Public Class UltraListViewSubItemColumnsCollection
        Implements IEnumerable

        Private ReadOnly m_owner As UltraListView
        Private ReadOnly m_items As New List(Of UltraListViewSubItemColumn)

        Friend Sub New(ByVal owner As UltraListView)
            m_owner = owner
        End Sub

        Public Function Add(ByVal key As String) As UltraListViewSubItemColumn
            Return Add(New UltraListViewSubItemColumn(key))
        End Function

        Public Function Add(ByVal column As UltraListViewSubItemColumn) As UltraListViewSubItemColumn
            column.Owner = m_owner
            m_items.Add(column)
            m_owner.RebuildColumns()
            Return column
        End Function

        Public Sub Clear()
            m_items.Clear()
            m_owner.RebuildColumns()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraListViewSubItemColumn
            Get
                Return m_items(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As UltraListViewSubItemColumn
            Get
                ' A key that matches no column gives Nothing here. Infragistics' keyed collections
                ' throw an ArgumentException for an unknown key instead, so callers that test the
                ' result for Nothing behave differently there.
                Return m_items.Find(Function(c) String.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Public Function IndexOf(ByVal column As UltraListViewSubItemColumn) As Integer
            Return m_items.IndexOf(column)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_items.GetEnumerator()
        End Function
    End Class

    ''' <summary>The value of an item in a sub-item column.</summary>
    Public Class UltraListViewSubItem
        Friend Item As UltraListViewItem
        Private m_value As Object

        Public Sub New()
        End Sub

        Public Sub New(ByVal value As Object)
            m_value = value
        End Sub

        Public Property Value As Object
            Get
                Return m_value
            End Get
            Set(ByVal value As Object)
                m_value = value
                If Item IsNot Nothing Then Item.RefreshSubItems()
            End Set
        End Property

        Public Property Tag As Object

        Public ReadOnly Property Text As String
            Get
                Return If(m_value Is Nothing, "", m_value.ToString())
            End Get
        End Property
    End Class

    Public Class UltraListViewSubItemsCollection
        Implements IEnumerable

        Private ReadOnly m_item As UltraListViewItem
        Friend ReadOnly Items As New List(Of UltraListViewSubItem)

        Friend Sub New(ByVal item As UltraListViewItem)
            m_item = item
        End Sub

        Private Function Ensure(ByVal index As Integer) As UltraListViewSubItem
            While Items.Count <= index
                Items.Add(New UltraListViewSubItem() With {.Item = m_item})
            End While
            Return Items(index)
        End Function

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraListViewSubItem
            Get
                Return Ensure(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal column As UltraListViewSubItemColumn) As UltraListViewSubItem
            Get
                Return Ensure(Math.Max(0, column.Index))
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As UltraListViewSubItem
            Get
                Dim lv As UltraListView = m_item.Owner
                If lv Is Nothing Then Throw New InvalidOperationException("The item is not in a list.")
                Return Ensure(lv.SubItemColumns.IndexOf(lv.SubItemColumns(key)))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    ''' <summary>An item of the list: value (its text), key, sub-items, group and image.</summary>
    Public Class UltraListViewItem
        Inherits ListViewItem

        Private m_value As Object
        Private m_group As UltraListViewGroup
        Private ReadOnly m_appearance As New Appearance
        Private m_visible As Boolean = True
        Private ReadOnly m_subItems As UltraListViewSubItemsCollection

        Public Sub New()
            m_subItems = New UltraListViewSubItemsCollection(Me)
            AddHandler m_appearance.Changed, AddressOf OnAppearanceChanged
        End Sub

        Public Sub New(ByVal key As String)
            Me.New()
            Me.Key = key
        End Sub

        Public Sub New(ByVal value As Object, ByVal subItems() As UltraListViewSubItem)
            Me.New()
            Me.Value = value
            If subItems IsNot Nothing Then
                For Each s As UltraListViewSubItem In subItems
                    If s Is Nothing Then s = New UltraListViewSubItem()
                    s.Item = Me
                    m_subItems.Items.Add(s)
                Next
            End If
        End Sub

        Public Sub New(ByVal value As Object, ByVal subItemValues() As Object)
            Me.New()
            Me.Value = value
            If subItemValues IsNot Nothing Then
                For Each v As Object In subItemValues
                    m_subItems.Items.Add(New UltraListViewSubItem(v) With {.Item = Me})
                Next
            End If
        End Sub

        Friend Owner As UltraListView

        ''' <summary>The item's value; its text is the value's text.</summary>
        Public Property Value As Object
            Get
                Return m_value
            End Get
            Set(ByVal value As Object)
                m_value = value
                MyBase.Text = If(value Is Nothing, "", value.ToString())
            End Set
        End Property

        Public Shadows ReadOnly Property Text As String
            Get
                Return MyBase.Text
            End Get
        End Property

        Public Property Key As String
            Get
                Return Name
            End Get
            Set(ByVal value As String)
                Name = value
            End Set
        End Property

        Public Shadows ReadOnly Property SubItems As UltraListViewSubItemsCollection
            Get
                Return m_subItems
            End Get
        End Property

        Public ReadOnly Property Appearance As Appearance
            Get
                Return m_appearance
            End Get
        End Property

        Public Shadows Property Group As UltraListViewGroup
            Get
                Return m_group
            End Get
            Set(ByVal value As UltraListViewGroup)
                m_group = value
                MyBase.Group = If(value Is Nothing, Nothing, value.BaseGroup)
            End Set
        End Property

        Public ReadOnly Property IsSelected As Boolean
            Get
                Return Selected
            End Get
        End Property

        Public ReadOnly Property IsActive As Boolean
            Get
                Return Focused
            End Get
        End Property

        ''' <summary>Makes the item the active (focused) item.</summary>
        Public Sub Activate()
            Focused = True
            EnsureVisible()
            If Owner IsNot Nothing Then Owner.OnActiveItemChanged()
        End Sub

        ''' <summary>A hidden item stays in the Items collection but leaves the ListView.</summary>
        Public Property Visible As Boolean
            Get
                Return m_visible
            End Get
            Set(ByVal value As Boolean)
                If value = m_visible Then Return
                m_visible = value
                If Owner IsNot Nothing Then Owner.RebuildItems()
            End Set
        End Property

        Friend Sub RefreshSubItems()
            While MyBase.SubItems.Count > 1
                MyBase.SubItems.RemoveAt(MyBase.SubItems.Count - 1)
            End While
            Dim n As Integer = If(Owner Is Nothing, m_subItems.Count, Owner.SubItemColumns.Count)
            For i As Integer = 0 To n - 1
                Dim v As Object = If(i < m_subItems.Count, m_subItems.Items(i).Value, Nothing)
                Dim s As String
                If Owner IsNot Nothing Then
                    s = Owner.SubItemColumns(i).FormatValue(v)
                Else
                    s = If(v Is Nothing, "", v.ToString())
                End If
                MyBase.SubItems.Add(s)
            Next
        End Sub

        Friend Sub OnAppearanceChanged(ByVal sender As Object, ByVal e As EventArgs)
            If Owner IsNot Nothing Then ImageIndex = Owner.ImageIndexOf(m_appearance.Image)
        End Sub
    End Class

    Public Class UltraListViewItemsCollection
        Implements IEnumerable

        Private ReadOnly m_owner As UltraListView
        Friend ReadOnly Items As New List(Of UltraListViewItem)

        Friend Sub New(ByVal owner As UltraListView)
            m_owner = owner
        End Sub

        Public Function Add(ByVal item As UltraListViewItem) As UltraListViewItem
            Attach(item)
            Items.Add(item)
            If item.Visible Then m_owner.BaseItems.Add(item)
            Return item
        End Function

        Public Function Add(ByVal key As String, ByVal value As Object) As UltraListViewItem
            Dim it As New UltraListViewItem(key)
            it.Value = value
            Return Add(it)
        End Function

        Public Sub AddRange(ByVal newItems() As UltraListViewItem)
            Dim visible As New List(Of ListViewItem)
            For Each it As UltraListViewItem In newItems
                If it Is Nothing Then Continue For
                Attach(it)
                Items.Add(it)
                If it.Visible Then visible.Add(it)
            Next
            m_owner.BaseItems.AddRange(visible.ToArray())
        End Sub

        Private Sub Attach(ByVal it As UltraListViewItem)
            it.Owner = m_owner
            it.RefreshSubItems()
            it.OnAppearanceChanged(Nothing, EventArgs.Empty)
        End Sub

        Public Sub Remove(ByVal item As UltraListViewItem)
            Items.Remove(item)
            If item.ListView Is m_owner Then m_owner.BaseItems.Remove(item)
            item.Owner = Nothing
        End Sub

        Public Sub RemoveAt(ByVal index As Integer)
            Remove(Items(index))
        End Sub

        Public Sub Clear()
            For Each it As UltraListViewItem In Items
                it.Owner = Nothing
            Next
            Items.Clear()
            m_owner.BaseItems.Clear()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraListViewItem
            Get
                Return Items(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As UltraListViewItem
            Get
                ' An unknown key gives Nothing here, while the Infragistics items collection
                ' throws for a key it does not hold. Exists relies on this Nothing result, so it
                ' does not carry over to code written against the real collection.
                Return Items.Find(Function(i) String.Equals(i.Key, key, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Public Function Exists(ByVal key As String) As Boolean
            Return Item(key) IsNot Nothing
        End Function

        Public Function IndexOf(ByVal item As UltraListViewItem) As Integer
            Return Items.IndexOf(item)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class UltraListViewSelectedItemsCollection
        Implements IEnumerable

        Private ReadOnly m_owner As UltraListView

        Friend Sub New(ByVal owner As UltraListView)
            m_owner = owner
        End Sub

        Private Function List() As List(Of UltraListViewItem)
            Return m_owner.Items.Items.FindAll(Function(it) it.Selected AndAlso it.ListView Is m_owner)
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return List().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraListViewItem
            Get
                Return List()(index)
            End Get
        End Property

        Public Sub Add(ByVal item As UltraListViewItem)
            If Not m_owner.MultiSelect Then Clear()
            item.Selected = True
        End Sub

        Public Sub Remove(ByVal item As UltraListViewItem)
            item.Selected = False
        End Sub

        Public Sub Clear()
            For Each it As ListViewItem In List()
                it.Selected = False
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List().GetEnumerator()
        End Function
    End Class

    ''' <summary>A group of items, on a ListViewGroup.</summary>
    Public Class UltraListViewGroup
        Friend ReadOnly BaseGroup As ListViewGroup

        Friend Sub New(ByVal key As String, ByVal text As String)
            BaseGroup = New ListViewGroup(key, text)
        End Sub

        Public ReadOnly Property Key As String
            Get
                Return BaseGroup.Name
            End Get
        End Property

        Public Property Text As String
            Get
                Return BaseGroup.Header
            End Get
            Set(ByVal value As String)
                BaseGroup.Header = value
            End Set
        End Property

        Public Property Tag As Object
    End Class

    Public Class UltraListViewGroupsCollection
        Implements IEnumerable

        Private ReadOnly m_owner As UltraListView
        Private ReadOnly m_items As New List(Of UltraListViewGroup)

        Friend Sub New(ByVal owner As UltraListView)
            m_owner = owner
        End Sub

        Public Function Add(ByVal key As String) As UltraListViewGroup
            Return Add(key, key)
        End Function

        Public Function Add(ByVal key As String, ByVal text As String) As UltraListViewGroup
            Dim g As New UltraListViewGroup(key, text)
            m_items.Add(g)
            m_owner.BaseGroups.Add(g.BaseGroup)
            Return g
        End Function

        Public Sub Clear()
            For Each it As UltraListViewItem In m_owner.Items
                it.Group = Nothing
            Next
            m_items.Clear()
            m_owner.BaseGroups.Clear()
        End Sub

        Public Function Exists(ByVal key As String) As Boolean
            Return m_items.Exists(Function(g) g.Key = key)
        End Function

        ''' <summary>Orders the groups with a comparer of UltraListViewGroups.</summary>
        Public Sub Sort(ByVal comparer As IComparer)
            m_items.Sort(Function(a, b) comparer.Compare(a, b))
            m_owner.BeginUpdate()
            m_owner.BaseGroups.Clear()
            For Each g As UltraListViewGroup In m_items
                m_owner.BaseGroups.Add(g.BaseGroup)
            Next
            For Each it As UltraListViewItem In m_owner.Items
                If it.Group IsNot Nothing Then it.Group = it.Group
            Next
            m_owner.EndUpdate()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraListViewGroup
            Get
                Return m_items(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As UltraListViewGroup
            Get
                Dim g As UltraListViewGroup = m_items.Find(Function(x) x.Key = key)
                If g Is Nothing Then Throw New ArgumentException("Key not found: " & key)
                Return g
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_items.GetEnumerator()
        End Function
    End Class

    Public Class UltraListViewItemSettings
        Private ReadOnly m_owner As UltraListView
        Private m_selectionType As SelectionType
        Private m_allowEdit As DefaultableBoolean
        Private m_hotTracking As DefaultableBoolean
        Private m_hideSelection As DefaultableBoolean

        Friend Sub New(ByVal owner As UltraListView)
            m_owner = owner
        End Sub

        Public Property AllowEdit As DefaultableBoolean
            Get
                Return m_allowEdit
            End Get
            Set(ByVal value As DefaultableBoolean)
                m_allowEdit = value
                m_owner.LabelEdit = (value = DefaultableBoolean.True)
            End Set
        End Property

        Public Property HideSelection As DefaultableBoolean
            Get
                Return m_hideSelection
            End Get
            Set(ByVal value As DefaultableBoolean)
                m_hideSelection = value
                m_owner.HideSelection = (value = DefaultableBoolean.True)
            End Set
        End Property

        Public Property HotTracking As DefaultableBoolean
            Get
                Return m_hotTracking
            End Get
            Set(ByVal value As DefaultableBoolean)
                m_hotTracking = value
                m_owner.HotTracking = (value = DefaultableBoolean.True)
            End Set
        End Property

        Public Property SelectionType As SelectionType
            Get
                Return m_selectionType
            End Get
            Set(ByVal value As SelectionType)
                m_selectionType = value
                ' SelectionType.None only turns off multi-select in this stub, so the user can
                ' still select a single item. In Infragistics, None allows no selection at all.
                m_owner.MultiSelect = (value = SelectionType.Extended OrElse value = SelectionType.Default)
            End Set
        End Property

        ''' <summary>
        ''' Only stored here; no code in the stub reads it, so selected items keep the ListView's
        ''' own highlight. In Infragistics, this appearance styles the selected items.
        ''' </summary>
        Public Property SelectedAppearance As Appearance
        Public Property SubItemsVisibleInToolTipByDefault As DefaultableBoolean
    End Class

    Public Class UltraListViewDetailsViewSettings
        Private ReadOnly m_owner As UltraListView
        Private m_fullRowSelect As Boolean

        Friend Sub New(ByVal owner As UltraListView)
            m_owner = owner
        End Sub

        ''' <summary>The images that item appearance indexes refer to.</summary>
        Public Property ImageList As ImageList
            Get
                Return m_imageList
            End Get
            Set(ByVal value As ImageList)
                m_imageList = value
                m_owner.RefreshImages()
            End Set
        End Property

        Private m_imageList As ImageList

        Public Property FullRowSelect As Boolean
            Get
                Return m_fullRowSelect
            End Get
            Set(ByVal value As Boolean)
                m_fullRowSelect = value
                m_owner.FullRowSelect = value
            End Set
        End Property

        ''' <summary>
        ''' These four settings are only stored; nothing in the stub reads them. Columns keep the
        ''' widths set on them and headers show no sort indicator, whereas in Infragistics these
        ''' settings resize columns, show or hide sort indicators and set the default visibility of
        ''' sub-item columns.
        ''' </summary>
        Public Property AutoFitColumns As AutoFitColumns
        Public Property ColumnAutoSizeMode As ColumnAutoSizeMode = ColumnAutoSizeMode.Default
        Public Property ColumnsShowSortIndicators As Boolean = True
        Public Property SubItemColumnsVisibleByDefault As Boolean = True
    End Class

    Public Class UltraListViewIconsViewSettings
        Private ReadOnly m_owner As UltraListView
        Private m_imageList As ImageList
        Private m_imageSize As Size

        Friend Sub New(ByVal owner As UltraListView)
            m_owner = owner
        End Sub

        Public Property ImageList As ImageList
            Get
                Return m_imageList
            End Get
            Set(ByVal value As ImageList)
                m_imageList = value
                m_owner.RefreshImages()
            End Set
        End Property

        ''' <summary>The size of the item images in the Icons view.</summary>
        Public Property ImageSize As Size
            Get
                Return m_imageSize
            End Get
            Set(ByVal value As Size)
                m_imageSize = value
                m_owner.RefreshImages()
            End Set
        End Property

        ''' <summary>
        ''' ItemSize and Spacing are only stored, with no effect on the layout. In Infragistics they
        ''' set the item size and gaps in the Icons view.
        ''' </summary>
        Public Property ItemSize As Size
        Public Property Spacing As Size
    End Class

    Public Class UltraListViewThumbnailsViewSettings
        Private ReadOnly m_owner As UltraListView
        Private m_imageSize As Size

        Friend Sub New(ByVal owner As UltraListView)
            m_owner = owner
        End Sub

        ''' <summary>The size of the item images in the Thumbnails view.</summary>
        Public Property ImageSize As Size
            Get
                Return m_imageSize
            End Get
            Set(ByVal value As Size)
                m_imageSize = value
                m_owner.RefreshImages()
            End Set
        End Property

        Public Property Spacing As Size
    End Class

    ''' <summary>The list: a ListView whose items are UltraListViewItems.</summary>
    Public Class UltraListView
        Inherits ListView
        Implements ISupportInitialize

        Private m_view As UltraListViewStyle = UltraListViewStyle.Details
        Private m_updating As Integer
        Private m_sortColumn As UltraListViewColumnBase
        Private m_sortDescending As Boolean
        Private ReadOnly m_small As New ImageList() With {.ColorDepth = ColorDepth.Depth32Bit, .ImageSize = New Size(16, 16)}
        Private ReadOnly m_large As New ImageList() With {.ColorDepth = ColorDepth.Depth32Bit, .ImageSize = New Size(32, 32)}
        Private ReadOnly m_sources As New List(Of Image)
        Private ReadOnly m_sourceIndex As New Dictionary(Of Image, Integer)
        Private ReadOnly m_userIndex As New Dictionary(Of String, Integer)
        Private m_activeItem As UltraListViewItem

        Public Event ItemActivated(ByVal sender As Object, ByVal e As ItemActivatedEventArgs)

        Public Sub New()
            MainColumn = New UltraListViewMainColumn() With {.Owner = Me}
            Items = New UltraListViewItemsCollection(Me)
            SelectedItems = New UltraListViewSelectedItemsCollection(Me)
            SubItemColumns = New UltraListViewSubItemColumnsCollection(Me)
            Groups = New UltraListViewGroupsCollection(Me)
            ItemSettings = New UltraListViewItemSettings(Me)
            ViewSettingsDetails = New UltraListViewDetailsViewSettings(Me)
            ViewSettingsIcons = New UltraListViewIconsViewSettings(Me)
            ViewSettingsThumbnails = New UltraListViewThumbnailsViewSettings(Me)
            MyBase.SmallImageList = m_small
            MyBase.LargeImageList = m_large
            MyBase.View = System.Windows.Forms.View.Details
            ShowGroups = False
            RebuildColumns()
        End Sub

        Public ReadOnly Property MainColumn As UltraListViewMainColumn
        Public Shadows ReadOnly Property Items As UltraListViewItemsCollection
        Public Shadows ReadOnly Property SelectedItems As UltraListViewSelectedItemsCollection
        Public ReadOnly Property SubItemColumns As UltraListViewSubItemColumnsCollection
        Public Shadows ReadOnly Property Groups As UltraListViewGroupsCollection
        Public ReadOnly Property ItemSettings As UltraListViewItemSettings
        Public ReadOnly Property ViewSettingsDetails As UltraListViewDetailsViewSettings
        Public ReadOnly Property ViewSettingsIcons As UltraListViewIconsViewSettings
        Public ReadOnly Property ViewSettingsThumbnails As UltraListViewThumbnailsViewSettings
        Public Property Appearance As Appearance

        Friend ReadOnly Property BaseItems As ListView.ListViewItemCollection
            Get
                Return MyBase.Items
            End Get
        End Property

        Friend ReadOnly Property BaseSelectedItems As ListView.SelectedListViewItemCollection
            Get
                Return MyBase.SelectedItems
            End Get
        End Property

        Friend ReadOnly Property BaseGroups As ListViewGroupCollection
            Get
                Return MyBase.Groups
            End Get
        End Property

        Public ReadOnly Property ActiveItem As UltraListViewItem
            Get
                Return TryCast(FocusedItem, UltraListViewItem)
            End Get
        End Property

        Public Shadows Property View As UltraListViewStyle
            Get
                Return m_view
            End Get
            Set(ByVal value As UltraListViewStyle)
                m_view = value
                Select Case value
                    Case UltraListViewStyle.Details
                        MyBase.View = System.Windows.Forms.View.Details
                    Case UltraListViewStyle.List
                        MyBase.View = System.Windows.Forms.View.List
                    Case UltraListViewStyle.Tiles
                        MyBase.View = System.Windows.Forms.View.Tile
                    Case Else
                        MyBase.View = System.Windows.Forms.View.LargeIcon
                End Select
                RefreshImages()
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

        Public Shadows Sub EndUpdate(ByVal immediate As Boolean)
            ' The immediate argument is ignored, so this works exactly like EndUpdate(). In
            ' Infragistics, passing False ends the update without invalidating the control.
            EndUpdate()
        End Sub

        ''' <summary>Index in the control's image lists of an Image, or of an index in the ImageList of the view settings.</summary>
        Friend Function ImageIndexOf(ByVal img As Object) As Integer
            If img Is Nothing Then Return -1
            Dim im As Image = TryCast(img, Image)
            If im Is Nothing AndAlso IsNumeric(img) Then
                Dim user As ImageList = If(ViewSettingsDetails.ImageList, ViewSettingsIcons.ImageList)
                Dim i As Integer = CInt(img)
                If user Is Nothing OrElse i < 0 OrElse i >= user.Images.Count Then Return -1
                Dim key As String = user.GetHashCode() & ":" & user.Images.Count & ":" & i
                Dim j As Integer
                If m_userIndex.TryGetValue(key, j) Then Return j
                j = AddImage(user.Images(i))
                m_userIndex(key) = j
                Return j
            End If
            If im Is Nothing Then Return -1
            Dim k As Integer
            If m_sourceIndex.TryGetValue(im, k) Then Return k
            k = AddImage(im)
            m_sourceIndex(im) = k
            Return k
        End Function

        Private Function AddImage(ByVal im As Image) As Integer
            m_sources.Add(im)
            m_small.Images.Add(im)
            m_large.Images.Add(im)
            Return m_sources.Count - 1
        End Function

        ''' <summary>The large images take the size of the current view's settings.</summary>
        Friend Sub RefreshImages()
            If m_large Is Nothing Then Return
            Dim sz As Size = New Size(32, 32)
            If m_view = UltraListViewStyle.Thumbnails AndAlso ViewSettingsThumbnails IsNot Nothing AndAlso ViewSettingsThumbnails.ImageSize.Width > 0 Then
                sz = ViewSettingsThumbnails.ImageSize
            ElseIf m_view = UltraListViewStyle.Thumbnails Then
                sz = New Size(96, 96)
            ElseIf ViewSettingsIcons IsNot Nothing AndAlso ViewSettingsIcons.ImageSize.Width > 0 AndAlso ViewSettingsIcons.ImageSize.Height > 0 Then
                sz = ViewSettingsIcons.ImageSize
            End If
            sz = New Size(Math.Min(256, Math.Max(1, sz.Width)), Math.Min(256, Math.Max(1, sz.Height)))
            If m_large.ImageSize <> sz Then
                m_large.ImageSize = sz
                m_large.Images.Clear()
                For Each im As Image In m_sources
                    m_large.Images.Add(im)
                Next
            End If
            If Items IsNot Nothing Then
                For Each it As UltraListViewItem In Items
                    it.OnAppearanceChanged(Nothing, EventArgs.Empty)
                Next
            End If
        End Sub

        Friend Sub RebuildColumns()
            BeginUpdate()
            Columns.Clear()
            Columns.Add(MainColumn.Header)
            For Each c As UltraListViewSubItemColumn In SubItemColumns
                Columns.Add(c.Header)
            Next
            For Each it As UltraListViewItem In Items
                it.RefreshSubItems()
            Next
            EndUpdate()
        End Sub

        Friend Sub RebuildItems()
            BeginUpdate()
            MyBase.Items.Clear()
            For Each it As UltraListViewItem In Items
                If it.Visible Then MyBase.Items.Add(it)
            Next
            EndUpdate()
        End Sub

        ''' <summary>Raises ItemActivated when the active item changed (a click, the arrow keys, Activate()).</summary>
        Friend Sub OnActiveItemChanged()
            If ActiveItem Is m_activeItem Then Return
            m_activeItem = ActiveItem
            If m_activeItem IsNot Nothing Then RaiseEvent ItemActivated(Me, New ItemActivatedEventArgs(m_activeItem))
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            OnActiveItemChanged()
        End Sub

        ''' <summary>
        ''' The arrow keys move the active item. Mono's ListView moves it when the message loop
        ''' pre-processes the key, which a loop of DoEvents (the host's) does not: then it is done here.
        ''' </summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            If ActiveItem Is m_activeItem AndAlso IsInputKey(e.KeyCode) Then MyBase.PreProcessMessage(Message.Create(Handle, &H100, New IntPtr(e.KeyCode), IntPtr.Zero))
            MyBase.OnKeyDown(e)
            OnActiveItemChanged()
        End Sub

        Protected Overrides Sub OnItemActivate(ByVal e As EventArgs)
            MyBase.OnItemActivate(e)
            Dim it As UltraListViewItem = TryCast(FocusedItem, UltraListViewItem)
            If it Is Nothing AndAlso SelectedItems.Count > 0 Then it = SelectedItems(0)
            If it IsNot Nothing Then RaiseEvent ItemActivated(Me, New ItemActivatedEventArgs(it))
        End Sub

        ''' <summary>A click on a column header sorts the items on it (with its SortComparer, if any).</summary>
        Protected Overrides Sub OnColumnClick(ByVal e As ColumnClickEventArgs)
            MyBase.OnColumnClick(e)
            Dim col As UltraListViewColumnBase = If(e.Column = 0, CType(MainColumn, UltraListViewColumnBase), SubItemColumns(e.Column - 1))
            m_sortDescending = (col Is m_sortColumn) AndAlso Not m_sortDescending
            m_sortColumn = col
            Dim cmp As IComparer = col.SortComparer
            Dim sub_ As UltraListViewSubItemColumn = TryCast(col, UltraListViewSubItemColumn)
            Dim sorted As New List(Of UltraListViewItem)(Items.Items)
            sorted.Sort(Function(a, b)
                            Dim r As Integer
                            If cmp IsNot Nothing Then
                                r = cmp.Compare(a, b)
                            Else
                                Dim va As Object = If(sub_ Is Nothing, a.Value, a.SubItems(sub_).Value)
                                Dim vb As Object = If(sub_ Is Nothing, b.Value, b.SubItems(sub_).Value)
                                r = Comparer.Default.Compare(va, vb)
                            End If
                            Return If(m_sortDescending, -r, r)
                        End Function)
            Items.Items.Clear()
            Items.Items.AddRange(sorted)
            RebuildItems()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
