' Keeps the vertical axis settings as plain fields behind properties, each setter storing the
' value, clamping only a few, and raising PropertyChanged with a key that often differs from the
' property name. GetObjectData writes every field under its own key and turns the scale-mode and
' both line-style enumerations into integers. The protected constructor reads them back in
' version-gated blocks, so fields added later keep their declared defaults when older data is
' loaded.
Option Strict On
Option Explicit On

Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization
Imports System.ComponentModel

''' <summary>
''' Settings for the vertical axis: scaling, labels, major and minor grid lines and a highlight
''' band. The object saves itself with version number 3, and version 1 and 2 streams still load.
''' </summary>
<Serializable(), Category("OPC Systems"), Description("Y Axis")> _
Public Class ClassYAxis
    Implements System.Runtime.Serialization.ISerializable

    ''' <summary>
    ''' Event keys and serialization keys are separate sets: RangeHigh raises "YAxisRangeHigh" but
    ''' is stored as "YAxisHighRange", so listeners must match the event strings and the two
    ''' serialization methods must match each other.
    ''' </summary>
    Event PropertyChanged(ByVal propertyName As String)

    ' Serialized Fields

#Region "Private Data Fields"

    ''' <summary>
    ''' The field initializers give a new instance its starting values, and a deserialized instance
    ''' keeps them for any field its stream version does not cover: ScaleRangeRound before version 2
    ''' and StackedChartMarginPct before version 3.
    ''' </summary>
    Private m_ScaleMode As YAxisScaleModeTypes = YAxisScaleModeTypes.PercentOfPenRanges
    Private m_ScaleRangeRound As Boolean = False
    Private m_StackedChartMarginPct As Double = 5.0
    Private m_RangeLabelPenNumber As Integer = 0
    Private m_HighRange As Double = 100
    Private m_LowRange As Double = 0
    Private m_Visible As Boolean = True
    ''' <summary>
    ''' Each instance creates its own Font object; the setter stores whatever reference it is given.
    ''' </summary>
    Private m_LabelFont As New Font(FontFamily.GenericSansSerif, 10, FontStyle.Regular)
    Private m_LabelTextColor As Color = Color.Black
    Private m_LabelSubTicks As Integer = 1
    Private m_LabelMajorTicks As Integer = 5
    Private m_GridMajorStyle As LineStyleTypes = LineStyleTypes.Solid
    Private m_GridMajorStyleFactor As Integer = 1
    Private m_GridMajorColor As Color = Color.Gray
    Private m_GridMajorWidth As Integer = 1
    Private m_GridMajorVisible As Boolean = True
    ''' <summary>
    ''' The minor grid defaults to dotted lines with a spacing factor of 2, while the major grid
    ''' uses solid lines with factor 1.
    ''' </summary>
    Private m_GridMinorStyle As LineStyleTypes = LineStyleTypes.Dot
    Private m_GridMinorStyleFactor As Integer = 2
    Private m_GridMinorColor As Color = Color.Gray
    Private m_GridMinorWidth As Integer = 1
    Private m_GridMinorVisible As Boolean = True
    Private m_BandVisible As Boolean = False
    ''' <summary>
    ''' The band limits and the high/low ranges are independent values; no setter enforces that the
    ''' high one exceeds the low one.
    ''' </summary>
    Private m_BandHighLimit As Double = 60
    Private m_BandLowLimit As Double = 40
    Private m_BandColor As Color = Color.SkyBlue
    ''' <summary>
    ''' Numeric format string that ToString uses for the range values; with "0.00", 100 is shown as
    ''' 100.00, with the decimal separator following the current culture.
    ''' </summary>
    Private m_ValueFormat As String = "0.00"

#End Region

#Region "Properites"

    <Category("OPC Systems"), Description("Use Pen Ranges for Y Axis Scaling and set Y Axis as Percent of Scale, or Use Chart Defined Range")> _
    Public Property ScaleMode() As YAxisScaleModeTypes
        Get
            Return m_ScaleMode
        End Get
        Set(ByVal value As YAxisScaleModeTypes)
            ' The mode is announced as "YAxisScaleMode", the same string used as its serialization
            ' key.
            m_ScaleMode = value
            RaiseEvent PropertyChanged("YAxisScaleMode")
        End Set
    End Property

    <Category("OPC Systems"), Description("When the ScaleMode is set to a StackedChart type this is the spacing between charts in percent of overall chart.")> _
    Public Property StackedChartMarginPct() As Double
        Get
            Return m_StackedChartMarginPct
        End Get
        Set(ByVal value As Double)
            ' The percentage is stored unchecked, so negative or over-100 values pass through as
            ' given.
            m_StackedChartMarginPct = value
            RaiseEvent PropertyChanged("StackedChartMarginPct")
        End Set
    End Property

    <Category("OPC Systems"), Description("Automatically round Y Axis scaling in AutoScale mode to closest number.")> _
    Public Property ScaleRangeRound() As Boolean
        Get
            Return m_ScaleRangeRound
        End Get
        Set(ByVal value As Boolean)
            m_ScaleRangeRound = value
            RaiseEvent PropertyChanged("ScaleRangeRound")
        End Set
    End Property

    <Category("OPC Systems"), Description("Pen Number to Use for Y Axis Range Labels")> _
    Public Property RangeLabelPenNumber() As Integer
        Get
            Return m_RangeLabelPenNumber
        End Get
        Set(ByVal value As Integer)
            ' Negative pen numbers are clamped to 0, so -3 stores 0; there is no upper bound.
            If value < 0 Then value = 0
            m_RangeLabelPenNumber = value
            RaiseEvent PropertyChanged("YAxisRangeLabelPenNumber")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Y Axis High Range")> _
    Public Property RangeHigh() As Double
        Get
            Return m_HighRange
        End Get
        Set(ByVal value As Double)
            m_HighRange = value
            RaiseEvent PropertyChanged("YAxisRangeHigh")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Y Axis Low Range")> _
    Public Property RangeLow() As Double
        Get
            Return m_LowRange
        End Get
        Set(ByVal value As Double)
            m_LowRange = value
            RaiseEvent PropertyChanged("YAxisRangeLow")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Y Axis Visible")> _
    Public Property Visible() As Boolean
        Get
            Return m_Visible
        End Get
        Set(ByVal value As Boolean)
            m_Visible = value
            RaiseEvent PropertyChanged("YAxisVisible")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Y Axis Label Font")> _
    Public Property LabelFont() As Font
        Get
            Return m_LabelFont
        End Get
        Set(ByVal value As Font)
            m_LabelFont = value
            RaiseEvent PropertyChanged("YAxisLabelFont")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Y Axis Text Color")> _
    Public Property LabelTextColor() As Color
        Get
            Return m_LabelTextColor
        End Get
        Set(ByVal value As Color)
            m_LabelTextColor = value
            RaiseEvent PropertyChanged("YAxisLabelTextColor")
        End Set
    End Property

    <Category("OPC Systems"), Description("Y Axis Label Minor Sub Tick Count")> _
    Public Property LabelSubTicks() As Integer
        Get
            Return m_LabelSubTicks
        End Get
        Set(ByVal value As Integer)
            m_LabelSubTicks = value
            ' The event key refers to a minor tick count although the property is LabelSubTicks,
            ' and LabelMajorTicks below raises "YAxisMajorTickCount"; listeners must match these
            ' keys.
            RaiseEvent PropertyChanged("YAxisMinorTickCount")
        End Set
    End Property

    <Category("OPC Systems"), Description("Y Axis Label Major Tick Count")> _
    Public Property LabelMajorTicks() As Integer
        Get
            Return m_LabelMajorTicks
        End Get
        Set(ByVal value As Integer)
            m_LabelMajorTicks = value
            RaiseEvent PropertyChanged("YAxisMajorTickCount")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Y Axis Major Grid Line Style")> _
    Public Property GridMajorStyle() As LineStyleTypes
        Get
            Return m_GridMajorStyle
        End Get
        Set(ByVal value As LineStyleTypes)
            m_GridMajorStyle = value
            RaiseEvent PropertyChanged("YAxisGridMajorStyle")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Y Axis Major Grid Line Style Spacing")> _
    Public Property GridMajorStyleFactor() As Integer
        Get
            Return m_GridMajorStyleFactor
        End Get
        Set(ByVal value As Integer)
            ' A factor below 1 becomes 1, so 0 or -2 store 1.
            If value < 1 Then value = 1
            m_GridMajorStyleFactor = value
            RaiseEvent PropertyChanged("YAxisGridMajorStyleFactor")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Y Axis Major Grid Line Color")> _
    Public Property GridMajorColor() As Color
        Get
            Return m_GridMajorColor
        End Get
        Set(ByVal value As Color)
            m_GridMajorColor = value
            RaiseEvent PropertyChanged("YAxisGridMajorColor")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Y Axis Major Grid Line Width")> _
    Public Property GridMajorWidth() As Integer
        Get
            Return m_GridMajorWidth
        End Get
        Set(ByVal value As Integer)
            ' Widths clamp only at the low end: -1 stores 0, while any positive width is kept.
            If value < 0 Then value = 0
            m_GridMajorWidth = value
            RaiseEvent PropertyChanged("YAxisGridMajorWidth")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Y Axis Major Grid Line Visible")> _
    Public Property GridMajorVisible() As Boolean
        Get
            Return m_GridMajorVisible
        End Get
        Set(ByVal value As Boolean)
            m_GridMajorVisible = value
            RaiseEvent PropertyChanged("YAxisGridMajorVisible")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Y Axis Minor Grid Line Style")> _
    Public Property GridMinorStyle() As LineStyleTypes
        Get
            Return m_GridMinorStyle
        End Get
        Set(ByVal value As LineStyleTypes)
            m_GridMinorStyle = value
            RaiseEvent PropertyChanged("YAxisGridMinorStyle")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Y Axis Minor Grid Line Style Spacing")> _
    Public Property GridMinorStyleFactor() As Integer
        Get
            Return m_GridMinorStyleFactor
        End Get
        Set(ByVal value As Integer)
            ' Unlike GridMajorStyleFactor, this setter stores the value without a lower bound.
            m_GridMinorStyleFactor = value
            RaiseEvent PropertyChanged("YAxisGridMinorStyleFactor")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Y Axis Minor Grid Line Color")> _
    Public Property GridMinorColor() As Color
        Get
            Return m_GridMinorColor
        End Get
        Set(ByVal value As Color)
            m_GridMinorColor = value
            RaiseEvent PropertyChanged("YAxisGridMinorColor")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Y Axis Minor Grid Line Width")> _
    Public Property GridMinorWidth() As Integer
        Get
            Return m_GridMinorWidth
        End Get
        Set(ByVal value As Integer)
            ' This uses the same low-end clamp as the major width, so negative widths become 0.
            If value < 0 Then value = 0
            m_GridMinorWidth = value
            RaiseEvent PropertyChanged("YAxisGridMinorWidth")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Y Axis Minor Grid Line Visible")> _
    Public Property GridMinorVisible() As Boolean
        Get
            Return m_GridMinorVisible
        End Get
        Set(ByVal value As Boolean)
            m_GridMinorVisible = value
            RaiseEvent PropertyChanged("YAxisGridMinorVisible")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Y Axis Band Visible")> _
    Public Property BandVisible() As Boolean
        Get
            Return m_BandVisible
        End Get
        Set(ByVal value As Boolean)
            m_BandVisible = value
            RaiseEvent PropertyChanged("YAxisBandVisible")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Y Axis Band High Limit Value")> _
    Public Property BandHighLimit() As Double
        Get
            Return m_BandHighLimit
        End Get
        Set(ByVal value As Double)
            m_BandHighLimit = value
            RaiseEvent PropertyChanged("YAxisBandHighLimit")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Y Axis Band Low Limit Value")> _
    Public Property BandLowLimit() As Double
        Get
            Return m_BandLowLimit
        End Get
        Set(ByVal value As Double)
            m_BandLowLimit = value
            RaiseEvent PropertyChanged("YAxisBandLowLimit")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Y Axis Band Color")> _
    Public Property BandColor() As Color
        Get
            Return m_BandColor
        End Get
        Set(ByVal value As Color)
            m_BandColor = value
            RaiseEvent PropertyChanged("YAxisBandColor")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Y Axis Value Format")> _
    Public Property ValueFormat() As String
        Get
            Return m_ValueFormat
        End Get
        Set(ByVal value As String)
            m_ValueFormat = value
            RaiseEvent PropertyChanged("YAxisValueFormat")
        End Set
    End Property


#End Region

#Region "Methods"

    Public Overrides Function ToString() As String
        ' With the defaults this gives "PercentOfPenRanges 100.00, 0.00 " followed by the font's
        ' own text; the enum prints its member name, and both ranges use ValueFormat.
        Return m_ScaleMode.ToString & " " & m_HighRange.ToString(m_ValueFormat) & ", " & m_LowRange.ToString(m_ValueFormat) & " " & m_LabelFont.ToString
    End Function

#End Region

#Region "Implements ISerialzable"

    Sub New()
    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Dim IntValue As Integer
        ' The version is read before any other key; a stream without this key makes GetInt32 throw
        ' a SerializationException.
        Dim versionNum As Integer = info.GetInt32("YAxisVersionNumber")

        If versionNum >= 1 Then
            'version 1 or higher
            IntValue = info.GetInt32("YAxisScaleMode")
            ' Enumerations are stored as Int32 and cast back; CType accepts any integer, so a
            ' number outside the enum's members still loads without error.
            m_ScaleMode = CType(IntValue, YAxisScaleModeTypes)
            ' These values go straight to the fields, so the setter clamps on widths, the major
            ' style factor and the pen number are not applied to loaded data, and no
            ' PropertyChanged is raised while loading.
            m_RangeLabelPenNumber = info.GetInt32("YAxisRangeLabelPenNumber")
            m_HighRange = info.GetDouble("YAxisHighRange")
            m_LowRange = info.GetDouble("YAxisLowRange")
            m_Visible = info.GetBoolean("YAxisVisible")
            ' GetValue with the Font type rebuilds the font from the stream and replaces the one
            ' created by the field initializer.
            m_LabelFont = CType(info.GetValue("YAxisLabelFont", GetType(Font)), Font)
            m_LabelTextColor = CType(info.GetValue("YAxisLabelTextColor", GetType(Color)), Color)
            m_LabelSubTicks = info.GetInt32("YAxisLabelSubTicks")
            m_LabelMajorTicks = info.GetInt32("YAxisLabelMajorTicks")
            IntValue = info.GetInt32("YAxisGridMajorStyle")
            m_GridMajorStyle = CType(IntValue, LineStyleTypes)
            m_GridMajorStyleFactor = info.GetInt32("YAxisGridMajorStyleFactor")
            ' Colors come back through GetValue cast to Color, each under the key written by
            ' GetObjectData.
            m_GridMajorColor = CType(info.GetValue("YAxisGridMajorColor", GetType(Color)), Color)
            m_GridMajorWidth = info.GetInt32("YAxisGridMajorWidth")
            m_GridMajorVisible = info.GetBoolean("YAxisGridMajorVisible")
            IntValue = info.GetInt32("YAxisGridMinorStyle")
            m_GridMinorStyle = CType(IntValue, LineStyleTypes)
            m_GridMinorStyleFactor = info.GetInt32("YAxisGridMinorStyleFactor")
            m_GridMinorColor = CType(info.GetValue("YAxisGridMinorColor", GetType(Color)), Color)
            m_GridMinorWidth = info.GetInt32("YAxisGridMinorWidth")
            m_GridMinorVisible = info.GetBoolean("YAxisGridMinorVisible")
            m_BandVisible = info.GetBoolean("YAxisBandVisible")
            ' The band limits and color are read as a group, so all four band keys must be present
            ' in any stream of version 1 or higher.
            m_BandHighLimit = info.GetDouble("YAxisBandHighLimit")
            m_BandLowLimit = info.GetDouble("YAxisBandLowLimit")
            m_BandColor = CType(info.GetValue("YAxisBandColor", GetType(Color)), Color)
            m_ValueFormat = info.GetString("YAxisValueFormat")
        End If
        ' Version 2 added the rounding flag; a version 1 stream lacks this key, so reading it
        ' without this check would throw.
        If versionNum >= 2 Then
            m_ScaleRangeRound = info.GetBoolean("ScaleRangeRound")
        End If
        ' The stacked chart margin exists only in version 3 streams; older data keeps the default.
        If versionNum >= 3 Then
            m_StackedChartMarginPct = info.GetDouble("YAxisStackedChartMarginPct")
        End If
    End Sub

    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

        ' This variable is reused for each enum-to-integer conversion before AddValue, matching
        ' the GetInt32 calls in the constructor.
        Dim IntValue As Integer

        'set version number
        Dim versionNum As Integer = 3

        ' Every key for versions 1 through 3 is written on each save, so this number must rise
        ' whenever a key is added and the constructor gains a new gate for it.
        info.AddValue("YAxisVersionNumber", versionNum)
        'version 1 or higher
        IntValue = CType(m_ScaleMode, Integer)
        ' Enums are written as Int32 so that the constructor's GetInt32 calls find an integer
        ' under the same key.
        info.AddValue("YAxisScaleMode", IntValue)
        info.AddValue("YAxisRangeLabelPenNumber", m_RangeLabelPenNumber)
        info.AddValue("YAxisHighRange", m_HighRange)
        info.AddValue("YAxisLowRange", m_LowRange)
        info.AddValue("YAxisVisible", m_Visible)
        ' The Font and Color values are added as objects and come back through GetValue with their
        ' types in the constructor.
        info.AddValue("YAxisLabelFont", m_LabelFont)
        info.AddValue("YAxisLabelTextColor", m_LabelTextColor)
        info.AddValue("YAxisLabelSubTicks", m_LabelSubTicks)
        info.AddValue("YAxisLabelMajorTicks", m_LabelMajorTicks)
        IntValue = CType(m_GridMajorStyle, Integer)
        info.AddValue("YAxisGridMajorStyle", IntValue)
        info.AddValue("YAxisGridMajorStyleFactor", m_GridMajorStyleFactor)
        info.AddValue("YAxisGridMajorColor", m_GridMajorColor)
        info.AddValue("YAxisGridMajorWidth", m_GridMajorWidth)
        info.AddValue("YAxisGridMajorVisible", m_GridMajorVisible)
        IntValue = CType(m_GridMinorStyle, Integer)
        info.AddValue("YAxisGridMinorStyle", IntValue)
        info.AddValue("YAxisGridMinorStyleFactor", m_GridMinorStyleFactor)
        info.AddValue("YAxisGridMinorColor", m_GridMinorColor)
        info.AddValue("YAxisGridMinorWidth", m_GridMinorWidth)
        info.AddValue("YAxisGridMinorVisible", m_GridMinorVisible)
        info.AddValue("YAxisBandVisible", m_BandVisible)
        info.AddValue("YAxisBandHighLimit", m_BandHighLimit)
        info.AddValue("YAxisBandLowLimit", m_BandLowLimit)
        info.AddValue("YAxisBandColor", m_BandColor)
        info.AddValue("YAxisValueFormat", m_ValueFormat)

        ' These two keys belong to versions 2 and 3; ScaleRangeRound is the only key without the
        ' YAxis prefix, and the constructor reads it under that exact name.
        info.AddValue("ScaleRangeRound", m_ScaleRangeRound)
        info.AddValue("YAxisStackedChartMarginPct", m_StackedChartMarginPct)

    End Sub


#End Region

End Class
