Imports System.Runtime.Serialization
Imports System.ComponentModel

''' <summary>
''' Represents a custom field and allows user to specify a field history selection string
''' </summary>
<Serializable(), DefaultProperty("FieldName")> _
Public Class ClassCustomHistoryField

    ''' <summary>
    ''' Storage for FieldName Property
    ''' </summary>
    Private m_FieldName As String


    ''' <summary>
    ''' Storage for ComparisonType Property
    ''' </summary>
    Private m_ComparisonType As ComparisonTypes

    ''' <summary>
    ''' Storage for Description Property
    ''' </summary>
    Private m_Description As String

    ''' <summary>
    ''' Storage for Default Value Property
    ''' </summary>
    Private m_DefaultValue As String

    ''' <summary>
    ''' Name of field which will be used in History Selection
    ''' </summary>
    <CategoryAttribute("OPC Systems"), _
    Description("Field Name for Custom Field History")> Public Property FieldName() As String
        Get
            Return m_FieldName
        End Get
        Set(ByVal value As String)
            m_FieldName = value
        End Set
    End Property

    ''' <summary>
    ''' Type of comparison to be shown in History Selection PopUp
    ''' </summary>
    <CategoryAttribute("OPC Systems"), _
    Description("Comparison Type for Custom Field History")> Public Property ComparisonType() As ComparisonTypes
        Get
            Return m_ComparisonType
        End Get
        Set(ByVal value As ComparisonTypes)
            m_ComparisonType = value
        End Set
    End Property

    ''' <summary>
    ''' Description to be displayed in History Selection PopUp
    ''' </summary>
    <CategoryAttribute("OPC Systems"), _
    Description("Description to display in History Selection for Custom Field History")> Public Property Description() As String
        Get
            Return m_Description
        End Get
        Set(ByVal value As String)
            m_Description = value
        End Set
    End Property

    ''' <summary>
    ''' Default Value for Custom Field, Will get returned as part of Custom Field
    ''' </summary>
    <CategoryAttribute("OPC Systems"), Description("Default Value in History Selection for Custom Field History")> _
    Public Property DefaultValue() As String
        Get
            Return m_DefaultValue
        End Get
        Set(ByVal value As String)
            m_DefaultValue = value
        End Set
    End Property


    ''' <summary>
    ''' Function to display class in OPC Trend Control's collection editor.
    ''' </summary>
    Overrides Function ToString() As String
        ' Returns the field name, comparison and default value for display in OPC Trend Control's collection editor dialog.
        Return m_FieldName & " with " & GetComparisonSymbol() & " " & m_DefaultValue
    End Function


    ''' <summary>
    ''' Creates a new ClassCustomHistoryField instance.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Serialization constructor use to deserialize class object.
    ''' </summary>
    Public Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext, ByVal intIndex As Integer)

        Dim intVersion As Integer

        Dim intData As Integer

        ' Every key is suffixed with intIndex so that several fields can share one
        ' SerializationInfo. The index must match the one used in GetObjectData.
        ' GetInt32 throws SerializationException when the key is absent, so a field that was
        ' never saved cannot be loaded.
        intVersion = info.GetInt32("CustomHistoryFieldVersion" & CStr(intIndex))

        'Try to read original version
        If intVersion >= 1 Then
            ' Data with version 0 or lower leaves the name and description as Nothing and the
            ' comparison as EqualTo.
            m_FieldName = info.GetString("CustomHistoryFieldName" & CStr(intIndex))
            intData = info.GetInt32("CustomHistoryComparisonType" & CStr(intIndex))
            m_ComparisonType = CType(intData, ComparisonTypes)
            m_Description = info.GetString("CustomHistoryDescription" & CStr(intIndex))
        End If

        'Version 2
        If intVersion >= 2 Then
            ' Version 1 data has no default value, so m_DefaultValue stays Nothing and
            ' ToString shows nothing after the symbol.
            m_DefaultValue = info.GetString("CustomHistoryDefaultValue" & CStr(intIndex))
        End If


    End Sub

    ''' <summary>
    ''' Method for saving the state of the class
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext, ByVal intIndex As Integer)

        ' When a value is added, raise this number and guard its read in the constructor with
        ' the new version, so older saved data still loads.
        Const intCurrentVersion As Integer = 2

        Dim intData As Integer

        info.AddValue("CustomHistoryFieldVersion" & CStr(intIndex), intCurrentVersion)
        info.AddValue("CustomHistoryFieldName" & CStr(intIndex), m_FieldName)
        ' The comparison is stored as its integer value and restored with CType.
        intData = CType(m_ComparisonType, Integer)
        info.AddValue("CustomHistoryComparisonType" & CStr(intIndex), intData)
        info.AddValue("CustomHistoryDescription" & CStr(intIndex), m_Description)
        info.AddValue("CustomHistoryDefaultValue" & CStr(intIndex), m_DefaultValue)


    End Sub

    ''' <summary>
    ''' For example, FieldName "Batch", LessThanOrEqual and default "5" display as "Batch with
    ''' &lt;= 5".
    ''' </summary>
    Public Function GetComparisonSymbol() As String
        Select Case Me.m_ComparisonType
            Case ComparisonTypes.EqualTo
                Return "="
            Case ComparisonTypes.GreaterThan
                Return ">"
            Case ComparisonTypes.LessThan
                Return "<"
            Case ComparisonTypes.GreaterThanOrEqual
                Return ">="
            Case ComparisonTypes.LessThanOrEqual
                Return "<="
        End Select
        ' Any integer outside the enum, such as one read from stored data, gives an empty
        ' symbol.
        Return ""

    End Function


    ''' <summary>
    ''' These numbers are persisted, so renumbering a member changes the meaning of saved
    ''' fields.
    ''' </summary>
    Public Enum ComparisonTypes
        EqualTo = 0
        LessThan = 1
        GreaterThan = 2
        LessThanOrEqual = 3
        GreaterThanOrEqual = 4
    End Enum

End Class
