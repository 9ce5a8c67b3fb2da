' Drags a data cursor line across the trend chart while the left mouse button is held, and shows
' in the chart legend the date/time and each pen's value at the sample under the pointer. The
' single MouseMove handler turns the pointer's X position into a 0–1 fraction of the plot area. It
' converts that fraction into a sample index for the active data source: history, loaded trend
' data, or live chart rates. When paging is on, it rescales the index through the page's position
' inside the full view range. The index then gives a timestamp, taken from the first series or
' from a start time plus index times sample rate, and per-pen values stored in
' m_DataValuesForLegendHashtable. Two cursors share the legend, and m_LastLegendText and
' m_LastLegendText2 keep the texts last shown for each so the primary's text comes before the
' secondary's.
Option Strict On
Option Explicit On 

Imports OPCAutomation
Imports Nevron.Chart
Imports Nevron.Chart.WinForm
Imports System.Drawing.Drawing2D
Imports Nevron.ChartWizard
Imports C1.Win.C1FlexGrid
Imports Nevron.GraphicsCore
Imports OPCSystemsBrowseComputers
Imports Nevron.UI.WinForm.Chart
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports OPCSystems.Interfaces
Imports OPCSystems.OPC.Preferences.Chart.HDA
Imports OPCSystems.Interfaces.Raw.Historical
Imports OPCSystems.Common.Historical
Imports Microsoft.Win32

Partial Public Class OPCTrendControl
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"

#Region "Properties"

#End Region

    'Variables below used to implement mouse move legend data values display

    'Used when ReturnFullHistory = True in DA History

    'Used when ReturnFullHistory = True in DA History or ReturnAllPointsForEachChart (when there are multiple pens for a chart)

