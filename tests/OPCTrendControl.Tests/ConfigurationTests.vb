Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports OPCTrendControl
Imports Xunit

''' <summary>
''' Round-trips a ClassChartParameters through BinaryFormatter in memory and checks that pens and
''' the rate, axis and format settings come back unchanged. It builds two pens: one with a
''' non-default Gain and Y range, and one with a UNC-style tag path on another node. It then sets
''' the sample rate, time frame, Y range, stacked margin and X date format, serializes to a
''' MemoryStream, rewinds and deserializes. Pen paths and nodes are compared in order, then each
''' scalar, so a setting that is not serialized or is reset on load fails here.
''' </summary>
Public Class ConfigurationTests

    <Fact>
    Public Sub ChartParametersComeBackFromTheConfigurationFileFormat()
        Dim parameters As New ClassChartParameters()
        Dim flow As New ClassPen("Area1.Pump.Flow.Value", "localhost") With {.Gain = 2, .YAxisRangeHigh = 500}
        parameters.Pens = {flow, New ClassPen("\\plant\Area2.Tank.Level.Value", "plant")}
        parameters.ChartRates.SampleRate = 2
        parameters.ChartRates.TimeFrame = 120
        parameters.YAxis.RangeHigh = 250
        parameters.YAxis.StackedChartMarginPct = 12
        parameters.XAxis.DateTimeFormat = "HH:mm"

        Dim stream As New MemoryStream()
        Dim formatter As New BinaryFormatter()
        formatter.Serialize(stream, parameters)
        stream.Position = 0
        Dim loaded = CType(formatter.Deserialize(stream), ClassChartParameters)

        Assert.Equal({"Area1.Pump.Flow.Value", "\\plant\Area2.Tank.Level.Value"}, loaded.Pens.Select(Function(p) p.TagPath).ToArray())
        Assert.Equal({"localhost", "plant"}, loaded.Pens.Select(Function(p) p.NetworkNode).ToArray())
        Assert.Equal(2.0, loaded.Pens(0).Gain)
        Assert.Equal(500.0, loaded.Pens(0).YAxisRangeHigh)
        Assert.Equal(2.0, loaded.ChartRates.SampleRate)
        Assert.Equal(120.0, loaded.ChartRates.TimeFrame)
        Assert.Equal(250.0, loaded.YAxis.RangeHigh)
        Assert.Equal(12.0, loaded.YAxis.StackedChartMarginPct)
        Assert.Equal("HH:mm", loaded.XAxis.DateTimeFormat)
    End Sub

End Class
