' A plain stand-in for the chart library's chart model enums (namespace Nevron.Chart).
Option Strict On

Namespace Nevron.Chart

    Public Enum AxisDockZone
        FrontLeft
        FrontRight
        FrontBottom
        FrontTop
    End Enum

    Public Enum AxisOrientation
        Horizontal
        Vertical
        Depth
    End Enum

    Public Enum AxisValueSnapMode
        DoNotSnap
    End Enum

    Public Enum ChartWallType
        Front
        Back
        Left
        Right
        Floor
    End Enum

    Public Enum ConstLineMode
        Line
        Plane
    End Enum

    Public Enum DataSeriesMask
        Value
        XValue
        AllYDataSeries
    End Enum

    Public Enum EmptyDataPointsAppearanceMode
        NormalAppearance
        DifferentAppearance
    End Enum

    Public Enum EmptyDataPointsValueMode
        Skip
        Average
    End Enum

    Public Enum LegendExpandMode
        RowsOnly
        ColsOnly
        RowsFixed
        ColsFixed
    End Enum

    Public Enum LegendMarkShape
        None
        Rectangle
        Triangle
        InvertedTriangle
        Cross
        DiagonalCross
        Ellipse
        Star
    End Enum

    Public Enum LegendMode
        Disabled
        Automatic
        Manual
    End Enum

    Public Enum LineSegmentShape
        Line
        Tape
        Tube
        Ellipsoid
    End Enum

    Public Enum MajorTickMode
        AutoMajorInterval
        AutoMaxCount
        CustomStep
        ScaledCustomTicks
    End Enum

    Public Enum MultiLineMode
        Overlapped
        Series
    End Enum

    Public Enum PointShape
        Bar
        Cone
        InvertedCone
        Cross
        DiagonalCross
        Cylinder
        Ellipse
        Pyramid
        InvertedPyramid
        Sphere
        Star
    End Enum

    Public Enum PredefinedLegendStyle
        Top
        TopLeft
        TopRight
        Left
        Right
        Bottom
        BottomLeft
        BottomRight
    End Enum

    Public Enum PredefinedLightModel
        None
        MetallicLustre
        NorthernLights
        ShinyFrontal
        ShinyTopLeft
        ShinyTopRight
        SoftFrontal
        SoftTopLeft
        SoftTopRight
    End Enum

    Public Enum PredefinedProjection
        Orthogonal
        OrthogonalElevated
        OrthogonalHalf
        OrthogonalHalfElevated
        OrthogonalHalfHorizontalLeft
        OrthogonalHalfHorizontalRight
        OrthogonalHalfRotated
        OrthogonalHorizontalLeft
        OrthogonalHorizontalRight
        OrthogonalTop
        Perspective
        PerspectiveElevated
        PerspectiveHorizontalLeft
        PerspectiveHorizontalRight
        PerspectiveRotated
        PerspectiveTilted
    End Enum

    Public Enum SeriesLegendMode
        None
        Series
    End Enum

    Public Enum SeriesType
        ''' <summary>
        ''' Only Line is defined in this stub. The library's enum also has other series kinds, such
        ''' as bar and area.
        ''' </summary>
        Line
    End Enum

    ' Standard axes have these ids; custom axes get ids after them.
    Public Enum StandardAxis
        PrimaryY = 0
        PrimaryX = 1
        SecondaryY = 2
        SecondaryX = 3
        Depth = 4
    End Enum

End Namespace
