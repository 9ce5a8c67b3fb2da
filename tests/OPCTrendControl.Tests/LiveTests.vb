Imports Nevron.Chart
Imports Nevron.GraphicsCore
Imports TagService
Imports Xunit

''' <summary>Live trending from the stand-in tag service, as a user runs it.</summary>
Public Class LiveTests

    ''' <summary>
    ''' Series k plots Tags(k), so this order fixes the series index of each tag.
    ''' </summary>
    Private Shared ReadOnly Tags As String() = {"Area1.Pump.Flow.Value", "Area1.Level.Value"}

    Private Shared Sub Rates(ByVal t As OPCTrendControl.OPCTrendControl)
        ' A 60 s frame at one sample a second gives 61 points per series.
        t.ChartRates.TimeFrame = 60
        t.ChartRates.SampleRate = 1
        ' This is how long the control waits without a live packet before flagging the node, as
        ' the node failure test times it.
        t.WatchDogRate = 5
    End Sub

    ''' <summary>The time of the newest point of series 0 (Date.MinValue when empty).</summary>
    Private Shared Function LastTime(ByVal h As Harness) As Date
        Dim x = h.Series(0).XValues
        ' An empty series gives MinValue, so any plotted time counts as newer.
        If x.Count = 0 Then Return Date.MinValue
        Return Date.FromOADate(CDbl(x(x.Count - 1)))
    End Function

    <Fact>
    Public Sub EachPenPlotsTheServiceValuesAtTheirSampleTimesUnderDemoMode()
        Using h As New Harness(Tags, AddressOf Rates)
            Assert.True(h.WaitForData())
            For k As Integer = 0 To Tags.Length - 1
                Dim s As NLineSeries = h.Series(k)
                Dim p As SimPoint = Harness.Service.Data.Find(Tags(k))
                ' A 60 s frame at a 1 s rate gives 61 points.
                Assert.Equal(61, s.Values.Count)
                For i As Integer = 0 To s.Values.Count - 1
                    ' Sample times are whole seconds; the OADate round trip keeps them within a millisecond.
                    Dim t As Date = Date.FromOADate(CDbl(s.XValues(i)))
                    t = New Date(((t.Ticks + TimeSpan.TicksPerSecond \ 2) \ TimeSpan.TicksPerSecond) * TimeSpan.TicksPerSecond)
                    Assert.Equal(p.ValueAt(t), CDbl(s.Values(i)), 6)
                Next
                ' Legend entries sit one after the pens, so pen k is entry k + 1; it holds the
                ' newest value in the pen's format.
                Assert.Contains(CDbl(s.Values(s.Values.Count - 1)).ToString(h.Trend.Pens(k).LegendValueFormat), h.LegendTexts(k + 1))
            Next
            Dim last As Double = CDbl(h.Series(0).XValues(h.Series(0).XValues.Count - 1))
            ' The control sets the time axis view itself: one time frame up to 1 ms past the newest sample.
            Dim view As NRange1DD = Assert.IsType(Of NRangeAxisView)(h.Chart.Axis(StandardAxis.PrimaryX).View).Range
            ' The difference in days is turned into milliseconds: the view ends 1 ms after the
            ' newest sample, within 0.01 ms.
            Assert.Equal(1, (view.End - last) * 86400000, 2)
            ' The difference in days is turned into seconds: the view begins one 60 s time frame
            ' before the newest sample.
            Assert.Equal(60, (last - view.Begin) * 86400, 2)
            Assert.True(Now.Subtract(Date.FromOADate(last)).TotalSeconds < 3)
            Assert.True(h.Trend.LabelLicenseMode.Visible)
            Assert.Equal("localhost Demo Mode", h.Trend.LabelLicenseMode.Text)

            ' A packet cut short before the last pen's newest value: that sample is plotted as missing,
            ' not with the value of the one before. The poll timer is held so no other packet comes between.
            h.Trend.TimerWatchdog.Enabled = False
            Threading.Thread.Sleep(300)
            ' This fetches the packet the control would get, using its instance id prefixed with
            ' "L", the 1 s rate and the 60 s frame; element 2 holds the packet itself.
            Dim packet As Object() = CType(Harness.Service.SyncGetChartData("L" & CStr(h.Field("m_InstanceGUID")), 1, 60)(2), Object())
            ' ReDim to Length - 3 as the upper bound drops the last two elements.
            ReDim Preserve packet(packet.Length - 3)
            h.Trend.UpdateValues(packet, "localhost")
            ' UpdateTrend is private, so it is invoked by reflection to plot the packet now
            ' instead of on a timer tick.
            GetType(OPCTrendControl.OPCTrendControl).GetMethod("UpdateTrend", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(h.Trend, Nothing)
            h.Trend.TimerWatchdog.Enabled = True
            Dim level As NLineSeries = h.Series(1)
            Assert.Equal(61, level.Values.Count)
            Assert.IsType(Of DBNull)(level.Values(60))
            Assert.IsType(Of Double)(level.Values(59))
            Assert.IsType(Of Double)(h.Series(0).Values(60))
        End Using
    End Sub

    <Fact>
    Public Sub TheNodeFailureLabelShowsWhileTheServiceIsAwayAndGoesWhenItIsBack()
        Using h As New Harness(Tags, AddressOf Rates)
            Assert.True(h.WaitForData())
            ' The label is shown and hidden on the control's own thread only.
            Dim offThread As Boolean = False
            ' This records whether VisibleChanged ever fires while InvokeRequired is true, meaning
            ' from another thread.
            AddHandler h.Trend.LabelNodeFailure.VisibleChanged, Sub() offThread = offThread Or h.Trend.InvokeRequired
            Try
                Dim stopped As Date = Now
                TagServer.Stop()
                ' SampleRate 1 + WatchDogRate 5 seconds without a live packet.
                Assert.True(Harness.PumpUntil(Function() h.Trend.LabelNodeFailure.Visible, 12))
                ' Between 5 and 10 s: the 5 s watchdog plus a sample period, with room for
                ' polling.
                Assert.InRange(Now.Subtract(stopped).TotalSeconds, 5, 10)
                Assert.Equal("localhost Is Not Available", h.Trend.LabelNodeFailure.Text)
            Finally
                ' Restarting in Finally leaves a service for later tests even when an assertion
                ' fails.
                Harness.RestartService()
            End Try
            Dim back As Date = Now
            ' Recovery means the label is gone and a sample newer than the restart has been
            ' plotted.
            Assert.True(Harness.PumpUntil(Function() Not h.Trend.LabelNodeFailure.Visible AndAlso LastTime(h) > back, 15))
            Assert.False(offThread)
        End Using
    End Sub

    <Fact>
    Public Sub NotLicensedPacketsAreDroppedUnderTheLabelUntilTheServiceIsInDemoModeAgain()
        Try
            Using h As New Harness(Tags, Sub(t)
                                             Rates(t)
                                             ' The license mode is set before the configuration is
                                             ' saved and the control shown, so the first packets
                                             ' are already not licensed.
                                             TagServer.LicenseMode = 0
                                         End Sub)
                Assert.True(Harness.PumpUntil(Function() h.Trend.LabelLicenseMode.Visible, 10))
                ' This gives time for a dropped packet to have been plotted if it were not
                ' dropped.
                Harness.Pump(2)
                Assert.Equal("localhost Not Licensed", h.Trend.LabelLicenseMode.Text)
                Assert.Equal(Color.Red, h.Trend.LabelLicenseMode.BackColor)
                Assert.Equal(0, h.Series(0).Values.Count)
                TagServer.LicenseMode = 2
                Assert.True(h.WaitForData(10))
                Assert.Equal("localhost Demo Mode", h.Trend.LabelLicenseMode.Text)
                Assert.True(h.Trend.LabelLicenseMode.Visible)
            End Using
        Finally
            ' Demo mode is restored even when the test fails.
            TagServer.LicenseMode = 2
        End Try
    End Sub

    ''' <summary>True when the newest sample moves on within the time given (a sample a second comes in).</summary>
    Private Shared Function Updating(ByVal h As Harness, ByVal seconds As Double) As Boolean
        Dim before As Date = LastTime(h)
        ' A newer time alone is not enough; more than one point must be plotted as well.
        Return Harness.PumpUntil(Function() LastTime(h) > before AndAlso h.Series(0).Values.Count > 1, seconds)
    End Function

    <Fact>
    Public Sub ToolbarStopAndStartAndMenuFreezeAndUnfreezeStopAndRestartTheUpdates()
        Using h As New Harness(Tags, AddressOf Rates)
            Assert.True(h.WaitForData())
            Dim cid As String = "L" & CStr(h.Field("m_InstanceGUID"))
            ' While running, the service holds data for this chart id.
            Assert.NotNull(Harness.Service.SyncGetChartData(cid, 1, 60))

            h.Trend.ToolStripButtonStopRuntime.PerformClick()
            Assert.False(h.Trend.Runtime)
            Assert.True(h.Trend.ToolStripButtonStopRuntime.Checked)
            ' Stopping ends the chart's data on the service, so the same query returns Nothing.
            Assert.Null(Harness.Service.SyncGetChartData(cid, 1, 60))
            ' No new sample comes in for 2.5 s, more than two sample periods.
            Assert.False(Updating(h, 2.5))
            ' The popup handler sets which of Freeze and UnFreeze shows.
            Harness.Popup(h.Trend.ContextMenuTrendWindow)
            Assert.False(h.Trend.MenuItemFreeze.Visible)
            Assert.True(h.Trend.MenuItemUnFreeze.Visible)

            h.Trend.MenuItemUnFreeze.PerformClick()
            Assert.True(h.Trend.Runtime)
            ' Updates resume within 5 s of unfreezing.
            Assert.True(Updating(h, 5))
            Harness.Popup(h.Trend.ContextMenuTrendWindow)
            Assert.True(h.Trend.MenuItemFreeze.Visible)
            Assert.False(h.Trend.MenuItemUnFreeze.Visible)

            h.Trend.MenuItemFreeze.PerformClick()
            Assert.False(h.Trend.Runtime)
            ' Freeze stops the samples just as the toolbar stop did.
            Assert.False(Updating(h, 2.5))

            h.Trend.ToolStripButtonStartRuntime.PerformClick()
            Assert.True(h.Trend.Runtime)
            Assert.True(h.Trend.ToolStripButtonStartRuntime.Checked)
            ' Starting from the toolbar restores runtime and new samples.
            Assert.True(Updating(h, 5))
        End Using
    End Sub

End Class
