Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports Nevron.Chart
Imports OPCTrendControl
Imports Xunit

''' <summary>History from the stand-in tag service: periods, back and forward, full history, custom history, history tags.</summary>
Public Class HistoryTests

    ''' <summary>A whole second a little before now, so the period ends in logged time.</summary>
    Private Shared Function RecentEnd() As Date
        ' Going five seconds back gives the service time to have logged the period's last second.
        ' Truncating to the whole second puts the end on a sample time: 10:00:07.640 minus 5 s is
        ' 10:00:02.640, which becomes 10:00:02.
        Dim t As Date = Now.AddSeconds(-5)
        Return New Date(t.Year, t.Month, t.Day, t.Hour, t.Minute, t.Second)
    End Function

    ''' <summary>The points of a series: (time to the nearest second, value or DBNull).</summary>
    Private Shared Function Points(ByVal s As NLineSeries) As List(Of KeyValuePair(Of Date, Object))
        Dim list As New List(Of KeyValuePair(Of Date, Object))
        For i As Integer = 0 To s.XValues.Count - 1
            ' X values are held as OLE Automation dates (days as a Double), so FromOADate turns
            ' them back into times with a little precision lost.
            Dim t As Date = Date.FromOADate(CDbl(s.XValues(i)))
            ' Adding half a second in ticks before the integer division rounds to the nearest
            ' second instead of truncating. For example, 12:00:00.9996 becomes 12:00:01, so times
            ' compare exactly with whole-second dates.
            t = New Date(((t.Ticks + TimeSpan.TicksPerSecond \ 2) \ TimeSpan.TicksPerSecond) * TimeSpan.TicksPerSecond)
            ' The value stays an Object because a gap is stored as DBNull, which the custom
            ' history test checks for.
            list.Add(New KeyValuePair(Of Date, Object)(t, s.Values(i)))
        Next
        Return list
    End Function

    Private Shared Function Simulated(ByVal tagPath As String, ByVal t As Date) As Double
        ' This is the value the in-process service computes for the tag at that time; each plotted
        ' value is compared with it to six decimal places.
        Return Harness.Service.Data.Find(tagPath).ValueAt(t)
    End Function

    ''' <summary>Answers the next FormHistoryDates with the period (and the typed custom value), then OK.</summary>
    Private Shared Function AnswerHistoryDates(ByVal start As Date, ByVal [end] As Date, Optional ByVal fullHistory As Boolean = False, Optional ByVal customValue As String = Nothing) As List(Of String)
        ' OnDialog only polls open forms on a timer, so this must be called before the action that
        ' opens FormHistoryDates; the handler then runs inside that dialog's modal loop.
        Return Harness.OnDialog(Of FormHistoryDates)(
            Sub(f)
                f.DateTimePickerStart.Value = start
                f.DateTimePickerEnd.Value = [end]
                ' Set on every call, so a period is asked for without full history unless the
                ' caller says otherwise.
                f.CheckBoxReturnFullHistory.Checked = fullHistory
                ' The custom field is typed only when a value is given, for the custom history
                ' test.
                If customValue IsNot Nothing Then f.TextBoxCustomHistoryField01.Text = customValue
                ' OK ends the modal dialog, which hands control back to the code that opened it to
                ' request the period.
                f.ButtonOK.PerformClick()
            End Sub)
    End Function

    ''' <summary>Runs a property's UITypeEditor as a property grid does, with an editor service that shows the dialog modally.</summary>
    Private Shared Function EditProperty(ByVal component As Object, ByVal propertyName As String) As Object
        ' Going through TypeDescriptor finds the property with its attributes, so the editor
        ' declared on it is the one used.
        Dim prop As PropertyDescriptor = TypeDescriptor.GetProperties(component)(propertyName)
        ' If no editor is declared, editor is Nothing and EditValue below throws, failing the
        ' test.
        Dim editor = CType(prop.GetEditor(GetType(UITypeEditor)), UITypeEditor)
        ' One object serves as both the descriptor context and the service provider, so the editor
        ' finds IWindowsFormsEditorService through it.
        Dim context As New EditorContext(component, prop)
        ' EditValue gets the current value and returns the edited one without storing it; callers
        ' assign it back themselves.
        Return editor.EditValue(context, context, prop.GetValue(component))
    End Function

    ''' <summary>
    ''' This is the least a property grid gives an editor: the instance, the property and an editor
    ''' service. Drop-downs do nothing and dialogs are shown modally, so OnDialog handlers can
    ''' answer them.
    ''' </summary>
    Private Class EditorContext
        Implements ITypeDescriptorContext, IWindowsFormsEditorService

        Private ReadOnly m_Instance As Object
        Private ReadOnly m_Property As PropertyDescriptor

        Public Sub New(ByVal instance As Object, ByVal prop As PropertyDescriptor)
            m_Instance = instance
            m_Property = prop
        End Sub

        Public ReadOnly Property Container As IContainer Implements ITypeDescriptorContext.Container
            Get
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Instance As Object Implements ITypeDescriptorContext.Instance
            Get
                Return m_Instance
            End Get
        End Property

        Public ReadOnly Property PropertyDescriptor As PropertyDescriptor Implements ITypeDescriptorContext.PropertyDescriptor
            Get
                Return m_Property
            End Get
        End Property

        ''' <summary>
        ''' This always lets the change go ahead, as no designer is present to refuse it.
        ''' </summary>
        Public Function OnComponentChanging() As Boolean Implements ITypeDescriptorContext.OnComponentChanging
            Return True
        End Function

        Public Sub OnComponentChanged() Implements ITypeDescriptorContext.OnComponentChanged
        End Sub

        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            ' Only the editor service is offered; an editor asking for any other service gets
            ' Nothing.
            If serviceType Is GetType(IWindowsFormsEditorService) Then Return Me
            Return Nothing
        End Function

        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
        End Sub

        ''' <summary>
        ''' Drop-down editors get no UI here, so only dialog-based editors can be exercised through
        ''' this context.
        ''' </summary>
        Public Sub DropDownControl(ByVal control As Control) Implements IWindowsFormsEditorService.DropDownControl
        End Sub

        Public Function ShowDialog(ByVal dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            ' This blocks the test thread in a modal loop; the OnDialog timer ticks inside it and
            ' clicks OK or Cancel, which is what returns the result.
            Return dialog.ShowDialog()
        End Function
    End Class

    <Fact>
    Public Sub HistorySelectPlotsTheLoggedValuesOfThePeriodAtTheirTimes()
        Using h As New Harness({"Area1.Pump.Speed.Value"})
            ' Live data comes first, so the control is connected and trending before it is
            ' switched to history.
            Assert.True(h.WaitForData())
            Dim [end] As Date = RecentEnd()
            Dim start As Date = [end].AddMinutes(-2)
            ' This goes straight to history for the period, without the dates dialog.
            h.Trend.HistorySelect(start, [end])
            ' Two minutes sampled each second with both ends included gives 120 + 1 = 121 points.
            Assert.True(Harness.PumpUntil(Function() h.Series(0).Values.Count >= 121, 10))
            ' History mode stops runtime updates and shows the history strip.
            Assert.False(h.Trend.Runtime)
            Assert.True(h.Trend.ToolStripHistory.Visible)
            Dim pts = Points(h.Series(0))
            Assert.Equal(121, pts.Count)
            Assert.Equal(start, pts(0).Key)
            Assert.Equal([end], pts(120).Key)
            For Each p In pts
                ' Every plotted value must be the logged value at its own time, not merely the
                ' right count.
                Assert.Equal(Simulated("Area1.Pump.Speed.Value", p.Key), CDbl(p.Value), 6)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub HistoryFromTheToolbarTheHistoryStripAndTheMenuAsksForThePeriodAndPlotsIt()
        Using h As New Harness({"Area1.Pump.Speed.Value"})
            Assert.True(h.WaitForData())
            Dim [end] As Date = RecentEnd()
            ' The handler is registered before the click that opens the dialog; seen receives the
            ' text of each dialog handled.
            Dim seen = AnswerHistoryDates([end].AddMinutes(-1), [end])
            h.Trend.ToolStripButtonHistory.PerformClick()
            Assert.Single(seen)
            ' One minute sampled each second gives 61 points.
            Assert.True(Harness.PumpUntil(Function() h.Series(0).Values.Count >= 61, 10))
            ' The first point sits at the chosen start, so the dialog's period is the one plotted.
            Assert.Equal([end].AddMinutes(-1), Points(h.Series(0))(0).Key)

            ' The history strip's own History button asks again; the new period replaces the old.
            seen = AnswerHistoryDates([end].AddMinutes(-3), [end].AddMinutes(-2))
            h.Trend.ToolStripButtonHistoryHistory.PerformClick()
            Assert.Single(seen)
            ' The new period is also one minute long, so the count is again 61 once it has
            ' replaced the old one.
            Assert.True(Harness.PumpUntil(Function() h.Series(0).Values.Count >= 61, 10))
            Dim pts = Points(h.Series(0))
            Assert.Equal([end].AddMinutes(-3), pts(0).Key)
            ' The last point is at the new end, so the earlier period's points were dropped, not
            ' kept alongside.
            Assert.Equal([end].AddMinutes(-2), pts(pts.Count - 1).Key)

            ' The right-click menu opens the same dialog; Cancel leaves the plot as it is.
            seen = Harness.OnDialog(Of FormHistoryDates)(Sub(f) f.ButtonCancel.PerformClick())
            h.Trend.MenuItemHistory.PerformClick()
            Assert.Single(seen)
            ' This waits long enough for a reload to have shown up; none should come after Cancel.
            Harness.Pump(1.5)
            Assert.Equal(pts.Count, h.Series(0).Values.Count)
            Assert.Equal([end].AddMinutes(-3), Points(h.Series(0))(0).Key)
        End Using
    End Sub

    <Fact>
    Public Sub BackThenForwardReturnsToTheSameWindowAndCloseHidesTheHistoryStrip()
        Using h As New Harness({"Area1.Pump.Speed.Value"})
            Assert.True(h.WaitForData())
            Dim [end] As Date = RecentEnd()
            Dim start As Date = [end].AddMinutes(-1)
            h.Trend.HistorySelect(start, [end])
            Assert.True(Harness.PumpUntil(Function() h.Series(0).Values.Count >= 61, 10))
            ' These points are kept to compare with after going back and then forward.
            Dim first = Points(h.Series(0))

            ' Back shifts the window one period earlier: a one-minute period 10:00 to 10:01
            ' becomes 09:59 to 10:00.
            h.Trend.ToolStripButtonHistoryBack.PerformClick()
            Assert.True(Harness.PumpUntil(Function() h.Series(0).Values.Count >= 61, 10))
            Dim back = Points(h.Series(0))
            Assert.Equal(start.AddMinutes(-1), back(0).Key)
            Assert.Equal(start, back(back.Count - 1).Key)
            ' The earlier window is filled with logged values, not just moved in time.
            Assert.Equal(Simulated("Area1.Pump.Speed.Value", back(0).Key), CDbl(back(0).Value), 6)

            h.Trend.ToolStripButtonHistoryForward.PerformClick()
            Assert.True(Harness.PumpUntil(Function() h.Series(0).Values.Count >= 61, 10))
            ' Forward brings back the same times and values, compared point by point.
            Assert.Equal(first, Points(h.Series(0)))

            h.Trend.ToolStripButtonHistoryClose.PerformClick()
            Assert.False(h.Trend.ToolStripHistory.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ReturnFullHistoryPlotsEveryLoggedRowAtItsOwnTime()
        ' Area1.Level.Value is logged every 10 s; a period starting 5 s past a logged time shows
        ' whether the times come from the rows (full history) or from start + k * rate (sampled).
        Using h As New Harness({"Area1.Level.Value"})
            Assert.True(h.WaitForData())
            ' Fifteen seconds back leaves time for the period's last 10 s row to be logged.
            Dim t As Date = Now.AddSeconds(-15)
            ' This floors to a multiple of 10 s in ticks, then adds 5 s; for example, 10:00:37
            ' gives 10:00:35.
            Dim [end] As New Date((t.Ticks \ (10 * TimeSpan.TicksPerSecond)) * 10 * TimeSpan.TicksPerSecond + 5 * TimeSpan.TicksPerSecond)
            Dim start As Date = [end].AddMinutes(-2)
            Dim seen = AnswerHistoryDates(start, [end], fullHistory:=True)
            h.Trend.ToolStripButtonHistory.PerformClick()
            Assert.Single(seen)
            ' Rows logged every 10 s inside a two-minute span that starts and ends 5 s off a log
            ' time give 12 rows, at start + 5, 15 and so on up to 115 s.
            Assert.True(Harness.PumpUntil(Function() h.Series(0).Values.Count >= 12, 10))
            ' The extra pumping gives a late extra point time to arrive, so the exact count below
            ' would catch it.
            Harness.Pump(1.5)
            Dim pts = Points(h.Series(0))
            Assert.Equal(12, pts.Count)
            For i As Integer = 0 To 11
                ' Each time is 5 s past a multiple of 10 s from the period start; sampled history
                ' would instead put points on start plus whole sample periods.
                Assert.Equal(start.AddSeconds(5 + 10 * i), pts(i).Key)
                Assert.Equal(Simulated("Area1.Level.Value", pts(i).Key), CDbl(pts(i).Value), 6)
            Next

            ' A period holding a single logged row: the data cursor shows that row.
            Dim row As Date = pts(11).Key
            ' A six-second window around the last row holds only that row.
            AnswerHistoryDates(row.AddSeconds(-3), row.AddSeconds(3), fullHistory:=True)
            h.Trend.ToolStripButtonHistory.PerformClick()
            Assert.True(Harness.PumpUntil(Function() h.Series(0).Values.Count = 1, 10))
            h.Trend.ShowDataCursor()
            ' With a single point, the cursor lands on it, and the legend's first entry shows its
            ' time in the X axis date format.
            h.Trend.MoveDataCursorToSpecificDateAndTime(row)
            Assert.Equal(Date.FromOADate(CDbl(h.Series(0).XValues(0))).ToString(h.Trend.XAxis.DateTimeFormat), h.LegendTexts(0))
        End Using
    End Sub

    <Fact>
    Public Sub CustomHistoryPlotsOnlyTheRowsWhoseFieldPassesTheTypedValue()
        ' Custom history is enabled before the configuration is saved and the control shown.
        Using h As New Harness({"Area1.Pump.Speed.Value"}, Sub(t) t.CustomHistorySelect.CustomHistoryEnable = True)
            Assert.True(h.WaitForData())
            ' The field is chosen in FormCustomHistoryFields, opened by the CustomHistoryFields editor.
            Dim added = Harness.OnDialog(Of FormCustomHistoryFields)(
                Sub(f)
                    ' A field name is typed and added, then OK hands the list back to the editor.
                    f.TextBoxFieldToAdd.Text = "Batch"
                    f.ButtonAddField.PerformClick()
                    f.ButtonOK.PerformClick()
                End Sub)
            ' This opens FormCustomHistoryFields through the property's editor, and the handler
            ' registered above answers it.
            Dim fields = CType(EditProperty(h.Trend.CustomHistorySelect, "CustomHistoryFields"), ClassCustomHistoryField())
            Assert.Single(added)
            Assert.Equal("Batch", fields.Single().FieldName)
            ' EditValue only returns the array, so it is assigned here for the history request to
            ' use.
            h.Trend.CustomHistorySelect.CustomHistoryFields = fields

            ' Batch (logged with Trend1s) steps every 300 s; the period holds two batches and the
            ' query asks for the second.
            Dim base As New Date(2000, 1, 1)
            ' This floors to a 300 s boundary, counted from the fixed base, at least 70 s before
            ' now; for example, 10:07:30 gives 10:05:00. The 70 s keep the period's end, one
            ' minute later, in logged time.
            Dim change As Date = base.AddSeconds(Math.Floor(Now.AddSeconds(-70).Subtract(base).TotalSeconds / 300) * 300)
            ' The batch value in force at the change is the second batch in the period, and it is
            ' typed as the filter.
            Dim batch As Integer = CInt(Harness.Service.Data.HistoryFields("Trend1s").Single(Function(p) p.Path = "Batch").ValueAt(change))
            ' Two minutes before the change to one minute after is 180 s, so 181 points at one a
            ' second.
            Dim seen = AnswerHistoryDates(change.AddMinutes(-2), change.AddMinutes(1), customValue:=batch.ToString())
            h.Trend.ToolStripButtonHistory.PerformClick()
            Assert.Single(seen)
            Assert.True(Harness.PumpUntil(Function() h.Series(0).Values.Count >= 181, 10))
            Dim pts = Points(h.Series(0))
            Assert.Equal(181, pts.Count)
            For Each p In pts
                If p.Key < change Then
                    ' Points before the change belong to the earlier batch, fail the filter and
                    ' are plotted as DBNull gaps; the message shows the time and value when one is
                    ' not.
                    Assert.True(TypeOf p.Value Is DBNull, p.Key.ToString() & " " & p.Value.ToString())
                Else
                    ' From the change on, points pass the filter and carry the logged value.
                    Assert.Equal(Simulated("Area1.Pump.Speed.Value", p.Key), CDbl(p.Value), 6)
                End If
            Next
        End Using
    End Sub

    <Fact>
    Public Sub APenWithSeveralHistoryTagsUsesTheOneTheUserPicks()
        Using h As New Harness({"Area1.Pump.Flow.Value"})
            Assert.True(h.WaitForData())
            Dim [end] As Date = RecentEnd()
            Dim offered As New List(Of String)
            Dim seen = Harness.OnDialog(Of FormMultipleHistoryTags)(
                Sub(f)
                    ' The list items are recorded first, then the tag path label, which sets the
                    ' order of the expected array.
                    offered.AddRange(f.ListBoxHistoryTags.Items.Cast(Of String)())
                    offered.Add(f.LabelTagPath.Text)
                    ' Picking the 10 s group over the 1 s one makes the sample count below show
                    ' which group was used.
                    f.ListBoxHistoryTags.SelectedItem = "Trend10s.PumpFlow"
                    f.ButtonOK.PerformClick()
                End Sub)
            ' HistorySelect asks which history tag to use, and the handler answers before the call
            ' returns.
            h.Trend.HistorySelect([end].AddMinutes(-2), [end])
            Assert.Single(seen)
            Assert.Equal({"Trend1s.PumpFlow", "Trend10s.PumpFlow", "Area1.Pump.Flow.Value"}, offered)
            ' The choice is stored on the pen.
            Assert.Equal("Trend10s.PumpFlow", h.Trend.Pens(0).HistoryTag)
            ' Logged every 10 s: 13 samples over two minutes.
            Assert.True(Harness.PumpUntil(Function() h.Series(0).Values.Count >= 13, 10))
            ' This pumps a little longer so an extra point would show up in the exact count.
            Harness.Pump(1)
            Assert.Equal(13, h.Series(0).Values.Count)
        End Using
    End Sub

    <Fact>
    Public Sub TheHistoryTagEditorBrowsesHistoryGroupsAndTheirTags()
        ' This pen is not on a control; the editor runs on it alone.
        Dim pen As New ClassPen("Area1.Pump.Speed.Value", "localhost")
        Dim groups As New List(Of String)
        Dim seen = Harness.OnDialog(Of FormBrowseHistoryTag)(
            Sub(f)
                Dim local As TreeNode = f.TreeViewServices.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Local")
                ' Selecting the Local service fills the tag tree with its history groups.
                f.TreeViewServices.SelectedNode = local
                ' The group names are recorded before any group is expanded.
                groups.AddRange(f.TreeViewTags.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
                Dim group As TreeNode = f.TreeViewTags.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Trend1s")
                group.Expand()
                ' Expanding Trend1s lists its tags after the group names, which is why the
                ' expected list mixes groups and tags.
                groups.AddRange(group.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
                f.TreeViewTags.SelectedNode = group.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "PumpSpeed")
                f.ButtonOK.PerformClick()
            End Sub)
        ' No Harness is built in this test, so this starts the service for the dialog to browse.
        Dim unused = Harness.Service
        Dim result = EditProperty(pen, "HistoryTag")
        Assert.Single(seen)
        Assert.Equal({"Trend1s", "Trend10s", "PumpFlow", "PumpSpeed", "OvenTemp"}, groups)
        ' The editor returns the group and tag joined with a dot.
        Assert.Equal("Trend1s.PumpSpeed", result)
    End Sub

    <Fact>
    Public Sub APeriodThatDoesNotEndAfterItsStartIsRefused()
        Using h As New Harness({"Area1.Pump.Speed.Value"})
            Assert.True(h.WaitForData())
            Dim [end] As Date = RecentEnd()
            ' This closes the error message box when it appears and records its text.
            Dim messages = Harness.CloseMessageBox()
            ' The end is set one minute before the start.
            Dim seen = AnswerHistoryDates([end], [end].AddMinutes(-1))
            h.Trend.ToolStripButtonHistory.PerformClick()
            Assert.Single(seen)
            Assert.True(Harness.PumpUntil(Function() messages.Count > 0, 5))
            Assert.StartsWith("Error in History Selection", messages(0))
            ' A zero-length period given straight to HistorySelect leaves the control in runtime
            ' with the history strip hidden.
            h.Trend.HistorySelect([end], [end])
            Assert.True(h.Trend.Runtime)
            Assert.False(h.Trend.ToolStripHistory.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub WithNoHistoryTagToUseTheRequestEndsInAMessage()
        ' Area2.Pressure.Value is not logged.
        Using h As New Harness({"Area2.Pressure.Value"})
            Assert.True(h.WaitForData())
            Dim messages = Harness.CloseMessageBox()
            h.Trend.HistorySelect(RecentEnd().AddMinutes(-1), RecentEnd())
            Assert.True(Harness.PumpUntil(Function() messages.Count > 0, 5))
            Assert.StartsWith("No History Tags Found", messages(0))
            ' The series ends empty: the live points are cleared and no history is added.
            Assert.Equal(0, h.Series(0).Values.Count)
        End Using
        ' A pen with several history tags where the user picks none.
        Using h As New Harness({"Area1.Pump.Flow.Value"})
            Assert.True(h.WaitForData())
            ' OK is clicked without selecting a tag.
            Dim picked = Harness.OnDialog(Of FormMultipleHistoryTags)(Sub(f) f.ButtonOK.PerformClick())
            Dim messages = Harness.CloseMessageBox()
            h.Trend.HistorySelect(RecentEnd().AddMinutes(-1), RecentEnd())
            Assert.Single(picked)
            Assert.True(Harness.PumpUntil(Function() messages.Count > 0, 5))
            Assert.StartsWith("You must select Logging Group", messages(0))
            ' The pen's history tag is left empty when none is picked.
            Assert.Equal("", h.Trend.Pens(0).HistoryTag)
        End Using
    End Sub

End Class
