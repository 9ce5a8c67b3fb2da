' Turns the position of a vertical data cursor into a sample index, then writes that sample's date
' and each pen's value into the Nevron legend. It also switches the chart between data-cursor and
' data-zoom interaction. UpdateLegendFromDataCursorLocation follows the cursor that
' m_dataCursorModePrimary names, and the SetDataCursorMode overloads set that flag. It maps the
' cursor's time through the visible window of history, loaded trend data or the live chart, then
' reads values from m_DataValuesForLegendHashtable. Each cursor's last texts are kept in
' m_LastLegendText and m_LastLegendText2, so either cursor's update can show both. DataZoom turns
' both cursors off and installs paging views, range selections and zoom tools.
Imports System.Runtime.Serialization
Imports Nevron.Chart

Partial Public Class OPCTrendControl
    Inherits System.Windows.Forms.UserControl
    Implements ISerializable


    ''' <summary>
    ''' Runs only while a cursor mode is on, the active cursor's constant line exists and
    ''' m_LastXDateTimeSet is true. Otherwise it does nothing, and the chart is not refreshed
    ''' either. The steps are: cursor time, visible window, fraction of that window, sample index,
    ''' clamping, selected date, header item 0, and then one legend item per pen. Every early Return
    ''' leaves the legend text exactly as it was.
    ''' </summary>
    Private Sub UpdateLegendFromDataCursorLocation()
        Dim i As Integer
        Dim n As Integer
        Dim dblPageStartFraction As Double = 0
        Dim dblPageEndFraction As Double = 1

        Dim sampleValue As Object

        Dim bViewHasBeenPaged As Boolean = False

        ' The two mode flags are ORed, so either cursor being on is enough.
        ' m_dataCursorModePrimary picks which constant line must exist: the first cursor's line
        ' when true, the second's when false.
        If (m_dataCursorMode Or m_dataCursorMode2) And ((m_dataCursorModePrimary And (Not (m_constantLineDataCursor Is Nothing))) Or (Not m_dataCursorModePrimary And (Not (m_constantLineDataCursor2 Is Nothing)))) And m_LastXDateTimeSet Then
            ' And binds tighter than Or here. This returns when the rate is not positive without
            ' full history, or when m_ReturnFullHistorySampleCount is below 1 whatever the
            ' full-history flag is. Both tests sit ahead of the divisions by the rate and the
            ' count-based index math below.
            If m_InHistoryMode And (m_HistorySampleRate <= 0 And Not m_ReturnFullHistorySelected = True Or m_ReturnFullHistorySampleCount < 1) Then
                Return
            End If
            ' Same guard for loaded trend data, using its own sample rate, full-history flag and
            ' sample count.
            If m_InLoadTrendDataMode And (m_InLoadTrendDataSampleRate <= 0 And Not m_InLoadTrendDataReturnFullHistory = True Or m_InLoadTrendDataReturnFullHistorySampleCount < 1) Then
                Return
            End If


            Dim dtCursorDateTime As DateTime
            Try
                If m_dataCursorModePrimary Then
                    ' The marker value is an OLE Automation date in days. If FromOADate rejects
                    ' the value, the catch returns and the legend is left as it is.
                    dtCursorDateTime = DateTime.FromOADate(m_constantLineDataCursor.Value)

                Else
                    dtCursorDateTime = DateTime.FromOADate(m_constantLineDataCursor2.Value)
                End If

            Catch ex As Exception
                Return
            End Try
            ' Paging counts only when the primary X axis has a paging view and that view is
            ' enabled. DataZoom is where this file creates those views. Without paging the
            ' fractions stay 0 and 1 and the window is the whole time frame.
            If Not (m_Chart.Axis(StandardAxis.PrimaryX).PagingView Is Nothing) Then
                If m_Chart.Axis(StandardAxis.PrimaryX).PagingView.Enabled Then
                    bViewHasBeenPaged = True
                    ' These are the fractions of the full view range where the visible page starts
                    ' and ends. Example: view 0..100 with page 25..75 gives dblPageStartFraction 0.25
                    ' and dblPageEndFraction 0.75. A cursor halfway across the page then maps to
                    ' 0.5 * 0.5 + 0.25 = 0.5 of the full data.
                    dblPageStartFraction = (m_Chart.Axis(StandardAxis.PrimaryX).PageRange.Begin - m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin) / (m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.End - m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin)
                    dblPageEndFraction = 1.0 - (m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.End - m_Chart.Axis(StandardAxis.PrimaryX).PageRange.End) / (m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.End - m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin)
                End If
            End If

            Dim dtBeginDateTime As DateTime
            Dim dtEndDateTime As DateTime
            If m_InHistoryMode Then
                ' Without paging dblPageStartFraction and dblPageEndFraction are 0 and 1 and this
                ' window is the whole time frame after m_LastXDateTimeMin; with paging it is the
                ' visible page.
                dtBeginDateTime = m_LastXDateTimeMin.AddTicks(CLng(m_HistoryTimeFrame * TimeSpan.TicksPerSecond * dblPageStartFraction))
                dtEndDateTime = m_LastXDateTimeMin.AddTicks(CLng(m_HistoryTimeFrame * TimeSpan.TicksPerSecond * dblPageEndFraction))
            ElseIf m_InLoadTrendDataMode Then
                ' Loaded trend data uses m_LoadTrendDataTimeFrame; the live chart uses
                ' ChartRates.TimeFrame. All are seconds scaled to ticks. Example: a 60 s frame
                ' with start fraction 0.5 gives 60 * 10,000,000 * 0.5 = 300,000,000 ticks, 30 s
                ' after m_LastXDateTimeMin.
                dtBeginDateTime = m_LastXDateTimeMin.AddTicks(CLng(m_LoadTrendDataTimeFrame * TimeSpan.TicksPerSecond * dblPageStartFraction))
                dtEndDateTime = m_LastXDateTimeMin.AddTicks(CLng(m_LoadTrendDataTimeFrame * TimeSpan.TicksPerSecond * dblPageEndFraction))
            Else
                dtBeginDateTime = m_LastXDateTimeMin.AddTicks(CLng(m_ChartParameters.ChartRates.TimeFrame * TimeSpan.TicksPerSecond * dblPageStartFraction))
                dtEndDateTime = m_LastXDateTimeMin.AddTicks(CLng(m_ChartParameters.ChartRates.TimeFrame * TimeSpan.TicksPerSecond * dblPageEndFraction))
            End If

            ' Both tests are strict, so a cursor exactly on either end of the window still goes
            ' on. A cursor outside the window leaves the legend unchanged.
            If dtCursorDateTime > dtEndDateTime Then
                Return
            End If
            If dtCursorDateTime < dtBeginDateTime Then
                Return
            End If

            Dim tsSpan As TimeSpan
            Dim tsDiff As TimeSpan
            Dim dblCursorFraction As Double

            ' Example: window 10:00:00 to 10:10:00 with the cursor at 10:02:30 gives 150 / 600 =
            ' 0.25.
            tsSpan = dtEndDateTime.Subtract(dtBeginDateTime)
            tsDiff = dtCursorDateTime.Subtract(dtBeginDateTime)
            ' This is the fraction of the window where the cursor lies. The range checks above
            ' already keep it within 0..1, so the clamps only catch rounding.
            dblCursorFraction = tsDiff.TotalSeconds / tsSpan.TotalSeconds
            If dblCursorFraction < 0 Then
                dblCursorFraction = 0
            End If
            If dblCursorFraction > 1 Then
                dblCursorFraction = 1
            End If

            ' iSampleIndex is a position both in the per-pen value lists and in series 0's X
            ' values. The paged branches first place the page-relative fraction inside the whole
            ' range with (end - start) * f + start, then scale it by a sample count.
            Dim iSampleIndex As Integer
            If bViewHasBeenPaged Then
                If m_InHistoryMode Then
                    ' With full history the index scales by the number of samples actually
                    ' returned. If the returned data starts after or ends before the requested
                    ' range, the window fraction is re-expressed relative to the data's own span,
                    ' so the first and last samples sit at the data's real dates.
                    If m_ReturnFullHistorySelected And m_ReturnFullHistorySampleCount > 1 Then

                        Dim tsSpanDifferenceBegin As TimeSpan
                        Dim tsSpanDifferenceEnd As TimeSpan
                        tsSpanDifferenceBegin = m_ReturnFullHistoryFirstDate.Subtract(m_HistoryStartDateTime)
                        tsSpanDifferenceEnd = m_HistoryEndDateTime.Subtract(m_ReturnFullHistoryLastDate)

                        If tsSpanDifferenceBegin.TotalMilliseconds > 0 Or tsSpanDifferenceEnd.TotalMilliseconds > 0 Then
                            '' find value based on time difference using percentages
                            Dim tsSpanHist As TimeSpan
                            Dim tsSpanData As TimeSpan
                            Dim dblRatioOfDates As Double
                            Dim dblMSpercent As Double
                            tsSpanHist = m_HistoryEndDateTime.Subtract(m_HistoryStartDateTime)
                            tsSpanData = m_ReturnFullHistoryLastDate.Subtract(m_ReturnFullHistoryFirstDate)

                            ' Example: requested 0..100 min, data 10..90 min. Then the ratio is 80
                            ' / 100 = 0.8 and the lead is 10 / 100 = 0.1. A cursor at 0.2 gives
                            ' (0.2 - 0.1) / 0.8 = 0.125; a cursor below 0.1 clamps to the first
                            ' sample.
                            dblRatioOfDates = tsSpanData.TotalMilliseconds / tsSpanHist.TotalMilliseconds
                            dblMSpercent = (dblCursorFraction - (tsSpanDifferenceBegin.TotalMilliseconds / tsSpanHist.TotalMilliseconds)) / (dblRatioOfDates)
                            If dblMSpercent < 0 Then
                                dblMSpercent = 0
                            End If
                            If dblMSpercent > 1 Then
                                dblMSpercent = 1
                            End If
                            ' Paged: the remapped fraction is placed inside the page before
                            ' scaling. Example: page 0.25..0.75, dblMSpercent 0.5 and 100 samples
                            ' give (0.5 * 0.5 + 0.25) * 100 = 50.
                            iSampleIndex = CInt(((dblPageEndFraction - dblPageStartFraction) * dblMSpercent + dblPageStartFraction) * m_ReturnFullHistorySampleCount)


                        Else
                            ' The returned data covers the whole requested range, so the window
                            ' fraction maps straight onto the samples.
                            iSampleIndex = CInt(((dblPageEndFraction - dblPageStartFraction) * dblCursorFraction + dblPageStartFraction) * m_ReturnFullHistorySampleCount)
                        End If
                    Else
                        ' Without full history, the sample count comes from the time frame and the
                        ' sample rate, both in seconds. Example: 3600 s at 5 s per sample gives
                        ' 720. Full history with a single sample has no rate, and that sample is index 0.
                        iSampleIndex = If(m_ReturnFullHistorySelected, 0, CInt(((dblPageEndFraction - dblPageStartFraction) * dblCursorFraction + dblPageStartFraction) * (m_HistoryTimeFrame / m_HistorySampleRate)))
                    End If

                ElseIf m_InLoadTrendDataMode Then
                    ' Loaded trend data repeats the history logic with its own requested start and
                    ' end, first and last data dates, and sample count.
                    If m_InLoadTrendDataReturnFullHistory And m_InLoadTrendDataReturnFullHistorySampleCount > 1 Then

                        Dim tsSpanDifferenceBegin As TimeSpan
                        Dim tsSpanDifferenceEnd As TimeSpan
                        tsSpanDifferenceBegin = m_InLoadTrendDataReturnFullHistoryFirstDate.Subtract(m_LoadTrendDataStartDateTime)
                        tsSpanDifferenceEnd = m_LoadTrendDataEndDateTime.Subtract(m_InLoadTrendDataReturnFullHistoryLastDate)

                        If tsSpanDifferenceBegin.TotalMilliseconds > 0 Or tsSpanDifferenceEnd.TotalMilliseconds > 0 Then

                            '' find value based on time difference using percentages
                            Dim tsSpanHist As TimeSpan
                            Dim tsSpanData As TimeSpan
                            Dim dblRatioOfDates As Double
                            Dim dblMSpercent As Double
                            tsSpanHist = m_LoadTrendDataEndDateTime.Subtract(m_LoadTrendDataStartDateTime)
                            tsSpanData = m_InLoadTrendDataReturnFullHistoryLastDate.Subtract(m_InLoadTrendDataReturnFullHistoryFirstDate)

                            dblRatioOfDates = tsSpanData.TotalMilliseconds / tsSpanHist.TotalMilliseconds
                            dblMSpercent = (dblCursorFraction - (tsSpanDifferenceBegin.TotalMilliseconds / tsSpanHist.TotalMilliseconds)) / (dblRatioOfDates)
                            If dblMSpercent < 0 Then
                                dblMSpercent = 0
                            End If
                            If dblMSpercent > 1 Then
                                dblMSpercent = 1
                            End If
                            iSampleIndex = CInt(((dblPageEndFraction - dblPageStartFraction) * dblMSpercent + dblPageStartFraction) * m_InLoadTrendDataReturnFullHistorySampleCount)


                        Else
                            iSampleIndex = CInt(((dblPageEndFraction - dblPageStartFraction) * dblCursorFraction + dblPageStartFraction) * m_InLoadTrendDataReturnFullHistorySampleCount)
                        End If
                    Else
                        iSampleIndex = If(m_InLoadTrendDataReturnFullHistory, 0, CInt(((dblPageEndFraction - dblPageStartFraction) * dblCursorFraction + dblPageStartFraction) * (m_LoadTrendDataTimeFrame / m_InLoadTrendDataSampleRate)))
                    End If

                Else
                    ' For the live chart the count is TimeFrame / SampleRate. Example: 600 s at 2
                    ' s gives 300. With page 0..0.5 and cursor fraction 0.5 the index is (0.5 *
                    ' 0.5 + 0) * 300 = 75.
                    iSampleIndex = CInt(((dblPageEndFraction - dblPageStartFraction) * dblCursorFraction + dblPageStartFraction) * (m_ChartParameters.ChartRates.TimeFrame / m_ChartParameters.ChartRates.SampleRate))
                End If


            Else
                ' Without paging the same formulas are used with the page taken as 0..1, so the
                ' fraction is scaled directly.
                If m_InHistoryMode Then
                    If m_ReturnFullHistorySelected And m_ReturnFullHistorySampleCount > 1 Then

                        Dim tsSpanDifferenceBegin As TimeSpan
                        Dim tsSpanDifferenceEnd As TimeSpan
                        tsSpanDifferenceBegin = m_ReturnFullHistoryFirstDate.Subtract(m_HistoryStartDateTime)
                        tsSpanDifferenceEnd = m_HistoryEndDateTime.Subtract(m_ReturnFullHistoryLastDate)

                        If tsSpanDifferenceBegin.TotalMilliseconds > 0 Or tsSpanDifferenceEnd.TotalMilliseconds > 0 Then
                            '' find value based on time difference using percentages
                            Dim tsSpanHist As TimeSpan
                            Dim tsSpanData As TimeSpan
                            Dim dblRatioOfDates As Double
                            Dim dblMSpercent As Double
                            tsSpanHist = m_HistoryEndDateTime.Subtract(m_HistoryStartDateTime)
                            tsSpanData = m_ReturnFullHistoryLastDate.Subtract(m_ReturnFullHistoryFirstDate)

                            dblRatioOfDates = tsSpanData.TotalMilliseconds / tsSpanHist.TotalMilliseconds
                            dblMSpercent = (dblCursorFraction - (tsSpanDifferenceBegin.TotalMilliseconds / tsSpanHist.TotalMilliseconds)) / (dblRatioOfDates)
                            If dblMSpercent < 0 Then
                                dblMSpercent = 0
                            End If
                            If dblMSpercent > 1 Then
                                dblMSpercent = 1
                            End If
                            iSampleIndex = CInt(dblMSpercent * m_ReturnFullHistorySampleCount)


                        Else
                            ' CInt rounds to nearest with ties to even. Example: 0.125 of 81
                            ' samples is 10.125, which gives 10, while 0.5 of 45 samples is 22.5,
                            ' which gives 22.
                            iSampleIndex = CInt(dblCursorFraction * m_ReturnFullHistorySampleCount)
                        End If
                    Else
                        iSampleIndex = If(m_ReturnFullHistorySelected, 0, CInt(dblCursorFraction * (m_HistoryTimeFrame / m_HistorySampleRate)))
                    End If

                ElseIf m_InLoadTrendDataMode Then
                    If m_InLoadTrendDataReturnFullHistory And m_InLoadTrendDataReturnFullHistorySampleCount > 1 Then

                        Dim tsSpanDifferenceBegin As TimeSpan
                        Dim tsSpanDifferenceEnd As TimeSpan
                        tsSpanDifferenceBegin = m_InLoadTrendDataReturnFullHistoryFirstDate.Subtract(m_LoadTrendDataStartDateTime)
                        tsSpanDifferenceEnd = m_LoadTrendDataEndDateTime.Subtract(m_InLoadTrendDataReturnFullHistoryLastDate)

                        If tsSpanDifferenceBegin.TotalMilliseconds > 0 Or tsSpanDifferenceEnd.TotalMilliseconds > 0 Then
                            '' find value based on time difference using percentages
                            Dim tsSpanHist As TimeSpan
                            Dim tsSpanData As TimeSpan
                            Dim dblRatioOfDates As Double
                            Dim dblMSpercent As Double
                            tsSpanHist = m_LoadTrendDataEndDateTime.Subtract(m_LoadTrendDataStartDateTime)
                            tsSpanData = m_InLoadTrendDataReturnFullHistoryLastDate.Subtract(m_InLoadTrendDataReturnFullHistoryFirstDate)

                            dblRatioOfDates = tsSpanData.TotalMilliseconds / tsSpanHist.TotalMilliseconds
                            dblMSpercent = (dblCursorFraction - (tsSpanDifferenceBegin.TotalMilliseconds / tsSpanHist.TotalMilliseconds)) / (dblRatioOfDates)
                            If dblMSpercent < 0 Then
                                dblMSpercent = 0
                            End If
                            If dblMSpercent > 1 Then
                                dblMSpercent = 1
                            End If
                            iSampleIndex = CInt(dblMSpercent * m_InLoadTrendDataReturnFullHistorySampleCount)


                        Else
                            iSampleIndex = CInt(dblCursorFraction * m_InLoadTrendDataReturnFullHistorySampleCount)
                        End If
                    Else
                        iSampleIndex = If(m_InLoadTrendDataReturnFullHistory, 0, CInt(dblCursorFraction * (m_LoadTrendDataTimeFrame / m_InLoadTrendDataSampleRate)))
                    End If

                Else
                    iSampleIndex = CInt(dblCursorFraction * (m_ChartParameters.ChartRates.TimeFrame / m_ChartParameters.ChartRates.SampleRate))
                End If

            End If
            ' Floors the index at 0 before it is used for series and list access.
            If iSampleIndex < 0 Then
                iSampleIndex = 0
            End If
            ' The upper bound depends on the data source. With full history the last valid index
            ' is count - 1. Otherwise the bound is TimeFrame / SampleRate itself, one more
            ' position than the number of intervals: 3600 s at 5 s allows indexes 0..720.
            ' Positions past a pen's list are treated further down as missing samples.
            If m_InHistoryMode Then
                If m_ReturnFullHistorySelected Then
                    If iSampleIndex >= m_ReturnFullHistorySampleCount Then
                        iSampleIndex = m_ReturnFullHistorySampleCount - 1
                    End If
                Else
                    If iSampleIndex > m_HistoryTimeFrame / m_HistorySampleRate Then
                        iSampleIndex = CInt(m_HistoryTimeFrame / m_HistorySampleRate)
                    End If
                End If


            ElseIf m_InLoadTrendDataMode Then
                If m_InLoadTrendDataReturnFullHistory Then
                    If iSampleIndex >= m_InLoadTrendDataReturnFullHistorySampleCount Then
                        iSampleIndex = m_InLoadTrendDataReturnFullHistorySampleCount - 1
                    End If
                Else
                    If iSampleIndex > m_LoadTrendDataTimeFrame / m_InLoadTrendDataSampleRate Then
                        iSampleIndex = CInt(m_LoadTrendDataTimeFrame / m_InLoadTrendDataSampleRate)
                    End If
                End If

            Else
                If iSampleIndex > m_ChartParameters.ChartRates.TimeFrame / m_ChartParameters.ChartRates.SampleRate Then
                    iSampleIndex = CInt(m_ChartParameters.ChartRates.TimeFrame / m_ChartParameters.ChartRates.SampleRate)
                End If
            End If
            ' Works out the date shown in legend item 0. In history mode, or with loaded full
            ' history, the date comes from series 0's X value at iSampleIndex, so it matches a
            ' real sample. Otherwise it is m_LastXDateTimeMin plus the index times the sample
            ' rate.
            If True Then
                Dim BaseSeries As Nevron.Chart.NLineSeries

                Dim X As Double
                X = 0

                Dim tsSpan2 As TimeSpan
                Dim tsSpan2UpperRange As TimeSpan
                Dim tsSpan2LowerRange As TimeSpan
                Dim dtSelectedDateTime As DateTime

                Dim iMSLowerRange As Double
                Dim iMSUpperRange As Double
                Dim iMSCurr As Double

                If m_InHistoryMode Then

                    ' No series, or a series 0 with too few points for the index, leaves the
                    ' legend unchanged. DirectCast throws if series 0 is not an NLineSeries.
                    If m_Chart.Series.Count < 1 Then
                        Return
                    End If
                    BaseSeries = DirectCast(m_Chart.Series(0), Nevron.Chart.NLineSeries)
                    If BaseSeries.XValues.Count <= iSampleIndex Then
                        Return
                    End If
                    ' X values are OLE Automation dates in days, the same unit as the cursor
                    ' line's value.
                    X = CDbl(BaseSeries.XValues(iSampleIndex))
                    dtSelectedDateTime = DateTime.FromOADate(X)
                    If bViewHasBeenPaged Then
                        tsSpan2 = m_HistoryEndDateTime.Subtract(m_HistoryStartDateTime)
                        iMSLowerRange = tsSpan2.TotalMilliseconds
                        iMSUpperRange = (dblPageEndFraction - dblPageStartFraction) * iMSLowerRange
                        dtBeginDateTime = m_HistoryStartDateTime.AddMilliseconds(iMSLowerRange * dblPageStartFraction)
                        tsSpan2UpperRange = dtSelectedDateTime.Subtract(dtBeginDateTime)
                        iMSCurr = tsSpan2UpperRange.TotalMilliseconds
                        dblCursorFraction = iMSCurr / iMSUpperRange

                    Else
                        tsSpan2 = m_HistoryEndDateTime.Subtract(m_HistoryStartDateTime)
                        tsSpan2UpperRange = dtSelectedDateTime.Subtract(m_HistoryStartDateTime)
                        dblCursorFraction = tsSpan2UpperRange.TotalMilliseconds / tsSpan2.TotalMilliseconds
                    End If
                    If dblCursorFraction < 0 Then
                        dblCursorFraction = 0
                    End If
                    If dblCursorFraction > 1 Then
                        dblCursorFraction = 1
                    End If
                ElseIf m_InLoadTrendDataMode Then
                    If m_InLoadTrendDataReturnFullHistory Then

                        If m_Chart.Series.Count < 1 Then
                            Return
                        End If
                        BaseSeries = DirectCast(m_Chart.Series(0), Nevron.Chart.NLineSeries)
                        If BaseSeries.XValues.Count <= iSampleIndex Then
                            Return
                        End If
                        X = CDbl(BaseSeries.XValues(iSampleIndex))
                        dtSelectedDateTime = DateTime.FromOADate(X)
                        If bViewHasBeenPaged Then
                            tsSpan2LowerRange = m_LoadTrendDataEndDateTime.Subtract(m_LoadTrendDataStartDateTime)

                            iMSLowerRange = tsSpan2LowerRange.TotalMilliseconds
                            iMSUpperRange = (dblPageEndFraction - dblPageStartFraction) * iMSLowerRange
                            dtBeginDateTime = m_LoadTrendDataStartDateTime.AddMilliseconds(iMSLowerRange * dblPageStartFraction)
                            tsSpan2UpperRange = dtSelectedDateTime.Subtract(dtBeginDateTime)
                            iMSCurr = tsSpan2UpperRange.TotalMilliseconds
                            dblCursorFraction = iMSCurr / iMSUpperRange

                        Else
                            tsSpan2LowerRange = m_LoadTrendDataEndDateTime.Subtract(m_LoadTrendDataStartDateTime)
                            tsSpan2UpperRange = dtSelectedDateTime.Subtract(m_LoadTrendDataStartDateTime)
                            dblCursorFraction = tsSpan2UpperRange.TotalMilliseconds / tsSpan2LowerRange.TotalMilliseconds
                        End If
                        If dblCursorFraction < 0 Then
                            dblCursorFraction = 0
                        End If
                        If dblCursorFraction > 1 Then
                            dblCursorFraction = 1
                        End If
                    Else

                        ' Example: index 10 at 5 s per sample gives 10 * 5 * 10,000,000 =
                        ' 500,000,000 ticks, 50 s after m_LastXDateTimeMin.
                        dtSelectedDateTime = m_LastXDateTimeMin.AddTicks(CLng(iSampleIndex * m_InLoadTrendDataSampleRate * TimeSpan.TicksPerSecond))

                    End If


                Else
                    ' The live chart uses the same formula with ChartRates.SampleRate.
                    dtSelectedDateTime = m_LastXDateTimeMin.AddTicks(CLng(iSampleIndex * m_ChartParameters.ChartRates.SampleRate * TimeSpan.TicksPerSecond))
                End If

                Dim legendItem As Nevron.Chart.NLegendItemCellData
                Dim legendText As String
                ' Legend item 0 is the date header, and each pen's item sits at its pen index. The
                ' header always shows the first cursor's date before the second's. The primary
                ' cursor appends the stored second date, and the second cursor prefixes the stored
                ' first date.
                legendItem = DirectCast(m_Legend.Data.Items.Item(0), Nevron.Chart.NLegendItemCellData)
                If Not legendItem Is Nothing Then

                    If m_dataCursorModePrimary Then
                        legendText = dtSelectedDateTime.ToString(m_ChartParameters.XAxis.DateTimeFormat)
                        ' Slot 0 of each last-text array holds that cursor's date, so the other
                        ' cursor's next update can show both.
                        m_LastLegendText(0) = legendText
                        If m_dataCursorMode2 Then
                            If m_LastLegendText2(0) <> "" Then
                                legendText = legendText & " " & m_LastLegendText2(0)
                            End If
                        End If
                    Else
                        If m_LastLegendText(0) <> "" Then
                            legendText = m_LastLegendText(0)
                            legendText = legendText & " " & dtSelectedDateTime.ToString(m_ChartParameters.XAxis.DateTimeFormat)
                        Else
                            legendText = dtSelectedDateTime.ToString(m_ChartParameters.XAxis.DateTimeFormat)
                        End If
                        m_LastLegendText2(0) = dtSelectedDateTime.ToString(m_ChartParameters.XAxis.DateTimeFormat)
                    End If
                    legendItem.Text = legendText


                End If

                ' The node count depends on the data source. It is the number of history node
                ' entries, the number of rows in m_LoadTrendDataPenIndexesArray, or the number of
                ' live node entries. Each node supplies an array of pen indexes.
                Dim nodeInfo As ClassNetworkNodeInfo
                Dim historyNodeInfo As ClassHistoryNetworkNodeInfo
                Dim iNodeCount As Integer
                If m_InHistoryMode Then
                    iNodeCount = colHistoryNetworkNodeInfo.Count()
                ElseIf m_InLoadTrendDataMode Then
                    iNodeCount = m_LoadTrendDataPenIndexesArray.GetLength(0)
                Else
                    iNodeCount = colNetworkNodeInfo.Count()
                End If
                Dim iMaxPenIndexes As Integer
                Dim bValidNode As Boolean
                Dim PenIndexes() As Integer
                For n = 0 To iNodeCount - 1
                    ' A node is used only when its collection returns an object at that position,
                    ' while every loaded trend row is used. The other two node variables are
                    ' reset, so only the active source's variable is read below.
                    bValidNode = False
                    If m_InHistoryMode Then ' get PenIndexes from historyNodeInfo
                        historyNodeInfo = DirectCast(colHistoryNetworkNodeInfo.GetByIndex(n), ClassHistoryNetworkNodeInfo)
                        If historyNodeInfo Is Nothing Then
                        Else
                            bValidNode = True
                        End If
                        nodeInfo = Nothing

                    ElseIf m_InLoadTrendDataMode Then ' get pen index from load trend data array 
                        ' Each row of m_LoadTrendDataPenIndexesArray must be an Integer array;
                        ' DirectCast throws for anything else.
                        PenIndexes = DirectCast(m_LoadTrendDataPenIndexesArray(n), Integer())
                        bValidNode = True
                        historyNodeInfo = Nothing
                        nodeInfo = Nothing

                    Else ' get PenIndexes from nodeInfo
                        nodeInfo = DirectCast(colNetworkNodeInfo.GetByIndex(n), ClassNetworkNodeInfo)
                        If nodeInfo Is Nothing Then
                        Else
                            bValidNode = True
                        End If
                        historyNodeInfo = Nothing

                    End If

                    If bValidNode Then
                        If m_InHistoryMode Then
                            iMaxPenIndexes = historyNodeInfo.PenIndexes.GetLength(0)
                        ElseIf m_InLoadTrendDataMode Then
                            iMaxPenIndexes = PenIndexes.GetLength(0)
                        Else
                            iMaxPenIndexes = nodeInfo.PenIndexes.GetLength(0)
                        End If

                        ' The hashtable's SyncRoot stays locked while this node's pens read their
                        ' value lists. Any code that changes the table under the same lock cannot
                        ' do so mid-read.
                        SyncLock m_DataValuesForLegendHashtable.SyncRoot
                            For i = 0 To iMaxPenIndexes - 1
                                Dim iPenIndex As Integer 'Save time by temporary storing this value
                                If m_InHistoryMode Then
                                    iPenIndex = historyNodeInfo.PenIndexes(i)
                                ElseIf m_InLoadTrendDataMode Then
                                    iPenIndex = PenIndexes(i)
                                Else
                                    iPenIndex = nodeInfo.PenIndexes(i)
                                End If
                                ' Pen indexes are 1-based, and 0 or negative means no pen. Pen k
                                ' reads hashtable key k - 1, pen array entry k - 1 and legend item
                                ' k.
                                If iPenIndex > 0 Then
                                    Dim legendPen As ClassPen
                                    Dim bIsMissingSample As Boolean
                                    Dim alValues As ArrayList

                                    ' A sample is missing when the pen has no list, its list has
                                    ' no entry at iSampleIndex, or that entry is Nothing; missing
                                    ' samples show "?". sampleValue is read only after this flag
                                    ' is cleared, and that happens only right after it is assigned
                                    ' in the same pass.
                                    bIsMissingSample = True
                                    If m_DataValuesForLegendHashtable.Contains(iPenIndex - 1) Then

                                        alValues = DirectCast(m_DataValuesForLegendHashtable.Item(iPenIndex - 1), ArrayList)
                                        ' The Array List start at element 0
                                        If iSampleIndex < alValues.Count Then
                                            sampleValue = alValues.Item(iSampleIndex)
                                            If sampleValue Is Nothing Then
                                            Else
                                                bIsMissingSample = False
                                            End If
                                        End If

                                    End If


                                    If Not (m_Legend Is Nothing) Then
                                        legendItem = DirectCast(m_Legend.Data.Items.Item(iPenIndex), Nevron.Chart.NLegendItemCellData)
                                        If Not legendItem Is Nothing Then
                                            If m_InLoadTrendDataMode Then
                                                ' In load mode the pen definitions come from the
                                                ' loaded trend data's own pens. Otherwise, history
                                                ' mode included, they come from the chart
                                                ' parameters.
                                                legendPen = m_LoadTrendDataPens(iPenIndex - 1)
                                            Else
                                                legendPen = m_ChartParameters.Pens(iPenIndex - 1)
                                            End If

                                            If Not legendPen Is Nothing Then
                                                ' The text is built from tag path, description,
                                                ' value(s) and units. Each part is included by its
                                                ' Legend flag, with single spaces between parts.
                                                legendText = ""
                                                If m_ChartParameters.Legend.ShowTagNames Then
                                                    legendText = legendPen.TagPath
                                                End If
                                                If m_ChartParameters.Legend.ShowDescriptions Then
                                                    If legendText.Length > 0 Then
                                                        legendText = legendText + " "
                                                    End If
                                                    legendText = legendText + legendPen.Description
                                                End If
                                                If m_ChartParameters.Legend.ShowValues Then
                                                    If m_dataCursorModePrimary Then
                                                        ' Grows the active cursor's last-text array so that
                                                        ' iPenIndex is a valid slot; ReDim Preserve keeps
                                                        ' the texts already stored. Growing happens only
                                                        ' when values are shown, which is also the only time
                                                        ' these slots are written.
                                                        If m_LastLegendText.GetLength(0) <= (iPenIndex) Then

                                                            ReDim Preserve m_LastLegendText(iPenIndex)
                                                        End If
                                                    Else
                                                        If m_LastLegendText2.GetLength(0) <= (iPenIndex) Then

                                                            ReDim Preserve m_LastLegendText2(iPenIndex)
                                                        End If
                                                    End If


                                                    If legendText.Length > 0 Then
                                                        legendText = legendText + " "
                                                    End If
                                                    ' For the second cursor, the first cursor's last
                                                    ' value for this pen goes first. This keeps the
                                                    ' first-then-second order used in the header.
                                                    If Not m_dataCursorModePrimary Then
                                                        If m_LastLegendText.GetLength(0) > iPenIndex Then
                                                            If m_LastLegendText(iPenIndex) <> "" Then
                                                                legendText = legendText & m_LastLegendText(iPenIndex) & " "
                                                            End If
                                                        End If
                                                    End If


                                                    If bIsMissingSample Then
                                                        legendText = legendText + "?"
                                                        If m_dataCursorModePrimary Then
                                                            m_LastLegendText(iPenIndex) = "?"
                                                        Else
                                                            m_LastLegendText2(iPenIndex) = "?"
                                                        End If
                                                    Else

                                                        ' Double samples use the pen's LegendValueFormat
                                                        ' when it is set; for example "F2" turns 3.14159
                                                        ' into 3.14 in a culture that uses '.' as the
                                                        ' separator. An empty format falls back to the
                                                        ' default ToString, and other types use their own
                                                        ' ToString. The same text is stored as this cursor's
                                                        ' last value.
                                                        If sampleValue.GetType Is GetType(Double) Then
                                                            Dim d As Double = CDbl(sampleValue)
                                                            If legendPen.LegendValueFormat = "" Then
                                                                legendText = legendText + d.ToString
                                                                If m_dataCursorModePrimary Then
                                                                    m_LastLegendText(iPenIndex) = d.ToString
                                                                Else
                                                                    m_LastLegendText2(iPenIndex) = d.ToString
                                                                End If
                                                            Else

                                                                legendText = legendText + d.ToString(legendPen.LegendValueFormat)

                                                                If m_dataCursorModePrimary Then
                                                                    m_LastLegendText(iPenIndex) = d.ToString(legendPen.LegendValueFormat)

                                                                Else
                                                                    m_LastLegendText2(iPenIndex) = d.ToString(legendPen.LegendValueFormat)
                                                                End If
                                                            End If

                                                        Else
                                                            legendText = legendText + sampleValue.ToString
                                                            If m_dataCursorModePrimary Then
                                                                m_LastLegendText(iPenIndex) = sampleValue.ToString

                                                            Else
                                                                m_LastLegendText2(iPenIndex) = sampleValue.ToString

                                                            End If
                                                        End If

                                                    End If 'bIsMissingSample

                                                    ' With both cursors active, the primary cursor's
                                                    ' text is followed by the value the second cursor
                                                    ' stored on its own last update.
                                                    If m_dataCursorModePrimary And (m_dataCursorMode2) Then
                                                        If m_LastLegendText2.GetLength(0) > iPenIndex Then

                                                            If m_LastLegendText2(iPenIndex) <> "" Then
                                                                legendText = legendText & " " & m_LastLegendText2(iPenIndex)
                                                            End If
                                                        End If


                                                    End If
                                                End If
                                                If m_ChartParameters.Legend.ShowUnits Then
                                                    If legendText.Length > 0 Then
                                                        legendText = legendText + " "
                                                    End If
                                                    legendText = legendText + legendPen.Units
                                                End If
                                                legendItem.Text = legendText
                                            End If

                                        End If
                                    End If
                                End If


                            Next i
                        End SyncLock

                    End If 'bValidNode
                Next n
            End If
            ' Redraws the chart control so the new legend texts appear. It is reached only when
            ' the outer condition held and no early Return fired.
            m_ChartControl.Refresh()

        End If

    End Sub

    ''' <summary>
    ''' Puts the chart into data-zoom mode. Both data cursors are switched off, the toolbar is
    ''' synced, paging views and range selections are rebuilt, and the scroll and zoom tools are
    ''' added. Any exception ends the method quietly, keeping whatever had been set up to that
    ''' point.
    ''' </summary>
    Private Sub DataZoom()
        Try
            m_zoomMode = True
            ' Zoom and the data cursors exclude each other here: each active cursor has its flag
            ' cleared, its button unchecked and its line removed.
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
            ToolStripButtonDataZoom.Checked = m_zoomMode
            ' The unzoom button shows only while zoom mode is on and the toolbar settings allow
            ' it.
            ToolStripButtonDataUnzoom.Visible = m_zoomMode And m_ChartParameters.Toolbar.DataUnZoomButtonVisible
            ToolStripButtonViewRotate.Checked = False
            ToolStripButtonViewZoom.Checked = False
            ToolStripButtonViewMove.Checked = False
            Dim axis As Nevron.Chart.NAxis
            ' The controller is cleared first; its selection and tools are set up again at the end
            ' of this method.
            m_ChartControl.Controller.Clear()

            ' Set to use DateTime Axis paging so we can use the Navigation object
            m_Chart.Axis(StandardAxis.PrimaryX).PagingView = New Nevron.Chart.NDateTimeAxisPagingView()
            ' Both primary axes get new paging views on every call.
            ' UpdateLegendFromDataCursorLocation reads the X axis view and its Enabled flag to
            ' decide whether a page is being shown.
            m_Chart.Axis(StandardAxis.PrimaryY).PagingView = New Nevron.Chart.NNumericAxisPagingView()

            Dim chartAsCartesian As Nevron.Chart.NCartesianChart
            Dim rangeSelection As Nevron.Chart.NRangeSelection
            ' In PercentOfPenRanges mode, each custom Y axis listed in m_CustomAxisIDArray also
            ' gets a numeric paging view of its own.
            If m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges Then
                If m_CustomAxisIDArray.GetLength(0) > 0 Then
                    Dim iIndex As Integer
                    For Each iIndex In m_CustomAxisIDArray
                        axis = m_Chart.Axes.GetAxis(iIndex)
                        axis.PagingView = New Nevron.Chart.NNumericAxisPagingView()
                    Next iIndex
                End If
            End If

            ' Clear previus range selections
            chartAsCartesian = CType(m_ChartControl.Charts(0), Nevron.Chart.NCartesianChart)
            ' Existing range selections are cleared first, so repeated calls do not stack up
            ' selections.
            chartAsCartesian.RangeSelections.Clear()

            ' Initialize range selection parameters
            rangeSelection = New Nevron.Chart.NRangeSelection()

            'Range selection will only affect primary axis pair 0, 1
            rangeSelection.HorizontalAxisId = Fix(StandardAxis.PrimaryX)
            rangeSelection.VerticalAxisId = Fix(StandardAxis.PrimaryY)

            ' Do not preserve aspect ratio
            rangeSelection.PreserveAspectRatio = False
            ' No snapping
            rangeSelection.HorizontalAxisValueSnapMode = Nevron.Chart.AxisValueSnapMode.DoNotSnap
            rangeSelection.VerticalAxisValueSnapMode = Nevron.Chart.AxisValueSnapMode.DoNotSnap

            ' The primary pair's selection goes in first. The loop below adds one more selection
            ' per custom axis, pairing primary X with that axis.
            chartAsCartesian.RangeSelections.Add(rangeSelection)
            If m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges Then
                If m_CustomAxisIDArray.GetLength(0) > 0 Then
                    Dim iIndex As Integer
                    For Each iIndex In m_CustomAxisIDArray
                        axis = m_Chart.Axes.GetAxis(iIndex)
                        '' Initialize range selection parameters
                        rangeSelection = New Nevron.Chart.NRangeSelection()

                        ''Range selection will only affect the primary X axis and this custom axis
                        rangeSelection.HorizontalAxisId = Fix(StandardAxis.PrimaryX)
                        rangeSelection.VerticalAxisId = axis.AxisId
                        ''Do not preserve aspect ratio
                        rangeSelection.PreserveAspectRatio = False
                        '' No snapping
                        rangeSelection.HorizontalAxisValueSnapMode = Nevron.Chart.AxisValueSnapMode.DoNotSnap
                        rangeSelection.VerticalAxisValueSnapMode = Nevron.Chart.AxisValueSnapMode.DoNotSnap

                        ' A failed Add for one axis is caught, so the remaining axes still get
                        ' their selections.
                        Try
                            chartAsCartesian.RangeSelections.Add(rangeSelection)
                        Catch ex As Exception
                        End Try
                    Next iIndex
                End If
            End If

            ' Initialize the range selection navigation tool
            If m_DataZoomTool Is Nothing Then
                m_DataZoomTool = New Nevron.Chart.WinForm.NDataZoomTool()
            End If

            m_DataZoomTool.AlwaysZoomIn = True

            ' Set some filled style for the zoom in rectangle so it is easier to see it
            m_DataZoomTool.ZoomInFillStyle = New Nevron.GraphicsCore.NColorFillStyle(Color.Cyan)
            m_DataZoomTool.ZoomInFillStyle.SetTransparencyPercent(85) ' 85% transparent
            ' The selection ends up holding only the chart. A new NAxisScrollTool is added on each
            ' call, together with the shared zoom tool.
            m_ChartControl.Controller.Selection.Clear()

            ' Select the chart
            m_ChartControl.Controller.Selection.Add(m_Chart)
            m_ChartControl.Controller.Tools.Add(New Nevron.Chart.WinForm.NAxisScrollTool())
            m_ChartControl.Controller.Tools.Add(m_DataZoomTool)
        Catch exCatch As Exception
            Return
        End Try

        Return
    End Sub
    Private Sub MenuItemZoom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemZoom.Click
        DataZoom()
    End Sub

    Private Sub MenuItemUnZoom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemUnZoom.Click
        UnZoom()
    End Sub

    ''' <summary>
    ''' This menu item only ever shows the first cursor, since it passes True; it does not toggle it
    ''' off.
    ''' </summary>
    Private Sub MenuItemDataCursor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemDataCursor.Click
        SetDataCursorMode(True)
    End Sub
    ''' <summary>
    ''' Shows or hides the first data cursor, and does nothing when m_InRuntime is true. It clears
    ''' the controller, unchecks the view rotate, zoom and move buttons, adds or removes the cursor
    ''' line and syncs the button. It then marks the first cursor as the one the legend follows,
    ''' even when hiding it.
    ''' </summary>
    Private Sub SetDataCursorMode(ByVal DesiredDataCursorVisible As Boolean)
        If m_InRuntime Then
            Return
        End If
        m_ChartControl.Controller.Clear()
        ToolStripButtonViewRotate.Checked = False
        ToolStripButtonViewZoom.Checked = False
        ToolStripButtonViewMove.Checked = False
        If DesiredDataCursorVisible Then
            m_dataCursorMode = True
            DataCursorLineAdd()
        Else
            m_dataCursorMode = False
            DataCursorLineRemove()
        End If

        ToolStripButtonDataCursor.Checked = m_dataCursorMode
        m_dataCursorModePrimary = True
    End Sub

    ''' <summary>
    ''' Toggle form: same steps as the Boolean overload, with the new state taken as the opposite of
    ''' m_dataCursorMode.
    ''' </summary>
    Private Sub SetDataCursorMode()
        If m_InRuntime Then
            Return
        End If
        m_ChartControl.Controller.Clear()
        ToolStripButtonViewRotate.Checked = False
        ToolStripButtonViewZoom.Checked = False
        ToolStripButtonViewMove.Checked = False
        If m_dataCursorMode Then
            m_dataCursorMode = False
            DataCursorLineRemove()
        Else
            m_dataCursorMode = True
            DataCursorLineAdd()
        End If
        ToolStripButtonDataCursor.Checked = m_dataCursorMode
        m_dataCursorModePrimary = True
    End Sub
    ''' <summary>
    ''' Second-cursor counterpart of SetDataCursorMode(Boolean). Setting m_dataCursorModePrimary to
    ''' False makes the legend update read the second constant line and write m_LastLegendText2.
    ''' </summary>
    Private Sub SetDataCursorMode2(ByVal DesiredDataCursorVisible As Boolean)
        If m_InRuntime Then
            Return
        End If
        m_ChartControl.Controller.Clear()
        ToolStripButtonViewRotate.Checked = False
        ToolStripButtonViewZoom.Checked = False
        ToolStripButtonViewMove.Checked = False
        If DesiredDataCursorVisible Then
            m_dataCursorMode2 = True
            DataCursor2LineAdd()
        Else
            m_dataCursorMode2 = False
            DataCursor2LineRemove()
        End If
        ToolStripButtonDataCursor2.Checked = m_dataCursorMode2
        m_dataCursorModePrimary = False
    End Sub
    ''' <summary>
    ''' Toggle form for the second cursor, based on m_dataCursorMode2.
    ''' </summary>
    Private Sub SetDataCursorMode2()
        If m_InRuntime Then
            Return
        End If
        m_ChartControl.Controller.Clear()
        ToolStripButtonViewRotate.Checked = False
        ToolStripButtonViewZoom.Checked = False
        ToolStripButtonViewMove.Checked = False
        If m_dataCursorMode2 Then
            m_dataCursorMode2 = False
            DataCursor2LineRemove()
        Else
            m_dataCursorMode2 = True
            DataCursor2LineAdd()
        End If
        ToolStripButtonDataCursor2.Checked = m_dataCursorMode2
        m_dataCursorModePrimary = False
    End Sub

    ''' <summary>
    ''' Fills 16 bytes from the cryptographic random generator and builds a Guid straight from them.
    ''' ToString gives the hyphenated form, 32 hex digits in five groups, which is kept as
    ''' m_InstanceGUID.
    ''' </summary>
    Private Sub CreateNewGUID()
        Dim bytes(15) As Byte
        Dim rng As System.Security.Cryptography.RNGCryptoServiceProvider = New System.Security.Cryptography.RNGCryptoServiceProvider()
        rng.GetBytes(bytes)
        m_InstanceGUID = New Guid(bytes).ToString()
    End Sub

End Class
