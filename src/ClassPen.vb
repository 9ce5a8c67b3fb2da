' Holds the settings of one trend pen: the source tag and network node, the Y-axis range, gain and
' offset, line and marker appearance, the legend number format, the history tag and its statistic,
' and the stacked chart to draw on. The public properties expose these fields to a property grid
' under one category, and several setters clamp input into fixed ranges. Saving and loading go
' through GetObjectData and the matching constructor, which both take an index and add it to every
' key, so pens with different indexes can share one SerializationInfo. GetObjectData always writes
' version 4, and the constructor reads each later group of keys only when the stored version is
' high enough. HistoryTagEditor lets the grid edit HistoryTag through a modal dialog.
Option Strict Off
Option Explicit On
Imports System.Runtime.Serialization
Imports System

''' <summary>
''' The class does not implement ISerializable, and its serialization constructor and GetObjectData
''' take an extra index argument, so a formatter will not call them by itself; the owning object has
''' to call them for each pen.
''' </summary>
<Serializable(), System.ComponentModel.DefaultProperty("TagPath")> _
Public Class ClassPen

#Region "PropertyPages Properties"
    Dim m_TagPath As String
    Dim m_NetworkNode As String

    Dim m_Description As String
    Dim m_Units As String
    ''' <summary>
    ''' These initializers apply to every constructor; the tag constructor sets the range and gain
    ''' to the same values again, and Offset relies on its initializer alone.
    ''' </summary>
    Dim m_HighRange As Double = 100
    Dim m_LowRange As Double = 0
    Dim m_Gain As Double = 1
    Dim m_Offset As Double = 0
    ''' <summary>
    ''' Left at 0 unless set through the property or read from saved data.
    ''' </summary>
    Dim m_TrendOrder As Integer

    ''' <summary>
    ''' With no initializer the field is 0, which is Line, the first member of LineStyleTypes.
    ''' </summary>
    Dim m_LineStyle As LineStyleTypes ' no default tape
    ''' <summary>
    ''' The setter keeps this between 0 and 100; the initial 10 is already inside that range.
    ''' </summary>
    Dim m_LineDepthPercent As Double = 10   'default line depth, not used if tape.....10 is nice.
    Dim m_LineBorderStyle As LineBorderStyleTypes
    ''' <summary>
    ''' The setter keeps this between 1 and 100, so the default of 2 is in range.
    ''' </summary>
    Dim m_LineBorderStyleFactor As Integer = 2
    Dim m_LineBorderColor As Color = Color.Blue
    Dim m_LineBorderWidth As Integer = 1
    Dim m_LineFillColor As Color = Color.Blue

    Dim m_MarkerStyle As MarkerStyleTypes
    Dim m_MarkerSize As Double = 2
    Dim m_MarkerBorderColor As Color = Color.Black
    Dim m_MarkerFillColor As Color = Color.Red

    ''' <summary>
    ''' Still written and read by serialization, so the key must stay in the saved data.
    ''' </summary>
    Dim m_ShowValues As Boolean  'not used anymore but there
    ''' <summary>
    ''' Defaults to True, so a new pen is shown until it is hidden.
    ''' </summary>
    Dim m_Visible As Boolean = True 'visible or hidden. this allows graphed invisible pens
    ''' <summary>
    ''' A custom numeric format string; with "0.00" a value of 3.14159 shows as "3.14" and 7 shows
    ''' as "7.00".
    ''' </summary>
    Dim m_LegendValueFormat As String = "0.00"
    Dim m_HistoryTag As String = ""
    ''' <summary>
    ''' Saved data stores this as its integer value (Avg = 0, Max = 1, Min = 2), so reordering or
    ''' inserting members changes the meaning of files already written.
    ''' </summary>
    Enum TypeOfStatProcessTypes
        Avg
        Max
        Min
    End Enum
    ''' <summary>
    ''' Stored as an integer when saved, so member order must stay fixed for old data to load with
    ''' the same style.
    ''' </summary>
    Enum LineBorderStyleTypes
        Solid
        Dash
        Dot
        DashDot
        DashDotDot
    End Enum

    ''' <summary>
    ''' Stored as an integer (Line = 0 to Ellipsoid = 3); reordering changes how saved pens load.
    ''' </summary>
    Enum LineStyleTypes
        Line
        Tape
        Tube
        Ellipsoid
    End Enum

    ''' <summary>
    ''' Stored as an integer, so new members should go at the end to keep saved marker styles
    ''' stable.
    ''' </summary>
    Enum MarkerStyleTypes
        None
        Bar
        Cone
        InvertedCone
        Cross
        DiagnolCross
        Cylinder
        Ellipse
        Pyramid
        InvertedPyramid
        Sphere
        Star
    End Enum

    ''' <summary>
    ''' Defaults to Avg, the member with value 0.
    ''' </summary>
    Dim m_HistoryStatProcessing As TypeOfStatProcessTypes
    ''' <summary>
    ''' Starts at 1, which is the lowest value the setter allows.
    ''' </summary>
    Dim m_StackedChartNumber As Integer = 1
    Dim m_ShowYAxisLabels As Boolean = False    'default to not showing for percent of pen pens

