Imports OPCSystemsInterface
Imports Nevron.Chart
Imports C1.Win.C1FlexGrid

Partial Public Class OPCTrendControl
    Inherits System.Windows.Forms.UserControl
    Implements System.Runtime.Serialization.ISerializable

#Region " Controls"
#End Region

#Region " Member Properties"

#End Region

#Region " Member Variables"

#End Region

#Region " Private Functions"
    'attempts to create the OPCSystemsService (user defined socket channel service) on the specifed NetworkNode then registers the
    'channel and gets an interface
    Private Function GetOPCSystemsService(ByVal NetworkNode As String, ByVal RefreshExistingConnection As Boolean) As Boolean

        ' fFailed is set True when a step fails, so the function returns True only when the node
        ' is connected.
        Dim fFailed As Boolean = False
        Dim objOPCSystems As OPCSystemsInterface.IOPCSystems
        'If the passed NetworkNode parameter is empty then set it to "localhost" so we will be setting up with the local machine
        If NetworkNode = "" Then NetworkNode = "localhost"
        'Register the Client channel
        RegClientChannel()

        'check to see if we've already setup up OPCSystems in the specified NetworkNode
        objOPCSystems = colOPCSystems.Item(NetworkNode)

        ' SortedList.Item returns Nothing for a missing key, so Nothing here means this node has
        ' no cached proxy yet.
        If objOPCSystems Is Nothing Then

            'If the link is not active then try and create it
            Try
                ' The URI is built from the node name and port 58723. An empty node name has
                ' already been turned into "localhost" above.
                Dim uri As String = "tcp://" & NetworkNode & ":58723/" & "OPC Systems Interface"
                ' Activator.GetObject only builds a remoting proxy and does not contact the
                ' server. The GetVersion call below is the first real round trip, so a failure
                ' there is treated as the node being unreachable.
                objOPCSystems = System.Activator.GetObject(GetType(OPCSystemsInterface.IOPCSystems), uri)
                Try
                    'attempt to synchronously read the VERSION item from OPCSystems
                    Me.m_SyncOPCSystemsVersion = objOPCSystems.GetVersion()
                Catch ex As Exception
                    'we failed to read VERSION property
                    fFailed = True
                End Try

                ' The proxy is cached only after GetVersion succeeds, so a failed connection never
                ' leaves an entry behind.
                If Not (objOPCSystems Is Nothing) And fFailed = False Then
                    colOPCSystems.Add(NetworkNode, objOPCSystems)

                    Dim EventIDString As String
                    Dim WrapperObject As ClassEventHelper

                    'check to see if locally or remotely based - this determins what is our event object name as a prefix
                    If NetworkNode = "localhost" Then
                        ' The event object name is the node name followed by "L" or "R" and this
                        ' control's GUID. For example, "localhost" gives "localhostL" followed by
                        ' the GUID, which keeps names distinct per node and per control instance.
                        EventIDString = "L" & m_InstanceGUID
                    Else
                        EventIDString = "R" & m_InstanceGUID
                    End If

                    ' A wrapper is created only for versions below 17. From version 17 up, no
                    ' ClassEventHelper is made for the node.
                    If m_SyncOPCSystemsVersion < 17 Then    'version number here must be the version number #define ed in file OPCSystems.h
                        'wrappers are not needed for version 17 or higher - just exist for backwards compatability
                        'create the class that will serve as a wrapper around the socket interface object and will catch the events from it
                        WrapperObject = New ClassEventHelper(objOPCSystems, Me, NetworkNode, NetworkNode & EventIDString, EventIDString)
                        ' SortedList.Add throws if this node already has a wrapper. The outer
                        ' Catch then marks the whole connection as failed, and the cached proxy
                        ' added above is removed at the end.
                        colWrappers.Add(NetworkNode, WrapperObject)
                    End If
                End If

            Catch ex As Exception
                fFailed = True
            End Try

        Else
            'attempt to read the VERSION number - if we fail to read a version number then reconnect
            Try
                ' An existing proxy can go stale when the server restarts. A failed GetVersion
                ' forces the reconnect below even when RefreshExistingConnection is False.
                m_SyncOPCSystemsVersion = objOPCSystems.GetVersion
            Catch ex As Exception
                fFailed = True
            End Try

            If RefreshExistingConnection Or fFailed Then
                ' Reset so that only failures in the reconnect attempt decide the result.
                fFailed = False
                'close the socket service linking to the remote machine then unregister the channel
                RemoveOPCSystemsService(NetworkNode, False)

                'check the desired connection still exists - if it now does not then we need to reconnect
                Dim uri As String = "tcp://" & NetworkNode & ":58723/" & "OPC Systems Interface"
                Try
                    objOPCSystems = System.Activator.GetObject(GetType(OPCSystemsInterface.IOPCSystems), uri)
                Catch ex As Exception
                    fFailed = True
                End Try

                If Not (objOPCSystems Is Nothing) And fFailed = False Then
                    'see if the remote machine exports the type IOPCSystems. this is determined by GetOPCSystems()
                    Try
                        ' GetVersion must succeed before the proxy replaces the cached one.
                        ' Otherwise the old entry is removed at the end and the next call starts
                        ' from scratch.
                        m_SyncOPCSystemsVersion = objOPCSystems.GetVersion
                        Try

                            Dim EventIDString As String
                            Dim WrapperObject As ClassEventHelper

                            'check to see if locally or remotely based - this determins what is our event object name as a prefix
                            If NetworkNode = "localhost" Then
                                EventIDString = "L" & m_InstanceGUID
                            Else
                                EventIDString = "R" & m_InstanceGUID
                            End If

                            If m_SyncOPCSystemsVersion < 17 Then    'version number here must be the version number #define ed in file OPCSystems.h
                                'wrappers are not needed for version 17 or higher - just exist for backwards compatability
                                'create the class that will serve as a wrapper around the socket interface object and will catch the events from it
                                WrapperObject = New ClassEventHelper(objOPCSystems, Me, NetworkNode, NetworkNode & EventIDString, EventIDString)
                                colWrappers.Add(NetworkNode, WrapperObject)
                            End If
                        Catch ex As Exception
                            fFailed = True
                        End Try
                        ' Indexer assignment adds the key if the removal above took it out, and
                        ' replaces the value otherwise.
                        colOPCSystems.Item(NetworkNode) = objOPCSystems
                    Catch ex As Exception
                        fFailed = True
                    End Try
                End If
            End If
        End If

        ' Any failure drops the node's cached proxy, so the next call takes the first-connection
        ' path again.
        If fFailed Then
            'an error has occured.  remove the refences to the OPCSystemsClient object

            'remove this networknodes entry from the colOPCSystems collection so we can add to it later
            Try
                colOPCSystems.Remove(NetworkNode)
            Catch ex As Exception

            End Try

        End If

        'Return the state of the function
        Return Not fFailed

    End Function

    ''' <summary>
    ''' This must run before InitChart, because it sets m_Chart and m_Legend, which InitChart uses
    ''' throughout.
    ''' </summary>
    Private Sub InitChartControl()

        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(OPCTrendControl))

        ' Automatic refresh is off, so changes appear only when Refresh is called explicitly, as
        ' at the end of InitChart.
        m_ChartControl.AutoRefresh = False
        m_ChartControl.BackColor = System.Drawing.SystemColors.Control
        m_ChartControl.InputKeys = New System.Windows.Forms.Keys() {}
        m_ChartControl.Location = New System.Drawing.Point(0, 0)
        m_ChartControl.Name = "OPCChartControl"
        ' The chart, legend and their layout come from the serialized state resource.
        ' Charts.Item(0) and Legends.Item(0) below depend on that state containing them.
        m_ChartControl.State = CType(resources.GetObject("NChartControl1.State"), Nevron.Chart.WinForm.NState)
        m_ChartControl.TabIndex = 1
        m_ChartControl.Text = "NChartControl"
        m_ChartControl.Settings.EnableJittering = False 'necessary otherwise database digital trend lines can look a mess on low bitdepth screens e.g. 800 x 600
        m_ChartControl.Settings.ShapeRenderingMode = Global.Nevron.GraphicsCore.ShapeRenderingMode.antiAlias
        m_ChartControl.Settings.TextRenderingHint = System.Drawing.Text.TextRenderingHint.SystemDefault
        ' The assignment is retried once if it throws. A second failure is ignored and the control
        ' keeps its current render device.
        Try
            m_ChartControl.Settings.RenderDevice = Global.Nevron.GraphicsCore.RenderDevice.StandardGdi
        Catch ex As Exception
            'trick to avoid patch on Windows regsitry
            Try
                m_ChartControl.Settings.RenderDevice = Global.Nevron.GraphicsCore.RenderDevice.StandardGdi
            Catch
                'do nothing
            End Try
        End Try

        ' With the runtime menu disabled, the context menu is cleared on the grid and the control
        ' too, so no right-click menu appears anywhere in the control.
        If m_ChartParameters.Toolbar.EnableRuntimeMenu Then
            m_ChartControl.ContextMenu = Me.ContextMenuTrendWindow
        Else
            m_ChartControl.ContextMenu = Nothing
            C1FlexGridData.ContextMenu = Nothing
            Me.ContextMenu = Nothing
        End If

        Me.Controls.Add(m_ChartControl)

        m_Chart = m_ChartControl.Charts.Item(0)
        m_Legend = m_ChartControl.Legends.Item(0)
    End Sub
    'configures the chart object ready for use
    Private Sub InitChart()

        Dim xAxisStartDate As Date
        Dim xAxisStopDate As Date

        ' Docking to Fill and bringing the chart to the front must happen before the toolbar and
        ' grid layout calls, so those layouts take space from the filled chart.
        m_ChartControl.Dock = System.Windows.Forms.DockStyle.Fill
        m_ChartControl.BringToFront()
        ' In modify mode the modify button stays above the chart.
        If m_ModifyMode Then ButtonModify.BringToFront()

        ChartSetupToolbarPosition()
        DataViewSetupToolbarPosition()
        ChartSetupToolbarSize()
        ChartSetupToolBarVisible()

        Me.PanelDataView.Visible = m_ChartParameters.DataGrid.Visible
        ' The data grid and the chart are exclusive views. The toolbar shows only with the chart
        ' and only when enabled.
        Me.ToolStrip.Visible = (m_ChartParameters.DataGrid.Visible = False) And m_ChartParameters.Toolbar.Visible
        m_ChartControl.Visible = (m_ChartParameters.DataGrid.Visible = False)

        ChartSetupDataGridFont()
        ChartSetupViewAxisDepthNumbers(False)
        ChartSetupPerspectiveView(False)
        ChartSetupPerspectiveDepth(False)
        ChartSetupLighting(False)

        'set the chart's background brush to that specified in m_ChartParameters
        m_Chart.BoundsMode = Nevron.GraphicsCore.BoundsMode.Fit
        ChartSetupMargins(False)

        ' CType throws if the primary Y axis scale is not linear, so the chart state must provide
        ' a linear scale there.
        m_linearScaleYAxis = CType(m_Chart.Axis(StandardAxis.PrimaryY).ScaleConfigurator, NLinearScaleConfigurator)


        'store a reference to the NAxisBase with standardaxis.primary Y.
        'we need to do this to be able to set the properties of MinimiumScale/MaximumScale etc.
        m_AutoScaleSet = False

        m_linearScaleYAxis.RoundToTickMax = m_ChartParameters.YAxis.ScaleRangeRound
        m_linearScaleYAxis.RoundToTickMin = m_ChartParameters.YAxis.ScaleRangeRound
        m_linearScaleYAxis.MajorTickMode = Nevron.Chart.MajorTickMode.AutoMajorInterval



        ChartSetupYAxis(False)

        Dim X As Integer

        ' Remove any custom axes created
        If m_CustomAxisIDArray.GetLength(0) > 0 Then
            For Each X In m_CustomAxisIDArray
                Try
                    m_Chart.Axes.RemoveCustomAxis(X)
                Catch ex As Exception

                End Try

            Next X
            m_Chart.Axes.ResetAxisCount()
        End If

        'Setting this count to zero marks the array for automatic redim
        ReDim m_CustomAxisIDArray(-1)

        ' In percent mode every pen gets its own hidden axis. Each axis ID is recorded so the next
        ' setup can remove it.
        If m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges Then

            'create some custom axes
            Dim NewAxis As Nevron.Chart.NAxis
            Dim tempPen As ClassPen

            'loop for each pen
            For Each tempPen In m_ChartParameters.Pens

                NewAxis = m_Chart.Axes.AddCustomAxis(AxisOrientation.Vertical, AxisDockZone.FrontLeft)
                ReDim Preserve m_CustomAxisIDArray(m_CustomAxisIDArray.GetLength(0))
                m_CustomAxisIDArray(m_CustomAxisIDArray.GetLength(0) - 1) = NewAxis.AxisID
                NewAxis.Visible = False
                tempPen.SetCustomAxisId(NewAxis.AxisID)


            Next
        ElseIf m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedAbsolute Or m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedAutoScale Or m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedPercentOfPenRanges Then

            Dim NewAxis As Nevron.Chart.NAxis
            Dim tempPen As ClassPen
            Dim CurrentYAxisAssignedToPen, lowestNumberedYAxisAssignedToPen As Integer
            Dim AxesCreatedAndAssignedForThisYAxisToPen, moreAxesToBeCreated As Boolean

            ' Stacked axes are built one stack number at a time, in ascending order. Each pass
            ' finds the smallest StackedChartNumber above the last one handled. Pens numbered 2,
            ' 1, 2 give pass 1 for number 1, pass 2 for number 2, and pass 3 finds none and stops.
            ' Pens with a number of 0 or less are never given an axis here.
            CurrentYAxisAssignedToPen = 0
            moreAxesToBeCreated = True

            'loop for each pen
            Do While moreAxesToBeCreated
                moreAxesToBeCreated = False
                'corrected 20th August 2010
                'see if there is a YAxis available to be created - find the lowest numbered which is not CurrentYAxisAssignedToPen
                lowestNumberedYAxisAssignedToPen = Int32.MaxValue

                For Each tempPen In m_ChartParameters.Pens
                    If tempPen.StackedChartNumber > CurrentYAxisAssignedToPen Then
                        If tempPen.StackedChartNumber < lowestNumberedYAxisAssignedToPen Then
                            lowestNumberedYAxisAssignedToPen = tempPen.StackedChartNumber
                        End If
                    End If
                Next

                ' The flag is reset every pass, so the first matching pen of each stack number
                ' always creates an axis. That guarantees NewAxis is set before SetCustomAxisId
                ' uses it.
                AxesCreatedAndAssignedForThisYAxisToPen = False

                If lowestNumberedYAxisAssignedToPen < Int32.MaxValue Then
                    'we still need to configure another YAxis
                    'say that more axes have to be added after this addition of axesx
                    CurrentYAxisAssignedToPen = lowestNumberedYAxisAssignedToPen
                    moreAxesToBeCreated = True

                    For Each tempPen In m_ChartParameters.Pens

                        'is the current pen assigned to CurrentYAxisAssignedToPen?
                        If tempPen.StackedChartNumber = lowestNumberedYAxisAssignedToPen Then
                            'create new custom axis and assign to pen if one has not alreaddy been created for this yAxisNumber

                            If m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedPercentOfPenRanges Or (Not AxesCreatedAndAssignedForThisYAxisToPen) Then

                                NewAxis = m_Chart.Axes.AddCustomAxis(AxisOrientation.Vertical, AxisDockZone.FrontLeft)
                                ReDim Preserve m_CustomAxisIDArray(m_CustomAxisIDArray.GetLength(0))
                                m_CustomAxisIDArray(m_CustomAxisIDArray.GetLength(0) - 1) = NewAxis.AxisID
                                'if we've already assigned PenNumPerStackedChartAxis otherchart onto a vertical axis then we don't need to show axis.
                                'if this is the first time round then show this Yaxis
                                If AxesCreatedAndAssignedForThisYAxisToPen = False Then
                                    NewAxis.Visible = True
                                Else
                                    NewAxis.Visible = False
                                End If
                                AxesCreatedAndAssignedForThisYAxisToPen = True

                            End If
                            ' When no axis was created for this pen, it reuses the axis made for
                            ' the first pen of the same stack number.
                            tempPen.SetCustomAxisId(NewAxis.AxisID)
                        End If
                    Next

                End If

            Loop
        End If

        ChartSetupCustomAxis(False)
        ChartSetupLimits(False)

        ' A new date-time scale is built on every setup, replacing whatever the primary X axis
        ' held before.
        m_DateTimeScale = New NDateTimeScaleConfigurator
        m_DateTimeScale.RoundToTickMax = False
        m_DateTimeScale.RoundToTickMin = False
        m_DateTimeScale.MajorTickMode = Nevron.Chart.MajorTickMode.ScaledCustomTicks
        m_DateTimeScale.AutoLabels = True

        m_Chart.Axis(StandardAxis.PrimaryX).ScaleConfigurator = m_DateTimeScale

        ' History mode takes precedence over a loaded trend file, and both take precedence over
        ' live mode.
        If m_InHistoryMode Then
            xAxisStopDate = m_HistoryEndDateTime 'used if we are asking for history
            ' One second is 10,000,000 ticks, so the time frame in seconds is converted to ticks.
            ' For example, 600 seconds gives -6,000,000,000 ticks, which puts the start 10 minutes
            ' before the stop time.
            xAxisStartDate = xAxisStopDate.AddTicks(m_HistoryTimeFrame * -TimeSpan.TicksPerSecond)
        ElseIf m_InLoadTrendDataMode Then
            xAxisStopDate = m_LoadTrendDataEndDateTime 'used if we are asking for history
            xAxisStartDate = xAxisStopDate.AddTicks(m_LoadTrendDataTimeFrame * -TimeSpan.TicksPerSecond)
        Else
            xAxisStopDate = Now()
            xAxisStartDate = xAxisStopDate.AddTicks(m_ChartParameters.ChartRates.TimeFrame * -TimeSpan.TicksPerSecond)
        End If

        ChartSetupXAxis(xAxisStopDate, False)

        ChartSetupHeader(False)
        ChartSetupLegend(False)


        Call ChartSetupWalls(False)

        ' Pens are set up after the axes, because each pen's custom axis ID is assigned above.
        Call ChartSetupPens(True, True, False)

        Call ChartSetupMissingDataAppearance(False)

        m_ChartControl.Refresh()

    End Sub
    'prepares the Trend Data chart to have its pens changed
    Private Sub ChartSetupTrendPens(ByVal PensChanged As Boolean, ByVal RefreshChart As Boolean)

        Dim X As Integer

        ' Remove any custom axes created
        If m_CustomAxisIDArray.GetLength(0) > 0 Then
            For Each X In m_CustomAxisIDArray
                Try
                    m_Chart.Axes.RemoveCustomAxis(X)
                Catch ex As Exception

                End Try

            Next X
            m_Chart.Axes.ResetAxisCount()
        End If

        'Setting this count to zero marks the array for automatic redim
        ReDim m_CustomAxisIDArray(-1)

        If m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges Then

            'create some custom axes
            Dim NewAxis As Nevron.Chart.NAxis
            Dim penIndex, axesCount As Integer
            Dim tempPen As ClassPen

            ' In load mode the axes follow the pens read from the trend file, so
            ' m_LoadTrendDataPens must not be Nothing there, or GetLength throws.
            If m_InLoadTrendDataMode Then
                axesCount = m_LoadTrendDataPens.GetLength(0)
            Else
                axesCount = m_ChartParameters.Pens.GetLength(0)
            End If


            For penIndex = 0 To axesCount - 1

                If m_InLoadTrendDataMode Then
                    tempPen = Me.m_LoadTrendDataPens(penIndex)
                Else
                    tempPen = Me.m_ChartParameters.Pens(penIndex)
                End If
                NewAxis = m_Chart.Axes.AddCustomAxis(AxisOrientation.Vertical, AxisDockZone.FrontLeft)
                ReDim Preserve m_CustomAxisIDArray(m_CustomAxisIDArray.GetLength(0))
                m_CustomAxisIDArray(m_CustomAxisIDArray.GetLength(0) - 1) = NewAxis.AxisID
                NewAxis.Visible = False

                tempPen.SetCustomAxisId(NewAxis.AxisID)


            Next
        ElseIf m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedAbsolute Or m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedAutoScale Or m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedPercentOfPenRanges Then

            Dim penIndex As Integer
            Dim NewAxis As Nevron.Chart.NAxis
            Dim tempPen As ClassPen
            Dim possibleYAxisAssignedToPen, currentYAxisAssignedToPen, axesCount As Integer
            Dim AxesCreatedAndAssignedForThisYAxisToPen, moreAxesToBeCreated As Boolean

            currentYAxisAssignedToPen = 0
            moreAxesToBeCreated = True


            If m_InLoadTrendDataMode Then
                axesCount = m_LoadTrendDataPens.GetLength(0)
            Else
                axesCount = m_ChartParameters.Pens.GetLength(0)
            End If

            'loop for each pen
            Do While moreAxesToBeCreated
                moreAxesToBeCreated = False
                'corrected 20th August 2010
                'see if there is a YAxis available to be created - find the lowest numbered which is not CurrentYAxisAssignedToPen
                possibleYAxisAssignedToPen = Int32.MaxValue

                For penIndex = 0 To axesCount - 1

                    If m_InLoadTrendDataMode Then
                        tempPen = Me.m_LoadTrendDataPens(penIndex)
                    Else
                        tempPen = Me.m_ChartParameters.Pens(penIndex)
                    End If

                    If tempPen.StackedChartNumber > currentYAxisAssignedToPen Then
                        If tempPen.StackedChartNumber < possibleYAxisAssignedToPen Then
                            possibleYAxisAssignedToPen = tempPen.StackedChartNumber
                        End If
                    End If
                Next

                AxesCreatedAndAssignedForThisYAxisToPen = False

                If possibleYAxisAssignedToPen < Int32.MaxValue Then
                    'we still need to configure another YAxis
                    'say that more axes have to be added after this addition of axesx
                    currentYAxisAssignedToPen = possibleYAxisAssignedToPen
                    moreAxesToBeCreated = True

                    For penIndex = 0 To axesCount - 1

                        If m_InLoadTrendDataMode Then
                            tempPen = Me.m_LoadTrendDataPens(penIndex)
                        Else
                            tempPen = Me.m_ChartParameters.Pens(penIndex)
                        End If

                        'is the current pen assigned to CurrentYAxisAssignedToPen?
                        If tempPen.StackedChartNumber = possibleYAxisAssignedToPen Then
                            'create new custom axis and assign to pen if one has not alreaddy been created for this yAxisNumber

                            If m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedPercentOfPenRanges Or (Not AxesCreatedAndAssignedForThisYAxisToPen) Then

                                NewAxis = m_Chart.Axes.AddCustomAxis(AxisOrientation.Vertical, AxisDockZone.FrontLeft)
                                ReDim Preserve m_CustomAxisIDArray(m_CustomAxisIDArray.GetLength(0))
                                m_CustomAxisIDArray(m_CustomAxisIDArray.GetLength(0) - 1) = NewAxis.AxisID
                                'if we've already assigned PenNumPerStackedChartAxis otherchart onto a vertical axis then we don't need to show axis.
                                'if this is the first time round then show this Yaxis
                                If AxesCreatedAndAssignedForThisYAxisToPen = False Then
                                    NewAxis.Visible = True
                                Else
                                    NewAxis.Visible = False
                                End If
                                AxesCreatedAndAssignedForThisYAxisToPen = True

                            End If
                            tempPen.SetCustomAxisId(NewAxis.AxisID)
                        End If
                    Next

                End If
            Loop
        End If

        ' The current time is passed; in history and load-trend modes ChartSetupXAxis uses the
        ' stored end time instead.
        ChartSetupXAxis(Now(), False)
        ChartSetupLegend(False)
        ChartSetupCustomAxis(False)
        ChartSetupLimits(False)
        'if pens are changed then the datagrid will change size. it therefore will be best to doit first then get the chart to autosize itself
        'in its area leaving the datagrid where it is.

        ChartSetupPens(PensChanged, True, False)

        ChartSetupMissingDataAppearance(False)

        ' With RefreshChart False, the changes stay undrawn until the caller refreshes the chart,
        ' since automatic refresh is off.
        If RefreshChart Then
            m_ChartControl.Refresh()
        End If

    End Sub

#End Region

End Class
