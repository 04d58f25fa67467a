' Builds one line chart per calculated quantity (air flow, total, sensible and heating watts,
' motor watts, sound pressure, noise rating) against the X value read from each row's SPEED_NAME,
' with one curve per model, writes each model name letter by letter along its curve, and can
' export the charts to a PDF file with a linked index page. Showing a tab points the shared CHRT
' at that tab's chart and calls FILL_CHART, which rebuilds the chart and fills one series per run
' of rows with the same model name. The PostPaint handler then caches pixel positions of axes,
' grid lines and series points in fields, picks where each curve's label starts and on which side,
' and draws the label. The PDF export selects each tab in turn so the same fill and paint run
' before the chart image is copied onto its own page. Data_Points_pix, Series_idx, e_chrt and
' CH_GRAPH are written in PostPaint and read by Nearest_X and Draw_Text_on_Path, so those two only
' work inside a PostPaint call for a series.
Option Compare Text
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms.DataVisualization
Imports System.IO
Imports PdfFileWriter
Imports COILS_AriDataTyp_2012
Public Class CalcGrid_Chart
    Private PDF_Document As PdfFileWriter.PdfDocument
    Private BookmarkRoot As PdfBookmark
    ''' <summary>
    ''' A4 page size in inches for landscape orientation (297 × 210 mm).
    ''' </summary>
    Private PDF_PageHeight As Double = 8.27
    Private PDF_PageWidth As Double = 11.69
    Private CH_GRAPH As System.Windows.Forms.DataVisualization.Charting.ChartGraphics
    Private FirstLevelBookmark As PdfBookmark
    Private FirstLevelYPos As Double
    Private PDF_ArialBold As PdfFileWriter.PdfFont
    Private PDF_ArialBoldItalic As PdfFileWriter.PdfFont
    Private Pdf_Font_Size As Single = 12
    Private Contents As PdfContents
    Private Page As PdfPage
    Private PDF_SCALE As Double
    Private PDF_PageHeight_cm As Double
    Private PDF_PageWidth_cm As Double
    Private PDF_margin_cm_min As Single
    Private PDF_margin_x_cm, PDF_margin_y_cm As Single
    Private PDF_FileName As String
    ''' <summary>
    ''' Chart area and plot rectangles, in percent and in pixels, recomputed on each PostPaint for
    ''' the whole chart.
    ''' </summary>
    Private Chart_Area_Bounds_Perc As RectangleF
    Private Chart_Area_Bounds_Pix As RectangleF
    Private Plot_Bounds_in_Chart_Area_Perc As RectangleF
    Private Plot_Bounds_Pix As RectangleF

    ' pixel positions of the X axis limits
    Private AxisX_min_pix As Single
    Private AxisX_max_pix As Single

    ' pixel positions of the Y axis limits
    Private AxisY_min_pix As Single
    Private AxisY_max_pix As Single

    ''' <summary>
    ''' Jagged array with rows 0 to 30, one per series index; each row holds the pixel position of
    ''' every point of that series, filled in PostPaint before the label of that series is drawn.
    ''' </summary>
    Private Data_Points_pix(30)() As PointF

    ' pixel coordinates of grid lines
    Private grid_x_pix() As Single
    Private gridx_count As Integer
    Private grid_y_pix() As Single
    Private gridy_count As Integer

    ''' <summary>
    ''' Minor grid positions, computed at one fifth of the major grid step.
    ''' </summary>
    Private grid2_x_pix() As Single
    Private grid2x_count As Integer
    Private grid2_y_pix() As Single
    Private grid2y_count As Integer

    ''' <summary>
    ''' Pixel positions of the axis labels and the label intervals they were computed from.
    ''' </summary>
    Private lbl_x_pix() As Single
    Private lbl_x_count As Integer
    Private intv_lblx As Single
    Private lbl_y_pix() As Single
    Private lbl_y_count As Integer
    Private intv_lbly As Single

    Private PlotPosition As ElementPosition
    Dim loaded As Boolean = False
    Dim CHRT As Chart
    ''' <summary>
    ''' Distinct coil types and model indexes of the rows in range, each added only when absent, so
    ''' a value's IndexOf is its rank in first-seen order; PostPaint uses those ranks to choose
    ''' label placement and FILL_CHART uses the type rank to choose colours.
    ''' </summary>
    Public coil_Types As New List(Of Short)
    Public coil_mdIdx As New List(Of Short)
    ''' <summary>
    ''' Coil type and model index of the first row of each curve, indexed like the series.
    ''' </summary>
    Private coil_Type_of_curve(30) As Integer
    Private coil_mdIdx_of_curve(30) As Integer
    ''' <summary>
    ''' Per series: label text, whether it goes above the curve, and the point index where it
    ''' starts.
    ''' </summary>
    Private Legend(30) As String
    Private Legend_Above(30) As Boolean
    Private Legend_Start(30) As Integer
    ''' <summary>
    ''' Alternation state for label start positions; both are set to -11 when series 0 is painted,
    ''' so the first series always takes the first choice.
    ''' </summary>
    Private Prec_Pos0 As Integer
    Private Prec_Pos1 As Integer
    ''' <summary>
    ''' Chart being painted and the index of the series being painted, shared with Nearest_X.
    ''' </summary>
    Private e_chrt As Chart
    Private Series_idx As Integer

    ''' <summary>
    ''' Names of the exported charts, also used as PDF location marker names for the index links;
    ''' CHART_INDEX is the last filled slot, -1 when none.
    ''' </summary>
    Private CHART_NAME(10) As String
    Private CHART_INDEX As Integer

