' Stands in for Infragistics.Win.UltraWinTree (Infragistics WinForms): UltraTree on a TreeView,
' with nodes found by key, node images, expansion indicators, single or extended selection and
' the select and expand events the dialogs handle.

Namespace Infragistics.Win.UltraWinTree

    Public Enum SelectType
        [Default] = 0
        None
        [Single]
        Extended
        SingleAutoDrag
        ExtendedAutoDrag
    End Enum

    Public Enum ShowExpansionIndicator
        [Default] = 0
        Always
        CheckOnExpand
        CheckOnDisplay
        Never
    End Enum

    Public Enum ViewStyle
        [Default] = 0
        Standard
        FreeForm
        OutlookExpress
        Grid
    End Enum

#Region "Event args"

    Public Class SelectEventArgs
        Inherits EventArgs

        Public Sub New(ByVal newSelections As SelectedNodesCollection)
            Me.NewSelections = newSelections
        End Sub

        Public ReadOnly Property NewSelections As SelectedNodesCollection
    End Class

    Public Class BeforeSelectEventArgs
        Inherits CancelEventArgs

        Public Sub New(ByVal newSelections As SelectedNodesCollection)
            Me.NewSelections = newSelections
        End Sub

        Public ReadOnly Property NewSelections As SelectedNodesCollection
    End Class

    Public Class NodeEventArgs
        Inherits EventArgs

        Public Sub New(ByVal node As UltraTreeNode)
            TreeNode = node
        End Sub

        Public ReadOnly Property TreeNode As UltraTreeNode
    End Class

    Public Class CancelableNodeEventArgs
        Inherits CancelEventArgs

        Public Sub New(ByVal node As UltraTreeNode)
            TreeNode = node
        End Sub

        Public ReadOnly Property TreeNode As UltraTreeNode
    End Class

