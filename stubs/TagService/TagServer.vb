' Plain stand-in for the remote tag service (a server that reads devices, which cannot be had here). It serves
' IOPCSystems by .NET Remoting on tcp://127.0.0.1:58723/OPC Systems Interface, answering live, history and
' browse calls from the data file (tags.xml) and the clock. It has no licence key: every packet says
' licence mode 2 (demo), unless a test sets LicenseMode itself.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Text.RegularExpressions
Imports OPCSystemsInterface

Module Program
    ''' <summary>Arguments, both optional: the data file path (default tags.xml beside the program) and the port.</summary>
    Sub Main(ByVal args As String())
        Dim dataFile As String = ""
        Dim port As Integer = 58723
        For Each a As String In args
            If IsNumeric(a) Then port = CInt(a) Else dataFile = a
        Next
        TagServer.Start(dataFile, port)
        Console.WriteLine("Tag service stand-in on tcp://127.0.0.1:" & port & "/OPC Systems Interface")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module

Public Class TagServer
    Inherits IOPCSystems

    ''' <summary>Licence mode sent in every packet: 2 = demo. Only a test's own code may set 0.</summary>
    Public Shared LicenseMode As Integer = 2

    Private Shared m_Channel As TcpServerChannel
    Private Shared m_Server As TagServer

    ''' <summary>A client id ("L"/"R" + GUID): its live registration (Tags Nothing = none) and pending history packets.</summary>
    Private Class Client
        Public Tags As String()
        Public RateMs, FrameMs As Double
        Public MatchingIndex, MessageNumber As Integer
        Public Pending As New List(Of Object())
    End Class

    Public Data As TagData
    Private ReadOnly m_Clients As New Dictionary(Of String, Client)

    Public Sub New(ByVal dataFile As String)
        If dataFile = "" Then dataFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "tags.xml")
        Data = New TagData(dataFile)
    End Sub

    ''' <summary>Loads the data file ("" = tags.xml beside the program) and serves it on 127.0.0.1:port until Stop.</summary>
    Public Shared Function Start(ByVal dataFile As String, ByVal port As Integer) As TagServer
        [Stop]()
        Dim provider As New BinaryServerFormatterSinkProvider()
        provider.TypeFilterLevel = Runtime.Serialization.Formatters.TypeFilterLevel.Full
        Dim props As New Hashtable()
        props("name") = "TagService"
        props("port") = port
        props("bindTo") = "127.0.0.1"
        m_Server = New TagServer(dataFile)
        m_Channel = New TcpServerChannel(props, provider)
        ChannelServices.RegisterChannel(m_Channel, False)
        RemotingServices.Marshal(m_Server, "OPC Systems Interface")
        Return m_Server
    End Function

    Public Shared Sub [Stop]()
        If m_Server IsNot Nothing Then RemotingServices.Disconnect(m_Server)
        If m_Channel IsNot Nothing Then ChannelServices.UnregisterChannel(m_Channel)
        m_Server = Nothing
        m_Channel = Nothing
    End Sub

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

    Public Overrides Function GetVersion() As Integer
        Return 52
    End Function

