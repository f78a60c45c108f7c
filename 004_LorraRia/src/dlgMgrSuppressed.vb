' Lists every suppressed assembly, part, sheet-metal part, wire and facet part of the host
' application's active scene, and lets the user unsuppress, suppress, delete or select them there.
' The host application must be assigned through ICApplication before the form loads, because
' loading builds the list from its active document. The load handler restores the saved window
' bounds, registers the icons and fills the tree under one root node keyed "0". It closes the form
' at once if nothing is suppressed. Each button and selection handler then maps tree node keys
' back to element ids, acts on those elements and redraws the scene.
Imports Infragistics.Win.UltraWinTree
Imports interop.ICApiIronCAD

Public Class dlgMgrSuppressed

#Region " declaration "
    ''' <summary>
    ''' Win32 SetFocus, used only when closing to give keyboard focus back to the host application's
    ''' main window.
    ''' </summary>
    Private Declare Function apiSetFocus Lib "user32" Alias "SetFocus" (ByVal hWnd As Integer) As Integer

    ''' <summary>
    ''' Host application set through ICApplication; every handler reaches the active scene document
    ''' through it, so it must be set before the form is shown.
    ''' </summary>
    Private m_cIZBaseApp As IZBaseApp
#End Region

#Region " constructors, accessors "
    Sub New()
        ' Runs before InitializeComponent, so whatever it sets is already in place when the
        ' controls are created.
        Utils.setActiveLanguage()
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Write-only; the form never hands the host application back out.
    ''' </summary>
    Public WriteOnly Property ICApplication() As interop.ICApiIronCAD.IZBaseApp
        Set(ByVal value As interop.ICApiIronCAD.IZBaseApp)
            m_cIZBaseApp = value
        End Set
    End Property

#End Region

#Region " dialog handling "

    Private Sub dlgMgrSuppressed_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

        ' The current bounds are passed as defaults, so on a first run with nothing saved the
        ' designer size and position stay unchanged.
        Me.Top = Val(GetSetting("IronPROXT-MgrSuppressed", "Dialog", "Top", Me.Top))
        Me.Left = Val(GetSetting("IronPROXT-MgrSuppressed", "Dialog", "Left", Me.Left))
        Me.Width = Val(GetSetting("IronPROXT-MgrSuppressed", "Dialog", "Width", Me.Width))
        Me.Height = Val(GetSetting("IronPROXT-MgrSuppressed", "Dialog", "Height", Me.Height))

        ' The bounds are those of all screens together, so a position saved on a secondary monitor
        ' stays there; only one off every screen is moved back.
        If Me.Left > System.Windows.Forms.SystemInformation.VirtualScreen.Right Then
            ' A window saved past the right edge of all screens moves to half the primary screen's
            ' width; with a 1920-pixel primary screen, a saved Left of 5000 becomes 960.
            Me.Left = My.Computer.Screen.Bounds.Width / 2
        End If
        If Me.Top > System.Windows.Forms.SystemInformation.VirtualScreen.Bottom Then
            Me.Top = My.Computer.Screen.Bounds.Height / 2
        End If
        If Me.Left < System.Windows.Forms.SystemInformation.VirtualScreen.X Then
            Me.Left = System.Windows.Forms.SystemInformation.VirtualScreen.X
        End If
        If Me.Top < System.Windows.Forms.SystemInformation.VirtualScreen.Y Then
            Me.Top = System.Windows.Forms.SystemInformation.VirtualScreen.Y
        End If

        ' The keys and the order of these adds matter: later code reads Images(n) by position,
        ' with odd numbers for the plain icons and the next even number for each suppressed form;
        ' 0 is the scene root.
        Me.ImageListTree.Images.Add("0", My.Resources.TreeScene)
        Me.ImageListTree.Images.Add("1", My.Resources.TreeAss)
        Me.ImageListTree.Images.Add("2", My.Resources.TreeAssSupp)
        Me.ImageListTree.Images.Add("3", My.Resources.TreePart)
        Me.ImageListTree.Images.Add("4", My.Resources.TreePartSupp)
        Me.ImageListTree.Images.Add("5", My.Resources.TreeSM)
        Me.ImageListTree.Images.Add("6", My.Resources.TreeSMSupp)
        Me.ImageListTree.Images.Add("7", My.Resources.TreeCurve3D)
        Me.ImageListTree.Images.Add("8", My.Resources.TreeCurve3DSupp)
        Me.ImageListTree.Images.Add("9", My.Resources.TreeFacetPart)
        Me.ImageListTree.Images.Add("10", My.Resources.TreeFacetPartSupp)

        ' Needs m_cIZBaseApp already set, since the tree is built from its active document.
        initTreeViews()

        ' Only the root node exists when the scene has no suppressed element, so the form informs
        ' the user and closes during its own load.
        If Me.TreeSuppressed.Nodes(0).Nodes.Count = 0 Then
            MessageBox.Show(My.Resources.SN_NO_SUPPRESSION_FOUND, "LorraRia", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
            Exit Sub
        End If

    End Sub

    Private Sub dlgMgrSuppressed_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' When no host was ever assigned, the bounds are not saved and focus is not returned.
        If m_cIZBaseApp Is Nothing Then
            Exit Sub
        End If
        SaveSetting("IronPROXT-MgrSuppressed", "Dialog", "Top", Me.Top)
        SaveSetting("IronPROXT-MgrSuppressed", "Dialog", "Left", Me.Left)
        SaveSetting("IronPROXT-MgrSuppressed", "Dialog", "Width", Me.Width)
        SaveSetting("IronPROXT-MgrSuppressed", "Dialog", "Height", Me.Height)
        Try
            ' A failure to reach the host frame is swallowed so that closing always completes.
            Dim hwnd As Int32 = m_cIZBaseApp.Frame.HWND
            apiSetFocus(hwnd)
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region " Handles Button Click "

    ''' <summary>
    ''' Permanently removes the chosen elements from the scene and drops their nodes from the tree.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click

        Dim cIZSceneDoc As IZSceneDoc = m_cIZBaseApp.ActiveDoc
        Dim cIZSceneDocUtility As IZSceneDocUtility = m_cIZBaseApp.ActiveDoc
        Dim cIZeleme As IZElement = Nothing

        ' With no selected node, nothing happens and the scene is not redrawn.
        If TreeSuppressed.SelectedNodes Is Nothing Then Exit Sub
        If TreeSuppressed.SelectedNodes.Count = 0 Then Exit Sub

        ' Selecting the root node, whose key is "0", means act on every listed element; otherwise
        ' only the selected nodes are used.
        If TreeSuppressed.SelectedNodes(0).Key = 0 Then
            ' Runs backwards because nodes are removed inside the loop, which would shift the
            ' later indices if it ran forwards.
            For i = Me.TreeSuppressed.Nodes(0).Nodes.Count - 1 To 0 Step -1
                Dim Node As UltraTreeNode = Me.TreeSuppressed.Nodes(0).Nodes(i)
                Try
                    cIZeleme = Nothing
                    ' Node keys hold the element id as text, so Val turns it back into a number
                    ' for the lookup.
                    cIZeleme = cIZSceneDocUtility.GetElementById(Val(Node.Key))
                    If cIZeleme IsNot Nothing Then
                        cIZeleme.RemoveEx(True)
                        ' The node is removed only after its element was found and removed, so an
                        ' element that cannot be found stays listed.
                        Node.Remove()
                    End If
                Catch ex As Exception
                End Try
            Next
        Else
            ' Also backwards, since each Remove shrinks the SelectedNodes collection being
            ' indexed.
            For i = Me.TreeSuppressed.SelectedNodes.Count - 1 To 0 Step -1
                Try
                    cIZeleme = Nothing
                    cIZeleme = cIZSceneDocUtility.GetElementById(Val(Me.TreeSuppressed.SelectedNodes(i).Key))
                    If cIZeleme IsNot Nothing Then
                        cIZeleme.RemoveEx(True)
                        Me.TreeSuppressed.SelectedNodes(i).Remove()
                    End If
                Catch ex As Exception
                End Try
            Next
        End If
        ' One redraw after the whole batch, not one per element.
        cIZSceneDoc.Redraw()
    End Sub

    ''' <summary>
    ''' Clears the suppressed state of the chosen elements but keeps them in the list, switching
    ''' their icons to the plain form so they can be suppressed again.
    ''' </summary>
    Private Sub btnUnSuppress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnSuppress.Click

        Dim cIZSceneDoc As IZSceneDoc = m_cIZBaseApp.ActiveDoc
        Dim cIZSceneDocUtility As IZSceneDocUtility = m_cIZBaseApp.ActiveDoc
        Dim cIZeleme As IZElement = Nothing

        If TreeSuppressed.SelectedNodes Is Nothing Then Exit Sub
        If TreeSuppressed.SelectedNodes.Count = 0 Then Exit Sub

        If TreeSuppressed.SelectedNodes(0).Key = 0 Then
            ' Runs forwards because no node is removed here.
            For i = 0 To Me.TreeSuppressed.Nodes(0).Nodes.Count - 1
                Dim Node As UltraTreeNode = Me.TreeSuppressed.Nodes(0).Nodes(i)
                Try
                    cIZeleme = Nothing
                    cIZeleme = cIZSceneDocUtility.GetElementById(Val(Node.Key))
                    If cIZeleme IsNot Nothing Then
                        cIZeleme.SetSuppressState(False)
                        ' DataKey holds the element type stored when the tree was filled.
                        Dim Type As Integer = Node.DataKey
                        ' Each type picks the odd plain icon; an unlisted type keeps 0, the scene
                        ' icon. For example, a part gets 3 instead of its suppressed 4.
                        Dim val As Integer = 0
                        If Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                            val = 1
                        ElseIf Type = eZElementType.Z_ELEMENT_PART Then
                            val = 3
                        ElseIf Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                            val = 5
                        ElseIf Type = eZElementType.Z_ELEMENT_WIRE Then
                            val = 7
                        ElseIf Type = eZElementType.Z_ELEMENT_FACET_PART Then
                            val = 9
                        End If
                        Node.LeftImages(0) = Me.ImageListTree.Images(val)
                    End If
                Catch ex As Exception
                End Try
            Next
        Else
            For i = 0 To Me.TreeSuppressed.SelectedNodes.Count - 1
                Try
                    cIZeleme = Nothing
                    cIZeleme = cIZSceneDocUtility.GetElementById(Val(Me.TreeSuppressed.SelectedNodes(i).Key))
                    If cIZeleme IsNot Nothing Then
                        cIZeleme.SetSuppressState(False)
                        Dim Type As Integer = Me.TreeSuppressed.SelectedNodes(i).DataKey
                        Dim val As Integer = 0
                        If Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                            val = 1
                        ElseIf Type = eZElementType.Z_ELEMENT_PART Then
                            val = 3
                        ElseIf Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                            val = 5
                        ElseIf Type = eZElementType.Z_ELEMENT_WIRE Then
                            val = 7
                        ElseIf Type = eZElementType.Z_ELEMENT_FACET_PART Then
                            val = 9
                        End If
                        Me.TreeSuppressed.SelectedNodes(i).LeftImages(0) = Me.ImageListTree.Images(val)
                    End If
                Catch ex As Exception
                End Try
            Next
        End If
        cIZSceneDoc.Redraw()
    End Sub

    ''' <summary>
    ''' The reverse of btnUnSuppress_Click: suppresses the chosen elements and switches their icons
    ''' to the even suppressed form.
    ''' </summary>
    Private Sub btnSuppress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSuppress.Click

        Dim cIZSceneDoc As IZSceneDoc = m_cIZBaseApp.ActiveDoc
        Dim cIZSceneDocUtility As IZSceneDocUtility = m_cIZBaseApp.ActiveDoc
        Dim cIZeleme As IZElement = Nothing

        If TreeSuppressed.SelectedNodes Is Nothing Then Exit Sub
        If TreeSuppressed.SelectedNodes.Count = 0 Then Exit Sub

        If TreeSuppressed.SelectedNodes(0).Key = 0 Then
            For i = 0 To Me.TreeSuppressed.Nodes(0).Nodes.Count - 1
                Dim Node As UltraTreeNode = Me.TreeSuppressed.Nodes(0).Nodes(i)
                Try
                    cIZeleme = Nothing
                    cIZeleme = cIZSceneDocUtility.GetElementById(Val(Node.Key))
                    If cIZeleme IsNot Nothing Then
                        cIZeleme.SetSuppressState(True)
                        Dim Type As Integer = Node.DataKey
                        ' Even indices are the suppressed icons, the same numbers PopulateTreeView
                        ' gives each type.
                        Dim val As Integer = 0
                        If Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                            val = 2
                        ElseIf Type = eZElementType.Z_ELEMENT_PART Then
                            val = 4
                        ElseIf Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                            val = 6
                        ElseIf Type = eZElementType.Z_ELEMENT_WIRE Then
                            val = 8
                        ElseIf Type = eZElementType.Z_ELEMENT_FACET_PART Then
                            val = 10
                        End If
                        Node.LeftImages(0) = Me.ImageListTree.Images(val)
                    End If
                Catch ex As Exception
                End Try
            Next
        Else
            For i = 0 To Me.TreeSuppressed.SelectedNodes.Count - 1
                Try
                    cIZeleme = Nothing
                    cIZeleme = cIZSceneDocUtility.GetElementById(Val(Me.TreeSuppressed.SelectedNodes(i).Key))
                    If cIZeleme IsNot Nothing Then
                        cIZeleme.SetSuppressState(True)
                        Dim Type As Integer = Me.TreeSuppressed.SelectedNodes(i).DataKey
                        Dim val As Integer = 0
                        If Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
                            val = 2
                        ElseIf Type = eZElementType.Z_ELEMENT_PART Then
                            val = 4
                        ElseIf Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
                            val = 6
                        ElseIf Type = eZElementType.Z_ELEMENT_WIRE Then
                            val = 8
                        ElseIf Type = eZElementType.Z_ELEMENT_FACET_PART Then
                            val = 10
                        End If
                        Me.TreeSuppressed.SelectedNodes(i).LeftImages(0) = Me.ImageListTree.Images(val)
                    End If
                Catch ex As Exception
                End Try
            Next
        End If
        cIZSceneDoc.Redraw()
    End Sub
#End Region

#Region " Handles AfterCheck, AfterSelect "

    ''' <summary>
    ''' Only switching the toggle on has an effect: it replaces the scene selection with the
    ''' elements chosen in the tree. Switching it off leaves the scene selection as it is.
    ''' </summary>
    Private Sub ToggleSelect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToggleSelect.CheckedChanged

        Dim cIZSceneDoc As IZSceneDoc = m_cIZBaseApp.ActiveDoc
        Dim cIZSceneDocUtility As IZSceneDocUtility = m_cIZBaseApp.ActiveDoc
        Dim cIZeleme As IZElement = Nothing

        If ToggleSelect.Checked Then
            ' Cleared before the empty-selection checks, so turning the toggle on with nothing
            ' chosen in the tree still empties the scene selection.
            cIZSceneDoc.SelectionMgr.RemoveAllFromSelection()
            If TreeSuppressed.SelectedNodes Is Nothing Then Exit Sub
            If TreeSuppressed.SelectedNodes.Count = 0 Then Exit Sub
            If TreeSuppressed.SelectedNodes(0).Key = 0 Then
                For i = 0 To Me.TreeSuppressed.Nodes(0).Nodes.Count - 1
                    Dim Node As UltraTreeNode = Me.TreeSuppressed.Nodes(0).Nodes(i)
                    Try
                        cIZeleme = Nothing
                        cIZeleme = cIZSceneDocUtility.GetElementById(Val(Node.Key))
                        If cIZeleme IsNot Nothing Then
                            ' The same root-versus-selection rule as the buttons: the root stands
                            ' for every listed element.
                            cIZSceneDoc.SelectionMgr.AddElementToSelection(cIZeleme, True)
                        End If
                    Catch ex As Exception
                    End Try
                Next
            Else
                For i = 0 To Me.TreeSuppressed.SelectedNodes.Count - 1
                    Try
                        cIZeleme = Nothing
                        cIZeleme = cIZSceneDocUtility.GetElementById(Val(Me.TreeSuppressed.SelectedNodes(i).Key))
                        If cIZeleme IsNot Nothing Then
                            cIZSceneDoc.SelectionMgr.AddElementToSelection(cIZeleme, True)
                        End If
                    Catch ex As Exception
                    End Try
                Next
            End If
            cIZSceneDoc.Redraw()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the scene selection matching the tree while ToggleSelect is on, and always updates the
    ''' status label.
    ''' </summary>
    Private Sub TreeSuppressed_AfterSelect(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles TreeSuppressed.AfterSelect

        Dim cIZSceneDoc As IZSceneDoc = m_cIZBaseApp.ActiveDoc
        Dim cIZSceneDocUtility As IZSceneDocUtility = m_cIZBaseApp.ActiveDoc
        Dim cIZeleme As IZElement = Nothing

        Try
            If ToggleSelect.Checked Then
                ' Only the first new selection decides whether the root was picked.
                Dim Node As UltraTreeNode = e.NewSelections(0)
                cIZSceneDoc.SelectionMgr.RemoveAllFromSelection()
                If Node.Key = 0 Then
                    For i = 0 To Me.TreeSuppressed.Nodes(0).Nodes.Count - 1
                        Node = Me.TreeSuppressed.Nodes(0).Nodes(i)
                        Try
                            cIZeleme = Nothing
                            cIZeleme = cIZSceneDocUtility.GetElementById(Val(Node.Key))
                            If cIZeleme IsNot Nothing Then
                                cIZSceneDoc.SelectionMgr.AddElementToSelection(cIZeleme, True)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Else
                    ' The nodes come from e.NewSelections, not TreeSuppressed.SelectedNodes.
                    For i = 0 To e.NewSelections.Count - 1
                        Node = e.NewSelections(i)
                        cIZeleme = Nothing
                        cIZeleme = cIZSceneDocUtility.GetElementById(Val(Node.Key))
                        If cIZeleme IsNot Nothing Then
                            cIZSceneDoc.SelectionMgr.AddElementToSelection(cIZeleme, True)
                        End If
                    Next
                End If
            End If
            ' Several nodes show their count, the root shows how many elements are listed, and one
            ' element shows its full parent path.
            If e.NewSelections.Count > 1 Then
                StatusLabel.Text = My.Resources.SN_SELECTED & e.NewSelections.Count()
            Else
                If e.NewSelections(0).Key = 0 Then
                    StatusLabel.Text = My.Resources.SN_SELECTED & Me.TreeSuppressed.Nodes(0).Nodes.Count
                Else
                    cIZeleme = cIZSceneDocUtility.GetElementById(Val(e.NewSelections(0).Key))
                    If cIZeleme IsNot Nothing Then
                        StatusLabel.Text = GetPathName(cIZeleme)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " utilities "
    ''' <summary>
    ''' Rebuilds the tree from scratch: one root keyed "0" with the scene icon, then a walk over the
    ''' top-level elements of the active document.
    ''' </summary>
    Private Sub initTreeViews()
        Dim cIZSceneDoc As IZSceneDoc = m_cIZBaseApp.ActiveDoc
        Me.TreeSuppressed.Nodes.Clear()
        Dim Node_Relations As UltraTreeNode = TreeSuppressed.Nodes.Add(0, My.Resources.SN_SUPPRESSED_ELMS)
        Node_Relations.Expanded = True
        Node_Relations.LeftImages.Add(Me.ImageListTree.Images(0))
        Dim cIZeleme As IZElement = cIZSceneDoc.GetFirstChild
        ' GetFirstChild and GetNextChild act as a cursor on the document, ending when Nothing is
        ' returned.
        Do Until cIZeleme Is Nothing
            PopulateTreeView(cIZeleme)
            cIZeleme = cIZSceneDoc.GetNextChild
        Loop
    End Sub

    ''' <summary>
    ''' Adds the element if it is suppressed and of a listed type, then recurses into assemblies so
    ''' that nested elements are found at any depth.
    ''' </summary>
    Private Sub PopulateTreeView(ByVal cIZelem As IZElement)
        Dim Imge As Integer = 0

        If cIZelem Is Nothing Then Exit Sub
        Dim name As String = cIZelem.Name
        ' Hidden state is read but not used for the decision below.
        Dim bSuppressed As Boolean = cIZelem.GetStateStatus(eZElementState.Z_SUPPRESSED)
        Dim bHidden As Boolean = cIZelem.GetStateStatus(eZElementState.Z_HIDDEN)
        Dim Id As Long = cIZelem.Id

        ' Each listed type takes the even index of its suppressed icon; 0 marks a type that is not
        ' listed.
        If cIZelem.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
            Imge = 2
        ElseIf cIZelem.Type = eZElementType.Z_ELEMENT_PART Then
            Imge = 4
        ElseIf cIZelem.Type = eZElementType.Z_ELEMENT_SHEETMETAL_PART Then
            Imge = 6
            Dim cIZSheetMetalPart As IZSheetMetalPart = cIZelem
            ' A sheet-metal part that is not folded gets 0 and so is never listed.
            If Not cIZSheetMetalPart.IsFolded Then Imge = 0
        ElseIf cIZelem.Type = eZElementType.Z_ELEMENT_WIRE Then
            Imge = 8
        ElseIf cIZelem.Type = eZElementType.Z_ELEMENT_FACET_PART Then
            Imge = 10
        Else
            Imge = 0
        End If


        ' Only suppressed elements with a non-zero icon become nodes, all directly under the root,
        ' so the tree has exactly two levels.
        If Imge > 0 And bSuppressed Then
            ' The element id, as text, becomes the node key that the handlers later convert back
            ' with Val.
            Dim Node_Object As UltraTreeNode = TreeSuppressed.Nodes(0).Nodes.Add(Id.ToString, name)
            Node_Object.LeftImages.Add(Me.ImageListTree.Images(Imge))
            Node_Object.LeftImages.Tag = Imge
            ' The element type is stored so that the buttons can pick icons without looking the
            ' element up again.
            Node_Object.DataKey = cIZelem.Type
        End If

        ' Assemblies are searched even when they are suppressed, so their suppressed children are
        ' listed as well.
        If cIZelem.Type = eZElementType.Z_ELEMENT_ASSEMBLY Then
            Dim cIZelemChil As IZElement = cIZelem.GetFirstChild
            Do Until cIZelemChil Is Nothing
                PopulateTreeView(cIZelemChil)
                cIZelemChil = cIZelem.GetNextChild
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Builds a backslash-separated path by prefixing each parent's name up the chain; a part
    ''' "Bolt" inside assembly "Sub" under "Top" gives "Top\Sub\Bolt".
    ''' </summary>
    Private Function GetPathName(ByVal cIZElement As IZElement) As String

        Dim ElmName As String = cIZElement.Name
        Try
            Dim cIZElmt As IZElement = cIZElement
            Do
                cIZElmt = cIZElmt.GetParent
                If cIZElmt IsNot Nothing Then
                    ElmName = cIZElmt.Name & "\" & ElmName
                Else
                    Exit Do
                End If
            Loop While Not cIZElmt Is Nothing
        Catch ex As Exception
        End Try
        Return ElmName
    End Function
#End Region

End Class
