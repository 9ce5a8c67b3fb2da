' Stand-in for the tag service's remoting interface (OPCSystemsInterface): the remote type the control
' reaches through .NET Remoting, with only the members the control calls. The stand-in service in
' stubs/TagService implements it; the real product's service is not part of this project.
Namespace OPCSystemsInterface

    ''' <summary>The remote tag service. A class, not an Interface, because FormBrowseHistoryTag imports it.</summary>
    Public MustInherit Class IOPCSystems
        Inherits MarshalByRefObject

        Public MustOverride Function GetVersion() As Integer

        ' Live trending
        Public MustOverride Sub SyncRefreshChartData(ByVal networkNode As String, ByVal sampleRateMs As Double, ByVal timeFrameMs As Double, ByVal tags As String())
        Public MustOverride Sub RefreshChartData(ByVal networkNode As String, ByVal sampleRateMs As Double, ByVal timeFrameMs As Double, ByVal tags As String(), ByVal wrapper As BroadcastTrendDataWrapper)
        Public MustOverride Function SyncGetChartData(ByVal instanceGuid As String, ByVal sampleRate As Double, ByVal timeFrame As Double) As Object()
        Public MustOverride Sub RemoveTrendBroadcasts(ByVal key As String, ByVal networkNode As String, ByVal callRefreshConnections As Boolean)

        ' History
        Public MustOverride Function GetHistoryTagNames_FromTagPath(ByVal tagPath As String, ByVal shortName As String) As String()
        Public MustOverride Function GetHistorySampleRate(ByVal tagNames As String(), ByVal timeFrame As Double) As Double
        Public MustOverride Sub SyncHistoryChartDataWithStrings(ByVal group As String, ByVal tagNames As String(), ByVal shortNames As String(), ByVal processingTypes As Integer(), ByVal startString As String, ByVal endString As String, ByVal timeFrame As Double, ByVal maxSampleRate As Double, ByVal matchingIndex As Integer)
        Public MustOverride Sub SyncHistoryChartDataReturnAllData(ByVal group As String, ByVal tagNames As String(), ByVal shortNames As String(), ByVal processingTypes As Integer(), ByVal startString As String, ByVal endString As String, ByVal timeFrame As Double, ByVal maxSampleRate As Double, ByVal matchingIndex As Integer)
        Public MustOverride Sub SyncHistoryChartData(ByVal group As String, ByVal tagNames As String(), ByVal shortNames As String(), ByVal processingTypes As Integer(), ByVal startDate As Date, ByVal endDate As Date, ByVal timeFrame As Double, ByVal maxSampleRate As Double, ByVal matchingIndex As Integer)
        Public MustOverride Sub HistoryChartData(ByVal group As String, ByVal tagNames As String(), ByVal shortNames As String(), ByVal processingTypes As Integer(), ByVal startDate As Date, ByVal endDate As Date, ByVal timeFrame As Double, ByVal maxSampleRate As Double, ByVal matchingIndex As Integer, ByVal wrapper As BroadcastTrendDataWrapper)
        Public MustOverride Sub SetOPCSystemsObject(ByVal name As String, ByVal parameters As Object())
        Public MustOverride Function GetDBNames() As String()
        Public MustOverride Function GetHistoryTagNames(ByVal dbGroup As String) As String()

        ' Browsing
        Public MustOverride Function GetTrendPointGroupNames(ByVal referenceGroup As String) As String()
        Public MustOverride Function GetTrendPointTagNames(ByVal referenceGroup As String) As String()
        Public MustOverride Function GetTrendPointParameterNames(ByVal groupPath As String, ByVal nodeTagPath As String) As String()
        Public MustOverride Function GetTag_Parameter_Strings() As String()
        Public MustOverride Function GetTag_ParameterType_Strings() As String()
        Public MustOverride Function GetTag_Parameter_Value(ByVal parameter As String, ByVal attribute As String, ByVal tagName As String, ByVal groupPath As String) As Object
        Public MustOverride Function GetListOfNetworkNodes() As String()
        Public MustOverride Function GetListOfOPCServers3(ByVal networkNode As String, ByVal browsingInstanceKey As String, ByVal version As Integer) As String()
        Public MustOverride Function GetOPCBranches4(ByVal networkNodePath As String, ByVal browsingInstanceKey As String, ByVal opcServerPath As String, ByVal opcPathToNode As String) As String()
        Public MustOverride Function GetBrowseOPCItems3(ByVal networkNodePath As String, ByVal browsingInstanceKey As String, ByVal opcServerPath As String, ByVal opcPathToNode As String) As String()
        Public MustOverride Sub DisconnectFromServers(ByVal browsingInstanceKey As String)
    End Class

    ''' <summary>Receives broadcast packets for one client (services older than version 17) and raises them locally.</summary>
    Public Class BroadcastTrendDataWrapper
        Inherits MarshalByRefObject

        Public Event TrendDataArrivedLocally(ByVal trendData As Object())

        Public Sub New(ByVal opcSystems As IOPCSystems, ByVal networkNodeGuid As String, ByVal guid As String)
        End Sub
    End Class

End Namespace
