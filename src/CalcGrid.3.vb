Option Compare Text

''' <summary>
''' PHASE 65 (MAINPROG): THE ROWS OF THE CALCULATION (TXTS, VALUES_FROM_CALC) IN GRD WITH THE CHOSEN
''' ROW MARKED, THE CHOICE OF A ROW, THE WAY BACK OR ON, THE EXPORTS OF THE GRID AS SHOWN AND THE
''' CHART OF THE VOLTAGE-DRIVEN SERIES.
''' </summary>
Partial Class CalcGrid
    Inherits System.Windows.Forms.Form

    ' WHERE PRINTONELIN0 WRITES (OUTTYPE); 9 WOULD KEEP THE LOGO AS A RESOURCE NAME (EXCEL_DOCX_LOGO_PARAMETERS).
    Private Enum GRID_OUT As Short
        TXT = 1
        XLSX
        PDF
        DOCX
        WORD
        PRINT
    End Enum

#Region "Load and choice"
    Private Sub CalcGrid_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim c As Short
        CLICKSTOP = 1
        NotDLL.SetFormIcon(Me)
        FrameParm(105)
        Text = FramLin()
        FanType = inp(ActualPos).FanType
        ToolStripStatusLabel1.Text = ""
        ' RESAMAX -3: THE CALCULATION FIXED ROW 1 AND SAVED IT BEFORE ITS RERUN (CALC_WITH_CORRECTED_EXT_PRESS).
        AllowSelectionOfRows = (inp(ActualPos).ResaMax <> -3)
        ' WITHOUT AN AUTOMATIC CHOICE (RESAMAX <> 0) THE FIRST ROW IS CHOSEN, AS CALC2 STARTS ITS OWN.
        If inp(ActualPos).Scelto < ymin Or inp(ActualPos).Scelto > ymax Then
            inp(ActualPos).Scelto = ymin
            inp(ActualPos).SelectedUnit = ymin
        End If
        If Not GrupLinesByModel.Checked Then GrupLinesByFunction.Checked = True
        If CalcGrid_LandScape Then ORIEN_LANDSCAPE.Checked = True Else ORIEN_PORTRAIT.Checked = True
        ' THE CHART PLOTS EACH MODEL AGAINST THE 1 TO 10 V STEPS OF THE RANGE.
        Cmd_Diagram.Visible = (Selected_Speed_Range = InpPosSpeed_1_TO_10V)
        COLUMN_WIDS()
        FORMAT_GRID()
        ' THE FILL WEIGHTS KEEP THE WIDTHS OF COLUMN_WIDS WHERE THE GRID DOES NOT DERIVE THEM FROM THE WIDTHS (MONO).
        For c = 0 To LastTxts
            grd.Columns(c).HeaderText = Txts(c, 0)
            grd.Columns(c).FillWeight = grd.Columns(c).Width
        Next
        grd.ColumnHeadersHeight = 48
        FILL_GRID()
    End Sub

    ''' <summary>
    ''' ONE GRID ROW PER TXTS ROW (THE TAG); ROWS OUTSIDE YMIN..YMAX AND Y2MIN..Y2MAX ARE HIDDEN, THE
    ''' SEPARATOR BETWEEN THE FUNCTIONS IS SHOWN WHEN GROUPED BY FUNCTION. GROUPED BY MODEL, EACH ROW
    ''' OF THE FIRST FUNCTION IS FOLLOWED BY THE ROW OF THE SECOND FOR THE SAME UNIT (AS SAVESELECTION
    ''' PAIRS THEM), AND THE ROWS LEFT OVER COME LAST.
    ''' </summary>
    Private Sub FILL_GRID()
        Dim Ord As New List(Of Short), t As Short, k As Short
        Dim v(LastTxts) As Object
        CLICKSTOP = 1
        ByCouples = GrupLinesByModel.Checked And y2max > 0
        If ByCouples Then
            For t = ymin To ymax
                For k = y2min To y2max
                    If Not Ord.Contains(k) AndAlso SAME_UNIT(t, k) Then
                        Ord.Add(t) : Ord.Add(k)
                        Exit For
                    End If
                Next
            Next
        End If
        For t = 1 To NumOfRows
            If Not Ord.Contains(t) Then Ord.Add(t)
        Next
        grd.Rows.Clear()
        For Each t In Ord
            For k = 1 To LastTxts
                v(k) = Txts(k, t)
            Next
            grd.Rows(grd.Rows.Add(v)).Tag = t
        Next
        grd.CurrentCell = Nothing
        ' EVERY ROW GETS A STYLE OF ITS OWN FOR THE COLOURS OF SETCOLORSBYFUNCTION (MONO'S ROWS SHARE THE TEMPLATE'S).
        For Each R As DataGridViewRow In grd.Rows
            R.DefaultCellStyle = New DataGridViewCellStyle(R.DefaultCellStyle)
            R.Visible = IN_RANGE(R.Tag) Or (R.Tag = y2min - 1 And Not ByCouples)
        Next
        SetColorsByFunction()
        MARK_CHOSEN()
        CLICKSTOP = 0
    End Sub

    Private Function IN_RANGE(ByVal t As Short) As Boolean
        Return (t >= ymin And t <= ymax) Or (t >= y2min And t <= y2max)
    End Function

    ' SAME SIZE, COIL AND SPEED: THE ROWS OF ONE UNIT IN THE TWO FUNCTIONS (SAVESELE.GIVEYSECFUN).
    Private Function SAME_UNIT(ByVal a As Short, ByVal b As Short) As Boolean
        Return Values_From_Calc(a).md = Values_From_Calc(b).md And CoilTypeTab1(a) = CoilTypeTab1(b) And _
            Values_From_Calc(a).ForTo_Speed_Value = Values_From_Calc(b).ForTo_Speed_Value
    End Function

    ' THE ROWS OF THE CHOSEN UNIT GET THE CHECK IMAGE AND A YELLOW BACKGROUND; THE CHOSEN ROW IS THE CURRENT ONE.
    Private Sub MARK_CHOSEN()
        Dim Chosen As Boolean
        For Each R As DataGridViewRow In grd.Rows
            Chosen = IN_RANGE(R.Tag) AndAlso SAME_UNIT(R.Tag, inp(ActualPos).Scelto)
            R.Cells(0).Value = If(Chosen, LblChecked.Image, LblUnchecked.Image)
            For Each C As DataGridViewCell In R.Cells
                C.Style = New DataGridViewCellStyle(C.Style) With {.BackColor = If(Chosen, Color.Yellow, Color.White)}
            Next
            If R.Tag = inp(ActualPos).Scelto Then grd.CurrentCell = R.Cells(CCols.Modello)
        Next
    End Sub

    ''' <summary>
    ''' A CLICK ON A ROW CHOOSES IT (INP(ACTUALPOS).SCELTO AND SELECTEDUNIT, AS CALC2 STORES ITS OWN
    ''' CHOICE); A ROW OF THE SECOND FUNCTION CHOOSES THE ROW OF THE FIRST FOR THE SAME UNIT.
    ''' </summary>
    Private Sub grd_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles grd.CellClick
        If e.RowIndex < 0 Or Not AllowSelectionOfRows Or CLICKSTOP <> 0 Then Exit Sub
        Dim t As Short = grd.Rows(e.RowIndex).Tag, k As Short = t
        If Not IN_RANGE(t) Then Exit Sub
        If t > ymax Then
            k = ymin
            Do While k <= ymax AndAlso Not SAME_UNIT(k, t)
                k += 1
            Loop
            If k > ymax Then Exit Sub
        End If
        inp(ActualPos).Scelto = k
        inp(ActualPos).SelectedUnit = k
        MARK_CHOSEN()
    End Sub

    Private Sub GrupLinesByModel_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles GrupLinesByModel.CheckedChanged
        If CLICKSTOP = 0 Then FILL_GRID()
    End Sub

    Private Sub ORIEN_LANDSCAPE_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ORIEN_LANDSCAPE.CheckedChanged
        CalcGrid_LandScape = ORIEN_LANDSCAPE.Checked
    End Sub

    ''' <summary>
    ''' THE OPERATING DATA OF THE POSITION AS ASKOPERDATA2 TOOK THEM, ONE LINE PER FUNCTION
    ''' CALCULATED, FOR THE HEADS OF THE EXPORTS AND THE NOTES OF THE CHART (FRAME 105, AFTER THE TITLE).
    ''' </summary>
    Private Function OPERATING_CONDITIONS() As String
        Dim t(8) As String, f As Short, s As String = "", w As String
        FrameParm(105)
        For f = 0 To 8
            t(f) = FramLin()
        Next
        For Each f In {Funct.Raff, Funct.Risc}
            If inp(ActualPos).QualiFun = 3 - f Then Continue For
            With If(f = Funct.Raff, inp(ActualPos).Raff, inp(ActualPos).Risc)
                If IsWaterFlow And Qw_lh Then
                    w = t(7) & " " & Format(.IQW, "0") & " l/h"
                ElseIf IsWaterFlow Then
                    w = t(7) & " " & Format(.IQWI, "0.000") & " l/s"
                ElseIf IsWaterDrop Then
                    w = t(8) & " " & Format(.IDPWI, "0.0") & " kPa"
                Else
                    w = t(6) & " " & Format(.ITU, "0.0") & " °C"
                End If
                s &= t(3 - f) & ": " & t(3) & " " & Format(If(f = Funct.Raff And inp(ActualPos).IsSensPower = 0, .PRI, .PSI), "0") & " W; " & _
                    t(4) & " " & Format(.TS, "0.0") & " °C" & If(f = Funct.Raff, ", " & Format(inp(ActualPos).UR1, "0") & " %", "") & "; " & _
                    t(5) & " " & Format(.TE, "0.0") & " °C, " & w & vbCrLf
            End With
        Next
        Return s.TrimEnd
    End Function
#End Region

#Region "Buttons"
    Private Sub Cmd_BACK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cmd_BACK.Click
        SetReqNextStep(2, Me)
    End Sub

    ' THE CHOSEN ROW GOES TO VALUES_FOR_PROJ_SAVING FOR THE LATER PHASES; A ROW WITHOUT ITS SECOND FUNCTION STAYS HERE.
    Private Sub Cmd_NEXT_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cmd_NEXT.Click
        Dim Cancel As Short = 0
        If AllowSelectionOfRows Then SaveSelection(Cancel)
        If Cancel = 0 Then SetReqNextStep(1, Me)
    End Sub

    Private Sub Cmd_EXIT_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cmd_EXIT.Click
        SetReqNextStep(4, Me)
    End Sub

    Private Sub Cmd_Diagram_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cmd_Diagram.Click
        Using Chart As New CalcGrid_Chart
            Chart.lbl_NOTES.Text = OPERATING_CONDITIONS()
            Chart.ShowDialog()
        End Using
    End Sub

    Private Sub CmdExport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdExport.Click
        EXPORT(GRID_OUT.TXT, False)
    End Sub

    Private Sub CmdExcel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdExcel.Click
        EXPORT(GRID_OUT.XLSX, True)
    End Sub

    Private Sub Cmd_PDF_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cmd_PDF.Click
        EXPORT(GRID_OUT.PDF, False)
    End Sub

    Private Sub CMD_PDF_VIEW_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CMD_PDF_VIEW.Click
        EXPORT(GRID_OUT.PDF, True)
    End Sub

    Private Sub Cmd_WORD_EXPORT_VISIB_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cmd_WORD_EXPORT_VISIB.Click
        EXPORT(GRID_OUT.DOCX, True)
    End Sub

    Private Sub Cmd_WORD_EXPORT_INVISIB_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cmd_WORD_EXPORT_INVISIB.Click
        EXPORT(GRID_OUT.WORD, False)
    End Sub

    Private Sub CMD_print_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CMD_print.Click
        EXPORT(GRID_OUT.PRINT, False)
    End Sub
#End Region

#Region "Exports"
    ''' <summary>
    ''' WRITES THE GRID AS SHOWN TO A NEW FILE OF THE KIND OUT (WORD: PRINTED BY WORD UNSEEN; PRINT:
    ''' THROUGH THE PREVIEW), NAMES THE FILE IN THE STATUS BAR AND, WITH SHOW, OPENS IT IN ITS VIEWER.
    ''' </summary>
    Private Sub EXPORT(ByVal Out As GRID_OUT, ByVal Show As Boolean)
        Dim FileName As String = "", File_Path As String = "", Scale_Factor As Single = 1
        Try
            OutType = Out
            Select Case Out
                Case GRID_OUT.TXT
                    FileName = GRID_FILE(".TXT")
                Case GRID_OUT.PDF
                    FileName = GRID_FILE(".pdf")
                    FileClose(1)
                    Document = New PdfFileWriter.PdfDocument(PdfFileWriter.PaperType.A4, CalcGrid_LandScape, PdfFileWriter.UnitOfMeasure.cm, FileName)
                    ArialNormal = PdfFileWriter.PdfFont.CreatePdfFont(Document, "Arial", FontStyle.Regular, True)
                    ArialBold = PdfFileWriter.PdfFont.CreatePdfFont(Document, "Arial", FontStyle.Bold, True)
                    PDF_FONT_SIZE = 8
                    PDF_NEW_PAGE()
                Case GRID_OUT.XLSX
                    FileName = GRID_FILE(".XLSX")
                    XLSX_Document = New SpreadsheetLight.SLDocument
                    XLSX_InsertLogo()
                Case GRID_OUT.DOCX
                    FileName = GRID_FILE(".DOCX")
                    documentDocX = Novacode.DocX.Create(FileName)
                    documentDocX.Landscape = CalcGrid_LandScape
                    Excel_DOCX_Logo_Parameters(File_Path, Scale_Factor)
                    If File_Path <> "" Then
                        Using Logo As New Bitmap(File_Path)
                            documentDocX.InsertParagraph().AppendPicture(File_Path, CInt(Logo.Width / Scale_Factor), CInt(Logo.Height / Scale_Factor))
                        End Using
                    End If
                Case GRID_OUT.WORD
                    Word_VerifyVersion(Application)
                    If WordUnavailableMsg <> "" Then
                        MsgBox(WordUnavailableMsg)
                        Exit Sub
                    End If
                    If IsNothing(Application) Then Application = CreateObject("Word.Application")
                    Application.Visible = False
                    ThisDocument = Application.Documents.Add
                    ThisDocument.PageSetup.Orientation = If(CalcGrid_LandScape, 1, 0)
                    WdSln = Application.Selection
                Case GRID_OUT.PRINT
                    documentContents = ""
            End Select
            WRITE_GRID()
            Select Case Out
                Case GRID_OUT.TXT
                    FileClose(1)
                Case GRID_OUT.PDF
                    PDF_TABLE_LINES()
                    Document.CreateFile()
                Case GRID_OUT.XLSX
                    XLSX_Document.SaveAs(FileName)
                Case GRID_OUT.DOCX
                    documentDocX.Save()
                Case GRID_OUT.WORD
                    ThisDocument.PrintOut(Background:=False)
                    ThisDocument.Close(0)
                    Application.Quit(0)
                    Application = Nothing
                Case GRID_OUT.PRINT
                    stringToPrint = documentContents
                    PrintDocument1.DefaultPageSettings.Landscape = CalcGrid_LandScape
                    PrintPreviewDialog1.Document = PrintDocument1
                    PrintPreviewDialog1.ShowDialog()
            End Select
            ToolStripStatusLabel1.Text = FileName
            If Show Then SHOW_FILE(FileName)
        Catch ex As Exception
            FileClose(1)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' TEXT AND PDF GO WHERE OPENARCHDAT PUTS THEM, BESIDE THE PROJECT (OR IN THE TEMP FOLDER BEFORE
    ''' ONE IS SAVED OR OPENED), THE TEXT OPEN AS FILE 1; XLSX AND DOCX TO THE FIRST FREE
    ''' PROG_USER_FC_n OF THE TEMP FOLDER, AS THE OFFER'S XLSX (VBVAR.14).
    ''' </summary>
    Private Function GRID_FILE(ByVal Ext As String) As String
        Dim Proj As String = ProjArchiv
        Dim Temp As String = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & PROG_USER & "_FC"
        If Ext = ".TXT" Or Ext = ".pdf" Then
            If ProjArchiv = "" Then ProjArchiv = Temp
            File_Is_for_Save_TEXTS = (Ext = ".TXT")
            File_Is_for_Save_PDF = (Ext = ".pdf")
            GRID_FILE = OpenArchDat()
            File_Is_for_Save_TEXTS = False
            File_Is_for_Save_PDF = False
            ProjArchiv = Proj
            Exit Function
        End If
        GRID_FILE = OUT_FILE(Ext)
        ProjArchiv = Proj
    End Function

    ' OPENS THE FILE IN ITS VIEWER (UNDER MONO THROUGH XDG-OPEN); WITHOUT ONE THE FILE STAYS AS WRITTEN.
    Private Sub SHOW_FILE(ByVal FileName As String)
        Dim Proj As String = ProjArchiv
        ProjArchiv = FileName
        OPEN_APPLICATION_TO_SHOW_FILE(IO.Path.GetExtension(FileName))
        ProjArchiv = Proj
    End Sub

    ''' <summary>
    ''' THE HEAD (TITLE, SERIES, OPERATING DATA), THE TABLE OF THE VISIBLE COLUMNS AND ROWS IN THEIR
    ''' ORDER WITH THE HEADINGS FIRST, AND THE FOOT NOTE, TO THE OUTPUT OF OUTTYPE.
    ''' </summary>
    Private Sub WRITE_GRID()
        Dim Cols As List(Of Integer) = SHOWN_COLS()
        Dim Rows As New List(Of DataGridViewRow) From {Nothing}
        Dim r As Integer, j As Integer, Wid As New List(Of Integer)
        Rows.AddRange(From Row As DataGridViewRow In grd.Rows Where Row.Visible)
        XSL_Bold = True
        TXT = Text
        PrintOneLin0()
        XSL_Bold = False
        For Each TXT In Split(SelectedFanTypeName & " " & SelectedEsecuzName & vbCrLf & OPERATING_CONDITIONS() & vbCrLf, vbCrLf)
            PrintOneLin0()
        Next
        Select Case OutType
            Case GRID_OUT.TXT, GRID_OUT.PRINT
                For j = 0 To Cols.Count - 1
                    Wid.Add(Rows.Max(Function(Row) CELL_TEXT(Row, Cols(j)).Length) + 2)
                Next
                For Each Row As DataGridViewRow In Rows
                    TXT = String.Concat(Cols.Select(Function(c, n) CELL_TEXT(Row, c).PadLeft(Wid(n))))
                    PrintOneLin0()
                Next
            Case GRID_OUT.XLSX
                STYLE_HEADER = XLSX_Document.CreateStyle
                STYLE_HEADER.Font.Bold = True
                STYLE_HEADER.SetWrapText(True)
                STYLE_HEADER.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, Color.LightCyan, Color.LightCyan)
                XlsFirstRowTable = XlsRow + 1
                For r = 0 To Rows.Count - 1
                    XlsRow += 1
                    For j = 0 To Cols.Count - 1
                        XLSX_Document.SetCellValue(XlsRow, j + 1, CELL_TEXT(Rows(r), Cols(j)))
                    Next
                Next
                XLSX_Document.SetCellStyle(XlsFirstRowTable, 1, XlsFirstRowTable, Cols.Count, STYLE_HEADER)
                XLSX_Document.AutoFitColumn(1, Cols.Count)
            Case GRID_OUT.DOCX
                data_table = documentDocX.InsertTable(Rows.Count, Cols.Count)
                data_table.AutoFit = Novacode.AutoFit.Window
                data_table.SetWidths(Cols.Select(Function(c) CSng(grd.Columns(c).Width)).ToArray)
                For r = 0 To Rows.Count - 1
                    Format_f = New Novacode.Formatting With {.Size = 8, .Bold = (r = 0), .FontColor = ROW_COLOR(Rows(r))}
                    For j = 0 To Cols.Count - 1
                        data_table.Cell(r, j).Paragraphs(0).Append(CELL_TEXT(Rows(r), Cols(j)), Format_f)
                    Next
                Next
            Case GRID_OUT.WORD
                WdRng = ThisDocument.Content
                WdRng.Collapse(0)
                Wdtbl = WdSln.Tables.Add(WdRng, Rows.Count, Cols.Count)
                For Wd_Tbl_row = 1 To Rows.Count
                    For j = 0 To Cols.Count - 1
                        Wdtbl.Cell(Wd_Tbl_row, j + 1).Range.Text = CELL_TEXT(Rows(Wd_Tbl_row - 1), Cols(j))
                    Next
                Next
                WdSln.EndOf(6, 0)
            Case GRID_OUT.PDF
                PDF_TABLE(Rows)
        End Select
        TXT = ""
        PrintOneLin0()
        XLSX_FOOT_NOTE()
    End Sub

    Private Function SHOWN_COLS() As List(Of Integer)
        Return (From C As DataGridViewColumn In grd.Columns Where C.Visible Select C.Index).ToList
    End Function

    ' THE TEXT OF A CELL AS SHOWN, ON ONE LINE (R NOTHING: THE HEADING); THE CHOSEN ROW HAS "*" IN THE SELECTION COLUMN.
    Private Function CELL_TEXT(ByVal R As DataGridViewRow, ByVal c As Integer) As String
        If R Is Nothing Then Return Trim(Replace(Replace(grd.Columns(c).HeaderText, vbCr, " "), vbLf, " "))
        If c = 0 Then Return If(R.Cells(0).Value Is LblChecked.Image, "*", "")
        Return Trim("" & R.Cells(c).Value)
    End Function

    Private Function ROW_COLOR(ByVal R As DataGridViewRow) As Color
        If R Is Nothing OrElse R.DefaultCellStyle.ForeColor.IsEmpty Then Return Color.Black
        Return R.DefaultCellStyle.ForeColor
    End Function

    ''' <summary>
    ''' WRITES TXT AS THE NEXT LINE OF THE OUTPUT OF OUTTYPE (IN BOLD WITH XSL_BOLD WHERE THE OUTPUT
    ''' HAS FONTS); AN EMPTY TXT (OR NOTHING) LEAVES AN EMPTY LINE.
    ''' </summary>
    Private Sub PrintOneLin0()
        TXT &= ""
        Select Case OutType
            Case GRID_OUT.TXT
                PrintLine(1, TXT)
            Case GRID_OUT.PRINT
                documentContents &= TXT & vbCrLf
            Case GRID_OUT.XLSX
                XLSX_PrintLine0()
            Case GRID_OUT.DOCX
                Paragraph1 = documentDocX.InsertParagraph(TXT)
                If XSL_Bold Then Paragraph1.Bold()
            Case GRID_OUT.WORD
                WdSln.Font.Bold = XSL_Bold
                WdSln.TypeText(TXT)
                WdSln.TypeParagraph()
            Case GRID_OUT.PDF
                PDF_NEXT_LINE()
                Contents.DrawText(If(XSL_Bold, ArialBold, ArialNormal), PDF_FONT_SIZE, PDF_X, PDF_Y + ArialNormal.Descent(PDF_FONT_SIZE), _
                    PdfFileWriter.TextJustify.Left, PdfFileWriter.DrawStyle.Normal, Color.Black, TXT)
        End Select
    End Sub

    ' A4 PAGE WITH 1.5 CM MARGINS, IN CM FROM THE BOTTOM LEFT; PDF_Y IS THE BOTTOM OF THE LAST LINE WRITTEN.
    Private Sub PDF_NEW_PAGE()
        Page = New PdfFileWriter.PdfPage(Document)
        Contents = New PdfFileWriter.PdfContents(Page)
        Contents.SetLineWidth(0.02)
        PDF2_PageWidth = Page.PageSize.Width
        PDF2_PageHeight = Page.PageSize.Height
        PDF_X = 1.5
        PDF_Y = PDF2_PageHeight - 1.5
        PDF_PREC_Y = -1
    End Sub

    ' MOVES PDF_Y ONE LINE DOWN; A LINE PAST THE BOTTOM MARGIN GOES ON A NEW PAGE, BELOW THE HEADINGS IF A TABLE IS OPEN.
    Private Sub PDF_NEXT_LINE()
        Dim Table As Boolean = (PDF_PREC_Y >= 0)
        If PDF_Y - ArialNormal.LineSpacing(PDF_FONT_SIZE) < 1.5 Then
            PDF_TABLE_LINES()
            PDF_NEW_PAGE()
            If Table Then PDF_HEADING()
        End If
        PDF_Y -= ArialNormal.LineSpacing(PDF_FONT_SIZE)
    End Sub

    ''' <summary>
    ''' THE TABLE: COLUMN WIDTHS IN PROPORTION TO THE GRID'S OVER THE WIDTH BETWEEN THE MARGINS, THE
    ''' HEADINGS WRAPPED IN BOLD (AGAIN AT THE TOP OF EVERY PAGE), A LINE UNDER EVERY ROW.
    ''' </summary>
    Private Sub PDF_TABLE(ByVal Rows As List(Of DataGridViewRow))
        Dim x As Single, Tot As Single = SHOWN_COLS().Sum(Function(c) grd.Columns(c).Width)
        ReDim box(LastTxts)
        For Each c In SHOWN_COLS()
            PDF_ColumnWidth(c) = (PDF2_PageWidth - 2 * PDF_X) * grd.Columns(c).Width / Tot
            box(c) = New PdfFileWriter.TextBox(PDF_ColumnWidth(c) - 0.1)
            box(c).AddText(ArialBold, PDF_FONT_SIZE, CELL_TEXT(Nothing, c))
        Next
        PDF_HEADING()
        For Each Row As DataGridViewRow In Rows.Skip(1)
            PDF_NEXT_LINE()
            x = PDF_X
            For Each c In SHOWN_COLS()
                Contents.DrawText(ArialNormal, PDF_FONT_SIZE, x + PDF_ColumnWidth(c) / 2, PDF_Y + ArialNormal.Descent(PDF_FONT_SIZE), _
                    PdfFileWriter.TextJustify.Center, PdfFileWriter.DrawStyle.Normal, ROW_COLOR(Row), CELL_TEXT(Row, c))
                x += PDF_ColumnWidth(c)
            Next
            Contents.DrawLine(PDF_X, PDF_Y, PDF2_PageWidth - PDF_X, PDF_Y)
        Next
        PDF_TABLE_LINES()
    End Sub

    ' THE HEADINGS BETWEEN TWO LINES; THE TABLE ON THIS PAGE STARTS AT THE UPPER ONE (PDF_PREC_Y).
    Private Sub PDF_HEADING()
        Dim x As Single = PDF_X, y As Double, Low As Double = PDF_Y
        PDF_PREC_Y = PDF_Y
        For Each c In SHOWN_COLS()
            y = PDF_Y
            Contents.DrawText(x + 0.05, y, 0, 0, 0, 0, PdfFileWriter.TextBoxJustify.Center, box(c))
            Low = Math.Min(Low, y)
            x += PDF_ColumnWidth(c)
        Next
        Contents.DrawLine(PDF_X, PDF_Y, PDF2_PageWidth - PDF_X, PDF_Y)
        PDF_Y = Low
        Contents.DrawLine(PDF_X, PDF_Y, PDF2_PageWidth - PDF_X, PDF_Y)
    End Sub

    ' THE VERTICAL LINES OF THE TABLE ON THIS PAGE, FROM ITS TOP TO THE LAST ROW; THE TABLE IS THEN CLOSED.
    Private Sub PDF_TABLE_LINES()
        If PDF_PREC_Y < 0 Then Exit Sub
        Dim x As Single = PDF_X
        Contents.DrawLine(x, PDF_PREC_Y, x, PDF_Y)
        For Each c In SHOWN_COLS()
            x += PDF_ColumnWidth(c)
            Contents.DrawLine(x, PDF_PREC_Y, x, PDF_Y)
        Next
        PDF_PREC_Y = -1
    End Sub

    ''' <summary>
    ''' THE TEXT OF THE PRINT, PAGE AFTER PAGE, IN A FIXED-PITCH FONT SMALL ENOUGH FOR THE WIDEST LINE.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage
        Dim Chars As Integer, Lines As Integer, Widest As String
        Widest = Split(documentContents, vbCrLf).OrderByDescending(Function(s) s.Length).First
        PrinterFont = New Font(FontFamily.GenericMonospace, 9)
        Do While PrinterFont.Size > 4 AndAlso e.Graphics.MeasureString(Widest, PrinterFont).Width > e.MarginBounds.Width
            PrinterFont = New Font(FontFamily.GenericMonospace, PrinterFont.Size - 0.5F)
        Loop
        e.Graphics.MeasureString(stringToPrint, PrinterFont, e.MarginBounds.Size, StringFormat.GenericTypographic, Chars, Lines)
        e.Graphics.DrawString(stringToPrint, PrinterFont, Brushes.Black, e.MarginBounds, StringFormat.GenericTypographic)
        stringToPrint = stringToPrint.Substring(Chars)
        e.HasMorePages = (stringToPrint.Length > 0)
        ' THE PREVIEW'S PRINT BUTTON STARTS FROM THE FIRST PAGE AGAIN.
        If Not e.HasMorePages Then stringToPrint = documentContents
    End Sub
#End Region

End Class
