' Holds the show/hide flag and font for a chart's data grid, and raises PropertyChanged whenever
' either setter runs. The event names ("DataGridVisible", "DataGridFont") are the same strings
' used as serialization keys, not the property names. Serialization is custom: GetObjectData
' writes a version number first and then both values. The protected constructor reads that version
' and restores the values only when it is at least 1; otherwise the field defaults remain.
Imports System.ComponentModel

<Serializable(), _
CategoryAttribute("OPC Systems"), _
DescriptionAttribute("Data Grid")> _
Public Class ClassChartDataGrid
    Implements System.Runtime.Serialization.ISerializable

#Region "Variable Declares"
    Private m_Visible As Boolean = False
    ''' <summary>
    ''' Default font is generic sans serif, 8 point, regular; a new instance, or data with version
    ''' below 1, keeps this font.
    ''' </summary>
    Private m_Font As System.Drawing.Font = New Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 8, System.Drawing.FontStyle.Regular)

    Public Event PropertyChanged(ByVal propertyName As String) 'Must be public for Serialization
#End Region

#Region "Properties"
    <System.ComponentModel.CategoryAttribute("OPC Systems"), _
    System.ComponentModel.DescriptionAttribute("Display Data Grid")> _
    Public Property Visible() As Boolean
        Get
            Return m_Visible
        End Get
        Set(ByVal value As Boolean)
            m_Visible = value
            ' The setter raises the event even when the new value equals the old one.
            RaiseEvent PropertyChanged("DataGridVisible")
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("OPC Systems"), _
    System.ComponentModel.DescriptionAttribute("Font of Data Grid")> _
    Public Property Font() As Drawing.Font
        Get
            Return m_Font
        End Get
        Set(ByVal value As Drawing.Font)
            m_Font = value
            RaiseEvent PropertyChanged("DataGridFont")
        End Set
    End Property
#End Region

    Public Overrides Function ToString() As String
        ' The grid is summarised by its font text alone; the visible flag is not shown.
        Return m_Font.ToString
    End Function

#Region "Initialize and Serialization"
    Public Sub New()

    End Sub

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' GetInt32 throws a SerializationException if the key is absent, so the version key must
        ' always be written by GetObjectData.
        Dim VersionNumber As Integer = info.GetInt32("ChartDataGridVersionNumber")

        If VersionNumber >= 1 Then
            m_Visible = info.GetBoolean("DataGridVisible")
            ' The font is read back as an object of type Font, matching the object stored by
            ' AddValue in GetObjectData.
            m_Font = CType(info.GetValue("DataGridFont", GetType(System.Drawing.Font)), System.Drawing.Font)
        End If
    End Sub

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        Dim VersionNumber As Integer = 1 'Update when made incompatible with older versions
        info.AddValue("ChartDataGridVersionNumber", VersionNumber)

        '************** ADD NEW ITEMS BELOW ***********************
        info.AddValue("DataGridVisible", m_Visible)                 'Added Version 1
        ' Key strings here must stay identical to those read in the deserialization constructor,
        ' or loading fails.
        info.AddValue("DataGridFont", m_Font)                       'Added Version 1
        '************** ADD NEW ITEMS ABOVE ***********************
    End Sub
#End Region

End Class 'ClassChartDataGrid
