Imports Xunit

Public Class StartTests

    <Fact>
    Public Sub LoadBuildsOneSeriesPerPenAndTheToolbarItsSettingsAskFor()
        Using h As New Harness({"Area1.Pump.Flow.Value", "Area1.Level.Value"},
                               Sub(t)
                                   t.Toolbar.Size = OPCTrendControl.ToolbarSizeTypes.Large
                                   t.Toolbar.PrintButtonVisible = False
                               End Sub)
            ' The harness's two pens give exactly two chart series.
            Assert.Equal(2, h.Chart.Series.Count)
            Assert.True(h.Trend.ToolStrip.Visible)
            Assert.False(h.Trend.ToolStripButtonPrint.Visible)
            Assert.True(h.Trend.ToolStripButtonHistory.Visible)
            ' The Large size is checked through the button image width of 48 pixels, while the
            ' hidden print button shows that button settings apply alongside the size.
            Assert.Equal(48, h.Trend.ToolStripButtonHistory.Image.Width)
            Assert.True(h.Trend.Runtime)
        End Using
    End Sub

End Class
