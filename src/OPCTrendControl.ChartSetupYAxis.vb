Option Strict On
Option Explicit On

Imports System
Imports System.Math
Imports System.Runtime.Serialization

Imports Nevron.Chart
Imports Nevron.Chart.WinForm
Imports Nevron.Dom
Imports Nevron.GraphicsCore

Partial Public Class OPCTrendControl
    Inherits System.Windows.Forms.UserControl
    Implements System.Runtime.Serialization.ISerializable

    'chart

    'the control

#Region " Parameters "
#End Region

#Region " Y Axis "
    ''' <summary>
    ''' Applies the Y axis settings from m_ChartParameters.YAxis and Walls to the primary Y axis and
    ''' its scale. It can be called again after settings change: the band is reused or removed
    ''' rather than added again. Pass RefreshChart False to batch several setup calls and redraw
    ''' once.
    ''' </summary>
    Private Sub ChartSetupYAxis(ByVal RefreshChart As Boolean)
        Dim RangeHigh As Double
        Dim RangeLow As Double

        'setup y axis
        'This axis has four modes :
        'autoscale, rangescale, penrangescale, and penautoscale

        If m_zoomMode Then UnZoom()

        ' Round to nearest tick as selected by user
        'And user allows axis rounding
        m_linearScaleYAxis.RoundToTickMax = m_ChartParameters.YAxis.ScaleRangeRound
        'Round min to tick
        m_linearScaleYAxis.RoundToTickMin = m_ChartParameters.YAxis.ScaleRangeRound
        ' make sure low limit is lower than high limit
        RangeHigh = m_ChartParameters.YAxis.RangeHigh
        RangeLow = m_ChartParameters.YAxis.RangeLow
        ' An inverted or empty range is corrected, e.g. low 100 and high 50 or 100 give high
        ' 100.01, so the range and CustomStep below are never 0.
        If RangeHigh <= RangeLow Then RangeHigh = RangeLow + 0.01
        If m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.AutoScale Then
            m_linearScaleYAxis.MajorTickMode = MajorTickMode.AutoMaxCount
            ' N intervals need N + 1 tick marks, e.g. 4 intervals give 5 ticks at 0, 25, 50, 75
            ' and 100.
            m_linearScaleYAxis.MaxTickCount = m_ChartParameters.YAxis.LabelMajorTicks + 1
        ElseIf m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.Absolute Or
            m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges Then
            m_linearScaleYAxis.MajorTickMode = MajorTickMode.CustomStep
        End If
        ' The minor tick count is applied in every scale mode.
        m_linearScaleYAxis.MinorTickCount = m_ChartParameters.YAxis.LabelSubTicks

        'Set chart y axis limits
        'could be pen ranges now that no auto scale available
        'could not be auto scale with no pens active
        If m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.AutoScale Then
            ' auto scale mode
            m_Chart.Axis(StandardAxis.PrimaryY).View = New NContentAxisView
            ' For a ScaleMode outside these branches, neither the view nor m_AutoScaleSet is
            ' changed, so both keep their previous values.
            m_AutoScaleSet = True
        ElseIf m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.Absolute Or
            m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges Then
            'or it could be range mode or
            m_Chart.Axis(StandardAxis.PrimaryY).View = New NRangeAxisView(New NRange1DD(RangeLow, RangeHigh))
            m_AutoScaleSet = False
        End If

        'set a y axis number label format
        Try
            m_linearScaleYAxis.LabelValueFormatter = New NNumericValueFormatter(m_ChartParameters.YAxis.ValueFormat)
        Catch ex As Exception
            ' A format string the formatter rejects falls back to whole-number labels, so the rest
            ' of the setup still runs.
            m_linearScaleYAxis.LabelValueFormatter = New NNumericValueFormatter("0")
        End Try

        'set range count step
        If m_ChartParameters.YAxis.LabelMajorTicks <= 0 Then
            m_linearScaleYAxis.CustomStep = RangeHigh - RangeLow
        Else
            ' Splits the range into LabelMajorTicks equal steps, e.g. 0 to 100 with 4 ticks gives
            ' a step of 25. Zero or negative tick counts fall back to one step spanning the whole
            ' range, avoiding a division by zero.
            m_linearScaleYAxis.CustomStep = (RangeHigh - RangeLow) / m_ChartParameters.YAxis.LabelMajorTicks
        End If

        'always show the labels if not set value labels
        m_Chart.Axis(StandardAxis.PrimaryY).Visible = m_ChartParameters.YAxis.Visible And
                                                      m_ChartParameters.YAxis.RangeLabelPenNumber <= 0 And
                                                      (m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.Absolute Or
                                                       m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.AutoScale Or
                                                       m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges)
        m_linearScaleYAxis.LabelStyle.TextStyle.FontStyle = New NFontStyle(m_ChartParameters.YAxis.LabelFont)
        m_linearScaleYAxis.LabelStyle.TextStyle.FillStyle = New Nevron.GraphicsCore.NColorFillStyle(m_ChartParameters.YAxis.LabelTextColor)

        'Set visible of the Y axis wall grid as selected by the user
        If m_ChartParameters.Walls.FrontWallVisible And
           m_ChartParameters.YAxis.RangeLabelPenNumber = 0 And
           (m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.Absolute Or
            m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.AutoScale Or
            m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges) Then
            ' A grid follows GridMajorVisible only when this wall is shown, no pen range labels
            ' are selected and the scale mode is one of the three handled. Otherwise it is forced
            ' off. The axis visibility above tests RangeLabelPenNumber <= 0, but these grid tests
            ' need exactly 0.
            Call m_linearScaleYAxis.MajorGridStyle.SetShowAtWall(ChartWallType.Front, m_ChartParameters.YAxis.GridMajorVisible) 'show the grid on the front wall
        Else 'don't show the grid
            Call m_linearScaleYAxis.MajorGridStyle.SetShowAtWall(ChartWallType.Front, False)
        End If
        If m_ChartParameters.Walls.BackWallVisible And
           m_ChartParameters.YAxis.RangeLabelPenNumber = 0 And
           (m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.Absolute Or
            m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.AutoScale Or
            m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges) Then
            Call m_linearScaleYAxis.MajorGridStyle.SetShowAtWall(ChartWallType.Back, m_ChartParameters.YAxis.GridMajorVisible) 'show the grid on the back wall
        Else 'don't show the grid
            Call m_linearScaleYAxis.MajorGridStyle.SetShowAtWall(ChartWallType.Back, False) 'don't show the grid
        End If
        If m_ChartParameters.Walls.LeftWallVisible And
           m_ChartParameters.YAxis.RangeLabelPenNumber = 0 And
           (m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.Absolute Or
            m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.AutoScale Or
            m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges) Then
            Call m_linearScaleYAxis.MajorGridStyle.SetShowAtWall(ChartWallType.Left, m_ChartParameters.YAxis.GridMajorVisible) 'show the grid on the left wall
        Else 'don't show the grid
            Call m_linearScaleYAxis.MajorGridStyle.SetShowAtWall(ChartWallType.Left, False)
        End If
        If m_ChartParameters.Walls.RightWallVisible And
           m_ChartParameters.YAxis.RangeLabelPenNumber = 0 And
           (m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.Absolute Or
            m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.AutoScale Or
            m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges) Then
            Call m_linearScaleYAxis.MajorGridStyle.SetShowAtWall(ChartWallType.Right, m_ChartParameters.YAxis.GridMajorVisible) 'show the grid on the right wall
        Else 'don't show the grid
            Call m_linearScaleYAxis.MajorGridStyle.SetShowAtWall(ChartWallType.Right, False)
        End If
        'set the grid style
        Select Case m_ChartParameters.YAxis.GridMajorStyle
            ' A style value not listed here leaves the previous pattern in place.
            Case LineStyleTypes.Dash
                m_linearScaleYAxis.MajorGridStyle.LineStyle.Pattern = LinePattern.Dash
            Case LineStyleTypes.DashDot
                m_linearScaleYAxis.MajorGridStyle.LineStyle.Pattern = LinePattern.DashDot
            Case LineStyleTypes.DashDotDot
                m_linearScaleYAxis.MajorGridStyle.LineStyle.Pattern = LinePattern.DashDotDot
            Case LineStyleTypes.Dot
                m_linearScaleYAxis.MajorGridStyle.LineStyle.Pattern = LinePattern.Dot
            Case LineStyleTypes.Solid
                m_linearScaleYAxis.MajorGridStyle.LineStyle.Pattern = LinePattern.Solid
        End Select
        m_linearScaleYAxis.MajorGridStyle.LineStyle.Factor = m_ChartParameters.YAxis.GridMajorStyleFactor
        m_linearScaleYAxis.MajorGridStyle.LineStyle.Color = m_ChartParameters.YAxis.GridMajorColor
        m_linearScaleYAxis.MajorGridStyle.LineStyle.Width = New NLength(m_ChartParameters.YAxis.GridMajorWidth)
        ' Besides the per-wall flags, a hidden major grid is also given zero line width.
        If Not m_ChartParameters.YAxis.GridMajorVisible Then m_linearScaleYAxis.MajorGridStyle.LineStyle.Width = New NLength(0) 'don't show the grid

        'Set visible of the Y axis wall grid as selected by the user
        If m_ChartParameters.Walls.FrontWallVisible And
           m_ChartParameters.YAxis.RangeLabelPenNumber = 0 And
           (m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.Absolute Or
            m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.AutoScale Or
            m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges) Then
            ' Uses the same wall, pen label and scale mode conditions as the major grid, but
            ' driven by GridMinorVisible.
            Call m_linearScaleYAxis.MinorGridStyle.SetShowAtWall(ChartWallType.Front, m_ChartParameters.YAxis.GridMinorVisible) 'show the grid on the front wall
        Else 'don't show the grid
            Call m_linearScaleYAxis.MinorGridStyle.SetShowAtWall(ChartWallType.Front, False)
        End If
        If m_ChartParameters.Walls.BackWallVisible And
           m_ChartParameters.YAxis.RangeLabelPenNumber = 0 And
           (m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.Absolute Or
            m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.AutoScale Or
            m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges) Then
            Call m_linearScaleYAxis.MinorGridStyle.SetShowAtWall(ChartWallType.Back, m_ChartParameters.YAxis.GridMinorVisible) 'show the grid on the back wall
        Else 'don't show the grid
            Call m_linearScaleYAxis.MinorGridStyle.SetShowAtWall(ChartWallType.Back, False) 'don't show the grid
        End If
        If m_ChartParameters.Walls.LeftWallVisible And
           m_ChartParameters.YAxis.RangeLabelPenNumber = 0 And
           (m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.Absolute Or
            m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.AutoScale Or
            m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges) Then
            Call m_linearScaleYAxis.MinorGridStyle.SetShowAtWall(ChartWallType.Left, m_ChartParameters.YAxis.GridMinorVisible) 'show the grid on the left wall
        Else 'don't show the grid
            Call m_linearScaleYAxis.MinorGridStyle.SetShowAtWall(ChartWallType.Left, False)
        End If
        If m_ChartParameters.Walls.RightWallVisible And
           m_ChartParameters.YAxis.RangeLabelPenNumber = 0 And
           (m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.Absolute Or
            m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.AutoScale Or
            m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges) Then
            Call m_linearScaleYAxis.MinorGridStyle.SetShowAtWall(ChartWallType.Right, m_ChartParameters.YAxis.GridMinorVisible) 'show the grid on the right wall
        Else 'don't show the grid
            Call m_linearScaleYAxis.MinorGridStyle.SetShowAtWall(ChartWallType.Right, False)
        End If
        'set the grid style
        Select Case m_ChartParameters.YAxis.GridMinorStyle
            Case LineStyleTypes.Dash
                m_linearScaleYAxis.MinorGridStyle.LineStyle.Pattern = LinePattern.Dash
            Case LineStyleTypes.DashDot
                m_linearScaleYAxis.MinorGridStyle.LineStyle.Pattern = LinePattern.DashDot
            Case LineStyleTypes.DashDotDot
                m_linearScaleYAxis.MinorGridStyle.LineStyle.Pattern = LinePattern.DashDotDot
            Case LineStyleTypes.Dot
                m_linearScaleYAxis.MinorGridStyle.LineStyle.Pattern = LinePattern.Dot
            Case LineStyleTypes.Solid
                m_linearScaleYAxis.MinorGridStyle.LineStyle.Pattern = LinePattern.Solid
        End Select
        m_linearScaleYAxis.MinorGridStyle.LineStyle.Factor = m_ChartParameters.YAxis.GridMinorStyleFactor
        m_linearScaleYAxis.MinorGridStyle.LineStyle.Color = m_ChartParameters.YAxis.GridMinorColor
        m_linearScaleYAxis.MinorGridStyle.LineStyle.Width = New NLength(m_ChartParameters.YAxis.GridMinorWidth)
        ' Besides the per-wall flags, a hidden minor grid is also given zero line width.
        If Not m_ChartParameters.YAxis.GridMinorVisible Then m_linearScaleYAxis.MinorGridStyle.LineStyle.Width = New NLength(0) 'don't show the grid

        'set up the ui y axis band
        If m_ChartParameters.YAxis.BandVisible And
           (m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.Absolute Or
            m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.AutoScale Or
            m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges) Then
            ' The stripe is created once and then updated in place, so repeated calls do not stack
            ' stripes on the axis. The band limits are not reordered the way the axis range is.
            If m_YAxisBand Is Nothing Then
                m_YAxisBand = m_Chart.Axis(StandardAxis.PrimaryY).Stripes.Add(m_ChartParameters.YAxis.BandLowLimit, m_ChartParameters.YAxis.BandHighLimit)
            Else
                m_YAxisBand.From = m_ChartParameters.YAxis.BandLowLimit
                m_YAxisBand.To = m_ChartParameters.YAxis.BandHighLimit
            End If
            ' The fill is replaced on every call so colour changes take effect.
            m_YAxisBand.FillStyle = New Nevron.GraphicsCore.NColorFillStyle(m_ChartParameters.YAxis.BandColor)
            'set the wall visible options
            If m_ChartParameters.Walls.BackWallVisible Then
                ' Band visibility on each wall depends only on that wall's visibility, not on
                ' RangeLabelPenNumber as the grids do.
                Call m_YAxisBand.SetShowAtWall(ChartWallType.Back, True)
            Else
                Call m_YAxisBand.SetShowAtWall(ChartWallType.Back, False)
            End If
            If m_ChartParameters.Walls.FrontWallVisible Then
                Call m_YAxisBand.SetShowAtWall(ChartWallType.Front, True)
            Else
                Call m_YAxisBand.SetShowAtWall(ChartWallType.Front, False)
            End If
            If m_ChartParameters.Walls.LeftWallVisible Then
                Call m_YAxisBand.SetShowAtWall(ChartWallType.Left, True)
            Else
                Call m_YAxisBand.SetShowAtWall(ChartWallType.Left, False)
            End If
            If m_ChartParameters.Walls.RightWallVisible Then
                Call m_YAxisBand.SetShowAtWall(ChartWallType.Right, True)
            Else
                Call m_YAxisBand.SetShowAtWall(ChartWallType.Right, False)
            End If
        Else 'remove the band
            If Not m_YAxisBand Is Nothing Then m_Chart.Axis(StandardAxis.PrimaryY).Stripes.Remove(m_YAxisBand)
            ' Clearing the reference makes the next call that enables the band add a new stripe
            ' instead of updating the removed one.
            m_YAxisBand = Nothing
        End If

        If RefreshChart Then m_ChartControl.Refresh()
    End Sub

#End Region

End Class
