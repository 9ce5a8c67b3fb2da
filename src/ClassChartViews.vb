' Groups a chart's 3D view settings: whether the depth axis shows pen index numbers, the
' perspective view type, the perspective depth and the lighting type. Each setter stores its value
' and raises PropertyChanged with the property's own name. PerspectiveDepth never holds a negative
' value. Serialization writes "ViewsVersionNumber" and then each field. Both enums are stored as
' Int32 and cast back on load, so the numeric values of PerspectiveViewTypes and LightingTypes
' members are part of the saved format.
Imports System.ComponentModel

<Serializable(), _
CategoryAttribute("OPC Systems"), _
DescriptionAttribute("Views")> _
Public Class ClassChartViews
    Implements System.Runtime.Serialization.ISerializable

#Region "Variable Declares"
    Private m_ViewAxisDepthNumbers As Boolean = False
    ''' <summary>
    ''' Defaults are perspective view, depth 20 and no lighting; these remain when loaded data has
    ''' version below 1.
    ''' </summary>
    Private m_PerspectiveView As PerspectiveViewTypes = PerspectiveViewTypes.Perspective
    Private m_PerspectiveDepth As Double = 20
    Private m_Lighting As LightingTypes = LightingTypes.None

    Public Event PropertyChanged(ByVal propertyName As String) 'Must be public for Serialization
#End Region

#Region "Properties"
    <System.ComponentModel.CategoryAttribute("OPC Systems"), _
    System.ComponentModel.DescriptionAttribute("View Pen Index Numbers on Depth Axis")> _
    Public Property ViewAxisDepthNumbers() As Boolean
        Get
            Return m_ViewAxisDepthNumbers
        End Get
        Set(ByVal value As Boolean)
            m_ViewAxisDepthNumbers = value
            RaiseEvent PropertyChanged("ViewAxisDepthNumbers")
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("OPC Systems"), _
    System.ComponentModel.DescriptionAttribute("View Perspective")> _
    Public Property PerspectiveView() As PerspectiveViewTypes
        Get
            Return m_PerspectiveView
        End Get
        Set(ByVal value As PerspectiveViewTypes)
            m_PerspectiveView = value
            RaiseEvent PropertyChanged("PerspectiveView")
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("OPC Systems"), _
    System.ComponentModel.DescriptionAttribute("Perspective Depth for 3D View")> _
    Public Property PerspectiveDepth() As Double
        Get
            Return m_PerspectiveDepth
        End Get
        Set(ByVal value As Double)
            ' Negative depths are clamped rather than rejected, e.g. -5 becomes 0; there is no
            ' upper limit, so 500 is stored as given.
            If value < 0 Then value = 0
            m_PerspectiveDepth = value
            RaiseEvent PropertyChanged("PerspectiveDepth")
        End Set
    End Property

    <System.ComponentModel.CategoryAttribute("OPC Systems"), _
     System.ComponentModel.DescriptionAttribute("Lighting Type, Uses More CPU when Enabled.  Recommend Performance Video Card.")> _
     Public Property Lighting() As LightingTypes
        Get
            Return m_Lighting
        End Get
        Set(ByVal value As LightingTypes)
            m_Lighting = value
            RaiseEvent PropertyChanged("Lighting")
        End Set
    End Property
#End Region

    Public Overrides Function ToString() As String
        ' With the defaults this returns "Perspective With Lighting None".
        Return m_PerspectiveView.ToString() & " With Lighting " & m_Lighting.ToString
    End Function

#Region "Initialize and Serialization"
    Public Sub New()

    End Sub

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' The key name differs from ClassChartDataGrid's, so each class reads its own version
        ' number.
        Dim VersionNumber As Integer = info.GetInt32("ViewsVersionNumber")
        Dim iTemp As Integer

        If VersionNumber >= 1 Then
            m_ViewAxisDepthNumbers = info.GetBoolean("ViewAxisDepthNumbers")
            ' The enum was saved as a plain integer, so it is read with GetInt32 and converted
            ' back with CType.
            iTemp = info.GetInt32("PerspectiveView")
            ' CType does no range check: whatever integer was stored maps to the member that now
            ' has that value, or to an unnamed value if none does.
            m_PerspectiveView = CType(iTemp, PerspectiveViewTypes)
            m_PerspectiveDepth = info.GetDouble("PerspectiveDepth")
            iTemp = info.GetInt32("Lighting")
            m_Lighting = CType(iTemp, LightingTypes)
        End If
    End Sub

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        Dim VersionNumber As Integer = 1 'Update when made incompatible with older versions
        info.AddValue("ViewsVersionNumber", VersionNumber)
        Dim iTemp As Integer

        '************** ADD NEW ITEMS BELOW ***********************
        info.AddValue("ViewAxisDepthNumbers", m_ViewAxisDepthNumbers)   'Added Version 1
        ' The enum is converted to Integer so the stored entry is an Int32, which is the type
        ' GetInt32 expects in the constructor.
        iTemp = CType(m_PerspectiveView, Integer)
        info.AddValue("PerspectiveView", iTemp)                         'Added Version 1
        info.AddValue("PerspectiveDepth", m_PerspectiveDepth)           'Added Version 1
        iTemp = CType(m_Lighting, Integer)
        ' Lighting follows the same integer round trip as PerspectiveView.
        info.AddValue("Lighting", iTemp)                                'Added Version 1
        '************** ADD NEW ITEMS ABOVE ***********************
    End Sub
#End Region

End Class 'End ClassChartViews
