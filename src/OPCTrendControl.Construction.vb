' Builds the trend user control and releases its designer components. Both constructors run the
' same sequence: empty the collections and queue, reset the mode flags, and push the last-update
' timestamps far into the past. Then they run InitializeComponent, create the chart control, call
' CreateNewGUID and set a one-day history window. ModifyMode is assigned last, so its property
' setter sees a fully built control.
Imports Nevron.Chart
Imports Nevron.Chart.WinForm
Imports Nevron.Primitives
Imports System.Threading
Imports System.Runtime.Remoting.Messaging
Imports OPCSystemsInterface
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization

Partial Public Class OPCTrendControl
    Inherits System.Windows.Forms.UserControl
    Implements System.Runtime.Serialization.ISerializable

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Designer components are released only on an explicit Dispose (disposing True). The base
    ''' class is told to clean up in every case.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

    ''' <summary>
    ''' Default construction always ends with ModifyMode False.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Every collection starts empty rather than Nothing, so later code can add or look up
        ' entries without checking for null first.
        colOPCSystems = New System.Collections.SortedList()
        colPendingOPCSystems = New System.Collections.SortedList()
        colWrappers = New System.Collections.SortedList()
        colNetworkNodeInfo = New System.Collections.SortedList()
        colHistoryNetworkNodeInfo = New System.Collections.SortedList()
        trendDataQueue = New System.Collections.Queue()
        m_AutoScaleSet = False
        ' Setting these timestamps 100,000 days back means any elapsed-time check against Now sees
        ' a very large gap on first use.
        m_LastChartUpdateDateTime = Now.AddDays(-100000)
        m_LastRefreshUpdateDateTime = DateTime.Now.AddDays(-100000)
        m_LastChartMaxDateTime = Now.AddDays(-100000)
        m_CustomAxisIDArray = New Integer(-1) {}
        m_ChartParameters = New ClassChartParameters()
        m_InHistoryMode = False
        m_InLoadTrendDataMode = False
        m_AutoRuntime = True
        m_RenderMode3D = False
        m_WatchDogRate = 5
        m_UpdateTrendRefreshNeeded = False
        m_LastXDateTimeSet = False
        m_zoomMode = False
        m_dataCursorMode = False
        m_dataCursorMode2 = False
        m_dataCursorModePrimary = True
        m_LastLegendText = New String(0) {}
        m_LastLegendText2 = New String(0) {}
        m_ModifyMode = False
        m_SkipModifyCheck = False
        m_StartAndEndSet = False
        m_HistoryMatchingIndex = 0
        m_CustomHistoryLastValues = New String(9) {}
        m_ReturnFullHistory = False
        m_ReturnFullHistorySelected = False
        m_ReturnFullHistorySampleCount = 0
        m_LastWatchDogDateTime = Now
        m_InTimerWatchdog_Tick = False
        m_DataValuesForLegendHashtable = New System.Collections.Hashtable()
        m_PrevNotLicensed = False
        m_PrevDemoMode = False
        m_DataTable = New System.Data.DataTable("TrendData")
        m_OneOrMoreNodesIsInFailure = False
        m_NetworkNodesToRefresh = New System.Collections.Hashtable()
        m_LastUsedTrendDataPath = ""
        m_LoadTrendDataPens = New ClassPen(-1) {}
        m_InLoadTrendDataReturnFullHistory = False
        m_InLoadTrendDataReturnFullHistorySampleCount = 0
        m_LoadTrendDataPenIndexesArray = New Object(-1) {}

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The chart control is created after InitializeComponent, so it is not part of the
        ' designer's component set.
        m_ChartControl = New NChartControl("YOUR-CHART-LICENSE-KEY")

        'Add any initialization after the InitializeComponent() call
        CreateNewGUID()

        ' Now.Date is midnight today and the end is the following midnight. For example, a start
        ' of 00:00 today and an end of 00:00 tomorrow give m_HistoryTimeFrame = 86,400 seconds.
        m_HistoryStartDateTime = Now.Date
        m_HistoryEndDateTime = Now.Date.AddDays(1)
        m_HistoryTimeFrame = m_HistoryEndDateTime.Subtract(m_HistoryStartDateTime).TotalSeconds

        ' Assigning through the property, rather than the already False field, makes the setter's
        ' logic run once construction is complete.
        Me.ModifyMode = False
    End Sub


    ''' <summary>
    ''' Same initialization as the default constructor, except the caller chooses whether the
    ''' control starts in modify mode.
    ''' </summary>
    Public Sub New(ByVal StartInModifyMode As Boolean)
        MyBase.New()

        colOPCSystems = New System.Collections.SortedList()
        colPendingOPCSystems = New System.Collections.SortedList()
        colWrappers = New System.Collections.SortedList()
        colNetworkNodeInfo = New System.Collections.SortedList()
        colHistoryNetworkNodeInfo = New System.Collections.SortedList()
        trendDataQueue = New System.Collections.Queue()
        m_AutoScaleSet = False
        m_LastChartUpdateDateTime = Now.AddDays(-100000)
        m_LastRefreshUpdateDateTime = DateTime.Now.AddDays(-100000)
        m_LastChartMaxDateTime = Now.AddDays(-100000)
        m_CustomAxisIDArray = New Integer(-1) {}
        m_ChartParameters = New ClassChartParameters()
        m_InHistoryMode = False
        m_InLoadTrendDataMode = False
        m_AutoRuntime = True
        m_RenderMode3D = False
        m_WatchDogRate = 5
        m_UpdateTrendRefreshNeeded = False
        m_LastXDateTimeSet = False
        m_zoomMode = False
        m_dataCursorMode = False
        m_dataCursorMode2 = False
        m_dataCursorModePrimary = True
        m_LastLegendText = New String(0) {}
        m_LastLegendText2 = New String(0) {}
        m_ModifyMode = False
        m_SkipModifyCheck = False
        m_StartAndEndSet = False
        m_HistoryMatchingIndex = 0
        m_CustomHistoryLastValues = New String(9) {}
        m_ReturnFullHistory = False
        m_ReturnFullHistorySelected = False
        m_ReturnFullHistorySampleCount = 0
        m_LastWatchDogDateTime = Now
        m_InTimerWatchdog_Tick = False
        m_DataValuesForLegendHashtable = New System.Collections.Hashtable()
        m_PrevNotLicensed = False
        m_PrevDemoMode = False
        m_DataTable = New System.Data.DataTable("TrendData")
        m_OneOrMoreNodesIsInFailure = False
        m_NetworkNodesToRefresh = New System.Collections.Hashtable()
        m_LastUsedTrendDataPath = ""
        m_LoadTrendDataPens = New ClassPen(-1) {}
        m_InLoadTrendDataReturnFullHistory = False
        m_InLoadTrendDataReturnFullHistorySampleCount = 0
        m_LoadTrendDataPenIndexesArray = New Object(-1) {}

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        m_ChartControl = New NChartControl("YOUR-CHART-LICENSE-KEY")
        ' m_Chart and m_Legend are bound to the first chart and first legend of the newly created
        ' chart control.
        m_Chart = m_ChartControl.Charts(0)

        m_Legend = m_ChartControl.Legends(0)
        'Add any initialization after the InitializeComponent() call
        CreateNewGUID()

        m_HistoryStartDateTime = Now.Date
        m_HistoryEndDateTime = Now.Date.AddDays(1)
        m_HistoryTimeFrame = m_HistoryEndDateTime.Subtract(m_HistoryStartDateTime).TotalSeconds

        ' Assigning StartInModifyMode through the property runs its setter after all fields, the
        ' chart and the legend exist.
        Me.ModifyMode = StartInModifyMode
    End Sub
End Class
