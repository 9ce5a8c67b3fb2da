' Switches the trend chart from live data into history mode and moves its two data cursors.
' ShowHistoryDatesForm (a dialog) and HistorySelect (a direct call) both set the shared history
' window fields: start, end, time frame in seconds, and sample rate zero. Each then stops runtime,
' leaves load-trend-data mode if it is active, rebuilds the X axis at the end time, empties every
' series and legend value list, and calls GetAllHistoryData. The dialog path also rebuilds
' m_HistoryCustomQuery from up to ten custom fields and keeps the raw entered text in
' m_CustomHistoryLastValues for the next opening. The cursor methods shift a constant line whose
' value is an OLE Automation date, refresh the chart, record which cursor moved, and update the
' legend.
Option Explicit On
Option Strict On

Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Collections
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.ComponentModel.Design
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Transactions
Imports Nevron.Chart
Imports Nevron.Chart.WinForm
Imports Nevron.GraphicsCore
Imports Nevron.Raster
Imports Nevron.UI
Imports Nevron.UI.WinForm.Docking
Imports Nevron.UI.WinForm.Controls
Imports Nevron.UI.WinForm.Layout
Imports Nevron.UI.WinForm.Input
Imports Nevron.Chart.Windows
Imports Nevron.System
Imports OPCTrendControl.ClassEU
Imports OPCTrendControl.ClassOPCTrendDataItem
Imports OPCTrendControl.ClassOPCTrendNetworkNode
Imports OPCTrendControl.ClassOPCTrendServer
Imports OPCTrendControl.ClassResources
Imports OPCTrendControl.DelegatesAndEnumerations
Imports OPCTrendControl.Constants
Imports OPCSystemsInterface

Partial Public Class OPCTrendControl
	Inherits System.Windows.Forms.UserControl
	Implements System.Runtime.Serialization.ISerializable


#Region "Variable Declaration Control Specific"

