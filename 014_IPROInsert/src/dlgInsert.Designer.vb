<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgInsert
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgInsert))
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Override1 As Infragistics.Win.UltraWinTree.Override = New Infragistics.Win.UltraWinTree.Override()
        Dim ValueListItem1 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Dim ValueListItem2 As Infragistics.Win.ValueListItem = New Infragistics.Win.ValueListItem()
        Me.ToggleTriBall = New System.Windows.Forms.CheckBox()
        Me.ComboElement = New System.Windows.Forms.ComboBox()
        Me.ToolView = New System.Windows.Forms.ToolStrip()
        Me.ToolStripDropDownView = New System.Windows.Forms.ToolStripDropDownButton()
        Me.tsListDetails = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsListIcons = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsListTiles = New System.Windows.Forms.ToolStripMenuItem()
        Me.dropBtnModels = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupContainerModels = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.UltraListViewModels = New Infragistics.Win.UltraWinListView.UltraListView()
        Me.ComboFolder = New System.Windows.Forms.ComboBox()
        Me.ToggleLinkStatus = New System.Windows.Forms.CheckBox()
        Me.DropBtnFolders = New Infragistics.Win.Misc.UltraDropDownButton()
        Me.PopupContainerFolders = New Infragistics.Win.Misc.UltraPopupControlContainer(Me.components)
        Me.TreeFolders = New Infragistics.Win.UltraWinTree.UltraTree()
        Me.ImageListTree = New System.Windows.Forms.ImageList(Me.components)
        Me.btnTriBall = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnInfo = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ComboMasterAttachments = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.ComboSlaveAttachments = New Infragistics.Win.UltraWinEditors.UltraComboEditor()
        Me.ToolView.SuspendLayout()
        CType(Me.UltraListViewModels, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TreeFolders, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboMasterAttachments, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ComboSlaveAttachments, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToggleTriBall
        '
        resources.ApplyResources(Me.ToggleTriBall, "ToggleTriBall")
        Me.ToggleTriBall.BackColor = System.Drawing.Color.Transparent
        Me.ToggleTriBall.Name = "ToggleTriBall"
        Me.ToggleTriBall.UseVisualStyleBackColor = False
        '
        'ComboElement
        '
        resources.ApplyResources(Me.ComboElement, "ComboElement")
        Me.ComboElement.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboElement.FormattingEnabled = True
        Me.ComboElement.Name = "ComboElement"
        '
        'ToolView
        '
        resources.ApplyResources(Me.ToolView, "ToolView")
        Me.ToolView.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolView.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownView})
        Me.ToolView.Name = "ToolView"
        Me.ToolView.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        '
        'ToolStripDropDownView
        '
        resources.ApplyResources(Me.ToolStripDropDownView, "ToolStripDropDownView")
        Me.ToolStripDropDownView.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsListDetails, Me.tsListIcons, Me.tsListTiles})
        Me.ToolStripDropDownView.Image = My.Resources.Resources.attributes_display
        Me.ToolStripDropDownView.Name = "ToolStripDropDownView"
        '
        'tsListDetails
        '
        resources.ApplyResources(Me.tsListDetails, "tsListDetails")
        Me.tsListDetails.Image = My.Resources.Resources.application_view_detail
        Me.tsListDetails.Name = "tsListDetails"
        '
        'tsListIcons
        '
        resources.ApplyResources(Me.tsListIcons, "tsListIcons")
        Me.tsListIcons.Image = My.Resources.Resources.application_view_icons
        Me.tsListIcons.Name = "tsListIcons"
        '
        'tsListTiles
        '
        resources.ApplyResources(Me.tsListTiles, "tsListTiles")
        Me.tsListTiles.Image = My.Resources.Resources.application_view_tile
        Me.tsListTiles.Name = "tsListTiles"
        '
        'dropBtnModels
        '
        resources.ApplyResources(Me.dropBtnModels, "dropBtnModels")
        Me.dropBtnModels.ImageSize = New System.Drawing.Size(0, 0)
        Me.dropBtnModels.Name = "dropBtnModels"
        Me.dropBtnModels.PopupItemKey = "UltraListViewModels"
        Me.dropBtnModels.PopupItemProvider = Me.PopupContainerModels
        Me.dropBtnModels.Tag = "1"
        '
        'PopupContainerModels
        '
        Me.PopupContainerModels.DropDownResizeHandleStyle = Infragistics.Win.DropDownResizeHandleStyle.AllEdgesAndCorners
        Me.PopupContainerModels.PopupControl = Me.UltraListViewModels
        '
        'UltraListViewModels
        '
        resources.ApplyResources(Me.UltraListViewModels, "UltraListViewModels")
        Appearance1.ForegroundAlpha = Infragistics.Win.Alpha.UseAlphaLevel
        resources.ApplyResources(Appearance1, "Appearance1")
        Me.UltraListViewModels.Appearance = Appearance1
        Me.UltraListViewModels.ItemSettings.HideSelection = False
        Me.UltraListViewModels.ItemSettings.HotTracking = True
        Appearance2.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Appearance2, "Appearance2")
        Me.UltraListViewModels.ItemSettings.SelectedAppearance = Appearance2
        Me.UltraListViewModels.ItemSettings.SelectionType = Infragistics.Win.UltraWinListView.SelectionType.[Single]
        Me.UltraListViewModels.Name = "UltraListViewModels"
        Me.UltraListViewModels.View = Infragistics.Win.UltraWinListView.UltraListViewStyle.Thumbnails
        Me.UltraListViewModels.ViewSettingsIcons.ImageSize = New System.Drawing.Size(0, 0)
        Me.UltraListViewModels.ViewSettingsIcons.Spacing = New System.Drawing.Size(1, 1)
        Me.UltraListViewModels.ViewSettingsThumbnails.ImageSize = New System.Drawing.Size(65, 43)
        Me.UltraListViewModels.ViewSettingsThumbnails.Spacing = New System.Drawing.Size(1, 1)
        '
        'ComboFolder
        '
        resources.ApplyResources(Me.ComboFolder, "ComboFolder")
        Me.ComboFolder.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboFolder.FormattingEnabled = True
        Me.ComboFolder.Name = "ComboFolder"
        '
        'ToggleLinkStatus
        '
        resources.ApplyResources(Me.ToggleLinkStatus, "ToggleLinkStatus")
        Me.ToggleLinkStatus.FlatAppearance.BorderSize = 0
        Me.ToggleLinkStatus.Name = "ToggleLinkStatus"
        Me.ToggleLinkStatus.UseVisualStyleBackColor = True
        '
        'DropBtnFolders
        '
        resources.ApplyResources(Me.DropBtnFolders, "DropBtnFolders")
        Me.DropBtnFolders.ImageSize = New System.Drawing.Size(0, 0)
        Me.DropBtnFolders.Name = "DropBtnFolders"
        Me.DropBtnFolders.PopupItemKey = "TreeFolders"
        Me.DropBtnFolders.PopupItemProvider = Me.PopupContainerFolders
        Me.DropBtnFolders.Tag = "1"
        '
        'PopupContainerFolders
        '
        Me.PopupContainerFolders.DropDownResizeHandleStyle = Infragistics.Win.DropDownResizeHandleStyle.AllEdgesAndCorners
        Me.PopupContainerFolders.PopupControl = Me.TreeFolders
        Me.PopupContainerFolders.PreferredDropDownSize = New System.Drawing.Size(200, 250)
        '
        'TreeFolders
        '
        resources.ApplyResources(Me.TreeFolders, "TreeFolders")
        Me.TreeFolders.HideSelection = False
        Me.TreeFolders.ImageList = Me.ImageListTree
        Me.TreeFolders.Name = "TreeFolders"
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
        'btnTriBall
        '
        resources.ApplyResources(Me.btnTriBall, "btnTriBall")
        Me.btnTriBall.FlatAppearance.BorderSize = 0
        Me.btnTriBall.Image = My.Resources.Resources.IpMech_02
        Me.btnTriBall.Name = "btnTriBall"
        Me.btnTriBall.TabStop = False
        Me.btnTriBall.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.btnApply.Image = My.Resources.Resources.IpMech_03
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabStop = False
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.Image = My.Resources.Resources.IpMech_04
        Me.btnOk.Name = "btnOk"
        Me.btnOk.TabStop = False
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.Image = My.Resources.Resources.IpMech_05
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabStop = False
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnInfo
        '
        resources.ApplyResources(Me.btnInfo, "btnInfo")
        Me.btnInfo.FlatAppearance.BorderSize = 0
        Me.btnInfo.Image = My.Resources.Resources.IpMech_06
        Me.btnInfo.Name = "btnInfo"
        Me.btnInfo.TabStop = False
        Me.btnInfo.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'ComboMasterAttachments
        '
        resources.ApplyResources(Me.ComboMasterAttachments, "ComboMasterAttachments")
        Me.ComboMasterAttachments.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        ValueListItem1.DataValue = "ValueListItem0"
        Me.ComboMasterAttachments.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem1})
        Me.ComboMasterAttachments.Name = "ComboMasterAttachments"
        '
        'ComboSlaveAttachments
        '
        resources.ApplyResources(Me.ComboSlaveAttachments, "ComboSlaveAttachments")
        Me.ComboSlaveAttachments.DropDownStyle = Infragistics.Win.DropDownStyle.DropDownList
        ValueListItem2.DataValue = "ValueListItem0"
        Me.ComboSlaveAttachments.Items.AddRange(New Infragistics.Win.ValueListItem() {ValueListItem2})
        Me.ComboSlaveAttachments.Name = "ComboSlaveAttachments"
        '
        'dlgInsert
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ComboSlaveAttachments)
        Me.Controls.Add(Me.ComboMasterAttachments)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TreeFolders)
        Me.Controls.Add(Me.UltraListViewModels)
        Me.Controls.Add(Me.ToggleLinkStatus)
        Me.Controls.Add(Me.ComboElement)
        Me.Controls.Add(Me.ToolView)
        Me.Controls.Add(Me.dropBtnModels)
        Me.Controls.Add(Me.ComboFolder)
        Me.Controls.Add(Me.ToggleTriBall)
        Me.Controls.Add(Me.btnTriBall)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnInfo)
        Me.Controls.Add(Me.DropBtnFolders)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgInsert"
        Me.ToolView.ResumeLayout(False)
        Me.ToolView.PerformLayout()
        CType(Me.UltraListViewModels, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TreeFolders, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboMasterAttachments, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ComboSlaveAttachments, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToggleTriBall As System.Windows.Forms.CheckBox
    Friend WithEvents btnTriBall As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnInfo As System.Windows.Forms.Button
    Friend WithEvents ComboElement As System.Windows.Forms.ComboBox
    Friend WithEvents ToolView As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripDropDownView As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tsListDetails As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsListIcons As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsListTiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dropBtnModels As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents ComboFolder As System.Windows.Forms.ComboBox
    Friend WithEvents ToggleLinkStatus As System.Windows.Forms.CheckBox
    Friend WithEvents UltraListViewModels As Infragistics.Win.UltraWinListView.UltraListView
    Friend WithEvents PopupContainerModels As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents DropBtnFolders As Infragistics.Win.Misc.UltraDropDownButton
    Friend WithEvents PopupContainerFolders As Infragistics.Win.Misc.UltraPopupControlContainer
    Friend WithEvents TreeFolders As Infragistics.Win.UltraWinTree.UltraTree
    Friend WithEvents ImageListTree As System.Windows.Forms.ImageList
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboMasterAttachments As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents ComboSlaveAttachments As Infragistics.Win.UltraWinEditors.UltraComboEditor
End Class
