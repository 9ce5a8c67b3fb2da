''' <summary>
''' Keeps, for one network node, the mapping from tag names in incoming history trend packets to
''' positions in the control's pen array. AllDataUpdate reads a packet, rebuilds the per-packet pen
''' index list and adds each newly seen tag name to a running list. The two private helpers split a
''' "\\node\tag" path, so pens can be matched by node and short tag name.
''' </summary>
Friend Class ClassHistoryNetworkNodeInfo

    Private m_NetworkNode As String
    ''' <summary>
    ''' Grows by one entry for each tag name first seen in any packet and stays aligned with
    ''' m_TagPaths, so the same position holds the pen index for that name.
    ''' </summary>
    Private m_PenIndexes As Integer()
    ''' <summary>
    ''' Rebuilt on every type 3 packet; each entry is the 1-based pen position for the packet's tag
    ''' at that index, or 0 when no pen matched.
    ''' </summary>
    Private m_UpdateTrendPenIndexes As Integer()
    Private m_TagPaths As String()
    Private m_LastMatchingIndex As Integer
    Private m_LicenseMode As Integer

    Public ReadOnly Property NetworkNode() As String
        Get
            Return m_NetworkNode
        End Get
    End Property

    Public ReadOnly Property PenIndexes() As Integer()
        Get
            Return m_PenIndexes
        End Get
    End Property

    Public ReadOnly Property UpdateTrendPenIndexes() As Integer()
        Get
            Return m_UpdateTrendPenIndexes
        End Get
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

    Public Sub New(ByVal NetworkNode As String)
        m_PenIndexes = New Integer(-1) {}
        m_UpdateTrendPenIndexes = New Integer(-1) {}
        m_TagPaths = New String(-1) {}
        m_NetworkNode = NetworkNode
    End Sub

    ''' <summary>
    ''' Only packets whose element 2 is 3 are handled; any other type leaves all state unchanged.
    ''' Elements 1 and 4 hold the matching index and the tag count, and tag names begin at element
    ''' 12.
    ''' </summary>
    Friend Sub AllDataUpdate(ByVal trendData As Object(), ByRef Pens As ClassPen())
        Dim iterateIndex As Integer
        Dim tagNameStart As Integer
        Dim packetTagCount As Integer
        Dim penIndex As Integer
        Dim localPen As ClassPen
        Dim pathIndex As Integer
        Dim exists As Boolean
        Dim TagName As String
        Dim penCount As Integer

        Select Case CInt(trendData(2))
            Case 3
                tagNameStart = 12

                m_LastMatchingIndex = CInt(trendData(1))

                packetTagCount = CInt(trendData(4))
                ' A count of 0 gives an empty array, so the early exit below leaves no stale
                ' entries from an earlier packet.
                ReDim m_UpdateTrendPenIndexes(packetTagCount - 1)
                For iterateIndex = 0 To packetTagCount - 1
                    m_UpdateTrendPenIndexes(iterateIndex) = 0
                Next
                If packetTagCount < 1 Then
                    Exit Sub
                End If
                For iterateIndex = 0 To packetTagCount - 1
                    exists = False
                    TagName = CStr(trendData(tagNameStart + iterateIndex))
                    ' Checks the running list so each name is appended only once across all
                    ' packets.
                    For pathIndex = 0 To m_TagPaths.GetLength(0) - 1
                        If TagName = m_TagPaths(pathIndex) Then
                            exists = True
                            Exit For
                        End If
                    Next
                    penCount = 0
                    penIndex = 0
                    ' penCount counts from 1, so the first pen in Pens is recorded as 1 and 0 can
                    ' mean no match.
                    For Each localPen In Pens
                        penCount = penCount + 1
                        ' A pen matches only if its HistoryTag is on this node and its TagPath,
                        ' with any "\\node\" prefix removed, equals the packet's tag name.
                        If GetNetworkNodeFromTag(localPen.HistoryTag) = m_NetworkNode Then
                            If TagName = GetShortNameFromTag(localPen.TagPath) Then
                                penIndex = penCount
                                Exit For
                            End If
                        End If
                    Next
                    m_UpdateTrendPenIndexes(iterateIndex) = penIndex
                    If exists = False Then
                        ' ReDim Preserve to the current length adds one slot at the end; the new
                        ' name and its pen index are written to that last slot.
                        ReDim Preserve m_PenIndexes(m_PenIndexes.GetLength(0))
                        ReDim Preserve m_TagPaths(m_TagPaths.GetLength(0))
                        m_TagPaths(m_TagPaths.GetLength(0) - 1) = TagName
                        m_PenIndexes(m_PenIndexes.GetLength(0) - 1) = penIndex
                    End If
                Next iterateIndex
        End Select
    End Sub

    ''' <summary>
    ''' For "\\PC1\Ramp" this gives "PC1". A path without the leading "\\", or without a backslash
    ''' after the node name, such as "\\PC1", gives "localhost".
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
    ''' For "\\PC1\Ramp.Value" this gives "Ramp.Value". A path such as "\\PC1" with no backslash
    ''' after the node gives "", and a path without "\\" is returned unchanged.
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
