' This partial class saves and restores the trend control's settings through ISerializable, and
' keeps the chart in step with its settings. GetObjectData writes a version number and then keyed
' values. The protected constructor reads the version first and loads each group of keys only if
' the stored version is high enough, so streams written by older versions still load. At runtime,
' every PropertyChanged raised by m_ChartParameters goes through one Select Case, which calls the
' chart setup routine for that property and then SaveConfiguration. The Modify and history menu
' items only forward a fixed section name or open the history form.
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing.Printing
Imports System.Text
Imports System.Data.SqlClient
Imports OPCSystemsInterface

Imports Nevron.GraphicsCore

Imports Nevron.Chart
Imports Nevron.Chart.WinForm
Imports C1.Win.C1FlexGrid


Partial Public Class OPCTrendControl
    Inherits System.Windows.Forms.UserControl
    Implements System.Runtime.Serialization.ISerializable

#Region "Serialization"
    ''' <summary>
    ''' Deserialization constructor. It reads the same keys that GetObjectData writes, and each
    ''' group is guarded by the version read here. For example, a stream saved at version 1 loads
    ''' the file, AutoRuntime and ChartParameters values but skips RenderMode3D, so that field keeps
    ''' its initial value. A missing TrendControlVersionNumber key makes GetInt32 throw, and the
    ''' control is not built.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Dim TrendControlVersionNumber As Integer
        TrendControlVersionNumber = info.GetInt32("TrendControlVersionNumber")

        ' Version 1
        If TrendControlVersionNumber >= 1 Then
            m_DataConfigurationFile = info.GetString("DataConfigurationFile")
            m_AutoRuntime = info.GetBoolean("AutoRuntime")
            ' ChartParameters comes back as a whole object graph from the formatter and is cast to
            ' ClassChartParameters. Its DataGrid.Visible value is used further down to decide
            ' whether the chart control is shown.
            m_ChartParameters = CType(info.GetValue("ChartParameters", GetType(ClassChartParameters)), ClassChartParameters)
        End If

        ' Version 2
        If TrendControlVersionNumber >= 2 Then
            ' Only streams written at version 2 or later have this key. Adding a new key needs a
            ' new version guard here, or streams from older versions will fail to load it.
            m_RenderMode3D = info.GetBoolean("RenderMode3D")

            ' Setting the render surface is tried up to four times. If every attempt throws, the
            ' last exception is swallowed, so loading goes on with the surface the chart already
            ' had.
            If m_RenderMode3D = True Then
                m_ChartControl.Visible = Not m_ChartParameters.DataGrid.Visible ' This ensures the grid isn't above the 3D Plane by accident
                Try
                    m_ChartControl.Settings.RenderSurface = RenderSurface.OpenGL
                Catch exp1 As Exception
                    Try
                        m_ChartControl.Settings.RenderSurface = RenderSurface.OpenGL
                    Catch exp2 As Exception
                        Try
                            m_ChartControl.Settings.RenderSurface = RenderSurface.OpenGL
                        Catch exp3 As Exception
                            Try
                                m_ChartControl.Settings.RenderSurface = RenderSurface.OpenGL
                            Catch exp4 As Exception
                            End Try
                        End Try
                    End Try
                End Try
            End If
        End If

        ' An empty m_InstanceGUID means no identity has been set yet. In that case a new GUID is
        ' made and the history window is set to its defaults.
        If m_InstanceGUID = "" Then
            CreateNewGUID()
            ' The history window runs from midnight today to midnight tomorrow. Tracing the next
            ' two lines, subtracting these two DateTime values gives exactly 86400 seconds, and
            ' that becomes m_HistoryTimeFrame.
            m_HistoryStartDateTime = Now.Date
            m_HistoryEndDateTime = Now.Date.AddDays(1)
            m_HistoryTimeFrame = m_HistoryEndDateTime.Subtract(m_HistoryStartDateTime).TotalSeconds
            m_HistorySampleRate = 0 ' Default to Auto
        End If

        ' This runs whether or not 3D mode is on and for every stored version, so after loading
        ' the chart is always hidden while the data grid is visible, and shown otherwise.
        m_ChartControl.Visible = Not m_ChartParameters.DataGrid.Visible ' This ensures the grid isn't above the 3D Plane by accident

    End Sub

    ''' <summary>
    ''' Writes the current version number, then every persisted field under a fixed string key. The
    ''' constructor reads values by key, not by position, so key names must stay exactly the same. A
    ''' new field needs a higher version number here and a matching guard in the constructor.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        Dim TrendControlVersionNumber As Integer

        TrendControlVersionNumber = 2 ' Increment the version number for each change made to this control
        info.AddValue("TrendControlVersionNumber", TrendControlVersionNumber)

        ' Version 1
        info.AddValue("DataConfigurationFile", m_DataConfigurationFile)
        info.AddValue("AutoRuntime", m_AutoRuntime)
        ' m_ChartParameters is stored as an object, so its whole graph is serialized with the
        ' control, and its type must be serializable for the formatter in use.
        info.AddValue("ChartParameters", m_ChartParameters)

        ' Version 2
        info.AddValue("RenderMode3D", m_RenderMode3D)

    End Sub
