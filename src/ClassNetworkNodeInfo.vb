''' <summary>
''' Tracks the live trend state of one network node for the trend control. It records the pen index
''' mapping, the last matching index, update times, failure and sync-wait flags, and the license
''' mode and OPC Systems version values. AllDataUpdate reads an incoming trend packet and maps each
''' of its tag names to the 1-based position of the pen showing that tag. It stamps
''' LastUpdateDateTime, which starts as the construction time.
''' </summary>
Friend Class ClassNetworkNodeInfo

    Private m_NetworkNode As String
    ''' <summary>
    ''' One entry per tag in the last packet, holding the 1-based pen position, or 0 when no pen on
    ''' this node matched.
    ''' </summary>
    Private m_PenIndexes As Integer()
    Private m_LastUpdateDateTime As Date
    Private m_LastMatchingIndex As Integer
    Private m_LastUpdateTrendDateTime As Date
    Private m_LicenseMode As Integer
    Private m_Failure As Boolean
    'Waiting for the Syncronization Connection
    Private m_WaitingForSyncConnection As Boolean
    Private m_OPCSystemsVersion As Integer

    Public ReadOnly Property NetworkNode() As String
        Get
            Return m_NetworkNode
        End Get
    End Property

    Public Property WaitingForSyncConnection() As Boolean
        Get
            Return m_WaitingForSyncConnection
        End Get
        Set(ByVal Value As Boolean)
            m_WaitingForSyncConnection = Value
        End Set
    End Property

    Public Property OPCSystemsVersion() As Integer
        Get
            Return m_OPCSystemsVersion
        End Get
        Set(ByVal Value As Integer)
            m_OPCSystemsVersion = Value
        End Set
    End Property

    Public ReadOnly Property PenIndexes() As Integer()
        Get
            Return m_PenIndexes
        End Get
    End Property

    Public Property LastUpdateDateTime() As Date
        Get
            Return m_LastUpdateDateTime
        End Get
        Set(ByVal Value As Date)
            m_LastUpdateDateTime = Value
        End Set
    End Property

    Public Property LastUpdateTrendDateTime() As Date
        Get
            Return m_LastUpdateTrendDateTime
        End Get
        Set(ByVal Value As Date)
            m_LastUpdateTrendDateTime = Value
        End Set
    End Property

    Public ReadOnly Property LastMatchingIndex() As Integer
        Get
            Return m_LastMatchingIndex
        End Get
    End Property

    Public Property LicenseMode() As Integer
        Get
            Return m_LicenseMode
        End Get
        Set(ByVal Value As Integer)
            m_LicenseMode = Value
        End Set
    End Property

    Public Property Failure() As Boolean
        Get
            Return m_Failure
        End Get
        Set(ByVal Value As Boolean)
            m_Failure = Value
        End Set
    End Property

    Public Sub New(ByVal NetworkNode As String)
        m_PenIndexes = New Integer(-1) {}
        m_LastUpdateDateTime = Now()
        m_LastUpdateTrendDateTime = Now()
        m_Failure = False
        'Waiting for the Syncronization Connection
        m_WaitingForSyncConnection = False
        m_NetworkNode = NetworkNode
    End Sub

    ''' <summary>
    ''' Elements 1 and 4 of the packet hold the matching index and the tag count; for packet types
    ''' other than 3, tag names begin at element 11.
    ''' </summary>
    Friend Sub AllDataUpdate(ByVal trendData As Object(), ByRef Pens As ClassPen())
        Dim datIndex As Integer
        Dim tagNameStart As Integer
        Dim intTagCount As Integer
        Dim intPenIndex As Integer
        Dim objPen As ClassPen
        Dim intPen As Integer
        Dim strTag As String


        ' Any exception, such as a short packet or a bad conversion, is swallowed. The fields
        ' assigned before the failure keep their new values, and m_PenIndexes may be only partly
        ' filled.
        Try
            Select Case CInt(trendData(2))
                Case Is <> 3
                    tagNameStart = 11
            End Select

            m_LastMatchingIndex = CInt(trendData(1))

            intTagCount = CInt(trendData(4))
            m_LastUpdateDateTime = Now()

            ' Replaces the previous mapping entirely, so indexes always describe the latest
            ' packet's tag order.
            ReDim m_PenIndexes(intTagCount - 1)
            For datIndex = 0 To m_PenIndexes.GetLength(0) - 1
                intPen = 0
                intPenIndex = 0
                For Each objPen In Pens
                    ' Counted before the match test, so the first pen in Pens gets 1 and 0 stays
                    ' free to mean no match.
                    intPen = intPen + 1
                    ' Only pens on this node are compared, because packet tag names are relative
                    ' to the node.
                    If objPen.NetworkNode = m_NetworkNode Then
                        If NetworkNode = "localhost" Then
                            strTag = objPen.TagPath
                        Else
                            strTag = objPen.TagPath
                            ' Drops the "\\" prefix, the node name and the following backslash:
                            ' with node "PC1", "\\PC1\Ramp.Value" loses 2 + 3 + 1 = 6 characters
                            ' and becomes "Ramp.Value".
                            strTag = strTag.Remove(0, m_NetworkNode.Length + 3)
                        End If
                        If strTag = trendData(tagNameStart + datIndex) Then
                            intPenIndex = intPen
                            Exit For
                        End If
                    End If
                Next
                m_PenIndexes(datIndex) = intPenIndex
            Next datIndex
        Catch ex As Exception
            'do not report error
        End Try


    End Sub

    ''' <summary>
    ''' For "\\PC1\Ramp" this gives "PC1". A path without the leading "\\", or with no backslash
    ''' after the node name, gives "localhost".
    ''' </summary>
    Private Function GetNetworkNodeFromTag(ByVal TagName As String) As String
        Dim ReturnString As String

        ReturnString = TagName
        If ReturnString.StartsWith("\\") = True Then
            'Remove the slashes leading the machine name
            ReturnString = ReturnString.Remove(0, 2)
            'Remove everything from the "\" backslash to the end
            Dim Place As Integer
            Place = ReturnString.IndexOf("\")
            If Place > 0 Then
                ReturnString = ReturnString.Remove(Place)
            Else
                ReturnString = "localhost"
            End If
        Else
            'The tagpath has no network node, return localhost
            ReturnString = "localhost"
        End If

        Return ReturnString
    End Function

    ''' <summary>
    ''' For "\\PC1\Ramp.Value" this gives "Ramp.Value". "\\PC1" with no backslash after the node
    ''' gives "", and a path without "\\" is returned as it is.
    ''' </summary>
    Private Function GetShortNameFromTag(ByVal TagName As String) As String
        Dim ReturnString As String

        ReturnString = TagName
        If ReturnString.StartsWith("\\") = True Then
            'Remove the slashes leading the machine name
            ReturnString = ReturnString.Remove(0, 2)
            'Remove everything up to and including the "\" backslash
            Dim Place As Integer
            Place = ReturnString.IndexOf("\")
            If Place > 0 Then
                ReturnString = ReturnString.Remove(0, Place + 1)
            Else
                ReturnString = ""
            End If
        Else
            'The tagpath has no network node, return it as is
            ReturnString = TagName
        End If

        Return ReturnString
    End Function

End Class
