' A plain stand-in for the chart library's axes (namespace Nevron.Chart): axes and their ids, views and paging
' views, scale configurators, const lines and stripes. It keeps what the code sets; a content view's range is
' worked out from the values of the series shown on the axis.
Option Strict On

Imports Nevron.Dom
Imports Nevron.GraphicsCore

Namespace Nevron.Chart

    Public Class NAxisBase
        Public Property ScaleConfigurator As NScaleConfigurator = New NLinearScaleConfigurator()
    End Class

    Public Class NAxis
        Inherits NAxisBase

        Private ReadOnly m_Chart As NChart
        Private m_PagingView As NAxisPagingView = New NNumericAxisPagingView()
        Private m_PageRange As NRange1DD?

        Friend Sub New(ByVal chart As NChart, ByVal id As Integer, ByVal orientation As AxisOrientation)
            m_Chart = chart
            AxisId = id
            Me.Orientation = orientation
        End Sub

        Public ReadOnly Property AxisId As Integer
        Public ReadOnly Property Orientation As AxisOrientation
        Public Property Visible As Boolean = True
        Private m_View As NAxisView = New NContentAxisView()
        Public Property Anchor As NAxisAnchor = New NAxisAnchor()
        Public ReadOnly Property ConstLines As New NAxisConstLineCollection()
        Public ReadOnly Property Stripes As New NAxisStripeCollection()

        ' While the paging view is enabled, a range view set moves the page shown within the whole view.
        Public Property View As NAxisView
            Get
                Return m_View
            End Get
            Set(ByVal value As NAxisView)
                m_View = value
                Dim rangeView As NRangeAxisView = TryCast(value, NRangeAxisView)
                If rangeView IsNot Nothing AndAlso Paged Then m_PageRange = rangeView.Range
            End Set
        End Property

        ' A disabled paging view until the code sets one; a new paging view starts on the whole view range.
        Public Property PagingView As NAxisPagingView
            Get
                Return m_PagingView
            End Get
            Set(ByVal value As NAxisPagingView)
                m_PagingView = value
                m_PageRange = Nothing
            End Set
        End Property

        ' The range of the page shown; the view range until a page range is set.
        Public Property PageRange As NRange1DD
            Get
                If m_PageRange.HasValue Then Return m_PageRange.Value
                Return ViewRange
            End Get
            Set(ByVal value As NRange1DD)
                m_PageRange = value
            End Set
        End Property

        ' The range a range view was given, or else the range of the values shown on this axis (0..1 when none).
        ' While the paging view is enabled it is always the range of those values: the page is a part of it.
        Public ReadOnly Property ViewRange As NRange1DD
            Get
                Dim rangeView As NRangeAxisView = TryCast(View, NRangeAxisView)
                If rangeView IsNot Nothing AndAlso Not Paged Then Return rangeView.Range
                Return ContentRange()
            End Get
        End Property

        ' The range drawn: the page while the paging view is enabled, else the view range.
        Friend ReadOnly Property ShownRange As NRange1DD
            Get
                Return If(Paged, PageRange, ViewRange)
            End Get
        End Property

        Private ReadOnly Property Paged As Boolean
            Get
                Return m_PagingView IsNot Nothing AndAlso m_PagingView.Enabled
            End Get
        End Property

        ''' <summary>
        ''' The range here is just the lowest and highest value found. The scale configurator's
        ''' RoundToTickMin and RoundToTickMax are not applied, whereas the library's standard scale
        ''' widens the shown range out to the nearest major ticks when they are set.
        ''' </summary>
        Private Function ContentRange() As NRange1DD
            Dim found As Boolean = False
            Dim low As Double = 0
            Dim high As Double = 1
            If Orientation <> AxisOrientation.Depth Then
                For Each item As NSeriesBase In m_Chart.Series
                    Dim series As NSeries = TryCast(item, NSeries)
                    If series Is Nothing OrElse Not series.Visible OrElse Not series.IsDisplayedOnAxis(AxisId) Then Continue For
                    For i As Integer = 0 To series.Values.Count - 1
                        Dim value As Double
                        Dim ok As Boolean
                        If Orientation = AxisOrientation.Horizontal Then
                            ok = series.TryGetX(i, value)
                        Else
                            ok = NDataSeriesDouble.TryGetDouble(series.Values(i), value)
                        End If
                        If Not ok Then Continue For
                        If Not found Then
                            low = value
                            high = value
                            found = True
                        Else
                            low = Math.Min(low, value)
                            high = Math.Max(high, value)
                        End If
                    Next
                Next
            End If
            Return New NRange1DD(low, high)
        End Function
    End Class

    ' All axes of a chart: the standard ones (ids of StandardAxis) and custom ones added after them.
    Public Class NAxisCollection
        Inherits CollectionBase

        Private Const FirstCustomAxisId As Integer = 5
        Private ReadOnly m_Chart As NChart
        Private m_NextCustomAxisId As Integer = FirstCustomAxisId

        Friend Sub New(ByVal chart As NChart)
            m_Chart = chart
            InnerList.Add(New NAxis(chart, StandardAxis.PrimaryY, AxisOrientation.Vertical))
            InnerList.Add(New NAxis(chart, StandardAxis.PrimaryX, AxisOrientation.Horizontal))
            InnerList.Add(New NAxis(chart, StandardAxis.SecondaryY, AxisOrientation.Vertical))
            InnerList.Add(New NAxis(chart, StandardAxis.SecondaryX, AxisOrientation.Horizontal))
            InnerList.Add(New NAxis(chart, StandardAxis.Depth, AxisOrientation.Depth))
        End Sub

        ' Nothing when no axis has that id.
        Public Function GetAxis(ByVal id As Integer) As NAxis
            For Each axis As NAxis In InnerList
                If axis.AxisId = id Then Return axis
            Next
            Return Nothing
        End Function

        Public Function AddCustomAxis(ByVal orientation As AxisOrientation, ByVal zone As AxisDockZone) As NAxis
            Dim axis As New NAxis(m_Chart, m_NextCustomAxisId, orientation)
            axis.Anchor = New NDockAxisAnchor(zone, True)
            m_NextCustomAxisId += 1
            InnerList.Add(axis)
            Return axis
        End Function

        Public Sub RemoveCustomAxis(ByVal id As Integer)
            Dim axis As NAxis = GetAxis(id)
            If axis IsNot Nothing AndAlso id >= FirstCustomAxisId Then InnerList.Remove(axis)
        End Sub

        ' The next custom axis gets the id after the highest one still present.
        Public Sub ResetAxisCount()
            m_NextCustomAxisId = FirstCustomAxisId
            For Each axis As NAxis In InnerList
                If axis.AxisId >= m_NextCustomAxisId Then m_NextCustomAxisId = axis.AxisId + 1
            Next
        End Sub
    End Class

    Public Class NAxisAnchor
        Public Property BeginPercent As Single = 0
        Public Property EndPercent As Single = 100
    End Class

    Public Class NDockAxisAnchor
        Inherits NAxisAnchor

        Public ReadOnly Property DockZone As AxisDockZone
        Public ReadOnly Property DockFlag As Boolean

        Public Sub New(ByVal zone As AxisDockZone, ByVal flag As Boolean)
            DockZone = zone
            DockFlag = flag
        End Sub
    End Class

    Public Class NAxisView
    End Class

    ' Shows the range of the values on the axis.
    Public Class NContentAxisView
        Inherits NAxisView
    End Class

    ' Shows a fixed range.
    Public Class NRangeAxisView
        Inherits NAxisView

        Public ReadOnly Property Range As NRange1DD

        Public Sub New(ByVal range As NRange1DD)
            Me.Range = range
        End Sub
    End Class

    Public Class NAxisPagingView
        Public Property Enabled As Boolean
    End Class

    Public Class NDateTimeAxisPagingView
        Inherits NAxisPagingView
    End Class

    Public Class NNumericAxisPagingView
        Inherits NAxisPagingView
    End Class

    Public Class NValueAxisMarker
        Public Property Value As Double
    End Class

    Public Class NAxisConstLine
        Inherits NValueAxisMarker

        Public Property Mode As ConstLineMode = ConstLineMode.Line
        Public Property StrokeStyle As NStrokeStyle = New NStrokeStyle()
        Public Property FillStyle As NFillStyle = New NColorFillStyle(Color.Gray)
    End Class

    Public Class NAxisConstLineCollection
        Inherits CollectionBase

        Public Function Add() As NAxisConstLine
            Dim line As New NAxisConstLine()
            InnerList.Add(line)
            Return line
        End Function

        Public Sub Remove(ByVal line As NAxisConstLine)
            InnerList.Remove(line)
        End Sub
    End Class

    Public Class NAxisStripe
        Public Property From As Double
        Public Property [To] As Double
        Public Property FillStyle As NFillStyle = New NColorFillStyle(Color.LightGray)
        Public ReadOnly Property ShowAtWall As New Dictionary(Of ChartWallType, Boolean)()

        Public Sub SetShowAtWall(ByVal wall As ChartWallType, ByVal show As Boolean)
            ShowAtWall(wall) = show
        End Sub
    End Class

    Public Class NAxisStripeCollection
        Inherits CollectionBase

        Public Function Add(ByVal from As Double, ByVal [to] As Double) As NAxisStripe
            Dim stripe As New NAxisStripe()
            stripe.From = from
            stripe.To = [to]
            InnerList.Add(stripe)
            Return stripe
        End Function

        Public Sub Remove(ByVal stripe As NAxisStripe)
            InnerList.Remove(stripe)
        End Sub
    End Class

    Public Class NScaleConfigurator
    End Class

    ''' <summary>
    ''' These scale settings (tick mode, tick counts, step, label formatter, grid and ruler styles)
    ''' are only stored: nothing in this stub reads them, whereas the library uses them to place
    ''' ticks, labels and grid lines on the axis.
    ''' </summary>
    Public Class NStandardScaleConfigurator
        Inherits NScaleConfigurator

        Public Property RoundToTickMax As Boolean
        Public Property RoundToTickMin As Boolean
        Public Property MajorTickMode As MajorTickMode = MajorTickMode.AutoMajorInterval
        Public Property MaxTickCount As Integer = 10
        Public Property MinorTickCount As Integer
        Public Property CustomStep As Double
        Public Property LabelValueFormatter As NValueFormatter = New NNumericValueFormatter("G")
        Public Property LabelStyle As NScaleLabelStyle = New NScaleLabelStyle()
        Public ReadOnly Property MajorGridStyle As New NScaleGridStyle()
        Public ReadOnly Property MinorGridStyle As New NScaleGridStyle()
        Public ReadOnly Property RulerStyle As New NScaleRulerStyle()
    End Class

    Public Class NLinearScaleConfigurator
        Inherits NStandardScaleConfigurator
    End Class

    Public Class NDateTimeScaleConfigurator
        Inherits NStandardScaleConfigurator

        Public Sub New()
            LabelValueFormatter = New NDateTimeValueFormatter("G")
        End Sub

        Public Property AutoLabels As Boolean = True
        Public Property EnableUnitSensitiveFormatting As Boolean = True
        Public Shadows Property CustomStep As NDateTimeSpan
    End Class

    Public Class NScaleGridStyle
        Public Property LineStyle As NStrokeStyle = New NStrokeStyle()
        Public ReadOnly Property ShowAtWall As New Dictionary(Of ChartWallType, Boolean)()

        Public Sub SetShowAtWall(ByVal wall As ChartWallType, ByVal show As Boolean)
            ShowAtWall(wall) = show
        End Sub
    End Class

    Public Class NScaleLabelStyle
        Public Property TextStyle As NTextStyle = New NTextStyle()
    End Class

    Public Class NScaleRulerStyle
        Public Property BorderStyle As NStrokeStyle = New NStrokeStyle()
        Public Property FillStyle As NFillStyle = New NColorFillStyle(Color.White)
    End Class

End Namespace