#End Region

#Region "Properties"

    ''' <summary>
    ''' Called when the sample rate or time frame changes. It first rebuilds the X axis anchored at
    ''' the current time. Inside a form designer, where m_InRuntime is False, it stops there. At
    ''' runtime it also throws away the data plotted under the old settings and asks every pen for
    ''' fresh data.
    ''' </summary>
    Private Sub RateChange()
        ChartSetupXAxis(Now, True)
        If m_InRuntime = True Then ' Therefore this is not running in a form designer
            ' Remove all the data
            ChartSetupClearData()
            ' Entries still waiting in trendDataQueue are dropped as well, so the refresh starts
            ' with both the chart and the queue empty.
            trendDataQueue.Clear()
            ' Start getting every sample rate of every pen
            RefreshAllChartData(False)
        End If
    End Sub

    ''' <summary>
    ''' Single dispatcher for every chart parameter change. Until m_ComponentInitialized is True,
    ''' changes are ignored completely and nothing is saved. A property name with no matching Case,
    ''' such as "UpdateRate", calls no setup routine but is still saved by SaveConfiguration below.
    ''' </summary>
    Private Sub m_ChartParameters_PropertyChanged(ByVal propertyName As String) Handles m_ChartParameters.PropertyChanged
        If m_ComponentInitialized = True Then
            Select Case propertyName
                ' SampleRate and TimeFrame are the only cases that clear plotted and queued data,
                ' because both go through RateChange. Every other case only redraws part of the
                ' chart.
                Case "SampleRate"
                    Call RateChange()
                Case "TimeFrame"
                    Call RateChange()
                Case "UpdateRate" ' Do nothing here
                Case "ViewAxisDepthNumbers"
                    ChartSetupViewAxisDepthNumbers(True)
                Case "PerspectiveView"
                    ChartSetupPerspectiveView(True)
                Case "PerspectiveDepth"
                    ChartSetupPerspectiveDepth(True)
                Case "Lighting"
                    ChartSetupLighting(True)
                Case "MarginLeft"
                    ChartSetupMargins(True)
                Case "MarginRight"
                    ChartSetupMargins(True)
                Case "MarginTop"
                    ChartSetupMargins(True)
                Case "MarginBottom"
                    ChartSetupMargins(True)
                Case "MarginColor"
                    ChartSetupMargins(True)
                ' The pens are set up again before the Y axis is rebuilt, and toolbar visibility
                ' is refreshed last, because a scale mode change affects all three.
                Case "YAxisScaleMode"
                    ChartSetupTrendPens(True, True)
                    ChartSetupYAxis(False)
                    ChartSetupToolBarVisible()

                ' The stacked chart margin only changes the custom axes, so the main Y axis is not
                ' rebuilt.
                Case "StackedChartMarginPct"
                    ChartSetupCustomAxis(True)
                Case "ScaleRangeRound"
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(True)

                Case "YAxisRangeLabelPenNumber"
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(True)
                ' The range and band limit cases call only ChartSetupYAxis, with True. Most other
                ' Y axis cases call it with False and then call ChartSetupCustomAxis with True.
                Case "YAxisRangeHigh"
                    ChartSetupYAxis(True)
                Case "YAxisRangeLow"
                    ChartSetupYAxis(True)
                Case "YAxisVisible"
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(True)
                Case "YAxisLabelFont"
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(True)
                Case "YAxisLabelTextColor"
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(True)
                Case "YAxisMinorTickCount"
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(True)
                Case "YAxisMajorTickCount"
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(True)

                Case "YAxisGridMajorStyle"
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(True)
                Case "YAxisGridMajorStyleFactor"
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(True)
                Case "YAxisGridMajorColor"
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(True)
                Case "YAxisGridMajorWidth"
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(True)
                Case "YAxisGridMajorVisible"
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(True)

                Case "YAxisGridMinorStyle"
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(True)
                Case "YAxisGridMinorStyleFactor"
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(True)
                Case "YAxisGridMinorColor"
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(True)
                Case "YAxisGridMinorWidth"
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(True)
                Case "YAxisGridMinorVisible"
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(True)

                Case "YAxisBandVisible"
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(True)
                Case "YAxisBandHighLimit"
                    ChartSetupYAxis(True)
                Case "YAxisBandLowLimit"
                    ChartSetupYAxis(True)
                Case "YAxisBandColor"
                    ChartSetupYAxis(True)

                Case "YAxisValueFormat"
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(True)

                ' Every X axis appearance case rebuilds the axis anchored at Now. Unlike
                ' RateChange, none of them clears the data already plotted.
                Case "XAxisVisible"
                    ChartSetupXAxis(Now, True)
                Case "XAxisLabelFont"
                    ChartSetupXAxis(Now, True)
                Case "XAxisLableColor"
                    ChartSetupXAxis(Now, True)
                ' A change to the date/time format also redraws the legend, right after the X
                ' axis.
                Case "XAxisDateTimeFormat"
                    ChartSetupXAxis(Now, True)
                    ChartSetupLegend(True)
                Case "XAxisLabelSubTicks"
                    ChartSetupXAxis(Now, True)

                Case "XAxisLabelMajorTicks"
                    ChartSetupXAxis(Now, True)

                Case "XAxisGridMajorStyle"
                    ChartSetupXAxis(Now, True)
                Case "XAxisGridMajorStyleFactor"
                    ChartSetupXAxis(Now, True)
                Case "XAxisGridMajorColor"
                    ChartSetupXAxis(Now, True)
                Case "XAxisGridMajorWidth"
                    ChartSetupXAxis(Now, True)
                Case "XAxisGridMajorVisible"
                    ChartSetupXAxis(Now, True)

                Case "XAxisGridMinorStyle"
                    ChartSetupXAxis(Now, True)
                Case "XAxisGridMinorStyleFactor"
                    ChartSetupXAxis(Now, True)
                Case "XAxisGridMinorColor"
                    ChartSetupXAxis(Now, True)
                Case "XAxisGridMinorWidth"
                    ChartSetupXAxis(Now, True)
                Case "XAxisGridMinorVisible"
                    ChartSetupXAxis(Now, True)

                ' The header text, font and color cases all redraw the header with the same call.
                Case "HeaderText"
                    ChartSetupHeader(True)
                Case "HeaderFont"
                    ChartSetupHeader(True)
                Case "HeaderTextColor"
                    ChartSetupHeader(True)

                ' Every legend setting, including visibility, position and row and column layout,
                ' goes through one ChartSetupLegend(True) call.
                Case "LegendShowLines"
                    ChartSetupLegend(True)
                Case "LegendShowTagNames"
                    ChartSetupLegend(True)
                Case "LegendShowDescriptions"
                    ChartSetupLegend(True)
                Case "LegendShowUnits"
                    ChartSetupLegend(True)
                Case "LegendShowValues"
                    ChartSetupLegend(True)
                Case "LegendFont"
                    ChartSetupLegend(True)
                Case "LegendTextColor"
                    ChartSetupLegend(True)
                Case "LegendPosition"
                    ChartSetupLegend(True)
                Case "LegendRowsAndColumns"
                    ChartSetupLegend(True)
                Case "LegendRowCount"
                    ChartSetupLegend(True)
                Case "LegendColumnCount"
                    ChartSetupLegend(True)
                Case "LegendMarkerSize"
                    ChartSetupLegend(True)
                Case "LegendMarginHorizontal"
                    ChartSetupLegend(True)
                Case "LegendMarginVertical"
                    ChartSetupLegend(True)
                Case "LegendBackPlaneColor"
                    ChartSetupLegend(True)
                Case "LegendBackPlaneVisible"
                    ChartSetupLegend(True)
                Case "LegendVisible"
                    ChartSetupLegend(True)

                ' The wall color cases only repaint the walls.
                Case "BackWallColor"
                    ChartSetupWalls(True)
                Case "FrontWallColor"
                    ChartSetupWalls(True)
                Case "FloorColor"
                    ChartSetupWalls(True)
                Case "LeftWallColor"
                    ChartSetupWalls(True)
                Case "RightWallColor"
                    ChartSetupWalls(True)
                ' In the wall visibility cases, every setup call passes False except the last,
                ' which passes True. The back and front walls also rebuild both axes and the
                ' custom axis. The floor only rebuilds the X axis. The left and right walls
                ' rebuild the Y axis and the custom axis.
                Case "BackWallVisible"
                    ChartSetupWalls(False)
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(False)
                    ChartSetupXAxis(Now, True)
                Case "FrontWallVisible"
                    ChartSetupWalls(False)
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(False)
                    ChartSetupXAxis(Now, True)
                Case "FloorVisible"
                    ChartSetupWalls(False)
                    ChartSetupXAxis(Now, True)
                Case "LeftWallVisible"
                    ChartSetupWalls(False)
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(True)
                Case "RightWallVisible"
                    ChartSetupWalls(False)
                    ChartSetupYAxis(False)
                    ChartSetupCustomAxis(True)

                ' The high and low limit settings share one routine, so changing any single limit
                ' property redraws both limits.
                Case "HighLimitVisible"
                    ChartSetupLimits(True)
                Case "HighLimitValue"
                    ChartSetupLimits(True)
                Case "HighLimitType"
                    ChartSetupLimits(True)
                Case "HighLimitFillColor"
                    ChartSetupLimits(True)
                Case "HighLimitLineColor"
                    ChartSetupLimits(True)
                Case "HighLimitLineStyle"
                    ChartSetupLimits(True)
                Case "HighLimitLineStyleFactor"
                    ChartSetupLimits(True)
                Case "HighLimitLineWidth"
                    ChartSetupLimits(True)

                Case "LowLimitVisible"
                    ChartSetupLimits(True)
                Case "LowLimitValue"
                    ChartSetupLimits(True)
                Case "LowLimitType"
                    ChartSetupLimits(True)
                Case "LowLimitFillColor"
                    ChartSetupLimits(True)
                Case "LowLimitLineColor"
                    ChartSetupLimits(True)
                Case "LowLimitLineStyle"
                    ChartSetupLimits(True)
                Case "LowLimitLineStyleFactor"
                    ChartSetupLimits(True)
                Case "LowLimitLineWidth"
                    ChartSetupLimits(True)
                ' Every missing-data appearance setting is applied by the same
                ' ChartSetupMissingDataAppearance(True) call.
                Case "MissingDataAppearanceLineColor"
                    ChartSetupMissingDataAppearance(True)
                Case "MissingDataAppearanceLineStyle"
                    ChartSetupMissingDataAppearance(True)
                Case "MissingDataAppearanceLineStyleFactor"
                    ChartSetupMissingDataAppearance(True)
                Case "MissingDataAppearanceLineWidth"
                    ChartSetupMissingDataAppearance(True)
                Case "MissingDataAppearanceFillColor"
                    ChartSetupMissingDataAppearance(True)
                Case "MissingDataAppearanceType"
                    ChartSetupMissingDataAppearance(True)
                Case "MissingDataAppearanceValues"
                    ChartSetupMissingDataAppearance(True)
                ' The position, size and visibility of the chart toolbar each have their own
                ' routine. The data view toolbar position is handled on its own, separate from the
                ' chart toolbar.
                Case "ToolbarPosition"
                    ChartSetupToolbarPosition()
                Case "DataViewToolbarPosition"
                    DataViewSetupToolbarPosition()
                Case "ToolbarSize"
                    ChartSetupToolbarSize()
                Case "ToolbarVisible"
                    ChartSetupToolBarVisible()
                Case "EnableRuntimeMenu"
                    ' The flag is read from Toolbar, not from m_ChartParameters. The same menu is
                    ' attached to the chart, the data grid and the control itself, so all three
                    ' have the menu when it is enabled. When it is disabled, all three are set to
                    ' Nothing, so none of them has a context menu.
                    If Toolbar.EnableRuntimeMenu = True Then
                        m_ChartControl.ContextMenu = ContextMenuTrendWindow
                        C1FlexGridData.ContextMenu = ContextMenuTrendWindow
                        Me.ContextMenu = ContextMenuTrendWindow
                    Else
                        m_ChartControl.ContextMenu = Nothing
                        C1FlexGridData.ContextMenu = Nothing
                        Me.ContextMenu = Nothing
                    End If

                ' The grid font has its own setup routine. Grid visibility goes through
                ' ViewDataGrid instead.
                Case "DataGridFont"
                    ChartSetupDataGridFont()
                Case "DataGridVisible"
                    ViewDataGrid()
                Case "ReturnAllData"
                    ' Copies the custom history setting into m_ReturnFullHistory. This case is the
                    ' only place that copies ReturnAllData into m_ReturnFullHistory.
                    m_ReturnFullHistory = m_ChartParameters.CustomHistorySelect.ReturnAllData

            End Select
            ' Runs after every change made once the component is initialized, whether a Case
            ' matched or not. So each property change writes the configuration once.
            Call SaveConfiguration()
        End If
    End Sub

#End Region

#Region "Context menu Modify table's menu"

    ''' <summary>
    ''' Each Modify menu item only passes a fixed section name to ModifyChartProperties. The
    ''' handlers share no state and do no work of their own.
    ''' </summary>
    Private Sub MenuItemModifyChartRates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemModifyChartRates.Click
        ModifyChartProperties("ChartRates")
    End Sub

    Private Sub MenuItemModifyXAxis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemModifyXAxis.Click
        ModifyChartProperties("XAxis")
    End Sub

    Private Sub MenuItemModifyYAxis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemModifyYAxis.Click
        ModifyChartProperties("YAxis")
    End Sub

    Private Sub MenuItemModifyLimits_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemModifyLimits.Click
        ModifyChartProperties("Limits")
    End Sub

    Private Sub MenuItemModifyLegend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemModifyLegend.Click
        ModifyChartProperties("Legend")
    End Sub

    Private Sub MenuItemModifyHeader_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemModifyHeader.Click
        ModifyChartProperties("Header")
    End Sub

    ''' <summary>
    ''' This handler is attached to MenuItemModifyView and passes "Views", even though its name
    ''' refers to the perspective view.
    ''' </summary>
    Private Sub MenuItemModifyPerspectiveView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemModifyView.Click
        ModifyChartProperties("Views")
    End Sub

    Private Sub MenuItemModifyMargins_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemModifyMargins.Click
        ModifyChartProperties("Margins")
    End Sub

    Private Sub MenuItemModifyWalls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemModifyWalls.Click
        ModifyChartProperties("Walls")
    End Sub

    Private Sub MenuItemModifyMissingAppearance_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemModifyMissingAppearance.Click
        ModifyChartProperties("MissingAppearance")
    End Sub

    Private Sub MenuItemModifyCustomHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemModifyCustomHistory.Click
        ModifyChartProperties("CustomHistory")
    End Sub

    Private Sub MenuItemModifyDataGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemModifyDataGrid.Click
        ModifyChartProperties("DataGrid")
    End Sub

    Private Sub MenuItemModifyToolbar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemModifyToolbar.Click
        ModifyChartProperties("Toolbar")
    End Sub

#End Region

#Region "DataGrid context menu"

    ''' <summary>
    ''' The data grid's history menu item only opens the history dates form. Any change to the
    ''' history range is handled by that form.
    ''' </summary>
    Private Sub MenuItemHistory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemHistory.Click
        ShowHistoryDatesForm()
    End Sub

#End Region

End Class
