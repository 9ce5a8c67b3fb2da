Imports OPCSystemsInterface
''' <summary>
''' Dialog for choosing chart pens. The services tree picks a node. The tags tree loads trend-point
''' groups, tags and parameters, or Direct OPC servers, folders and items, only when a node is
''' expanded. Each kind of node is marked by a string in TreeNode.Tag. An expandable node first gets
''' a child tagged "Empty" as a placeholder, which is replaced by real children on first expansion.
''' </summary>
Public Class FormBrowseTrendPoints

    ''' <summary>
    ''' Guards TreeViewServices_AfterExpand while RefreshBrowseViews rebuilds the tree.
    ''' </summary>
    Private EnableBrowseSelection As Boolean
    Private mOPCSystems As IOPCSystems
    ''' <summary>
    ''' Node the user chose to browse; "" while the Network folder is selected.
    ''' </summary>
    Private ServiceNodeSelected As String
    ''' <summary>
    ''' Node whose service proxy is held in mOPCSystems. Setting it to "" forces the next
    ''' GetOPCSystemsService call to reconnect. It is also stored in new pens and used as the
    ''' "\\node\" prefix for parameter paths.
    ''' </summary>
    Private ServiceNodeRetrieved As String
    ''' <summary>
    ''' Suppresses TreeViewTags_AfterSelect and the selection step at the end of
    ''' TreeViewTags_AfterExpand while trees are rebuilt or expanded in bulk.
    ''' </summary>
    Private EnableTagSelection As Boolean
    Private ParametersArray() As String
    Private ParameterTypesArray() As String
    Private LastNodeSelected As TreeNode
    ''' <summary>
    ''' Controls whether the Add Trend Point context entry is shown.
    ''' </summary>
    Private LastNodeSelectedIsParameter As Boolean = False

    ''' <summary>
    ''' Pens in display order. m_ColPenIndexes maps each pen's TagPath to its 1-based position here,
    ''' so both must change together on every add, insert or delete.
    ''' </summary>
    Private m_Pens As New ArrayList
    ''' <summary>
    ''' Keys are TagPath, values are 1-based positions in m_Pens. A missing key reads back as 0,
    ''' which the code treats as not a pen.
    ''' </summary>
    Private m_ColPenIndexes As New SortedList
    Private m_OPCSystemsVersion As Integer
    ''' <summary>
    ''' Proxy whose OPC browse sessions are open; they are disconnected when mOPCSystems changes or
    ''' the form closes.
    ''' </summary>
    Private mLastUsedOPCSystems As IOPCSystems
    ''' <summary>
    ''' Node used for the "\\node\" prefix of Direct OPC tags; "" or localhost gives no prefix.
    ''' </summary>
    Friend LastServiceNodeForDirectOPCTextUpdate As String

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Returns the pens ordered by TrendOrder, with pens whose TrendOrder is zero or negative
    ''' first. Pens with equal TrendOrder keep their order from m_Pens. An empty list gives a
    ''' zero-length array. The setter replaces the list and inserts each pen so m_Pens stays in
    ''' ascending TrendOrder.
    ''' </summary>
    Public Property Pens() As ClassPen()
        Get
            Dim NextOrder, CurrentOrder As Integer
            Dim Pen As ClassPen
            Dim retPens(m_Pens.Count - 1) As ClassPen
            Dim RetPenCounter As Integer = 0

            'Return the pens in sorted order


            'Loop through all the pens and pick those that have a Trending Order specified
            'that is equivelant to the value that being sorted for
            CurrentOrder = 0

            ' Each pass collects the pens whose TrendOrder equals CurrentOrder, then moves
            ' CurrentOrder to the next larger TrendOrder present. Example: orders 3, -2, 1 come back
            ' as -2 (pass 0), then 1, then 3. The loop ends once every pen has been placed.
            While RetPenCounter < m_Pens.Count
                'Loop through all the pens in the collection
                For Each Pen In m_Pens
                    ' Negative orders can only match in the first pass, where CurrentOrder is 0, so
                    ' they sort together with 0.
                    If Pen.TrendOrder = CurrentOrder Or (Pen.TrendOrder < 0 And CurrentOrder = 0) Then
                        retPens(RetPenCounter) = Pen
                        RetPenCounter += 1
                    End If
                Next

                'Loop through all the pens in the collection a second time
                NextOrder = Integer.MaxValue
                ' NextOrder starts at Integer.MaxValue and ends as the smallest TrendOrder above
                ' CurrentOrder.
                For Each Pen In m_Pens
                    If NextOrder > Pen.TrendOrder And Pen.TrendOrder > CurrentOrder Then
                        NextOrder = Pen.TrendOrder
                    End If
                Next
                CurrentOrder = NextOrder
            End While

            Return retPens
        End Get
        Set(ByVal Value As ClassPen())
            Dim Pen As ClassPen
            Dim StoredPosition, InsertPosition As Integer
            Dim OtherPen As ClassPen

            m_Pens.Clear()
            m_ColPenIndexes.Clear()

            For Each Pen In Value
                If Pen Is Nothing Then
                    Continue For
                End If

                'Check to see if the Pen is in the collection
                'if so do nothing
                InsertPosition = 1
                ' A missing key reads back as Nothing, which becomes 0 in an Integer, so 1 or more
                ' means the tag is already a pen and is skipped.
                StoredPosition = m_ColPenIndexes(Pen.TagPath)

                If StoredPosition >= 1 Then
                    Continue For
                End If

                ' InsertPosition counts the pens whose TrendOrder is not above the new pen's and
                ' becomes its 1-based position. Every pen with a larger TrendOrder moves down one
                ' place, so its stored index rises by 1. Example: with orders 1 and 3 present, a
                ' new order-2 pen takes position 2 and the order-3 pen goes from 2 to 3.
                For Each OtherPen In m_Pens
                    If Pen.TrendOrder < OtherPen.TrendOrder Then
                        StoredPosition = Me.m_ColPenIndexes(OtherPen.TagPath)
                        m_ColPenIndexes.Item(OtherPen.TagPath) = StoredPosition + 1
                    Else
                        InsertPosition += 1
                    End If
                Next

                'Add in the pen
                m_ColPenIndexes.Add(Pen.TagPath, InsertPosition)
                ' The 1-based position minus one is the ArrayList index.
                m_Pens.Insert(InsertPosition - 1, Pen)
            Next

            ' Rebuild the list view from m_Pens so its order matches the new ordering.
            RefreshPenList()

        End Set
    End Property

    ''' <summary>
    ''' Connects to the node text exactly as typed, whether a host name, an IP address or localhost.
    ''' </summary>
    Private Sub ButtonSelectNode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSelectNode.Click

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ServiceNodeSelected = TextBoxSelectedNode.Text
        LastServiceNodeForDirectOPCTextUpdate = ServiceNodeSelected
        ShowTags(ServiceNodeSelected)
        EnableTagSelection = True

        Me.Text = "Browse Tags - " & ServiceNodeSelected

    End Sub

    ''' <summary>
    ''' Local and network-node selections connect to that node and list its trend points. The
    ''' Network folder clears the selected node.
    ''' </summary>
    Private Sub TreeViewServices_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewServices.AfterSelect
        TreeViewTags.Nodes.Clear()

        If TreeViewServices.SelectedNode Is Nothing Then Return

        EnableTagSelection = False

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        If e.Node.Tag = "Local" Then
            'Selected Node Local
            ServiceNodeSelected = "localhost"
            LastServiceNodeForDirectOPCTextUpdate = ServiceNodeSelected
            TextBoxSelectedNode.Text = ServiceNodeSelected
            ShowTags(ServiceNodeSelected)
            Me.Text = "Trend Point Tags - Local"
            EnableTagSelection = True
        ElseIf e.Node.Tag = "NetworkNode" Then
            'Selected Node in Network Collection

            ServiceNodeSelected = e.Node.Text
            LastServiceNodeForDirectOPCTextUpdate = ServiceNodeSelected
            TextBoxSelectedNode.Text = ServiceNodeSelected
            ShowTags(ServiceNodeSelected)
            Me.Text = "Trend Point Tags - " & e.Node.Text
            EnableTagSelection = True
        ElseIf e.Node.Tag = "Network" Then
            TreeViewTags.Nodes.Clear()
            ServiceNodeSelected = ""
            LastServiceNodeForDirectOPCTextUpdate = ServiceNodeSelected
            Me.Text = "Trend Point Tags"
            EnableTagSelection = True
            Return
        End If

    End Sub

    Private Sub FormBrowseTrendPoints_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ReleaseOPCBrowseNodes()
    End Sub

    ''' <summary>
    ''' Selecting the first data type raises SelectedIndexChanged, which runs UpdateFinalTag once
    ''' before anything is browsed.
    ''' </summary>
    Private Sub FormBrowseTrendPoints_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ComboBoxDirectOPCDataType.SelectedIndex = 0
        RefreshBrowseViews()
    End Sub


    ''' <summary>
    ''' Resets both trees. Local and Network get placeholder children so they can be expanded;
    ''' Network is filled on first expansion.
    ''' </summary>
    Private Sub RefreshBrowseViews()
        TreeViewTags.Nodes.Clear()
        TreeViewServices.Nodes.Clear()

        'Hook the expand and after select events up to blank lists
        EnableBrowseSelection = False

        'Fill the services tree with all the available services
        Dim RootNode As TreeNode = TreeViewServices.Nodes.Add("OPC Systems Services")
        RootNode.ImageIndex = 7
        RootNode.Tag = "OPC Systems"

        RootNode = TreeViewServices.Nodes.Add("Local")
        RootNode.ImageIndex = 3
        RootNode.Tag = "Local"

        RootNode = RootNode.Nodes.Add("Local")
        RootNode.ImageIndex = 3
        RootNode.Tag = "Empty"

        RootNode = TreeViewServices.Nodes.Add("Network")
        RootNode.ImageIndex = 4
        RootNode.Tag = "Network"
        RootNode = RootNode.Nodes.Add("Network")
        RootNode.ImageIndex = 4
        RootNode.Tag = "Empty"

        EnableBrowseSelection = True

    End Sub

    ''' <summary>
    ''' Fills the Network folder with hosts from ReturnHosts, tried up to three times: again after
    ''' an exception and again if the list is empty. If every attempt fails, the folder stays empty.
    ''' </summary>
    Private Sub RefreshNetworkNodeServices(ByRef RootNode As TreeNode)

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        'Enumerate the network hosts into the list
        Dim netnodes() As String

        Try
            netnodes = ReturnHosts()
        Catch ex As Exception

            Try
                netnodes = ReturnHosts()
            Catch ex2 As Exception
            End Try

        End Try

        Try
            ' netnodes is Nothing when both earlier calls threw; the outer Try absorbs the
            ' resulting exception.
            If netnodes.GetLength(0) < 1 Then
                Try
                    netnodes = ReturnHosts()
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try

        If netnodes Is Nothing Then Return

        Dim TemporaryNode As TreeNode
        Dim Networkname As String

        For Each Networkname In netnodes
            TemporaryNode = RootNode.Nodes.Add(Networkname)
            TemporaryNode.ImageIndex = 3
            TemporaryNode.Tag = "NetworkNode"
            TemporaryNode = TemporaryNode.Nodes.Add(Networkname)
            TemporaryNode.ImageIndex = 1
            TemporaryNode.Tag = "Empty"
        Next

        TreeViewServices.Sorted = False

    End Sub

    ''' <summary>
    ''' On first expansion removes the placeholder. Only the Network folder loads children; Local
    ''' and network nodes are just selected, and their tags load through AfterSelect.
    ''' </summary>
    Private Sub TreeViewServices_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewServices.AfterExpand
        If EnableBrowseSelection = False Then Return

        'Check to see if dummy node has to be clicked, if so remove it and add some real ones
        If e.Node.FirstNode.Tag = "Empty" Then
            'Must expand node add  Actual tags the for selected device

            e.Node.Nodes.Remove(e.Node.FirstNode)

            With e.Node
                If .Tag = "Local" Then
                    e.Node.Expand()
                    TreeViewServices.SelectedNode = e.Node
                ElseIf .Tag = "NetworkNode" Then
                    e.Node.Expand()
                    TreeViewServices.SelectedNode = e.Node
                ElseIf .Tag = "Network" Then
                    RefreshNetworkNodeServices(e.Node)
                    e.Node.Expand()
                    TreeViewServices.SelectedNode = e.Node
                End If
            End With

        End If

    End Sub

    ''' <summary>
    ''' Fills the tags tree, or the children of RootNode, with the trend-point tags and then the
    ''' groups under ReferenceGroup; "" means the top level. With service version 44 or later the
    ''' top level also gets the DirectOPC node.
    ''' </summary>
    Private Sub ShowTags(ByVal NetworkNode As String, Optional ByVal ReferenceGroup As String = "", Optional ByRef RootNode As TreeNode = Nothing)
        Dim Groupname As String
        Dim OPCTagname As String

        'Initialize the OPC Server Object
        If GetOPCSystemsService(NetworkNode) = False Then
            MessageBox.Show("Cannot Retrieve OPC Systems Service On Selected Network Node", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        Try
            ' A failing call means the cached proxy no longer answers. It is dropped, and
            ' ServiceNodeRetrieved is cleared so GetOPCSystemsService reconnects.
            m_OPCSystemsVersion = mOPCSystems.GetVersion
        Catch ex As Exception
            m_OPCSystemsVersion = 0

            Try
                mOPCSystems = Nothing
            Catch ex2 As Exception
            End Try

            ServiceNodeRetrieved = ""

            If GetOPCSystemsService(NetworkNode) = False Then
                MessageBox.Show("Cannot Retrieve OPC Systems Service On Selected Network Node", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If

        End Try

        If RootNode Is Nothing Then
            'Get the selected node
            TreeViewTags.Nodes.Clear()
        Else
            RootNode.Nodes.Clear()
        End If

        Dim TemporaryNode As TreeNode

        ' The DirectOPC node needs service version 44 or later, the same limit ShowOPCServers
        ' checks.
        If m_OPCSystemsVersion >= 44 Then
            If RootNode Is Nothing Then

                'Add the "DirectOPC Tree Node
                TemporaryNode = TreeViewTags.Nodes.Add("DirectOPC")
                TemporaryNode.ImageIndex = 13
                TemporaryNode.Tag = "DirectOPCYanwer2719KE"
                TemporaryNode = TemporaryNode.Nodes.Add("DirectOPC")
                TemporaryNode.ImageIndex = 1
                TemporaryNode.Tag = "Empty"

            End If
        End If

        'Iterate through all the Tag Group Names 
        Dim GroupnameArray() As String
        Dim OPCTagnameArray() As String
        Dim TagsCounter As Integer

        GroupnameArray = CType(mOPCSystems.GetTrendPointGroupNames(ReferenceGroup), String())
        OPCTagnameArray = CType(mOPCSystems.GetTrendPointTagNames(ReferenceGroup), String())

        TagsCounter = 0

        'Turn on or off the No TrendPoints Label
        If GroupnameArray.GetLength(0) < 1 And OPCTagnameArray.GetLength(0) < 1 Then
            ' Set for each level loaded, so expanding a group with no tags or subgroups also shows
            ' the label.
            LabelNoTrendPoints.Visible = True
        Else
            LabelNoTrendPoints.Visible = False
        End If


        ' Tags are added before groups, so at each level tags list first. Each tag gets a
        ' placeholder child so it shows an expand glyph; its parameters load on expansion.
        Dim TagNodes(OPCTagnameArray.GetLength(0) - 1) As TreeNode

        For Each OPCTagname In OPCTagnameArray
            TemporaryNode = New TreeNode(OPCTagname)
            TemporaryNode.ImageIndex = 6
            TemporaryNode.Tag = "TagYanwer2719KE"

            TemporaryNode.Nodes.Add("Empty")

            TagNodes(TagsCounter) = TemporaryNode
            TagsCounter += 1

        Next

        If RootNode Is Nothing Then
            TreeViewTags.Nodes.AddRange(TagNodes)
        Else
            RootNode.Nodes.AddRange(TagNodes)
        End If


        For Each Groupname In GroupnameArray
            If RootNode Is Nothing Then
                TemporaryNode = TreeViewTags.Nodes.Add(Groupname)
            Else
                TemporaryNode = RootNode.Nodes.Add(Groupname)
            End If

            TemporaryNode.ImageIndex = 0
            TemporaryNode.Tag = "GroupYanwer2719KE"
            Dim PlaceholderNode As TreeNode = TemporaryNode.Nodes.Add("Group")
            PlaceholderNode.ImageIndex = 1
            PlaceholderNode.Tag = "Empty"
        Next

    End Sub

    ''' <summary>
    ''' Lists the OPC servers visible to the service under RootNode, which must not be Nothing even
    ''' though it is Optional. Under a network node the list comes from that remote node.
    ''' </summary>
    Private Sub ShowOPCServers(ByVal NetworkNode As String, Optional ByRef RootNode As TreeNode = Nothing)

        'Initialize the OPC Server Object
        If GetOPCSystemsService(NetworkNode) = False Then
            MessageBox.Show("Cannot Retrieve OPC Systems Service On Selected Network Node", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        'Get the Selected Remote Node to display on
        Dim SelectedRemoteNode As String
        If RootNode.Tag = "NetworkNodeYanwer2719KE" Then
            SelectedRemoteNode = RootNode.Text
        Else
            SelectedRemoteNode = ""
        End If

        Dim TemporaryNode As TreeNode
        Dim OPCServerPath As String
        Dim VersionNumber As Integer

        'Check to see if the OPC Systems is a different object than that used on an previous
        'browse session, if so disconnect from all of the formally used servers.
        CheckIfDifferentOPCSystems()

        'Get the version of the OPC Systems Service
        Try
            VersionNumber = mOPCSystems.GetVersion
        Catch ex As Exception
            Try
                mOPCSystems = Nothing
            Catch ex2 As Exception
            End Try
            ServiceNodeRetrieved = ""
            If GetOPCSystemsService(NetworkNode) = False Then
                MessageBox.Show("Cannot Retrieve OPC Systems Service On Selected Network Node", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
        End Try

        'Check to see if version is over 44
        If VersionNumber < 44 Then
            MessageBox.Show("Cannot Retrieve DirectOPC access on this version of the OPC Systems Service", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        EnableTagSelection = False

        If RootNode Is Nothing Then
            'Get the selected node
            TreeViewTags.Nodes.Clear()
        Else
            RootNode.Nodes.Clear()
        End If

        Try
            VersionNumber = mOPCSystems.GetVersion
        Catch ex As Exception
            Return
        End Try

        'Check to see if Local OPC Server or Remote OPC Server
        Dim BrowsingInstanceKey As String
        ' Browse sessions are keyed by this prefix plus the instance GUID. The same keys are later
        ' passed to DisconnectFromServers.
        If SelectedRemoteNode = "" Then
            'Local OPC Systems Server
            BrowsingInstanceKey = "L" & ModuleNetworkConnect.GetInstanceGUIDForOPCBrowsing
        Else
            'Remote OPC Systems Server
            BrowsingInstanceKey = "R" & ModuleNetworkConnect.GetInstanceGUIDForOPCBrowsing
        End If

        'Get the latest list of OPC Servers
        Dim VersionNum As Integer = 0
        Dim OPCServerPaths() As String = mOPCSystems.GetListOfOPCServers3(SelectedRemoteNode, BrowsingInstanceKey, VersionNum)

        If OPCServerPaths Is Nothing Then Return
        ' Same error convention as the other service calls: "Error" first, then the message.
        If OPCServerPaths.GetLength(0) > 1 Then
            If OPCServerPaths(0) = "Error" Then
                MessageBox.Show(OPCServerPaths(1), "Error Returning OPC Server List", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
        End If

        For Each OPCServerPath In OPCServerPaths
            TemporaryNode = RootNode.Nodes.Add(OPCServerPath)
            TemporaryNode.ImageIndex = 12
            TemporaryNode.Tag = "OPCServerYanwer2719KE"
            Dim PlaceholderNode As TreeNode = TemporaryNode.Nodes.Add(OPCServerPath)
            PlaceholderNode.ImageIndex = 12
            PlaceholderNode.Tag = "Empty"

        Next

        EnableTagSelection = True

    End Sub

    ''' <summary>
    ''' Lists the network nodes known to the service under RootNode, which must not be Nothing. A
    ''' failing service call leaves the tree unchanged.
    ''' </summary>
    Private Sub ShowNetworkNodes(ByRef RootNode As TreeNode)
        Dim Nodelist() As String

        'Get the Current List of Network Nodes
        Try
            CheckIfDifferentOPCSystems()
            Nodelist = CType(mOPCSystems.GetListOfNetworkNodes, String())
        Catch ex As Exception
            Return
        End Try

        If RootNode Is Nothing Then
            'Get the selected node
            TreeViewTags.Nodes.Clear()
        Else
            RootNode.Nodes.Clear()
        End If

        If Nodelist Is Nothing = False Then
            Dim TemporaryNode As TreeNode
            Dim Nodename As String

            For Each Nodename In Nodelist
                TemporaryNode = RootNode.Nodes.Add(Nodename)
                TemporaryNode.ImageIndex = 3
                TemporaryNode.Tag = "NetworkNodeYanwer2719KE"
                TemporaryNode = TemporaryNode.Nodes.Add(Nodename)
                TemporaryNode.ImageIndex = 1
                TemporaryNode.Tag = "Empty"
            Next

        End If

    End Sub

    ''' <summary>
    ''' Lists the parameter names of one trend-point tag under RootNode, which must not be Nothing.
    ''' </summary>
    Private Sub ShowParameters(ByVal NetworkNode As String, Optional ByVal FullTagPath As String = "", Optional ByRef RootNode As TreeNode = Nothing)
        Dim Parameter, GroupPath, NodeTagPath As String
        Dim VersionNumber As Integer

        'Initialize the OPC Server Object
        If GetOPCSystemsService(NetworkNode) = False Then
            MessageBox.Show("Cannot Retrieve OPC Systems Service On Selected Network Node", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        'Get the Version
        Try
            VersionNumber = mOPCSystems.GetVersion
        Catch ex As Exception
            Try
                mOPCSystems = Nothing
            Catch ex2 As Exception
            End Try
            ServiceNodeRetrieved = ""
            If GetOPCSystemsService(NetworkNode) = False Then
                MessageBox.Show("Cannot Retrieve OPC Systems Service On Selected Network Node", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If
        End Try

        'Get the path of the whole node
        GroupPath = RootNode.Text

        'Get the group of the tag
        If FullTagPath.Length > GroupPath.Length Then
            ' Removes ".<tag>" from the end of the full path, leaving the tag's group path.
            ' Example: "Area1.Pump.Flow" with tag "Flow" gives "Area1.Pump"; a top-level tag
            ' "Flow" gives "".
            NodeTagPath = FullTagPath.Remove(FullTagPath.Length - (GroupPath.Length + 1), GroupPath.Length + 1)
        Else
            NodeTagPath = ""
        End If

        'Show the Parameters on the Root Node
        Dim ParameterNames() As String

        ParameterNames = CType(mOPCSystems.GetTrendPointParameterNames(GroupPath, NodeTagPath), String())

        EnableTagSelection = False

        If RootNode Is Nothing Then
            'Get the selected node
            TreeViewTags.Nodes.Clear()
        Else
            RootNode.Nodes.Clear()
        End If

        Dim TemporaryNode As TreeNode
        For Each Parameter In ParameterNames
            TemporaryNode = RootNode.Nodes.Add(Parameter)

            'Set the image of the parameter
            Select Case Parameter
                ' Value, alarm and TimeOn parameters get their own icons; all other parameters
                ' share index 11.
                Case "Value"
                    TemporaryNode.ImageIndex = 8
                Case "HighHighAlarmLimit"
                    TemporaryNode.ImageIndex = 9
                Case "HighAlarmLimit"
                    TemporaryNode.ImageIndex = 9
                Case "LowAlarmLimit"
                    TemporaryNode.ImageIndex = 9
                Case "LowLowAlarmLimit"
                    TemporaryNode.ImageIndex = 9
                Case "DigitalAlarmLimit"
                    TemporaryNode.ImageIndex = 9
                Case "AlarmStatusHighHigh"
                    TemporaryNode.ImageIndex = 9
                Case "AlarmStatusHigh"
                    TemporaryNode.ImageIndex = 9
                Case "AlarmStatusLow"
                    TemporaryNode.ImageIndex = 9
                Case "AlarmStatusLowLow"
                    TemporaryNode.ImageIndex = 9
                Case "AlarmStatusDigital"
                    TemporaryNode.ImageIndex = 9

                Case Else
                    If Parameter.Contains("TimeOn") = True Then
                        TemporaryNode.ImageIndex = 10
                    Else
                        TemporaryNode.ImageIndex = 11
                    End If
            End Select

            TemporaryNode.Tag = "ParameterYanwer2719KE"
        Next

        EnableTagSelection = True

    End Sub

    ''' <summary>
    ''' Returns True when mOPCSystems holds an answering proxy for NetworkNode. A cached proxy is
    ''' reused only when the node name matches ServiceNodeRetrieved exactly. Any change of node
    ''' clears the parameter strings and the version before reconnecting.
    ''' </summary>
    Private Function GetOPCSystemsService(ByVal NetworkNode As String) As Boolean
        'Use service of local computer or remote, control if need to retrieve service on certain machine or local
        Dim ServiceUrl As String

        If mOPCSystems IsNot Nothing = True And NetworkNode = ServiceNodeRetrieved Then Return True
        ' Recorded before connecting. On failure mOPCSystems stays Nothing, so the next call with
        ' the same node still reconnects.
        ServiceNodeRetrieved = NetworkNode

        'Clear the parameter strings
        ClearParameterStrings()

        'Set the Version to zero since cleared out the service
        Try
            m_OPCSystemsVersion = 0
            mOPCSystems = Nothing
        Catch ex As Exception
        End Try

        RegClientChannel()

        'Get the Service
        Try
            ServiceUrl = "tcp://" & NetworkNode & ":58723/OPC Systems Interface"

            ' Activator.GetObject only builds a remoting proxy without contacting the server, so
            ' the GetVersion call below is what shows the service answers.
            mOPCSystems = CType(Activator.GetObject(GetType(IOPCSystems), ServiceUrl), IOPCSystems)
            Try
                m_OPCSystemsVersion = mOPCSystems.GetVersion
            Catch ex As Exception
                m_OPCSystemsVersion = 0
                ' With the proxy cleared, CheckIfDifferentOPCSystems disconnects the previous
                ' service's browse sessions and forgets that service.
                mOPCSystems = Nothing
                'Check if need to release the OPC Systems service for that window from the 
                'previous OPC Systems object because a different OPC Systems Object is being used
                CheckIfDifferentOPCSystems()
                Return False
            End Try
        Catch ex As Exception
            Return False
        End Try

        'Check if need to release the OPC Systems service for that window from the 
        'previous OPC Systems object because a different OPC Systems Object is being used
        CheckIfDifferentOPCSystems()

        'Retrieve the parameter strings
        GetParameterStrings()

        Return True

    End Function

    ''' <summary>
    ''' Loads children on first expansion. Trend-point groups and tags load through ShowTags and
    ''' ShowParameters, network-node and DirectOPC nodes list servers or network nodes, and any
    ''' other node is browsed as an OPC server or folder for branches and items. When selection is
    ''' enabled, it ends by selecting the expanded node.
    ''' </summary>
    Private Sub TreeViewTags_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewTags.AfterExpand

        'Check to see if dummy node has to be clicked, if so remove it and add some real ones

        Dim TemporaryNode As TreeNode
        ' Stays True only for nodes that match none of the marker tags below, that is OPC servers,
        ' folders and items.
        Dim IsItem As Boolean = True
        With e.Node
            If .Tag = "GroupYanwer2719KE" Then
                'Check to see if the checkbox for the direct opc should change
                Me.CheckBoxDirectOPC.Checked = False


                If e.Node.FirstNode.Tag = "Empty" Then
                    e.Node.Nodes.Remove(e.Node.FirstNode)
                End If

                'Have to add dummy object with nothing in it to keep the 
                'if item object from adding a secondary top level group
                IsItem = False

                ' FullPath uses "." as separator (set on TreeViewTags), so the group path sent to
                ' the service is the dotted chain of group names.
                ShowTags(ServiceNodeSelected, e.Node.FullPath, e.Node)

            End If

            If .Tag = "TagYanwer2719KE" Then
                'Check to see if the checkbox for the direct opc should change
                Me.CheckBoxDirectOPC.Checked = False

                If e.Node.FirstNode.Tag = "Empty" Then
                    e.Node.Nodes.Remove(e.Node.FirstNode)
                End If

                'Have to add dummy object with nothing in it to keep the 
                'if item object from adding a secondary top level group
                IsItem = False

                ShowParameters(ServiceNodeSelected, e.Node.FullPath, e.Node)


            End If

            If .Tag = "NetworkNodeYanwer2719KE" Then
                'Check to see if the checkbox for the direct opc should change
                Me.CheckBoxDirectOPC.Checked = True

                If e.Node.FirstNode.Tag = "Empty" Then
                    e.Node.Nodes.Remove(e.Node.FirstNode)
                End If

                'Have to add dummy object with nothing in it to keep the 
                'if item object from adding a secondary top level group
                IsItem = False

                ShowOPCServers(ServiceNodeSelected, e.Node)
            End If

            If .Tag = "DirectOPCYanwer2719KE" Then
                'Check to see if the checkbox for the direct opc should change
                Me.CheckBoxDirectOPC.Checked = True


                If e.Node.FirstNode.Tag = "Empty" Then
                    e.Node.Nodes.Remove(e.Node.FirstNode)
                End If

                'Have to add dummy object with nothing in it to keep the 
                'if item object from adding a secondary top level group
                IsItem = False

                ' The DirectOPC root lists the local OPC servers, then adds a RemoteOPC child that
                ' lists network nodes when expanded.
                If e.Node.Text = "DirectOPC" Then
                    'Show all the opc servers in the OPC Servers directory
                    ShowOPCServers(ServiceNodeSelected, e.Node)

                    'Show and add any nodes to the network nodes folder
                    TemporaryNode = e.Node.Nodes.Add("RemoteOPC")
                    TemporaryNode.ImageIndex = 13
                    TemporaryNode.Tag = "DirectOPCYanwer2719KE"
                    Dim PlaceholderNode As TreeNode = TemporaryNode.Nodes.Add("RemoteOPC")
                    PlaceholderNode.ImageIndex = 13
                    PlaceholderNode.Tag = "Empty"
                End If

                If e.Node.Text = "RemoteOPC" Then
                    'Refresh the remote nodes browse network
                    ShowNetworkNodes(e.Node)
                End If

            End If


        End With

        If IsItem Then
            'Check to see if the checkbox for the direct opc should change
            Me.CheckBoxDirectOPC.Checked = True
        End If

        'Check if has already expanded, if so then go to the next folder
        If e.Node.FirstNode IsNot Nothing AndAlso e.Node.FirstNode.Tag = "Empty" Then

            'Expand the Node with first level search.

            'Must expand node add  Actual tags the for selected device
            e.Node.Nodes.Remove(e.Node.FirstNode)

            ' Only reached while the placeholder was still present, so each OPC server or folder
            ' is browsed once; later expansions reuse the loaded children.
            If IsItem Then
                'Expand the Node with opc search.

                windows.Forms.Cursor.Current = Cursors.WaitCursor


                'Check if dummy node has to be clicked, if so remove it and add some real ones
                Dim parentNode As TreeNode = e.Node

                'Get the Server node of the selected opc item
                With e.Node
                    ' Walk up to the owning OPC server node; a node without a server ancestor is
                    ' left alone.
                    While parentNode.Tag <> "OPCServerYanwer2719KE"

                        parentNode = parentNode.Parent

                        If parentNode Is Nothing Then

                            windows.Forms.Cursor.Current = Cursors.Default
                            Exit Sub
                        End If
                    End While
                End With

                Dim OPCServerPath As String = parentNode.Text

                'Check if it is on a remote computer
                Dim NetworkNodePath As String
                ' For a server under a remote network node the server path is sent as
                ' "node.server", e.g. "PLC01" and "Srv" give "PLC01.Srv".
                If parentNode.Parent.Tag = "NetworkNodeYanwer2719KE" Then
                    NetworkNodePath = parentNode.Parent.Text
                    OPCServerPath = NetworkNodePath & "." & OPCServerPath
                Else
                    NetworkNodePath = ""
                End If


                Dim OPCPathToNode As String

                ' At the server itself the browse path is "", the server root.
                If e.Node.Tag = "OPCServerYanwer2719KE" Then
                    OPCPathToNode = ""
                    parentNode = e.Node
                Else
                    'Get the path from the server to the folder
                    Dim TypeOfNodeString As String = CType(e.Node.Tag, String)

                    ' Folder nodes carry "Folder!" followed by the branch ID from GetOPCBranches4.
                    ' For servers whose names start with RSLinx or National Instruments, and
                    ' whenever that ID is empty, the path is rebuilt from the tree path below the
                    ' server. Example: server path "DirectOPC.Srv" and node path
                    ' "DirectOPC.Srv.A.B" give "A.B".
                    If TypeOfNodeString.Substring(0, 7) = "Folder!" Then
                        If parentNode.Text.StartsWith("RSLinx") Or parentNode.Text.StartsWith("National Instruments") Then
                            OPCPathToNode = e.Node.FullPath.Remove(0, parentNode.FullPath.Length + 1)
                        Else
                            OPCPathToNode = TypeOfNodeString.Substring(7)
                        End If
                        If OPCPathToNode = "" Then OPCPathToNode = e.Node.FullPath.Remove(0, parentNode.FullPath.Length + 1)

                    End If
                End If


                'Browsing instance key of the OPC Systems Server
                Dim BrowsingInstanceKey As String
                ' CheckIfDifferentOPCSystems and ReleaseOPCBrowseNodes disconnect sessions opened
                ' under this key.
                BrowsingInstanceKey = "L" & ModuleNetworkConnect.GetInstanceGUIDForOPCBrowsing


                'Call the to get all the branches of an OPC Server
                Dim OPCBranches() As String = mOPCSystems.GetOPCBranches4(NetworkNodePath, BrowsingInstanceKey, OPCServerPath, OPCPathToNode)

                'Loop though the branches and load the collection
                'Add the Directory Branches to the Browse List
                Dim BranchName, BranchID As String
                Dim TemporaryTreeNode As TreeNode
                Dim OPCBranchIndex As Integer
                If OPCBranches IsNot Nothing Then
                    ' Service results are flat string arrays. A first element "Error" with at
                    ' least two elements means the second element is the message.
                    If OPCBranches.GetLength(0) > 1 Then
                        If OPCBranches(0) = "Error" Then
                            MessageBox.Show(OPCBranches(1), "Error Returning Branches", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If
                    End If

                    ' Branches come as pairs: display name, then branch ID. Example:
                    ' {"A","a1","B","b1"} adds folders A and B tagged "Folder!a1" and "Folder!b1".
                    ' A one-element array or a trailing unpaired element adds nothing.
                    If OPCBranches.GetLength(0) > 1 Then
                        While OPCBranchIndex < OPCBranches.GetLength(0) - 1
                            'Get the next two strings
                            BranchName = OPCBranches(OPCBranchIndex)
                            OPCBranchIndex += 1
                            BranchID = OPCBranches(OPCBranchIndex)
                            OPCBranchIndex += 1


                            'Add new Directory Branch to Tree
                            TemporaryTreeNode = e.Node.Nodes.Add(BranchName)
                            TemporaryTreeNode.ImageIndex = 0
                            TemporaryTreeNode.Tag = "Folder!" & BranchID
                            TemporaryTreeNode = TemporaryTreeNode.Nodes.Add("Empty")
                            TemporaryTreeNode.ImageIndex = 1
                            TemporaryTreeNode.Tag = "Empty"
                        End While
                    End If
                End If


                'Get the OPC Tag Branches
                Dim OPCTags() As String = mOPCSystems.GetBrowseOPCItems3(NetworkNodePath, BrowsingInstanceKey, OPCServerPath, OPCPathToNode)
                If OPCTags Is Nothing Then Return

                ' On an item-browse error the node is collapsed and removed from the tree (an OPC
                ' server node is only emptied) instead of being left half loaded.
                If OPCTags.GetLength(0) > 1 Then
                    If OPCTags(0) = "Error" Then
                        MessageBox.Show(OPCTags(1), "Error Returning OPC Items", MessageBoxButtons.OK, MessageBoxIcon.Error)

                        'Collapse the Nodes
                        e.Node.Collapse()

                        If e.Node.Tag <> "OPCServerYanwer2719KE" Then
                            Try
                                e.Node.Remove()
                            Catch ex As Exception
                            End Try
                        Else
                            Try
                                e.Node.Nodes.Clear()
                            Catch ex As Exception
                            End Try
                        End If

                        Return
                    End If
                End If


                OPCBranchIndex = 0

                'Add the OPC items to the tree
                Dim ItemName As String
                Dim ItemID As String


                Try
                    ' Items come as pairs: display name, then item ID. The ID is stored in the
                    ' node's Tag, which TreeViewTags_AfterSelect copies into TextBoxPenToAdd.
                    ' Exceptions here are ignored, and the items added so far stay.
                    If OPCTags.GetLength(0) > 1 Then
                        While OPCBranchIndex < OPCTags.GetLength(0) - 1
                            'Get the next two strings
                            ItemName = OPCTags(OPCBranchIndex)
                            OPCBranchIndex += 1
                            ItemID = OPCTags(OPCBranchIndex)
                            OPCBranchIndex += 1


                            'Add new Tag Name to Tree
                            TemporaryTreeNode = e.Node.Nodes.Add(ItemName)
                            TemporaryTreeNode.ImageIndex = 8
                            TemporaryTreeNode.Tag = ItemID
                        End While
                    End If
                Catch ex As Exception
                End Try

            End If

        End If

        'Perform the select node on the corresponding Nodes
        If EnableTagSelection = False Then Return

        ' Run the selection logic for the expanded node so the pen text box and Direct OPC
        ' checkbox follow it, then make it the selected node.
        TreeViewTags_AfterSelect(sender, e)

        TreeViewTags.SelectedNode = e.Node

        LastNodeSelected = e.Node

    End Sub

    ''' <summary>
    ''' Fills TextBoxPenToAdd from the selected node. A parameter gives its dotted path, prefixed
    ''' "\\node\" for a remote service; an OPC item gives its item ID; containers clear the box.
    ''' Also switches the Direct OPC checkbox, which rebuilds the final tag.
    ''' </summary>
    Private Sub TreeViewTags_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewTags.AfterSelect

        'Check if need for a connection to the service
        If EnableTagSelection = False Then Return


        If e.Node Is Nothing Then
            'Check to be sure that the logical source object isn't empty
            LastNodeSelectedIsParameter = False
            TextBoxPenToAdd.Text = ""
        Else

            ' Trend-point tags, groups and parameters are not Direct OPC; any other real node is.
            ' Placeholders leave the checkbox as it is.
            If e.Node.Tag = "TagYanwer2719KE" Or e.Node.Tag = "GroupYanwer2719KE" Or e.Node.Tag = "ParameterYanwer2719KE" Then
                'Check to see if the checkbox for the direct opc should change
                Me.CheckBoxDirectOPC.Checked = False

            ElseIf Not e.Node.Tag = "Empty" Then
                'Check to see if the checkbox for the direct opc should change
                Me.CheckBoxDirectOPC.Checked = True
            End If

            'check that has selected tags
            If e.Node.Tag = "TagYanwer2719KE" Or e.Node.Tag = "DirectOPCYanwer2719KE" Or e.Node.Tag = "GroupYanwer2719KE" Or e.Node.Tag = "OPCServerYanwer2719KE" Or e.Node.Tag = "NetworkNodeYanwer2719KE" Or e.Node.Tag = "Empty" Then
                ' Containers and placeholders cannot be added as pens.
                LastNodeSelectedIsParameter = False
                TextBoxPenToAdd.Text = ""
            Else
                ' Set for parameters, OPC items and folders alike; it only controls the context
                ' menu entry.
                LastNodeSelectedIsParameter = True
                'check if the Tag has been selected

                If e.Node.Tag = "ParameterYanwer2719KE" Then
                    Dim nodename As String

                    'Return the full Tagname of the node
                    nodename = TreeViewTags.SelectedNode.FullPath

                    'When showing the local server name do not show the actual name of the server
                    Dim TagFullPath As String

                    ' Example: node PLC01 and path Area1.Pump.Flow.Value give
                    ' "\\PLC01\Area1.Pump.Flow.Value". Localhost or "" leaves the path without a
                    ' prefix.
                    If ServiceNodeRetrieved = "localhost" Or ServiceNodeRetrieved = "" Then
                        TagFullPath = nodename
                    Else
                        TagFullPath = "\\" & ServiceNodeRetrieved & "\" & nodename
                    End If

                    TextBoxPenToAdd.Text = TagFullPath

                Else
                    'Check to see if the Tagname is a Folder
                    Dim NodeTagText As String = CType(e.Node.Tag, String)
                    ' Folders leave TextBoxPenToAdd unchanged.
                    If Not NodeTagText.StartsWith("Folder!") Then

                        TextBoxPenToAdd.Text = NodeTagText

                        'Update the tag
                        UpdateFinalTag()
                    End If
                End If
            End If
        End If

        LastNodeSelected = e.Node

    End Sub

    ''' <summary>
    ''' Repeats the AfterSelect work on click, so clicking the already selected node reloads its
    ''' tags.
    ''' </summary>
    Private Sub TreeViewServices_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeViewServices.Click

        TreeViewTags.Nodes.Clear()

        If TreeViewServices.SelectedNode Is Nothing Then
            Exit Sub
        End If

        EnableTagSelection = False

        Windows.Forms.Cursor.Current = Cursors.WaitCursor

        If TreeViewServices.SelectedNode.Tag = "Local" Then
            'Selected Node Local
            ServiceNodeSelected = "localhost"
            LastServiceNodeForDirectOPCTextUpdate = ServiceNodeSelected
            TextBoxSelectedNode.Text = ServiceNodeSelected
            ShowTags(ServiceNodeSelected)
            Me.Text = "Browse Tags - Local"
        End If
        If TreeViewServices.SelectedNode.Tag = "NetworkNode" Then
            'Selected Node in Network Collection

            ServiceNodeSelected = TreeViewServices.SelectedNode.Text
            LastServiceNodeForDirectOPCTextUpdate = ServiceNodeSelected
            TextBoxSelectedNode.Text = ServiceNodeSelected
            ShowTags(ServiceNodeSelected)
            Me.Text = "Browse Tags - " & TreeViewServices.SelectedNode.Text
        End If
        If TreeViewServices.SelectedNode.Tag = "Network" Then
            TreeViewTags.Nodes.Clear()
            ServiceNodeSelected = ""
            LastServiceNodeForDirectOPCTextUpdate = ServiceNodeSelected
            Me.Text = "Browse Tags"
        End If

        EnableTagSelection = True

    End Sub

    Private Sub GetParameterStrings()

        'Retrieve the Parameters to be displayed
        ParametersArray = mOPCSystems.GetTag_Parameter_Strings
        ParameterTypesArray = mOPCSystems.GetTag_ParameterType_Strings

    End Sub
    ''' <summary>
    ''' Leaves zero-length arrays rather than Nothing.
    ''' </summary>
    Private Sub ClearParameterStrings()
        ReDim ParametersArray(-1)
        ReDim ParameterTypesArray(-1)
    End Sub

    ''' <summary>
    ''' ExpandAll raises AfterExpand for each node, which may browse the service. Selection is
    ''' suppressed so the selected node does not move to each expanded one.
    ''' </summary>
    Private Sub MenuItemExpandAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemExpandAll.Click
        EnableTagSelection = False

        TreeViewTags.ExpandAll()

        EnableTagSelection = True
    End Sub


    Private Sub MenuItemCollapseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemCollapseAll.Click
        TreeViewTags.CollapseAll()
    End Sub

    Private Sub MenuItemExpandGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemExpandGroup.Click
        EnableTagSelection = False

        TreeViewTags.SelectedNode.ExpandAll()

        EnableTagSelection = True
    End Sub

    Private Sub MenuItemCollapseGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemCollapseGroup.Click
        TreeViewTags.SelectedNode.Collapse()
    End Sub

    Private Sub MenuItemAddTrendPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemAddTrendPoint.Click
        AddTrendPoint()
    End Sub

    ''' <summary>
    ''' When mOPCSystems is no longer the proxy last used for browsing, disconnects the old
    ''' service's sessions under both the "L" and "R" keys and remembers the new proxy. Failures are
    ''' swallowed, so an old service that no longer answers does not stop the switch.
    ''' </summary>
    Private Sub CheckIfDifferentOPCSystems()

        'Check to see if the OPC Systems is a different object than that used on an previous
        'browse session, if so disconnect from all of the formally used servers.

        If Not mLastUsedOPCSystems Is mOPCSystems Then
            'When the OPC nodes are different release the resources of the
            'last used OPC Systems
            If Not mLastUsedOPCSystems Is Nothing Then
                'Disconnect from the OPC Servers
                Try
                    Dim VersionNumber As Integer = mLastUsedOPCSystems.GetVersion
                    ' DisconnectFromServers is only called on services reporting a version above
                    ' 1.
                    If VersionNumber > 1 Then
                        Dim LocalBrowsingInstanceKey As String = "L" & ModuleNetworkConnect.GetInstanceGUIDForOPCBrowsing
                        mLastUsedOPCSystems.DisconnectFromServers(LocalBrowsingInstanceKey)
                        Dim RemoteBrowsingInstanceKey As String = "R" & ModuleNetworkConnect.GetInstanceGUIDForOPCBrowsing
                        mLastUsedOPCSystems.DisconnectFromServers(RemoteBrowsingInstanceKey)
                    End If
                Catch ex As Exception
                End Try
            End If

            'Set the pointer to an instance of the OPC Systems object
            mLastUsedOPCSystems = mOPCSystems

        End If

    End Sub

    ''' <summary>
    ''' Same disconnect as CheckIfDifferentOPCSystems, run when the form closes. Afterwards no proxy
    ''' is remembered.
    ''' </summary>
    Friend Sub ReleaseOPCBrowseNodes()
        'Check to see if teh OPC Systems Resource should be relesed
        If Not mLastUsedOPCSystems Is Nothing Then
            'Disconnect from the OPC Servers
            Try
                Dim VersionNumber As Integer = mLastUsedOPCSystems.GetVersion
                If VersionNumber > 1 Then
                    Dim LocalBrowsingInstanceKey As String = "L" & ModuleNetworkConnect.GetInstanceGUIDForOPCBrowsing
                    mLastUsedOPCSystems.DisconnectFromServers(LocalBrowsingInstanceKey)
                    Dim RemoteBrowsingInstanceKey As String = "R" & ModuleNetworkConnect.GetInstanceGUIDForOPCBrowsing
                    mLastUsedOPCSystems.DisconnectFromServers(RemoteBrowsingInstanceKey)
                End If
            Catch ex As Exception
            End Try
            'Set the pointer to an instance of the OPC Systems object
            mLastUsedOPCSystems = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The extra Direct OPC fields are visible only while checked, and every change rebuilds the
    ''' final tag. Images 13 and 6 are the ones the DirectOPC and trend-point tag nodes use.
    ''' </summary>
    Private Sub CheckBoxDirectOPC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxDirectOPC.CheckedChanged
        'Set the graphic for the DirectOPC checkbox
        If CheckBoxDirectOPC.Checked Then
            CheckBoxDirectOPC.ImageIndex = 13
        Else
            CheckBoxDirectOPC.ImageIndex = 6
        End If

        'Set the other controls visible
        LabelDirectOPCAccessPath.Visible = CheckBoxDirectOPC.Checked
        TextBoxDirectOPCAccessPath.Visible = CheckBoxDirectOPC.Checked
        LabelDirectOPCUpdateRate.Visible = CheckBoxDirectOPC.Checked
        TextBoxDirectOPCUpdateRate.Visible = CheckBoxDirectOPC.Checked
        LabelDirectOPCUpdateRateSeconds.Visible = CheckBoxDirectOPC.Checked
        LabelDirectOPCDataType.Visible = CheckBoxDirectOPC.Checked
        ComboBoxDirectOPCDataType.Visible = CheckBoxDirectOPC.Checked

        'Update the contents
        UpdateFinalTag()

    End Sub


    ''' <summary>
    ''' Adds the tag in TextBoxFinalTag as a new pen at the end, with TrendOrder one above the
    ''' highest existing one, so m_Pens stays in ascending TrendOrder. A tag that is already a pen
    ''' is ignored.
    ''' </summary>
    Private Sub AddTrendPoint()

        'Add Trend Points To the collection
        If TextBoxFinalTag.Text = "" Then Exit Sub

        'Get the Pen Tagname
        Dim tagName As String = TextBoxFinalTag.Text
        Dim ShortTagName, Description, Units As String
        Dim PartIndex As Integer
        Dim HasTagName As Boolean
        Dim Pen As ClassPen
        Dim PenIndex As Integer


        'Get the descriptive name of the Pen
        ShortTagName = GetShortNameFromTag(TextBoxFinalTag.Text)

        'Check to see if the Pen is in the collection
        'if so do nothing
        PenIndex = m_ColPenIndexes(tagName)
        ' 0 means the tag is not yet a pen.
        If PenIndex >= 1 Then Exit Sub

        'Get the Highest Pen Number
        Dim TrendOrder As Integer = 0
        For Each Pen In m_Pens
            If Pen.TrendOrder > TrendOrder Then TrendOrder = Pen.TrendOrder
        Next

        Dim GroupPath As String
        ' The short name is split on "." and its last part is dropped. The second-to-last part is
        ' the tag and the parts before it form its group path. Example: "Area1.Pump.Flow.Value"
        ' queries tag "Flow" in group "Area1.Pump"; "Flow.Value" queries "Flow" with group "". A
        ' name without a dot gets empty Description and Units.
        Dim NameStrings() As String = Split(ShortTagName, ".")

        HasTagName = False
        If NameStrings.GetLength(0) > 2 Then
            Units = NameStrings(NameStrings.GetLength(0) - 2)
            GroupPath = NameStrings(0)
            For PartIndex = 1 To NameStrings.GetLength(0) - 3
                GroupPath += "." & NameStrings(PartIndex)
            Next
            HasTagName = True
        ElseIf NameStrings.GetLength(0) = 2 Then
            Units = NameStrings(0)
            GroupPath = ""
            HasTagName = True
        Else
            Units = ""
            GroupPath = ""
            HasTagName = False
        End If

        If HasTagName = True Then
            ' Units still holds the tag name here; the next line replaces it with the Units
            ' parameter value.
            Description = CStr(mOPCSystems.GetTag_Parameter_Value("Value", "Desc", Units, GroupPath))
            Units = CStr(mOPCSystems.GetTag_Parameter_Value("Value", "Units", Units, GroupPath))
        Else
            Description = ""
            Units = ""
        End If

        'Create a new pen
        Pen = New ClassPen(tagName, ServiceNodeRetrieved)
        ' With no pens the first pen gets TrendOrder 1.
        Pen.TrendOrder = TrendOrder + 1
        Pen.Description = Description
        Pen.Units = Units
        ' Appending makes the 1-based position Count + 1.
        PenIndex = m_Pens.Count + 1
        m_ColPenIndexes.Add(Pen.TagPath, PenIndex)
        m_Pens.Add(Pen)

        'Update the items
        ListViewTrendPointsToAdd.Items.Add(tagName)


    End Sub

    ''' <summary>
    ''' Rebuilds the list from m_Pens. Item text must stay the TagPath because selection and delete
    ''' look pens up by it. ListView.Clear also removes the column header, which the List view does
    ''' not show.
    ''' </summary>
    Friend Sub RefreshPenList()
        Dim Pen As ClassPen

        'Update the items
        ListViewTrendPointsToAdd.Clear()

        For Each Pen In m_Pens
            ListViewTrendPointsToAdd.Items.Add(Pen.TagPath)
        Next

    End Sub

    Private Sub ListViewTrendPointsToAdd_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListViewTrendPointsToAdd.SelectedIndexChanged
        'Show the selected attributes of the trend point in the property grid
        Dim PenIndex As Integer
        Dim Pen As ClassPen

        ' Item text equals the pen's TagPath, which is the key into m_ColPenIndexes. The grid
        ' edits the pen object itself.
        If ListViewTrendPointsToAdd.SelectedItems.Count <> 1 Then Exit Sub

        'Get the Pen Index
        PenIndex = m_ColPenIndexes(ListViewTrendPointsToAdd.SelectedItems.Item(0).Text)
        If PenIndex < 1 Then

            'Display a blank pen in the property grid
            PropertyGridPenAttributes.SelectedObject = Nothing
            Exit Sub
        End If

        'Get The Pen and add it to the Property Grid
        Pen = CType(m_Pens.Item(PenIndex - 1), ClassPen)
        If Pen Is Nothing Then
            'Display a blank pen in the property grid
            PropertyGridPenAttributes.SelectedObject = Nothing
            Exit Sub
        End If

        PropertyGridPenAttributes.SelectedObject = Pen

    End Sub

    ''' <summary>
    ''' Removes each selected pen and shifts the stored positions of later pens down by one, keeping
    ''' m_ColPenIndexes in step with m_Pens. Positions are read again for every item, so deleting
    ''' several pens at once stays consistent.
    ''' </summary>
    Private Sub MenuItemDeleteTags_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemDeleteTags.Click
        Dim PenIndex, PenIndex2, StoredPosition As Integer
        Dim ToDeletePen, LaterPen As ClassPen
        Dim SelectedListItem As ListViewItem

        'Delete the selected Tags from the collection
        For Each SelectedListItem In ListViewTrendPointsToAdd.SelectedItems
            'Delete each Pen

            'Check to see if pen exists
            PenIndex = m_ColPenIndexes(SelectedListItem.Text)
            If PenIndex > 0 Then
                'Adjust the other pen indexes
                For PenIndex2 = PenIndex To m_Pens.Count - 1
                    LaterPen = CType(m_Pens.Item(PenIndex2), ClassPen)
                    StoredPosition = Me.m_ColPenIndexes(LaterPen.TagPath)
                    m_ColPenIndexes.Item(LaterPen.TagPath) = StoredPosition - 1
                Next

                'Remove the pen
                ToDeletePen = CType(m_Pens.Item(PenIndex - 1), ClassPen)
                m_ColPenIndexes.Remove(ToDeletePen.TagPath)
                m_Pens.RemoveAt(PenIndex - 1)

                'Clear out the property grid
                PropertyGridPenAttributes.SelectedObject = Nothing
            End If
        Next

        'Update the Items
        RefreshPenList()

    End Sub

    Private Sub MenuItemDeleteAllTags_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemDeleteAllTags.Click
        m_Pens.Clear()
        m_ColPenIndexes.Clear()

        'Set the property source Of The property grid to be empty
        PropertyGridPenAttributes.SelectedObject = Nothing

        'Update the items in the list
        RefreshPenList()

    End Sub

    ''' <summary>
    ''' The entry shows only after a parameter, OPC item or folder was last selected.
    ''' </summary>
    Private Sub ContextMenuTags_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuTags.Popup

        'Display or hide Menu Items
        MenuItemAddTrendPoint.Visible = LastNodeSelectedIsParameter

    End Sub

    Private Sub ButtonAddPen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAddTrendPoint.Click
        AddTrendPoint()

    End Sub

    Private Sub ContextMenuListOfTrendTags_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuListOfTrendTags.Popup
        'Display or hide Menu Items

        If ListViewTrendPointsToAdd.Items.Count > 0 Then
            MenuItemCSVExport.Enabled = True
        Else
            MenuItemCSVExport.Enabled = False
        End If

    End Sub

    Private Sub MenuItemCSVImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemCSVImport.Click
        CSVImport()

    End Sub

    Private Sub MenuItemCSVExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemCSVExport.Click
        'Check to see if ok to export Pens
        If ListViewTrendPointsToAdd.Items.Count < 1 Then
            MessageBox.Show("There are no Pens to Export", "Cannot Export Pens", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        CSVExport()

    End Sub

    Private Sub MenuItemMainCSVImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemMainCSVImport.Click
        CSVImport()

    End Sub

    Private Sub MenuItemMainCSVExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemMainCSVExport.Click
        'Check to see if ok to export Pens
        If ListViewTrendPointsToAdd.Items.Count < 1 Then
            MessageBox.Show("There are no Pens to Export", "Cannot Export Pens", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        CSVExport()
    End Sub


    ''' <summary>
    ''' Reads pens from a CSV file whose first line names the columns. Columns may come in any
    ''' order, unknown names are ignored, and only Tag is required. The names must match the header
    ''' CSVExport writes. Lines are split on every comma with no quote handling, so no field may
    ''' contain a comma.
    ''' </summary>
    Private Sub CSVImport()

        'Attempt to read the Pen portion of the CSV File
        'When a Pen is read check to see if it is not an element of the pen collection

        Dim reader As IO.StreamReader = Nothing
        Dim CfgFileName As String
        If OpenFileDialog_ImportCSV.ShowDialog = DialogResult.OK Then
            If OpenFileDialog_ImportCSV.FileName = "" Then
                MessageBox.Show("File Name must be specified to Import Configuration", "No File Selected", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            CfgFileName = OpenFileDialog_ImportCSV.FileName


            'Import a pen file
            Dim data As String
            Dim LineFields() As String
            Dim TagPath As String
            Dim BackslashIndex As Integer
            Dim TagFullPath As String
            Dim HeaderItem As String
            Dim Pen As ClassPen = Nothing
            Dim FoundPen As Boolean

            Dim TagIndex As Integer = -1
            Dim DescriptionIndex As Integer = -1
            Dim GainIndex As Integer = -1
            Dim HighRangeIndex As Integer = -1
            Dim OffsetIndex As Integer = -1
            Dim StackedChartNumberIndex As Integer = -1
            Dim ShowYAxisLabelsIndex As Integer = -1
            Dim UnitsIndex As Integer = -1
            Dim LowRangeIndex As Integer = -1
            Dim ShowValuesIndex As Integer = -1
            Dim VisibleIndex As Integer = -1
            Dim TrendOrderIndex As Integer = -1
            Dim LineStyleIndex As Integer = -1
            Dim LineDepthPercentIndex As Integer = -1
            Dim LineBorderStyleIndex As Integer = -1
            Dim LineBorderStyleFactorIndex As Integer = -1
            Dim LineBorderColorIndex As Integer = -1
            Dim LineBorderWidthIndex As Integer = -1
            Dim LineFillColorIndex As Integer = -1
            Dim MarkerStyleIndex As Integer = -1
            Dim MarkerSizeIndex As Integer = -1
            Dim MarkerBorderColorIndex As Integer = -1
            Dim MarkerFillColorIndex As Integer = -1
            Dim LegendValueFormatIndex As Integer = -1
            Dim HistoryTagIndex As Integer = -1
            Dim HistoryStatProcessingIndex As Integer = -1
            Dim PenIndex As Integer

            Dim ColumnIndex As Integer = 0

            'Clear out the PropertyGrid
            PropertyGridPenAttributes.SelectedObject = Nothing

            Try
                reader = New IO.StreamReader(CfgFileName)


                'Read the header line
                data = reader.ReadLine()
                LineFields = data.Split(","c)

                ' Each known header records its 0-based column index. Columns not present stay at
                ' -1, and the matching setting is left unchanged.
                For Each HeaderItem In LineFields
                    Select Case HeaderItem
                        Case "Tag"
                            TagIndex = ColumnIndex
                        Case "Description"
                            DescriptionIndex = ColumnIndex
                        Case "Units"
                            UnitsIndex = ColumnIndex

                        Case "Y Axis High Range"
                            HighRangeIndex = ColumnIndex
                        Case "Y Axis Low Range"
                            LowRangeIndex = ColumnIndex
                        Case "Gain"
                            GainIndex = ColumnIndex
                        Case "Offset"
                            OffsetIndex = ColumnIndex
                        Case "Trend Order"
                            TrendOrderIndex = ColumnIndex
                        Case "Stacked Chart Number"
                            StackedChartNumberIndex = ColumnIndex
                        Case "Show Y Axis Labels"
                            ShowYAxisLabelsIndex = ColumnIndex

                        Case "Line Style"
                            LineStyleIndex = ColumnIndex
                        Case "Line Depth"
                            LineDepthPercentIndex = ColumnIndex

                        Case "Line Border Style"
                            LineBorderStyleIndex = ColumnIndex
                        Case "Line Border Style Factor"
                            LineBorderStyleFactorIndex = ColumnIndex
                        Case "Line Border Color"
                            LineBorderColorIndex = ColumnIndex
                        Case "Line Border Width"
                            LineBorderWidthIndex = ColumnIndex

                        Case "Line Fill Color"
                            LineFillColorIndex = ColumnIndex

                        Case "Marker Style"
                            MarkerStyleIndex = ColumnIndex
                        Case "Marker Size"
                            MarkerSizeIndex = ColumnIndex
                        Case "Marker Border Color"
                            MarkerBorderColorIndex = ColumnIndex
                        Case "Marker Fill Color"
                            MarkerFillColorIndex = ColumnIndex

                        Case "Show Values"
                            ShowValuesIndex = ColumnIndex

                        Case "Visible"
                            VisibleIndex = ColumnIndex

                        Case "Legend Value Format"
                            LegendValueFormatIndex = ColumnIndex


                        Case "History Tag"
                            HistoryTagIndex = ColumnIndex

                        Case "History Statistics Processing"
                            HistoryStatProcessingIndex = ColumnIndex

                    End Select


                    ColumnIndex += 1
                Next

                'Check to see if the minimum number of columns is present
                If TagIndex < 0 Then
                    MessageBox.Show("Pen CSV Import missing Tag Column", "No Tag Column Found", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Try
                        reader.Close()
                    Catch ex As Exception
                    End Try
                    Exit Sub
                End If

                Do
                    data = reader.ReadLine()
                    If Not data Is Nothing AndAlso data.Length > 0 Then
                        'Split the line for parsing
                        LineFields = data.Split(","c)

                        'Get the Pen Name
                        TagFullPath = LineFields(TagIndex)

                        'Check to see the pen exists in the list
                        'if so do not import

                        FoundPen = False
                        ' When the tag is already a pen, Pen is left pointing at that existing
                        ' pen, so the columns below overwrite its settings. Only the insert at the
                        ' end is skipped.
                        For Each Pen In m_Pens
                            If Pen.TagPath = TagFullPath Then
                                FoundPen = True
                                Exit For
                            End If
                        Next

                        If FoundPen = False Then
                            'Seperate the Tag string for the path and the node name

                            If TagFullPath.StartsWith("\\") Then
                                ' A "\\node\path" tag keeps its full text as TagPath and uses the
                                ' node name as the pen's node. Example: "\\PLC01\Area1.Flow.Value"
                                ' gives node PLC01. A tag without a second backslash aborts the
                                ' whole import.
                                TagPath = TagFullPath
                                'Remove any leading \\
                                TagPath = TagPath.Remove(0, 2)

                                'Find the backslash that ends the node name
                                BackslashIndex = TagPath.IndexOf("\")
                                If BackslashIndex > 0 Then
                                    'Remove the leading tag node path and return the host of the path
                                    TagPath = TagPath.Remove(BackslashIndex)
                                Else
                                    MessageBox.Show(TagFullPath & " is invalid", "Network Tag Name Invalid", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Try
                                        reader.Close()
                                    Catch ex As Exception
                                    End Try
                                    Exit Sub
                                End If

                                'Create a new pen
                                Pen = New ClassPen(TagFullPath, TagPath)
                            Else
                                ' Tags without a leading "\\" belong to localhost.
                                Pen = New ClassPen(TagFullPath, "localhost")
                            End If

                        End If

                        If DescriptionIndex > -1 Then
                            Pen.Description = LineFields(DescriptionIndex)
                        End If
                        If UnitsIndex > -1 Then
                            Pen.Units = LineFields(UnitsIndex)
                        End If

                        ' Val reads the leading number with "." as the decimal separator
                        ' regardless of culture, and gives 0 for text that is not numeric.
                        If HighRangeIndex > -1 Then Pen.YAxisRangeHigh = Val(LineFields(HighRangeIndex))
                        If LowRangeIndex > -1 Then Pen.YAxisRangeLow = Val(LineFields(LowRangeIndex))

                        If GainIndex > -1 Then Pen.Gain = Val(LineFields(GainIndex))
                        If OffsetIndex > -1 Then Pen.Offset = Val(LineFields(OffsetIndex))
                        ' CInt rounds halves to even, so 2.5 gives 2.
                        If TrendOrderIndex > -1 Then Pen.TrendOrder = CInt(Val(LineFields(TrendOrderIndex)))
                        If StackedChartNumberIndex > -1 Then Pen.StackedChartNumber = CInt(Val(LineFields(StackedChartNumberIndex)))
                        If ShowYAxisLabelsIndex > -1 Then
                            ' TagFullPath is reused as scratch text from here on; the pen's tag is
                            ' already set.
                            TagFullPath = LineFields(ShowYAxisLabelsIndex)
                            ' Booleans: "1", or "TRUE" in any case, gives True. Anything else,
                            ' including empty, gives False.
                            If TagFullPath = "1" Then
                                Pen.ShowYAxisLabels = True
                            Else
                                TagFullPath = TagFullPath.ToUpper
                                If TagFullPath = "TRUE" Then
                                    Pen.ShowYAxisLabels = True
                                Else
                                    Pen.ShowYAxisLabels = False
                                End If
                            End If
                        End If

                        'Import the Line Information
                        If LineStyleIndex > -1 Then
                            TagFullPath = LineFields(LineStyleIndex)
                            ' Unknown style names fall back to a default instead of failing the
                            ' row.
                            Select Case TagFullPath
                                Case "Ellipsoid"
                                    Pen.LineStyle = ClassPen.LineStyleTypes.Ellipsoid
                                Case "Line"
                                    Pen.LineStyle = ClassPen.LineStyleTypes.Line
                                Case "Tape"
                                    Pen.LineStyle = ClassPen.LineStyleTypes.Tape
                                Case "Tube"
                                    Pen.LineStyle = ClassPen.LineStyleTypes.Tube
                                Case Else
                                    Pen.LineStyle = ClassPen.LineStyleTypes.Line
                            End Select

                        End If

                        If LineDepthPercentIndex > -1 Then Pen.LineDepthPercent = Val(LineFields(LineDepthPercentIndex))


                        If LineBorderStyleIndex > -1 Then
                            TagFullPath = LineFields(LineBorderStyleIndex)
                            Select Case TagFullPath
                                Case "Dash"
                                    Pen.LineBorderStyle = ClassPen.LineBorderStyleTypes.Dash
                                Case "DashDot"
                                    Pen.LineBorderStyle = ClassPen.LineBorderStyleTypes.DashDot
                                Case "DashDotDot"
                                    Pen.LineBorderStyle = ClassPen.LineBorderStyleTypes.DashDotDot
                                Case "Dot"
                                    Pen.LineBorderStyle = ClassPen.LineBorderStyleTypes.Dot
                                Case "Solid"
                                    Pen.LineBorderStyle = ClassPen.LineBorderStyleTypes.Solid
                                Case Else
                                    Pen.LineBorderStyle = ClassPen.LineBorderStyleTypes.Solid
                            End Select

                        End If

                        If LineBorderStyleFactorIndex > -1 Then Pen.LineBorderStyleFactor = CInt(Val(LineFields(LineBorderStyleFactorIndex)))

                        ' CSVExport writes colors as names or as #RRGGBB, which FromHtml reads back.
                        If LineBorderColorIndex > -1 Then Pen.LineBorderColor = ColorTranslator.FromHtml(LineFields(LineBorderColorIndex))

                        If LineBorderWidthIndex > -1 Then Pen.LineBorderWidth = CInt(Val(LineFields(LineBorderWidthIndex)))

                        If LineFillColorIndex > -1 Then Pen.LineFillColor = ColorTranslator.FromHtml(LineFields(LineFillColorIndex))


                        If MarkerStyleIndex > -1 Then
                            TagFullPath = LineFields(MarkerStyleIndex)
                            Select Case TagFullPath
                                Case "Bar"
                                    Pen.MarkerStyle = ClassPen.MarkerStyleTypes.Bar
                                Case "Cone"
                                    Pen.MarkerStyle = ClassPen.MarkerStyleTypes.Cone
                                Case "Cross"
                                    Pen.MarkerStyle = ClassPen.MarkerStyleTypes.Cross
                                Case "Cylinder"
                                    Pen.MarkerStyle = ClassPen.MarkerStyleTypes.Cylinder
                                Case "DiagnolCross"
                                    Pen.MarkerStyle = ClassPen.MarkerStyleTypes.DiagnolCross
                                Case "Ellipse"
                                    Pen.MarkerStyle = ClassPen.MarkerStyleTypes.Ellipse
                                Case "InvertedCone"
                                    Pen.MarkerStyle = ClassPen.MarkerStyleTypes.InvertedCone
                                Case "InvertedPyramid"
                                    Pen.MarkerStyle = ClassPen.MarkerStyleTypes.InvertedPyramid
                                Case "None"
                                    Pen.MarkerStyle = ClassPen.MarkerStyleTypes.None
                                Case "Pyramid"
                                    Pen.MarkerStyle = ClassPen.MarkerStyleTypes.Pyramid
                                Case "Sphere"
                                    Pen.MarkerStyle = ClassPen.MarkerStyleTypes.Sphere
                                Case "Star"
                                    Pen.MarkerStyle = ClassPen.MarkerStyleTypes.Star
                                Case Else
                                    Pen.MarkerStyle = ClassPen.MarkerStyleTypes.None
                            End Select
                        End If

                        If MarkerSizeIndex > -1 Then
                            Pen.MarkerSize = Val(LineFields(MarkerSizeIndex))
                        End If

                        If MarkerBorderColorIndex > -1 Then
                            Pen.MarkerBorderColor = ColorTranslator.FromHtml(LineFields(MarkerBorderColorIndex))
                        End If

                        If MarkerFillColorIndex > -1 Then
                            Pen.MarkerFillColor = ColorTranslator.FromHtml(LineFields(MarkerFillColorIndex))
                        End If


                        If ShowValuesIndex > -1 Then
                            TagFullPath = LineFields(ShowValuesIndex)
                            If TagFullPath = "1" Then
                                Pen.ShowValues = True
                            Else

                                TagFullPath = TagFullPath.ToUpper
                                If TagFullPath = "TRUE" Then
                                    Pen.ShowValues = True
                                Else
                                    Pen.ShowValues = False
                                End If
                            End If
                        End If

                        If VisibleIndex > -1 Then
                            TagFullPath = LineFields(VisibleIndex)
                            If TagFullPath = "1" Then
                                Pen.Visible = True
                            Else

                                TagFullPath = TagFullPath.ToUpper
                                If TagFullPath = "TRUE" Then
                                    Pen.Visible = True
                                Else
                                    Pen.Visible = False
                                End If
                            End If
                        End If

                        If LegendValueFormatIndex > -1 Then
                            TagFullPath = LineFields(LegendValueFormatIndex)

                            'Very important.  Remove the single quotes encapsulating the date numeric conversion
                            TagFullPath = TagFullPath.Replace("'", "")
                            ' CSVExport wraps the format in single quotes. Every single quote is
                            ' removed here, including any that belonged to the format itself.
                            Pen.LegendValueFormat = TagFullPath

                        End If

                        If HistoryTagIndex > -1 Then
                            Pen.HistoryTag = LineFields(HistoryTagIndex)
                        End If

                        If HistoryStatProcessingIndex > -1 Then
                            TagFullPath = LineFields(HistoryStatProcessingIndex)
                            Select Case TagFullPath
                                Case "Avg"
                                    Pen.HistoryStatProcessing = ClassPen.TypeOfStatProcessTypes.Avg
                                Case "Max"
                                    Pen.HistoryStatProcessing = ClassPen.TypeOfStatProcessTypes.Max
                                Case "Min"
                                    Pen.HistoryStatProcessing = ClassPen.TypeOfStatProcessTypes.Min
                                Case Else
                                    Pen.HistoryStatProcessing = ClassPen.TypeOfStatProcessTypes.Avg
                            End Select
                        End If
                    End If

                    'Insert the Pen into the collection; a blank line or the end of the file adds none
                    If FoundPen = False AndAlso data <> "" Then
                        ' Imported pens are appended in file order whatever their Trend Order; the
                        ' Pens getter sorts them when read.
                        PenIndex = m_Pens.Count + 1
                        m_ColPenIndexes.Add(Pen.TagPath, PenIndex)
                        m_Pens.Add(Pen)

                        'Update the items
                        ListViewTrendPointsToAdd.Items.Add(Pen.TagPath)
                    End If

                Loop While data IsNot Nothing

                'This exits out when the end of the file is reached
                reader.Close()

            Catch ex As Exception

                Try
                    reader.Close()
                Catch ex2 As Exception
                End Try
                MessageBox.Show(ex.Message, "Pen CSV Import Stopped", MessageBoxButtons.OK, MessageBoxIcon.Error)

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Writes one header line and one line per pen, using the column names and value words
    ''' CSVImport accepts. Fields are not quoted or escaped. On failure a message is shown, and the
    ''' file may be left partly written.
    ''' </summary>
    Private Sub CSVExport()

        'Exports the Pen collection to a CSV File
        'Format of the CSV of the Pen objects is as follows

        Dim writer As IO.StreamWriter = Nothing
        Dim data, penstr, CfgFileName As String
        Dim Pen As ClassPen

        SaveFileDialog_ExportCSV.FileName = ""
        If SaveFileDialog_ExportCSV.ShowDialog = DialogResult.OK Then
            If SaveFileDialog_ExportCSV.FileName = "" Then
                MessageBox.Show("File Name must be specified to Export Configuration", "No File Selected", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            Try
                penstr = ""
                CfgFileName = SaveFileDialog_ExportCSV.FileName
                ' These names must match the Case labels in CSVImport, or the columns are ignored
                ' on import.
                data = "Tag,Description,Units,Y Axis High Range,Y Axis Low Range,Gain,Offset,Trend Order,Stacked Chart Number,Show Y Axis Labels,Line Style,Line Depth," & _
                    "Line Border Style,Line Border Style Factor,Line Border Color,Line Border Width,Line Fill Color,Marker Style,Marker Size,Marker Border Color,Marker Fill Color,Show " & _
                    "Values,Visible,Legend Value Format,History Tag,History Statistics Processing"
                writer = New IO.StreamWriter(CfgFileName)
                writer.WriteLine(data)

                For Each Pen In m_Pens
                    If Not Pen Is Nothing Then

                        'Pen data
                        penstr = Pen.TagPath
                        penstr &= "," & Pen.Description
                        penstr &= "," & Pen.Units

                        penstr &= "," & Pen.YAxisRangeHigh.ToString

                        penstr &= "," & Pen.YAxisRangeLow.ToString
                        penstr &= "," & Pen.Gain.ToString
                        penstr &= "," & Pen.Offset.ToString

                        ' The "0" format writes a whole number without separators, e.g. 12.
                        penstr &= "," & Pen.TrendOrder.ToString("0")
                        penstr &= "," & Pen.StackedChartNumber.ToString("0")

                        If Pen.ShowYAxisLabels = True Then
                            penstr &= "," & "TRUE"
                        Else
                            penstr &= "," & "FALSE"
                        End If

                        Select Case Pen.LineStyle
                            Case ClassPen.LineStyleTypes.Ellipsoid
                                penstr &= "," & "Ellipsoid"
                            Case ClassPen.LineStyleTypes.Line
                                penstr &= "," & "Line"
                            Case ClassPen.LineStyleTypes.Tape
                                penstr &= "," & "Tape"
                            Case ClassPen.LineStyleTypes.Tube
                                penstr &= "," & "Tube"
                            Case Else
                                penstr &= "," & "Line"
                        End Select

                        penstr &= "," & Pen.LineDepthPercent.ToString("0")

                        Select Case Pen.LineBorderStyle
                            Case ClassPen.LineBorderStyleTypes.Dash
                                penstr &= "," & "Dash"
                            Case ClassPen.LineBorderStyleTypes.DashDot
                                penstr &= "," & "DashDot"
                            Case ClassPen.LineBorderStyleTypes.DashDotDot
                                penstr &= "," & "DashDotDot"
                            Case ClassPen.LineBorderStyleTypes.Dot
                                penstr &= "," & "Dot"
                            Case ClassPen.LineBorderStyleTypes.Solid
                                penstr &= "," & "Solid"
                            Case Else
                                penstr &= "," & "Solid"
                        End Select

                        penstr &= "," & Pen.LineBorderStyleFactor.ToString

                        penstr &= "," & CSVColorText(Pen.LineBorderColor)

                        penstr &= "," & Pen.LineBorderWidth.ToString("0")

                        penstr &= "," & CSVColorText(Pen.LineFillColor)

                        Select Case Pen.MarkerStyle
                            Case ClassPen.MarkerStyleTypes.Bar
                                penstr &= "," & "Bar"
                            Case ClassPen.MarkerStyleTypes.Cone
                                penstr &= "," & "Cone"
                            Case ClassPen.MarkerStyleTypes.Cross
                                penstr &= "," & "Cross"
                            Case ClassPen.MarkerStyleTypes.Cylinder
                                penstr &= "," & "Cylinder"
                            Case ClassPen.MarkerStyleTypes.DiagnolCross
                                penstr &= "," & "DiagnolCross"
                            Case ClassPen.MarkerStyleTypes.Ellipse
                                penstr &= "," & "Ellipse"
                            Case ClassPen.MarkerStyleTypes.InvertedCone
                                penstr &= "," & "InvertedCone"
                            Case ClassPen.MarkerStyleTypes.InvertedPyramid
                                penstr &= "," & "InvertedPyramid"
                            Case ClassPen.MarkerStyleTypes.None
                                penstr &= "," & "None"
                            Case ClassPen.MarkerStyleTypes.Pyramid
                                penstr &= "," & "Pyramid"
                            Case ClassPen.MarkerStyleTypes.Sphere
                                penstr &= "," & "Sphere"
                            Case ClassPen.MarkerStyleTypes.Star
                                penstr &= "," & "Star"
                            Case Else
                                penstr &= "," & "None"
                        End Select

                        penstr &= "," & Pen.MarkerSize.ToString("0")

                        penstr &= "," & CSVColorText(Pen.MarkerBorderColor)

                        penstr &= "," & CSVColorText(Pen.MarkerFillColor)


                        If Pen.ShowValues = True Then
                            penstr &= "," & "TRUE"
                        Else
                            penstr &= "," & "FALSE"
                        End If
                        If Pen.Visible = True Then
                            penstr &= "," & "TRUE"
                        Else
                            penstr &= "," & "FALSE"
                        End If

                        ' CSVImport removes these quotes again.
                        penstr &= ",'" & Pen.LegendValueFormat & "'"

                        penstr &= "," & Pen.HistoryTag

                        Select Case Pen.HistoryStatProcessing
                            Case ClassPen.TypeOfStatProcessTypes.Avg
                                penstr &= "," & "Avg"
                            Case ClassPen.TypeOfStatProcessTypes.Max
                                penstr &= "," & "Max"
                            Case ClassPen.TypeOfStatProcessTypes.Min
                                penstr &= "," & "Min"
                            Case Else
                                penstr &= "," & "Avg"
                        End Select

                    End If

                    'Print the Pen information
                    writer.WriteLine(penstr)

                Next

                writer.Close()

            Catch ex As Exception

                Try
                    writer.Close()
                Catch ex2 As Exception
                End Try

                MessageBox.Show("One or More of the Pens did not export properlty", "CSV Export Aborted", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The text CSVExport writes for a pen colour. Color.ToString gives "Color [Red]" for a named
    ''' color; stripping the wrapper leaves "Red" for import. Other colors are written as #RRGGBB,
    ''' which holds no comma.
    ''' </summary>
    Private Function CSVColorText(ByVal PenColor As Color) As String
        Dim ColorText As String = If(PenColor.IsNamedColor, PenColor.ToString, ColorTranslator.ToHtml(PenColor))
        ColorText = ColorText.Replace("Color [", "")
        ColorText = ColorText.Replace("]", "")
        Return ColorText
    End Function
    Private Sub TextBoxPenToAdd_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxPenToAdd.TextChanged
        'Update the Tag
        UpdateFinalTag()
    End Sub

    ''' <summary>
    ''' Drops the "\\node\" prefix: "\\PLC01\Area1.Flow.Value" gives "Area1.Flow.Value". A network
    ''' tag without a second backslash gives "". Local tags come back unchanged.
    ''' </summary>
    Private Function GetShortNameFromTag(ByVal TagName As String) As String
        Dim BackslashIndex As Integer

        GetShortNameFromTag = TagName

        If GetShortNameFromTag.StartsWith("\\") = True Then

            'This is a network tag
            GetShortNameFromTag = GetShortNameFromTag.Remove(0, 2)

            'Find the backslash that ends the node name
            BackslashIndex = GetShortNameFromTag.IndexOf("\")
            If BackslashIndex > 0 Then

                'Pull the local nodename from the Tagname by removing the top level

                GetShortNameFromTag = GetShortNameFromTag.Remove(0, BackslashIndex + 1)

            Else

                GetShortNameFromTag = ""
            End If
        Else
            'Tag is zero length or is on the local
            GetShortNameFromTag = TagName

        End If

    End Function


    Private Sub ComboBoxDirectOPCDataType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxDirectOPCDataType.SelectedIndexChanged
        UpdateFinalTag()
    End Sub

    ''' <summary>
    ''' Builds the tag that Add Pen uses. Without Direct OPC it is the TextBoxPenToAdd text
    ''' unchanged. With Direct OPC it is
    ''' "[\\node\]DirectOPC:&lt;item&gt;:DirectOPCUpdateRate:&lt;seconds&gt;:DirectOPCDataType:&lt;type&gt;:DirectOPCAccessPath:&lt;path&gt;".
    ''' Example: node PLC01, item Dev.T1, rate 0.5, type Integer and no access path give
    ''' "\\PLC01\DirectOPC:Dev.T1:DirectOPCUpdateRate:0.5:DirectOPCDataType:Integer:DirectOPCAccessPath:".
    ''' </summary>
    Private Sub UpdateFinalTag()

        'Update TextBoxFinalTag
        If Me.TextBoxPenToAdd.Text = "" Then
            Me.TextBoxFinalTag.Text = ""
            Me.ButtonAddTrendPoint.Enabled = False
            Exit Sub
        End If

        'Update tag name for direct OPC or conventional OPC Tags and Parameters
        If CheckBoxDirectOPC.Checked Then
            'Get the Direct OPC Path

            Dim strTempFinalTag As String = ""
            ' "" and localhost in any case give a tag without the node prefix.
            If LastServiceNodeForDirectOPCTextUpdate = "" Then
                strTempFinalTag = "DirectOPC:" & TextBoxPenToAdd.Text
            ElseIf LastServiceNodeForDirectOPCTextUpdate.ToUpper = "LOCALHOST" Then
                strTempFinalTag = "DirectOPC:" & TextBoxPenToAdd.Text
            Else
                strTempFinalTag = "\\" & LastServiceNodeForDirectOPCTextUpdate & "\DirectOPC:" & TextBoxPenToAdd.Text
            End If

            'Add the item update rate
            Dim OPCUpdateRate As Double
            ' Text that does not parse gives 1.0, written as "1". Parsing and formatting both use
            ' the current culture's decimal separator.
            Try
                OPCUpdateRate = Convert.ToDouble(TextBoxDirectOPCUpdateRate.Text)
            Catch ex As Exception
                OPCUpdateRate = 1.0
            End Try
            strTempFinalTag &= ":DirectOPCUpdateRate:" & OPCUpdateRate.ToString

            'Add the data type
            Dim DataType As String = ""
            ' With nothing selected, SelectedItem is Nothing and ToString throws, so the "Object
            ' Type" fallback applies.
            Try
                DataType = ComboBoxDirectOPCDataType.SelectedItem.ToString
            Catch ex As Exception
                DataType = "Object Type"
            End Try
            If DataType = "" Then
                DataType = "Object Type"
            End If
            strTempFinalTag &= ":DirectOPCDataType:" & DataType

            'Add the access path
            strTempFinalTag &= ":DirectOPCAccessPath:" & TextBoxDirectOPCAccessPath.Text

            TextBoxFinalTag.Text = strTempFinalTag
        Else
            TextBoxFinalTag.Text = TextBoxPenToAdd.Text
        End If

        'Enable or disable add tag button
        If TextBoxFinalTag.Text = "" Then
            Me.ButtonAddTrendPoint.Enabled = False
        Else
            Me.ButtonAddTrendPoint.Enabled = True
        End If
    End Sub

    Private Sub TextBoxDirectOPCUpdateRate_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxDirectOPCUpdateRate.TextChanged
        UpdateFinalTag()
    End Sub

    Private Sub TextBoxDirectOPCAccessPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBoxDirectOPCAccessPath.TextChanged
        UpdateFinalTag()
    End Sub

End Class
