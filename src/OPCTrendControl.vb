Imports System
Imports System.Collections
Imports OPCSystemsInterface
Imports Nevron.Chart
Imports Nevron.Chart.WinForm
Imports System.ComponentModel 'Needed for component crap
Imports System.Data.DataColumn 'For datagrid
Imports System.Data.DataSet 'For datagrid
Imports System.Data.DataTable 'For datagrid
Imports C1.Win.C1FlexGrid 'Used for data grid
Imports System.Drawing
Imports System.Windows.Forms


Imports System.Runtime.Serialization


Partial Public Class OPCTrendControl
    Inherits System.Windows.Forms.UserControl
    Implements ISerializable

#Region " Member Variables "

    'We keep a REF to all the OPC systems we are connected to
    Private colOPCSystems As SortedList
    ''' <summary>
    ''' SortedList keeps its keys in sorted order and throws ArgumentException when Add is given
    ''' a key that is already present, so adding an entry twice needs a ContainsKey check first.
    ''' </summary>
    Private colPendingOPCSystems As SortedList
    Private colWrappers As SortedList

    ''' <summary>
    ''' Same SortedList rules apply here: sorted keys, and Add fails on a duplicate key.
    ''' </summary>
    Private colNetworkNodeInfo As SortedList
    Private colHistoryNetworkNodeInfo As SortedList
    ''' <summary>
    ''' Queue is not synchronized. If it is ever filled and drained on different threads, every
    ''' access needs a lock around it.
    ''' </summary>
    Private trendDataQueue As Queue

    'Chart related variables
    Friend WithEvents m_ChartControl As NChartControl
    Private m_Chart As NChart
    Private m_Legend As NLegend
    Private m_constantLineHighLimit As NAxisConstLine
    Private m_constantLineLowLimit As NAxisConstLine
    Private m_constantLineDataCursor As NAxisConstLine
    Private m_constantLineDataCursor2 As NAxisConstLine
    Private m_YAxisBand As NAxisStripe
    Private m_DataZoomTool As NDataZoomTool
    Private m_PrintManager As NPrintManager
    Private m_linearScaleYAxis As NLinearScaleConfigurator
    Private m_DateTimeScale As NDateTimeScaleConfigurator

    Private m_AutoScaleSet As Boolean


    ''' <summary>
    ''' Until assigned, these Date fields hold Date.MinValue. Any comparison of elapsed time
    ''' against Now therefore sees a very large gap on the first pass.
    ''' </summary>
    Private m_LastChartUpdateDateTime As Date
    Private m_LastRefreshUpdateDateTime As Date
    Private m_LastChartMaxDateTime As Date

    Private m_HeaderObject As NLabel

    ''' <summary>
    ''' Arrays declared without a size are Nothing until created. Reading Length or an element
    ''' before that throws NullReferenceException.
    ''' </summary>
    Private m_CustomAxisIDArray() As Integer

    Private m_DataConfigurationFile As String

    Private m_ComponentInitialized As Boolean

    ' Chart Parameters Object
    Private WithEvents m_ChartParameters As ClassChartParameters

    ' Runtime/Editmode variables
    Private m_InRuntime As Boolean
    Private m_InHistoryMode As Boolean
    Private m_InLoadTrendDataMode As Boolean
    Private m_AutoRuntime As Boolean
    Private m_RenderMode3D As Boolean

    ''' <summary>
    ''' Defaults to 0 until a delay is assigned.
    ''' </summary>
    Private m_WatchDogRate As Integer   '// Watchdog check delay

    'Flag to do updates
    Private m_UpdateTrendRefreshNeeded As Boolean

    'Local variable to save the XMin XMax when executing user menu item
    Private m_LastXDateTimeSet As Boolean
    ''' <summary>
    ''' Both start at Date.MinValue. Only the Boolean above tells a saved range apart from that
    ''' default.
    ''' </summary>
    Private m_LastXDateTimeMin As Date
    Private m_LastXDateTimeMax As Date

    'Zoom mode flag
    Private m_zoomMode As Boolean

    'Data CursorMode flag
    Private m_dataCursorMode As Boolean
    Private m_dataCursorMode2 As Boolean

    ' Mode to determine which Data Cursor to activate
    Private m_dataCursorModePrimary As Boolean

    ''' <summary>
    ''' Nothing until first filled, so check for Nothing before indexing.
    ''' </summary>
    Private m_LastLegendText() As String
    Private m_LastLegendText2() As String

    ' Modify control mode variable for use in Edit Mode
    Private m_ModifyMode As Boolean
    Private m_SkipModifyCheck As Boolean

    'Unique identifier for each instance of the control
    Private m_InstanceGUID As String

    ' **************************************************************************
    ' **********  *********************Variables for history handling **********
    ' **************************************************************************
    Private m_HistoryStartDateTime As Date          ' Requested history start date and time
    Private m_HistoryEndDateTime As Date            ' Requested history end date and time
    Private m_StartAndEndSet As Boolean             ' Start and end time set
    ''' <summary>
    ''' Doubles default to 0, so an unset span or rate reads as zero rather than as missing.
    ''' </summary>
    Private m_HistoryTimeFrame As Double            ' Requested history span

    Private m_HistorySampleRate As Double           ' Requested sample rate
    Private m_HistoryCustomQuery As String          ' Referenced custom history query 
    ''' <summary>
    ''' Integer defaults to 0, which is also the first index of an array. A value of 0 alone
    ''' therefore cannot mean "no match found".
    ''' </summary>
    Private m_HistoryMatchingIndex As Integer       ' Index of matching query found in custom querys array
    Private m_CustomHistoryLastValues() As String   ' Last values for historical data

    ' Historical data request for full history to time span delay
    Private m_ReturnFullHistory As Boolean          ' Return full history config value 
    Private m_ReturnFullHistorySelected As Boolean  ' Flag to return full history, will be reset each time history is turned on and off
    ''' <summary>
    ''' Starts at 0, and the dates below start at Date.MinValue, until a full-history request
    ''' fills them.
    ''' </summary>
    Private m_ReturnFullHistorySampleCount As Integer   ' The number of samples returned for full history requests, 
    Private m_ReturnFullHistoryFirstDate As Date    ' The first date found for full history requests
    Private m_ReturnFullHistoryLastDate As Date     ' The last date found for full history requests

    Private m_LastWatchDogDateTime As Date
    ''' <summary>
    ''' This flag only guards against that message-pumping re-entry. Ticks on the UI thread
    ''' cannot run in parallel.
    ''' </summary>
    Private m_InTimerWatchdog_Tick As Boolean

    'Data values for virtual cursors
    Private m_DataValuesForLegendHashtable As Hashtable

    Private m_PrevNotLicensed As Boolean
    Private m_PrevDemoMode As Boolean

    Private m_DataTable As DataTable

    ''' <summary>
    ''' Because these are declared WithEvents, assigning a new object to one of them detaches
    ''' its Handles methods from the old object and attaches them to the new one.
    ''' </summary>
    Friend WithEvents ToolStrip As ToolStrip
    Friend WithEvents ToolStripButtonEdit As ToolStripButton
    Friend WithEvents ToolStripButtonDataGrid As ToolStripButton
    Friend WithEvents ToolStripButtonStartRuntime As ToolStripButton
    Friend WithEvents ToolStripButtonStopRuntime As ToolStripButton
    Friend WithEvents ToolStripButtonDataZoom As ToolStripButton
    Friend WithEvents ToolStripButtonDataCursor As ToolStripButton
    Friend WithEvents ToolStripButtonHistory As ToolStripButton
    Friend WithEvents ToolStripButtonPrint As ToolStripButton
    Friend WithEvents ToolStripButtonView2D As ToolStripButton
    Friend WithEvents ToolStripButtonViewPerspective As ToolStripButton
    Friend WithEvents ToolStripButtonViewOrthogonal As ToolStripButton
    Friend WithEvents ToolStripButtonViewRotate As ToolStripButton
    Friend WithEvents ToolStripButtonViewZoom As ToolStripButton
    Friend WithEvents ToolStripButtonViewMove As ToolStripButton
    Friend WithEvents ToolStripButtonViewLighting As ToolStripButton
    Friend WithEvents ToolStripButtonCloseToolbar As ToolStripButton
    Friend WithEvents ToolStripButtonDataUnzoom As ToolStripButton
    Friend WithEvents ToolStripDataGrid As ToolStrip
    Friend WithEvents ToolStripButtonDataGridRefresh As ToolStripButton
    Friend WithEvents ToolStripButtonDataGridClose As ToolStripButton
    Friend WithEvents ToolStripHistory As ToolStrip
    Friend WithEvents ToolStripButtonHistoryHistory As ToolStripButton
    Friend WithEvents ToolStripButtonHistoryBack As ToolStripButton
    Friend WithEvents ToolStripButtonHistoryForward As ToolStripButton
    Friend WithEvents ToolStripButtonHistoryClose As ToolStripButton
    Friend WithEvents MenuItemModifyCustomHistory As MenuItem
    Friend WithEvents MenuItemModifyMenuCustomHistory As MenuItem
    Friend WithEvents ToolStripButtonDataGridCopy As ToolStripButton

    Private m_SyncOPCSystemsVersion As Integer
    Private m_OneOrMoreNodesIsInFailure As Boolean

    Friend WithEvents MenuItemSaveData As MenuItem
    Friend WithEvents MenuItem5 As MenuItem
    Friend WithEvents MenuItemLoadData As MenuItem

    Friend WithEvents ToolStripButtonSaveData As ToolStripButton
    Friend WithEvents ToolStripButtonLoadData As ToolStripButton

    Friend WithEvents SaveFileDialogForTrendData As SaveFileDialog
    Friend WithEvents OpenFileDialogForTrendData As OpenFileDialog

    ''' <summary>
    ''' Hashtable keys are unique. Add throws on an existing key, while assigning through the
    ''' indexer replaces the old value.
    ''' </summary>
    Private m_NetworkNodesToRefresh As Hashtable

    'Variable to track the path used last time a user executed "SaveTrendData"
    Private m_LastUsedTrendDataPath As String

    'Pens for data being loaded from a file
    Private m_LoadTrendDataPens() As ClassPen

    ' Variables used to store the dates and times selected when loading data from a file
    Private m_LoadTrendDataEndDateTime As Date          ' Requested history end date and time
    Private m_LoadTrendDataStartDateTime As Date          ' Requested history end date and time
    Private m_LoadTrendDataTimeFrame As Double            ' Requested history span

    Private m_InLoadTrendDataSampleRate As Double           ' Requested sample rate
    Private m_InLoadTrendDataReturnFullHistory As Boolean          ' Return full history config value 
    Private m_InLoadTrendDataReturnFullHistorySampleCount As Integer   ' The number of samples returned for full history requests, 
    Private m_InLoadTrendDataReturnFullHistoryFirstDate As Date    ' The first date found for full history requests
    Private m_InLoadTrendDataReturnFullHistoryLastDate As Date     ' The last date found for full history requests

    Friend WithEvents ToolStripButtonDataCursor2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents MenuItemDataCursor2 As System.Windows.Forms.MenuItem
    Friend WithEvents PanelDataView As System.Windows.Forms.Panel

    ' Current number of pens on a chart being used to load trend data, if too many are being used try to adjust
    Private components As System.ComponentModel.IContainer
    Friend WithEvents MenuItemAddTrendPoints As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' System.Windows.Forms.Timer raises Tick on the UI thread. A second Tick can only arrive
    ''' while a handler is still running if that handler pumps messages, for example through a
    ''' modal dialog.
    ''' </summary>
    Friend WithEvents TimerWatchdog As System.Windows.Forms.Timer

#End Region


#Region " References to elements available on the Form "

    ''' <summary>
    ''' Same WithEvents behaviour applies. Replacing the menu object moves its event handlers
    ''' with it.
    ''' </summary>
    Friend WithEvents ContextMenuTrendWindow As ContextMenu
    Friend WithEvents MenuItemToolbar As MenuItem
    Friend WithEvents MenuItemDataGrid As MenuItem
    Friend WithEvents MenuItemFreeze As MenuItem
    Friend WithEvents MenuItemUnFreeze As MenuItem
    Friend WithEvents PanelZoom As System.Windows.Forms.Panel
    Friend WithEvents MenuItemZoom As MenuItem
    Friend WithEvents MenuItemUnZoom As MenuItem
    Friend WithEvents MenuItemDataCursor As MenuItem
    Friend WithEvents ImageListToolBar As ImageList
    Friend WithEvents MenuItemModifyChart As MenuItem
    Friend WithEvents MenuItem2 As MenuItem
    Friend WithEvents MenuItemModifyChartRates As MenuItem
    Friend WithEvents MenuItemModifyXAxis As MenuItem
    Friend WithEvents MenuItemModifyYAxis As MenuItem
    Friend WithEvents MenuItemModifyLimits As MenuItem
    Friend WithEvents MenuItemModifyLegend As MenuItem
    Friend WithEvents MenuItemModifyHeader As MenuItem
    Friend WithEvents MenuItemModifyMargins As MenuItem
    Friend WithEvents MenuItemModifyWalls As MenuItem
    Friend WithEvents MenuItemModifyDataGrid As MenuItem
    Friend WithEvents MenuItemModifyToolbar As MenuItem
    Friend WithEvents MenuItemModifyMissingAppearance As MenuItem
    Friend WithEvents MenuItemModifyView As MenuItem
    Friend WithEvents MenuItemHistory As MenuItem
    Friend WithEvents MenuItem1 As MenuItem
    Friend WithEvents ToolBarButtonHistory As ToolBarButton
    Friend WithEvents ImageListMedium As ImageList
    Friend WithEvents ContextMenuModify As ContextMenu
    Friend WithEvents MenuItemModifyMenuPens As MenuItem
    Friend WithEvents MenuItemModifyMenuUpdateRates As MenuItem
    Friend WithEvents MenuItemModifyMenuXAxis As MenuItem
    Friend WithEvents MenuItemModifyMenuYAxis As MenuItem
    Friend WithEvents MenuItemModifyMenuView As MenuItem
    Friend WithEvents MenuItemModifyMenuLimits As MenuItem
    Friend WithEvents MenuItemModifyMenuLegend As MenuItem
    Friend WithEvents MenuItemModifyMenuHeader As MenuItem
    Friend WithEvents MenuItemModifyMenuMargins As MenuItem
    Friend WithEvents MenuItemModifyMenuWalls As MenuItem
    Friend WithEvents MenuItemModifyMenuMissingAppearance As MenuItem
    Friend WithEvents MenuItemModifyMenuDataGrid As MenuItem
    Friend WithEvents MenuItemModifyMenuToolbar As MenuItem
    Friend WithEvents LabelLicenseMode As Label
    Friend WithEvents ButtonModify As Button
    Friend WithEvents C1FlexGridData As C1FlexGrid
    Friend WithEvents LabelNodeFailure As Label
    Friend WithEvents HelpProviderOPCTrendControl As HelpProvider
    Friend WithEvents HelpProviderOPCSys As HelpProvider
    Friend WithEvents MenuItem3 As MenuItem
    Friend WithEvents MenuItemToolBarHelp As MenuItem
    Friend WithEvents MenuItemPropertiesHelp As MenuItem
#End Region

End Class
