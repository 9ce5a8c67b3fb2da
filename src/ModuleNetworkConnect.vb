Option Strict Off
Option Explicit On

Imports OPCSystemsInterface
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports System.Security.Cryptography

Module ModuleNetworkConnect

    ''' <summary>
    ''' Created once by RegClientChannel and reused afterwards, so later calls only re-register the
    ''' same channel instead of opening another port.
    ''' </summary>
    Private m_Channel As TcpChannel
    ''' <summary>
    ''' Stays empty until GetInstanceGUIDForOPCBrowsing is first called, then holds one random
    ''' identifier for the rest of the process.
    ''' </summary>
    Private m_InstanceGUIDForOPCBrowsing As String

    Friend Sub RegClientChannel()
        If m_Channel Is Nothing Then
            Dim serverSinkProvider As BinaryServerFormatterSinkProvider
            Dim channelProperties As IDictionary
            Try
                serverSinkProvider = New BinaryServerFormatterSinkProvider()

                ' Low: the service's calls back to this client carry only plain data.
                serverSinkProvider.TypeFilterLevel = System.Runtime.Serialization.Formatters.TypeFilterLevel.Low

                channelProperties = New Hashtable()
                ' Port 0 lets the operating system assign a free port for the service's calls back
                ' to this client.
                channelProperties.Add("port", 0)
                ' sets the smallest available port for the TcpChannel
                m_Channel = New TcpChannel(channelProperties, Nothing, serverSinkProvider)
            Catch ex As Exception

            End Try
        End If

        Try
            ' If construction failed and m_Channel is still Nothing, reading ChannelName throws;
            ' the Catch swallows it, so no channel gets registered.
            If ChannelServices.GetChannel(m_Channel.ChannelName) Is Nothing Then
                ChannelServices.RegisterChannel(m_Channel, False)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Function ReturnHosts() As String()
        Dim objComputer As Object
        Dim strComputerListing As String()
        Dim nbBrowser As BrowseComputer.NetBrowse
        Dim uintCode As UInt32
        Dim nCount As Integer
        'The values assigned to "nDomain" was found by testing against the Microsoft
        'Network COM components

        Dim nDomain As Integer = 33554435

        nCount = 0
        uintCode = Convert.ToUInt32(nDomain)
        nbBrowser = New BrowseComputer.NetBrowse(uintCode, Nothing)
        ' Starts with a zero-length array, so the function returns an empty array, not Nothing,
        ' when the browse finds no computers.
        strComputerListing = New String(-1) {}
        If nbBrowser.Length > 0 Then
            For Each objComputer In nbBrowser
                'Loop through and report the names of the computers within this
                'Workgroup
                ReDim Preserve strComputerListing(strComputerListing.GetLength(0))
                ' nCount advances with the loop, so it indexes the same entry that objComputer
                ' refers to.
                strComputerListing(strComputerListing.GetLength(0) - 1) = nbBrowser(nCount).Name
                nCount = nCount + 1
            Next
        End If

        Return strComputerListing
    End Function

    Public Function GetInstanceGUIDForOPCBrowsing() As String
        ' VB treats Nothing as equal to "", so the first call always generates the identifier.
        If m_InstanceGUIDForOPCBrowsing = "" Then
            Call CreateNewGUIDForOPCBrowsing()
        End If
        Return m_InstanceGUIDForOPCBrowsing
    End Function

    Private Sub CreateNewGUIDForOPCBrowsing()
        Dim bGuid(15) As Byte
        Dim rng As New RNGCryptoServiceProvider

        rng.GetBytes(bGuid)

        ' The 16 random bytes become a Guid whose default string is 32 hex digits split by
        ' hyphens.
        m_InstanceGUIDForOPCBrowsing = New System.Guid(bGuid).ToString()
    End Sub
End Module
