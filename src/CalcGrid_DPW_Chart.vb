' Builds a chart of pressure drop against water flow on logarithmic axes, then can export it to a
' one-page PDF. On load, FILL_CHART clears the chart and rebuilds its area, axes and log-scale
' labels. It then groups consecutive calculation results by model name into curves and smooths
' each curve into many points. Each repaint converts every curve to pixel positions in
' Data_Points_pix and writes its legend text along the curve. The fields Series_idx and e_chrt
' carry state from Chart1_Paint into Nearest_X, so Nearest_X is only valid during that loop.
Option Compare Text
Option Strict Off
Option Explicit On


Imports PELNEDOR.modGeneral
Imports PELNEDOR.Hx_Data
Imports COILS_AriDataTyp_2012
Imports COILS_AriDataTyp_2012.ARI
Imports PELNEDOR.Pdf_Module
Imports PdfFileWriter
Imports System.Windows.Forms.DataVisualization.Charting


Public Class CalcGrid_DPW_Chart
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Set by the caller before the form loads; it picks which index range of results is plotted,
    ''' together with the current input's function type.
    ''' </summary>
    Public IS_COOLING As Boolean
    Private PDF_Document As PdfDocument
    Private BookmarkRoot As PdfBookmark
    Private PDF_PageHeight As Double = 8.27  ' A4 landscape height
    Private PDF_PageWidth As Double = 11.69 ' A4 landscape width
    Private CH_GRAPH As Graphics
    Private FirstLevelBookmark As PdfBookmark
    Private FirstLevelYPos As Double
    Private PDF_ArialBold As PdfFileWriter.PdfFont
    Private PDF_ArialBoldItalic As PdfFileWriter.PdfFont
    Private Pdf_Font_Size As Single = 12
    Private Contents As PdfContents
    Private Page As PdfPage
    Private PDF_SCALE As Double
    Private PDF_PageHeight_cm, PDF_PageWidth_cm As Double
    Private PDF_margin_cm_min, PDF_margin_x_cm, PDF_margin_y_cm As Single
    Private PDF_FileName As String


