Imports System.ComponentModel
Imports Nevron.Chart
Imports OPCTrendControl
Imports Xunit

''' <summary>The settings dialogs, the configuration file, modify mode and the toolbar and menu settings.</summary>
Public Class SettingsTests

    ''' <summary>
    ''' Joins every chart label's text with "|": labels "A" and "B" give "A|B". A chart with a
    ''' single header label gives just that label's text.
    ''' </summary>
    Private Shared Function Header(ByVal chart As Nevron.Chart.WinForm.NChartControl) As String
        Return String.Join("|", chart.Labels.Cast(Of NLabel)().Select(Function(l) l.Text))
    End Function

    <Fact>
    Public Sub HeaderChangedInThePropertyGridReachesTheChartTheFileAndASecondControl()
        Using h As New Harness({"Area1.Pump.Flow.Value"})
            Dim title As String = Nothing
            Harness.OnDialog(Of FormChartProperties)(
                Sub(f)
                    title = f.Text
                    ' The selected object's type is not named here, so its Text property is set
                    ' through its property descriptor, the way the property grid sets values.
                    Dim settings As Object = f.PropertyGridChart.SelectedObject
                    TypeDescriptor.GetProperties(settings)("Text").SetValue(settings, "Plant trend")
                    f.Close()
                End Sub)
            h.Trend.MenuItemModifyHeader.PerformClick()

            ' The dialog's title names the settings group it shows.
            Assert.Equal("Header", title)
            Assert.Equal("Plant trend", Header(h.ChartControl))
            ' The second control must read the new header both into its settings and onto its
            ' chart, which shows the change was saved.
            Using again As New Reopened(h.ConfigurationFile)
                Assert.Equal("Plant trend", again.Trend.Header.Text)
                Assert.Equal("Plant trend", Header(again.ChartControl))
            End Using
        End Using
    End Sub

    ''' <summary>Each settings entry of the right-click menu, of the Edit button's menu and the Lighting button opens its group.</summary>
    <Fact>
    Public Sub EveryModifyEntryOpensItsSettingsGroup()
        Using h As New Harness({"Area1.Pump.Flow.Value"})
            Dim t = h.Trend
            ' Each tuple holds the settings object the dialog must show, the title it must have,
            ' and the menu items or toolbar buttons that should open it.
            Dim groups As New List(Of Tuple(Of Object, String, Object())) From {
                Tuple.Create(Of Object, String, Object())(t.ChartRates, "Chart Rates", {t.MenuItemModifyChartRates, t.MenuItemModifyMenuUpdateRates}),
                Tuple.Create(Of Object, String, Object())(t.XAxis, "X Axis", {t.MenuItemModifyXAxis, t.MenuItemModifyMenuXAxis}),
                Tuple.Create(Of Object, String, Object())(t.YAxis, "Y Axis", {t.MenuItemModifyYAxis, t.MenuItemModifyMenuYAxis}),
                Tuple.Create(Of Object, String, Object())(t.Views, "Views", {t.MenuItemModifyView, t.MenuItemModifyMenuView, t.ToolStripButtonViewLighting}),
                Tuple.Create(Of Object, String, Object())(t.Limits, "Limits", {t.MenuItemModifyLimits, t.MenuItemModifyMenuLimits}),
                Tuple.Create(Of Object, String, Object())(t.Legend, "Legend", {t.MenuItemModifyLegend, t.MenuItemModifyMenuLegend}),
                Tuple.Create(Of Object, String, Object())(t.Header, "Header", {t.MenuItemModifyHeader, t.MenuItemModifyMenuHeader}),
                Tuple.Create(Of Object, String, Object())(t.ChartMargins, "Margins", {t.MenuItemModifyMargins, t.MenuItemModifyMenuMargins}),
                Tuple.Create(Of Object, String, Object())(t.Walls, "Walls", {t.MenuItemModifyWalls, t.MenuItemModifyMenuWalls}),
                Tuple.Create(Of Object, String, Object())(t.MissingDataAppearance, "MissingAppearance", {t.MenuItemModifyMissingAppearance, t.MenuItemModifyMenuMissingAppearance}),
                Tuple.Create(Of Object, String, Object())(t.CustomHistorySelect, "Custom History", {t.MenuItemModifyCustomHistory, t.MenuItemModifyMenuCustomHistory}),
                Tuple.Create(Of Object, String, Object())(t.DataGrid, "Data Grid", {t.MenuItemModifyDataGrid, t.MenuItemModifyMenuDataGrid}),
                Tuple.Create(Of Object, String, Object())(t.Toolbar, "Toolbar", {t.MenuItemModifyToolbar, t.MenuItemModifyMenuToolbar})}
            ' Mismatches are collected rather than asserted one by one, so a single failure lists
            ' every wrong entry.
            Dim wrong As New List(Of String)
            For Each g In groups
                For Each entry As Object In g.Item3
                    Dim shown As Object = Nothing
                    Dim title As String = Nothing
                    ' A new handler is registered for each entry, since each click opens the
                    ' dialog again.
                    Harness.OnDialog(Of FormChartProperties)(
                        Sub(f)
                            shown = f.PropertyGridChart.SelectedObject
                            title = f.Text
                            f.Close()
                        End Sub)
                    ' MenuItem and ToolStripItem have no common base with PerformClick, so the
                    ' entry is cast by its type.
                    If TypeOf entry Is MenuItem Then CType(entry, MenuItem).PerformClick() Else CType(entry, ToolStripItem).PerformClick()
                    ' IsNot compares identity: the dialog must show the control's own settings
                    ' object, not an equal copy.
                    If shown IsNot g.Item1 OrElse title <> g.Item2 Then wrong.Add(g.Item2 & " from " & entry.ToString() & ": " & title)
                Next
            Next
            Assert.Empty(wrong)
        End Using
    End Sub

    <Fact>
    Public Sub ModifyModeShowsTheModifyButtonAndKeepsRuntimeOff()
        Using h As New Harness({"Area1.Pump.Flow.Value"}, modifyMode:=True)
            ' The 1.5 s pump gives a runtime time to start if modify mode failed to hold it off.
            Harness.Pump(1.5)
            Assert.False(h.Trend.Runtime)
            ' The private field read through the harness is expected to hold no entries while
            ' runtime stays off.
            Assert.Equal(0, CType(h.Field("colOPCSystems"), SortedList).Count)
            Assert.True(h.Trend.ButtonModify.Visible)
            ' The button is above the chart, and its click opens the modify menu, closed again as soon as it shows.
            Dim button As Button = h.Trend.ButtonModify
            ' GetChildAtPoint at the button's centre must return the button itself, so nothing
            ' covers it.
            Assert.Same(button, h.Trend.GetChildAtPoint(New Point(button.Left + button.Width \ 2, button.Top + button.Height \ 2)))
            Dim opened As Boolean = False
            ' Wnd is a private field of Menu, read through reflection to reach the window that
            ' shows the popup.
            Dim menuWindow As Reflection.FieldInfo = GetType(Menu).GetField("Wnd", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            AddHandler h.Trend.ContextMenuModify.Popup,
                Sub()
                    opened = True
                    ' BeginInvoke queues the hide to run from the message loop after Popup
                    ' returns, rather than inside the event.
                    h.Trend.BeginInvoke(New Action(Sub() CType(menuWindow.GetValue(h.Trend.ContextMenuModify), Control).Hide()))
                End Sub
            button.PerformClick()
            Assert.True(opened)
            ' Turning modify mode off at run time hides the button again.
            h.Trend.ModifyMode = False
            Assert.False(h.Trend.ButtonModify.Visible)
        End Using
    End Sub

    ''' <summary>Margins place and size the chart as set, and equal Y limits (chart and pen) still give a range and a step.</summary>
    <Fact>
    Public Sub MarginsAndEqualYAxisLimitsAreAppliedAsTheyAreSet()
        Using h As New Harness({"Area1.Pump.Flow.Value"},
                               Sub(t)
                                   ' The left margin of 50 and right margin of 10 leave 100 - 50 -
                                   ' 10 = 40 for the chart width. The Y limits are made equal for
                                   ' both the chart axis and the pen's own axis.
                                   t.ChartMargins.Left = 50
                                   t.ChartMargins.Right = 10
                                   t.YAxis.RangeHigh = 50
                                   t.YAxis.RangeLow = 50
                                   t.Pens(0).YAxisRangeHigh = 20
                                   t.Pens(0).YAxisRangeLow = 20
                               End Sub)
            ' Location and size are percentages of the control, so X is 50 and the width is 40.
            Assert.Equal(50.0F, h.Chart.Location.X.Value)
            Assert.Equal(40.0F, h.Chart.Size.Width.Value)
            Dim y As NAxis = h.Chart.Axis(StandardAxis.PrimaryY)
            ' Even with both limits at 50, the view range must have a positive span and the scale
            ' a positive step.
            Assert.True(y.ViewRange.End > y.ViewRange.Begin)
            Assert.True(CType(y.ScaleConfigurator, NLinearScaleConfigurator).CustomStep > 0)
            ' The pen's own axis is found by its custom axis id, and equal pen limits of 20 must
            ' also give a range with a positive span.
            Dim penAxis As NAxis = h.Chart.Axis(h.Trend.Pens(0).CustomAxisId)
            Assert.True(penAxis.ViewRange.End > penAxis.ViewRange.Begin)
        End Using
    End Sub

    ''' <summary>Save Data / Load Data button visibility and the Modify Pens menu setting.</summary>
    <Fact>
    Public Sub SaveLoadButtonsAndModifyPensMenuFollowTheirSettings()
        Using h As New Harness({"Area1.Pump.Flow.Value"},
                               Sub(t)
                                   t.Toolbar.SaveDataButtonVisible = False
                                   t.Toolbar.LoadDataButtonVisible = False
                                   t.Toolbar.EnableRuntimeMenuModifyChartPens = False
                               End Sub)
            ' Item visibility in the right-click menu is checked after the menu pops up.
            Harness.Popup(h.Trend.ContextMenuTrendWindow)
            ' Available is checked rather than Visible. Visible also reports False when the item's
            ' parent is not shown, while Available reports the item's own setting.
            Assert.False(h.Trend.ToolStripButtonSaveData.Available)
            Assert.False(h.Trend.ToolStripButtonLoadData.Available)
            Assert.False(h.Trend.MenuItemAddTrendPoints.Visible)
            ' Print stays available, so only the two data buttons follow the settings that were
            ' turned off.
            Assert.True(h.Trend.ToolStripButtonPrint.Available)

            ' Only Save Data is turned back on, so Load Data must stay unavailable.
            h.Trend.Toolbar.SaveDataButtonVisible = True
            h.Trend.Toolbar.EnableRuntimeMenuModifyChartPens = True
            ' The menu is popped up again so its items take the changed setting.
            Harness.Popup(h.Trend.ContextMenuTrendWindow)
            Assert.True(h.Trend.ToolStripButtonSaveData.Available)
            Assert.False(h.Trend.ToolStripButtonLoadData.Available)
            Assert.True(h.Trend.MenuItemAddTrendPoints.Visible)
        End Using
    End Sub

    ''' <summary>The ToolBar menu item and the toolbar's close button hide and show it, the position setting docks it,
    ''' and the two help items run.</summary>
    <Fact>
    Public Sub ToolbarMenuAndCloseButtonHideAndShowItAndItsPositionApplies()
        Using h As New Harness({"Area1.Pump.Flow.Value"})
            ' The ToolBar menu item toggles the toolbar: the first click hides it and the second
            ' shows it.
            h.Trend.MenuItemToolbar.PerformClick()
            Assert.False(h.Trend.ToolStrip.Visible)
            h.Trend.MenuItemToolbar.PerformClick()
            Assert.True(h.Trend.ToolStrip.Visible)
            ' Position Right docks the toolbar to the right edge.
            h.Trend.Toolbar.Position = ToolbarPositionTypes.Right
            Assert.Equal(DockStyle.Right, h.Trend.ToolStrip.Dock)
            h.Trend.ToolStripButtonCloseToolbar.PerformClick()
            Assert.False(h.Trend.ToolStrip.Visible)
            ' The two help items are only expected to run without throwing.
            h.Trend.MenuItemToolBarHelp.PerformClick()
            h.Trend.MenuItemPropertiesHelp.PerformClick()
            ' A second control reads both the hidden toolbar and its right dock from the file, so
            ' both settings were saved.
            Using again As New Reopened(h.ConfigurationFile)
                Assert.False(again.Trend.ToolStrip.Visible)
                Assert.Equal(DockStyle.Right, again.Trend.ToolStrip.Dock)
            End Using
        End Using
    End Sub

End Class