#Region "Form Load"

    ''' <summary>
    ''' KeyPreview lets Me_KeyDown see Escape before the focused control does.
    ''' </summary>
    Private Sub _Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        KeyPreview = True
        NotDLL.SetFormIcon(Me)

        ' Owner drawing routes tab headers through TabControl1_DrawItem.
        TabControl1.DrawMode = TabDrawMode.OwnerDrawFixed

        ' Tabs that do not apply to the current calculation kind are removed; the Select Case in
        ' Cmd_Screen_To_PDF_Click follows the same rules, so the export only selects tabs still in
        ' the control.
        Select Case inp(ActualPos).QualiFun
            Case QualiFun.Raff
                TabControl1.TabPages.Remove(Page_Heating_W)


            Case QualiFun.Risc
                TabControl1.TabPages.Remove(Page_Cooling_W)
                TabControl1.TabPages.Remove(Page_Sensible_W)

            Case Else

        End Select

        ' The noise rating tab stays only when Utils.IsUser returns True for this string.
        If Not Utils.IsUser("MELREMEX") Then
            TabControl1.TabPages.Remove(Page_Noise_Rating)
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds CHRT from the rows of Values_From_Calc in the range chosen below: rows are grouped
    ''' into series by consecutive model name, each series is smoothed into a flattened spline, and
    ''' series are coloured by coil type rank. Errors are shown in a message box and leave the chart
    ''' as far as it was built.
    ''' </summary>
    Private Sub FILL_CHART()
        Dim i As Integer, j As Integer
        Dim x As Single, y As Single
        Dim c(30)() As PointF
        Dim ser_idx As Integer
        Dim acti_model As String
        Dim startp_idx As Integer

        ' Clears all series, annotations, titles, legends and areas, then adds one configured
        ' chart area; the axis settings below need that area at index 0.
        SetChartParameters()

        Try
            ARI.ErMesg = ""

            CHRT.Annotations.Clear()
            ' assi X orizz.
            CHRT.ChartAreas(0).AxisX.Title = "Volt"


            ' Records the coil type and model index of every row from ymin to ymax, whatever range
            ' is plotted below.
            For i = ymin To ymax
                j = CInt(Values_From_Calc(i).md)
                Dim ct As Integer = CoilTypeTab1(i)
                If Not coil_Types.Contains(ct) Then coil_Types.Add(ct)
                If Not coil_mdIdx.Contains(j) Then coil_mdIdx.Add(j)
            Next

            Dim prec_cod_barra As String
            Dim cmin As Integer
            Dim cmax As Integer
            Dim startdx As Integer

            ReDim c(30)
            ser_idx = -1
            ' A marker no model name is expected to match, so the first row in range opens series
            ' 0.
            prec_cod_barra = "-*."

            ' Chooses the plotted row range: Raff and Risc use ymin to ymax throughout; RaffRisc
            ' kinds plot ymin to ymax but give the heating chart y2min to y2max; every other kind
            ' plots y2min to y2max and gives the heating chart ymin to ymax.
            Select Case CType(inp(ActualPos).QualiFun, QualiFun)
                Case QualiFun.Raff, QualiFun.Risc
                    cmin = ymin
                    cmax = ymax
                    startdx = ymin
                    startp_idx = ymax
                Case QualiFun.RaffRisc, QualiFun.RaffRisc_dm3h
                    cmin = ymin
                    cmax = ymax
                    startdx = y2min
                    startp_idx = y2max
                Case Else
                    startdx = ymin
                    startp_idx = ymax
                    cmin = y2min
                    cmax = y2max
            End Select

            Dim RaffMin As Single = cmin
            Dim RaffMax As Single = cmax


            ' Only the heating chart swaps to the startdx..startp_idx range; the other branches
            ' keep cmin..cmax.
            If CHRT Is CHRT_Cooling_W Then
            ElseIf CHRT Is CHRT_Sensible_W Then
            ElseIf CHRT Is CHRT_Heating_W Then
                RaffMin = startdx
                RaffMax = startp_idx
            ElseIf CHRT Is CHRT_Motor_W Then
            ElseIf CHRT Is CHRT_Lp_dBa Then
            ElseIf CHRT Is CHRT_Noise_Rating Then
            ElseIf CHRT Is CHRT_Air_M3h Then
            End If

            ' Running minimum of the plotted Y values, used only to set the sound pressure axis
            ' minimum.
            Dim minY As Single = 1.0E+10F

            For i = RaffMin To RaffMax
                acti_model = Values_From_Calc(i).ActualModelName

                ' A new series starts whenever the model name differs from the previous row, so
                ' rows of one model must be consecutive; a model that returns after another gets a
                ' second series. With Option Compare Text this comparison ignores case.
                If acti_model <> prec_cod_barra Then
                    ser_idx += 1
                    j = 0
                    prec_cod_barra = acti_model

                    ' After CLEAR_CHART the chart has no series, so each new model adds one named
                    ' CURVE0, CURVE1 and so on.
                    If ser_idx >= CHRT.Series.Count Then
                        Add_Series()
                    End If
                    CHRT.Series(ser_idx).LegendText = acti_model

                    ' The first row of a model supplies the coil type and model index for the
                    ' whole curve.
                    coil_Type_of_curve(ser_idx) = CoilTypeTab1(i)
                    coil_mdIdx_of_curve(ser_idx) = CInt(Values_From_Calc(i).md)
                End If

                x = Utils.DecP(Values_From_Calc(i).SPEED_NAME)


                ' Each chart reads its own field from the row; the Y axis title is set again on
                ' every row with the same text.
                If CHRT Is CHRT_Cooling_W Then
                    ' Cool.x W
                    y = Values_From_Calc(i).Power / F860
                    CHRT.ChartAreas(0).AxisY.Title = "Watt (total)"
                ElseIf CHRT Is CHRT_Sensible_W Then
                    ' Sens.
                    y = Values_From_Calc(i).PSE / F860
                    CHRT.ChartAreas(0).AxisY.Title = "Watt (sensible)"
                ElseIf CHRT Is CHRT_Heating_W Then
                    ' Heat.
                    y = Values_From_Calc(i).Power / F860
                    CHRT.ChartAreas(0).AxisY.Title = "Watt (heating)"
                ElseIf CHRT Is CHRT_Motor_W Then
                    ' Mot.W
                    y = Values_From_Calc(i).MotorW
                    CHRT.ChartAreas(0).AxisY.Title = "Motor Watt"
                ElseIf CHRT Is CHRT_Lp_dBa Then
                    ' Press.sound. 
                    y = Values_From_Calc(i).DBAp
                    CHRT.ChartAreas(0).AxisY.Title = "Lp dB(A)"

                ElseIf CHRT Is CHRT_Noise_Rating Then
                    'NR
                    y = Values_From_Calc(i).NoiseR
                    CHRT.ChartAreas(0).AxisY.Title = "NR"
                ElseIf CHRT Is CHRT_Air_M3h Then
                    y = Values_From_Calc(i).AirFlowM3h
                    CHRT.ChartAreas(0).AxisY.Title = "Air m3/h"
                End If

                ' j counts points of the current series; the array grows by one slot per row while
                ' keeping earlier points.
                j += 1
                ReDim Preserve c(ser_idx)(j - 1)

                c(ser_idx)(j - 1).X = x
                c(ser_idx)(j - 1).Y = y

                If y < minY Then minY = y
            Next

            ' Rounds the sound pressure axis minimum down to a multiple of 10, e.g. a lowest value
            ' of 43.7 gives Int(4.37) × 10 = 40.
            If CHRT Is CHRT_Lp_dBa Then
                With CHRT.ChartAreas(0).AxisY
                    minY = Int(minY / 10.0!) * 10.0!
                    .Minimum = minY
                End With
            End If

            ' Each series gets the points of a cardinal spline through its rows rather than the
            ' rows themselves, so the curve is smooth and Data_Points_pix later holds many points
            ' per model.
            For ser_idx = 0 To CHRT.Series.Count - 1
                Dim gp As New Drawing2D.GraphicsPath
                ' A MODEL WITH ONE ROW IN RANGE HAS NO CURVE (ADDCURVE TAKES TWO POINTS OR MORE): ITS SERIES STAYS EMPTY.
                If c(ser_idx).Length < 2 Then Continue For
                gp.AddCurve(c(ser_idx))
                Dim tf As New Drawing2D.Matrix
                tf.Translate(0, 0)
                ' With an identity matrix and flatness 0.05 the spline is replaced by short
                ' straight segments whose end points become the series data.
                gp.Flatten(tf, 0.05)
                Dim pp As Short = gp.PathPoints.Length - 1
                For i = CShort(0) To pp
                    CHRT.Series(ser_idx).Points.AddXY(gp.PathPoints(i).X, gp.PathPoints(i).Y)
                Next
            Next

            ' Colour follows the rank of the curve's coil type: rank 0 blue, rank 1 black, rank 2
            ' red; a type ranked 3 or more, or not found (-1), keeps the semi-transparent blue
            ' from Add_Series.
            For ser_idx = 0 To CHRT.Series.Count - 1
                Dim k = coil_Types.IndexOf(coil_Type_of_curve(ser_idx))
                If k = 0 Then CHRT.Series(ser_idx).Color = Color.FromArgb(255, 0, 0, 255)
                If k = 2 Then CHRT.Series(ser_idx).Color = Color.FromArgb(255, 255, 0, 0)
                If k = 1 Then CHRT.Series(ser_idx).Color = Color.FromArgb(255, 0, 0, 0)

            Next

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the clear step before the area setup so the chart ends with exactly one chart area.
    ''' </summary>
    Private Sub SetChartParameters()
        Try
            CLEAR_CHART()
            Set_CHART_AREAS()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Empties the chart completely, including its chart areas, so a chart area must be added back
    ''' before any axis is used.
    ''' </summary>
    Public Sub CLEAR_CHART()
        Try
            Dim i As Integer

            For i = 0 To CHRT.Series.Count - 1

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
    ''' Adds the chart area if none exists and fixes its layout: the area fills the whole chart and
    ''' the inner plot spans 10% to 95% across and 5% to 89% down of it.
    ''' </summary>
    Private Sub Set_CHART_AREAS()

        Try


            CHRT.Visible = True
            If CHRT.ChartAreas.Count = 0 Then
                CHRT.ChartAreas.Add("default")
            End If

            ' Manual positions keep the plot rectangle fixed, which PostPaint relies on when
            ' converting percentages to pixels with the area at 0,0.
            CHRT.ChartAreas(0).Position.Auto = False
            CHRT.ChartAreas(0).Position.X = 0.0F
            CHRT.ChartAreas(0).Position.Y = 0.0F
            CHRT.ChartAreas(0).Position.Height = 100
            CHRT.ChartAreas(0).Position.Width = 100

            PlotPosition = CHRT.ChartAreas(0).InnerPlotPosition
            PlotPosition.Auto = False
            PlotPosition.X = 10
            PlotPosition.Y = 5
            PlotPosition.Width = 95.0F - PlotPosition.X
            PlotPosition.Height = 84.0F

            CHRT.AntiAliasing = AntiAliasingStyles.All
            CHRT.TextAntiAliasingQuality = TextAntiAliasingQuality.High
            CHRT.BackColor = Color.White
            CHRT.BorderColor = Color.Black
            CHRT.BorderDashStyle = ChartDashStyle.Solid
            CHRT.BorderWidth = 1

            ' The X axis settings are set here and the matching Y axis settings are interleaved
            ' inside the With block.
            With CHRT.ChartAreas(0).AxisX
                .Title = "% of heat exchanged"
                .TitleFont = Me.Font
                CHRT.ChartAreas(0).AxisY.TitleFont = Me.Font

                .TitleAlignment = StringAlignment.Center
                CHRT.ChartAreas(0).AxisY.TitleAlignment = StringAlignment.Center

                .LabelStyle.Enabled = True
                CHRT.ChartAreas(0).AxisY.LabelStyle.Enabled = True

                .LabelStyle.Font = Me.Font
                CHRT.ChartAreas(0).AxisY.LabelStyle.Font = Me.Font

                .LabelStyle.Format = "0"
                CHRT.ChartAreas(0).AxisY.LabelStyle.Format = "0"

                .MajorTickMark.Enabled = True
                CHRT.ChartAreas(0).AxisY.MajorTickMark.Enabled = True

                .MinorGrid.Enabled = True
                CHRT.ChartAreas(0).AxisY.MinorGrid.Enabled = True

                .MajorGrid.LineColor = Color.Gray
                CHRT.ChartAreas(0).AxisY.MajorGrid.LineColor = Color.Gray

                .MinorGrid.LineColor = Color.Gray
                CHRT.ChartAreas(0).AxisY.MinorGrid.LineColor = Color.Gray

                .MajorTickMark.LineDashStyle = ChartDashStyle.Solid
                CHRT.ChartAreas(0).AxisY.MajorTickMark.LineDashStyle = ChartDashStyle.Solid

                .MinorTickMark.LineDashStyle = ChartDashStyle.Solid
                CHRT.ChartAreas(0).AxisY.MinorTickMark.LineDashStyle = ChartDashStyle.Solid
                .MajorGrid.LineWidth = 1
                CHRT.ChartAreas(0).AxisY.MajorGrid.LineWidth = 1
                .MinorGrid.LineWidth = 1
                CHRT.ChartAreas(0).AxisY.MinorGrid.LineWidth = 1

                .MajorGrid.LineDashStyle = ChartDashStyle.Solid
                CHRT.ChartAreas(0).AxisY.MajorGrid.LineDashStyle = ChartDashStyle.Solid
                .MinorGrid.LineDashStyle = ChartDashStyle.Solid
                CHRT.ChartAreas(0).AxisY.MinorGrid.LineDashStyle = ChartDashStyle.Solid


                ' The X axis is fixed to 1 to 10 with a step of 1 and no margin; the Y axis range
                ' is left automatic except for the sound pressure minimum set in FILL_CHART.
                .IsMarginVisible = False


                .LabelStyle.IntervalType = DateTimeIntervalType.Number

                .Maximum = 10
                .Minimum = 1
                .Interval = 1
                .LabelStyle.Interval = 1

            End With


        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Appends a line series whose name and Tag carry its index; it is hidden from the legend
    ''' because labels are drawn on the curves instead.
    ''' </summary>
    Private Sub Add_Series()
        Dim newindex As Integer
        Dim newSeries As Series

        newindex = CHRT.Series.Count

        newSeries = CHRT.Series.Add("CURVE" & newindex)
        With newSeries
            .ChartType = SeriesChartType.Line
            .Tag = newindex
            .BorderDashStyle = ChartDashStyle.Solid
            .BorderWidth = 2
            .IsVisibleInLegend = False
            .Color = Color.FromArgb(150, 0, 0, 255)
        End With

        newSeries = Nothing
    End Sub


#End Region


#Region "PostPaint"
    ' The PostPaint event occurs whenever part of the Chart is redrawn,
    Private Sub Chart1_PostPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataVisualization.Charting.ChartPaintEventArgs) Handles CHRT_Cooling_W.PostPaint, CHRT_Air_M3h.PostPaint, CHRT_Motor_W.PostPaint, CHRT_Noise_Rating.PostPaint, CHRT_Lp_dBa.PostPaint, CHRT_Sensible_W.PostPaint, CHRT_Heating_W.PostPaint
        ' Runs for each chart element painted: for the Chart element it stores axis, label and
        ' grid pixel positions; for each Series it converts that series' points to pixels, picks
        ' the label start point and side, and draws the label with Draw_Text_on_Path. Errors show
        ' only their message.
        Dim p As Integer
        Dim ChartAreaName As String
        Dim xAxis, yAxis As Axis

        Dim dp As DataPoint
        Dim s As Series
        Dim num_points As Integer
        Dim P_pix As PointF

        Dim St_id, Col_id As Integer
        Dim Pos, Pos1, Pos2, Pos3, Pos4 As Single
        Dim LeftP, RightP, CenterP1, CenterP2, CenterP3 As Single

        Try
            e_chrt = e.Chart
            ' precalcola e memorizza i valori in pixel che poi verranno usati per disegnare 
            ' Fill these pixeldata in terms of pixels relative to the Chart at the bottom of the OnPostPaint event:
            CH_GRAPH = e.ChartGraphics

            ' Geometry is cached only when the whole chart is the element being painted.
            If TypeOf e.ChartElement Is Chart Then

                ChartAreaName = e_chrt.ChartAreas(0).Name

                xAxis = e_chrt.ChartAreas(0).AxisX
                yAxis = e_chrt.ChartAreas(0).AxisY

                ' ValueToPixelPosition maps the axis limits to pixel coordinates of the current
                ' drawing surface.
                AxisX_min_pix = xAxis.ValueToPixelPosition(xAxis.Minimum)
                AxisX_max_pix = xAxis.ValueToPixelPosition(xAxis.Maximum)

                AxisY_min_pix = yAxis.ValueToPixelPosition(yAxis.Minimum)
                AxisY_max_pix = yAxis.ValueToPixelPosition(yAxis.Maximum)

                Chart_Area_Bounds_Perc = e_chrt.ChartAreas(0).Position.ToRectangleF()
                Chart_Area_Bounds_Pix = CH_GRAPH.GetAbsoluteRectangle(Chart_Area_Bounds_Perc)

                Plot_Bounds_in_Chart_Area_Perc = e_chrt.ChartAreas(0).InnerPlotPosition.ToRectangleF()

                ' Note that Plot_Bounds_in_Chart_Area_Perc is a relative percentage

                Plot_Bounds_Pix.Width = Chart_Area_Bounds_Pix.Width * Plot_Bounds_in_Chart_Area_Perc.Width / 100.0F
                Plot_Bounds_Pix.Height = Chart_Area_Bounds_Pix.Height * Plot_Bounds_in_Chart_Area_Perc.Height / 100.0F

                ' The plot offset is taken relative to the chart area origin; e.g. a 800 × 600
                ' pixel area with inner X 10% and width 85% gives a plot 680 pixels wide starting
                ' at 80.
                Plot_Bounds_Pix.X = Chart_Area_Bounds_Pix.Width * Plot_Bounds_in_Chart_Area_Perc.X / 100.0F
                Plot_Bounds_Pix.Y = Chart_Area_Bounds_Pix.Height * Plot_Bounds_in_Chart_Area_Perc.Y / 100.0F


                intv_lblx = xAxis.LabelStyle.Interval
                intv_lbly = yAxis.LabelStyle.Interval

                Dim xAxisAngle As Single = xAxis.LabelStyle.Angle
                Dim yAxisAngle As Single = yAxis.LabelStyle.Angle

                Dim labelfont As Font = xAxis.LabelStyle.Font
                Dim y_labelfont As Font = yAxis.LabelStyle.Font

                ' Number of X labels from the range and label step, e.g. 1 to 10 with step 1 gives
                ' 9 / 1 + 1 = 10.
                lbl_x_count = CInt(Math.Abs((xAxis.Minimum - xAxis.Maximum) / intv_lblx) + 1)
                ReDim lbl_x_pix(lbl_x_count - 1)
                ' Compute pixel coordinates of labels along X axis
                Dim pti As New PointF
                ' GetPositionFromAxis returns a relative chart position, which GetAbsolutePoint
                ' turns into pixels; only the X coordinate is kept.
                For p = 0 To lbl_x_count - 1
                    pti.X = CH_GRAPH.GetPositionFromAxis(ChartAreaName, AxisName.X, xAxis.Minimum + p * intv_lblx)
                    pti.Y = 0.0F    ' usa X di partenza relativamente all'asse Y
                    lbl_x_pix(p) = CH_GRAPH.GetAbsolutePoint(pti).X
                Next

                ' Y label positions are computed only once the automatic Y limits are known
                ' numbers.
                If Double.IsNaN(yAxis.Minimum) Or Double.IsNaN(yAxis.Maximum) Then
                Else
                    lbl_y_count = CInt(Math.Floor(Math.Abs((yAxis.Minimum - yAxis.Maximum) / intv_lbly) + 1))
                    ReDim lbl_y_pix(lbl_y_count - 1)

                    For p = 0 To lbl_y_count - 1
                        pti.X = 0.0F    ' usa Y di partenza relativamente all'asse x
                        pti.Y = CH_GRAPH.GetPositionFromAxis(ChartAreaName, AxisName.Y, yAxis.Minimum + p * intv_lbly)
                        lbl_y_pix(p) = CH_GRAPH.GetAbsolutePoint(pti).Y
                    Next
                End If


                Dim gridX As Grid = xAxis.MajorGrid
                Dim gridY As Grid = yAxis.MajorGrid

                Dim tx As New Single
                tx = gridX.Interval
                ' A major grid interval that is NaN falls back to the label interval.
                If tx.ToString = Single.NaN.ToString Then
                    tx = intv_lblx
                End If
                Dim ty As Single = gridY.Interval
                gridx_count = CInt(Math.Abs((xAxis.Minimum - xAxis.Maximum) / tx) + 1)
                ReDim grid_x_pix(gridx_count - 1)
                ' Compute pixel coordinates of major gridlines along X axis
                For p = 0 To gridx_count - 1
                    pti.X = CH_GRAPH.GetPositionFromAxis(ChartAreaName, AxisName.X, xAxis.Minimum + p * tx)
                    pti.Y = 0.0F    ' usa X di partenza relativamente all'asse Y
                    grid_x_pix(p) = CH_GRAPH.GetAbsolutePoint(pti).X
                Next

                ' Without known Y limits the handler returns here, before the Y grid positions are
                ' computed.
                If Double.IsNaN(yAxis.Minimum) Or Double.IsNaN(yAxis.Maximum) Then
                    Exit Sub
                End If

                gridy_count = CInt(Math.Floor(Math.Abs((yAxis.Minimum - yAxis.Maximum) / ty) + 1))
                ReDim grid_y_pix(gridy_count - 1)
                ' Compute pixel coordinates of major gridlines along Y axis
                For p = 0 To gridy_count - 1
                    pti.X = 0.0F    ' usa X di partenza relativamente all'asse Y
                    pti.Y = CH_GRAPH.GetPositionFromAxis(ChartAreaName, AxisName.Y, yAxis.Minimum + p * ty)
                    grid_y_pix(p) = CH_GRAPH.GetAbsolutePoint(pti).Y
                Next

                gridX = xAxis.MinorGrid
                gridY = yAxis.MinorGrid

                ' Minor grid steps are one fifth of the major steps.
                tx = tx / 5.0F
                ty = ty / 5.0F

                ' Adding 0.01 before Floor keeps a count such as 9 / 0.2 = 44.9999 from dropping
                ' to 44; this count has no +1, so the last minor line at the maximum is not
                ' stored.
                grid2x_count = CInt(Math.Floor(Math.Abs((xAxis.Minimum - xAxis.Maximum) / tx) + 0.01))
                ReDim grid2_x_pix(grid2x_count - 1)
                For p = 0 To grid2x_count - 1
                    pti.X = CH_GRAPH.GetPositionFromAxis(ChartAreaName, AxisName.X, xAxis.Minimum + p * tx)
                    pti.Y = 0.0F    ' usa X di partenza relativamente all'asse Y
                    grid2_x_pix(p) = CH_GRAPH.GetAbsolutePoint(pti).X
                Next

                ' The Y minor count uses neither the 0.01 allowance nor +1.
                grid2y_count = CInt(Math.Floor(Math.Abs((yAxis.Minimum - yAxis.Maximum) / ty)))
                ReDim grid2_y_pix(grid2y_count - 1)
                For p = 0 To grid2y_count - 1
                    pti.X = 0.0F    ' usa X di partenza relativamente all'asse Y
                    pti.Y = CH_GRAPH.GetPositionFromAxis(ChartAreaName, AxisName.Y, yAxis.Minimum + p * ty)
                    grid2_y_pix(p) = CH_GRAPH.GetAbsolutePoint(pti).Y
                Next

            End If

            ' The following runs once per series painted, after the chart geometry above.
            If TypeOf e.ChartElement Is Series Then
                s = CType(e.ChartElement, Series)

                ' Finds the index of the painted series in the chart's collection; it selects the
                ' row of Data_Points_pix and the per-curve arrays.
                For i_series = 0 To e_chrt.Series.Count - 1
                    If e.ChartElement Is e_chrt.Series(i_series) Then
                        Series_idx = i_series
                        Exit For
                    End If
                Next

                Dim ser As Series = e_chrt.Series(Series_idx)

                num_points = ser.Points.Count
                ' Data_Points_pix holds rows 0 to 30, one per series, as the per-curve arrays do.
                ReDim Data_Points_pix(Series_idx)(num_points - 1)
                P_pix = Nothing

                ' get pixels coordinates for the points corresponding to the series
                ChartAreaName = e_chrt.ChartAreas(0).Name
                ' group the legends if two or three values 
                For i = 0 To num_points - 1
                    ' Each flattened spline point is mapped from axis values to pixels.
                    dp = ser.Points(i)

                    '   Convert the curve values into pixel values for this part and the 
                    '   X-Axis and Y-Axis grabbed from the chart:
                    P_pix.X = CH_GRAPH.GetPositionFromAxis(ChartAreaName, AxisName.X, dp.XValue)
                    P_pix.Y = CH_GRAPH.GetPositionFromAxis(ChartAreaName, AxisName.Y, dp.YValues(0))

                    Data_Points_pix(Series_idx)(i) = CH_GRAPH.GetAbsolutePoint(P_pix)
                Next

                ' St_id is the choice made for this series; it is compared with the choice stored
                ' for the previous series to alternate positions.
                St_id = 0
                Col_id = 0

                If Series_idx = 0 Then
                    Prec_Pos0 = -11
                    Prec_Pos1 = -11
                End If

                ' Ranks of this curve's model index and coil type in the lists filled by
                ' FILL_CHART.
                Dim coil_mi_id = coil_mdIdx.IndexOf(coil_mdIdx_of_curve(Series_idx))
                Dim coil_type_id = coil_Types.IndexOf(coil_Type_of_curve(Series_idx))

                ' The last point is taken as the left end and the first as the right end, so with
                ' points ordered right to left W_serie is the curve's pixel width; e.g. LeftP 100
                ' and RightP 500 give W_serie 400, CenterP2 300 and CenterP3 400.
                LeftP = Data_Points_pix(Series_idx)(s.Points.Count - 1).X
                RightP = Data_Points_pix(Series_idx)(0).X

                Dim W_serie As Single = RightP - LeftP
                CenterP1 = LeftP
                CenterP2 = LeftP + W_serie / 2
                CenterP3 = LeftP + W_serie * 3 / 4

                ' Nearest_X turns each pixel X into the index of the closest point on this curve,
                ' which becomes a start index for the label.
                Dim Pos_Right = CInt(Nearest_X(CenterP2))
                Dim Pos1_Left = CInt(Nearest_X(CenterP1))
                Dim Pos3_Left = CInt(Nearest_X(CenterP3))

                ' With one coil type the start alternates between the middle and the left end:
                ' series 0 sees Prec_Pos0 = -11 and starts in the middle, series 1 sees 0 and
                ' starts at the left end, series 2 sees 1 and starts in the middle again. The
                ' first model goes below its curve and the others above.
                If coil_Types.Count = 1 Then

                    If Prec_Pos0 = St_id Then
                        Pos = Pos1_Left
                        St_id = 1
                    Else
                        Pos = Pos_Right
                        St_id = 0
                    End If

                    Prec_Pos0 = St_id
                    Legend_Start(Series_idx) = Pos

                    If coil_mi_id = 0 Then
                        Legend_Above(Series_idx) = False
                    Else
                        Legend_Above(Series_idx) = True
                    End If

                ElseIf coil_Types.Count = 2 Then


                    ' With two coil types on the power and air charts, type rank 0 starts in the
                    ' middle and rank 1 at the left end; on the air chart rank 0 is above and rank
                    ' 1 below, on the others the reverse.
                    If e_chrt Is CHRT_Cooling_W Or e_chrt Is CHRT_Heating_W Or e_chrt Is CHRT_Air_M3h Or e_chrt Is CHRT_Sensible_W Then

                        ' cooling chart                    
                        If coil_type_id = 0 Then
                            Legend_Start(Series_idx) = Pos_Right

                        End If
                        If coil_type_id = 1 Then
                            Legend_Start(Series_idx) = Pos1_Left

                        End If

                        If e_chrt Is CHRT_Air_M3h Then
                            If coil_type_id = 0 Then
                                Legend_Above(Series_idx) = True
                            End If
                            If coil_type_id = 1 Then
                                Legend_Above(Series_idx) = False
                            End If
                        Else
                            If coil_type_id = 0 Then
                                Legend_Above(Series_idx) = False
                            End If
                            If coil_type_id = 1 Then
                                Legend_Above(Series_idx) = True
                            End If
                        End If
                    Else
                        ' motor w
                        If Series_idx <= 1 Then
                            Legend_Above(Series_idx) = False
                        Else
                            Legend_Above(Series_idx) = True
                        End If

                        ' On the remaining charts the series with index 0 and 1 go below and later
                        ' ones above, and start indexes are taken at 0, 1/4, 1/2 and 3/4 of the
                        ' width from the left end.
                        Pos1 = LeftP
                        Pos2 = LeftP + W_serie / 4

                        Pos3 = LeftP + W_serie / 2
                        Pos4 = LeftP + W_serie * 3 / 4

                        Dim Pos_Right_ = CInt(Nearest_X(Pos1))
                        Dim Pos1_Left_ = CInt(Nearest_X(Pos2))

                        Dim Pos3_Left_ = CInt(Nearest_X(Pos3))
                        Dim Pos4_Left_ = CInt(Nearest_X(Pos4))

                        ' Type rank 1 alternates between the 1/2 and 3/4 points using Prec_Pos1;
                        ' other types alternate between the left end and the 1/4 point using
                        ' Prec_Pos0.
                        If coil_type_id = 1 Then
                            If Prec_Pos1 = St_id Then
                                Pos = Pos3_Left_
                                St_id = 1
                            Else
                                Pos = Pos4_Left_
                                St_id = 0
                            End If
                            Prec_Pos1 = St_id
                            Legend_Start(Series_idx) = Pos
                        Else
                            If Prec_Pos0 = St_id Then
                                Pos = Pos1_Left_
                                St_id = 1
                            Else
                                Pos = Pos_Right_
                                St_id = 0
                            End If
                            Prec_Pos0 = St_id
                            Legend_Start(Series_idx) = Pos
                        End If


                    End If

                ElseIf coil_Types.Count = 3 Then

                    ' With three coil types on the power and air charts: rank 0 above from the
                    ' middle, rank 1 below from the left end, and rank 2 from the 3/4 point, above
                    ' on the cooling and sensible charts and below on heating and air.
                    If e_chrt Is CHRT_Cooling_W Or e_chrt Is CHRT_Heating_W Or e_chrt Is CHRT_Air_M3h Or e_chrt Is CHRT_Sensible_W Then

                        ' cooling, heating, air flow chart                    
                        If coil_type_id = 0 Then
                            Legend_Above(Series_idx) = True
                            Legend_Start(Series_idx) = Pos_Right

                        End If
                        If coil_type_id = 1 Then
                            Legend_Above(Series_idx) = False
                            Legend_Start(Series_idx) = Pos1_Left

                        End If

                        If e_chrt Is CHRT_Cooling_W Or e_chrt Is CHRT_Sensible_W Then
                            If coil_type_id = 2 Then
                                Legend_Above(Series_idx) = True
                                Legend_Start(Series_idx) = Pos3_Left
                            End If
                        Else
                            If coil_type_id = 2 Then
                                Legend_Above(Series_idx) = False
                                Legend_Start(Series_idx) = Pos3_Left
                            End If
                        End If

                    Else
                        ' motor w, lp db(a), nr
                        If coil_mi_id = 0 Then
                            Legend_Above(Series_idx) = False
                        Else
                            Legend_Above(Series_idx) = True
                        End If

                        Pos1 = LeftP
                        Pos2 = LeftP + W_serie / 4

                        Pos3 = LeftP + W_serie / 2
                        Pos4 = LeftP + W_serie * 3 / 4

                        Dim Pos_Right_ = CInt(Nearest_X(Pos1))
                        Dim Pos1_Left_ = CInt(Nearest_X(Pos2))

                        Dim Pos3_Left_ = CInt(Nearest_X(Pos3))
                        Dim Pos4_Left_ = CInt(Nearest_X(Pos4))

                        ' On the other charts with three types the first model goes below and the
                        ' rest above; rank 0 starts at the left end or at 1/4 by even or odd model
                        ' rank, rank 1 at 1/2 and rank 2 at 3/4.
                        If coil_type_id = 0 Then
                            If coil_mi_id Mod 2 = 0 Then
                                Pos = Pos_Right_
                            Else
                                Pos = Pos1_Left_
                            End If
                        ElseIf coil_type_id = 1 Then
                            Pos = Pos3_Left_
                        Else
                            Pos = Pos4_Left_
                        End If


                        Legend_Start(Series_idx) = Pos


                    End If


                Else

                    ' With no coil types or more than three, labels go above and start in the
                    ' middle.
                    Legend_Above(Series_idx) = True
                    Legend_Start(Series_idx) = Pos_Right
                End If

                ' The label is the model name that FILL_CHART put in LegendText, drawn in the
                ' series colour.
                Legend(Series_idx) = s.LegendText
                Draw_Text_on_Path(Series_idx, Legend_Start(Series_idx), e_chrt.Series(Series_idx).Color, Legend(Series_idx), Legend_Above(Series_idx))

            End If

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ' returns the index of the point of the current series whose pixel X is nearest to X
    Private Function Nearest_X(X As Single)
        ' Linear scan over the current series' pixel points; the strict comparison keeps the first
        ' point on a tie. The result is returned as Object and converted with CInt by the callers.
        Dim s = e_chrt.Series(Series_idx)
        Dim Min_Dist As Single = 1.0E+10F
        Dim L As Single
        For i = 0 To s.Points.Count - 1
            Dim p As Single = Data_Points_pix(Series_idx)(i).X

            L = Math.Abs(X - p)
            If L < Min_Dist Then
                Min_Dist = L
                Nearest_X = i
            End If

        Next
    End Function

    ''' <summary>
    ''' Draws txt on the chart's graphics one character at a time along the polyline in
    ''' Data_Points_pix, starting from the segment between point P1 and point P1 - 1 and moving
    ''' toward lower indexes as the text grows. Each character is rotated to the slope of the
    ''' segment under it and offset above or below the curve.
    ''' </summary>
    Private Sub Draw_Text_on_Path(Ser_idx As Integer, P1 As Integer, Txt_color As Color, txt As String, above As Boolean)

        Try

            Dim Super_Sonico As Boolean
            ' Text containing an arrow character takes different offsets; both font variables hold
            ' the form font, so the font itself stays the same.
            If txt.Contains("←") Or txt.Contains("→") Then
                Super_Sonico = True
            Else
                Super_Sonico = False
            End If


            Dim g As Graphics
            ' Drawing goes onto the graphics saved by PostPaint, so this must be called during
            ' that paint.
            g = CH_GRAPH.Graphics

            Using TextBrush As New SolidBrush(Txt_color)

                Dim MyFont1 As Font = Me.Font
                Dim MyFont2 As Font = Me.Font
                Dim MyFont11 As Font
                Dim L As Single

                Dim N_chars = txt.Length
                Dim X2, X1 As Single
                Dim Y2, Y1 As Single

                ' P1 must be at least 1 because point P1 - 1 is read, so a label placed at point 0
                ' (a curve of two points) starts at point 1.
                If P1 < 1 Then P1 = 1
                X1 = Data_Points_pix(Ser_idx)(P1).X
                X2 = Data_Points_pix(Ser_idx)(P1 - 1).X

                Y1 = Data_Points_pix(Ser_idx)(P1).Y
                Y2 = Data_Points_pix(Ser_idx)(P1 - 1).Y

                Dim OldX As Single = X1
                Dim OldY As Single = Y1

                If Super_Sonico Then
                    MyFont11 = MyFont2
                Else
                    MyFont11 = MyFont1
                End If

                ' The angle of the current segment; every character drawn on this segment is
                ' rotated by it.
                Dim Slope As Single = (Y2 - Y1) / (X2 - X1)
                Dim Ang_font As Single = Math.Atan(Slope)

                For i = 0 To N_chars - 1
                    Dim p1_char = txt.Substring(i, 1)

                    Dim N_char = 4.0!
                    ' Four copies of a character are measured and divided by four to spread the
                    ' padding MeasureString adds; a space is measured alone.
                    Dim font_height As Single = g.MeasureString(txt, MyFont11).Height
                    If p1_char = " " Then
                        N_char = 1.0!
                    End If
                    Dim L_char As Single = g.MeasureString(New String(p1_char, N_char), MyFont11).Width / N_char

                    ' Saving and restoring around each character keeps the translate and rotate of
                    ' one character from adding to the next.
                    Dim Save = g.Save()
                    Dim Txt_x As Single
                    Dim Txt_y As Single

                    ' Txt_x carries the vertical position and Txt_y the horizontal one, as
                    ' TranslateTransform(Txt_y, Txt_x) reads them; the font height pushes the
                    ' character off the curve along the segment's normal.
                    If above Then
                        If Super_Sonico Then

                            Txt_x = OldY - font_height * Math.Cos(Ang_font) / 1.4
                            Txt_y = OldX + font_height * Math.Sin(Ang_font) / 1.4
                        Else

                            Txt_x = OldY - font_height * Math.Cos(Ang_font) + 4
                            Txt_y = OldX + font_height * Math.Sin(Ang_font)

                        End If
                    Else

                        If Super_Sonico Then

                            Txt_x = OldY - font_height * Math.Cos(Ang_font) * 0.3
                            Txt_y = OldX + font_height * Math.Sin(Ang_font) * 0.3

                        Else

                            Txt_x = OldY + font_height * Math.Sin(Ang_font)
                            Txt_y = OldX + font_height * Math.Cos(Ang_font)

                        End If


                    End If

                    g.TranslateTransform(Txt_y, Txt_x)
                    g.RotateTransform(Ang_font * 180 / Math.PI)
                    g.DrawString(p1_char, MyFont11, TextBrush, 0, 0)
                    g.Restore(Save)
                    ' Advance along X by the character width projected onto the segment direction.
                    L = L_char * Math.Cos(Ang_font)
                    OldX = OldX + L

                    Dim L1 As Single = OldX
                    Dim L2 As Single = L1 + L / 2


                    ' When the middle of the next character passes the end of the current segment,
                    ' P1 steps down until point P1 - 1 lies beyond it, stopping once P1 - 2
                    ' reaches 0.
                    If L2 > X2 Then
                        Do
                            P1 = P1 - 1
                            If P1 - 2 <= 0 Then
                                Exit Do
                            End If
                            X2 = Data_Points_pix(Ser_idx)(P1 - 1).X
                            If X2 > L2 Then
                                Exit Do
                            End If
                        Loop
                        ' The slope is recomputed only while more than two points remain; near the
                        ' end the text keeps the last slope.
                        If P1 - 2 > 0 Then

                            X1 = Data_Points_pix(Ser_idx)(P1).X
                            Y1 = Data_Points_pix(Ser_idx)(P1).Y
                            Y2 = Data_Points_pix(Ser_idx)(P1 - 1).Y

                            Slope = (Y2 - Y1) / (X2 - X1)
                            Ang_font = Math.Atan(Slope)
                        End If
                    End If

                    ' The next character sits on the straight line through point P1 with the
                    ' current slope.
                    OldY = Slope * (OldX - X1) + Y1
                Next


            End Using
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
#End Region
#Region "Graphic"

    Private Sub CmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNext.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes CHART.PDF in the current directory: an index page first, then one page per chart in
    ''' the order below, then the index listing with links to each chart page, and finally opens the
    ''' file.
    ''' </summary>
    Private Sub Cmd_Screen_To_PDF_Click(sender As Object, e As EventArgs) Handles Cmd_Screen_To_PDF.Click

        ' disegna in sequenza ogni diagramma in diverse pagine
        Dim FileName As String = CurDir() & "\CHART.PDF"
        ' A4 in landscape with inch units, matching the 11.69 × 8.27 page used below.
        PDF_Document = New PdfFileWriter.PdfDocument(PaperType.A4, True, UnitOfMeasure.Inch, FileName)

        BookmarkRoot = PDF_Document.GetBookmarksRoot()

        ' Set the Info attributes.
        ' You can read them in Acrobat with File->Document Properties
        With PdfInfo.CreatePdfInfo(PDF_Document)
            .Title("Garrerel")
            .Author("A.N.")
            .Subject("chart export")
        End With

        ' page size in inches
        Dim Page_Height As Single = 8.27F
        Dim Page_Width As Single = 11.69F


        ' Created before the chart pages so it is the first page of the document.
        Dim IndexPage As New PdfPage(PDF_Document)

        Dim Fontname = "Arial"
        PDF_ArialBold = PdfFont.CreatePdfFont(PDF_Document, Fontname, Drawing.FontStyle.Bold, True)
        PDF_ArialBoldItalic = PdfFont.CreatePdfFont(PDF_Document, Fontname, Drawing.FontStyle.Bold Or Drawing.FontStyle.Italic, True)

        ' Add "INDEX" location marker on the index page.
        Dim Params(-1) As Double
        ' Target of the "Back to index" link on each chart page.
        IndexPage.AddLocationMarker("INDEX", LocMarkerScope.LocalDest, DestFit.FitB, Params)
        CHART_INDEX = -1

        ' The chart order here follows the tabs kept by _Load for each calculation kind.
        Select Case CType(inp(ActualPos).QualiFun, QualiFun)
            Case QualiFun.Raff
                ' disegna nell'ordine voluto            
                PDF_chart(Page_Air_m3h)
                PDF_chart(Page_Cooling_W)
                PDF_chart(Page_Lp_dBA)
                PDF_chart(Page_Motor_W)
                If Utils.IsUser("MELREMEX") Then PDF_chart(Page_Noise_Rating)
                PDF_chart(Page_Sensible_W)

            Case QualiFun.Risc
                PDF_chart(Page_Air_m3h)
                PDF_chart(Page_Heating_W)
                PDF_chart(Page_Lp_dBA)
                PDF_chart(Page_Motor_W)
                If Utils.IsUser("MELREMEX") Then PDF_chart(Page_Noise_Rating)

            Case Else
                PDF_chart(Page_Air_m3h)
                PDF_chart(Page_Cooling_W)
                PDF_chart(Page_Heating_W)
                PDF_chart(Page_Lp_dBA)
                PDF_chart(Page_Motor_W)
                If Utils.IsUser("MELREMEX") Then PDF_chart(Page_Noise_Rating)
                PDF_chart(Page_Sensible_W)
        End Select


        Dim Contents = New PdfContents(IndexPage)
        ' Draw a rectangle "Operating conditions"
        Dim r = CHRT.Bounds

        ' The frame sits 0.6 inch inside each page edge, e.g. 11.69 − 1.2 = 10.49 inches wide.
        Dim d = 0.6F
        Dim rDX = d
        Dim rDY = d
        Dim rW = Page_Width - 2 * d
        Dim rH = Page_Height - 2 * d
        Contents.SetLineWidth(0.02)
        Contents.SetColorStroking(Drawing.Color.Gray)
        Contents.DrawRectangle(rDX, rDY, rW, rH, PaintOp.Stroke)

        ' Text box 1 inch narrower than the frame, centred horizontally and placed 0.5 inch below
        ' the frame top.
        Dim tb As New PdfFileWriter.TextBox(rW - 1, 0, 0.5)


        tb.AddText(PDF_ArialBold, 14, DrawStyle.Underline, System.Drawing.Color.DarkBlue, "OPERATING CONDITIONS" & vbCr)
        tb.AddText(PDF_ArialBold, 12, lbl_NOTES.Text & vbCr & vbCr)
        tb.AddText(PDF_ArialBold, 14, DrawStyle.Underline, System.Drawing.Color.DarkBlue, "INDEX OF CHARTS" & vbCr & vbCr)

        Dim Y As Single = Page_Height - d - 0.5
        Contents.DrawText((Page_Width - tb.BoxWidth) / 2, Y, 0, 0, 0, 0, TextBoxJustify.Center, tb, Nothing)

        Dim stheight As Single
        ' One line height of 12-point bold italic text; the form title is written below the frame
        ' and each index line steps down by this amount.
        stheight = PDF_ArialBoldItalic.LineSpacing(12)
        Contents.DrawText(PDF_ArialBold, 12, Page_Width / 2, d - stheight, TextJustify.Center, DrawStyle.Normal, System.Drawing.Color.Black, Me.Text)


        ' One blue underlined line per exported chart, each made a link to the location marker of
        ' the same name on its chart page.
        For i = 0 To CHART_INDEX
            Y = Y - stheight
            Contents.DrawText(PDF_ArialBoldItalic, 12, Page_Width / 2, Y, TextJustify.Center, DrawStyle.Underline, System.Drawing.Color.Blue, CHART_NAME(i))
            ' The clickable area spans from 2 inches to rW − 2 across and one line high from the
            ' baseline.
            Dim rr = New PdfRectangle(2, Y, rW - 2, Y + stheight)
            IndexPage.AddLinkAction(CHART_NAME(i), rr)

        Next


        ' Nothing is written to disk until this call, after all pages exist.
        PDF_Document.CreateFile()

        ' Opens the file with its associated viewer; a failure to start it is ignored.
        Dim objPDF As New Process()
        objPDF.StartInfo = New ProcessStartInfo(FileName)
        Try
            objPDF.Start()
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Selecting the tab fires its VisibleChanged handler, which points CHRT at the tab's chart and
    ''' refills it; the refreshes and DoEvents let the chart paint, including its PostPaint labels,
    ''' before its image is taken.
    ''' </summary>
    Private Sub PDF_DRAW_CHART(TabPage2 As TabPage)
        Dim Resolution_Multiplier As Single

        ' esce su pdf con 150 dpi non proporzionali alla pagina che pertanto li ingrandisce fino ad occupare la pagina
        TabControl1.SelectedTab = TabPage2
        TabPage2.Refresh()
        Application.DoEvents()

        CHRT.Refresh()
        Application.DoEvents()
        ' The chart image is enlarged four times before going into the PDF.
        Resolution_Multiplier = 4

        With CHRT.ChartAreas(0).AxisY
            PDF_DRAW_CHART(CHRT, PDF_Document, Resolution_Multiplier, PDF_ArialBold, True, "", "Chart of " & .Title & " vs motor control voltage")
        End With


    End Sub

    ''' <summary>
    ''' Adds one PDF page holding chart1 as an image inside a 0.6 inch margin frame, optional texts
    ''' above and below it, the form title, a "Back to index" link and a location marker named after
    ''' the chart for the index.
    ''' </summary>
    Sub PDF_DRAW_CHART(chart1 As Chart, document As PdfFileWriter.PdfDocument, Resolution_Multiplier As Single, Font As PdfFont, Optional Draw_Frame As Boolean = False, Optional Top_Text As String = "", Optional Bottom_Text As String = "")

        Dim r As PdfRectangle

        Dim subst As String

        Dim pdfPage = New PdfPage(document)
        Dim pheight = pdfPage.PageSize.Height
        Dim pwidth = pdfPage.PageSize.Width

        Dim Contents = New PdfContents(pdfPage)

        ' Landscape pages take the image as it is; portrait pages get it rotated by 270 degrees.
        Dim Is_Landscape = pwidth > pheight
        ' Draw a rectangle a little smaller than the margins.
        Dim Margin As Single = 0.6
        Dim borderDistanceFromBottom As Single = 0.8
        ' Image box size, e.g. for 11.69 × 8.27 inches: 10.49 wide and 8.27 − 0.6 − 0.8 = 6.87
        ' high.
        Dim rW = pwidth - (Margin * 2)
        Dim rH = pheight - Margin - borderDistanceFromBottom

        ' Write the Chart to a .Net memory stream.

        Dim mStream As MemoryStream = Nothing
        Using ms = New MemoryStream
            ' A PNG (Mono cannot record an EMF) renders the chart again, enlarged below. GetBuffer
            ' hands over the underlying array, so mStream stays readable after ms is disposed.
            chart1.SaveImage(ms, ChartImageFormat.Png)

            mStream = New System.IO.MemoryStream(ms.GetBuffer())
        End Using

        ' Read the Chart from the memory stream into a .net Metafile.
        ' Create an Image to hold the chart.
        ' Anti-Alias the image
        ' Copy the meta to the new image
        ' Rotate it.
        ' Draw the adjusted image onto PDF.


        Using meta = Image.FromStream(mStream)
            ' The bitmap is Resolution_Multiplier times the saved image in each direction, and the
            ' saved image is stretched into it with anti-aliasing.
            Using img As Image = New Drawing.Bitmap(CInt(meta.Width * Resolution_Multiplier), CInt(meta.Height * Resolution_Multiplier))
                Using graph As Graphics = Graphics.FromImage(img)
                    graph.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias

                    ' Source and destination rectangles cover the whole of each image, so
                    ' DrawImage scales the full chart.
                    Dim bmBounds = meta.GetBounds(GraphicsUnit.Pixel)
                    Dim bmSource = New System.Drawing.Rectangle(0, 0, _
                                                 CInt(bmBounds.Width), CInt(bmBounds.Height))
                    Dim destBounds = img.GetBounds(GraphicsUnit.Pixel)
                    Dim bmDest = New System.Drawing.Rectangle(0, 0, _
                                                 CInt(destBounds.Width), CInt(destBounds.Height))

                    ' Copy the chart meta to the new image.
                    graph.DrawImage(meta, bmDest, bmSource, GraphicsUnit.Pixel)

                    If Not Is_Landscape Then

                        ' Rotate it 270 degrees
                        img.RotateFlip(RotateFlipType.Rotate270FlipNone)


                    End If

                    Dim pdfImageControl As New PdfImageControl
                    ' The image is stored as an indexed-colour image in the PDF.
                    pdfImageControl.SaveAs = SaveImageAs.IndexedImage

                    Contents.SaveGraphicsState()

                    Using pimg = New PdfImage(document, img, pdfImageControl)
                        ' Draw the chart image onto the PDF.
                        Contents.DrawImage(pimg, Margin, borderDistanceFromBottom, rW, rH)

                    End Using
                    If Draw_Frame Then
                        ' Draw a border around the chart so you can see it on the PDF.
                        Contents.SetColorStroking(System.Drawing.Color.Gray)
                        Dim w As Single = 0.03
                        Contents.SetLineWidth(w)
                        Contents.DrawRectangle(Margin, borderDistanceFromBottom, rW, rH, PaintOp.Stroke)
                        Contents.SetColorStroking(System.Drawing.Color.Black) 'reset color
                    End If

                    ' write text on top of chart
                    If Top_Text <> "" Then Contents.DrawText(Font, 10, pwidth / 2, pheight - Margin + Font.Descent(10) + 0.02, TextJustify.Center, DrawStyle.Normal, Drawing.Color.Black, Top_Text)

                    ' write text below chart
                    If Bottom_Text <> "" Then Contents.DrawText(Font, 10, pwidth / 2, borderDistanceFromBottom - Font.LineSpacing(10), TextJustify.Center, DrawStyle.Normal, Drawing.Color.Black, Bottom_Text)
                    ' Draw the form title
                    Contents.DrawText(Font, 10, pwidth / 2, borderDistanceFromBottom - 2 * Font.LineSpacing(10), TextJustify.Center, DrawStyle.Normal, Drawing.Color.Black, Text)
                    Contents.RestoreGraphicsState()

                End Using
            End Using
        End Using

        ' The link text sits one 10-point line below the frame, right-aligned to the margin.
        Dim y As Single = borderDistanceFromBottom - Font.LineSpacing(10)
        subst = "Back to index"
        Contents.DrawText(PDF_ArialBoldItalic, 12, pwidth - Margin, y, TextJustify.Right, DrawStyle.Underline, System.Drawing.Color.Blue, subst)
        Dim stheight As Single = PDF_ArialBoldItalic.LineSpacing(12)
        Dim stwidth As Single = PDF_ArialBoldItalic.TextWidth(12, subst)
        ' The clickable rectangle covers the link text with 0.1 inch to spare on each side.
        r = New PdfRectangle(pwidth - Margin - stwidth - 0.1, y - 0.1, pwidth - Margin + 0.1, y + stheight + 0.1)
        pdfPage.AddLinkAction("INDEX", r)

        With CHRT.ChartAreas(0).AxisY
            Dim AxisY_title_height As Single = 12
            Dim LineSp10 As Single = PDF_ArialBold.LineSpacing(AxisY_title_height)
            subst = "Chart of " & .Title & " vs motor control voltage"
            ' Records the chart name for the index page; the name comes from the Y axis title of
            ' CHRT and matches the bottom text given by the tab-based overload.
            CHART_INDEX += 1
            CHART_NAME(CHART_INDEX) = subst
            Dim Params(-1) As Double
            pdfPage.AddLocationMarker(CHART_NAME(CHART_INDEX), LocMarkerScope.LocalDest, DestFit.Fit, Params)
        End With
    End Sub

    ''' <summary>
    ''' Thin wrapper used by the export sequence.
    ''' </summary>
    Private Sub PDF_chart(TabPage2 As TabPage)
        PDF_DRAW_CHART(TabPage2)
    End Sub

    ''' <summary>
    ''' PDF counterpart of Draw_Text_on_Path: it scales the cached pixel points by PDF_SCALE, writes
    ''' each character with PDF_ArialBold into Contents and follows the curve toward lower point
    ''' indexes. P1 must be at least 1 because point P1 - 1 is read.
    ''' </summary>
    Private Sub PDF_Draw_Text_on_Path(ch As Chart, Ser_idx As Integer, P1 As Integer, Txt_color As Color, txt As String, above As Boolean)

        ' write a letter for each reference point ( Ser_idx, P1) on the given path
        ' disegna le legende verso destra scorrendo nel array da destra verso sx 

        Dim Super_Sonico As Boolean
        If txt.Contains("←") Or txt.Contains("→") Then
            Super_Sonico = True
        Else
            Super_Sonico = False
        End If

        Dim N_chars = txt.Length
        Dim text_font As Single = 12.0!
        Dim text_font_super As Single = 24.0!
        Dim MyFont As Single
        ' Text with an arrow uses 24-point characters, other text 12-point.
        If Super_Sonico Then MyFont = text_font_super Else MyFont = text_font

        Dim X2, X1 As Single
        Dim Y2, Y1 As Single

        X1 = PDF_SCALE * Data_Points_pix(Ser_idx)(P1).X
        X2 = PDF_SCALE * Data_Points_pix(Ser_idx)(P1 - 1).X

        Y1 = PDF_SCALE * Data_Points_pix(Ser_idx)(P1).Y
        Y2 = PDF_SCALE * Data_Points_pix(Ser_idx)(P1 - 1).Y

        Dim OldX As Single = X1
        Dim OldY As Single = Y1

        Dim dx = X2 - X1
        Dim dy = Y2 - Y1

        ' The angle is negated because the text is drawn with a Y scale of -1 below.
        Dim Slope As Single = dy / dx
        Dim Angle_font As Single = -Math.Atan(Slope)

        Dim L2 As Single
        Dim L_char As Single

        For i = 0 To N_chars - 1
            Dim p1_char = txt.Substring(i, 1)
            Dim font_height As Single = PDF_ArialBold.LineSpacing(MyFont)
            L_char = PDF_ArialBold.TextWidth(MyFont, p1_char)
            ' Spaces are widened by half, leaving a visible gap between words.
            If p1_char = " " Then
                L_char = L_char * 1.5
            End If
            Dim Txt_x, Txt_y As Single

            ' Each case sets the character position and its advance; the added 0.01 or 0.03 adds
            ' spacing between characters.
            If above Then
                If Super_Sonico Then
                    Txt_x = OldY + font_height * Math.Cos(Angle_font) * 0.1
                    Txt_y = OldX + font_height * Math.Sin(Angle_font) * 0.1

                    L2 = L_char * Math.Cos(Angle_font) + 0.01
                Else
                    Txt_x = OldY + 0.07
                    Txt_y = OldX

                    L2 = L_char * Math.Cos(Angle_font) + 0.01
                End If


            Else

                If Super_Sonico Then

                    Txt_x = OldY + font_height * Math.Cos(Angle_font) * 0.55
                    Txt_y = OldX + font_height * Math.Sin(Angle_font) * 0.55

                    L2 = L_char * Math.Cos(Angle_font) + 0.03
                Else

                    Txt_x = OldY + font_height * Math.Cos(Angle_font) * 1.0
                    Txt_y = OldX + font_height * Math.Sin(Angle_font) * 1.0

                    L2 = L_char * Math.Cos(Angle_font) + 0.03

                End If


            End If

            OldX = OldX + L2

            ' The state is saved and restored per character so each translate, flip and rotate
            ' applies only to that character.
            Contents.SaveGraphicsState()
            Contents.TranslateScaleRotate(Txt_y, Txt_x, 1, -1, Angle_font)
            Contents.DrawText(PDF_ArialBold, MyFont, 0, 0.1, TextJustify.Left, DrawStyle.Normal, Txt_color, p1_char)

            Contents.RestoreGraphicsState()


            ' move to the next segment of the curve when the text passes its end
            If OldX + L2 / 2 > X2 Then
                Do
                    P1 = P1 - 1
                    If P1 - 2 <= 0 Then
                        Exit Do
                    End If
                    X2 = PDF_SCALE * Data_Points_pix(Ser_idx)(P1 - 1).X
                    If X2 > OldX + L2 / 2 Then Exit Do
                Loop


                ' As in Draw_Text_on_Path, the slope changes only while more than two points
                ' remain.
                If P1 - 2 > 0 Then
                    X1 = PDF_SCALE * Data_Points_pix(Ser_idx)(P1).X
                    Y1 = PDF_SCALE * Data_Points_pix(Ser_idx)(P1).Y
                    Y2 = PDF_SCALE * Data_Points_pix(Ser_idx)(P1 - 1).Y

                    Slope = (Y2 - Y1) / (X2 - X1)
                    Angle_font = -Math.Atan(Slope)
                End If
            End If
            ' y = slope * (x - x1) + y1

            OldY = Slope * (OldX - X1) + Y1
        Next

    End Sub


