<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgExplorer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgExplorer))
        Dim Override1 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Me.SplitContainer = New System.Windows.Forms.SplitContainer()
        Me.TreeFolders = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.ImageListTree = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStripFolders = New System.Windows.Forms.ToolStrip()
        Me.tBtnAddToFavourites = New System.Windows.Forms.ToolStripButton()
        Me.tBtnRemoveFavourite = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnExport = New System.Windows.Forms.Button()
        Me.ToggleOnlySelection = New System.Windows.Forms.CheckBox()
        Me.PanelProperties = New System.Windows.Forms.Panel()
        Me.GridProperties = New System.Windows.Forms.DataGridView()
        Me.tBarProperties = New System.Windows.Forms.ToolStrip()
        Me.tbtnCloseProperties = New System.Windows.Forms.ToolStripButton()
        Me.lblProperties = New System.Windows.Forms.ToolStripLabel()
        Me.tLblFileSelected = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripSeparator()
        Me.PicPreview = New System.Windows.Forms.PictureBox()
        Me.lvwFiles = New Infragistics.Win.UltraWinListView.UltraListView()
        Me.ImageListListView = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.BtnAddFilesToList = New System.Windows.Forms.ToolStripButton()
        Me.BtnRemove = New System.Windows.Forms.ToolStripButton()
        Me.BtnClearList = New System.Windows.Forms.ToolStripButton()
        Me.BtnInfo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.tBtnProperty = New System.Windows.Forms.ToolStripButton()
        Me.tBtnShowGroups = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnStopSearch = New System.Windows.Forms.ToolStripButton()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.tLblStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tsProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.tLblCountIcd = New System.Windows.Forms.ToolStripStatusLabel()
        CType(Me.SplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer.Panel1.SuspendLayout()
        Me.SplitContainer.Panel2.SuspendLayout()
        Me.SplitContainer.SuspendLayout()
        CType(Me.TreeFolders, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStripFolders.SuspendLayout()
        Me.PanelProperties.SuspendLayout()
        CType(Me.GridProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tBarProperties.SuspendLayout()
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lvwFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer
        '
        resources.ApplyResources(Me.SplitContainer, "SplitContainer")
        Me.SplitContainer.Name = "SplitContainer"
        '
        'SplitContainer.Panel1
        '
        Me.SplitContainer.Panel1.Controls.Add(Me.TreeFolders)
        Me.SplitContainer.Panel1.Controls.Add(Me.ToolStripFolders)
        '
        'SplitContainer.Panel2
        '
        Me.SplitContainer.Panel2.Controls.Add(Me.btnExport)
        Me.SplitContainer.Panel2.Controls.Add(Me.ToggleOnlySelection)
        Me.SplitContainer.Panel2.Controls.Add(Me.PanelProperties)
        Me.SplitContainer.Panel2.Controls.Add(Me.lvwFiles)
        Me.SplitContainer.Panel2.Controls.Add(Me.ToolStrip1)
        '
        'TreeFolders
        '
        resources.ApplyResources(Me.TreeFolders, "TreeFolders")
        Me.TreeFolders.ImageList = Me.ImageListTree
        Me.TreeFolders.Name = "TreeFolders"
        Override1.AllowDelete = Infragistics.Win.DefaultableBoolean.[False]
        Override1.AllowPaste = Infragistics.Win.DefaultableBoolean.[False]
        Override1.LabelEdit = Infragistics.Win.DefaultableBoolean.[False]
        Override1.SelectionType = Infragistics.Win.UltraWinTree.SelectType.Single
        Override1.ShowExpansionIndicator = Infragistics.Win.UltraWinTree.ShowExpansionIndicator.CheckOnExpand
        Me.TreeFolders.Override = Override1
        Me.TreeFolders.ShowLines = False
        '
        'ImageListTree
        '
        Me.ImageListTree.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.ImageListTree, "ImageListTree")
        Me.ImageListTree.TransparentColor = System.Drawing.Color.Transparent
        '
        'ToolStripFolders
        '
        Me.ToolStripFolders.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStripFolders.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tBtnAddToFavourites, Me.tBtnRemoveFavourite, Me.ToolStripSeparator1})
        Me.ToolStripFolders.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        resources.ApplyResources(Me.ToolStripFolders, "ToolStripFolders")
        Me.ToolStripFolders.Name = "ToolStripFolders"
        '
        'tBtnAddToFavourites
        '
        Me.tBtnAddToFavourites.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tBtnAddToFavourites, "tBtnAddToFavourites")
        Me.tBtnAddToFavourites.Image = My.Resources.Resources.o_s_001
        Me.tBtnAddToFavourites.Name = "tBtnAddToFavourites"
        '
        'tBtnRemoveFavourite
        '
        Me.tBtnRemoveFavourite.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.tBtnRemoveFavourite, "tBtnRemoveFavourite")
        Me.tBtnRemoveFavourite.Image = My.Resources.Resources.o_s_002
        Me.tBtnRemoveFavourite.Name = "tBtnRemoveFavourite"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'btnExport
        '
        resources.ApplyResources(Me.btnExport, "btnExport")
        Me.btnExport.Image = My.Resources.Resources.Export_3D
        Me.btnExport.Name = "btnExport"
        Me.btnExport.UseVisualStyleBackColor = True
        '
        'ToggleOnlySelection
        '
        resources.ApplyResources(Me.ToggleOnlySelection, "ToggleOnlySelection")
        Me.ToggleOnlySelection.Name = "ToggleOnlySelection"
        Me.ToggleOnlySelection.UseVisualStyleBackColor = True
        '
        'PanelProperties
        '
        resources.ApplyResources(Me.PanelProperties, "PanelProperties")
        Me.PanelProperties.Controls.Add(Me.GridProperties)
        Me.PanelProperties.Controls.Add(Me.tBarProperties)
        Me.PanelProperties.Controls.Add(Me.PicPreview)
        Me.PanelProperties.Name = "PanelProperties"
        '
        'GridProperties
        '
        resources.ApplyResources(Me.GridProperties, "GridProperties")
        Me.GridProperties.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridProperties.Name = "GridProperties"
        '
        'tBarProperties
        '
        Me.tBarProperties.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tBarProperties.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbtnCloseProperties, Me.lblProperties, Me.tLblFileSelected, Me.ToolStripButton1})
        resources.ApplyResources(Me.tBarProperties, "tBarProperties")
        Me.tBarProperties.Name = "tBarProperties"
        '
        'tbtnCloseProperties
        '
        Me.tbtnCloseProperties.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tbtnCloseProperties.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbtnCloseProperties.Image = My.Resources.Resources.cancel_16
        resources.ApplyResources(Me.tbtnCloseProperties, "tbtnCloseProperties")
        Me.tbtnCloseProperties.Name = "tbtnCloseProperties"
        '
        'lblProperties
        '
        resources.ApplyResources(Me.lblProperties, "lblProperties")
        Me.lblProperties.Name = "lblProperties"
        '
        'tLblFileSelected
        '
        Me.tLblFileSelected.Image = My.Resources.Resources.o_s_017
        Me.tLblFileSelected.Name = "tLblFileSelected"
        resources.ApplyResources(Me.tLblFileSelected, "tLblFileSelected")
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripButton1.Name = "ToolStripButton1"
        resources.ApplyResources(Me.ToolStripButton1, "ToolStripButton1")
        '
        'PicPreview
        '
        resources.ApplyResources(Me.PicPreview, "PicPreview")
        Me.PicPreview.Name = "PicPreview"
        Me.PicPreview.TabStop = False
        '
        'lvwFiles
        '
        resources.ApplyResources(Me.lvwFiles, "lvwFiles")
        Me.lvwFiles.ItemSettings.AllowEdit = Infragistics.Win.DefaultableBoolean.[False]
        Me.lvwFiles.ItemSettings.HideSelection = False
        Me.lvwFiles.ItemSettings.HotTracking = True
        Me.lvwFiles.Name = "lvwFiles"
        Me.lvwFiles.ViewSettingsDetails.ImageList = Me.ImageListListView
        '
        'ImageListListView
        '
        Me.ImageListListView.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.ImageListListView, "ImageListListView")
        Me.ImageListListView.TransparentColor = System.Drawing.Color.Transparent
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BtnAddFilesToList, Me.BtnRemove, Me.BtnClearList, Me.BtnInfo, Me.ToolStripSeparator4, Me.tBtnProperty, Me.tBtnShowGroups, Me.ToolStripSeparator2, Me.ToolStripSeparator3, Me.btnStopSearch})
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'BtnAddFilesToList
        '
        Me.BtnAddFilesToList.Image = My.Resources.Resources.Add_List
        resources.ApplyResources(Me.BtnAddFilesToList, "BtnAddFilesToList")
        Me.BtnAddFilesToList.Name = "BtnAddFilesToList"
        '
        'BtnRemove
        '
        Me.BtnRemove.Image = My.Resources.Resources.Remove_List
        resources.ApplyResources(Me.BtnRemove, "BtnRemove")
        Me.BtnRemove.Name = "BtnRemove"
        '
        'BtnClearList
        '
        Me.BtnClearList.Image = My.Resources.Resources.Clear_List
        resources.ApplyResources(Me.BtnClearList, "BtnClearList")
        Me.BtnClearList.Name = "BtnClearList"
        '
        'BtnInfo
        '
        Me.BtnInfo.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.BtnInfo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnInfo.Image = My.Resources.Resources.IpMech_06
        resources.ApplyResources(Me.BtnInfo, "BtnInfo")
        Me.BtnInfo.Name = "BtnInfo"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'tBtnProperty
        '
        Me.tBtnProperty.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tBtnProperty.Checked = True
        Me.tBtnProperty.CheckOnClick = True
        Me.tBtnProperty.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tBtnProperty.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tBtnProperty.Image = My.Resources.Resources.o_s_003
        resources.ApplyResources(Me.tBtnProperty, "tBtnProperty")
        Me.tBtnProperty.Name = "tBtnProperty"
        '
        'tBtnShowGroups
        '
        Me.tBtnShowGroups.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tBtnShowGroups.CheckOnClick = True
        Me.tBtnShowGroups.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tBtnShowGroups.Image = My.Resources.Resources.o_s_004
        resources.ApplyResources(Me.tBtnShowGroups, "tBtnShowGroups")
        Me.tBtnShowGroups.Name = "tBtnShowGroups"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'btnStopSearch
        '
        resources.ApplyResources(Me.btnStopSearch, "btnStopSearch")
        Me.btnStopSearch.Name = "btnStopSearch"
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tLblStatus, Me.tsProgressBar, Me.tLblCountIcd})
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'tLblStatus
        '
        Me.tLblStatus.Name = "tLblStatus"
        resources.ApplyResources(Me.tLblStatus, "tLblStatus")
        Me.tLblStatus.Spring = True
        '
        'tsProgressBar
        '
        Me.tsProgressBar.Name = "tsProgressBar"
        resources.ApplyResources(Me.tsProgressBar, "tsProgressBar")
        '
        'tLblCountIcd
        '
        Me.tLblCountIcd.Image = My.Resources.Resources.ICS1
        resources.ApplyResources(Me.tLblCountIcd, "tLblCountIcd")
        Me.tLblCountIcd.Name = "tLblCountIcd"
        '
        'dlgExplorer
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.SplitContainer)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgExplorer"
        Me.SplitContainer.Panel1.ResumeLayout(False)
        Me.SplitContainer.Panel1.PerformLayout()
        Me.SplitContainer.Panel2.ResumeLayout(False)
        Me.SplitContainer.Panel2.PerformLayout()
        CType(Me.SplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer.ResumeLayout(False)
        CType(Me.TreeFolders, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStripFolders.ResumeLayout(False)
        Me.ToolStripFolders.PerformLayout()
        Me.PanelProperties.ResumeLayout(False)
        Me.PanelProperties.PerformLayout()
        CType(Me.GridProperties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tBarProperties.ResumeLayout(False)
        Me.tBarProperties.PerformLayout()
        CType(Me.PicPreview, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lvwFiles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents tLblStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tLblCountIcd As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TreeFolders As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents ToolStripFolders As System.Windows.Forms.ToolStrip
    Friend WithEvents tBtnAddToFavourites As System.Windows.Forms.ToolStripButton
    Friend WithEvents tBtnRemoveFavourite As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lvwFiles As Infragistics.Win.UltraWinListView.UltraListView
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tBtnProperty As System.Windows.Forms.ToolStripButton
    Friend WithEvents tBtnShowGroups As System.Windows.Forms.ToolStripButton
    Friend WithEvents PanelProperties As System.Windows.Forms.Panel
    Friend WithEvents tBarProperties As System.Windows.Forms.ToolStrip
    Friend WithEvents tbtnCloseProperties As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblProperties As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tLblFileSelected As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PicPreview As System.Windows.Forms.PictureBox
    Friend WithEvents BtnAddFilesToList As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnInfo As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnExport As System.Windows.Forms.Button
    Friend WithEvents ToggleOnlySelection As System.Windows.Forms.CheckBox
    Friend WithEvents ImageListTree As System.Windows.Forms.ImageList
    Friend WithEvents ImageListListView As System.Windows.Forms.ImageList
    Friend WithEvents BtnClearList As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnStopSearch As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents GridProperties As System.Windows.Forms.DataGridView
End Class
