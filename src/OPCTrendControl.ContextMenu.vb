' Shows or hides each item of the trend window's context menu just before it opens, based on the
' runtime menu flags in m_ChartParameters.Toolbar, and sets its check marks from the current
' toolbar, data grid, data cursor and zoom state. UnZoom leaves zoom mode: it clears range
' selections on the first chart and turns off axis paging views, then clears m_zoomMode and
' updates the toolbar zoom buttons. The Popup handler reads m_zoomMode, so the next menu opened
' after UnZoom offers Zoom rather than UnZoom.
Option Strict Off
Option Explicit On

Imports OPCSystemsInterface
Imports System.Runtime.Serialization
Imports Nevron.Chart
Imports Nevron.Chart.WinForm
Imports System.Math
Imports System.Drawing.Drawing2D
Imports Nevron.Presentation
Imports Nevron.GraphicsCore

Partial Public Class OPCTrendControl
    Inherits System.Windows.Forms.UserControl
    Implements ISerializable

#Region " Windows Form Designer generated code "

#End Region

#Region "Context Menu"
    ''' <summary>
    ''' Runs on every Popup, so item visibility follows any change to the toolbar flags made since
    ''' the menu was last opened.
    ''' </summary>
    Private Sub ContextMenuTrendWindow_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenuTrendWindow.Popup
        'Modify Context Menu for Runtime Mode

        MenuItemHistory.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuHistory

        MenuItemModifyChart.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuModifyChart
        MenuItemAddTrendPoints.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuModifyChartPens

        MenuItemModifyChartRates.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuModifyChartUpdateRates

        MenuItemModifyXAxis.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuModifyChartXAxis
        MenuItemModifyYAxis.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuModifyChartYAxis
        MenuItemModifyView.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuModifyChartView
        MenuItemModifyLimits.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuModifyChartLimits
        MenuItemModifyLegend.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuModifyChartLegend
        MenuItemModifyHeader.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuModifyChartHeader
        MenuItemModifyMargins.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuModifyChartMargins
        MenuItemModifyWalls.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuModifyChartWalls

        MenuItemModifyMissingAppearance.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuModifyChartMissingAppearance
        MenuItemModifyDataGrid.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuModifyChartDataGrid
        MenuItemModifyToolbar.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuModifyChartToolbar

        MenuItemToolbar.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuToolbar
        MenuItemDataGrid.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuDataGrid

        MenuItemToolBarHelp.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuToolbarHelp
        MenuItemPropertiesHelp.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuPropertiesHelp

        MenuItemSaveData.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuSaveData
        MenuItemLoadData.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuLoadData

        ' These check marks mirror whether the tool strip and data panel are actually visible, not
        ' the menu flags, so they stay correct if those panels were toggled by other means.
        MenuItemToolbar.Checked = ToolStrip.Visible
        MenuItemDataGrid.Checked = PanelDataView.Visible

        ' Freeze and UnFreeze never show together: with m_InRuntime True only Freeze can appear,
        ' otherwise only UnFreeze and the two data cursor items can.
        If m_InRuntime Then
            MenuItemFreeze.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuFreeze
            MenuItemUnFreeze.Visible = False
            MenuItemDataCursor.Visible = False
            MenuItemDataCursor2.Visible = False
        Else
            MenuItemFreeze.Visible = False
            MenuItemUnFreeze.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuUnFreeze

            'Data cursors cannot be turned on if in runtime 
            MenuItemDataCursor.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuDataCursor
            MenuItemDataCursor2.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuDataCursor2
        End If

        ' Check states are set even when the items are hidden, so they are already correct if the
        ' items later become visible.
        MenuItemDataCursor.Checked = m_dataCursorMode
        MenuItemDataCursor2.Checked = m_dataCursorMode2


        ' Zoom appears only while not zoomed, e.g. m_zoomMode False with EnableRuntimeMenuZoom
        ' True gives Visible True; either one flipped gives False.
        MenuItemZoom.Visible = Not m_zoomMode And m_ChartParameters.Toolbar.EnableRuntimeMenuZoom

        If m_zoomMode Then
            ' UnZoom shows exactly when zoom mode is on and EnableRuntimeMenuZoom is set; Zoom
            ' and UnZoom are never visible together.
            MenuItemUnZoom.Visible = m_ChartParameters.Toolbar.EnableRuntimeMenuZoom
        Else
            MenuItemUnZoom.Visible = False
        End If
    End Sub
#End Region

#Region "Chart"

    Private Sub UnZoom()
        Dim _axis As NAxis
        Dim _axisID As Integer
        Dim chartAsCartesian As NCartesianChart
        ' With Option Strict Off, Charts(0) is converted to NCartesianChart implicitly, so a first
        ' chart of any other type fails here at run time.
        chartAsCartesian = m_ChartControl.Charts(0)
        chartAsCartesian.RangeSelections.Clear()

        ' Turning off paging views lets the primary axes show their full range again instead of
        ' the zoomed page.
        m_Chart.Axis(StandardAxis.PrimaryX).PagingView.Enabled = False
        m_Chart.Axis(StandardAxis.PrimaryY).PagingView.Enabled = False

        ' Custom axes are reset only in percent-of-pen-ranges mode; each stored axis ID is looked
        ' up and its paging view turned off like the primary axes.
        If (m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges) And m_CustomAxisIDArray.GetLength(0) > 0 Then
            For Each _axisID In m_CustomAxisIDArray
                _axis = m_Chart.Axes.GetAxis(_axisID)
                _axis.PagingView.Enabled = False
            Next
        End If

        ' Cleared before the buttons are updated because both button states below are derived from
        ' it.
        m_zoomMode = False
        Me.ToolStripButtonDataZoom.Checked = m_zoomMode
        'Make unZoom button invisible if not in zoom mode
        Me.ToolStripButtonDataUnzoom.Visible = m_zoomMode And m_ChartParameters.Toolbar.DataUnZoomButtonVisible

        ' Redraws the chart so the restored axis ranges appear at once.
        m_ChartControl.Refresh()
    End Sub

#End Region


End Class
