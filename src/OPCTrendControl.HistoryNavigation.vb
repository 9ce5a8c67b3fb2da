' Gives the trend control's history toolbar, modify menu and data menu their behaviour: stepping a
' fixed-length history window backward or forward, copying the data grid to the clipboard and
' saving trend data. Back and Forward each work out new window bounds, rebuild
' m_HistoryCustomQuery when custom history is enabled, and then run the same sequence:
' StopRuntime, leave trend-file mode, enter history mode, set up the X axis, clear the chart
' series and legend value lists, and finally call GetAllHistoryData. That last call reads the
' window fields and the query string that were just set, so they must be assigned before it runs.
' The two handlers hold identical query-building code, so a change to one must be made in the
' other as well.
Option Explicit On 

Imports System.IO
Imports Nevron.Chart
Imports Nevron.Chart.WinForm
Imports C1.Win.C1FlexGrid
Imports OPCSystemsInterface

Partial Public Class OPCTrendControl
    Inherits System.Windows.Forms.UserControl
    Implements System.Runtime.Serialization.ISerializable

#Region " Menu Events "

    ''' <summary>
    ''' Moves the history window one time frame into the past. From live mode the new window ends
    ''' one time frame before now and starts two time frames before now. With a 600 second frame at
    ''' 12:00:00, the end is 11:50:00 and the start is 11:40:00. From history mode both edges move
    ''' back by the current window's span.
    ''' </summary>
    Private Sub ToolStripButtonHistoryBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonHistoryBack.Click
        Dim ltmpNLineSeries As NLineSeries
        Dim lEndDateTime As DateTime
        'How far to go backwards
        If m_InHistoryMode = False Then
            'If we are going from live data into history
            'then use the time frame that was in the last used 
            'live rate 
            lEndDateTime = DateAndTime.Now
            ' ChartRates.TimeFrame is treated as a count of seconds, since it is multiplied by
            ' TimeSpan.TicksPerSecond (10,000,000) to get ticks. A 600 second frame becomes
            ' 6,000,000,000 ticks.
            m_HistoryTimeFrame = m_ChartParameters.ChartRates.TimeFrame
            ' The end is measured from now and the start is measured from that end, so the start
            ' is always exactly one frame earlier than the end.
            m_HistoryEndDateTime = lEndDateTime.AddTicks(-m_HistoryTimeFrame * TimeSpan.TicksPerSecond)
            m_HistoryStartDateTime = m_HistoryEndDateTime.AddTicks(-m_HistoryTimeFrame * TimeSpan.TicksPerSecond)
        Else
            'If we are already in history then stay 
            'with whatever the current history time frame
            'is
            m_HistoryTimeFrame = (m_HistoryEndDateTime - m_HistoryStartDateTime).TotalSeconds
            ' The span is re-read from the current window, so a window of any width keeps its
            ' width while stepping. A 10:00:00 to 10:30:00 window gives 1800 seconds and becomes
            ' 09:30:00 to 10:00:00.
            m_HistoryStartDateTime = m_HistoryStartDateTime.AddTicks(-m_HistoryTimeFrame * TimeSpan.TicksPerSecond)
            m_HistoryEndDateTime = m_HistoryEndDateTime.AddTicks(-m_HistoryTimeFrame * TimeSpan.TicksPerSecond)
        End If
        'If the custom history project is enabled then work out the 
        'new values for the custom history project
        If m_ChartParameters.CustomHistorySelect.CustomHistoryEnable = True Then
            ' Only indices 0 to 9 are handled by the blocks below, so any configured field past
            ' the tenth adds no clause. m_CustomHistoryLastValues is read at the same index as
            ' each field and needs an entry for every field that is used.
            Dim NumberOfFieldsConfigured As Integer = m_ChartParameters.CustomHistorySelect.CustomHistoryFields.GetLength(0)
            Dim ltmpClassCustomHistoryField As ClassCustomHistoryField
            Dim pstrNewFilterText As String
            ' The query is rebuilt from empty on each click, so clauses from the previous window
            ' never pile up.
            m_HistoryCustomQuery = ""
            ' The date clause uses the window edges that were just computed. It formats them with
            ' a 24-hour clock to whole seconds, so any sub-second part of the edges is dropped
            ' from the filter.
            If m_ChartParameters.CustomHistorySelect.CustomHistoryIncludeDateTime = True Then
                'We are applying a filter to the date and time
                'Make some new start and end times
                m_HistoryCustomQuery = "WHERE TheDateAndTimeFieldName Between '" & Format(m_HistoryStartDateTime, "yyyy-MM-dd HH:mm:ss") & "' And '" & Format(m_HistoryEndDateTime, "yyyy-MM-dd HH:mm:ss") & "'"
            End If
            ' Each field block uses WHERE when nothing has been written yet and AND otherwise.
            ' Field 0 therefore starts the clause when the date filter is off. The name goes
            ' inside square brackets and the last value goes inside single quotes, both escaped
            ' first. A field named a]b with the comparison symbol = and the value it's produces
            ' WHERE [a]]b] = 'it''s'.
            If NumberOfFieldsConfigured > 0 Then
                ltmpClassCustomHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(0)
                If m_HistoryCustomQuery = "" Then
                    pstrNewFilterText = "WHERE [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(0)) & "'"
                Else
                    pstrNewFilterText = " AND [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(0)) & "'"
                End If
                m_HistoryCustomQuery = m_HistoryCustomQuery & pstrNewFilterText
            End If
            ' Same pattern as field 0, applied to the second configured field and its stored
            ' value.
            If NumberOfFieldsConfigured > 1 Then
                ltmpClassCustomHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(1)
                If m_HistoryCustomQuery = "" Then
                    pstrNewFilterText = "WHERE [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(1)) & "'"
                Else
                    pstrNewFilterText = " AND [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(1)) & "'"
                End If
                m_HistoryCustomQuery = m_HistoryCustomQuery & pstrNewFilterText
            End If
            If NumberOfFieldsConfigured > 2 Then
                ltmpClassCustomHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(2)
                If m_HistoryCustomQuery = "" Then
                    pstrNewFilterText = "WHERE [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(2)) & "'"
                Else
                    pstrNewFilterText = " AND [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(2)) & "'"
                End If
                m_HistoryCustomQuery = m_HistoryCustomQuery & pstrNewFilterText
            End If
            If NumberOfFieldsConfigured > 3 Then
                ltmpClassCustomHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(3)
                If m_HistoryCustomQuery = "" Then
                    pstrNewFilterText = "WHERE [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(3)) & "'"
                Else
                    pstrNewFilterText = " AND [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(3)) & "'"
                End If
                m_HistoryCustomQuery = m_HistoryCustomQuery & pstrNewFilterText
            End If
            If NumberOfFieldsConfigured > 4 Then
                ltmpClassCustomHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(4)
                If m_HistoryCustomQuery = "" Then
                    pstrNewFilterText = "WHERE [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(4)) & "'"
                Else
                    pstrNewFilterText = " AND [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(4)) & "'"
                End If
                m_HistoryCustomQuery = m_HistoryCustomQuery & pstrNewFilterText
            End If
            If NumberOfFieldsConfigured > 5 Then
                ltmpClassCustomHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(5)
                If m_HistoryCustomQuery = "" Then
                    pstrNewFilterText = "WHERE [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(5)) & "'"
                Else
                    pstrNewFilterText = " AND [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(5)) & "'"
                End If
                m_HistoryCustomQuery = m_HistoryCustomQuery & pstrNewFilterText
            End If

            ' Fields 6 to 9 repeat the same block. Adding support for more fields means adding
            ' more blocks here and in the Forward handler.
            If NumberOfFieldsConfigured > 6 Then
                ltmpClassCustomHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(6)
                If m_HistoryCustomQuery = "" Then
                    pstrNewFilterText = "WHERE [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(6)) & "'"
                Else
                    pstrNewFilterText = " AND [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(6)) & "'"
                End If
                m_HistoryCustomQuery = m_HistoryCustomQuery & pstrNewFilterText
            End If
            If NumberOfFieldsConfigured > 7 Then
                ltmpClassCustomHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(7)
                If m_HistoryCustomQuery = "" Then
                    pstrNewFilterText = "WHERE [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(7)) & "'"
                Else
                    pstrNewFilterText = " AND [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(7)) & "'"
                End If
                m_HistoryCustomQuery = m_HistoryCustomQuery & pstrNewFilterText
            End If

            If NumberOfFieldsConfigured > 8 Then
                ltmpClassCustomHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(8)
                If m_HistoryCustomQuery = "" Then
                    pstrNewFilterText = "WHERE [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(8)) & "'"
                Else
                    pstrNewFilterText = " AND [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(8)) & "'"
                End If
                m_HistoryCustomQuery = m_HistoryCustomQuery & pstrNewFilterText
            End If

            If NumberOfFieldsConfigured > 9 Then
                ltmpClassCustomHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(9)
                If m_HistoryCustomQuery = "" Then
                    pstrNewFilterText = "WHERE [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(9)) & "'"
                Else
                    pstrNewFilterText = " AND [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(9)) & "'"
                End If
                m_HistoryCustomQuery = m_HistoryCustomQuery & pstrNewFilterText
            End If
        End If

        ' The sample rate is reset to zero for every history step, whatever value the previous
        ' window used.
        m_HistorySampleRate = 0
        'The way history works is that it sets
        'values into the series and then magically the
        'chart displays everything. 
        StopRuntime()
        ' Data loaded from a trend file marks the series as file-based, so the pens are set up
        ' again before history data is put into them.
        If m_InLoadTrendDataMode = True Then
            'If this was loaded from a trend data file then need to 
            'reset the series ready for live mode
            m_InLoadTrendDataMode = False
            ChartSetupTrendPens(True, True)
        End If
        ' The flag is set before the X axis is set up and the data is fetched. Any later Back or
        ' Forward click then takes the span-preserving branch instead of starting again from now.
        m_InHistoryMode = True
        ' The axis is anchored at the window's end time, which is the newer edge of the range
        ' being shown.
        ChartSetupXAxis(m_HistoryEndDateTime, True)

        'Need to clear these again as they may have old node info in them if 
        ' the trend was not connected
        colHistoryNetworkNodeInfo.Clear()
        ' Points and X values are cleared from every non-empty series, so the fetched history is
        ' not mixed with live points or with the previous window.
        For Each ltmpNLineSeries In m_Chart.Series
            If Not ltmpNLineSeries Is Nothing Then
                ltmpNLineSeries.Values.Clear()
                ltmpNLineSeries.XValues.Clear()
            End If
        Next
        'Clears the data for the valus label columns in the data grid
        SyncLock m_DataValuesForLegendHashtable.SyncRoot
            ' The legend value lists are cleared while holding the hashtable's SyncRoot, so any
            ' other code that locks the same object cannot see them half-cleared.
            For Each valueArray As ArrayList In m_DataValuesForLegendHashtable.Values
                valueArray.Clear()
            Next
        End SyncLock

        ' The fetch runs last because it depends on the window, the query, the mode flag and the
        ' emptied series set above.
        GetAllHistoryData()
    End Sub

    ''' <summary>
    ''' Moves the history window one time frame toward the present. From live mode the window starts
    ''' at now and ends one frame later. With a 600 second frame at 12:00:00 that is 12:00:00 to
    ''' 12:10:00. From history mode both edges move forward by the current span.
    ''' </summary>
    Private Sub ToolStripButtonHistoryForward_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonHistoryForward.Click
        Dim ltmpNLineSeries As NLineSeries
        Dim lStartDateTime As DateTime
        'How far to go forwards
        If m_InHistoryMode = False Then
            'If we are going from live data into history
            'then use the time frame that was in the last used 
            'live rate 
            lStartDateTime = DateAndTime.Now
            m_HistoryTimeFrame = m_ChartParameters.ChartRates.TimeFrame
            ' Unlike Back, the start here is now itself rather than an offset from it, so the
            ' live-to-history step has a different shape in each direction.
            m_HistoryStartDateTime = lStartDateTime
            m_HistoryEndDateTime = m_HistoryStartDateTime.AddTicks(m_HistoryTimeFrame * TimeSpan.TicksPerSecond)
        Else
            'If we are already in history then stay 
            'with whatever the current history time frame
            'is
            m_HistoryTimeFrame = (m_HistoryEndDateTime - m_HistoryStartDateTime).TotalSeconds
            ' A 09:30:00 to 10:00:00 window has a span of 1800 seconds and becomes 10:00:00 to
            ' 10:30:00. Nothing here stops the window moving past the current time.
            m_HistoryStartDateTime = m_HistoryStartDateTime.AddTicks(m_HistoryTimeFrame * TimeSpan.TicksPerSecond)
            m_HistoryEndDateTime = m_HistoryEndDateTime.AddTicks(m_HistoryTimeFrame * TimeSpan.TicksPerSecond)
        End If
        'If the custom history project is enabled then work out the 
        'new values for the custom history project
        If m_ChartParameters.CustomHistorySelect.CustomHistoryEnable = True Then
            ' The custom query is built exactly as in the Back handler, from the new window and
            ' the same stored values. Only the first ten fields are used.
            Dim NumberOfFieldsConfigured As Integer = m_ChartParameters.CustomHistorySelect.CustomHistoryFields.GetLength(0)
            Dim ltmpClassCustomHistoryField As ClassCustomHistoryField
            Dim pstrNewFilterText As String
            ' Cleared so that this click's clauses replace the previous ones instead of being
            ' appended to them.
            m_HistoryCustomQuery = ""
            If m_ChartParameters.CustomHistorySelect.CustomHistoryIncludeDateTime = True Then
                'We are applying a filter to the date and time
                'Make some new start and end times
                m_HistoryCustomQuery = "WHERE TheDateAndTimeFieldName Between '" & Format(m_HistoryStartDateTime, "yyyy-MM-dd HH:mm:ss") & "' And '" & Format(m_HistoryEndDateTime, "yyyy-MM-dd HH:mm:ss") & "'"
            End If
            ' WHERE goes on the first clause and AND on the rest. Names are bracketed and values
            ' are quoted after escaping.
            If NumberOfFieldsConfigured > 0 Then
                ltmpClassCustomHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(0)
                If m_HistoryCustomQuery = "" Then
                    pstrNewFilterText = "WHERE [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(0)) & "'"
                Else
                    pstrNewFilterText = " AND [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(0)) & "'"
                End If
                m_HistoryCustomQuery = m_HistoryCustomQuery & pstrNewFilterText
            End If
            If NumberOfFieldsConfigured > 1 Then
                ltmpClassCustomHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(1)
                If m_HistoryCustomQuery = "" Then
                    pstrNewFilterText = "WHERE [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(1)) & "'"
                Else
                    pstrNewFilterText = " AND [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(1)) & "'"
                End If
                m_HistoryCustomQuery = m_HistoryCustomQuery & pstrNewFilterText
            End If
            If NumberOfFieldsConfigured > 2 Then
                ltmpClassCustomHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(2)
                If m_HistoryCustomQuery = "" Then
                    pstrNewFilterText = "WHERE [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(2)) & "'"
                Else
                    pstrNewFilterText = " AND [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(2)) & "'"
                End If
                m_HistoryCustomQuery = m_HistoryCustomQuery & pstrNewFilterText
            End If
            If NumberOfFieldsConfigured > 3 Then
                ltmpClassCustomHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(3)
                If m_HistoryCustomQuery = "" Then
                    pstrNewFilterText = "WHERE [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(3)) & "'"
                Else
                    pstrNewFilterText = " AND [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(3)) & "'"
                End If
                m_HistoryCustomQuery = m_HistoryCustomQuery & pstrNewFilterText
            End If
            If NumberOfFieldsConfigured > 4 Then
                ltmpClassCustomHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(4)
                If m_HistoryCustomQuery = "" Then
                    pstrNewFilterText = "WHERE [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(4)) & "'"
                Else
                    pstrNewFilterText = " AND [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(4)) & "'"
                End If
                m_HistoryCustomQuery = m_HistoryCustomQuery & pstrNewFilterText
            End If
            If NumberOfFieldsConfigured > 5 Then
                ltmpClassCustomHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(5)
                If m_HistoryCustomQuery = "" Then
                    pstrNewFilterText = "WHERE [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(5)) & "'"
                Else
                    pstrNewFilterText = " AND [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(5)) & "'"
                End If
                m_HistoryCustomQuery = m_HistoryCustomQuery & pstrNewFilterText
            End If

            ' Fields 6 to 9 follow the same block. Keep them matched with the Back handler.
            If NumberOfFieldsConfigured > 6 Then
                ltmpClassCustomHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(6)
                If m_HistoryCustomQuery = "" Then
                    pstrNewFilterText = "WHERE [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(6)) & "'"
                Else
                    pstrNewFilterText = " AND [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(6)) & "'"
                End If
                m_HistoryCustomQuery = m_HistoryCustomQuery & pstrNewFilterText
            End If
            If NumberOfFieldsConfigured > 7 Then
                ltmpClassCustomHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(7)
                If m_HistoryCustomQuery = "" Then
                    pstrNewFilterText = "WHERE [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(7)) & "'"
                Else
                    pstrNewFilterText = " AND [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(7)) & "'"
                End If
                m_HistoryCustomQuery = m_HistoryCustomQuery & pstrNewFilterText
            End If

            If NumberOfFieldsConfigured > 8 Then
                ltmpClassCustomHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(8)
                If m_HistoryCustomQuery = "" Then
                    pstrNewFilterText = "WHERE [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(8)) & "'"
                Else
                    pstrNewFilterText = " AND [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(8)) & "'"
                End If
                m_HistoryCustomQuery = m_HistoryCustomQuery & pstrNewFilterText
            End If

            If NumberOfFieldsConfigured > 9 Then
                ltmpClassCustomHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(9)
                If m_HistoryCustomQuery = "" Then
                    pstrNewFilterText = "WHERE [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(9)) & "'"
                Else
                    pstrNewFilterText = " AND [" & EscapeFilterFieldName(ltmpClassCustomHistoryField.FieldName) & "] " & ltmpClassCustomHistoryField.GetComparisonSymbol & " '" & EscapeFilterValue(m_CustomHistoryLastValues(9)) & "'"
                End If
                m_HistoryCustomQuery = m_HistoryCustomQuery & pstrNewFilterText
            End If
        End If

        ' From here to the end, the steps match the Back handler. They use the new bounds and must
        ' stay in the same order.
        m_HistorySampleRate = 0
        'The way history works is that it sets
        'values into the series and then magically the
        'chart displays everything. 
        StopRuntime()
        ' Leaving trend-file mode sets the pens up again so the series can take history data.
        If m_InLoadTrendDataMode = True Then
            'If this was loaded from a trend data file then need to 
            'reset the series ready for live mode
            m_InLoadTrendDataMode = False
            ChartSetupTrendPens(True, True)
        End If
        ' History mode is entered before the axis setup and the fetch, which read the bounds
        ' computed above.
        m_InHistoryMode = True
        ChartSetupXAxis(m_HistoryEndDateTime, True)

        'Need to clear these again as they may have old node info in them if 
        ' the trend was not connected
        colHistoryNetworkNodeInfo.Clear()
        ' Old points are removed so that only the forward window's data gets plotted.
        For Each ltmpNLineSeries In m_Chart.Series
            If Not ltmpNLineSeries Is Nothing Then
                ltmpNLineSeries.Values.Clear()
                ltmpNLineSeries.XValues.Clear()
            End If
        Next
        'Clears the data for the valus label columns in the data grid
        SyncLock m_DataValuesForLegendHashtable.SyncRoot
            ' Emptied under the same SyncRoot lock that guards the legend value hashtable.
            For Each valueArray As ArrayList In m_DataValuesForLegendHashtable.Values
                valueArray.Clear()
            Next
        End SyncLock

        ' Fetches and plots the new window using m_HistoryCustomQuery when custom history is
        ' enabled.
        GetAllHistoryData()
    End Sub

    ''' <summary>
    ''' Concatenating with an empty string turns Nothing into an empty string before Replace runs.
    ''' Doubling each closing bracket stops a name from ending the bracketed identifier early: a]b
    ''' becomes a]]b.
    ''' </summary>
    Private Shared Function EscapeFilterFieldName(ByVal name As String) As String
        Return ("" & name).Replace("]", "]]")
    End Function

    ''' <summary>
    ''' Converts any value to text by concatenation, so Nothing gives an empty string and the number
    ''' 5 gives 5. Doubling single quotes keeps the text inside one quoted literal: it's becomes
    ''' it''s.
    ''' </summary>
    Private Shared Function EscapeFilterValue(ByVal value As Object) As String
        Return ("" & value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Only hides the history toolbar. The history mode flag, the window bounds and the chart data
    ''' are all left as they are.
    ''' </summary>
    Private Sub ToolStripButtonHistoryClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonHistoryClose.Click
        ToolStripHistory.Visible = False
    End Sub

    ''' <summary>
    ''' Visibility is set again each time the menu pops up, so changes to the toolbar settings show
    ''' up the next time the menu opens. Each item follows its own EnableEditButton flag.
    ''' </summary>
    Private Sub ContextMenuModify_Popup(ByVal sender As Object, ByVal e As EventArgs) Handles ContextMenuModify.Popup
        MenuItemModifyMenuPens.Visible = m_ChartParameters.Toolbar.EnableEditButtonPens
        MenuItemModifyMenuUpdateRates.Visible = m_ChartParameters.Toolbar.EnableEditButtonUpdateRates
        MenuItemModifyMenuXAxis.Visible = m_ChartParameters.Toolbar.EnableEditButtonXAxis
        MenuItemModifyMenuYAxis.Visible = m_ChartParameters.Toolbar.EnableEditButtonYAxis
        MenuItemModifyMenuView.Visible = m_ChartParameters.Toolbar.EnableEditButtonView
        MenuItemModifyMenuLimits.Visible = m_ChartParameters.Toolbar.EnableEditButtonLimits
        MenuItemModifyMenuLegend.Visible = m_ChartParameters.Toolbar.EnableEditButtonLegend
        MenuItemModifyMenuHeader.Visible = m_ChartParameters.Toolbar.EnableEditButtonHeader
        MenuItemModifyMenuMargins.Visible = m_ChartParameters.Toolbar.EnableEditButtonMargins
        MenuItemModifyMenuWalls.Visible = m_ChartParameters.Toolbar.EnableEditButtonWalls
        MenuItemModifyMenuMissingAppearance.Visible = m_ChartParameters.Toolbar.EnableEditButtonMissingAppearance
        MenuItemModifyMenuDataGrid.Visible = m_ChartParameters.Toolbar.EnableEditButtonDataGrid
        MenuItemModifyMenuToolbar.Visible = m_ChartParameters.Toolbar.EnableEditButtonToolbar
    End Sub

    ''' <summary>
    ''' The toolbar copy button and any other caller share the same CSV export.
    ''' </summary>
    Private Sub ToolStripButtonDataGridCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonDataGridCopy.Click
        CopyDataToClipboard()
    End Sub

    ''' <summary>
    ''' Builds comma-separated text with a header line of column names and then one line per row,
    ''' and puts it on the clipboard. With columns Time and Pen1 and a row holding 10:00 and a null,
    ''' the text is Time,Pen1, then 10:00, on the next line, each line ending in vbNewLine. Values
    ''' are written with ToString and are not quoted. An empty table still sets an empty string on
    ''' the clipboard.
    ''' </summary>
    Private Sub CopyDataToClipboard()
        Dim FieldIndex As Integer
        Dim ltmpDataColumn As DataColumn
        Dim ltmpDataRow As DataRow
        Dim CommaOrNot As String
        Dim TextToCopy As String = ""
        ' The separator is empty before the first field and becomes a comma after it, so no line
        ' starts with a comma.
        CommaOrNot = String.Empty
        If m_DataTable.Rows.Count > 0 Then
            For Each ltmpDataColumn In m_DataTable.Columns
                TextToCopy = TextToCopy & CommaOrNot & ltmpDataColumn.ColumnName
                CommaOrNot = ","
            Next
            TextToCopy = TextToCopy & vbNewLine
            For Each ltmpDataRow In m_DataTable.Rows
                ' Reset for each row, so that every data line starts without a leading separator.
                CommaOrNot = String.Empty
                For FieldIndex = 0 To m_DataTable.Columns.Count - 1 Step 1
                    ' Database nulls become empty fields, which keeps the column count on each
                    ' line the same as the header.
                    If Convert.IsDBNull(ltmpDataRow(FieldIndex)) = True Then
                        TextToCopy = TextToCopy & CommaOrNot & ""
                    Else
                        TextToCopy = TextToCopy & CommaOrNot & ltmpDataRow(FieldIndex).ToString
                    End If
                    CommaOrNot = ","
                Next
                TextToCopy = TextToCopy & vbNewLine
            Next
        End If
        ' The second argument asks the clipboard to keep the text after the application exits.
        Clipboard.SetDataObject(TextToCopy, True)
    End Sub

    ''' <summary>
    ''' The menu item and the toolbar button both open the same save dialog.
    ''' </summary>
    Private Sub MenuItemSaveData_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemSaveData.Click
        ShowSaveTrendDataDialog()
    End Sub

    ''' <summary>
    ''' The menu item and the toolbar button both open the same load dialog.
    ''' </summary>
    Private Sub MenuItemLoadData_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemLoadData.Click
        ShowLoadTrendDataDialog()
    End Sub

    Private Sub ToolStripButtonSaveData_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonSaveData.Click
        ShowSaveTrendDataDialog()
    End Sub

    Private Sub ToolStripButtonLoadData_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonLoadData.Click
        ShowLoadTrendDataDialog()
    End Sub

    ''' <summary>
    ''' Opens the dialog at the last path used and saves to the chosen file. SaveData returns the
    ''' exact text Success on success, and any other text is shown as the error message. The path is
    ''' remembered before the save is tried, so a failed save still becomes the next default.
    ''' </summary>
    Private Sub ShowSaveTrendDataDialog()
        SaveFileDialogForTrendData.FileName = m_LastUsedTrendDataPath
        If SaveFileDialogForTrendData.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            'Try to save a huge data file
            If SaveFileDialogForTrendData.FileName = "" Then
                MessageBox.Show("No file name was specified", "Cannot save trend data file", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                m_LastUsedTrendDataPath = SaveFileDialogForTrendData.FileName
                Dim peSuccessMessage As String
                peSuccessMessage = SaveData(m_LastUsedTrendDataPath)
                If peSuccessMessage <> "Success" Then
                    MessageBox.Show(peSuccessMessage, "Could not save trend data", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        End If
    End Sub

#End Region

End Class
