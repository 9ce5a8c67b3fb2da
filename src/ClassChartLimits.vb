' Holds the display settings for two horizontal limit markers on a chart, one high and one low,
' each with a visibility flag, a value, a line-or-plane type, fill and line colors, a dash style,
' dash spacing and a width. Every setter stores its field first and then raises PropertyChanged
' with the property's own name, so a listener that reads the property back sees the new value. The
' class persists itself through ISerializable: GetObjectData writes a version number followed by
' every field under fixed keys, and the protected constructor reads the same keys back when that
' number is at least 1. ToString gives a short text summary of which limits are shown and at what
' values.
Option Explicit On 
Option Strict On

Imports System
Imports System.ComponentModel
Imports System.Runtime.Serialization

<SerializableAttribute(), Category("OPC Systems"), Description("Chart Limits")> _
Public Class ClassChartLimits
    Implements ISerializable

    ''' <summary>
    ''' Carries the name of the property just set, raised after the field changes and even when the
    ''' new value equals the old one; it is this class's own event, so listeners subscribe to it
    ''' directly rather than through INotifyPropertyChanged.
    ''' </summary>
    Public Event PropertyChanged(ByVal propertyName As String)

#Region " High Limit Properties "
    ''' <summary>
    ''' Both limits start hidden, so a new instance draws nothing until a visibility flag is set,
    ''' and ToString reports "Not Visible" while both flags stay false.
    ''' </summary>
    Private m_HighLimitVisible As Boolean = False
    <Description("Display High Limit Line in Chart"), Category("OPC Systems")> _
    Public Property HighLimitVisible() As Boolean
        Get
            Return Me.m_HighLimitVisible
        End Get
        Set(ByVal Value As Boolean)
            Me.m_HighLimitVisible = Value
            RaiseEvent PropertyChanged("HighLimitVisible")
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 80, above the low limit's default of 20; nothing here keeps the high value above
    ''' the low value, so the two can be set in either order without either setter rejecting the
    ''' other.
    ''' </summary>
    Private m_HighLimitValue As Double = 80.0#
    <Category("OPC Systems"), Description("High Limit Line Value")> _
    Public Property HighLimitValue() As Double
        Get
            Return Me.m_HighLimitValue
        End Get
        Set(ByVal Value As Double)
            Me.m_HighLimitValue = Value
            RaiseEvent PropertyChanged("HighLimitValue")
        End Set
    End Property

    ''' <summary>
    ''' Chooses between a line and a plane through LinePlaneTypes; per its description,
    ''' HighLimitFillColor colors the plane, so it only shows when this type selects a plane.
    ''' </summary>
    Private m_HighLimitType As LinePlaneTypes = LinePlaneTypes.Line
    <Description("High Limit Line Type Line or Plane"), Category("OPC Systems")> _
    Public Property HighLimitType() As LinePlaneTypes
        Get
            Return Me.m_HighLimitType
        End Get
        Set(ByVal Value As LinePlaneTypes)
            Me.m_HighLimitType = Value
            RaiseEvent PropertyChanged("HighLimitType")
        End Set
    End Property

    Private m_HighLimitFillColor As System.Drawing.Color = Color.Yellow
    <Category("OPC Systems"), Description("High Limit Fill Color of Plane")> _
    Public Property HighLimitFillColor() As System.Drawing.Color
        Get
            Return Me.m_HighLimitFillColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.m_HighLimitFillColor = Value
            RaiseEvent PropertyChanged("HighLimitFillColor")
        End Set
    End Property

    Private m_HighLimitLineColor As System.Drawing.Color = Color.Red
    <Category("OPC Systems"), Description("High Limit Line Color")> _
    Public Property HighLimitLineColor() As System.Drawing.Color
        Get
            Return Me.m_HighLimitLineColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.m_HighLimitLineColor = Value
            RaiseEvent PropertyChanged("HighLimitLineColor")
        End Set
    End Property

    Private m_HighLimitLineStyle As LineStyleTypes = LineStyleTypes.Solid
    <Description("High Limit Line Style"), Category("OPC Systems")> _
    Public Property HighLimitLineStyle() As LineStyleTypes
        Get
            Return Me.m_HighLimitLineStyle
        End Get
        Set(ByVal Value As LineStyleTypes)
            Me.m_HighLimitLineStyle = Value
            RaiseEvent PropertyChanged("HighLimitLineStyle")
        End Set
    End Property

    Private m_HighLimitLineStyleFactor As Integer = 1
    <Description("High Limit Line Style Spacing"), Category("OPC Systems")> _
    Public Property HighLimitLineStyleFactor() As Integer
        Get
            Return Me.m_HighLimitLineStyleFactor
        End Get
        Set(ByVal Value As Integer)
            ' Spacing has a floor of 1: a request of 0 or -5 stores 1, and the event still fires
            ' with the clamped value in place.
            If Value < 1 Then
                Value = 1
            End If
            Me.m_HighLimitLineStyleFactor = Value
            RaiseEvent PropertyChanged("HighLimitLineStyleFactor")
        End Set
    End Property

    Private m_HighLimitLineWidth As Integer = 1
    <Description("High Limit Line Width"), Category("OPC Systems")> _
    Public Property HighLimitLineWidth() As Integer
        Get
            Return Me.m_HighLimitLineWidth
        End Get
        Set(ByVal Value As Integer)
            ' Width has a floor of 0 rather than 1, so -3 stores 0 while 0 itself is kept as
            ' given.
            If Value < 0 Then
                Value = 0
            End If
            Me.m_HighLimitLineWidth = Value
            RaiseEvent PropertyChanged("HighLimitLineWidth")
        End Set
    End Property