#Region "CHART VARS"

    Private Chart_Area_Bounds_Perc, Chart_Area_Bounds_Pix As RectangleF
    Private Plot_Bounds_in_Chart_Area_Perc, Plot_Bounds_Pix As RectangleF

    Private AxisX_min_pix As Single, AxisX_max_pix As Single
    Private AxisY_min_pix As Single, AxisY_max_pix As Single
    ''' <summary>
    ''' The outer bound of 30 means pixel positions can be held for at most 31 series (indices
    ''' 0..30). Paint fills this again on every repaint.
    ''' </summary>
    Private Data_Points_pix(30)() As PointF

    ' GRIGLIA 1
    Private grid_x_pix() As Single, gridx_count As Integer
    Private grid_y_pix() As Single, gridy_count As Integer
    ' GRIGLIA 2
    Private grid2_x_pix() As Single, grid2x_count As Integer
    Private grid2_y_pix() As Single, grid2y_count As Integer

    ' LABELS x,y
    Private lbl_x_pix() As Single, lbl_x_count As Integer, intv_lblx As Single
    Private lbl_y_pix() As Single, lbl_y_count As Integer, intv_lbly As Single
    Private PlotPosition As ElementPosition
    Private loaded As Boolean = False
    ''' <summary>
    ''' Alias of CHRT_DPW, assigned in _Load; every chart routine here goes through it, so it must
    ''' be set before FILL_CHART runs.
    ''' </summary>
    Private CHRT As Chart
    ''' <summary>
    ''' Distinct coil types in order of first appearance; a type's position in this list picks the
    ''' curve colour.
    ''' </summary>
    Private coil_Types As New List(Of Short)(0)
    Private coil_mdIdx As New List(Of Short)(0)
    ''' <summary>
    ''' Per-curve coil type and model index, filled when a curve is opened; holds at most 31 curves,
    ''' like Data_Points_pix.
    ''' </summary>
    Private coil_Type_of_curve(30) As Integer
    Private coil_mdIdx_of_curve(30) As Integer
    ''' <summary>
    ''' Per-curve legend text, side (above or below the line) and starting point index, recomputed
    ''' on each paint.
    ''' </summary>
    Private Legend(30) As String, Legend_Above(30) As Boolean, Legend_Start(30) As Integer
    Private Prec_Pos0, Prec_Pos1 As Integer
#End Region


    Private Sub _Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The alias must be set first, because FILL_CHART and everything it calls work only
        ' through CHRT.
        CHRT = CHRT_DPW
        ' Lets the form see Escape before focused child controls do, so the key handlers below can
        ' close it.
        Me.KeyPreview = True
        Call NotDLL.SetFormIcon(Me)
        Call FILL_CHART()
    End Sub


    ''' <summary>
    ''' Rebuilds the whole chart from the global result tables, so it must only run after
    ''' SetChartParameters has recreated the chart area. Data goes from Values_From_Calc into the
    ''' jagged array points, one row per curve. Each row is then smoothed and added to its series.
    ''' </summary>
    Private Sub FILL_CHART()
        SetChartParameters()
        Dim a As Single, b As Single, inp_pos As Integer, intltype As Integer
        Dim actual_name As String, next_name As String
        Dim Point_pos As Integer, idx As Integer, mdidx As Integer
        Dim points()() As System.Drawing.PointF
        Dim pt_count As Integer
        Try
            ARI.ErMesg = ""
            ' pulisci tutto
            CHRT.Annotations.Clear()
            ' assegna i titoli agli assi
            CHRT.ChartAreas(0).AxisX.Title = "l/h"
            ' Collects the distinct coil types and model indices over ymin..ymax; the lists are
            ' never cleared, so values from earlier loads stay in them.
            For inp_pos = ymin To ymax 'for each input data
                mdidx = Values_From_Calc(inp_pos).md
                intltype = CoilTypeTab1(inp_pos)
                If coil_Types.Contains(intltype) Then
                Else
                    coil_Types.Add(intltype)
                End If
                If coil_mdIdx.Contains(mdidx) Then
                Else
                    coil_mdIdx.Add(mdidx)
                End If
            Next
            ' Room for curve rows 0..30; a 32nd distinct model name in the plotted range would
            ' index past the end.
            ReDim points(30)
            idx = -1 ' first curve
            'assegna i valori a X e  Y in ALL_Result
            next_name = "-*."
            ' valuta quali siano gli estremi 
            Dim do_y2min, do_y2max, do_ymin, do_ymax As Short, prev_val As Single
            ' The range comes from two choices. For Raff or Risc, both ranges are ymin..ymax. For
            ' RaffRisc variants, cooling uses ymin..ymax and heating uses y2min..y2max. Otherwise,
            ' cooling uses y2min..y2max and heating uses ymin..ymax.
            Select Case CType(inp(ActualPos).QualiFun, QualiFun)
                Case QualiFun.Raff, QualiFun.Risc
                    do_y2min = ymin
                    do_y2max = ymax
                    do_ymin = ymin
                    do_ymax = ymax
                Case QualiFun.RaffRisc, QualiFun.RaffRisc_dm3h
                    do_y2min = ymin
                    do_y2max = ymax
                    do_ymin = y2min
                    do_ymax = y2max
                Case Else
                    do_ymin = ymin
                    do_ymax = ymax
                    do_y2min = y2min
                    do_y2max = y2max
            End Select
            Dim do_min, do_max As Short
            If IS_COOLING Then
                do_min = do_y2min
                do_max = do_y2max
            Else
                do_min = do_ymin
                do_max = do_ymax
            End If
            prev_val = 1.0E+10
            ' Only consecutive results with the same model name share a curve. A name that
            ' reappears after a different one starts a new curve.
            For Point_pos = do_min To do_max 'for each input data
                actual_name = Values_From_Calc(Point_pos).ActualModelName
                ' nella stessa serie possiamo avere coils con lo stesso motor
                If actual_name = next_name Then
                Else
                    ' siamo già su una coil diversa 
                    idx = idx + 1 ' else
                    pt_count = 0
                    next_name = actual_name
                    ' mettiamo anche nome della serie e commenti
                    If Not idx < CHRT.Series.Count Then Call Add_Series()
                    CHRT.Series(idx).LegendText = actual_name
                    coil_Type_of_curve(idx) = CoilTypeTab1(Point_pos)
                    coil_mdIdx_of_curve(idx) = Values_From_Calc(Point_pos).md
                End If ' same coil is or is not in the same series
                a = Values_From_Calc(Point_pos).qw
                ' Pressure drop is scaled by 9.81 for the kPa axis, e.g. a stored value of 2 plots
                ' at 19.62.
                b = Values_From_Calc(Point_pos).dpw * 9.81
                pt_count = pt_count + 1
                ' Grows the current curve's row by one slot while keeping the points already
                ' stored.
                ReDim Preserve points(idx)(pt_count - 1)
                points(idx)(pt_count - 1).X = a
                points(idx)(pt_count - 1).Y = b
                If b < prev_val Then prev_val = b
            Next ' for each input data
            ' TITOLI assi
            CHRT.ChartAreas(0).AxisY.Title = "kPa"
            Dim gpath As Drawing2D.GraphicsPath, mx As Drawing2D.Matrix, nofpt As Short, intix As Short
            ' Series count equals the number of curves opened above, so each index has a row in
            ' points.
            For idx = 0 To CHRT.Series.Count - 1
                gpath = New Drawing2D.GraphicsPath
                ' AddCurve fits a smooth cardinal spline through the raw points. Flatten then
                ' turns it into short straight segments within 0.04 units, and those many points
                ' replace the raw ones as the plotted line.
                gpath.AddCurve(points(idx))
                mx = New Drawing2D.Matrix
                ' A zero translation leaves the matrix as identity, so flattening does not move
                ' the points.
                mx.Translate(0, 0)
                gpath.Flatten(mx, 0.04F)
                nofpt = CShort(gpath.PathPoints.Length - 1)
                For intix = 0 To nofpt
                    CHRT.Series(idx).Points.AddXY(gpath.PathPoints(intix).X, gpath.PathPoints(intix).Y)
                Next
                mx.Dispose() : gpath.Dispose()
            Next
            For idx = 0 To CHRT.Series.Count - 1
                ' A curve's colour follows its coil type's position in coil_Types: first is blue,
                ' second black, third red. Any later type keeps the semi-transparent blue from
                ' Add_Series.
                Dim coiltype_idx As Integer = coil_Types.IndexOf(CShort(coil_Type_of_curve(idx)))
                If coiltype_idx = 0 Then CHRT.Series(idx).Color = Color.FromArgb(255, 0, 0, 255)
                If coiltype_idx = 2 Then CHRT.Series(idx).Color = Color.FromArgb(255, 255, 0, 0)
                If coiltype_idx = 1 Then CHRT.Series(idx).Color = Color.FromArgb(255, 0, 0, 0)
            Next
            CHRT.ChartAreas(0).BorderColor = Color.Black
            CHRT.ChartAreas(0).BorderDashStyle = ChartDashStyle.Solid
            CHRT.ChartAreas(0).BorderWidth = 2
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Resets the chart and rebuilds the area and axes. FILL_CHART calls it before reading
    ''' ChartAreas(0).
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
    ''' Removes series, annotations, titles, legends and chart areas, so Set_CHART_AREAS has to add
    ''' an area again afterwards.
    ''' </summary>
    Sub CLEAR_CHART()
        ' routine che cancella tutte le SERIES
        Try
            Dim idx As Integer
            For idx = 0 To CHRT.Series.Count - 1
                CHRT.Series(idx).Points.Clear()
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


#Region "AREAS"
    ''' <summary>
    ''' Lays out the single chart area and configures both axes as base-10 logarithmic, X 100..1500
    ''' and Y 1..50. Minimum and maximum must be set before Custom_axis_labels runs, because that
    ''' routine only adds labels that fall inside them.
    ''' </summary>
    Private Sub Set_CHART_AREAS()
        Try
            Dim AxisX, AxisY As System.Windows.Forms.DataVisualization.Charting.Axis
            ' assicura che sia visibile e vuota
            CHRT.Visible = True
            ' assicura che ci sia l'area di default
            If CHRT.ChartAreas.Count = 0 Then
                CHRT.ChartAreas.Add("default")
            End If
            With CHRT.ChartAreas(0)
                ' IMPORTANTE: stabilisce layout percentuale per area grafica e asse x/y
                .Position.Auto = False
                .Position.X = 0 : .Position.Y = 0
                .Position.Height = 100 : .Position.Width = 100
                ' definisce posizione di default dell'area di plotting e usala come default
                PlotPosition = .InnerPlotPosition
                PlotPosition.Auto = False
                PlotPosition.X = 10 : PlotPosition.Y = 5
                PlotPosition.Width = 95 - PlotPosition.X
                PlotPosition.Height = 84
            End With
            ' default antialiasing (prestazioni ok, qualit. no per pochi punti)
            CHRT.AntiAliasing = DataVisualization.Charting.AntiAliasingStyles.All
            CHRT.TextAntiAliasingQuality = DataVisualization.Charting.TextAntiAliasingQuality.High
            CHRT.BackColor = Color.White
            CHRT.BorderColor = Color.Black
            CHRT.BorderDashStyle = DataVisualization.Charting.ChartDashStyle.Solid
            CHRT.BorderWidth = 1
            AxisX = CHRT.ChartAreas(0).AxisX
            AxisY = CHRT.ChartAreas(0).AxisY
            ' TITOLI ASSI
            AxisX.TitleFont = Me.Font
            AxisY.TitleFont = Me.Font
            AxisX.TitleAlignment = System.Drawing.StringAlignment.Center
            AxisY.TitleAlignment = System.Drawing.StringAlignment.Center
            '----------------------------------------------------------------------------------------------------
            ' LABELS DEGLI ASSI
            AxisX.LabelStyle.Enabled = True
            AxisY.LabelStyle.Enabled = True
            AxisX.LabelStyle.Font = Me.Font
            AxisY.LabelStyle.Font = Me.Font
            ' The "0" format shows whole numbers, but the custom labels added later supply their
            ' own formats.
            AxisX.LabelStyle.Format = "0"
            AxisY.LabelStyle.Format = "0"
            ' LABELS tickmark
            AxisX.MajorTickMark.Enabled = True
            AxisY.MajorTickMark.Enabled = True
            ' griglia secondaria 
            AxisX.MinorGrid.Enabled = True
            AxisY.MinorGrid.Enabled = True
            ' LINEE GRIGLIA PRINCIPALE
            ' colori
            AxisX.MajorGrid.LineColor = Color.Gray
            AxisY.MajorGrid.LineColor = Color.Gray
            AxisX.MinorGrid.LineColor = Color.Gray
            AxisY.MinorGrid.LineColor = Color.Gray
            ' stili
            AxisX.MajorTickMark.LineDashStyle = ChartDashStyle.Solid
            AxisY.MajorTickMark.LineDashStyle = ChartDashStyle.Solid
            AxisX.MinorTickMark.LineDashStyle = ChartDashStyle.Solid
            AxisY.MinorTickMark.LineDashStyle = ChartDashStyle.Solid
            AxisX.MajorGrid.LineWidth = 1
            AxisY.MajorGrid.LineWidth = 1
            AxisX.MinorGrid.LineWidth = 1
            AxisY.MinorGrid.LineWidth = 1
            AxisX.MajorGrid.LineDashStyle = ChartDashStyle.Solid
            AxisY.MajorGrid.LineDashStyle = ChartDashStyle.Solid
            AxisX.MinorGrid.LineDashStyle = ChartDashStyle.Solid
            AxisY.MinorGrid.LineDashStyle = ChartDashStyle.Solid
            ' scale logaritmiche
            AxisX.IsMarginVisible = False
            AxisX.LabelStyle.IntervalType = DateTimeIntervalType.Number
            AxisX.IsLogarithmic = True
            AxisX.LogarithmBase = 10
            AxisX.Minimum = 100.0
            AxisX.Maximum = 1500
            AxisY.IsLogarithmic = True
            AxisY.LogarithmBase = 10
            AxisY.Minimum = 1.0
            AxisY.Maximum = 50.0
            ' Turns X labels vertical so the closely packed log-scale values do not overlap.
            CHRT.ChartAreas(0).AxisX.LabelStyle.Angle = -90
            Custom_axis_labels()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
#End Region


#Region "SERIES"

    ''' <summary>
    ''' Appends a line series named CURVE plus its index, also stored in Tag. It is hidden from the
    ''' legend because names are drawn on the curves during paint, and its default colour is blue
    ''' with alpha 150.
    ''' </summary>
    Private Sub Add_Series()
        Dim num As Integer
        num = CHRT.Series.Count
        Dim ASer As DataVisualization.Charting.Series = CHRT.Series.Add("CURVE" & num)
        With ASer
            .ChartType = DataVisualization.Charting.SeriesChartType.Line
            .Tag = num
            .BorderDashStyle = ChartDashStyle.Solid
            .BorderWidth = 2
            .IsVisibleInLegend = False
            .Color = Color.FromArgb(150, 0, 0, 255)
        End With
    End Sub

#End Region


#Region "Plotting of Legend on Curve"

    ''' <summary>
    ''' Linear scan over the pixel points of curve Series_idx, keeping the first index with the
    ''' smallest horizontal distance to X. On equal distances the earlier point wins, and an empty
    ''' series gives 0. It relies on Chart1_Paint having set e_chrt and Series_idx and filled
    ''' Data_Points_pix for that curve.
    ''' </summary>
    Private Function Nearest_X(ByVal X As Single)
        ' Returns: the index of the point whose X pixel position is closest to the passed x-value.
        Dim Ser As Series = e_chrt.Series(Series_idx)
        Dim smallest_y, delta_y As Single, idx_of_smallest As Integer
        Dim x1 As Single
        smallest_y = 1.0E+10
        For ix As Integer = 0 To Ser.Points.Count - 1
            x1 = Data_Points_pix(Series_idx)(ix).X
            delta_y = Math.Abs(X - x1)
            If delta_y < smallest_y Then
                smallest_y = delta_y
                idx_of_smallest = ix
            End If
        Next
        Return idx_of_smallest
    End Function

    ''' <summary>
    ''' Draws txt rotated to follow the curve's local direction, starting near point P1. The angle
    ''' comes from the straight line to the point four positions later, so P1 + 4 must be a valid
    ''' index. The paint Graphics state is saved and restored so the translate and rotate do not
    ''' affect later drawing.
    ''' </summary>
    Private Sub Draw_Text_on_Path(ByVal Ser_idx As Integer, ByVal P1 As Integer, ByVal Txt_color As Color, ByVal txt As String, ByVal above As Boolean)
        ' Draw the text along the path between two points.
        Try

            Dim gr As Graphics = CH_GRAPH
            Dim X1, Y1 As Single
            Dim dx, dy, angle As Single, txt_hh As Single
            Dim X_trasl, Y_trasl As Single
            Using the_brush As New SolidBrush(Txt_color)
                Dim the_font As System.Drawing.Font = Me.Font
                Dim font_font As System.Drawing.Font = Me.Font
                X1 = Data_Points_pix(Ser_idx)(P1).X
                dx = Data_Points_pix(Ser_idx)(P1 + 4).X
                Y1 = Data_Points_pix(Ser_idx)(P1).Y
                dy = Data_Points_pix(Ser_idx)(P1 + 4).Y ' have a look after 4 points
                X_trasl = X1
                Y_trasl = Y1
                ' ottiene l'inclinazione su una traslazione
                angle = (dy - Y1) / (dx - X1)
                angle = CSng(Math.Atan(angle))
                txt_hh = gr.MeasureString(txt, the_font).Height
                ' Save the graphics state.
                Dim gstate As System.Drawing.Drawing2D.GraphicsState = gr.Save()
                ' prendi l'inclinazione dell'altezza del font
                If above Then
                    Y_trasl = CSng(Y_trasl - txt_hh * Math.Cos(angle) + 4)
                    X_trasl = CSng(X_trasl + txt_hh * Math.Sin(angle))
                Else
                    Y_trasl = CSng(Y_trasl + txt_hh * Math.Sin(angle))
                    X_trasl = CSng(X_trasl + txt_hh * Math.Cos(angle))
                End If
                ' Translate to the point where we want to draw the text.
                gr.TranslateTransform(X_trasl, Y_trasl)
                '   Rotate.
                gr.RotateTransform(CSng(angle * 180.0 / Math.PI))
                '   Draw the text.
                gr.DrawString(txt, the_font, the_brush, 0, 0)
                ' Restore the graphics state.
                gr.Restore(gstate)
            End Using
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
#End Region

#Region "BUTTONS_HANDLERS"
    Private Sub CmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNext.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Exports the chart image to CHART.PDF in the current directory and opens it with the program
    ''' associated with PDF files.
    ''' </summary>
    Private Sub Cmd_Screen_To_PDF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_Screen_To_PDF.Click
        ' genera il file PDF con l'immagine del grafico e lo apre
        Dim PDF_FileName As String = CurDir() & "\" & "CHART.PDF"
        PDF_Document = New PdfDocument(PaperType.A4, True, UnitOfMeasure.Inch, PDF_FileName)
        BookmarkRoot = PDF_Document.GetBookmarksRoot()
        ' stabilisci gli attributi del documento
        Dim PDFinfo As PdfInfo
        PDFinfo = PdfInfo.CreatePdfInfo(PDF_Document)
        PDFinfo.Title("Garrerel")
        PDFinfo.Author("R.M.")
        PDFinfo.Subject("chart export")
        ' dimensioni della pagina
        Dim Hrz As Single = 8.27 : Dim Vrt As Single = 11.69
        ' definisce i caratteri da usare 0=normale , 1=bold, 2=bolditalic
        Dim Font_Name As String = "Arial"
        PDF_ArialBold = PdfFileWriter.PdfFont.CreatePdfFont(PDF_Document, Font_Name, FontStyle.Bold, True)
        PDF_ArialBoldItalic = PdfFileWriter.PdfFont.CreatePdfFont(PDF_Document, Font_Name, FontStyle.Bold Or FontStyle.Italic, True)
        ' prende l'immagine del grafico e lo trasferisce nel documento pdf
        Application.DoEvents()
        CHRT.Refresh()
        Application.DoEvents()
        Dim Doc As PdfDocument = PDF_Document
        Dim scale As Single = 4.0
        Dim Img_Font As PdfFileWriter.PdfFont = PDF_ArialBold
        Dim Draw_Border As Boolean = True
        Dim Top_Text As String = ""
        ' prende il titolo dell'asse y , quello dell'x è fisso
        With CHRT.ChartAreas.Item(0).AxisY
            Dim Bottom_Text As String = "Chart of " & .Title & " vs water flow"
            Dim Text_Font As PdfFileWriter.PdfFont = Img_Font
            Dim PdfPg As New PdfPage(Doc)
            Dim Pg_Height As Double = PdfPg.PageSize().Height
            Dim Pg_Width As Double = PdfPg.PageSize().Width
            Dim PdfCnt As New PdfContents(PdfPg)
            ' On a page taller than wide, the bitmap is rotated 270 degrees further down so the
            ' chart runs along the long side.
            Dim Is_Landscape As Boolean = Pg_Width > Pg_Height
            Dim Margin_X As Single = 0.6
            Dim Margin_Y As Single = 0.8
            ' Sizes are in inches, with 0.6 on each side and the image sitting 0.8 above the
            ' bottom edge. On an 11.69 by 8.27 page the image is 10.49 wide and 8.27 - 0.6 - 0.8 =
            ' 6.87 high.
            Dim Img_Width As Double = Pg_Width - Margin_X * 2
            Dim Img_Height As Double = Pg_Height - Margin_X - Margin_Y
            Dim Emf_Stream As IO.MemoryStream = Nothing
            ' salva il grafico come metafile
            Using ms As New IO.MemoryStream()
                ' The chart is saved as a vector metafile. Its buffer is wrapped in a new stream
                ' because the first stream is disposed when its Using block ends.
                CHRT.SaveImage(ms, ChartImageFormat.Emf)
                Emf_Stream = New IO.MemoryStream(ms.GetBuffer())
            End Using
            Using Emf As New System.Drawing.Imaging.Metafile(Emf_Stream)
                ' The metafile is rasterised at four times its size for a sharper PDF image, e.g.
                ' 800x600 becomes 3200x2400 pixels.
                Using Bmp As Image = New Bitmap(CInt(Emf.Width * scale), CInt(Emf.Height * scale))
                    Using gr As Graphics = Graphics.FromImage(Bmp)
                        gr.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                        Dim Src_Bounds As RectangleF = Emf.GetBounds(GraphicsUnit.Pixel)
                        Dim Src_Rect As New Rectangle(0, 0, CInt(Src_Bounds.Width), CInt(Src_Bounds.Height))
                        Dim Dst_Bounds As RectangleF = Bmp.GetBounds(GraphicsUnit.Pixel)
                        Dim Dst_Rect As New Rectangle(0, 0, CInt(Dst_Bounds.Width), CInt(Dst_Bounds.Height))
                        gr.DrawImage(Emf, Dst_Rect, Src_Rect, GraphicsUnit.Pixel)
                        If Not Is_Landscape Then Bmp.RotateFlip(RotateFlipType.Rotate270FlipNone)
                        Dim ImgCtrl As New PdfImageControl()
                        ImgCtrl.SaveAs = SaveImageAs.IndexedImage
                        PdfCnt.SaveGraphicsState()
                        Using PdfImg As New PdfImage(Doc, Bmp, ImgCtrl)
                            PdfCnt.DrawImage(PdfImg, Margin_X, Margin_Y, Img_Width, Img_Height)
                        End Using
                        If Draw_Border Then
                            PdfCnt.SetColorStroking(Color.Gray)
                            Dim Line_Width As Single = 0.03
                            PdfCnt.SetLineWidth(Line_Width)
                            PdfCnt.DrawRectangle(Margin_X, Margin_Y, Img_Width, Img_Height, PaintOp.Stroke)
                            PdfCnt.SetColorStroking(Color.Black)
                        End If
                        If Top_Text <> "" Then PdfCnt.DrawText(Text_Font, 10, Pg_Width / 2, Pg_Height - Margin_X + Text_Font.Descent(10) + 0.02, TextJustify.Center, DrawStyle.Normal, Color.Black, Top_Text)
                        ' PDF coordinates grow upward from the bottom, so the caption line and the
                        ' form's title on the next line both land in the bottom margin below the
                        ' image.
                        If Bottom_Text <> "" Then PdfCnt.DrawText(Text_Font, 10, Pg_Width / 2, Margin_Y - Text_Font.LineSpacing(10), TextJustify.Center, DrawStyle.Normal, Color.Black, Bottom_Text)
                        PdfCnt.DrawText(Text_Font, 10, Pg_Width / 2, Margin_Y - 2 * Text_Font.LineSpacing(10), TextJustify.Center, DrawStyle.Normal, Color.Black, Me.Text)
                        PdfCnt.RestoreGraphicsState()
                    End Using
                End Using
            End Using
            Dim inlin_x, inlin_y As Single, txt As String
            inlin_x = 12 : inlin_y = PDF_ArialBold.LineSpacing(inlin_x) : txt = "Chart of " & .Title & " vs motor water flow"
        End With
        ' Writes the finished document to disk; the file must be complete before the viewer is
        ' started.
        PDF_Document.CreateFile()
        ' Start the default PDF viewer app to see the file
        Dim p As System.Diagnostics.Process
        p = New System.Diagnostics.Process
        ' Starting a process with just a document path lets the shell pick the associated viewer.
        p.StartInfo = New System.Diagnostics.ProcessStartInfo(PDF_FileName)
        p.Start()
    End Sub
#End Region

#Region "KEYBOARDS_HANDLERS"
    ''' <summary>
    ''' Escape closes the form. Because KeyPreview is on, this works whichever control has focus.
    ''' </summary>
    Private Sub Me_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyAscii As Short = CShort(e.KeyCode)
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Also closes the form on an Escape character received through KeyPress.
    ''' </summary>
    Private Sub Calc_Grid_Chart_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        If AscW(e.KeyChar) = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
    End Sub
#End Region

#Region "TAB CONROLS DRAW ITEM"


    ''' <summary>
    ''' Owner-draw handler for tab headers. The selected tab gets a white background, dark red text
    ''' and two focus rectangles inset by 1 and 2 pixels. Other tabs get light grey with black text.
    ''' </summary>
    Private Sub TabControl1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim tabpg As TabControl = sender
        Dim g As Graphics = e.Graphics, bk_br, fr_br As Brush
        Dim whole_font As Drawing.Font = tabpg.Font
        e.DrawBackground()
        'controlla se uno è selezionato
        Dim tabTextArea As RectangleF = CType(tabpg.GetTabRect(e.Index), RectangleF)
        If tabpg.SelectedIndex = e.Index Then
            fr_br = System.Drawing.Brushes.DarkRed
            bk_br = System.Drawing.Brushes.White
        Else
            fr_br = System.Drawing.Brushes.Black
            bk_br = System.Drawing.Brushes.LightGray
        End If
        'fill in area
        g.FillRectangle(bk_br, e.Bounds)
        'draw title string
        g.DrawString(tabpg.TabPages(e.Index).Text, whole_font, fr_br, tabTextArea)
        If e.Index = tabpg.SelectedIndex Then
            Dim theRect As Rectangle = New Rectangle()
            theRect = tabpg.GetTabRect(e.Index)
            theRect.Inflate(-1, -1)
            System.Windows.Forms.ControlPaint.DrawFocusRectangle(e.Graphics, theRect)
            theRect.Inflate(-1, -1)
            System.Windows.Forms.ControlPaint.DrawFocusRectangle(e.Graphics, theRect)
        End If
    End Sub

#End Region


#Region "Chart Labels"
    ''' <summary>
    ''' Set during Chart1_Paint and read by Nearest_X, which takes no chart or series argument.
    ''' </summary>
    Private e_chrt As Chart
    Private Series_idx As Integer

    ''' <summary>
    ''' Runs on every repaint, because pixel positions change with the control's size. For each
    ''' curve it refills Data_Points_pix and picks a point index for its name. Even-numbered curves
    ''' get their name above the line and odd-numbered ones below, spread so that names of different
    ''' curves do not stack at the same spot.
    ''' </summary>
    Private Sub Chart1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles CHRT_DPW.Paint
        e_chrt = CHRT_DPW ' sender
        CH_GRAPH = e.Graphics
        Dim xAxis As Axis = e_chrt.ChartAreas(0).AxisX
        Dim yAxis As Axis = e_chrt.ChartAreas(0).AxisY

        ' Scroll all each series ( each coil)
        Dim tmp_ser As Series
        Dim nof_ser As Integer = e_chrt.Series.Count
        ' Series_idx is the shared field, not a local, because Nearest_X reads it for the curve
        ' being processed.
        For Series_idx = 0 To nof_ser - 1 ' draw label for all the series on the graph

            Dim ser As System.Windows.Forms.DataVisualization.Charting.Series = e_chrt.Series(Series_idx)
            tmp_ser = ser
            Dim nof_pts As Integer = ser.Points.Count
            ' The row is sized exactly to the series' point count and overwritten each paint, so
            ' it stays in step with the points FILL_CHART added.
            ReDim Data_Points_pix(Series_idx)(nof_pts - 1)
            Dim single_point As PointF = New PointF
            Dim point As DataPoint
            Dim chartArea As String = e_chrt.ChartAreas(0).Name
            ' fills an array with the points of the series in pixels
            For i As Short = 0 To CShort(nof_pts - 1)

                point = ser.Points(i) ' get the point at 1th series of chart
                ' Converts data point into screen coordinates.
                single_point.X = CSng(xAxis.ValueToPixelPosition(point.XValue))
                single_point.Y = CSng(yAxis.ValueToPixelPosition(point.YValues(0))) '"y" axis value of data point
                Data_Points_pix(Series_idx)(i) = single_point
            Next
            ' Axis limits in pixels, used to keep label positions off parts of a curve that lie
            ' outside the plot.
            Dim AxisX_min_pix As Double = xAxis.ValueToPixelPosition(xAxis.Minimum)
            Dim AxisX_max_pix As Double = xAxis.ValueToPixelPosition(xAxis.Maximum)
            If Series_idx = 0 Then
                ' azzera prec _ pos
                Prec_Pos0 = -11 : Prec_Pos1 = -11
            End If
            Dim Legend_Pos As Single, firstx As Single, lastx As Single
            Dim dx As Single, xmid As Single
            lastx = Data_Points_pix(Series_idx)(tmp_ser.Points.Count - 1).X
            firstx = Data_Points_pix(Series_idx)(0).X
            If lastx > AxisX_max_pix Then lastx = CSng(AxisX_max_pix)
            If firstx < AxisX_min_pix Then firstx = CSng(AxisX_min_pix)
            dx = lastx - firstx
            ' Candidate start points are one sixteenth of the visible width from the left and one
            ' eighth from the right.
            xmid = firstx + dx / 16
            Dim mx As Single = lastx - dx / 8
            Dim Legend_Start1, Legend_Start2 As Integer
            Legend_Start1 = Nearest_X(xmid)
            Legend_Start2 = Nearest_X(mx)
            Legend_Above(Series_idx) = True
            ' Even curves move rightward from Start1 and odd curves leftward from Start2. With 4
            ' curves, Start1 = 10 and Start2 = 90, curves 0..3 start at points 10, 50, 50 and 10,
            ' alternating above and below.
            Legend_Pos = Legend_Start1 + (Legend_Start2 - Legend_Start1) * Series_idx / nof_ser
            If Not Series_idx Mod 2 = 0 Then
                Legend_Above(Series_idx) = False
                Legend_Pos = Legend_Start2 - (Legend_Start2 - Legend_Start1) * (Series_idx + 1) / nof_ser
            End If
            Legend_Start(Series_idx) = CInt(Legend_Pos)
            Legend(Series_idx) = tmp_ser.LegendText
            Call Draw_Text_on_Path(Series_idx, Legend_Start(Series_idx), e_chrt.Series(Series_idx).Color, Legend(Series_idx), Legend_Above(Series_idx))
        Next
    End Sub

#End Region

#Region "Custom labels mgmt (ASSE X e Y)"
    ''' <summary>
    ''' Adds fixed labels at the nice values 1, 1.2, ..., 9 times each power of ten from 10^-4 to
    ''' 10^7, keeping only those inside each axis range. On a log axis the label positions are given
    ''' in log10 units, and each label spans ±0.05 around its value. For example, 250 on X sits at
    ''' 2.398 and is drawn as "250".
    ''' </summary>
    Private Sub Custom_axis_labels()
        Dim AxisY As System.Windows.Forms.DataVisualization.Charting.Axis = CHRT.ChartAreas(0).AxisY
        Dim AxisX As System.Windows.Forms.DataVisualization.Charting.Axis = CHRT.ChartAreas(0).AxisX
        Dim ScaleMult As Single, theposition As Single, themark As Single
        For multpower As Integer = -4 To 7
            ScaleMult = CSng(10 ^ multpower)
            theposition = ScaleMult * 9.0! ' un decimo piu basso
            themark = ScaleMult
            Dim valid_values() As Single = {1.0!, 1.2!, 1.4!, 1.6!, 1.8!, 2.0!, 2.5!, 3.0!, 3.5!, 4.0!, 5.0!, 6.0!, 7.0!, 8.0!, 9.0!}
            ' note that 0-4 IS NOT VISIBLE 
            Dim neg_format As String = "0.0"
            If multpower < 0 Then
                neg_format = "0." & StrDup(0 - multpower, "0")
            End If
            For pp As Short = 0 To CShort(valid_values.GetUpperBound(0))
                Dim x_values As Single = valid_values(pp) * ScaleMult
                If x_values >= AxisY.Minimum AndAlso x_values <= AxisY.Maximum Then
                    Dim tmpdd As Double = Math.Log10(x_values)
                    ' GridTickTypes.All draws a tick mark and a grid line at each custom label as
                    ' well as the text.
                    AxisY.CustomLabels.Add(tmpdd - 0.05, tmpdd + 0.05, Format(x_values, neg_format), 0, System.Windows.Forms.DataVisualization.Charting.LabelMarkStyle.LineSideMark, System.Windows.Forms.DataVisualization.Charting.GridTickTypes.All)
                End If
                If x_values >= AxisX.Minimum AndAlso x_values <= AxisX.Maximum Then
                    Dim tmpdd As Double = Math.Log10(x_values)
                    AxisX.CustomLabels.Add(tmpdd - 0.05, tmpdd + 0.05, Format(x_values, "0"), 0, System.Windows.Forms.DataVisualization.Charting.LabelMarkStyle.LineSideMark, System.Windows.Forms.DataVisualization.Charting.GridTickTypes.All)
                End If
            Next
        Next
    End Sub

#End Region


End Class
