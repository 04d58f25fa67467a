' Builds an xlsx offer export with SpreadsheetLight. It creates cell styles once, writes wrapped
' description lines, inserts a scaled logo, and writes one block per offer position: a model row
' and the selected accessory rows, each with price, quantity, formula and discount columns. It
' then adds a totals row and a summary sheet, and finally protects every worksheet through the
' Open XML SDK. All writers share module state: XLSX_Document, the current row XlsRow, the text
' buffer F that is set before each line is printed, and the column index for each field.
' XLSX_PrtPrez adds up the per-type and accessory totals that XLSX_SummaryTable later reads.
' Option Compare Text makes the = and Left comparisons below case-insensitive.
Option Compare Text
Imports System.Data.SqlClient

Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports SpreadsheetLight
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports Pelnedor.A_MELREMEX
Imports Pelnedor.A_JALRAREL
Imports System.Math
Imports System.Reflection
Imports Pelnedor.Utils
Imports Pelnedor.Errors_Manag
Imports Pelnedor.OfferManager
Imports Pelnedor.Fitting_Pipe
Imports Pelnedor.ManageDB

Partial Module vbvar
    Private u As String
    Private n As String

    ''' <summary>
    ''' XLSX_PrtPrez sets these to the first and last rows of the position block it writes.
    ''' </summary>
    Private Start_Row As Integer
    Private End_Row As Integer


    ''' <summary>
    ''' Reopens the workbook file at ProjArchiv for editing, so it only sees what was already saved
    ''' there. It adds a SheetProtection element to each worksheet part, locking cells, objects and
    ''' scenarios with a precomputed SHA-512 hash, salt and spin count.
    ''' </summary>
    Private Sub XLSX_PROTECT_SHEET()
        Using doc As SpreadsheetDocument = SpreadsheetDocument.Open(ProjArchiv, True)
            For Each wsPart As WorksheetPart In doc.WorkbookPart.WorksheetParts
                Dim sp As New SheetProtection With {.AlgorithmName = "SHA-512", .HashValue = "TVtWZwL/PVlVQhiwyH3NXIjBW40t8eLpvbIN98Zk7sr7D/6pINkimN5LnH1w5vgvjetEMxyhMKxWm/62q8u6zQ==",
                    .SaltValue = "e7JRz5uJdIy7+hUjqoY8iA==", .SpinCount = 100000, .Sheet = True, .Objects = True, .Scenarios = True}
                ' The protection element goes right after the sheet data because the worksheet
                ' schema fixes the order of child elements, and sheetProtection follows sheetData.
                Dim d As SheetData = wsPart.Worksheet.Descendants(Of SheetData)().LastOrDefault()
                wsPart.Worksheet.InsertAfter(sp, d)
            Next
            ' Closing saves the edits to the file, and the Using block then disposes the document.
            doc.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Empty text leaves the cell untouched. Each space becomes a line feed, so every word sits on
    ''' its own line in the wrapped header cell: "Unit price" becomes "Unit" over "price".
    ''' </summary>
    Private Sub XLSX_PrintHeaderCell(ByVal col As Integer, ByVal cellText As String)
        If cellText = "" Then Exit Sub
        cellText = cellText.Replace(" ", vbLf)
        XLSX_Document.SetCellValue(XlsRow, col, cellText)
    End Sub
    ''' <summary>
    ''' Applies the header style to the span col1..col2 of the current row only.
    ''' </summary>
    Private Sub XLSX_MakeHeaderStyle(ByVal col1 As Integer, ByVal col2 As Integer)
        XLSX_Document.SetCellStyle(XlsRow, col1, XlsRow, col2, XLSX_HEADER_STYLE)
    End Sub

    Private XLSX_LEFT_TEXT_STYLE_WITH_BORDERS2 As SLStyle
    Private XLSX_HEADER_STYLE As SLStyle
    Private XLSX_2DECIMAL_STYLE As SLStyle, XLSX_2DECIMAL_STYLE2 As SLStyle
    Private XLSX_0DECIMAL_STYLE As SLStyle

    ''' <summary>
    ''' Writes F as one description line on a new row. HALIGN and VALIGN are not read here.
    ''' </summary>
    Private Sub XLSX_PrintLine0(ByVal StartCol As Short, ByVal HALIGN As Short, ByVal VALIGN As Short)
        ' -1 selects the shared description column XlsDescrCol.
        If StartCol = -1 Then StartCol = XlsDescrCol
        ' The row is advanced before the empty check, so an empty F still leaves a blank row
        ' behind.
        XlsRow = XlsRow + 1
        Dim col As Integer = StartCol
        Dim NumCols As Integer = XlsDescrNumOfCols
        If F = "" Then Exit Sub
        Dim MaxCelLen As Integer = 80
        Dim NumOfEmbeddedRows As Integer = 1
        ' Existing line feeds are flattened, so break points come only from the length rules
        ' below.
        If F.Contains(vbLf) Then
            Dim F2 As String = F.Replace(vbLf, " ")
            F = F2
        End If
        ' Texts longer than 80 characters get a line feed at the first space at or after index 72.
        ' For a 100-character text with a space at index 75, that space becomes a line feed. The
        ' length stays the same and NumOfEmbeddedRows becomes 2.
        If Len(F) > (MaxCelLen) Then
            Dim pos As Integer = (F.IndexOf(" ", MaxCelLen - 8))
            If pos > 0 Then
                Dim f1 As String = "" & F.Substring(0, pos) & vbLf & F.Substring(pos + 1)
                F = f1

            End If
            NumOfEmbeddedRows = NumOfEmbeddedRows + 1
        End If
        ' Texts longer than 160 characters get a second break at the first space from index 152
        ' onwards. The row count grows even when no space is found.
        If Len(F) > (2 * MaxCelLen) Then
            Dim pos As Integer = (F.IndexOf(" ", (2 * MaxCelLen) - 8))
            If pos > 0 Then
                Dim f1 As String = "" & F.Substring(0, pos) & vbLf & F.Substring(pos + 1)
                F = f1
            End If
            NumOfEmbeddedRows = NumOfEmbeddedRows + 1
        End If
        ' Row height is only adjusted in the xlsx3 format.
        If (Excel_Format = Excel_Formats.xlsx3) Then
            If (NumOfEmbeddedRows > 1) Then
                ' The current height is enlarged by 10% per embedded line. A 15-point row with 2
                ' lines becomes 15 × 1.1 × 2 = 33 points.
                Dim TotWidth As Single = XLSX_Document.GetRowHeight(XlsRow) * 1.1

                XLSX_Document.SetRowHeight(XlsRow, TotWidth * NumOfEmbeddedRows)
            End If
        End If
        XLSX_Document.SetCellValue(XlsRow, col, F)
        If (Excel_Format = Excel_Formats.xlsx3) Then
            ' With more than one description column, the text cell is styled and merged across
            ' NumCols columns. For example, col 6 with 4 columns merges columns 6 to 9.
            If NumCols > 1 Then
                Dim icol As Integer = (col + NumCols - 1)

                XLSX_Document.SetCellStyle(XlsRow, col, XlsRow, icol, XLSX_LEFT_TEXT_STYLE)
                XLSX_Document.MergeWorksheetCells(XlsRow, col, XlsRow, icol)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the logo, shrinks it by LOGO_SCALE_FACTOR, encodes it as PNG and places it on the
    ''' current worksheet.
    ''' </summary>
    Private Sub XLSX_InsertLogo()
        ' A path containing "PELNEDOR." is read as an embedded resource name; any other value is
        ' a file path. An empty path or a missing file means no logo, and the export goes on.
        If Not LOGO_FILE_PATH.Contains("PELNEDOR.") Then
            If LOGO_FILE_PATH = "" Then Exit Sub
            If Dir(LOGO_FILE_PATH) = "" Then
                MsgBox("MISSING file for LOGO")
                Exit Sub
            End If
        End If
        Dim imgWidth As Double
        Dim imgHeight As Double
        ' The shared factor itself is divided by 1.4, so each call lowers it further. For example,
        ' 2.8 becomes 2.0, and a 400×200 image is then drawn at 200×100.
        LOGO_SCALE_FACTOR = LOGO_SCALE_FACTOR / 1.4

        Dim originalImg As Bitmap
        If LOGO_FILE_PATH.Contains("PELNEDOR.") Then
            Dim ass As Assembly = Assembly.GetExecutingAssembly()
            Dim st As IO.Stream = ass.GetManifestResourceStream(LOGO_FILE_PATH)
            If st Is Nothing Then
                MsgBox("MISSING file for LOGO")
                Exit Sub
            Else
                ' A Bitmap built from a stream needs that stream for its whole lifetime. Copying
                ' it into a second Bitmap lets the resource stream be disposed right away.
                Using tmpImg As New Bitmap(st)
                    originalImg = New Bitmap(tmpImg)
                End Using
                st.Dispose()
            End If
        Else
            originalImg = New Bitmap(LOGO_FILE_PATH)
        End If
        imgWidth = originalImg.Width / LOGO_SCALE_FACTOR
        imgHeight = originalImg.Height / LOGO_SCALE_FACTOR
        ' CInt rounds the scaled sizes to whole pixels for the target bitmap.
        Dim res As New Bitmap(CInt(imgWidth), CInt(imgHeight))
        Dim g As Graphics = Graphics.FromImage(res)
        g.DrawImage(originalImg, 0, 0, res.Width + 1, res.Height + 1)
        g.Dispose()
        originalImg.Dispose()
        Dim b() As Byte
        Using ms As New IO.MemoryStream
            ' MemoryStream.ToArray still returns the data after Close, so the PNG bytes are taken
            ' after closing the stream.
            res.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
            ms.Close()
            b = ms.ToArray
        End Using
        res.Dispose()

        Dim i As New SpreadsheetLight.Drawing.SLPicture(b, DocumentFormat.OpenXml.Packaging.ImagePartType.Png)
        i.SetPosition(1, 1)

        XLSX_Document.InsertPicture(i)

    End Sub

    Private Sub XLSX_SHOW_FILE()
        OPEN_APPLICATION_TO_SHOW_FILE("xlsx")

    End Sub

    ''' <summary>
    ''' Writes one offer position: a reference row, then a model row (unless only accessories are
    ''' selected), then one row per selected accessory. Along the way it adds to the totals used by
    ''' the summary sheet.
    ''' </summary>
    Private Sub XLSX_PrtPrez()

        Start_Row = XlsRow

        Dim NumOfPieces As String = ""



        ' The reference line comes first. Every column of that row then gets the style with a
        ' medium top border, which visually separates position blocks.
        F = "Rif.: " & inp(ActualPos).Posiz
        XLS_PrintLine0(-1, 1, 1)

        Dim icol As Integer

        For icol = Start_Col To End_Col
            XLSX_Apply_NUMBER_FORMAT(icol, -2)
        Next

        ' When only accessories are selected, the model row and its fan-type totals are skipped.
        If AccesoriesSelection Then GoTo LINEE_ACCESSORI
        '------------------------------------------------
        '-- Stampa riga con prezzo del nome del modello
        '------------------------------------------------
        Start_Row = XlsRow

        ' The default line is the model name. Depending on the user and language, the
        ' user-specific description may replace it.
        F = Trim(MODEL_NAME_TO_PREZ())
        A_MELREMEX.MELREMEX_MODEL = ""
        A_MELREMEX.MELREMEX_MODELDESCR = ""
        If IsUser("MELREMEX") Then

            A_MELREMEX.MELREMEX_MODEL_AND_MODELDESCR()
            If Lang = 1 Then
                F = A_MELREMEX.MELREMEX_MODELDESCR
            ElseIf IS_SK() Or IS_SKECM() Then
                ' An empty user description keeps the default model name.
                If (A_MELREMEX.MELREMEX_MODELDESCR = "") Then
                Else
                    F = A_MELREMEX.MELREMEX_MODELDESCR
                End If
            End If
        ElseIf IsUser("JALRAREL") Then
            A_JALRAREL.JALRAREL_MODEL_AND_MODELDESCR()

            F = A_JALRAREL.JALRAREL_MODELDESCR



            ' For the MTL variants, a non-blank execution name is appended after a comma.
            If (IS_MTL() Or IS_MTL_ECM()) And Trim(MTO_EsecuzName()) <> "" Then
                F = F & ", " & MTO_EsecuzName
            End If
        End If


        XLS_PrintLine0(-1, 1, 1)
        Dim Col As Integer

        '''''''''''   COLUMN CODE / CODE in Melremex mode
        Col = XlsSiglaCol
        XLSX_Apply_NUMBER_FORMAT(Col, -1)
        If IsUser("MELREMEX") Then
            XLSX_Document.SetCellValue(XlsRow, Col, A_MELREMEX.MELREMEX_MODEL)
        ElseIf IsUser("JALRAREL") Then
            XLSX_Document.SetCellValue(XlsRow, Col, A_JALRAREL.JALRAREL_MODEL)
        Else
            XLSX_Document.SetCellValue(XlsRow, Col, ModelP_short)
        End If
        ' The price columns below use ValToPrint as it stands after GiveModelPrice.
        GiveModelPrice()
        ''''''''''   COLUMN PRICE

        Col = XlsPriceCol
        ' Totals are indexed by fan type. A unit price of 120 with 3 units adds 360 to that type's
        ' price total and 3 to its quantity total.
        i = inp(ActualPos).FanType
        Tot_fancoil_price(i) = Tot_fancoil_price(i) + ValToPrint * inp(ActualPos).NumUnit
        Tot_fancoil_Quant(i) = Tot_fancoil_Quant(i) + inp(ActualPos).NumUnit
        If Col > 0 Then
            XLSX_Apply_NUMBER_FORMAT(Col, 2)
            XLSX_Document.SetCellValue(XlsRow, Col, ValToPrint)
        End If
        ''''''''''   COLUMN QUANTITY
        Col = XlsQuantCol
        If Col > 0 Then
            XLSX_Apply_NUMBER_FORMAT(Col, 0)
            XLSX_Document.SetCellValue(XlsRow, Col, inp(ActualPos).NumUnit)
        End If
        ''''''''''   COLUMN PART CODE
        Col = XlsPartCol
        If Col > 0 Then
            XLSX_Apply_NUMBER_FORMAT(Col, -1)
            ' The non-breaking space is added after trimming, so the stored part code always
            ' starts with that character.
            XLSX_Document.SetCellValue(XlsRow, Col, ChrW(160) & Trim(CodiceMagaz))
        End If
        ''''''''''   COLUMN Qtà*Price
        Col = XlsQxPrCol
        If Col > 0 Then
            XLSX_Apply_NUMBER_FORMAT(Col, 2)
            ' Writes a live product formula. For example, price in C, quantity in D and row 12
            ' give "=C12*D12".
            XLSX_Document.SetCellValue(XlsRow, Col, "=" & XLS_ColumnName(XlsPriceCol) & XlsRow & "*" & XLS_ColumnName(XlsQuantCol) & XlsRow)
        End If

        ''''''''''   COLUMN sconto %
        Col = XlsScontoCol
        If Col > 0 Then
            XLSX_Apply_NUMBER_FORMAT(Col, 2)
            ' Sconto is stored as a multiplier, and the cell shows the discount percentage: 0.85
            ' gives 15.
            XLSX_Document.SetCellValue(XlsRow, Col, 100 - (Sconto * 100))
        End If
        ''''''''''   COLUMN Netto
        Col = XlsNettoCol
        ' NumOfPieces is the digit count passed to ROUND in the net formula below.
        If TYPE2_EXCEL_EXPORT Then
            NumOfPieces = "2"
        Else
            NumOfPieces = "1"
        End If
        If Col > 0 Then
            XLSX_Apply_NUMBER_FORMAT(Col, 2)
            If TYPE2_EXCEL_EXPORT Then
                F = "=" & XLS_ColumnName(XlsQxPrCol) & XlsRow & "*(100-" & XLS_ColumnName(XlsScontoCol) & XlsRow & ")/100"
                XLSX_Apply_NUMBER_FORMAT(Col, 2)
                XLSX_Document.SetCellValue(XlsRow, Col, F)
            Else
                NumOfPieces = "1"
                If IsUser("MELREMEX") Then
                    NumOfPieces = "2"
                End If
                ' For example, with QxPr in E, Sconto in F and row 12, this writes
                ' "=ROUND((E12*(100-F12)/100),1)". One user gets 2 digits instead of 1.
                F = "=ROUND((" & XLS_ColumnName(XlsQxPrCol) & XlsRow & "*(100-" & XLS_ColumnName(XlsScontoCol) & XlsRow & ")/100)," & NumOfPieces & ")"
                XLSX_Apply_NUMBER_FORMAT(Col, 2)
                XLSX_Document.SetCellValue(XlsRow, Col, F)
            End If
        End If


LINEE_ACCESSORI:
        Dim nc As Integer = GET_Num_Acc()
        ' Walks every accessory index. Only those reported as selected produce a row, except for
        ' one user, for whom every accessory counts as selected.
        For CodAcc = 1 To nc
            Dim AccSel As Boolean = AccessoriesCalcs.IsAccSelected(CodAcc)

            ' The record number differs by mode: in the new accessory mode it is the index plus 2,
            ' for one user it is looked up, and otherwise it equals the index.
            If IS_NEW_ACC() Then
                AcsryRecNum = CodAcc + 2
            ElseIf IsUser("GARRINIX") Then
                AcsryRecNum = AccessoriesCalcs.AcsoryRecno(CodAcc)
                AccSel = True
            Else
                AcsryRecNum = CodAcc
            End If
            ''''''''   IF CHECKED THEN...
            If AccSel Then
                ' The accessory price is scaled by FattPrezzo except for the MTL and CCN variants.
                ' Currency conversion and two-decimal rounding then follow.
                ValToPrint = AcsrPrice(CodAcc)
                If IS_MTL() Then

                ElseIf IS_CCN() Or IS_CCN_ECM() Then
                Else
                    ValToPrint = ValToPrint * FattPrezzo
                End If

                ValToPrint = Set_CHANGE(ValToPrint)
                ValToPrint = SetDecimals(ValToPrint)   'Riporta il numero a 2 decimali

                F = accNam(0)
                XLS_PrintLine0(-1, 1, 1)

                Col = XlsPartCol
                If Col > 0 Then
                    XLSX_Apply_NUMBER_FORMAT(Col, -1)
                    ' One user shows "-" instead of the part code.
                    If IsUser("JALRAREL") Then
                        XLSX_Document.SetCellValue(XlsRow, Col, "-")
                    Else
                        XLSX_Document.SetCellValue(XlsRow, Col, ChrW(160) & Trim(Get_AccLin("PARTE")))
                    End If
                End If

                '''''''''''   COLUMN CODE / CODE in Melremex mode
                Col = XlsSiglaCol
                If IS_NEW_ACC() Then
                    a = Get_AccLin_NEW("SIGLA")
                ElseIf IsUser("JALRAREL") Then
                    a = Get_AccLin("SIGLA_USER")
                ElseIf IsUser("MELREMEX") Then
                    a = Get_AccLin("SIGLA_USER")
                ElseIf IsUser("QUAVEVEL") Then
                    a = AccLin.SIGLA_USER
                Else
                    a = AccLin.SIGLA
                End If
                ' Some users get the code prefix renamed. The Left comparisons are
                ' case-insensitive under Option Compare Text.
                If IsUser("RENSALIO OEM") Then
                    a = Trim(a)
                    If Left(a, 2) = "HT" Then
                        ' The Mid statement overwrites the first two characters in place, so
                        ' "HT12" becomes "RS12".
                        Mid(a, 1) = "RS"
                    End If
                ElseIf IsUser("GARRINIX") Then
                    a = Trim(a)
                    If Left(a, 3) = "HTA" Then
                        ' The first three characters are replaced and the rest is kept, so "HTA5"
                        ' becomes "SPPC5".
                        a = "SPPC" & Mid(a, 4)
                    End If
                End If
                XLSX_Apply_NUMBER_FORMAT(Col, -1)
                XLSX_Document.SetCellValue(XlsRow, Col, a)


                ' Accessory totals are counted in pieces. A price of 40 with 2 pieces adds 80 to
                ' the price total and 2 to the quantity total.
                Tot_accessory_price = Tot_accessory_price + (ValToPrint * Give_Acc_Pieces(CodAcc))
                Tot_accessory_Quant = Tot_accessory_Quant + Give_Acc_Pieces(CodAcc)
                ''''''''''   COLUMN PRICE
                Col = XlsPriceCol
                If Col > 0 Then
                    XLSX_Apply_NUMBER_FORMAT(Col, 2)
                    XLSX_Document.SetCellValue(XlsRow, Col, ValToPrint)
                End If
                ''''''''''   COLUMN QUANTITY
                Col = XlsQuantCol
                If Col > 0 Then
                    XLSX_Apply_NUMBER_FORMAT(Col, 0)
                    XLSX_Document.SetCellValue(XlsRow, Col, Give_Acc_Pieces(CodAcc))
                End If

                ''''''''''   COLUMN Qtà*Price
                Col = XlsQxPrCol
                If Col > 0 Then
                    XLSX_Apply_NUMBER_FORMAT(Col, 2)
                    XLSX_Document.SetCellValue(XlsRow, Col, "=" & XLS_ColumnName(XlsPriceCol) & XlsRow & "*" & XLS_ColumnName(XlsQuantCol) & XlsRow)
                End If

                ''''''''''   COLUMN sconto %
                Col = XlsScontoCol
                If Col > 0 Then
                    XLSX_Apply_NUMBER_FORMAT(Col, 2)
                    XLSX_Document.SetCellValue(XlsRow, Col, 100 - (Sconto * 100))
                End If
                ''''''''''   COLUMN Netto
                Col = XlsNettoCol
                If Col > 0 Then
                    XLSX_Apply_NUMBER_FORMAT(Col, 2)
                    If TYPE2_EXCEL_EXPORT Then
                        F = "=" & XLS_ColumnName(XlsQxPrCol) & XlsRow & "*(100-" & XLS_ColumnName(XlsScontoCol) & XlsRow & ")/100"
                        XLSX_Apply_NUMBER_FORMAT(Col, 2)
                        XLSX_Document.SetCellValue(XlsRow, Col, F)
                    Else
                        NumOfPieces = "1"
                        If IsUser("MELREMEX") Then
                            NumOfPieces = "2"
                        End If
                        F = "=ROUND((" & XLS_ColumnName(XlsQxPrCol) & XlsRow & "*(100-" & XLS_ColumnName(XlsScontoCol) & XlsRow & ")/100)," & NumOfPieces & ")"
                        XLSX_Apply_NUMBER_FORMAT(Col, 2)
                        XLSX_Document.SetCellValue(XlsRow, Col, F)
                    End If
                End If

            End If

        Next

        End_Row = XlsRow

    End Sub
    ''' <summary>
    ''' Picks a style by code for the cell at XlsRow. -1 is bordered left text, -2 is left text with
    ''' a medium top border, 0 is whole numbers, and any other value is two decimals.
    ''' </summary>
    Private Sub XLSX_Apply_NUMBER_FORMAT(ByVal Col As Integer, Optional ByVal Decimals As Integer = 2)
        Dim x As SLStyle
        If Decimals = -1 Then
            x = XLSX_LEFT_TEXT_STYLE_WITH_BORDERS
        ElseIf Decimals = -2 Then
            x = XLSX_LEFT_TEXT_STYLE_WITH_BORDERS2
        ElseIf Decimals = 0 Then
            x = XLSX_0DECIMAL_STYLE
        Else
            x = XLSX_2DECIMAL_STYLE
        End If

        XLSX_Document.SetCellStyle(XlsRow, Col, x)

    End Sub
    ''' <summary>
    ''' Each style is built only while its field is still Nothing, so repeated calls reuse the
    ''' existing objects.
    ''' </summary>
    Private Sub XLSX_CREATE_STYLES()
        If XLSX_HEADER_STYLE Is Nothing Then

            XLSX_HEADER_STYLE = XLSX_Document.CreateStyle()
            XLSX_HEADER_STYLE.SetFont("Calibri", 12)
            XLSX_HEADER_STYLE.Font.FontSize = 12
            XLSX_HEADER_STYLE.Font.Bold = True
            XLSX_HEADER_STYLE.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Center)
            XLSX_HEADER_STYLE.SetVerticalAlignment(DocumentFormat.OpenXml.Spreadsheet.VerticalAlignmentValues.Center)
            XLSX_SET_BORDERS(XLSX_HEADER_STYLE)
            XLSX_HEADER_STYLE.SetWrapText(True)
            XLSX_HEADER_STYLE.Fill.SetPattern(DocumentFormat.OpenXml.Spreadsheet.PatternValues.Solid, System.Drawing.Color.LightCyan, System.Drawing.Color.LightCyan)

        End If

        If XLSX_LEFT_TEXT_STYLE_WITHOUT_BORDERS Is Nothing Then
            XLSX_LEFT_TEXT_STYLE_WITHOUT_BORDERS = XLSX_Document.CreateStyle()
            XLSX_LEFT_TEXT_STYLE_WITHOUT_BORDERS.SetFont("Calibri", 12)
            XLSX_LEFT_TEXT_STYLE_WITHOUT_BORDERS.Font.Bold = True
            XLSX_LEFT_TEXT_STYLE_WITHOUT_BORDERS.SetVerticalAlignment(DocumentFormat.OpenXml.Spreadsheet.VerticalAlignmentValues.Center)
            XLSX_LEFT_TEXT_STYLE_WITHOUT_BORDERS.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Left)
            XLSX_LEFT_TEXT_STYLE_WITHOUT_BORDERS.SetWrapText(True)
        End If

        If XLSX_LEFT_TEXT_STYLE_WITH_BORDERS Is Nothing Then
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS = XLSX_Document.CreateStyle()
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS.SetFont("Calibri", 12)
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS.Font.Bold = True
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS.SetVerticalAlignment(DocumentFormat.OpenXml.Spreadsheet.VerticalAlignmentValues.Center)
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Left)
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS.SetWrapText(True)
            XLSX_SET_BORDERS(XLSX_LEFT_TEXT_STYLE_WITH_BORDERS)
        End If
        If XLSX_LEFT_TEXT_STYLE_WITH_BORDERS2 Is Nothing Then
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS2 = XLSX_Document.CreateStyle()
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS2.SetFont("Calibri", 12)
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS2.Font.Bold = True
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS2.SetVerticalAlignment(DocumentFormat.OpenXml.Spreadsheet.VerticalAlignmentValues.Center)
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS2.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Left)
            XLSX_LEFT_TEXT_STYLE_WITH_BORDERS2.SetWrapText(True)
            XLSX_SET_BORDERS2(XLSX_LEFT_TEXT_STYLE_WITH_BORDERS2)
        End If

        If XLSX_2DECIMAL_STYLE Is Nothing Then

            ' Create a new style...
            XLSX_2DECIMAL_STYLE = XLSX_Document.CreateStyle()
            XLSX_2DECIMAL_STYLE.SetFont("Calibri", 12)
            XLSX_2DECIMAL_STYLE.Font.Bold = True
            XLSX_2DECIMAL_STYLE.SetVerticalAlignment(DocumentFormat.OpenXml.Spreadsheet.VerticalAlignmentValues.Center)
            XLSX_2DECIMAL_STYLE.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Right)
            XLSX_2DECIMAL_STYLE.FormatCode = "0.00"
            ' The clone is taken before the borders are set, so the two styles share font and
            ' format but get different borders: thin all round for one, a medium top border for
            ' the other.
            XLSX_2DECIMAL_STYLE2 = XLSX_2DECIMAL_STYLE.Clone
            XLSX_SET_BORDERS(XLSX_2DECIMAL_STYLE)
            XLSX_SET_BORDERS2(XLSX_2DECIMAL_STYLE2)

        End If

        If XLSX_0DECIMAL_STYLE Is Nothing Then

            ' Create a new style...
            XLSX_0DECIMAL_STYLE = XLSX_Document.CreateStyle()
            XLSX_0DECIMAL_STYLE.SetFont("Calibri", 12)
            XLSX_0DECIMAL_STYLE.Font.Bold = True
            XLSX_0DECIMAL_STYLE.SetVerticalAlignment(DocumentFormat.OpenXml.Spreadsheet.VerticalAlignmentValues.Center)
            XLSX_0DECIMAL_STYLE.SetHorizontalAlignment(DocumentFormat.OpenXml.Spreadsheet.HorizontalAlignmentValues.Right)
            XLSX_0DECIMAL_STYLE.FormatCode = "0"
            XLSX_SET_BORDERS(XLSX_0DECIMAL_STYLE)

        End If

    End Sub

    ''' <summary>
    ''' Thin dark blue border on all four sides.
    ''' </summary>
    Private Sub XLSX_SET_BORDERS(ByVal STYLE As SLStyle)
        With STYLE
            Dim mycol As System.Drawing.Color = System.Drawing.Color.DarkBlue
            .Border.SetLeftBorder(BorderStyleValues.Thin, mycol)
            .Border.SetTopBorder(BorderStyleValues.Thin, mycol)
            .Border.SetBottomBorder(BorderStyleValues.Thin, mycol)
            .Border.SetRightBorder(BorderStyleValues.Thin, mycol)
        End With
    End Sub
    ''' <summary>
    ''' Same as XLSX_SET_BORDERS, but with a medium top edge.
    ''' </summary>
    Private Sub XLSX_SET_BORDERS2(ByVal STYLE As SLStyle)
        With STYLE
            Dim mycol As System.Drawing.Color = System.Drawing.Color.DarkBlue
            .Border.SetLeftBorder(BorderStyleValues.Thin, mycol)
            .Border.SetTopBorder(BorderStyleValues.Medium, mycol)
            .Border.SetBottomBorder(BorderStyleValues.Thin, mycol)
            .Border.SetRightBorder(BorderStyleValues.Thin, mycol)
        End With
    End Sub
    ''' <summary>
    ''' Replaces the cell style and writes a SUM over rows XlsSumFrom to XlsSumTo of the column. For
    ''' column H and rows 10 to 25 this gives "=SUM(H10:H25)".
    ''' </summary>
    Private Sub XLSX_OneTotalVal(ByVal col As Integer)
        Dim s As String = XLS_ColumnName(col)
        XLSX_Document.RemoveCellStyle(XlsRow, col)
        XLSX_Document.SetCellStyle(XlsRow, col, XLSX_2DECIMAL_STYLE2)
        XLSX_Document.SetCellValue(XlsRow, col, "=SUM(" & s & XlsSumFrom & ":" & s & XlsSumTo & ")")

    End Sub
    ''' <summary>
    ''' Prints the total label as a description line and gives every column a top border. It then
    ''' sums the quantity×price and net columns.
    ''' </summary>
    Private Sub XLSX_TotalLine()
        F = "TOTALE"
        If IsUser("MELREMEX") Then
            F = "Order total amount"
        End If
        XLS_PrintLine0(-1, 1, 1)
        Dim icol As Short
        For icol = Start_Col To End_Col
            XLSX_Apply_NUMBER_FORMAT(icol, -2)
        Next

        XLSX_OneTotalVal(XlsQxPrCol)
        XLSX_OneTotalVal(XlsNettoCol)

    End Sub

    ''' <summary>
    ''' Adds a sheet listing the quantity and list-price totals per fan type and for accessories.
    ''' These totals were gathered by XLSX_PrtPrez.
    ''' </summary>
    Private Sub XLSX_SummaryTable()
        XLSX_Document.AddWorksheet("Summary Table")
        XLSX_InsertLogo()

        ' The summary starts below the logo, with descriptions fixed to column 6 and figures in
        ' the next two columns.
        XlsRow = XlsRow_after_logo
        XlsDescrCol = 6

        Dim Col1, Col2 As Integer

        Col1 = XlsDescrCol
        F = "Summary table"
        XLS_PrintLine0(-1, 1, 1)

        Col2 = Col1
        F = "Product family"
        XLS_PrintLine0(-1, 1, 1)
        Col2 = Col2 + 1
        XLSX_Document.SetCellValue(XlsRow, Col2, "Total quantity")
        Col2 = Col2 + 1
        XLSX_Document.SetCellValue(XlsRow, Col2, "Total List price")
        XLSX_MakeHeaderStyle(Col1, Col1 + 2)
        ' Fan types 1 to 25 are scanned, and only types with a positive quantity get a row.
        For FanType As Short = 1 To 25
            If Tot_fancoil_Quant(FanType) > 0 Then
                Col2 = Col1
                F = FC(FanType).Model
                XLS_PrintLine0(-1, 1, 1)
                XLSX_Apply_NUMBER_FORMAT(Col2, -1)
                Col2 = Col2 + 1
                XLSX_Apply_NUMBER_FORMAT(Col2, 0)
                XLSX_Document.SetCellValue(XlsRow, Col2, Tot_fancoil_Quant(FanType))
                Col2 = Col2 + 1
                XLSX_Apply_NUMBER_FORMAT(Col2, 2)
                XLSX_Document.SetCellValue(XlsRow, Col2, Tot_fancoil_price(FanType))
            End If
        Next
        ' The accessories row appears only when at least one accessory piece was counted.
        If Tot_accessory_Quant > 0 Then
            Col2 = Col1
            F = "ACCESSORIES"
            XLS_PrintLine0(-1, 1, 1)
            XLSX_Apply_NUMBER_FORMAT(Col2, -1)
            Col2 = Col2 + 1
            XLSX_Apply_NUMBER_FORMAT(Col2, 0)
            XLSX_Document.SetCellValue(XlsRow, Col2, Tot_accessory_Quant)
            Col2 = Col2 + 1
            XLSX_Apply_NUMBER_FORMAT(Col2, 2)
            XLSX_Document.SetCellValue(XlsRow, Col2, Tot_accessory_price)

        End If

        ' Column widths are fitted to the family name, quantity and price columns.
        XLSX_Document.AutoFitColumn(Col1, Col1 + 2)

    End Sub
End Module
