' Applies the appearance settings held in m_ChartParameters to the Nevron chart: the header label,
' the legend, the chart walls, the high and low limit lines, and how missing data points are
' drawn. Each setup method reads one group of settings and writes it onto chart objects held in
' fields (m_HeaderObject, m_Legend, m_Chart, m_constantLineHighLimit, m_constantLineLowLimit). It
' refreshes m_ChartControl only when its RefreshChart argument is True, so a caller can run
' several setups and refresh once at the end. The legend, limit and missing-data methods take
' their pens from m_LoadTrendDataPens while m_InLoadTrendDataMode is set, and from
' m_ChartParameters.Pens otherwise. The header label and the two primary-axis limit lines are
' created on demand and kept in fields, so calling a method again updates the existing objects
' instead of adding new ones.
Imports System.ComponentModel
Imports Nevron.Chart
Imports Nevron.Chart.WinForm
Imports Nevron.GraphicsCore

Partial Public Class OPCTrendControl
    Inherits System.Windows.Forms.UserControl


#Region "New Chart Version"

#Region "Declarations"

#End Region

#Region "Chart Setup"

    Private Sub ChartSetupHeader(ByVal RefreshChart As Boolean)
        If m_HeaderObject Is Nothing Then
            If m_ChartParameters.Header.Text <> "" Then
                m_HeaderObject = m_ChartControl.Labels.AddHeader(m_ChartParameters.Header.Text)
                m_HeaderObject.TextStyle.FontStyle = New NFontStyle(m_ChartParameters.Header.Font)
                m_HeaderObject.TextStyle.FillStyle = New NColorFillStyle(m_ChartParameters.Header.TextColor)
            End If
        Else
            ' The text is assigned even when it is empty, so clearing the setting blanks the
            ' existing label without removing it. The font and colour are then reapplied only when
            ' there is text to show.
            m_HeaderObject.Text = m_ChartParameters.Header.Text
            If m_ChartParameters.Header.Text <> "" Then
                m_HeaderObject.TextStyle.FontStyle = New NFontStyle(m_ChartParameters.Header.Font)
                m_HeaderObject.TextStyle.FillStyle = New NColorFillStyle(m_ChartParameters.Header.TextColor)
            End If
        End If

        ' The refresh is optional so that a full chart setup can repaint just once instead of
        ' after every step.
        If RefreshChart Then
            m_ChartControl.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the legend from scratch on every call. It first adds a timestamp cell, then one
    ''' cell for each pen in pen order, so the legend item index is the pen index plus one.
    ''' </summary>
    Private Sub ChartSetupLegend(ByVal RefreshChart As Boolean)
        ' Clearing first keeps repeated calls from piling up duplicate cells.
        m_Legend.Data.Items.Clear()
        ' The legend is enabled only when Visible is set and at least one content flag is on. For
        ' example, Visible True with all five Show flags False gives LegendMode.Disabled. The
        ' cells below are still built in either case.
        If (m_ChartParameters.Legend.ShowLines Or m_ChartParameters.Legend.ShowTagNames Or m_ChartParameters.Legend.ShowDescriptions Or m_ChartParameters.Legend.ShowUnits Or m_ChartParameters.Legend.ShowValues) And m_ChartParameters.Legend.Visible Then
            m_Legend.Mode = Nevron.Chart.LegendMode.Manual
            ' Uses a square marker, with MarkerSize as both width and height.
            m_Legend.Data.MarkSize = New NSizeL(m_ChartParameters.Legend.MarkerSize, m_ChartParameters.Legend.MarkerSize)
            m_Legend.Data.RowCount = m_ChartParameters.Legend.RowCount
            m_Legend.Data.ColCount = m_ChartParameters.Legend.ColumnCount
            ' Fit bounds let the legend size itself to its content rather than to fixed bounds.
            m_Legend.BoundsMode = Nevron.GraphicsCore.BoundsMode.Fit
            ' Maps each position option to the matching predefined Nevron style. A value not
            ' listed here leaves the legend's current style as it is.
            Select Case m_ChartParameters.Legend.Position
                Case LegendPositionTypes.Bottom
                    m_Legend.SetPredefinedLegendStyle(Nevron.Chart.PredefinedLegendStyle.Bottom)
                Case LegendPositionTypes.BottomLeft
                    m_Legend.SetPredefinedLegendStyle(Nevron.Chart.PredefinedLegendStyle.BottomLeft)
                Case LegendPositionTypes.BottomRight
                    m_Legend.SetPredefinedLegendStyle(Nevron.Chart.PredefinedLegendStyle.BottomRight)
                Case LegendPositionTypes.Left
                    m_Legend.SetPredefinedLegendStyle(Nevron.Chart.PredefinedLegendStyle.Left)
                Case LegendPositionTypes.Right
                    m_Legend.SetPredefinedLegendStyle(Nevron.Chart.PredefinedLegendStyle.Right)
                Case LegendPositionTypes.Top
                    m_Legend.SetPredefinedLegendStyle(Nevron.Chart.PredefinedLegendStyle.Top)
                Case LegendPositionTypes.TopLeft
                    m_Legend.SetPredefinedLegendStyle(Nevron.Chart.PredefinedLegendStyle.TopLeft)
                Case LegendPositionTypes.TopRight
                    m_Legend.SetPredefinedLegendStyle(Nevron.Chart.PredefinedLegendStyle.TopRight)
            End Select
            ' Decides how RowCount and ColCount above are read. A fixed mode holds that count and
            ' lets the other dimension grow. An only mode grows in just that direction. An
            ' unlisted value keeps the previous expand mode.
            Select Case m_ChartParameters.Legend.RowsAndColumns
                Case LegendRowsAndColumnsTypes.ColumnsFixed
                    m_Legend.Data.ExpandMode = Nevron.Chart.LegendExpandMode.ColsFixed
                Case LegendRowsAndColumnsTypes.ColumnsOnly
                    m_Legend.Data.ExpandMode = Nevron.Chart.LegendExpandMode.ColsOnly
                Case LegendRowsAndColumnsTypes.RowsFixed
                    m_Legend.Data.ExpandMode = Nevron.Chart.LegendExpandMode.RowsFixed
                Case LegendRowsAndColumnsTypes.RowsOnly
                    m_Legend.Data.ExpandMode = Nevron.Chart.LegendExpandMode.RowsOnly
            End Select
        Else
            m_Legend.Mode = Nevron.Chart.LegendMode.Disabled
        End If

        ' The back plane is styled whether or not the legend is enabled. When it is hidden, the
        ' existing fill is kept but made fully transparent instead of being replaced.
        If m_ChartParameters.Legend.BackPlaneVisible Then
            m_Legend.FillStyle = New NColorFillStyle(m_ChartParameters.Legend.BackPlaneColor)
            m_Legend.FillStyle.SetTransparencyPercent(0)
        Else
            m_Legend.FillStyle.SetTransparencyPercent(100)
        End If

        ' The first cell is a text-only row with no marker shape and a zero-width mark line, so it
        ' takes no pen styling.
        Dim cell As New NLegendItemCellData

        ' Shows the current local time in the X axis DateTimeFormat. The time is taken once per
        ' call, so it reflects when the legend was last rebuilt.
        Dim DescriptionString As String = Now.ToString(m_ChartParameters.XAxis.DateTimeFormat)
        cell.Text = DescriptionString
        cell.MarkLineStyle.Width = New NLength(0)
        cell.MarkShape = Nevron.Chart.LegendMarkShape.None
        cell.TextStyle.FontStyle = New NFontStyle(m_ChartParameters.Legend.Font)
        cell.TextStyle.FillStyle = New NColorFillStyle(m_ChartParameters.Legend.TextColor)
        m_Legend.Data.Items.Add(cell)

        ' The pen source must match the one used for the chart series, so that legend cell j+1
        ' describes the same pen as series j.
        Dim PenCount As Integer
        If m_InLoadTrendDataMode Then
            PenCount = m_LoadTrendDataPens.GetLength(0)
        Else
            PenCount = m_ChartParameters.Pens.GetLength(0)
        End If

        If PenCount > 0 Then
            Dim mypen As ClassPen
            For j As Integer = 0 To PenCount - 1
                If m_InLoadTrendDataMode Then
                    mypen = m_LoadTrendDataPens(j)
                Else
                    mypen = m_ChartParameters.Pens(j)
                End If

                cell = New NLegendItemCellData()
                ' The text joins the enabled parts in the order tag, description, value, units,
                ' adding a space before each part that follows text. For example, tag "T1",
                ' description "Temp" and units "C" with values off give "T1 Temp C". With values
                ' on and LegendValueFormat "{0:F2}", they give "T1 Temp 0.00 C".
                DescriptionString = ""
                If m_ChartParameters.Legend.ShowTagNames Then
                    DescriptionString = mypen.TagPath
                End If
                If m_ChartParameters.Legend.ShowDescriptions Then
                    If DescriptionString.Length > 0 Then DescriptionString &= " "
                    DescriptionString &= mypen.Description
                End If
                If m_ChartParameters.Legend.ShowValues Then
                    If DescriptionString.Length > 0 Then DescriptionString &= " "
                    ' With an empty LegendValueFormat a single space is appended instead. For
                    ' example, "T1 Temp" with values and units on becomes "T1 Temp   C", with
                    ' three spaces.
                    If mypen.LegendValueFormat = "" Then
                        DescriptionString &= " "
                    Else
                        ' LegendValueFormat is used as a composite format string with the number
                        ' zero as argument. A format with no placeholder is returned as literal
                        ' text, and one with unbalanced braces makes String.Format throw a
                        ' FormatException.
                        DescriptionString &= String.Format(mypen.LegendValueFormat, 0)
                    End If
                End If
                If m_ChartParameters.Legend.ShowUnits Then
                    If DescriptionString.Length > 0 Then DescriptionString &= " "
                    DescriptionString &= mypen.Units
                End If
                cell.Text = DescriptionString

                ' The mark line copies the pen's border width, dash factor, colour and pattern, so
                ' the legend sample looks like the plotted line. An unlisted border style leaves
                ' the default pattern.
                cell.MarkLineStyle.Width = New NLength(mypen.LineBorderWidth)
                cell.MarkLineStyle.Factor = mypen.LineBorderStyleFactor
                cell.MarkLineStyle.Color = mypen.LineBorderColor
                Select Case mypen.LineBorderStyle
                    Case ClassPen.LineBorderStyleTypes.Solid
                        cell.MarkLineStyle.Pattern = Nevron.GraphicsCore.LinePattern.Solid

                    Case ClassPen.LineBorderStyleTypes.Dash
                        cell.MarkLineStyle.Pattern = Nevron.GraphicsCore.LinePattern.Dash

                    Case ClassPen.LineBorderStyleTypes.DashDot
                        cell.MarkLineStyle.Pattern = Nevron.GraphicsCore.LinePattern.DashDot

                    Case ClassPen.LineBorderStyleTypes.DashDotDot
                        cell.MarkLineStyle.Pattern = Nevron.GraphicsCore.LinePattern.DashDotDot

                    Case ClassPen.LineBorderStyleTypes.Dot
                        cell.MarkLineStyle.Pattern = Nevron.GraphicsCore.LinePattern.Dot
                End Select

                ' Maps the 3D marker shapes to the nearest flat legend shape. Bar becomes
                ' Rectangle; Cone and Pyramid become Triangle; InvertedCone and InvertedPyramid
                ' become InvertedTriangle; Cylinder, Sphere and Ellipse become Ellipse. An
                ' unlisted value keeps the new cell's default shape.
                Select Case mypen.MarkerStyle
                    Case ClassPen.MarkerStyleTypes.None
                        cell.MarkShape = Nevron.Chart.LegendMarkShape.None
                    Case ClassPen.MarkerStyleTypes.Bar
                        cell.MarkShape = Nevron.Chart.LegendMarkShape.Rectangle
                    Case ClassPen.MarkerStyleTypes.Cone
                        cell.MarkShape = Nevron.Chart.LegendMarkShape.Triangle
                    Case ClassPen.MarkerStyleTypes.Cross
                        cell.MarkShape = Nevron.Chart.LegendMarkShape.Cross
                    Case ClassPen.MarkerStyleTypes.Cylinder
                        cell.MarkShape = Nevron.Chart.LegendMarkShape.Ellipse
                    Case ClassPen.MarkerStyleTypes.DiagnolCross
                        cell.MarkShape = Nevron.Chart.LegendMarkShape.DiagonalCross
                    Case ClassPen.MarkerStyleTypes.Ellipse
                        cell.MarkShape = Nevron.Chart.LegendMarkShape.Ellipse
                    Case ClassPen.MarkerStyleTypes.InvertedCone
                        cell.MarkShape = Nevron.Chart.LegendMarkShape.InvertedTriangle
                    Case ClassPen.MarkerStyleTypes.InvertedPyramid
                        cell.MarkShape = Nevron.Chart.LegendMarkShape.InvertedTriangle
                    Case ClassPen.MarkerStyleTypes.Pyramid
                        cell.MarkShape = Nevron.Chart.LegendMarkShape.Triangle
                    Case ClassPen.MarkerStyleTypes.Sphere
                        cell.MarkShape = Nevron.Chart.LegendMarkShape.Ellipse
                    Case ClassPen.MarkerStyleTypes.Star
                        cell.MarkShape = Nevron.Chart.LegendMarkShape.Star
                End Select


                ' The marker fill uses the pen's marker colour, while the line above uses its
                ' border colour, so the two can differ within one cell.
                cell.MarkFillStyle = New NColorFillStyle(mypen.MarkerFillColor)

                cell.TextStyle.FontStyle = New NFontStyle(m_ChartParameters.Legend.Font)
                cell.TextStyle.FillStyle = New NColorFillStyle(m_ChartParameters.Legend.TextColor)

                ' This check comes after the shape and line mapping so it overrides both. With
                ' ShowLines off, every pen cell shows text only, whatever its marker or border
                ' settings.
                If Not m_ChartParameters.Legend.ShowLines Then
                    cell.MarkShape = Nevron.Chart.LegendMarkShape.None
                    cell.MarkLineStyle.Width = New NLength(0)
                End If

                m_Legend.Data.Items.Add(cell)
            Next
        End If

        If RefreshChart Then m_ChartControl.Refresh()
    End Sub

    ''' <summary>
    ''' Sets the fill colour and visibility of the back, front, floor, left and right walls straight
    ''' from the settings. Nothing is cached, so each call fully restates all five walls.
    ''' </summary>
    Private Sub ChartSetupWalls(ByVal RefreshChart As Boolean)
        m_Chart.Wall(ChartWallType.Back).FillStyle = New NColorFillStyle(m_ChartParameters.Walls.BackWallColor)
        m_Chart.Wall(ChartWallType.Front).FillStyle = New NColorFillStyle(m_ChartParameters.Walls.FrontWallColor)
        m_Chart.Wall(ChartWallType.Floor).FillStyle = New NColorFillStyle(m_ChartParameters.Walls.FloorColor)
        m_Chart.Wall(ChartWallType.Left).FillStyle = New NColorFillStyle(m_ChartParameters.Walls.LeftWallColor)
        m_Chart.Wall(ChartWallType.Right).FillStyle = New NColorFillStyle(m_ChartParameters.Walls.RightWallColor)
        m_Chart.Wall(ChartWallType.Back).Visible = m_ChartParameters.Walls.BackWallVisible
        m_Chart.Wall(ChartWallType.Front).Visible = m_ChartParameters.Walls.FrontWallVisible
        m_Chart.Wall(ChartWallType.Floor).Visible = m_ChartParameters.Walls.FloorVisible
        m_Chart.Wall(ChartWallType.Left).Visible = m_ChartParameters.Walls.LeftWallVisible
        m_Chart.Wall(ChartWallType.Right).Visible = m_ChartParameters.Walls.RightWallVisible
        If RefreshChart Then m_ChartControl.Refresh()
    End Sub

    ''' <summary>
    ''' Keeps at most one high-limit line and one low-limit line on the primary Y axis, stored in
    ''' fields so that turning a limit off removes the same object that was added. In
    ''' PercentOfPenRanges scale mode it also rebuilds matching limit lines on each pen's own axis.
    ''' </summary>
    Private Sub ChartSetupLimits(ByVal RefreshChart As Boolean)
        Dim j As Integer
        Dim mypen As ClassPen
        Dim cAxis As Nevron.Chart.NAxis
        Dim constLine As NAxisConstLine
        If m_ChartParameters.Limits.HighLimitVisible Then

            ' The line is created only once and then reused, so calling this again with changed
            ' values restyles it instead of adding a second line.
            If m_constantLineHighLimit Is Nothing Then
                m_constantLineHighLimit = m_Chart.Axis(StandardAxis.PrimaryY).ConstLines.Add()
            End If
            ' Line mode draws a single line at the value, while Plane mode draws a plane at that
            ' value. Any other value keeps the current mode.
            Select Case m_ChartParameters.Limits.HighLimitType
                Case LinePlaneTypes.Line : m_constantLineHighLimit.Mode = ConstLineMode.Line
                Case LinePlaneTypes.Plane : m_constantLineHighLimit.Mode = ConstLineMode.Plane
            End Select
            m_constantLineHighLimit.Value = m_ChartParameters.Limits.HighLimitValue
            m_constantLineHighLimit.FillStyle = New NColorFillStyle(m_ChartParameters.Limits.HighLimitFillColor)

            ' Line style and stroke below follow the same mapping as the legend; an unlisted style
            ' keeps the previous pattern.
            Select Case m_ChartParameters.Limits.HighLimitLineStyle
                Case LineStyleTypes.Dash : m_constantLineHighLimit.StrokeStyle.Pattern = Nevron.GraphicsCore.LinePattern.Dash
                Case LineStyleTypes.DashDot : m_constantLineHighLimit.StrokeStyle.Pattern = Nevron.GraphicsCore.LinePattern.DashDot
                Case LineStyleTypes.DashDotDot : m_constantLineHighLimit.StrokeStyle.Pattern = Nevron.GraphicsCore.LinePattern.DashDotDot
                Case LineStyleTypes.Dot : m_constantLineHighLimit.StrokeStyle.Pattern = Nevron.GraphicsCore.LinePattern.Dot
                Case LineStyleTypes.Solid : m_constantLineHighLimit.StrokeStyle.Pattern = Nevron.GraphicsCore.LinePattern.Solid
            End Select
            m_constantLineHighLimit.StrokeStyle.Factor = m_ChartParameters.Limits.HighLimitLineStyleFactor
            m_constantLineHighLimit.StrokeStyle.Color = m_ChartParameters.Limits.HighLimitLineColor
            m_constantLineHighLimit.StrokeStyle.Width = New NLength(m_ChartParameters.Limits.HighLimitLineWidth)

        Else
            ' Any exception from the removal is ignored, and the field is cleared anyway. The next
            ' call with the limit visible then always creates a fresh line.
            If Not m_constantLineHighLimit Is Nothing Then
                Try
                    m_Chart.Axis(StandardAxis.PrimaryY).ConstLines.Remove(m_constantLineHighLimit)
                Catch ex As Exception

                End Try
                m_constantLineHighLimit = Nothing
            End If
        End If

        ' Handles the low limit the same way as the high limit, with its own field, value and
        ' styles.
        If m_ChartParameters.Limits.LowLimitVisible Then
            If m_constantLineLowLimit Is Nothing Then
                m_constantLineLowLimit = m_Chart.Axis(StandardAxis.PrimaryY).ConstLines.Add()
            End If
            Select Case m_ChartParameters.Limits.LowLimitType
                Case LinePlaneTypes.Line : m_constantLineLowLimit.Mode = ConstLineMode.Line
                Case LinePlaneTypes.Plane : m_constantLineLowLimit.Mode = ConstLineMode.Plane
            End Select
            m_constantLineLowLimit.Value = m_ChartParameters.Limits.LowLimitValue
            m_constantLineLowLimit.FillStyle = New NColorFillStyle(m_ChartParameters.Limits.LowLimitFillColor)
            Select Case m_ChartParameters.Limits.LowLimitLineStyle
                Case LineStyleTypes.Dash : m_constantLineLowLimit.StrokeStyle.Pattern = Nevron.GraphicsCore.LinePattern.Dash
                Case LineStyleTypes.DashDot : m_constantLineLowLimit.StrokeStyle.Pattern = Nevron.GraphicsCore.LinePattern.DashDot
                Case LineStyleTypes.DashDotDot : m_constantLineLowLimit.StrokeStyle.Pattern = Nevron.GraphicsCore.LinePattern.DashDotDot
                Case LineStyleTypes.Dot : m_constantLineLowLimit.StrokeStyle.Pattern = Nevron.GraphicsCore.LinePattern.Dot
                Case LineStyleTypes.Solid : m_constantLineLowLimit.StrokeStyle.Pattern = Nevron.GraphicsCore.LinePattern.Solid
            End Select
            m_constantLineLowLimit.StrokeStyle.Factor = m_ChartParameters.Limits.LowLimitLineStyleFactor
            m_constantLineLowLimit.StrokeStyle.Color = m_ChartParameters.Limits.LowLimitLineColor
            m_constantLineLowLimit.StrokeStyle.Width = New NLength(m_ChartParameters.Limits.LowLimitLineWidth)
        Else
            If Not m_constantLineLowLimit Is Nothing Then
                Try
                    m_Chart.Axis(StandardAxis.PrimaryY).ConstLines.Remove(m_constantLineLowLimit)
                Catch ex As Exception

                End Try
                m_constantLineLowLimit = Nothing
            End If
        End If

        ' The per-pen axis lines below are resolved through the same pen source as the legend and
        ' series.
        Dim PenCount As Integer
        If m_InLoadTrendDataMode Then
            PenCount = m_LoadTrendDataPens.GetLength(0)
        Else
            PenCount = m_ChartParameters.Pens.GetLength(0)
        End If

        ' In percent-of-range mode each pen is plotted against its own custom axis, so the
        ' primary-axis lines alone would not appear on those scales. The same limit values are
        ' applied unchanged to every pen axis.
        If m_ChartParameters.YAxis.ScaleMode = YAxisScaleModeTypes.PercentOfPenRanges Then
            For j = 0 To PenCount - 1
                If m_InLoadTrendDataMode Then
                    mypen = m_LoadTrendDataPens(j)
                Else
                    mypen = m_ChartParameters.Pens(j)
                End If
                ' A pen whose CustomAxisId does not resolve to an axis is skipped silently.
                cAxis = m_Chart.Axes.GetAxis(mypen.CustomAxisId)
                If Not cAxis Is Nothing Then
                    ' Clearing the axis's lines first means the per-pen lines are replaced on each
                    ' call and never accumulate. Any other constant lines on that axis are removed
                    ' as well.
                    cAxis.ConstLines.Clear()
                    ' A limit that is turned off is simply not re-added after the clear, so it
                    ' disappears from this axis.
                    If m_ChartParameters.Limits.HighLimitVisible Then
                        constLine = cAxis.ConstLines.Add()
                        Select Case m_ChartParameters.Limits.HighLimitType
                            Case LinePlaneTypes.Line : constLine.Mode = ConstLineMode.Line
                            Case LinePlaneTypes.Plane : constLine.Mode = ConstLineMode.Plane
                        End Select
                        constLine.Value = m_ChartParameters.Limits.HighLimitValue
                        constLine.FillStyle = New NColorFillStyle(m_ChartParameters.Limits.HighLimitFillColor)
                        Select Case m_ChartParameters.Limits.HighLimitLineStyle
                            Case LineStyleTypes.Dash : constLine.StrokeStyle.Pattern = Nevron.GraphicsCore.LinePattern.Dash
                            Case LineStyleTypes.DashDot : constLine.StrokeStyle.Pattern = Nevron.GraphicsCore.LinePattern.DashDot
                            Case LineStyleTypes.DashDotDot : constLine.StrokeStyle.Pattern = Nevron.GraphicsCore.LinePattern.DashDotDot
                            Case LineStyleTypes.Dot : constLine.StrokeStyle.Pattern = Nevron.GraphicsCore.LinePattern.Dot
                            Case LineStyleTypes.Solid : constLine.StrokeStyle.Pattern = Nevron.GraphicsCore.LinePattern.Solid
                        End Select
                        constLine.StrokeStyle.Factor = m_ChartParameters.Limits.HighLimitLineStyleFactor
                        constLine.StrokeStyle.Color = m_ChartParameters.Limits.HighLimitLineColor
                        constLine.StrokeStyle.Width = New NLength(m_ChartParameters.Limits.HighLimitLineWidth)
                    End If
                    If m_ChartParameters.Limits.LowLimitVisible Then
                        constLine = cAxis.ConstLines.Add()
                        Select Case m_ChartParameters.Limits.LowLimitType
                            Case LinePlaneTypes.Line : constLine.Mode = ConstLineMode.Line
                            Case LinePlaneTypes.Plane : constLine.Mode = ConstLineMode.Plane
                        End Select
                        constLine.Value = m_ChartParameters.Limits.LowLimitValue
                        constLine.FillStyle = New NColorFillStyle(m_ChartParameters.Limits.LowLimitFillColor)
                        Select Case m_ChartParameters.Limits.LowLimitLineStyle
                            Case LineStyleTypes.Dash : constLine.StrokeStyle.Pattern = Nevron.GraphicsCore.LinePattern.Dash
                            Case LineStyleTypes.DashDot : constLine.StrokeStyle.Pattern = Nevron.GraphicsCore.LinePattern.DashDot
                            Case LineStyleTypes.DashDotDot : constLine.StrokeStyle.Pattern = Nevron.GraphicsCore.LinePattern.DashDotDot
                            Case LineStyleTypes.Dot : constLine.StrokeStyle.Pattern = Nevron.GraphicsCore.LinePattern.Dot
                            Case LineStyleTypes.Solid : constLine.StrokeStyle.Pattern = Nevron.GraphicsCore.LinePattern.Solid
                        End Select
                        constLine.StrokeStyle.Factor = m_ChartParameters.Limits.LowLimitLineStyleFactor
                        constLine.StrokeStyle.Color = m_ChartParameters.Limits.LowLimitLineColor
                        constLine.StrokeStyle.Width = New NLength(m_ChartParameters.Limits.LowLimitLineWidth)
                    End If
                End If
            Next
        End If
        If RefreshChart Then m_ChartControl.Refresh()
    End Sub

    ''' <summary>
    ''' Works in two passes. The first styles how empty points look on series 0 to PenCount-1,
    ''' taking series i as the series for pen i. The second sets how empty values are filled on
    ''' every Y value data series of every series in the chart.
    ''' </summary>
    Private Sub ChartSetupMissingDataAppearance(ByVal RefreshChart As Boolean)
        Dim i As Integer
        Dim mySeries As NLineSeries
        Dim dataSeries As Nevron.Chart.NDataSeries
        Dim dataSeriesList As Nevron.Chart.NDataSeriesCollection
        Dim PenCount As Integer
        If m_InLoadTrendDataMode Then
            PenCount = m_LoadTrendDataPens.GetLength(0)
        Else
            PenCount = m_ChartParameters.Pens.GetLength(0)
        End If
        Dim chartSeries As Nevron.Chart.NSeries
        For i = 0 To PenCount - 1
            ' The result is held as an NLineSeries, so each of the first PenCount series is
            ' expected to be a line series.
            mySeries = m_Chart.Series(i)
            If Not mySeries Is Nothing Then
                ' Colour, dash factor, pattern and width style the line drawn across a gap. They
                ' matter only when the appearance mode below is DifferentAppearance.
                mySeries.EmptyDataPointsAppearance.BorderStyle.Color = m_ChartParameters.MissingDataAppearance.LineColor
                mySeries.EmptyDataPointsAppearance.BorderStyle.Factor = m_ChartParameters.MissingDataAppearance.LineStyleFactor
                Select Case m_ChartParameters.MissingDataAppearance.LineStyle
                    Case LineStyleTypes.Dash : mySeries.EmptyDataPointsAppearance.BorderStyle.Pattern = Nevron.GraphicsCore.LinePattern.Dash
                    Case LineStyleTypes.DashDot : mySeries.EmptyDataPointsAppearance.BorderStyle.Pattern = Nevron.GraphicsCore.LinePattern.DashDot
                    Case LineStyleTypes.DashDotDot : mySeries.EmptyDataPointsAppearance.BorderStyle.Pattern = Nevron.GraphicsCore.LinePattern.DashDotDot
                    Case LineStyleTypes.Dot : mySeries.EmptyDataPointsAppearance.BorderStyle.Pattern = Nevron.GraphicsCore.LinePattern.Dot
                    Case LineStyleTypes.Solid : mySeries.EmptyDataPointsAppearance.BorderStyle.Pattern = Nevron.GraphicsCore.LinePattern.Solid
                End Select
                mySeries.EmptyDataPointsAppearance.BorderStyle.Width = New NLength(m_ChartParameters.MissingDataAppearance.LineWidth)
                mySeries.EmptyDataPointsAppearance.FillStyle = New NColorFillStyle(m_ChartParameters.MissingDataAppearance.FillColor)
                ' Markers are always hidden on empty points, so no marker is drawn at a value that
                ' was never recorded.
                mySeries.EmptyDataPointsAppearance.MarkerStyle.Visible = False
                ' DifferentAppearance draws gaps with the missing-data style above, while
                ' NormalData draws them like ordinary data. An unlisted value leaves the mode
                ' unchanged.
                Select Case m_ChartParameters.MissingDataAppearance.Type
                    Case MissingDataAppearanceTypes.DifferentAppearance : mySeries.EmptyDataPointsAppearance.AppearanceMode = Nevron.Chart.EmptyDataPointsAppearanceMode.DifferentAppearance
                    Case MissingDataAppearanceTypes.NormalData : mySeries.EmptyDataPointsAppearance.AppearanceMode = Nevron.Chart.EmptyDataPointsAppearanceMode.NormalAppearance
                End Select
            End If
        Next
        ' This pass covers all series in the chart, not only the first PenCount, so any extra
        ' series also follow the Average or Skip rule.
        If m_Chart.Series.Count > 0 Then
            For Each chartSeries In m_Chart.Series
                ' Collects the series' Y value data series, which are the ones whose empty entries
                ' need a value rule.
                dataSeriesList = chartSeries.GetDataSeries(Nevron.Chart.DataSeriesMask.AllYDataSeries, Nevron.Chart.DataSeriesMask.Value, False)
                If dataSeriesList.Count > 0 Then
                    For Each dataSeries In dataSeriesList
                        ' Average fills an empty point from its neighbours, so the line stays
                        ' continuous. Skip leaves the point out, so the line breaks. An unlisted
                        ' value keeps the current mode.
                        Select Case m_ChartParameters.MissingDataAppearance.Values
                            Case MissingDataValueTypes.Average
                                dataSeries.EmptyDataPoints.ValueMode = Nevron.Chart.EmptyDataPointsValueMode.Average
                            Case MissingDataValueTypes.Skip
                                dataSeries.EmptyDataPoints.ValueMode = Nevron.Chart.EmptyDataPointsValueMode.Skip
                        End Select
                    Next
                End If
            Next
        End If
        ' The refresh is optional here too, so a caller running several setups in a row can
        ' repaint just once at the end.
        If RefreshChart Then m_ChartControl.Refresh()
    End Sub

#End Region

#End Region

End Class
