' Holds how a chart draws stretches where data is missing: an appearance type, a value mode that
' defaults to Skip, and a line color, dash style, spacing, width and fill color for the different
' appearance. Each setter stores its field and then raises PropertyChanged with a name prefixed
' "MissingDataAppearance", the same string used as that field's serialization key, rather than the
' bare property name. GetObjectData writes a version number and then every field, and the
' protected constructor reads them back when the version is at least 1. ToString names the type
' and adds the value mode only for DifferentAppearance.
Option Explicit On 
Option Strict On

Imports System
Imports System.ComponentModel
Imports System.Runtime.Serialization

<SerializableAttribute(), Category("OPC Systems"), Description("Missing Data Appearance")> _
Public Class ClassMissingDataAppearance
    Implements ISerializable

    ''' <summary>
    ''' Listeners comparing names must use the prefixed strings: setting LineWidth raises
    ''' "MissingDataAppearanceLineWidth", and setting Type raises "MissingDataAppearanceType".
    ''' </summary>
    Public Event PropertyChanged(ByVal propertyName As String)

    Private m_LineColor As System.Drawing.Color = Color.Red
    <Description("Line Color for Missing Data Different Appearance"), Category("OPC Systems")> _
    Public Property LineColor() As System.Drawing.Color
        Get
            Return Me.m_LineColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.m_LineColor = Value
            RaiseEvent PropertyChanged("MissingDataAppearanceLineColor")
        End Set
    End Property

    Private m_LineStyle As LineStyleTypes = LineStyleTypes.Dash
    <Description("Line Style for Missing Data Different Appearance"), Category("OPC Systems")> _
    Public Property LineStyle() As LineStyleTypes
        Get
            Return Me.m_LineStyle
        End Get
        Set(ByVal Value As LineStyleTypes)
            Me.m_LineStyle = Value
            RaiseEvent PropertyChanged("MissingDataAppearanceLineStyle")
        End Set
    End Property

    ''' <summary>
    ''' Defaults to a spacing of 3 for the dashed default style; this setter stores any integer as
    ''' given, including 0 or negative values.
    ''' </summary>
    Private m_LineStyleFactor As Integer = 3
    <Category("OPC Systems"), Description("Line Style Spacing for Missing Data Different Appearance")> _
    Public Property LineStyleFactor() As Integer
        Get
            Return Me.m_LineStyleFactor
        End Get
        Set(ByVal Value As Integer)
            Me.m_LineStyleFactor = Value
            RaiseEvent PropertyChanged("MissingDataAppearanceLineStyleFactor")
        End Set
    End Property

    Private m_LineWidth As Integer = 1
    <Description("Line Width for Missing Data Different Appearance"), Category("OPC Systems")> _
    Public Property LineWidth() As Integer
        Get
            Return Me.m_LineWidth
        End Get
        Set(ByVal Value As Integer)
            Me.m_LineWidth = Value
            RaiseEvent PropertyChanged("MissingDataAppearanceLineWidth")
        End Set
    End Property

    Private m_FillColor As System.Drawing.Color = Color.LightGray
    <Category("OPC Systems"), Description("Fill Color for Missing Data Different Appearance")> _
    Public Property FillColor() As System.Drawing.Color
        Get
            Return Me.m_FillColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.m_FillColor = Value
            RaiseEvent PropertyChanged("MissingDataAppearanceFillColor")
        End Set
    End Property

    ''' <summary>
    ''' Has no initializer, so a new instance starts at the enum's zero value, and ToString reports
    ''' that member's name.
    ''' </summary>
    Private m_Type As MissingDataAppearanceTypes
    <Category("OPC Systems"), Description("Data Appearance for Missing Data")> _
    Public Property Type() As MissingDataAppearanceTypes
        Get
            Return Me.m_Type
        End Get
        Set(ByVal Value As MissingDataAppearanceTypes)
            Me.m_Type = Value
            RaiseEvent PropertyChanged("MissingDataAppearanceType")
        End Set
    End Property

    Private m_Values As MissingDataValueTypes = MissingDataValueTypes.Skip
    <Description("Value Display for Missing Data"), Category("OPC Systems")> _
    Public Property Values() As MissingDataValueTypes
        Get
            Return Me.m_Values
        End Get
        Set(ByVal Value As MissingDataValueTypes)
            Me.m_Values = Value
            RaiseEvent PropertyChanged("MissingDataAppearanceValues")
        End Set
    End Property

    ''' <summary>
    ''' Enum ToString gives member names, so DifferentAppearance with Values left at Skip yields
    ''' "DifferentAppearance Skip", while any other type yields its name alone.
    ''' </summary>
    Public Overrides Function ToString() As String
        If Me.m_Type = MissingDataAppearanceTypes.DifferentAppearance Then
            Return Me.m_Type.ToString + " " + Me.m_Values.ToString
        End If
        Return Me.m_Type.ToString
    End Function

    Public Sub New()
    End Sub

    'Deserialization constructor.
    Protected Sub New(ByVal info As SerializationInfo, _
                ByVal context As StreamingContext)
        Dim IntValue As Integer
        ' Read first and throws when absent; below version 1 every field keeps its declared
        ' default. Fields are set directly, so loading raises no PropertyChanged.
        Dim MissingDataAppearanceVersionNumber As Integer = info.GetInt32("MissingDataAppearanceVersionNumber")

        If MissingDataAppearanceVersionNumber >= 1 Then
            Me.m_LineColor = DirectCast(info.GetValue("MissingDataAppearanceLineColor", GetType(System.Drawing.Color)), System.Drawing.Color)
            IntValue = info.GetInt32("MissingDataAppearanceLineStyle")
            Me.m_LineStyle = CType(IntValue, LineStyleTypes)
            Me.m_LineStyleFactor = info.GetInt32("MissingDataAppearanceLineStyleFactor")
            Me.m_LineWidth = info.GetInt32("MissingDataAppearanceLineWidth")
            Me.m_FillColor = DirectCast(info.GetValue("MissingDataAppearanceFillColor", GetType(System.Drawing.Color)), System.Drawing.Color)
            ' Type and Values come back as Int32 and are cast with CType, which accepts numbers
            ' that match no defined member.
            IntValue = info.GetInt32("MissingDataAppearanceType")
            Me.m_Type = CType(IntValue, MissingDataAppearanceTypes)
            IntValue = info.GetInt32("MissingDataAppearanceValues")
            Me.m_Values = CType(IntValue, MissingDataValueTypes)
        End If
    End Sub

    ''' <summary>
    ''' Keys match those read by the constructor. SerializationInfo finds values by name, so the
    ''' order of AddValue calls is free, but each key string must stay identical on both sides.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        Dim MissingDataAppearanceVersionNumber As Integer = 1
        Dim IntValue As Integer

        info.AddValue("MissingDataAppearanceVersionNumber", MissingDataAppearanceVersionNumber)
        info.AddValue("MissingDataAppearanceLineColor", Me.m_LineColor)
        IntValue = CType(Me.m_LineStyle, Integer)
        info.AddValue("MissingDataAppearanceLineStyle", IntValue)
        info.AddValue("MissingDataAppearanceLineStyleFactor", Me.m_LineStyleFactor)
        info.AddValue("MissingDataAppearanceLineWidth", Me.m_LineWidth)
        info.AddValue("MissingDataAppearanceFillColor", Me.m_FillColor)
        ' Enums are written as Integer so the constructor's GetInt32 reads them back without a
        ' type mismatch.
        IntValue = CType(Me.m_Type, Integer)
        info.AddValue("MissingDataAppearanceType", IntValue)
        IntValue = CType(Me.m_Values, Integer)
        info.AddValue("MissingDataAppearanceValues", IntValue)
    End Sub
End Class
