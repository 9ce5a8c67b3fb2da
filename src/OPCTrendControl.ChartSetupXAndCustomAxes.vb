' Configures the trend chart's axes from the chart parameters. One routine lays out and styles a
' custom Y axis for each pen, and the other sets the date-time X axis range, label step and grid.
' When load-trend-data mode is on, both use that mode's pen array or time frame. The X routine
' also uses the history end time and time frame in history mode. The Y routine first gathers the
' distinct stack numbers so each stack gets an equal vertical band, then styles each pen's axis
' according to whether it shows labels and whether it owns its stack's scale and grid. Each
' routine repaints the chart control only when its RefreshChart argument is True.
Imports System.ComponentModel.Design
Imports System.Runtime.Serialization
Imports System.Math

Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Imports OPCAutomation

Imports Nevron.Chart
Imports Nevron.Chart.WinForm
Imports Nevron.ChartWizard
Imports Nevron.SmartDesigner
Imports Nevron.Data.Expression
Imports Nevron.Data
Imports Nevron.Dom
Imports Nevron.GraphicsCore
Imports Nevron.PrintingCore
Imports Nevron.UI
Imports Nevron.UI.WinForm
Imports Nevron.UI.WinForm.Sheet
Imports Nevron.UI.WinForm.Controls
Imports Nevron.UI.WinForm.DataEditor

Imports C1.Win.C1FlexGrid


Partial Public Class OPCTrendControl
    Inherits System.Windows.Forms.UserControl
    Implements ISerializable


#Region "Dimensions and Variables"

    '**************************************************************************
    ' Objects
    '**************************************************************************

    '******************** History Mode **************************************************
    '******************** Load Trend Data ***********************************************