#End Region


#Region " Low Limit Properties "
    Private m_LowLimitVisible As Boolean = False
    <Description("Display Low Limit Line in Chart"), Category("OPC Systems")> _
    Public Property LowLimitVisible() As Boolean
        Get
            Return Me.m_LowLimitVisible
        End Get
        Set(ByVal Value As Boolean)
            Me.m_LowLimitVisible = Value
            RaiseEvent PropertyChanged("LowLimitVisible")
        End Set
    End Property

    Private m_LowLimitValue As Double = 20.0#
    <Category("OPC Systems"), Description("Low Limit Line Value")> _
    Public Property LowLimitValue() As Double
        Get
            Return Me.m_LowLimitValue
        End Get
        Set(ByVal Value As Double)
            Me.m_LowLimitValue = Value
            RaiseEvent PropertyChanged("LowLimitValue")
        End Set
    End Property

    Private m_LowLimitType As LinePlaneTypes = LinePlaneTypes.Line
    <Category("OPC Systems"), Description("Low Limit Line Type Line or Plane")> _
    Public Property LowLimitType() As LinePlaneTypes
        Get
            Return Me.m_LowLimitType
        End Get
        Set(ByVal Value As LinePlaneTypes)
            Me.m_LowLimitType = Value
            RaiseEvent PropertyChanged("LowLimitType")
        End Set
    End Property

    Private m_LowLimitFillColor As System.Drawing.Color = Color.Yellow
    <Description("Low Limit Fill Color of Plane"), Category("OPC Systems")> _
    Public Property LowLimitFillColor() As System.Drawing.Color
        Get
            Return Me.m_LowLimitFillColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.m_LowLimitFillColor = Value
            RaiseEvent PropertyChanged("LowLimitFillColor")
        End Set
    End Property

    Private m_LowLimitLineColor As System.Drawing.Color = Color.Red
    <Category("OPC Systems"), Description("Low Limit Line Color")> _
    Public Property LowLimitLineColor() As System.Drawing.Color
        Get
            Return Me.m_LowLimitLineColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.m_LowLimitLineColor = Value
            RaiseEvent PropertyChanged("LowLimitLineColor")
        End Set
    End Property

    Private m_LowLimitLineStyle As LineStyleTypes = LineStyleTypes.Solid
    <Description("Low Limit Line Style"), Category("OPC Systems")> _
    Public Property LowLimitLineStyle() As LineStyleTypes
        Get
            Return Me.m_LowLimitLineStyle
        End Get
        Set(ByVal Value As LineStyleTypes)
            Me.m_LowLimitLineStyle = Value
            RaiseEvent PropertyChanged("LowLimitLineStyle")
        End Set
    End Property

    Private m_LowLimitLineStyleFactor As Integer = 1
    <Description("Low Limit Line Style Spacing"), Category("OPC Systems")> _
    Public Property LowLimitLineStyleFactor() As Integer
        Get
            Return Me.m_LowLimitLineStyleFactor
        End Get
        Set(ByVal Value As Integer)
            If Value < 1 Then
                Value = 1
            End If
            Me.m_LowLimitLineStyleFactor = Value
            RaiseEvent PropertyChanged("LowLimitLineStyleFactor")
        End Set
    End Property

    Private m_LowLimitLineWidth As Integer = 1
    <Category("OPC Systems"), Description("Low Limit Line Width")> _
    Public Property LowLimitLineWidth() As Integer
        Get
            Return Me.m_LowLimitLineWidth
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then
                Value = 0
            End If
            Me.m_LowLimitLineWidth = Value
            RaiseEvent PropertyChanged("LowLimitLineWidth")
        End Set
    End Property
