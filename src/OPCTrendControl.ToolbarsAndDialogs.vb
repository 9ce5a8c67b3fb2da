' Applies the toolbar settings held in m_ChartParameters to the tool strips: dock side, layout
' style, icon size and which buttons show. It also sets the data grid font and opens modal dialogs
' for editing the trend pens and the chart's property groups. The load handler reads the
' configuration with modify checks suppressed, initialises the chart in a fixed order, and may
' then start runtime. Editing the pens saves the configuration at once. During runtime it also
' drops OPC system connections whose network node no longer belongs to any pen, and then the pens
' are rebuilt.
Option Explicit On
Option Strict On

Imports Nevron.Chart.WinForm
Imports Nevron.Chart
Imports Nevron.Presentation
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization
Imports Nevron.System
Imports OPCTrendFactory
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports OPCHDA
Imports OPCTrendControl.ZedGraph_Modified
Imports OPCTrendControl.MSChart20Lib

Partial Public Class OPCTrendControl
    Inherits System.Windows.Forms.UserControl
    Implements System.Runtime.Serialization.ISerializable


#Region "APPEARANCE PROPERTIES"

    ' Indicates if the graph is in runtime mode
    ' (internal) Determines if zoom is activated or not.
    ' (internal) Determines if configuration property was modified (clicked on edit) 
    ' (internal) This value is set when configuration are loading
