' Partial class of the trend chart user control that does two jobs: it exposes the
' designer-visible settings, and it manages the runtime connections to the per-node OPCSystems
' services that feed the chart. Most settings are thin wrappers over m_ChartParameters, so the
' control keeps no copy of its own. Starting runtime clears state and calls RefreshAllChartData,
' which asks GetOPCSystemsServiceAsync for each distinct network node named by the pens. That
' method either refreshes an existing connection directly or queues a pending request in
' colPendingOPCSystems. CheckPendingOPCSystems later moves finished requests into colOPCSystems
' and colWrappers and requests chart data, and StopRuntime and RemoveOPCSystemsService tear those
' entries down again; all four collections, with colNetworkNodeInfo, are keyed by the network node
' name.
Imports System.Runtime.Serialization
Imports Nevron.GraphicsCore
Imports Nevron.Chart
Imports Nevron.Chart.WinForm

Partial Public Class OPCTrendControl
    Inherits UserControl
    Implements ISerializable

#Region "Private members"

#End Region

#Region "Property Accessors"

    ''' <summary>
    ''' Only stores the flag; setting it does not start or stop runtime by itself.
    ''' </summary>
    <System.ComponentModel.Description("Start Runtime Automatically when Trend Window is Loaded"), System.ComponentModel.Category("OPC Systems")> _
    Public Property AutoRuntime() As Boolean
        Get
            Return m_AutoRuntime
        End Get
        Set(ByVal Value As Boolean)
            m_AutoRuntime = Value
        End Set
    End Property

    <System.ComponentModel.Description("Client Watchdog rate in seconds"), System.ComponentModel.Category("OPC Systems")> _
    Public Property WatchDogRate() As Integer
        Get
            Return m_WatchDogRate
        End Get
        Set(ByVal Value As Integer)
            ' Clamps the rate to a minimum of 5, so assigning 2 stores 5 while 5 or more is stored
            ' as given.
            If Value < 5 Then Value = 5
            m_WatchDogRate = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter does two things. It syncs chart visibility with the data grid on every
    ''' assignment, but it switches the Nevron render surface only when the value actually changes.
    ''' True selects window rendering and False selects bitmap rendering.
    ''' </summary>
    <System.ComponentModel.Description("Set to True to Render to Window (lower CPU usage, but some video cards not supported).  Set to False for Bitmap Rendering"), System.ComponentModel.Category("OPC Systems")> _
    Public Property RenderMode3D() As Boolean
        Get
            Return m_RenderMode3D
        End Get
        Set(ByVal Value As Boolean)

            ' Runs even when the value is unchanged, so any assignment hides the chart while the
            ' data grid is visible and shows it otherwise.
            Me.m_ChartControl.Visible = Not Me.m_ChartParameters.DataGrid.Visible
            If Value <> m_RenderMode3D Then
                If Value = True Then
                    ' The nested blocks repeat the same assignment, giving up to four attempts; if
                    ' the last one also throws, the exception is swallowed and the flag below is
                    ' still updated.
                    Try
                        Me.m_ChartControl.Settings.RenderSurface = RenderSurface.Window
                    Catch ex As Exception
                        Try
                            Me.m_ChartControl.Settings.RenderSurface = RenderSurface.Window
                        Catch ex3 As Exception
                            Try
                                Me.m_ChartControl.Settings.RenderSurface = RenderSurface.Window
                            Catch ex4 As Exception
                                Try
                                    Me.m_ChartControl.Settings.RenderSurface = RenderSurface.Window
                                Catch ex5 As Exception
                                End Try
                            End Try
                        End Try
                    End Try
                Else
                    ' Bitmap rendering gets up to two attempts, with a final failure ignored the
                    ' same way.
                    Try
                        Me.m_ChartControl.Settings.RenderSurface = RenderSurface.Bitmap
                    Catch ex As Exception
                        Try
                            Me.m_ChartControl.Settings.RenderSurface = RenderSurface.Bitmap
                        Catch ex2 As Exception
                        End Try
                    End Try
                End If
            End If
            ' The stored flag follows the requested value even if every attempt to change the
            ' surface threw.
            m_RenderMode3D = Value
        End Set
    End Property


    ''' <summary>
    ''' Only a real change does anything: turning it on calls StartRuntime with data clearing,
    ''' turning it off calls StopRuntime, and assigning the current value is a no-op.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Property Runtime() As Boolean
        Get
            Return m_InRuntime
        End Get
        Set(ByVal Value As Boolean)
            If Value <> m_InRuntime Then
                If Value Then
                    StartRuntime(True)
                Else
                    StopRuntime()
                End If
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    Public Property ModifyMode() As Boolean
        Get
            Return m_ModifyMode
        End Get
        Set(ByVal Value As Boolean)

            ' The modify button's visibility follows the mode, and it is brought to the front when
            ' shown so other child controls do not cover it.
            Me.ButtonModify.Visible = Value
            If Value Then Me.ButtonModify.BringToFront()
            m_ModifyMode = Value

        End Set
    End Property

    ''' <summary>
    ''' Reports m_ComponentInitialized, which InitValues sets to True; nothing here ever resets it
    ''' to False.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public ReadOnly Property ValuesHaveBeenLoaded() As Boolean
        Get
            Return m_ComponentInitialized
        End Get
    End Property

    ''' <summary>
    ''' Only stores the path; the file is not loaded or saved by this setter.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(ChartFileNameEditor), GetType(System.Drawing.Design.UITypeEditor)), System.ComponentModel.Description("Trend Window Configuration File Path"), System.ComponentModel.Category("OPC Systems")> _
    Public Property ConfigurationFile() As String
        Get
            Return m_DataConfigurationFile
        End Get
        Set(ByVal Value As String)
            m_DataConfigurationFile = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter always returns True and the setter discards its value, so the property cannot be
    ''' switched off.
    ''' </summary>
    <System.ComponentModel.DefaultValue(True), _
     System.ComponentModel.Category("OPC Systems"), _
     System.ComponentModel.Description("SyncConnection property is always enabled.")> _
    Public Property SyncConnection() As Boolean
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    ''' <summary>
    ''' This and the similar expandable properties below read and write the matching member of
    ''' m_ChartParameters directly. Unlike Pens, replacing one does not rebuild the chart here, and
    ''' they throw if m_ChartParameters is Nothing.
    ''' </summary>
    <System.ComponentModel.TypeConverterAttribute(GetType(System.ComponentModel.ExpandableObjectConverter)), _
     System.ComponentModel.Description("Trend Window Rates"), _
     System.ComponentModel.Category("OPC Systems")> _
    Public Property ChartRates() As ClassChartRates
        Get
            Return Me.m_ChartParameters.ChartRates
        End Get
        Set(ByVal Value As ClassChartRates)
            Me.m_ChartParameters.ChartRates = Value
        End Set
    End Property

    ''' <summary>
    ''' Replacing the pens rebuilds the trend pens through ChartSetupTrendPens, and any exception in
    ''' that work is swallowed, leaving the assignment silently incomplete.
    ''' </summary>
    <System.ComponentModel.Editor(GetType(PenEditor), GetType(System.Drawing.Design.UITypeEditor)), System.ComponentModel.Description("Trend Window Pens"), System.ComponentModel.Category("OPC Systems")> _
    Public Property Pens() As ClassPen()
        Get
            Return Me.m_ChartParameters.Pens
        End Get
        Set(ByVal Value As ClassPen())
            ' An assignment made before the chart parameters exist is ignored.
            If m_ChartParameters Is Nothing Then Exit Property
            Try
                ' A Nothing value throws inside GetType and exits through the Catch, so assigning
                ' Nothing leaves the current pens in place; only an exact ClassPen() array type
                ' passes.
                If Value.GetType IsNot GetType(ClassPen()) Then Exit Property
            Catch
                Exit Property
            End Try
            Try
                If Me.DesignMode Then
                    If Value.GetLength(0) > 0 Then
                        ' In design mode the pen editor marks its result by appending a final pen
                        ' whose TagPath is "FromPenEditor"; that marker is dropped, and the
                        ' configuration is saved as well as applied.
                        If Value(Value.GetLength(0) - 1).TagPath = "FromPenEditor" Then
                            Dim copypens As ClassPen()
                            copypens = Value
                            ' ReDim Preserve allocates a new array one element shorter, so five
                            ' pens from the editor become four real pens, and a lone marker pen
                            ' becomes an empty array.
                            ReDim Preserve copypens(copypens.GetLength(0) - 2)
                            Me.m_ChartParameters.Pens = copypens
                            Me.SaveConfiguration()
                            Me.ChartSetupTrendPens(True, True)
                            Exit Property

                        End If
                    End If
                End If
                ' The normal path stores the array and rebuilds the pens without saving the
                ' configuration.
                Me.m_ChartParameters.Pens = Value
                Me.ChartSetupTrendPens(True, True)
            Catch
            End Try
        End Set
    End Property

    <System.ComponentModel.Description("Chart Margins"), System.ComponentModel.Category("OPC Systems"), System.ComponentModel.TypeConverterAttribute(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Property ChartMargins() As ClassChartMargins
        Get
            Return Me.m_ChartParameters.ChartMargins
        End Get
        Set(ByVal Value As ClassChartMargins)
            Me.m_ChartParameters.ChartMargins = Value
        End Set
    End Property

    <System.ComponentModel.Description("Y Axis"), System.ComponentModel.Category("OPC Systems"), System.ComponentModel.TypeConverterAttribute(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Property YAxis() As ClassYAxis
        Get
            Return Me.m_ChartParameters.YAxis
        End Get
        Set(ByVal Value As ClassYAxis)
            Me.m_ChartParameters.YAxis = Value
        End Set
    End Property

    <System.ComponentModel.Description("X Axis"), System.ComponentModel.Category("OPC Systems"), System.ComponentModel.TypeConverterAttribute(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Property XAxis() As ClassXAxis
        Get
            Return Me.m_ChartParameters.XAxis
        End Get
        Set(ByVal Value As ClassXAxis)
            Me.m_ChartParameters.XAxis = Value
        End Set
    End Property

    <System.ComponentModel.Description("Header Text and Font"), System.ComponentModel.Category("OPC Systems"), System.ComponentModel.TypeConverterAttribute(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Property Header() As ClassChartHeader
        Get
            Return Me.m_ChartParameters.Header
        End Get
        Set(ByVal Value As ClassChartHeader)
            Me.m_ChartParameters.Header = Value
        End Set
    End Property

    <System.ComponentModel.Description("MultiLine Mode for Multiple Pens"), _
     System.ComponentModel.Category("OPC Systems")> _
    Public Property MultiLineMode() As MultiLineModeTypes
        Get
            Return Me.m_ChartParameters.MultiLineMode
        End Get
        Set(ByVal Value As MultiLineModeTypes)
            ' Whatever value is assigned, Series is stored, so the mode cannot be changed through
            ' this property.
            Me.m_ChartParameters.MultiLineMode = MultiLineModeTypes.Series
        End Set
    End Property

    <System.ComponentModel.Description("Legend Attributes for Lines, Tag Names, Descriptions, Values, and Units"), _
     System.ComponentModel.Category("OPC Systems"), _
     System.ComponentModel.TypeConverterAttribute(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Property Legend() As ClassChartLegend
        Get
            Return Me.m_ChartParameters.Legend
        End Get
        Set(ByVal Value As ClassChartLegend)
            Me.m_ChartParameters.Legend = Value
        End Set
    End Property

    <System.ComponentModel.Description("Chart Walls"), System.ComponentModel.Category("OPC Systems"), System.ComponentModel.TypeConverterAttribute(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Property Walls() As ClassChartWalls
        Get
            Return Me.m_ChartParameters.Walls
        End Get
        Set(ByVal Value As ClassChartWalls)
            Me.m_ChartParameters.Walls = Value
        End Set
    End Property

    <System.ComponentModel.Description("Chart Limits"), System.ComponentModel.Category("OPC Systems"), System.ComponentModel.TypeConverterAttribute(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Property Limits() As ClassChartLimits
        Get
            Return Me.m_ChartParameters.Limits
        End Get
        Set(ByVal Value As ClassChartLimits)
            Me.m_ChartParameters.Limits = Value
        End Set
    End Property


    <System.ComponentModel.Description("Missing Data Appearance"), System.ComponentModel.Category("OPC Systems"), System.ComponentModel.TypeConverterAttribute(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Property MissingDataAppearance() As ClassMissingDataAppearance
        Get
            Return Me.m_ChartParameters.MissingDataAppearance
        End Get
        Set(ByVal Value As ClassMissingDataAppearance)
            Me.m_ChartParameters.MissingDataAppearance = Value
        End Set
    End Property


    <System.ComponentModel.Description("Chart Toolbar"), System.ComponentModel.Category("OPC Systems"), System.ComponentModel.TypeConverterAttribute(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Property Toolbar() As ClassChartToolbar
        Get
            Return Me.m_ChartParameters.Toolbar
        End Get
        Set(ByVal Value As ClassChartToolbar)
            Me.m_ChartParameters.Toolbar = Value
        End Set
    End Property

    <System.ComponentModel.Description("Data Grid for Viewing Values"), System.ComponentModel.Category("OPC Systems"), System.ComponentModel.TypeConverterAttribute(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Property DataGrid() As ClassChartDataGrid
        Get
            Return Me.m_ChartParameters.DataGrid
        End Get
        Set(ByVal Value As ClassChartDataGrid)
            Me.m_ChartParameters.DataGrid = Value
        End Set
    End Property

    <System.ComponentModel.Description("Views for 3D and Lighting"), System.ComponentModel.Category("OPC Systems"), System.ComponentModel.TypeConverterAttribute(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Property Views() As ClassChartViews
        Get
            Return Me.m_ChartParameters.Views
        End Get
        Set(ByVal Value As ClassChartViews)
            Me.m_ChartParameters.Views = Value
        End Set
    End Property

    <System.ComponentModel.Description("Custom History Select"), System.ComponentModel.Category("OPC Systems"), System.ComponentModel.TypeConverterAttribute(GetType(System.ComponentModel.ExpandableObjectConverter))> _
    Public Property CustomHistorySelect() As ClassCustomHistorySelect
        Get
            Return Me.m_ChartParameters.CustomHistorySelect
        End Get
        Set(ByVal Value As ClassCustomHistorySelect)
            Me.m_ChartParameters.CustomHistorySelect = Value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Marks the control as initialized, which ValuesHaveBeenLoaded then reports.
    ''' </summary>
    Private Sub InitValues()
        Me.m_ComponentInitialized = True
    End Sub

    ''' <summary>
    ''' The public entry always clears existing chart data before starting.
    ''' </summary>
    Public Sub StartRuntime()
        StartRuntime(True)
    End Sub

    ''' <summary>
    ''' Leaves history and load-data modes, updates the toolbar, optionally clears the plotted data,
    ''' and then requests fresh data from every pen's network node. Data cursors are turned off
    ''' last.
    ''' </summary>
    Private Sub StartRuntime(ByVal ClearData As Boolean)

        ' Pushes the last refresh time about 274 years into the past, so it is earlier than any
        ' real refresh time.
        m_LastRefreshUpdateDateTime = Now.AddDays(-100000)
        ' Leaving history mode resets the X axis to end at the current time.
        If Me.m_InHistoryMode Then
            Me.m_InHistoryMode = False
            ChartSetupXAxis(Now, False)
        End If
        ' m_InHistoryMode is always False by this point, so the first term is False and visibility
        ' comes down to HistoryToolbarVisibleAtRuntime.
        Me.ToolStripHistory.Visible = (Me.m_InHistoryMode And Me.m_ChartParameters.Toolbar.HistoryToolbarVisible) Or Me.m_ChartParameters.Toolbar.HistoryToolbarVisibleAtRuntime

        ' Pens are rebuilt after load-data mode so the chart returns to its live series.
        If Me.m_InLoadTrendDataMode Then
            Me.m_InLoadTrendDataMode = False
            Me.ChartSetupTrendPens(True, True)
        End If

        m_InRuntime = True

        Me.ToolStripButtonStartRuntime.Checked = m_InRuntime
        Me.ToolStripButtonStopRuntime.Checked = Not m_InRuntime

        ' Data cursor buttons are hidden while running and shown only after stopping, and then
        ' only if the toolbar settings allow them.
        Me.ToolStripButtonDataCursor.Visible = (Not m_InRuntime) And Me.m_ChartParameters.Toolbar.DataCursorButtonVisible
        Me.ToolStripButtonDataCursor2.Visible = (Not m_InRuntime) And Me.m_ChartParameters.Toolbar.DataCursor2ButtonVisible

        ' The queue of incoming trend data is emptied on every start, even when the plotted data
        ' is kept, so stale queued samples are not drawn.
        If ClearData Then ChartSetupClearData()
        Me.trendDataQueue.Clear()

        ' Node info is set up before RefreshAllChartData, because the refresh paths update entries
        ' in colNetworkNodeInfo when they exist.
        SetNetworkNodeInfoCollection()
        RefreshAllChartData(True)

        ' An active data cursor is switched off and its line removed, and the same is done for the
        ' second cursor below.
        If m_dataCursorMode Then
            m_dataCursorMode = False
            Me.ToolStripButtonDataCursor.Checked = m_dataCursorMode
            DataCursorLineRemove()
        End If
        If m_dataCursorMode2 Then
            m_dataCursorMode2 = False
            Me.ToolStripButtonDataCursor2.Checked = m_dataCursorMode2
            DataCursor2LineRemove()
        End If

    End Sub

    ''' <summary>
    ''' Marks runtime stopped, drops pending connection requests, and disconnects from every node
    ''' currently in colOPCSystems.
    ''' </summary>
    Public Sub StopRuntime()

        ' Sized from the current count, so with no connections the array is empty and both loops
        ' below do nothing.
        Dim strNetworkNodes(colOPCSystems.Count - 1) As String

        m_InRuntime = False

        ' Clearing pending requests stops CheckPendingOPCSystems from reconnecting a node after
        ' the stop.
        colPendingOPCSystems.Clear()

        Me.ToolStripButtonStartRuntime.Checked = m_InRuntime
        Me.ToolStripButtonStopRuntime.Checked = Not m_InRuntime

        Me.ToolStripButtonDataCursor.Visible = (Not m_InRuntime) And Me.m_ChartParameters.Toolbar.DataCursorButtonVisible
        Me.ToolStripButtonDataCursor2.Visible = (Not m_InRuntime) And Me.m_ChartParameters.Toolbar.DataCursor2ButtonVisible

        Dim i As Integer
        ' The keys are copied first because RemoveOPCSystemsService removes entries from
        ' colOPCSystems, which would shift the indexes of a loop running over the collection
        ' itself.
        For i = 0 To colOPCSystems.Count - 1
            strNetworkNodes(i) = CStr(colOPCSystems.GetKey(i))
        Next
        For i = 0 To strNetworkNodes.GetLength(0) - 1
            ' True asks the service to refresh its connections while removing this control's
            ' broadcasts.
            RemoveOPCSystemsService(strNetworkNodes(i), True)
        Next

    End Sub

    ''' <summary>
    ''' Requests data once per distinct network node, not once per pen, so three pens on one node
    ''' produce one request for that node.
    ''' </summary>
    Private Sub RefreshAllChartData(ByVal FullRefresh As Boolean)

        Dim distinctNetworkNodes As New ArrayList
        Dim pen As ClassPen
        Dim networknode As String

        For Each pen In Me.m_ChartParameters.Pens
            networknode = pen.NetworkNode
            ' Pens with an empty network node are skipped here, even though
            ' RemoveOPCSystemsService treats an empty name as localhost.
            If Not distinctNetworkNodes.Contains(networknode) AndAlso networknode <> "" Then
                distinctNetworkNodes.Add(networknode)
            End If
        Next

        For Each networknode In distinctNetworkNodes
            GetOPCSystemsServiceAsync(networknode, FullRefresh)
        Next

    End Sub

    ''' <summary>
    ''' An empty node name is ignored; otherwise it hands off to GetOPCSystemsServiceAsync with the
    ''' given refresh mode.
    ''' </summary>
    Private Sub RefreshAllChartDataFromNetworkNode(ByVal NetworkNode As String, ByVal FullRefresh As Boolean, ByVal ImmediateRefresh As Boolean)
        If NetworkNode = "" Then Exit Sub
        GetOPCSystemsServiceAsync(NetworkNode, FullRefresh)
    End Sub

    ''' <summary>
    ''' Without FullRefresh, an existing connection is refreshed at once. With FullRefresh, or when
    ''' no connection exists, a pending request is queued for CheckPendingOPCSystems, and at most
    ''' one request per node is ever queued.
    ''' </summary>
    Private Sub GetOPCSystemsServiceAsync(ByVal NetworkNode As String, ByVal FullRefresh As Boolean)
        Dim pendingOPCSystems As ClassPendingGetOPCSystemsAsync
        Dim RealNetworkNode As String

        If Not FullRefresh Then
            ' A stored connection is reused only for a partial refresh; a full refresh always
            ' queues a new request, and that request later replaces the stored connection.
            If Me.colOPCSystems.Item(NetworkNode) IsNot Nothing Then

                Try

                    Dim OPCSystems As OPCSystemsInterface.IOPCSystems

                    OPCSystems = Me.colOPCSystems.Item(NetworkNode)

                    ' The server receives the instance GUID prefixed with L for localhost or R for
                    ' any other node; the same string is used when broadcasts are removed.
                    If NetworkNode = "localhost" Then
                        RealNetworkNode = "L" + m_InstanceGUID
                    Else
                        RealNetworkNode = "R" + m_InstanceGUID
                    End If
                    Dim strtags() As String
                    Dim pen As ClassPen
                    ' Builds the array of short tag names for this node's pens, starting empty and
                    ' growing by one per match, so two matching pens end with a length of 2.
                    ReDim strtags(-1)
                    Dim NodeInfo As ClassNetworkNodeInfo
                    For Each pen In Me.m_ChartParameters.Pens
                        If pen.NetworkNode = NetworkNode Then
                            ReDim Preserve strtags(strtags.GetLength(0))
                            strtags(strtags.GetLength(0) - 1) = GetShortNameFromTag(pen.TagPath)
                        End If
                    Next

                    ' Servers reporting version 17 or higher get a synchronous refresh request
                    ' with no callback. Older servers get RefreshChartData with the event helper's
                    ' wrapper, or Nothing if no helper is stored.
                    Dim OPCSystemsVersion As Integer = OPCSystems.GetVersion()
                    If OPCSystemsVersion >= 17 Then
                        ' Both rates are scaled by 1000 before sending, so a SampleRate of 2 is
                        ' passed as 2000.
                        OPCSystems.SyncRefreshChartData(RealNetworkNode, Me.m_ChartParameters.ChartRates.SampleRate * 1000.0, Me.m_ChartParameters.ChartRates.TimeFrame * 1000.0, strtags)
                    Else
                        Dim BroadcastEventHelper As ClassEventHelper = Me.colWrappers.Item(NetworkNode)
                        If BroadcastEventHelper Is Nothing Then
                            OPCSystems.RefreshChartData(RealNetworkNode, Me.m_ChartParameters.ChartRates.SampleRate * 1000.0, Me.m_ChartParameters.ChartRates.TimeFrame * 1000.0, strtags, Nothing)
                        Else
                            OPCSystems.RefreshChartData(RealNetworkNode, Me.m_ChartParameters.ChartRates.SampleRate * 1000.0, Me.m_ChartParameters.ChartRates.TimeFrame * 1000.0, strtags, BroadcastEventHelper.wrapper)
                        End If
                    End If
                    NodeInfo = Me.colNetworkNodeInfo.Item(NetworkNode)
                    If NodeInfo IsNot Nothing Then
                        NodeInfo.OPCSystemsVersion = OPCSystemsVersion
                        ' Records the server version and sets the node's update time 30 seconds
                        ' ahead of now.
                        NodeInfo.LastUpdateDateTime = Now.AddSeconds(30)
                    End If
                Catch ex As Exception
                    ' On any failure the connection and its wrapper are dropped separately, each
                    ' removal guarded by its own Try, so the next refresh for this node finds no
                    ' connection and queues a fresh request.
                    Try
                        Me.colOPCSystems.Remove(NetworkNode)
                    Catch ex2 As Exception
                    End Try
                    Try
                        Me.colWrappers.Remove(NetworkNode)
                    Catch ex3 As Exception
                    End Try
                End Try
            Else
                ' Nothing is queued if a request for this node is already pending, so repeated
                ' refreshes do not stack up.
                If Me.colPendingOPCSystems.Item(NetworkNode) IsNot Nothing Then Exit Sub
                pendingOPCSystems = New ClassPendingGetOPCSystemsAsync(NetworkNode)
                Me.colPendingOPCSystems.Add(NetworkNode, pendingOPCSystems)

            End If
        Else
            If Me.colPendingOPCSystems.Item(NetworkNode) IsNot Nothing Then Exit Sub

            pendingOPCSystems = New ClassPendingGetOPCSystemsAsync(NetworkNode)
            Me.colPendingOPCSystems.Add(NetworkNode, pendingOPCSystems)


        End If
    End Sub

    ''' <summary>
    ''' Each call advances every pending request by one count and retires those that are done or
    ''' have waited more than 30 counts. A finished successful request becomes the node's active
    ''' connection and immediately gets a chart data request.
    ''' </summary>
    Private Sub CheckPendingOPCSystems()
        Dim j As Integer
        Dim pendingOPCSystems As ClassPendingGetOPCSystemsAsync

        Dim NeedToCheckPendingAgain As Boolean = True
        Dim FirstIndexToCheck As Integer = 0

        While NeedToCheckPendingAgain
            NeedToCheckPendingAgain = False

            For j = FirstIndexToCheck To Me.colPendingOPCSystems.Count - 1
                pendingOPCSystems = Me.colPendingOPCSystems.GetByIndex(j)
                If Not pendingOPCSystems Is Nothing Then
                    ' The counter rises once per call for each entry still pending, so the
                    ' 30-count limit is measured in calls to this method.
                    pendingOPCSystems.NumberOfCountsWaiting += 1
                    ' A request is retired once it reports Done or once its counter passes 30,
                    ' whichever comes first.
                    If pendingOPCSystems.Done Or pendingOPCSystems.NumberOfCountsWaiting > 30 Then

                        ' Success alone is not enough; a Nothing service object is treated like a
                        ' failure and handled in the Else branch.
                        If pendingOPCSystems.Success And pendingOPCSystems.GetOPCSystems IsNot Nothing Then
                            Dim OPCSystems As OPCSystemsInterface.IOPCSystems
                            OPCSystems = pendingOPCSystems.GetOPCSystems
                            Dim OPCSystemsVersion As Integer
                            Try
                                ' GetVersion is called before the connection is stored, so a
                                ' service that cannot answer is never added to colOPCSystems.
                                OPCSystemsVersion = OPCSystems.GetVersion()
                                ' An existing entry for the node is overwritten, which is how a
                                ' full refresh replaces an older connection.
                                If Me.colOPCSystems.Item(pendingOPCSystems.NetworkNode) IsNot Nothing Then
                                    Me.colOPCSystems.Item(pendingOPCSystems.NetworkNode) = pendingOPCSystems.GetOPCSystems
                                Else
                                    Me.colOPCSystems.Add(pendingOPCSystems.NetworkNode, pendingOPCSystems.GetOPCSystems)
                                End If
                                Dim BroadcastEventHelper As ClassEventHelper
                                Dim RealNetworkNode As String
                                If pendingOPCSystems.NetworkNode = "localhost" Then
                                    RealNetworkNode = "L" + m_InstanceGUID
                                Else
                                    RealNetworkNode = "R" + m_InstanceGUID
                                End If

                                ' Only servers below version 17 get a ClassEventHelper, built with
                                ' node plus identifier as its broadcast name, the same name
                                ' RemoveOPCSystemsService passes to RemoveTrendBroadcasts. Newer
                                ' servers store no wrapper.
                                If OPCSystemsVersion < 17 Then
                                    BroadcastEventHelper = New ClassEventHelper(OPCSystems, Me, pendingOPCSystems.NetworkNode, pendingOPCSystems.NetworkNode + RealNetworkNode, RealNetworkNode)
                                    If Me.colWrappers.Item(pendingOPCSystems.NetworkNode) IsNot Nothing Then
                                        Me.colWrappers.Item(pendingOPCSystems.NetworkNode) = BroadcastEventHelper
                                    Else
                                        Me.colWrappers.Add(pendingOPCSystems.NetworkNode, BroadcastEventHelper)
                                    End If
                                Else
                                    BroadcastEventHelper = Nothing
                                End If

                                Dim strtags() As String
                                Dim pen As ClassPen
                                ReDim strtags(-1)
                                For Each pen In Me.m_ChartParameters.Pens
                                    If pen.NetworkNode = pendingOPCSystems.NetworkNode Then
                                        ReDim Preserve strtags(strtags.GetLength(0))
                                        strtags(strtags.GetLength(0) - 1) = GetShortNameFromTag(pen.TagPath)
                                    End If
                                Next

                                ' Mirrors the version split in GetOPCSystemsServiceAsync; on the
                                ' older path BroadcastEventHelper is always the helper just
                                ' created, so its wrapper is available.
                                If OPCSystemsVersion >= 17 Then
                                    OPCSystems.SyncRefreshChartData(RealNetworkNode, Me.m_ChartParameters.ChartRates.SampleRate * 1000.0, Me.m_ChartParameters.ChartRates.TimeFrame * 1000.0, strtags)
                                Else
                                    OPCSystems.RefreshChartData(RealNetworkNode, Me.m_ChartParameters.ChartRates.SampleRate * 1000.0, Me.m_ChartParameters.ChartRates.TimeFrame * 1000.0, strtags, BroadcastEventHelper.wrapper)
                                End If

                                ' Records the server version and sets the update time 30 seconds
                                ' ahead of now, the same as on the direct refresh path.
                                Dim NodeInfo As ClassNetworkNodeInfo = Me.colNetworkNodeInfo.Item(pendingOPCSystems.NetworkNode)
                                If NodeInfo IsNot Nothing Then
                                    NodeInfo.OPCSystemsVersion = OPCSystemsVersion
                                    NodeInfo.LastUpdateDateTime = Now.AddSeconds(30)
                                End If
                            Catch ex As Exception
                                ' Any failure after GetVersion removes both the connection and the
                                ' wrapper, so the node starts over on its next refresh.
                                Try
                                    Me.colOPCSystems.Remove(pendingOPCSystems.NetworkNode)
                                Catch ex2 As Exception
                                End Try
                                Try
                                    Me.colWrappers.Remove(pendingOPCSystems.NetworkNode)
                                Catch ex3 As Exception
                                End Try
                            End Try
                        Else
                            ' A failed or timed-out request also discards a connection already
                            ' stored for that node, together with its wrapper.
                            If Me.colOPCSystems.Item(pendingOPCSystems.NetworkNode) IsNot Nothing Then
                                Try
                                    Me.colOPCSystems.Remove(pendingOPCSystems.NetworkNode)
                                Catch ex As Exception
                                End Try
                                Try
                                    Me.colWrappers.Remove(pendingOPCSystems.NetworkNode)
                                Catch ex3 As Exception
                                End Try
                            End If
                        End If
                        ' RemoveAt shifts the later entries down and changes Count, so the For
                        ' loop cannot go on with its old bounds; it exits and the While loop scans
                        ' again from the entry that took this place, so no entry is counted twice,
                        ' until a full pass removes nothing.
                        Me.colPendingOPCSystems.RemoveAt(j)
                        FirstIndexToCheck = j
                        NeedToCheckPendingAgain = True
                        Exit For
                    End If
                Else
                    ' A Nothing entry is removed and the scan restarts from the same index, just
                    ' as for a retired request.
                    Me.colPendingOPCSystems.RemoveAt(j)
                    FirstIndexToCheck = j
                    NeedToCheckPendingAgain = True
                    Exit For
                End If
            Next
        End While
    End Sub

    ''' <summary>
    ''' Disconnects one node in three steps: it drops the wrapper, asks the service to remove this
    ''' control's trend broadcasts, and removes the connection. Each step has its own Try, so a
    ''' failure in one does not prevent the rest.
    ''' </summary>
    Private Sub RemoveOPCSystemsService(ByVal NetworkNode As String, ByVal CallRefreshConnections As Boolean)

        ' An empty node name is treated as localhost, matching the key used for local connections.
        If NetworkNode = "" Then NetworkNode = "localhost"

        Dim OPCSystems As OPCSystemsInterface.IOPCSystems
        OPCSystems = Me.colOPCSystems.Item(NetworkNode)
        ' Does nothing when the node has no stored connection, even if a wrapper or pending
        ' request exists for it.
        If OPCSystems Is Nothing Then Exit Sub
        Try
            Dim BroadcastEventHelper As ClassEventHelper = Me.colWrappers.Item(NetworkNode)
            If BroadcastEventHelper IsNot Nothing Then
                Me.colWrappers.Remove(NetworkNode)
            End If
        Catch ex As Exception
        End Try
        Try
            Dim RealNetworkNode As String
            If NetworkNode = "localhost" Then
                RealNetworkNode = "L" + m_InstanceGUID
            Else
                RealNetworkNode = "R" + m_InstanceGUID
            End If
            ' The broadcast name and identifier are built exactly as in CheckPendingOPCSystems, so
            ' the service can match the broadcasts registered for this instance.
            OPCSystems.RemoveTrendBroadcasts(NetworkNode + RealNetworkNode, RealNetworkNode, CallRefreshConnections)
        Catch ex As Exception

        End Try
        Try
            ' The connection is removed last, after the service call has used it.
            Me.colOPCSystems.Remove(NetworkNode)
        Catch ex As Exception
        End Try
    End Sub


End Class
