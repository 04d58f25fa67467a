' Charts performance data for models against motor control voltage, one chart per tab, and exports
' those charts as a multi-page PDF with a linked index page. Showing a tab points the shared CHRT
' field at that tab's chart and calls FILL_CHART, which turns the rows of values into one smoothed
' series per model and colours each series by coil type. The chart's PostPaint handler then stores
' the pixel positions of labels, grid lines and every series point in form fields, and writes each
' model name along its curve. PDF export selects the tabs one at a time, waits for that repaint,
' and redraws each page from the stored pixel arrays scaled to centimetres, so the PDF code
' depends on the paint having run first.
Option Compare Text
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms
Imports System
Imports Microsoft
Imports VB = Microsoft.VisualBasic
Imports COILS_AriDataTyp_2012

Imports PdfFileWriter

Public Class Calc_Grid_Chart

    ''' <summary>
    ''' Document built during one export; each click creates a new one, and PDF_chart adds one page
    ''' per chart to it.
    ''' </summary>
    Private PDF_Document As PdfDocument
    Private BookmarkRoot As PdfBookmark
    Private PDF_PageHeight As Double = 8.27 'A4 21.0058 cm
    Private PDF_PageWidth As Double = 11.69 'A4 29.6926 cm
    ''' <summary>
    ''' ChartGraphics of the latest PostPaint, stored on each paint and used by Draw_Text_on_Path
    ''' within that same event.
    ''' </summary>
    Private CH_GRAPH As ChartGraphics

    ''' <summary>
    ''' Titles of the charts written to the PDF. Each title names its page's location marker and is
    ''' also the target of the matching index link; there are 11 slots, filled up to CHART_INDEX.
    ''' </summary>
    Private CHART_NAME(10) As String
    ''' <summary>
    ''' Index of the last filled CHART_NAME slot; each export resets it to -1, meaning none.
    ''' </summary>
    Private CHART_INDEX As Integer
    Private FirstLevelBookmark As PdfBookmark
    Private FirstLevelYPos As Double
    Private PDF_ArialBold As PdfFont
    Private PDF_ArialBoldItalic As PdfFont
    Private Pdf_Font_Size As Single = 12
    ''' <summary>
    ''' Page and contents of the chart page being written; PDF_Draw_Text_on_Path draws into
    ''' Contents, so it must run after PDF_chart has set them.
    ''' </summary>
    Private Contents As PdfContents
    Private Page As PdfPage

    ''' <summary>
    ''' PDF_SCALE converts chart pixels to centimetres on the page; PDF_chart sets it before drawing
    ''' and PDF_Draw_Text_on_Path reuses it.
    ''' </summary>
    Private PDF_SCALE, PDF_PageHeight_cm, PDF_PageWidth_cm As Double
    Private PDF_margin_cm_min As Single
    Private PDF_margin_x_cm, PDF_margin_y_cm As Single
    Private PDF_FileName As String

    ''' <summary>
    ''' Chart area and inner plot rectangles stored by PostPaint, in chart percent and in pixels;
    ''' PDF_chart scales the pixel versions to draw the frames and grid extents.
    ''' </summary>
    Private Chart_Area_Bounds_Perc As RectangleF
    Private Chart_Area_Bounds_Pix As RectangleF
    Private Plot_Bounds_in_Chart_Area_Perc As RectangleF
    Private Plot_Bounds_Pix As RectangleF
    Private AxisX_min_pix, AxisX_max_pix As Single
    Private AxisY_min_pix, AxisY_max_pix As Single

    ''' <summary>
    ''' Pixel coordinates of every point of each series, indexed by series and then by point. It has
    ''' 31 series slots, and PostPaint fills each slot when its series paints; both text-on-path
    ''' routines and the PDF polylines read it.
    ''' </summary>
    Private Data_Points_pix As PointF()() = New PointF(30)() {}
    ''' <summary>
    ''' Pixel positions of the major grid lines (grid_*), minor grid lines (grid2_*) and axis
    ''' labels, each with its count; PostPaint stores them for the PDF export.
    ''' </summary>
    Private grid_x_pix() As Single
    Private gridx_count As Integer
    Private grid_y_pix() As Single
    Private gridy_count As Integer
    Private grid2_x_pix() As Single
    Private grid2x_count As Integer
    Private grid2_y_pix() As Single
    Private grid2y_count As Integer
    Private lbl_x_pix() As Single
    Private lbl_x_count As Integer
    Private intv_lblx As Single
    Private lbl_y_pix() As Single
    Private lbl_y_count As Integer
    Private intv_lbly As Single
    Private PlotPosition As ElementPosition
    Private loaded As Boolean = False
    Private CHRT As Chart
    ''' <summary>
    ''' Distinct coil types in the order first seen. A type's position in this list chooses its
    ''' curve colour and label placement; the list is not cleared between refills, so that order
    ''' persists.
    ''' </summary>
    Private coil_Types As New List(Of Short)
    ''' <summary>
    ''' Coil type of each series by series index, set where FILL_CHART starts the series.
    ''' </summary>
    Private coil_Type_of_curve(30) As Integer
    ''' <summary>
    ''' Label text, above/below flag and starting point index for each series. PostPaint chooses
    ''' them, and the PDF export reuses them so the PDF labels match the screen.
    ''' </summary>
    Private Legend(30) As String
    Private Legend_Above(30) As Boolean
    Private Legend_Start(30) As Integer

    ''' <summary>
    ''' Turns on key preview so Escape reaches Me_KeyDown, and switches the tab headers to owner
    ''' drawing for TabControl1_DrawItem. It also removes the tabs that don't apply to the current
    ''' QualiFun: Raff drops heating, Risc drops cooling and sensible, and every other kind keeps
    ''' all tabs.
    ''' </summary>
    Private Sub _Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        KeyPreview = True
        Call SetFormIcon(Me)
        TabControl1.DrawMode = TabDrawMode.OwnerDrawFixed
        Dim RAFF_RISC As QualiFun = inp(ActualPos).QualiFun
        Select Case RAFF_RISC
            Case QualiFun.Raff
                Me.TabControl1.TabPages.Remove(Me.Page_Heating_W)
            Case QualiFun.Risc
                Me.TabControl1.TabPages.Remove(Me.Page_Cooling_W)
                Me.TabControl1.TabPages.Remove(Me.Page_Sensible_W)
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds the current CHRT from scratch: it resets the area and axes, collects the coil
    ''' types, and splits the rows of values into one series per consecutive model name. Each series
    ''' is then smoothed through a spline and coloured by its coil type. An exception is shown in a
    ''' message box and can leave the chart partly filled.
    ''' </summary>
    Private Sub FILL_CHART()
        Call SetChartParameters()

        Dim dbl_speed, app_dbl As Single
        Dim coil_type As Integer
        Dim App_Cnt As Integer
        Try
            ARI.ErMesg = ""
            CHRT.Annotations.Clear()
            ' This replaces the X title set by Set_CHART_AREAS, so it must stay after
            ' SetChartParameters.
            CHRT.ChartAreas(0).AxisX.Title = "Volt"

            Dim modname As String, I, serie_counter As Integer
            ' Collects the distinct coil types over the primary row range in first-seen order;
            ' Contains skips duplicates, so a refill over the same rows adds nothing.
            For I = ymin To ymax
                coil_type = CoilTypeTab1(I)
                If coil_Types.Contains(CShort(coil_type)) = False Then
                    coil_Types.Add(CShort(coil_type))
                End If
            Next
            ' P holds the raw points of up to 31 series; point_Count is the index of the series
            ' being filled, and -1 means no row has been read yet.
            Dim P(30)() As PointF, point_Count As Integer = -1
            ' A sentinel for the previous model name, so the first row opens a new series unless a
            ' model is literally named this.
            modname = "-*."
            Dim ys, ye As Integer
            Dim ys2, ye2 As Integer
            ' Chooses the primary (ys..ye) and secondary (ys2..ye2) row ranges. Raff and Risc use
            ' ymin..ymax for both, the RaffRisc kinds take y2min..y2max as the secondary range,
            ' and any other kind swaps them so that the primary range is y2min..y2max.
            Select Case inp(ActualPos).QualiFun
                Case QualiFun.Raff, QualiFun.Risc
                    ys = ymin
                    ye = ymax
                    ys2 = ymin
                    ye2 = ymax
                Case QualiFun.RaffRisc, QualiFun.RaffRisc_dm3h
                    ys = ymin
                    ye = ymax
                    ys2 = y2min
                    ye2 = y2max
                Case Else
                    ys2 = ymin
                    ye2 = ymax
                    ys = y2min
                    ye = y2max
            End Select
            Dim s1, s2 As Integer
            s1 = ys
            s2 = ye
            ' Only the heating chart reads the secondary range; every other chart reads the
            ' primary one.
            If CHRT Is CHRT_Cooling_W Then
                s1 = ys
                s2 = ye
            ElseIf CHRT Is CHRT_Sensible_W Then
                s1 = ys
                s2 = ye
            ElseIf CHRT Is CHRT_Heating_W Then
                s1 = ys2
                s2 = ye2
            ElseIf CHRT Is CHRT_Motor_W Then
                s1 = ys
                s2 = ye
            ElseIf CHRT Is CHRT_Lp_dBa Then
                s1 = ys
                s2 = ye
            ElseIf CHRT Is CHRT_Noise_Rating Then
                s1 = ys
                s2 = ye
            ElseIf CHRT Is CHRT_Air_M3h Then
                s1 = ys
                s2 = ye
            End If
            ' Rows must be grouped by model. A new series starts whenever ActualModelName differs
            ' from the previous row's, so a model that appears again after another model gets a
            ' second series.
            For I = s1 To s2
                Dim mod_name As String = values(I).ActualModelName
                If mod_name <> modname Then
                    point_Count += 1
                    App_Cnt = 0
                    modname = mod_name
                    serie_counter = point_Count
                    ' CLEAR_CHART removed all series, so each new model normally appends one here,
                    ' and the series index then equals point_Count.
                    If serie_counter >= CHRT.Series.Count Then Call Add_Series()
                    CHRT.Series(serie_counter).LegendText = mod_name
                    coil_Type_of_curve(serie_counter) = CoilTypeTab1(I)
                End If
                ' X is the speed name converted by DecP; the Y value and axis title below depend
                ' on which chart is being filled.
                dbl_speed = DecP(values(I).SPEED_NAME)

                ' The three watt charts divide Power or PSE by F860; motor watts, noise values and
                ' air flow are plotted as stored. The axis title is set again on every row, with
                ' the same text each time.
                If CHRT Is CHRT_Cooling_W Then
                    app_dbl = values(I).Power / F860
                    CHRT.ChartAreas(0).AxisY.Title = "Watt (total)"
                ElseIf CHRT Is CHRT_Sensible_W Then
                    app_dbl = values(I).PSE / F860
                    CHRT.ChartAreas(0).AxisY.Title = "Watt (sensible)"
                ElseIf CHRT Is CHRT_Heating_W Then
                    app_dbl = values(I).Power / F860
                    CHRT.ChartAreas(0).AxisY.Title = "Watt (heating)"
                ElseIf CHRT Is CHRT_Motor_W Then
                    app_dbl = values(I).MotorW
                    CHRT.ChartAreas(0).AxisY.Title = "Motor Watt"
                ElseIf CHRT Is CHRT_Lp_dBa Then
                    app_dbl = values(I).DBAp
                    CHRT.ChartAreas(0).AxisY.Title = "Lp dB(A)"
                ElseIf CHRT Is CHRT_Noise_Rating Then
                    app_dbl = values(I).NoiseR
                    CHRT.ChartAreas(0).AxisY.Title = "NR"
                ElseIf CHRT Is CHRT_Air_M3h Then
                    app_dbl = values(I).AirFlowM3h
                    CHRT.ChartAreas(0).AxisY.Title = "Air m3/h"
                End If

                App_Cnt += 1

                ' Grows the current series' raw array by one and keeps earlier points in row
                ' order; for example, the third row of a model lands at index 2.
                ReDim Preserve P(point_Count)(App_Cnt - 1)
                P(point_Count)(App_Cnt - 1).X = dbl_speed
                P(point_Count)(App_Cnt - 1).Y = app_dbl
            Next
            'plotto CHRT
            Dim pl As Integer, path_Count As Integer

            ' Each raw series goes through a cardinal spline (AddCurve) and is flattened into line
            ' segments, and the flattened vertices become the plotted points. The chart therefore
            ' shows a smooth line through the measured values instead of straight joins.
            For pl = 0 To CHRT.Series.Count - 1
                Dim gP As New Drawing2D.GraphicsPath
                gP.AddCurve(P(pl))
                Dim X_Mtrx As New Drawing2D.Matrix
                ' A zero translation leaves the points unchanged. Flattening works in data units,
                ' so the 0.05 tolerance applies to volts and to the Y quantity alike.
                X_Mtrx.Translate(0.0F, 0.0F)
                gP.Flatten(X_Mtrx, 0.05F)
                For path_Count = 0 To gP.PathPoints.Length - 1
                    CHRT.Series(pl).Points.AddXY(gP.PathPoints(path_Count).X, gP.PathPoints(path_Count).Y)
                Next
                X_Mtrx.Dispose()
                gP.Dispose()
            Next

            ' Colour comes from the coil type's position in coil_Types: 0 is opaque blue, 1 is
            ' black and 2 is red. Any other position keeps the semi-transparent blue from
            ' Add_Series.
            For pl = 0 To CHRT.Series.Count - 1
                Dim clr As Integer = coil_Types.IndexOf(CShort(coil_Type_of_curve(pl)))
                If clr = 0 Then
                    CHRT.Series(pl).Color = Color.FromArgb(255, 0, 0, 255)
                End If
                If clr = 2 Then
                    CHRT.Series(pl).Color = Color.FromArgb(255, 255, 0, 0)
                End If
                If clr = 1 Then
                    CHRT.Series(pl).Color = Color.FromArgb(255, 0, 0, 0)
                End If
            Next

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Clears everything on CHRT and then builds a fresh default chart area. The order matters,
    ''' because Set_CHART_AREAS only adds an area when none exists.
    ''' </summary>
    Private Sub SetChartParameters()
        Try
            Call CLEAR_CHART()
            Call Set_CHART_AREAS()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Empties the current chart of its series, annotations, titles, legends and areas. No legend
    ''' is added back afterwards, because the model names are drawn along the curves instead.
    ''' </summary>
    Public Sub CLEAR_CHART()
        Try
            For i As Integer = 0 To CHRT.Series.Count - 1
                CHRT.Series(i).Points.Clear()
            Next
            CHRT.Series.Clear()
            CHRT.Annotations.Clear()
            CHRT.Titles.Clear()
            CHRT.Legends.Clear()
            CHRT.ChartAreas.Clear()

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Applies a fixed layout and styling to the first chart area. The area fills the whole control
    ''' and the inner plot is placed in percent of it, which PostPaint relies on when it converts
    ''' percentages to pixels.
    ''' </summary>
    Private Sub Set_CHART_AREAS()
        Try
            CHRT.Visible = True
            If CHRT.ChartAreas.Count = 0 Then CHRT.ChartAreas.Add("default")
            With CHRT.ChartAreas(0)
                .Position.Auto = False
                .Position.X = 0
                .Position.Y = 0
                .Position.Height = 100
                .Position.Width = 100

                'https://msdn.microsoft.com/en-us/library/system.windows.forms.datavisualization.charting.chartarea.innerplotposition(v=vs.110).aspx
                PlotPosition = CHRT.ChartAreas(0).InnerPlotPosition
                PlotPosition.Auto = False
                ' Inner plot in percent of the chart area: X 10, Y 5, width 85 (95 minus 10) and
                ' height 84, so it ends at 95% across and 89% down.
                PlotPosition.X = 10
                PlotPosition.Y = 5
                PlotPosition.Width = 95 - PlotPosition.X
                PlotPosition.Height = 84


                CHRT.AntiAliasing = AntiAliasingStyles.All
                CHRT.TextAntiAliasingQuality = TextAntiAliasingQuality.High
                CHRT.BackColor = Color.White
                CHRT.BorderColor = Color.Black
                CHRT.BorderDashStyle = ChartDashStyle.Solid
                CHRT.BorderWidth = 1

                Dim w, n As Windows.Forms.DataVisualization.Charting.Axis
                w = .AxisX
                n = .AxisY

                w.Title = "% of heat exchanged"
                w.TitleFont = Me.Font
                n.TitleFont = Me.Font
                w.TitleAlignment = StringAlignment.Center
                n.TitleAlignment = StringAlignment.Center

                w.LabelStyle.Enabled = True
                n.LabelStyle.Enabled = True
                w.LabelStyle.Font = Me.Font
                n.LabelStyle.Font = Me.Font
                ' On screen the labels show whole numbers; the PDF export writes them with one
                ' decimal.
                w.LabelStyle.Format = "0"
                n.LabelStyle.Format = "0"
                w.MajorTickMark.Enabled = True
                n.MajorTickMark.Enabled = True
                w.MinorGrid.Enabled = True
                n.MinorGrid.Enabled = True
                ' Both axes get blue dotted grid lines, one pixel wide, for major and minor grids;
                ' PDF_chart reads the major grid colour and width back from these settings.
                w.MajorGrid.LineColor = Color.Blue
                n.MajorGrid.LineColor = Color.Blue
                w.MinorGrid.LineColor = Color.Blue
                n.MinorGrid.LineColor = Color.Blue
                w.MajorTickMark.LineDashStyle = ChartDashStyle.Solid
                n.MajorTickMark.LineDashStyle = ChartDashStyle.Solid
                w.MinorTickMark.LineDashStyle = ChartDashStyle.Solid
                n.MinorTickMark.LineDashStyle = ChartDashStyle.Solid
                w.MajorGrid.LineWidth = 1
                n.MajorGrid.LineWidth = 1
                w.MinorGrid.LineWidth = 1
                n.MinorGrid.LineWidth = 1
                w.MajorGrid.LineDashStyle = ChartDashStyle.Dot
                n.MajorGrid.LineDashStyle = ChartDashStyle.Dot
                w.MinorGrid.LineDashStyle = ChartDashStyle.Dot
                n.MinorGrid.LineDashStyle = ChartDashStyle.Dot
                '------------------------------------------------------------------------------------------X
                'https://msdn.microsoft.com/en-us/library/system.windows.forms.datavisualization.charting.axis(v=vs.110).aspx
                w.IsMarginVisible = False
                '------------------------------------------------------------------------------
                w.LabelStyle.IntervalType = DateTimeIntervalType.Number
                ' The X axis is fixed to 1..10, with a major interval and label step of 1, which
                ' gives ten labels; the Y axis scales automatically.
                w.Maximum = 10
                w.Minimum = 1
                w.Interval = 1
                w.LabelStyle.Interval = 1
            End With
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Appends a line series named CURVE plus its index and tags it with that index. The series
    ''' starts hidden from the legend, with width 2 and semi-transparent blue, and FILL_CHART may
    ''' recolour it.
    ''' </summary>
    Private Sub Add_Series()
        Dim s As Integer = CHRT.Series.Count
        Dim S_name As String = "CURVE" & s
        Dim F1S As Series = CHRT.Series.Add(S_name)
        F1S.ChartType = SeriesChartType.Line
        F1S.Tag = s
        F1S.BorderDashStyle = ChartDashStyle.Solid
        F1S.BorderWidth = 2
        F1S.IsVisibleInLegend = False
        F1S.Color = Color.FromArgb(150, 0, 0, 255)
    End Sub

    ''' <summary>
    ''' Runs after each chart element paints. For the chart itself, it stores the pixel positions of
    ''' axis labels and of major and minor grid lines. For each series, it stores the pixel position
    ''' of every point, chooses where the label goes and draws the model name along the curve.
    ''' PDF_chart later scales these stored positions onto the page.
    ''' </summary>
    Private Sub Chart1_PostPaint(ByVal sender As Object, _
            ByVal e As ChartPaintEventArgs) _
            Handles CHRT_Cooling_W.PostPaint, CHRT_Sensible_W.PostPaint, CHRT_Heating_W.PostPaint,
            CHRT_Motor_W.PostPaint, CHRT_Lp_dBa.PostPaint, CHRT_Noise_Rating.PostPaint, CHRT_Air_M3h.PostPaint
        Try
            Dim ch As System.Windows.Forms.DataVisualization.Charting.Chart
            Dim s As Integer
            ch = e.Chart
            CH_GRAPH = e.ChartGraphics
            If TypeOf (e.ChartElement) Is Chart Then
                'get chart data and find a correction factor for the linear correction factor to be applied to the fonts
                'get the ratio (width) between the chart Area (as defined in the .net window) and The plot area (All screen)


                Dim Chart_Area_Name As String = ch.ChartAreas(0).Name
                Dim axisX As Windows.Forms.DataVisualization.Charting.Axis = ch.ChartAreas(0).AxisX
                Dim axisY As Windows.Forms.DataVisualization.Charting.Axis = ch.ChartAreas(0).AxisY

                ' Axis end positions in pixels, refreshed on every chart-level paint.
                AxisX_min_pix = axisX.ValueToPixelPosition(axisX.Minimum)
                AxisX_max_pix = axisX.ValueToPixelPosition(axisX.Maximum)
                AxisY_min_pix = axisY.ValueToPixelPosition(axisY.Minimum)
                AxisY_max_pix = axisY.ValueToPixelPosition(axisY.Maximum)

                ''----------------------------------------------------------------------------------------------------------
                Chart_Area_Bounds_Perc = ch.ChartAreas(0).Position.ToRectangleF
                Chart_Area_Bounds_Pix = CH_GRAPH.GetAbsoluteRectangle(Chart_Area_Bounds_Perc)
                '------------------------------------------------------------------------------------------------
                Plot_Bounds_in_Chart_Area_Perc = ch.ChartAreas(0).InnerPlotPosition.ToRectangleF
                ' Computes the plot rectangle in pixels from the inner plot percentages. Only the
                ' chart area's size is used, not its offset; this matches because Set_CHART_AREAS
                ' places the area at 0,0.
                Plot_Bounds_Pix.Width = Chart_Area_Bounds_Pix.Width * Plot_Bounds_in_Chart_Area_Perc.Width / 100.0F
                Plot_Bounds_Pix.Height = Chart_Area_Bounds_Pix.Height * Plot_Bounds_in_Chart_Area_Perc.Height / 100.0F
                Plot_Bounds_Pix.X = Chart_Area_Bounds_Pix.Width * Plot_Bounds_in_Chart_Area_Perc.X / 100.0F
                Plot_Bounds_Pix.Y = Chart_Area_Bounds_Pix.Height * Plot_Bounds_in_Chart_Area_Perc.Y / 100.0F
                '------------------------------------------------------------------------------------------Y
                'get Axis label interval for define thr right grid interval in the main grid
                intv_lblx = axisX.LabelStyle.Interval 'n1
                intv_lbly = axisY.LabelStyle.Interval  'n2
                'get Axis labels direction angle
                Dim Angle_X As Single = axisX.LabelStyle.Angle 'ang1
                Dim Angle_Y As Single = axisY.LabelStyle.Angle ' ang2
                'get Axis labels font

                Dim FNT_X = axisX.LabelStyle.Font 'f1
                Dim FNT_Y = axisY.LabelStyle.Font '  f2
                ' Label count comes from the axis span divided by the label interval, plus one.
                ' For 1..10 with interval 1 that is 9 / 1 + 1 = 10 labels, at 1, 2, ... 10. The
                ' Double result is rounded when it is stored in the Integer.
                lbl_x_count = Math.Abs((axisX.Minimum - axisX.Maximum) / intv_lblx) + 1
                ReDim lbl_x_pix(lbl_x_count - 1)
                Dim point_Axis As New PointF
                For l = 0 To lbl_x_count - 1
                    ' GetPositionFromAxis gives a position in chart percent and GetAbsolutePoint
                    ' turns it into pixels; the other coordinate is a dummy 0.
                    point_Axis.X = CH_GRAPH.GetPositionFromAxis(Chart_Area_Name, AxisName.X, axisX.Minimum + l * intv_lblx)
                    point_Axis.Y = 0
                    lbl_x_pix(l) = CH_GRAPH.GetAbsolutePoint(point_Axis).X
                Next
                ' Y label positions are computed only when both Y limits are numbers.
                If Not (Double.IsNaN(axisY.Minimum) Or Double.IsNaN(axisY.Maximum)) Then
                    lbl_y_count = Math.Floor(Math.Abs((axisY.Minimum - axisY.Maximum) / intv_lbly) + 1)
                    ReDim lbl_y_pix(lbl_y_count - 1)
                    For l = 0 To lbl_y_count - 1
                        point_Axis.X = 0
                        point_Axis.Y = CH_GRAPH.GetPositionFromAxis(Chart_Area_Name, AxisName.Y, axisY.Minimum + l * intv_lbly)
                        lbl_y_pix(l) = CH_GRAPH.GetAbsolutePoint(point_Axis).Y
                    Next
                End If
                '--------------------------------------------------------------------------------------------X
                'get axis grids spacing that will be used as a coordinate for grid X,Y
                Dim gridX, Grid_Spaces_X As Windows.Forms.DataVisualization.Charting.Grid
                Grid_Spaces_X = axisX.MajorGrid
                Dim gridY, Grid_Spaces_Y As Windows.Forms.DataVisualization.Charting.Grid
                Grid_Spaces_Y = axisY.MajorGrid
                Dim spaces_X As Single = Grid_Spaces_X.Interval
                ' A NaN major-grid interval falls back to the label interval, so with the settings
                ' from Set_CHART_AREAS the X grid steps by 1.
                If spaces_X.ToString = Single.NaN.ToString Then spaces_X = intv_lblx

                Dim spaces_Y As Single = Grid_Spaces_Y.Interval

                gridx_count = Math.Abs((axisX.Minimum - axisX.Maximum) / spaces_X) + 1
                ReDim grid_x_pix(gridx_count - 1)
                For l = 0 To gridx_count - 1
                    point_Axis.X = CH_GRAPH.GetPositionFromAxis(Chart_Area_Name, AxisName.X, axisX.Minimum + l * spaces_X)
                    point_Axis.Y = 0
                    grid_x_pix(l) = CH_GRAPH.GetAbsolutePoint(point_Axis).X
                Next
                ' Stops here when a Y limit is NaN, so the Y grid and both minor grids keep the
                ' values stored by earlier paints.
                If Double.IsNaN(axisY.Minimum) = True Or Double.IsNaN(axisY.Maximum) = True Then Exit Sub
                gridy_count = Math.Floor(Math.Abs((axisY.Minimum - axisY.Maximum) / spaces_Y) + 1)
                ReDim grid_y_pix(gridy_count - 1)
                For l = 0 To gridy_count - 1
                    point_Axis.X = 0
                    point_Axis.Y = CH_GRAPH.GetPositionFromAxis(Chart_Area_Name, AxisName.Y, axisY.Minimum + l * spaces_Y)
                    grid_y_pix(l) = CH_GRAPH.GetAbsolutePoint(point_Axis).Y
                Next
                gridX = axisX.MinorGrid
                gridY = axisY.MinorGrid
                ' Minor grid lines are spaced at one fifth of the major step.
                spaces_X = spaces_X / 5
                spaces_Y = spaces_Y / 5

                ' Minor X count: for 1..10 at step 0.2, 9 / 0.2 evaluates a hair under 45 because
                ' of the Single step, and the added 0.01 lifts it so Floor gives 45. That places
                ' lines at 1.0 through 9.8; with no +1, no minor line is stored at the maximum.
                grid2x_count = Math.Floor(Math.Abs((axisX.Minimum - axisX.Maximum) / spaces_X) + 0.01)
                ReDim grid2_x_pix(grid2x_count - 1)
                For I = 0 To grid2x_count - 1
                    point_Axis.X = CH_GRAPH.GetPositionFromAxis(Chart_Area_Name, AxisName.X, axisX.Minimum + I * spaces_X)
                    point_Axis.Y = 0
                    grid2_x_pix(I) = CH_GRAPH.GetAbsolutePoint(point_Axis).X
                Next

                ' The minor Y count is floored without the small allowance. For example, a span of
                ' 1000 with a major step of 200 gives a step of 40 and 25 lines.
                grid2y_count = Math.Floor(Math.Abs((axisY.Minimum - axisY.Maximum) / spaces_Y))
                ReDim grid2_y_pix(grid2y_count - 1)
                For I = 0 To grid2y_count - 1
                    point_Axis.X = 0
                    point_Axis.Y = CH_GRAPH.GetPositionFromAxis(Chart_Area_Name, AxisName.Y, axisY.Minimum + I * spaces_Y)
                    grid2_y_pix(I) = CH_GRAPH.GetAbsolutePoint(point_Axis).Y
                Next

            End If
            If TypeOf (e.ChartElement) Is Series Then
                Dim serie_selected As Windows.Forms.DataVisualization.Charting.Series = DirectCast(e.ChartElement, Series)
                Dim Ser_Idx As Integer
                ' Finds the painted series' index by reference, because the arrays below are
                ' indexed by series position.
                For s = 0 To ch.Series.Count - 1
                    If e.ChartElement Is ch.Series(s) Then
                        Ser_Idx = s
                        Exit For
                    End If
                Next

                Dim SERIE As Windows.Forms.DataVisualization.Charting.Series = ch.Series(Ser_Idx)
                Dim N_POINTS As Integer = SERIE.Points.Count
                ' Replaces this series' pixel points every time it paints, so they follow resizes.
                ReDim Data_Points_pix(Ser_Idx)(N_POINTS - 1)
                Dim point_Axis As New PointF
                Dim Chart_Area_Name As String = ch.ChartAreas(0).Name

                For l As Short = 0 To N_POINTS - 1
                    Dim single_point = SERIE.Points(l)
                    point_Axis.X = CH_GRAPH.GetPositionFromAxis(Chart_Area_Name, AxisName.X, single_point.XValue)
                    point_Axis.Y = CH_GRAPH.GetPositionFromAxis(Chart_Area_Name, AxisName.Y, single_point.YValues(0))
                    Data_Points_pix(Ser_Idx)(l) = CH_GRAPH.GetAbsolutePoint(point_Axis)
                Next
                Dim CLR As Integer
                CLR = coil_Types.IndexOf(CShort(coil_Type_of_curve(Ser_Idx)))
                Dim P1, P2_1, P2_2 As Double
                ' Candidate label starts: P1 at the middle point index, P2_1 three quarters along
                ' and P2_2 one quarter along. With 101 points these are 50.5, 75.75 and 25.25.
                ' Stored into the Integer Legend_Start, they become 50, 76 and 25.
                P1 = serie_selected.Points.Count / 2
                P2_1 = P1 + serie_selected.Points.Count / 4
                P2_2 = P1 - serie_selected.Points.Count / 4
                ' Placement depends on how many coil types exist and on this curve's position
                ' among them. With one type, labels go above at the middle. With two types, one
                ' type goes below at the middle and the other above at three quarters, with roles
                ' swapped between the watt charts and the rest. With three types, labels spread
                ' over the middle, three quarters and one quarter. A position that matches no
                ' branch keeps the earlier values.
                If coil_Types.Count = 1 Then
                    Legend_Above(Ser_Idx) = True
                    Legend_Start(Ser_Idx) = P1
                ElseIf coil_Types.Count = 2 Then
                    If ch Is CHRT_Cooling_W Or ch Is CHRT_Heating_W Or ch Is CHRT_Sensible_W Then
                        If CLR = 0 Then
                            Legend_Above(Ser_Idx) = False
                            Legend_Start(Ser_Idx) = P1
                        End If
                        If CLR = 1 Then
                            Legend_Above(Ser_Idx) = True
                            Legend_Start(Ser_Idx) = P2_1
                        End If
                    Else
                        If CLR = 1 Then
                            Legend_Above(Ser_Idx) = False
                            Legend_Start(Ser_Idx) = P1
                        End If
                        If CLR = 0 Then
                            Legend_Above(Ser_Idx) = True
                            Legend_Start(Ser_Idx) = P2_1
                        End If
                    End If
                ElseIf coil_Types.Count = 3 Then
                    If CLR = 0 Then
                        Legend_Above(Ser_Idx) = True
                        Legend_Start(Ser_Idx) = P1
                    End If
                    If CLR = 1 Then
                        Legend_Above(Ser_Idx) = False
                        Legend_Start(Ser_Idx) = P2_1
                    End If

                    ' The third type goes above only on the cooling chart and below on every other
                    ' chart.
                    If ch Is CHRT_Cooling_W Then
                        If CLR = 2 Then
                            Legend_Above(Ser_Idx) = True
                            Legend_Start(Ser_Idx) = P2_2
                        End If
                    Else
                        If CLR = 2 Then
                            Legend_Above(Ser_Idx) = False
                            Legend_Start(Ser_Idx) = P2_2
                        End If
                    End If
                Else
                    ' Any other number of coil types puts every label above, at the middle.
                    Legend_Above(Ser_Idx) = True
                    Legend_Start(Ser_Idx) = P1
                End If

                ' Label text is stored for each series so the PDF export can redraw the same
                ' label.
                Legend(Ser_Idx) = serie_selected.LegendText
                Call Draw_Text_on_Path(Ser_Idx, Legend_Start(Ser_Idx), ch.Series(Ser_Idx).Color, Legend(Ser_Idx), Legend_Above(Ser_Idx))

            End If

        Catch ex As Exception
            MsgBox(ex.ToString + vbCr + vbCr + ex.Source)
        End Try
    End Sub

    ''' <summary>
    ''' Draws txt one character at a time along the series' stored pixel polyline. It starts at
    ''' point index P1, rotates each glyph to the slope of the current segment and offsets it to one
    ''' side of the curve according to above. P1 must be at least 1 and below the point count,
    ''' because the first segment runs from point P1 to point P1 - 1. P1 is passed by value, so the
    ''' stored Legend_Start does not change.
    ''' </summary>
    Private Sub Draw_Text_on_Path(ByVal Ser_idx As Integer, ByVal P1 As Integer, ByVal Txt_color As Color, ByVal txt As String, ByVal above As Boolean)
        Dim TXT_SEP_IS As Boolean
        Try

            ' Text that contains an arrow is placed closer to the curve than plain text; both font
            ' variables hold the form font here.
            If txt.Contains("←") Or txt.Contains("→") Then
                TXT_SEP_IS = True
            Else
                TXT_SEP_IS = False
            End If
            Dim grPh As Graphics = CH_GRAPH.Graphics
            Using mSolidBrush As New SolidBrush(Txt_color)
                Dim font_std As Font = Me.Font
                Dim font_sep As Font = Me.Font
                Dim N As Integer = txt.Length
                Dim X1, x2, Y1, y2 As Single
                Dim Tx1, Ty1, TX2, TY2, TX3 As Single
                Dim f As Font
                X1 = Data_Points_pix(Ser_idx)(P1).X
                x2 = Data_Points_pix(Ser_idx)(P1 - 1).X
                Y1 = Data_Points_pix(Ser_idx)(P1).Y
                y2 = Data_Points_pix(Ser_idx)(P1 - 1).Y
                Tx1 = X1
                Ty1 = Y1
                If TXT_SEP_IS Then
                    f = font_sep
                Else
                    f = font_std
                End If

                ' Slope of the segment in screen pixels, and its angle. For example, point P1 at
                ' (200, 150) and point P1 - 1 at (180, 160) give M = 10 / -20 = -0.5, an angle of
                ' about -26.6 degrees. A vertical segment makes M infinite in Single arithmetic
                ' and the angle ±90 degrees.
                Dim M As Single = (y2 - Y1) / (x2 - X1)
                Dim ang As Single = Math.Atan(M)
                For I As Short = 0 To N - 1
                    Dim app As String = txt.Substring(I, 1)
                    Dim interv As Single = 4
                    ' The distance from the curve is based on the height of the whole text line.
                    Dim w_dy As Single = grPh.MeasureString(txt, f).Height
                    If app = " " Then
                        interv = 1
                    End If
                    ' Character width: other characters are measured as a run of four and divided
                    ' by four, which spreads GDI+'s fixed padding over the run; a space is
                    ' measured alone.
                    Dim app_wx As Single = grPh.MeasureString(New String(CChar(app), CInt(interv)), f).Width / interv
                    ' Saving the state limits the translate and rotate below to this one glyph.
                    Dim state As System.Drawing.Drawing2D.GraphicsState = grPh.Save()
                    ' Offsets of the glyph's top-left origin. Above: the origin moves up along the
                    ' segment's normal by the line height, by 1/1.4 of it for arrow text, and
                    ' plain text gets 4 pixels back in y. Below: arrow text moves the same way by
                    ' 0.3 of the height, and plain text uses the swapped sin/cos pair.
                    If above = True Then
                        If TXT_SEP_IS Then
                            TY2 = Ty1 - w_dy * Math.Cos(ang) / 1.4
                            TX2 = Tx1 + w_dy * Math.Sin(ang) / 1.4
                        Else
                            TY2 = Ty1 - w_dy * Math.Cos(ang) + 4
                            TX2 = Tx1 + w_dy * Math.Sin(ang)
                        End If
                    Else
                        If TXT_SEP_IS Then
                            TY2 = Ty1 - w_dy * Math.Cos(ang) * 0.3
                            TX2 = Tx1 + w_dy * Math.Sin(ang) * 0.3
                        Else
                            TY2 = Ty1 + w_dy * Math.Sin(ang)
                            TX2 = Tx1 + w_dy * Math.Cos(ang)
                        End If
                    End If
                    grPh.TranslateTransform(TX2, TY2) 'spostato perpendicolarmente alla curva
                    ' RotateTransform takes degrees, so the angle in radians is converted.
                    grPh.RotateTransform(ang * 180.0 / Math.PI) ' ruotato nella sua direzione 
                    grPh.DrawString(app, f, mSolidBrush, 0.0F, 0.0F)
                    grPh.Restore(state)
                    ' Advances x by the glyph width projected onto the segment; for example, an 8
                    ' pixel glyph on a 30 degree slope moves x by about 6.93 pixels.
                    TX3 = app_wx * Math.Cos(ang)
                    Tx1 = Tx1 + TX3
                    Dim Tx_test As Single = Tx1 + TX3 / 2
                    ' Once half an advance past the new x goes beyond the end x of the current
                    ' segment, P1 steps back until the preceding point lies past that test x or
                    ' the guard stops it. The slope is then recomputed from the new segment; if
                    ' the guard stopped the loop, the old slope is kept.
                    If Tx_test > x2 Then
                        Do
                            P1 -= 1
                            If P1 - 2 <= 0 Then Exit Do 'uscita di sicurezza
                            x2 = Data_Points_pix(Ser_idx)(P1 - 1).X
                        Loop Until x2 > Tx_test
                        If P1 - 2 > 0 Then
                            X1 = Data_Points_pix(Ser_idx)(P1).X
                            Y1 = Data_Points_pix(Ser_idx)(P1).Y
                            M = (Data_Points_pix(Ser_idx)(P1 - 1).Y - Y1) / (x2 - X1)
                            ang = Math.Atan(M)
                        End If
                    End If
                    ' Keeps the next glyph on the current segment's straight line by evaluating
                    ' that line at the new x.
                    Ty1 = M * (Tx1 - X1) + Y1
                Next
            End Using

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub CmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdNext.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Exports the charts that apply to the current QualiFun to CHART.PDF in the current directory
    ''' and opens the file. PDF_chart adds one page per chart in a fixed order. The index page's
    ''' contents (notes, form title and one link line per chart) are written afterwards, once
    ''' CHART_NAME holds every title.
    ''' </summary>
    Private Sub Cmd_Screen_To_PDF_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd_Screen_To_PDF.Click

        Dim PDF_FName As String = CurDir() & "\CHART.PDF"
        ' A4 in landscape with centimetre units; every coordinate drawn on any page afterwards is
        ' in cm.
        PDF_Document = New PdfDocument(PaperType.A4, True, UnitOfMeasure.cm, PDF_FName)

        BookmarkRoot = PDF_Document.GetBookmarksRoot()

        Dim pdf_info As PdfInfo = PdfInfo.CreatePdfInfo(PDF_Document)
        pdf_info.Title("Garrerel")
        pdf_info.Author("J.D.")
        pdf_info.Subject("chart export")
        'Creation of the main Index before to define the necessary bookmarks adding
        'When defining a action (link to PDF document, the variable been added is an absolute variabile 
        'the page number must be defined at creation time. So the first page is the index one
        PDF_PageHeight_cm = 21.0058 'A4 21.0058 cm
        PDF_PageWidth_cm = 29.6926 'A4 29.6926 cm

        Dim Page1 As New PdfPage(PDF_Document)
        Dim defFont As String = "Arial"
        PDF_ArialBold = PdfFont.CreatePdfFont(PDF_Document, defFont, FontStyle.Bold, True)
        PDF_ArialBoldItalic = PdfFont.CreatePdfFont(PDF_Document, defFont, FontStyle.Bold Or FontStyle.Italic, True)
        Dim paths() As Double = {}
        ' Named destination that the "Back to index" link on every chart page jumps to.
        Page1.AddLocationMarker("INDEX", LocMarkerScope.LocalDest, DestFit.FitB, paths)

        ' Reset so that PDF_chart fills CHART_NAME from slot 0.
        CHART_INDEX = -1
        ' Uses the same tab choice as _Load: Raff writes six charts, Risc five, and any other kind
        ' all seven, so at most 7 of the 11 CHART_NAME slots are used.
        Select Case inp(ActualPos).QualiFun
            Case QualiFun.Raff
                PDF_chart(Page_Air_m3h)
                PDF_chart(Page_Cooling_W)
                PDF_chart(Page_Lp_dBA)
                PDF_chart(Page_Motor_W)
                PDF_chart(Page_Noise_Rating)
                PDF_chart(Page_Sensible_W)
            Case QualiFun.Risc
                PDF_chart(Page_Air_m3h)
                PDF_chart(Page_Heating_W)
                PDF_chart(Page_Lp_dBA)
                PDF_chart(Page_Motor_W)
                PDF_chart(Page_Noise_Rating)
            Case Else
                PDF_chart(Page_Air_m3h)
                PDF_chart(Page_Cooling_W)
                PDF_chart(Page_Heating_W)
                PDF_chart(Page_Lp_dBA)
                PDF_chart(Page_Motor_W)
                PDF_chart(Page_Noise_Rating)
                PDF_chart(Page_Sensible_W)
        End Select

        Dim Indx As New PdfContents(Page1)
        Dim R2 As RectangleF
        R2 = CHRT.Bounds

        Dim start_x As Single = 1.0F ' definiamo i margini di stampa di ogni pagine
        Dim start_y As Single = 1.0F
        ' Frame 1 cm in from every page edge; on a 29.6926 x 21.0058 page it measures 27.6926 x
        ' 19.0058 cm.
        Dim width_x As Single = PDF_PageWidth_cm - 2.0
        Dim width_y As Single = PDF_PageHeight_cm - 2.0
        '------------------------------------------------------------
        Indx.SetLineWidth(0.05)
        Indx.SetColorStroking(Color.Gray)


        Indx.DrawRectangle(start_x, start_y, width_x, width_y, PaintOp.Stroke)

        Dim CH_NOTES As New PdfFileWriter.TextBox(width_x - 2.0F, 0, 0.5)
        CH_NOTES.AddText(PDF_ArialBold, 14, DrawStyle.Subscript, Color.DarkBlue, "OPERATING CONDITIONS" + vbCr)
        CH_NOTES.AddText(PDF_ArialBold, 12, lbl_NOTES.Text + vbCr + vbCr)
        CH_NOTES.AddText(PDF_ArialBold, 14, DrawStyle.Subscript, Color.DarkBlue, "INDEX OF CHARTS" + vbCr + vbCr)
        ' Y_START starts 2 cm below the top edge, because this page's y axis runs up from the
        ' bottom; each index line below moves down by one line spacing.
        Dim Y_START As Single = PDF_PageHeight_cm - 2.0, Line_Space As Single
        Indx.DrawText(2, Y_START, 0, 0, 0, 0, TextBoxJustify.Center, CH_NOTES, Nothing)
        ' The form title is centred along the bottom of the page, 1.1 cm above the edge.
        Indx.DrawText(PDF_ArialBold, 12, PDF_PageWidth_cm / 2, 1.1, TextJustify.Center, DrawStyle.Normal, Color.Black, Text)
        Line_Space = PDF_ArialBoldItalic.LineSpacing(12)
        ' One clickable entry per exported chart, in export order. Each link rectangle covers that
        ' entry's line and targets the location marker with the same name, set in PDF_chart.
        For I As Short = 0 To CHART_INDEX
            Y_START -= Line_Space
            Indx.DrawText(PDF_ArialBoldItalic, 12, PDF_PageWidth_cm / 2, Y_START, TextJustify.Center, DrawStyle.Subscript, Color.Blue, CHART_NAME(I))
            Dim A_Rectangle As New PdfRectangle(2, Y_START, width_x - 2.0F, Y_START + Line_Space)
            Page1.AddLinkAction(CHART_NAME(I), A_Rectangle)
        Next

        ' Writes the file, then starts it as a process so the system's default PDF handler opens
        ' it.
        PDF_Document.CreateFile()
        Dim rd As New Process
        rd.StartInfo = New ProcessStartInfo(PDF_FName)
        rd.Start()
    End Sub

    ''' <summary>
    ''' Writes one chart page. It selects the tab and lets the form repaint, so PostPaint refreshes
    ''' the stored pixel positions for this chart. From those it redraws the frames, grids, curves,
    ''' titles, tick labels and curve labels, scaled from pixels to centimetres. It also records the
    ''' chart title in CHART_NAME and marks the page with it for the index links.
    ''' </summary>
    Private Sub PDF_chart(ByVal TabPage2 As TabPage)
        ' Selecting the tab raises its VisibleChanged handler, which points CHRT at this chart and
        ' refills it. The refreshes, DoEvents calls and 200 ms pause let the paint and PostPaint
        ' finish before the stored positions are read.
        TabControl1.SelectedTab = TabPage2
        TabPage2.Refresh()
        Application.DoEvents()
        CHRT.Refresh()
        Application.DoEvents()
        System.Threading.Thread.Sleep(200)
        Application.DoEvents()

        Page = New PdfPage(PDF_Document)
        ' Get the page's content object
        Contents = New PdfContents(Page)
        Dim Exagerate_x As Single = 1.5 'spazio x partendo da 0
        ' Drawn before the y flip below, so the 1.5 cm is measured up from the bottom edge; the
        ' link rectangle runs from three quarters of the page width to 1 cm from the right edge.
        Contents.DrawText(PDF_ArialBoldItalic, 12, PDF_PageWidth_cm - 2, Exagerate_x, TextJustify.Right, DrawStyle.Subscript, Color.Blue, "Back to index")
        Dim Line_Space As Single = PDF_ArialBoldItalic.LineSpacing(12)

        Dim A_Rectangle As New PdfRectangle(PDF_PageWidth_cm * 0.75, Exagerate_x, PDF_PageWidth_cm - 1, Exagerate_x + Line_Space)
        Page.AddLinkAction("INDEX", A_Rectangle)
        Contents.SaveGraphicsState()
        Contents.SetLineWidth(0.05)
        ' Flips the y axis and puts the origin at the top left, so chart pixel coordinates, which
        ' grow downward, can be scaled straight onto the page.
        Contents.TranslateScale(0, PDF_PageHeight_cm, 1, -1)
        PDF_margin_cm_min = 2.0F

        Dim Pdf_Font_Size As Single = 12

        Dim chart_axisX As Windows.Forms.DataVisualization.Charting.Axis
        Dim chart_axisY As Windows.Forms.DataVisualization.Charting.Axis
        chart_axisX = CHRT.ChartAreas(0).AxisX
        chart_axisY = CHRT.ChartAreas(0).AxisY

        Dim R2 As RectangleF
        R2 = CHRT.Bounds
        Dim Rx, Ry, Rw, Rh As Single
        Dim Chart_Area As RectangleF

        ' Fits the chart inside 2 cm margins while keeping its aspect ratio; the page ratio is
        ' 29.6926 / 21.0058 ≈ 1.414. An 800 x 500 pixel chart (ratio 1.6) is width-bound: 25.6926
        ' cm wide and 16.058 cm high. Its top margin is (21.0058 - 16.058) / 2 ≈ 2.47 cm, and
        ' PDF_SCALE = 25.6926 / 800 ≈ 0.0321 cm per pixel.
        Dim App_scale_inch_X As Single = PDF_PageWidth_cm / PDF_PageHeight_cm
        Dim chart_scale_x As Single = R2.Width / R2.Height
        If chart_scale_x > App_scale_inch_X Then
            Chart_Area.Width = PDF_PageWidth_cm - 2.0F * PDF_margin_cm_min
            Chart_Area.Height = Chart_Area.Width / chart_scale_x
            PDF_margin_x_cm = PDF_margin_cm_min
            PDF_margin_y_cm = (PDF_PageHeight_cm - Chart_Area.Height) / 2
            PDF_SCALE = Chart_Area.Width / R2.Width
        Else
            Chart_Area.Height = PDF_PageHeight_cm - 2.0F * PDF_margin_cm_min
            Chart_Area.Width = Chart_Area.Height * chart_scale_x
            PDF_margin_y_cm = PDF_margin_cm_min
            PDF_margin_x_cm = (PDF_PageWidth_cm - Chart_Area.Width) / 2
            PDF_SCALE = Chart_Area.Height / R2.Height
        End If
        Contents.SetLineCap(PdfLineCap.Butt)
        Contents.SetColorStroking(Color.Gray)
        ' After moving to the margins, the chart rectangle becomes the clip path, so later lines
        ' are cut off at the scaled chart edge.
        Contents.Translate(PDF_margin_x_cm, PDF_margin_y_cm)
        Contents.MoveTo(Chart_Area.Left, Chart_Area.Top)
        Contents.LineTo(Chart_Area.Right, Chart_Area.Top)
        Contents.LineTo(Chart_Area.Right, Chart_Area.Bottom)
        Contents.LineTo(Chart_Area.Left, Chart_Area.Bottom)
        Contents.SetPaintOp(PaintOp.ClipPathWnr)
        ' Outline of the chart control's bounds, including its offset inside the parent; after it
        ' come the chart area in gray and the plot area in black.
        Rx = R2.X * PDF_SCALE
        Ry = R2.Y * PDF_SCALE
        Rw = R2.Width * PDF_SCALE
        Rh = R2.Height * PDF_SCALE
        Contents.DrawRectangle(Rx, Ry, Rw, Rh, PaintOp.Stroke)
        Rx = Chart_Area_Bounds_Pix.X * PDF_SCALE
        Ry = Chart_Area_Bounds_Pix.Y * PDF_SCALE
        Rw = Chart_Area_Bounds_Pix.Width * PDF_SCALE
        Rh = Chart_Area_Bounds_Pix.Height * PDF_SCALE
        Contents.DrawRectangle(Rx, Ry, Rw, Rh, PaintOp.Stroke)
        Contents.SetColorStroking(Color.Black)
        Rx = Plot_Bounds_Pix.X * PDF_SCALE
        Ry = Plot_Bounds_Pix.Y * PDF_SCALE
        Rw = Plot_Bounds_Pix.Width * PDF_SCALE
        Rh = Plot_Bounds_Pix.Height * PDF_SCALE
        Contents.DrawRectangle(Rx, Ry, Rw, Rh, PaintOp.Stroke)
        Contents.SetColorStroking(Color.Gray)
        Contents.SetLineWidth(0.025)
        Dim grid_val_axX2, grid_val_axY2 As Single
        ' Minor grid lines, thin and gray, span the plot from its top to its bottom edge for X and
        ' from left to right for Y.
        For I = 0 To grid2x_count - 1
            Rx = PDF_SCALE * grid2_x_pix(I)
            Ry = Plot_Bounds_Pix.Y * PDF_SCALE
            grid_val_axY2 = Plot_Bounds_Pix.Bottom * PDF_SCALE
            grid_val_axX2 = Rx
            Contents.DrawLine(Rx, Ry, grid_val_axX2, grid_val_axY2)
        Next
        For I = 0 To grid2y_count - 1
            Ry = PDF_SCALE * grid2_y_pix(I)
            Rx = Plot_Bounds_Pix.X * PDF_SCALE
            grid_val_axX2 = Plot_Bounds_Pix.Right * PDF_SCALE
            grid_val_axY2 = Ry
            Contents.DrawLine(Rx, Ry, grid_val_axX2, grid_val_axY2)
        Next
        Rx = Plot_Bounds_Pix.X * PDF_SCALE
        Ry = Plot_Bounds_Pix.Y * PDF_SCALE
        Rw = Plot_Bounds_Pix.Width * PDF_SCALE
        Rh = Plot_Bounds_Pix.Height * PDF_SCALE
        Contents.DrawRectangle(Rx, Ry, Rw, Rh, PaintOp.Stroke)
        Contents.SetColorStroking(chart_axisY.MajorGrid.LineColor)
        ' Major grid line width is the chart's grid width in pixels times PDF_SCALE.
        Contents.SetLineWidth(chart_axisX.MajorGrid.LineWidth * PDF_SCALE)

        For I = 0 To gridx_count - 1
            Rx = PDF_SCALE * grid_x_pix(I)
            Ry = Plot_Bounds_Pix.Y * PDF_SCALE
            ' Major X lines run 0.2 cm past the bottom of the plot and major Y lines start 0.2 cm
            ' left of it, forming tick marks.
            grid_val_axY2 = Plot_Bounds_Pix.Bottom * PDF_SCALE + 0.2F
            grid_val_axX2 = Rx
            Contents.DrawLine(Rx, Ry, grid_val_axX2, grid_val_axY2)
        Next
        Contents.SetLineWidth(chart_axisY.MajorGrid.LineWidth * PDF_SCALE)
        For I = 0 To gridy_count - 1
            Ry = PDF_SCALE * grid_y_pix(I)
            Rx = Plot_Bounds_Pix.X * PDF_SCALE - 0.2F
            grid_val_axX2 = Plot_Bounds_Pix.Right * PDF_SCALE
            grid_val_axY2 = Ry
            Contents.DrawLine(Rx, Ry, grid_val_axX2, grid_val_axY2)
        Next
        ' Each series is drawn as a polyline through its stored pixel points, in the series
        ' colour, with its border width scaled to cm; a series with fewer than two points draws
        ' nothing.
        For P = 0 To CHRT.Series.Count - 1
            Dim SERIE As Windows.Forms.DataVisualization.Charting.Series = CHRT.Series(P)
            Contents.SetColorStroking(SERIE.Color)
            Contents.SetLineWidth(SERIE.BorderWidth * PDF_SCALE)
            For l As Short = 1 To SERIE.Points.Count - 1
                Dim X1, Y1, x2, y2 As Single
                X1 = PDF_SCALE * Data_Points_pix(P)(l - 1).X
                Y1 = PDF_SCALE * Data_Points_pix(P)(l - 1).Y
                x2 = PDF_SCALE * Data_Points_pix(P)(l).X
                y2 = PDF_SCALE * Data_Points_pix(P)(l).Y
                Contents.DrawLine(X1, Y1, x2, y2)
            Next

        Next
        Contents.SetPaintOp(PaintOp.Stroke)
        Dim line_space_x, LabelOffset_x, LabelOffset_y As Single, lbl_val As Single

        line_space_x = PDF_ArialBold.LineSpacing(Pdf_Font_Size)

        LabelOffset_x = ((Plot_Bounds_Pix.X + Plot_Bounds_Pix.Width / 2) * PDF_SCALE)
        LabelOffset_x = (Plot_Bounds_Pix.X) * PDF_SCALE
        ' A text block anchored three line spacings above the chart area's bottom. The X axis
        ' title comes first, then the chart name one line plus 0.4 cm lower in red, then the form
        ' title one more line lower. Each TranslateScaleRotate flips y back locally so the text
        ' isn't mirrored.
        LabelOffset_y = (Chart_Area_Bounds_Pix.Bottom) * PDF_SCALE - line_space_x * 3.0F
        Dim w_str As Single
        w_str = Plot_Bounds_Pix.Width * PDF_SCALE
        Contents.SaveGraphicsState()
        Contents.TranslateScaleRotate(LabelOffset_x, LabelOffset_y, 1.0, -1.0, 0.0)
        Contents.DrawText(PDF_ArialBold, Pdf_Font_Size, w_str / 2, 0.1, TextJustify.Center, DrawStyle.Normal, Color.Black, chart_axisX.Title)
        Contents.RestoreGraphicsState()

        CHART_INDEX += 1
        ' This title also names the page's location marker, which the index page links to by the
        ' same string.
        CHART_NAME(CHART_INDEX) = "Chart of " & chart_axisY.Title & " vs motor control voltage"
        Dim paths() As Double = {}
        Page.AddLocationMarker(CHART_NAME(CHART_INDEX), LocMarkerScope.LocalDest, DestFit.FitB, paths)

        Contents.SaveGraphicsState()
        Contents.TranslateScaleRotate(LabelOffset_x, LabelOffset_y + line_space_x + 0.4, 1.0, -1.0, 0.0)
        Contents.DrawText(PDF_ArialBold, Pdf_Font_Size, w_str / 2, 0.1, TextJustify.Center, DrawStyle.Normal, Color.Red, CHART_NAME(CHART_INDEX))
        Contents.RestoreGraphicsState()
        Contents.SaveGraphicsState()
        Contents.TranslateScaleRotate(LabelOffset_x, LabelOffset_y + 2.0F * line_space_x + 0.4, 1.0, -1.0, 0.0)
        Contents.DrawText(PDF_ArialBold, Pdf_Font_Size, w_str / 2, 0.1, TextJustify.Center, DrawStyle.Normal, Color.Black, Me.Text)
        Contents.RestoreGraphicsState()

        Dim W1 As Single
        W1 = (Plot_Bounds_Pix.Y + Plot_Bounds_Pix.Height / 2) * PDF_SCALE
        ' The Y axis title is rotated a quarter turn, anchored at the plot bottom near the chart
        ' area's left edge, and centred over the plot height.
        LabelOffset_x = (Plot_Bounds_Pix.Bottom) * PDF_SCALE
        LabelOffset_y = (Chart_Area_Bounds_Pix.X) * PDF_SCALE + 0.1
        w_str = Plot_Bounds_Pix.Height * PDF_SCALE
        Contents.SaveGraphicsState()
        Contents.TranslateScaleRotate(LabelOffset_y + line_space_x, LabelOffset_x, 1.0, -1.0, Math.PI / 2.0)
        Contents.DrawText(PDF_ArialBold, Pdf_Font_Size, w_str / 2, 0.1, TextJustify.Center, DrawStyle.Normal, Color.Black, chart_axisY.Title)
        Contents.RestoreGraphicsState()
        Contents.SetColorStroking(Color.Blue)
        w_str = 2.0F
        ' X tick labels, with one decimal, each centred in a 2 cm box under its stored label
        ' position, 0.2 cm plus one line below the plot.
        For l = 0 To lbl_x_count - 1
            lbl_val = chart_axisX.Minimum + l * intv_lblx
            Rx = PDF_SCALE * lbl_x_pix(l)
            Ry = Plot_Bounds_Pix.Bottom * PDF_SCALE + 0.2F

            Contents.SaveGraphicsState()
            Contents.TranslateScaleRotate(Rx - w_str / 2, Ry + line_space_x, 1.0, -1.0, 0.0)
            Contents.DrawText(PDF_ArialBold, Pdf_Font_Size, w_str / 2, 0.1, TextJustify.Center, DrawStyle.Normal, Color.Black, Format(lbl_val, "0.0"))
            Contents.RestoreGraphicsState()
        Next

        ' Y tick labels, right-aligned in a 2 cm box that ends 0.3 cm left of the plot and shifted
        ' by half a line relative to the label position.
        For l = 0 To lbl_y_count - 1
            lbl_val = chart_axisY.Minimum + l * intv_lbly
            Ry = PDF_SCALE * lbl_y_pix(l)
            Rx = Plot_Bounds_Pix.X * PDF_SCALE - 0.3F
            Contents.SaveGraphicsState()
            Contents.TranslateScaleRotate(Rx - w_str, Ry + line_space_x / 2, 1.0, -1.0, 0.0)
            Contents.DrawText(PDF_ArialBold, Pdf_Font_Size, w_str, 0.1, TextJustify.Right, DrawStyle.Normal, Color.Black, Format(lbl_val, "0.0"))
            Contents.RestoreGraphicsState()
        Next
        ' Curve labels reuse the start points, sides and texts chosen during the latest screen
        ' paint of this chart.
        For I = 0 To CHRT.Series.Count - 1
            PDF_Draw_Text_on_Path(CHRT, I, Legend_Start(I), CHRT.Series(I).Color, Legend(I), Legend_Above(I))
        Next

    End Sub

    ''' <summary>
    ''' PDF counterpart of Draw_Text_on_Path: it walks the stored points the same way, but in
    ''' centimetres via PDF_SCALE, takes widths from the PDF font and draws into the current
    ''' Contents. Arrow text uses 24 point instead of 12, and the same P1 range rule applies.
    ''' </summary>
    Private Sub PDF_Draw_Text_on_Path(ByVal ch As Chart, ByVal Ser_idx As Integer, ByVal P1 As Integer, ByVal Txt_color As Color, ByVal txt As String, ByVal above As Boolean)
        Dim TXT_SEP_IS As Boolean
        Dim font_size, font_size_sep As Single
        If txt.Contains("←") Or txt.Contains("→") Then
            TXT_SEP_IS = True
        Else
            TXT_SEP_IS = False
        End If
        Dim N As Integer = txt.Length
        Dim X1, x2, Y1, y2 As Single
        Dim Tx1, Ty1, TX2, TY2 As Single
        font_size = 12
        font_size_sep = 24
        If TXT_SEP_IS Then
            font_size = font_size_sep
        End If
        X1 = PDF_SCALE * Data_Points_pix(Ser_idx)(P1).X
        x2 = PDF_SCALE * Data_Points_pix(Ser_idx)(P1 - 1).X
        Y1 = PDF_SCALE * Data_Points_pix(Ser_idx)(P1).Y
        y2 = PDF_SCALE * Data_Points_pix(Ser_idx)(P1 - 1).Y
        Tx1 = X1
        Ty1 = Y1

        Dim M As Single = (y2 - Y1) / (x2 - X1)
        ' The angle is negated because each glyph is drawn in a locally re-flipped y axis, which
        ' reverses the sign of the screen slope.
        Dim ang As Single = -Math.Atan(M)
        For I As Short = 0 To N - 1
            Dim app As String = txt.Substring(I, 1)
            Dim Line_space As Single = PDF_ArialBold.LineSpacing(font_size)
            Dim char_w_plus_spacing As Single = PDF_ArialBold.TextWidth(font_size, app)
            If app = " " Then
                ' A space advances 1.5 times its font width.
                char_w_plus_spacing *= 1.5
            End If
            Dim App_dx As Single
            ' Offsets in cm from the curve point. Plain text placed above moves a fixed 0.07 cm in
            ' page y. Arrow text moves 0.1 of a line spacing when above and 0.55 when below, along
            ' the same rotated direction, and plain text below moves a full line. Each advance
            ' adds a small gap of 0.01 or 0.03 cm.
            If above = True Then
                If TXT_SEP_IS Then
                    TY2 = Ty1 + Line_space * Math.Cos(ang) * 0.1
                    TX2 = Tx1 + Line_space * Math.Sin(ang) * 0.1
                    App_dx = char_w_plus_spacing * Math.Cos(ang) + 0.01
                Else
                    TY2 = Ty1 + 0.07
                    TX2 = Tx1
                    App_dx = char_w_plus_spacing * Math.Cos(ang) + 0.01
                End If
            Else
                If TXT_SEP_IS Then
                    TY2 = Ty1 + Line_space * Math.Cos(ang) * 0.55
                    TX2 = Tx1 + Line_space * Math.Sin(ang) * 0.55
                    App_dx = char_w_plus_spacing * Math.Cos(ang) + 0.03
                Else
                    TY2 = Ty1 + Line_space * Math.Cos(ang) * 1
                    TX2 = Tx1 + Line_space * Math.Sin(ang) * 1
                    App_dx = char_w_plus_spacing * Math.Cos(ang) + 0.03
                End If
            End If
            Tx1 = Tx1 + App_dx
            Contents.SaveGraphicsState()
            ' Moves to the glyph origin, flips y back and rotates, then draws one character
            ' left-aligned at that origin.
            Contents.TranslateScaleRotate(TX2, TY2, 1.0, -1.0, ang)
            Contents.DrawText(PDF_ArialBold, font_size, 0.0, 0.1, TextJustify.Left, DrawStyle.Normal, Txt_color, app)
            Contents.RestoreGraphicsState()
            ' Segment stepping works as on screen: the test x is half an advance past the new
            ' position, and the point x values are scaled to cm.
            If Tx1 + App_dx / 2 > x2 Then
                Do
                    P1 -= 1
                    If P1 - 2 <= 0 Then Exit Do 'uscita di sicurezza
                    x2 = PDF_SCALE * Data_Points_pix(Ser_idx)(P1 - 1).X
                Loop Until x2 > Tx1 + App_dx / 2
                If P1 - 2 > 0 Then
                    X1 = PDF_SCALE * Data_Points_pix(Ser_idx)(P1).X
                    Y1 = PDF_SCALE * Data_Points_pix(Ser_idx)(P1).Y
                    M = (CSng(PDF_SCALE * Data_Points_pix(Ser_idx)(P1 - 1).Y) - Y1) / (x2 - X1)
                    ang = -Math.Atan(M)
                End If
            End If
            Ty1 = M * (Tx1 - X1) + Y1
        Next

    End Sub

    ''' <summary>
    ''' Because _Load sets KeyPreview, Escape closes the form whichever control has focus.
    ''' </summary>
    Private Sub Me_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Short = e.KeyCode
        Select Case KeyCode
            Case System.Windows.Forms.Keys.Escape
                Me.Close()
        End Select
    End Sub


    Private Sub Calc_Grid_Chart_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
    End Sub

    ''' <summary>
    ''' Owner drawing of each tab header, switched on in _Load. The selected tab gets a white fill,
    ''' dark red text and two focus rectangles inset by 1 and 2 pixels; the other tabs get light
    ''' gray with black text.
    ''' </summary>
    Private Sub TabControl1_DrawItem(sender As Object, e As DrawItemEventArgs) Handles TabControl1.DrawItem
        Dim tabControl As TabControl = DirectCast(sender, TabControl)
        Dim g As Graphics = e.Graphics
        Dim tabFont As System.Drawing.Font = tabControl.Font


        e.DrawBackground()
        Dim tabTextArea As New RectangleF(tabControl.GetTabRect(e.Index).Location, tabControl.GetTabRect(e.Index).Size)
        Dim textBrush As Brush
        Dim fillBrush As Brush
        If tabControl.SelectedIndex = e.Index Then
            textBrush = Brushes.DarkRed
            fillBrush = Brushes.White
        Else
            textBrush = Brushes.Black
            fillBrush = Brushes.LightGray
        End If

        g.FillRectangle(fillBrush, e.Bounds)
        g.DrawString(tabControl.TabPages(e.Index).Text, tabFont, textBrush, tabTextArea)

        If e.Index = tabControl.SelectedIndex Then
            Dim rect As System.Drawing.Rectangle
            rect = New System.Drawing.Rectangle()
            rect = tabControl.GetTabRect(e.Index)
            rect.Inflate(-1, -1)
            ControlPaint.DrawFocusRectangle(e.Graphics, rect)
            rect.Inflate(-1, -1)
            ControlPaint.DrawFocusRectangle(e.Graphics, rect)
        End If
    End Sub

    ''' <summary>
    ''' On each chart's Paint event, writes the form title centred in a 32 pixel band across the top
    ''' of the chart.
    ''' </summary>
    Private Sub Chart1_Paint(sender As Object, e As PaintEventArgs) _
        Handles CHRT_Cooling_W.Paint, CHRT_Air_M3h.Paint, CHRT_Heating_W.Paint,
                CHRT_Motor_W.Paint, CHRT_Noise_Rating.Paint, CHRT_Lp_dBa.Paint, CHRT_Sensible_W.Paint
        Try
            Dim ch As Chart = DirectCast(sender, Chart)
            Using sf As New StringFormat()
                sf.LineAlignment = StringAlignment.Center
                sf.Alignment = StringAlignment.Center

                Dim rectangle As New RectangleF(0, 0, ch.ClientSize.Width, 32)
                e.Graphics.DrawString(Me.Text, Me.Font, _
                    Brushes.DarkBlue, rectangle, sf)
            End Using
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Each tab's VisibleChanged handler makes its chart the current CHRT and rebuilds it when the
    ''' tab becomes visible; PDF_chart raises these handlers by selecting tabs.
    ''' </summary>
    Private Sub Page1_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Page_Cooling_W.VisibleChanged
        If Me.Page_Cooling_W.Visible Then
            CHRT = Me.CHRT_Cooling_W
            Call FILL_CHART()
        End If
    End Sub
    Private Sub Page2_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Page_Air_m3h.VisibleChanged
        If Page_Air_m3h.Visible Then
            CHRT = CHRT_Air_M3h
            Call FILL_CHART()
        End If
    End Sub
    Private Sub Page3_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Page_Motor_W.VisibleChanged
        If Page_Motor_W.Visible Then
            CHRT = CHRT_Motor_W
            Call FILL_CHART()
        End If
    End Sub
    Private Sub Page4_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Page_Noise_Rating.VisibleChanged
        If Page_Noise_Rating.Visible Then
            CHRT = CHRT_Noise_Rating
            Call FILL_CHART()
        End If
    End Sub
    Private Sub Page5_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Page_Lp_dBA.VisibleChanged
        If Page_Lp_dBA.Visible Then
            CHRT = CHRT_Lp_dBa
            Call FILL_CHART()
        End If
    End Sub
    Private Sub Page6_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Page_Heating_W.VisibleChanged
        If Page_Heating_W.Visible Then
            CHRT = CHRT_Heating_W
            Call FILL_CHART()
        End If
    End Sub
    Private Sub Page7_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Page_Sensible_W.VisibleChanged
        If Page_Sensible_W.Visible Then
            CHRT = CHRT_Sensible_W
            Call FILL_CHART()
        End If
    End Sub

End Class
