' Drains queued trend packets into the chart's line series, its legend and its X axis. UpdateTrend
' takes each ClassTrendData from trendDataQueue and reads a fixed header from its object array:
' trend index, mode, counts, plot window, rates and license. It drops any packet that doesn't fit
' the control's current runtime, history, rate or time-window state. For accepted packets it
' writes the samples into the series at each mapped pen's index and keeps a parallel legend value
' list from m_DataValuesForLegendHashtable in step. Per-node state lives in colNetworkNodeInfo and
' colHistoryNetworkNodeInfo and is handed the packet through AllDataUpdate before samples are
' read. The chart control is redrawn at the end, throttled by the update rate unless a live or
' history value was added.
Imports System.Runtime.Serialization

Imports OPCSystemsInterface
Imports Nevron.Chart
Imports Nevron.GraphicsCore


Partial Public Class OPCTrendControl
    Inherits System.Windows.Forms.UserControl
    Implements ISerializable


#Region " Public Methods & Properties Defined in this part of the Class "

#End Region ' Public Methods & Properties Defined in this part of the Class 

#Region " Private Methods & Procedures Defined in this part of the Class "

    ''' <summary>
    ''' Runs until trendDataQueue is empty, handling one packet per pass. Each packet is an object
    ''' array whose header sits at positions 1 to 10 (1 to 11 in history mode) and whose samples
    ''' start at DataStartIndex. Setting NewDataAvail to True in any check below drops the packet,
    ''' and the next one is dequeued. After the queue is drained the chart may be refreshed. The
    ''' Exit Sub for a history packet of another instance leaves the method at once, so packets
    ''' still queued and the closing refresh wait for the next call.
    ''' </summary>
    Private Sub UpdateTrend()

        ' True means the current packet is dropped; it is reset to False at the start of each
        ' packet and only ever set to True after that.
        Dim NewDataAvail As Boolean
        Dim SampleIndex As Integer
        Dim CurrentDateTime As Date
        Dim CurrentXDateTime As Date
        Dim XAxisMinDateTime As Date
        Dim PlotStart As Date
        Dim PlotEnd As Date
        Dim ViewStartDateTime As Date
        Dim ViewEndDateTime As Date
        Dim value As Double
        Dim rawValue As Object
        Dim NewBadValueAvail As Boolean
        Dim NewGoodValueAvail As Boolean
        Dim NewFullHistoryValueAvail As Boolean
        Dim TrendIndex As Integer
        Dim VariableIndex As Integer
        Dim VariablesPerSample As Integer
        Dim ValuesPerSample As Integer
        Dim DataStartIndex As Integer
        Dim NewSampleRate As Double
        Dim Gain As Double
        Dim Offset As Double
        Dim LicenseMode As Integer
        Dim ChartSeries As NLineSeries
        Dim DataValuesForLegend As ArrayList
        ' Per-packet flag set when any point is appended or replaced; it gates both the legend
        ' text rewrite and saving the node's LastUpdateTrendDateTime.
        Dim VariablesUpdateRefreshNeeded As Boolean
        Dim SampleCounterMax As Integer
        Dim PlotSampleCount As Integer
        Dim Temp As String
        Dim CurNetworkNodeInfo As ClassNetworkNodeInfo
        Dim IncomingDataValueIndex As Integer
        ' Position in the packet's sample buffer; SampleLoopIndex only bounds how many reads are
        ' made, while this value decides which entries are read.
        Dim BufferSampleIndex As Integer
        Dim SampleLoopIndex As Integer
        Dim TempPen As ClassPen
        Dim TrendDataPenIndex As Integer
        ' True when a scan finds a node still in the warned state, which keeps the matching
        ' warning flag set.
        Dim LicenseCheckNeeded As Boolean
        Dim LegendCell As NLegendItemCellData

        Dim UpdateTrendData As Object()
        Dim CurrentTrendData As ClassTrendData
        Dim NewTimeFrame As Double
        Dim CurrentHistoryNetworkNodeInfo As ClassHistoryNetworkNodeInfo

        ' Becomes True only in a pass where no data cursor mode is on and neither constant-line
        ' cursor exists; nothing in the method sets it back to False, so it stays True for later
        ' packets in the same call. It gates every legend text write below.
        Dim FirstDataValueUpdate As Boolean = False
        ' True when the X axis has an enabled paging view, so the page window is carried over as
        ' fractions instead of the view showing the whole time frame.
        Dim UpdateTrendPageRangeNeeded As Boolean = False
        ' Defaults describe the full view, start fraction 0 and end fraction 1, and are used when
        ' paging is off.
        Dim SavedPageStartFraction As Double = 0
        Dim SavedPageEndFraction As Double = 1.0F

        ' Set when a live or history value is added; it bypasses the update-rate throttle on the
        ' final chart refresh.
        Dim NewDataValue As Boolean = False
        ' Marks that the first timestamp of a full-history read has been recorded; it is not reset
        ' between pens or packets in one call, so only the first sample read in the call
        ' overwrites m_ReturnFullHistoryFirstDate.
        Dim FullHistoryFirstVariableRead As Boolean = False

        Dim i As Integer
        Dim Count As Integer

        Dim CurrentHistoryNetworkNodeInfo2 As ClassHistoryNetworkNodeInfo
        Dim CurrentNetworkNodeInfo2 As ClassNetworkNodeInfo
        Dim HistoryMode As Integer

        ' The legend hashtable lock is held while the whole queue is drained, so other code
        ' locking the same SyncRoot waits until every queued packet is plotted. The queue itself
        ' is locked separately, only around each Dequeue.
        SyncLock m_DataValuesForLegendHashtable.SyncRoot

            Try
                ' Fixed at 3. Multiplied by SampleCounterMax, it skips that many leading entries
                ' of the sample block in live and history packets before the values are reached;
                ' averaged packets don't use this offset.
                IncomingDataValueIndex = 3

                ' Loop while trend updates are in the queue
                While trendDataQueue.Count > 0

                    ' An exception while handling one packet is swallowed by the matching Catch,
                    ' so a malformed packet is dropped and the loop moves on to the next queued
                    ' one.
                    Try

                        ' Setup startup conditions
                        If Not m_dataCursorMode And Not m_dataCursorMode2 Then
                            ' With either data cursor mode on or a constant-line cursor present,
                            ' this pass does not set FirstDataValueUpdate, and legend cells are
                            ' not rewritten because of it.
                            If m_constantLineDataCursor Is Nothing And m_constantLineDataCursor2 Is Nothing Then
                                FirstDataValueUpdate = True
                            End If
                        End If

                        NewDataAvail = False
                        VariablesUpdateRefreshNeeded = False

                        ' Lock the buffer queue while we de-queue a buffer
                        SyncLock trendDataQueue.SyncRoot
                            ' Dequeued under the queue's own lock so another thread locking the
                            ' same SyncRoot can't change the queue during the removal; the While
                            ' test above reads Count outside this lock.
                            CurrentTrendData = CType(trendDataQueue.Dequeue(), ClassTrendData)
                        End SyncLock

                        ' Extract the data
                        UpdateTrendData = CurrentTrendData.TrendData
                        ' The network node name keys both node-info collections and prefixes the
                        ' license label text.
                        Temp = CurrentTrendData.NetworkNode
                        ' Element 1 is later compared with the node's LastMatchingIndex; element 2
                        ' selects the mode: 0 live ring buffer, 1 averaged, 2 always dropped, 3
                        ' history.
                        TrendIndex = UpdateTrendData(1)
                        HistoryMode = UpdateTrendData(2)

                        ' In history mode the data must belong to this instance
                        If HistoryMode = 3 Then

                            ' History packets carry an extra header element, with the instance tag
                            ' in element 10 and the license mode in element 11, so their samples
                            ' start one position later than in other modes.
                            DataStartIndex = 12

                            ' A history packet is accepted only if element 10 equals the letter L
                            ' or R followed by this control's m_InstanceGUID; any other value ends
                            ' the whole method.
                            If UpdateTrendData(10) <> "L" & m_InstanceGUID And UpdateTrendData(10) <> "R" & m_InstanceGUID Then
                                Exit Sub
                            End If
                        Else
                            DataStartIndex = 11
                        End If

                        ' check to see if the data fits the current runtime and history mode

                        If Not m_InRuntime Then
                            ' Taken together, these checks accept modes 0 and 1 only while
                            ' m_InRuntime is True and m_InHistoryMode is False, and mode 3 only
                            ' while m_InRuntime is False and m_InHistoryMode is True. Mode 2 is
                            ' never accepted, and nothing is accepted while m_InLoadTrendDataMode
                            ' is set.
                            If HistoryMode <> 3 Then
                                NewDataAvail = True
                            End If
                        End If

                        ' History packets arriving while the control is in runtime are dropped.
                        If m_InRuntime And HistoryMode = 3 Then
                            NewDataAvail = True
                        End If

                        If HistoryMode = 2 Then
                            NewDataAvail = True
                        End If

                        ' History packets are dropped unless the control is showing history, and
                        ' non-history packets are dropped while it is.
                        If HistoryMode = 3 And Not m_InHistoryMode Then
                            NewDataAvail = True
                        End If

                        If Not (HistoryMode = 3) And m_InHistoryMode Then
                            NewDataAvail = True
                        End If

                        ' Load Trend Data Mode

                        If m_InLoadTrendDataMode Then
                            ' While trend data is being loaded, every incoming packet is dropped.
                            NewDataAvail = True
                        End If

                        If Not NewDataAvail Then

                            ' Extract the common data
                            ValuesPerSample = UpdateTrendData(3)
                            ' Header layout: element 3 is the sample count per variable, 4 the
                            ' stride used in the offset arithmetic below, 5 the start position in
                            ' the sample buffer, 6 and 7 the plotted time window, 8 the sample
                            ' rate and 9 the time frame, both in seconds.
                            SampleCounterMax = UpdateTrendData(4)
                            SampleIndex = UpdateTrendData(5)
                            PlotStart = UpdateTrendData(6)
                            PlotEnd = UpdateTrendData(7)
                            NewSampleRate = UpdateTrendData(8)
                            NewTimeFrame = UpdateTrendData(9)

                            ' skip the data if the sample rate or the time frame have been changed

                            If HistoryMode = 0 Or HistoryMode = 1 Then

                                ' Live and averaged timestamps below are stepped by the chart's
                                ' own SampleRate, so a packet built at another sample rate or time
                                ' frame is dropped. For these modes element 10 holds the license
                                ' mode, read only when the packet survives both checks.
                                If NewSampleRate <> m_ChartParameters.ChartRates.SampleRate Then
                                    NewDataAvail = True
                                End If

                                If NewTimeFrame <> m_ChartParameters.ChartRates.TimeFrame Then
                                    NewDataAvail = True
                                End If

                                If Not NewDataAvail Then
                                    LicenseMode = CType(UpdateTrendData(10), Integer)
                                End If
                            End If

                            If HistoryMode = 3 Then

                                ' With custom history enabled, a positive time frame in the packet
                                ' redefines the history window: time frame, start and end are
                                ' taken from the packet and the X axis is set up to end at
                                ' PlotEnd. A zero or negative time frame drops the packet unless
                                ' full history was requested.
                                If m_ChartParameters.CustomHistorySelect.CustomHistoryEnable Then
                                    If NewTimeFrame > 0 Then
                                        m_HistoryTimeFrame = NewTimeFrame
                                        m_HistoryStartDateTime = PlotStart
                                        m_HistoryEndDateTime = PlotEnd
                                        ChartSetupXAxis(m_HistoryEndDateTime, True)
                                    Else
                                        If m_ReturnFullHistorySelected = False Then
                                            NewDataAvail = True
                                        End If
                                    End If
                                Else
                                    ' Without custom history, a packet whose time frame differs
                                    ' from the current history time frame is dropped, again unless
                                    ' full history was requested.
                                    If NewTimeFrame <> m_HistoryTimeFrame Then
                                        If m_ReturnFullHistorySelected = False Then
                                            NewDataAvail = True
                                        End If
                                    End If
                                End If

                                ' Get LicenseMode from the appropriate element in the array UpdateTrendData()

                                If Not NewDataAvail Then LicenseMode = CType(UpdateTrendData(11), Integer)

                            End If

                        End If

                        If Not NewDataAvail Then
                            ' A packet with no samples per variable has nothing to plot and is
                            ' dropped.
                            If ValuesPerSample < 1 Then
                                NewDataAvail = True
                            End If
                        End If

                        ' Get the Network Node Info
                        ' If in HistoryMode then use the HistoryMode Object

                        If Not NewDataAvail Then
                            If HistoryMode = 3 Then
                                ' History node info is created the first time a node is seen and
                                ' is added to colHistoryNetworkNodeInfo, so history packets are
                                ' not dropped here for an unknown node.
                                CurrentHistoryNetworkNodeInfo = CType(colHistoryNetworkNodeInfo.Item(Temp), ClassHistoryNetworkNodeInfo)

                                If CurrentHistoryNetworkNodeInfo Is Nothing Then
                                    CurrentHistoryNetworkNodeInfo = New ClassHistoryNetworkNodeInfo(Temp)
                                    colHistoryNetworkNodeInfo.Add(Temp, CurrentHistoryNetworkNodeInfo)
                                End If

                                CurNetworkNodeInfo = Nothing
                            Else
                                ' Live and averaged packets need a node already present in
                                ' colNetworkNodeInfo; a lookup that yields Nothing drops the
                                ' packet.
                                CurNetworkNodeInfo = CType(colNetworkNodeInfo.Item(Temp), ClassNetworkNodeInfo)

                                If CurNetworkNodeInfo Is Nothing Then
                                    NewDataAvail = True
                                End If

                                CurrentHistoryNetworkNodeInfo = Nothing
                            End If
                        Else
                            CurNetworkNodeInfo = Nothing
                            CurrentHistoryNetworkNodeInfo = Nothing
                        End If

                        If Not NewDataAvail Then

                            If HistoryMode = 0 Then
                                ' Live packets first hand the whole array and the pen list to the
                                ' node info; history packets do the same through the history node
                                ' info.
                                CurNetworkNodeInfo.AllDataUpdate(UpdateTrendData, m_ChartParameters.Pens)
                            End If

                            If HistoryMode = 3 Then

                                CurrentHistoryNetworkNodeInfo.AllDataUpdate(UpdateTrendData, m_ChartParameters.Pens)
                            Else

                                ' For non-history packets, a trend index that differs from the
                                ' node's LastMatchingIndex drops the packet, and in runtime the
                                ' chart data is first reloaded from the node. Live packets reach
                                ' this check after AllDataUpdate has already run.
                                If TrendIndex <> CurNetworkNodeInfo.LastMatchingIndex Then
                                    ' Refresh all chart data from the network node

                                    If m_InRuntime Then
                                        RefreshAllChartDataFromNetworkNode(Temp, False, True)
                                    End If

                                    NewDataAvail = True
                                End If

                            End If

                        End If

                        ' refresh all chart data if the PlotStart is away from the last update by more than one sample
                        If Not NewDataAvail Then
                            If HistoryMode = 1 Then
                                ' Averaged packets must start within one sample period plus one
                                ' second of the last plotted time; otherwise the series is rebuilt
                                ' from the node and the packet is dropped. With SampleRate 2 and a
                                ' last time of 10:00:00, a PlotStart of 10:00:04 is past 10:00:03
                                ' and triggers a reload, while 10:00:02 is accepted.
                                If PlotStart > CurNetworkNodeInfo.LastUpdateTrendDateTime.AddSeconds(m_ChartParameters.ChartRates.SampleRate + 1) Then
                                    RefreshAllChartDataFromNetworkNode(Temp, False, True)
                                    NewDataAvail = True
                                End If
                                ' Same limit on the earlier side: with SampleRate 2 and a last
                                ' time of 10:00:00, a PlotStart before 09:59:57 triggers a reload.
                                If PlotStart < CurNetworkNodeInfo.LastUpdateTrendDateTime.AddSeconds(-m_ChartParameters.ChartRates.SampleRate - 1) Then
                                    RefreshAllChartDataFromNetworkNode(Temp, False, True)
                                    NewDataAvail = True
                                End If
                            End If

                            If HistoryMode = 3 Then
                                If Not m_ReturnFullHistorySelected Then
                                    ' Unless full history was requested, a history packet must
                                    ' cover exactly the requested window. The times are compared
                                    ' field by field down to whole seconds, so fractions of a
                                    ' second are ignored; a start mismatch drops the packet.
                                    If Not PlotStart.Year = m_HistoryStartDateTime.Year Or Not PlotStart.Month = m_HistoryStartDateTime.Month Or Not PlotStart.Day = m_HistoryStartDateTime.Day Or Not PlotStart.Hour = m_HistoryStartDateTime.Hour Or Not PlotStart.Minute = m_HistoryStartDateTime.Minute Or Not PlotStart.Second = m_HistoryStartDateTime.Second Then
                                        NewDataAvail = True
                                    End If
                                    ' The end time is matched the same way.
                                    If Not PlotEnd.Year = m_HistoryEndDateTime.Year Or Not PlotEnd.Month = m_HistoryEndDateTime.Month Or Not PlotEnd.Day = m_HistoryEndDateTime.Day Or Not PlotEnd.Hour = m_HistoryEndDateTime.Hour Or Not PlotEnd.Minute = m_HistoryEndDateTime.Minute Or Not PlotEnd.Second = m_HistoryEndDateTime.Second Then
                                        NewDataAvail = True
                                    End If
                                End If
                            End If
                        End If

                        ' Assign the incoming license mode to the Network Node Info

                        If Not NewDataAvail Then
                            If HistoryMode = 3 Then
                                ' The license mode is stored on the node before the label logic,
                                ' because the scans below read every node's LicenseMode to decide
                                ' whether a warning can be cleared.
                                CurrentHistoryNetworkNodeInfo.LicenseMode = LicenseMode
                            Else
                                CurNetworkNodeInfo.LicenseMode = LicenseMode
                            End If

                            ' Modes 0 and 3 drop the packet and show the red label, 1 and 4 may
                            ' clear earlier warnings, and 2 shows the demo label but still plots
                            ' the data. Any other value changes nothing here.
                            Select Case LicenseMode
                                Case 0, 3 ' not licensed
                                    LabelLicenseMode.Text = Temp & " Not Licensed"
                                    LabelLicenseMode.Visible = True
                                    LabelLicenseMode.BackColor = Color.Red
                                    LabelLicenseMode.ForeColor = Color.White
                                    m_PrevNotLicensed = True
                                    m_PrevDemoMode = False
                                    NewDataAvail = True
                                Case 1, 4 ' licensed, check if any node is still not licensed or in demo mode
                                    ' The not-licensed flag is cleared only when no node in the
                                    ' current mode's collection still has LicenseMode 0; the scan
                                    ' stops at the first such node. Nodes stored with 3 are not
                                    ' counted by this scan.
                                    If m_PrevNotLicensed Then
                                        LicenseCheckNeeded = False

                                        If HistoryMode = 3 Then
                                            Count = colHistoryNetworkNodeInfo.Count

                                            For i = 0 To (Count - 1)
                                                CurrentHistoryNetworkNodeInfo2 = CType(colHistoryNetworkNodeInfo.GetByIndex(i), ClassHistoryNetworkNodeInfo)

                                                If CurrentHistoryNetworkNodeInfo2 IsNot Nothing Then
                                                    If CurrentHistoryNetworkNodeInfo2.LicenseMode = 0 Then
                                                        LicenseCheckNeeded = True
                                                        Exit For
                                                    End If
                                                End If
                                            Next i
                                        Else
                                            Count = colNetworkNodeInfo.Count

                                            For i = 0 To (Count - 1)
                                                CurrentNetworkNodeInfo2 = CType(colNetworkNodeInfo.GetByIndex(i), ClassNetworkNodeInfo)

                                                If CurrentNetworkNodeInfo2 IsNot Nothing Then
                                                    If CurrentNetworkNodeInfo2.LicenseMode = 0 Then
                                                        LicenseCheckNeeded = True
                                                        Exit For
                                                    End If
                                                End If
                                            Next i
                                        End If

                                        If Not LicenseCheckNeeded Then m_PrevNotLicensed = False
                                    End If

                                    ' The demo flag is cleared the same way, by looking for any
                                    ' node still at LicenseMode 2.
                                    If m_PrevDemoMode Then
                                        LicenseCheckNeeded = False

                                        If HistoryMode = 3 Then
                                            Count = colHistoryNetworkNodeInfo.Count

                                            For i = 0 To (Count - 1)
                                                CurrentHistoryNetworkNodeInfo2 = CType(colHistoryNetworkNodeInfo.GetByIndex(i), ClassHistoryNetworkNodeInfo)

                                                If CurrentHistoryNetworkNodeInfo2 IsNot Nothing Then
                                                    If CurrentHistoryNetworkNodeInfo2.LicenseMode = 2 Then
                                                        LicenseCheckNeeded = True
                                                        Exit For
                                                    End If
                                                End If
                                            Next i
                                        Else
                                            Count = colNetworkNodeInfo.Count

                                            For i = 0 To (Count - 1)
                                                CurrentNetworkNodeInfo2 = CType(colNetworkNodeInfo.GetByIndex(i), ClassNetworkNodeInfo)

                                                If CurrentNetworkNodeInfo2 IsNot Nothing Then
                                                    If CurrentNetworkNodeInfo2.LicenseMode = 2 Then
                                                        LicenseCheckNeeded = True
                                                        Exit For
                                                    End If
                                                End If
                                            Next i
                                        End If

                                        If Not LicenseCheckNeeded Then m_PrevDemoMode = False
                                    End If

                                    ' The label is hidden only when neither warning remains, so
                                    ' one licensed node does not hide a warning another node still
                                    ' needs.
                                    If Not m_PrevNotLicensed And Not m_PrevDemoMode Then
                                        LabelLicenseMode.Visible = False
                                    End If

                                Case 2 ' demo mode
                                    ' A not-licensed warning outranks demo mode: the demo label is
                                    ' shown only after the not-licensed flag has been cleared by
                                    ' finding no node still at LicenseMode 0.
                                    If m_PrevNotLicensed Then
                                        LicenseCheckNeeded = False

                                        If HistoryMode = 3 Then
                                            Count = colHistoryNetworkNodeInfo.Count

                                            For i = 0 To (Count - 1)
                                                CurrentHistoryNetworkNodeInfo2 = CType(colHistoryNetworkNodeInfo.GetByIndex(i), ClassHistoryNetworkNodeInfo)

                                                If CurrentHistoryNetworkNodeInfo2 IsNot Nothing Then
                                                    If CurrentHistoryNetworkNodeInfo2.LicenseMode = 0 Then
                                                        LicenseCheckNeeded = True
                                                        Exit For
                                                    End If
                                                End If
                                            Next i
                                        Else
                                            Count = colNetworkNodeInfo.Count

                                            For i = 0 To (Count - 1)
                                                CurrentNetworkNodeInfo2 = CType(colNetworkNodeInfo.GetByIndex(i), ClassNetworkNodeInfo)

                                                If CurrentNetworkNodeInfo2 IsNot Nothing Then
                                                    If CurrentNetworkNodeInfo2.LicenseMode = 0 Then
                                                        LicenseCheckNeeded = True
                                                        Exit For
                                                    End If
                                                End If
                                            Next i
                                        End If

                                        If Not LicenseCheckNeeded Then m_PrevNotLicensed = False
                                    End If

                                    If m_PrevNotLicensed = False Then
                                        LabelLicenseMode.Text = Temp & " Demo Mode"
                                        LabelLicenseMode.Visible = True
                                        LabelLicenseMode.BackColor = Color.White
                                        LabelLicenseMode.ForeColor = Color.Black
                                        m_PrevDemoMode = True
                                    End If
                                Case Else

                            End Select

                        End If

                        If Not NewDataAvail Then
                            If HistoryMode = 0 Or HistoryMode = 1 Then

                                If HistoryMode = 0 Then
                                    ' If a live packet starts more than one time frame before the
                                    ' last chart end, the end is reset to PlotEnd, which lets the
                                    ' axis move backward when the source time jumps back. With
                                    ' TimeFrame 60 and a last end of 10:05:00, a PlotStart of
                                    ' 10:03:30 is before 10:04:00, so the end becomes PlotEnd.
                                    If PlotStart < m_LastChartMaxDateTime.AddSeconds(-m_ChartParameters.ChartRates.TimeFrame) Then
                                        m_LastChartMaxDateTime = PlotEnd
                                    End If
                                End If

                                ' Otherwise the chart end only moves forward.
                                If PlotEnd > m_LastChartMaxDateTime Then
                                    m_LastChartMaxDateTime = PlotEnd

                                End If

                                ' The left edge is one time frame before the chart end: for
                                ' TimeFrame 60 and an end of 10:01:00 it is 10:00:00. Older points
                                ' are trimmed against it after the sample loop.
                                XAxisMinDateTime = m_LastChartMaxDateTime.AddTicks(-(m_ChartParameters.ChartRates.TimeFrame * TimeSpan.TicksPerSecond))
                            End If

                            If HistoryMode = 3 Then
                                ' History packets reset the full-history count and date range to
                                ' the requested window. The sample loop overwrites the dates when
                                ' full history is read, and the count is set again after all pens
                                ' are written.
                                m_ReturnFullHistorySampleCount = 0

                                m_ReturnFullHistoryFirstDate = m_HistoryStartDateTime
                                m_ReturnFullHistoryLastDate = m_HistoryEndDateTime
                                XAxisMinDateTime = m_HistoryStartDateTime

                                If Not m_ReturnFullHistorySelected Then
                                    ' Keeps the smallest non-zero history sample rate seen, where
                                    ' 0 means not yet set. The newer-sample test in the sample loop
                                    ' below uses it.
                                    If m_HistorySampleRate > NewSampleRate Or m_HistorySampleRate = 0 Then
                                        m_HistorySampleRate = NewSampleRate
                                    End If
                                End If

                            End If

                            ' The left edge is stored in m_LastXDateTimeMin, which the view range
                            ' below is built from.
                            m_LastXDateTimeSet = True
                            m_LastXDateTimeMin = XAxisMinDateTime
                            ' Paging is honoured only when the axis has a PagingView object and
                            ' that view is enabled.
                            If Not m_Chart.Axis(StandardAxis.PrimaryX).PagingView Is Nothing Then
                                If m_Chart.Axis(StandardAxis.PrimaryX).PagingView.Enabled Then
                                    UpdateTrendPageRangeNeeded = True
                                End If
                            End If

                            If UpdateTrendPageRangeNeeded Then
                                ' Saves the paged window as fractions of the whole view so the
                                ' zoom survives the axis moving. For example, with view 0 to 100
                                ' and page 20 to 60, SavedPageStartFraction is 0.2 and
                                ' SavedPageEndFraction is 1 - 40/100 = 0.6.
                                SavedPageStartFraction = m_Chart.Axis(StandardAxis.PrimaryX).PageRange.Begin - m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin
                                SavedPageStartFraction /= (m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.End - m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin)
                                SavedPageEndFraction = 1.0F - (m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.End - m_Chart.Axis(StandardAxis.PrimaryX).PageRange.End) / (m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.End - m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin)
                            End If
                            If HistoryMode = 0 Or HistoryMode = 1 Then

                                If UpdateTrendPageRangeNeeded Then
                                    ' The saved fractions are applied to the new time frame,
                                    ' starting at the new left edge. With TimeFrame 60, a left
                                    ' edge of 10:00:00 and fractions 0.2 and 0.6, the view runs
                                    ' from 10:00:12 to 10:00:36.
                                    ViewStartDateTime = m_LastXDateTimeMin.AddTicks((m_ChartParameters.ChartRates.TimeFrame * TimeSpan.TicksPerSecond) * SavedPageStartFraction)
                                    ViewEndDateTime = m_LastXDateTimeMin.AddTicks((m_ChartParameters.ChartRates.TimeFrame * TimeSpan.TicksPerSecond) * SavedPageEndFraction)
                                Else
                                    ' Without paging, the view spans exactly one time frame from
                                    ' the left edge.
                                    ViewStartDateTime = m_LastXDateTimeMin
                                    ViewEndDateTime = m_LastXDateTimeMin.AddTicks((m_ChartParameters.ChartRates.TimeFrame * TimeSpan.TicksPerSecond))
                                End If
                            End If

                            If HistoryMode = 3 Then
                                If UpdateTrendPageRangeNeeded Then
                                    ' History mode does the same with m_HistoryTimeFrame, starting
                                    ' from the history start time.
                                    ViewStartDateTime = m_LastXDateTimeMin.AddTicks((m_HistoryTimeFrame * TimeSpan.TicksPerSecond) * SavedPageStartFraction)
                                    ViewEndDateTime = m_LastXDateTimeMin.AddTicks((m_HistoryTimeFrame * TimeSpan.TicksPerSecond) * SavedPageEndFraction)
                                Else
                                    ViewStartDateTime = m_LastXDateTimeMin
                                    ViewEndDateTime = m_LastXDateTimeMin.AddTicks((m_HistoryTimeFrame * TimeSpan.TicksPerSecond))
                                End If
                            End If

                            ' Stored before the 1 millisecond extension below, so it holds the
                            ' unextended right edge.
                            m_LastXDateTimeMax = ViewEndDateTime

                            If FirstDataValueUpdate Then
                                ' Legend item 0 is the time cell and shows the view's right edge
                                ' in the X axis date format. Pen cells follow from item 1, which
                                ' is why pen cells are indexed by the 1-based TrendDataPenIndex.
                                LegendCell = CType(m_Legend.Data.Items(0), NLegendItemCellData)

                                If Not LegendCell Is Nothing Then
                                    Temp = ViewEndDateTime.ToString(m_ChartParameters.XAxis.DateTimeFormat)
                                    LegendCell.Text = Temp
                                End If

                                ' In history mode every pen cell is first set to a question mark,
                                ' so a pen that gets no value from this packet shows ? rather than
                                ' an older value.
                                If HistoryMode = 3 Then
                                    If Not m_Legend Is Nothing Then
                                        i = 0

                                        For Each LegendCell In m_Legend.Data.Items

                                            If i > 0 Then
                                                If Not LegendCell Is Nothing Then
                                                    Temp = "?"
                                                    LegendCell.Text = Temp
                                                End If
                                            End If

                                            i += 1
                                        Next

                                    End If
                                End If

                            End If

                            ' now fix the end so it reaches to the right end of the plot; add 1 millisecond
                            ViewEndDateTime = ViewEndDateTime.AddMilliseconds(1)

                            ' dont set the axis view if the start is not before the end
                            If ViewStartDateTime < ViewEndDateTime Then
                                ' Nevron axis ranges here are in OLE Automation dates, the same
                                ' unit used for the series XValues.
                                m_Chart.Axis(StandardAxis.PrimaryX).View = New NRangeAxisView(New NRange1DD(ViewStartDateTime.ToOADate(), ViewEndDateTime.ToOADate()))
                            End If

                            If HistoryMode = 0 Or HistoryMode = 1 Then

                                ' Figure out how many data points to plot
                                PlotSampleCount = CType(m_ChartParameters.ChartRates.TimeFrame / m_ChartParameters.ChartRates.SampleRate, Integer)
                                ' Live and averaged series keep one time frame's worth of samples:
                                ' TimeFrame 60 with SampleRate 2 gives 30, converted to Integer
                                ' with rounding for uneven ratios. Variables per sample is the
                                ' number of pens mapped for the node.
                                VariablesPerSample = CurNetworkNodeInfo.PenIndexes.GetLength(0)
                            End If

                            If HistoryMode = 3 Then
                                ' History series keep as many samples as the packet carries per
                                ' variable, and the variable list comes from the history node's
                                ' pen mapping.
                                PlotSampleCount = ValuesPerSample
                                VariablesPerSample = CurrentHistoryNetworkNodeInfo.UpdateTrendPenIndexes.GetLength(0)

                            End If

                            ' Loop through the variables for each network node and add the new trend data to the chart series

                            For VariableIndex = 0 To (VariablesPerSample - 1)

                                If HistoryMode = 3 Then
                                    TrendDataPenIndex = CurrentHistoryNetworkNodeInfo.UpdateTrendPenIndexes(VariableIndex)
                                Else
                                    TrendDataPenIndex = CurNetworkNodeInfo.PenIndexes(VariableIndex)
                                End If

                                ' Pen indexes are 1-based, with 0 meaning the variable is not
                                ' shown. A pen is written only if the legend hashtable holds a
                                ' value list for it, keyed by the 0-based index, which also
                                ' indexes the pen list and the series.
                                If TrendDataPenIndex > 0 AndAlso m_DataValuesForLegendHashtable.Contains(TrendDataPenIndex - 1) Then
                                    TempPen = m_ChartParameters.Pens(TrendDataPenIndex - 1)

                                    ' Gain and offset are read only when the pen object exists;
                                    ' otherwise they keep the values they already held.
                                    If Not TempPen Is Nothing Then
                                        Gain = TempPen.Gain ' Gain of the PEN
                                        Offset = TempPen.Offset ' Offset of the PEN
                                    End If

                                    ChartSeries = CType(m_Chart.Series(TrendDataPenIndex - 1), NLineSeries)
                                    DataValuesForLegend = CType(m_DataValuesForLegendHashtable(TrendDataPenIndex - 1), ArrayList)

                                    If Not ChartSeries Is Nothing Then

                                        If HistoryMode = 0 Or HistoryMode = 1 Then
                                            ' The first sample time is counted back from PlotEnd
                                            ' so the last sample lands on PlotEnd: with PlotEnd
                                            ' 10:01:00, SampleRate 2 and 31 values, the first time
                                            ' is 10:00:00.
                                            CurrentDateTime = PlotEnd.AddTicks(-((m_ChartParameters.ChartRates.SampleRate * TimeSpan.TicksPerSecond) * (ValuesPerSample - 1)))
                                        End If

                                        If HistoryMode = 3 Then
                                            ' History samples start one history time frame before
                                            ' PlotEnd; in full-history mode each sample carries
                                            ' its own time instead, read inside the loop.
                                            If Not m_ReturnFullHistorySelected Then CurrentDateTime = PlotEnd.AddTicks(-(m_HistoryTimeFrame * TimeSpan.TicksPerSecond))
                                        End If

                                        ' in live mode (HistoryMode = 0) start the buffer index after the newest sample
                                        If HistoryMode = 0 Then
                                            ' The live buffer has ValuesPerSample + 1 slots,
                                            ' numbered 0 to ValuesPerSample. Reading starts two
                                            ' past SampleIndex and wraps, so the loop ends on
                                            ' SampleIndex and slot SampleIndex + 1 is never read.
                                            ' With 30 values and SampleIndex 10, reads run 12 to
                                            ' 30 and then 0 to 10; with SampleIndex 29, the start
                                            ' of 31 wraps to 0.
                                            BufferSampleIndex = SampleIndex + 2

                                            If BufferSampleIndex > ValuesPerSample Then BufferSampleIndex -= (ValuesPerSample + 1)
                                        Else
                                            ' Averaged and history packets are read in order from
                                            ' SampleIndex up to ValuesPerSample - 1, where the
                                            ' loop exits.
                                            BufferSampleIndex = SampleIndex
                                        End If

                                        ' in live mode (HistoryMode = 0) remove all the previous data
                                        If HistoryMode = 0 Then
                                            ' Live packets are rebuilt from the ring buffer each
                                            ' time, so the series and the legend list are emptied
                                            ' first; Values and XValues are removed together so
                                            ' they stay the same length.
                                            Do While ChartSeries.XValues.Count >= 1
                                                ChartSeries.Values.RemoveAt(0)
                                                ChartSeries.XValues.RemoveAt(0)
                                            Loop

                                            DataValuesForLegend.Clear()
                                        End If

                                        ' One pass per sample. A sample either appends a point,
                                        ' when it is newer than the series' last X value, or
                                        ' replaces the value at an equal X value; then the time
                                        ' and the buffer position advance.
                                        For SampleLoopIndex = 0 To (ValuesPerSample - 1)

                                            If m_ReturnFullHistorySelected And HistoryMode = 3 Then
                                                ' In full-history mode every sample is appended.
                                                ' Each sample row holds SampleCounterMax + 1
                                                ' entries, the timestamp first and then one value
                                                ' per variable, and the first and last timestamps
                                                ' read become the full-history range.
                                                NewFullHistoryValueAvail = True
                                                ' CurrentDateTime is the actual datetime read with the data
                                                CurrentDateTime = CDate(UpdateTrendData(DataStartIndex + (SampleCounterMax * IncomingDataValueIndex) + (BufferSampleIndex * (SampleCounterMax + 1)) + 0))

                                                If Not FullHistoryFirstVariableRead Then
                                                    m_ReturnFullHistoryFirstDate = CurrentDateTime
                                                    FullHistoryFirstVariableRead = True
                                                End If

                                                m_ReturnFullHistoryLastDate = CurrentDateTime

                                            Else

                                                ' only add the sample if it is newer than the last point in the chart
                                                NewFullHistoryValueAvail = False

                                                ' Otherwise a sample is appended only if it is later
                                                ' than the series' last X value, so repeated packets
                                                ' don't duplicate points; an empty series takes its
                                                ' first sample unconditionally.
                                                If ChartSeries.XValues.Count > 0 Then

                                                    If HistoryMode = 3 Then

                                                        ' A history sample rate below 0.001 seconds turns
                                                        ' off the time test, so every sample is appended.
                                                        If m_HistorySampleRate < 0.001 Then
                                                            NewFullHistoryValueAvail = True

                                                        Else

                                                            If CurrentDateTime.ToOADate > ChartSeries.XValues(ChartSeries.XValues.Count - 1) Then

                                                                NewFullHistoryValueAvail = True
                                                            End If

                                                        End If

                                                    Else

                                                        ' The same applies to the chart sample rate for live
                                                        ' and averaged packets.
                                                        If m_ChartParameters.ChartRates.SampleRate < 0.001 Then
                                                            NewFullHistoryValueAvail = True
                                                        Else
                                                            If CurrentDateTime.ToOADate > ChartSeries.XValues(ChartSeries.XValues.Count - 1) Then
                                                                NewFullHistoryValueAvail = True
                                                            End If
                                                        End If

                                                    End If

                                                Else

                                                    ' This is the first reading so enter this data
                                                    NewFullHistoryValueAvail = True
                                                End If

                                            End If

                                            If NewFullHistoryValueAvail Then
                                                ' Set on the field so a throttled refresh stays
                                                ' pending across calls until the update rate has
                                                ' elapsed.
                                                m_UpdateTrendRefreshNeeded = True

                                                If HistoryMode = 0 Or HistoryMode = 3 Then

                                                    ' Live and history values force an immediate chart
                                                    ' refresh at the end, bypassing the update-rate
                                                    ' throttle; averaged values do not.
                                                    NewDataValue = True

                                                    Try
                                                        If HistoryMode = 3 Then
                                                            If m_ReturnFullHistorySelected Then
                                                                ' Full-history value offset: DataStartIndex + 3 ×
                                                                ' SampleCounterMax + row × (SampleCounterMax + 1) +
                                                                ' variable + 1, which skips the row's timestamp.
                                                                ' With DataStartIndex 12, SampleCounterMax 4, row 2
                                                                ' and variable 1 this is 12 + 12 + 10 + 2 = 36, just
                                                                ' after the timestamp at 34.
                                                                rawValue = UpdateTrendData(DataStartIndex + (SampleCounterMax * IncomingDataValueIndex) + (BufferSampleIndex * (SampleCounterMax + 1)) + VariableIndex + 1)
                                                            Else
                                                                ' Sample-major layout without timestamps, where each
                                                                ' row is SampleCounterMax wide. With the same
                                                                ' numbers the value sits at 12 + 12 + 8 + 1 = 33.
                                                                rawValue = UpdateTrendData(DataStartIndex + (SampleCounterMax * IncomingDataValueIndex) + (BufferSampleIndex * SampleCounterMax) + VariableIndex)
                                                            End If

                                                            ' A Nothing entry plots as a gap. A value of any
                                                            ' listed integer or floating-point type is scaled;
                                                            ' any other type is neither good nor bad and is
                                                            ' plotted as the raw object.
                                                            If rawValue Is Nothing Then
                                                                NewBadValueAvail = True

                                                            Else
                                                                NewBadValueAvail = False

                                                                If rawValue.GetType() Is GetType(Double) Or rawValue.GetType() Is GetType(Int32) Or rawValue.GetType() Is GetType(UInt32) Or rawValue.GetType() Is GetType(Byte) Or rawValue.GetType() Is GetType(SByte) Or rawValue.GetType() Is GetType(UInt16) Or rawValue.GetType() Is GetType(Int16) Or rawValue.GetType() Is GetType(UInt64) Or rawValue.GetType() Is GetType(Int64) Or rawValue.GetType() Is GetType(Single) Then
                                                                    ' Scaling is raw × Gain + Offset: a raw 50 with Gain
                                                                    ' 2 and Offset -10 plots as 90.
                                                                    value = CDbl(rawValue)
                                                                    ' Apply gain and offset to all good values
                                                                    value = value * Gain + Offset
                                                                    NewGoodValueAvail = True
                                                                Else
                                                                    NewGoodValueAvail = False
                                                                End If
                                                            End If
                                                        Else
                                                            ' Live data is variable-major: each variable owns
                                                            ' ValuesPerSample + 1 ring slots after the 3 ×
                                                            ' SampleCounterMax leading entries. With
                                                            ' DataStartIndex 11, SampleCounterMax 4, 30 values,
                                                            ' variable 1 and slot 5, the entry is 11 + 12 + 31 +
                                                            ' 5 = 59.
                                                            rawValue = UpdateTrendData(DataStartIndex + (SampleCounterMax * IncomingDataValueIndex) + (VariableIndex * (ValuesPerSample + 1)) + BufferSampleIndex)

                                                            If rawValue Is Nothing Then
                                                                NewBadValueAvail = True

                                                            Else
                                                                If rawValue.GetType() Is GetType(Double) Or rawValue.GetType() Is GetType(Int32) Or rawValue.GetType() Is GetType(UInt32) Or rawValue.GetType() Is GetType(Byte) Or rawValue.GetType() Is GetType(SByte) Or rawValue.GetType() Is GetType(UInt16) Or rawValue.GetType() Is GetType(Int16) Or rawValue.GetType() Is GetType(UInt64) Or rawValue.GetType() Is GetType(Int64) Or rawValue.GetType() Is GetType(Single) Then
                                                                    NewGoodValueAvail = True
                                                                Else
                                                                    NewGoodValueAvail = False
                                                                End If

                                                                If NewGoodValueAvail Then
                                                                    ' check for a bad number value here
                                                                    value = CDbl(rawValue)

                                                                    ' A value at or below Double.MinValue is treated as
                                                                    ' a bad reading and plotted as a gap rather than
                                                                    ' scaled.
                                                                    If value <= Double.MinValue Then
                                                                        NewBadValueAvail = True
                                                                    Else
                                                                        ' Apply gain and offset to all good values
                                                                        value = value * Gain + Offset
                                                                        NewBadValueAvail = False
                                                                    End If
                                                                Else
                                                                    NewBadValueAvail = False
                                                                End If

                                                            End If
                                                        End If

                                                    Catch ex As Exception
                                                        NewBadValueAvail = True
                                                    End Try

                                                Else

                                                    Try
                                                        ' Averaged data is also variable-major, but each
                                                        ' variable has exactly ValuesPerSample entries and
                                                        ' there is no 3 × SampleCounterMax offset. With
                                                        ' DataStartIndex 11, 30 values, variable 1 and slot
                                                        ' 5, the entry is 11 + 30 + 5 = 46.
                                                        rawValue = UpdateTrendData(DataStartIndex + (VariableIndex * ValuesPerSample) + BufferSampleIndex)

                                                        If rawValue Is Nothing Then
                                                            NewBadValueAvail = True
                                                        Else
                                                            If rawValue.GetType() Is GetType(Double) Or rawValue.GetType() Is GetType(Int32) Or rawValue.GetType() Is GetType(UInt32) Or rawValue.GetType() Is GetType(Byte) Or rawValue.GetType() Is GetType(SByte) Or rawValue.GetType() Is GetType(UInt16) Or rawValue.GetType() Is GetType(Int16) Or rawValue.GetType() Is GetType(UInt64) Or rawValue.GetType() Is GetType(Int64) Or rawValue.GetType() Is GetType(Single) Then
                                                                NewGoodValueAvail = True
                                                                value = CDbl(rawValue)

                                                                If value <= Double.MinValue Then
                                                                    NewBadValueAvail = True
                                                                Else
                                                                    ' Apply gain and offset to all good values
                                                                    value = value * Gain + Offset
                                                                    NewBadValueAvail = False
                                                                End If
                                                            Else
                                                                NewGoodValueAvail = False
                                                                NewBadValueAvail = False
                                                            End If
                                                        End If

                                                    Catch ex As Exception
                                                        ' An exception while reading, such as an index
                                                        ' outside the array, turns the sample into a gap
                                                        ' instead of dropping the packet.
                                                        NewBadValueAvail = True
                                                    End Try

                                                End If

                                                ' Add the trend value to the legend values and to the ChartSeries
                                                If NewBadValueAvail Then
                                                    ' A gap is kept as Nothing in the legend list and as
                                                    ' DBNull in the series. The value slot is first
                                                    ' added as 0 and then overwritten, so Values,
                                                    ' XValues and the legend list each gain one entry.
                                                    DataValuesForLegend.Add(Nothing)
                                                    ChartSeries.Values.Add(0)
                                                    ChartSeries.Values(ChartSeries.Values.Count - 1) = DBNull.Value
                                                Else
                                                    Try
                                                        If NewGoodValueAvail Then
                                                            DataValuesForLegend.Add(value)
                                                            ChartSeries.Values.Add(value)
                                                        Else
                                                            DataValuesForLegend.Add(rawValue)
                                                            ChartSeries.Values.Add(rawValue)
                                                        End If

                                                    Catch ex As Exception
                                                        ' If adding the value fails, the series still gets a
                                                        ' DBNull entry, pairing with the XValues entry added
                                                        ' next.
                                                        ChartSeries.Values.Add(0)
                                                        ChartSeries.Values(ChartSeries.Values.Count - 1) = DBNull.Value
                                                    End Try
                                                End If

                                                ' The X value is always added, whatever happened to
                                                ' the Y value, in the same OLE Automation date unit
                                                ' as the axis view.
                                                ChartSeries.XValues.Add(CurrentDateTime.ToOADate())

                                                ' Remembers the time of the latest written sample;
                                                ' it becomes the node's LastUpdateTrendDateTime
                                                ' after the packet.
                                                CurrentXDateTime = CurrentDateTime

                                                ' Indicate that the legend should be updated
                                                VariablesUpdateRefreshNeeded = True

                                            Else
                                                ' rather than add the value, the value at the same time is replaced with the incoming data

                                                Try
                                                    ' Only averaged data re-reads the value here. Other
                                                    ' modes reuse value and rawValue as they were left.
                                                    If HistoryMode = 1 Then
                                                        Try
                                                            ' Same variable-major offset as the averaged read
                                                            ' above. A failed read leaves value, rawValue and
                                                            ' both flags as the earlier sample left them.
                                                            rawValue = UpdateTrendData(DataStartIndex + (VariableIndex * ValuesPerSample) + BufferSampleIndex)

                                                            If rawValue Is Nothing Then
                                                                NewBadValueAvail = True
                                                            Else
                                                                If rawValue.GetType() Is GetType(Double) Or rawValue.GetType() Is GetType(Int32) Or rawValue.GetType() Is GetType(UInt32) Or rawValue.GetType() Is GetType(Byte) Or rawValue.GetType() Is GetType(SByte) Or rawValue.GetType() Is GetType(UInt16) Or rawValue.GetType() Is GetType(Int16) Or rawValue.GetType() Is GetType(UInt64) Or rawValue.GetType() Is GetType(Int64) Or rawValue.GetType() Is GetType(Single) Then
                                                                    NewGoodValueAvail = True
                                                                    value = CDbl(rawValue)

                                                                    If value <= Double.MinValue Then
                                                                        NewBadValueAvail = True
                                                                    Else
                                                                        ' Apply gain and offset to all good values
                                                                        value = value * Gain + Offset

                                                                        NewBadValueAvail = False
                                                                    End If
                                                                Else
                                                                    NewGoodValueAvail = False
                                                                    NewBadValueAvail = False
                                                                End If

                                                            End If

                                                        Catch ex As Exception
                                                        End Try

                                                    End If

                                                    ' replace the stored value
                                                    If Not NewBadValueAvail Then
                                                        ' Only good or raw values replace a point; a bad
                                                        ' reading never overwrites an existing value with a
                                                        ' gap.
                                                        Try
                                                            m_UpdateTrendRefreshNeeded = True
                                                            ' The point is found by exact equality of OLE
                                                            ' Automation dates, so only a sample whose computed
                                                            ' time matches an existing X value exactly is
                                                            ' replaced. The search stops at the first match, and
                                                            ' no match leaves the series unchanged.
                                                            For i = 0 To (ChartSeries.XValues.Count - 1)
                                                                If ChartSeries.XValues(i) = CurrentDateTime.ToOADate Then
                                                                    If NewGoodValueAvail Then
                                                                        DataValuesForLegend(i) = value
                                                                        ChartSeries.Values(i) = value
                                                                    Else
                                                                        DataValuesForLegend(i) = rawValue
                                                                        ChartSeries.Values(i) = rawValue
                                                                    End If

                                                                    VariablesUpdateRefreshNeeded = True
                                                                    CurrentXDateTime = CurrentDateTime
                                                                    Exit For
                                                                End If
                                                            Next
                                                        Catch ex As Exception
                                                        End Try
                                                    End If

                                                Catch ex As Exception
                                                End Try

                                            End If

                                            ' step to the next sample time

                                            If HistoryMode = 0 Or HistoryMode = 1 Then
                                                ' Live and averaged samples are evenly spaced by the
                                                ' chart sample rate. History samples are spaced by
                                                ' the packet's sample rate, and full-history samples
                                                ' take their times from the data.
                                                CurrentDateTime = CurrentDateTime.AddTicks((m_ChartParameters.ChartRates.SampleRate * TimeSpan.TicksPerSecond))
                                            End If

                                            If HistoryMode = 3 Then
                                                If Not m_ReturnFullHistorySelected Then CurrentDateTime = CurrentDateTime.AddTicks((NewSampleRate * TimeSpan.TicksPerSecond))
                                            End If

                                            BufferSampleIndex = BufferSampleIndex + 1

                                            If HistoryMode = 0 Then
                                                ' Live reads wrap from slot ValuesPerSample back to
                                                ' 0; averaged and history reads stop at the end of
                                                ' the data instead of wrapping.
                                                If BufferSampleIndex > ValuesPerSample Then BufferSampleIndex = 0
                                            Else
                                                'Remember that ValuesPerSample is the ValueCount and not an index
                                                If BufferSampleIndex >= ValuesPerSample Then Exit For
                                            End If

                                        Next
                                        ' end of FOR Statement to loop through the new samples

                                        ' Remove the data that is beyond the count of plotted samples or older than the start of the chart
                                        Do While ChartSeries.XValues.Count >= 1
                                            ' Points are removed from the front while the series
                                            ' has more than PlotSampleCount + 1 points or its
                                            ' oldest point is before the left edge. With
                                            ' PlotSampleCount 30 and 33 points, two are removed,
                                            ' leaving 31. The legend list is trimmed with the
                                            ' series so its indexes follow the series.
                                            If Not ((ChartSeries.XValues.Count > PlotSampleCount + 1) Or (ChartSeries.XValues(0) < XAxisMinDateTime.ToOADate())) Then

                                                Exit Do
                                            End If

                                            DataValuesForLegend.RemoveAt(0)
                                            ChartSeries.Values.RemoveAt(0)
                                            ChartSeries.XValues.RemoveAt(0)
                                        Loop


                                        ' Only update the legend when a variable has been updated
                                        If VariablesUpdateRefreshNeeded Then
                                            ' Update the legend with the newest value
                                            If FirstDataValueUpdate Then
                                                ' VariablesUpdateRefreshNeeded is cleared only once
                                                ' per packet, so after one pen writes a point, every
                                                ' later pen in the same packet also rewrites its
                                                ' cell.
                                                If Not m_Legend Is Nothing Then
                                                    ' Pen cells follow the time cell, so the 1-based pen
                                                    ' index is used directly.
                                                    LegendCell = CType(m_Legend.Data.Items(TrendDataPenIndex), NLegendItemCellData)

                                                    If Not LegendCell Is Nothing Then

                                                        If Not TempPen Is Nothing Then
                                                            ' The cell text joins the enabled parts with single
                                                            ' spaces: tag path, description, newest value and
                                                            ' units. The value is the last one handled in the
                                                            ' sample loop: ? for a gap, the number for a good
                                                            ' value (formatted with LegendValueFormat when that
                                                            ' is set), or the raw object's text otherwise.
                                                            Temp = ""
                                                            If m_ChartParameters.Legend.ShowTagNames Then
                                                                Temp = TempPen.TagPath
                                                            End If

                                                            If m_ChartParameters.Legend.ShowDescriptions Then
                                                                If Temp.Length > 0 Then Temp += " "
                                                                Temp += TempPen.Description
                                                            End If

                                                            If m_ChartParameters.Legend.ShowValues Then
                                                                If Temp.Length > 0 Then Temp += " "
                                                                If NewBadValueAvail Then
                                                                    Temp += "?"
                                                                ElseIf NewGoodValueAvail Then
                                                                    If TempPen.LegendValueFormat = "" Then
                                                                        Temp += value.ToString
                                                                    Else
                                                                        Temp += value.ToString(TempPen.LegendValueFormat)
                                                                    End If
                                                                Else
                                                                    Temp += rawValue.ToString
                                                                End If
                                                            End If

                                                            If m_ChartParameters.Legend.ShowUnits Then
                                                                If Temp.Length > 0 Then Temp += " "
                                                                Temp += TempPen.Units
                                                            End If

                                                            LegendCell.Text = Temp
                                                        End If

                                                    End If

                                                End If
                                            End If

                                        End If

                                    End If

                                End If

                            Next

                            If HistoryMode = 3 Then
                                ' After all pens are written, the full-history count is set to the
                                ' packet's sample count per variable.
                                m_ReturnFullHistorySampleCount = ValuesPerSample
                            End If

                            ' Save the time of the last updated sample
                            If VariablesUpdateRefreshNeeded Then
                                ' The drift check for averaged packets above compares the next one
                                ' against this time.
                                If HistoryMode = 0 Or HistoryMode = 1 Then CurNetworkNodeInfo.LastUpdateTrendDateTime = CurrentXDateTime
                            End If

                        End If

                    Catch ex As Exception
                    End Try
                End While

            Catch ex As Exception
            End Try

        End SyncLock ' SyncLock m_DataValuesForLegendHashtable.SyncRoot

        ' refresh the chart if the update rate has elapsed or new data was added
        If m_UpdateTrendRefreshNeeded Then
            ' Refreshes when more than UpdateRate seconds have passed since the last redraw, or at
            ' once if a live or history value was added. With UpdateRate 0.5, averaged updates
            ' redraw no more often than every 500 ms, and a skipped redraw stays pending in
            ' m_UpdateTrendRefreshNeeded for the next call.
            If m_LastChartUpdateDateTime < Now.AddMilliseconds(-m_ChartParameters.ChartRates.UpdateRate * 1000) Or NewDataValue Then
                m_LastChartUpdateDateTime = Now
                m_ChartControl.Refresh()
                m_UpdateTrendRefreshNeeded = False
            End If
        End If

    End Sub

#End Region ' Private Methods & Procedures Defined in this part of the Class 

#Region " Event Handlers for Events Defined in this part of the Class "

#End Region ' Event Handlers for Events Defined in this part of the Class 

End Class