#End Region

    Public Overrides Function ToString() As String
        ' With both flags false the summary is fixed text; otherwise it is built only from the
        ' visible limits.
        If Not (Me.m_HighLimitVisible) And Not (Me.m_LowLimitVisible) Then
            Return "Not Visible"
        End If

        Dim S As String = ""
        If (Me.m_HighLimitVisible) Then
            S = "High Limit: " + Me.m_HighLimitValue.ToString
        End If
        If (Me.m_LowLimitVisible) Then
            ' The space separator is added only when both parts appear: high 80 and low 20 both
            ' visible give "High Limit: 80 Low Limit: 20", while only low visible gives "Low
            ' Limit: 20". Double.ToString formats with the current culture, so 80.5 may show a
            ' comma.
            If (Me.m_HighLimitVisible) Then
                S &= " "
            End If
            S &= "Low Limit: " + Me.m_LowLimitValue.ToString
        End If
        Return S
    End Function

    ''' <summary>
    ''' Leaves every field at its declared default: both limits hidden, values 80 and 20, solid
    ''' lines of width 1.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Called by the serialization formatter, not by user code. Fields are assigned directly, so no
    ''' PropertyChanged is raised during loading and the setters' clamping is not applied; stored
    ''' numbers come back exactly as written. Field initializers run before this body, so with a
    ''' version below 1 every field keeps its default.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, _
                ByVal context As StreamingContext)
        Dim IntValue As Integer
        ' GetInt32 throws a SerializationException when the key is absent, so data written without
        ' a version number cannot be loaded.
        Dim LimitsVersionNumber As Integer = info.GetInt32("LimitsVersionNumber")

        If LimitsVersionNumber >= 1 Then
            Me.m_HighLimitVisible = info.GetBoolean("HighLimitVisible")
            Me.m_HighLimitValue = info.GetDouble("HighLimitValue")
            ' Enums travel as Int32 and are cast back with CType, which does not check that the
            ' number is a defined member; renumbering LinePlaneTypes or LineStyleTypes changes how
            ' existing data reads, while renaming members does not.
            IntValue = info.GetInt32("HighLimitType")
            Me.m_HighLimitType = CType(IntValue, LinePlaneTypes)
            ' Colors are stored as objects, so they come back through GetValue with the Color type
            ' and a DirectCast to the structure.
            Me.m_HighLimitFillColor = DirectCast(info.GetValue("HighLimitFillColor", GetType(System.Drawing.Color)), System.Drawing.Color)
            Me.m_HighLimitLineColor = DirectCast(info.GetValue("HighLimitLineColor", GetType(System.Drawing.Color)), System.Drawing.Color)
            IntValue = info.GetInt32("HighLimitLineStyle")
            Me.m_HighLimitLineStyle = CType(IntValue, LineStyleTypes)
            Me.m_HighLimitLineStyleFactor = info.GetInt32("HighLimitLineStyleFactor")
            Me.m_HighLimitLineWidth = info.GetInt32("HighLimitLineWidth")

            ' Low-limit keys mirror the high-limit ones with the "Low" prefix, and every key must
            ' match the string used in GetObjectData exactly.
            Me.m_LowLimitVisible = info.GetBoolean("LowLimitVisible")
            Me.m_LowLimitValue = info.GetDouble("LowLimitValue")
            IntValue = info.GetInt32("LowLimitType")
            Me.m_LowLimitType = CType(IntValue, LinePlaneTypes)
            Me.m_LowLimitFillColor = DirectCast(info.GetValue("LowLimitFillColor", GetType(System.Drawing.Color)), System.Drawing.Color)
            Me.m_LowLimitLineColor = DirectCast(info.GetValue("LowLimitLineColor", GetType(System.Drawing.Color)), System.Drawing.Color)
            IntValue = info.GetInt32("LowLimitLineStyle")
            Me.m_LowLimitLineStyle = CType(IntValue, LineStyleTypes)
            Me.m_LowLimitLineStyleFactor = info.GetInt32("LowLimitLineStyleFactor")
            Me.m_LowLimitLineWidth = info.GetInt32("LowLimitLineWidth")
        End If
    End Sub

    ''' <summary>
    ''' Writes each field under the key the constructor reads. SerializationInfo looks values up by
    ''' name, so the order of AddValue calls does not matter, but a new field must be added here and
    ''' in the constructor; reading it only under a higher version number lets data written with
    ''' version 1 still load.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        Dim IntValue As Integer
        ' Version 1 is the only layout the constructor reads, and it accepts any number of at
        ' least 1.
        Dim LimitsVersionNumber As Integer = 1

        info.AddValue("LimitsVersionNumber", LimitsVersionNumber)
        info.AddValue("HighLimitVisible", Me.m_HighLimitVisible)
        info.AddValue("HighLimitValue", Me.m_HighLimitValue)
        ' The enum is converted to Integer before storing so the constructor's GetInt32 finds an
        ' Int32 under this key.
        IntValue = CType(Me.m_HighLimitType, Integer)
        info.AddValue("HighLimitType", IntValue)
        info.AddValue("HighLimitFillColor", Me.m_HighLimitFillColor)
        info.AddValue("HighLimitLineColor", Me.m_HighLimitLineColor)
        IntValue = CType(Me.m_HighLimitLineStyle, Integer)
        info.AddValue("HighLimitLineStyle", IntValue)
        info.AddValue("HighLimitLineStyleFactor", Me.m_HighLimitLineStyleFactor)
        info.AddValue("HighLimitLineWidth", Me.m_HighLimitLineWidth)

        info.AddValue("LowLimitVisible", Me.m_LowLimitVisible)
        info.AddValue("LowLimitValue", Me.m_LowLimitValue)
        IntValue = CType(Me.m_LowLimitType, Integer)
        info.AddValue("LowLimitType", IntValue)
        info.AddValue("LowLimitFillColor", Me.m_LowLimitFillColor)
        info.AddValue("LowLimitLineColor", Me.m_LowLimitLineColor)
        IntValue = CType(Me.m_LowLimitLineStyle, Integer)
        info.AddValue("LowLimitLineStyle", IntValue)
        info.AddValue("LowLimitLineStyleFactor", Me.m_LowLimitLineStyleFactor)
        info.AddValue("LowLimitLineWidth", Me.m_LowLimitLineWidth)
    End Sub
End Class
