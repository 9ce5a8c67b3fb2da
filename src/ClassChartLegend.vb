' Holds the display settings for a chart legend: which text parts and markers each pen entry
' shows, the font and colours, the position, the row and column layout, the margins, and whether
' the legend is drawn at all. Each property setter stores its value and then raises
' PropertyChanged. The event name it passes is the same key that GetObjectData writes for that
' value. ToString builds a short text preview of the current settings. The settings are saved and
' restored through ISerializable: GetObjectData writes a version number and every field, and the
' protected constructor reads them back.
Option Explicit On
Option Strict On

Imports System.Runtime.Serialization
Imports System
Imports System.ComponentModel

<Serializable()> _
<Category("OPC Systems"), Description("Chart Legend")> _
Public Class ClassChartLegend
    Implements ISerializable

    ''' <summary>
    ''' These initial values are the defaults that a new legend starts with. They are also what a
    ''' deserialized legend keeps when its stored version number is below 1.
    ''' </summary>
    Private m_ShowLines As Boolean = True
    Private m_ShowTagNames As Boolean = False
    Private m_ShowDescriptions As Boolean = True
    Private m_ShowUnits As Boolean = True
    Private m_ShowValues As Boolean = True
    Private m_Font As New Drawing.Font(Drawing.FontFamily.GenericSansSerif, 10, FontStyle.Regular)
    Private m_TextColor As Drawing.Color = System.Drawing.Color.Black
    Private m_Position As LegendPositionTypes = LegendPositionTypes.Bottom
    Private m_RowsAndColumns As LegendRowsAndColumnsTypes = LegendRowsAndColumnsTypes.ColumnsFixed
    ''' <summary>
    ''' The row and column counts default to 5 each. Their setters never store a value below 1, but
    ''' the deserializing constructor assigns stored values directly.
    ''' </summary>
    Private m_RowCount As Integer = 5
    Private m_ColumnCount As Integer = 5
    ''' <summary>
    ''' The marker size defaults to 10, and its setter never stores a negative value.
    ''' </summary>
    Private m_MarkerSize As Integer = 10
    ''' <summary>
    ''' Both margins start at 0 because they have no initializer, and no range is enforced on them.
    ''' </summary>
    Private m_MarginHorizontal As Integer
    Private m_MarginVertical As Integer
    Private m_BackPlaneColor As Drawing.Color = Drawing.Color.White
    ''' <summary>
    ''' The back plane starts hidden, so by default ToString leaves its colour out.
    ''' </summary>
    Private m_BackPlaneVisible As Boolean
    Private m_Visible As Boolean = True

    ''' <summary>
    ''' Listeners receive the serialization key of the property that changed, such as
    ''' "LegendShowLines", rather than the property name. The event is raised on every assignment,
    ''' even when the new value equals the old one.
    ''' </summary>
    Public Event PropertyChanged(ByVal propertyName As String)

    <Category("OPC Systems"), Description("Show Line Type in Legend for Each Pen")> _
    Public Property ShowLines() As Boolean
        Get
            Return m_ShowLines
        End Get
        Set(ByVal value As Boolean)
            m_ShowLines = value
            ' The event is raised only after the field is updated, so a handler that reads
            ' ShowLines sees the new value.
            RaiseEvent PropertyChanged("LegendShowLines")
        End Set
    End Property

    <Category("OPC Systems"), Description("Show Tag Names in Legend for Each Pen")> _
    Public Property ShowTagNames() As Boolean
        Get
            Return m_ShowTagNames
        End Get
        Set(ByVal value As Boolean)
            m_ShowTagNames = value
            RaiseEvent PropertyChanged("LegendShowTagNames")
        End Set
    End Property

    <Category("OPC Systems"), Description("Show Descriptions in Legend for Each Pen")> _
    Public Property ShowDescriptions() As Boolean
        Get
            Return m_ShowDescriptions
        End Get
        Set(ByVal value As Boolean)
            m_ShowDescriptions = value
            RaiseEvent PropertyChanged("LegendShowDescriptions")
        End Set
    End Property

    <Category("OPC Systems"), Description("Show Units in Legend for Each Pen")> _
    Public Property ShowUnits() As Boolean
        Get
            Return m_ShowUnits
        End Get
        Set(ByVal value As Boolean)
            m_ShowUnits = value
            RaiseEvent PropertyChanged("LegendShowUnits")
        End Set
    End Property

    <Category("OPC Systems"), Description("Show Values in Legend for Each Pen")> _
    Public Property ShowValues() As Boolean
        Get
            Return m_ShowValues
        End Get
        Set(ByVal value As Boolean)
            m_ShowValues = value
            RaiseEvent PropertyChanged("LegendShowValues")
        End Set
    End Property

    <Category("OPC Systems"), Description("Legend Font")> _
    Public Property Font() As Drawing.Font
        Get
            Return m_Font
        End Get
        Set(ByVal value As Drawing.Font)
            m_Font = value
            RaiseEvent PropertyChanged("LegendFont")
        End Set
    End Property

    <Category("OPC Systems"), Description("Color of Legend Text")> _
    Public Property TextColor() As Drawing.Color
        Get
            Return m_TextColor
        End Get
        Set(ByVal value As Drawing.Color)
            m_TextColor = value
            RaiseEvent PropertyChanged("LegendTextColor")
        End Set
    End Property

    <Category("OPC Systems"), Description("Legend Position")> _
    Public Property Position() As LegendPositionTypes
        Get
            Return m_Position
        End Get
        Set(ByVal value As LegendPositionTypes)
            m_Position = value
            RaiseEvent PropertyChanged("LegendPosition")
        End Set
    End Property

    <Category("OPC Systems"), Description("Legend Rows and Columns Arrangement")> _
    Public Property RowsAndColumns() As LegendRowsAndColumnsTypes
        Get
            Return m_RowsAndColumns
        End Get
        Set(ByVal value As LegendRowsAndColumnsTypes)
            m_RowsAndColumns = value
            RaiseEvent PropertyChanged("LegendRowsAndColumns")
        End Set
    End Property

    <Category("OPC Systems"), Description("Number of Legend Rows")> _
    Public Property RowCount() As Integer
        Get
            Return m_RowCount
        End Get
        Set(ByVal value As Integer)
            ' Values below 1 are raised to 1 before they are stored, so 0 or -3 both become 1 and
            ' the event still fires.
            If value < 1 Then value = 1
            m_RowCount = value
            RaiseEvent PropertyChanged("LegendRowCount")
        End Set
    End Property

    <Category("OPC Systems"), Description("Number of Legend Columns")> _
    Public Property ColumnCount() As Integer
        Get
            Return m_ColumnCount
        End Get
        Set(ByVal value As Integer)
            ' This uses the same lower bound as RowCount: any value below 1 is stored as 1.
            If value < 1 Then value = 1
            m_ColumnCount = value
            RaiseEvent PropertyChanged("LegendColumnCount")
        End Set
    End Property

    <Category("OPC Systems"), Description("Marker Size for Legend")> _
    Public Property MarkerSize() As Integer
        Get
            Return m_MarkerSize
        End Get
        Set(ByVal value As Integer)
            ' Negative sizes become 0, which keeps the size from going negative. Zero itself is
            ' allowed.
            If value < 0 Then value = 0
            m_MarkerSize = value
            RaiseEvent PropertyChanged("LegendMarkerSize")
        End Set
    End Property

    <Category("OPC Systems"), Description("Legend Horizontal Margin")> _
    Public Property MarginHorizontal() As Integer
        Get
            Return m_MarginHorizontal
        End Get
        Set(ByVal value As Integer)
            ' Unlike the counts and the marker size, the margin is stored exactly as given,
            ' including negative values.
            m_MarginHorizontal = value
            RaiseEvent PropertyChanged("LegendMarginHorizontal")
        End Set
    End Property

    <Category("OPC Systems"), Description("Legend Veritical Margin")> _
    Public Property MarginVertical() As Integer
        Get
            Return m_MarginVertical
        End Get
        Set(ByVal value As Integer)
            m_MarginVertical = value
            RaiseEvent PropertyChanged("LegendMarginVertical")
        End Set
    End Property

    <Category("OPC Systems"), Description("Legend BackPlane Color")> _
    Public Property BackPlaneColor() As Drawing.Color
        Get
            Return m_BackPlaneColor
        End Get
        Set(ByVal value As Drawing.Color)
            m_BackPlaneColor = value
            RaiseEvent PropertyChanged("LegendBackPlaneColor")
        End Set
    End Property

    <Category("OPC Systems"), Description("Legend BackPlane Visible")> _
    Public Property BackPlaneVisible() As Boolean
        Get
            Return m_BackPlaneVisible
        End Get
        Set(ByVal value As Boolean)
            m_BackPlaneVisible = value
            RaiseEvent PropertyChanged("LegendBackPlaneVisible")
        End Set
    End Property

    <Category("OPC Systems"), Description("Show Legend")> _
    Public Property Visible() As Boolean
        Get
            Return m_Visible
        End Get
        Set(ByVal value As Boolean)
            m_Visible = value
            RaiseEvent PropertyChanged("LegendVisible")
        End Set
    End Property

    ''' <summary>
    ''' Returns a one-line preview of the legend as it would be configured, or "Not Visible" when
    ''' the legend is hidden. With the defaults it gives "- Description 0.00 Units Color [Black]":
    ''' ShowLines, ShowDescriptions, ShowValues and ShowUnits are on, while ShowTagNames and
    ''' BackPlaneVisible are off.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s As String = ""

        ' When the legend is hidden, none of the other flags are read and the method falls through
        ' to the fixed text.
        If m_Visible Then
            ' Plain assignment works here because s is still empty. Each later part is appended
            ' with its own trailing space.
            If m_ShowLines Then s = "- "
            If m_ShowTagNames Then s &= "TagName "
            If m_ShowDescriptions Then s &= "Description "
            ' The value placeholder is appended before the units, so the text order differs from
            ' the property order.
            If m_ShowValues Then s &= "0.00 "
            If m_ShowUnits Then s &= "Units "
            ' The back plane colour is added only when the back plane is shown, after the text
            ' colour and separated by a space.
            If m_BackPlaneVisible Then
                Return s & m_TextColor.ToString & " " & m_BackPlaneColor.ToString
            Else
                Return s & m_TextColor.ToString
            End If
        End If

        Return "Not Visible"
    End Function

    ''' <summary>
    ''' A new instance uses only the field initializers as its settings.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ' This constructor is used to deserialize the settings
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Field initializers have already run by this point, so any field that is not read below
        ' keeps its default.
        Dim VersionNumber As Integer
        Dim i As Integer
        ' A missing "LegendVersionNumber" entry makes GetInt32 throw, so the stream must have been
        ' written by GetObjectData.
        VersionNumber = info.GetInt32("LegendVersionNumber")
        ' Only stored version 1 or higher is read. A stored version of 0 or less leaves every
        ' setting at its default.
        If VersionNumber >= 1 Then
            m_ShowLines = info.GetBoolean("LegendShowLines")
            m_ShowTagNames = info.GetBoolean("LegendShowTagNames")
            m_ShowDescriptions = info.GetBoolean("LegendShowDescriptions")
            m_ShowUnits = info.GetBoolean("LegendShowUnits")
            m_ShowValues = info.GetBoolean("LegendShowValues")
            ' The font is read back as a whole object stored under "LegendFont".
            m_Font = CType(info.GetValue("LegendFont", GetType(System.Drawing.Font)), System.Drawing.Font)
            i = info.GetInt32("LegendPosition")
            ' Enums travel as plain integers. CType accepts any integer, so a stored number
            ' outside the enum's members still becomes the field value.
            m_Position = CType(i, LegendPositionTypes)
            i = info.GetInt32("LegendRowsAndColumns")
            m_RowsAndColumns = CType(i, LegendRowsAndColumnsTypes)
            ' These are assigned directly instead of through the properties, so the setter limits
            ' are not applied and no PropertyChanged events are raised during deserialization.
            m_RowCount = info.GetInt32("LegendRowCount")
            m_ColumnCount = info.GetInt32("LegendColumnCount")
            m_MarkerSize = info.GetInt32("LegendMarkerSize")
            m_MarginHorizontal = info.GetInt32("LegendMarginHorizontal")
            m_MarginVertical = info.GetInt32("LegendMarginVertical")
            m_BackPlaneColor = CType(info.GetValue("LegendBackPlaneColor", GetType(System.Drawing.Color)), System.Drawing.Color)
            m_BackPlaneVisible = info.GetBoolean("LegendBackPlaneVisible")
            m_Visible = info.GetBoolean("LegendVisible")
            m_TextColor = CType(info.GetValue("LegendTextColor", GetType(System.Drawing.Color)), System.Drawing.Color)
        End If
    End Sub

    ''' <summary>
    ''' Writes every setting under the same key the constructor reads, together with version 1. A
    ''' field added later needs a key here and a matching read in the constructor.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        Dim VersionNumber As Integer = 1
        Dim i As Integer
        ' The version is written first, and the constructor uses it to decide whether to read the
        ' remaining keys.
        info.AddValue("LegendVersionNumber", VersionNumber)
        info.AddValue("LegendShowLines", m_ShowLines)
        info.AddValue("LegendShowTagNames", m_ShowTagNames)
        info.AddValue("LegendShowDescriptions", m_ShowDescriptions)
        info.AddValue("LegendShowUnits", m_ShowUnits)
        info.AddValue("LegendShowValues", m_ShowValues)
        info.AddValue("LegendFont", m_Font)
        ' The enum is converted to Integer before being stored, which matches the GetInt32 read
        ' and CType conversion in the constructor.
        i = CType(m_Position, Integer)
        info.AddValue("LegendPosition", i)
        i = CType(m_RowsAndColumns, Integer)
        info.AddValue("LegendRowsAndColumns", i)
        info.AddValue("LegendRowCount", m_RowCount)
        info.AddValue("LegendColumnCount", m_ColumnCount)
        info.AddValue("LegendMarkerSize", m_MarkerSize)
        info.AddValue("LegendMarginHorizontal", m_MarginHorizontal)
        info.AddValue("LegendMarginVertical", m_MarginVertical)
        info.AddValue("LegendBackPlaneColor", m_BackPlaneColor)
        info.AddValue("LegendBackPlaneVisible", m_BackPlaneVisible)
        info.AddValue("LegendVisible", m_Visible)
        info.AddValue("LegendTextColor", m_TextColor)
    End Sub

End Class
