Partial Public Class OPCTrendControl
    Inherits System.Windows.Forms.UserControl
    Implements System.Runtime.Serialization.ISerializable

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OPCTrendControl))
        Me.ContextMenuTrendWindow = New System.Windows.Forms.ContextMenu()
        Me.MenuItemHistory = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItemAddTrendPoints = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyChart = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyChartRates = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyXAxis = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyYAxis = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyView = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyLimits = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyLegend = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyHeader = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyMargins = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyWalls = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyMissingAppearance = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyCustomHistory = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyDataGrid = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyToolbar = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItemSaveData = New System.Windows.Forms.MenuItem()
        Me.MenuItemLoadData = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.MenuItemToolbar = New System.Windows.Forms.MenuItem()
        Me.MenuItemDataGrid = New System.Windows.Forms.MenuItem()
        Me.MenuItemFreeze = New System.Windows.Forms.MenuItem()
        Me.MenuItemUnFreeze = New System.Windows.Forms.MenuItem()
        Me.MenuItemZoom = New System.Windows.Forms.MenuItem()
        Me.MenuItemUnZoom = New System.Windows.Forms.MenuItem()
        Me.MenuItemDataCursor = New System.Windows.Forms.MenuItem()
        Me.MenuItemDataCursor2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MenuItemToolBarHelp = New System.Windows.Forms.MenuItem()
        Me.MenuItemPropertiesHelp = New System.Windows.Forms.MenuItem()
        Me.TimerWatchdog = New System.Windows.Forms.Timer(Me.components)
        Me.PanelZoom = New System.Windows.Forms.Panel()
        Me.ImageListToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListMedium = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenuModify = New System.Windows.Forms.ContextMenu()
        Me.MenuItemModifyMenuPens = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyMenuUpdateRates = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyMenuXAxis = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyMenuYAxis = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyMenuView = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyMenuLimits = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyMenuLegend = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyMenuHeader = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyMenuMargins = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyMenuWalls = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyMenuMissingAppearance = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyMenuCustomHistory = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyMenuDataGrid = New System.Windows.Forms.MenuItem()
        Me.MenuItemModifyMenuToolbar = New System.Windows.Forms.MenuItem()
        Me.LabelLicenseMode = New System.Windows.Forms.Label()
        Me.C1FlexGridData = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.LabelNodeFailure = New System.Windows.Forms.Label()
        Me.HelpProviderOPCTrendControl = New System.Windows.Forms.HelpProvider()
        Me.HelpProviderOPCSys = New System.Windows.Forms.HelpProvider()
        Me.ToolStrip = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonEdit = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDataGrid = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonSaveData = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonLoadData = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonStartRuntime = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonStopRuntime = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDataZoom = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDataUnzoom = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDataCursor = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDataCursor2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonHistory = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonPrint = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonView2D = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonViewPerspective = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonViewOrthogonal = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonViewRotate = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonViewZoom = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonViewMove = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonViewLighting = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonCloseToolbar = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripDataGrid = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonDataGridRefresh = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDataGridCopy = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDataGridClose = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripHistory = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonHistoryHistory = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonHistoryBack = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonHistoryForward = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonHistoryClose = New System.Windows.Forms.ToolStripButton()
        Me.ButtonModify = New System.Windows.Forms.Button()
        Me.SaveFileDialogForTrendData = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialogForTrendData = New System.Windows.Forms.OpenFileDialog()
        Me.PanelDataView = New System.Windows.Forms.Panel()
        CType(Me.C1FlexGridData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip.SuspendLayout()
        Me.ToolStripDataGrid.SuspendLayout()
        Me.ToolStripHistory.SuspendLayout()
        Me.PanelDataView.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuTrendWindow
        '
        Me.ContextMenuTrendWindow.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemHistory, Me.MenuItem1, Me.MenuItemAddTrendPoints, Me.MenuItemModifyChart, Me.MenuItem2, Me.MenuItemSaveData, Me.MenuItemLoadData, Me.MenuItem5, Me.MenuItemToolbar, Me.MenuItemDataGrid, Me.MenuItemFreeze, Me.MenuItemUnFreeze, Me.MenuItemZoom, Me.MenuItemUnZoom, Me.MenuItemDataCursor, Me.MenuItemDataCursor2, Me.MenuItem3, Me.MenuItemToolBarHelp, Me.MenuItemPropertiesHelp})
        '
        'MenuItemHistory
        '
        Me.MenuItemHistory.Index = 0
        Me.MenuItemHistory.Text = "History"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = "-"
        '
        'MenuItemAddTrendPoints
        '
        Me.MenuItemAddTrendPoints.Index = 2
        Me.MenuItemAddTrendPoints.Text = "Modify Pens"
        '
        'MenuItemModifyChart
        '
        Me.MenuItemModifyChart.Index = 3
        Me.MenuItemModifyChart.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemModifyChartRates, Me.MenuItemModifyXAxis, Me.MenuItemModifyYAxis, Me.MenuItemModifyView, Me.MenuItemModifyLimits, Me.MenuItemModifyLegend, Me.MenuItemModifyHeader, Me.MenuItemModifyMargins, Me.MenuItemModifyWalls, Me.MenuItemModifyMissingAppearance, Me.MenuItemModifyCustomHistory, Me.MenuItemModifyDataGrid, Me.MenuItemModifyToolbar})
        Me.MenuItemModifyChart.Text = "Modify Chart"
        '
        'MenuItemModifyChartRates
        '
        Me.MenuItemModifyChartRates.Index = 0
        Me.MenuItemModifyChartRates.Text = "Update Rates"
        '
        'MenuItemModifyXAxis
        '
        Me.MenuItemModifyXAxis.Index = 1
        Me.MenuItemModifyXAxis.Text = "X Axis"
        '
        'MenuItemModifyYAxis
        '
        Me.MenuItemModifyYAxis.Index = 2
        Me.MenuItemModifyYAxis.Text = "Y Axis"
        '
        'MenuItemModifyView
        '
        Me.MenuItemModifyView.Index = 3
        Me.MenuItemModifyView.Text = "View"
        '
        'MenuItemModifyLimits
        '
        Me.MenuItemModifyLimits.Index = 4
        Me.MenuItemModifyLimits.Text = "Limits"
        '
        'MenuItemModifyLegend
        '
        Me.MenuItemModifyLegend.Index = 5
        Me.MenuItemModifyLegend.Text = "Legend"
        '
        'MenuItemModifyHeader
        '
        Me.MenuItemModifyHeader.Index = 6
        Me.MenuItemModifyHeader.Text = "Header"
        '
        'MenuItemModifyMargins
        '
        Me.MenuItemModifyMargins.Index = 7
        Me.MenuItemModifyMargins.Text = "Margins"
        '
        'MenuItemModifyWalls
        '
        Me.MenuItemModifyWalls.Index = 8
        Me.MenuItemModifyWalls.Text = "Walls"
        '
        'MenuItemModifyMissingAppearance
        '
        Me.MenuItemModifyMissingAppearance.Index = 9
        Me.MenuItemModifyMissingAppearance.Text = "Missing Appearance"
        '
        'MenuItemModifyCustomHistory
        '
        Me.MenuItemModifyCustomHistory.Index = 10
        Me.MenuItemModifyCustomHistory.Text = "Custom History"
        '
        'MenuItemModifyDataGrid
        '
        Me.MenuItemModifyDataGrid.Index = 11
        Me.MenuItemModifyDataGrid.Text = "Data Grid"
        '
        'MenuItemModifyToolbar
        '
        Me.MenuItemModifyToolbar.Index = 12
        Me.MenuItemModifyToolbar.Text = "Toolbar"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 4
        Me.MenuItem2.Text = "-"
        '
        'MenuItemSaveData
        '
        Me.MenuItemSaveData.Index = 5
        Me.MenuItemSaveData.Text = "Save Data"
        '
        'MenuItemLoadData
        '
        Me.MenuItemLoadData.Index = 6
        Me.MenuItemLoadData.Text = "Load Data"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 7
        Me.MenuItem5.Text = "-"
        '
        'MenuItemToolbar
        '
        Me.MenuItemToolbar.Index = 8
        Me.MenuItemToolbar.Text = "ToolBar"
        '
        'MenuItemDataGrid
        '
        Me.MenuItemDataGrid.Index = 9
        Me.MenuItemDataGrid.Text = "Data Grid"
        '
        'MenuItemFreeze
        '
        Me.MenuItemFreeze.Index = 10
        Me.MenuItemFreeze.Text = "Freeze"
        '
        'MenuItemUnFreeze
        '
        Me.MenuItemUnFreeze.Index = 11
        Me.MenuItemUnFreeze.Text = "UnFreeze"
        '
        'MenuItemZoom
        '
        Me.MenuItemZoom.Index = 12
        Me.MenuItemZoom.Text = "Zoom"
        '
        'MenuItemUnZoom
        '
        Me.MenuItemUnZoom.Index = 13
        Me.MenuItemUnZoom.Text = "UnZoom"
        '
        'MenuItemDataCursor
        '
        Me.MenuItemDataCursor.Index = 14
        Me.MenuItemDataCursor.Text = "Data Cursor"
        '
        'MenuItemDataCursor2
        '
        Me.MenuItemDataCursor2.Index = 15
        Me.MenuItemDataCursor2.Text = "Data Cursor 2"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 16
        Me.MenuItem3.Text = "-"
        '
        'MenuItemToolBarHelp
        '
        Me.MenuItemToolBarHelp.Index = 17
        Me.MenuItemToolBarHelp.Text = "ToolBar Help"
        '
        'MenuItemPropertiesHelp
        '
        Me.MenuItemPropertiesHelp.Index = 18
        Me.MenuItemPropertiesHelp.Text = "Properties Help"
        '
        'TimerWatchdog
        '
        Me.TimerWatchdog.Enabled = True
        Me.TimerWatchdog.Interval = 1000
        '
        'PanelZoom
        '
        Me.PanelZoom.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.PanelZoom.BackColor = System.Drawing.Color.SkyBlue
        Me.PanelZoom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelZoom.Location = New System.Drawing.Point(904, 8)
        Me.PanelZoom.Name = "PanelZoom"
        Me.PanelZoom.Size = New System.Drawing.Size(104, 96)
        Me.PanelZoom.TabIndex = 13
        Me.PanelZoom.Visible = False
        '
        'ImageListToolBar
        '
        Me.ImageListToolBar.ImageStream = CType(resources.GetObject("ImageListToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListToolBar.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListToolBar.Images.SetKeyName(0, "")
        Me.ImageListToolBar.Images.SetKeyName(1, "")
        Me.ImageListToolBar.Images.SetKeyName(2, "")
        Me.ImageListToolBar.Images.SetKeyName(3, "")
        Me.ImageListToolBar.Images.SetKeyName(4, "")
        Me.ImageListToolBar.Images.SetKeyName(5, "")
        Me.ImageListToolBar.Images.SetKeyName(6, "")
        Me.ImageListToolBar.Images.SetKeyName(7, "")
        Me.ImageListToolBar.Images.SetKeyName(8, "")
        Me.ImageListToolBar.Images.SetKeyName(9, "")
        Me.ImageListToolBar.Images.SetKeyName(10, "")
        '
        'ImageListMedium
        '
        Me.ImageListMedium.ImageStream = CType(resources.GetObject("ImageListMedium.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListMedium.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListMedium.Images.SetKeyName(0, "")
        Me.ImageListMedium.Images.SetKeyName(1, "")
        Me.ImageListMedium.Images.SetKeyName(2, "")
        Me.ImageListMedium.Images.SetKeyName(3, "")
        Me.ImageListMedium.Images.SetKeyName(4, "")
        '
        'ContextMenuModify
        '
        Me.ContextMenuModify.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemModifyMenuPens, Me.MenuItemModifyMenuUpdateRates, Me.MenuItemModifyMenuXAxis, Me.MenuItemModifyMenuYAxis, Me.MenuItemModifyMenuView, Me.MenuItemModifyMenuLimits, Me.MenuItemModifyMenuLegend, Me.MenuItemModifyMenuHeader, Me.MenuItemModifyMenuMargins, Me.MenuItemModifyMenuWalls, Me.MenuItemModifyMenuMissingAppearance, Me.MenuItemModifyMenuCustomHistory, Me.MenuItemModifyMenuDataGrid, Me.MenuItemModifyMenuToolbar})
        '
        'MenuItemModifyMenuPens
        '
        Me.MenuItemModifyMenuPens.Index = 0
        Me.MenuItemModifyMenuPens.Text = "Pens"
        '
        'MenuItemModifyMenuUpdateRates
        '
        Me.MenuItemModifyMenuUpdateRates.Index = 1
        Me.MenuItemModifyMenuUpdateRates.Text = "Update Rates"
        '
        'MenuItemModifyMenuXAxis
        '
        Me.MenuItemModifyMenuXAxis.Index = 2
        Me.MenuItemModifyMenuXAxis.Text = "X Axis"
        '
        'MenuItemModifyMenuYAxis
        '
        Me.MenuItemModifyMenuYAxis.Index = 3
        Me.MenuItemModifyMenuYAxis.Text = "Y Axis"
        '
        'MenuItemModifyMenuView
        '
        Me.MenuItemModifyMenuView.Index = 4
        Me.MenuItemModifyMenuView.Text = "View"
        '
        'MenuItemModifyMenuLimits
        '
        Me.MenuItemModifyMenuLimits.Index = 5
        Me.MenuItemModifyMenuLimits.Text = "Limits"
        '
        'MenuItemModifyMenuLegend
        '
        Me.MenuItemModifyMenuLegend.Index = 6
        Me.MenuItemModifyMenuLegend.Text = "Legend"
        '
        'MenuItemModifyMenuHeader
        '
        Me.MenuItemModifyMenuHeader.Index = 7
        Me.MenuItemModifyMenuHeader.Text = "Header"
        '
        'MenuItemModifyMenuMargins
        '
        Me.MenuItemModifyMenuMargins.Index = 8
        Me.MenuItemModifyMenuMargins.Text = "Margins"
        '
        'MenuItemModifyMenuWalls
        '
        Me.MenuItemModifyMenuWalls.Index = 9
        Me.MenuItemModifyMenuWalls.Text = "Walls"
        '
        'MenuItemModifyMenuMissingAppearance
        '
        Me.MenuItemModifyMenuMissingAppearance.Index = 10
        Me.MenuItemModifyMenuMissingAppearance.Text = "Missing Appearance"
        '
        'MenuItemModifyMenuCustomHistory
        '
        Me.MenuItemModifyMenuCustomHistory.Index = 11
        Me.MenuItemModifyMenuCustomHistory.Text = "Custom History"
        '
        'MenuItemModifyMenuDataGrid
        '
        Me.MenuItemModifyMenuDataGrid.Index = 12
        Me.MenuItemModifyMenuDataGrid.Text = "Data Grid"
        '
        'MenuItemModifyMenuToolbar
        '
        Me.MenuItemModifyMenuToolbar.Index = 13
        Me.MenuItemModifyMenuToolbar.Text = "Toolbar"
        '
        'LabelLicenseMode
        '
        Me.LabelLicenseMode.BackColor = System.Drawing.Color.White
        Me.LabelLicenseMode.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelLicenseMode.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LabelLicenseMode.Location = New System.Drawing.Point(0, 744)
        Me.LabelLicenseMode.Name = "LabelLicenseMode"
        Me.LabelLicenseMode.Size = New System.Drawing.Size(1024, 24)
        Me.LabelLicenseMode.TabIndex = 21
        Me.LabelLicenseMode.Text = "Demo Mode"
        Me.LabelLicenseMode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelLicenseMode.Visible = False
        '
        'C1FlexGridData
        '
        Me.C1FlexGridData.AllowEditing = False
        Me.C1FlexGridData.ColumnInfo = "0,0,0,0,0,85,Columns:"
        Me.C1FlexGridData.ContextMenu = Me.ContextMenuTrendWindow
        Me.C1FlexGridData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1FlexGridData.Location = New System.Drawing.Point(0, 71)
        Me.C1FlexGridData.Name = "C1FlexGridData"
        Me.C1FlexGridData.Rows.DefaultSize = 17
        Me.C1FlexGridData.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
        Me.C1FlexGridData.ShowSort = False
        Me.C1FlexGridData.Size = New System.Drawing.Size(1024, 507)
        Me.C1FlexGridData.StyleInfo = resources.GetString("C1FlexGridData.StyleInfo")
        Me.C1FlexGridData.TabIndex = 25
        '
        'LabelNodeFailure
        '
        Me.LabelNodeFailure.BackColor = System.Drawing.Color.Red
        Me.LabelNodeFailure.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LabelNodeFailure.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LabelNodeFailure.ForeColor = System.Drawing.Color.White
        Me.LabelNodeFailure.Location = New System.Drawing.Point(0, 720)
        Me.LabelNodeFailure.Name = "LabelNodeFailure"
        Me.LabelNodeFailure.Size = New System.Drawing.Size(1024, 24)
        Me.LabelNodeFailure.TabIndex = 26
        Me.LabelNodeFailure.Text = "Node Not Available"
        Me.LabelNodeFailure.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelNodeFailure.Visible = False
        '
        'HelpProviderOPCTrendControl
        '
        Me.HelpProviderOPCTrendControl.HelpNamespace = "OPCTrendControl.chm"
        '
        'HelpProviderOPCSys
        '
        Me.HelpProviderOPCSys.HelpNamespace = "OPCSystems.NET.chm"
        '
        'ToolStrip
        '
        Me.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonEdit, Me.ToolStripButtonDataGrid, Me.ToolStripButtonSaveData, Me.ToolStripButtonLoadData, Me.ToolStripButtonStartRuntime, Me.ToolStripButtonStopRuntime, Me.ToolStripButtonDataZoom, Me.ToolStripButtonDataUnzoom, Me.ToolStripButtonDataCursor, Me.ToolStripButtonDataCursor2, Me.ToolStripButtonHistory, Me.ToolStripButtonPrint, Me.ToolStripButtonView2D, Me.ToolStripButtonViewPerspective, Me.ToolStripButtonViewOrthogonal, Me.ToolStripButtonViewRotate, Me.ToolStripButtonViewZoom, Me.ToolStripButtonViewMove, Me.ToolStripButtonViewLighting, Me.ToolStripButtonCloseToolbar})
        Me.ToolStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.ToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip.Name = "ToolStrip"
        Me.ToolStrip.Size = New System.Drawing.Size(1024, 142)
        Me.ToolStrip.Stretch = True
        Me.ToolStrip.TabIndex = 28
        Me.ToolStrip.Text = "Trend Toolbar"
        '
        'ToolStripButtonEdit
        '
        Me.ToolStripButtonEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonEdit.Image = My.Resources.Resources.edit64
        Me.ToolStripButtonEdit.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonEdit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonEdit.Name = "ToolStripButtonEdit"
        Me.ToolStripButtonEdit.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonEdit.Text = "Edit"
        '
        'ToolStripButtonDataGrid
        '
        Me.ToolStripButtonDataGrid.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDataGrid.Image = My.Resources.Resources.window_vertical64
        Me.ToolStripButtonDataGrid.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonDataGrid.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDataGrid.Name = "ToolStripButtonDataGrid"
        Me.ToolStripButtonDataGrid.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonDataGrid.Text = "Data Grid"
        '
        'ToolStripButtonSaveData
        '
        Me.ToolStripButtonSaveData.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonSaveData.Image = My.Resources.Resources.savealt64
        Me.ToolStripButtonSaveData.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonSaveData.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSaveData.Name = "ToolStripButtonSaveData"
        Me.ToolStripButtonSaveData.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonSaveData.Text = "Save Data"
        '
        'ToolStripButtonLoadData
        '
        Me.ToolStripButtonLoadData.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonLoadData.Image = My.Resources.Resources.folderblue64
        Me.ToolStripButtonLoadData.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonLoadData.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonLoadData.Name = "ToolStripButtonLoadData"
        Me.ToolStripButtonLoadData.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonLoadData.Text = "Load Data"
        '
        'ToolStripButtonStartRuntime
        '
        Me.ToolStripButtonStartRuntime.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonStartRuntime.Image = My.Resources.Resources.button_green64
        Me.ToolStripButtonStartRuntime.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonStartRuntime.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonStartRuntime.Name = "ToolStripButtonStartRuntime"
        Me.ToolStripButtonStartRuntime.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonStartRuntime.Text = "Start Runtime"
        '
        'ToolStripButtonStopRuntime
        '
        Me.ToolStripButtonStopRuntime.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonStopRuntime.Image = My.Resources.Resources.button_red64
        Me.ToolStripButtonStopRuntime.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonStopRuntime.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonStopRuntime.Name = "ToolStripButtonStopRuntime"
        Me.ToolStripButtonStopRuntime.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonStopRuntime.Text = "Stop Runtime"
        '
        'ToolStripButtonDataZoom
        '
        Me.ToolStripButtonDataZoom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDataZoom.Image = My.Resources.Resources.Datazoom64
        Me.ToolStripButtonDataZoom.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonDataZoom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDataZoom.Name = "ToolStripButtonDataZoom"
        Me.ToolStripButtonDataZoom.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonDataZoom.Text = "Data Zoom"
        '
        'ToolStripButtonDataUnzoom
        '
        Me.ToolStripButtonDataUnzoom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDataUnzoom.Image = My.Resources.Resources.Unzoom64
        Me.ToolStripButtonDataUnzoom.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonDataUnzoom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDataUnzoom.Name = "ToolStripButtonDataUnzoom"
        Me.ToolStripButtonDataUnzoom.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonDataUnzoom.Text = "Data Unzoom"
        Me.ToolStripButtonDataUnzoom.Visible = False
        '
        'ToolStripButtonDataCursor
        '
        Me.ToolStripButtonDataCursor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDataCursor.Image = My.Resources.Resources.DataCursor64
        Me.ToolStripButtonDataCursor.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonDataCursor.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDataCursor.Name = "ToolStripButtonDataCursor"
        Me.ToolStripButtonDataCursor.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonDataCursor.Text = "Data Cursor"
        Me.ToolStripButtonDataCursor.Visible = False
        '
        'ToolStripButtonDataCursor2
        '
        Me.ToolStripButtonDataCursor2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDataCursor2.Image = My.Resources.Resources.DataCursor64
        Me.ToolStripButtonDataCursor2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonDataCursor2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDataCursor2.Name = "ToolStripButtonDataCursor2"
        Me.ToolStripButtonDataCursor2.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonDataCursor2.Text = "Data Cursor 2"
        Me.ToolStripButtonDataCursor2.Visible = False
        '
        'ToolStripButtonHistory
        '
        Me.ToolStripButtonHistory.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonHistory.Image = My.Resources.Resources.DB64
        Me.ToolStripButtonHistory.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonHistory.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonHistory.Name = "ToolStripButtonHistory"
        Me.ToolStripButtonHistory.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonHistory.Text = "History"
        '
        'ToolStripButtonPrint
        '
        Me.ToolStripButtonPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonPrint.Image = My.Resources.Resources.print64
        Me.ToolStripButtonPrint.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonPrint.Name = "ToolStripButtonPrint"
        Me.ToolStripButtonPrint.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonPrint.Text = "Print"
        '
        'ToolStripButtonView2D
        '
        Me.ToolStripButtonView2D.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonView2D.Image = My.Resources.Resources.View2D_64
        Me.ToolStripButtonView2D.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonView2D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonView2D.Name = "ToolStripButtonView2D"
        Me.ToolStripButtonView2D.Size = New System.Drawing.Size(68, 52)
        Me.ToolStripButtonView2D.Text = "View 2D"
        '
        'ToolStripButtonViewPerspective
        '
        Me.ToolStripButtonViewPerspective.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonViewPerspective.Image = My.Resources.Resources.Perspective64
        Me.ToolStripButtonViewPerspective.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonViewPerspective.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonViewPerspective.Name = "ToolStripButtonViewPerspective"
        Me.ToolStripButtonViewPerspective.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonViewPerspective.Text = "Perspective"
        '
        'ToolStripButtonViewOrthogonal
        '
        Me.ToolStripButtonViewOrthogonal.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonViewOrthogonal.Image = My.Resources.Resources.Orthagonal64
        Me.ToolStripButtonViewOrthogonal.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonViewOrthogonal.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonViewOrthogonal.Name = "ToolStripButtonViewOrthogonal"
        Me.ToolStripButtonViewOrthogonal.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonViewOrthogonal.Text = "Orthogonal"
        '
        'ToolStripButtonViewRotate
        '
        Me.ToolStripButtonViewRotate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonViewRotate.Image = My.Resources.Resources.reload64
        Me.ToolStripButtonViewRotate.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonViewRotate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonViewRotate.Name = "ToolStripButtonViewRotate"
        Me.ToolStripButtonViewRotate.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonViewRotate.Text = "Rotate View"
        '
        'ToolStripButtonViewZoom
        '
        Me.ToolStripButtonViewZoom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonViewZoom.Image = My.Resources.Resources.search_file64
        Me.ToolStripButtonViewZoom.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonViewZoom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonViewZoom.Name = "ToolStripButtonViewZoom"
        Me.ToolStripButtonViewZoom.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonViewZoom.Text = "View Zoom"
        '
        'ToolStripButtonViewMove
        '
        Me.ToolStripButtonViewMove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonViewMove.Image = My.Resources.Resources.window_cascade64
        Me.ToolStripButtonViewMove.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonViewMove.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonViewMove.Name = "ToolStripButtonViewMove"
        Me.ToolStripButtonViewMove.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonViewMove.Text = "View Move"
        '
        'ToolStripButtonViewLighting
        '
        Me.ToolStripButtonViewLighting.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonViewLighting.Image = My.Resources.Resources.light_on64
        Me.ToolStripButtonViewLighting.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonViewLighting.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonViewLighting.Name = "ToolStripButtonViewLighting"
        Me.ToolStripButtonViewLighting.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonViewLighting.Text = "Lighting"
        '
        'ToolStripButtonCloseToolbar
        '
        Me.ToolStripButtonCloseToolbar.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonCloseToolbar.Image = My.Resources.Resources.delete64
        Me.ToolStripButtonCloseToolbar.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonCloseToolbar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonCloseToolbar.Name = "ToolStripButtonCloseToolbar"
        Me.ToolStripButtonCloseToolbar.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonCloseToolbar.Text = "Close Toolbar"
        '
        'ToolStripDataGrid
        '
        Me.ToolStripDataGrid.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonDataGridRefresh, Me.ToolStripButtonDataGridCopy, Me.ToolStripButtonDataGridClose})
        Me.ToolStripDataGrid.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripDataGrid.Name = "ToolStripDataGrid"
        Me.ToolStripDataGrid.Size = New System.Drawing.Size(1024, 71)
        Me.ToolStripDataGrid.TabIndex = 29
        Me.ToolStripDataGrid.Text = "ToolStripDataGrid"
        '
        'ToolStripButtonDataGridRefresh
        '
        Me.ToolStripButtonDataGridRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDataGridRefresh.Image = My.Resources.Resources.refresh64
        Me.ToolStripButtonDataGridRefresh.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonDataGridRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDataGridRefresh.Name = "ToolStripButtonDataGridRefresh"
        Me.ToolStripButtonDataGridRefresh.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonDataGridRefresh.Text = "Refresh"
        '
        'ToolStripButtonDataGridCopy
        '
        Me.ToolStripButtonDataGridCopy.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDataGridCopy.Image = My.Resources.Resources.savecopy64
        Me.ToolStripButtonDataGridCopy.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonDataGridCopy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDataGridCopy.Name = "ToolStripButtonDataGridCopy"
        Me.ToolStripButtonDataGridCopy.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonDataGridCopy.Text = "Copy to Clipboard"
        '
        'ToolStripButtonDataGridClose
        '
        Me.ToolStripButtonDataGridClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDataGridClose.Image = My.Resources.Resources.delete64
        Me.ToolStripButtonDataGridClose.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonDataGridClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDataGridClose.Name = "ToolStripButtonDataGridClose"
        Me.ToolStripButtonDataGridClose.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonDataGridClose.Text = "Close"
        '
        'ToolStripHistory
        '
        Me.ToolStripHistory.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ToolStripHistory.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonHistoryHistory, Me.ToolStripButtonHistoryBack, Me.ToolStripButtonHistoryForward, Me.ToolStripButtonHistoryClose})
        Me.ToolStripHistory.Location = New System.Drawing.Point(0, 649)
        Me.ToolStripHistory.Name = "ToolStripHistory"
        Me.ToolStripHistory.Size = New System.Drawing.Size(1024, 71)
        Me.ToolStripHistory.TabIndex = 30
        Me.ToolStripHistory.Text = "ToolStripHistory"
        Me.ToolStripHistory.Visible = False
        '
        'ToolStripButtonHistoryHistory
        '
        Me.ToolStripButtonHistoryHistory.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonHistoryHistory.Image = My.Resources.Resources.DB64
        Me.ToolStripButtonHistoryHistory.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonHistoryHistory.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonHistoryHistory.Name = "ToolStripButtonHistoryHistory"
        Me.ToolStripButtonHistoryHistory.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonHistoryHistory.Text = "History"
        '
        'ToolStripButtonHistoryBack
        '
        Me.ToolStripButtonHistoryBack.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonHistoryBack.Image = My.Resources.Resources.play_rev64
        Me.ToolStripButtonHistoryBack.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonHistoryBack.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonHistoryBack.Name = "ToolStripButtonHistoryBack"
        Me.ToolStripButtonHistoryBack.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonHistoryBack.Text = "Back"
        '
        'ToolStripButtonHistoryForward
        '
        Me.ToolStripButtonHistoryForward.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonHistoryForward.Image = My.Resources.Resources.play_fw64
        Me.ToolStripButtonHistoryForward.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonHistoryForward.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonHistoryForward.Name = "ToolStripButtonHistoryForward"
        Me.ToolStripButtonHistoryForward.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonHistoryForward.Text = "Forward"
        '
        'ToolStripButtonHistoryClose
        '
        Me.ToolStripButtonHistoryClose.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonHistoryClose.Image = My.Resources.Resources.delete641
        Me.ToolStripButtonHistoryClose.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonHistoryClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonHistoryClose.Name = "ToolStripButtonHistoryClose"
        Me.ToolStripButtonHistoryClose.Size = New System.Drawing.Size(68, 68)
        Me.ToolStripButtonHistoryClose.Text = "Close"
        '
        'ButtonModify
        '
        Me.ButtonModify.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ButtonModify.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ButtonModify.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonModify.ImageIndex = 0
        Me.ButtonModify.ImageList = Me.ImageListMedium
        Me.ButtonModify.Location = New System.Drawing.Point(408, 328)
        Me.ButtonModify.Name = "ButtonModify"
        Me.ButtonModify.Size = New System.Drawing.Size(208, 56)
        Me.ButtonModify.TabIndex = 24
        Me.ButtonModify.Text = "Modify Trend Window"
        Me.ButtonModify.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ButtonModify.Visible = False
        '
        'SaveFileDialogForTrendData
        '
        Me.SaveFileDialogForTrendData.DefaultExt = "TrendData"
        Me.SaveFileDialogForTrendData.Filter = "Trend Data Files|*.TrendData|All Files|*.*"
        Me.SaveFileDialogForTrendData.Title = "Save current trend data to file"
        '
        'OpenFileDialogForTrendData
        '
        Me.OpenFileDialogForTrendData.DefaultExt = "TrendData"
        Me.OpenFileDialogForTrendData.Filter = "Trend Data Files|*.TrendData|All Files|*.*"
        Me.OpenFileDialogForTrendData.Title = "Select trend data file to load"
        '
        'PanelDataView
        '
        Me.PanelDataView.Controls.Add(Me.C1FlexGridData)
        Me.PanelDataView.Controls.Add(Me.ToolStripDataGrid)
        Me.PanelDataView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelDataView.Location = New System.Drawing.Point(0, 142)
        Me.PanelDataView.Name = "PanelDataView"
        Me.PanelDataView.Size = New System.Drawing.Size(1024, 578)
        Me.PanelDataView.TabIndex = 31
        Me.PanelDataView.Visible = False
        '
        'OPCTrendControl
        '
        Me.ContextMenu = Me.ContextMenuTrendWindow
        Me.Controls.Add(Me.PanelDataView)
        Me.Controls.Add(Me.ToolStrip)
        Me.Controls.Add(Me.ToolStripHistory)
        Me.Controls.Add(Me.LabelNodeFailure)
        Me.Controls.Add(Me.ButtonModify)
        Me.Controls.Add(Me.LabelLicenseMode)
        Me.Controls.Add(Me.PanelZoom)
        Me.HelpProviderOPCTrendControl.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.TableOfContents)
        Me.Name = "OPCTrendControl"
        Me.HelpProviderOPCTrendControl.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(1024, 768)
        CType(Me.C1FlexGridData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip.ResumeLayout(False)
        Me.ToolStrip.PerformLayout()
        Me.ToolStripDataGrid.ResumeLayout(False)
        Me.ToolStripDataGrid.PerformLayout()
        Me.ToolStripHistory.ResumeLayout(False)
        Me.ToolStripHistory.PerformLayout()
        Me.PanelDataView.ResumeLayout(False)
        Me.PanelDataView.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
