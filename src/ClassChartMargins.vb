' Holds the four chart margins and a margin color, and keeps each margin within 0 to 100 through
' its property setter. Every setter call raises PropertyChanged with a key such as "MarginLeft"
' rather than the property name. The object serializes itself through ISerializable: GetObjectData
' writes a version number followed by the five values, and the protected constructor reads them
' back under the same keys. Any renamed key must therefore change in both places.
Option Strict On
Option Explicit On

Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization
Imports System.ComponentModel

<Serializable(), Category("OPC Systems"), Description("Chart Margins")> _
Public Class ClassChartMargins
    Implements System.Runtime.Serialization.ISerializable


    Event PropertyChanged(ByVal propertyName As String)

    ' Serialized Fields

#Region "Private Data Fields"

    ''' <summary>
    ''' These are the values a fresh instance starts with, and a deserialized one keeps them when
    ''' its version number is below 1; the bottom margin starts larger than the others.
    ''' </summary>
    Private m_Left As Integer = 10
    Private m_Right As Integer = 10
    Private m_Top As Integer = 10
    Private m_Bottom As Integer = 15
    Private m_Color As Color = Drawing.Color.White

#End Region

#Region "Properites"

    <Category("OPC Systems"), Description("Left Margin of Chart")> _
    Public Property Left() As Integer
        Get
            Return m_Left
        End Get
        Set(ByVal value As Integer)
            ' Out-of-range input is clamped rather than rejected, so setting 150 stores 100 and
            ' setting -5 stores 0; the event is raised even when the stored value does not change.
            If value < 0 Then value = 0
            If value > 100 Then value = 100
            m_Left = value
            RaiseEvent PropertyChanged("MarginLeft")
        End Set
    End Property

    <Category("OPC Systems"), Description("Right Margin of Chart")> _
    Public Property Right() As Integer
        Get
            Return m_Right
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then value = 0
            If value > 100 Then value = 100
            m_Right = value
            RaiseEvent PropertyChanged("MarginRight")
        End Set
    End Property

    <Category("OPC Systems"), Description("Top Margin of Chart")> _
    Public Property Top() As Integer
        Get
            Return m_Top
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then value = 0
            If value > 100 Then value = 100
            m_Top = value
            RaiseEvent PropertyChanged("MarginTop")
        End Set
    End Property

    <Category("OPC Systems"), Description("Bottom Margin of Chart")> _
    Public Property Bottom() As Integer
        Get
            Return m_Bottom
        End Get
        Set(ByVal value As Integer)
            If value < 0 Then value = 0
            If value > 100 Then value = 100
            m_Bottom = value
            RaiseEvent PropertyChanged("MarginBottom")
        End Set
    End Property

    <Category("OPC Systems"), Description("Margin Color")> _
    Public Property MarginColor() As Color
        Get
            Return m_Color
        End Get
        Set(ByVal value As Color)
            m_Color = value
            RaiseEvent PropertyChanged("MarginColor")
        End Set
    End Property

#End Region

#Region "Methods"

    Public Overrides Function ToString() As String
        ' With the defaults this yields "Color [White] Top: 10, Bottom: 15, Left: 10, Right: 10",
        ' with top and bottom listed before left and right.
        Return m_Color.ToString & " Top: " & m_Top.ToString & ", Bottom: " & m_Bottom.ToString & ", Left: " & m_Left.ToString & ", Right: " & m_Right.ToString
    End Function

#End Region

#Region "Implements ISerialzable"

    Sub New()
    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Dim versionNum As Integer

        ' Fields are assigned directly, so values from the stream skip the 0 to 100 clamp in the
        ' setters, and no PropertyChanged is raised while loading.
        versionNum = info.GetInt32("ChartMarginsVersionNumber")
        If versionNum >= 1 Then
            m_Left = info.GetInt32("MarginLeft")
            m_Right = info.GetInt32("MarginRight")
            m_Top = info.GetInt32("MarginTop")
            m_Bottom = info.GetInt32("MarginBottom")
            m_Color = CType(info.GetValue("MarginColor", GetType(Color)), Color)
        End If

    End Sub

    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

        'set version number
        Dim versionNum As Integer = 1

        ' The version key is written first and read first by the protected constructor; raise this
        ' number only together with a matching version branch there.
        info.AddValue("ChartMarginsVersionNumber", versionNum)
        info.AddValue("MarginLeft", m_Left)
        info.AddValue("MarginRight", m_Right)
        info.AddValue("MarginTop", m_Top)
        info.AddValue("MarginBottom", m_Bottom)
        info.AddValue("MarginColor", m_Color)

    End Sub

#End Region

End Class
