Imports System.IO
Imports OPCTrendControl
Imports Xunit

''' <summary>The pen editing jobs: the browse form opened from the control's menus, against the stand-in tag service.</summary>
Public Class PensTests

    ''' <summary>
    ''' Returns the first node among nodes whose text matches exactly. First throws when no node
    ''' matches, so a mistyped or missing tag name fails the test at that lookup rather than at a
    ''' later assertion.
    ''' </summary>
    Private Shared Function Child(ByVal nodes As TreeNodeCollection, ByVal text As String) As TreeNode
        Return nodes.Cast(Of TreeNode)().First(Function(n) n.Text = text)
    End Function

    ''' <summary>Expands the nodes named by path in turn (as a user clicks the plus signs) and selects the last.</summary>
    Private Shared Sub Pick(ByVal form As FormBrowseTrendPoints, ByVal ParamArray path As String())
        ' The search starts at the roots of the tag tree. Each later name is looked up only among
        ' the children of the node found for the name before it.
        Dim nodes As TreeNodeCollection = form.TreeViewTags.Nodes
        Dim node As TreeNode = Nothing
        For i As Integer = 0 To path.Length - 1
            node = Child(nodes, path(i))
            ' Every node except the last is expanded before its children are searched, in the
            ' order a user would click. The last node is only selected.
            If i < path.Length - 1 Then node.Expand()
            nodes = node.Nodes
        Next
        ' The test reads the final tag box right after this selection. With an empty path the loop
        ' never runs, node stays Nothing and the selection is cleared.
        form.TreeViewTags.SelectedNode = node
    End Sub

    ''' <summary>Also: the pens handed to the form again stay its pens, and a group with no trend points expands to nothing.</summary>
    <Fact>
    Public Sub ModifyPensAddsATrendPointThatTrendsLiveAndIsSaved()
        ' The empty Area3 group is added to the shared service data before the harness starts, so
        ' the browse tree can list it. It is taken out again once the dialog has run.
        Dim root As Xml.XmlElement = Harness.Service.Data.Doc.DocumentElement
        Dim emptyGroup As Xml.XmlElement = root.OwnerDocument.CreateElement("group")
        emptyGroup.SetAttribute("name", "Area3")
        root.AppendChild(emptyGroup)
        ' The harness starts with one pen, so the pen added in the dialog becomes index 1 in the
        ' later assertions.
        Using h As New Harness({"Area1.Pump.Flow.Value"})
            Assert.True(h.WaitForData())
            Dim finalTag As String = Nothing
            Dim expandError As Exception = Nothing
            ' The handler is registered before the menu click at the end of this block. The
            ' assertions after that click read values the handler stored, so they rely on the
            ' dialog having been handled by the time the click returns.
            Harness.OnDialog(Of FormBrowseTrendPoints)(
                Sub(f)
                    ' After the pens are handed back to the form, the final assertions still
                    ' expect exactly two pens: the original one and the one added here.
                    f.Pens = f.Pens
                    ' The Area3 lookup just below searches the tag tree of the Local service, so
                    ' that service must be selected first.
                    f.TreeViewServices.SelectedNode = Child(f.TreeViewServices.Nodes, "Local")
                    ' Any exception is kept and asserted after the dialog, rather than being
                    ' thrown out of the dialog handler.
                    Try
                        Child(f.TreeViewTags.Nodes, "Area3").Expand()
                    Catch ex As Exception
                        expandError = ex
                    End Try
                    Pick(f, "Area2", "Temperature", "Value")
                    finalTag = f.TextBoxFinalTag.Text
                    f.ButtonAddTrendPoint.PerformClick()
                    f.ButtonOK.PerformClick()
                End Sub)
            h.Trend.MenuItemAddTrendPoints.PerformClick()
            ' The group is removed once the dialog has closed, so later harnesses see the service
            ' data without it.
            root.RemoveChild(emptyGroup)

            Assert.Null(expandError)
            Assert.Equal("Area2.Temperature.Value", finalTag)
            ' The existing pen keeps its place, and the added tag is appended after it.
            Assert.Equal({"Area1.Pump.Flow.Value", "Area2.Temperature.Value"}, h.Trend.Pens.Select(Function(p) p.TagPath).ToArray())
            ' The test never sets a description or units, so both are expected to come from the
            ' tag's own data.
            Assert.Equal("Oven temperature", h.Trend.Pens(1).Description)
            Assert.Equal("degC", h.Trend.Pens(1).Units)
            Assert.Equal(2, h.Chart.Series.Count)
            ' Waits until the new series holds more than one value and its newest value is at
            ' least 150, which shows the added pen is being fed live.
            Assert.True(h.PumpUntil(Function() h.Series(1).Values.Count > 1 AndAlso CDbl(h.Series(1).Values(h.Series(1).Values.Count - 1)) >= 150))
            ' A second control reading the same configuration file sees both pens and the units,
            ' which shows the addition was written to the file.
            Using again As New Reopened(h.ConfigurationFile)
                Assert.Equal({"Area1.Pump.Flow.Value", "Area2.Temperature.Value"}, again.Trend.Pens.Select(Function(p) p.TagPath).ToArray())
                Assert.Equal("degC", again.Trend.Pens(1).Units)
            End Using
        End Using
    End Sub

    ''' <summary>A network node typed in the node box, then DirectOPC on it: the server, a branch and an item.</summary>
    <Fact>
    Public Sub DirectOPCItemOnANetworkNodeTrendsLive()
        ' This machine by its loopback address, where the stand-in service listens (its name may resolve elsewhere).
        Dim host As String = "127.0.0.1"
        Using h As New Harness({"Area1.Level.Value"})
            Dim finalTag As String = Nothing
            Harness.OnDialog(Of FormBrowseTrendPoints)(
                Sub(f)
                    ' The host typed here only takes effect when the select-node button is
                    ' clicked.
                    f.TextBoxSelectedNode.Text = host
                    f.ButtonSelectNode.PerformClick()
                    Pick(f, "DirectOPC", "Simulation.OPCServer.1", "Area2", "Temperature.Value")
                    finalTag = f.TextBoxFinalTag.Text
                    f.ButtonAddTrendPoint.PerformClick()
                    f.ButtonOK.PerformClick()
                End Sub)
            h.Trend.MenuItemAddTrendPoints.PerformClick()

            Assert.StartsWith("\\" & host & "\DirectOPC:Area2.Temperature.Value:DirectOPCUpdateRate:", finalTag)
            Assert.Equal(finalTag, h.Trend.Pens(1).TagPath)
            ' The pen records the typed host as its network node, separately from the full tag
            ' path.
            Assert.Equal(host, h.Trend.Pens(1).NetworkNode)
            Assert.True(h.WaitForData())
            Assert.True(CDbl(h.Series(1).Values(h.Series(1).Values.Count - 1)) >= 150)
        End Using
    End Sub

    ''' <summary>CSV export then import (from the Edit button's menu) gives the same pens; exporting none is refused.</summary>
    <Fact>
    Public Sub CsvExportThenImportGivesTheSamePens()
        ' The "N" format gives 32 hex digits without hyphens, so each run writes to its own
        ' temporary file.
        Dim csv As String = Path.Combine(Path.GetTempPath(), "opctrend-" & Guid.NewGuid().ToString("N") & ".csv")
        ' Both pens get non-default settings, so the round trip compares values that a plain
        ' default pen would not reveal.
        Using h As New Harness({"Area1.Pump.Flow.Value", "Area1.Level.Value"},
                               Sub(t)
                                   t.Pens(0).Gain = 2
                                   t.Pens(0).Description = "Flow"
                                   t.Pens(1).LineBorderColor = Drawing.Color.FromArgb(200, 30, 40)
                                   t.Pens(1).LegendValueFormat = "0.0"
                               End Sub)
            ' This captures the pens before the dialog, for comparison after the import.
            Dim before As ClassPen() = h.Trend.Pens
            Dim seen As New List(Of String)
            Dim afterImport As String() = Nothing
            Harness.OnDialog(Of FormBrowseTrendPoints)(
                Sub(f)
                    ' The file answer is queued before each export or import click that is
                    ' expected to show a file dialog.
                    Harness.AnswerFileDialog(csv)
                    f.MenuItemMainCSVExport.PerformClick()
                    ' With the list emptied, the next export is expected to be refused. The single
                    ' message box it raises is closed and recorded by CloseMessageBox.
                    f.MenuItemDeleteAllTags.PerformClick()
                    seen = Harness.CloseMessageBox()
                    ' No file answer is queued for this export, since it is expected to stop at
                    ' the message box.
                    f.MenuItemMainCSVExport.PerformClick()
                    Harness.AnswerFileDialog(csv)
                    f.MenuItemMainCSVImport.PerformClick()
                    ' The list is read inside the dialog, before OK applies it to the control.
                    afterImport = f.ListViewTrendPointsToAdd.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray()
                    f.ButtonOK.PerformClick()
                End Sub)
            ' The Edit button's Modify Pens entry opens the dialog that the handler above works
            ' on.
            h.Trend.MenuItemModifyMenuPens.PerformClick()

            Assert.Equal({"Cannot Export Pens: OK"}, seen)
            Assert.Equal({"Area1.Pump.Flow.Value", "Area1.Level.Value"}, afterImport)
            Dim after As ClassPen() = h.Trend.Pens
            ' Each pen is reduced to one "|"-joined string of six settings, so a difference in any
            ' setting or in pen order makes the sequences unequal.
            Assert.Equal(before.Select(Function(p) p.TagPath & "|" & p.Description & "|" & p.Gain & "|" & p.LineBorderColor.ToArgb() & "|" & p.TrendOrder & "|" & p.LegendValueFormat),
                         after.Select(Function(p) p.TagPath & "|" & p.Description & "|" & p.Gain & "|" & p.LineBorderColor.ToArgb() & "|" & p.TrendOrder & "|" & p.LegendValueFormat))
        End Using
        File.Delete(csv)
    End Sub

End Class

''' <summary>A second control started on a saved configuration file, shown as the example shows it, not running.</summary>
Friend Class Reopened
    Implements IDisposable

    ''' <summary>
    ''' This is a separate control instance, so what it shows comes only from the saved file.
    ''' </summary>
    Public ReadOnly Trend As New OPCTrendControl.OPCTrendControl()
    Public ReadOnly Form As New Form With {.Width = 900, .Height = 600}

    ''' <summary>
    ''' The file and the AutoRuntime setting are both set before the control is added to the form
    ''' and shown.
    ''' </summary>
    Public Sub New(ByVal file As String)
        Trend.ConfigurationFile = file
        Trend.AutoRuntime = False
        Trend.Dock = DockStyle.Fill
        Form.Controls.Add(Trend)
        Form.Show()
        ' A short message pump gives the shown form time to load and lay out before the test reads
        ' it.
        Harness.Pump(0.1)
    End Sub

    ''' <summary>
    ''' The chart is looked up among the control's direct children. First throws if there is none.
    ''' </summary>
    Public ReadOnly Property ChartControl As Nevron.Chart.WinForm.NChartControl
        Get
            Return Trend.Controls.OfType(Of Nevron.Chart.WinForm.NChartControl)().First()
        End Get
    End Property

    ''' <summary>
    ''' The form is closed before it is disposed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Close()
        Form.Dispose()
    End Sub
End Class
