' Enumerations for chart configuration: multi-line and Y-axis scaling modes, line types and
' styles, lighting and perspective rendering, missing-data handling, legend layout and toolbar
' placement and size. ClassChartViews saves LightingTypes and PerspectiveViewTypes as integers, so
' the numeric values of their members are part of the saved data.
#Region "Scaling Enumerations"
Public Enum MultiLineModeTypes
    Series = 0
    Overlaped = 1
    Stacked = 2
    StackedPercent = 3
End Enum

''' <summary>
''' The three stacked modes (3 to 5) mirror the first three modes (0 to 2).
''' </summary>
Public Enum YAxisScaleModeTypes
    Absolute = 0
    PercentOfPenRanges = 1
    AutoScale = 2
    StackedAbsolute = 3
    StackedPercentOfPenRanges = 4
    StackedAutoScale = 5
End Enum

Public Enum LinePlaneTypes
    Line = 0
    Plane = 1
End Enum

Public Enum LineStyleTypes
    Solid = 0
    Dash = 1
    Dot = 2
    DashDot = 3
    DashDotDot = 4
End Enum
#End Region

#Region "Rendering Enumerations"
''' <summary>
''' Only None has an explicit value; the rest are numbered 1 to 8 in order, so inserting a member
''' would shift saved lighting values.
''' </summary>
Public Enum LightingTypes
    None = 0
    MetallicLustre
    NorthernLights
    ShinyFrontal
    ShinyTopLeft
    ShinyTopRight
    SoftFrontal
    SoftTopLeft
    SoftTopRight
End Enum

''' <summary>
''' Members after Orthogonal are numbered implicitly in order, so Perspective, the ClassChartViews
''' default, is 10.
''' </summary>
Public Enum PerspectiveViewTypes
    Orthogonal = 0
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

''' <summary>
''' With no explicit values the first member is 0, so an unset field of this type means
''' DifferentAppearance.
''' </summary>
Public Enum MissingDataAppearanceTypes
    DifferentAppearance
    NormalData
End Enum

Public Enum MissingDataValueTypes
    Average
    Skip
End Enum
#End Region

#Region "Legend Enumerations"
Public Enum LegendPositionTypes
    Bottom
    BottomLeft
    BottomRight
    Left
    Right
    Top
    TopLeft
    TopRight
End Enum

''' <summary>
''' Members are implicitly numbered 0 to 3 in the order listed.
''' </summary>
Public Enum LegendRowsAndColumnsTypes
    ColumnsFixed
    ColumnsOnly
    RowsFixed
    RowsOnly
End Enum
#End Region

#Region "Toolbar Enumerations"
Public Enum ToolbarPositionTypes
    Top
    Right
    Bottom
    Left
End Enum

Public Enum ToolbarSizeTypes
    Small
    Medium
    Large
    ExtraLarge
End Enum

#End Region
