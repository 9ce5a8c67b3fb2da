Imports System.Collections.Generic
Imports System.Collections.Queue
Imports OPCSystemsInterface
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Data
Imports Nevron.GraphicsCore
Imports Nevron.Chart
Imports Nevron.System

Partial Public Class OPCTrendControl
    Inherits System.Windows.Forms.UserControl
    Implements System.Runtime.Serialization.ISerializable

#Region " Private variables "

#End Region

#Region " Controls "
#End Region

#Region " Timer Watchdog  "

    ''' <summary>
    ''' Runs the periodic work in a fixed order: pending connections, staleness check, sync polling,
    ''' chart redraw, then queued node refreshes. The m_InTimerWatchdog_Tick flag drops a tick that
    ''' arrives while the previous one is still running. Every exception is swallowed, so the flag
    ''' is always cleared at the end and the next tick can run.
    ''' </summary>
    Private Sub TimerWatchdog_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerWatchdog.Tick
        If m_InTimerWatchdog_Tick Then Exit Sub
        m_InTimerWatchdog_Tick = True
        Try
            CheckPendingOPCSystems()
            WatchDogCheck()
            GetSyncValues()
            UpdateTrend()
            CheckForNodesToRefresh()
        Catch ex As Exception

        End Try
        m_InTimerWatchdog_Tick = False
    End Sub

    ''' <summary>
    ''' Starts at most one background sync poll per node. Only nodes reporting OPCSystemsVersion 17
    ''' or higher are polled. WaitingForSyncConnection is set before the asynchronous call and
    ''' cleared only by SyncValuesFromNodeCompleted, so a node whose previous poll has not finished
    ''' is skipped on this tick.
    ''' </summary>
    Private Sub GetSyncValues()
        SyncLock colNetworkNodeInfo.SyncRoot
            Dim Enumerator As IDictionaryEnumerator = colNetworkNodeInfo.GetEnumerator
            Dim entry As DictionaryEntry
            Dim NetworkNodeInfo As ClassNetworkNodeInfo
            While Enumerator.MoveNext
                entry = CType(Enumerator.Current, DictionaryEntry)
                NetworkNodeInfo = CType(entry.Value, ClassNetworkNodeInfo)
                If NetworkNodeInfo.OPCSystemsVersion >= 17 Then
                    If NetworkNodeInfo.WaitingForSyncConnection = False Then
                        NetworkNodeInfo.WaitingForSyncConnection = True
                        ' The delegate itself is passed as the async state so the completion
                        ' callback can call EndInvoke on the same instance.
                        Dim syncValuesDelegate As New DelSyncValuesFromNode(AddressOf Me.GetSyncValuesFromNode)
                        syncValuesDelegate.BeginInvoke(NetworkNodeInfo.NetworkNode, New AsyncCallback(AddressOf SyncValuesFromNodeCompleted), syncValuesDelegate)
                    End If
                End If
            End While
        End SyncLock
    End Sub
    ''' <summary>
    ''' Completion callback for the asynchronous GetSyncValuesFromNode call. The returned node name
    ''' is the key for clearing WaitingForSyncConnection. If the node was removed from
    ''' colNetworkNodeInfo while the call ran, nothing is cleared.
    ''' </summary>
    Private Sub SyncValuesFromNodeCompleted(ByVal ar As IAsyncResult)
        Dim syncValuesDelegate As DelSyncValuesFromNode = CType(ar.AsyncState, DelSyncValuesFromNode)
        ' GetSyncValuesFromNode returns the node name on each of its return paths, which is how
        ' this callback learns which node finished.
        Dim NetworkNode As String = syncValuesDelegate.EndInvoke(ar)

        SyncLock colNetworkNodeInfo.SyncRoot
            If colNetworkNodeInfo.Contains(NetworkNode) Then
                Dim NetworkNodeInfo As ClassNetworkNodeInfo = CType(colNetworkNodeInfo(NetworkNode), ClassNetworkNodeInfo)
                NetworkNodeInfo.WaitingForSyncConnection = False
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' Fetches buffered chart data for one node from its IOPCSystems object and pushes each entry
    ''' onto trendDataQueue for UpdateTrend. Every exit returns NetworkNode so the completion
    ''' callback can clear that node's busy flag. A Nothing reply queues a refresh with False. An
    ''' exception queues a refresh with True. Both go through m_NetworkNodesToRefresh, which
    ''' CheckForNodesToRefresh drains on the next tick.
    ''' </summary>
    Private Function GetSyncValuesFromNode(ByVal NetworkNode As String) As String
        Dim OPCSystems As OPCSystemsInterface.IOPCSystems
        Dim NetworkNodeInfo As ClassNetworkNodeInfo
        SyncLock colNetworkNodeInfo.SyncRoot
            NetworkNodeInfo = CType(colNetworkNodeInfo(NetworkNode), ClassNetworkNodeInfo)
            If NetworkNodeInfo Is Nothing Then
                Return NetworkNode
            End If
        End SyncLock

        Dim InstanceGUID As String
        ' The requester id is the control's instance GUID prefixed with "L" for localhost and "R"
        ' for any other node. The same instance therefore presents a different id to the local and
        ' to remote services.
        If NetworkNode = "localhost" Then
            InstanceGUID = "L" + m_InstanceGUID
        Else
            InstanceGUID = "R" + m_InstanceGUID
        End If

        ' The colOPCSystems lock is held for the whole remote call, so other code needing that
        ' collection waits until the node answers or fails.
        SyncLock colOPCSystems.SyncRoot()
            If colOPCSystems.Contains(NetworkNode) Then
                Dim trendData As Object()
                Dim ReturnData()
                Dim i As Integer
                Dim ReturnDataCount As Integer
                Dim Failure As Boolean
                Try
                    OPCSystems = CType(colOPCSystems(NetworkNode), OPCSystemsInterface.IOPCSystems)
                    ' Requests data using the chart's current sample rate and time frame.
                    ReturnData = OPCSystems.SyncGetChartData(InstanceGUID, m_ChartParameters.ChartRates.SampleRate, m_ChartParameters.ChartRates.TimeFrame)

                    ' A Nothing reply is treated as a lost registration rather than an error, so
                    ' the refresh flag is False here; the exception path uses True.
                    If ReturnData Is Nothing Then
                        SyncLock m_NetworkNodesToRefresh.SyncRoot
                            If Not m_NetworkNodesToRefresh.Contains(NetworkNode) Then
                                m_NetworkNodesToRefresh.Add(NetworkNode, False)
                            End If
                        End SyncLock

                        SyncLock colNetworkNodeInfo.SyncRoot
                            NetworkNodeInfo = CType(colNetworkNodeInfo(NetworkNode), ClassNetworkNodeInfo)
                            ' Back-dating the node by one minute makes WatchDogCheck treat it as
                            ' stale on its next pass whenever the watchdog window (sample rate
                            ' plus m_WatchDogRate) is under 60 seconds.
                            NetworkNodeInfo.LastUpdateDateTime = Now.AddMinutes(-1)
                        End SyncLock
                        Return NetworkNode
                    End If
                    ' Reply layout: index 0 is the last message number, index 1 is the entry
                    ' count, and entries start at index 2. For example, a count of 2 means the
                    ' entries are ReturnData(2) and ReturnData(3).
                    Dim LastMessageNumber As Integer = CInt(ReturnData(0))
                    ReturnDataCount = CInt(ReturnData(1))

                    If ReturnDataCount > 0 Then
                        SyncLock trendDataQueue.SyncRoot
                            For i = 0 To ReturnDataCount - 1
                                trendData = CType(ReturnData(i + 2), Object())

                                ' Only entries whose third element is not 3 count as fresh data
                                ' that refresh the node's timestamp and clear its failure. Entries
                                ' equal to 3 are still queued below, but leave the node's health
                                ' unchanged.
                                If trendData(2) <> 3 Then

                                    NetworkNodeInfo.LastUpdateDateTime = Now
                                    NetworkNodeInfo.Failure = False
                                    ' When the control is flagged as having failed nodes, every
                                    ' node is rechecked. The failure label is hidden only if none
                                    ' of them is still marked Failure.
                                    If m_OneOrMoreNodesIsInFailure Then
                                        Failure = False
                                        SyncLock colNetworkNodeInfo.SyncRoot
                                            For Each otherNodeInfo As ClassNetworkNodeInfo In colNetworkNodeInfo.Values
                                                If otherNodeInfo.Failure Then
                                                    Failure = True
                                                End If
                                            Next
                                        End SyncLock
                                        If Failure = False Then
                                            ' This runs on a pool thread, so the label is hidden on its own thread.
                                            LabelNodeFailure.BeginInvoke(New MethodInvoker(AddressOf LabelNodeFailure.Hide))
                                            m_OneOrMoreNodesIsInFailure = False
                                        End If
                                    End If

                                End If
                                'add value to queue
                                trendDataQueue.Enqueue(New ClassTrendData(trendData, NetworkNode))
                            Next
                        End SyncLock
                    End If
                Catch ex As Exception
                    ' Any failure while polling, including a failed cast of the reply, queues a
                    ' refresh with True for this node, unless the node is already queued.
                    SyncLock m_NetworkNodesToRefresh.SyncRoot
                        If Not m_NetworkNodesToRefresh.Contains(NetworkNode) Then
                            m_NetworkNodesToRefresh.Add(NetworkNode, True)
                        End If
                    End SyncLock

                    Return NetworkNode
                End Try
            End If
        End SyncLock

        Return NetworkNode
    End Function

    ''' <summary>
    ''' Runs on the timer thread and replays each queued node refresh. The stored Boolean is passed
    ''' as both the second and the third argument: True for nodes queued after an exception, False
    ''' for nodes that returned no data. The lock stays held until the table is cleared, so a poll
    ''' thread adding a node during the loop waits rather than being lost by the Clear.
    ''' </summary>
    Private Sub CheckForNodesToRefresh()
        SyncLock m_NetworkNodesToRefresh.SyncRoot
            If m_NetworkNodesToRefresh.Count > 0 Then
                Dim Enumerator As IDictionaryEnumerator = m_NetworkNodesToRefresh.GetEnumerator
                Dim entry As DictionaryEntry
                While Enumerator.MoveNext
                    entry = CType(Enumerator.Current, DictionaryEntry)
                    RefreshAllChartDataFromNetworkNode(CType(entry.Key, String), CType(entry.Value, Boolean), CType(entry.Value, Boolean))
                End While
                m_NetworkNodesToRefresh.Clear()
            End If
        End SyncLock
    End Sub
    ''' <summary>
    ''' Marks nodes as unavailable when they have sent no fresh data within the watchdog window
    ''' (sample rate plus m_WatchDogRate seconds). Outside runtime it only records the time, so the
    ''' first runtime check does not see a large gap.
    ''' </summary>
    Private Sub WatchDogCheck()
        If m_InRuntime = False Then
            m_LastWatchDogDateTime = Now()
            Exit Sub
        End If
        Dim dateStaleBefore As Date
        Dim watchDogTime As Integer
        Dim NetworkNodeInfo As ClassNetworkNodeInfo
        Dim i As Integer

        Dim OneOrMoreNodesIsInFailure As Boolean = False

        Dim watchDogRateSeconds As Double
        ' For example, a sample rate of 1 and m_WatchDogRate of 10 give an 11-second window. CInt
        ' rounds this for the gap test below, while the staleness cutoff uses the unrounded
        ' Double.
        watchDogRateSeconds = m_ChartParameters.ChartRates.SampleRate + m_WatchDogRate

        Dim dateStart As Date

        dateStart = Now()
        watchDogTime = CInt(watchDogRateSeconds)

        ' If the time since the last check is more than the window in either direction, such as
        ' after a long stall or a system clock change, every node's timestamp is reset to now. No
        ' node is judged on this pass, which avoids reporting false failures.
        If (m_LastWatchDogDateTime.Subtract(dateStart).TotalSeconds > watchDogTime) Or (m_LastWatchDogDateTime.Subtract(dateStart).TotalSeconds < -watchDogTime) Then
            For i = 0 To colNetworkNodeInfo.Count - 1
                NetworkNodeInfo = CType(colNetworkNodeInfo.GetByIndex(i), ClassNetworkNodeInfo)
                If Not NetworkNodeInfo Is Nothing Then
                    NetworkNodeInfo.LastUpdateDateTime = dateStart
                End If
            Next
            m_LastWatchDogDateTime = dateStart
            Exit Sub
        End If
        m_LastWatchDogDateTime = dateStart
        dateStaleBefore = dateStart.AddSeconds(-watchDogRateSeconds)
        SyncLock colNetworkNodeInfo.SyncRoot
            For i = 0 To colNetworkNodeInfo.Count - 1
                NetworkNodeInfo = CType(colNetworkNodeInfo.GetByIndex(i), ClassNetworkNodeInfo)
                If Not NetworkNodeInfo Is Nothing Then
                    ' A stale node is reported only if it is not waiting in colPendingOPCSystems
                    ' and has no sync poll in flight. Its timestamp is reset to now, so the same
                    ' node is reported again only after another full window without data.
                    If NetworkNodeInfo.LastUpdateDateTime < dateStaleBefore Then
                        SyncLock colPendingOPCSystems.SyncRoot
                            If Not colPendingOPCSystems.Contains(NetworkNodeInfo.NetworkNode) Then
                                If NetworkNodeInfo.WaitingForSyncConnection = False Then
                                    NetworkNodeInfo.LastUpdateDateTime = dateStart
                                    LabelNodeFailure.Text = NetworkNodeInfo.NetworkNode + " Is Not Available"
                                    LabelNodeFailure.Visible = True
                                    OneOrMoreNodesIsInFailure = True
                                    NetworkNodeInfo.Failure = True
                                    m_OneOrMoreNodesIsInFailure = True
                                    ' Asks for a full reload of that node's chart data, with True
                                    ' then False as the two flags.
                                    RefreshAllChartDataFromNetworkNode(NetworkNodeInfo.NetworkNode, True, False)
                                End If
                            End If
                        End SyncLock
                    End If
                    ' Counts nodes already marked failed from earlier passes, so the label stays
                    ' up until every node has recovered.
                    If NetworkNodeInfo.Failure Then OneOrMoreNodesIsInFailure = True
                End If
            Next
        End SyncLock
        ' The label and the shared failure flag are cleared only when the label is showing and no
        ' node in the collection is marked Failure.
        If LabelNodeFailure.Visible = True And OneOrMoreNodesIsInFailure = False Then
            LabelNodeFailure.Visible = False
            m_OneOrMoreNodesIsInFailure = False
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Writes m_ChartParameters to m_DataConfigurationFile with BinaryFormatter. An empty path does
    ''' nothing. The parent directory is created first when missing, and any failure is silently
    ''' ignored.
    ''' </summary>
    Public Sub SaveConfiguration()
        If m_DataConfigurationFile = "" Then Exit Sub
        Dim stream As FileStream
        Dim lastSlash As Integer
        Dim directoryName As String
        Dim dirInfo As DirectoryInfo

        ' The directory is the text before the last backslash, so "C:\Data\trend.cfg" gives
        ' "C:\Data". A path with no backslash, or whose only backslash is its first character,
        ' skips directory creation.
        lastSlash = m_DataConfigurationFile.LastIndexOf("\")
        If lastSlash > 0 Then
            directoryName = m_DataConfigurationFile
            directoryName = directoryName.Remove(lastSlash, directoryName.Length - lastSlash)
            dirInfo = New DirectoryInfo(directoryName)
            If Not dirInfo.Exists Then
                Try
                    dirInfo.Create()
                Catch ex As Exception
                End Try
            End If
        End If

        Try
            ' Opening the file is tried twice; if the second attempt also fails the save is
            ' abandoned. FileMode.Create overwrites any existing file.
            stream = New FileStream(m_DataConfigurationFile, FileMode.Create)
        Catch ex As Exception
            Try
                stream = New FileStream(m_DataConfigurationFile, FileMode.Create)
            Catch ex2 As Exception
                Exit Sub
            End Try
        End Try

        Try
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, m_ChartParameters)
            stream.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Replaces m_ChartParameters with the contents of the configuration file. If the file is
    ''' missing or cannot be deserialized, the current parameters are kept. InitChart runs unless
    ''' m_SkipModifyCheck is set, whether or not loading succeeded.
    ''' </summary>
    Public Sub LoadConfiguration()
        If m_DataConfigurationFile = "" Then Exit Sub
        Dim stream As FileStream = Nothing
        Try
            stream = New FileStream(m_DataConfigurationFile, FileMode.Open)
            Dim formatter As New BinaryFormatter()
            m_ChartParameters = CType(formatter.Deserialize(stream), ClassChartParameters)
            stream.Close()
        Catch ex As Exception
            If stream IsNot Nothing Then stream.Close()
        End Try

        If m_SkipModifyCheck = False Then InitChart()
    End Sub
    ''' <summary>
    ''' Stops runtime when the control is disposed.
    ''' </summary>
    Private Sub OPCTrendControl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        StopRuntime()
    End Sub
    ''' <summary>
    ''' Rebuilds the node table with one entry per distinct NetworkNode among the pens, so several
    ''' pens on the same node share a single entry. Each new entry is stamped with the current time
    ''' so the watchdog does not flag it before its first data arrives.
    ''' </summary>
    Private Sub SetNetworkNodeInfoCollection()
        colNetworkNodeInfo.Clear()
        Dim pen As ClassPen
        Dim networkNodeInfo As ClassNetworkNodeInfo
        For Each pen In m_ChartParameters.Pens
            networkNodeInfo = CType(colNetworkNodeInfo.Item(pen.NetworkNode), ClassNetworkNodeInfo)
            If networkNodeInfo Is Nothing Then
                networkNodeInfo = New ClassNetworkNodeInfo(pen.NetworkNode)
                networkNodeInfo.LastUpdateDateTime = Now
                colNetworkNodeInfo.Add(pen.NetworkNode, networkNodeInfo)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Push entry point for trend packets. Outside runtime, only packets whose third element is 3
    ''' are accepted. Every accepted packet is queued for the chart. Packets whose third element is
    ''' not 3 also refresh the sending node's timestamp and clear its failure flag, the same as in
    ''' GetSyncValuesFromNode.
    ''' </summary>
    Friend Overloads Sub UpdateValues(ByVal trendData() As Object, ByVal NetworkNode As String)
        If Not m_InRuntime And trendData(2) <> 3 Then Exit Sub
        Dim NetworkNodeInfo As ClassNetworkNodeInfo

        SyncLock trendDataQueue.SyncRoot
            'Enqueue
            trendDataQueue.Enqueue(New ClassTrendData(trendData, NetworkNode))
        End SyncLock

        If trendData(2) <> 3 Then
            If colNetworkNodeInfo.Contains(NetworkNode) Then
                NetworkNodeInfo = CType(colNetworkNodeInfo.Item(NetworkNode), ClassNetworkNodeInfo)
                NetworkNodeInfo.LastUpdateDateTime = Now
                NetworkNodeInfo.Failure = False
                If m_OneOrMoreNodesIsInFailure Then
                    ' This loop reuses NetworkNodeInfo as its loop variable. Finding any node
                    ' still marked failed exits the method, leaving the label and the shared flag
                    ' unchanged.
                    For Each NetworkNodeInfo In colNetworkNodeInfo.Values
                        If NetworkNodeInfo.Failure = True Then
                            Exit Sub
                        End If
                    Next
                    ' Packets arrive on a remoting thread, so the label is hidden on its own thread.
                    LabelNodeFailure.BeginInvoke(New MethodInvoker(AddressOf LabelNodeFailure.Hide))
                    m_OneOrMoreNodesIsInFailure = False
                End If
            End If
        End If
    End Sub

#Region " Data menu "


    ''' <summary>
    ''' Sets the toolbar setting to the opposite of the ToolStrip's current visibility, so each
    ''' click flips it.
    ''' </summary>
    Private Sub MenuItemToolbar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemToolbar.Click
        m_ChartParameters.Toolbar.Visible = Not ToolStrip.Visible
    End Sub

    ''' <summary>
    ''' Switches between chart and data grid from the DataGrid setting. The toolbar shows only when
    ''' the grid is hidden and the toolbar setting is on. Opening the grid fills it, then turns off
    ''' zoom mode and both data cursors and updates their toolbar buttons. These modes act on the
    ''' chart, which the grid hides.
    ''' </summary>
    Private Sub ViewDataGrid()
        PanelDataView.Visible = m_ChartParameters.DataGrid.Visible
        ToolStrip.Visible = Not m_ChartParameters.DataGrid.Visible And m_ChartParameters.Toolbar.Visible
        m_ChartControl.Visible = Not m_ChartParameters.DataGrid.Visible
        If PanelDataView.Visible Then
            UpdateDataToGrid()
            If m_zoomMode Then
                m_ChartControl.Controller.Clear()
                UnZoom()
                m_zoomMode = False
                ToolStripButtonDataZoom.Checked = m_zoomMode
                ToolStripButtonDataUnzoom.Visible = m_zoomMode And m_ChartParameters.Toolbar.DataUnZoomButtonVisible
            End If
            If m_dataCursorMode Then
                m_dataCursorMode = False
                ToolStripButtonDataCursor.Checked = m_dataCursorMode
                DataCursorLineRemove()
            End If
            If m_dataCursorMode2 Then
                m_dataCursorMode2 = False
                ToolStripButtonDataCursor2.Checked = m_dataCursorMode2
                DataCursor2LineRemove()
            End If
            PanelDataView.BringToFront()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds m_DataTable from the chart and binds it to the grid. It has one Date/Time column
    ''' plus one column per non-null series, and as many rows as the longest series.
    ''' </summary>
    Private Sub UpdateDataToGrid()
        Dim seriesIndex As Integer
        Dim colTime As C1.Win.C1FlexGrid.Column

        Dim rowCount As Integer
        Dim s As NLineSeries
        Dim penValues As ArrayList

        ' VB array bounds are inclusive, so this holds Series.Count + 1 slots: slot 0 for the time
        ' and one slot per pen index.
        Dim values(m_Chart.Series.Count) As Object
        Dim loopIndex As Integer
        Dim i As Integer


        C1FlexGridData.DataSource = Nothing
        m_DataTable.Rows.Clear()
        m_DataTable.Columns.Clear()
        m_DataTable.Columns.Add(New DataColumn("Date/Time", GetType(DateTime)))
        rowCount = 0
        For Each s In m_Chart.Series
            If Not s Is Nothing Then
                If rowCount < s.Values.Count Then rowCount = s.Values.Count
                m_DataTable.Columns.Add(New DataColumn(s.Name, GetType(Object)))
                m_DataTable.Columns.Item(s.Name).AllowDBNull = True
            End If
        Next

        Try
            SyncLock m_DataValuesForLegendHashtable.SyncRoot
                If m_Chart.Series.Count > 0 Then
                    For i = 0 To rowCount - 1
                        seriesIndex = 0
                        ' Column k+1 takes entry i of the pen list stored under key k in
                        ' m_DataValuesForLegendHashtable. A list shorter than i+1 leaves that cell
                        ' empty. The time in column 0 always comes from the X values of series 0.
                        For loopIndex = 0 To m_DataValuesForLegendHashtable.Count - 1
                            If loopIndex = 0 Then
                                s = CType(m_Chart.Series(0), NLineSeries)
                                values(seriesIndex) = DateTime.FromOADate(CType(s.XValues(i), Double))
                            End If
                            If m_DataValuesForLegendHashtable.Contains(loopIndex) Then
                                penValues = CType(m_DataValuesForLegendHashtable.Item(loopIndex), ArrayList)
                                If penValues.Count > i Then
                                    values(seriesIndex + 1) = penValues.Item(i)
                                Else
                                    values(seriesIndex + 1) = Nothing
                                End If
                            End If
                            seriesIndex = seriesIndex + 1
                        Next
                        m_DataTable.Rows.Add(values)
                    Next
                End If
            End SyncLock
        Catch ex2 As Exception
        End Try

        ' After binding, the time column uses the chart's X-axis date format and a fixed style,
        ' and the grid is sorted ascending by time.
        C1FlexGridData.SetDataBinding(m_DataTable, "")

        colTime = C1FlexGridData.Cols("Date/Time")
        colTime.Style = C1FlexGridData.Styles("Fixed")
        colTime.Format = m_ChartParameters.XAxis.DateTimeFormat
        colTime.Sort = C1.Win.C1FlexGrid.SortFlags.Ascending
        colTime.Width = 150
        C1FlexGridData.Sort(C1.Win.C1FlexGrid.SortFlags.UseColSort, 1)
    End Sub
    ''' <summary>
    ''' Flips the DataGrid visibility setting.
    ''' </summary>
    Private Sub MenuItemDataGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemDataGrid.Click
        m_ChartParameters.DataGrid.Visible = Not m_ChartParameters.DataGrid.Visible
    End Sub

