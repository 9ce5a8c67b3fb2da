' Builds the chart's line series from the pen settings and applies the view settings: depth-axis
' visibility, projection, depth, lighting and margins. ChartSetupPens clears the chart and creates
' one series per pen. It resets the legend hashtable while holding its lock. It then calls
' ChartSetupPenFakeData, which fills preview sine data when not in runtime. If the flags ask for
' it, it then repaints, rebuilds network node info, clears data and reloads data. Series index,
' pen array index and legend hashtable key are kept equal, and the fake-data and clear-data code
' rely on that match. Each view method reads one setting from m_ChartParameters.Views or
' ChartMargins and repaints only when its RefreshChart argument is True.
Imports System.Drawing.Color
Imports System.Drawing.FontStyle

Imports Microsoft.Win32

Imports Nevron.GraphicsCore
Imports Nevron.Dom
Imports Nevron.Chart
Imports Nevron.Chart.WinForm

Partial Public Class OPCTrendControl
    Inherits System.Windows.Forms.UserControl

    'user defined classes

    'chart defines
    'hashtable for legend values

#Region "Chart setup"

    ''' <summary>
    ''' Rebuilds every series from scratch, so any points already plotted are lost; the rebuild
    ''' happens before fake data, node info and data reload, which all index the new series.
    ''' PensChanged and RefreshData take effect only in runtime, and RefreshChart only controls the
    ''' repaint.
    ''' </summary>
    Private Sub ChartSetupPens(ByVal PensChanged As Boolean, ByVal RefreshData As Boolean, ByVal RefreshChart As Boolean)
        Dim CurrentPen As ClassPen
        Dim PenIndex As Integer
        Dim PenCount As Integer

        'clear the chart
        m_Chart.Series.Clear()

        ' In load-trend-data mode the pens come from m_LoadTrendDataPens instead of the configured
        ' pens, so the series count follows whichever array is active.
        If m_InLoadTrendDataMode Then
            PenCount = m_LoadTrendDataPens.GetLength(0)
        Else
            PenCount = m_ChartParameters.Pens.GetLength(0)
        End If

        'reset values array list hashtable
        SyncLock m_DataValuesForLegendHashtable.SyncRoot
            ' Clearing and refilling inside the same lock means no other holder of the lock sees
            ' keys for series that no longer exist.
            m_DataValuesForLegendHashtable.Clear()

            ' With zero pens, one hidden placeholder series and legend key 0 are still created, so
            ' code that reads Series(0), such as the fake-data path, always has a target.
            If PenCount < 1 Then
                'add dummy pen

                m_DataValuesForLegendHashtable.Add(0, New ArrayList())

                Dim NewSeries As NLineSeries = m_Chart.Series.Add(SeriesType.Line)
                NewSeries.Name = "OPC Trend Pen"
                NewSeries.MultiLineMode = Nevron.Chart.MultiLineMode.Series

                NewSeries.DataLabelStyle.Format = "0.0"

                'default series color
                NewSeries.BorderStyle.Color = System.Drawing.Color.Blue
                NewSeries.BorderStyle.Width = New NLength(1)
                'default series fill
                NewSeries.FillStyle = New NColorFillStyle(System.Drawing.Color.Blue)

                NewSeries.Legend.Mode = SeriesLegendMode.None

                NewSeries.UseXValues = True
                ' X values are stored as OLE Automation dates (the fake data adds ToOADate
                ' values), shown with the X axis DateTimeFormat.
                NewSeries.XValues.ValueFormatter = New NDateTimeValueFormatter(m_ChartParameters.XAxis.DateTimeFormat)

                ' The placeholder stays hidden, with no legend entry, because it belongs to no
                ' pen.
                NewSeries.Visible = False

            Else
                ' PenIndex counts from 1, but the arrays and hashtable keys use PenIndex - 1. For
                ' example, three pens give keys 0, 1, 2 and series 0, 1, 2, in the same order as
                ' the pens.
                For PenIndex = 1 To PenCount
                    If m_InLoadTrendDataMode Then
                        CurrentPen = m_LoadTrendDataPens(PenIndex - 1)
                    Else
                        CurrentPen = m_ChartParameters.Pens(PenIndex - 1)
                    End If

                    'add to legend hashtable
                    m_DataValuesForLegendHashtable.Add(PenIndex - 1, New ArrayList())

                    Dim NewSeries As NLineSeries = m_Chart.Series.Add(SeriesType.Line)

                    ' Only the second and later series get MultiLineMode.Series; the first series
                    ' keeps the library default.
                    If PenIndex > 1 Then
                        NewSeries.MultiLineMode = Nevron.Chart.MultiLineMode.Series
                    End If

                    ' Line forces a depth of 0, while Tape, Tube and Ellipsoid take the pen's
                    ' LineDepthPercent as a Single. A style matching no case leaves the new
                    ' series' default shape and depth.
                    Select Case CurrentPen.LineStyle

                        Case ClassPen.LineStyleTypes.Line
                            NewSeries.LineSegmentShape = LineSegmentShape.Line
                            NewSeries.DepthPercent = 0.0F

                        Case ClassPen.LineStyleTypes.Tape
                            NewSeries.LineSegmentShape = LineSegmentShape.Tape
                            NewSeries.DepthPercent = CSng(CurrentPen.LineDepthPercent)

                        Case ClassPen.LineStyleTypes.Tube
                            NewSeries.LineSegmentShape = LineSegmentShape.Tube
                            NewSeries.DepthPercent = CSng(CurrentPen.LineDepthPercent)

                        Case ClassPen.LineStyleTypes.Ellipsoid
                            NewSeries.LineSegmentShape = LineSegmentShape.Ellipsoid
                            NewSeries.DepthPercent = CSng(CurrentPen.LineDepthPercent)

                    End Select

                    ' Maps the pen's border style onto a Nevron line pattern. A value matching no
                    ' case leaves the default pattern.
                    Select Case CurrentPen.LineBorderStyle
                        Case ClassPen.LineBorderStyleTypes.Dash
                            NewSeries.BorderStyle.Pattern = LinePattern.Dash

                        Case ClassPen.LineBorderStyleTypes.DashDot
                            NewSeries.BorderStyle.Pattern = LinePattern.DashDot

                        Case ClassPen.LineBorderStyleTypes.DashDotDot
                            NewSeries.BorderStyle.Pattern = LinePattern.DashDotDot

                        Case ClassPen.LineBorderStyleTypes.Dot
                            NewSeries.BorderStyle.Pattern = LinePattern.Dot

                        Case ClassPen.LineBorderStyleTypes.Solid
                            NewSeries.BorderStyle.Pattern = LinePattern.Solid

                    End Select

                    NewSeries.BorderStyle.Factor = CurrentPen.LineBorderStyleFactor
                    NewSeries.BorderStyle.Color = CurrentPen.LineBorderColor
                    NewSeries.BorderStyle.Width = New NLength(CurrentPen.LineBorderWidth)
                    NewSeries.FillStyle = New NColorFillStyle(CurrentPen.LineFillColor)

                    ' None hides the markers, and each other listed style shows them with the
                    ' matching point shape. An unmatched value leaves the marker defaults.
                    Select Case CurrentPen.MarkerStyle
                        Case ClassPen.MarkerStyleTypes.None
                            NewSeries.MarkerStyle.Visible = False
                        Case ClassPen.MarkerStyleTypes.Bar
                            NewSeries.MarkerStyle.Visible = True
                            NewSeries.MarkerStyle.PointShape = PointShape.Bar
                        Case ClassPen.MarkerStyleTypes.Cone
                            NewSeries.MarkerStyle.Visible = True
                            NewSeries.MarkerStyle.PointShape = PointShape.Cone
                        Case ClassPen.MarkerStyleTypes.Cross
                            NewSeries.MarkerStyle.Visible = True
                            NewSeries.MarkerStyle.PointShape = PointShape.Cross
                        Case ClassPen.MarkerStyleTypes.Cylinder
                            NewSeries.MarkerStyle.Visible = True
                            NewSeries.MarkerStyle.PointShape = PointShape.Cylinder
                        Case ClassPen.MarkerStyleTypes.DiagnolCross
                            NewSeries.MarkerStyle.Visible = True
                            NewSeries.MarkerStyle.PointShape = PointShape.DiagonalCross
                        Case ClassPen.MarkerStyleTypes.Ellipse
                            NewSeries.MarkerStyle.Visible = True
                            NewSeries.MarkerStyle.PointShape = PointShape.Ellipse
                        Case ClassPen.MarkerStyleTypes.InvertedCone
                            NewSeries.MarkerStyle.Visible = True
                            NewSeries.MarkerStyle.PointShape = PointShape.InvertedCone
                        Case ClassPen.MarkerStyleTypes.InvertedPyramid
                            NewSeries.MarkerStyle.Visible = True
                            NewSeries.MarkerStyle.PointShape = PointShape.InvertedPyramid
                        Case ClassPen.MarkerStyleTypes.Pyramid
                            NewSeries.MarkerStyle.Visible = True
                            NewSeries.MarkerStyle.PointShape = PointShape.Pyramid
                        Case ClassPen.MarkerStyleTypes.Sphere
                            NewSeries.MarkerStyle.Visible = True
                            NewSeries.MarkerStyle.PointShape = PointShape.Sphere
                        Case ClassPen.MarkerStyleTypes.Star
                            NewSeries.MarkerStyle.Visible = True
                            NewSeries.MarkerStyle.PointShape = PointShape.Star
                    End Select

                    ' The same length is used for height and width, so markers are square. For
                    ' example, a MarkerSize of 5 gives 5 by 5.
                    Dim MarkerLength As New NLength(Convert.ToSingle(CurrentPen.MarkerSize))
                    NewSeries.MarkerStyle.Height = MarkerLength
                    NewSeries.MarkerStyle.Width = MarkerLength
                    NewSeries.MarkerStyle.BorderStyle.Color = CurrentPen.MarkerBorderColor
                    NewSeries.MarkerStyle.FillStyle = New NColorFillStyle(CurrentPen.MarkerFillColor)

                    ' The pen's ShowValues flag alone decides whether data labels are drawn on
                    ' this series.
                    If CurrentPen.ShowValues Then
                        NewSeries.DataLabelStyle.Visible = True
                    Else
                        NewSeries.DataLabelStyle.Visible = False
                    End If

                    NewSeries.Visible = CurrentPen.Visible
                    ' The series name comes from the pen's tag path, so each series is labelled by
                    ' its tag.
                    NewSeries.Name = CurrentPen.TagPath

                    ' An empty LegendValueFormat falls back to "0", which shows whole numbers; for
                    ' example, 12.6 shows as 13. If building the formatter throws, the series
                    ' keeps its default formatter and the loop goes on to the next pen.
                    Try
                        If CurrentPen.LegendValueFormat = "" Then
                            NewSeries.Values.ValueFormatter = New NNumericValueFormatter("0")
                        Else
                            NewSeries.Values.ValueFormatter = New NNumericValueFormatter(CurrentPen.LegendValueFormat)
                        End If
                    Catch ex As Exception
                    End Try

                    ' X values come from XValues rather than point position, so samples with
                    ' uneven timestamps plot at their real times.
                    NewSeries.UseXValues = True
                    NewSeries.XValues.ValueFormatter = New NDateTimeValueFormatter(m_ChartParameters.XAxis.DateTimeFormat)

                    ' In the four listed scale modes, each series leaves the primary Y axis and is
                    ' drawn on the pen's CustomAxisId axis. In any other mode every series stays
                    ' on primary Y. ChartSetupPenFakeData repeats this same mapping.
                    If (m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges) Or _
                       (m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedAbsolute) Or _
                       (m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedAutoScale) Or _
                       (m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedPercentOfPenRanges) Then
                        NewSeries.DisplayOnAxis(StandardAxis.PrimaryY, False)
                        NewSeries.DisplayOnAxis(CurrentPen.CustomAxisId, True)
                    End If

                Next PenIndex
            End If
        End SyncLock

        'add some dummy fake data, this occurs when not in runtime mode
        ChartSetupPenFakeData()

        'refreash chart
        If RefreshChart Then m_ChartControl.Refresh()

        ' Node info is rebuilt only in runtime and only when the caller says the pens changed.
        If PensChanged And m_InRuntime Then
            'refresh node information
            SetNetworkNodeInfoCollection()
        End If

        'refreash chart data in runtime mode
        If RefreshData And m_InRuntime Then
            'clear data
            ChartSetupClearData()
            'refresh chart data
            RefreshAllChartData(False)
        End If

    End Sub

    ''' <summary>
    ''' Writes preview data only outside history and load-trend-data modes, and only when not in
    ''' runtime. In runtime the per-pen branch still re-applies the custom-axis mapping. Each series
    ''' gets one full sine period across the time frame. For example, with TimeFrame 60 and
    ''' SampleRate 1 there are 60 points, one second apart, starting 60 seconds ago.
    ''' </summary>
    Private Sub ChartSetupPenFakeData()
        'create some fake data to hilite the tag data selection
        Dim TempValue As Double
        Dim TempDateTime As DateTime
        Dim CurrentPen As ClassPen
        Dim PenIndex As Integer
        Dim PointIndex As Integer

        'add some dummy fake data, only when not in history or load trend data mode
        If Not m_InHistoryMode Then
            If Not m_InLoadTrendDataMode Then

                ' The start time is the current time minus TimeFrame seconds, converted to ticks,
                ' so the preview ends near the current time.
                Dim timeStartStamp As DateTime = Now.AddTicks(CLng(-m_ChartParameters.ChartRates.TimeFrame * TimeSpan.TicksPerSecond))
                ' CInt rounds the point count. For example, a TimeFrame of 10 with a SampleRate of
                ' 3 gives 3.33, which becomes 3 points.
                Dim NumberOfSamplePoints As Integer = CInt(m_ChartParameters.ChartRates.TimeFrame / m_ChartParameters.ChartRates.SampleRate)

                ' With no configured pens, the hidden placeholder series from ChartSetupPens is
                ' filled and scaled to the chart's Y axis range.
                If m_ChartParameters.Pens.GetLength(0) < 1 Then
                    'get series
                    Dim CurrentSeries As NLineSeries = m_Chart.Series(0)

                    'reset chart arrays
                    If Not m_InRuntime Then

                        ' Both arrays are cleared first so repeated calls replace the preview
                        ' instead of adding to it.
                        CurrentSeries.Values.Clear()
                        CurrentSeries.XValues.Clear()

                        'create some new dates
                        TempDateTime = timeStartStamp
                        ' The phase PointIndex * SampleRate / TimeFrame * 2π runs from 0 to nearly
                        ' 2π, and (sin + 1) / 2 maps it into 0 to 1. For example, with 60 points,
                        ' index 15 gives sin(π/2) = 1, so the value is 1.
                        For PointIndex = 0 To NumberOfSamplePoints - 1
                            'get sine value
                            TempValue = (Math.Sin(PointIndex * m_ChartParameters.ChartRates.SampleRate / m_ChartParameters.ChartRates.TimeFrame * (System.Math.PI * 2)) + 1) / 2
                            ' Scales the 0-to-1 value into the axis range. With RangeLow 0 and
                            ' RangeHigh 100, index 15 gives 100 and index 0 gives 50.
                            TempValue *= (m_ChartParameters.YAxis.RangeHigh - m_ChartParameters.YAxis.RangeLow)
                            TempValue += m_ChartParameters.YAxis.RangeLow

                            'get date time
                            CurrentSeries.XValues.Add(TempDateTime.ToOADate)
                            ' Moves the timestamp on by one SampleRate period, so the X spacing
                            ' matches the spacing used in the sine phase.
                            TempDateTime = TempDateTime.AddTicks(CLng(m_ChartParameters.ChartRates.SampleRate * TimeSpan.TicksPerSecond))

                            'add value
                            CurrentSeries.Values.Add(TempValue)
                        Next PointIndex
                    End If
                Else
                    ' Series(PenIndex) depends on ChartSetupPens having made one series per
                    ' configured pen in the same order. Load-trend-data mode is excluded above, so
                    ' both use m_ChartParameters.Pens.
                    For PenIndex = 0 To m_ChartParameters.Pens.GetLength(0) - 1
                        CurrentPen = m_ChartParameters.Pens(PenIndex)

                        'get series
                        Dim CurrentSeries As NLineSeries = m_Chart.Series(PenIndex)

                        'reset chart arrays
                        If Not m_InRuntime Then

                            CurrentSeries.Values.Clear()
                            CurrentSeries.XValues.Clear()

                            'create some new dates
                            TempDateTime = timeStartStamp
                            For PointIndex = 0 To NumberOfSamplePoints - 1
                                'get sine value
                                TempValue = (Math.Sin(PointIndex * m_ChartParameters.ChartRates.SampleRate / m_ChartParameters.ChartRates.TimeFrame * (System.Math.PI * 2)) + 1) / 2
                                ' Each pen is scaled to its own YAxisRangeLow and YAxisRangeHigh
                                ' instead of the chart axis range.
                                TempValue *= (CurrentPen.YAxisRangeHigh - CurrentPen.YAxisRangeLow)
                                TempValue += CurrentPen.YAxisRangeLow

                                'get date time
                                CurrentSeries.XValues.Add(TempDateTime.ToOADate)
                                TempDateTime = TempDateTime.AddTicks(CLng(m_ChartParameters.ChartRates.SampleRate * TimeSpan.TicksPerSecond))

                                'add value
                                CurrentSeries.Values.Add(TempValue)
                            Next PointIndex
                        End If

                        ' Repeats the axis mapping from ChartSetupPens, so the result is the same.
                        ' This runs even in runtime, where no points are written.
                        If (m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges) Or _
                           (m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedAbsolute) Or _
                           (m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedAutoScale) Or _
                           (m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedPercentOfPenRanges) Then
                            CurrentSeries.DisplayOnAxis(StandardAxis.PrimaryY, False)
                            CurrentSeries.DisplayOnAxis(CurrentPen.CustomAxisId, True)
                        End If
                    Next PenIndex
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Empties every series' points. It also empties each legend list but keeps its key, so the
    ''' key-to-pen match survives. Finally it stamps every non-null node info with the current time.
    ''' </summary>
    Private Sub ChartSetupClearData()
        Dim PenIndex As Integer

        'clear all current chart series data
        For PenIndex = 0 To m_Chart.Series.Count - 1
            ' Each series is cast to NLineSeries; ChartSetupPens only ever adds line series.
            Dim CurrentSeries As NLineSeries = m_Chart.Series(PenIndex)
            CurrentSeries.Values.Clear()
            CurrentSeries.XValues.Clear()
        Next PenIndex

        'clear data from legend hashtable and arrays
        SyncLock m_DataValuesForLegendHashtable.SyncRoot
            Dim CurrentArrayList As ArrayList
            ' Lists are cleared in place rather than removed, so later code can still look up a
            ' list for every pen index.
            For Each CurrentArrayList In m_DataValuesForLegendHashtable.Values
                CurrentArrayList.Clear()
            Next
        End SyncLock

        'clear network node information
        Dim NodeInfo As ClassNetworkNodeInfo
        ' Node infos are walked by position, and entries that are Nothing are skipped.
        For PenIndex = 0 To colNetworkNodeInfo.Count - 1
            NodeInfo = colNetworkNodeInfo.GetByIndex(PenIndex)
            If Not NodeInfo Is Nothing Then NodeInfo.LastUpdateTrendDateTime = Now
        Next PenIndex

    End Sub

    Private Sub ChartSetupViewAxisDepthNumbers(ByVal RefreshChart As Boolean)

        ' Shows or hides the depth axis labels to match the setting.
        m_Chart.Axis(StandardAxis.Depth).Visible = m_ChartParameters.Views.ViewAxisDepthNumbers

        'refreash chart
        If RefreshChart Then m_ChartControl.Refresh()

    End Sub

    ''' <summary>
    ''' Maps the view setting onto a Nevron predefined projection; any value not listed falls back
    ''' to Orthogonal through Case Else.
    ''' </summary>
    Private Sub ChartSetupPerspectiveView(ByVal RefreshChart As Boolean)

        'setup view type
        Select Case m_ChartParameters.Views.PerspectiveView
            Case PerspectiveViewTypes.Orthogonal
                m_Chart.Projection.SetPredefinedProjection(PredefinedProjection.Orthogonal)

            Case PerspectiveViewTypes.OrthogonalElevated
                m_Chart.Projection.SetPredefinedProjection(PredefinedProjection.OrthogonalElevated)

            Case PerspectiveViewTypes.OrthogonalHalf
                m_Chart.Projection.SetPredefinedProjection(PredefinedProjection.OrthogonalHalf)

            Case PerspectiveViewTypes.OrthogonalHalfElevated
                m_Chart.Projection.SetPredefinedProjection(PredefinedProjection.OrthogonalHalfElevated)

            Case PerspectiveViewTypes.OrthogonalHalfHorizontalLeft
                m_Chart.Projection.SetPredefinedProjection(PredefinedProjection.OrthogonalHalfHorizontalLeft)

            Case PerspectiveViewTypes.OrthogonalHalfHorizontalRight
                m_Chart.Projection.SetPredefinedProjection(PredefinedProjection.OrthogonalHalfHorizontalRight)

            Case PerspectiveViewTypes.OrthogonalHalfRotated
                m_Chart.Projection.SetPredefinedProjection(PredefinedProjection.OrthogonalHalfRotated)

            Case PerspectiveViewTypes.OrthogonalHorizontalLeft
                m_Chart.Projection.SetPredefinedProjection(PredefinedProjection.OrthogonalHorizontalLeft)

            Case PerspectiveViewTypes.OrthogonalHorizontalRight
                m_Chart.Projection.SetPredefinedProjection(PredefinedProjection.OrthogonalHorizontalRight)

            Case PerspectiveViewTypes.OrthogonalTop
                m_Chart.Projection.SetPredefinedProjection(PredefinedProjection.OrthogonalTop)

            Case PerspectiveViewTypes.Perspective
                m_Chart.Projection.SetPredefinedProjection(PredefinedProjection.Perspective)

            Case PerspectiveViewTypes.PerspectiveElevated
                m_Chart.Projection.SetPredefinedProjection(PredefinedProjection.PerspectiveElevated)

            Case PerspectiveViewTypes.PerspectiveHorizontalLeft
                m_Chart.Projection.SetPredefinedProjection(PredefinedProjection.PerspectiveHorizontalLeft)

            Case PerspectiveViewTypes.PerspectiveHorizontalRight
                m_Chart.Projection.SetPredefinedProjection(PredefinedProjection.PerspectiveHorizontalRight)

            Case PerspectiveViewTypes.PerspectiveRotated
                m_Chart.Projection.SetPredefinedProjection(PredefinedProjection.PerspectiveRotated)

            Case PerspectiveViewTypes.PerspectiveTilted
                m_Chart.Projection.SetPredefinedProjection(PredefinedProjection.PerspectiveTilted)

            Case Else
                m_Chart.Projection.SetPredefinedProjection(PredefinedProjection.Orthogonal)

        End Select

        'refreash chart
        If RefreshChart Then m_ChartControl.Refresh()

    End Sub

    ''' <summary>
    ''' The depth never goes below 0.0001. For example, a setting of 0 or a negative number becomes
    ''' 0.0001, while 25 stays 25.
    ''' </summary>
    Private Sub ChartSetupPerspectiveDepth(ByVal RefreshChart As Boolean)

        'setup view perspective
        If m_ChartParameters.Views.PerspectiveDepth < 0.0001 Then
            m_Chart.Depth = 0.0001F
        Else
            m_Chart.Depth = CSng(m_ChartParameters.Views.PerspectiveDepth)
        End If

        'refreash chart
        If RefreshChart Then m_ChartControl.Refresh()

    End Sub

    ''' <summary>
    ''' None turns lighting off and sets the None model. Each other listed value turns lighting on
    ''' with the matching preset. A value matching no case leaves the current light model unchanged.
    ''' </summary>
    Private Sub ChartSetupLighting(ByVal RefreshChart As Boolean)

        'setup lighting
        Select Case m_ChartParameters.Views.Lighting

            Case LightingTypes.None
                m_Chart.LightModel.EnableLighting = False

                m_Chart.LightModel.SetPredefinedLightModel(PredefinedLightModel.None)

            Case LightingTypes.MetallicLustre
                m_Chart.LightModel.EnableLighting = True

                m_Chart.LightModel.SetPredefinedLightModel(PredefinedLightModel.MetallicLustre)

            Case LightingTypes.NorthernLights
                m_Chart.LightModel.EnableLighting = True

                m_Chart.LightModel.SetPredefinedLightModel(PredefinedLightModel.NorthernLights)

            Case LightingTypes.ShinyFrontal
                m_Chart.LightModel.EnableLighting = True

                m_Chart.LightModel.SetPredefinedLightModel(PredefinedLightModel.ShinyFrontal)

            Case LightingTypes.ShinyTopLeft
                m_Chart.LightModel.EnableLighting = True

                m_Chart.LightModel.SetPredefinedLightModel(PredefinedLightModel.ShinyTopLeft)

            Case LightingTypes.ShinyTopRight
                m_Chart.LightModel.EnableLighting = True

                m_Chart.LightModel.SetPredefinedLightModel(PredefinedLightModel.ShinyTopRight)

            Case LightingTypes.SoftFrontal
                m_Chart.LightModel.EnableLighting = True

                m_Chart.LightModel.SetPredefinedLightModel(PredefinedLightModel.SoftFrontal)

            Case LightingTypes.SoftTopLeft
                m_Chart.LightModel.EnableLighting = True

                m_Chart.LightModel.SetPredefinedLightModel(PredefinedLightModel.SoftTopLeft)

            Case LightingTypes.SoftTopRight
                m_Chart.LightModel.EnableLighting = True

                m_Chart.LightModel.SetPredefinedLightModel(PredefinedLightModel.SoftTopRight)

        End Select

        'refreash chart
        If RefreshChart Then m_ChartControl.Refresh()

    End Sub

    ''' <summary>
    ''' Margins are percentages of the parent. Right and bottom only shrink the size; left and top
    ''' also set the position.
    ''' </summary>
    Private Sub ChartSetupMargins(ByVal RefreshChart As Boolean)

        'setup chart background
        m_ChartControl.BackgroundStyle.FillStyle = New NColorFillStyle(m_ChartParameters.ChartMargins.MarginColor)

        Dim MarginLeft As Integer = m_ChartParameters.ChartMargins.Left
        Dim MarginRight As Integer = m_ChartParameters.ChartMargins.Right
        Dim MarginTop As Integer = m_ChartParameters.ChartMargins.Top
        Dim MarginBottom As Integer = m_ChartParameters.ChartMargins.Bottom

        ' The width is 100 minus both side margins, with a minimum of 1. For example, Left 60 and
        ' Right 50 give -10, which is raised to 1.
        Dim ChartWidth As Single = 100 - MarginLeft - MarginRight
        If ChartWidth < 1 Then ChartWidth = 1

        Dim ChartHeight As Single = 100 - MarginTop - MarginBottom
        If ChartHeight < 1 Then ChartHeight = 1

        'setup chart margins (dock panel)
        'make sure values are in range
        If MarginLeft + ChartWidth > 100 Then MarginLeft = CInt(100 - ChartWidth)
        ' Keeps the chart inside the parent. For example, Left 120 with Right 0 gives a width of
        ' 1, so Left is pulled back to 99; Left 60 with a width of 1 stays at 60.
        If MarginTop + ChartHeight > 100 Then MarginTop = CInt(100 - ChartHeight)

        'chart size and location
        m_Chart.Location = New NPointL(New NLength(CSng(MarginLeft), NRelativeUnit.ParentPercentage), New NLength(CSng(MarginTop), NRelativeUnit.ParentPercentage))
        ' The size is set in parent-percentage units, the same units as the location, so the chart
        ' stays in place when the control is resized.
        m_Chart.Size = New NSizeL(New NLength(ChartWidth, NRelativeUnit.ParentPercentage), New NLength(ChartHeight, NRelativeUnit.ParentPercentage))

        'refreash chart
        If RefreshChart Then m_ChartControl.Refresh()

    End Sub
#End Region

End Class