#End Region

    '----------------------------------------------------------------------------------
    ' ChartSetupCustomAxis: Setup/Draw the rectangle used to display a pen       
    '----------------------------------------------------------------------------------
    Private Sub ChartSetupCustomAxis(ByVal RefreshChart As Boolean)

        ' A percentage of the axis length. It stays 0 in PercentOfPenRanges mode, where it is
        ' unused because anchor percentages are set only in the stacked modes.
        Dim ScaleHeight As Double                                                   ' height of each axis scale

        Dim Axis As NAxis
        Dim ScaleConfigurator As NLinearScaleConfigurator
        Dim i As Integer
        Dim ownedStackNumbers As Hashtable
        Dim number, n As Integer
        Dim stacknumbers As ArrayList
        Dim YAxisMax As Double
        Dim YAxisMin As Double

        ' Pen count from whichever pen array is active. Both loops below read that same array by
        ' index, so the count and the array must come from the same source.
        If m_InLoadTrendDataMode Then
            n = m_LoadTrendDataPens.GetLength(0)
        Else
            n = m_ChartParameters.Pens.GetLength(0)
        End If
        ' Holds the last stack number found. Starting at 0 means the search below collects only
        ' stack numbers above 0.
        number = 0

        stacknumbers = New ArrayList

        ' Keys are stack numbers already claimed. The first pen in array order with a given number
        ' owns that stack's scale and grid lines.
        ownedStackNumbers = New Hashtable

        ' Only these four scale modes use custom per-pen axes. In any other mode the routine
        ' changes no axis and at most repaints.
        If Me.m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges Or _
           Me.m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedAbsolute Or _
           Me.m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedAutoScale Or _
           Me.m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedPercentOfPenRanges Then
            Dim Pen As ClassPen

            If Me.m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedAbsolute Or _
               Me.m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedAutoScale Or _
                               Me.m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedPercentOfPenRanges Then


                Dim reCalc As Boolean

                reCalc = True

                ' Each pass finds the smallest stack number above the last one found, so
                ' stacknumbers ends up sorted ascending with no duplicates. For example, pens with
                ' stack numbers 3, 1, 3, 2 give passes finding 1, then 2, then 3. The fourth pass
                ' finds nothing, so min stays Integer.MaxValue and reCalc stays False, ending the
                ' loop.
                Do While reCalc

                    reCalc = False

                    Dim min As Integer = Integer.MaxValue

                    For i = 1 To n

                        If m_InLoadTrendDataMode Then
                            Pen = m_LoadTrendDataPens(i - 1)
                        Else
                            Pen = Me.m_ChartParameters.Pens(i - 1)
                        End If

                        If Pen.StackedChartNumber > number AndAlso Pen.StackedChartNumber < min Then
                            min = Pen.StackedChartNumber
                        End If

                    Next

                    If min < Integer.MaxValue Then
                        number = min
                        stacknumbers.Add(min)
                        reCalc = True

                    End If

                Loop

                ' number is reused here as the count of distinct stacks.
                number = stacknumbers.Count

                ' The stacks share 100 percent, with one margin between each pair of neighbours.
                ' For example, 3 stacks with a 5 percent margin give (100 - 2*5)/3 = 30 percent
                ' each. A single stack, or none, takes the full 100.
                If number > 1 Then
                    ScaleHeight = (100 - (number - 1) * Me.m_ChartParameters.YAxis.StackedChartMarginPct) / number
                Else
                    ScaleHeight = 100
                End If

            End If
            ' Second pass: styles each pen's axis in pen order. A pen whose CustomAxisId finds no
            ' axis is skipped entirely.
            For i = 1 To n
                If m_InLoadTrendDataMode Then
                    Pen = m_LoadTrendDataPens(i - 1)
                Else
                    Pen = Me.m_ChartParameters.Pens(i - 1)
                End If
                Axis = Me.m_Chart.Axes.GetAxis(Pen.CustomAxisId)

                If Not (Axis Is Nothing) Then

                    ' show means this axis displays labels, axisHidden means it was explicitly
                    ' hidden, and ownsScale means its scale drives the wall grid lines.
                    Dim axisHidden, show, ownsScale As Boolean

                    show = False
                    axisHidden = False
                    ownsScale = False

                    If Me.m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges Then
                        ' VB evaluates = before And, and And before Or. So this reads as (Y axis
                        ' visible And this is the range-label pen) Or the pen's own
                        ' ShowYAxisLabels, where i is the pen's 1-based position. A shown axis is
                        ' docked to the front-left zone.
                        show = Me.m_ChartParameters.YAxis.Visible And _
                                                    Me.m_ChartParameters.YAxis.RangeLabelPenNumber = i Or _
                                                    Pen.ShowYAxisLabels
                        Axis.Visible = show
                        If show Then
                            Axis.Anchor = New NDockAxisAnchor(AxisDockZone.FrontLeft, True)
                        End If
                        axisHidden = Not show
                        ' RangeLabelPenNumber can match at most one i, so at most one pen owns the
                        ' scale and grid in this mode, and only while the Y axis is visible.
                        ownsScale = Me.m_ChartParameters.YAxis.Visible And _
                                    Me.m_ChartParameters.YAxis.RangeLabelPenNumber = i


                    Else


                        ' The first pen met for a stack number takes its visibility straight from
                        ' the Y axis setting and claims that stack.
                        If Not ownedStackNumbers.Contains(Pen.StackedChartNumber) Then

                            Axis.Visible = Me.m_ChartParameters.YAxis.Visible
                            show = Me.m_ChartParameters.YAxis.Visible
                            ownedStackNumbers.Add(Pen.StackedChartNumber, Pen.StackedChartNumber)
                            ownsScale = True
                        Else
                            ' Later pens in a stack show their own labels only in
                            ' StackedPercentOfPenRanges mode; in the other stacked modes show and
                            ' axisHidden stay False, so their axes get no styling, their grid is
                            ' turned off and in StackedAbsolute they get no range view.
                            If Me.m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedPercentOfPenRanges Then
                                show = Me.m_ChartParameters.YAxis.Visible And _
                                      Pen.ShowYAxisLabels
                                Axis.Visible = show
                                If show Then
                                    Axis.Anchor = New NDockAxisAnchor(AxisDockZone.FrontLeft, True)
                                End If
                                axisHidden = Not show
                                ownsScale = False
                            End If
                        End If

                        Dim stackIndex As Integer
                        ' The pen's position in the sorted stack list picks its band. With 30
                        ' percent bands and a 5 percent margin, index 0 spans 0 to 30, index 1
                        ' spans 35 to 65 and index 2 spans 70 to 100. A stack number that was not
                        ' collected, such as 0 or below, gives -1 and so also lands in the first
                        ' band.
                        stackIndex = stacknumbers.IndexOf(Pen.StackedChartNumber)
                        Dim height As Double
                        If stackIndex > 0 Then
                            height = stackIndex * (Me.m_ChartParameters.YAxis.StackedChartMarginPct + ScaleHeight)
                        Else
                            height = 0.0
                        End If

                        ' These percentages go on the axis' current anchor. In
                        ' StackedPercentOfPenRanges mode that may be the front-left dock anchor
                        ' created just above.
                        Axis.Anchor.BeginPercent = CSng(height)
                        Axis.Anchor.EndPercent = CSng(height + ScaleHeight)

                    End If
                    ScaleConfigurator = Axis.ScaleConfigurator
                    ' In every branch above axisHidden is either False or Not show, so this test
                    ' equals show.
                    If show And Not axisHidden Then
                        ' A shown axis gets rounding from the Y axis setting and its labels and
                        ' ruler in the pen's fill color. The ruler pattern follows the pen's
                        ' border style, and any other style leaves the pattern unchanged.
                        ScaleConfigurator.RoundToTickMax = Me.m_ChartParameters.YAxis.ScaleRangeRound
                        ScaleConfigurator.RoundToTickMin = Me.m_ChartParameters.YAxis.ScaleRangeRound
                        ScaleConfigurator.LabelStyle.TextStyle.FillStyle = New NColorFillStyle(Pen.LineFillColor)
                        ScaleConfigurator.RulerStyle.BorderStyle.Color = Pen.LineFillColor
                        ScaleConfigurator.RulerStyle.FillStyle = New NColorFillStyle(Pen.LineFillColor)
                        Select Case (Pen.LineBorderStyle)
                            Case ClassPen.LineBorderStyleTypes.Solid
                                ScaleConfigurator.RulerStyle.BorderStyle.Pattern = LinePattern.Solid
                            Case ClassPen.LineBorderStyleTypes.Dash
                                ScaleConfigurator.RulerStyle.BorderStyle.Pattern = LinePattern.Dash
                            Case ClassPen.LineBorderStyleTypes.DashDot
                                ScaleConfigurator.RulerStyle.BorderStyle.Pattern = LinePattern.DashDot
                            Case ClassPen.LineBorderStyleTypes.DashDotDot
                                ScaleConfigurator.RulerStyle.BorderStyle.Pattern = LinePattern.DashDotDot
                            Case ClassPen.LineBorderStyleTypes.Dot
                                ScaleConfigurator.RulerStyle.BorderStyle.Pattern = LinePattern.Dot
                            Case Else
                        End Select
                    End If

                    ' The pen's configured range feeds both the fixed axis view and the label step
                    ' below.
                    YAxisMax = Pen.YAxisRangeHigh
                    YAxisMin = Pen.YAxisRangeLow

                    ' A reversed or empty range is replaced, e.g. high 5 or 10 and low 10 become
                    ' 10 to 10.01, so the step below is never 0.
                    If YAxisMax <= YAxisMin Then
                        YAxisMax = YAxisMin + 0.01
                    End If

                    ' StackedAutoScale gives every axis a content view that fits its data, and
                    ' flags m_AutoScaleSet. Otherwise shown axes, and every axis in the two
                    ' percent modes, get a fixed view of the pen's range. In StackedAbsolute mode
                    ' an axis that is not shown keeps whatever view it had before.
                    If Me.m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedAutoScale Then
                        Axis.View = New NContentAxisView()
                        Me.m_AutoScaleSet = True
                    ElseIf show And Not axisHidden Or Me.m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges Or _
                        Me.m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.StackedPercentOfPenRanges Then
                        Me.m_AutoScaleSet = False
                        Axis.View = New NRangeAxisView(New NRange1DD(YAxisMin, YAxisMax))
                        ScaleConfigurator.MinorTickCount = Me.m_ChartParameters.YAxis.LabelSubTicks
                    End If

                    If show And Not axisHidden Then

                        Try
                            ' An empty format gives whole-number labels. If building the formatter
                            ' throws, the error is swallowed and the previous formatter stays in
                            ' place.
                            If Pen.LegendValueFormat = "" Then
                                ScaleConfigurator.LabelValueFormatter = New NNumericValueFormatter("0")
                            Else
                                ScaleConfigurator.LabelValueFormatter = New NNumericValueFormatter(Pen.LegendValueFormat)
                            End If
                        Catch ex As Exception

                        End Try

                        ' The step divides the range into LabelMajorTicks intervals; for example,
                        ' a range of 0 to 100 with 4 gives 25. A zero or negative count gives one
                        ' step across the whole range, so labels appear only at its ends.
                        If Me.m_ChartParameters.YAxis.LabelMajorTicks <= 0 Then
                            ScaleConfigurator.CustomStep = YAxisMax - YAxisMin
                        Else
                            ScaleConfigurator.CustomStep = (YAxisMax - YAxisMin) / (Me.m_ChartParameters.YAxis.LabelMajorTicks)
                        End If
                        ScaleConfigurator.LabelStyle.TextStyle.FontStyle = New NFontStyle(Me.m_ChartParameters.YAxis.LabelFont)
                        ' This replaces the label fill set earlier with the pen's border color, so
                        ' labels end up in that color.
                        ScaleConfigurator.LabelStyle.TextStyle.FillStyle = New NColorFillStyle(Pen.LineBorderColor)

                    End If

                    ' For each wall, major grid lines follow GridMajorVisible only on a visible
                    ' wall and only for an axis that is shown and owns the scale. They are
                    ' switched off on a hidden wall, for a hidden axis, or for a non-owner. A
                    ' stack owner that is not shown only because the Y axis is off matches neither
                    ' branch, so that wall keeps its earlier grid setting. The three walls below
                    ' follow the same rule.
                    If Me.m_ChartParameters.Walls.FrontWallVisible And show And ownsScale Then
                        ScaleConfigurator.MajorGridStyle.SetShowAtWall(ChartWallType.Front, Me.m_ChartParameters.YAxis.GridMajorVisible)
                    ElseIf Not Me.m_ChartParameters.Walls.FrontWallVisible Or axisHidden Or Not ownsScale Then
                        ScaleConfigurator.MajorGridStyle.SetShowAtWall(ChartWallType.Front, False)
                    End If


                    If Me.m_ChartParameters.Walls.BackWallVisible And show And ownsScale Then
                        ScaleConfigurator.MajorGridStyle.SetShowAtWall(ChartWallType.Back, Me.m_ChartParameters.YAxis.GridMajorVisible)
                    ElseIf Not Me.m_ChartParameters.Walls.BackWallVisible Or axisHidden Or Not ownsScale Then
                        ScaleConfigurator.MajorGridStyle.SetShowAtWall(ChartWallType.Back, False)
                    End If

                    If Me.m_ChartParameters.Walls.LeftWallVisible And show And ownsScale Then
                        ScaleConfigurator.MajorGridStyle.SetShowAtWall(ChartWallType.Left, Me.m_ChartParameters.YAxis.GridMajorVisible)
                    ElseIf Not Me.m_ChartParameters.Walls.LeftWallVisible Or axisHidden Or Not ownsScale Then
                        ScaleConfigurator.MajorGridStyle.SetShowAtWall(ChartWallType.Left, False)
                    End If

                    If Me.m_ChartParameters.Walls.RightWallVisible And show And ownsScale Then
                        ScaleConfigurator.MajorGridStyle.SetShowAtWall(ChartWallType.Right, Me.m_ChartParameters.YAxis.GridMajorVisible)
                    ElseIf Not Me.m_ChartParameters.Walls.RightWallVisible Or axisHidden Or Not ownsScale Then
                        ScaleConfigurator.MajorGridStyle.SetShowAtWall(ChartWallType.Right, False)
                    End If


                    ' Line pattern, factor, color and width are applied only for shown axes. A
                    ' style not listed leaves the pattern unchanged.
                    If show And Not axisHidden Then
                        Select Case Me.m_ChartParameters.YAxis.GridMajorStyle
                            Case LineStyleTypes.Dash
                                ScaleConfigurator.MajorGridStyle.LineStyle.Pattern = LinePattern.Dash
                            Case LineStyleTypes.DashDot
                                ScaleConfigurator.MajorGridStyle.LineStyle.Pattern = LinePattern.DashDot
                            Case LineStyleTypes.DashDotDot
                                ScaleConfigurator.MajorGridStyle.LineStyle.Pattern = LinePattern.DashDotDot
                            Case LineStyleTypes.Dot
                                ScaleConfigurator.MajorGridStyle.LineStyle.Pattern = LinePattern.Dot
                            Case LineStyleTypes.Solid
                                ScaleConfigurator.MajorGridStyle.LineStyle.Pattern = LinePattern.Solid
                        End Select
                        ScaleConfigurator.MajorGridStyle.LineStyle.Factor = Me.m_ChartParameters.YAxis.GridMajorStyleFactor
                        ScaleConfigurator.MajorGridStyle.LineStyle.Color = Me.m_ChartParameters.YAxis.GridMajorColor

                        ScaleConfigurator.MajorGridStyle.LineStyle.Width = New NLength(Me.m_ChartParameters.YAxis.GridMajorWidth)
                        ' Besides the wall switches, a hidden major grid is also given zero line
                        ' width.
                        If Not Me.m_ChartParameters.YAxis.GridMajorVisible Then
                            ScaleConfigurator.MajorGridStyle.LineStyle.Width = New NLength(0)
                        End If

                    End If

                    ' The minor grid follows the same wall rule as the major grid, keyed to
                    ' GridMinorVisible instead.
                    If Me.m_ChartParameters.Walls.FrontWallVisible And show And ownsScale Then
                        ScaleConfigurator.MinorGridStyle.SetShowAtWall(ChartWallType.Front, Me.m_ChartParameters.YAxis.GridMinorVisible)
                    ElseIf Not Me.m_ChartParameters.Walls.FrontWallVisible Or axisHidden Or Not ownsScale Then
                        ScaleConfigurator.MinorGridStyle.SetShowAtWall(ChartWallType.Front, False)
                    End If

                    If Me.m_ChartParameters.Walls.BackWallVisible And show And ownsScale Then
                        ScaleConfigurator.MinorGridStyle.SetShowAtWall(ChartWallType.Back, Me.m_ChartParameters.YAxis.GridMinorVisible)
                    ElseIf Not Me.m_ChartParameters.Walls.BackWallVisible Or axisHidden Or Not ownsScale Then
                        ScaleConfigurator.MinorGridStyle.SetShowAtWall(ChartWallType.Back, False)
                    End If

                    If Me.m_ChartParameters.Walls.LeftWallVisible And show And ownsScale Then
                        ScaleConfigurator.MinorGridStyle.SetShowAtWall(ChartWallType.Left, Me.m_ChartParameters.YAxis.GridMinorVisible)
                    ElseIf Not Me.m_ChartParameters.Walls.LeftWallVisible Or axisHidden Or Not ownsScale Then
                        ScaleConfigurator.MinorGridStyle.SetShowAtWall(ChartWallType.Left, False)
                    End If

                    If Me.m_ChartParameters.Walls.RightWallVisible And show And ownsScale Then
                        ScaleConfigurator.MinorGridStyle.SetShowAtWall(ChartWallType.Right, Me.m_ChartParameters.YAxis.GridMinorVisible)
                    ElseIf Not Me.m_ChartParameters.Walls.RightWallVisible Or axisHidden Or Not ownsScale Then
                        ScaleConfigurator.MinorGridStyle.SetShowAtWall(ChartWallType.Right, False)
                    End If

                    If show And Not axisHidden Then
                        Select Case Me.m_ChartParameters.YAxis.GridMinorStyle
                            Case LineStyleTypes.Dash
                                ScaleConfigurator.MinorGridStyle.LineStyle.Pattern = LinePattern.Dash
                            Case LineStyleTypes.DashDot
                                ScaleConfigurator.MinorGridStyle.LineStyle.Pattern = LinePattern.DashDot
                            Case LineStyleTypes.DashDotDot
                                ScaleConfigurator.MinorGridStyle.LineStyle.Pattern = LinePattern.DashDotDot
                            Case LineStyleTypes.Dot
                                ScaleConfigurator.MinorGridStyle.LineStyle.Pattern = LinePattern.Dot
                            Case LineStyleTypes.Solid
                                ScaleConfigurator.MinorGridStyle.LineStyle.Pattern = LinePattern.Solid
                        End Select
                        ScaleConfigurator.MinorGridStyle.LineStyle.Factor = Me.m_ChartParameters.YAxis.GridMinorStyleFactor
                        ScaleConfigurator.MinorGridStyle.LineStyle.Color = Me.m_ChartParameters.YAxis.GridMinorColor

                        ScaleConfigurator.MinorGridStyle.LineStyle.Width = New NLength(Me.m_ChartParameters.YAxis.GridMinorWidth)
                        ' As with the major grid, a hidden minor grid is also given zero line
                        ' width.
                        If Not Me.m_ChartParameters.YAxis.GridMinorVisible Then
                            ScaleConfigurator.MinorGridStyle.LineStyle.Width = New NLength(0)
                        End If
                    End If
                End If
            Next
        End If

        ' -------------------Refresh Chart-------------------------
        If RefreshChart Then
            Me.m_ChartControl.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Sets the X axis to a window one time frame long ending at ChartMaxDataTime, after leaving
    ''' zoom mode, then styles its labels and grid lines.
    ''' </summary>
    Private Sub ChartSetupXAxis(ByVal ChartMaxDataTime As DateTime, ByVal RefreshChart As Boolean)
        ' Zoom is undone before the range view below is replaced.
        If m_zoomMode Then UnZoom()

        Dim ChartMinDataTime As DateTime

        ' History and load-trend modes ignore the passed end time. If both flags are set, the
        ' load-trend end time wins because it is assigned last, although the step and start time
        ' below check history mode first.
        If m_InHistoryMode Then
            ChartMaxDataTime = m_HistoryEndDateTime
        End If
        If m_InLoadTrendDataMode Then
            ChartMaxDataTime = m_LoadTrendDataEndDateTime
        End If
        m_Chart.Axis(StandardAxis.PrimaryX).Visible = Me.m_ChartParameters.XAxis.Visible

        m_DateTimeScale.EnableUnitSensitiveFormatting = False
        ' Unit-sensitive formatting is turned off, and spaces in the configured date-time format
        ' are replaced with hyphens before it is handed to the formatter.
        m_DateTimeScale.LabelValueFormatter = New NDateTimeValueFormatter(Me.m_ChartParameters.XAxis.DateTimeFormat.Replace(" ", "-"))

        ' The major step is the active time frame in seconds divided by LabelMajorTicks, rounded
        ' to whole seconds by CLng. For example, 3600 seconds with 7 ticks gives 514.29, which
        ' becomes 514. A zero or negative count gives one step spanning the whole frame.
        If m_InHistoryMode Then
            If Me.m_ChartParameters.XAxis.LabelMajorTicks <= 0 Then
                m_DateTimeScale.CustomStep = New NDateTimeSpan(CLng(m_HistoryTimeFrame), NDateTimeUnit.Second)
            Else
                m_DateTimeScale.CustomStep = New NDateTimeSpan(CLng(m_HistoryTimeFrame / Me.m_ChartParameters.XAxis.LabelMajorTicks), NDateTimeUnit.Second)
            End If
        ElseIf m_InLoadTrendDataMode Then
            If Me.m_ChartParameters.XAxis.LabelMajorTicks <= 0 Then
                m_DateTimeScale.CustomStep = New NDateTimeSpan(CLng(m_LoadTrendDataTimeFrame), NDateTimeUnit.Second)
            Else
                m_DateTimeScale.CustomStep = New NDateTimeSpan(CLng(m_LoadTrendDataTimeFrame / Me.m_ChartParameters.XAxis.LabelMajorTicks), NDateTimeUnit.Second)
            End If
        Else
            If Me.m_ChartParameters.XAxis.LabelMajorTicks <= 0 Then
                m_DateTimeScale.CustomStep = New NDateTimeSpan(CLng(Me.m_ChartParameters.ChartRates.TimeFrame), NDateTimeUnit.Second)
            Else
                m_DateTimeScale.CustomStep = New NDateTimeSpan(CLng(Me.m_ChartParameters.ChartRates.TimeFrame / Me.m_ChartParameters.XAxis.LabelMajorTicks), NDateTimeUnit.Second)
            End If

        End If


        ' Minor ticks between major labels come straight from LabelSubTicks.
        m_DateTimeScale.MinorTickCount = Me.m_ChartParameters.XAxis.LabelSubTicks

        ' The start time is the end time minus the frame's seconds converted to 100-nanosecond
        ' ticks. For example, a 600-second frame ending at 12:00:00 starts at 11:50:00.
        If m_InHistoryMode Then
            ChartMinDataTime = ChartMaxDataTime.AddTicks(CLng(-m_HistoryTimeFrame * TimeSpan.TicksPerSecond))
        ElseIf m_InLoadTrendDataMode Then
            ChartMinDataTime = ChartMaxDataTime.AddTicks(CLng(-m_LoadTrendDataTimeFrame * TimeSpan.TicksPerSecond))
        Else
            ChartMinDataTime = ChartMaxDataTime.AddTicks(CLng(-Me.m_ChartParameters.ChartRates.TimeFrame * TimeSpan.TicksPerSecond))
        End If

        ' The view is given as OLE Automation date values, counted in days. The three
        ' m_LastXDateTime fields record the window that was just applied.
        m_Chart.Axis(StandardAxis.PrimaryX).View = New NRangeAxisView(New NRange1DD(ChartMinDataTime.ToOADate, ChartMaxDataTime.ToOADate))
        m_LastXDateTimeSet = True
        m_LastXDateTimeMin = ChartMinDataTime
        m_LastXDateTimeMax = ChartMaxDataTime

        m_DateTimeScale.LabelStyle.TextStyle.FontStyle = New NFontStyle(Me.m_ChartParameters.XAxis.LabelFont)
        m_DateTimeScale.LabelStyle.TextStyle.FillStyle = New NColorFillStyle(Me.m_ChartParameters.XAxis.LabelTextColor)

        ' Draw the vertical grid lines on the BACK wall if requested
        If Me.m_ChartParameters.Walls.BackWallVisible Then
            m_DateTimeScale.MajorGridStyle.SetShowAtWall(ChartWallType.Back, Me.m_ChartParameters.XAxis.GridMajorVisible)
        Else
            m_DateTimeScale.MajorGridStyle.SetShowAtWall(ChartWallType.Back, False)
        End If

        ' Draw the vertical grid lines on FRONT wall if requested
        If Me.m_ChartParameters.Walls.FrontWallVisible Then
            m_DateTimeScale.MajorGridStyle.SetShowAtWall(ChartWallType.Front, Me.m_ChartParameters.XAxis.GridMajorVisible)
        Else
            m_DateTimeScale.MajorGridStyle.SetShowAtWall(ChartWallType.Front, False)
        End If

        ' Draw the vertical grid lines on FLOOR if requested
        If Me.m_ChartParameters.Walls.FloorVisible Then
            m_DateTimeScale.MajorGridStyle.SetShowAtWall(ChartWallType.Floor, Me.m_ChartParameters.XAxis.GridMajorVisible)
        Else
            m_DateTimeScale.MajorGridStyle.SetShowAtWall(ChartWallType.Floor, False)
        End If

        ' Applies the major grid pattern from the X axis setting. A style not listed leaves the
        ' pattern unchanged.
        Select Case Me.m_ChartParameters.XAxis.GridMajorStyle
            Case LineStyleTypes.Dash
                m_DateTimeScale.MajorGridStyle.LineStyle.Pattern = LinePattern.Dash
            Case LineStyleTypes.DashDot
                m_DateTimeScale.MajorGridStyle.LineStyle.Pattern = LinePattern.DashDot
            Case LineStyleTypes.DashDotDot
                m_DateTimeScale.MajorGridStyle.LineStyle.Pattern = LinePattern.DashDotDot
            Case LineStyleTypes.Dot
                m_DateTimeScale.MajorGridStyle.LineStyle.Pattern = LinePattern.Dot
            Case LineStyleTypes.Solid
                m_DateTimeScale.MajorGridStyle.LineStyle.Pattern = LinePattern.Solid
        End Select
        m_DateTimeScale.MajorGridStyle.LineStyle.Factor = Me.m_ChartParameters.XAxis.GridMajorStyleFactor
        m_DateTimeScale.MajorGridStyle.LineStyle.Color = Me.m_ChartParameters.XAxis.GridMajorColor
        m_DateTimeScale.MajorGridStyle.LineStyle.Width = New NLength(Me.m_ChartParameters.XAxis.GridMajorWidth)
        ' Besides the wall switches, a hidden major grid is also given zero line width.
        If Not Me.m_ChartParameters.XAxis.GridMajorVisible Then
            m_DateTimeScale.MajorGridStyle.LineStyle.Width = New NLength(0)
        End If

        ' Draw the vertical grid lines on the BACK wall if requested for minor ticks
        If Me.m_ChartParameters.Walls.BackWallVisible Then
            m_DateTimeScale.MinorGridStyle.SetShowAtWall(ChartWallType.Back, Me.m_ChartParameters.XAxis.GridMinorVisible)
        Else
            m_DateTimeScale.MinorGridStyle.SetShowAtWall(ChartWallType.Back, False)
        End If

        ' Draw the vertical grid lines on FRONT wall if requested for minor ticks
        If Me.m_ChartParameters.Walls.FrontWallVisible Then
            m_DateTimeScale.MinorGridStyle.SetShowAtWall(ChartWallType.Front, Me.m_ChartParameters.XAxis.GridMinorVisible)
        Else
            m_DateTimeScale.MinorGridStyle.SetShowAtWall(ChartWallType.Front, False)
        End If

        ' Draw the vertical grid lines on FLOOR if requested for minor ticks
        If Me.m_ChartParameters.Walls.FloorVisible Then
            m_DateTimeScale.MinorGridStyle.SetShowAtWall(ChartWallType.Floor, Me.m_ChartParameters.XAxis.GridMinorVisible)
        Else
            m_DateTimeScale.MinorGridStyle.SetShowAtWall(ChartWallType.Floor, False)
        End If

        ' Applies the minor grid pattern from the X axis setting. As with the major grid, a style
        ' not listed leaves the pattern unchanged.
        Select Case Me.m_ChartParameters.XAxis.GridMinorStyle
            Case LineStyleTypes.Dash
                m_DateTimeScale.MinorGridStyle.LineStyle.Pattern = LinePattern.Dash
            Case LineStyleTypes.DashDot
                m_DateTimeScale.MinorGridStyle.LineStyle.Pattern = LinePattern.DashDot
            Case LineStyleTypes.DashDotDot
                m_DateTimeScale.MinorGridStyle.LineStyle.Pattern = LinePattern.DashDotDot
            Case LineStyleTypes.Dot
                m_DateTimeScale.MinorGridStyle.LineStyle.Pattern = LinePattern.Dot
            Case LineStyleTypes.Solid
                m_DateTimeScale.MinorGridStyle.LineStyle.Pattern = LinePattern.Solid
        End Select

        m_DateTimeScale.MinorGridStyle.LineStyle.Factor = Me.m_ChartParameters.XAxis.GridMinorStyleFactor
        m_DateTimeScale.MinorGridStyle.LineStyle.Color = Me.m_ChartParameters.XAxis.GridMinorColor
        m_DateTimeScale.MinorGridStyle.LineStyle.Width = New NLength(Me.m_ChartParameters.XAxis.GridMinorWidth)
        ' Besides the wall switches, a hidden minor grid is also given zero line width.
        If Not Me.m_ChartParameters.XAxis.GridMinorVisible Then
            m_DateTimeScale.MinorGridStyle.LineStyle.Width = New NLength(0)
        End If

        If RefreshChart Then
            ' ChartSetupPenFakeData runs only on this refresh path, just before the control
            ' repaints.
            ChartSetupPenFakeData()
            m_ChartControl.Refresh()
        End If

    End Sub

End Class
