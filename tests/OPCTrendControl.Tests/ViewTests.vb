Imports System.IO
Imports System.Reflection
Imports Nevron.Chart
Imports Nevron.Chart.WinForm
Imports Nevron.GraphicsCore
Imports Xunit

''' <summary>
''' The viewing jobs of the control as a user runs them: the data grid, data zoom, the data cursors, trend data
''' files, printing and the 3D view buttons.
''' </summary>
Public Class ViewTests

    <Fact>
    Public Sub DataGridShowsThePlottedValuesAndRefreshCopyCloseWork()
        Using h As New Harness({"Area1.Pump.Flow.Value", "Area1.Level.Value"})
            ' The grid is filled from the plotted values, so data must have arrived first.
            Assert.True(h.WaitForData())
            h.Trend.ToolStripButtonDataGrid.PerformClick()
            ' The pump lets the panel swap take effect before visibility is read.
            Harness.Pump()
            Assert.True(h.Trend.PanelDataView.Visible)
            Assert.False(h.ChartControl.Visible)
            ' The grid is the first DataGridView among that control's children.
            Dim grid As DataGridView = h.Trend.C1FlexGridData.Controls.OfType(Of DataGridView)().First()
            ' The first column is the time, followed by one column per pen in pen order.
            Assert.Equal({"Date/Time", "Area1.Pump.Flow.Value", "Area1.Level.Value"}, grid.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.HeaderText).ToArray())
            AssertGridHoldsSeries(h, grid)

            ' The trend keeps running behind the grid; Refresh takes the values plotted since.
            Dim firstTime As Object = grid.Rows(0).Cells(0).Value
            ' Waits up to 5 s for the chart's first sample to become newer than the grid's first
            ' row, which shows the trend kept running behind the grid.
            Assert.True(Harness.PumpUntil(Function() CDate(firstTime).ToOADate() < CDbl(h.Series(0).XValues(0)), 5))
            h.Trend.ToolStripButtonDataGridRefresh.PerformClick()
            AssertGridHoldsSeries(h, grid)

            h.Trend.ToolStripButtonDataGridCopy.PerformClick()
            ' The copied text is split into lines, and empty lines are dropped.
            Dim lines As String() = Clipboard.GetText().Split({vbNewLine}, StringSplitOptions.RemoveEmptyEntries)
            ' One header line plus one line per grid row.
            Assert.Equal(grid.Rows.Count + 1, lines.Length)
            Assert.Equal("Date/Time,Area1.Pump.Flow.Value,Area1.Level.Value", lines(0))
            ' A copied data line is each cell's ToString joined by commas.
            Assert.Equal(String.Join(",", grid.Rows(0).Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.Value.ToString())), lines(1))

            ' Closing the grid shows the chart and the toolbar again.
            h.Trend.ToolStripButtonDataGridClose.PerformClick()
            Assert.False(h.Trend.PanelDataView.Visible)
            Assert.True(h.ChartControl.Visible)
            Assert.True(h.Trend.ToolStrip.Visible)
            ' The Data Grid menu item toggles the panel: the first click opens it and the second
            ' closes it.
            h.Trend.MenuItemDataGrid.PerformClick()
            Assert.True(h.Trend.PanelDataView.Visible)
            h.Trend.MenuItemDataGrid.PerformClick()
            Assert.False(h.Trend.PanelDataView.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ZoomPagesTheTimeAxisTheCursorReadsThePageAndUnzoomRestoresTheView()
        Using h As New Harness({"Area1.Pump.Flow.Value", "Area1.Level.Value"})
            Assert.True(h.WaitForData())
            ' Runtime is stopped so the view range stays fixed and can be compared after
            ' unzooming.
            h.Trend.ToolStripButtonStopRuntime.PerformClick()
            Dim x As NAxis = h.Chart.Axis(StandardAxis.PrimaryX)
            Dim whole As NRange1DD = x.ViewRange

            ' After the menu entry and the two button clicks, the expected end state is zoom
            ' checked and Unzoom shown.
            h.Trend.MenuItemZoom.PerformClick()
            h.Trend.ToolStripButtonDataZoom.PerformClick()
            h.Trend.ToolStripButtonDataZoom.PerformClick()
            Assert.True(h.Trend.ToolStripButtonDataZoom.Checked)
            Assert.True(h.Trend.ToolStripButtonDataUnzoom.Visible)
            Assert.IsType(Of NDateTimeAxisPagingView)(x.PagingView)
            ' The range selection must be bound to the primary X and Y axes.
            Dim selection As NRangeSelection = CType(h.Chart, NCartesianChart).RangeSelections.Cast(Of NRangeSelection)().First()
            Assert.Equal({CInt(StandardAxis.PrimaryX), CInt(StandardAxis.PrimaryY)}, {selection.HorizontalAxisId, selection.VerticalAxisId})
            ' Data zoom installs exactly two tools: an axis scroll tool first and a data zoom tool
            ' second.
            Dim tools As NTool() = h.ChartControl.Controller.Tools.Cast(Of NTool)().ToArray()
            Assert.Equal(2, tools.Length)
            Assert.IsType(Of NAxisScrollTool)(tools(0))
            Assert.True(DirectCast(tools(1), NDataZoomTool).AlwaysZoomIn)

            ' What the chart library's zoom drag does: page the axis onto the second half of the view.
            x.PagingView.Enabled = True
            ' For a view from B to E, the page runs from (B + E) / 2 to E.
            x.PageRange = New NRange1DD((whole.Begin + whole.End) / 2, whole.End)
            h.Trend.ShowDataCursor()
            ' The cursor is placed by the time of sample 450, and the legend must then read that
            ' exact sample.
            h.Trend.MoveDataCursorToSpecificDateAndTime(Date.FromOADate(CDbl(h.Series(0).XValues(450))))
            AssertLegendShowsSample(h, 450)

            ' Unzoom must turn paging off, drop the range selection, reset both buttons and
            ' restore the view range exactly.
            h.Trend.MenuItemUnZoom.PerformClick()
            Assert.False(x.PagingView.Enabled)
            Assert.Equal(0, CType(h.Chart, NCartesianChart).RangeSelections.Count)
            Assert.False(h.Trend.ToolStripButtonDataZoom.Checked)
            Assert.False(h.Trend.ToolStripButtonDataUnzoom.Visible)
            Assert.Equal(whole, x.ViewRange)
            ' After unzooming, the cursor still reads the sample at the requested time.
            h.Trend.MoveDataCursorToSpecificDateAndTime(Date.FromOADate(CDbl(h.Series(0).XValues(100))))
            AssertLegendShowsSample(h, 100)
        End Using
    End Sub

    <Fact>
    Public Sub ALiveZoomKeepsItsPartOfEachNewTimeFrameAndTheCursorReadsInIt()
        Using h As New Harness({"Area1.Pump.Flow.Value", "Area1.Level.Value"})
            Assert.True(h.WaitForData())
            Dim x As NAxis = h.Chart.Axis(StandardAxis.PrimaryX)
            ' Zoom is turned on while the trend is still running.
            h.Trend.ToolStripButtonDataZoom.PerformClick()
            ' The zoom drag pages the axis onto the middle half of the 600 s time frame.
            Dim whole As NRange1DD = x.ViewRange
            x.PagingView.Enabled = True
            ' The page is the middle half of the view. In a 600 s frame that is 150 s to 450 s
            ' after the frame's start.
            x.PageRange = New NRange1DD(whole.Begin + (whole.End - whole.Begin) / 4, whole.End - (whole.End - whole.Begin) / 4)
            ' Four successive frame moves are checked.
            For packet As Integer = 1 To 4
                Dim frameStart As Double = CDbl(h.Series(0).XValues(0))
                ' Waits up to 5 s for the chart's first time to advance, which marks a new frame.
                Assert.True(Harness.PumpUntil(Function() CDbl(h.Series(0).XValues(0)) > frameStart, 5))
                frameStart = CDbl(h.Series(0).XValues(0))
                ' OLE Automation dates count days, so multiplying by 86400 gives seconds. The page
                ' must stay at 150 s and 450 s from each new frame start, to one decimal place.
                Assert.Equal(150, (x.PageRange.Begin - frameStart) * 86400, 1)
                Assert.Equal(450, (x.PageRange.End - frameStart) * 86400, 1)
            Next
            ' Runtime is stopped before the cursor is used, because the cursor only works when the
            ' trend is not running.
            h.Trend.ToolStripButtonStopRuntime.PerformClick()
            h.Trend.ShowDataCursor()
            h.Trend.MoveDataCursorToSpecificDateAndTime(Date.FromOADate(CDbl(h.Series(0).XValues(200))))
            AssertLegendShowsSample(h, 200)
        End Using
    End Sub

    <Fact>
    Public Sub DataCursorsShowThePensValuesAtTheirTimeAndTheButtonsTurnThemOff()
        Using h As New Harness({"Area1.Pump.Flow.Value", "Area1.Level.Value"})
            Assert.True(h.WaitForData())
            Dim lines As NAxisConstLineCollection = h.Chart.Axis(StandardAxis.PrimaryX).ConstLines
            ' Not while the trend runs.
            Assert.False(h.Trend.ToolStripButtonDataCursor.Visible)
            h.Trend.ShowDataCursor()
            Assert.Equal(0, lines.Count)

            h.Trend.ToolStripButtonStopRuntime.PerformClick()
            ' Each active cursor adds one constant line on the X axis.
            h.Trend.ToolStripButtonDataCursor.PerformClick()
            Assert.True(h.Trend.ToolStripButtonDataCursor.Checked)
            Assert.Equal(1, lines.Count)
            h.Trend.MoveDataCursorToSpecificDateAndTime(Date.FromOADate(CDbl(h.Series(0).XValues(100))))
            AssertLegendShowsSample(h, 100)
            ' Moving right by 5 takes the cursor from sample 100 to sample 105.
            h.Trend.MoveDataCursorRight(5)
            AssertLegendShowsSample(h, 105)

            ' Dragging with the left button a quarter of the way across the plot.
            Dim plotLeft As Double = h.Chart.Location.X.Value / 100 * h.ChartControl.Width
            Dim plotWidth As Double = h.Chart.Size.Width.Value / 100 * h.ChartControl.Width
            ' OnMouseMove is protected, so it is called through reflection with the left button
            ' held down.
            GetType(Control).GetMethod("OnMouseMove", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(h.ChartControl, {New MouseEventArgs(MouseButtons.Left, 0, CInt(plotLeft + plotWidth / 4), 100, 0)})
            ' The sample is found by matching the legend's time text, and the range 148 to 152
            ' allows for pixel rounding.
            Dim dragged As Integer = FindSample(h, h.LegendTexts(0))
            Assert.InRange(dragged, 148, 152)
            AssertLegendShowsSample(h, dragged)

            ' Cursor 2 adds its time and values after those of cursor 1.
            h.Trend.ToolStripButtonDataCursor2.PerformClick()
            h.Trend.MoveDataCursor2ToSpecificDateAndTime(Date.FromOADate(CDbl(h.Series(0).XValues(400))))
            ' Legend item 0 shows both times, cursor 1 first, separated by a single space.
            Assert.Equal(TimeText(h, dragged) & " " & TimeText(h, 400), h.LegendTexts(0))
            Assert.Contains(ValueText(h, 0, dragged) & " " & ValueText(h, 0, 400), h.LegendTexts(1))
            Assert.Equal(2, lines.Count)

            ' Turning cursor 1 off leaves only cursor 2's line. Turning cursor 2 off as well
            ' leaves none.
            h.Trend.ToolStripButtonDataCursor.PerformClick()
            Assert.False(h.Trend.ToolStripButtonDataCursor.Checked)
            Assert.Equal(1, lines.Count)
            h.Trend.ToolStripButtonDataCursor2.PerformClick()
            Assert.False(h.Trend.ToolStripButtonDataCursor2.Checked)
            Assert.Equal(0, lines.Count)
        End Using
    End Sub

    <Fact>
    Public Sub SaveDataThenLoadDataThroughTheFileDialogsGivesBackTheSameSeries()
        ' A unique temporary name with the .trend extension, deleted in the Finally block.
        Dim trendFile As String = Path.Combine(Path.GetTempPath(), "opctrend-" & Guid.NewGuid().ToString("N") & ".trend")
        Try
            Dim times As Object(), flow As Object(), level As Object(), view As NRange1DD
            Using h As New Harness({"Area1.Pump.Flow.Value", "Area1.Level.Value"})
                Assert.True(h.WaitForData())
                ' Runtime is stopped so the snapshot taken after saving matches what was written.
                h.Trend.StopRuntime()
                ' The file answer is queued before the click that opens the save dialog.
                Harness.AnswerFileDialog(trendFile)
                h.Trend.ToolStripButtonSaveData.PerformClick()
                ' The values are copied out while this harness is alive, so they can be compared
                ' after it is disposed.
                times = Items(h.Series(0).XValues)
                flow = Items(h.Series(0).Values)
                level = Items(h.Series(1).Values)
                view = h.Chart.Axis(StandardAxis.PrimaryX).ViewRange
            End Using
            Assert.True(IO.File.Exists(trendFile))

            ' The second harness has a different single pen, so the two series and their names can
            ' only come from the file.
            Using h As New Harness({"Area2.Pressure.Value"})
                Assert.True(h.WaitForData())
                Harness.AnswerFileDialog(trendFile)
                h.Trend.MenuItemLoadData.PerformClick()
                ' Loading data turns runtime off.
                Assert.False(h.Trend.Runtime)
                Assert.Equal(2, h.Chart.Series.Count)
                Assert.Equal({"Area1.Pump.Flow.Value", "Area1.Level.Value"}, {h.Series(0).Name, h.Series(1).Name})
                Assert.Equal(times, Items(h.Series(0).XValues))
                Assert.Equal(times, Items(h.Series(1).XValues))
                Assert.Equal(flow, Items(h.Series(0).Values))
                Assert.Equal(level, Items(h.Series(1).Values))
                ' The view range, in OLE Automation days, must match to six decimal places.
                Assert.Equal(view.Begin, h.Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin, 6)
                Assert.Equal(view.End, h.Chart.Axis(StandardAxis.PrimaryX).ViewRange.End, 6)
                ' The configuration file is not a trend data file, so loading it returns a message
                ' starting with this text.
                Assert.StartsWith("Error in loading file.", h.Trend.LoadData(h.ConfigurationFile))
            End Using
        Finally
            IO.File.Delete(trendFile)
        End Try
    End Sub

    <Fact>
    Public Sub FullHistorySavedAndLoadedKeepsItsSamplesAndAZoomedCursorReadsTheNearestOne()
        ' GetTempFileName creates an empty file, which SaveData then writes to.
        Dim trendFile As String = Path.GetTempFileName()
        Try
            Using h As New Harness({"Area1.Pump.Speed.Value", "Area2.Temperature.Value"})
                Assert.True(h.WaitForData())
                h.Trend.CustomHistorySelect.ReturnAllData = True
                ' The period ends a little after now, so the samples stop before its end.
                Dim periodEnd As Date = Now.Date.AddSeconds(Math.Floor(Now.TimeOfDay.TotalSeconds) + 5)
                h.Trend.HistorySelect(periodEnd.AddMinutes(-5), periodEnd)
                ' Waits up to 10 s until both series hold more than 200 samples.
                Assert.True(Harness.PumpUntil(Function() h.Series(0).Values.Count > 200 AndAlso h.Series(1).Values.Count > 200, 10))
                Dim times As Object() = Items(h.Series(0).XValues)
                Dim speed As Object() = Items(h.Series(0).Values)
                Assert.Equal("Success", h.Trend.SaveData(trendFile))

                ' Loading back into the same control must give the same times and values.
                Assert.Equal("Success", h.Trend.LoadData(trendFile))
                Assert.Equal(times, Items(h.Series(0).XValues))
                Assert.Equal(speed, Items(h.Series(0).Values))

                h.Trend.ToolStripButtonDataZoom.PerformClick()
                Dim x As NAxis = h.Chart.Axis(StandardAxis.PrimaryX)
                Dim whole As NRange1DD = x.ViewRange
                x.PagingView.Enabled = True
                ' The page covers 10 % to 60 % of the view's span.
                x.PageRange = New NRange1DD(whole.Begin + (whole.End - whole.Begin) * 0.1, whole.Begin + (whole.End - whole.Begin) * 0.6)
                h.Trend.ShowDataCursor()
                ' CInt rounds the index: 300 samples give k = 105.
                Dim k As Integer = CInt(times.Length * 0.35)
                h.Trend.MoveDataCursorToSpecificDateAndTime(Date.FromOADate(CDbl(times(k))))
                Dim shown As Integer = FindSample(h, h.LegendTexts(0))
                ' The cursor may read a nearby sample, and a tolerance of two samples either side
                ' is allowed.
                Assert.InRange(shown, k - 2, k + 2)
                AssertLegendShowsSample(h, shown)
            End Using
        Finally
            File.Delete(trendFile)
        End Try
    End Sub

    <Fact>
    Public Sub PrintShowsThePrintDialogOnTheChart()
        Using h As New Harness({"Area1.Pump.Flow.Value"})
            ' Cancel is clicked inside the dialog, and the returned list records each dialog that
            ' was handled.
            Dim seen As List(Of String) = Harness.OnDialog(Of Form)(Sub(f) Harness.Descendants(f).OfType(Of Button)().First(Function(b) b.Text = "Cancel").PerformClick(), "DialogForm")
            h.Trend.ToolStripButtonPrint.PerformClick()
            ' Exactly one dialog is expected, with a recorded text starting with "Print:".
            Assert.StartsWith("Print:", Assert.Single(seen))
            ' The private field read through the harness must hold a value after printing.
            Assert.NotNull(h.Field("m_PrintManager"))
        End Using
    End Sub

    <Fact>
    Public Sub ViewButtonsSetProjectionToolsLightingAndRenderSurface()
        Using h As New Harness({"Area1.Pump.Flow.Value"})
            Assert.True(h.WaitForData())
            h.Trend.ToolStripButtonViewPerspective.PerformClick()
            Assert.Equal(PredefinedProjection.Perspective, h.Chart.Projection.PredefinedProjection)
            h.Trend.ToolStripButtonViewOrthogonal.PerformClick()
            Assert.Equal(PredefinedProjection.Orthogonal, h.Chart.Projection.PredefinedProjection)

            ' The view tools take the place of a data cursor.
            h.Trend.StopRuntime()
            h.Trend.ShowDataCursor()
            h.Trend.ToolStripButtonViewRotate.PerformClick()
            Assert.False(h.Trend.ToolStripButtonDataCursor.Checked)
            Assert.Equal(0, h.Chart.Axis(StandardAxis.PrimaryX).ConstLines.Count)
            ' Each view tool replaces the chart's tools with a single tool of its own kind.
            Assert.IsType(Of NTrackballTool)(h.ChartControl.Controller.Tools.Cast(Of NTool)().Single())
            h.Trend.ToolStripButtonViewZoom.PerformClick()
            Assert.IsType(Of NZoomTool)(h.ChartControl.Controller.Tools.Cast(Of NTool)().Single())
            h.Trend.ToolStripButtonViewMove.PerformClick()
            Assert.IsType(Of NOffsetTool)(h.ChartControl.Controller.Tools.Cast(Of NTool)().Single())
            ' Only the last chosen view button stays checked.
            Assert.Equal({False, False, True}, {h.Trend.ToolStripButtonViewRotate.Checked, h.Trend.ToolStripButtonViewZoom.Checked, h.Trend.ToolStripButtonViewMove.Checked})

            h.Trend.ToolStripButtonViewPerspective.PerformClick()
            ' The rotation and elevation are made non-zero so the 2D button's reset to 0 is
            ' visible.
            h.Chart.Projection.Rotation = 30
            h.Chart.Projection.Elevation = 20
            h.Trend.ToolStripButtonView2D.PerformClick()
            Assert.Equal(PredefinedProjection.Orthogonal, h.Chart.Projection.PredefinedProjection)
            Assert.Equal({0.0F, 0.0F}, {h.Chart.Projection.Rotation, h.Chart.Projection.Elevation})

            ' The lighting type is chosen in the dialog that the Lighting button opens, and it
            ' must turn lighting on with the matching light model.
            Harness.OnDialog(Of OPCTrendControl.FormChartProperties)(
                Sub(f)
                    CType(f.PropertyGridChart.SelectedObject, OPCTrendControl.ClassChartViews).Lighting = OPCTrendControl.LightingTypes.ShinyTopLeft
                    f.Close()
                End Sub)
            h.Trend.ToolStripButtonViewLighting.PerformClick()
            Assert.True(h.Chart.LightModel.EnableLighting)
            Assert.Equal(PredefinedLightModel.ShinyTopLeft, h.Chart.LightModel.PredefinedLightModel)

            ' RenderMode3D switches the chart between rendering to the window and rendering to a
            ' bitmap.
            h.Trend.RenderMode3D = True
            Assert.Equal(RenderSurface.Window, h.ChartControl.Settings.RenderSurface)
            h.Trend.RenderMode3D = False
            Assert.Equal(RenderSurface.Bitmap, h.ChartControl.Settings.RenderSurface)
        End Using
    End Sub

    ' Every grid row holds the time and each pen's value of the same sample of the chart.
    Private Shared Sub AssertGridHoldsSeries(ByVal h As Harness, ByVal grid As DataGridView)
        ' The row count follows the first series, and every row is compared with that row index in
        ' both series.
        Assert.Equal(h.Series(0).Values.Count, grid.Rows.Count)
        For r As Integer = 0 To grid.Rows.Count - 1
            ' The row time is compared with the chart's time in OLE Automation days, to eight
            ' decimal places.
            Assert.Equal(CDbl(h.Series(0).XValues(r)), CDate(grid.Rows(r).Cells(0).Value).ToOADate(), 8)
            Assert.Equal(h.Series(0).Values(r), grid.Rows(r).Cells(1).Value)
            Assert.Equal(h.Series(1).Values(r), grid.Rows(r).Cells(2).Value)
        Next
    End Sub

    ' Legend item 0 shows the time of the sample and each pen's item its value there.
    Private Shared Sub AssertLegendShowsSample(ByVal h As Harness, ByVal sample As Integer)
        Assert.Equal(TimeText(h, sample), h.LegendTexts(0))
        For p As Integer = 0 To h.Chart.Series.Count - 1
            ' Contains is used because a pen's legend item may hold more than the value text.
            Assert.Contains(ValueText(h, p, sample), h.LegendTexts(p + 1))
        Next
    End Sub

    Private Shared Function TimeText(ByVal h As Harness, ByVal sample As Integer) As String
        ' All pens share the first series' times, formatted with the X axis's date and time
        ' format.
        Return Date.FromOADate(CDbl(h.Series(0).XValues(sample))).ToString(h.Trend.XAxis.DateTimeFormat)
    End Function

    Private Shared Function ValueText(ByVal h As Harness, ByVal pen As Integer, ByVal sample As Integer) As String
        ' Each pen's value is formatted with that pen's own legend format.
        Return CDbl(h.Series(pen).Values(sample)).ToString(h.Trend.Pens(pen).LegendValueFormat)
    End Function

    Private Shared Function FindSample(ByVal h As Harness, ByVal time As String) As Integer
        ' Returns the first sample whose formatted time matches, so if several samples format
        ' alike the earliest one wins. First throws when none matches.
        Return Enumerable.Range(0, h.Series(0).XValues.Count).First(Function(i) TimeText(h, i) = time)
    End Function

    Private Shared Function Items(ByVal data As NDataSeriesDouble) As Object()
        ' Copies the values into an array, so they can be compared after the series changes or the
        ' harness is disposed.
        Return Enumerable.Range(0, data.Count).Select(Function(i) data(i)).ToArray()
    End Function

End Class
