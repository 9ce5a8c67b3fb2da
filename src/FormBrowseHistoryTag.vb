Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Tcp
Imports OPCSystemsInterface.IOPCSystems
Public Class FormBrowseHistoryTag

    ''' <summary>
    ''' False while RefreshBrowseViews rebuilds TreeViewServices, so TreeViewServices_AfterExpand
    ''' ignores expansions during the rebuild.
    ''' </summary>
    Private EnableBrowseSelection As Boolean
    ''' <summary>
    ''' Remoting proxy for the host in ServiceNodeRetrieved; Nothing when the last connection
    ''' attempt failed.
    ''' </summary>
    Private mOPCSystems As OPCSystemsInterface.IOPCSystems
    ''' <summary>
    ''' Created once and reused; it is registered again after each unregister in
    ''' GetOPCSystemsService.
    ''' </summary>
    Private Channel As TcpChannel
    ''' <summary>
    ''' Host chosen by the user: "localhost" for Local, a host name for a network node, empty when
    ''' the Network root is chosen.
    ''' </summary>
    Private ServiceNodeSelected As String
    ''' <summary>
    ''' Host the current proxy was verified against. It is empty after a failed connect, so the next
    ''' call tries again.
    ''' </summary>
    Private ServiceNodeRetrieved As String
    ''' <summary>
    ''' False while ShowTags fills the tag tree or while a bulk expand runs, so
    ''' TreeViewTags_AfterSelect does nothing and TreeViewTags_AfterExpand selects nothing.
    ''' </summary>
    Private EnableTagSelection As Boolean
    Private LastNodeSelected As TreeNode

    ''' <summary>
    ''' Routes by the node's Tag. Nodes tagged "OPC Systems" or "Empty" match no branch and change
    ''' nothing.
    ''' </summary>
    Private Sub TreeViewServices_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewServices.AfterSelect
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        If e.Node.Tag = "Local" Then
            ServiceNodeSelected = "localhost"
            TextBoxSelectedNode.Text = ServiceNodeSelected
            ShowTags(ServiceNodeSelected)
            Me.Text = "Browse Tags - Local"
            Exit Sub
        End If
        If e.Node.Tag = "NetworkNode" Then
            ServiceNodeSelected = e.Node.Text
            TextBoxSelectedNode.Text = ServiceNodeSelected
            ShowTags(ServiceNodeSelected)
            Me.Text = "Browse Tags - " & e.Node.Text
            Exit Sub
        End If
        If e.Node.Tag = "Network" Then
            TreeViewTags.Nodes.Clear()
            ServiceNodeSelected = ""
            Me.Text = "Browse Tags"
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Builds three roots. Local and Network each get one "Empty" placeholder child so they show an
    ''' expand button before anything is loaded.
    ''' </summary>
    Private Sub RefreshBrowseViews()
        TreeViewTags.Nodes.Clear()
        TreeViewServices.Nodes.Clear()
        EnableBrowseSelection = False
        Dim thisNode As TreeNode
        thisNode = TreeViewServices.Nodes.Add("OPC Systems Services")
        thisNode.ImageIndex = 11
        thisNode.Tag = "OPC Systems"
        '
        ' Refresh Local Tags Browse View
        thisNode = TreeViewServices.Nodes.Add("Local")
        thisNode.ImageIndex = 4
        thisNode.Tag = "Local"
        ' TreeViewServices_AfterExpand removes this placeholder on the first expand.
        thisNode = thisNode.Nodes.Add("Local")
        thisNode.ImageIndex = 4
        thisNode.Tag = "Empty"
        '
        ' Refresh Network Service Browse View
        thisNode = TreeViewServices.Nodes.Add("Network")
        thisNode.ImageIndex = 5
        thisNode.Tag = "Network"
        thisNode = thisNode.Nodes.Add("Network")
        thisNode.ImageIndex = 5
        thisNode.Tag = "Empty"
        EnableBrowseSelection = True
    End Sub

    ''' <summary>
    ''' Calls ReturnHosts up to three times. A second call runs if the first throws, and a third
    ''' runs if the result is still Nothing or an empty array. If every attempt fails, no hosts are
    ''' added.
    ''' </summary>
    Private Sub RefreshServices(ByRef RootNode As TreeNode)
        Dim Hosts() As String = Nothing
        Dim ThisNode As TreeNode
        Dim Host As String

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try
            Hosts = ReturnHosts()
        Catch ex As Exception
            Try
                Hosts = ReturnHosts()
            Catch ex2 As Exception
                'Do Nothing
            End Try
        End Try

        If Hosts Is Nothing Then
            Try
                Hosts = ReturnHosts()
            Catch ex As Exception
                'Do Nothing
            End Try
        ElseIf Hosts.GetLength(0) < 1 Then
            Try
                Hosts = ReturnHosts()
            Catch ex As Exception
                'Do Nothing
            End Try
        End If
        If Hosts Is Nothing Then Exit Sub

        ' Each host gets its own "Empty" placeholder so that it can be expanded before its content
        ' is loaded.
        For Each Host In Hosts
            ThisNode = RootNode.Nodes.Add(Host)
            ThisNode.ImageIndex = 4
            ThisNode.Tag = "NetworkNode"
            ThisNode = ThisNode.Nodes.Add(Host)
            ThisNode.ImageIndex = 1
            ThisNode.Tag = "Empty"
        Next Host
        TreeViewServices.Sorted = False
    End Sub

    ''' <summary>
    ''' Runs only on a node's first expansion, which it detects by the "Empty" placeholder. Only
    ''' Network loads children here. For Local and NetworkNode, selecting the node raises
    ''' TreeViewServices_AfterSelect, which loads the tags.
    ''' </summary>
    Private Sub TreeViewServices_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewServices.AfterExpand
        If EnableBrowseSelection = False Then Exit Sub
        If e.Node.FirstNode.Tag = "Empty" Then
            e.Node.Nodes.Remove(e.Node.FirstNode)
            Select Case e.Node.Tag
                Case "Local"
                    e.Node.Expand()
                    TreeViewServices.SelectedNode = e.Node
                Case "NetworkNode"
                    e.Node.Expand()
                    TreeViewServices.SelectedNode = e.Node
                Case "Network"
                    RefreshServices(e.Node)
                    e.Node.Expand()
                    TreeViewServices.SelectedNode = e.Node
            End Select
        End If
    End Sub

    ''' <summary>
    ''' With no DBGroup it lists databases as "Group" nodes, each with an "Empty" placeholder. With
    ''' a DBGroup it lists that database's history tags as "Tag" leaves. When RootNode is Nothing
    ''' the nodes go at the root of TreeViewTags; otherwise they replace RootNode's children.
    ''' </summary>
    Private Sub ShowTags(ByVal NetworkNode As String, Optional ByVal DBGroup As String = "", Optional ByRef RootNode As TreeNode = Nothing)
        Dim TagGroupNode As TreeNode
        Dim DBNames() As String
        Dim TagArray() As String
        Dim DBName As String
        Dim TagName As String

        ' On failure the tag tree stays as GetOPCSystemsService left it, which is cleared whenever
        ' a reconnect was attempted.
        If GetOPCSystemsService(NetworkNode) = False Then
            MessageBox.Show("Cannot Retrieve OPC Systems Service On Selected Network Node", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        EnableTagSelection = False
        If RootNode Is Nothing Then
            TreeViewTags.Nodes.Clear()
        Else
            RootNode.Nodes.Clear()
        End If

        If DBGroup <> "" Then
            TagArray = mOPCSystems.GetHistoryTagNames(DBGroup)
            For Each TagName In TagArray
                If RootNode Is Nothing Then
                    TagGroupNode = TreeViewTags.Nodes.Add(TagName)
                Else
                    TagGroupNode = RootNode.Nodes.Add(TagName)
                End If
                TagGroupNode.ImageIndex = 9
                TagGroupNode.Tag = "Tag"
            Next
        Else
            DBNames = mOPCSystems.GetDBNames()
            For Each DBName In DBNames
                If RootNode Is Nothing Then
                    TagGroupNode = TreeViewTags.Nodes.Add(DBName)
                Else
                    TagGroupNode = RootNode.Nodes.Add(DBName)
                End If
                TagGroupNode.ImageIndex = 10
                TagGroupNode.Tag = "Group"
                TagGroupNode = TagGroupNode.Nodes.Add("Group")
                TagGroupNode.ImageIndex = 1
                TagGroupNode.Tag = "Empty"
            Next DBName
        End If
        EnableTagSelection = True
    End Sub

    Private Function GetOPCSystemsService(ByVal NetworkNode As String) As Boolean
        If ((mOPCSystems Is Nothing = False) And (NetworkNode = ServiceNodeRetrieved)) Then Return True

        ServiceNodeRetrieved = ""
        TreeViewTags.Nodes.Clear()
        Try
            If mOPCSystems Is Nothing = False Then ChannelServices.UnregisterChannel(Channel)
        Catch exp As Exception
            'Do Nothing
        End Try
        Try
            mOPCSystems = Nothing
        Catch exp As Exception
            'Do Nothing
        End Try
        Try
            If Channel Is Nothing Then Channel = New Tcp.TcpChannel()
            ' The channel is looked up by name, so after the unregister above it is registered
            ' again, and a channel already registered is never registered twice.
            If ChannelServices.GetChannel(Channel.ChannelName) Is Nothing Then
                ChannelServices.RegisterChannel(Channel, False)
            End If
            Dim ServiceUrl As String = "tcp://" & NetworkNode & ":58723/OPC Systems Interface"
            mOPCSystems = DirectCast(Activator.GetObject(GetType(OPCSystemsInterface.IOPCSystems), ServiceUrl), OPCSystemsInterface.IOPCSystems)
            Try
                ' Activator.GetObject only builds a proxy without contacting the server, so this
                ' call checks that the service is really reachable.
                mOPCSystems.GetVersion()
            Catch exp As Exception
                mOPCSystems = Nothing
                Return False
            End Try
        Catch exp As Exception
            Return False
        End Try
        ' The host is recorded only after the check succeeds, so the cache check above never
        ' reuses a proxy that failed the check.
        ServiceNodeRetrieved = NetworkNode
        Return True
    End Function

    ''' <summary>
    ''' The placeholder is removed before the ServiceNodeSelected check, so it goes even when no
    ''' host is chosen. Every expansion of a group reloads its tags, because ShowTags first clears
    ''' the node's children.
    ''' </summary>
    Private Sub TreeViewTags_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewTags.AfterExpand
        If e.Node.FirstNode.Tag = "Empty" Then
            e.Node.Nodes.Remove(e.Node.FirstNode)
        End If
        If ServiceNodeSelected = "" Then Exit Sub
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' Group nodes sit at the root of TreeViewTags, so FullPath here is just the database name
        ' passed to GetHistoryTagNames.
        ' ShowTags turns selection back on when it is done, so the setting of a bulk expand is restored.
        Dim SelectionEnabled As Boolean = EnableTagSelection
        If e.Node.Tag = "Group" Then ShowTags(ServiceNodeSelected, e.Node.FullPath, e.Node)
        EnableTagSelection = SelectionEnabled
        ' During ExpandAll, or an expand started while ShowTags is filling the tree, the expanded
        ' node is not selected.
        If EnableTagSelection = False Then Exit Sub
        ' Called directly because setting SelectedNode does not raise AfterSelect when the node is
        ' already selected. For a Group node only LastNodeSelected changes.
        TreeViewTags_AfterSelect(sender, e)
        TreeViewTags.SelectedNode = e.Node
        LastNodeSelected = e.Node
    End Sub

    Private Sub TreeViewTags_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeViewTags.AfterSelect
        Dim DBReferenceName As String

        If EnableTagSelection = False Then Exit Sub
        ' Only "Tag" leaves fill the text box. The path is read from the tree's SelectedNode
        ' rather than from e.Node.
        If e.Node IsNot Nothing AndAlso e.Node.Tag = "Tag" Then
            DBReferenceName = TreeViewTags.SelectedNode.FullPath
            ' For tag "Temp" in database "DB1", the text is "DB1\Temp" for localhost or no
            ' connection. On host "Server1" it is "\\Server1\DB1\Temp".
            If (ServiceNodeRetrieved = "localhost") Or (ServiceNodeRetrieved = "") Then
                TextBoxHistoryTag.Text = DBReferenceName
            Else
                TextBoxHistoryTag.Text = "\\" & ServiceNodeRetrieved & "\" & DBReferenceName
            End If
        End If
        LastNodeSelected = e.Node
    End Sub

    ''' <summary>
    ''' Does the same as TreeViewServices_AfterSelect with tag selection turned off while loading.
    ''' It clears the tag tree first, so clicking the header node or a placeholder leaves it empty.
    ''' </summary>
    Private Sub TreeViewServices_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeViewServices.Click
        TreeViewTags.Nodes.Clear()
        If TreeViewServices.SelectedNode Is Nothing Then Exit Sub
        EnableTagSelection = False
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        If TreeViewServices.SelectedNode.Tag = "Local" Then
            ServiceNodeSelected = "localhost"
            TextBoxSelectedNode.Text = ServiceNodeSelected
            ShowTags(ServiceNodeSelected)
            Me.Text = "Browse Tags - Local"
        End If
        If TreeViewServices.SelectedNode.Tag = "NetworkNode" Then
            ServiceNodeSelected = TreeViewServices.SelectedNode.Text
            TextBoxSelectedNode.Text = ServiceNodeSelected
            ShowTags(ServiceNodeSelected)
            Me.Text = "Browse Tags - " & TreeViewServices.SelectedNode.Text
        End If
        If TreeViewServices.SelectedNode.Tag = "Network" Then
            TreeViewTags.Nodes.Clear()
            ServiceNodeSelected = ""
            Me.Text = "Browse Tags"
        End If
        EnableTagSelection = True
    End Sub

    ''' <summary>
    ''' Expanding each group raises TreeViewTags_AfterExpand, which loads its tags. With selection
    ''' off, the groups are not selected one by one.
    ''' </summary>
    Private Sub MenuItemExpandAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemExpandAll.Click
        EnableTagSelection = False
        TreeViewTags.ExpandAll()
        EnableTagSelection = True
    End Sub

    Private Sub MenuItemCollapseAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemCollapseAll.Click
        ' No flag is needed because collapsing neither loads nor selects.
        TreeViewTags.CollapseAll()
    End Sub

    ''' <summary>
    ''' Same suppression as Expand All, applied only to the selected node's subtree.
    ''' </summary>
    Private Sub MenuItemExpandGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemExpandGroup.Click
        If TreeViewTags.SelectedNode Is Nothing Then Exit Sub
        EnableTagSelection = False
        TreeViewTags.SelectedNode.ExpandAll()
        EnableTagSelection = True
    End Sub

    Private Sub MenuItemCollapseGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemCollapseGroup.Click
        If TreeViewTags.SelectedNode Is Nothing Then Exit Sub
        TreeViewTags.SelectedNode.Collapse()
    End Sub

    ''' <summary>
    ''' Only the services tree is built here. Tags load once a host is chosen.
    ''' </summary>
    Private Sub FormBrowseHistoryTag_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RefreshBrowseViews()
    End Sub


    Private Sub ButtonSelectNode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSelectNode.Click
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ServiceNodeSelected = TextBoxSelectedNode.Text
        ShowTags(ServiceNodeSelected)
        Me.Text = "Browse Tags - " & ServiceNodeSelected
    End Sub

End Class