#Region " Live "

    Public Overrides Sub SyncRefreshChartData(ByVal networkNode As String, ByVal sampleRateMs As Double, ByVal timeFrameMs As Double, ByVal tags As String())
        SyncLock m_Clients
            Dim c As Client = GetClient(networkNode)
            c.Tags = If(tags, New String() {})
            c.RateMs = sampleRateMs
            c.FrameMs = timeFrameMs
            c.MatchingIndex += 1
        End SyncLock
    End Sub

    Public Overrides Sub RefreshChartData(ByVal networkNode As String, ByVal sampleRateMs As Double, ByVal timeFrameMs As Double, ByVal tags As String(), ByVal wrapper As BroadcastTrendDataWrapper)
        SyncRefreshChartData(networkNode, sampleRateMs, timeFrameMs, tags)
    End Sub

    ''' <summary>Nothing for an unknown client, else {last message number, count, packets}: a full-window
    ''' live packet when the client registered tags, then its pending history packets.</summary>
    Public Overrides Function SyncGetChartData(ByVal instanceGuid As String, ByVal sampleRate As Double, ByVal timeFrame As Double) As Object()
        SyncLock m_Clients
            If Not m_Clients.ContainsKey(instanceGuid) Then Return Nothing
            Dim c As Client = m_Clients(instanceGuid)
            Dim packets As New List(Of Object())
            If c.Tags IsNot Nothing Then packets.Add(LivePacket(c, sampleRate, timeFrame))
            packets.AddRange(c.Pending)
            c.Pending.Clear()
            Dim reply(packets.Count + 1) As Object
            For i As Integer = 0 To packets.Count - 1
                c.MessageNumber += 1
                packets(i)(0) = c.MessageNumber
                reply(i + 2) = packets(i)
            Next
            reply(0) = c.MessageNumber
            reply(1) = packets.Count
            Return reply
        End SyncLock
    End Function

    Public Overrides Sub RemoveTrendBroadcasts(ByVal key As String, ByVal networkNode As String, ByVal callRefreshConnections As Boolean)
        SyncLock m_Clients
            m_Clients.Remove(networkNode)
        End SyncLock
    End Sub

    Private Function GetClient(ByVal cid As String) As Client
        If Not m_Clients.ContainsKey(cid) Then m_Clients(cid) = New Client()
        Return m_Clients(cid)
    End Function

    ''' <summary>Mode 0 packet: the whole window of V samples per tag at the registered rates, newest
    ''' (PlotEnd) at the last whole sample time; values in slots 0..V-1 of each ring of V+1, SampleIndex V-1.</summary>
    Private Function LivePacket(ByVal c As Client, ByVal askedRate As Double, ByVal askedFrame As Double) As Object()
        Dim n As Integer = c.Tags.Length
        Dim v As Integer = CInt(c.FrameMs / c.RateMs) + 1
        Dim rateTicks As Long = CLng(c.RateMs * TimeSpan.TicksPerMillisecond)
        Dim plotEnd As New Date((Now.Ticks \ rateTicks) * rateTicks)
        Dim packet(11 + 3 * n + n * (v + 1) - 1) As Object
        packet(1) = c.MatchingIndex
        packet(2) = 0
        packet(3) = v
        packet(4) = n
        packet(5) = v - 1
        packet(6) = plotEnd.AddTicks(-(v - 1) * rateTicks)
        packet(7) = plotEnd
        packet(8) = Echo(c.RateMs / 1000.0, askedRate)
        packet(9) = Echo(c.FrameMs / 1000.0, askedFrame)
        packet(10) = LicenseMode
        For k As Integer = 0 To n - 1
            packet(11 + k) = c.Tags(k)
            Dim p As SimPoint = Data.Find(c.Tags(k))
            If p IsNot Nothing Then
                For i As Integer = 0 To v - 1
                    packet(11 + 3 * n + k * (v + 1) + i) = p.Typed(p.ValueAt(plotEnd.AddTicks(-(v - 1 - i) * rateTicks)))
                Next
            End If
        Next
        Return packet
    End Function

    ''' <summary>The chart's own rate value when it is the registered one, so the control's equality test holds.</summary>
    Private Shared Function Echo(ByVal registered As Double, ByVal asked As Double) As Double
        If Math.Abs(registered - asked) < 0.000001 Then Return asked
        Return registered
    End Function

#End Region

#Region " History "

    Public Overrides Function GetHistoryTagNames_FromTagPath(ByVal tagPath As String, ByVal shortName As String) As String()
        Dim p As SimPoint = Data.Find(If(shortName <> "", shortName, tagPath))
        If p Is Nothing Then Return New String() {}
        Return p.HistoryNames
    End Function

    ''' <summary>The fastest logging rate of the named history tags, raised so the period has at most
    ''' maxHistoryPoints samples; 0 when none is logged.</summary>
    Public Overrides Function GetHistorySampleRate(ByVal tagNames As String(), ByVal timeFrame As Double) As Double
        Dim rate As Double = 0
        For Each name As String In tagNames
            Dim r As Double = Data.LogRate(name)
            If r > 0 AndAlso (rate = 0 OrElse r < rate) Then rate = r
        Next
        If rate = 0 Then Return 0
        Return Math.Max(rate, timeFrame / CDbl(Data.Setting("maxHistoryPoints")))
    End Function

    Public Overrides Sub SyncHistoryChartDataWithStrings(ByVal group As String, ByVal tagNames As String(), ByVal shortNames As String(), ByVal processingTypes As Integer(), ByVal startString As String, ByVal endString As String, ByVal timeFrame As Double, ByVal maxSampleRate As Double, ByVal matchingIndex As Integer)
        QueueHistory(group, tagNames, shortNames, processingTypes, ParseDate(startString), ParseDate(endString), timeFrame, maxSampleRate, matchingIndex, False, "")
    End Sub

    Public Overrides Sub SyncHistoryChartDataReturnAllData(ByVal group As String, ByVal tagNames As String(), ByVal shortNames As String(), ByVal processingTypes As Integer(), ByVal startString As String, ByVal endString As String, ByVal timeFrame As Double, ByVal maxSampleRate As Double, ByVal matchingIndex As Integer)
        QueueHistory(group, tagNames, shortNames, processingTypes, ParseDate(startString), ParseDate(endString), timeFrame, maxSampleRate, matchingIndex, True, "")
    End Sub

    Public Overrides Sub SyncHistoryChartData(ByVal group As String, ByVal tagNames As String(), ByVal shortNames As String(), ByVal processingTypes As Integer(), ByVal startDate As Date, ByVal endDate As Date, ByVal timeFrame As Double, ByVal maxSampleRate As Double, ByVal matchingIndex As Integer)
        QueueHistory(group, tagNames, shortNames, processingTypes, startDate, endDate, timeFrame, maxSampleRate, matchingIndex, False, "")
    End Sub

    Public Overrides Sub HistoryChartData(ByVal group As String, ByVal tagNames As String(), ByVal shortNames As String(), ByVal processingTypes As Integer(), ByVal startDate As Date, ByVal endDate As Date, ByVal timeFrame As Double, ByVal maxSampleRate As Double, ByVal matchingIndex As Integer, ByVal wrapper As BroadcastTrendDataWrapper)
        SyncHistoryChartData(group, tagNames, shortNames, processingTypes, startDate, endDate, timeFrame, maxSampleRate, matchingIndex)
    End Sub

    ''' <summary>"HistoryChartDataWithCustomFields": p(1) client id, p(2) history tags, p(3) short names,
    ''' p(4) processing, p(5) SQL WHERE text, p(6) sample rate, p(7) matching index, p(8) return all data.
    ''' The period is the WHERE text's date range, else the last customHistorySeconds.</summary>
    Public Overrides Sub SetOPCSystemsObject(ByVal name As String, ByVal parameters As Object())
        If name <> "HistoryChartDataWithCustomFields" Then Exit Sub
        Dim where As String = CStr(parameters(5))
        Dim startDate, endDate As Date
        Dim m As Match = Regex.Match(where, "TheDateAndTimeFieldName\s+Between\s+'([^']*)'\s+And\s+'([^']*)'", RegexOptions.IgnoreCase)
        If m.Success Then
            startDate = SqlDate(m.Groups(1).Value)
            endDate = SqlDate(m.Groups(2).Value)
        Else
            Dim t As Date = Now
            endDate = New Date(t.Ticks - t.Ticks Mod TimeSpan.TicksPerSecond)
            startDate = endDate.AddSeconds(-CDbl(Data.Setting("customHistorySeconds")))
        End If
        QueueHistory(CStr(parameters(1)), CType(parameters(2), String()), CType(parameters(3), String()), CType(parameters(4), Integer()), startDate, endDate,
                     endDate.Subtract(startDate).TotalSeconds, CDbl(parameters(6)), CInt(parameters(7)), CBool(parameters(8)), where)
    End Sub

    ''' <summary>Client dates: "MM/dd/yyyy HH:mm:ss" with the culture's date separator.</summary>
    Private Shared Function ParseDate(ByVal s As String) As Date
        Return Date.ParseExact(s, "MM/dd/yyyy HH:mm:ss", CultureInfo.CurrentCulture)
    End Function

    Private Shared Function SqlDate(ByVal s As String) As Date
        Return Date.ParseExact(s, "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Turns the control's SQL WHERE text into a DataTable filter: WHERE dropped, "x Between 'a' And 'b'"
    ''' made "x >= #a# AND x &lt;= #b#".</summary>
    Private Shared Function ToFilter(ByVal where As String) As String
        Dim f As String = where.Trim()
        If f.StartsWith("WHERE ", StringComparison.OrdinalIgnoreCase) Then f = f.Substring(6)
        Return Regex.Replace(f, "(\[?\w+\]?)\s+Between\s+'([^']*)'\s+And\s+'([^']*)'",
            Function(m) m.Groups(1).Value & " >= #" & SqlDate(m.Groups(2).Value).ToString("MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture) & "# AND " &
                        m.Groups(1).Value & " <= #" & SqlDate(m.Groups(3).Value).ToString("MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture) & "#",
            RegexOptions.IgnoreCase)
    End Function

    ''' <summary>Builds the one mode-3 packet answering a history request and queues it for the client.
    ''' Rows go in a table (TheDateAndTimeFieldName, a column per history tag named as in its history group,
    ''' and the groups' fields): one row per sample time of the period, or with allData one per logged time.
    ''' A custom request (where not "") keeps the rows passing its WHERE; in the sampled layout the others
    ''' stay as gaps so sample times keep their places.</summary>
    Private Sub QueueHistory(ByVal cid As String, ByVal tagNames As String(), ByVal shortNames As String(), ByVal processingTypes As Integer(),
                             ByVal startDate As Date, ByVal endDate As Date, ByVal timeFrame As Double, ByVal rate As Double,
                             ByVal matchingIndex As Integer, ByVal allData As Boolean, ByVal where As String)
        Dim n As Integer = tagNames.Length
        Dim table As New DataTable()
        table.Columns.Add("TheDateAndTimeFieldName", GetType(Date))
        Dim columns(n - 1) As String
        Dim points(n - 1) As SimPoint
        Dim fields As New List(Of SimPoint)
        Dim fieldRates As New List(Of Double)
        Dim logRate As Double = 0
        For k As Integer = 0 To n - 1
            Dim parts As String() = tagNames(k).Split(New Char() {"."c}, 2)
            columns(k) = parts(parts.Length - 1)
            If Not table.Columns.Contains(columns(k)) Then table.Columns.Add(columns(k), GetType(Double))
            Dim r As Double = Data.LogRate(tagNames(k))
            If r > 0 Then points(k) = Data.HistoryPoints(tagNames(k))
            If r > 0 AndAlso (logRate = 0 OrElse r < logRate) Then logRate = r
            If Data.HistoryFields.ContainsKey(parts(0)) Then
                For Each f As SimPoint In Data.HistoryFields(parts(0))
                    If Not table.Columns.Contains(f.Path) Then
                        table.Columns.Add(f.Path, GetType(Double))
                        fields.Add(f)
                        fieldRates.Add(Data.HistoryRates(parts(0)))
                    End If
                Next
            End If
        Next

        ' Row times: every step of rate from the start, or every logged time up to now.
        Dim times As New List(Of Date)
        If allData Then
            If logRate > 0 Then
                Dim logRateTicks As Long = CLng(logRate * TimeSpan.TicksPerSecond)
                Dim t As Long = ((startDate.Ticks + logRateTicks - 1) \ logRateTicks) * logRateTicks
                Do While t <= endDate.Ticks AndAlso t <= Now.Ticks
                    times.Add(New Date(t))
                    t += logRateTicks
                Loop
            End If
        ElseIf rate > 0 Then
            Dim v As Integer = CInt(Math.Floor(endDate.Subtract(startDate).TotalSeconds / rate + 0.000001)) + 1
            For slot As Integer = 0 To v - 1
                times.Add(startDate.AddTicks(CLng(slot * rate * TimeSpan.TicksPerSecond)))
            Next
        End If
        For Each t As Date In times
            Dim row As DataRow = table.NewRow()
            row(0) = t
            For k As Integer = 0 To n - 1
                Dim value As Object = Nothing
                If points(k) IsNot Nothing Then
                    If allData Then
                        value = Data.LoggedValue(points(k), Data.LogRate(tagNames(k)), t)
                    Else
                        value = Data.HistoryValue(points(k), Data.LogRate(tagNames(k)), t, rate, processingTypes(k))
                    End If
                End If
                If value IsNot Nothing AndAlso row.IsNull(columns(k)) Then row(columns(k)) = value
            Next
            For i As Integer = 0 To fields.Count - 1
                row(fields(i).Path) = Data.LoggedValue(fields(i), fieldRates(i), t)
            Next
            table.Rows.Add(row)
        Next

        Dim passing As New HashSet(Of DataRow)(If(where = "", table.Select(), table.Select(ToFilter(where))))
        Dim rows As New List(Of DataRow)
        For Each row As DataRow In table.Rows
            If Not allData OrElse passing.Contains(row) Then rows.Add(row)
        Next

        Dim count As Integer = rows.Count
        Dim first As Integer = 12 + 3 * n
        Dim packet(first + count * If(allData, n + 1, n) - 1) As Object
        packet(1) = matchingIndex
        packet(2) = 3
        packet(3) = count
        packet(4) = n
        packet(5) = 0
        packet(6) = startDate
        packet(7) = endDate
        packet(8) = If(allData, logRate, rate)
        packet(9) = timeFrame
        packet(10) = cid
        packet(11) = LicenseMode
        For k As Integer = 0 To n - 1
            packet(12 + k) = shortNames(k)
        Next
        For slot As Integer = 0 To count - 1
            Dim row As DataRow = rows(slot)
            If allData Then packet(first + slot * (n + 1)) = row(0)
            If passing.Contains(row) Then
                For k As Integer = 0 To n - 1
                    If points(k) IsNot Nothing AndAlso Not row.IsNull(columns(k)) Then
                        packet(If(allData, first + slot * (n + 1) + 1 + k, first + slot * n + k)) = points(k).Typed(CDbl(row(columns(k))))
                    End If
                Next
            End If
        Next
        SyncLock m_Clients
            GetClient(cid).Pending.Add(packet)
        End SyncLock
    End Sub

    Public Overrides Function GetDBNames() As String()
        Return Data.Names(Data.Doc.DocumentElement, "historyGroup")
    End Function

    ''' <summary>History tag names of a history group, without the group prefix.</summary>
    Public Overrides Function GetHistoryTagNames(ByVal dbGroup As String) As String()
        Dim list As New List(Of String)
        For Each name As String In Data.HistoryPoints.Keys
            If name.StartsWith(dbGroup & ".") Then list.Add(name.Substring(dbGroup.Length + 1))
        Next
        Return list.ToArray()
    End Function

#End Region

#Region " Browse "

    Public Overrides Function GetTrendPointGroupNames(ByVal referenceGroup As String) As String()
        Return Data.Names(Data.FindGroup(referenceGroup), "group")
    End Function

    Public Overrides Function GetTrendPointTagNames(ByVal referenceGroup As String) As String()
        Return Data.Names(Data.FindGroup(referenceGroup), "tag")
    End Function

    ''' <summary>The browse form passes the tag name first, then the tag's group path.</summary>
    Public Overrides Function GetTrendPointParameterNames(ByVal tagName As String, ByVal groupPath As String) As String()
        Return Data.Names(Data.FindTag(tagName, groupPath), "param")
    End Function

    Public Overrides Function GetTag_Parameter_Strings() As String()
        Return Data.ParameterNames.ToArray()
    End Function

    Public Overrides Function GetTag_ParameterType_Strings() As String()
        Return Data.ParameterTypes.ToArray()
    End Function

    ''' <summary>Called as ("Value", "Desc" or "Units", tag name, group path).</summary>
    Public Overrides Function GetTag_Parameter_Value(ByVal parameter As String, ByVal attribute As String, ByVal tagName As String, ByVal groupPath As String) As Object
        Return Data.TagAttribute(parameter, attribute, tagName, groupPath)
    End Function

    Private Function NodeName() As String
        If Data.Setting("networkNode") <> "" Then Return Data.Setting("networkNode")
        Return Environment.MachineName
    End Function

    Public Overrides Function GetListOfNetworkNodes() As String()
        Return New String() {NodeName()}
    End Function

    Public Overrides Function GetListOfOPCServers3(ByVal networkNode As String, ByVal browsingInstanceKey As String, ByVal version As Integer) As String()
        If networkNode <> "" AndAlso networkNode.ToLower() <> "localhost" AndAlso networkNode.ToLower() <> NodeName().ToLower() Then
            Return New String() {"Error", "Network node " & networkNode & " cannot be reached"}
        End If
        Return New String() {Data.Setting("opcServer")}
    End Function

    ''' <summary>Pairs (name, branch id): the sub-groups of the group path given as branch.</summary>
    Public Overrides Function GetOPCBranches4(ByVal networkNodePath As String, ByVal browsingInstanceKey As String, ByVal opcServerPath As String, ByVal opcPathToNode As String) As String()
        Dim g As Xml.XmlElement = Data.FindGroup(opcPathToNode)
        If Not IsServer(opcServerPath) OrElse g Is Nothing Then Return New String() {"Error", "Unknown OPC server or branch " & opcServerPath & " " & opcPathToNode}
        Dim list As New List(Of String)
        For Each name As String In Data.Names(g, "group")
            list.Add(name)
            list.Add(If(opcPathToNode = "", name, opcPathToNode & "." & name))
        Next
        Return list.ToArray()
    End Function

    ''' <summary>Pairs (name, item id): each parameter of the branch's tags, as "Tag.Param" and its tag path.</summary>
    Public Overrides Function GetBrowseOPCItems3(ByVal networkNodePath As String, ByVal browsingInstanceKey As String, ByVal opcServerPath As String, ByVal opcPathToNode As String) As String()
        Dim g As Xml.XmlElement = Data.FindGroup(opcPathToNode)
        If Not IsServer(opcServerPath) OrElse g Is Nothing Then Return New String() {"Error", "Unknown OPC server or branch " & opcServerPath & " " & opcPathToNode}
        Dim list As New List(Of String)
        For Each tagName As String In Data.Names(g, "tag")
            For Each param As String In Data.Names(Data.FindTag(tagName, opcPathToNode), "param")
                list.Add(tagName & "." & param)
                list.Add(If(opcPathToNode = "", "", opcPathToNode & ".") & tagName & "." & param)
            Next
        Next
        Return list.ToArray()
    End Function

    ''' <summary>The server path is the server name, or "node.server" under a remote node.</summary>
    Private Function IsServer(ByVal opcServerPath As String) As Boolean
        Return opcServerPath = Data.Setting("opcServer") OrElse opcServerPath.EndsWith("." & Data.Setting("opcServer"))
    End Function

    Public Overrides Sub DisconnectFromServers(ByVal browsingInstanceKey As String)
    End Sub

#End Region

End Class
