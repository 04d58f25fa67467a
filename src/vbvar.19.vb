Option Compare Text
Imports PdfFileWriter

Partial Module vbvar

    ' THE OPEN LINE: WHETHER IT HAS TEXT AND THE LAST PIECE WRITTEN (PIECES OF ONE LINE ARE SPACED).
    Dim LINE_OPEN As Boolean
    Dim LAST_OUT As String = ""

    Dim DOCX_Document As Novacode.DocX
    Dim DOCX_COL As Integer
    Dim DOCX_ROW_HAS_TEXT As Boolean

    ' PDF IN CENTIMETRES FROM THE BOTTOM OF AN A4 PAGE; PDF_Y IS THE TOP OF THE NEXT LINE.
    Const PDF2_LEFT As Single = 2, PDF2_WIDTH As Single = 17, PDF2_BOTTOM As Single = 2.2, PDF2_FS As Single = 9
    Dim PDF_Y As Double
    Dim PDF2_Document As PdfDocument
    Dim PDF2_Contents As PdfContents
    Dim ArialBold As PdfFont
    Dim PDF2_LOGO As PdfImage
    Dim PDF2_LOGO_RATIO As Single
    Dim PDF2_HEADER, PDF2_PAGE_TEXT As String
    Dim PDF2_STOPS() As Single
    Dim PDF2_ALIGN() As Int32
    Dim PDF2_COL As Integer
    Dim PDF2_X As Double

    ''' <summary>
    ''' SENDS F TO THE OUTPUT OUTTYPE: A LEADING "!" PRINTS IT BOLD, "\" ENDS THE LINE, A TAB GOES TO THE NEXT
    ''' COLUMN WHEN USE_TABS IS SET AND ENDS THE LINE OTHERWISE.
    ''' </summary>
    Private Sub SendPrn()
        Dim s As String = If(F, "")
        Dim Bold As Boolean = s.StartsWith("!")
        Dim Piece As String = ""
        If Bold Then s = s.Substring(1)
        For Each c As Char In s
            If c = "\"c Or c = vbTab Then
                OUT_TEXT(Piece, Bold) : Piece = ""
                If c = vbTab And USE_TABS Then OUT_NEXT_COL() Else OUT_LINE_END()
            Else
                Piece &= c
            End If
        Next
        OUT_TEXT(Piece, Bold)
    End Sub

    Private Function IS_WORD() As Boolean
        Return OutType = OUT_TYPE.MS_WORD_VISIB Or OutType = OUT_TYPE.MS_WORD_INVISIB
    End Function

    Private Sub OUT_TEXT(ByVal s As String, ByVal Bold As Boolean)
        If s = "" Then Exit Sub
        Dim Cont As Boolean = LINE_OPEN
        If LINE_OPEN AndAlso Not s.StartsWith(" ") AndAlso Not LAST_OUT.EndsWith(" ") Then s = " " & s
        LINE_OPEN = True : LAST_OUT = s
        If OutType = OUT_TYPE.rtf_BOX Then
            TextBox.SelectionStart = TextBox.TextLength
            TextBox.SelectionFont = New Font(SelFontName, 9, If(Bold, FontStyle.Bold, FontStyle.Regular))
            TextBox.SelectedText = s
        ElseIf OutType = OUT_TYPE.PDF2 Then
            If USE_TABS Then
                PDF2_TAB_TEXT(s, Bold, Cont)
            Else
                If box2 Is Nothing Then PDF2_CREATE_TEXTBOX()
                box2.AddText(If(Bold, ArialBold, PDF2_FONT), PDF2_FS, PDF2_DrawStyle, Color.Black, s)
            End If
        ElseIf OutType = OUT_TYPE.DOCX Then
            DOCX_PARAGRAPH().Append(s, New Novacode.Formatting With {.Bold = Bold, .Size = 9, .FontName = SelFontName})
        Else
            Selection.Font.Bold = Bold
            Selection.TypeText(s)
        End If
    End Sub

    Private Sub OUT_LINE_END()
        LINE_OPEN = False
        If OutType = OUT_TYPE.rtf_BOX Then
            TextBox.AppendText(vbLf)
        ElseIf OutType = OUT_TYPE.PDF2 Then
            If USE_TABS Then
                If box2 IsNot Nothing Then PDF2_Commit_TextBox()
                PDF_Y -= PDF2_FONT.LineSpacing(PDF2_FS) : PDF2_COL = 0
            Else
                If box2 Is Nothing Then PDF2_CREATE_TEXTBOX()
                box2.AddText(PDF2_FONT, PDF2_FS, vbLf)
            End If
        ElseIf OutType = OUT_TYPE.DOCX Then
            If DOCX_SECTION_TYPE = DOCX_SECTION.Simple_Text_With_Tabs Then
                If DOCX_ROW_HAS_TEXT Then DOCX_TABLE_ROW += 1
                DOCX_ROW_HAS_TEXT = False : DOCX_COL = 0
            Else
                DOCX_Current_Paragraph = DOCX_Document.InsertParagraph()
            End If
        Else
            Selection.TypeParagraph()
        End If
    End Sub

    Private Sub OUT_NEXT_COL()
        LINE_OPEN = False
        If OutType = OUT_TYPE.PDF2 Then
            PDF2_COL += 1
        ElseIf OutType = OUT_TYPE.DOCX Then
            DOCX_COL += 1
        ElseIf OutType = OUT_TYPE.rtf_BOX Then
            TextBox.AppendText(vbTab)
        Else
            Selection.TypeText(vbTab)
        End If
    End Sub

    ' THE PARAGRAPH THAT TAKES THE TEXT: THE CURRENT ONE, OR IN A TABLE THE CELL OF THE CURRENT ROW AND COLUMN
    ' (ALIGNED AS DOCX_TABS_ALIGN: -1 LEFT, 0 CENTRE, 1 RIGHT).
    Private Function DOCX_PARAGRAPH() As Novacode.Paragraph
        If DOCX_SECTION_TYPE <> DOCX_SECTION.Simple_Text_With_Tabs Or DOCX_Current_Table Is Nothing Then Return DOCX_Current_Paragraph
        If DOCX_TABLE_ROW >= DOCX_Current_Table.RowCount Then DOCX_Current_Table.InsertRow()
        DOCX_ROW_HAS_TEXT = True
        Dim c As Integer = Math.Min(DOCX_COL, DOCX_TABS_ALIGN.Length - 1)
        Dim p As Novacode.Paragraph = DOCX_Current_Table.Cell(DOCX_TABLE_ROW, c).Paragraphs(0)
        p.Alignment = {Novacode.Alignment.left, Novacode.Alignment.center, Novacode.Alignment.right}(DOCX_TABS_ALIGN(c) + 1)
        Return p
    End Function

    ''' <summary>
    ''' EVERY LINE OF FRAME X, ON A NEW PARAGRAPH WHEN PARAGRAF IS SET (IT IS THEN CLEARED, SO THE NEXT FRAME
    ''' GOES ON IN THE SAME PARAGRAPH UNLESS IT IS SET AGAIN).
    ''' </summary>
    Private Sub PrintAll()
        If Paragraf <> 0 Then F = "\" : SendPrn()
        Paragraf = 0
        FrameParm(X)
        Do While TextsActualPos <= StartOfNextTextGrup
            F = FramLin() : SendPrn()
        Loop
    End Sub

    ' VALTOPRINT IN THE FORMAT U.
    Private Sub Print2()
        F = Format(ValToPrint, u) : SendPrn()
    End Sub

    ''' <summary>
    ''' SPLITS U, A "LABEL:\ #FORMAT" LINE, INTO THE LABEL F AND THE FORMAT U: "Air inlet (C):\ #0.0" GIVES
    ''' "Air inlet (C)" AND "0.0". WITHOUT "#" THE WHOLE LINE IS THE LABEL AND U IS EMPTY.
    ''' </summary>
    Private Sub Split_Text()
        Dim pos As Integer = u.IndexOf("#")
        If pos < 0 Then
            F = u : u = ""
            Exit Sub
        End If
        F = u.Substring(0, pos)
        u = u.Substring(pos)
        pos = u.IndexOf(" ")
        If pos > 0 Then u = u.Substring(0, pos)
        u = Trim(u.Replace("#", " "))
        F = F.Replace(":", " ").Replace("\", " ")
        For pos = 1 To 10
            F = F.Replace("  ", " ")
        Next
        F = Trim(F)
    End Sub

    Private Sub SelectionFontChangeName()
        If OutType = OUT_TYPE.rtf_BOX Then
            TextBox.SelectionFont = New Font(SelFontName, 9)
        ElseIf IS_WORD() Then
            Selection.Font.Name = SelFontName
        End If
    End Sub

    Private Sub SelectionIndent()
        If OutType = OUT_TYPE.rtf_BOX Then TextBox.SelectionIndent = Indent
    End Sub

    ' TAB STOPS AT THE GIVEN PERCENTAGES OF THE BOX WIDTH.
    Private Sub SetTabStops_RTFBox(ByVal Params() As Single)
        TextBox.SelectionTabs = Params.Select(Function(p) CInt(p * (TextBox.ClientSize.Width - 30) / 100)).ToArray()
    End Sub

    Private Sub Insert_Separation_Line()
        If OutType = OUT_TYPE.DOCX Then Exit Sub
        If OutType = OUT_TYPE.PDF2 Then
            PDF2_Contents.DrawLine(PDF2_LEFT, PDF_Y, PDF2_LEFT + PDF2_WIDTH, PDF_Y)
            PDF_Y -= 0.2
        Else
            F = New String("_"c, 70) & "\" : SendPrn()
        End If
    End Sub

    ' THE PRODUCT LINE OF THE POSITION, BOLD, ABOVE ITS DESCRIPTION.
    Private Sub TYPE_OFFERED_PRODUCT_LINE()
        F = "\" : SendPrn()
        F = "!" & FC(FanType).Model & "\" : SendPrn()
    End Sub

    Private Sub PrtDescrMT()
        Paragraf = -1 : X = 93 : PrintAll()
    End Sub

    Private Sub PrtDescrCCN()
        Paragraf = -1 : X = 116 : PrintAll()
    End Sub

    ''' <summary>
    ''' THE USER'S OWN DATA AT THE END OF THE OFFER, WHEN THE SETTINGS ASK FOR IT (FRAME 97 GIVES THE HEADING).
    ''' </summary>
    Private Sub PrintUserData()
        If Not My_Settings.PrintUserData Then Exit Sub
        FrameParm(97)
        With My_Settings
            For Each s As String In {"\" & FramLin(), "", .Nome, .Cognome, .Societa, .Indirizzo, .CAP & " " & .Citta & " (" & .Provincia & ")", .Stato, "Tel. " & .Telefono & " - Fax " & .Fax, "e-mail: " & .Email}
                F = s & "\" : SendPrn()
            Next
        End With
    End Sub

#Region "PDF2"

    ''' <summary>
    ''' OPENS THE PDF OF FAITESTOSTAMPA(PDF2) (PROG_USER_FC_N.PDF IN THE TEMPORARY FOLDER) WITH ITS FIRST PAGE.
    ''' </summary>
    Public Sub PDF2_START()
        PDF2_Document = New PdfDocument(PaperType.A4, False, UnitOfMeasure.cm, OUT_FILE(".PDF"))
        ArialNormal = PdfFont.CreatePdfFont(PDF2_Document, "Arial", FontStyle.Regular)
        ArialBold = PdfFont.CreatePdfFont(PDF2_Document, "Arial", FontStyle.Bold)
        PDF2_FONT = ArialNormal
        FrameParm(39)
        PDF2_HEADER = FramLin() & " " & InOff.NumOff
        PDF2_PAGE_TEXT = FramLin()
        Dim img As Image = LOGO_IMAGE()
        PDF2_LOGO = Nothing
        If img IsNot Nothing Then PDF2_LOGO = New PdfImage(PDF2_Document, img) : PDF2_LOGO_RATIO = img.Width / img.Height
        PDF_Y_UNDER_HEADER = 26.5
        box2 = Nothing : USE_TABS = False
        PDF2_PAGE_NUMBER = 1
        PDF2_NEW_PAGE()
    End Sub

    ' A NEW PAGE WITH THE LOGO, THE OFFER NUMBER AND PAGE AT THE TOP AND THE CERTIFICATION LINE AT THE BOTTOM.
    Private Sub PDF2_NEW_PAGE()
        PDF2_Contents = New PdfContents(New PdfPage(PDF2_Document))
        If PDF2_LOGO IsNot Nothing Then PDF2_Contents.DrawImage(PDF2_LOGO, PDF2_LEFT, 27.3, 1.3 * PDF2_LOGO_RATIO, 1.3)
        PDF2_Contents.DrawText(ArialBold, 10, PDF2_LEFT + PDF2_WIDTH, 27.6, TextJustify.Right, DrawStyle.Normal, Color.Black, PDF2_HEADER & "    " & PDF2_PAGE_TEXT & " " & PDF2_PAGE_NUMBER)
        PDF2_Contents.DrawText(ArialNormal, 7, PDF2_LEFT + PDF2_WIDTH / 2, 1.2, TextJustify.Center, DrawStyle.Normal, Color.Black, EUROVENT_CERTIFIED & " - Software " & ProgramVersionEUROVENT)
        PDF_Y = PDF_Y_UNDER_HEADER
    End Sub

    Private Sub PDF2_PAGE_BREAK()
        If box2 IsNot Nothing Then PDF2_Commit_TextBox()
        PDF2_PAGE_NUMBER += 1
        PDF2_NEW_PAGE()
    End Sub

    Private Sub PDF2_CREATE_TEXTBOX()
        box2 = New PdfFileWriter.TextBox(PDF2_WIDTH)
    End Sub

    ' DRAWS THE TEXT COLLECTED IN BOX2 FROM PDF_Y DOWN, GOING ON TO NEW PAGES AS NEEDED.
    Private Sub PDF2_Commit_TextBox()
        If box2 Is Nothing Then Exit Sub
        Dim Box As PdfFileWriter.TextBox = box2, LineNo As Integer
        box2 = Nothing
        Do
            LineNo = PDF2_Contents.DrawText(PDF2_LEFT, PDF_Y, PDF2_BOTTOM, LineNo, 0, 0, TextBoxJustify.Left, Box)
            If LineNo >= Box.LineCount Then Exit Do
            PDF2_PAGE_BREAK()
        Loop
    End Sub

    ''' <summary>
    ''' TAB STOPS AT PERCENTAGES OF THE TEXT WIDTH; THE TEXT OF EACH STOP STARTS THERE (ALIGN -1), IS CENTRED ON
    ''' IT (0) OR ENDS THERE (1).
    ''' </summary>
    Private Sub PDF2_SET_TABLE_COLUMNS(ByVal Params() As Single, ByVal Align() As Int32)
        PDF2_STOPS = Params : PDF2_ALIGN = Align : PDF2_COL = 0
    End Sub

    ' TEXT IN COLUMN PDF2_COL OF THE LINE AT PDF_Y; A CONTINUATION (CONT) FOLLOWS THE TEXT BEFORE IT.
    Private Sub PDF2_TAB_TEXT(ByVal s As String, ByVal Bold As Boolean, ByVal Cont As Boolean)
        If box2 IsNot Nothing Then PDF2_Commit_TextBox()
        Dim Fnt As PdfFont = If(Bold, ArialBold, PDF2_FONT), j As TextJustify = TextJustify.Left
        If PDF_Y - Fnt.LineSpacing(PDF2_FS) < PDF2_BOTTOM Then PDF2_PAGE_BREAK()
        If Cont Then
        ElseIf PDF2_COL = 0 Or PDF2_STOPS Is Nothing Then
            PDF2_X = PDF2_LEFT
        Else
            Dim c As Integer = Math.Min(PDF2_COL, PDF2_STOPS.Length) - 1
            PDF2_X = PDF2_LEFT + PDF2_WIDTH * PDF2_STOPS(c) / 100
            j = CType(PDF2_ALIGN(c) + 1, TextJustify)
        End If
        Dim w As Double = PDF2_Contents.DrawText(Fnt, PDF2_FS, PDF2_X, PDF_Y - Fnt.LineSpacing(PDF2_FS) * 0.8, j, PDF2_DrawStyle, Color.Black, s)
        If j = TextJustify.Left Then PDF2_X += w
    End Sub

    ' MELREMEX: THE DRAWING OF THE POSITION ON A PAGE OF ITS OWN.
    Private Sub PDF2_Add_Picture()
        Dim img As Image = RESOURCE_IMAGE(Get_Drawing_File_Name())
        If img Is Nothing Then Exit Sub
        PDF2_PAGE_BREAK()
        Dim h As Single = Math.Min(PDF_Y - PDF2_BOTTOM, PDF2_WIDTH * img.Height / img.Width)
        PDF2_Contents.DrawImage(New PdfImage(PDF2_Document, img), PDF2_LEFT, PDF_Y - h, h * img.Width / img.Height, h)
        PDF_Y -= h
    End Sub

    Private Sub PDF2_END_DOC()
        PDF2_Commit_TextBox()
        PDF2_Document.CreateFile()
        OPEN_APPLICATION_TO_SHOW_FILE("pdf")
    End Sub

#End Region

#Region "DOCX"

    ''' <summary>
    ''' OPENS THE DOCUMENT OF FAITESTOSTAMPA(DOCX) (PROG_USER_FC_N.DOCX IN THE TEMPORARY FOLDER): THE LOGO AND THE
    ''' OFFER NUMBER ON TOP.
    ''' </summary>
    Private Sub DOCX_START()
        DOCX_Document = Novacode.DocX.Create(OUT_FILE(".DOCX"))
        DOCX_Current_Paragraph = DOCX_Document.InsertParagraph()
        DOCX_SECTION_TYPE = DOCX_SECTION.Simple_Text
        DOCX_Current_Table = Nothing
        DOCX_IMAGE(LOGO_IMAGE(), 50)
        FrameParm(39)
        DOCX_Current_Paragraph.Append("    " & FramLin() & " " & InOff.NumOff, New Novacode.Formatting With {.Bold = True, .Size = 12})
        DOCX_Current_Paragraph = DOCX_Document.InsertParagraph()
    End Sub

    ' THE IMAGE, HEIGHT PIXELS HIGH, IN THE CURRENT PARAGRAPH.
    Private Sub DOCX_IMAGE(ByVal img As Image, ByVal Height As Integer)
        If img Is Nothing Then Exit Sub
        Using ms As New IO.MemoryStream
            img.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
            ms.Position = 0
            DOCX_Current_Paragraph.AppendPicture(ms, CInt(Height * img.Width / img.Height), Height)
        End Using
    End Sub

    Private Sub DOCX_PAGE_BREAK()
        DOCX_Current_Paragraph.InsertPageBreakAfterSelf()
        DOCX_Current_Paragraph = DOCX_Document.InsertParagraph()
    End Sub

    ' MELREMEX: THE DRAWING OF THE POSITION ON A PAGE OF ITS OWN.
    Private Sub DOCX_Add_Picture()
        Dim img As Image = RESOURCE_IMAGE(Get_Drawing_File_Name())
        If img Is Nothing Then Exit Sub
        DOCX_PAGE_BREAK()
        DOCX_IMAGE(img, CInt(640 * img.Height / img.Width))
    End Sub

    Private Sub DOCX_END_DOC()
        DOCX_Document.Save()
        OPEN_APPLICATION_TO_SHOW_FILE("docx")
    End Sub

#End Region

End Module
