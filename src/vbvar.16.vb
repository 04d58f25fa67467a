' Builds a printable offer from the positions in InOff and writes it to the output chosen by
' OutType: a rich text box, a PDF writer, a DOCX document built with Novacode, or Word. It also
' writes a summary table to an XLSX sheet. FaiTestoStampa opens the output and prints the title
' block through Titolo. It then calls DoOnePos for each position in turn, which prints the model,
' conditions, accessories, operating data, prices, descriptions and an optional drawing, and
' finally closes the output. Text passes through the shared string F: a routine sets it, often
' from FramLin after FrameParm, and calls SendPrn. Fields such as PDF2_SECTION_TYPE,
' DOCX_SECTION_TYPE and USE_TABS are set beforehand to steer layout. Option Compare Text makes
' every string comparison here case-insensitive.
Option Compare Text

Partial Module vbvar

    ''' <summary>
    ''' Table that receives header cells in DOCX output; Titolo creates it after the current
    ''' paragraph and sets it back to Nothing once the header block is done.
    ''' </summary>
    Dim DOCX_Current_Table As Novacode.Table
    Dim DOCX_Current_Paragraph As Novacode.Paragraph
    Dim DOCX_SECTION_TYPE As DOCX_SECTION
    Dim DOCX_TABLE_ROW As Integer
    ''' <summary>
    ''' Holds the array Titolo fills with alignments (-1, -1, 1) for the three DOCX header columns.
    ''' </summary>
    Dim DOCX_TABS_ALIGN() As Int32

    Dim LastFramNum As Integer

    Dim USE_TABS As Boolean

    Dim TextBox As System.Windows.Forms.RichTextBox

    Dim SelFontName As String
    Dim SelFontNameFixed As String
    Dim SelFontNameProp As String

    Dim QFun As Int16
    Dim TCustomer As String
    Dim TAgente As String
    Dim TJob As String
    Dim TOff As String
    Dim TPag As String
    Dim isng As Single

    Dim LefPack As Int16
    Dim IsCommonDescr As Int16

    ''' <summary>
    ''' Set after the shared description is printed at position 1, so the next PrintModel call
    ''' starts the model on a new page; PrintModel clears it again.
    ''' </summary>
    Dim Is_First_Page_And_Descr_Printed As Boolean

    Dim ArialNormal, PDF2_FONT As PdfFileWriter.PdfFont

    ''' <summary>
    ''' PrintModel compares PDF_Y with this value to tell whether anything has been written below
    ''' the page header.
    ''' </summary>
    Dim PDF_Y_UNDER_HEADER As Single
    Dim box2 As PdfFileWriter.TextBox

    ''' <summary>
    ''' Selects how PDF output places text: plain text, text with tab columns, or lines collected in
    ''' a text box and committed later.
    ''' </summary>
    Private PDF2_SECTION_TYPE As PDF2_SECTION
    Dim PDF2_PAGE_NUMBER As Integer
    Dim PDF2_2COLUMNS_TEXT As Boolean

    ''' <summary>
    ''' Module-level pair filled by Titolo with two frame lines; XLSX_SummaryTable_3 declares a
    ''' local FunzNam that hides it.
    ''' </summary>
    Dim FunzNam(2) As String
    ''' <summary>
    ''' Indexed by position number; DoOnePos adds a drawing after a position only where the entry is
    ''' True.
    ''' </summary>
    Dim DRAWING_at_Position() As Boolean

    Dim PDF2_DrawStyle As PdfFileWriter.DrawStyle


    Dim MyTableStyleName As String


    ''' <summary>
    ''' Writes the summary block two rows below the current XlsRow: a merged title over six columns,
    ''' a column-title row, then one row per product family with a quantity above zero and a final
    ''' accessories row.
    ''' </summary>
    Private Sub XLSX_SummaryTable_3()

        XlsRow = XlsRow + 2
        Dim XX1 As Int32 = XlsDescrCol
        ' Six columns, from XlsDescrCol to XlsDescrCol + 5, match the three two-column blocks that
        ' XLSX_SummaryRow writes.
        Dim XX2 As Int32 = XlsDescrCol + 5
        XLSX_MakeHeaderStyle(XX1, XX2)
        XLSX_Document.MergeWorksheetCells(XlsRow, XX1, XlsRow, XX2)
        XLSX_Document.SetCellValue(XlsRow, XX1, "Summary table")

        XLSX_SummaryRow("Product family", "Total quantity", "Total List price", "tit")

        ' Header styling is applied again after the column-title row has been written, using the
        ' same column span.
        XLSX_MakeHeaderStyle(XX1, XX2)

        Dim JJ As Short

        ' Local array of 26 names indexed like Tot_fancoil_Quant; indexes with no name assigned,
        ' such as 2 or 3, stay Nothing and would print an empty label if their quantity were above
        ' zero.
        Dim FunzNam(25) As String
        FunzNam(1) = "FxAS"
        FunzNam(10) = "FxAE"
        FunzNam(4) = "DFS"
        FunzNam(9) = "DFE"
        FunzNam(23) = "DFSL"
        FunzNam(24) = "DFEL"
        FunzNam(5) = "CWS"
        FunzNam(13) = "CWE"
        FunzNam(22) = "CWEJ"
        FunzNam(6) = "CFAS"
        FunzNam(11) = "CFAE"
        FunzNam(12) = "BFS"
        FunzNam(25) = "BFEL"
        FunzNam(7) = "WFS"
        FunzNam(14) = "WFE"

        ' Rows follow index order 1 to 25, not the order of the assignments above, so FxAS comes
        ' first, then DFS, CWS and so on.
        For JJ = 1 To 25
            If Tot_fancoil_Quant(JJ) > 0 Then
                XLSX_SummaryRow(FunzNam(JJ), Tot_fancoil_Quant(JJ), Tot_fancoil_price(JJ), "")
            End If

        Next

        If Tot_accessory_Quant > 0 Then
            XLSX_SummaryRow("ACCESSORIES", Tot_accessory_Quant, Tot_accessory_price, "")
        End If
    End Sub

    ''' <summary>
    ''' Expects four values: label, quantity, price and a marker. Each of the first three fills a
    ''' merged pair of cells, so with XlsDescrCol = 2 the pairs are columns 2-3, 4-5 and 6-7.
    ''' </summary>
    Private Sub XLSX_SummaryRow(ByVal ParamArray f1() As Object)

        XlsRow = XlsRow + 1
        Dim XX1 As Int32 = XlsDescrCol
        Dim XX2 As Int32

        Dim j As Short
        For j = 0 To 2
            XX2 = XX1 + 1

            XLSX_Document.MergeWorksheetCells(XlsRow, XX1, XlsRow, XX2)

            ' A missing value becomes an empty string so that SetCellValue always receives text or
            ' a number.
            If f1(j) Is Nothing Then f1(j) = ""

            ' Only the price value (index 2) gets a two-decimal number format, and only when it
            ' arrives as a Single.
            If j = 2 AndAlso TypeOf (f1(2)) Is Single Then
                XLSX_Apply_NUMBER_FORMAT(XX1, 2)
            End If
            XLSX_Document.SetCellValue(XlsRow, XX1, f1(j))

            XX1 = XX1 + 2

        Next

        ' The marker "tit" marks the column-title row, which keeps the header style; Option
        ' Compare Text also matches "TIT".
        If Not f1(3) = "tit" Then

            XX1 = XlsDescrCol

            ' For j = 0 and 1 this styles both cells of each pair: label cells at +0/+1 as
            ' bordered text, quantity cells at +2/+3 with no decimals, price cells at +4/+5 with
            ' two decimals.
            For j = 0 To 1

                XLSX_Document.SetCellStyle(XlsRow, XX1 + j + 4, XLSX_2DECIMAL_STYLE)
                XLSX_Document.SetCellStyle(XlsRow, XX1 + j + 2, XLSX_0DECIMAL_STYLE)
                XLSX_Document.SetCellStyle(XlsRow, XX1 + j, XLSX_LEFT_TEXT_STYLE_WITH_BORDERS)

            Next
        End If

    End Sub

    ''' <summary>
    ''' Entry point for producing the document in the requested format.
    ''' </summary>
    Sub FaiTestoStampa(ByVal [Out] As vbvar.OUT_TYPE)
        ' Any run-time error in the steps below is skipped and execution moves on to the next
        ' statement, so a failing output call does not stop the document.
        On Error Resume Next

        Dim MsgRis As Short
        Dim AA1 As String
        Dim ActualProduct As Int16

        OutType = [Out]

        MyTableStyleName = ""

        LastFramNum = 0

        SelFontNameFixed = "Lucida Console"
        SelFontNameProp = "Arial"

        'MS_WORD: per vedere selection start e lenght accendere ActiveWindow.ActivePane.View.ShowFormatMarks

        USE_TABS = False

        ' Lets the form process pending events before a possibly long output run starts.
        System.Windows.Forms.Application.DoEvents()

        If OutType = vbvar.OUT_TYPE.rtf_BOX Then

            TextBox = OfferShow.Rich_Text

        ElseIf OutType = vbvar.OUT_TYPE.PDF2 Then

        ElseIf OutType = vbvar.OUT_TYPE.DOCX Then
            ' DOCX output needs DOCX_START before anything is sent; the PDF2 branch has no setup
            ' step here.
            DOCX_START()
        Else
            ' Any OutType other than rtf_BOX, PDF2 and DOCX goes through Word; if Word reports a
            ' problem, the message is shown and nothing is printed.
            MainProg.Word_VerifyVersion(Application)  'chiama a sua volta WORD_GetApp(Application) e fa un po' di altri controlli
            If WordUnavailableMsg <> "" Then
                MsgBox(WordUnavailableMsg, MsgBoxStyle.Critical)
                Exit Sub
            End If

            AA1 = "...."
            Load_PROGRESS_OF_CALC(0)
            Update_PROGRESS_OF_CALC(AA1)

            System.Windows.Forms.Application.DoEvents()

            WORD_START_DOC()

        End If

        ' The position loop below overwrites ActualPos, so it is saved here and restored once
        ' every position is done.
        SaveActualPos = ActualPos 'x salvarsela e ripristinarla al fondo della stampa
        'cosi' riesco a farla stampare sempre dalla pos. 1

        'tengo X Winword perche` devo andare in apertura di doc. ed ev. stampo data
        SelFontName = SelFontNameProp
        SelectionFontChangeName()

        ' Line length used by the text routines is fixed at 90 before any output.
        LinLen = 90

        ' These two calls must run before the loop: they fill IsCommonDescr and
        ' DRAWING_at_Position, which DoOnePos reads for every position.
        FindIfCommonDescr()

        Find_DRAWING_To_Print()

        Indent = 0
        SelectionIndent()

        ' -1 is the starting value before any position has been printed.
        LefPack = -1


        Titolo()

        Is_First_Page_And_Descr_Printed = False

        ' With zero positions the loop body never runs, and the document holds only the title
        ' block and the user data.
        Dim MAX_Prod As Int16 = InOff.NumOfPositions
        For ActualPos = 1 To MAX_Prod
            DoOnePos()
        Next
        ActualPos = SaveActualPos


        PrintUserData()

        ' A last "\" line is sent before the output is closed.
        F = "\" : SendPrn()


        ' The rich text box needs no closing step, so it returns here while its text stays in
        ' place.
        If OutType = vbvar.OUT_TYPE.rtf_BOX Then Exit Sub

        If OutType = vbvar.OUT_TYPE.PDF2 Then
            PDF2_END_DOC()
        ElseIf OutType = vbvar.OUT_TYPE.DOCX Then
            DOCX_END_DOC()
        Else
            WORD_END_DOC()
            ' Only the Word path loaded the progress display, so only the Word path unloads it.
            Unload_PROGRESS_OF_CALC()
        End If


    End Sub

    ''' <summary>
    ''' Picks a drawing name from the user, the product-line tests, mdIdx and Esec. The first
    ''' matching ElseIf test wins, and product lines with empty branches give no drawing.
    ''' </summary>
    Private Function Get_Drawing_File_Name() As String
        Dim NameOfFile As String = ""

        ' This user has one naming scheme; every other user goes through the second set of tests
        ' below.
        If IsUser("MELREMEX") Then
            Dim Drawing As System.Drawing.Bitmap = Nothing

            If Utils.IS_CCN() Or Utils.IS_CCN_ECM() Then

                NameOfFile = "CFAS_E"

            ElseIf Utils.IS_CVP() Or Utils.IS_CVP_ECM() Then

                NameOfFile = "W_Line"

            ElseIf Utils.IS_CRSO() Or Utils.IS_CRS_ECM() Then

                NameOfFile = "D_Line_3"

            ElseIf Utils.IS_MTL() Then

                ' mdIdx 1 to 5 gets the first size drawing; 6 and above get the second.
                If mdIdx <= 5 Then
                    NameOfFile = "B_Line_size_1_5"
                Else
                    NameOfFile = "B_Line_size_6_7"
                End If
            ElseIf Utils.IS_MTL_ECM() Then
                NameOfFile = "BFELpdf" 'ora solo EC-BLAU...

            ElseIf Utils.IS_CRC() Or Utils.IS_CRC_ECM() Then

                ' Esec 1, 2, 3 and 5 all give the same name here; any other Esec value, such as 4,
                ' leaves the name empty.
                If Esec = 1 Or Esec = 3 Then
                    NameOfFile = "FxAS_E"
                End If
                If Esec = 5 Or Esec = 2 Then
                    NameOfFile = "FxAS_E"
                End If

            ElseIf Utils.IS_CRT() OrElse Utils.IS_CRTECM() Then

            ElseIf Utils.IS_CRR() Then

            ElseIf Utils.IS_SK() Or Utils.IS_SKECM() Then

                ' mdIdx up to 3 selects the smaller size, as the inline note says; 4 and above
                ' select the larger.
                If mdIdx <= 3 Then '600x600
                    NameOfFile = "CWS_E_600x600"
                Else
                    NameOfFile = "CWS_E_800x800"
                End If
            End If

        Else

            ' For other users, the ECM variant of the CRS line is tested before the plain variant,
            ' so it gets no drawing.
            NameOfFile = ""

            If Utils.IS_CCN() Or Utils.IS_CCN_ECM() Then
            ElseIf Utils.IS_CRS_ECM() Then
            ElseIf Utils.IS_CRSO() Then
                NameOfFile = "Disegno_CRS"
            ElseIf Utils.IS_MTL() Then
                NameOfFile = "Disegno_Maestro"
            ElseIf Utils.IS_CRC() Then

                ' Esec picks among three drawings: 1 gives the first, 2 or 5 the second, 3 or 4
                ' the third; any other value leaves the name empty.
                If Esec = 1 Then
                    NameOfFile = "Disegno_CRC_MV"
                End If


                If Esec = 5 Or Esec = 2 Then
                    NameOfFile = "Disegno_CRC_MO-MVB"
                End If

                If Esec = 4 Or Esec = 3 Then
                    NameOfFile = "Disegno_CRC_IV-IO"
                End If

            ElseIf Utils.IS_CRT() OrElse Utils.IS_CRTECM() Then
            ElseIf Utils.IS_CRR() Or Utils.IS_CRR_ECM() Then
            ElseIf Utils.IS_CFR() Or Utils.IS_CFF_ECM() Then
            ElseIf Utils.IS_SKECM() Then

                ' The ECM test comes before the plain SK test, so the ECM variant gets its own 600
                ' or 800 drawing.
                If mdIdx <= 3 Then '600x600
                    NameOfFile = "Disegno_SK_ECM_600"
                Else
                    NameOfFile = "Disegno_SK_ECM_800"
                End If
            ElseIf Utils.IS_SK() Then 'SK

                If mdIdx <= 3 Then '600x600
                    NameOfFile = "Disegno_SK_600"
                Else
                    NameOfFile = "Disegno_SK_800"
                End If

            End If
        End If

        ' Names resolve to "PELNEDOR.<name>.jpg", for example "PELNEDOR.CWS_E_600x600.jpg", with
        ' "_JALRAREL" before the extension for that user. No match returns "".
        If NameOfFile <> "" Then
            If Utils.IsUser("JALRAREL") Then
                NameOfFile = "PELNEDOR." & NameOfFile & "_JALRAREL" & ".jpg"
            Else
                NameOfFile = "PELNEDOR." & NameOfFile & ".jpg"
            End If

            Return NameOfFile
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Prints the top of the first page: frame 29 gives two saved lines, then, when the header is
    ''' enabled, the customer, agent, job and offer number with the page number, laid out in tab
    ''' columns that suit each output.
    ''' </summary>
    Private Sub Titolo()

        PDF2_SECTION_TYPE = PDF2_SECTION.Simple_Text 'XYsetC, AddText, doppio AddText
        DOCX_SECTION_TYPE = DOCX_SECTION.Simple_Text

        ' Page counting for PDF output restarts at 1 for each document.
        PDF2_PAGE_NUMBER = 1

        FrameParm((29))

        FunzNam(1) = FramLin()

        FunzNam(2) = FramLin()

        ' Usable lines per page are 66 less the bottom margin; for example, a BottomMarg of 6
        ' leaves 60.
        NLM = 66 - BottomMarg

        If Not InOff.StampoIntestaz Then
        Else
            ' PG is set to 1 only when the header is printed, since the header line shows it.
            PG = 1
        End If

        Indent = 0
        Paragraf = 0

        ' Builds one string of TopMarg1 backslashes, for example "\\\" when TopMarg1 is 3, so that
        ' one SendPrn call moves down by the top margin.
        F = New String("\"c, TopMarg1)


        If OutType = vbvar.OUT_TYPE.PDF2 Then
            ' PDF output moves its Y position down by 0.4 directly instead of sending the margin
            ' string; DOCX does neither.
            PDF_Y = PDF_Y - 0.4
        ElseIf OutType = vbvar.OUT_TYPE.DOCX Then
        Else
            SendPrn()
        End If


        'STAMPO LA DATA IN ALTO ALLA PAGINA:

        If InOff.StampoIntestaz <> 0 Then

            If OutType = vbvar.OUT_TYPE.DOCX Then
            Else
                F = "" : SendPrn()
                F = "\" : SendPrn() 'sposta in basso di 1/3 di linea per allungare lo spacing
            End If

            ' The first frame line is sent, while the second is read but only moves the sequence
            ' on.
            F = FramLin() : SendPrn()
            F = FramLin()


            If OutType = vbvar.OUT_TYPE.PDF2 Then
                F = "\" : SendPrn()
                PDF2_SECTION_TYPE = PDF2_SECTION.Simple_Text_With_Tabs

                ' PDF header uses two columns at 25 and 100, the first aligned with -1 and the
                ' second with 1.
                Dim Params(1) As Single
                Dim Align(1) As Int32
                Params(0) = 25
                Params(1) = 100
                Align(0) = -1
                Align(1) = 1
                PDF2_SET_TABLE_COLUMNS(Params, Align)

                'QUESTO FA SALTARE LA LINEA PER LE SUOLE DATI CUSTOMER

            ElseIf OutType = vbvar.OUT_TYPE.DOCX Then

                Dim Params() As Single
                Dim Align() As Int32
                DOCX_SECTION_TYPE = DOCX_SECTION.Simple_Text_With_Tabs

                ' DOCX header uses a three-column, one-row borderless table with widths 25, 55 and
                ' 20.
                ReDim Params(2)
                ReDim Align(2)
                Params(0) = 25
                Params(1) = 55
                Params(2) = 20
                ' Arrays are reference types, so DOCX_TABS_ALIGN also sees the values written into
                ' Align on the next lines.
                DOCX_TABS_ALIGN = Align
                Align(0) = -1
                Align(1) = -1
                Align(2) = 1

                DOCX_Current_Table = DOCX_Current_Paragraph.InsertTableAfterSelf(1, Params.Length)
                DOCX_Current_Table.SetWidths(Params)
                DOCX_Current_Table.Design = Novacode.TableDesign.None
                DOCX_TABLE_ROW = 0

            ElseIf OutType = vbvar.OUT_TYPE.rtf_BOX Then

                ' The rich text box gets tab stops at 20 and 80.
                Dim Params(1) As Single
                Params(0) = 20
                Params(1) = 100 - 20
                SetTabStops_RTFBox(Params)

            Else

                SetTabStops_WORD(20, "l", 95, "r", 100, "l", 100, "l", 100, "l", 100, "l", 100, "l", 100, "l")

            End If

            ' While this is True, tabs in F separate columns; it is set back to False once the
            ' header lines are sent.
            USE_TABS = True 'SendPrn() tratta il TAB come richiesto

            F = "\" : SendPrn()

            ' The next five frame lines are the labels for customer, agent, job, offer and page,
            ' in that order; the first four get a trailing space.
            TCustomer = FramLin() & " "
            TAgente = FramLin() & " "
            TJob = FramLin() & " "
            TOff = FramLin() & " "
            TPag = FramLin()


            ' Each pass shortens a run of spaces to about half, so five passes reduce any run of
            ' up to 32 spaces to one; for example, 8 becomes 4, then 2, then 1. TPag is not
            ' processed.
            For X As Integer = 1 To 5
                TCustomer = Replace(TCustomer, "  ", " ")
                TAgente = Replace(TAgente, "  ", " ")
                TJob = Replace(TJob, "  ", " ")
                TOff = Replace(TOff, "  ", " ")
            Next

            ' For this user the header frame lines are read but none of the customer lines are
            ' printed.
            If IsUser("GARRINIX") Then
            Else

                F = TCustomer & vbTab & InOff.Customer & vbTab & InOff.Dat : SendPrn()
                F = "\" : SendPrn() 'sposta in basso di 1/2 di linea per allungare lo spacing


                F = TAgente & vbTab & InOff.Agente : SendPrn()
                F = "\" : SendPrn() 'sposta in basso di 1/2 di linea per allungare lo spacing

                F = TJob & vbTab & InOff.Job : SendPrn()
                F = "\" : SendPrn() 'sposta in basso di 1/2 di linea per allungare lo spacing

                ' Str adds a leading space to a positive number, so page 1 prints as " 1" after
                ' the label.
                F = TOff & vbTab & InOff.NumOff & vbTab & TPag & Str(PG)

                SendPrn()

                F = "\" : SendPrn() 'sposta in basso di 1/2 di linea per allungare lo spacing

                Insert_Separation_Line()

            End If

            USE_TABS = False 'SendPrn() tratta in modo normale il tab (A CAPO)
            ' Closes the DOCX header table: it fits the window, a new paragraph after it takes the
            ' following text, and the table field is cleared.
            If OutType = vbvar.OUT_TYPE.DOCX Then
                DOCX_Current_Table.AutoFit = Novacode.AutoFit.Window
                DOCX_Current_Paragraph = DOCX_Current_Table.InsertParagraphAfterSelf(" ")
                DOCX_SECTION_TYPE = DOCX_SECTION.Simple_Text
                DOCX_Current_Table = Nothing
            End If

        End If

    End Sub

    ''' <summary>
    ''' Prints everything for the position in ActualPos. When AccesoriesSelection is True, only the
    ''' accessories, the prices and the drawing are printed.
    ''' </summary>
    Private Sub DoOnePos()

        SetDataOfOnePos()

        PDF2_2COLUMNS_TEXT = False
        PDF2_DrawStyle = PdfFileWriter.DrawStyle.Normal
        ' Resets the PDF text state each position may have changed, such as two-column mode set by
        ' PrtDescr.
        PDF2_FONT = ArialNormal

        SelFontName = SelFontNameProp

        If AccesoriesSelection = True Then GoTo AccOnly


        ' A shared description is printed once, at the first position, and the flag makes the
        ' following model start on a new page.
        If InOff.StampoDescr <> 0 Then
            If IsCommonDescr Then
                If ActualPos = 1 Then 'altrimenti già fatta prima del doc!
                    PrtDescr() 'qui solo il 1° fancoil
                    Is_First_Page_And_Descr_Printed = True
                End If
            End If
        End If

        System.Windows.Forms.Application.DoEvents()

        PrintModel()

        ' Requested conditions follow the model only when SCELTA returns True.
        If SCELTA() Then PrintReqCondit()

AccOnly:
        PrintAccessor()


        System.Windows.Forms.Application.DoEvents()

        If AccesoriesSelection = True Then GoTo NoData


        ' QFun sets which operating data is printed and in what order: 1 gives Fun 1 only, 2 gives
        ' Fun 2 only, 3 or 5 give Fun 2 then 1, and 4 or 6 give Fun 1 then 2.
        If QFun = 1 Then 'fan only 
            Fun = 1
            PrtOpDat()
        End If

        If QFun = 2 Then 'coil only
            Fun = 2
            PrtOpDat()
        End If
        If QFun = 3 Or QFun = 5 Then 'fan + coil
            Fun = 2
            PrtOpDat()
            Fun = 1
            PrtOpDat()
        End If
        If QFun = 4 Or QFun = 6 Then 'coil + fan
            Fun = 1
            PrtOpDat()
            Fun = 2
            PrtOpDat()
        End If

        System.Windows.Forms.Application.DoEvents()

        If InOff.PrintDatiTec <> 0 Then PrintDatiTec()

NoData:

        If IsUser("ROVER") Then
        Else

            ' Prices print when either the gross or the net price flag is set; this user gets no
            ' prices and no closing conditions.
            If (InOff.StampoPrezGross Or InOff.StampoPrezNet) <> 0 Then PrtPrez()

        End If

        System.Windows.Forms.Application.DoEvents()

        If AccesoriesSelection = True Then GoTo NoDescr


        ' Descriptions appear here for every position only when they are not shared; a shared one
        ' was already printed at position 1.
        If InOff.StampoDescr <> 0 Then
            If IsCommonDescr Then
            Else
                PrtDescr()
            End If
        End If

        If IsUser("ROVER") Then
        Else

            StampoCondiz()

        End If

NoDescr:
        System.Windows.Forms.Application.DoEvents()

Facciamoci_il_plotter:
        If IsUser("MELREMEX") Then

            ' For PDF, every position with a drawing except the last ends with a page break, so
            ' the next position starts on a fresh page.
            If DRAWING_at_Position(ActualPos) = True Then
                If OutType = vbvar.OUT_TYPE.MS_WORD_INVISIB Or OutType = vbvar.OUT_TYPE.MS_WORD_VISIB Then
                    WORD_Add_Picture()
                ElseIf OutType = vbvar.OUT_TYPE.PDF2 Then
                    PDF2_Add_Picture()
                    If ActualPos < InOff.NumOfPositions Then PDF2_PAGE_BREAK()
                ElseIf OutType = vbvar.OUT_TYPE.DOCX Then
                    DOCX_Add_Picture()
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Prints the closing conditions from frame 20, only once, after the last position. It is
    ''' skipped for one user and when InOff.StampoCondiz is off.
    ''' </summary>
    Private Sub StampoCondiz()

        Dim X As Short

        If IsUser("GARRINIX") Then Exit Sub

        If Not InOff.StampoCondiz Then Exit Sub


        ' Runs only when the last position is being printed, so the conditions appear once at the
        ' end.
        If ActualPos <> InOff.NumOfPositions Then Exit Sub

        PDF2_SECTION_TYPE = PDF2_SECTION.Box_AddText
        If OutType = vbvar.OUT_TYPE.DOCX Then
            DOCX_SECTION_TYPE = DOCX_SECTION.Simple_Text
        End If

        FrameParm((20)) 'Stampa 3 pezzetti per record
        F = "\" : SendPrn()

        If IsUser("MELREMEX") Then
            ' For MELREMEX the first frame line is read but not sent, so the following reads still
            ' land on the same lines as for other users.
            F = FramLin()
        Else
            F = FramLin()
            SendPrn()
            ' PDF text goes into a text box and leaves out the extra spacing line that other
            ' outputs receive after each section.
            If OutType <> vbvar.OUT_TYPE.PDF2 Then
                F = "\" : SendPrn()
            End If
        End If


        ' Five more frame lines follow the same pattern, each with a spacing line before it and,
        ' outside PDF, one after it.
        F = "\" : SendPrn()
        F = FramLin()
        SendPrn()

        If OutType <> vbvar.OUT_TYPE.PDF2 Then
            F = "\" : SendPrn()
        End If


        F = "\" : SendPrn()
        F = FramLin()
        SendPrn()

        If OutType <> vbvar.OUT_TYPE.PDF2 Then
            F = "\" : SendPrn()
        End If

        F = "\" : SendPrn()
        F = FramLin()
        SendPrn()

        If OutType <> vbvar.OUT_TYPE.PDF2 Then
            F = "\" : SendPrn()
        End If


        F = "\" : SendPrn()
        F = FramLin()
        SendPrn()

        If OutType <> vbvar.OUT_TYPE.PDF2 Then
            F = "\" : SendPrn()
        End If


        F = "\" : SendPrn()
        F = FramLin()
        SendPrn()

        If OutType <> vbvar.OUT_TYPE.PDF2 Then
            F = "\" : SendPrn()
        End If

        F = "\" : SendPrn()

        ' PDF text collected in the text box is written to the page only at this commit.
        If OutType = vbvar.OUT_TYPE.PDF2 Then PDF2_Commit_TextBox()

    End Sub

    ''' <summary>
    ''' Prints the description of the current position in a text box. One user gets a two-column
    ''' layout chosen by product line; everyone else gets the base description from frame 21 plus
    ''' product-specific text.
    ''' </summary>
    Private Sub PrtDescr()

        PDF2_SECTION_TYPE = PDF2_SECTION.Box_AddText
        If OutType = vbvar.OUT_TYPE.DOCX Then
            DOCX_SECTION_TYPE = DOCX_SECTION.Simple_Text
            DOCX_Current_Paragraph.Alignment = Novacode.Alignment.left
        End If

        'Toccherà calcolare quanto sopra inserendo prima dell'inizio stampa 
        'gli spazi necessari x scendere fino alla prima-linea che si puo` scrivere prima

        If IsUser("SYROTOR") Then

            PDF2_2COLUMNS_TEXT = True
            If OutType = vbvar.OUT_TYPE.PDF2 Then
                ' The two-column text box is created only once and then reused by later positions.
                If box2 Is Nothing Then
                    PDF2_CREATE_TEXTBOX()
                End If
            End If

            Paragraf = -1

            ' When more than one product test matches, the later assignment wins, so a product
            ' that passes both SK tests and the SKJECM test ends with 129; if none match, X keeps
            ' its earlier value.
            If IS_CVP() Or Utils.IS_CVP_ECM() Then
                X = 110 'CVP
            End If
            If Utils.IS_SK() Or Utils.IS_SKECM() Then
                X = 111 'SK
            End If
            If Utils.IS_SKJECM() Then
                X = 129 'SK
            End If
            If IS_CRC() Or Utils.IS_CRC_ECM() Then
                X = 112  'Or ESEC
            End If
            If IS_CRT() Or Utils.IS_CRTECM() Then
                X = 113
            End If
            If Utils.IS_MTL() Or Utils.IS_MTL_ECM() Then
                X = 114
            End If
            If Utils.IS_CRSO() Or Utils.IS_CRS_ECM() Or Utils.IS_CRSL() Or Utils.IS_CRSL_ECM() Then
                X = 115
            End If
            PrintAll()

        Else


            TYPE_OFFERED_PRODUCT_LINE()

            Paragraf = -1 'NO a CAPO SU CAMBIO PARAGRAFO

            X = 21 'STAMPO DESCRIZ. BASE FANCO.
            PrintAll()

            If Utils.IS_SKJECM() Then
                ' SK_Version_MB above zero chooses frame 127, otherwise 126, and frame 128 always
                ' follows.
                If inp(ActualPos).SK_Version_MB > 0 Then
                    X = 127 'FRESH_DATA ByFR
                Else
                    X = 126 'ROOM_DATA ByFR
                End If
                PrintAll()
                X = 128 'STAMPO FAM DESC. ByFR

                Paragraf = -1
                PrintAll()

            ElseIf Utils.IS_CFF_ECM() Then

                ' Prints frames 117 to 125 in order, skipping 118 and 122, which gives seven
                ' frames.
                For X = 117 To 125
                    If X = 118 OrElse X = 122 Then
                    Else
                        Paragraf = -1
                        PrintAll()
                    End If
                Next

            ElseIf Utils.IS_CVP() Or Utils.IS_CVP_ECM() Then


                Paragraf = -1
                X = 106 'finito il coil stampo NOTE x lo zinco alluminio eccetera.
                PrintAll()

                If Utils.IS_CVP() Then
                    X = 107  'STAMPO NOTE CONTINUO DESCR. DX 1 riga 
                Else
                    X = 108  'STAMPO NOTE CONTINUO DESCR. DX 1 riga 
                End If

                Paragraf = -1
                PrintAll()

                Paragraf = -1
                X = 109  'continuo e fine
                PrintAll()

            ElseIf Utils.IS_MTL() Or Utils.IS_MTL_ECM() Then
                PrtDescrMT()
            ElseIf Utils.IS_CCN() Or Utils.IS_CCN_ECM() Then
                PrtDescrCCN()
            Else
                PrtOneDescr()
            End If

        End If

        If OutType = vbvar.OUT_TYPE.PDF2 Then PDF2_Commit_TextBox()


    End Sub

    ''' <summary>
    ''' Starts a position with a page break when needed, then prints the position heading, a frame
    ''' line and the model description.
    ''' </summary>
    Private Sub PrintModel()

        PDF2_SECTION_TYPE = PDF2_SECTION.Box_AddText


        Dim IsPageBreak_Done As Boolean

        FrameParm((30))

        IsPageBreak_Done = False

        ' In PDF, a break is considered only if text already sits below the header, and it happens
        ' only after the shared description was printed; the flag is cleared either way.
        If OutType = vbvar.OUT_TYPE.PDF2 And PDF_Y < PDF_Y_UNDER_HEADER - 0.1F Then
            'la prima volta NON facciamo il pagebreak perche` SONO gia` su di una nuova pagina
            If Is_First_Page_And_Descr_Printed = False Then
            Else
                PDF2_PAGE_BREAK()
                IsPageBreak_Done = True

            End If

            Is_First_Page_And_Descr_Printed = False

        ElseIf OutType = vbvar.OUT_TYPE.MS_WORD_VISIB Or OutType = vbvar.OUT_TYPE.MS_WORD_INVISIB Then

            If Is_First_Page_And_Descr_Printed = False Then
            Else
                ' 7 is Word's page-break type for InsertBreak.
                Selection.InsertBreak((7))
                IsPageBreak_Done = True

            End If

            Is_First_Page_And_Descr_Printed = False

        ElseIf OutType = vbvar.OUT_TYPE.DOCX Then

            If Is_First_Page_And_Descr_Printed = False Then
            Else
                DOCX_PAGE_BREAK()
                IsPageBreak_Done = True

            End If

            Is_First_Page_And_Descr_Printed = False
            DOCX_Current_Paragraph.Alignment = Novacode.Alignment.left

        End If


        ' Without a page break, two spacing lines separate this model from the previous output.
        If IsPageBreak_Done = False Then
            F = "\" : SendPrn()

            F = "\" : SendPrn()
        End If

        ' The heading line is the next frame line followed by the position label of this position.
        F = FramLin() & " " & inp(ActualPos).Posiz
        SendPrn()

        F = "\" : SendPrn()

        F = "\" : SendPrn()

        F = FramLin() : SendPrn()

        F = "\" : SendPrn()

        ' ModelP takes the single-speed model name before the model description is printed.
        ModelP = ActualModelName_1speed

        If IsUser("QUAVEVEL") Then
            ModelDescrQuavevel()
        Else
            ModelDescr()
        End If

        If OutType = vbvar.OUT_TYPE.PDF2 Then PDF2_Commit_TextBox()

    End Sub

    ''' <summary>
    ''' Prints the requested working conditions: cooling power when QFun includes a coil (2, 3 or
    ''' 5), otherwise heating power, plus the requested speed range.
    ''' </summary>
    Private Sub PrintReqCondit()
        PDF2_SECTION_TYPE = PDF2_SECTION.Box_AddText

        USE_TABS = False
        If QFun = 2 Or QFun = 3 Or QFun = 5 Then
            FrameParm((31))
        Else

            FrameParm((32))
        End If

        ' Two frame lines are read; for some product lines the second one is printed instead of
        ' the first.
        F = FramLin() : a2 = FramLin()

        If Utils.IS_CRSO() Or Utils.IS_CRS_ECM() Or Utils.IS_CRSL() Or Utils.IS_CRSL_ECM() Or Utils.IS_MTL() Then F = a2 'x SK
        SendPrn()



        If QFun = 2 Or QFun = 3 Or QFun = 5 Then

            F = FramLin()

            ' For sensible power the label line is printed and PS is used; otherwise that line is
            ' read but not printed and PR is used.
            If inp(ActualPos).IsSensPower Then
                isng = inp(ActualPos).Raff.PS
                SendPrn()
            Else
                isng = inp(ActualPos).Raff.PR
            End If

            F = FramLin() : SendPrn()


            u = "#####0"

            ' The power is divided by F860 before printing with format "#####0"; the unit is W
            ' when UniMis is set, otherwise kcal/h.
            ValToPrint = isng / F860
            Print2()

            If UniMis Then
                F = "W"
            Else
                F = "kcal/h"
            End If

            SendPrn()

        Else 'FAN ONLY!

            F = FramLin() : SendPrn()

            u = "#####0"

            ValToPrint = inp(ActualPos).Risc.PS / F860
            Print2()

            If UniMis Then
                F = "W"
            Else
                F = "kcal/h"
            End If
            SendPrn()
        End If

        F = Speed_Range_Names_in_input_2(False)

        ' The speed range text goes between the frame label and a closing ".\".
        F = FramLin() & " " & F & ".\" : SendPrn()

        If OutType = vbvar.OUT_TYPE.PDF2 Then PDF2_Commit_TextBox()

    End Sub

End Module
