' A plain stand-in for the chart library's Windows Forms layer (namespace Nevron.Chart.WinForm): the chart
' control, its controller and tools, and printing. The control draws each visible line series as a plain
' polyline and nothing more.
Option Strict On

Imports System.Drawing.Printing
Imports Nevron.Chart
Imports Nevron.GraphicsCore

Namespace Nevron.Chart.WinForm

    Public Class NChartControl
        Inherits UserControl

        ' The key is ignored. A new control holds one cartesian chart and one legend.
        Public Sub New(ByVal licenseKey As String)
            Charts.Add(New NCartesianChart())
            Legends.Add(New NLegend())
            Document = New NChartDocument(Me)
            ' A resize (e.g. a strip docked beside it hidden) repaints the whole plot, not only the uncovered part.
            SetStyle(ControlStyles.ResizeRedraw, True)
        End Sub

        Public ReadOnly Property Charts As New NChartCollection()
        Public ReadOnly Property Legends As New NLegendCollection()
        Public ReadOnly Property Labels As New NLabelCollection()
        Public ReadOnly Property Controller As New NController()
        Public ReadOnly Property Settings As New NSettings()
        Public ReadOnly Property BackgroundStyle As New NBackgroundStyle()
        Public ReadOnly Property Document As NChartDocument
        Public Property AutoRefresh As Boolean = True
        Public Property InputKeys As Keys() = New Keys() {}
        ' Kept as given; setting it changes nothing else.
        Public Property State As NState

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim background As NColorFillStyle = TryCast(BackgroundStyle.FillStyle, NColorFillStyle)
            If background IsNot Nothing AndAlso Not background.Color.IsEmpty Then
                e.Graphics.Clear(background.Color)
            Else
                e.Graphics.Clear(BackColor)
            End If
            For Each chart As NChart In Charts
                Dim area As RectangleF = PlotArea(chart)
                If area.Width <= 0 OrElse area.Height <= 0 Then Continue For
                e.Graphics.SetClip(area)
                For Each item As NSeriesBase In chart.Series
                    Dim series As NLineSeries = TryCast(item, NLineSeries)
                    If series IsNot Nothing AndAlso series.Visible Then DrawSeries(e.Graphics, chart, series, area)
                Next
                e.Graphics.ResetClip()
            Next
            MyBase.OnPaint(e)
        End Sub

        ' The chart's location and size are percentages of the control.
        Private Function PlotArea(ByVal chart As NChart) As RectangleF
            Return New RectangleF(chart.Location.X.Value / 100.0F * Width, chart.Location.Y.Value / 100.0F * Height,
                                  chart.Size.Width.Value / 100.0F * Width, chart.Size.Height.Value / 100.0F * Height)
        End Function

        ' A polyline over the primary X axis and the first vertical axis the series is shown on; gaps break it.
        Private Shared Sub DrawSeries(ByVal g As Graphics, ByVal chart As NChart, ByVal series As NLineSeries, ByVal area As RectangleF)
            Dim xRange As NRange1DD = chart.Axis(StandardAxis.PrimaryX).ShownRange
            Dim yAxis As NAxis = chart.Axis(StandardAxis.PrimaryY)
            For Each axis As NAxis In chart.Axes
                If axis.Orientation = AxisOrientation.Vertical AndAlso series.IsDisplayedOnAxis(axis.AxisId) Then
                    yAxis = axis
                    Exit For
                End If
            Next
            Dim yRange As NRange1DD = yAxis.ShownRange
            Dim lineColor As Color = series.BorderStyle.Color
            If lineColor.IsEmpty Then lineColor = Color.Black
            Dim points As New List(Of PointF)()
            Using pen As New Pen(lineColor, Math.Max(1.0F, series.BorderStyle.Width.Value))
                For i As Integer = 0 To series.Values.Count - 1
                    Dim x, y As Double
                    If series.TryGetX(i, x) AndAlso NDataSeriesDouble.TryGetDouble(series.Values(i), y) Then
                        points.Add(New PointF(area.Left + Fraction(x, xRange) * area.Width, area.Bottom - Fraction(y, yRange) * area.Height))
                    Else
                        If points.Count > 1 Then g.DrawLines(pen, points.ToArray())
                        points.Clear()
                    End If
                Next
                If points.Count > 1 Then g.DrawLines(pen, points.ToArray())
            End Using
        End Sub

        Private Shared Function Fraction(ByVal value As Double, ByVal range As NRange1DD) As Single
            If range.End = range.Begin Then Return 0.5F
            Return CSng(Math.Max(-100.0, Math.Min(100.0, (value - range.Begin) / (range.End - range.Begin))))
        End Function
    End Class

    Public Class NState
    End Class

    Public Class NController
        Public ReadOnly Property Tools As New NToolCollection()
        Public ReadOnly Property Selection As New NSelection()

        Public Sub Clear()
            Tools.Clear()
            Selection.Clear()
        End Sub
    End Class

    Public Class NSelection
        Inherits CollectionBase

        Public Sub Add(ByVal item As Object)
            InnerList.Add(item)
        End Sub
    End Class

    Public Class NToolCollection
        Inherits CollectionBase

        Default Public ReadOnly Property Item(ByVal index As Integer) As NTool
            Get
                Return CType(InnerList(index), NTool)
            End Get
        End Property

        Public Sub Add(ByVal tool As NTool)
            InnerList.Add(tool)
        End Sub
    End Class

    ''' <summary>
    ''' The tools in this stub have no behaviour, so adding them to the controller gives the control
    ''' no mouse zoom, pan, rotate or scroll. In the library, those tools provide that interaction.
    ''' </summary>
    Public Class NTool
    End Class

    Public Class NDragTool
        Inherits NTool
    End Class

    Public Class NOffsetTool
        Inherits NDragTool
    End Class

    Public Class NTrackballTool
        Inherits NDragTool
    End Class

    Public Class NZoomTool
        Inherits NDragTool
    End Class

    Public Class NAxisScrollTool
        Inherits NTool
    End Class

    Public Class NDataZoomTool
        Inherits NTool

        Public Property AlwaysZoomIn As Boolean
        Public Property ZoomInFillStyle As NFillStyle = New NColorFillStyle(Color.LightBlue)
    End Class

    ' Prints a picture of the chart control through the framework's print document.
    Public Class NPrintManager
        Private ReadOnly m_Document As NChartDocument
        Private ReadOnly m_PrintDocument As New PrintDocument()

        Public Sub New(ByVal document As NChartDocument)
            m_Document = document
        End Sub

        Public Function ShowPrintDialog() As Boolean
            Using dialog As New PrintDialog()
                dialog.Document = m_PrintDocument
                Return dialog.ShowDialog() = DialogResult.OK
            End Using
        End Function

        Public Sub Print()
            Dim owner As Control = m_Document.Owner
            Using picture As New Bitmap(Math.Max(1, owner.Width), Math.Max(1, owner.Height))
                owner.DrawToBitmap(picture, New Rectangle(0, 0, picture.Width, picture.Height))
                Dim handler As PrintPageEventHandler =
                    Sub(sender As Object, e As PrintPageEventArgs)
                        Dim scale As Single = Math.Min(CSng(e.MarginBounds.Width / picture.Width), CSng(e.MarginBounds.Height / picture.Height))
                        e.Graphics.DrawImage(picture, e.MarginBounds.Left, e.MarginBounds.Top, picture.Width * scale, picture.Height * scale)
                    End Sub
                AddHandler m_PrintDocument.PrintPage, handler
                Try
                    m_PrintDocument.Print()
                Finally
                    RemoveHandler m_PrintDocument.PrintPage, handler
                End Try
            End Using
        End Sub
    End Class

End Namespace