#End Region

    ''' <summary>Settings of the tree or of one node; a node's own settings win over the tree's.</summary>
    Public Class Override
        Private m_labelEdit As DefaultableBoolean
        Private m_selectionType As SelectType
        Private m_showExpansionIndicator As ShowExpansionIndicator
        Private m_itemHeight As Integer = -1

        Friend Event Changed As EventHandler

        Public Sub New()
            AddHandler NodeAppearance.Changed, AddressOf OnChanged
            AddHandler ExpandedNodeAppearance.Changed, AddressOf OnChanged
        End Sub

        Private Sub OnChanged(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Of NodeAppearance and ExpandedNodeAppearance, the stub reads only Image, in ApplyImage;
        ''' their colours and fonts are ignored, whereas Infragistics draws the node with them.
        ''' </summary>
        Public ReadOnly Property NodeAppearance As New Appearance
        Public ReadOnly Property ExpandedNodeAppearance As New Appearance
        Public Property AllowDelete As DefaultableBoolean
        Public Property AllowPaste As DefaultableBoolean

        Public Property LabelEdit As DefaultableBoolean
            Get
                Return m_labelEdit
            End Get
            Set(ByVal value As DefaultableBoolean)
                m_labelEdit = value
                OnChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property SelectionType As SelectType
            Get
                Return m_selectionType
            End Get
            Set(ByVal value As SelectType)
                m_selectionType = value
                OnChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property ShowExpansionIndicator As ShowExpansionIndicator
            Get
                Return m_showExpansionIndicator
            End Get
            Set(ByVal value As ShowExpansionIndicator)
                m_showExpansionIndicator = value
                OnChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>Height of the node's line; 0 hides the node.</summary>
        Public Property ItemHeight As Integer
            Get
                Return m_itemHeight
            End Get
            Set(ByVal value As Integer)
                m_itemHeight = value
                OnChanged(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    ''' <summary>The images drawn left of a node's text; the first one is the node's image.</summary>
    Public Class NodeImagesCollection
        Implements IEnumerable

        Private ReadOnly m_node As UltraTreeNode
        Private ReadOnly m_items As New List(Of Object)

        Friend Sub New(ByVal node As UltraTreeNode)
            m_node = node
        End Sub

        Public Property Tag As Object

        Public Function Add(ByVal image As Object) As Integer
            m_items.Add(image)
            m_node.ApplyImage()
            Return m_items.Count - 1
        End Function

        Public Sub Clear()
            m_items.Clear()
            m_node.ApplyImage()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_items.Count
            End Get
        End Property

        Default Public Property Item(ByVal index As Integer) As Object
            Get
                Return m_items(index)
            End Get
            Set(ByVal value As Object)
                If index = m_items.Count Then m_items.Add(value) Else m_items(index) = value
                m_node.ApplyImage()
            End Set
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_items.GetEnumerator()
        End Function
    End Class

    Public Class NodeEnumerator
        Implements IEnumerator

        Private ReadOnly m_nodes As List(Of UltraTreeNode)
        Private m_index As Integer = -1

        Friend Sub New(ByVal nodes As List(Of UltraTreeNode))
            m_nodes = nodes
        End Sub

        Public ReadOnly Property Current As UltraTreeNode
            Get
                Return m_nodes(m_index)
            End Get
        End Property

        Private ReadOnly Property CurrentObject As Object Implements IEnumerator.Current
            Get
                Return Current
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            m_index += 1
            Return m_index < m_nodes.Count
        End Function

        Public Sub Reset() Implements IEnumerator.Reset
            m_index = -1
        End Sub
    End Class

    ''' <summary>The child nodes of the tree or of a node (the TreeView's own collection, without placeholders).</summary>
    Public Class TreeNodesCollection
        Implements IEnumerable

        Private ReadOnly m_tree As UltraTree
        Private ReadOnly m_parent As UltraTreeNode

        Friend Sub New(ByVal tree As UltraTree, ByVal parent As UltraTreeNode)
            m_tree = tree
            m_parent = parent
        End Sub

        Friend ReadOnly Property Base As TreeNodeCollection
            Get
                If m_parent IsNot Nothing Then Return m_parent.BaseNodes
                Return m_tree.BaseNodes
            End Get
        End Property

        Friend ReadOnly Property List As List(Of UltraTreeNode)
            Get
                Dim l As New List(Of UltraTreeNode)
                For Each n As TreeNode In Base
                    Dim u As UltraTreeNode = TryCast(n, UltraTreeNode)
                    If u IsNot Nothing Then l.Add(u)
                Next
                Return l
            End Get
        End Property

        Public Function Add() As UltraTreeNode
            Return Add(New UltraTreeNode())
        End Function

        Public Function Add(ByVal key As String) As UltraTreeNode
            Return Add(key, key)
        End Function

        Public Function Add(ByVal key As String, ByVal text As String) As UltraTreeNode
            Return Add(New UltraTreeNode(key, text))
        End Function

        Public Function Add(ByVal node As UltraTreeNode) As UltraTreeNode
            Dim ph As TreeNode = Placeholder()
            Base.Add(node)
            If ph IsNot Nothing Then ph.Remove()
            node.Attached()
            If m_parent IsNot Nothing AndAlso m_parent.WantExpanded AndAlso Not m_parent.Expanding AndAlso Not m_parent.IsExpanded Then m_parent.Expand()
            Return node
        End Function

        Public Sub AddRange(ByVal nodes() As UltraTreeNode)
            For Each n As UltraTreeNode In nodes
                Add(n)
            Next
        End Sub

        Friend Sub Insert(ByVal index As Integer, ByVal node As UltraTreeNode)
            Base.Insert(Math.Max(0, Math.Min(index, Base.Count)), node)
            node.Attached()
        End Sub

        Private Function Placeholder() As TreeNode
            For Each n As TreeNode In Base
                If Not TypeOf n Is UltraTreeNode Then Return n
            Next
            Return Nothing
        End Function

        Public Sub Remove(ByVal node As UltraTreeNode)
            If node IsNot Nothing AndAlso Base.Contains(node) Then
                node.Selected = False
                node.Remove()
            End If
        End Sub

        Public Sub Clear()
            Dim t As UltraTree = m_tree
            If t IsNot Nothing Then t.ForgetSelection(Me)
            Base.Clear()
            If m_parent IsNot Nothing Then m_parent.ApplyIndicator()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraTreeNode
            Get
                Return List(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal key As String) As UltraTreeNode
            Get
                Return List.Find(Function(n) n.Key = key)
            End Get
        End Property

        Public Function Exists(ByVal key As String) As Boolean
            Return Item(key) IsNot Nothing
        End Function

        ''' <summary>The nodes of this collection, as an array.</summary>
        Public ReadOnly Property All As Object()
            Get
                Return List.ToArray()
            End Get
        End Property

        Public Function IndexOf(ByVal node As UltraTreeNode) As Integer
            Return List.IndexOf(node)
        End Function

        Public Function GetEnumerator() As NodeEnumerator
            Return New NodeEnumerator(List)
        End Function

        Private Function GetEnumeratorBase() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>A node: key, text, images, children, expansion and selection.</summary>
    Public Class UltraTreeNode
        Inherits TreeNode

        Private m_override As Override
        Private ReadOnly m_leftImages As NodeImagesCollection
        Private m_nodes As TreeNodesCollection

        Public Sub New()
            Me.New("", "")
        End Sub

        Public Sub New(ByVal key As String)
            Me.New(key, key)
        End Sub

        Public Sub New(ByVal key As String, ByVal text As String)
            MyBase.New(text)
            Name = If(key, "")
            m_leftImages = New NodeImagesCollection(Me)
        End Sub

        Public ReadOnly Property Key As String
            Get
                Return Name
            End Get
        End Property

        Public Property DataKey As Object

        Friend ReadOnly Property BaseNodes As TreeNodeCollection
            Get
                Return MyBase.Nodes
            End Get
        End Property

        Public Shadows ReadOnly Property Nodes As TreeNodesCollection
            Get
                If m_nodes Is Nothing Then m_nodes = New TreeNodesCollection(Nothing, Me)
                Return m_nodes
            End Get
        End Property

        Public ReadOnly Property HasNodes As Boolean
            Get
                Return Nodes.Count > 0
            End Get
        End Property

        Public ReadOnly Property Control As UltraTree
            Get
                Return TryCast(TreeView, UltraTree)
            End Get
        End Property

        Public Shadows ReadOnly Property Parent As UltraTreeNode
            Get
                Return TryCast(MyBase.Parent, UltraTreeNode)
            End Get
        End Property

        Public ReadOnly Property RootNode As UltraTreeNode
            Get
                Dim n As UltraTreeNode = Me
                While n.Parent IsNot Nothing
                    n = n.Parent
                End While
                Return n
            End Get
        End Property

        Public Shadows ReadOnly Property NextVisibleNode As UltraTreeNode
            Get
                Dim n As TreeNode = MyBase.NextVisibleNode
                While n IsNot Nothing AndAlso Not TypeOf n Is UltraTreeNode
                    n = n.NextVisibleNode
                End While
                Return DirectCast(n, UltraTreeNode)
            End Get
        End Property

        ''' <summary>Expanded; a node expanded before it has children opens when they come.</summary>
        Public Property Expanded As Boolean
            Get
                Return IsExpanded OrElse (WantExpanded AndAlso Nodes.Count = 0)
            End Get
            Set(ByVal value As Boolean)
                WantExpanded = value
                If value Then Expand() Else Collapse()
            End Set
        End Property

        Friend WantExpanded As Boolean
        Friend Expanding As Boolean

        Public Property Selected As Boolean
            Get
                Dim t As UltraTree = Control
                Return t IsNot Nothing AndAlso t.IsNodeSelected(Me)
            End Get
            Set(ByVal value As Boolean)
                Dim t As UltraTree = Control
                If t IsNot Nothing Then t.SetNodeSelected(Me, value)
            End Set
        End Property

        ''' <summary>
        ''' The stub only stores Visible, so a node set to False still shows in the TreeView; in
        ''' Infragistics such a node is hidden.
        ''' </summary>
        Public Property Visible As Boolean = True

        Public ReadOnly Property LeftImages As NodeImagesCollection
            Get
                Return m_leftImages
            End Get
        End Property

        ''' <summary>This node's own settings (images, expansion indicator, label editing).</summary>
        Public ReadOnly Property Override As Override
            Get
                If m_override Is Nothing Then
                    m_override = New Override()
                    AddHandler m_override.Changed, Sub(s, e)
                                                       ApplyImage()
                                                       ApplyIndicator()
                                                       If m_override.LabelEdit = DefaultableBoolean.True AndAlso Control IsNot Nothing Then Control.LabelEdit = True
                                                   End Sub
                End If
                Return m_override
            End Get
        End Property

        Friend ReadOnly Property HasOverride As Boolean
            Get
                Return m_override IsNot Nothing
            End Get
        End Property

        Public Sub BringIntoView()
            EnsureVisible()
        End Sub

        ''' <summary>Moves the node into a collection (of the same tree) at an index.</summary>
        Public Sub Reposition(ByVal nodes As TreeNodesCollection, ByVal index As Integer)
            Dim sel As Boolean = Selected
            If MyBase.Parent IsNot Nothing OrElse TreeView IsNot Nothing Then Remove()
            nodes.Insert(index, Me)
            If sel Then Selected = True
        End Sub

        Public Overrides Function Clone() As Object
            Dim n As New UltraTreeNode(Key, Text)
            n.Tag = Tag
            n.DataKey = DataKey
            If m_override IsNot Nothing Then
                n.Override.NodeAppearance.Image = m_override.NodeAppearance.Image
                n.Override.ExpandedNodeAppearance.Image = m_override.ExpandedNodeAppearance.Image
                n.Override.ShowExpansionIndicator = m_override.ShowExpansionIndicator
                n.Override.LabelEdit = m_override.LabelEdit
            End If
            For Each img As Object In m_leftImages
                n.LeftImages.Add(img)
            Next
            For Each c As UltraTreeNode In Nodes
                n.Nodes.Add(DirectCast(c.Clone(), UltraTreeNode))
            Next
            Return n
        End Function

        ''' <summary>Called when the node joins a tree: applies its images and indicator there.</summary>
        Friend Sub Attached()
            ApplyImage()
            ApplyIndicator()
            For Each c As UltraTreeNode In Nodes
                c.Attached()
            Next
        End Sub

        ''' <summary>The node's image: its first left image, else its (expanded) appearance image.</summary>
        Friend Sub ApplyImage()
            Dim t As UltraTree = Control
            If t Is Nothing Then Return
            Dim img As Object = Nothing
            ' Only the first left image is shown, as the TreeView's single node image;
            ' Infragistics draws every entry of LeftImages in a row before the text.
            If m_leftImages.Count > 0 Then img = m_leftImages(0)
            If img Is Nothing AndAlso m_override IsNot Nothing Then
                If IsExpanded AndAlso m_override.ExpandedNodeAppearance.Image IsNot Nothing Then
                    img = m_override.ExpandedNodeAppearance.Image
                Else
                    img = m_override.NodeAppearance.Image
                End If
            End If
            Dim i As Integer = t.ImageIndexOf(img)
            ImageIndex = i
            SelectedImageIndex = i
        End Sub

        ''' <summary>Always shows the expansion indicator through a placeholder child; Never removes it.</summary>
        Friend Sub ApplyIndicator()
            Dim mode As ShowExpansionIndicator = ShowExpansionIndicator.Default
            If m_override IsNot Nothing Then mode = m_override.ShowExpansionIndicator
            If mode = ShowExpansionIndicator.Default AndAlso Control IsNot Nothing Then mode = Control.Override.ShowExpansionIndicator
            Dim ph As TreeNode = Nothing
            For Each n As TreeNode In MyBase.Nodes
                If Not TypeOf n Is UltraTreeNode Then ph = n
            Next
            Dim want As Boolean = (mode = ShowExpansionIndicator.Always OrElse mode = ShowExpansionIndicator.CheckOnExpand) AndAlso Nodes.Count = 0
            If want AndAlso ph Is Nothing Then
                MyBase.Nodes.Add(New TreeNode(""))
            ElseIf Not want AndAlso ph IsNot Nothing Then
                ph.Remove()
            End If
        End Sub
    End Class

    ''' <summary>The selected nodes.</summary>
    Public Class SelectedNodesCollection
        Implements IEnumerable

        Friend ReadOnly Items As New List(Of UltraTreeNode)

        Friend Sub New()
        End Sub

        Friend Sub New(ByVal nodes As IEnumerable(Of UltraTreeNode))
            Items.AddRange(nodes)
        End Sub

        Friend Owner As UltraTree

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraTreeNode
            Get
                Return Items(index)
            End Get
        End Property

        Public Sub Clear()
            If Owner IsNot Nothing Then
                Owner.ClearSelection()
            Else
                Items.Clear()
            End If
        End Sub

        Public Function Contains(ByVal node As UltraTreeNode) As Boolean
            Return Items.Contains(node)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return New List(Of UltraTreeNode)(Items).GetEnumerator()
        End Function
    End Class

    Public Class ExpansionIndicatorUIElement
        Inherits UIElement

        Friend Sub New(ByVal node As UltraTreeNode)
            MyBase.New(node)
        End Sub
    End Class

    Public Class NodeUIElement
        Inherits UIElement

        Friend Sub New(ByVal node As UltraTreeNode)
            MyBase.New(node)
        End Sub
    End Class

    Public Class UltraTreeUIElement
        Inherits UIElement

        Private ReadOnly m_tree As UltraTree

        Friend Sub New(ByVal tree As UltraTree)
            m_tree = tree
        End Sub

        ''' <summary>The expansion indicator or the node at a point (client co-ordinates), else this element.</summary>
        Public Function ElementFromPoint(ByVal point As Point) As UIElement
            Dim hit As TreeViewHitTestInfo = m_tree.HitTest(point)
            Dim node As UltraTreeNode = TryCast(hit.Node, UltraTreeNode)
            If node Is Nothing Then Return Me
            If hit.Location = TreeViewHitTestLocations.PlusMinus Then Return New ExpansionIndicatorUIElement(node)
            Return New NodeUIElement(node)
        End Function
    End Class

    ''' <summary>The tree: a TreeView of UltraTreeNodes.</summary>
    Public Class UltraTree
        Inherits TreeView
        Implements ISupportInitialize

        Private ReadOnly m_selected As New SelectedNodesCollection() With {.Owner = Me}
        Private ReadOnly m_images As New ImageList() With {.ColorDepth = ColorDepth.Depth32Bit}
        Private ReadOnly m_imageIndex As New Dictionary(Of Image, Integer)
        Private m_userImages As ImageList
        Private ReadOnly m_userMap As New Dictionary(Of Integer, Integer)
        Private m_userMapCount As Integer
        Private m_updating As Integer
        Private m_borderStyle As UIElementBorderStyle
        Private m_appearance As New Appearance
        Private m_inSelect As Boolean
        Private m_override As Override

        Public Shadows Event AfterSelect(ByVal sender As Object, ByVal e As SelectEventArgs)
        Public Shadows Event BeforeSelect(ByVal sender As Object, ByVal e As BeforeSelectEventArgs)
        Public Shadows Event BeforeExpand(ByVal sender As Object, ByVal e As CancelableNodeEventArgs)
        Public Shadows Event AfterExpand(ByVal sender As Object, ByVal e As NodeEventArgs)

        Public Sub New()
            Nodes = New TreeNodesCollection(Me, Nothing)
            Override = New Override()
            UIElement = New UltraTreeUIElement(Me)
            HideSelection = False
        End Sub

        Public Shadows ReadOnly Property Nodes As TreeNodesCollection

        ''' <summary>The settings of all nodes (a node's own Override wins).</summary>
        Public Property Override As Override
            Get
                Return m_override
            End Get
            Set(ByVal value As Override)
                If m_override IsNot Nothing Then RemoveHandler m_override.Changed, AddressOf OnOverrideChanged
                m_override = If(value, New Override())
                AddHandler m_override.Changed, AddressOf OnOverrideChanged
                OnOverrideChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private Sub OnOverrideChanged(ByVal sender As Object, ByVal e As EventArgs)
            LabelEdit = LabelEdit OrElse (m_override.LabelEdit = DefaultableBoolean.True)
            For Each n As UltraTreeNode In AllNodes()
                n.ApplyIndicator()
            Next
        End Sub
        Public ReadOnly Property UIElement As UltraTreeUIElement
        ''' <summary>
        ''' The stub only stores ViewStyle, and the TreeView always lays nodes out in its standard
        ''' way; Infragistics switches to the free-form, Outlook Express or grid layout by it.
        ''' </summary>
        Public Property ViewStyle As ViewStyle

        Friend ReadOnly Property BaseNodes As TreeNodeCollection
            Get
                Return MyBase.Nodes
            End Get
        End Property

        Public Property Appearance As Appearance
            Get
                Return m_appearance
            End Get
            Set(ByVal value As Appearance)
                m_appearance = If(value, New Appearance)
                m_appearance.ApplyTo(Me)
            End Set
        End Property

        Public Shadows Property BorderStyle As UIElementBorderStyle
            Get
                Return m_borderStyle
            End Get
            Set(ByVal value As UIElementBorderStyle)
                m_borderStyle = value
                ' Every style other than None becomes a FixedSingle border in this stub, whereas
                ' Infragistics draws each UIElementBorderStyle (raised, inset, dotted and so on)
                ' as its own kind of border.
                MyBase.BorderStyle = If(value = UIElementBorderStyle.None, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
            End Set
        End Property

        ''' <summary>The images that appearance indexes refer to.</summary>
        Public Shadows Property ImageList As ImageList
            Get
                Return m_userImages
            End Get
            Set(ByVal value As ImageList)
                m_userImages = value
                m_images.Images.Clear()
                m_imageIndex.Clear()
                m_userMap.Clear()
                If value IsNot Nothing Then m_images.ImageSize = value.ImageSize
                For Each n As UltraTreeNode In AllNodes()
                    n.ApplyImage()
                Next
            End Set
        End Property

        ''' <summary>Index in the TreeView's image list of an image or of an index in ImageList; -1 for none.</summary>
        Friend Function ImageIndexOf(ByVal img As Object) As Integer
            If img Is Nothing Then Return -1
            If TypeOf img Is Image Then
                Dim im As Image = DirectCast(img, Image)
                Dim i As Integer
                If m_imageIndex.TryGetValue(im, i) Then Return i
                i = m_images.Images.Count
                m_images.Images.Add(im)
                m_imageIndex(im) = i
                If MyBase.ImageList Is Nothing Then MyBase.ImageList = m_images
                Return i
            End If
            If IsNumeric(img) AndAlso m_userImages IsNot Nothing Then
                ' An index in ImageList: its image is copied into the TreeView's list when first used
                ' (ImageList may be filled after it was set).
                Dim i As Integer = CInt(img)
                If i < 0 OrElse i >= m_userImages.Images.Count Then Return -1
                If m_userImages.Images.Count <> m_userMapCount Then
                    m_userMap.Clear()
                    m_userMapCount = m_userImages.Images.Count
                End If
                Dim j As Integer
                If m_userMap.TryGetValue(i, j) Then Return j
                j = m_images.Images.Count
                m_images.Images.Add(m_userImages.Images(i))
                m_userMap(i) = j
                If MyBase.ImageList Is Nothing Then MyBase.ImageList = m_images
                Return j
            End If
            Return -1
        End Function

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

        ''' <summary>Every node of the tree, depth first.</summary>
        Friend Function AllNodes() As List(Of UltraTreeNode)
            Dim l As New List(Of UltraTreeNode)
            Dim walk As Action(Of TreeNodeCollection) = Nothing
            walk = Sub(c As TreeNodeCollection)
                       For Each n As TreeNode In c
                           Dim u As UltraTreeNode = TryCast(n, UltraTreeNode)
                           If u Is Nothing Then Continue For
                           l.Add(u)
                           walk(n.Nodes)
                       Next
                   End Sub
            walk(MyBase.Nodes)
            Return l
        End Function

        Public Function GetNodeByKey(ByVal key As String) As UltraTreeNode
            Return AllNodes().Find(Function(n) n.Key = key)
        End Function

        Public Function GetNodeFromPoint(ByVal point As Point) As UltraTreeNode
            Return TryCast(GetNodeAt(point), UltraTreeNode)
        End Function

        Public Function GetNodeFromPoint(ByVal x As Integer, ByVal y As Integer) As UltraTreeNode
            Return GetNodeFromPoint(New Point(x, y))
        End Function

        ''' <summary>The active (focused) node; setting it does not change the selection.</summary>
        Public Property ActiveNode As UltraTreeNode
            Get
                Return TryCast(SelectedNode, UltraTreeNode)
            End Get
            Set(ByVal value As UltraTreeNode)
                m_inSelect = True
                Try
                    SelectedNode = value
                Finally
                    m_inSelect = False
                End Try
            End Set
        End Property

        Public ReadOnly Property SelectedNodes As SelectedNodesCollection
            Get
                m_selected.Items.RemoveAll(Function(n) n.TreeView IsNot Me)
                Return m_selected
            End Get
        End Property

        Private ReadOnly Property Extended As Boolean
            Get
                ' In this stub, None, Default, Single and SingleAutoDrag all let a click select
                ' one node, and neither AutoDrag type starts a drag. In Infragistics, None allows
                ' no selection, and the AutoDrag types drag the selected nodes.
                Return Override.SelectionType = SelectType.Extended OrElse Override.SelectionType = SelectType.ExtendedAutoDrag
            End Get
        End Property

        Friend Function IsNodeSelected(ByVal node As UltraTreeNode) As Boolean
            Return m_selected.Items.Contains(node)
        End Function

        ''' <summary>Selects or deselects a node (BeforeSelect may cancel it, AfterSelect follows).</summary>
        Friend Sub SetNodeSelected(ByVal node As UltraTreeNode, ByVal value As Boolean)
            If value = IsNodeSelected(node) Then Return
            Dim newSel As List(Of UltraTreeNode)
            If value Then
                newSel = If(Extended, New List(Of UltraTreeNode)(m_selected.Items), New List(Of UltraTreeNode))
                newSel.Add(node)
            Else
                newSel = New List(Of UltraTreeNode)(m_selected.Items)
                newSel.Remove(node)
            End If
            ChangeSelection(newSel, node)
        End Sub

        Friend Sub ClearSelection()
            ChangeSelection(New List(Of UltraTreeNode), Nothing)
        End Sub

        Friend Sub ForgetSelection(ByVal nodes As TreeNodesCollection)
            m_selected.Items.RemoveAll(Function(n) n.TreeView IsNot Me)
        End Sub

        Private Function ChangeSelection(ByVal newSel As List(Of UltraTreeNode), ByVal focus As UltraTreeNode) As Boolean
            Dim be As New BeforeSelectEventArgs(New SelectedNodesCollection(newSel))
            RaiseEvent BeforeSelect(Me, be)
            If be.Cancel Then Return False
            For Each n As UltraTreeNode In m_selected.Items
                If Not newSel.Contains(n) Then Paint(n, False)
            Next
            m_selected.Items.Clear()
            m_selected.Items.AddRange(newSel)
            For Each n As UltraTreeNode In newSel
                Paint(n, True)
            Next
            If focus IsNot Nothing AndAlso newSel.Contains(focus) AndAlso SelectedNode IsNot focus Then
                m_inSelect = True
                Try
                    SelectedNode = focus
                Finally
                    m_inSelect = False
                End Try
            ElseIf newSel.Count = 0 AndAlso SelectedNode IsNot Nothing Then
                m_inSelect = True
                Try
                    SelectedNode = Nothing
                Finally
                    m_inSelect = False
                End Try
            End If
            For Each n As UltraTreeNode In newSel
                Paint(n, True)
            Next
            RaiseEvent AfterSelect(Me, New SelectEventArgs(New SelectedNodesCollection(newSel)))
            Return True
        End Function

        ''' <summary>Extended selection marks the other selected nodes with the selection colours.</summary>
        Private Sub Paint(ByVal n As UltraTreeNode, ByVal selected As Boolean)
            If Not Extended Then Return
            If selected AndAlso n Is SelectedNode Then selected = False
            n.BackColor = If(selected, SystemColors.Highlight, Color.Empty)
            n.ForeColor = If(selected, SystemColors.HighlightText, Color.Empty)
        End Sub

        ''' <summary>A click selects through BeforeSelect/AfterSelect; with Extended selection Ctrl adds and removes.</summary>
        Protected Overrides Sub OnBeforeSelect(ByVal e As TreeViewCancelEventArgs)
            MyBase.OnBeforeSelect(e)
            If m_inSelect OrElse e.Cancel Then Return
            Dim node As UltraTreeNode = TryCast(e.Node, UltraTreeNode)
            If node Is Nothing Then e.Cancel = True : Return
            Dim newSel As List(Of UltraTreeNode)
            ' Only Ctrl extends the selection here: a Shift click selects just the clicked node.
            ' Infragistics also selects the range up to the clicked node on Shift in Extended
            ' mode.
            If Extended AndAlso (ModifierKeys And Keys.Control) = Keys.Control Then
                newSel = New List(Of UltraTreeNode)(m_selected.Items)
                If newSel.Contains(node) Then newSel.Remove(node) Else newSel.Add(node)
            Else
                newSel = New List(Of UltraTreeNode) From {node}
            End If
            m_inSelect = True
            Try
                If Not ChangeSelection(newSel, Nothing) Then e.Cancel = True
            Finally
                m_inSelect = False
            End Try
        End Sub

        Protected Overrides Sub OnBeforeExpand(ByVal e As TreeViewCancelEventArgs)
            MyBase.OnBeforeExpand(e)
            Dim node As UltraTreeNode = TryCast(e.Node, UltraTreeNode)
            If node Is Nothing Then Return
            Dim ce As New CancelableNodeEventArgs(node)
            node.Expanding = True
            Try
                RaiseEvent BeforeExpand(Me, ce)
            Finally
                node.Expanding = False
            End Try
            e.Cancel = ce.Cancel
            If Not e.Cancel Then
                ' The placeholder of Always goes once the node was asked for its children.
                node.ApplyIndicator()
                If node.HasOverride AndAlso node.Override.ShowExpansionIndicator = ShowExpansionIndicator.CheckOnExpand AndAlso node.Nodes.Count = 0 Then
                    node.Override.ShowExpansionIndicator = ShowExpansionIndicator.Never
                End If
            End If
        End Sub

        Protected Overrides Sub OnAfterExpand(ByVal e As TreeViewEventArgs)
            MyBase.OnAfterExpand(e)
            Dim node As UltraTreeNode = TryCast(e.Node, UltraTreeNode)
            If node Is Nothing Then Return
            node.ApplyImage()
            RaiseEvent AfterExpand(Me, New NodeEventArgs(node))
        End Sub

        Protected Overrides Sub OnAfterCollapse(ByVal e As TreeViewEventArgs)
            MyBase.OnAfterCollapse(e)
            Dim node As UltraTreeNode = TryCast(e.Node, UltraTreeNode)
            If node IsNot Nothing Then node.ApplyImage()
        End Sub

        Protected Overrides Sub OnBeforeLabelEdit(ByVal e As NodeLabelEditEventArgs)
            MyBase.OnBeforeLabelEdit(e)
            Dim node As UltraTreeNode = TryCast(e.Node, UltraTreeNode)
            If node IsNot Nothing AndAlso node.HasOverride AndAlso node.Override.LabelEdit = DefaultableBoolean.False Then e.CancelEdit = True
            If node IsNot Nothing AndAlso Override.LabelEdit <> DefaultableBoolean.True AndAlso Not (node.HasOverride AndAlso node.Override.LabelEdit = DefaultableBoolean.True) Then e.CancelEdit = True
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
