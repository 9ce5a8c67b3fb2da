' Pairs an object array of trend data with the name of its network node; both references are set
' once by the constructor and exposed through read-only properties.
Option Strict Off
Option Explicit On

Class ClassTrendData
    Private m_trendData As Object()

    Private m_NetworkNode As String


    Public Sub New(ByVal trenddata As Object(), ByVal NetworkNode As String)
        m_trendData = trenddata
        m_NetworkNode = NetworkNode
    End Sub

    ReadOnly Property TrendData() As Object()
        Get
            TrendData = m_trendData
        End Get
    End Property

    ReadOnly Property NetworkNode() As String
        Get
            NetworkNode = m_NetworkNode
        End Get
    End Property


End Class
