Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

Imports Nevron.Chart
Imports Nevron.Chart.WinForm
Imports Nevron.GraphicsCore

Imports OPCSystemsInterface

Partial Public Class OPCTrendControl
    Inherits System.Windows.Forms.UserControl
    Implements ISerializable

    Public Delegate Function DelSyncValuesFromNode(ByVal NetworkNode As String) As String

    ''' <summary>
    ''' Holds one Integer() of pen indexes per saved network node. LoadData fills it from the file,
    ''' SaveData writes it back while in load mode, and LoadData walks it to decide which series and
    ''' legend items receive data. Pen indexes stored here are 1-based; see the pen loop in
    ''' LoadData.
    ''' </summary>
    Private m_LoadTrendDataPenIndexesArray As Object()


    ''' <summary>
    ''' Opens the file picker at the last used trend data path and loads the chosen file into the
    ''' chart. Nothing happens when the dialog is cancelled.
    ''' </summary>
    Private Sub ShowLoadTrendDataDialog()

        OpenFileDialogForTrendData.FileName = m_LastUsedTrendDataPath

        If OpenFileDialogForTrendData.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If OpenFileDialogForTrendData.FileName = "" Then
                MessageBox.Show("No file name was specified", "Cannot load trend data file", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' The path is remembered before loading, so the next dialog opens at this file even
            ' when the load fails.
            m_LastUsedTrendDataPath = OpenFileDialogForTrendData.FileName

            ' LoadData returns the literal "Success" or an error text, and any other text is shown
            ' to the user as it is.
            Dim LoadMessage As String = LoadData(m_LastUsedTrendDataPath)
            If LoadMessage <> "Success" Then
                MessageBox.Show(LoadMessage, "Cannot load trend data file", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Writes the chart's state to FilePath with BinaryFormatter as a sequence of separate objects.
    ''' LoadData must read them back in exactly this order: version, pen count and pens, start, end,
    ''' time frame, sample rate, pen index arrays, shared X values, legend value lists, and the four
    ''' full-history fields. Returns "Success" or an error message instead of throwing.
    ''' </summary>
    Public Function SaveData(ByVal FilePath As String) As String

        Dim f As FileStream
        Dim i As Integer
        Dim p As Integer

        Dim nls As NLineSeries

        Dim vArray As ArrayList
        Dim X As Double()
        Dim PenIndexes As Integer()
        Dim colPenIndexes As ArrayList


        Dim HistoryNetworkNodeInfo As ClassHistoryNetworkNodeInfo
        Dim NetworkNodeInfo As ClassNetworkNodeInfo
        Dim bPenIndexSet As Boolean

        Try

            ' FileMode.Create overwrites any existing file at FilePath.
            f = New FileStream(FilePath, FileMode.Create)
            Dim bf As New BinaryFormatter()

            ' Version 2 adds the four full-history fields at the end of the file. LoadData reads
            ' them only when the stored version is at least 2.
            Dim iVersion As Integer = 2
            bf.Serialize(f, iVersion)

            ' In load mode the pens that came from the loaded file are written, so re-saving a
            ' loaded file keeps its own pens rather than the chart's configured pens.
            If m_InLoadTrendDataMode Then
                bf.Serialize(f, m_LoadTrendDataPens.GetLength(0))
                If m_LoadTrendDataPens.GetLength(0) > 0 Then
                    For i = 0 To m_LoadTrendDataPens.GetLength(0) - 1
                        bf.Serialize(f, m_LoadTrendDataPens(i))
                    Next
                End If
            Else
                bf.Serialize(f, m_ChartParameters.Pens.GetLength(0))
                If m_ChartParameters.Pens.GetLength(0) > 0 Then
                    For i = 0 To m_ChartParameters.Pens.GetLength(0) - 1
                        bf.Serialize(f, m_ChartParameters.Pens(i))
                    Next
                End If
            End If


            ' Time range priority is load mode, then history mode, then live. Every branch writes
            ' four values in the order start, end, time frame, sample rate, and LoadData reads
            ' them into its load-mode fields.
            If m_InLoadTrendDataMode Then
                bf.Serialize(f, m_LoadTrendDataStartDateTime)
                bf.Serialize(f, m_LoadTrendDataEndDateTime)
                bf.Serialize(f, m_LoadTrendDataTimeFrame)
                bf.Serialize(f, m_InLoadTrendDataSampleRate)
            ElseIf m_InHistoryMode Then
                bf.Serialize(f, m_HistoryStartDateTime)
                bf.Serialize(f, m_HistoryEndDateTime)
                bf.Serialize(f, m_HistoryTimeFrame)
                bf.Serialize(f, m_HistorySampleRate)
            Else
                If m_LastXDateTimeSet Then
                    bf.Serialize(f, m_LastXDateTimeMin)
                    bf.Serialize(f, m_LastXDateTimeMax)

                Else    'The chart is setup but data has not been added yet.
                    'Use the current time for LastDataDateTimeSet
                    Dim dt As DateTime = Now
                    ' The start is one time frame before now. For example, a TimeFrame of 600
                    ' gives 600 * TicksPerSecond ticks, ten minutes, before dt.
                    bf.Serialize(f, dt.AddTicks(-m_ChartParameters.ChartRates.TimeFrame * TimeSpan.TicksPerSecond))
                    bf.Serialize(f, dt)
                End If
                bf.Serialize(f, m_ChartParameters.ChartRates.TimeFrame)
                bf.Serialize(f, m_ChartParameters.ChartRates.SampleRate)
            End If

            'Build list of pen indexes arrays
            colPenIndexes = New ArrayList()
            PenIndexes = New Integer() {}
            ' History mode is checked before load mode here, the reverse of the checks above. Each
            ' mode's own collection or array sets how many nodes are examined.
            Dim nodeInfoCount As Integer
            If m_InHistoryMode Then
                nodeInfoCount = colHistoryNetworkNodeInfo.Count
            ElseIf m_InLoadTrendDataMode Then
                nodeInfoCount = m_LoadTrendDataPenIndexesArray.GetLength(0)
            Else
                nodeInfoCount = colNetworkNodeInfo.Count
            End If
            ' Only nodes with a non-empty pen index array are written, so the count written after
            ' this loop can be smaller than nodeInfoCount.
            For i = 0 To nodeInfoCount - 1

                bPenIndexSet = False
                If m_InHistoryMode Then
                    HistoryNetworkNodeInfo = DirectCast(colHistoryNetworkNodeInfo.GetByIndex(i), ClassHistoryNetworkNodeInfo)
                    If Not HistoryNetworkNodeInfo Is Nothing Then
                        bPenIndexSet = True
                    End If
                    NetworkNodeInfo = Nothing
                ElseIf m_InLoadTrendDataMode Then
                    PenIndexes = DirectCast(m_LoadTrendDataPenIndexesArray(i), Integer())
                    bPenIndexSet = True
                    HistoryNetworkNodeInfo = Nothing
                    NetworkNodeInfo = Nothing
                Else
                    NetworkNodeInfo = DirectCast(colNetworkNodeInfo.GetByIndex(i), ClassNetworkNodeInfo)
                    If Not NetworkNodeInfo Is Nothing Then
                        bPenIndexSet = True
                    End If
                    HistoryNetworkNodeInfo = Nothing
                End If

                If bPenIndexSet Then

                    If m_InHistoryMode Then
                        If HistoryNetworkNodeInfo.PenIndexes.GetLength(0) > 0 Then
                            ' A fresh array is made for each node, so every entry in colPenIndexes
                            ' is its own array rather than one buffer reused across iterations.
                            ReDim PenIndexes(HistoryNetworkNodeInfo.PenIndexes.GetLength(0) - 1)
                            HistoryNetworkNodeInfo.PenIndexes.CopyTo(PenIndexes, 0)
                            colPenIndexes.Add(PenIndexes)
                        End If
                    ElseIf m_InLoadTrendDataMode Then
                        ' In load mode the array from m_LoadTrendDataPenIndexesArray is added by
                        ' reference, without a copy.
                        If PenIndexes.GetLength(0) > 0 Then
                            colPenIndexes.Add(PenIndexes)
                        End If
                    Else
                        If NetworkNodeInfo.PenIndexes.GetLength(0) > 0 Then
                            ReDim PenIndexes(NetworkNodeInfo.PenIndexes.GetLength(0) - 1)
                            NetworkNodeInfo.PenIndexes.CopyTo(PenIndexes, 0)
                            colPenIndexes.Add(PenIndexes)
                        End If
                    End If

                End If
            Next

            ' The count goes first so that LoadData knows how many Integer() objects follow.
            bf.Serialize(f, colPenIndexes.Count)
            For i = 0 To colPenIndexes.Count - 1
                bf.Serialize(f, colPenIndexes.Item(i))
            Next
            ' X values come only from the first series, and LoadData applies this single array to
            ' every pen's series. An empty series gives a zero-length array, which still
            ' serializes and is read back as Double().
            nls = DirectCast(m_Chart.Series(0), NLineSeries)
            Dim XValuesCount As Integer = nls.XValues.Count
            X = New Double(XValuesCount - 1) {}

            If XValuesCount > 0 Then
                For p = 0 To XValuesCount - 1
                    X(p) = CDbl(nls.XValues(p))
                Next
            End If
            bf.Serialize(f, X)

            ' Legend lists are written as pairs of an index and an ArrayList. The index is the
            ' hashtable key, which LoadData treats as a 0-based pen position.
            bf.Serialize(f, m_DataValuesForLegendHashtable.Count)
            ' Locking SyncRoot keeps any other block that locks the same object from running while
            ' the lists are written.
            SyncLock m_DataValuesForLegendHashtable.SyncRoot
                Try

                    For i = 0 To m_DataValuesForLegendHashtable.Count - 1
                        If m_DataValuesForLegendHashtable.Contains(i) Then
                            vArray = DirectCast(m_DataValuesForLegendHashtable.Item(i), ArrayList)
                            bf.Serialize(f, i)
                            bf.Serialize(f, vArray)
                        End If
                    Next
                Catch ex As System.Exception
                    ' A part-written file is reported as not saved.
                    Throw
                End Try
            End SyncLock

            If m_InLoadTrendDataMode Then
                bf.Serialize(f, m_InLoadTrendDataReturnFullHistory)
                bf.Serialize(f, m_InLoadTrendDataReturnFullHistorySampleCount)
                bf.Serialize(f, m_InLoadTrendDataReturnFullHistoryFirstDate)
                bf.Serialize(f, m_InLoadTrendDataReturnFullHistoryLastDate)
            Else
                ' And on Booleans gives a logical result here. For example, live mode with full
                ' history selected writes False, because m_InHistoryMode is False.
                bf.Serialize(f, m_InHistoryMode And m_ReturnFullHistorySelected)
                bf.Serialize(f, m_ReturnFullHistorySampleCount)
                bf.Serialize(f, m_ReturnFullHistoryFirstDate)
                bf.Serialize(f, m_ReturnFullHistoryLastDate)
            End If
            f.Close()
        Catch ex As System.Exception
            ' f stays Nothing when the FileStream constructor throws. This Close then raises
            ' NullReferenceException, which the empty Catch absorbs.
            Try
                f.Close()
            Catch
            End Try

            ' Errors reach the caller only through this return value and are never rethrown.
            Return "Error in saving file.  Exception: " + ex.Message

        End Try

        Return "Success"

    End Function

    ''' <summary>
    ''' Reads a file written by SaveData and switches the control into load mode. It stops runtime,
    ''' leaves history mode, restores pens, time range and pen index arrays, rebuilds the series and
    ''' legend from the stored values, and refreshes the chart. Returns "Success" or an error
    ''' message.
    ''' </summary>
    Public Function LoadData(ByVal FilePath As String) As String
        Dim f As FileStream
        Dim i As Integer
        Dim nls As NLineSeries
        Dim vArray As ArrayList
        Dim X As Double()

        ' Runtime is stopped first, even when the file later fails to open or read.
        StopRuntime()

        m_InHistoryMode = False
        ' m_InHistoryMode has just been set False, so this And always hides the history toolbar.
        ToolStripHistory.Visible = m_InHistoryMode And m_ChartParameters.Toolbar.HistoryToolbarVisible


        Try
            f = New FileStream(FilePath, FileMode.Open)
            Dim bf As New BinaryFormatter()
            ' The binder limits which types the formatter builds from this file. A refused type
            ' raises SerializationException, which the outer Catch turns into an error message.
            bf.Binder = New TrendDataFileBinder()

            Dim iFileversion As Integer
            iFileversion = CInt(bf.Deserialize(f))

            ' When the stored version is below 1, nothing more is read. The method then closes the
            ' file and returns "Success", with the control stopped and out of history mode.
            If iFileversion >= 1 Then
                Dim iTotalPens As Integer
                iTotalPens = CInt(bf.Deserialize(f))

                ' With zero pens, ReDim to an upper bound of -1 leaves an empty array rather than
                ' Nothing.
                ReDim m_LoadTrendDataPens(iTotalPens - 1)
                If iTotalPens > 0 Then
                    For i = 0 To iTotalPens - 1
                        m_LoadTrendDataPens(i) = CType(bf.Deserialize(f), ClassPen)
                    Next
                End If

                ' Whatever mode wrote the file, its time values land in the load-mode fields.
                m_LoadTrendDataStartDateTime = CType(bf.Deserialize(f), DateTime)
                m_LoadTrendDataEndDateTime = CType(bf.Deserialize(f), DateTime)
                m_LoadTrendDataTimeFrame = CType(bf.Deserialize(f), Double)
                m_InLoadTrendDataSampleRate = CType(bf.Deserialize(f), Double)

                Dim iTotalNetworkNodes As Integer
                iTotalNetworkNodes = CInt(bf.Deserialize(f))
                ' Each element is cast back to Integer() by DirectCast in the pen loop below, so
                ' the file must hold Integer() objects here.
                ReDim m_LoadTrendDataPenIndexesArray(iTotalNetworkNodes - 1)
                If iTotalNetworkNodes > 0 Then
                    For i = 0 To iTotalNetworkNodes - 1
                        m_LoadTrendDataPenIndexesArray(i) = CType(bf.Deserialize(f), Integer())
                    Next
                End If


                ' Load mode is switched on before ChartSetupTrendPens runs, so that call already
                ' runs with the control in load mode and with the pens just read.
                m_InLoadTrendDataMode = True

                ChartSetupTrendPens(True, True)

                ' Reading resumes after the pen setup, still in SaveData's order: the X array, the
                ' legend count, then the index and list pairs.
                X = CType(bf.Deserialize(f), Double())
                Dim iTotalDataValues As Integer = CInt(bf.Deserialize(f))

                SyncLock m_DataValuesForLegendHashtable.SyncRoot
                    ' Old values are cleared first. Hashtable.Add throws on a key that was already
                    ' added, so a key repeated in one file ends the load with an error.
                    m_DataValuesForLegendHashtable.Clear()
                    If iTotalDataValues > 0 Then
                        For i = 0 To iTotalDataValues - 1
                            Dim hashtable_index As Integer = CInt(bf.Deserialize(f))
                            vArray = CType(bf.Deserialize(f), ArrayList)
                            m_DataValuesForLegendHashtable.Add(hashtable_index, vArray)
                        Next
                    End If
                End SyncLock
                ' Version 1 files end here. Their full-history flag and count are reset, and the
                ' first and last dates keep their previous values.
                If iFileversion >= 2 Then
                    m_InLoadTrendDataReturnFullHistory = CBool(bf.Deserialize(f))
                    m_InLoadTrendDataReturnFullHistorySampleCount = CType(bf.Deserialize(f), Integer)
                    m_InLoadTrendDataReturnFullHistoryFirstDate = CType(bf.Deserialize(f), DateTime)
                    m_InLoadTrendDataReturnFullHistoryLastDate = CType(bf.Deserialize(f), DateTime)
                Else
                    m_InLoadTrendDataReturnFullHistory = False
                    m_InLoadTrendDataReturnFullHistorySampleCount = 0
                End If

                ChartSetupXAxis(m_LoadTrendDataEndDateTime, True)

                ' Every series is emptied, including series with no saved values, so those pens
                ' show no points after the load.
                For Each nls In m_Chart.Series
                    If Not nls Is Nothing Then
                        nls.Values.Clear()
                        nls.XValues.Clear()
                    End If
                Next


                ' Start and end come from the file. The end is recomputed below from the start and
                ' the time frame.
                m_LastXDateTimeMin = m_LoadTrendDataStartDateTime
                m_LastXDateTimeMax = m_LoadTrendDataEndDateTime
                m_LastXDateTimeSet = True

                Dim bIsValueNull As Boolean
                Dim dValue As Double
                Dim bValueSet As Boolean
                Dim vValue As Object
                Dim l As Integer
                'First get the pen index for the array position
                Dim iPenIndex As Integer
                Dim iArrayPenIndexCount As Integer
                Dim iPenIndexes As Integer()

                Dim legendCellData As NLegendItemCellData
                Dim legendLabel As String

                Dim iHashtable_PenIndex As Integer

                Dim vDataArray As ArrayList

                Dim pen As ClassPen
                Dim iValueCount As Integer

                Dim bFillLegend As Boolean
                Dim dtEndDateTime As DateTime
                Dim dtStartDateTime As DateTime
                Dim bPageSet As Boolean
                Dim dPagingFactorForStartDate As Double
                Dim dPagingFactorForEndDate As Double
                Dim j As Integer

                bFillLegend = False

                ' The factors default to the whole frame, 0 to 1, when paging is off.
                dPagingFactorForStartDate = 0.0#
                dPagingFactorForEndDate = 1.0#

                'Deterine what the values should be based on the timeframe
                'I represent what things will look like when in a paging view
                bPageSet = False

                SyncLock m_DataValuesForLegendHashtable.SyncRoot
                    Try
                        ' The legend is filled only when neither data cursor mode is on and
                        ' neither constant line cursor exists.
                        If Not m_dataCursorMode And Not m_dataCursorMode2 Then

                            If m_constantLineDataCursor Is Nothing And m_constantLineDataCursor2 Is Nothing Then
                                bFillLegend = True
                            End If
                        End If

                        If Not m_Chart.Axis(StandardAxis.PrimaryX).PagingView Is Nothing Then
                            If m_Chart.Axis(StandardAxis.PrimaryX).PagingView.Enabled Then
                                bPageSet = True
                            End If
                        End If

                        If bPageSet Then
                            ' The factors give where the page sits inside the view, as fractions.
                            ' For example, a view of 0..100 and a page of 25..75 give 0.25 for the
                            ' start and 1 - 25/100 = 0.75 for the end.
                            dPagingFactorForStartDate = (m_Chart.Axis(StandardAxis.PrimaryX).PageRange.Begin - m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin) / (m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.End - m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin)
                            dPagingFactorForEndDate = 1.0# - (m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.End - m_Chart.Axis(StandardAxis.PrimaryX).PageRange.End) / (m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.End - m_Chart.Axis(StandardAxis.PrimaryX).ViewRange.Begin)
                        End If

                        If bPageSet Then
                            ' With the factors above and a time frame of 3600 seconds, the start
                            ' is 900 seconds and the end 2700 seconds after m_LastXDateTimeMin.
                            dtStartDateTime = m_LastXDateTimeMin.AddTicks(m_LoadTrendDataTimeFrame * TimeSpan.TicksPerSecond * dPagingFactorForStartDate)
                            dtEndDateTime = m_LastXDateTimeMin.AddTicks(m_LoadTrendDataTimeFrame * TimeSpan.TicksPerSecond * dPagingFactorForEndDate)
                        Else
                            dtStartDateTime = m_LastXDateTimeMin
                            dtEndDateTime = m_LastXDateTimeMin.AddTicks(m_LoadTrendDataTimeFrame * TimeSpan.TicksPerSecond)
                        End If

                        ' The computed end replaces the stored one, so m_LastXDateTimeMax can
                        ' differ from the end date read from the file.
                        m_LastXDateTimeMax = dtEndDateTime

                        ' Legend item 0 gets the end date in the X axis format. Every later item
                        ' is reset to "?" until a pen value replaces it below, so pens without
                        ' saved data keep "?".
                        If bFillLegend Then
                            'Set the first legend to the time since were not connected to any network node yet
                            legendCellData = DirectCast(m_Legend.Data.Items(0), NLegendItemCellData)
                            If Not legendCellData Is Nothing Then
                                legendLabel = dtEndDateTime.ToString(m_ChartParameters.XAxis.DateTimeFormat)

                                legendCellData.Text = legendLabel
                            End If
                            Dim iLegendItemIndex As Integer
                            If Not m_Legend Is Nothing Then
                                iLegendItemIndex = 0
                                For Each legendCellData In m_Legend.Data.Items
                                    If iLegendItemIndex > 0 Then
                                        If Not legendCellData Is Nothing Then
                                            legendLabel = "?"

                                            legendCellData.Text = legendLabel
                                        End If
                                    End If
                                    iLegendItemIndex = iLegendItemIndex + 1
                                Next
                            End If
                        End If

                        ' The view is set only for a positive range. Equal or reversed dates leave
                        ' the axis view unchanged.
                        If dtStartDateTime < dtEndDateTime Then
                            m_Chart.Axis(StandardAxis.PrimaryX).View = New NRangeAxisView(New NRange1DD(dtStartDateTime.ToOADate, dtEndDateTime.ToOADate))
                        End If

                        ' In each node array, each pen index above 0 maps to legend item iPenIndex
                        ' and to series, pen and hashtable key iPenIndex - 1. For example, pen
                        ' index 3 fills series 2 from key 2 and writes legend item 3; indexes of 0
                        ' or below are skipped.
                        For l = 0 To m_LoadTrendDataPenIndexesArray.GetLength(0) - 1


                            iPenIndexes = DirectCast(m_LoadTrendDataPenIndexesArray(l), Integer())

                            iArrayPenIndexCount = iPenIndexes.GetLength(0)
                            For i = 0 To iArrayPenIndexCount - 1
                                iPenIndex = iPenIndexes(i)

                                If iPenIndex > 0 Then
                                    iHashtable_PenIndex = iPenIndex - 1

                                    ' Pens with no saved list are skipped, and their series stay
                                    ' empty.
                                    If m_DataValuesForLegendHashtable.Contains(iHashtable_PenIndex) Then
                                        pen = m_LoadTrendDataPens(iHashtable_PenIndex)

                                        nls = DirectCast(m_Chart.Series(iHashtable_PenIndex), NLineSeries)
                                        vDataArray = DirectCast(m_DataValuesForLegendHashtable.Item(iHashtable_PenIndex), ArrayList)

                                        iValueCount = vDataArray.Count

                                        If Not nls Is Nothing Then
                                            For j = 0 To iValueCount - 1


                                                'Determine if the value is NULL or not in which the chart series cannot change its value

                                                vValue = vDataArray.Item(j)

                                                ' A Nothing entry becomes a gap: a 0 is added, then
                                                ' replaced with DBNull.Value.
                                                If vValue Is Nothing Then
                                                    bIsValueNull = True
                                                Else
                                                    bIsValueNull = False
                                                    ' Only these numeric types are converted with CDbl.
                                                    ' Any other object is added to the series as it is,
                                                    ' and the legend shows it through ToString.
                                                    If vValue.GetType Is GetType(System.Double) Or _
                                                        vValue.GetType Is GetType(System.Int32) Or _
                                                        vValue.GetType Is GetType(System.UInt32) Or _
                                                        vValue.GetType Is GetType(System.Byte) Or _
                                                        vValue.GetType Is GetType(System.SByte) Or _
                                                        vValue.GetType Is GetType(System.UInt16) Or _
                                                        vValue.GetType Is GetType(System.Int16) Or _
                                                        vValue.GetType Is GetType(System.UInt64) Or _
                                                        vValue.GetType Is GetType(System.Int64) Or _
                                                        vValue.GetType Is GetType(System.Single) _
                                                        Then
                                                        dValue = CDbl(vValue)
                                                        bValueSet = True
                                                    Else
                                                        bValueSet = False
                                                    End If
                                                End If

                                                If bIsValueNull Then
                                                    nls.Values.Add(0)
                                                    nls.Values.Item(nls.Values.Count - 1) = DBNull.Value
                                                Else
                                                    ' If the series rejects the raw object, the Catch
                                                    ' adds a gap the same way as for Nothing.
                                                    Try
                                                        If bValueSet Then
                                                            nls.Values.Add(dValue)
                                                        Else
                                                            nls.Values.Add(vValue)
                                                        End If
                                                    Catch ex As Exception
                                                        nls.Values.Add(0)
                                                        nls.Values.Item(nls.Values.Count - 1) = DBNull.Value
                                                    End Try
                                                End If

                                                ' X values are matched by position j. When a pen's
                                                ' list is longer than X, its extra values get no X
                                                ' value.
                                                If X.GetLength(0) > j Then
                                                    nls.XValues.Add(X(j))
                                                End If

                                                'Setup the legend
                                                If bFillLegend Then
                                                    ' The label is rebuilt for every value j, so after
                                                    ' the loop the legend shows the pen's last value.
                                                    If Not m_Legend Is Nothing Then
                                                        legendCellData = DirectCast(m_Legend.Data.Items(iPenIndex), NLegendItemCellData)

                                                        If Not legendCellData Is Nothing Then
                                                            If Not pen Is Nothing Then
                                                                ' Parts are joined with single spaces in the order
                                                                ' tag path, description, value, units, each only
                                                                ' when its legend option is on. For example, with
                                                                ' only tag names and units on, the label is TagPath,
                                                                ' a space, and Units.
                                                                legendLabel = ""

                                                                If m_ChartParameters.Legend.ShowTagNames Then
                                                                    legendLabel = pen.TagPath
                                                                End If

                                                                If m_ChartParameters.Legend.ShowDescriptions Then
                                                                    If legendLabel.Length > 0 Then
                                                                        legendLabel = legendLabel & " "
                                                                    End If
                                                                    legendLabel = legendLabel & pen.Description
                                                                End If

                                                                If m_ChartParameters.Legend.ShowValues Then
                                                                    If legendLabel.Length > 0 Then
                                                                        legendLabel = legendLabel & " "
                                                                    End If
                                                                    If bIsValueNull Then
                                                                        legendLabel = legendLabel & "?"

                                                                    ElseIf bValueSet Then
                                                                        ' An empty LegendValueFormat uses the default
                                                                        ' Double.ToString. Otherwise the pen's format string
                                                                        ' is passed to ToString.
                                                                        If pen.LegendValueFormat = "" Then
                                                                            legendLabel = legendLabel & dValue.ToString()
                                                                        Else
                                                                            legendLabel = legendLabel & dValue.ToString(pen.LegendValueFormat)
                                                                        End If
                                                                    Else
                                                                        legendLabel = legendLabel & vValue.ToString()
                                                                    End If
                                                                End If
                                                                If m_ChartParameters.Legend.ShowUnits Then
                                                                    If legendLabel.Length > 0 Then
                                                                        legendLabel = legendLabel & " "
                                                                    End If
                                                                    legendLabel = legendLabel & pen.Units
                                                                End If

                                                                legendCellData.Text = legendLabel
                                                            End If
                                                        End If
                                                    End If
                                                End If

                                            Next

                                        End If
                                    End If
                                End If
                            Next
                        Next
                    Catch ex As System.Exception

                    End Try
                End SyncLock

                ' Reached even when the block above caught an exception, so the chart refreshes
                ' with whatever series were filled.
                m_LastChartUpdateDateTime = Now
                m_ChartControl.Refresh()
                ' The refresh flag is cleared because the Refresh just above has already drawn the
                ' loaded data.
                m_UpdateTrendRefreshNeeded = False

            End If

            f.Close()
        Catch ex As System.Exception
            Try
                ' As in SaveData, f is Nothing when the FileStream constructor threw, and the
                ' empty Catch absorbs the resulting exception.
                f.Close()
            Catch

            End Try

            Return "Error in loading file.  Exception: " + ex.Message

        End Try

        Return "Success"

    End Function

    ''' <summary>
    ''' Lets LoadData build only the types SaveData writes: pens with their colours and enums, the
    ''' legend value lists and plain values. Any other type in a file ends the load with an error.
    ''' </summary>
    Private Class TrendDataFileBinder
        Inherits SerializationBinder

        ''' <summary>
        ''' Matches the exact names of ClassPen, Color and ArrayList first. Otherwise the name is
        ''' searched in ClassPen's assembly, then in the assembly of Object. assemblyName is never
        ''' consulted.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Select Case typeName
                Case GetType(ClassPen).FullName
                    Return GetType(ClassPen)
                Case GetType(Color).FullName
                    Return GetType(Color)
                Case GetType(ArrayList).FullName
                    Return GetType(ArrayList)
            End Select
            ' The pen's enums, and plain values: numbers, Boolean, Char, String, Date and Decimal.
            Dim known As Type = If(GetType(ClassPen).Assembly.GetType(typeName), GetType(Object).Assembly.GetType(typeName))
            ' An enum passes only when it is declared inside ClassPen. For example, System.Int32
            ' passes as a primitive, while a type found in neither assembly, or of any other kind,
            ' falls through to the throw.
            If known IsNot Nothing AndAlso ((known.IsEnum AndAlso known.DeclaringType Is GetType(ClassPen)) OrElse known.IsPrimitive OrElse known Is GetType(String) OrElse known Is GetType(Date) OrElse known Is GetType(Decimal)) Then Return known
            Throw New SerializationException("A trend data file does not hold the type " & typeName)
        End Function
    End Class

    ''' <summary>
    ''' The toolbar button calls SetDataCursorMode2 with no argument while the menu item passes
    ''' True. SetDataCursorMode2 decides what that argument changes.
    ''' </summary>
    Private Sub ToolStripButtonDataCursor2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonDataCursor2.Click
        SetDataCursorMode2()
    End Sub

    Private Sub MenuItemDataCursor2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemDataCursor2.Click
        SetDataCursorMode2(True)
    End Sub
End Class
