' A plain stand-in for the chart library's chart model (namespace Nevron.Chart): charts, walls, projection,
' lighting, settings and range selections. It renders nothing; it keeps what the code sets so it can be read back.
Option Strict On

Imports Nevron.GraphicsCore

Namespace Nevron.Chart

    Public Class NChart
        Private ReadOnly m_Walls As New Dictionary(Of ChartWallType, NChartWall)

        Public Sub New()
            Axes = New NAxisCollection(Me)
        End Sub

        Public ReadOnly Property Axes As NAxisCollection
        Public ReadOnly Property Series As New NSeriesCollection()
        Public ReadOnly Property Projection As New NProjection()
        Public ReadOnly Property LightModel As New NLightModel()
        Public Property BoundsMode As BoundsMode
        Public Property Depth As Single
        ' Location and size are percentages of the control, as the code reads them.
        Public Property Location As NPointL = New NPointL(New NLength(10, NRelativeUnit.ParentPercentage), New NLength(10, NRelativeUnit.ParentPercentage))
        Public Property Size As NSizeL = New NSizeL(New NLength(80, NRelativeUnit.ParentPercentage), New NLength(80, NRelativeUnit.ParentPercentage))

        ' The same axis object for a standard axis every time.
        Public ReadOnly Property Axis(ByVal standardAxis As StandardAxis) As NAxis
            Get
                Return Axes.GetAxis(CInt(standardAxis))
            End Get
        End Property

        Public ReadOnly Property Wall(ByVal wallType As ChartWallType) As NChartWall
            Get
                If Not m_Walls.ContainsKey(wallType) Then m_Walls(wallType) = New NChartWall()
                Return m_Walls(wallType)
            End Get
        End Property
    End Class

    Public Class NCartesianChart
        Inherits NChart

        Public ReadOnly Property RangeSelections As New NRangeSelectionCollection()
    End Class

    Public Class NChartCollection
        Inherits CollectionBase

        Default Public ReadOnly Property Item(ByVal index As Integer) As NChart
            Get
                Return CType(InnerList(index), NChart)
            End Get
        End Property

        Friend Sub Add(ByVal chart As NChart)
            InnerList.Add(chart)
        End Sub
    End Class

    ' What the print manager prints: the chart control that owns it.
    Public Class NChartDocument
        Friend ReadOnly Property Owner As Control

        Friend Sub New(ByVal owner As Control)
            Me.Owner = owner
        End Sub
    End Class

    Public Class NChartWall
        Public Property FillStyle As NFillStyle = New NColorFillStyle(Color.White)
        Public Property Visible As Boolean = True
    End Class

    Public Class NProjection
        Public Property Rotation As Single
        Public Property Elevation As Single
        Public ReadOnly Property PredefinedProjection As PredefinedProjection = PredefinedProjection.Orthogonal

        ''' <summary>
        ''' Only the preset is stored here, and Rotation and Elevation keep whatever values they
        ''' had. The library also sets the projection's angles to match the preset.
        ''' </summary>
        Public Sub SetPredefinedProjection(ByVal projection As PredefinedProjection)
            _PredefinedProjection = projection
        End Sub
    End Class

    Public Class NLightModel
        Public Property EnableLighting As Boolean
        Public ReadOnly Property PredefinedLightModel As PredefinedLightModel = PredefinedLightModel.None

        ''' <summary>
        ''' Only the choice is stored here, because the stub has no light sources to set up. The
        ''' library configures its lights to match the preset.
        ''' </summary>
        Public Sub SetPredefinedLightModel(ByVal model As PredefinedLightModel)
            _PredefinedLightModel = model
        End Sub
    End Class

    Public Class NBackgroundStyle
        Public Property FillStyle As NFillStyle = New NColorFillStyle(Color.White)
    End Class

    Public Class NSettings
        Public Property RenderSurface As RenderSurface = RenderSurface.Window
        Public Property EnableJittering As Boolean = True
        Public Property ShapeRenderingMode As ShapeRenderingMode
        Public Property TextRenderingHint As System.Drawing.Text.TextRenderingHint
        Public Property RenderDevice As RenderDevice
    End Class

    Public Class NRangeSelection
        Public Property HorizontalAxisId As Integer
        Public Property VerticalAxisId As Integer
        Public Property PreserveAspectRatio As Boolean
        Public Property HorizontalAxisValueSnapMode As AxisValueSnapMode
        Public Property VerticalAxisValueSnapMode As AxisValueSnapMode
    End Class

    Public Class NRangeSelectionCollection
        Inherits CollectionBase

        Public Sub Add(ByVal selection As NRangeSelection)
            InnerList.Add(selection)
        End Sub
    End Class

End Namespace
