<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormBrowseTrendPoints
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

	Friend WithEvents LabelNoTrendPoints As System.Windows.Forms.Label
	Friend WithEvents CheckBoxDirectOPC As System.Windows.Forms.CheckBox
	Friend WithEvents TextBoxFinalTag As System.Windows.Forms.TextBox
	Friend WithEvents ComboBoxDirectOPCDataType As System.Windows.Forms.ComboBox
	Friend WithEvents LabelDirectOPCUpdateRateSeconds As System.Windows.Forms.Label
	Friend WithEvents LabelDirectOPCDataType As System.Windows.Forms.Label
	Friend WithEvents TextBoxDirectOPCUpdateRate As System.Windows.Forms.TextBox
	Friend WithEvents LabelDirectOPCUpdateRate As System.Windows.Forms.Label
	Friend WithEvents TextBoxDirectOPCAccessPath As System.Windows.Forms.TextBox
	Friend WithEvents LabelDirectOPCAccessPath As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormBrowseTrendPoints))
		Me.TreeViewTags = New System.Windows.Forms.TreeView()
		Me.ContextMenuTags = New System.Windows.Forms.ContextMenu()
		Me.MenuItemAddTrendPoint = New System.Windows.Forms.MenuItem()
		Me.MenuItem2 = New System.Windows.Forms.MenuItem()
		Me.MenuItemExpandAll = New System.Windows.Forms.MenuItem()
		Me.MenuItemCollapseAll = New System.Windows.Forms.MenuItem()
		Me.MenuItemExpandGroup = New System.Windows.Forms.MenuItem()
		Me.MenuItemCollapseGroup = New System.Windows.Forms.MenuItem()
		Me.ImageListforServices = New System.Windows.Forms.ImageList(Me.components)
		Me.TreeViewServices = New System.Windows.Forms.TreeView()
		Me.ContextMenuServices = New System.Windows.Forms.ContextMenu()
		Me.PropertyGridPenAttributes = New System.Windows.Forms.PropertyGrid()
		Me.ListViewTrendPointsToAdd = New System.Windows.Forms.ListView()
		Me.ColumnHeaderTrendPoints = New System.Windows.Forms.ColumnHeader()
		Me.ContextMenuListOfTrendTags = New System.Windows.Forms.ContextMenu()
		Me.MenuItemDeleteTags = New System.Windows.Forms.MenuItem()
		Me.MenuItemDeleteAllTags = New System.Windows.Forms.MenuItem()
		Me.MenuItemCSVImport = New System.Windows.Forms.MenuItem()
		Me.MenuItemCSVExport = New System.Windows.Forms.MenuItem()
		Me.ImageListMedium = New System.Windows.Forms.ImageList(Me.components)
		Me.ButtonAddTrendPoint = New System.Windows.Forms.Button()
		Me.ButtonOK = New System.Windows.Forms.Button()
		Me.ButtonCancel = New System.Windows.Forms.Button()
		Me.SaveFileDialog_ExportCSV = New System.Windows.Forms.SaveFileDialog()
		Me.OpenFileDialog_ImportCSV = New System.Windows.Forms.OpenFileDialog()
		Me.MainMenuPens = New System.Windows.Forms.MainMenu(Me.components)
		Me.MenuItemPens = New System.Windows.Forms.MenuItem()
		Me.MenuItemMainCSVImport = New System.Windows.Forms.MenuItem()
		Me.MenuItemMainCSVExport = New System.Windows.Forms.MenuItem()
		Me.ButtonSelectNode = New System.Windows.Forms.Button()
		Me.TextBoxSelectedNode = New System.Windows.Forms.TextBox()
		Me.LabelSelectedNode = New System.Windows.Forms.Label()
		Me.Panel1 = New System.Windows.Forms.Panel()
		Me.Panel3 = New System.Windows.Forms.Panel()
		Me.Splitter3 = New System.Windows.Forms.Splitter()
		Me.Panel5 = New System.Windows.Forms.Panel()
		Me.TextBoxFinalTag = New System.Windows.Forms.TextBox()
		Me.ComboBoxDirectOPCDataType = New System.Windows.Forms.ComboBox()
		Me.LabelDirectOPCUpdateRateSeconds = New System.Windows.Forms.Label()
		Me.LabelDirectOPCDataType = New System.Windows.Forms.Label()
		Me.TextBoxDirectOPCUpdateRate = New System.Windows.Forms.TextBox()
		Me.LabelDirectOPCUpdateRate = New System.Windows.Forms.Label()
		Me.TextBoxDirectOPCAccessPath = New System.Windows.Forms.TextBox()
		Me.LabelDirectOPCAccessPath = New System.Windows.Forms.Label()
		Me.CheckBoxDirectOPC = New System.Windows.Forms.CheckBox()
		Me.TextBoxPenToAdd = New System.Windows.Forms.TextBox()
		Me.Splitter1 = New System.Windows.Forms.Splitter()
		Me.Panel2 = New System.Windows.Forms.Panel()
		Me.Panel4 = New System.Windows.Forms.Panel()
		Me.Splitter2 = New System.Windows.Forms.Splitter()
		Me.LabelNoTrendPoints = New System.Windows.Forms.Label()
		Me.Panel1.SuspendLayout()
		Me.Panel3.SuspendLayout()
		Me.Panel5.SuspendLayout()
		Me.Panel2.SuspendLayout()
		Me.Panel4.SuspendLayout()
		Me.SuspendLayout()
		'
		'TreeViewTags
		'
		Me.TreeViewTags.ContextMenu = Me.ContextMenuTags
		Me.TreeViewTags.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TreeViewTags.HideSelection = False
		Me.TreeViewTags.ImageIndex = 0
		Me.TreeViewTags.ImageList = Me.ImageListforServices
		Me.TreeViewTags.Location = New System.Drawing.Point(0, 0)
		Me.TreeViewTags.Name = "TreeViewTags"
		Me.TreeViewTags.PathSeparator = "."
		Me.TreeViewTags.SelectedImageIndex = 5
		Me.TreeViewTags.Size = New System.Drawing.Size(470, 193)
		Me.TreeViewTags.TabIndex = 3
		'
		'ContextMenuTags
		'
		Me.ContextMenuTags.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemAddTrendPoint, Me.MenuItem2, Me.MenuItemExpandAll, Me.MenuItemCollapseAll, Me.MenuItemExpandGroup, Me.MenuItemCollapseGroup})
		'
		'MenuItemAddTrendPoint
		'
		Me.MenuItemAddTrendPoint.Index = 0
		Me.MenuItemAddTrendPoint.Text = "Add Trend Point"
		'
		'MenuItem2
		'
		Me.MenuItem2.Index = 1
		Me.MenuItem2.Text = "-"
		'
		'MenuItemExpandAll
		'
		Me.MenuItemExpandAll.Index = 2
		Me.MenuItemExpandAll.Text = "Expand All"
		'
		'MenuItemCollapseAll
		'
		Me.MenuItemCollapseAll.Index = 3
		Me.MenuItemCollapseAll.Text = "Collapse All"
		'
		'MenuItemExpandGroup
		'
		Me.MenuItemExpandGroup.Index = 4
		Me.MenuItemExpandGroup.Text = "Expand Group"
		'
		'MenuItemCollapseGroup
		'
		Me.MenuItemCollapseGroup.Index = 5
		Me.MenuItemCollapseGroup.Text = "Collapse Group"
		'
		'ImageListforServices
		'
		Me.ImageListforServices.ImageStream = CType(resources.GetObject("ImageListforServices.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageListforServices.TransparentColor = System.Drawing.Color.Transparent
		Me.ImageListforServices.Images.SetKeyName(0, "")
		Me.ImageListforServices.Images.SetKeyName(1, "")
		Me.ImageListforServices.Images.SetKeyName(2, "")
		Me.ImageListforServices.Images.SetKeyName(3, "")
		Me.ImageListforServices.Images.SetKeyName(4, "")
		Me.ImageListforServices.Images.SetKeyName(5, "")
		Me.ImageListforServices.Images.SetKeyName(6, "")
		Me.ImageListforServices.Images.SetKeyName(7, "")
		Me.ImageListforServices.Images.SetKeyName(8, "Value_16.ico")
		Me.ImageListforServices.Images.SetKeyName(9, "timer_16.ico")
		Me.ImageListforServices.Images.SetKeyName(10, "clock.ico")
		Me.ImageListforServices.Images.SetKeyName(11, "performance.ico")
		Me.ImageListforServices.Images.SetKeyName(12, "")
		Me.ImageListforServices.Images.SetKeyName(13, "OPC_16.ico")
		'
		'TreeViewServices
		'
		Me.TreeViewServices.ContextMenu = Me.ContextMenuServices
		Me.TreeViewServices.Dock = System.Windows.Forms.DockStyle.Left
		Me.TreeViewServices.ImageIndex = 0
		Me.TreeViewServices.ImageList = Me.ImageListforServices
		Me.TreeViewServices.Location = New System.Drawing.Point(2, 2)
		Me.TreeViewServices.Name = "TreeViewServices"
		Me.TreeViewServices.SelectedImageIndex = 5
		Me.TreeViewServices.Size = New System.Drawing.Size(200, 193)
		Me.TreeViewServices.TabIndex = 2
		'
		'ContextMenuServices
		'
		'
		'PropertyGridPenAttributes
		'
		Me.PropertyGridPenAttributes.Cursor = System.Windows.Forms.Cursors.HSplit
		Me.PropertyGridPenAttributes.Dock = System.Windows.Forms.DockStyle.Fill
		Me.PropertyGridPenAttributes.LineColor = System.Drawing.SystemColors.ScrollBar
		Me.PropertyGridPenAttributes.Location = New System.Drawing.Point(208, 0)
		Me.PropertyGridPenAttributes.Name = "PropertyGridPenAttributes"
		Me.PropertyGridPenAttributes.Size = New System.Drawing.Size(474, 201)
		Me.PropertyGridPenAttributes.TabIndex = 6
		'
		'ListViewTrendPointsToAdd
		'
		Me.ListViewTrendPointsToAdd.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderTrendPoints})
		Me.ListViewTrendPointsToAdd.ContextMenu = Me.ContextMenuListOfTrendTags
		Me.ListViewTrendPointsToAdd.Dock = System.Windows.Forms.DockStyle.Left
		Me.ListViewTrendPointsToAdd.FullRowSelect = True
		Me.ListViewTrendPointsToAdd.GridLines = True
		Me.ListViewTrendPointsToAdd.HideSelection = False
		Me.ListViewTrendPointsToAdd.Location = New System.Drawing.Point(0, 0)
		Me.ListViewTrendPointsToAdd.Name = "ListViewTrendPointsToAdd"
		Me.ListViewTrendPointsToAdd.Size = New System.Drawing.Size(200, 201)
		Me.ListViewTrendPointsToAdd.TabIndex = 5
		Me.ListViewTrendPointsToAdd.UseCompatibleStateImageBehavior = False
		Me.ListViewTrendPointsToAdd.View = System.Windows.Forms.View.List
		'
		'ColumnHeaderTrendPoints
		'
		Me.ColumnHeaderTrendPoints.Text = "Trend Points"
		Me.ColumnHeaderTrendPoints.Width = 300
		'
		'ContextMenuListOfTrendTags
		'
		Me.ContextMenuListOfTrendTags.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemDeleteTags, Me.MenuItemDeleteAllTags, Me.MenuItemCSVImport, Me.MenuItemCSVExport})
		'
		'MenuItemDeleteTags
		'
		Me.MenuItemDeleteTags.Index = 0
		Me.MenuItemDeleteTags.Shortcut = System.Windows.Forms.Shortcut.Del
		Me.MenuItemDeleteTags.Text = "Delete Tags"
		'
		'MenuItemDeleteAllTags
		'
		Me.MenuItemDeleteAllTags.Index = 1
		Me.MenuItemDeleteAllTags.Shortcut = System.Windows.Forms.Shortcut.CtrlDel
		Me.MenuItemDeleteAllTags.Text = "Delete All Tags"
		'
		'MenuItemCSVImport
		'
		Me.MenuItemCSVImport.Index = 2
		Me.MenuItemCSVImport.Text = "CSV Import"
		'
		'MenuItemCSVExport
		'
		Me.MenuItemCSVExport.Enabled = False
		Me.MenuItemCSVExport.Index = 3
		Me.MenuItemCSVExport.Text = "CSV Export"
		'
		'ImageListMedium
		'
		Me.ImageListMedium.ImageStream = CType(resources.GetObject("ImageListMedium.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageListMedium.TransparentColor = System.Drawing.Color.Transparent
		Me.ImageListMedium.Images.SetKeyName(0, "")
		Me.ImageListMedium.Images.SetKeyName(1, "")
		Me.ImageListMedium.Images.SetKeyName(2, "")
		'
		'ButtonAddTrendPoint
		'
		Me.ButtonAddTrendPoint.Dock = System.Windows.Forms.DockStyle.Right
		Me.ButtonAddTrendPoint.Enabled = False
		Me.ButtonAddTrendPoint.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.ButtonAddTrendPoint.ImageIndex = 0
		Me.ButtonAddTrendPoint.ImageList = Me.ImageListMedium
		Me.ButtonAddTrendPoint.Location = New System.Drawing.Point(548, 2)
		Me.ButtonAddTrendPoint.Name = "ButtonAddTrendPoint"
		Me.ButtonAddTrendPoint.Size = New System.Drawing.Size(132, 99)
		Me.ButtonAddTrendPoint.TabIndex = 4
		Me.ButtonAddTrendPoint.Text = "    Add Pen"
		'
		'ButtonOK
		'
		Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.ButtonOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.ButtonOK.ImageIndex = 1
		Me.ButtonOK.ImageList = Me.ImageListMedium
		Me.ButtonOK.Location = New System.Drawing.Point(5, 551)
		Me.ButtonOK.Name = "ButtonOK"
		Me.ButtonOK.Size = New System.Drawing.Size(136, 32)
		Me.ButtonOK.TabIndex = 7
		Me.ButtonOK.Text = " OK"
		'
		'ButtonCancel
		'
		Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.ButtonCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.ButtonCancel.ImageIndex = 2
		Me.ButtonCancel.ImageList = Me.ImageListMedium
		Me.ButtonCancel.Location = New System.Drawing.Point(550, 551)
		Me.ButtonCancel.Name = "ButtonCancel"
		Me.ButtonCancel.Size = New System.Drawing.Size(136, 32)
		Me.ButtonCancel.TabIndex = 8
		Me.ButtonCancel.Text = " Cancel"
		'
		'SaveFileDialog_ExportCSV
		'
		Me.SaveFileDialog_ExportCSV.DefaultExt = "csv"
		Me.SaveFileDialog_ExportCSV.Filter = "CSV Files|*.csv|All Files|*.*"
		'
		'OpenFileDialog_ImportCSV
		'
		Me.OpenFileDialog_ImportCSV.DefaultExt = "csv"
		Me.OpenFileDialog_ImportCSV.Filter = "CSV Files|*.csv|All Files|*.*"
		'
		'MainMenuPens
		'
		Me.MainMenuPens.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemPens})
		'
		'MenuItemPens
		'
		Me.MenuItemPens.Index = 0
		Me.MenuItemPens.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemMainCSVImport, Me.MenuItemMainCSVExport})
		Me.MenuItemPens.Text = "Pens"
		'
		'MenuItemMainCSVImport
		'
		Me.MenuItemMainCSVImport.Index = 0
		Me.MenuItemMainCSVImport.Text = "CSV Import"
		'
		'MenuItemMainCSVExport
		'
		Me.MenuItemMainCSVExport.Index = 1
		Me.MenuItemMainCSVExport.Text = "CSV Export"
		'
		'ButtonSelectNode
		'
		Me.ButtonSelectNode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ButtonSelectNode.Location = New System.Drawing.Point(598, 4)
		Me.ButtonSelectNode.Name = "ButtonSelectNode"
		Me.ButtonSelectNode.Size = New System.Drawing.Size(96, 24)
		Me.ButtonSelectNode.TabIndex = 0
		Me.ButtonSelectNode.Text = "Select"
		'
		'TextBoxSelectedNode
		'
		Me.TextBoxSelectedNode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TextBoxSelectedNode.Location = New System.Drawing.Point(240, 6)
		Me.TextBoxSelectedNode.Name = "TextBoxSelectedNode"
		Me.TextBoxSelectedNode.Size = New System.Drawing.Size(350, 20)
		Me.TextBoxSelectedNode.TabIndex = 1
		Me.TextBoxSelectedNode.Text = "localhost"
		'
		'LabelSelectedNode
		'
		Me.LabelSelectedNode.Location = New System.Drawing.Point(3, 8)
		Me.LabelSelectedNode.Name = "LabelSelectedNode"
		Me.LabelSelectedNode.Size = New System.Drawing.Size(240, 18)
		Me.LabelSelectedNode.TabIndex = 10
		Me.LabelSelectedNode.Text = "Select localhost, Network Node, or IP Address"
		'
		'Panel1
		'
		Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Panel1.Controls.Add(Me.Panel3)
		Me.Panel1.Controls.Add(Me.Panel5)
		Me.Panel1.Controls.Add(Me.Splitter1)
		Me.Panel1.Controls.Add(Me.Panel2)
		Me.Panel1.Location = New System.Drawing.Point(0, 28)
		Me.Panel1.Name = "Panel1"
		Me.Panel1.Padding = New System.Windows.Forms.Padding(2)
		Me.Panel1.Size = New System.Drawing.Size(686, 515)
		Me.Panel1.TabIndex = 12
		'
		'Panel3
		'
		Me.Panel3.Controls.Add(Me.PropertyGridPenAttributes)
		Me.Panel3.Controls.Add(Me.Splitter3)
		Me.Panel3.Controls.Add(Me.ListViewTrendPointsToAdd)
		Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel3.Location = New System.Drawing.Point(2, 312)
		Me.Panel3.Name = "Panel3"
		Me.Panel3.Size = New System.Drawing.Size(682, 201)
		Me.Panel3.TabIndex = 2
		'
		'Splitter3
		'
		Me.Splitter3.Location = New System.Drawing.Point(200, 0)
		Me.Splitter3.Name = "Splitter3"
		Me.Splitter3.Size = New System.Drawing.Size(8, 201)
		Me.Splitter3.TabIndex = 6
		Me.Splitter3.TabStop = False
		'
		'Panel5
		'
		Me.Panel5.Controls.Add(Me.TextBoxFinalTag)
		Me.Panel5.Controls.Add(Me.ComboBoxDirectOPCDataType)
		Me.Panel5.Controls.Add(Me.LabelDirectOPCUpdateRateSeconds)
		Me.Panel5.Controls.Add(Me.LabelDirectOPCDataType)
		Me.Panel5.Controls.Add(Me.TextBoxDirectOPCUpdateRate)
		Me.Panel5.Controls.Add(Me.LabelDirectOPCUpdateRate)
		Me.Panel5.Controls.Add(Me.TextBoxDirectOPCAccessPath)
		Me.Panel5.Controls.Add(Me.LabelDirectOPCAccessPath)
		Me.Panel5.Controls.Add(Me.CheckBoxDirectOPC)
		Me.Panel5.Controls.Add(Me.TextBoxPenToAdd)
		Me.Panel5.Controls.Add(Me.ButtonAddTrendPoint)
		Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
		Me.Panel5.Location = New System.Drawing.Point(2, 209)
		Me.Panel5.Name = "Panel5"
		Me.Panel5.Padding = New System.Windows.Forms.Padding(2)
		Me.Panel5.Size = New System.Drawing.Size(682, 103)
		Me.Panel5.TabIndex = 3
		'
		'TextBoxFinalTag
		'
		Me.TextBoxFinalTag.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TextBoxFinalTag.Location = New System.Drawing.Point(146, 75)
		Me.TextBoxFinalTag.Name = "TextBoxFinalTag"
		Me.TextBoxFinalTag.ReadOnly = True
		Me.TextBoxFinalTag.Size = New System.Drawing.Size(396, 20)
		Me.TextBoxFinalTag.TabIndex = 29
		'
		'ComboBoxDirectOPCDataType
		'
		Me.ComboBoxDirectOPCDataType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.ComboBoxDirectOPCDataType.Items.AddRange(New Object() {"Double Float", "Single Float", "Signed Byte", "Unsigned Byte", "Short Integer", "Unsigned Short Integer", "Integer", "Unsigned Integer", "Long Integer", "Unsigned Long Integer", "Boolean", "String", "Object Type"})
		Me.ComboBoxDirectOPCDataType.Location = New System.Drawing.Point(383, 52)
		Me.ComboBoxDirectOPCDataType.MaxDropDownItems = 19
		Me.ComboBoxDirectOPCDataType.Name = "ComboBoxDirectOPCDataType"
		Me.ComboBoxDirectOPCDataType.Size = New System.Drawing.Size(159, 21)
		Me.ComboBoxDirectOPCDataType.TabIndex = 24
		Me.ComboBoxDirectOPCDataType.Visible = False
		'
		'LabelDirectOPCUpdateRateSeconds
		'
		Me.LabelDirectOPCUpdateRateSeconds.AutoSize = True
		Me.LabelDirectOPCUpdateRateSeconds.Location = New System.Drawing.Point(252, 55)
		Me.LabelDirectOPCUpdateRateSeconds.Name = "LabelDirectOPCUpdateRateSeconds"
		Me.LabelDirectOPCUpdateRateSeconds.Size = New System.Drawing.Size(49, 13)
		Me.LabelDirectOPCUpdateRateSeconds.TabIndex = 28
		Me.LabelDirectOPCUpdateRateSeconds.Text = "Seconds"
		Me.LabelDirectOPCUpdateRateSeconds.Visible = False
		'
		'LabelDirectOPCDataType
		'
		Me.LabelDirectOPCDataType.AutoSize = True
		Me.LabelDirectOPCDataType.Location = New System.Drawing.Point(322, 55)
		Me.LabelDirectOPCDataType.Name = "LabelDirectOPCDataType"
		Me.LabelDirectOPCDataType.Size = New System.Drawing.Size(57, 13)
		Me.LabelDirectOPCDataType.TabIndex = 27
		Me.LabelDirectOPCDataType.Text = "Data Type"
		Me.LabelDirectOPCDataType.Visible = False
		'
		'TextBoxDirectOPCUpdateRate
		'
		Me.TextBoxDirectOPCUpdateRate.Location = New System.Drawing.Point(146, 52)
		Me.TextBoxDirectOPCUpdateRate.Name = "TextBoxDirectOPCUpdateRate"
		Me.TextBoxDirectOPCUpdateRate.Size = New System.Drawing.Size(106, 20)
		Me.TextBoxDirectOPCUpdateRate.TabIndex = 23
		Me.TextBoxDirectOPCUpdateRate.Text = "1.0"
		Me.TextBoxDirectOPCUpdateRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.TextBoxDirectOPCUpdateRate.Visible = False
		'
		'LabelDirectOPCUpdateRate
		'
		Me.LabelDirectOPCUpdateRate.AutoSize = True
		Me.LabelDirectOPCUpdateRate.Location = New System.Drawing.Point(28, 55)
		Me.LabelDirectOPCUpdateRate.Name = "LabelDirectOPCUpdateRate"
		Me.LabelDirectOPCUpdateRate.Size = New System.Drawing.Size(93, 13)
		Me.LabelDirectOPCUpdateRate.TabIndex = 26
		Me.LabelDirectOPCUpdateRate.Text = "OPC Update Rate"
		Me.LabelDirectOPCUpdateRate.Visible = False
		'
		'TextBoxDirectOPCAccessPath
		'
		Me.TextBoxDirectOPCAccessPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TextBoxDirectOPCAccessPath.Location = New System.Drawing.Point(146, 30)
		Me.TextBoxDirectOPCAccessPath.Name = "TextBoxDirectOPCAccessPath"
		Me.TextBoxDirectOPCAccessPath.Size = New System.Drawing.Size(396, 20)
		Me.TextBoxDirectOPCAccessPath.TabIndex = 22
		Me.TextBoxDirectOPCAccessPath.Visible = False
		'
		'LabelDirectOPCAccessPath
		'
		Me.LabelDirectOPCAccessPath.AutoSize = True
		Me.LabelDirectOPCAccessPath.Location = New System.Drawing.Point(28, 34)
		Me.LabelDirectOPCAccessPath.Name = "LabelDirectOPCAccessPath"
		Me.LabelDirectOPCAccessPath.Size = New System.Drawing.Size(92, 13)
		Me.LabelDirectOPCAccessPath.TabIndex = 25
		Me.LabelDirectOPCAccessPath.Text = "OPC Access Path"
		Me.LabelDirectOPCAccessPath.Visible = False
		'
		'CheckBoxDirectOPC
		'
		Me.CheckBoxDirectOPC.AutoSize = True
		Me.CheckBoxDirectOPC.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.CheckBoxDirectOPC.ImageIndex = 6
		Me.CheckBoxDirectOPC.ImageList = Me.ImageListforServices
		Me.CheckBoxDirectOPC.Location = New System.Drawing.Point(12, 10)
		Me.CheckBoxDirectOPC.Name = "CheckBoxDirectOPC"
		Me.CheckBoxDirectOPC.Size = New System.Drawing.Size(109, 17)
		Me.CheckBoxDirectOPC.TabIndex = 8
		Me.CheckBoxDirectOPC.Text = "Direct OPC          "
		Me.CheckBoxDirectOPC.UseVisualStyleBackColor = True
		'
		'TextBoxPenToAdd
		'
		Me.TextBoxPenToAdd.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.TextBoxPenToAdd.Location = New System.Drawing.Point(146, 8)
		Me.TextBoxPenToAdd.Name = "TextBoxPenToAdd"
		Me.TextBoxPenToAdd.Size = New System.Drawing.Size(396, 20)
		Me.TextBoxPenToAdd.TabIndex = 5
		'
		'Splitter1
		'
		Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
		Me.Splitter1.Location = New System.Drawing.Point(2, 199)
		Me.Splitter1.Name = "Splitter1"
		Me.Splitter1.Size = New System.Drawing.Size(682, 10)
		Me.Splitter1.TabIndex = 1
		Me.Splitter1.TabStop = False
		'
		'Panel2
		'
		Me.Panel2.Controls.Add(Me.Panel4)
		Me.Panel2.Controls.Add(Me.Splitter2)
		Me.Panel2.Controls.Add(Me.TreeViewServices)
		Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
		Me.Panel2.Location = New System.Drawing.Point(2, 2)
		Me.Panel2.Name = "Panel2"
		Me.Panel2.Padding = New System.Windows.Forms.Padding(2)
		Me.Panel2.Size = New System.Drawing.Size(682, 197)
		Me.Panel2.TabIndex = 0
		'
		'Panel4
		'
		Me.Panel4.Controls.Add(Me.TreeViewTags)
		Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
		Me.Panel4.Location = New System.Drawing.Point(210, 2)
		Me.Panel4.Name = "Panel4"
		Me.Panel4.Size = New System.Drawing.Size(470, 193)
		Me.Panel4.TabIndex = 4
		'
		'Splitter2
		'
		Me.Splitter2.Location = New System.Drawing.Point(202, 2)
		Me.Splitter2.Name = "Splitter2"
		Me.Splitter2.Size = New System.Drawing.Size(8, 193)
		Me.Splitter2.TabIndex = 3
		Me.Splitter2.TabStop = False
		'
		'LabelNoTrendPoints
		'
		Me.LabelNoTrendPoints.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.LabelNoTrendPoints.AutoSize = True
		Me.LabelNoTrendPoints.BackColor = System.Drawing.Color.Yellow
		Me.LabelNoTrendPoints.Location = New System.Drawing.Point(145, 554)
		Me.LabelNoTrendPoints.Name = "LabelNoTrendPoints"
		Me.LabelNoTrendPoints.Size = New System.Drawing.Size(480, 26)
		Me.LabelNoTrendPoints.TabIndex = 4
		Me.LabelNoTrendPoints.Text = "There are no Tags defined as a Trend Point.  DirectOPC interface is available." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If you de" & _
			"sire to trend OPC Systems.NET Tags enable the Trend Point property using Configu" & _
			"re-Tags."
		Me.LabelNoTrendPoints.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.LabelNoTrendPoints.Visible = False
		'
		'FormBrowseTrendPoints
		'
		Me.AcceptButton = Me.ButtonOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.ButtonCancel
		Me.ClientSize = New System.Drawing.Size(694, 589)
		Me.Controls.Add(Me.ButtonCancel)
		Me.Controls.Add(Me.LabelNoTrendPoints)
		Me.Controls.Add(Me.Panel1)
		Me.Controls.Add(Me.ButtonSelectNode)
		Me.Controls.Add(Me.TextBoxSelectedNode)
		Me.Controls.Add(Me.LabelSelectedNode)
		Me.Controls.Add(Me.ButtonOK)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Menu = Me.MainMenuPens
		Me.MinimumSize = New System.Drawing.Size(702, 600)
		Me.Name = "FormBrowseTrendPoints"
		Me.ShowInTaskbar = False
		Me.Text = "Browse Trend Points"
		Me.Panel1.ResumeLayout(False)
		Me.Panel3.ResumeLayout(False)
		Me.Panel5.ResumeLayout(False)
		Me.Panel5.PerformLayout()
		Me.Panel2.ResumeLayout(False)
		Me.Panel4.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
    Friend WithEvents TreeViewTags As System.Windows.Forms.TreeView
    Friend WithEvents TreeViewServices As System.Windows.Forms.TreeView
    Friend WithEvents ImageListforServices As System.Windows.Forms.ImageList
    Friend WithEvents ContextMenuTags As System.Windows.Forms.ContextMenu
    Friend WithEvents ContextMenuServices As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItemExpandAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemCollapseAll As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemExpandGroup As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemCollapseGroup As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemAddTrendPoint As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents PropertyGridPenAttributes As System.Windows.Forms.PropertyGrid
    Friend WithEvents ListViewTrendPointsToAdd As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderTrendPoints As System.Windows.Forms.ColumnHeader
    Friend WithEvents ContextMenuListOfTrendTags As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItemDeleteTags As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemDeleteAllTags As System.Windows.Forms.MenuItem
    Friend WithEvents ImageListMedium As System.Windows.Forms.ImageList
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonAddTrendPoint As System.Windows.Forms.Button
    Friend WithEvents MenuItemCSVImport As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemCSVExport As System.Windows.Forms.MenuItem
    Friend WithEvents SaveFileDialog_ExportCSV As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog_ImportCSV As System.Windows.Forms.OpenFileDialog
    Friend WithEvents MainMenuPens As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItemPens As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemMainCSVImport As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItemMainCSVExport As System.Windows.Forms.MenuItem
    Friend WithEvents ButtonSelectNode As System.Windows.Forms.Button
    Friend WithEvents TextBoxSelectedNode As System.Windows.Forms.TextBox
    Friend WithEvents LabelSelectedNode As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents TextBoxPenToAdd As System.Windows.Forms.TextBox
End Class
