Option Strict Off
Option Explicit On

Imports OPCSystemsInterface
Imports System.Runtime.Remoting

''' <summary>
''' Resolves the remote IOPCSystems proxy off the calling thread. Callers poll Done, then read
''' Success and GetOPCSystems.
''' </summary>
Friend Class ClassPendingGetOPCSystemsAsync

    Private m_NetworkNode As String
    Public ReadOnly Property NetworkNode() As String
        Get
            NetworkNode = m_NetworkNode
        End Get
    End Property

    Private m_Done As Boolean = False
    Public ReadOnly Property Done() As Boolean
        Get
            Done = m_Done
        End Get
    End Property

    Private m_Success As Boolean = False
    Public ReadOnly Property Success() As Boolean
        Get
            Success = m_Success
        End Get
    End Property

    Private m_OPCSystems As IOPCSystems
    Public ReadOnly Property GetOPCSystems() As IOPCSystems
        Get
            GetOPCSystems = m_OPCSystems
        End Get
    End Property

    Friend NumberOfCountsWaiting As Integer = 0
    Public Sub New(ByVal localNetworkNode As String)
        ' An empty node name means this machine.
        If localNetworkNode = "" Then localNetworkNode = "localhost"
        m_NetworkNode = localNetworkNode
        StartAsyncGetOPCSystemsService()
    End Sub
    Private Sub StartAsyncGetOPCSystemsService()
        Dim tempFailed As Boolean = False

        RegClientChannel()

        Try
            Dim url As String = "tcp://" & NetworkNode & ":58723/OPC Systems Interface"
            Dim openCall As New OpenMethod(AddressOf Activator.GetObject)
            ' Activator.GetObject runs on a thread-pool thread, and OpenComplete runs there too.
            ' Until it finishes, Done stays False.
            openCall.BeginInvoke(GetType(IOPCSystems), url, AddressOf OpenComplete, openCall)
        Catch ex As System.Exception
            tempFailed = True
        End Try
        ' If the call cannot even be started, Done is True and Success stays False.
        If tempFailed = True Then m_Done = True
    End Sub

    Public Delegate Function OpenMethod(ByVal type As Type, ByVal url As String) As Object

    Private Sub OpenComplete(ByVal ar As IAsyncResult)
        Dim openCall As OpenMethod = CType(ar.AsyncState, OpenMethod)
        Dim iopcsystemstemp As OPCSystemsInterface.IOPCSystems
        ' Calling EndInvoke they unbox and AddRef the Obj or Proxy.
        Try
            iopcsystemstemp = CType(openCall.EndInvoke(ar), IOPCSystems)
        Catch ex As Exception
            ' The lookup failed; this runs on a pool thread, so the failure is reported through Done.
            m_Done = True
            Exit Sub
        End Try
        If iopcsystemstemp Is Nothing = True Then
            'Nothing returned
            m_Done = True
            Exit Sub
        End If
        'Type o was a IOPCSystems, the client might not go to this destination with
        'a different type (wrong version) so test the following
        Try
            ' GetObject returns a proxy without contacting the server. This first call is what
            ' shows that the server answers as IOPCSystems.
            iopcsystemstemp.GetVersion()
        Catch ex As Exception
            'Not the right type, Exit 
            m_Done = True
            Exit Sub
        End Try
        m_OPCSystems = iopcsystemstemp
        m_Success = True
        ' Done is set last, so a caller that sees it True finds Success and GetOPCSystems already
        ' filled.
        m_Done = True
    End Sub
End Class
