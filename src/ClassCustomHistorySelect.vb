' Holds the options for a custom history query: an enable flag, whether date and time are
' included, an array of ClassCustomHistoryField definitions edited through CustomFieldEditor in
' the property grid, and a ReturnAllData default. The Boolean setters raise PropertyChanged; the
' field-array setter does not. Serialization is at version 2. It writes a field count and then
' asks each field to write itself with its index. Loading rebuilds each field from the same
' SerializationInfo using that index. ReturnAllData is only read from version 2 data, so version 1
' data leaves it False.
Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports System.Drawing.Design

<Serializable(), _
CategoryAttribute("OPC Systems"), _
DescriptionAttribute("CustomHistorySelect")> _
Public Class ClassCustomHistorySelect
    Implements System.Runtime.Serialization.ISerializable

#Region "Variable Declares"
    Private m_CustomHistoryEnable As Boolean = False
    Private m_CustomHistoryIncludeDateTime As Boolean = True
    ''' <summary>
    ''' A bound of -1 makes an empty array of length 0, not Nothing, so GetLength(0) works before
    ''' any fields are assigned.
    ''' </summary>
    Private m_CustomHistoryFieldsArray(-1) As ClassCustomHistoryField
    ''' <summary>
    ''' No initializer, so this starts False.
    ''' </summary>
    Private m_ReturnAllData As Boolean

    Public Event PropertyChanged(ByVal propertyName As String) 'Must be public for Serialization
#End Region

#Region " Properties "
    <System.ComponentModel.CategoryAttribute("OPC Systems"), _
    System.ComponentModel.DescriptionAttribute("Enable Custom History Selection, not supported for CSV Files.")> _
    Public Property CustomHistoryEnable() As Boolean
        Get
            Return m_CustomHistoryEnable
        End Get
        Set(ByVal value As Boolean)
            m_CustomHistoryEnable = value
            RaiseEvent PropertyChanged("CustomHistoryEnable")
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("OPC Systems"), _
    System.ComponentModel.DescriptionAttribute("Include Date and Time in Custom History Selection")> _
    Public Property CustomHistoryIncludeDateTime() As Boolean
        Get
            Return m_CustomHistoryIncludeDateTime
        End Get
        Set(ByVal value As Boolean)
            m_CustomHistoryIncludeDateTime = value
            RaiseEvent PropertyChanged("CustomHistoryIncludeDateTime")
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("OPC Systems"), _
    System.ComponentModel.DescriptionAttribute("Field Definintions for Custom History Selection, not supported for CSV Files."), _
    Editor(GetType(CustomFieldEditor), GetType(UITypeEditor))> _
    Public Property CustomHistoryFields() As ClassCustomHistoryField()
        Get
            Return Me.m_CustomHistoryFieldsArray
        End Get
        Set(ByVal value As ClassCustomHistoryField())
            ' The caller's array is stored by reference and no PropertyChanged event is raised for
            ' this property.
            Me.m_CustomHistoryFieldsArray = value
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("OPC Systems"), _
    System.ComponentModel.DescriptionAttribute("Set the default of Returning All Data without Averaging")> _
    Public Property ReturnAllData() As Boolean
        Get
            Return m_ReturnAllData
        End Get
        Set(ByVal value As Boolean)
            m_ReturnAllData = value
            RaiseEvent PropertyChanged("ReturnAllData")
        End Set
    End Property

#End Region

    Public Overrides Function ToString() As String
        ' Only the enable flag is reflected in the text.
        If Me.m_CustomHistoryEnable Then
            Return "Custom History Enabled"
        End If
        Return "Custom History Disabled"
    End Function

#Region " Initialize and Serialization "
    Public Sub New()

    End Sub

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Dim VersionNumber As Integer = info.GetInt32("CustomHistorySelectVersionNumber")

        If VersionNumber >= 1 Then
            m_CustomHistoryEnable = info.GetBoolean("CustomHistoryEnable")
            m_CustomHistoryIncludeDateTime = info.GetBoolean("CustomHistoryIncludeDateTime")
            ' The array is reset to empty so the loop below can grow it one slot at a time.
            ReDim m_CustomHistoryFieldsArray(-1)
            Dim FieldCount As Integer = info.GetInt32("CustomHistoryFieldCount")
            For ThisIndex As Integer = 0 To FieldCount - 1
                ' Each field is constructed from the shared SerializationInfo, passing the same
                ' index that GetObjectData passed when writing it.
                Dim DefinedField As ClassCustomHistoryField = New ClassCustomHistoryField(info, context, ThisIndex)
                ' ReDim Preserve to the current length raises the upper bound by one. For example,
                ' length 0 becomes bounds 0 to 0 (length 1), so ThisIndex is always the newly
                ' added last slot.
                ReDim Preserve m_CustomHistoryFieldsArray(m_CustomHistoryFieldsArray.GetLength(0))
                m_CustomHistoryFieldsArray(ThisIndex) = DefinedField
            Next ThisIndex
        End If

        ' Version 1 data has no ReturnAllData entry; reading it unconditionally would throw, so it
        ' is read only from version 2 onward.
        If VersionNumber >= 2 Then
            m_ReturnAllData = info.GetBoolean("ReturnAllData")
        End If
    End Sub

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' Version 2 marks the addition of ReturnAllData.
        Dim VersionNumber As Integer = 2 'Update when made incompatible with older versions
        info.AddValue("CustomHistorySelectVersionNumber", VersionNumber)

        '************** ADD NEW ITEMS BELOW ***********************
        info.AddValue("CustomHistoryEnable", m_CustomHistoryEnable)                     'Added Version 1
        info.AddValue("CustomHistoryIncludeDateTime", m_CustomHistoryIncludeDateTime)
        ' The count is written before the fields so the constructor knows how many indexed fields
        ' to rebuild.
        info.AddValue("CustomHistoryFieldCount", m_CustomHistoryFieldsArray.GetLength(0))
        For ThisIndex As Integer = 0 To m_CustomHistoryFieldsArray.GetLength(0) - 1
            ' Each field writes its own entries, distinguished by ThisIndex, into the same info.
            m_CustomHistoryFieldsArray(ThisIndex).GetObjectData(info, context, ThisIndex)
        Next ThisIndex
        '************ BUMP VERSION IF ADD NON-OPTIONAL ENTRIES ABOVE *****************
        info.AddValue("ReturnAllData", m_ReturnAllData)                                 'Added Version 2
        '************** ADD NEW ITEMS ABOVE ***********************
    End Sub
#End Region

End Class 'ClassCustomHistorySelect