#End Region

#Region " Constant Line Data Cursor "
    ''' <summary>
    ''' Removes the first data cursor line from the X axis if one exists, ignoring failures, then
    ''' resets its legend text to a single empty entry and repaints.
    ''' </summary>
    Private Sub DataCursorLineRemove()
        If Not m_constantLineDataCursor Is Nothing Then
            Try
                m_Chart.Axis(StandardAxis.PrimaryX).ConstLines.Remove(m_constantLineDataCursor)
            Catch ex As Exception
            End Try
            m_constantLineDataCursor = Nothing
        End If
        ReDim m_LastLegendText(0)
        m_LastLegendText(0) = ""
        m_ChartControl.Refresh()
    End Sub
    ''' <summary>
    ''' Same as DataCursorLineRemove, but for the second cursor and its legend text.
    ''' </summary>
    Private Sub DataCursor2LineRemove()
        If Not m_constantLineDataCursor2 Is Nothing Then
            Try
                m_Chart.Axis(StandardAxis.PrimaryX).ConstLines.Remove(m_constantLineDataCursor2)
            Catch ex As Exception
            End Try

            m_constantLineDataCursor2 = Nothing
        End If
        ReDim m_LastLegendText2(0)
        m_LastLegendText2(0) = ""
        m_ChartControl.Refresh()
    End Sub
    ''' <summary>
    ''' Creates the first (blue) cursor line once, at the latest X time, and only after an X range
    ''' has been recorded. A second call keeps the existing line where it is and only repaints. The
    ''' line is drawn as a plane band, 87% transparent.
    ''' </summary>
    Private Sub DataCursorLineAdd()
        If m_LastXDateTimeSet = False Then Exit Sub
        If m_constantLineDataCursor Is Nothing Then
            m_constantLineDataCursor = m_Chart.Axis(StandardAxis.PrimaryX).ConstLines.Add()
            m_constantLineDataCursor.Mode = ConstLineMode.Plane
            m_constantLineDataCursor.StrokeStyle.Pattern = LinePattern.Solid
            m_constantLineDataCursor.StrokeStyle.Color = Color.Blue
            m_constantLineDataCursor.StrokeStyle.Width = New NLength(1)
            m_constantLineDataCursor.FillStyle = New NColorFillStyle(Color.Blue)
            m_constantLineDataCursor.FillStyle.SetTransparencyPercent(87)

            m_constantLineDataCursor.Value = m_LastXDateTimeMax.ToOADate()
        End If
        m_ChartControl.Refresh()
    End Sub
    ''' <summary>
    ''' Red counterpart of DataCursorLineAdd with its own line, so both cursors can be shown
    ''' together.
    ''' </summary>
    Private Sub DataCursor2LineAdd()
        If m_LastXDateTimeSet = False Then Exit Sub
        If m_constantLineDataCursor2 Is Nothing Then
            m_constantLineDataCursor2 = m_Chart.Axis(StandardAxis.PrimaryX).ConstLines.Add()
            m_constantLineDataCursor2.Mode = ConstLineMode.Plane
            m_constantLineDataCursor2.StrokeStyle.Pattern = LinePattern.Solid
            m_constantLineDataCursor2.StrokeStyle.Color = Color.Red
            m_constantLineDataCursor2.StrokeStyle.Width = New NLength(1)
            m_constantLineDataCursor2.FillStyle = New NColorFillStyle(Color.Red)
            m_constantLineDataCursor2.FillStyle.SetTransparencyPercent(87)

            m_constantLineDataCursor2.Value = m_LastXDateTimeMax.ToOADate()
        End If
        m_ChartControl.Refresh()
    End Sub
#End Region

#Region " Freeze macro's "


    ''' <summary>
    ''' Freezing the trend stops runtime.
    ''' </summary>
    Private Sub MenuItemFreeze_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemFreeze.Click
        StopRuntime()
    End Sub

    ''' <summary>
    ''' Unfreezing restarts runtime with True.
    ''' </summary>
    Private Sub MenuItemUnFreeze_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemUnFreeze.Click
        StartRuntime(True)
    End Sub

#End Region

End Class
