' Holds the display settings for a chart's X axis: visibility, label font and color, date-time
' formats, tick counts, and the style, spacing, color, width and visibility of the major and minor
' grid lines. Each setter stores its value and then raises PropertyChanged with a name string, so
' listeners learn of each change. Instances persist through ISerializable: GetObjectData writes a
' version number of 2 plus every field under a fixed key. The serialization constructor reads the
' version-1 keys and then the version-2 key only when the stored number allows, so older data
' leaves newer fields at their initializer defaults.
Imports System.Text
Imports System.ComponentModel
Imports System.Runtime.Serialization

<Serializable(), Category("OPC Systems"), Description("X Axis")> _
Public Class ClassXAxis
    Implements ISerializable

    '' Property changed event.
    Public Event PropertyChanged(ByVal propertyName As String)

    '' Properties.
    <Category("OPC Systems"), Description("Chart X Axis Visible")> _
    Public Property Visible() As Boolean
        Get
            Return m_Visible
        End Get
        Set(ByVal value As Boolean)
            m_Visible = value
            ' The event is raised after the field is stored, so a handler that reads Visible sees
            ' the new value; it fires even when the value did not change.
            RaiseEvent PropertyChanged("XAxisVisible")
        End Set
    End Property
    <Category("OPC Systems"), Description("Chart X Axis Label Font")> _
    Public Property LabelFont() As Font
        Get
            Return m_LabelFont
        End Get
        Set(ByVal value As Font)
            m_LabelFont = value
            RaiseEvent PropertyChanged("XAxisLabelFont")
        End Set
    End Property
    <Category("OPC Systems"), Description("Chart X Axis Label Color")> _
    Public Property LabelTextColor() As Color
        Get
            Return m_LabelTextColor
        End Get
        Set(ByVal value As Color)
            m_LabelTextColor = value
            RaiseEvent PropertyChanged("XAxisLableColor")
        End Set
    End Property
    <Category("OPC Systems"), Description("Chart X Axis Date and Time Labels Format")> _
    Public Property DateTimeFormat() As String
        Get
            Return m_DateTimeFormat
        End Get
        Set(ByVal value As String)
            m_DateTimeFormat = value
            RaiseEvent PropertyChanged("XAxisDateTimeFormat")
        End Set
    End Property
    <Category("OPC Systems"), Description("History Selection Date and Time Format")> _
    Public Property DateTimeHistorySelectionFormat() As String
        Get
            Return m_DateTimeHistorySelectionFormat
        End Get
        Set(ByVal value As String)
            m_DateTimeHistorySelectionFormat = value
            RaiseEvent PropertyChanged("XAxisDateTimeHistorySelectionFormat")
        End Set
    End Property
    <Category("OPC Systems"), Description("X Axis Label Minor Sub Tick Count")> _
    Public Property LabelSubTicks() As Integer
        Get
            Return m_LabelSubTicks
        End Get
        Set(ByVal value As Integer)
            ' Negative counts are clamped rather than rejected, so setting -3 stores 0 and still
            ' raises the event.
            If (value < 0) Then value = 0
            m_LabelSubTicks = value
            RaiseEvent PropertyChanged("XAxisLabelSubTicks")
        End Set
    End Property
    <Category("OPC Systems"), Description("X Axis Label Major Tick Count")> _
    Public Property LabelMajorTicks() As Integer
        Get
            Return m_LabelMajorTicks
        End Get
        Set(ByVal value As Integer)
            ' Same clamp as the sub tick count: any negative value becomes 0, and 0 itself is
            ' allowed.
            If (value < 0) Then value = 0
            m_LabelMajorTicks = value
            RaiseEvent PropertyChanged("XAxisLabelMajorTicks")
        End Set
    End Property
    <Category("OPC Systems"), Description("Chart X Axis Major Grid Line Style")> _
    Public Property GridMajorStyle() As LineStyleTypes
        Get
            Return m_GridMajorStyle
        End Get
        Set(ByVal value As LineStyleTypes)
            m_GridMajorStyle = value
            RaiseEvent PropertyChanged("XAxisGridMajorStyle")
        End Set
    End Property
    <Category("OPC Systems"), Description("Chart X Axis Major Grid Line Style Spacing")> _
    Public Property GridMajorStyleFactor() As Integer
        Get
            Return m_GridMajorStyleFactor
        End Get
        Set(ByVal value As Integer)
            ' Unlike the tick counts and widths, the spacing factor has a floor of 1, so setting 0
            ' or -5 stores 1.
            If (value < 1) Then value = 1
            m_GridMajorStyleFactor = value
            RaiseEvent PropertyChanged("XAxisGridMajorStyleFactor")
        End Set
    End Property
    <Category("OPC Systems"), Description("Chart X Axis Major Grid Line Color")> _
    Public Property GridMajorColor() As Color
        Get
            Return m_GridMajorColor
        End Get
        Set(ByVal value As Color)
            m_GridMajorColor = value
            RaiseEvent PropertyChanged("XAxisGridMajorColor")
        End Set
    End Property
    <Category("OPC Systems"), Description("Chart X Axis Major Grid Line Width")> _
    Public Property GridMajorWidth() As Integer
        Get
            Return m_GridMajorWidth
        End Get
        Set(ByVal value As Integer)
            ' A negative width is stored as 0; zero passes through unchanged.
            If (value < 0) Then value = 0
            m_GridMajorWidth = value
            RaiseEvent PropertyChanged("XAxisGridMajorWidth")
        End Set
    End Property
    <Category("OPC Systems"), Description("Chart X Axis Major Grid Line Visible")> _
    Public Property GridMajorVisible() As Boolean
        Get
            Return m_GridMajorVisible
        End Get
        Set(ByVal value As Boolean)
            m_GridMajorVisible = value
            RaiseEvent PropertyChanged("XAxisGridMajorVisible")
        End Set
    End Property
    <Category("OPC Systems"), Description("Chart X Axis Minor Grid Line Style")> _
    Public Property GridMinorStyle() As LineStyleTypes
        Get
            Return m_GridMinorStyle
        End Get
        Set(ByVal value As LineStyleTypes)
            m_GridMinorStyle = value
            RaiseEvent PropertyChanged("XAxisGridMinorStyle")
        End Set
    End Property
    <Category("OPC Systems"), Description("Chart X Axis Minor Grid Line Style Spacing")> _
    Public Property GridMinorStyleFactor() As Integer
        Get
            Return m_GridMinorStyleFactor
        End Get
        Set(ByVal value As Integer)
            ' Same floor of 1 as the major spacing factor, so 0 becomes 1.
            If (value < 1) Then value = 1
            m_GridMinorStyleFactor = value
            RaiseEvent PropertyChanged("XAxisGridMinorStyleFactor")
        End Set
    End Property
    <Category("OPC Systems"), Description("Chart X Axis Minor Grid Line Color")> _
    Public Property GridMinorColor() As Color
        Get
            Return m_GridMinorColor
        End Get
        Set(ByVal value As Color)
            m_GridMinorColor = value
            RaiseEvent PropertyChanged("XAxisGridMinorColor")
        End Set
    End Property
    <Category("OPC Systems"), Description("Chart X Axis Minor Grid Line Width")> _
    Public Property GridMinorWidth() As Integer
        Get
            Return m_GridMinorWidth
        End Get
        Set(ByVal value As Integer)
            ' Negative minor widths become 0, matching the major width setter.
            If (value < 0) Then value = 0
            m_GridMinorWidth = value
            RaiseEvent PropertyChanged("XAxisGridMinorWidth")
        End Set
    End Property
    <Category("OPC Systems"), Description("Chart X Axis Minor Grid Line Visible")> _
    Public Property GridMinorVisible() As Boolean
        Get
            Return m_GridMinorVisible
        End Get
        Set(ByVal value As Boolean)
            m_GridMinorVisible = value
            RaiseEvent PropertyChanged("XAxisGridMinorVisible")
        End Set
    End Property

    '' X axis to string function 
    Public Overrides Function ToString() As String
        ' Joins the label format and the font's text with one space. It needs a non-Nothing label
        ' font, because m_LabelFont.ToString is called without a check.
        Return m_DateTimeFormat + " " + m_LabelFont.ToString
    End Function

    '' Constructors.
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Field initializers run before this body, so every field starts at its declared default. Only
    ''' fields whose keys are read below are overwritten.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

        '' see if we are the correct version
        Dim StyleValue As Integer
        Dim VersionNumber As Integer
        ' GetInt32 throws a SerializationException when the key is absent, so stored data without
        ' a version number cannot be loaded.
        VersionNumber = info.GetInt32("XAxisVersionNumber")
        ' A stored version of 0 or below skips every read, and the object keeps all of its
        ' defaults.
        If VersionNumber >= 1 Then

            ''get items from dictionary
            m_Visible = info.GetBoolean("XAxisVisible")
            ' GetValue returns Object. Assigning it straight to a Font or Color field relies on
            ' implicit narrowing, which needs Option Strict to be off.
            m_LabelFont = info.GetValue("XAxisLabelFont", GetType(Font))
            m_LabelTextColor = info.GetValue("XAxisLabelTextColor", GetType(Color))
            m_DateTimeFormat = info.GetString("XAxisDateTimeFormat")
            m_LabelSubTicks = info.GetInt32("XAxisLabelSubTicks")
            m_LabelMajorTicks = info.GetInt32("XAxisLabelMajorTicks")
            ' The grid style is stored as a plain Integer and converted back to LineStyleTypes by
            ' assignment. A number with no matching enum member is still accepted as is.
            StyleValue = info.GetInt32("XAxisGridMajorStyle")
            m_GridMajorStyle = StyleValue
            m_GridMajorStyleFactor = info.GetInt32("XAxisGridMajorStyleFactor")
            m_GridMajorColor = info.GetValue("XAxisGridMajorColor", GetType(Color))
            m_GridMajorWidth = info.GetInt32("XAxisGridMajorWidth")
            m_GridMajorVisible = info.GetBoolean("XAxisGridMajorVisible")
            StyleValue = info.GetInt32("XAxisGridMinorStyle")
            m_GridMinorStyle = StyleValue
            m_GridMinorStyleFactor = info.GetInt32("XAxisGridMinorStyleFactor")
            m_GridMinorColor = info.GetValue("XAxisGridMinorColor", GetType(Color))
            m_GridMinorWidth = info.GetInt32("XAxisGridMinorWidth")
            m_GridMinorVisible = info.GetBoolean("XAxisGridMinorVisible")
        End If

        ' changes made after version 1
        If VersionNumber >= 2 Then
            ' Data written as version 1 has no such key. It skips this read and keeps the default
            ' format of month/day/year with 24-hour time and no milliseconds.
            m_DateTimeHistorySelectionFormat = info.GetString("XAxisDateTimeHistorySelectionFormat")
        End If

    End Sub
    ''' <summary>
    ''' Writes every field under the same key the constructor reads. The reader looks keys up by
    ''' name, so the order of the AddValue calls does not matter, but each key name and value type
    ''' must match the constructor's Get call.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        ' serialize all public properties into SerializationInfo object just
        ' like microsoft does, keep a version number, and newest version number 
        ' is handled first, so when old versions are read in from disk
        ' newer properties are given default values
        Dim StyleValue As Integer
        ' Raise this whenever a key is added, and read the new key in the constructor under a
        ' matching If VersionNumber >= n block. Keys already written must keep their names and types, or
        ' older saved data stops loading.
        Dim CurrentVersion As Integer = 2

        ' version 1
        info.AddValue("XAxisVersionNumber", CurrentVersion)
        info.AddValue("XAxisVisible", m_Visible)
        info.AddValue("XAxisLabelFont", m_LabelFont)
        info.AddValue("XAxisLabelTextColor", m_LabelTextColor)
        info.AddValue("XAxisDateTimeFormat", m_DateTimeFormat)
        info.AddValue("XAxisLabelSubTicks", m_LabelSubTicks)
        info.AddValue("XAxisLabelMajorTicks", m_LabelMajorTicks)
        ' Converts the enum to Integer before storing it, so the saved value is a plain number
        ' that the constructor reads with GetInt32.
        StyleValue = m_GridMajorStyle
        info.AddValue("XAxisGridMajorStyle", StyleValue)
        info.AddValue("XAxisGridMajorStyleFactor", m_GridMajorStyleFactor)
        info.AddValue("XAxisGridMajorColor", m_GridMajorColor)
        info.AddValue("XAxisGridMajorWidth", m_GridMajorWidth)
        info.AddValue("XAxisGridMajorVisible", m_GridMajorVisible)
        ' Same Integer conversion for the minor style, paired with the GetInt32 read of
        ' XAxisGridMinorStyle.
        StyleValue = m_GridMinorStyle
        info.AddValue("XAxisGridMinorStyle", StyleValue)
        info.AddValue("XAxisGridMinorStyleFactor", m_GridMinorStyleFactor)
        info.AddValue("XAxisGridMinorColor", m_GridMinorColor)
        info.AddValue("XAxisGridMinorWidth", m_GridMinorWidth)
        info.AddValue("XAxisGridMinorVisible", m_GridMinorVisible)

        ' version 2
        info.AddValue("XAxisDateTimeHistorySelectionFormat", m_DateTimeHistorySelectionFormat)

    End Sub

    ''' <summary>
    ''' These initializers are the values a new axis shows. They are also the fallback for any field
    ''' that stored data of an older version does not contain.
    ''' </summary>
    Private m_Visible As Boolean = True
    Private m_LabelFont As Font = New Font(FontFamily.GenericSansSerif, 10, FontStyle.Regular)
    Private m_LabelTextColor As Color = Color.Black
    ''' <summary>
    ''' Axis labels default to month/day/year, 24-hour time and three digits of milliseconds.
    ''' </summary>
    Private m_DateTimeFormat As String = "MM/dd/yyyy HH:mm:ss.fff"
    ''' <summary>
    ''' The history selection format drops the milliseconds part of the axis label format.
    ''' </summary>
    Private m_DateTimeHistorySelectionFormat As String = "MM/dd/yyyy HH:mm:ss"
    ''' <summary>
    ''' Default sub tick and major tick counts of 3 and 2. The setters only keep these from going
    ''' negative.
    ''' </summary>
    Private m_LabelSubTicks As Integer = 3
    Private m_LabelMajorTicks As Integer = 2
    Private m_GridMajorStyle As LineStyleTypes = LineStyleTypes.Solid
    ''' <summary>
    ''' The major grid spacing factor starts at 1, the lowest value its setter allows.
    ''' </summary>
    Private m_GridMajorStyleFactor As Integer = 1
    Private m_GridMajorColor As Color = Color.Gray
    Private m_GridMajorWidth As Integer = 1
    Private m_GridMajorVisible As Boolean = True
    Private m_GridMinorStyle As LineStyleTypes = LineStyleTypes.Dot
    ''' <summary>
    ''' The minor grid spacing factor starts at 2, so a fresh axis draws its dotted minor lines with
    ''' wider spacing than its solid major lines.
    ''' </summary>
    Private m_GridMinorStyleFactor As Integer = 2
    Private m_GridMinorColor As Color = Color.Gray
    Private m_GridMinorWidth As Integer = 1
    ''' <summary>
    ''' All grid lines are visible by default. Each visibility flag is saved and restored under its
    ''' own key.
    ''' </summary>
    Private m_GridMinorVisible As Boolean = True

End Class
