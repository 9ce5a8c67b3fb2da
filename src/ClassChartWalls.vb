' Holds the colour and visibility of the five surfaces around a chart: the back wall, front wall,
' floor, left wall and right wall. Every setter stores its value and raises PropertyChanged,
' passing the same key that GetObjectData uses for that field. ToString lists the visible surfaces
' in a fixed order. The settings are saved with a version number through ISerializable and
' restored in the protected constructor, which reads the keys only when the stored version is at
' least 1.
Option Explicit On
Option Strict On

Imports System.Runtime.Serialization
Imports System
Imports System.ComponentModel

<Serializable()> _
<Category("OPC Systems"), Description("Chart Walls")> _
Public Class ClassChartWalls
    Implements ISerializable

    ''' <summary>
    ''' All five surface colours default to white.
    ''' </summary>
    Private m_BackWallColor As Drawing.Color = System.Drawing.Color.White
    Private m_FrontWallColor As Drawing.Color = System.Drawing.Color.White
    Private m_FloorColor As Drawing.Color = System.Drawing.Color.White
    Private m_LeftWallColor As Drawing.Color = System.Drawing.Color.White
    Private m_RightWallColor As Drawing.Color = System.Drawing.Color.White
    ''' <summary>
    ''' By default the back wall, floor and left wall are shown, and the front and right walls are
    ''' hidden, so a new instance's ToString gives "Back, Floor, Left".
    ''' </summary>
    Private m_BackWallVisible As Boolean = True
    Private m_FrontWallVisible As Boolean = False
    Private m_FloorVisible As Boolean = True
    Private m_LeftWallVisible As Boolean = True
    Private m_RightWallVisible As Boolean = False

    ''' <summary>
    ''' The argument is the serialization key of the changed setting, for example "FloorVisible".
    ''' The event fires on every assignment, whether or not the value actually changed.
    ''' </summary>
    Public Event PropertyChanged(ByVal propertyName As String)

    <Category("OPC Systems"), Description("Chart Back Wall Color")> _
    Public Property BackWallColor() As Drawing.Color
        Get
            Return m_BackWallColor
        End Get
        Set(ByVal value As Drawing.Color)
            m_BackWallColor = value
            ' The field is written before the event is raised, so handlers read the new colour.
            RaiseEvent PropertyChanged("BackWallColor")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Front Wall Color")> _
    Public Property FrontWallColor() As Drawing.Color
        Get
            Return m_FrontWallColor
        End Get
        Set(ByVal value As Drawing.Color)
            m_FrontWallColor = value
            RaiseEvent PropertyChanged("FrontWallColor")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Floor Color")> _
    Public Property FloorColor() As Drawing.Color
        Get
            Return m_FloorColor
        End Get
        Set(ByVal value As Drawing.Color)
            m_FloorColor = value
            RaiseEvent PropertyChanged("FloorColor")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Left Wall Color")> _
    Public Property LeftWallColor() As Drawing.Color
        Get
            Return m_LeftWallColor
        End Get
        Set(ByVal value As Drawing.Color)
            m_LeftWallColor = value
            RaiseEvent PropertyChanged("LeftWallColor")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Right Wall Color")> _
    Public Property RightWallColor() As Drawing.Color
        Get
            Return m_RightWallColor
        End Get
        Set(ByVal value As Drawing.Color)
            m_RightWallColor = value
            RaiseEvent PropertyChanged("RightWallColor")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Back Wall Visible")> _
    Public Property BackWallVisible() As Boolean
        Get
            Return m_BackWallVisible
        End Get
        Set(ByVal value As Boolean)
            m_BackWallVisible = value
            RaiseEvent PropertyChanged("BackWallVisible")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Front Wall Visible")> _
    Public Property FrontWallVisible() As Boolean
        Get
            Return m_FrontWallVisible
        End Get
        Set(ByVal value As Boolean)
            m_FrontWallVisible = value
            RaiseEvent PropertyChanged("FrontWallVisible")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Floor Visible")> _
    Public Property FloorVisible() As Boolean
        Get
            Return m_FloorVisible
        End Get
        Set(ByVal value As Boolean)
            m_FloorVisible = value
            RaiseEvent PropertyChanged("FloorVisible")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Left Wall Visible")> _
    Public Property LeftWallVisible() As Boolean
        Get
            Return m_LeftWallVisible
        End Get
        Set(ByVal value As Boolean)
            m_LeftWallVisible = value
            RaiseEvent PropertyChanged("LeftWallVisible")
        End Set
    End Property

    <Category("OPC Systems"), Description("Chart Right Wall Visible")> _
    Public Property RightWallVisible() As Boolean
        Get
            Return m_RightWallVisible
        End Get
        Set(ByVal value As Boolean)
            m_RightWallVisible = value
            RaiseEvent PropertyChanged("RightWallVisible")
        End Set
    End Property

    ''' <summary>
    ''' Joins the names of the visible surfaces with ", " in the order Back, Floor, Left, Right,
    ''' Front, regardless of the order the properties are declared. Colours are not included. For
    ''' example, with only the floor and front wall visible it returns "Floor, Front".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s As String = ""

        ' Back is always first when present, so it needs no separator check.
        If m_BackWallVisible Then
            s = "Back"
        End If

        If m_FloorVisible Then
            ' A separator is added only once something is already in s, which prevents a leading
            ' comma when earlier surfaces are hidden.
            If s.Length > 0 Then s &= ", "
            s &= "Floor"
        End If

        If m_LeftWallVisible Then
            If s.Length > 0 Then s &= ", "
            s &= "Left"
        End If

        If m_RightWallVisible Then
            If s.Length > 0 Then s &= ", "
            s &= "Right"
        End If

        ' Front is checked last even though its property comes second, so it always ends the list.
        If m_FrontWallVisible Then
            If s.Length > 0 Then s &= ", "
            s &= "Front"
        End If

        ' When all five surfaces are hidden, s is still empty and the fixed text is returned.
        If s.Length < 1 Then Return "Not Visible"

        Return s

    End Function


    Public Sub New()
        MyBase.New()
    End Sub

    ' This constructor is used to deserialize the settings
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Dim VersionNumber As Integer
        ' Field initializers have already set the defaults. A missing "WallsVersionNumber" key
        ' makes GetInt32 throw.
        VersionNumber = info.GetInt32("WallsVersionNumber")
        ' A stored version below 1 skips every read and keeps the defaults. Version 1 or higher
        ' requires all ten keys to be present.
        If VersionNumber >= 1 Then
            ' Colours are read as whole Color values under the keys that GetObjectData writes. No
            ' PropertyChanged event is raised while restoring.
            m_BackWallColor = CType(info.GetValue("BackWallColor", GetType(System.Drawing.Color)), System.Drawing.Color)
            m_FrontWallColor = CType(info.GetValue("FrontWallColor", GetType(System.Drawing.Color)), System.Drawing.Color)
            m_FloorColor = CType(info.GetValue("FloorColor", GetType(System.Drawing.Color)), System.Drawing.Color)
            m_LeftWallColor = CType(info.GetValue("LeftWallColor", GetType(System.Drawing.Color)), System.Drawing.Color)
            m_RightWallColor = CType(info.GetValue("RightWallColor", GetType(System.Drawing.Color)), System.Drawing.Color)
            m_BackWallVisible = info.GetBoolean("BackWallVisible")
            m_FrontWallVisible = info.GetBoolean("FrontWallVisible")
            m_FloorVisible = info.GetBoolean("FloorVisible")
            m_LeftWallVisible = info.GetBoolean("LeftWallVisible")
            m_RightWallVisible = info.GetBoolean("RightWallVisible")
        End If
    End Sub

    ''' <summary>
    ''' Writes the version and the ten wall settings. Each key has to match the string read in the
    ''' deserializing constructor, or restoring will fail.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        Dim VersionNumber As Integer = 1

        ' The version goes in first so that the reading constructor can check it before it asks
        ' for any other key.
        info.AddValue("WallsVersionNumber", VersionNumber)
        info.AddValue("BackWallColor", m_BackWallColor)
        info.AddValue("FrontWallColor", m_FrontWallColor)
        info.AddValue("FloorColor", m_FloorColor)
        info.AddValue("LeftWallColor", m_LeftWallColor)
        info.AddValue("RightWallColor", m_RightWallColor)
        info.AddValue("BackWallVisible", m_BackWallVisible)
        info.AddValue("FrontWallVisible", m_FrontWallVisible)
        info.AddValue("FloorVisible", m_FloorVisible)
        info.AddValue("LeftWallVisible", m_LeftWallVisible)
        info.AddValue("RightWallVisible", m_RightWallVisible)
    End Sub

End Class
