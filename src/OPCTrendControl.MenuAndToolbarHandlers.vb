' Handles the trend control's runtime commands: moving the second data cursor, fetching logged
' history for the pens, and the clicks from the context menus and toolbar. GetAllHistoryData makes
' two passes over the pens, grouped by network node. The first pass resolves each pen's history
' tag and finds the smallest positive history sample rate. The second pass rebuilds the per-node
' tag arrays and sends one history request per node, choosing the call by m_SyncOPCSystemsVersion.
' GetNetworkNodeFromTag and GetShortNameFromTag split a "\\node\name" tag into its two parts, and
' every pass uses them to match pens to nodes. Most menu and toolbar handlers only forward to
' other members of the class, set m_ChartParameters properties or swap the chart controller's
' active drag tool.
Imports System.CodeDom
Imports System.Runtime.Remoting
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports OPCSystemsInterface
Imports Nevron.Chart
Imports Nevron.Chart.WinForm
Imports C1.Win.C1FlexGrid

Partial Public Class OPCTrendControl
    Inherits System.Windows.Forms.UserControl

#Region " Private Data Members "

#End Region ' Private Data Members

#Region " Public Methods "

    ''' <summary>
    ''' Shifts the second data cursor by a relative number of seconds and does nothing unless
    ''' m_dataCursorMode2 is on. A negative value moves it left, because AddTicks accepts negative
    ''' ticks. The cursor position is kept as an OLE Automation date double, so it is converted to a
    ''' DateTime, shifted, and converted back.
    ''' </summary>
    Public Sub MoveDataCursor2Right(ByVal Seconds As Double)
        If m_dataCursorMode2 Then
            ' TicksPerSecond is 10,000,000, so Seconds = 1.5 gives 15,000,000 ticks. CLng rounds
            ' half to even on fractional ticks.
            Dim SecondsTicks As Long = CLng(TimeSpan.TicksPerSecond * Seconds) 'shift amount in ticks.

            Dim OldValueAsDate As DateTime
            ' Reads the cursor's current position by turning its OLE Automation value back into a
            ' DateTime so that tick arithmetic can be applied.
            OldValueAsDate = DateTime.FromOADate(m_constantLineDataCursor2.Value)  'get current cursor position.

            Dim NewValueAsDate As DateTime
            NewValueAsDate = OldValueAsDate.AddTicks(SecondsTicks)

            Try
                m_constantLineDataCursor2.Value = NewValueAsDate.ToOADate 'set the cursor dates. This line is done on try incase date is outside range causing propgrid to throw an exception


            Catch ex As Exception
                'do not shift the cursor as the cursor is trying to shift to outside the visible area of the trend.
            End Try

            ' Runs whether or not the assignment above succeeded, so the chart is redrawn even
            ' when the cursor stayed where it was.
            Me.m_ChartControl.Refresh()

            ' Clears the primary-cursor flag before the legend is updated, so the flag is already
            ' false when UpdateLegendFromDataCursorLocation runs for this cursor move.
            m_dataCursorModePrimary = False
            UpdateLegendFromDataCursorLocation()
        End If
    End Sub

    ''' <summary>
    ''' Places the second data cursor at an absolute time instead of a relative offset. It only acts
    ''' when m_dataCursorMode2 is on, and it follows the same refresh and legend sequence as
    ''' MoveDataCursor2Right.
    ''' </summary>
    Public Sub MoveDataCursor2ToSpecificDateAndTime(ByVal DesiredDateAndTime As DateTime)

        If m_dataCursorMode2 Then

            Try
                m_constantLineDataCursor2.Value = DesiredDateAndTime.ToOADate 'set the cursor dates. This line is done on try incase date is outside range causing propgrid to throw an exception


            Catch ex As Exception
                'do not shift the cursor as the cursor is trying to shift to outside the visible area of the trend.
            End Try
            ' Redraws even if the new value was rejected, leaving the cursor at its previous
            ' position.
            Me.m_ChartControl.Refresh()

            m_dataCursorModePrimary = False
            UpdateLegendFromDataCursorLocation()

        End If
    End Sub

#End Region ' Public Methods

#Region " Controls "

#End Region ' Controls

#Region " History Methods "

    ''' <summary>
    ''' Collects the distinct network nodes used by the pens, then works on each node in two passes.
    ''' A node that cannot be reached, or that reports a sample rate of zero or less, is blanked in
    ''' colHistoryNetworkNodes during the first pass, so the second pass skips it. MaxSampleRate
    ''' ends up as the smallest positive rate of any node, and that single value goes with every
    ''' node's request. An Exit Sub in the first pass, or no positive rate at all, means no history
    ''' request is sent.
    ''' </summary>
    Private Sub GetAllHistoryData()

        Dim colHistoryNetworkNodes As New ArrayList

        Dim ItemIndex As Integer
        Dim NetworkNode As String

        Dim OPCSystems As IOPCSystems
        Dim eventHelper As ClassEventHelper

        Dim MaxSampleRate As Double

        Dim Pen As ClassPen

        'Get a list of all the servers with history tags.
        MaxSampleRate = 0.0 'Initialize Max Sample Rate to 0.

        'increment the matchingIndex to prevent repeats of grouping the same data.
        If m_HistoryMatchingIndex >= Integer.MaxValue Then
            ' Wraps the matching index back to 1 when it reaches Integer.MaxValue, so the += 1
            ' below can never overflow. Each call therefore tags its requests with a new index.
            m_HistoryMatchingIndex = 1
        Else
            m_HistoryMatchingIndex += 1
        End If

        ' Builds the list of distinct, non-empty node names. A pen without a history tag uses its
        ' own NetworkNode. A pen with one uses the node parsed from the tag, which is "localhost"
        ' unless the tag starts with "\\node\".
        For Each Pen In m_ChartParameters.Pens

            If Pen.HistoryTag = "" Then
                NetworkNode = Pen.NetworkNode
                If colHistoryNetworkNodes.Contains(NetworkNode) = False Then
                    If (NetworkNode <> "") Then
                        colHistoryNetworkNodes.Add(NetworkNode)
                    End If
                End If
            Else
                NetworkNode = GetNetworkNodeFromTag(Pen.HistoryTag)
                If colHistoryNetworkNodes.Contains(NetworkNode) = False AndAlso NetworkNode <> "" Then
                    colHistoryNetworkNodes.Add(NetworkNode)
                End If
            End If

        Next

        'Under each computer there should be a list of tags.
        For ItemIndex = 0 To colHistoryNetworkNodes.Count - 1
            NetworkNode = CStr(colHistoryNetworkNodes.Item(ItemIndex))
            ' Calls the service lookup for the node before reading colOPCSystems. A Nothing result
            ' skips the node without blanking it in the list.
            GetOPCSystemsService(NetworkNode, False)
            OPCSystems = colOPCSystems.Item(NetworkNode)

            If Not OPCSystems Is Nothing Then

                Dim TagNames() As String
                ' Starts with a zero-length array. Each matching pen grows it by one element with
                ' ReDim Preserve.
                TagNames = New String(-1) {}

                For Each Pen In m_ChartParameters.Pens

                    Dim serverName As String
                    ' Uses the same node rule as the collection loop above, so a pen is only
                    ' handled under the node it was grouped into.
                    If Pen.HistoryTag = "" Then
                        serverName = Pen.NetworkNode
                    Else
                        serverName = GetNetworkNodeFromTag(Pen.HistoryTag)
                    End If

                    'make sure tag is for the same network node as it's being processed.
                    If serverName = NetworkNode Then
                        Dim ShortName As String
                        ' Takes the short name from the real-time TagPath, not the history tag,
                        ' because it is passed to the history-name lookup for remote nodes.
                        ShortName = Me.GetShortNameFromTag(Pen.TagPath)
                        If Pen.HistoryTag = "" Then
                            Dim AvailableHistoryTags() As String
                            ' For localhost the lookup gets an empty second argument. For remote
                            ' nodes it gets the tag's short name.
                            If NetworkNode = "localhost" Then
                                AvailableHistoryTags = OPCSystems.GetHistoryTagNames_FromTagPath(Pen.TagPath, "")
                            Else
                                AvailableHistoryTags = OPCSystems.GetHistoryTagNames_FromTagPath(Pen.TagPath, ShortName)
                            End If
                            ' With more than one candidate, the user picks one in a dialog. With
                            ' exactly one, it is taken automatically. With none, the pen adds
                            ' nothing to TagNames and its HistoryTag stays empty.
                            If AvailableHistoryTags.GetLength(0) > 1 Then
                                'user needs to select which history tag.
                                Dim FormMultiple As New FormMultipleHistoryTags
                                FormMultiple.LabelTagPath.Text = Pen.TagPath
                                Dim TempName As String
                                For Each TempName In AvailableHistoryTags
                                    FormMultiple.ListBoxHistoryTags.Items.Add(TempName)
                                Next
                                If FormMultiple.ShowDialog() = DialogResult.OK Then
                                    Dim SelectionCount As Integer = FormMultiple.ListBoxHistoryTags.SelectedItems.Count
                                    ' Any selection count other than one abandons the whole method
                                    ' through Exit Sub, so no node gets a history request. A
                                    ' cancelled dialog only skips this pen.
                                    If SelectionCount <> 1 Then
                                        MessageBox.Show("For real-time Tags with multiple Logging Groups please select which Logging Group to use.", "You must select Logging Group", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        Exit Sub
                                    Else

                                        'User has selected 1 item.
                                        'Add Selected item to used history tags.
                                        If NetworkNode = "localhost" Then
                                            Pen.HistoryTag = CStr(FormMultiple.ListBoxHistoryTags.SelectedItem)
                                        Else
                                            ' Prefixes the chosen name with "\\node\" so that
                                            ' GetNetworkNodeFromTag later groups the pen under the
                                            ' same node. For example, node PLC1 and name Group.Tag
                                            ' give "\\PLC1\Group.Tag".
                                            Pen.HistoryTag = CStr("\\" + NetworkNode + "\" + FormMultiple.ListBoxHistoryTags.SelectedItem) 'add network node to the tag name.
                                        End If

                                        ' ReDim Preserve with the current length as the upper
                                        ' bound adds one slot. For example, length 0 becomes
                                        ' length 1, and the new name goes into index 0.
                                        ReDim Preserve TagNames(TagNames.GetLength(0))
                                        ' Stores the history tag without its node prefix, because
                                        ' the request goes to that node's own service.
                                        TagNames(TagNames.GetLength(0) - 1) = GetShortNameFromTag(Pen.HistoryTag)
                                    End If

                                End If
                            ElseIf AvailableHistoryTags.GetLength(0) = 1 Then
                                If (NetworkNode = "localhost") Then
                                    Pen.HistoryTag = AvailableHistoryTags(0)
                                Else
                                    Pen.HistoryTag = "\\" + NetworkNode + "\" + AvailableHistoryTags(0) 'add network node to the tag name.
                                End If

                                ReDim Preserve TagNames(TagNames.GetLength(0))
                                TagNames(TagNames.GetLength(0) - 1) = GetShortNameFromTag(Pen.HistoryTag)
                            End If
                        Else
                            ' A pen whose history tag is already set is added directly, with no
                            ' lookup and no dialog. The second pass depends on this for pens
                            ' resolved here.
                            ReDim Preserve TagNames(TagNames.GetLength(0))
                            TagNames(TagNames.GetLength(0) - 1) = GetShortNameFromTag(Pen.HistoryTag)
                        End If
                    End If
                Next

                ' Skips the rate query for a node where no pen produced a history tag.
                If TagNames.GetLength(0) > 0 Then
                    'Now Get Maximum Sample Rate and make Sample Rate Reference Clock
                    'for chart so that chart control board will keep syncronized.
                    Try
                        Dim returnedRate As Double = OPCSystems.GetHistorySampleRate(TagNames, m_HistoryTimeFrame)

                        ' A rate of zero or less blanks the node so the second pass ignores it.
                        ' Otherwise the smallest positive rate is kept: nodes reporting 5, 2 and
                        ' 10 leave MaxSampleRate at 2.
                        If (returnedRate <= 0) Then
                            colHistoryNetworkNodes.Item(ItemIndex) = ""
                        Else
                            If MaxSampleRate = 0 Then
                                MaxSampleRate = returnedRate
                            ElseIf returnedRate < MaxSampleRate Then
                                MaxSampleRate = returnedRate
                            End If
                        End If


                    Catch ex As Exception
                        ' A failed rate query warns the user and blanks the node, and the loop
                        ' continues with the remaining nodes.
                        MessageBox.Show("Cannot Access " + NetworkNode + " for History", "Error Accessing OPC Systems Service", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        colHistoryNetworkNodes.Item(ItemIndex) = ""
                    End Try

                End If
            End If
        Next

        ' Zero here means no node returned a positive rate, so nothing is requested.
        If MaxSampleRate = 0 Then
            MessageBox.Show("None of the Pens are Setup for Logging", "No History Tags Found", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        'Under each computer there should be a list of tags.
        For Each NetworkNode In colHistoryNetworkNodes
            ' Blank entries are nodes removed by the first pass.
            If NetworkNode <> "" Then
                GetOPCSystemsService(NetworkNode, False)
                OPCSystems = CType(colOPCSystems.Item(NetworkNode), IOPCSystems)

                ' Servers below version 17 need the event helper from colWrappers, which is passed
                ' to HistoryChartData further down. From version 17 on, no helper is used.
                If m_SyncOPCSystemsVersion < 17 Then 'before version 17
                    eventHelper = CType(colWrappers.Item(NetworkNode), ClassEventHelper)
                Else
                    eventHelper = Nothing
                End If

                ' Requires a service object and, below version 17, an event helper as well, so
                ' eventHelper.wrapper is never read while eventHelper is Nothing.
                If (Not OPCSystems Is Nothing) And ((m_SyncOPCSystemsVersion >= 17) Or (Not eventHelper Is Nothing)) Then

                    Dim TagNames() As String
                    ' TagNames, ShortNames and ProcessingTypes grow together, so index i of each
                    ' array always refers to the same pen. Any new branch must append to all
                    ' three.
                    TagNames = New String(-1) {}

                    Dim ShortNames As String()
                    ShortNames = New String(-1) {}

                    Dim ProcessingTypes As Integer()
                    ProcessingTypes = New Integer(-1) {}

                    ' Repeats the tag resolution of the first pass. Pens whose HistoryTag was
                    ' filled in there now take the Else branch and are appended without a second
                    ' prompt.
                    For Each Pen In m_ChartParameters.Pens

                        Dim serverName As String
                        If Pen.HistoryTag = "" Then
                            serverName = Pen.NetworkNode
                        Else
                            serverName = Me.GetNetworkNodeFromTag(Pen.HistoryTag)
                        End If

                        'make sure tag is for the same network node as it's being processed.
                        If serverName = NetworkNode Then
                            Dim ShortName As String
                            ' ShortName comes from the real-time TagPath, while the TagNames entry
                            ' comes from the history tag. The two arrays carry different names for
                            ' the same pen.
                            ShortName = GetShortNameFromTag(Pen.TagPath)
                            If Pen.HistoryTag = "" Then
                                Dim AvailableHistoryTags() As String
                                If NetworkNode = "localhost" Then
                                    AvailableHistoryTags = OPCSystems.GetHistoryTagNames_FromTagPath(Pen.TagPath, "")
                                Else
                                    AvailableHistoryTags = OPCSystems.GetHistoryTagNames_FromTagPath(Pen.TagPath, ShortName)
                                End If
                                If AvailableHistoryTags.GetLength(0) > 1 Then
                                    'user needs to select which history tag.
                                    Dim FormMultiple As New FormMultipleHistoryTags
                                    FormMultiple.LabelTagPath.Text = Pen.TagPath
                                    Dim TempName As String
                                    For Each TempName In AvailableHistoryTags
                                        FormMultiple.ListBoxHistoryTags.Items.Add(TempName)
                                    Next
                                    ' Unlike the first pass, this dialog path does not check the
                                    ' selection count before reading SelectedItem.
                                    If FormMultiple.ShowDialog() = DialogResult.OK Then

                                        'User has selected 1 item.
                                        'Add Selected item to used history tags.
                                        If NetworkNode = "localhost" Then
                                            Pen.HistoryTag = CStr(FormMultiple.ListBoxHistoryTags.SelectedItem)
                                        Else
                                            Pen.HistoryTag = CStr("\\" + NetworkNode + "\" + FormMultiple.ListBoxHistoryTags.SelectedItem) 'add network node to the tag name.
                                        End If

                                        ReDim Preserve TagNames(TagNames.GetLength(0))
                                        TagNames(TagNames.GetLength(0) - 1) = GetShortNameFromTag(Pen.HistoryTag)
                                        ReDim Preserve ShortNames(ShortNames.GetLength(0))
                                        ShortNames(ShortNames.GetLength(0) - 1) = ShortName
                                        ReDim Preserve ProcessingTypes(ProcessingTypes.GetLength(0))
                                        ProcessingTypes(ProcessingTypes.GetLength(0) - 1) = Pen.HistoryStatProcessing

                                    End If
                                ElseIf AvailableHistoryTags.GetLength(0) = 1 Then
                                    If NetworkNode = "localhost" Then
                                        Pen.HistoryTag = AvailableHistoryTags(0)
                                    Else
                                        Pen.HistoryTag = "\\" + NetworkNode + "\" + AvailableHistoryTags(0) 'add network node to the tag name.
                                    End If
                                    ReDim Preserve TagNames(TagNames.GetLength(0))
                                    TagNames(TagNames.GetLength(0) - 1) = GetShortNameFromTag(Pen.HistoryTag)
                                    ReDim Preserve ShortNames(ShortNames.GetLength(0))
                                    ShortNames(ShortNames.GetLength(0) - 1) = ShortName
                                    ReDim Preserve ProcessingTypes(ProcessingTypes.GetLength(0))
                                    ProcessingTypes(ProcessingTypes.GetLength(0) - 1) = Pen.HistoryStatProcessing
                                End If
                            Else
                                ReDim Preserve TagNames(TagNames.GetLength(0))
                                TagNames(TagNames.GetLength(0) - 1) = GetShortNameFromTag(Pen.HistoryTag)
                                ReDim Preserve ShortNames(ShortNames.GetLength(0))
                                ShortNames(ShortNames.GetLength(0) - 1) = ShortName
                                ReDim Preserve ProcessingTypes(ProcessingTypes.GetLength(0))
                                ProcessingTypes(ProcessingTypes.GetLength(0) - 1) = Pen.HistoryStatProcessing
                            End If
                        End If
                    Next

                    If TagNames.GetLength(0) > 0 Then
                        Try
                            Dim NetworkNodeLoggingGroupName As String
                            ' The logging group name is "L" for localhost or an empty node and "R"
                            ' for remote nodes, followed by m_InstanceGUID, so a local and a
                            ' remote request from the same control get different names.
                            If NetworkNode = "localhost" Or NetworkNode = "" Then
                                NetworkNodeLoggingGroupName = "L" + m_InstanceGUID
                            Else
                                NetworkNodeLoggingGroupName = "R" + m_InstanceGUID
                            End If

                            ' The request depends on the server version. From version 20 with
                            ' custom history enabled, an object array goes to SetOPCSystemsObject.
                            ' From version 20 without it, string dates are sent, using the
                            ' return-all-data call only from version 52 when m_ReturnFullHistory
                            ' is set. Versions 17 to 19 send DateTime values, and older servers
                            ' get the event wrapper. m_ReturnFullHistorySelected records whether
                            ' full history was actually requested.
                            If m_SyncOPCSystemsVersion >= 20 Then  'version 20 currently. Added SyncHistoryChartDataWithStrings to Shared.
                                If m_ChartParameters.CustomHistorySelect.CustomHistoryEnable Then

                                    ' Dim parameters(8) creates nine elements, indexes 0 through
                                    ' 8. The order is positional, so inserting or reordering an
                                    ' element changes what each receiver slot holds.
                                    Dim parameters(8) As Object
                                    parameters(0) = 2  'Visual basic Language
                                    parameters(1) = NetworkNodeLoggingGroupName
                                    parameters(2) = TagNames
                                    parameters(3) = ShortNames
                                    parameters(4) = ProcessingTypes
                                    parameters(5) = m_HistoryCustomQuery
                                    parameters(6) = MaxSampleRate
                                    parameters(7) = m_HistoryMatchingIndex
                                    ' Full history is only passed from version 52. Older servers
                                    ' get False, and m_ReturnFullHistorySelected is forced to
                                    ' False to match.
                                    If m_SyncOPCSystemsVersion >= 52 Then
                                        m_ReturnFullHistorySelected = m_ReturnFullHistory
                                        parameters(8) = m_ReturnFullHistory
                                    Else
                                        m_ReturnFullHistorySelected = False
                                        parameters(8) = False
                                    End If

                                    OPCSystems.SetOPCSystemsObject("HistoryChartDataWithCustomFields", parameters)
                                Else
                                    ' Formats the dates with month and day first on a 24-hour
                                    ' clock. In a .NET custom format the "/" is replaced by the
                                    ' current culture's date separator.
                                    Dim StartString As String = m_HistoryStartDateTime.ToString("MM/dd/yyyy HH:mm:ss")
                                    Dim EndString As String = m_HistoryEndDateTime.ToString("MM/dd/yyyy HH:mm:ss")
                                    If m_ReturnFullHistory = True And m_SyncOPCSystemsVersion >= 52 Then
                                        m_ReturnFullHistorySelected = True
                                        OPCSystems.SyncHistoryChartDataReturnAllData(NetworkNodeLoggingGroupName, TagNames, ShortNames, ProcessingTypes, StartString, EndString, m_HistoryTimeFrame, MaxSampleRate, m_HistoryMatchingIndex)
                                    Else
                                        m_ReturnFullHistorySelected = False
                                        OPCSystems.SyncHistoryChartDataWithStrings(NetworkNodeLoggingGroupName, TagNames, ShortNames, ProcessingTypes, StartString, EndString, m_HistoryTimeFrame, MaxSampleRate, m_HistoryMatchingIndex)
                                    End If
                                End If

                            Else
                                m_ReturnFullHistorySelected = False
                                If m_SyncOPCSystemsVersion >= 17 Then  'version 17
                                    OPCSystems.SyncHistoryChartData(NetworkNodeLoggingGroupName, TagNames, ShortNames, ProcessingTypes, m_HistoryStartDateTime, m_HistoryEndDateTime, m_HistoryTimeFrame, MaxSampleRate, m_HistoryMatchingIndex)
                                Else
                                    ' eventHelper is non-null here, because the check above
                                    ' requires it whenever the version is below 17.
                                    OPCSystems.HistoryChartData(NetworkNodeLoggingGroupName, TagNames, ShortNames, ProcessingTypes, m_HistoryStartDateTime, m_HistoryEndDateTime, m_HistoryTimeFrame, MaxSampleRate, m_HistoryMatchingIndex, eventHelper.wrapper)
                                End If
                            End If



                        Catch ex As Exception
                            ' A failed request warns the user and moves on to the next node, so
                            ' nodes before and after it still receive their requests.
                            MessageBox.Show("Cannot Access " + NetworkNode + " for History", "Error Accessing OPC Systems Service", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End Try
                    End If
                End If


            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the node name from a "\\node\rest" tag and "localhost" in every other case.
    ''' "\\PLC1\Group.Tag" gives "PLC1", "Group.Tag" gives "localhost", "\\PLC1" with no second
    ''' backslash gives "localhost", and "\\\x" gives "localhost" because the separator index is 0.
    ''' </summary>
    Private Function GetNetworkNodeFromTag(ByVal TagName As String) As String

        Dim NetworkNode As String
        NetworkNode = TagName

        If NetworkNode.StartsWith("\\") Then
            ' Drops the leading two backslashes, so the node name starts at index 0 and IndexOf
            ' finds the end of it.
            NetworkNode = NetworkNode.Remove(0, 2)
            Dim Index As Integer

            Index = NetworkNode.IndexOf("\")

            ' An index of 0 would mean an empty node name, and -1 means no separator. Both fall
            ' back to "localhost".
            If Index > 0 Then
                NetworkNode = NetworkNode.Remove(Index)
            Else
                NetworkNode = "localhost"
            End If

        Else
            NetworkNode = "localhost"
        End If

        Return NetworkNode
    End Function

    ''' <summary>
    ''' Returns the part after "\\node\" and returns a tag without that prefix unchanged.
    ''' "\\PLC1\Group.Tag" gives "Group.Tag", and "\\PLC1" gives an empty string. In that last case
    ''' GetNetworkNodeFromTag returns "localhost", so the two functions disagree.
    ''' </summary>
    Private Function GetShortNameFromTag(ByVal TagName As String) As String
        Dim ShortName As String
        ShortName = TagName
        Dim Index As Integer
        If ShortName.StartsWith("\\") Then
            ShortName = ShortName.Remove(0, 2)

            Index = ShortName.IndexOf("\")

            If Index > 0 Then
                ' Removes the node name and its trailing backslash: with "PLC1\Group.Tag" the
                ' index is 4, so 5 characters are removed.
                ShortName = ShortName.Remove(0, Index + 1)
            Else
                ShortName = ""
            End If

        Else
            ShortName = TagName
        End If

        Return ShortName
    End Function

#End Region ' History Methods

#Region "Trend Window Menu Methods"

    ''' <summary>
    ''' Opens the trend window menu at the control's top-left corner on double-click, but only when
    ''' the toolbar settings enable the runtime menu.
    ''' </summary>
    Private Sub OPCTrendControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        If m_ChartParameters.Toolbar.EnableRuntimeMenu Then
            ContextMenuTrendWindow.Show(Me, New Point(0, 0))
        End If
    End Sub

    ''' <summary>
    ''' Pens are edited through ModifyTrendPoints rather than through the section-based
    ''' ModifyChartProperties used by the other items.
    ''' </summary>
    Private Sub MenuItemModifyMenuPens_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemModifyMenuPens.Click
        ModifyTrendPoints()

    End Sub

    ''' <summary>
    ''' Each of these menu handlers passes a fixed section name string to ModifyChartProperties.
    ''' Changing a string here changes which section is requested.
    ''' </summary>
    Private Sub MenuItemModifyMenuUpdateRates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemModifyMenuUpdateRates.Click
        ModifyChartProperties("ChartRates")
    End Sub

    Private Sub MenuItemModifyMenuXAxis_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemModifyMenuXAxis.Click
        ModifyChartProperties("XAxis")
    End Sub

    Private Sub MenuItemModifyMenuYAxis_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemModifyMenuYAxis.Click
        ModifyChartProperties("YAxis")
    End Sub

    Private Sub MenuItemModifyMenuView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemModifyMenuView.Click
        ModifyChartProperties("Views")
    End Sub

    Private Sub MenuItemModifyMenuLimits_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemModifyMenuLimits.Click
        ModifyChartProperties("Limits")
    End Sub

    Private Sub MenuItemModifyMenuLegend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemModifyMenuLegend.Click
        ModifyChartProperties("Legend")
    End Sub

    Private Sub MenuItemModifyMenuHeader_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemModifyMenuHeader.Click
        ModifyChartProperties("Header")
    End Sub

    Private Sub MenuItemModifyMenuMargins_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemModifyMenuMargins.Click
        ModifyChartProperties("Margins")
    End Sub

    Private Sub MenuItemModifyMenuWalls_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemModifyMenuWalls.Click
        ModifyChartProperties("Walls")
    End Sub

    Private Sub MenuItemModifyMenuMissingAppearance_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemModifyMenuMissingAppearance.Click
        ModifyChartProperties("MissingAppearance")
    End Sub

    Private Sub MenuItemModifyMenuCustomHistory_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemModifyMenuCustomHistory.Click
        ModifyChartProperties("CustomHistory")
    End Sub

    Private Sub MenuItemModifyMenuDataGrid_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemModifyMenuDataGrid.Click
        ModifyChartProperties("DataGrid")
    End Sub

    Private Sub MenuItemModifyMenuToolbar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemModifyMenuToolbar.Click
        ModifyChartProperties("Toolbar")
    End Sub

#End Region ' Trend Window Menu Methods

#Region "Modify Context Menu Methods"

    ''' <summary>
    ''' Opens the modify menu anchored to the Modify button's own top-left corner.
    ''' </summary>
    Private Sub ButtonModify_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonModify.Click
        ContextMenuModify.Show(ButtonModify, New Point(0, 0))
    End Sub

    Private Sub MenuItemToolBarHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemToolBarHelp.Click
        ' Opens a named topic in one help file, while the properties help item below opens another
        ' file's table of contents.
        Help.ShowHelp(Me, "OPCSystems.NET.chm", HelpNavigator.Topic, "opctrendnettoolbars.htm")
    End Sub

    Private Sub MenuItemPropertiesHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemPropertiesHelp.Click
        Help.ShowHelp(Me, "OPCTrendControl.chm", HelpNavigator.TableOfContents)
    End Sub

#End Region 'Modify Context Menu Methods

#Region "Toolbar Methods"

    ''' <summary>
    ''' Shows the same modify menu as ButtonModify, but anchored to the control instead of a button.
    ''' </summary>
    Private Sub ToolStripButtonEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonEdit.Click
        ContextMenuModify.Show(Me, New Point(0, 0))
    End Sub

    Private Sub ToolStripButtonDataGrid_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonDataGrid.Click
        ' Shows the grid by setting the chart parameters rather than the grid control, leaving the
        ' visible change to whatever reacts to that property.
        m_ChartParameters.DataGrid.Visible = True
    End Sub

    Private Sub ToolStripButtonStartRuntime_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonStartRuntime.Click
        StartRuntime(True)
    End Sub

    Private Sub ToolStripButtonStopRuntime_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonStopRuntime.Click
        StopRuntime()
    End Sub

    ''' <summary>
    ''' Acts as a toggle. When zoom is on, it clears the controller's tools, restores the view,
    ''' turns the flag off and updates both zoom buttons. Otherwise it calls DataZoom.
    ''' </summary>
    Private Sub ToolStripButtonDataZoom_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonDataZoom.Click
        If m_zoomMode Then
            ' The Zoom mode was already on, so we stop it
            Me.m_ChartControl.Controller.Clear() 'since the Zoom is active
            Me.UnZoom()
            m_zoomMode = False
            Me.ToolStripButtonDataZoom.Checked = m_zoomMode
            ' The unzoom button needs both zoom mode and the toolbar setting, so it is always
            ' hidden here once m_zoomMode is False.
            ToolStripButtonDataUnzoom.Visible = (m_zoomMode And m_ChartParameters.Toolbar.DataUnZoomButtonVisible)

        Else
            Me.DataZoom()
        End If
    End Sub

    Private Sub ToolStripButtonDataUnzoom_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonDataUnzoom.Click
        Me.UnZoom()
    End Sub

    Private Sub ToolStripButtonDataCursor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonDataCursor.Click
        ' Only the first data cursor is toggled here, through SetDataCursorMode.
        SetDataCursorMode() 'For Data Cursor # 1.
    End Sub

    Private Sub ToolStripButtonHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonHistory.Click
        Me.ShowHistoryDatesForm()
    End Sub

    Private Sub ToolStripButtonPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonPrint.Click
        ' Creates a new print manager for the chart document on every click. Printing only happens
        ' when the print dialog returns True.
        Me.m_PrintManager = New NPrintManager(Me.m_ChartControl.Document)
        If (Me.m_PrintManager.ShowPrintDialog()) Then
            Me.m_PrintManager.Print()
        End If
    End Sub

    ''' <summary>
    ''' The 2D button sets the orthogonal view and also resets rotation and elevation to zero. The
    ''' orthogonal button below keeps the current angles.
    ''' </summary>
    Private Sub ToolStripButtonView2D_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonView2D.Click
        m_ChartParameters.Views.PerspectiveView = PerspectiveViewTypes.Orthogonal
        m_Chart.Projection.Rotation = 0
        m_Chart.Projection.Elevation = 0
    End Sub

    Private Sub ToolStripButtonViewPerspective_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonViewPerspective.Click
        m_ChartParameters.Views.PerspectiveView = PerspectiveViewTypes.Perspective
    End Sub

    Private Sub ToolStripButtonViewOrthogonal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonViewOrthogonal.Click
        m_ChartParameters.Views.PerspectiveView = PerspectiveViewTypes.Orthogonal
    End Sub

    Private Sub ToolStripButtonViewRotate_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonViewRotate.Click
        ' Switching to a drag tool first turns off both data cursors, unchecks their buttons and
        ' removes their lines, so no cursor line is left on the chart.
        If m_dataCursorMode Then
            m_dataCursorMode = False
            Me.ToolStripButtonDataCursor.Checked = m_dataCursorMode
            DataCursorLineRemove()
        End If

        If m_dataCursorMode2 Then
            m_dataCursorMode2 = False
            Me.ToolStripButtonDataCursor2.Checked = m_dataCursorMode2
            DataCursor2LineRemove()
        End If

        'first clear the tools
        m_ChartControl.Controller.Clear()

        'then select the chart that will be used to position the tool
        m_ChartControl.Controller.Selection.Clear()
        ' The controller is cleared, then the chart is selected before the tool is added, so the
        ' trackball acts on m_Chart.
        m_ChartControl.Controller.Selection.Add(m_Chart)

        Dim newTool As NDragTool = New NTrackballTool()

        m_ChartControl.Controller.Tools.Add(newTool)

        ' Only one of the rotate, zoom and move buttons is checked at a time, matching the single
        ' tool left on the controller.
        ToolStripButtonViewRotate.Checked = True
        ToolStripButtonViewZoom.Checked = False
        ToolStripButtonViewMove.Checked = False
    End Sub

    ''' <summary>
    ''' Follows the same sequence as the rotate handler, but installs NZoomTool.
    ''' </summary>
    Private Sub ToolStripButtonViewZoom_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonViewZoom.Click
        If m_dataCursorMode Then
            m_dataCursorMode = False
            Me.ToolStripButtonDataCursor.Checked = m_dataCursorMode
            DataCursorLineRemove()
        End If

        If m_dataCursorMode2 Then
            m_dataCursorMode2 = False
            Me.ToolStripButtonDataCursor2.Checked = m_dataCursorMode2
            DataCursor2LineRemove()
        End If

        'first clear the tools
        m_ChartControl.Controller.Clear()

        'Also select the chart
        m_ChartControl.Controller.Selection.Clear()
        m_ChartControl.Controller.Selection.Add(m_Chart)

        Dim newTool As NDragTool = New NZoomTool()
        m_ChartControl.Controller.Tools.Add(newTool)

        ToolStripButtonViewRotate.Checked = False
        ToolStripButtonViewZoom.Checked = True
        ToolStripButtonViewMove.Checked = False

    End Sub

    ''' <summary>
    ''' Follows the same sequence as the rotate handler, but installs NOffsetTool, which moves the
    ''' chart.
    ''' </summary>
    Private Sub ToolStripButtonViewMove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonViewMove.Click
        If m_dataCursorMode Then
            m_dataCursorMode = False
            Me.ToolStripButtonDataCursor.Checked = m_dataCursorMode
            DataCursorLineRemove()
        End If

        If m_dataCursorMode2 Then
            m_dataCursorMode2 = False
            Me.ToolStripButtonDataCursor2.Checked = m_dataCursorMode2
            DataCursor2LineRemove()
        End If

        'first clear the tools
        m_ChartControl.Controller.Clear()

        'Also select the chart
        m_ChartControl.Controller.Selection.Clear()
        m_ChartControl.Controller.Selection.Add(m_Chart)

        Dim newTool As NDragTool = New NOffsetTool()

        m_ChartControl.Controller.Tools.Add(newTool)

        ToolStripButtonViewRotate.Checked = False
        ToolStripButtonViewZoom.Checked = False
        ToolStripButtonViewMove.Checked = True
    End Sub

    Private Sub ToolStripButtonViewLighting_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonViewLighting.Click
        ModifyChartProperties("Views")
    End Sub

    Private Sub ToolStripButtonCloseToolbar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonCloseToolbar.Click
        ' Hides the toolbar through the chart parameters, the same setting the toolbar uses for
        ' its visibility.
        m_ChartParameters.Toolbar.Visible = False
    End Sub

    Private Sub ToolStripButtonDataGridRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButtonDataGridRefresh.Click
        ' Refreshes the grid contents once per click.
        UpdateDataToGrid() 'Keeps updating the datapoints in the grid
    End Sub

    Private Sub ToolStripButtonDataGridClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonDataGridClose.Click
        m_ChartParameters.DataGrid.Visible = False 'Closes the data grid
    End Sub

    Private Sub ToolStripButtonHistoryHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonHistoryHistory.Click
        ' Opens the same history dates form as the main toolbar's History button.
        ShowHistoryDatesForm()
    End Sub

#End Region 'Toolbar Methods

End Class 'End of Class OPCTrendControl