#End Region
#Region "Key"

    ''' <summary>
    ''' KeyDown sees the key here because KeyPreview is set in _Load; key code 27 is Escape.
    ''' </summary>
    Private Sub Me_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim i As Short
        i = CShort(e.KeyCode)
        Select Case i
            Case 27     ' escape key
                Me.Close()
        End Select


    End Sub

    Private Sub Calc_Grid_Chart_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
    End Sub

#End Region

#Region "TABPAGES"
    ''' <summary>
    ''' Owner-drawn tab header: the selected tab is dark red on white with two focus rectangles
    ''' inset 1 and 2 pixels, the others black on light gray.
    ''' </summary>
    Private Sub TabControl1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles TabControl1.DrawItem
        Dim tc As TabControl
        Dim backbrush As Brush
        Dim foreBrush As Brush
        Dim font As Font

        tc = CType(sender, TabControl)
        Dim gfx As Graphics = e.Graphics

        font = tc.Font

        ' First we'll draw the tab background...
        e.DrawBackground()
        ' To draw the text, we need coords, a brush, the tab text itself, a font, and a string format.
        Dim tabRect As RectangleF
        tabRect = tc.GetTabRect(e.Index)
        If tc.SelectedIndex = e.Index Then
            foreBrush = Brushes.DarkRed
            backbrush = Brushes.White
        Else
            foreBrush = Brushes.Black
            backbrush = Brushes.LightGray
        End If
        gfx.FillRectangle(backbrush, e.Bounds)
        gfx.DrawString(tc.TabPages(e.Index).Text, font, foreBrush, tabRect)


        If (e.Index = tc.SelectedIndex) Then
            Dim rect As New Rectangle

            rect = tc.GetTabRect(e.Index)
            rect.Inflate(-1, -1)
            ControlPaint.DrawFocusRectangle(e.Graphics, rect)
            rect.Inflate(-1, -1)
            ControlPaint.DrawFocusRectangle(e.Graphics, rect)
        End If

    End Sub
#End Region

#Region "VISIBLECHANGED"
    ''' <summary>
    ''' Draws the form title centred in a 32-pixel band across the top of whichever chart is
    ''' painted.
    ''' </summary>
    Private Sub Chart1_Paint(sender As Object, e As PaintEventArgs) Handles CHRT_Cooling_W.Paint, CHRT_Air_M3h.Paint, CHRT_Motor_W.Paint, CHRT_Noise_Rating.Paint, CHRT_Lp_dBa.Paint, CHRT_Heating_W.Paint, CHRT_Sensible_W.Paint
        Try
            Dim chart As System.Windows.Forms.DataVisualization.Charting.Chart = CType(sender, System.Windows.Forms.DataVisualization.Charting.Chart)
            Dim formato As New StringFormat
            formato.LineAlignment = StringAlignment.Center
            formato.Alignment = StringAlignment.Center
            Dim rct As RectangleF = New RectangleF(0.0F, 0.0F, CType(chart.ClientSize.Width, Single), 32.0F)
            e.Graphics.DrawString(Me.Text, Me.Font, Brushes.DarkBlue, rct, formato)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Each tab handler runs only when its tab becomes visible, sets the shared CHRT to the tab's
    ''' chart and rebuilds it, so switching tabs always refills the chart shown.
    ''' </summary>
    Private Sub Page1_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Page_Cooling_W.VisibleChanged

        If Page_Cooling_W.Visible Then
            CHRT = CHRT_Cooling_W

            ' add a series and so follow
            FILL_CHART()

        End If

    End Sub
    Private Sub Page2_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Page_Air_m3h.VisibleChanged

        If Page_Air_m3h.Visible Then
            CHRT = CHRT_Air_M3h
            FILL_CHART()
        End If
    End Sub
    Private Sub Page3_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Page_Motor_W.VisibleChanged

        If Page_Motor_W.Visible Then
            CHRT = CHRT_Motor_W
            FILL_CHART()
        End If
    End Sub
    Private Sub Page4_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Page_Noise_Rating.VisibleChanged

        If Page_Noise_Rating.Visible Then
            CHRT = CHRT_Noise_Rating
            FILL_CHART()
        End If
    End Sub
    Private Sub Page5_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Page_Lp_dBA.VisibleChanged

        If Page_Lp_dBA.Visible Then
            CHRT = CHRT_Lp_dBa
            FILL_CHART()
        End If
    End Sub
    Private Sub Page6_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Page_Heating_W.VisibleChanged

        If Page_Heating_W.Visible Then
            CHRT = CHRT_Heating_W
            FILL_CHART()
        End If
    End Sub
    Private Sub Page7_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Page_Sensible_W.VisibleChanged

        If Page_Sensible_W.Visible Then
            CHRT = CHRT_Sensible_W
            FILL_CHART()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Adds custom labels at log10 positions for values 1 to 9 in steps from 10^-4 to 10^7, keeping
    ''' only values inside each axis's minimum and maximum; each label spans log10(v) ± 0.05.
    ''' </summary>
    Private Sub Custom_axis_labels()
        Dim YY = CHRT.ChartAreas(0).AxisY
        Dim XX = CHRT.ChartAreas(0).AxisX

        For i = -4 To 7
            Dim k As Single = CSng(10 ^ i)
            Dim hi = k * 9
            Dim lowVal = k
            ' Label steps within one decade; each is multiplied by 10^i.
            Dim parts() = New Single() {1.0!, 1.2!, 1.4!, 1.6!, 1.8!, 2.0!, 2.5!, 3, 3.5!, 4, 5, 6, 7, 8, 9}
            Dim CustLabelFormat = "0.0"
            ' Decades below 1 get as many decimals as the negative exponent, e.g. i = -2 gives
            ' "0.00" and 0.05 is shown as "0.05".
            If i < 0 Then
                CustLabelFormat = "0." & StrDup(-i, "0")
            End If
            For k1 As Int16 = 0 To parts.GetUpperBound(0)
                Dim v = parts(k1) * k
                ' The value itself, not its logarithm, is compared with the axis limits.
                If v >= YY.Minimum AndAlso v <= YY.Maximum Then
                    Dim w = Math.Log10(v)
                    'the width of the custom label is 0.1 and it is centered on W when converted to image by CHART
                    YY.CustomLabels.Add(w - 0.05, w + 0.05, Format(v, CustLabelFormat), 0, LabelMarkStyle.LineSideMark, System.Windows.Forms.DataVisualization.Charting.GridTickTypes.All)

                End If
                ' X labels use the same positions but show whole numbers only.
                If v >= XX.Minimum AndAlso v <= XX.Maximum Then
                    Dim w = Math.Log10(v)

                    XX.CustomLabels.Add(w - 0.05, w + 0.05, Format(v, "0"), 0, LabelMarkStyle.LineSideMark, System.Windows.Forms.DataVisualization.Charting.GridTickTypes.All)
                End If

            Next

        Next


    End Sub

End Class
