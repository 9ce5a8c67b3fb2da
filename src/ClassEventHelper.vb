' Relays trend data from a BroadcastTrendDataWrapper built in the constructor to the owning
' OPCTrendControl. Each TrendDataArrivedLocally batch is forwarded to UpdateValues together with
' the network node this helper was created for.
Imports OPCSystemsInterface
Public Class ClassEventHelper
    Public WithEvents wrapper As BroadcastTrendDataWrapper
    Private m_OPCsystems As IOPCSystems
    Private m_ParentControl As OPCTrendControl
    Private m_NetworkNode As String

    Public Sub New(ByRef localOPCSystems As IOPCSystems, ByRef localOPCTrendControl As OPCTrendControl, ByVal NetworkNode As String, ByVal NetworkNode_GUIDString As String, ByVal GUIDString As String)
        m_OPCsystems = localOPCSystems
        m_ParentControl = localOPCTrendControl
        m_NetworkNode = NetworkNode

        wrapper = New BroadcastTrendDataWrapper(localOPCSystems, NetworkNode_GUIDString, GUIDString)
    End Sub

    Private Sub wrapper_TrendDataArrivedLocally(ByVal trendData() As Object) Handles wrapper.TrendDataArrivedLocally
        m_ParentControl.UpdateValues(trendData, m_NetworkNode)
    End Sub
End Class