#End Region

    ''' <summary>
    ''' Read-only; it can be set only by the tag constructor or by loading saved data.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Tag Path")> Public ReadOnly Property TagPath() As String
        Get
            TagPath = m_TagPath
        End Get
    End Property


    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("NetworkNode")> Public ReadOnly Property NetworkNode() As String
        Get
            NetworkNode = m_NetworkNode
        End Get
    End Property


    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Description for Pen")> Public Property Description() As String
        Get
            Description = m_Description
        End Get
        Set(ByVal Value As String)
            m_Description = Value
        End Set
    End Property


    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Engineering Units for Pen")> Public Property Units() As String
        Get
            Units = m_Units
        End Get
        Set(ByVal Value As String)
            m_Units = Value
        End Set
    End Property


    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("High Range for Pen")> Public Property YAxisRangeHigh() As Double
        Get
            YAxisRangeHigh = m_HighRange
        End Get
        Set(ByVal Value As Double)
            m_HighRange = Value
        End Set
    End Property


    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Low Range for Pen")> Public Property YAxisRangeLow() As Double
        Get
            YAxisRangeLow = m_LowRange
        End Get
        Set(ByVal Value As Double)
            m_LowRange = Value
        End Set
    End Property


    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Gain for Pen")> Public Property Gain() As Double
        Get
            Gain = m_Gain
        End Get
        Set(ByVal Value As Double)
            m_Gain = Value
        End Set
    End Property


    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Offset for Pen")> Public Property Offset() As Double
        Get
            Offset = m_Offset
        End Get
        Set(ByVal Value As Double)
            m_Offset = Value
        End Set
    End Property


    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Order for Pen in Trend")> Public Property TrendOrder() As Integer
        Get
            TrendOrder = m_TrendOrder
        End Get
        Set(ByVal Value As Integer)
            m_TrendOrder = Value
        End Set
    End Property

    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("The Stacked Chart to Place Pen")> Public Property StackedChartNumber() As Integer
        Get
            StackedChartNumber = m_StackedChartNumber
        End Get
        Set(ByVal Value As Integer)
            ' Any value below 1 becomes 1, so 0 or -3 both store as 1; there is no upper limit.
            If Value < 1 Then Value = 1
            m_StackedChartNumber = Value
        End Set
    End Property

    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Show the Y Axis Labels for this Pen additional in PercentOfPen scaling modes")> Public Property ShowYAxisLabels() As Boolean
        Get
            ShowYAxisLabels = m_ShowYAxisLabels
        End Get
        Set(ByVal Value As Boolean)
            m_ShowYAxisLabels = Value
        End Set
    End Property


    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Line Style of Pen")> Public Property LineStyle() As LineStyleTypes
        Get
            LineStyle = m_LineStyle
        End Get
        Set(ByVal Value As LineStyleTypes)
            m_LineStyle = Value
        End Set
    End Property


    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Line Depth for 3D of Pen")> Public Property LineDepthPercent() As Double
        Get
            LineDepthPercent = m_LineDepthPercent
        End Get
        Set(ByVal Value As Double)
            ' Clamped to 0 through 100, so 150 stores as 100 and -5 stores as 0.
            If Value < 0 Then Value = 0
            If Value > 100 Then Value = 100
            m_LineDepthPercent = Value
        End Set
    End Property


    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Line Border Style of Pen")> Public Property LineBorderStyle() As LineBorderStyleTypes
        Get
            LineBorderStyle = m_LineBorderStyle
        End Get
        Set(ByVal Value As LineBorderStyleTypes)
            m_LineBorderStyle = Value
        End Set
    End Property


    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Line Border Style Spacing Factor")> Public Property LineBorderStyleFactor() As Integer
        Get
            LineBorderStyleFactor = m_LineBorderStyleFactor
        End Get
        Set(ByVal Value As Integer)
            ' Clamped to 1 through 100, so 0 stores as 1 and 250 stores as 100.
            If Value < 1 Then Value = 1
            If Value > 100 Then Value = 100
            m_LineBorderStyleFactor = Value
        End Set
    End Property


    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Line Border Color of Pen")> Public Property LineBorderColor() As System.Drawing.Color
        Get
            LineBorderColor = m_LineBorderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_LineBorderColor = Value
        End Set
    End Property


    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Line Border Width of Pen")> Public Property LineBorderWidth() As Integer
        Get
            LineBorderWidth = m_LineBorderWidth
        End Get
        Set(ByVal Value As Integer)
            ' Clamped to 0 through 100; unlike the style factor, 0 is accepted here.
            If Value < 0 Then Value = 0
            If Value > 100 Then Value = 100
            m_LineBorderWidth = Value
        End Set
    End Property


    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Line Fill Color of Pen")> Public Property LineFillColor() As System.Drawing.Color
        Get
            LineFillColor = m_LineFillColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_LineFillColor = Value
        End Set
    End Property


    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Marker Style of Pen")> Public Property MarkerStyle() As MarkerStyleTypes
        Get
            MarkerStyle = m_MarkerStyle
        End Get
        Set(ByVal Value As MarkerStyleTypes)
            m_MarkerStyle = Value
        End Set
    End Property


    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Marker Size")> Public Property MarkerSize() As Double
        Get
            MarkerSize = m_MarkerSize
        End Get
        Set(ByVal Value As Double)
            m_MarkerSize = Value
        End Set
    End Property


    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Marker Border Color")> Public Property MarkerBorderColor() As System.Drawing.Color
        Get
            MarkerBorderColor = m_MarkerBorderColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_MarkerBorderColor = Value
        End Set
    End Property


    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Marker Fill Color")> Public Property MarkerFillColor() As System.Drawing.Color
        Get
            MarkerFillColor = m_MarkerFillColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_MarkerFillColor = Value
        End Set
    End Property


    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Show Values")> Public Property ShowValues() As Boolean
        Get
            ShowValues = m_ShowValues
        End Get
        Set(ByVal Value As Boolean)
            m_ShowValues = Value
        End Set
    End Property


    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Show/Hide Pen")> Public Property Visible() As Boolean
        Get
            Visible = m_Visible
        End Get
        Set(ByVal Value As Boolean)
            m_Visible = Value
        End Set
    End Property


    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("Format of Value Shown in Legend")> Public Property LegendValueFormat() As String
        Get
            LegendValueFormat = m_LegendValueFormat
        End Get
        Set(ByVal Value As String)
            m_LegendValueFormat = Value
        End Set
    End Property

    ''' <summary>
    ''' The Editor attribute makes the property grid open HistoryTagEditor for this property instead
    ''' of plain text entry.
    ''' </summary>
    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("History Tag for History Data"), _
    System.ComponentModel.Editor(GetType(HistoryTagEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property HistoryTag() As String
        Get
            HistoryTag = m_HistoryTag
        End Get
        Set(ByVal Value As String)
            m_HistoryTag = Value
        End Set
    End Property

    <System.ComponentModel.Category("OPC Systems"), System.ComponentModel.Description("History Statistic Processing")> Public Property HistoryStatProcessing() As TypeOfStatProcessTypes
        Get
            HistoryStatProcessing = m_HistoryStatProcessing
        End Get
        Set(ByVal Value As TypeOfStatProcessTypes)
            m_HistoryStatProcessing = Value
        End Set
    End Property


    'Creates a new variable MyClass as a Pen, based on Path
    Public Sub New(ByVal TagPath As String, ByVal NetworkNode As String)
        ' The parameters have the same names as the read-only properties, so the values go
        ' straight into the backing fields.
        m_TagPath = TagPath
        m_NetworkNode = NetworkNode

        ' These repeat the field initializers; Offset, the style settings and StackedChartNumber
        ' keep their initializer values.
        m_HighRange = 100
        m_LowRange = 0
        m_Gain = 1

    End Sub

    ''' <summary>
    ''' Leaves every field at its initializer, so TagPath and NetworkNode stay Nothing until saved
    ''' data is loaded through the other constructor.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Returns the tag path, which is Nothing for a pen made with the parameterless constructor.
    ''' </summary>
    Public Overrides Function ToString() As String
        ToString = m_TagPath
    End Function
    ''' <summary>
    ''' Reads one pen from keys that end in intIndex; with index 2 it reads "PenVersion2",
    ''' "TagPath2" and so on. Fields that the stored version does not include keep their
    ''' initializers, so data saved as version 2 loads with StackedChartNumber 1 and ShowYAxisLabels
    ''' False. Values go straight into the fields, so the setters' clamping is not applied on load.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext, ByVal intIndex As Integer)
        Dim intVal As Integer
        ' SerializationInfo throws if this key is missing, so the pen fails to load. A stored
        ' version of 0 or less skips every block below and leaves all the defaults.
        Dim VersionNumber As Integer = info.GetInt32("PenVersion" & intIndex)
        ' The version 1 block covers all fields except gain, offset, stacked chart number and
        ' Y-axis labels.
        If VersionNumber >= 1 Then 'Version 1
            m_TagPath = info.GetString("TagPath" & intIndex)
            m_NetworkNode = info.GetString("NetworkNode" & intIndex)
            m_Description = info.GetString("Description" & intIndex)
            m_Units = info.GetString("Units" & intIndex)
            m_HighRange = info.GetDouble("HighRange" & intIndex)
            m_LowRange = info.GetDouble("LowRange" & intIndex)
            m_TrendOrder = info.GetInt32("TrendOrder" & intIndex)
            ' CType from Integer to an enum does not check the value, so a stored number outside
            ' the members loads unchanged.
            intVal = info.GetInt32("LineStyle" & intIndex)
            m_LineStyle = CType(intVal, LineStyleTypes)

            m_LineDepthPercent = info.GetDouble("LineDepthPercent" & intIndex)
            intVal = info.GetInt32("LineBorderStyle" & intIndex)
            m_LineBorderStyle = CType(intVal, LineBorderStyleTypes)
            ' Loaded without the 1 to 100 clamp the property setter applies.
            m_LineBorderStyleFactor = info.GetInt32("LineBorderStyleFactor" & intIndex)
            ' Colors were saved as objects, so they are read back with GetValue and cast to Color.
            m_LineBorderColor = CType(info.GetValue("LineBorderColor" & intIndex, GetType(Color)), Color)
            m_LineBorderWidth = info.GetInt32("LineBorderWidth" & intIndex)
            m_LineFillColor = CType(info.GetValue("LineFillColor" & intIndex, GetType(Color)), Color)


            intVal = info.GetInt32("MarkerStyle" & intIndex)
            m_MarkerStyle = CType(intVal, MarkerStyleTypes)

            m_MarkerSize = info.GetDouble("MarkerSize" & intIndex)
            m_MarkerBorderColor = CType(info.GetValue("MarkerBorderColor" & intIndex, GetType(Color)), Color)
            m_MarkerFillColor = CType(info.GetValue("MarkerFillColor" & intIndex, GetType(Color)), Color)

            intVal = info.GetInt32("PenStyle" & intIndex)

            m_ShowValues = info.GetBoolean("ShowValues" & intIndex)

            m_Visible = info.GetBoolean("Visible" & intIndex)

            m_LegendValueFormat = info.GetString("LegendValueFormat" & intIndex)

            m_HistoryTag = info.GetString("HistoryTag" & intIndex)
            intVal = info.GetInt32("HistoryStatProcessing" & intIndex)
            m_HistoryStatProcessing = CType(intVal, TypeOfStatProcessTypes)
        End If

        ' Each later version only adds keys, so these checks run in order and a version 4 pen
        ' passes all of them.
        If VersionNumber >= 2 Then
            m_Gain = info.GetDouble("Gain" & intIndex)
            m_Offset = info.GetDouble("Offset" & intIndex)
        End If
        If VersionNumber >= 3 Then
            m_StackedChartNumber = info.GetInt32("StackedChartNumber" & intIndex)

        End If
        If VersionNumber >= 4 Then
            m_ShowYAxisLabels = info.GetBoolean("ShowYAxisLabels" & intIndex)
        End If
    End Sub

    ''' <summary>
    ''' Writes every field under names that end in intIndex. SerializationInfo throws when the same
    ''' name is added twice, so each pen written into one info needs a different index. The order of
    ''' the AddValue calls does not matter, because the reader looks values up by name.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext, ByVal intIndex As Integer)
        Dim intVal As Integer

        ' If a field is added, this number must be raised and a matching version check added to
        ' the loading constructor, or older data will be read for keys it does not have.
        Dim VersionNumber As Integer = 4 'Current Version
        info.AddValue("PenVersion" & intIndex, VersionNumber)

        info.AddValue("TagPath" & intIndex, m_TagPath)
        info.AddValue("NetworkNode" & intIndex, m_NetworkNode)
        info.AddValue("Description" & intIndex, m_Description)
        info.AddValue("Units" & intIndex, m_Units)
        info.AddValue("HighRange" & intIndex, m_HighRange)
        info.AddValue("LowRange" & intIndex, m_LowRange)
        info.AddValue("TrendOrder" & intIndex, m_TrendOrder)

        ' Enums are saved as their underlying integer, so Tube is written as 2.
        intVal = m_LineStyle
        info.AddValue("LineStyle" & intIndex, intVal)
        info.AddValue("LineDepthPercent" & intIndex, m_LineDepthPercent)

        intVal = m_LineBorderStyle
        info.AddValue("LineBorderStyle" & intIndex, intVal)
        info.AddValue("LineBorderStyleFactor" & intIndex, m_LineBorderStyleFactor)
        ' Color is saved as an object and read back with GetValue.
        info.AddValue("LineBorderColor" & intIndex, m_LineBorderColor)
        info.AddValue("LineBorderWidth" & intIndex, m_LineBorderWidth)
        info.AddValue("LineFillColor" & intIndex, m_LineFillColor)


        intVal = m_MarkerStyle
        info.AddValue("MarkerStyle" & intIndex, intVal)
        info.AddValue("MarkerSize" & intIndex, m_MarkerSize)
        info.AddValue("MarkerBorderColor" & intIndex, m_MarkerBorderColor)
        info.AddValue("MarkerFillColor" & intIndex, m_MarkerFillColor)

        info.AddValue("PenStyle" & intIndex, intVal)

        info.AddValue("ShowValues" & intIndex, m_ShowValues)

        info.AddValue("Visible" & intIndex, m_Visible)

        info.AddValue("LegendValueFormat" & intIndex, m_LegendValueFormat)

        info.AddValue("HistoryTag" & intIndex, m_HistoryTag)
        intVal = m_HistoryStatProcessing
        info.AddValue("HistoryStatProcessing" & intIndex, intVal)


        ' These are the version 2 keys, read back only when the stored version is at least 2.
        info.AddValue("Gain" & intIndex, m_Gain)
        info.AddValue("Offset" & intIndex, m_Offset)

        ' A version 3 key.
        info.AddValue("StackedChartNumber" & intIndex, m_StackedChartNumber)

        ' A version 4 key, the newest one this reader knows about.
        info.AddValue("ShowYAxisLabels" & intIndex, m_ShowYAxisLabels)
    End Sub


    ''' <summary>
    ''' Hidden from the property grid and never serialized, so it is 0 after loading until
    ''' SetCustomAxisId is called again.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> Friend ReadOnly Property CustomAxisId() As Integer
        Get
            Return m_CustomAxisId
        End Get
    End Property
    Private m_CustomAxisId As Integer
    Public Sub SetCustomAxisId(ByVal Value As Integer)
        m_CustomAxisId = Value
    End Sub

End Class

''' <summary>
''' Used through the Editor attribute on HistoryTag to replace plain text entry in the property
''' grid.
''' </summary>
Class HistoryTagEditor
    Inherits System.Drawing.Design.UITypeEditor
    ''' <summary>
    ''' Modal makes the grid show a button that opens a dialog, rather than a drop-down.
    ''' </summary>
    Public Overloads Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        Return System.Drawing.Design.UITypeEditorEditStyle.Modal
    End Function

    Public Overloads Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        ' Without a context, an edited instance or a service provider, no dialog can be shown, so
        ' the current value comes back unchanged.
        If context Is Nothing OrElse context.Instance Is Nothing OrElse provider Is Nothing Then Return value
        Dim editorService As System.Windows.Forms.Design.IWindowsFormsEditorService
        editorService = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
        ' The grid's editor service is needed to show the dialog; if it is missing, the value is
        ' left unchanged.
        If editorService Is Nothing Then Return value
        Dim EditingControl As New FormBrowseHistoryTag
        ' The dialog opens with the current tag already filled in; a value of Nothing leaves the
        ' text box empty.
        EditingControl.TextBoxHistoryTag.Text = CType(value, String)
        ' Only OK takes the text box contents as the new tag; Cancel or closing the dialog returns
        ' the original value.
        If editorService.ShowDialog(EditingControl) = DialogResult.OK Then
            EditValue = EditingControl.TextBoxHistoryTag.Text
        Else
            EditValue = value
        End If
        ' The form is disposed after the dialog closes, whichever result it had.
        EditingControl.Dispose()
    End Function
End Class
