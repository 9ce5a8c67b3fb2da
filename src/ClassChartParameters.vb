Imports System.Runtime.Serialization

''' <summary>
''' Holds every user-changeable appearance setting of a trend control, saved and loaded through
''' ISerializable with a version number.
''' </summary>
<Serializable()> _
Friend Class ClassChartParameters
    Implements ISerializable

    ''' <summary>
    ''' Raised with the child's own property name whenever any WithEvents child settings object
    ''' reports a change.
    ''' </summary>
    Public Event PropertyChanged(ByVal propertyName As String)
    '------------------------------------------------------------------------
    ' ClassChartParamter contains all parameters that a user might change 
    ' relating to the appearance of a trend control.  
    '
    ' Warning: You will need check for older depreciated versions in the
    '           New Constructor if any changes are made
    '-------------------------------------------------------------------------

    Private WithEvents m_ChartRates As ClassChartRates
    ''' <summary>
    ''' Pens are not WithEvents, so changes inside a pen do not raise PropertyChanged here.
    ''' </summary>
    Private m_PensArray() As ClassPen
    Private WithEvents m_Margins As ClassChartMargins
    Private WithEvents m_YAxis As ClassYAxis
    Private WithEvents m_XAxis As ClassXAxis
    Private WithEvents m_Header As ClassChartHeader
    Private m_MultiLineMode As MultiLineModeTypes
    Private WithEvents m_Legend As ClassChartLegend
    Private WithEvents m_Walls As ClassChartWalls
    Private WithEvents m_Limits As ClassChartLimits
    Private WithEvents m_MissingDataAppearance As ClassMissingDataAppearance
    Private WithEvents m_Toolbar As ClassChartToolbar
    Private WithEvents m_DataGrid As ClassChartDataGrid
    Private WithEvents m_Views As ClassChartViews
    Private WithEvents m_CustomHistorySelect As ClassCustomHistorySelect

    Public Property ChartRates() As ClassChartRates
        Get
            Return m_ChartRates
        End Get
        Set(ByVal Value As ClassChartRates)
            m_ChartRates = Value
        End Set
    End Property

    Public Property Pens() As ClassPen()
        Get
            Return m_PensArray
        End Get
        Set(ByVal Value As ClassPen())
            m_PensArray = Value
        End Set
    End Property

    Public Property ChartMargins() As ClassChartMargins
        Get
            Return m_Margins
        End Get
        Set(ByVal Value As ClassChartMargins)
            m_Margins = Value
        End Set
    End Property

    Public Property YAxis() As ClassYAxis
        Get
            Return m_YAxis
        End Get
        Set(ByVal Value As ClassYAxis)
            m_YAxis = Value
        End Set
    End Property

    Public Property XAxis() As ClassXAxis
        Get
            Return m_XAxis
        End Get
        Set(ByVal Value As ClassXAxis)
            m_XAxis = Value
        End Set
    End Property

    Public Property Header() As ClassChartHeader
        Get
            Return m_Header
        End Get
        Set(ByVal Value As ClassChartHeader)
            m_Header = Value
        End Set
    End Property

    Public Property MultiLineMode() As MultiLineModeTypes
        Get
            Return m_MultiLineMode
        End Get
        Set(ByVal Value As MultiLineModeTypes)
            m_MultiLineMode = MultiLineModeTypes.Series
        End Set
    End Property

    Public Property Legend() As ClassChartLegend
        Get
            Return m_Legend
        End Get
        Set(ByVal Value As ClassChartLegend)
            m_Legend = Value
        End Set
    End Property

    Public Property Walls() As ClassChartWalls
        Get
            Return m_Walls
        End Get
        Set(ByVal Value As ClassChartWalls)
            m_Walls = Value
        End Set
    End Property

    Public Property Limits() As ClassChartLimits
        Get
            Return m_Limits
        End Get
        Set(ByVal Value As ClassChartLimits)
            m_Limits = Value
        End Set
    End Property

    Public Property MissingDataAppearance() As ClassMissingDataAppearance
        Get
            Return m_MissingDataAppearance
        End Get
        Set(ByVal value As ClassMissingDataAppearance)
            m_MissingDataAppearance = value
        End Set
    End Property

    Public Property Toolbar() As ClassChartToolbar
        Get
            Return m_Toolbar
        End Get
        Set(ByVal value As ClassChartToolbar)
            m_Toolbar = value
        End Set
    End Property

    Public Property DataGrid() As ClassChartDataGrid
        Get
            Return m_DataGrid
        End Get
        Set(ByVal value As ClassChartDataGrid)
            m_DataGrid = value
        End Set
    End Property

    Public Property Views() As ClassChartViews
        Get
            Return m_Views
        End Get
        Set(ByVal value As ClassChartViews)
            m_Views = value
        End Set
    End Property

    Public Property CustomHistorySelect() As ClassCustomHistorySelect
        Get
            Return m_CustomHistorySelect
        End Get
        Set(ByVal value As ClassCustomHistorySelect)
            m_CustomHistorySelect = value
        End Set
    End Property

    Public Sub New()
        'If you update this, you must update the Serializable Constructor, too
        ReDim m_PensArray(-1)

        m_ChartRates = New ClassChartRates
        m_Margins = New ClassChartMargins
        m_YAxis = New ClassYAxis
        m_XAxis = New ClassXAxis
        m_Header = New ClassChartHeader
        m_Legend = New ClassChartLegend
        m_Walls = New ClassChartWalls
        m_Limits = New ClassChartLimits
        m_MissingDataAppearance = New ClassMissingDataAppearance
        m_Toolbar = New ClassChartToolbar
        m_DataGrid = New ClassChartDataGrid
        m_Views = New ClassChartViews
        m_CustomHistorySelect = New ClassCustomHistorySelect
    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ReDim m_PensArray(-1)

        ' The version gates which entries exist. When it is below 1, only the pen array and
        ' CustomHistorySelect are set, and every other member stays Nothing.
        Dim ParamVersionNumber As Integer = info.GetInt32("ParametersVersionNumber")
        If ParamVersionNumber >= 1 Then
            m_ChartRates = CType(info.GetValue("ChartRates", GetType(ClassChartRates)), ClassChartRates)

            ReDim m_PensArray(-1)
            Dim PenCount As Integer = info.GetInt32("PenCount")
            Dim PenIndex As Integer
            Dim NewPen As ClassPen
            ' Each pen reads its own entries keyed by its index. The array grows by one element
            ' per pass, so index PenIndex is always the last slot. A PenCount of 0 leaves the array
            ' empty.
            For PenIndex = 0 To PenCount - 1 'Read the pens out of the file and add them to the ParameterPen array 
                NewPen = New ClassPen(info, context, PenIndex)
                ReDim Preserve m_PensArray(m_PensArray.GetLength(0)) 'add one element to the Pen array
                m_PensArray(PenIndex) = NewPen
            Next PenIndex
            m_Margins = CType(info.GetValue("ChartMargins", GetType(ClassChartMargins)), ClassChartMargins)

            m_YAxis = CType(info.GetValue("YAxis", GetType(ClassYAxis)), ClassYAxis)
            m_XAxis = CType(info.GetValue("XAxis", GetType(ClassXAxis)), ClassXAxis)
            m_Header = CType(info.GetValue("ChartHeader", GetType(ClassChartHeader)), ClassChartHeader)
            m_Legend = CType(info.GetValue("ChartLegend", GetType(ClassChartLegend)), ClassChartLegend)

            ' MultiLineMode is not read from the file and is always set to Series on load.
            m_MultiLineMode = MultiLineModeTypes.Series

            m_Walls = CType(info.GetValue("ChartWalls", GetType(ClassChartWalls)), ClassChartWalls)

            m_Limits = CType(info.GetValue("ChartLimits", GetType(ClassChartLimits)), ClassChartLimits)

            m_MissingDataAppearance = CType(info.GetValue("MissingDataAppearance", GetType(ClassMissingDataAppearance)), ClassMissingDataAppearance)

            m_Toolbar = CType(info.GetValue("ChartToolbar", GetType(ClassChartToolbar)), ClassChartToolbar)

            m_DataGrid = CType(info.GetValue("ChartDataGrid", GetType(ClassChartDataGrid)), ClassChartDataGrid)

            m_Views = CType(info.GetValue("ChartViews", GetType(ClassChartViews)), ClassChartViews)

        End If

        ' Version 1 files have no CustomHistorySelect entry, so a default one is created instead.
        If ParamVersionNumber >= 2 Then 'the customhistoryselect has been added in version 2
            m_CustomHistorySelect = CType(info.GetValue("CustomHistorySelect", GetType(ClassCustomHistorySelect)), ClassCustomHistorySelect)
        Else 'For older versions setup default custom fields.
            m_CustomHistorySelect = New ClassCustomHistorySelect
        End If

    End Sub

    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        Dim MultiLineModeValue As Integer
        Dim PenIndex As Integer
        ' Raise this and add a matching version branch in the deserializing constructor whenever
        ' an entry is added. Key names here must match the ones read there.
        Dim ParamVersionNumber As Integer = 2
        info.AddValue("ParametersVersionNumber", ParamVersionNumber)
        info.AddValue("ChartRates", m_ChartRates)

        ' PenCount must be written so the constructor knows how many indexed pens to read back.
        ' Every element must be non-Nothing, because each one is asked to write its own data.
        info.AddValue("PenCount", m_PensArray.GetLength(0))
        For PenIndex = 0 To m_PensArray.GetLength(0) - 1 'go through all of the pens in the array
            m_PensArray(PenIndex).GetObjectData(info, context, PenIndex) 'and store them in the file
        Next PenIndex
        info.AddValue("Pens", m_PensArray)
        info.AddValue("ChartMargins", m_Margins)

        info.AddValue("YAxis", m_YAxis)
        info.AddValue("XAxis", m_XAxis)
        info.AddValue("ChartHeader", m_Header)
        info.AddValue("ChartLegend", m_Legend)

        ' The enum is stored as its Integer value.
        MultiLineModeValue = m_MultiLineMode
        info.AddValue("MultiLineMode", MultiLineModeValue)

        info.AddValue("ChartWalls", m_Walls)

        info.AddValue("ChartLimits", m_Limits)

        info.AddValue("MissingDataAppearance", m_MissingDataAppearance)

        info.AddValue("ChartToolbar", m_Toolbar)

        info.AddValue("ChartDataGrid", m_DataGrid)

        info.AddValue("ChartViews", m_Views)

        info.AddValue("CustomHistorySelect", m_CustomHistorySelect)

    End Sub

    ''' <summary>
    ''' Because the children are WithEvents fields, assigning a new object through a property moves
    ''' these handlers to it. Events from the replaced object are no longer forwarded.
    ''' </summary>
    Private Sub m_Margins_PropertyChanged(ByVal propertyName As String) Handles m_Margins.PropertyChanged
        RaiseEvent PropertyChanged(propertyName)
    End Sub

    Private Sub m_ChartRates_PropertyChanged(ByVal propertyName As String) Handles m_ChartRates.PropertyChanged
        RaiseEvent PropertyChanged(propertyName)
    End Sub

    Private Sub m_YAxis_PropertyChanged(ByVal propertyName As String) Handles m_YAxis.PropertyChanged
        RaiseEvent PropertyChanged(propertyName)
    End Sub

    Private Sub m_XAxis_PropertyChanged(ByVal propertyName As String) Handles m_XAxis.PropertyChanged
        RaiseEvent PropertyChanged(propertyName)
    End Sub

    Private Sub m_Header_PropertyChanged(ByVal propertyName As String) Handles m_Header.PropertyChanged
        RaiseEvent PropertyChanged(propertyName)
    End Sub

    Private Sub m_Legend_PropertyChanged(ByVal propertyName As String) Handles m_Legend.PropertyChanged
        RaiseEvent PropertyChanged(propertyName)
    End Sub

    Private Sub m_Walls_PropertyChanged(ByVal propertyName As String) Handles m_Walls.PropertyChanged
        RaiseEvent PropertyChanged(propertyName)
    End Sub

    Private Sub m_Limits_PropertyChanged(ByVal propertyName As String) Handles m_Limits.PropertyChanged
        RaiseEvent PropertyChanged(propertyName)
    End Sub

    Private Sub m_MissingDataAppearance_PropertyChanged(ByVal propertyName As String) Handles m_MissingDataAppearance.PropertyChanged
        RaiseEvent PropertyChanged(propertyName)
    End Sub

    Private Sub m_Toolbar_PropertyChanged(ByVal propertyName As String) Handles m_Toolbar.PropertyChanged
        RaiseEvent PropertyChanged(propertyName)
    End Sub

    Private Sub m_DataGrid_PropertyChanged(ByVal propertyName As String) Handles m_DataGrid.PropertyChanged
        RaiseEvent PropertyChanged(propertyName)
    End Sub

    Private Sub m_Views_PropertyChanged(ByVal propertyName As String) Handles m_Views.PropertyChanged
        RaiseEvent PropertyChanged(propertyName)
    End Sub

    Private Sub m_CustomHistorySelect_PropertyChanged(ByVal propertyName As String) Handles m_CustomHistorySelect.PropertyChanged
        RaiseEvent PropertyChanged(propertyName)
    End Sub
End Class

Friend Class PenEditor
    Inherits System.Drawing.Design.UITypeEditor
    ' This editor requires a WindowsFormsEditorService, which is provided in 
    ' the provider argument to the EditValue method within a context.  
    ' This is a very common pattern with Windows Forms type editors.  

    Public Overloads Overrides Function GetEditStyle( _
            ByVal context As System.ComponentModel.ITypeDescriptorContext) _
             As System.Drawing.Design.UITypeEditorEditStyle
        Return System.Drawing.Design.UITypeEditorEditStyle.Modal
    End Function

    Public Overloads Overrides Function EditValue( _
            ByVal context As System.ComponentModel.ITypeDescriptorContext, _
            ByVal provider As System.IServiceProvider, _
            ByVal value As Object) _
             As Object
        ' Without a design-time context or service provider, the value is returned unchanged.
        If context Is Nothing OrElse context.Instance Is Nothing OrElse provider Is Nothing Then
            Return value
        End If

        Dim editorService As System.Windows.Forms.Design.IWindowsFormsEditorService = _
        DirectCast(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
        If editorService Is Nothing Then
            Return value
        End If

        Dim form As New FormBrowseTrendPoints
        ' The value must be a ClassPen array or Nothing for this cast to succeed.
        form.Pens = CType(value, ClassPen())
        form.RefreshPenList()
        Dim RetArray() As ClassPen
        ' Cancelling the dialog returns the original value, so nothing is changed.
        If editorService.ShowDialog(form) = System.Windows.Forms.DialogResult.OK Then
            RetArray = form.Pens
            ' The returned array always has one more element than the form's Pens, and the last
            ' element is a new ClassPen built here.
            ReDim Preserve RetArray(RetArray.GetLength(0))
            RetArray(RetArray.GetLength(0) - 1) = New ClassPen("FromPenEditor", "")
            Return RetArray ' update object value
        Else
            Return value
        End If

    End Function

End Class

'This class prevents the System.Object error from occurring while being used at the DesignTime.
Public Class PensTypeConverter
    Inherits System.ComponentModel.TypeConverter

    Public Overrides Function GetPropertiesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overrides Function GetProperties(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal value As Object, ByVal attributes() As System.Attribute) As System.ComponentModel.PropertyDescriptorCollection
        ' The properties always come from the ClassPen type, whatever the value passed in.
        Return System.ComponentModel.TypeDescriptor.GetProperties(GetType(ClassPen))
    End Function

End Class

Friend Class CustomFieldEditor
    Inherits System.Drawing.Design.UITypeEditor
    ' This editor requires a WindowsFormsEditorService, which is provided in 
    ' the provider argument to the EditValue method within a context.  
    ' This is a very common pattern with Windows Forms type editors.  

    Public Overloads Overrides Function GetEditStyle( _
            ByVal context As System.ComponentModel.ITypeDescriptorContext) _
             As System.Drawing.Design.UITypeEditorEditStyle
        Return System.Drawing.Design.UITypeEditorEditStyle.Modal
    End Function

    Public Overloads Overrides Function EditValue( _
            ByVal context As System.ComponentModel.ITypeDescriptorContext, _
            ByVal provider As System.IServiceProvider, _
            ByVal value As Object) _
             As Object
        If context Is Nothing OrElse context.Instance Is Nothing OrElse provider Is Nothing Then
            Return value
        End If

        Dim editorService As System.Windows.Forms.Design.IWindowsFormsEditorService = _
        DirectCast(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
        If editorService Is Nothing Then
            Return value
        End If

        Dim form As New FormCustomHistoryFields
        ' The value must be a ClassCustomHistoryField array or Nothing for this cast to succeed.
        form.Fields = CType(value, ClassCustomHistoryField())
        form.RefreshFieldList()
        If editorService.ShowDialog(form) = System.Windows.Forms.DialogResult.OK Then
            ' The form's array is returned as it is, with no element added.
            Return form.Fields ' update object value
        Else
            Return value
        End If
    End Function

End Class

Public Class ChartFileNameEditor
    Inherits System.Windows.Forms.Design.FileNameEditor

    Protected Overrides Sub InitializeDialog( _
        ByVal openFileDialog As System.Windows.Forms.OpenFileDialog)
        With openFileDialog
            ' A name that does not exist yet can be entered, so the dialog can also pick a new
            ' configuration file.
            .CheckFileExists = False
            .ShowReadOnly = False
            .Title = "OPC Trend Chart Configurations"
            .Filter = "Chart Files|*.chart|All Files|*.*"
            ' FilterIndex is 1-based, so this selects the .chart filter.
            .FilterIndex = 1
        End With
    End Sub
End Class

<Serializable()> _
<System.ComponentModel.Description("Chart Rates")> _
<System.ComponentModel.Category("OPC Systems")> _
Public Class ClassChartRates
    Implements ISerializable

    '------------------------------------------------------------------------
    ' ClassChartRates contains the sample rate, time frame and update rate of a trend.
    '
    ' Warning: You will need check for older depreciated versions in the
    '           New Constructor if any changes are made
    '-------------------------------------------------------------------------

    Public Event PropertyChanged(ByVal propertyName As String)

    Private m_SampleRate As Double '1 second is the default
    Private m_TimeFrame As Double '600 seconds is the default
    Private m_UpdateRate As Double 'Notice this is different than the Chart TimerInterval of 50 Millisenconds

    <System.ComponentModel.Description("Trend Window Sample Rate in Seconds (Note: Fastest rate is 0.0000001 seconds.  The maximum number of samples is 3600.)")> _
<System.ComponentModel.Category("OPC Systems")> _
    Public Property SampleRate() As Double
        Get
            Return m_SampleRate
        End Get

        Set(ByVal Value As Double)
            'Do a simple error check before saving data
            If Value < 0.0000001 Then 'the fastest rate
                Value = 0.0000001 'the fastest that we have
            End If
            'You should not be able to take more than 3600 samples in a trend
            '--- Added this check because the trend broke when the number of samples went over 3600 ----
            If (TimeFrame / Value) <= 3600 Then
                'If you get a new value then fire the change event
                Dim Changed As Boolean = False
                ' The change event fires only for a new value, but the UpdateRate is recomputed
                ' either way.
                If Not Value = m_SampleRate Then
                    Changed = True
                End If

                m_SampleRate = Value

                If Changed Then 'Fire change event 
                    RaiseEvent PropertyChanged("SampleRate")
                End If

                'update UpdateRate as trend becomes more full, incrementally reduce update rate
                Dim NumberOfSamples As Integer = CInt(TimeFrame / SampleRate)
                ' The update rate is one second per 100 samples, rounded with CInt's banker's
                ' rounding. For example, 600 s / 1 s gives 600 samples and an UpdateRate of 6,
                ' while 250 samples gives 2.5, which rounds to 2.
                Dim TempUpdateRate As Integer = CInt(NumberOfSamples / 100.0)

                ' TempUpdateRate is an Integer, so this test only catches 0 or less. A 0 is then
                ' raised to the 0.01 floor by the UpdateRate setter. For example, 10 s / 1 s gives
                ' 10 samples, 0.1 rounds to 0, and UpdateRate becomes 0.01.
                If TempUpdateRate < 0.01 Then
                    TempUpdateRate = 0
                End If

                ' Assigning through the property applies its 0.01 floor, and it raises UpdateRate
                ' after the SampleRate event.
                UpdateRate = TempUpdateRate 'notice this does not directly effect the m_UpdateRate

            End If

        End Set
    End Property
    <System.ComponentModel.Category("OPC Systems")> _
    <System.ComponentModel.Description("Trend Window Time Frame in Seconds (Note: The maximum number of samples is 3600.)")> _
    Public Property TimeFrame() As Double
        Get
            Return m_TimeFrame
        End Get

        Set(ByVal Value As Double)
            'Do a simple error check before saving data
            If Value < 0.0000001 Then 'the fastest rate
                Value = 0.0000001 'the fastest that we have
            End If
            'You should not be able to take more than 3600 samples in a trend
            If ((Value / SampleRate) <= 3600) Then

                Dim Changed As Boolean = False
                If Not Value = m_TimeFrame Then
                    Changed = True
                End If

                m_TimeFrame = Value

                If Changed Then 'Fire change event 
                    RaiseEvent PropertyChanged("TimeFrame")
                End If

                'update UpdateRate as trend becomes more full, incrementally reduce update rate
                Dim NumberOfSamples As Integer = CInt(TimeFrame / SampleRate)
                Dim TempUpdateRate As Integer = CInt(NumberOfSamples / 100.0)

                If TempUpdateRate < 0.01 Then
                    TempUpdateRate = 0
                End If

                ' Assigning through the property applies its 0.01 floor, and it raises UpdateRate
                ' after the TimeFrame event.
                UpdateRate = TempUpdateRate 'notice this does not directly effect the m_UpdateRate
            End If

        End Set
    End Property

    <System.ComponentModel.Description("Trend Window Update Rate in Seconds")> _
    <System.ComponentModel.Category("OPC Systems")> _
    Public Property UpdateRate() As Double
        Get
            Return m_UpdateRate
        End Get

        Set(ByVal Value As Double)
            'Do a simple error check before saving data
            If Value < 0.01 Then
                Value = 0.01
            End If
            m_UpdateRate = Value
            ' Raised on every assignment, even when the value is unchanged, so each SampleRate or
            ' TimeFrame change also produces an UpdateRate event.
            RaiseEvent PropertyChanged("UpdateRate")
        End Set
    End Property

    Public Overrides Function ToString() As String 'Used for testing data
        ' For example, "600 Second Chart with 1 Second Sample Rate".
        Return m_TimeFrame.ToString + " Second Chart with " + m_SampleRate.ToString + " Second Sample Rate"
    End Function

    Public Sub New()
        ' These defaults agree with the derived rule: 600 s / 1 s is 600 samples, and 600 / 100
        ' gives an UpdateRate of 6.
        m_SampleRate = 1 'If you update this, you must update the Serializable Constructor, too
        m_TimeFrame = 600
        m_UpdateRate = 6
    End Sub

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Defaults are set first so they remain if the stored version is below 1.
        m_SampleRate = 1
        m_TimeFrame = 600
        m_UpdateRate = 6
        Dim ParameterVersionNumber As Integer = info.GetInt32("ChartRatesVersionNumber")
        ' Stored values are copied into the fields directly, so the setters' clamping and
        ' 3600-sample check are not reapplied to loaded data.
        If ParameterVersionNumber >= 1 Then
            m_SampleRate = info.GetDouble("SampleRate")
            m_TimeFrame = info.GetDouble("TimeFrame")
            m_UpdateRate = info.GetDouble("UpdateRate")
        End If

    End Sub

    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        ' Written before the values; the constructor reads it first to decide what to load.
        Dim ParameterVersionNumber As Integer = 1
        info.AddValue("ChartRatesVersionNumber", ParameterVersionNumber)

        info.AddValue("SampleRate", m_SampleRate)
        info.AddValue("TimeFrame", m_TimeFrame)
        info.AddValue("UpdateRate", m_UpdateRate)

    End Sub

End Class
