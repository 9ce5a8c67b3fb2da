' A plain stand-in for the chart library's series (namespace Nevron.Chart): line series with their values,
' X values and styles. It keeps what the code sets so it can be read back.
Option Strict On

Imports Nevron.Dom
Imports Nevron.GraphicsCore

Namespace Nevron.Chart

    Public Class NSeriesBase
    End Class

    Public Class NSeries
        Inherits NSeriesBase

        ' A new series is shown on the primary X and Y axes.
        Private ReadOnly m_AxisIds As New List(Of Integer) From {CInt(StandardAxis.PrimaryX), CInt(StandardAxis.PrimaryY)}

        Public Property Name As String = ""
        Public Property Visible As Boolean = True
        Public Property DepthPercent As Single
        Public ReadOnly Property Values As New NDataSeriesDouble()
        Public Property BorderStyle As NStrokeStyle = New NStrokeStyle()
        Public Property FillStyle As NFillStyle = New NColorFillStyle(Color.White)
        Public ReadOnly Property DataLabelStyle As New NDataLabelStyle()
        Public ReadOnly Property MarkerStyle As New NMarkerStyle()
        Public ReadOnly Property Legend As New NSeriesLegend()
        Public ReadOnly Property EmptyDataPointsAppearance As New NEmptyDataPointsAppearance()

        Public Sub DisplayOnAxis(ByVal axisId As Integer, ByVal display As Boolean)
            m_AxisIds.Remove(axisId)
            If display Then m_AxisIds.Add(axisId)
        End Sub

        Public Function IsDisplayedOnAxis(ByVal axisId As Integer) As Boolean
            Return m_AxisIds.Contains(axisId)
        End Function

        ' The Y data series of this series (its Values).
        Public Function GetDataSeries(ByVal mask As DataSeriesMask, ByVal valueMask As DataSeriesMask, ByVal flag As Boolean) As NDataSeriesCollection
            ' In this stub the masks and the flag are ignored, so the result holds only Values,
            ' even when a mask names X values. The library returns the data series that the masks
            ' select.
            Dim result As New NDataSeriesCollection()
            result.Add(Values)
            Return result
        End Function

        ' The X position of point i: its index, unless the series has X values.
        Friend Overridable Function TryGetX(ByVal index As Integer, ByRef x As Double) As Boolean
            x = index
            Return True
        End Function
    End Class

    Public Class NXYScatterSeries
        Inherits NSeries

        Public ReadOnly Property XValues As New NDataSeriesDouble()
        Public Property UseXValues As Boolean

        Friend Overrides Function TryGetX(ByVal index As Integer, ByRef x As Double) As Boolean
            If Not UseXValues Then Return MyBase.TryGetX(index, x)
            Return index < XValues.Count AndAlso NDataSeriesDouble.TryGetDouble(XValues(index), x)
        End Function
    End Class

    Public Class NLineSeries
        Inherits NXYScatterSeries

        Public Property MultiLineMode As MultiLineMode = MultiLineMode.Overlapped
        Public Property LineSegmentShape As LineSegmentShape = LineSegmentShape.Line
    End Class

    Public Class NSeriesCollection
        Inherits CollectionBase

        Default Public ReadOnly Property Item(ByVal index As Integer) As NSeriesBase
            Get
                Return CType(InnerList(index), NSeriesBase)
            End Get
        End Property

        ' Every series type is made as a line series here.
        Public Function Add(ByVal type As SeriesType) As NSeriesBase
            Dim series As New NLineSeries()
            InnerList.Add(series)
            Return series
        End Function
    End Class

    Public Class NDataSeries
        Public ReadOnly Property EmptyDataPoints As New NEmptyDataPoints()
    End Class

    ' A list of values; numbers are kept as Double, anything else (DBNull for a gap) as given.
    Public Class NDataSeriesDouble
        Inherits NDataSeries

        Private ReadOnly m_Items As New List(Of Object)()

        Public Property ValueFormatter As NValueFormatter = New NNumericValueFormatter("G")

        Public ReadOnly Property Count As Integer
            Get
                Return m_Items.Count
            End Get
        End Property

        Default Public Property Item(ByVal index As Integer) As Object
            Get
                Return m_Items(index)
            End Get
            Set(ByVal value As Object)
                m_Items(index) = AsStored(value)
            End Set
        End Property

        Public Sub Add(ByVal value As Object)
            m_Items.Add(AsStored(value))
        End Sub

        Public Sub RemoveAt(ByVal index As Integer)
            m_Items.RemoveAt(index)
        End Sub

        Public Sub Clear()
            m_Items.Clear()
        End Sub

        Private Shared Function AsStored(ByVal value As Object) As Object
            Dim code As TypeCode = Convert.GetTypeCode(value)
            If code >= TypeCode.SByte AndAlso code <= TypeCode.Decimal Then Return Convert.ToDouble(value)
            Return value
        End Function

        ' False for a gap (DBNull, Nothing) or anything that is not a number.
        Friend Shared Function TryGetDouble(ByVal value As Object, ByRef result As Double) As Boolean
            Dim code As TypeCode = Convert.GetTypeCode(value)
            If code < TypeCode.SByte OrElse code > TypeCode.Decimal Then Return False
            result = Convert.ToDouble(value)
            Return Not Double.IsNaN(result) AndAlso Not Double.IsInfinity(result)
        End Function
    End Class

    Public Class NDataSeriesCollection
        Inherits CollectionBase

        Default Public ReadOnly Property Item(ByVal index As Integer) As NDataSeries
            Get
                Return CType(InnerList(index), NDataSeries)
            End Get
        End Property

        Friend Sub Add(ByVal series As NDataSeries)
            InnerList.Add(series)
        End Sub
    End Class

    Public Class NDataLabelStyle
        Public Property Format As String = ""
        Public Property Visible As Boolean
    End Class

    Public Class NMarkerStyle
        Public Property Visible As Boolean
        Public Property PointShape As PointShape = PointShape.Bar
        Public Property Width As NLength = New NLength(5)
        Public Property Height As NLength = New NLength(5)
        Public Property BorderStyle As NStrokeStyle = New NStrokeStyle()
        Public Property FillStyle As NFillStyle = New NColorFillStyle(Color.White)
    End Class

    Public Class NSeriesLegend
        Public Property Mode As SeriesLegendMode = SeriesLegendMode.Series
    End Class

    Public Class NEmptyDataPoints
        Public Property ValueMode As EmptyDataPointsValueMode = EmptyDataPointsValueMode.Skip
    End Class

    Public Class NEmptyDataPointsAppearance
        Public Property AppearanceMode As EmptyDataPointsAppearanceMode = EmptyDataPointsAppearanceMode.NormalAppearance
        Public Property BorderStyle As NStrokeStyle = New NStrokeStyle()
        Public Property FillStyle As NFillStyle = New NColorFillStyle(Color.White)
        Public ReadOnly Property MarkerStyle As New NMarkerStyle()
    End Class

End Namespace