#End Region

    ''' <summary>
    ''' Maps the main toolbar's configured position onto the docking side and layout. Top and bottom
    ''' use Flow, so buttons that do not fit wrap onto further rows. Left and right stack vertically
    ''' and push extra buttons into the overflow menu. A Position value outside the four cases
    ''' changes nothing, so the strip keeps whatever dock and layout it already had.
    ''' </summary>
    Private Sub ChartSetupToolbarPosition()
        Select Case m_ChartParameters.Toolbar.Position
            Case ToolbarPositionTypes.Top
                '' Docking position and layout style
                ToolStrip.Dock = DockStyle.Top
                ToolStrip.LayoutStyle = ToolStripLayoutStyle.Flow
            Case ToolbarPositionTypes.Bottom
                '' Docking position and layout style
                ToolStrip.Dock = DockStyle.Bottom
                ToolStrip.LayoutStyle = ToolStripLayoutStyle.Flow
            Case ToolbarPositionTypes.Left
                '' Docking position and layout style
                ToolStrip.Dock = DockStyle.Left
                ToolStrip.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow
            Case ToolbarPositionTypes.Right
                '' Docking position and layout style
                ToolStrip.Dock = DockStyle.Right
                ToolStrip.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow
        End Select
    End Sub

    ''' <summary>
    ''' Does the same mapping for the data grid toolbar, with one difference. Top and bottom use
    ''' HorizontalStackWithOverflow instead of Flow, so this strip never wraps; buttons that do not
    ''' fit go into the overflow menu. As with the main toolbar, an unmatched DataViewPosition
    ''' leaves the strip as it was.
    ''' </summary>
    Private Sub DataViewSetupToolbarPosition()

        Select Case m_ChartParameters.Toolbar.DataViewPosition
            Case ToolbarPositionTypes.Top
                'Docking position and layout style
                ToolStripDataGrid.Dock = DockStyle.Top
                ToolStripDataGrid.LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow
            Case ToolbarPositionTypes.Bottom
                'Docking position and layout style
                ToolStripDataGrid.Dock = DockStyle.Bottom
                ToolStripDataGrid.LayoutStyle = ToolStripLayoutStyle.HorizontalStackWithOverflow
            Case ToolbarPositionTypes.Left
                'Docking position and layout style
                ToolStripDataGrid.Dock = DockStyle.Left
                ToolStripDataGrid.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow
            Case ToolbarPositionTypes.Right
                'Docking position and layout style
                ToolStripDataGrid.Dock = DockStyle.Right
                ToolStripDataGrid.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow
        End Select
    End Sub

    ''' <summary>
    ''' Chooses one icon set for every button of the main, data grid and history toolbars. The
    ''' resource name suffix gives the pixel size: Small uses 16, Medium 32, Large 48 and ExtraLarge
    ''' 64. Each branch assigns the same list of buttons. A button added to only some branches keeps
    ''' its previous image at the other sizes. An unmatched Size value leaves every image unchanged.
    ''' </summary>
    Private Sub ChartSetupToolbarSize()
        Select Case m_ChartParameters.Toolbar.Size
            Case ToolbarSizeTypes.Small
                'Icones
                ToolStripButtonEdit.Image = My.Resources.Resources.edit16
                ToolStripButtonDataGrid.Image = My.Resources.Resources.window_vertical16
                ToolStripButtonStartRuntime.Image = My.Resources.Resources.button_green16
                ToolStripButtonStopRuntime.Image = My.Resources.Resources.button_red16
                ToolStripButtonDataZoom.Image = My.Resources.Resources.Datazoom16
                ToolStripButtonDataUnzoom.Image = My.Resources.Resources.Unzoom16
                ToolStripButtonDataCursor.Image = My.Resources.Resources.DataCursor16
                ' Both data cursor buttons get the same icon, so they look identical and only
                ' their position on the strip tells them apart.
                ToolStripButtonDataCursor2.Image = My.Resources.Resources.DataCursor16
                ToolStripButtonHistory.Image = My.Resources.Resources.DB16
                ToolStripButtonPrint.Image = My.Resources.Resources.print16
                ToolStripButtonView2D.Image = My.Resources.Resources.View2D_16
                ToolStripButtonViewPerspective.Image = My.Resources.Resources.Perspective16
                ToolStripButtonViewOrthogonal.Image = My.Resources.Resources.Orthagonal16
                ToolStripButtonViewRotate.Image = My.Resources.Resources.reload16
                ToolStripButtonViewZoom.Image = My.Resources.Resources.search_file16
                ToolStripButtonViewMove.Image = My.Resources.Resources.window_cascade16
                ToolStripButtonViewLighting.Image = My.Resources.Resources.light_on16
                ' The close buttons of the main, data grid and history toolbars all share the
                ' delete icon at each size.
                ToolStripButtonCloseToolbar.Image = My.Resources.Resources.delete16
                ToolStripButtonDataGridRefresh.Image = My.Resources.Resources.refresh16
                ToolStripButtonDataGridCopy.Image = My.Resources.Resources.savecopy16
                ToolStripButtonDataGridClose.Image = My.Resources.Resources.delete16
                ' The history toolbar's own history button uses the same database icon as the main
                ' toolbar's history button.
                ToolStripButtonHistoryHistory.Image = My.Resources.Resources.DB16
                ToolStripButtonHistoryBack.Image = My.Resources.Resources.play_rev16
                ToolStripButtonHistoryForward.Image = My.Resources.Resources.play_fw16
                ToolStripButtonHistoryClose.Image = My.Resources.Resources.delete16
                ToolStripButtonSaveData.Image = My.Resources.Resources.savealt16
                ToolStripButtonLoadData.Image = My.Resources.Resources.folderblue16
            Case ToolbarSizeTypes.Medium
                'Icones
                ToolStripButtonEdit.Image = My.Resources.Resources.edit32
                ToolStripButtonDataGrid.Image = My.Resources.Resources.window_vertical32
                ToolStripButtonStartRuntime.Image = My.Resources.Resources.button_green32
                ToolStripButtonStopRuntime.Image = My.Resources.Resources.button_red32
                ToolStripButtonDataZoom.Image = My.Resources.Resources.Datazoom32
                ToolStripButtonDataUnzoom.Image = My.Resources.Resources.Unzoom32
                ToolStripButtonDataCursor.Image = My.Resources.Resources.DataCursor32
                ToolStripButtonDataCursor2.Image = My.Resources.Resources.DataCursor32
                ToolStripButtonHistory.Image = My.Resources.Resources.DB32
                ToolStripButtonPrint.Image = My.Resources.Resources.print32
                ToolStripButtonView2D.Image = My.Resources.Resources.View2D_32
                ToolStripButtonViewPerspective.Image = My.Resources.Resources.Perspective32
                ToolStripButtonViewOrthogonal.Image = My.Resources.Resources.Orthagonal32
                ToolStripButtonViewRotate.Image = My.Resources.Resources.reload32
                ToolStripButtonViewZoom.Image = My.Resources.Resources.search_file32
                ToolStripButtonViewMove.Image = My.Resources.Resources.window_cascade32
                ToolStripButtonViewLighting.Image = My.Resources.Resources.light_on32
                ToolStripButtonCloseToolbar.Image = My.Resources.Resources.delete32
                ToolStripButtonDataGridRefresh.Image = My.Resources.Resources.refresh32
                ToolStripButtonDataGridCopy.Image = My.Resources.Resources.savecopy32
                ToolStripButtonDataGridClose.Image = My.Resources.Resources.delete32
                ToolStripButtonHistoryHistory.Image = My.Resources.Resources.DB32
                ToolStripButtonHistoryBack.Image = My.Resources.Resources.play_rev32
                ToolStripButtonHistoryForward.Image = My.Resources.Resources.play_fw32
                ToolStripButtonHistoryClose.Image = My.Resources.Resources.delete32
                ToolStripButtonSaveData.Image = My.Resources.Resources.savealt32
                ToolStripButtonLoadData.Image = My.Resources.Resources.folderblue32
            Case ToolbarSizeTypes.Large
                'Icones
                ToolStripButtonEdit.Image = My.Resources.Resources.edit48
                ToolStripButtonDataGrid.Image = My.Resources.Resources.window_vertical48
                ToolStripButtonStartRuntime.Image = My.Resources.Resources.button_green48
                ToolStripButtonStopRuntime.Image = My.Resources.Resources.button_red48
                ToolStripButtonDataZoom.Image = My.Resources.Resources.Datazoom48
                ToolStripButtonDataUnzoom.Image = My.Resources.Resources.Unzoom48
                ToolStripButtonDataCursor.Image = My.Resources.Resources.DataCursor48
                ToolStripButtonDataCursor2.Image = My.Resources.Resources.DataCursor48
                ToolStripButtonHistory.Image = My.Resources.Resources.DB48
                ToolStripButtonPrint.Image = My.Resources.Resources.print48
                ToolStripButtonView2D.Image = My.Resources.Resources.View2D_48
                ToolStripButtonViewPerspective.Image = My.Resources.Resources.Perspective48
                ToolStripButtonViewOrthogonal.Image = My.Resources.Resources.Orthagonal48
                ToolStripButtonViewRotate.Image = My.Resources.Resources.reload48
                ToolStripButtonViewZoom.Image = My.Resources.Resources.search_file48
                ToolStripButtonViewMove.Image = My.Resources.Resources.window_cascade48
                ToolStripButtonViewLighting.Image = My.Resources.Resources.light_on48
                ToolStripButtonCloseToolbar.Image = My.Resources.Resources.delete48
                ToolStripButtonDataGridRefresh.Image = My.Resources.Resources.refresh48
                ToolStripButtonDataGridCopy.Image = My.Resources.Resources.savecopy48
                ToolStripButtonDataGridClose.Image = My.Resources.Resources.delete48
                ToolStripButtonHistoryHistory.Image = My.Resources.Resources.DB48
                ToolStripButtonHistoryBack.Image = My.Resources.Resources.play_rev48
                ToolStripButtonHistoryForward.Image = My.Resources.Resources.play_fw48
                ToolStripButtonHistoryClose.Image = My.Resources.Resources.delete48
                ToolStripButtonSaveData.Image = My.Resources.Resources.savealt48
                ToolStripButtonLoadData.Image = My.Resources.Resources.folderblue48
            Case ToolbarSizeTypes.ExtraLarge
                'Icones
                ToolStripButtonEdit.Image = My.Resources.Resources.edit64
                ToolStripButtonDataGrid.Image = My.Resources.Resources.window_vertical64
                ToolStripButtonStartRuntime.Image = My.Resources.Resources.button_green64
                ToolStripButtonStopRuntime.Image = My.Resources.Resources.button_red64
                ToolStripButtonDataZoom.Image = My.Resources.Resources.Datazoom64
                ToolStripButtonDataUnzoom.Image = My.Resources.Resources.Unzoom64
                ToolStripButtonDataCursor.Image = My.Resources.Resources.DataCursor64
                ToolStripButtonDataCursor2.Image = My.Resources.Resources.DataCursor64
                ToolStripButtonHistory.Image = My.Resources.Resources.DB64
                ToolStripButtonPrint.Image = My.Resources.Resources.print64
                ToolStripButtonView2D.Image = My.Resources.Resources.View2D_64
                ToolStripButtonViewPerspective.Image = My.Resources.Resources.Perspective64
                ToolStripButtonViewOrthogonal.Image = My.Resources.Resources.Orthagonal64
                ToolStripButtonViewRotate.Image = My.Resources.Resources.reload64
                ToolStripButtonViewZoom.Image = My.Resources.Resources.search_file64
                ToolStripButtonViewMove.Image = My.Resources.Resources.window_cascade64
                ToolStripButtonViewLighting.Image = My.Resources.Resources.light_on64
                ToolStripButtonCloseToolbar.Image = My.Resources.Resources.delete64
                ToolStripButtonDataGridRefresh.Image = My.Resources.Resources.refresh64
                ToolStripButtonDataGridCopy.Image = My.Resources.Resources.savecopy64
                ToolStripButtonDataGridClose.Image = My.Resources.Resources.delete64
                ToolStripButtonHistoryHistory.Image = My.Resources.Resources.DB64
                ToolStripButtonHistoryBack.Image = My.Resources.Resources.play_rev64
                ToolStripButtonHistoryForward.Image = My.Resources.Resources.play_fw64
                ToolStripButtonHistoryClose.Image = My.Resources.Resources.delete64
                ToolStripButtonSaveData.Image = My.Resources.Resources.savealt64
                ToolStripButtonLoadData.Image = My.Resources.Resources.folderblue64
        End Select
    End Sub

    ''' <summary>
    ''' Works out visibility from the saved settings and from the current mode flags
    ''' m_InHistoryMode, m_zoomMode and m_InRuntime. It must therefore be called again whenever one
    ''' of those flags changes, or the buttons will show the old state. All operators here are the
    ''' non short-circuit Boolean And/Or, and Not binds tighter than And.
    ''' </summary>
    Private Sub ChartSetupToolBarVisible()
        ' This reads as (Not DataGrid.Visible) And Toolbar.Visible. The main toolbar is hidden
        ' while the data grid is shown, even when the toolbar is enabled. For example,
        ' DataGrid.Visible True and Toolbar.Visible True gives False.
        ToolStrip.Visible = Not m_ChartParameters.DataGrid.Visible And m_ChartParameters.Toolbar.Visible
        ' The history toolbar shows in history mode when HistoryToolbarVisible is set. It also
        ' shows whenever HistoryToolbarVisibleAtRuntime is set, even outside history mode. For
        ' example, m_InHistoryMode False with HistoryToolbarVisibleAtRuntime True still gives
        ' True.
        ToolStripHistory.Visible = (m_InHistoryMode And m_ChartParameters.Toolbar.HistoryToolbarVisible) Or m_ChartParameters.Toolbar.HistoryToolbarVisibleAtRuntime

        ToolStripButtonEdit.Visible = m_ChartParameters.Toolbar.EditButtonVisible
        ToolStripButtonDataGrid.Visible = m_ChartParameters.Toolbar.DataGridButtonVisible
        ToolStripButtonStartRuntime.Visible = m_ChartParameters.Toolbar.StartRuntimeButtonVisible
        ToolStripButtonStopRuntime.Visible = m_ChartParameters.Toolbar.StopRuntimeButtonVisible
        ' The data zoom button appears only for the Absolute, AutoScale and PercentOfPenRanges Y
        ' scale modes. Any other scale mode hides it, even when DataZoomButtonVisible is True.
        ToolStripButtonDataZoom.Visible = (m_ChartParameters.Toolbar.DataZoomButtonVisible And _
            (m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.Absolute Or _
            m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.AutoScale Or _
            m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges))
        ' The unzoom button is offered only while zoom is active, so it appears after a zoom and
        ' goes away once m_zoomMode is cleared and this method runs again.
        ToolStripButtonDataUnzoom.Visible = m_zoomMode And m_ChartParameters.Toolbar.DataUnZoomButtonVisible
        ' Both data cursor buttons are hidden while in runtime and show only when runtime is
        ' stopped and their own setting allows it.
        ToolStripButtonDataCursor.Visible = Not m_InRuntime And m_ChartParameters.Toolbar.DataCursorButtonVisible
        ToolStripButtonDataCursor2.Visible = Not m_InRuntime And m_ChartParameters.Toolbar.DataCursor2ButtonVisible
        ToolStripButtonHistory.Visible = m_ChartParameters.Toolbar.HistoryButtonVisible
        ToolStripButtonPrint.Visible = m_ChartParameters.Toolbar.PrintButtonVisible
        ToolStripButtonView2D.Visible = m_ChartParameters.Toolbar.View2DButtonVisible
        ToolStripButtonViewPerspective.Visible = m_ChartParameters.Toolbar.ViewPerspectiveButtonVisible
        ToolStripButtonViewOrthogonal.Visible = m_ChartParameters.Toolbar.ViewOrthogonalButtonVisible
        ToolStripButtonViewRotate.Visible = m_ChartParameters.Toolbar.ViewRotateButtonVisible
        ToolStripButtonViewZoom.Visible = m_ChartParameters.Toolbar.ViewZoomButtonVisible
        ToolStripButtonViewMove.Visible = m_ChartParameters.Toolbar.ViewMoveButtonVisible
        ToolStripButtonViewLighting.Visible = m_ChartParameters.Toolbar.ViewLightingButtonVisible
        ToolStripButtonCloseToolbar.Visible = m_ChartParameters.Toolbar.CloseButtonVisible
        ToolStripButtonSaveData.Visible = m_ChartParameters.Toolbar.SaveDataButtonVisible
        ToolStripButtonLoadData.Visible = m_ChartParameters.Toolbar.LoadDataButtonVisible
    End Sub

    ''' <summary>
    ''' Applies the configured font to the grid's "Normal" style. Any exception, such as a missing
    ''' style or an unusable font, is swallowed. The grid then silently keeps its current font and
    ''' callers get no error.
    ''' </summary>
    Private Sub ChartSetupDataGridFont()
        Try
            C1FlexGridData.Styles("Normal").Font = m_ChartParameters.DataGrid.Font
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Gives the current pens to the browse dialog. Only on OK does it replace the pens, save the
    ''' configuration and rebuild the pens; Cancel leaves everything as it was. In runtime it also
    ''' removes OPC systems that are no longer used. The dialog is disposed after either result.
    ''' </summary>
    Private Sub ModifyTrendPoints()
        Dim FormBrowseTrendPointsObj As FormBrowseTrendPoints = New FormBrowseTrendPoints()

        FormBrowseTrendPointsObj.Pens = m_ChartParameters.Pens

        If FormBrowseTrendPointsObj.ShowDialog = DialogResult.OK Then
            m_ChartParameters.Pens = FormBrowseTrendPointsObj.Pens
            ' The configuration is saved before the runtime cleanup and the pen rebuild, so the
            ' new pen list is persisted even if a later step fails.
            SaveConfiguration()
            If m_InRuntime Then
                ' Remove all the unused networknodes
                Dim NetworkNodesToKeep As New ArrayList()
                For Each Pen As ClassPen In m_ChartParameters.Pens
                    Dim NetworkNode As String = Pen.NetworkNode
                    If Not NetworkNodesToKeep.Contains(NetworkNode) Then
                        If NetworkNode <> "" Then
                            NetworkNodesToKeep.Add(NetworkNode)
                        End If
                    End If
                Next
                ' Keys to remove are gathered in one pass and removed in a second. This keeps the
                ' index loop over colOPCSystems independent of whatever the removal calls do to
                ' that collection.
                Dim SystemsToRemove As String() = New String() {}
                For index As Integer = 0 To colOPCSystems.Count - 1
                    ' A system is marked for removal when its key matches no network node of any
                    ' pen. For example, with systems keyed A, B and C and pens using only A and C,
                    ' B is removed.
                    If (Not NetworkNodesToKeep.Contains(colOPCSystems.GetKey(index))) Then
                        ' ReDim Preserve grows the array by one and keeps its contents.
                        ' GetLength(0) is the old length n, so ReDim(n) gives n + 1 elements and
                        ' the new key goes in slot n. Starting from the empty array: length 0,
                        ' ReDim(0), length 1, and the key is written at index 0.
                        ReDim Preserve SystemsToRemove(SystemsToRemove.GetLength(0))
                        SystemsToRemove(SystemsToRemove.GetLength(0) - 1) = CType(colOPCSystems.GetKey(index), String)
                    End If
                Next

                For index As Integer = 0 To SystemsToRemove.GetLength(0) - 1
                    ' Each unused system is removed with the second argument True.
                    RemoveOPCSystemsService(SystemsToRemove(index), True)
                Next
            End If
            ' Runs after OK whether or not runtime is active, so the chart always reflects the new
            ' pen list.
            ChartSetupTrendPens(True, True)
        End If
        FormBrowseTrendPointsObj.Dispose()
    End Sub

    ''' <summary>
    ''' The add trend points menu item opens the same pen dialog used for all pen changes.
    ''' </summary>
    Private Sub MenuItemAddTrendPoints_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItemAddTrendPoints.Click
        ModifyTrendPoints()
    End Sub

    ''' <summary>
    ''' Maps a property group name to one of this control's property objects and titles the dialog
    ''' to match. The match is case-sensitive and exact. An unknown name leaves SelectedObject as
    ''' Nothing, so no dialog is shown and the form is only disposed.
    ''' </summary>
    Private Sub ModifyChartProperties(ByVal PropertyName As String)
        Dim FormChartPropertiesObj As New FormChartProperties
        Select Case PropertyName
            Case "ChartRates"
                FormChartPropertiesObj.PropertyGridChart.SelectedObject = ChartRates
                FormChartPropertiesObj.Text = "Chart Rates"
            Case "XAxis"
                FormChartPropertiesObj.PropertyGridChart.SelectedObject = XAxis
                FormChartPropertiesObj.Text = "X Axis"
            Case "YAxis"
                FormChartPropertiesObj.PropertyGridChart.SelectedObject = YAxis
                FormChartPropertiesObj.Text = "Y Axis"
            Case "Limits"
                FormChartPropertiesObj.PropertyGridChart.SelectedObject = Limits
                FormChartPropertiesObj.Text = "Limits"
            Case "Legend"
                FormChartPropertiesObj.PropertyGridChart.SelectedObject = Legend
                FormChartPropertiesObj.Text = "Legend"
            Case "Header"
                FormChartPropertiesObj.PropertyGridChart.SelectedObject = Header
                FormChartPropertiesObj.Text = "Header"
            Case "Views"
                FormChartPropertiesObj.PropertyGridChart.SelectedObject = Views
                FormChartPropertiesObj.Text = "Views"
            Case "Margins"
                FormChartPropertiesObj.PropertyGridChart.SelectedObject = ChartMargins
                FormChartPropertiesObj.Text = "Margins"
            Case "Walls"
                FormChartPropertiesObj.PropertyGridChart.SelectedObject = Walls
                FormChartPropertiesObj.Text = "Walls"
            Case "MissingAppearance"
                FormChartPropertiesObj.PropertyGridChart.SelectedObject = MissingDataAppearance
                ' Unlike the other cases, the caption here is the key text itself rather than a
                ' spaced title.
                FormChartPropertiesObj.Text = "MissingAppearance"
            Case "CustomHistory"
                FormChartPropertiesObj.PropertyGridChart.SelectedObject = CustomHistorySelect
                FormChartPropertiesObj.Text = "Custom History"
            Case "DataGrid"
                FormChartPropertiesObj.PropertyGridChart.SelectedObject = DataGrid
                FormChartPropertiesObj.Text = "Data Grid"
            Case "Toolbar"
                FormChartPropertiesObj.PropertyGridChart.SelectedObject = Toolbar
                FormChartPropertiesObj.Text = "Toolbar"

        End Select
        ' Any exception raised while the dialog is shown is swallowed. Control still reaches the
        ' Dispose call below, so the form is released on every path through this block.
        Try
            If Not FormChartPropertiesObj.PropertyGridChart.SelectedObject Is Nothing Then
                FormChartPropertiesObj.ShowDialog()

            End If
        Catch ex As Exception

        End Try
        FormChartPropertiesObj.Dispose()
    End Sub

    ''' <summary>
    ''' Startup order matters here. The configuration must be loaded before the chart control, the
    ''' default values and the chart are initialised, because those steps and the runtime check read
    ''' the loaded settings.
    ''' </summary>
    Private Sub OPCTrendControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only LoadConfiguration runs with this flag set. The flag is cleared right afterwards, so
        ' the chart initialisation below runs with modify checks active again.
        m_SkipModifyCheck = True

        'Load the configuration
        LoadConfiguration()

        m_SkipModifyCheck = False

        'Initialize the chart control
        InitChartControl()
        'Initialize some default values for the nevron chart
        InitValues()
        'Initialize the chart
        InitChart()


        ' Runtime starts by itself only when m_AutoRuntime is True, the control is not in the
        ' designer and modify mode is off. Because of the DesignMode check, placing the control on
        ' a form in Visual Studio does not start runtime. All three conditions are evaluated,
        ' since And does not short-circuit.
        If m_AutoRuntime = True And Not Me.DesignMode And Not m_ModifyMode Then
            StartRuntime(True)
        End If
    End Sub

End Class