#End Region

	''' <summary>
	''' Shows the history date dialog and, on OK, applies the chosen range and custom filters before
	''' fetching history. On the first call, m_StartAndEndSet is still False and the range is seeded
	''' with defaults; later calls reopen the dialog with the last applied range. Cancel changes
	''' nothing beyond that first-time seeding.
	''' </summary>
	Private Sub ShowHistoryDatesForm()
		Dim i As Integer
		Dim customHistoryCount As Integer
		Dim customHistoryField As ClassCustomHistoryField
		Dim formatStr As String
		Dim formHist As FormHistoryDates
		Dim queryText As String

		' Runs once, because the flag is set at once. It seeds the last 24 hours ending now: with
		' Now at 10:00, start is 10:00 the day before and m_HistoryTimeFrame is 86400 seconds.
		' Each custom field's remembered value starts as its DefaultValue.
		If Not m_StartAndEndSet Then
			m_StartAndEndSet = True
			m_HistoryEndDateTime = Now
			m_HistoryStartDateTime = m_HistoryEndDateTime.AddDays(-1)
			m_HistoryTimeFrame = m_HistoryEndDateTime.Subtract(m_HistoryStartDateTime).TotalSeconds
			m_HistorySampleRate = 0
			' The length test only guards the loop; with zero fields the loop bound of -1 would
			' already skip it.
			If m_ChartParameters.CustomHistorySelect.CustomHistoryFields.GetLength(0) > 0 Then
				For i = 0 To m_ChartParameters.CustomHistorySelect.CustomHistoryFields.GetLength(0) - 1 Step 1
					m_CustomHistoryLastValues(i) = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(i).DefaultValue
				Next i
			End If
		End If

		formHist = New FormHistoryDates

		' Both pickers share one format string, and Format must be Custom or the CustomFormat
		' string is ignored by DateTimePicker.
		formatStr = m_ChartParameters.XAxis.DateTimeHistorySelectionFormat
		formHist.DateTimePickerStart.CustomFormat = formatStr
		formHist.DateTimePickerStart.Format = DateTimePickerFormat.Custom
		formHist.DateTimePickerEnd.CustomFormat = formatStr
		formHist.DateTimePickerEnd.Format = DateTimePickerFormat.Custom

		formHist.DateTimePickerStart.Value = m_HistoryStartDateTime
		formHist.DateTimePickerEnd.Value = m_HistoryEndDateTime

		' The checkbox starts from the stored flag, and the flag is written back only when OK is
		' pressed.
		formHist.CheckBoxReturnFullHistory.Checked = m_ReturnFullHistory

		' With custom history on, the start and end date controls appear only when the custom
		' select also includes date and time. Without custom history, they are always shown.
		If m_ChartParameters.CustomHistorySelect.CustomHistoryEnable Then

			If m_ChartParameters.CustomHistorySelect.CustomHistoryIncludeDateTime Then
				formHist.LabelStart.Visible = True
				formHist.LabelEnd.Visible = True
				formHist.DateTimePickerStart.Visible = True
				formHist.DateTimePickerEnd.Visible = True
			Else
				formHist.LabelStart.Visible = False
				formHist.LabelEnd.Visible = False
				formHist.DateTimePickerStart.Visible = False
				formHist.DateTimePickerEnd.Visible = False
			End If

			' Each block below shows one row when the count exceeds its index and hides it
			' otherwise. Each shown row adds 26 pixels of height, starting at 234 for one row, and
			' the last passing block sets the final size. For example, 3 fields end at 300 by 286.
			' With custom history on but zero fields, no size is set at all. Only the first ten
			' fields can be shown.
			customHistoryCount = m_ChartParameters.CustomHistorySelect.CustomHistoryFields.GetLength(0)

			If customHistoryCount > 0 Then
				formHist.Size = New Size(300, 234)
				formHist.LabelCustomHistoryField01.Visible = True
				formHist.TextBoxCustomHistoryField01.Visible = True
				customHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(0)
				' The label joins the field description and its comparison symbol with a space, so
				' the user sees the operator that will be used in the query.
				formHist.LabelCustomHistoryField01.Text = customHistoryField.Description & " " & customHistoryField.GetComparisonSymbol()
				' Pre-fills the box with the text last accepted for this field, or with its
				' DefaultValue before any accepted entry.
				formHist.TextBoxCustomHistoryField01.Text = m_CustomHistoryLastValues(0)
			Else
				formHist.LabelCustomHistoryField01.Visible = False
				formHist.TextBoxCustomHistoryField01.Visible = False
			End If

			If customHistoryCount > 1 Then
				formHist.Size = New Size(300, 260)
				formHist.LabelCustomHistoryField02.Visible = True
				formHist.TextBoxCustomHistoryField02.Visible = True
				customHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(1)
				formHist.LabelCustomHistoryField02.Text = customHistoryField.Description & " " & customHistoryField.GetComparisonSymbol()
				formHist.TextBoxCustomHistoryField02.Text = m_CustomHistoryLastValues(1)
			Else
				formHist.LabelCustomHistoryField02.Visible = False
				formHist.TextBoxCustomHistoryField02.Visible = False
			End If

			If customHistoryCount > 2 Then
				formHist.Size = New Size(300, 286)
				formHist.LabelCustomHistoryField03.Visible = True
				formHist.TextBoxCustomHistoryField03.Visible = True
				customHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(2)
				formHist.LabelCustomHistoryField03.Text = customHistoryField.Description & " " & customHistoryField.GetComparisonSymbol()
				formHist.TextBoxCustomHistoryField03.Text = m_CustomHistoryLastValues(2)
			Else
				formHist.LabelCustomHistoryField03.Visible = False
				formHist.TextBoxCustomHistoryField03.Visible = False
			End If

			If customHistoryCount > 3 Then
				formHist.Size = New Size(300, 312)
				formHist.LabelCustomHistoryField04.Visible = True
				formHist.TextBoxCustomHistoryField04.Visible = True
				customHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(3)
				formHist.LabelCustomHistoryField04.Text = customHistoryField.Description & " " & customHistoryField.GetComparisonSymbol()
				formHist.TextBoxCustomHistoryField04.Text = m_CustomHistoryLastValues(3)
			Else
				formHist.LabelCustomHistoryField04.Visible = False
				formHist.TextBoxCustomHistoryField04.Visible = False
			End If

			If customHistoryCount > 4 Then
				formHist.Size = New Size(300, 338)
				formHist.LabelCustomHistoryField05.Visible = True
				formHist.TextBoxCustomHistoryField05.Visible = True
				customHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(4)
				formHist.LabelCustomHistoryField05.Text = customHistoryField.Description & " " & customHistoryField.GetComparisonSymbol()
				formHist.TextBoxCustomHistoryField05.Text = m_CustomHistoryLastValues(4)
			Else
				formHist.LabelCustomHistoryField05.Visible = False
				formHist.TextBoxCustomHistoryField05.Visible = False
			End If

			If customHistoryCount > 5 Then
				formHist.Size = New Size(300, 364)
				formHist.LabelCustomHistoryField06.Visible = True
				formHist.TextBoxCustomHistoryField06.Visible = True
				customHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(5)
				formHist.LabelCustomHistoryField06.Text = customHistoryField.Description & " " & customHistoryField.GetComparisonSymbol()
				formHist.TextBoxCustomHistoryField06.Text = m_CustomHistoryLastValues(5)
			Else
				formHist.LabelCustomHistoryField06.Visible = False
				formHist.TextBoxCustomHistoryField06.Visible = False
			End If

			If customHistoryCount > 6 Then
				formHist.Size = New Size(300, 390)
				formHist.LabelCustomHistoryField07.Visible = True
				formHist.TextBoxCustomHistoryField07.Visible = True
				customHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(6)
				formHist.LabelCustomHistoryField07.Text = customHistoryField.Description & " " & customHistoryField.GetComparisonSymbol()
				formHist.TextBoxCustomHistoryField07.Text = m_CustomHistoryLastValues(6)
			Else
				formHist.LabelCustomHistoryField07.Visible = False
				formHist.TextBoxCustomHistoryField07.Visible = False
			End If

			If customHistoryCount > 7 Then
				formHist.Size = New Size(300, 416)
				formHist.LabelCustomHistoryField08.Visible = True
				formHist.TextBoxCustomHistoryField08.Visible = True
				customHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(7)
				formHist.LabelCustomHistoryField08.Text = customHistoryField.Description & " " & customHistoryField.GetComparisonSymbol()
				formHist.TextBoxCustomHistoryField08.Text = m_CustomHistoryLastValues(7)
			Else
				formHist.LabelCustomHistoryField08.Visible = False
				formHist.TextBoxCustomHistoryField08.Visible = False
			End If

			If customHistoryCount > 8 Then
				formHist.Size = New Size(300, 442)
				formHist.LabelCustomHistoryField09.Visible = True
				formHist.TextBoxCustomHistoryField09.Visible = True
				customHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(8)
				formHist.LabelCustomHistoryField09.Text = customHistoryField.Description & " " & customHistoryField.GetComparisonSymbol()
				formHist.TextBoxCustomHistoryField09.Text = m_CustomHistoryLastValues(8)
			Else
				formHist.LabelCustomHistoryField09.Visible = False
				formHist.TextBoxCustomHistoryField09.Visible = False
			End If

			If customHistoryCount > 9 Then
				formHist.Size = New Size(300, 468)
				formHist.LabelCustomHistoryField10.Visible = True
				formHist.TextBoxCustomHistoryField10.Visible = True
				customHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(9)
				formHist.LabelCustomHistoryField10.Text = customHistoryField.Description & " " & customHistoryField.GetComparisonSymbol()
				formHist.TextBoxCustomHistoryField10.Text = m_CustomHistoryLastValues(9)
			Else
				formHist.LabelCustomHistoryField10.Visible = False
				formHist.TextBoxCustomHistoryField10.Visible = False
			End If

		Else

			' Custom history off: the fixed 214-pixel height, all ten custom rows hidden, and the
			' date controls always visible.
			formHist.Size = New Size(300, 214)
			formHist.LabelCustomHistoryField01.Visible = False
			formHist.TextBoxCustomHistoryField01.Visible = False
			formHist.LabelCustomHistoryField02.Visible = False
			formHist.TextBoxCustomHistoryField02.Visible = False
			formHist.LabelCustomHistoryField03.Visible = False
			formHist.TextBoxCustomHistoryField03.Visible = False
			formHist.LabelCustomHistoryField04.Visible = False
			formHist.TextBoxCustomHistoryField04.Visible = False
			formHist.LabelCustomHistoryField05.Visible = False
			formHist.TextBoxCustomHistoryField05.Visible = False
			formHist.LabelCustomHistoryField06.Visible = False
			formHist.TextBoxCustomHistoryField06.Visible = False
			formHist.LabelCustomHistoryField07.Visible = False
			formHist.TextBoxCustomHistoryField07.Visible = False
			formHist.LabelCustomHistoryField08.Visible = False
			formHist.TextBoxCustomHistoryField08.Visible = False
			formHist.LabelCustomHistoryField09.Visible = False
			formHist.TextBoxCustomHistoryField09.Visible = False
			formHist.LabelCustomHistoryField10.Visible = False
			formHist.TextBoxCustomHistoryField10.Visible = False
			formHist.LabelStart.Visible = True
			formHist.LabelEnd.Visible = True
			formHist.DateTimePickerStart.Visible = True
			formHist.DateTimePickerEnd.Visible = True
		End If

		If formHist.ShowDialog() = DialogResult.OK Then
			Dim formHistoryStartDateTime As Date, formHistoryEndDateTime As Date
			' Stored before the date check, so this flag is kept even when the range is rejected
			' below.
			m_ReturnFullHistory = formHist.CheckBoxReturnFullHistory.Checked
			' Dates are read only when the pickers were shown. When custom history is on without
			' date and time, the previous m_HistoryStartDateTime and m_HistoryEndDateTime stay in
			' force unchanged.
			If Not m_ChartParameters.CustomHistorySelect.CustomHistoryEnable Or m_ChartParameters.CustomHistorySelect.CustomHistoryIncludeDateTime = True Then
				formHistoryStartDateTime = formHist.DateTimePickerStart.Value
				formHistoryEndDateTime = formHist.DateTimePickerEnd.Value

				' Equal or reversed dates show an error and leave the sub before runtime is
				' stopped, the query is rebuilt or any data is cleared. The stored range stays as
				' it was.
				If formHistoryStartDateTime >= formHistoryEndDateTime Then
					MessageBox.Show("End Date Must be Greater Than the Start Date and Time", "Error in History Selection", MessageBoxButtons.OK, MessageBoxIcon.Error)
					Exit Sub
				Else
					m_HistoryStartDateTime = formHistoryStartDateTime
					m_HistoryEndDateTime = formHistoryEndDateTime
					m_HistoryTimeFrame = m_HistoryEndDateTime.Subtract(m_HistoryStartDateTime).TotalSeconds
				End If

			End If
			' The custom query is rebuilt from empty on every OK, so earlier filters never
			' accumulate.
			If m_ChartParameters.CustomHistorySelect.CustomHistoryEnable Then
				m_HistoryCustomQuery = ""
				If m_ChartParameters.CustomHistorySelect.CustomHistoryIncludeDateTime Then
					' The date clause uses the fixed column text TheDateAndTimeFieldName and
					' quoted values in yyyy-MM-dd HH:mm:ss form, for example Between '...
					' 08:00:00' And '... 09:30:00'.
					m_HistoryCustomQuery = "WHERE TheDateAndTimeFieldName Between '" & Format(m_HistoryStartDateTime, "yyyy-MM-dd HH:mm:ss") & "' And '" & Format(m_HistoryEndDateTime, "yyyy-MM-dd HH:mm:ss") & "'"
				End If
				' The first clause added gets WHERE and every later one gets AND. The field name
				' is wrapped in brackets, and the entered text is single-quoted with inner quotes
				' doubled. If field A uses = with the value it's and field B uses > with 5, and
				' there is no date clause, the result is WHERE [A] = 'it''s' AND [B] > '5'. Values
				' are always quoted as text, even numeric ones.
				If customHistoryCount > 0 Then
					customHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(0)
					If m_HistoryCustomQuery = "" Then
						queryText = "WHERE [" & customHistoryField.FieldName & "] " & customHistoryField.GetComparisonSymbol() & " '" & formHist.TextBoxCustomHistoryField01.Text.Replace("'", "''") & "'"
					Else
						queryText = " AND [" & customHistoryField.FieldName & "] " & customHistoryField.GetComparisonSymbol() & " '" & formHist.TextBoxCustomHistoryField01.Text.Replace("'", "''") & "'"
					End If
					m_HistoryCustomQuery = m_HistoryCustomQuery & queryText
					' The raw, unescaped text is kept so the box shows exactly what the user typed
					' the next time the dialog opens.
					m_CustomHistoryLastValues(0) = formHist.TextBoxCustomHistoryField01.Text
				End If

				If customHistoryCount > 1 Then
					customHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(1)
					If m_HistoryCustomQuery = "" Then
						queryText = "WHERE [" & customHistoryField.FieldName & "] " & customHistoryField.GetComparisonSymbol() & " '" & formHist.TextBoxCustomHistoryField02.Text.Replace("'", "''") & "'"
					Else
						queryText = " AND [" & customHistoryField.FieldName & "] " & customHistoryField.GetComparisonSymbol() & " '" & formHist.TextBoxCustomHistoryField02.Text.Replace("'", "''") & "'"
					End If
					m_HistoryCustomQuery = m_HistoryCustomQuery & queryText
					m_CustomHistoryLastValues(1) = formHist.TextBoxCustomHistoryField02.Text
				End If

				If customHistoryCount > 2 Then
					customHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(2)
					If m_HistoryCustomQuery = "" Then
						queryText = "WHERE [" & customHistoryField.FieldName & "] " & customHistoryField.GetComparisonSymbol() & " '" & formHist.TextBoxCustomHistoryField03.Text.Replace("'", "''") & "'"
					Else
						queryText = " AND [" & customHistoryField.FieldName & "] " & customHistoryField.GetComparisonSymbol() & " '" & formHist.TextBoxCustomHistoryField03.Text.Replace("'", "''") & "'"
					End If
					m_HistoryCustomQuery = m_HistoryCustomQuery & queryText
					m_CustomHistoryLastValues(2) = formHist.TextBoxCustomHistoryField03.Text
				End If

				If customHistoryCount > 3 Then
					customHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(3)
					If m_HistoryCustomQuery = "" Then
						queryText = "WHERE [" & customHistoryField.FieldName & "] " & customHistoryField.GetComparisonSymbol() & " '" & formHist.TextBoxCustomHistoryField04.Text.Replace("'", "''") & "'"
					Else
						queryText = " AND [" & customHistoryField.FieldName & "] " & customHistoryField.GetComparisonSymbol() & " '" & formHist.TextBoxCustomHistoryField04.Text.Replace("'", "''") & "'"
					End If
					m_HistoryCustomQuery = m_HistoryCustomQuery & queryText
					m_CustomHistoryLastValues(3) = formHist.TextBoxCustomHistoryField04.Text
				End If

				If customHistoryCount > 4 Then
					customHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(4)
					If m_HistoryCustomQuery = "" Then
						queryText = "WHERE [" & customHistoryField.FieldName & "] " & customHistoryField.GetComparisonSymbol() & " '" & formHist.TextBoxCustomHistoryField05.Text.Replace("'", "''") & "'"
					Else
						queryText = " AND [" & customHistoryField.FieldName & "] " & customHistoryField.GetComparisonSymbol() & " '" & formHist.TextBoxCustomHistoryField05.Text.Replace("'", "''") & "'"
					End If
					m_HistoryCustomQuery = m_HistoryCustomQuery & queryText
					m_CustomHistoryLastValues(4) = formHist.TextBoxCustomHistoryField05.Text
				End If

				If customHistoryCount > 5 Then
					customHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(5)
					If m_HistoryCustomQuery = "" Then
						queryText = "WHERE [" & customHistoryField.FieldName & "] " & customHistoryField.GetComparisonSymbol() & " '" & formHist.TextBoxCustomHistoryField06.Text.Replace("'", "''") & "'"
					Else
						queryText = " AND [" & customHistoryField.FieldName & "] " & customHistoryField.GetComparisonSymbol() & " '" & formHist.TextBoxCustomHistoryField06.Text.Replace("'", "''") & "'"
					End If
					m_HistoryCustomQuery = m_HistoryCustomQuery & queryText
					m_CustomHistoryLastValues(5) = formHist.TextBoxCustomHistoryField06.Text
				End If

				If customHistoryCount > 6 Then
					customHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(6)
					If m_HistoryCustomQuery = "" Then
						queryText = "WHERE [" & customHistoryField.FieldName & "] " & customHistoryField.GetComparisonSymbol() & " '" & formHist.TextBoxCustomHistoryField07.Text.Replace("'", "''") & "'"
					Else
						queryText = " AND [" & customHistoryField.FieldName & "] " & customHistoryField.GetComparisonSymbol() & " '" & formHist.TextBoxCustomHistoryField07.Text.Replace("'", "''") & "'"
					End If
					m_HistoryCustomQuery = m_HistoryCustomQuery & queryText
					m_CustomHistoryLastValues(6) = formHist.TextBoxCustomHistoryField07.Text
				End If

				If customHistoryCount > 7 Then
					customHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(7)
					If m_HistoryCustomQuery = "" Then
						queryText = "WHERE [" & customHistoryField.FieldName & "] " & customHistoryField.GetComparisonSymbol() & " '" & formHist.TextBoxCustomHistoryField08.Text.Replace("'", "''") & "'"
					Else
						queryText = " AND [" & customHistoryField.FieldName & "] " & customHistoryField.GetComparisonSymbol() & " '" & formHist.TextBoxCustomHistoryField08.Text.Replace("'", "''") & "'"
					End If
					m_HistoryCustomQuery = m_HistoryCustomQuery & queryText
					m_CustomHistoryLastValues(7) = formHist.TextBoxCustomHistoryField08.Text
				End If

				If customHistoryCount > 8 Then
					customHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(8)
					If m_HistoryCustomQuery = "" Then
						queryText = "WHERE [" & customHistoryField.FieldName & "] " & customHistoryField.GetComparisonSymbol() & " '" & formHist.TextBoxCustomHistoryField09.Text.Replace("'", "''") & "'"
					Else
						queryText = " AND [" & customHistoryField.FieldName & "] " & customHistoryField.GetComparisonSymbol() & " '" & formHist.TextBoxCustomHistoryField09.Text.Replace("'", "''") & "'"
					End If
					m_HistoryCustomQuery = m_HistoryCustomQuery & queryText
					m_CustomHistoryLastValues(8) = formHist.TextBoxCustomHistoryField09.Text
				End If

				If customHistoryCount > 9 Then
					customHistoryField = m_ChartParameters.CustomHistorySelect.CustomHistoryFields(9)
					If m_HistoryCustomQuery = "" Then
						queryText = "WHERE [" & customHistoryField.FieldName & "] " & customHistoryField.GetComparisonSymbol() & " '" & formHist.TextBoxCustomHistoryField10.Text.Replace("'", "''") & "'"
					Else
						queryText = " AND [" & customHistoryField.FieldName & "] " & customHistoryField.GetComparisonSymbol() & " '" & formHist.TextBoxCustomHistoryField10.Text.Replace("'", "''") & "'"
					End If
					m_HistoryCustomQuery = m_HistoryCustomQuery & queryText
					m_CustomHistoryLastValues(9) = formHist.TextBoxCustomHistoryField10.Text
				End If
			End If

			' Reset to 0 on every accepted selection, matching HistorySelect and the first-time
			' defaults.
			m_HistorySampleRate = 0

			' Runtime is stopped before the series are cleared and history is fetched, and this
			' order is the same in HistorySelect.
			StopRuntime()

			' Leaving load-trend-data mode rebuilds the trend pens through ChartSetupTrendPens
			' before the history data is cleared and reloaded.
			If m_InLoadTrendDataMode Then
				m_InLoadTrendDataMode = False
				ChartSetupTrendPens(True, True)
			End If

			m_InHistoryMode = True

			' m_InHistoryMode is always True at this point, so the toolbar's visibility follows
			' only the HistoryToolbarVisible setting.
			ToolStripHistory.Visible = m_InHistoryMode And m_ChartParameters.Toolbar.HistoryToolbarVisible

			' The X axis is laid out from the history end time, so it must run after the range
			' fields above are final.
			ChartSetupXAxis(m_HistoryEndDateTime, True)

			' Per-node history information is cleared so that GetAllHistoryData starts from an
			' empty collection.
			colHistoryNetworkNodeInfo.Clear()

			Dim serie As NLineSeries
			' Every series is treated as an NLineSeries, so any other
			' series type in the chart throws here. X values are cleared together with Y values so
			' both stay the same length.
			For Each serie In m_Chart.Series
				If Not serie Is Nothing Then
					serie.Values.Clear()
					serie.XValues.Clear()
				End If
			Next serie

			' Only the lists held in the hashtable are emptied; the keys and list objects remain.
			' Holding SyncRoot keeps other code that locks the same SyncRoot from seeing a partly
			' cleared set.
			SyncLock (m_DataValuesForLegendHashtable.SyncRoot)
				Dim valueArray As ArrayList

				For Each valueArray In m_DataValuesForLegendHashtable.Values
					valueArray.Clear()
				Next

			End SyncLock

			' The wait cursor is set just before the fetch, which reads every range and query
			' field set above.
			Cursor.Current = Cursors.WaitCursor

			GetAllHistoryData()

		End If
	End Sub

	''' <summary>
	''' Puts the chart into history mode for a given range without showing the dialog. A start at or
	''' after the end is ignored silently, with no message and no state change. It leaves
	''' m_HistoryCustomQuery, m_ReturnFullHistory and m_StartAndEndSet untouched. While
	''' m_StartAndEndSet is False, a later ShowHistoryDatesForm call overwrites this range with the
	''' last-24-hours default.
	''' </summary>
	Public Sub HistorySelect(ByVal StartDate As Date, ByVal EndDate As Date)
		If StartDate >= EndDate Then
			Exit Sub
		End If
		m_HistoryStartDateTime = StartDate
		m_HistoryEndDateTime = EndDate
		' The time frame is derived in seconds, so a one-hour range gives 3600.
		m_HistoryTimeFrame = m_HistoryEndDateTime.Subtract(m_HistoryStartDateTime).TotalSeconds
		m_HistorySampleRate = 0

		' From here on, the steps repeat the dialog path in the same order: stop runtime, rebuild
		' pens if needed, enter history mode, set the axis, clear data, then fetch.
		StopRuntime()

		If m_InLoadTrendDataMode Then
			m_InLoadTrendDataMode = False
			ChartSetupTrendPens(True, True)
		End If

		m_InHistoryMode = True

		ToolStripHistory.Visible = m_InHistoryMode And m_ChartParameters.Toolbar.HistoryToolbarVisible

		ChartSetupXAxis(m_HistoryEndDateTime, True)

		colHistoryNetworkNodeInfo.Clear()

		Dim serie As NLineSeries
		For Each serie In m_Chart.Series
			If Not serie Is Nothing Then
				serie.Values.Clear()
				serie.XValues.Clear()
			End If
		Next serie

		' The same lock as the dialog path, so the legend lists are emptied as one step with
		' respect to other holders of SyncRoot.
		SyncLock (m_DataValuesForLegendHashtable.SyncRoot)
			Dim valueArray As ArrayList

			For Each valueArray In m_DataValuesForLegendHashtable.Values
				valueArray.Clear()
			Next
		End SyncLock

		Cursor.Current = Cursors.WaitCursor

		GetAllHistoryData()

	End Sub

	''' <summary>
	''' Turns the first data cursor on through SetDataCursorMode. The first cursor's Move methods do
	''' nothing while m_dataCursorMode is False.
	''' </summary>
	Public Sub ShowDataCursor()
		SetDataCursorMode(True)
	End Sub

	Public Sub HideDataCursor()
		SetDataCursorMode(False)
	End Sub

	''' <summary>
	''' Moves cursor 1 earlier in time. Seconds becomes ticks at 10,000,000 per second, so 1.5 gives
	''' 15,000,000. CLng rounds any fractional tick to a whole number. A negative Seconds moves the
	''' cursor later instead.
	''' </summary>
	Public Sub MoveDataCursorLeft(ByVal Seconds As Double)
		Dim ticksToAdd As Long
		Dim tempDate As DateTime

		If Not m_dataCursorMode Then
			Return
		Else
			ticksToAdd = CLng(Seconds * TimeSpan.TicksPerSecond)
			' The constant line stores an OLE Automation date. It is converted to DateTime so the
			' shift is exact in ticks, then converted back.
			tempDate = DateTime.FromOADate(m_constantLineDataCursor.Value)
			tempDate = tempDate.AddTicks(-ticksToAdd)
			' Only the assignment is inside Try, and a failure is swallowed. The refresh and
			' legend update still run, with the cursor at its old position.
			Try
				m_constantLineDataCursor.Value = tempDate.ToOADate
			Catch ex As Exception
			End Try
			m_ChartControl.Refresh()
			' True here and False in MoveDataCursor2Left, so the flag records which cursor moved
			' last before UpdateLegendFromDataCursorLocation runs.
			m_dataCursorModePrimary = True
			UpdateLegendFromDataCursorLocation()
		End If
	End Sub

	''' <summary>
	''' Mirrors MoveDataCursorLeft with the ticks added instead of subtracted. For example, 60
	''' seconds moves the cursor 600,000,000 ticks later.
	''' </summary>
	Public Sub MoveDataCursorRight(ByVal Seconds As Double)
		Dim ticksToAdd As Long
		Dim tempDate As DateTime

		If Not m_dataCursorMode Then
			Return
		Else
			ticksToAdd = CLng(Seconds * TimeSpan.TicksPerSecond)
			tempDate = DateTime.FromOADate(m_constantLineDataCursor.Value)
			tempDate = tempDate.AddTicks(ticksToAdd)
			Try
				m_constantLineDataCursor.Value = tempDate.ToOADate
			Catch ex As Exception
			End Try
			m_ChartControl.Refresh()
			m_dataCursorModePrimary = True
			UpdateLegendFromDataCursorLocation()
		End If
	End Sub
	''' <summary>
	''' Puts cursor 1 at an absolute time with no check against the axis range. An assignment that
	''' fails is ignored, and the chart and legend are still refreshed.
	''' </summary>
	Public Sub MoveDataCursorToSpecificDateAndTime(ByVal DesiredDateAndTime As DateTime)
		If Not m_dataCursorMode Then
			Return
		Else
			Try
				m_constantLineDataCursor.Value = DesiredDateAndTime.ToOADate
			Catch ex As Exception
			End Try
			m_ChartControl.Refresh()
			m_dataCursorModePrimary = True
			UpdateLegendFromDataCursorLocation()
		End If
	End Sub

	''' <summary>
	''' Turns the second data cursor on through SetDataCursorMode2. This is separate from the first
	''' cursor's mode.
	''' </summary>
	Public Sub ShowDataCursor2()
		SetDataCursorMode2(True)
	End Sub

	Public Sub HideDataCursor2()
		SetDataCursorMode2(False)
	End Sub

	''' <summary>
	''' Moves cursor 2 earlier by Seconds, converted to ticks as for cursor 1. It depends only on
	''' m_dataCursorMode2, so it works whether cursor 1 is on or off.
	''' </summary>
	Public Sub MoveDataCursor2Left(ByVal Seconds As Double)
		Dim ticksToAdd As Long
		Dim tempDate As DateTime

		If Not m_dataCursorMode2 Then
			Return
		Else
			ticksToAdd = CLng(Seconds * TimeSpan.TicksPerSecond)
			tempDate = DateTime.FromOADate(m_constantLineDataCursor2.Value)
			tempDate = tempDate.AddTicks(-ticksToAdd)
			Try
				m_constantLineDataCursor2.Value = tempDate.ToOADate
			Catch ex As Exception
			End Try
			m_ChartControl.Refresh()
			' Marks cursor 2 as the last cursor moved before the legend is updated from the cursor
			' location.
			m_dataCursorModePrimary = False
			UpdateLegendFromDataCursorLocation()
		End If
	End Sub

End Class