#End Region

    ''' <summary>
    ''' Runs on every mouse move over the chart control but works only while a cursor drag is in
    ''' progress. Its results go into the active cursor line's Value, the legend cells and the two
    ''' last-text arrays, and then the chart is repainted.
    ''' </summary>
    Private Sub m_ChartControl_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles m_ChartControl.MouseMove
        ' XDiff and XDiff2 hold the start and end of the paged window as fractions of the full
        ' view range. They are set only when paging is enabled and otherwise keep these values,
        ' which leave a fraction unchanged.
        Dim XDiff As Double = 0
        Dim XDiff2 As Double = 1
        Dim PagingView As Boolean = False
        Dim ChartLeft As Integer
        Dim ChartRight As Integer
        Dim X As Integer
        ' LineDataSample is the index the pointer selects. It is bounded to the sample range below
        ' and used both for the timestamp and for every pen's value.
        Dim LineDataSample As Integer
        Dim i As Integer
        Dim j As Integer
        Dim cellData As NLegendItemCellData = Nothing
        Dim strLegend As String

        ' VB evaluates Is before Not and And before Or. So this requires: either cursor mode on,
        ' the left button down, the line object of the active cursor not Nothing (the first one
        ' when m_dataCursorModePrimary, otherwise the second), and m_LastXDateTimeSet. And/Or do
        ' not short-circuit, so every operand is evaluated.
        If (m_dataCursorMode Or m_dataCursorMode2) And e.Button = System.Windows.Forms.MouseButtons.Left _
                And (m_dataCursorModePrimary And Not m_constantLineDataCursor Is Nothing _
                Or Not m_dataCursorModePrimary And Not m_constantLineDataCursor2 Is Nothing) And m_LastXDateTimeSet Then
            If m_InHistoryMode = True Then
                ' A rate of zero or less would divide by zero in TimeFrame / SampleRate below,
                ' unless full history replaces the rate with a count.
                If m_HistorySampleRate <= 0 AndAlso Not m_ReturnFullHistorySelected Then Exit Sub
                ' This check applies whether or not full history is selected, so a full-history
                ' count below 1 ignores the move in rate-based history too.
                If m_ReturnFullHistorySampleCount < 1 Then Exit Sub
            End If

            ' Same guards for loaded trend data, using its own rate, full-history flag and count.
            If m_InLoadTrendDataMode = True Then
                If m_InLoadTrendDataSampleRate <= 0 AndAlso Not m_InLoadTrendDataReturnFullHistory Then Exit Sub
                If m_InLoadTrendDataReturnFullHistorySampleCount < 1 Then Exit Sub
            End If

            ' Local copy so the pointer can be pinned to the plot edges without touching the event
            ' args.
            X = e.X

            ' History-mode working values: the gaps between the requested start/end and the
            ' first/last returned full-history sample, the two spans, and their ratio.
            Dim HDAReturnFullHistoryFirstDateDiff As TimeSpan
            Dim HDAReturnFullHistoryLastDateDiff As TimeSpan
            Dim LastDateDiff As TimeSpan
            Dim FirstDateDiff As TimeSpan
            Dim HistorySpanToFullHistorySpanMillisecondsFactor As Double
            Dim DateDiff As Double

            ' Loaded-trend-data counterparts of the history values above.
            Dim TLDReturnFullHistoryFirstDateDiff As TimeSpan
            Dim TLDReturnFullHistoryLastDateDiff As TimeSpan
            Dim LoadTrendDataLastDateDiff As TimeSpan
            Dim LoadTrendDataFirstDateDiff As TimeSpan
            Dim LoadTrendDataSpanToFullHistorySpanMillisecondsFactor As Double
            Dim LoadTrendDataDateDiff As Double

            ' Offset of the snapped sample time from the start of the visible time window, used to
            ' place the cursor in history and full-history load modes.
            Dim ChartFirstDateDiff As TimeSpan

            ' The chart's location and size values are treated as percentages of the control
            ' width. For example, location 10 and width 80 on a 500-pixel control give a plot from
            ' pixel 50 to pixel 450.
            ChartLeft = CInt(m_Chart.Location.X.Value / 100 * Me.m_ChartControl.Width)

            ChartRight = CInt(Me.m_ChartControl.Width * ((m_Chart.Size.Width.Value + m_Chart.Location.X.Value) / 100))

            ' A zero or negative plot width would break the division two steps below, so the move
            ' is ignored.
            If ChartLeft >= ChartRight Then
                Exit Sub
            End If

            ' Dragging past either edge pins the cursor to that edge instead of ignoring the move.
            If X < ChartLeft Then X = ChartLeft
            If X > ChartRight Then X = ChartRight

            ' DateDiff first holds the pointer's fraction across the plot: with the plot above and
            ' X = 250, (250 - 50) / 400 = 0.5. The same variable is reused later for other
            ' fractions, an OLE date and pen values.
            DateDiff = X - ChartLeft
            DateDiff = DateDiff / (ChartRight - ChartLeft)
            ' Kept to 0..1 so every later scaling stays inside the axis range.
            If DateDiff < 0 Then
                DateDiff = 0
            End If

            If DateDiff > 1 Then
                DateDiff = 1
            End If

            ' PagingView can be Nothing. Only an enabled paging view makes the page range, rather
            ' than the view range, the visible window.
            If m_Chart.Axis(StandardAxis.PrimaryX).PagingView IsNot Nothing Then
                If m_Chart.Axis(StandardAxis.PrimaryX).PagingView.Enabled = True Then
                    PagingView = True
                End If
            End If


            ' Live data and loaded trend data without full history place the cursor straight at
            ' the pointer fraction, because their sample times come from a fixed rate. History and
            ' full-history loads place the cursor further down, on the actual time of the chosen
            ' sample.
            If m_InHistoryMode = False And (m_InLoadTrendDataMode = False OrElse (m_InLoadTrendDataMode = True AndAlso m_InLoadTrendDataReturnFullHistory = False)) Then
                If PagingView = True Then
                    If m_dataCursorModePrimary = True Then
                        ' Linear map of the fraction onto the page range: page 20..60 with
                        ' fraction 0.5 gives 20 + 40 * 0.5 = 40.
                        m_constantLineDataCursor.Value = ((m_Chart.Axis(StandardAxis.PrimaryX).PageRange.End - m_Chart.Axis(StandardAxis.PrimaryX).PageRange.Begin) * DateDiff) + m_Chart.Axis(StandardAxis.PrimaryX).PageRange.Begin
                    Else
                        m_constantLineDataCursor2.Value = ((m_Chart.Axis(StandardAxis.PrimaryX).PageRange.End - m_Chart.Axis(StandardAxis.PrimaryX).PageRange.Begin) * DateDiff) + m_Chart.Axis(StandardAxis.PrimaryX).PageRange.Begin
                    End If
                Else
                    ' Without paging, the whole view range is the visible window.
                    If m_dataCursorModePrimary = True Then
                        m_constantLineDataCursor.Value = ((m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.End - m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin) * DateDiff) + m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin
                    Else
                        m_constantLineDataCursor2.Value = ((m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.End - m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin) * DateDiff) + m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin
                    End If
                End If
            End If

            ' With paging, the visible page is a slice of the full view range, while the sample
            ' index counts across the full view. So the pointer fraction inside the page is
            ' rescaled into a fraction of the whole.
            If PagingView = True Then
                ' Example: view 0..100 and page 20..60 give XDiff = 20 / 100 = 0.2 and XDiff2 = 1
                ' - 40 / 100 = 0.6. A pointer fraction of 0.5 then maps to 0.4 * 0.5 + 0.2 = 0.4
                ' of the view range.
                XDiff = (m_Chart.Axis(StandardAxis.PrimaryX).PageRange.Begin - m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin) / (m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.End - m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin)
                XDiff2 = 1 - ((m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.End - m_Chart.Axis(StandardAxis.PrimaryX).PageRange.End) / (m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.End - m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin))
                If m_InHistoryMode = True Then
                    ' Full history is indexed by its sample count only when more than one sample
                    ' came back; otherwise the TimeFrame / SampleRate count is used.
                    If m_ReturnFullHistorySelected = True AndAlso m_ReturnFullHistorySampleCount > 1 Then
                        ' Positive values mean the returned samples start after the requested
                        ' start or end before the requested end, so they cover only part of the
                        ' axis.
                        HDAReturnFullHistoryFirstDateDiff = m_ReturnFullHistoryFirstDate.Subtract(m_HistoryStartDateTime)
                        HDAReturnFullHistoryLastDateDiff = m_HistoryEndDateTime.Subtract(m_ReturnFullHistoryLastDate)

                        ' With a gap at either end, the fraction of the requested span is
                        ' converted into a fraction of the returned span. With no gap, the
                        ' fraction is used as is.
                        If HDAReturnFullHistoryFirstDateDiff.TotalMilliseconds > 0 Or HDAReturnFullHistoryLastDateDiff.TotalMilliseconds > 0 Then
                            FirstDateDiff = m_HistoryEndDateTime.Subtract(m_HistoryStartDateTime)
                            LastDateDiff = m_ReturnFullHistoryLastDate.Subtract(m_ReturnFullHistoryFirstDate)

                            ' In this paging branch FirstDateDiff holds the requested span and
                            ' LastDateDiff the returned span, so the factor is returned span over
                            ' requested span.
                            HistorySpanToFullHistorySpanMillisecondsFactor = LastDateDiff.TotalMilliseconds / FirstDateDiff.TotalMilliseconds

                            ' Example: a 100-minute request with data from minute 10 to minute 60
                            ' gives a leading-gap fraction of 0.1 and a factor of 0.5. A fraction
                            ' of 0.3 then becomes (0.3 - 0.1) / 0.5 = 0.4.
                            DateDiff = (DateDiff - HDAReturnFullHistoryFirstDateDiff.TotalMilliseconds / FirstDateDiff.TotalMilliseconds) / HistorySpanToFullHistorySpanMillisecondsFactor
                            ' Pointer positions over a gap clamp to the first or last returned
                            ' sample.
                            If DateDiff < 0 Then
                                DateDiff = 0
                            End If
                            If DateDiff > 1 Then
                                DateDiff = 1
                            End If

                            ' The remapped fraction goes through the page mapping and is
                            ' multiplied by the sample count, and CInt rounds to the nearest
                            ' integer. With the values above and 200 samples, (0.4 * 0.4 + 0.2) *
                            ' 200 = 72.
                            LineDataSample = CInt((((XDiff2 - XDiff) * DateDiff) + XDiff) * m_ReturnFullHistorySampleCount)
                        Else
                            LineDataSample = CInt((((XDiff2 - XDiff) * DateDiff) + XDiff) * m_ReturnFullHistorySampleCount)
                        End If
                    Else
                        ' Rate-based history has TimeFrame / SampleRate samples, e.g. 600 / 2 =
                        ' 300, so a page-mapped fraction of 0.4 selects index 120.
                        LineDataSample = CInt((((XDiff2 - XDiff) * DateDiff) + XDiff) * (m_HistoryTimeFrame / m_HistorySampleRate))
                    End If
                Else
                    ' Loaded trend data follows the same three cases with its own dates, counts
                    ' and rates. It keeps the remapped fraction in LoadTrendDataDateDiff and
                    ' leaves DateDiff as the pointer fraction.
                    If m_InLoadTrendDataMode = True Then
                        If m_InLoadTrendDataReturnFullHistory = True AndAlso m_InLoadTrendDataReturnFullHistorySampleCount > 1 Then
                            TLDReturnFullHistoryFirstDateDiff = m_InLoadTrendDataReturnFullHistoryFirstDate.Subtract(m_LoadTrendDataStartDateTime)
                            TLDReturnFullHistoryLastDateDiff = m_LoadTrendDataEndDateTime.Subtract(m_InLoadTrendDataReturnFullHistoryLastDate)

                            If TLDReturnFullHistoryFirstDateDiff.TotalMilliseconds > 0 Or TLDReturnFullHistoryLastDateDiff.TotalMilliseconds > 0 Then
                                LoadTrendDataLastDateDiff = m_LoadTrendDataEndDateTime.Subtract(m_LoadTrendDataStartDateTime)
                                ' Here LoadTrendDataLastDateDiff holds the requested span and
                                ' LoadTrendDataFirstDateDiff the returned span.
                                LoadTrendDataFirstDateDiff = m_InLoadTrendDataReturnFullHistoryLastDate.Subtract(m_InLoadTrendDataReturnFullHistoryFirstDate)

                                LoadTrendDataSpanToFullHistorySpanMillisecondsFactor = LoadTrendDataFirstDateDiff.TotalMilliseconds / LoadTrendDataLastDateDiff.TotalMilliseconds

                                LoadTrendDataDateDiff = (DateDiff - TLDReturnFullHistoryFirstDateDiff.TotalMilliseconds / LoadTrendDataLastDateDiff.TotalMilliseconds) / LoadTrendDataSpanToFullHistorySpanMillisecondsFactor
                                If LoadTrendDataDateDiff < 0 Then
                                    LoadTrendDataDateDiff = 0
                                End If
                                If LoadTrendDataDateDiff > 1 Then
                                    LoadTrendDataDateDiff = 1
                                End If

                                LineDataSample = CInt((((XDiff2 - XDiff) * LoadTrendDataDateDiff) + XDiff) * m_InLoadTrendDataReturnFullHistorySampleCount)
                            Else
                                LineDataSample = CInt((((XDiff2 - XDiff) * DateDiff) + XDiff) * m_InLoadTrendDataReturnFullHistorySampleCount)
                            End If
                        Else
                            LineDataSample = CInt((((XDiff2 - XDiff) * DateDiff) + XDiff) * (m_LoadTrendDataTimeFrame / m_InLoadTrendDataSampleRate))
                        End If
                    Else
                        ' Live data uses the time frame and sample rate configured in the chart
                        ' parameters.
                        LineDataSample = CInt((((XDiff2 - XDiff) * DateDiff) + XDiff) * (m_ChartParameters.ChartRates.TimeFrame / m_ChartParameters.ChartRates.SampleRate))
                    End If
                End If
            Else
                ' Without paging, the fraction maps straight to an index. The full-history remap
                ' matches the paging one, except that here FirstDateDiff holds the returned span
                ' and LastDateDiff the requested span.
                If m_InHistoryMode = True Then
                    If m_ReturnFullHistorySelected = True AndAlso m_ReturnFullHistorySampleCount > 1 Then
                        HDAReturnFullHistoryFirstDateDiff = m_ReturnFullHistoryFirstDate.Subtract(m_HistoryStartDateTime)
                        HDAReturnFullHistoryLastDateDiff = m_HistoryEndDateTime.Subtract(m_ReturnFullHistoryLastDate)

                        If HDAReturnFullHistoryFirstDateDiff.TotalMilliseconds > 0 Or HDAReturnFullHistoryLastDateDiff.TotalMilliseconds > 0 Then
                            LastDateDiff = m_HistoryEndDateTime.Subtract(m_HistoryStartDateTime)
                            FirstDateDiff = m_ReturnFullHistoryLastDate.Subtract(m_ReturnFullHistoryFirstDate)

                            HistorySpanToFullHistorySpanMillisecondsFactor = FirstDateDiff.TotalMilliseconds / LastDateDiff.TotalMilliseconds

                            DateDiff = (DateDiff - HDAReturnFullHistoryFirstDateDiff.TotalMilliseconds / LastDateDiff.TotalMilliseconds) / HistorySpanToFullHistorySpanMillisecondsFactor
                            If DateDiff < 0 Then
                                DateDiff = 0
                            End If
                            If DateDiff > 1 Then
                                DateDiff = 1
                            End If

                            ' Example: a fraction of 0.4 of 200 returned samples gives index 80.
                            LineDataSample = CInt(DateDiff * m_ReturnFullHistorySampleCount)
                        Else
                            LineDataSample = CInt(DateDiff * m_ReturnFullHistorySampleCount)
                        End If
                    Else
                        ' Example: a fraction of 0.5 with time frame 600 and rate 2 gives index
                        ' 150.
                        LineDataSample = CInt(DateDiff * (m_HistoryTimeFrame / m_HistorySampleRate))
                    End If
                Else
                    If m_InLoadTrendDataMode = True Then
                        If m_InLoadTrendDataReturnFullHistory = True AndAlso m_InLoadTrendDataReturnFullHistorySampleCount > 1 Then
                            TLDReturnFullHistoryFirstDateDiff = m_InLoadTrendDataReturnFullHistoryFirstDate.Subtract(m_LoadTrendDataStartDateTime)
                            TLDReturnFullHistoryLastDateDiff = m_LoadTrendDataEndDateTime.Subtract(m_InLoadTrendDataReturnFullHistoryLastDate)

                            If TLDReturnFullHistoryFirstDateDiff.TotalMilliseconds > 0 Or TLDReturnFullHistoryLastDateDiff.TotalMilliseconds > 0 Then
                                LoadTrendDataLastDateDiff = m_LoadTrendDataEndDateTime.Subtract(m_LoadTrendDataStartDateTime)
                                LoadTrendDataFirstDateDiff = m_InLoadTrendDataReturnFullHistoryLastDate.Subtract(m_InLoadTrendDataReturnFullHistoryFirstDate)

                                LoadTrendDataSpanToFullHistorySpanMillisecondsFactor = LoadTrendDataFirstDateDiff.TotalMilliseconds / LoadTrendDataLastDateDiff.TotalMilliseconds

                                ' Same remap as in history mode, using the loaded data's requested
                                ' and returned spans.
                                LoadTrendDataDateDiff = (DateDiff - TLDReturnFullHistoryFirstDateDiff.TotalMilliseconds / LoadTrendDataLastDateDiff.TotalMilliseconds) / LoadTrendDataSpanToFullHistorySpanMillisecondsFactor
                                If LoadTrendDataDateDiff < 0 Then
                                    LoadTrendDataDateDiff = 0
                                End If
                                If LoadTrendDataDateDiff > 1 Then
                                    LoadTrendDataDateDiff = 1
                                End If

                                LineDataSample = CInt(LoadTrendDataDateDiff * m_InLoadTrendDataReturnFullHistorySampleCount)
                            Else
                                LineDataSample = CInt(DateDiff * m_InLoadTrendDataReturnFullHistorySampleCount)
                            End If
                        Else
                            LineDataSample = CInt(DateDiff * (m_LoadTrendDataTimeFrame / m_InLoadTrendDataSampleRate))
                        End If
                    Else
                        ' Live data: index = fraction × chart TimeFrame / SampleRate.
                        LineDataSample = CInt(DateDiff * (m_ChartParameters.ChartRates.TimeFrame / m_ChartParameters.ChartRates.SampleRate))
                    End If
                End If
            End If

            ' Lower bound; the upper bound depends on the mode below.
            If LineDataSample < 0 Then LineDataSample = 0

            ' Full-history indexes are bounded to count - 1, the last valid position. Rate-based
            ' indexes are bounded to TimeFrame / SampleRate itself, so the index can equal that
            ' quotient; the lookups below check list lengths before reading.
            If m_InHistoryMode = True Then
                If m_ReturnFullHistorySelected = True Then
                    If LineDataSample >= m_ReturnFullHistorySampleCount Then LineDataSample = m_ReturnFullHistorySampleCount - 1
                Else
                    If LineDataSample > m_HistoryTimeFrame / m_HistorySampleRate Then LineDataSample = CInt(m_HistoryTimeFrame / m_HistorySampleRate)
                End If
            Else
                If m_InLoadTrendDataMode = True Then
                    If m_InLoadTrendDataReturnFullHistory = True Then
                        If LineDataSample >= m_InLoadTrendDataReturnFullHistorySampleCount Then LineDataSample = m_InLoadTrendDataReturnFullHistorySampleCount - 1
                    Else
                        If LineDataSample > m_LoadTrendDataTimeFrame / m_InLoadTrendDataSampleRate Then LineDataSample = CInt(m_LoadTrendDataTimeFrame / m_InLoadTrendDataSampleRate)
                    End If
                Else
                    If LineDataSample > m_ChartParameters.ChartRates.TimeFrame / m_ChartParameters.ChartRates.SampleRate Then LineDataSample = CInt(m_ChartParameters.ChartRates.TimeFrame / m_ChartParameters.ChartRates.SampleRate)
                End If
            End If

            Dim aSeries As NLineSeries
            Dim CurrentDateTime As Date
            Dim TailoredCurrentDateTimeDiff As TimeSpan
            Dim TailoredCurrentDateTimeTotalMilliseconds As Double
            Dim TailoredCurrentDateTimeTimeGroupMillisecondSpan As Double
            Dim TailoredStartDateTime As Date
            ' History mode reads the timestamp from the first series' X values, converting them
            ' from OLE Automation dates. This makes the cursor land on a stored sample rather than
            ' under the pointer.
            If m_InHistoryMode = True Then
                If m_Chart.Series.Count < 1 Then Exit Sub
                aSeries = CType(m_Chart.Series(0), NLineSeries)
                ' If the first series has no point at this index, the move ends with no legend or
                ' cursor update.
                If aSeries.XValues.Count <= LineDataSample Then Exit Sub
                DateDiff = CDbl(aSeries.XValues(LineDataSample))
                CurrentDateTime = Date.FromOADate(DateDiff)
                ' With paging, the visible time window starts XDiff of the way through the
                ' requested span and lasts (XDiff2 - XDiff) of it. Example: a 100-minute span with
                ' 0.2 and 0.6 gives a window from minute 20 lasting 40 minutes, so a sample at
                ' minute 36 yields (36 - 20) / 40 = 0.4.
                If PagingView = True Then
                    TailoredCurrentDateTimeDiff = m_HistoryEndDateTime.Subtract(m_HistoryStartDateTime)
                    TailoredCurrentDateTimeTotalMilliseconds = TailoredCurrentDateTimeDiff.TotalMilliseconds
                    TailoredCurrentDateTimeTimeGroupMillisecondSpan = (XDiff2 - XDiff) * TailoredCurrentDateTimeTotalMilliseconds
                    TailoredStartDateTime = m_HistoryStartDateTime.AddMilliseconds(TailoredCurrentDateTimeTotalMilliseconds * XDiff)
                    ChartFirstDateDiff = CurrentDateTime.Subtract(TailoredStartDateTime)
                    DateDiff = (ChartFirstDateDiff.TotalMilliseconds) / (TailoredCurrentDateTimeTimeGroupMillisecondSpan)
                Else
                    ' Without paging, the fraction is the sample time's offset over the whole
                    ' requested span.
                    TailoredCurrentDateTimeDiff = m_HistoryEndDateTime.Subtract(m_HistoryStartDateTime)
                    ChartFirstDateDiff = CurrentDateTime.Subtract(m_HistoryStartDateTime)
                    DateDiff = (ChartFirstDateDiff.TotalMilliseconds) / (TailoredCurrentDateTimeDiff.TotalMilliseconds)
                End If
                ' Keeps the cursor inside the visible range when the sample time falls outside it.
                If DateDiff < 0 Then
                    DateDiff = 0
                End If
                If DateDiff > 1 Then
                    DateDiff = 1
                End If
                ' Places the cursor with the same linear range mapping used for live data, now
                ' with the snapped fraction.
                If PagingView = True Then
                    If m_dataCursorModePrimary = True Then
                        m_constantLineDataCursor.Value = ((m_Chart.Axis(StandardAxis.PrimaryX).PageRange.End - m_Chart.Axis(StandardAxis.PrimaryX).PageRange.Begin) * DateDiff) + m_Chart.Axis(StandardAxis.PrimaryX).PageRange.Begin
                    Else
                        m_constantLineDataCursor2.Value = ((m_Chart.Axis(StandardAxis.PrimaryX).PageRange.End - m_Chart.Axis(StandardAxis.PrimaryX).PageRange.Begin) * DateDiff) + m_Chart.Axis(StandardAxis.PrimaryX).PageRange.Begin
                    End If
                Else
                    If m_dataCursorModePrimary = True Then
                        m_constantLineDataCursor.Value = ((m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.End - m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin) * DateDiff) + m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin
                    Else
                        m_constantLineDataCursor2.Value = ((m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.End - m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin) * DateDiff) + m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin
                    End If
                End If
            Else
                ' Full-history loaded data snaps to a stored sample like history mode. Rate-based
                ' loaded data and live data instead compute the time from m_LastXDateTimeMin.
                If m_InLoadTrendDataMode = True Then
                    If m_InLoadTrendDataReturnFullHistory = True Then
                        If m_Chart.Series.Count < 1 Then Exit Sub
                        aSeries = CType(m_Chart.Series(0), NLineSeries)
                        If aSeries.XValues.Count <= LineDataSample Then Exit Sub
                        DateDiff = CDbl(aSeries.XValues(LineDataSample))
                        CurrentDateTime = Date.FromOADate(DateDiff)
                        If PagingView = True Then
                            TailoredCurrentDateTimeDiff = m_LoadTrendDataEndDateTime.Subtract(m_LoadTrendDataStartDateTime)
                            TailoredCurrentDateTimeTotalMilliseconds = TailoredCurrentDateTimeDiff.TotalMilliseconds
                            TailoredCurrentDateTimeTimeGroupMillisecondSpan = (XDiff2 - XDiff) * TailoredCurrentDateTimeTotalMilliseconds
                            TailoredStartDateTime = m_LoadTrendDataStartDateTime.AddMilliseconds(TailoredCurrentDateTimeTotalMilliseconds * XDiff)
                            ChartFirstDateDiff = CurrentDateTime.Subtract(TailoredStartDateTime)
                            DateDiff = (ChartFirstDateDiff.TotalMilliseconds) / (TailoredCurrentDateTimeTimeGroupMillisecondSpan)
                        Else
                            TailoredCurrentDateTimeDiff = m_LoadTrendDataEndDateTime.Subtract(m_LoadTrendDataStartDateTime)
                            ChartFirstDateDiff = CurrentDateTime.Subtract(m_LoadTrendDataStartDateTime)
                            DateDiff = (ChartFirstDateDiff.TotalMilliseconds) / (TailoredCurrentDateTimeDiff.TotalMilliseconds)
                        End If
                        If DateDiff < 0 Then
                            DateDiff = 0
                        End If
                        If DateDiff > 1 Then
                            DateDiff = 1
                        End If
                        If PagingView = True Then
                            If m_dataCursorModePrimary = True Then
                                m_constantLineDataCursor.Value = ((m_Chart.Axis(StandardAxis.PrimaryX).PageRange.End - m_Chart.Axis(StandardAxis.PrimaryX).PageRange.Begin) * DateDiff) + m_Chart.Axis(StandardAxis.PrimaryX).PageRange.Begin
                            Else
                                m_constantLineDataCursor2.Value = ((m_Chart.Axis(StandardAxis.PrimaryX).PageRange.End - m_Chart.Axis(StandardAxis.PrimaryX).PageRange.Begin) * DateDiff) + m_Chart.Axis(StandardAxis.PrimaryX).PageRange.Begin
                            End If
                        Else
                            If m_dataCursorModePrimary = True Then
                                m_constantLineDataCursor.Value = ((m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.End - m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin) * DateDiff) + m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin
                            Else
                                m_constantLineDataCursor2.Value = ((m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.End - m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin) * DateDiff) + m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin
                            End If
                        End If
                    Else
                        ' Index times the sample rate in seconds, converted to ticks: index 40 at
                        ' a 0.5-second rate adds 20 seconds to m_LastXDateTimeMin.
                        CurrentDateTime = m_LastXDateTimeMin.AddTicks(CLng(LineDataSample * m_InLoadTrendDataSampleRate * TimeSpan.TicksPerSecond))
                    End If
                Else
                    ' Same calculation for live data, using the chart's sample rate.
                    CurrentDateTime = m_LastXDateTimeMin.AddTicks(CLng(LineDataSample * m_ChartParameters.ChartRates.SampleRate * TimeSpan.TicksPerSecond))
                End If
            End If

            ' Legend item 0 is the header row that shows the cursor time. Pen rows start at item
            ' 1, which is why pen indexes address legend items directly and are reduced by one for
            ' pen and value lookups.
            cellData = CType(m_Legend.Data.Items(0), NLegendItemCellData)
            If Not cellData Is Nothing Then
                ' The primary cursor writes its own time and appends the second cursor's last
                ' time; the second cursor puts the primary's last time first. Either way the
                ' header reads primary then secondary, and slot 0 of each array keeps that
                ' cursor's latest time for the other to reuse.
                If m_dataCursorModePrimary = True Then
                    strLegend = CurrentDateTime.ToString(m_ChartParameters.XAxis.DateTimeFormat)
                    m_LastLegendText(0) = strLegend
                    If m_dataCursorMode2 = True Then
                        If m_LastLegendText2(0) <> "" Then
                            strLegend = strLegend & " " & m_LastLegendText2(0)
                        End If
                    End If
                Else
                    If m_LastLegendText(0) <> "" Then
                        strLegend = m_LastLegendText(0)
                        strLegend = strLegend & " " & CurrentDateTime.ToString(m_ChartParameters.XAxis.DateTimeFormat)
                    Else
                        strLegend = CurrentDateTime.ToString(m_ChartParameters.XAxis.DateTimeFormat)
                    End If
                    m_LastLegendText2(0) = CurrentDateTime.ToString(m_ChartParameters.XAxis.DateTimeFormat)
                End If
                cellData.Text = strLegend
            End If

            ' Number of groups to walk: history node entries, loaded-trend pen index arrays, or
            ' live node entries, matching the mode used above.
            Dim nodeInfoCount As Integer
            If m_InHistoryMode Then
                nodeInfoCount = colHistoryNetworkNodeInfo.Count
            Else
                If m_InLoadTrendDataMode Then
                    nodeInfoCount = m_LoadTrendDataPenIndexesArray.GetLength(0)
                Else
                    nodeInfoCount = colNetworkNodeInfo.Count
                End If
            End If
            Dim PenIndex As Integer
            Dim HistoryNetworkNodeInfo As ClassHistoryNetworkNodeInfo
            Dim NetworkNodeInfo As ClassNetworkNodeInfo
            Dim aPen As ClassPen
            Dim ExistsOn As Boolean
            Dim PenIndexesCount As Integer
            Dim MustShowQuestionMark As Boolean = False
            Dim PenLegendValues As Object
            ' SampleValue is not reset per pen. It is read only after MustShowQuestionMark has
            ' just been cleared by a successful lookup for the current pen.
            Dim SampleValue As Object = Nothing

            Dim LoadTrendDataPenIndexes() As Integer = Nothing

            ' Each group carries an array of 1-based pen indexes. Nothing entries in the history
            ' or live collections are skipped, while every loaded-trend group is processed.
            For j = 0 To nodeInfoCount - 1
                ExistsOn = False
                If m_InHistoryMode Then
                    HistoryNetworkNodeInfo = CType(colHistoryNetworkNodeInfo.GetByIndex(j), ClassHistoryNetworkNodeInfo)
                    If Not HistoryNetworkNodeInfo Is Nothing Then
                        ExistsOn = True
                    End If
                    NetworkNodeInfo = Nothing
                Else
                    If m_InLoadTrendDataMode Then
                        LoadTrendDataPenIndexes = CType(m_LoadTrendDataPenIndexesArray(j), Integer())
                        ExistsOn = True
                        HistoryNetworkNodeInfo = Nothing
                        NetworkNodeInfo = Nothing
                    Else
                        NetworkNodeInfo = CType(colNetworkNodeInfo.GetByIndex(j), ClassNetworkNodeInfo)
                        If Not NetworkNodeInfo Is Nothing Then
                            ExistsOn = True
                        End If
                        HistoryNetworkNodeInfo = Nothing
                    End If
                End If

                If ExistsOn Then
                    If m_InHistoryMode Then
                        PenIndexesCount = HistoryNetworkNodeInfo.PenIndexes.GetLength(0)
                    Else
                        If m_InLoadTrendDataMode Then
                            PenIndexesCount = LoadTrendDataPenIndexes.GetLength(0)
                        Else
                            PenIndexesCount = NetworkNodeInfo.PenIndexes.GetLength(0)
                        End If
                    End If
                    ' Value lists are read while holding the hashtable's SyncRoot, which excludes
                    ' other code that locks the same object while changing them.
                    SyncLock m_DataValuesForLegendHashtable.SyncRoot
                        For i = 0 To PenIndexesCount - 1
                            If m_InHistoryMode Then
                                PenIndex = HistoryNetworkNodeInfo.PenIndexes(i)
                            Else
                                If m_InLoadTrendDataMode Then
                                    PenIndex = LoadTrendDataPenIndexes(i)
                                Else
                                    PenIndex = NetworkNodeInfo.PenIndexes(i)
                                End If
                            End If

                            ' Index 0 is the header row and is skipped. A "?" is shown unless the
                            ' pen has a value list, the index falls inside it, and the stored item
                            ' is not Nothing.
                            If PenIndex > 0 Then
                                MustShowQuestionMark = True
                                ' Values are keyed by zero-based pen number, one below the legend
                                ' index.
                                If m_DataValuesForLegendHashtable.Contains(PenIndex - 1) Then
                                    PenLegendValues = m_DataValuesForLegendHashtable(PenIndex - 1)
                                    If LineDataSample < CType(PenLegendValues, ArrayList).Count Then
                                        SampleValue = CType(PenLegendValues, ArrayList).Item(LineDataSample)
                                        If SampleValue IsNot Nothing Then
                                            MustShowQuestionMark = False
                                        End If
                                    End If
                                End If

                                ' The pen's row is built from the enabled parts in this order: tag
                                ' path, description, value(s), units, joined by single spaces.
                                If Not m_Legend Is Nothing Then
                                    cellData = CType(m_Legend.Data.Items(PenIndex), NLegendItemCellData)
                                    If Not cellData Is Nothing Then
                                        If m_InLoadTrendDataMode = True Then
                                            ' Loaded trend data has its own pen list; otherwise
                                            ' the chart parameters' pens are used. Both are
                                            ' zero-based.
                                            aPen = m_LoadTrendDataPens(PenIndex - 1)
                                        Else
                                            aPen = m_ChartParameters.Pens(PenIndex - 1)
                                        End If
                                        If Not aPen Is Nothing Then
                                            strLegend = ""
                                            If m_ChartParameters.Legend.ShowTagNames Then
                                                strLegend = aPen.TagPath
                                            End If
                                            If m_ChartParameters.Legend.ShowDescriptions Then
                                                If strLegend.Length > 0 Then strLegend = strLegend & " "
                                                strLegend = strLegend & aPen.Description
                                            End If
                                            ' The active cursor's last-text array is grown so it
                                            ' has a slot for this pen, and ReDim Preserve keeps
                                            ' earlier entries. The other cursor's array is read
                                            ' only after a length check.
                                            If m_ChartParameters.Legend.ShowValues Then
                                                If m_dataCursorModePrimary Then
                                                    If m_LastLegendText.GetLength(0) <= PenIndex Then
                                                        ReDim Preserve m_LastLegendText(PenIndex)
                                                    End If
                                                Else
                                                    If m_LastLegendText2.GetLength(0) <= PenIndex Then
                                                        ReDim Preserve m_LastLegendText2(PenIndex)
                                                    End If
                                                End If

                                                If strLegend.Length > 0 Then strLegend = strLegend & " "

                                                ' For the second cursor, the primary cursor's last
                                                ' value for this pen is shown first.
                                                If m_dataCursorModePrimary = False Then
                                                    If m_LastLegendText.GetLength(0) > PenIndex Then
                                                        If m_LastLegendText(PenIndex) <> "" Then
                                                            strLegend = strLegend & m_LastLegendText(PenIndex) & " "
                                                        End If
                                                    End If
                                                End If

                                                ' The "?" is also stored as this cursor's last text,
                                                ' so the other cursor shows it too.
                                                If MustShowQuestionMark = True Then
                                                    strLegend = strLegend & "?"
                                                    If m_dataCursorModePrimary Then
                                                        m_LastLegendText(PenIndex) = "?"
                                                    Else
                                                        m_LastLegendText2(PenIndex) = "?"
                                                    End If
                                                Else
                                                    ' A value is only reached here when
                                                    ' MustShowQuestionMark is False, so SampleValue is
                                                    ' not Nothing. Doubles use the pen's
                                                    ' LegendValueFormat, or default formatting when it
                                                    ' is empty; any other type uses ToString.
                                                    If SampleValue.GetType Is GetType(System.Double) Then
                                                        ' DateDiff is reused here to hold the pen's numeric
                                                        ' value.
                                                        DateDiff = CDbl(SampleValue)
                                                        If aPen.LegendValueFormat = "" Then
                                                            strLegend = strLegend & DateDiff.ToString
                                                            If m_dataCursorModePrimary Then
                                                                m_LastLegendText(PenIndex) = DateDiff.ToString
                                                            Else
                                                                m_LastLegendText2(PenIndex) = DateDiff.ToString
                                                            End If
                                                        Else
                                                            strLegend = strLegend & DateDiff.ToString(aPen.LegendValueFormat)
                                                            If m_dataCursorModePrimary Then
                                                                m_LastLegendText(PenIndex) = DateDiff.ToString(aPen.LegendValueFormat)
                                                            Else
                                                                m_LastLegendText2(PenIndex) = DateDiff.ToString(aPen.LegendValueFormat)
                                                            End If
                                                        End If
                                                    Else
                                                        strLegend = strLegend & SampleValue.ToString
                                                        If m_dataCursorModePrimary Then
                                                            m_LastLegendText(PenIndex) = SampleValue.ToString
                                                        Else
                                                            m_LastLegendText2(PenIndex) = SampleValue.ToString
                                                        End If
                                                    End If
                                                End If

                                                ' When both modes are on, the primary cursor appends
                                                ' the second cursor's last value, keeping the
                                                ' primary-then-secondary order.
                                                If m_dataCursorModePrimary = True And m_dataCursorMode2 = True Then
                                                    If m_LastLegendText2.GetLength(0) > PenIndex Then
                                                        If m_LastLegendText2(PenIndex) <> "" Then
                                                            strLegend = strLegend & " " & m_LastLegendText2(PenIndex)
                                                        End If
                                                    End If
                                                End If
                                            End If

                                            If m_ChartParameters.Legend.ShowUnits Then
                                                If strLegend.Length > 0 Then strLegend = strLegend & " "
                                                strLegend = strLegend & aPen.Units
                                            End If
                                            cellData.Text = strLegend
                                        End If
                                    End If
                                End If
                            End If
                        Next i
                    End SyncLock
                End If
            Next j

            ' Repaints immediately so the moved cursor line and the new legend texts appear during
            ' the drag.
            m_ChartControl.Refresh()
        End If

    End Sub
End Class
