' Builds an Excel price offer for the positions of the current offer, either through COM
' automation on objSheet or into a SpreadsheetLight SLDocument. When Excel_Format is xlsx or
' xlsx3, the XLS_ helpers pass the work to their XLSX_ counterparts. XLSX_EXPORT and XLSX_EXPORT_3
' set the format and call XLSX_EXPORT_2_3, which creates the document, places logo, columns, title
' and header, then loads and prints each position in turn. Text moves through the shared variable
' F and successive FramLin reads selected by FrameParm, while XlsRow advances as lines are
' written, so the calls must keep their order. After the rows come totals, address lines, column
' sizing, an optional summary table and saving to a free temporary file.
Option Compare Text
Imports System.Data.OleDb
Imports System.IO
Imports VB = Microsoft.VisualBasic
Imports System.Text 'per StringBuilder
Imports SpreadsheetLight

Partial Module vbvar


#Region "EXE CHECK"

#End Region



#Region "EXCEL"



    'Column# in EXCEL

    Dim XLSX_Document As SLDocument    'public for XLSX3 module

    ''' <summary>
    ''' Left-text style in use; XLSX_EXPORT_2_3 points it at the borderless variant for the title
    ''' area and after the totals, and at the bordered variant for the header and position rows.
    ''' </summary>
    Dim XLSX_LEFT_TEXT_STYLE As SLStyle
    Dim XLSX_LEFT_TEXT_STYLE_WITHOUT_BORDERS As SLStyle
    Dim XLSX_LEFT_TEXT_STYLE_WITH_BORDERS As SLStyle

#End Region

    ''' <summary>
    ''' Writes a merged, bordered, shaded title across six columns two rows below the current row.
    ''' It then writes a header row, one row for each family slot 1 to 25 with a positive quantity,
    ''' and an accessories row if any were counted.
    ''' </summary>
    Private Sub XlsSummaryTable()
        Dim FirstCol As Integer
        Dim objRange, objCell As Object
        Dim i As Short

        XlsRow = XlsRow + 2
        FirstCol = XlsDescrCol
        objRange = objSheet.Cells(XlsRow, FirstCol)
        objCell = objSheet.Cells(XlsRow, FirstCol + 5)
        objRange = objSheet.Range(objRange, objCell)
        objRange.Merge()
        objRange.HorizontalAlignment = 3
        objRange.VerticalAlignment = 2
        objRange.Value = "Summary table"
        objRange.Borders.Weight = 2
        objRange.Interior.Color = &HFFC0C0


        XlsSummaryRow({"Product family", "Total quantity", "Total List price"})

        For i = 1 To 25
            If Tot_fancoil_Quant(i) > 0 Then
                ' Slot i of the totals arrays pairs with FC(i), so the family name comes from
                ' FC(i).Model.
                XlsSummaryRow({FC(i).Model, Tot_fancoil_Quant(i), Tot_fancoil_price(i)})
            End If
        Next
        If Tot_accessory_Quant > 0 Then
            XlsSummaryRow({"ACCESSORIES", Tot_accessory_Quant, Tot_accessory_price})
        End If

    End Sub

    ''' <summary>
    ''' Puts three values into three pairs of merged cells starting at XlsDescrCol, so the row spans
    ''' six columns; for example, with XlsDescrCol = 2 the pairs are columns 2-3, 4-5 and 6-7.
    ''' </summary>
    Private Sub XlsSummaryRow(ByVal f1 As Object())
        Dim FirstCol As Integer
        Dim objRange, objCell As Object
        Dim i As Short

        XlsRow = XlsRow + 1
        FirstCol = XlsDescrCol
        For i = 0 To 2
            objRange = objSheet.Cells(XlsRow, FirstCol)
            objCell = objSheet.Cells(XlsRow, FirstCol + 1)
            objRange = objSheet.Range(objRange, objCell)
            objRange.Merge()
            ' Only a Single in the third slot gets the two-decimal format, so the text header row
            ' keeps the default format.
            If i = 2 AndAlso TypeOf f1(2) Is Single Then
                objRange.NumberFormat = "0.00"
            End If
            objRange.Value = f1(i)
            If i = 0 Then
                objRange.HorizontalAlignment = 2
            ElseIf i = 1 Then
                objRange.HorizontalAlignment = 3
            Else
                objRange.HorizontalAlignment = 3
            End If
            objRange.Borders.Weight = 2
            FirstCol = FirstCol + 2

        Next i

    End Sub


    ''' <summary>
    ''' Writes the title block: a version line, a blank line, then lines from frame 29. For one user
    ''' code it stops after the title line with the version appended; otherwise it adds customer,
    ''' agent, job, offer number and date, and for another user code an order number.
    ''' </summary>
    Private Sub XLS_Titolo()

        F = PROGRAM_VERSION_TO_PRINTER
        XLS_PrintLine0()

        F = ""
        XLS_PrintLine0()

        FrameParm(29)
        ' The values read into a are not printed; these reads only step past frame lines ahead of
        ' the title.
        a = FramLin()

        a = FramLin()
        F = FramLin()
        If IsUser("GARRINIX") Then F = F & "    " & ShownProgramVersion
        ' A leading "!" on a frame line is stripped before printing, the same rule applied to the
        ' model text.
        If VB.Left(F, 1) = "!" Then F = VB.Mid(F, 2)
        XLS_PrintLine0()

        If IsUser("GARRINIX") Then Exit Sub

        F = FramLin()
        F = FramLin() & " " & InOff.Customer
        XLS_PrintLine0()

        F = FramLin() & " " & InOff.Agente
        XLS_PrintLine0()

        F = FramLin() & " " & InOff.Job
        XLS_PrintLine0()

        F = FramLin() & " " & InOff.NumOff & "    " & InOff.Dat
        XLS_PrintLine0()

        If IsUser("MELREMEX") Then
            F = "Order Number: " & InOff.OrderNum
            XLS_PrintLine0()
        End If

    End Sub


    ''' <summary>
    ''' Writes F one row below XlsRow, merging XlsDescrNumOfCols cells from StartCol (XlsDescrCol
    ''' when -1) and wrapping the text. Text longer than maxlen doubles the row height taken from
    ''' row 1; for example, a 95-character line with maxlen 80 gets twice that height. For xlsx
    ''' formats the call goes to XLSX_PrintLine0 before XlsRow changes.
    ''' </summary>
    Private Sub XLS_PrintLine0(Optional ByVal StartCol As Short = -1, Optional ByVal HALIGN As Short = 1, Optional ByVal VALIGN As Short = 1)
        Dim maxlen As Integer
        Dim objRange, objCell As Object
        Dim col, colspan As Integer
        Dim RowHeight As Single

        If (Excel_Format = Excel_Formats.xlsx Or Excel_Format = Excel_Formats.xlsx3) Then
            XLSX_PrintLine0(StartCol, HALIGN, VALIGN)
            Exit Sub
        End If

        If StartCol = -1 Then StartCol = CShort(XlsDescrCol)

        XlsRow = XlsRow + 1
        col = StartCol
        colspan = XlsDescrNumOfCols

        objRange = objSheet.Cells(XlsRow, col)
        ' With a single description column no merge is made and the lone cell is used.
        If colspan > 1 Then
            objCell = objSheet.Cells(XlsRow, col + colspan - 1)
            objRange = objSheet.Range(objRange, objCell)
            objRange.Merge()
        Else
        End If


        objRange.HorizontalAlignment = HALIGN
        objRange.VerticalAlignment = VALIGN

        objRange.Value = F

        RowHeight = objSheet.Rows(1).RowHeight

        maxlen = 80
        If IsUser("GARRINIX") Then maxlen = 120

        If Len(F) > maxlen Then
            objSheet.Rows(XlsRow).RowHeight = 2 * RowHeight
        End If
        objRange.WrapText = True

    End Sub


    ''' <summary>
    ''' Loads the data of ActualPos, then chooses per-speed data or TRASFDATA from SCELTA, the
    ''' selected speed range and ResaMax = -3, and finally builds the model text.
    ''' </summary>
    Private Sub XLS_SetDataOfOnePos()
        SetDataOfOnePos()

        If (SCELTA()) Then
            SetDataOfOneSpeed()
        ElseIf (Selected_Speed_Range = InpPosSpeed_3Standard Or inp(ActualPos).ResaMax = -3) Then
            TRASFDATA()
        ElseIf (Selected_Speed_Range = InpPosSpeed_5Standard) Then
            TRASFDATA()
        ElseIf (Selected_Speed_Range = InpPosSpeed_ALL Or Selected_Speed_Range = InpPosSpeed_1_TO_10V) Then
            TRASFDATA()
        Else
            SetDataOfOneSpeed()
        End If


        XLS_PrintModel()

    End Sub


    ''' <summary>
    ''' Moves to frame 30 and reads past two lines, so XLS_ModelDescr starts at the third; ModelP
    ''' starts as the one-speed model name.
    ''' </summary>
    Private Sub XLS_PrintModel()


        FrameParm(30)
        F = FramLin()

        F = FramLin()

        ModelP = ActualModelName_1speed

        If (IsUser("QUAVEVEL")) Then
            Call ModelDescrQuavevelXLS()
        Else
            XLS_ModelDescr()
        End If


    End Sub

    Private Sub ModelDescrQuavevelXLS()

    End Sub

    ''' <summary>
    ''' Reads three frame lines into F, a1 and a2, each without a leading "!", then calls
    ''' ModelDescr2 and keeps ModelP in ModelP_short. A non-empty F becomes a prefix, so F = "Unit"
    ''' and ModelP = "X20" give "Unit X20".
    ''' </summary>
    Private Sub XLS_ModelDescr()

        F = FramLin()
        If VB.Left(F, 1) = "!" Then F = VB.Mid(F, 2)

        a1 = FramLin()
        If VB.Left(a1, 1) = "!" Then a1 = VB.Mid(a1, 2)

        a2 = FramLin()
        If VB.Left(a2, 1) = "!" Then a2 = VB.Mid(a2, 2)

        ModelDescr2()

        ModelP_short = ModelP

        If F = "" Then
        Else
            ModelP = F + " " + ModelP
        End If
        If VB.Left(ModelP, 1) = "!" Then ModelP = VB.Mid(ModelP, 2)


    End Sub

    ''' <summary>
    ''' Sets one header cell on the current row and does not advance XlsRow, so every header cell
    ''' lands on the same row.
    ''' </summary>
    Private Sub XLS_PrintHeaderCell(ByVal col As Integer, ByVal f As String)
        Dim objRange As Object


        If (Excel_Format = Excel_Formats.xlsx Or Excel_Format = Excel_Formats.xlsx3) Then
            XLSX_PrintHeaderCell(col, f)
            Exit Sub
        End If

        objRange = objSheet.Cells(XlsRow, col)
        objRange.Value = f
        objRange.VerticalAlignment = 2
        objRange.HorizontalAlignment = 3
    End Sub


    ''' <summary>
    ''' Gives header cells col1 to col2 on the current row borders, bold text, a fill and wrapping.
    ''' </summary>
    Private Sub XLS_MakeHeaderStyle(ByVal col1 As Integer, ByVal col2 As Integer)
        Dim objRange, objCell As Object

        If (Excel_Format = Excel_Formats.xlsx Or Excel_Format = Excel_Formats.xlsx3) Then
            XLSX_MakeHeaderStyle(col1, col2)
            Exit Sub
        End If

        objRange = objSheet.Cells(XlsRow, col1)
        objCell = objSheet.Cells(XlsRow, col2)
        objRange = objSheet.Range(objRange, objCell)
        objRange.Borders.Weight = 2
        objRange.Font.Bold = True
        objRange.Interior.Color = &HFFC0C0
        objRange.WrapText = True


    End Sub

    ''' <summary>
    ''' Header column bounds set by XLS_PrintHeaderPrez and used after the rows are written to
    ''' autofit the data columns.
    ''' </summary>
    Dim Start_Col, End_Col As Integer

    ''' <summary>
    ''' Writes a blank line and a centered heading from frame 26, then one header cell for each
    ''' column with a positive index. One FramLin line is read per column even when that column is
    ''' absent, so each label stays matched to its column; labels that show a currency go through
    ''' REPLACE_CARRENCY_SYMBOLS.
    ''' </summary>
    Private Sub XLS_PrintHeaderPrez()
        Dim i As Integer
        Dim col As Integer

        F = ""
        XLS_PrintLine0()

        FrameParm(26)
        F = FramLin()
        XLS_PrintLine0(HALIGN:=3, VALIGN:=2)
        'entra qui con XlsDescrCol già stabilita

        F = REPLACE_CARRENCY_SYMBOLS(FramLin())
        col = XlsPriceCol
        If col > 0 Then
            i = col   'input risulata col, di fatto serve solo per definire End_Col
            XLS_PrintHeaderCell(col, F)
        End If

        F = FramLin()
        col = XlsSiglaCol
        If col > 0 Then
            i = col
            XLS_PrintHeaderCell(col, F)
        End If

        F = FramLin()
        col = XlsPartCol
        If col > 0 Then
            i = col
            XLS_PrintHeaderCell(col, F)
        End If

        F = FramLin()
        col = XlsQuantCol
        If col > 0 Then
            i = col
            XLS_PrintHeaderCell(col, F)
        End If

        F = REPLACE_CARRENCY_SYMBOLS(FramLin())
        col = XlsQxPrCol
        If col > 0 Then
            i = col
            XLS_PrintHeaderCell(col, F)
        End If

        F = FramLin()
        col = XlsScontoCol
        If col > 0 Then
            i = col
            XLS_PrintHeaderCell(col, F)
        End If

        F = REPLACE_CARRENCY_SYMBOLS(FramLin())
        col = XlsNettoCol
        If col > 0 Then
            i = col
            XLS_PrintHeaderCell(col, F)
        End If

        ' i holds the last column printed in the order price, XlsSiglaCol, part, quantity,
        ' XlsQxPrCol, discount, net; for example, with only price at 5 and quantity at 7, styling
        ' runs from XlsDescrCol to 7.
        XLS_MakeHeaderStyle(XlsDescrCol, i)

        Start_Col = XlsDescrCol
        End_Col = i

    End Sub

    ''' <summary>
    ''' Also sets OutType to XLSX, which XLSX_EXPORT leaves unchanged.
    ''' </summary>
    Public Sub XLSX_EXPORT_3()

        OutType = OUT_TYPE.XLSX
        Excel_Format = Excel_Formats.xlsx3
        XLSX_EXPORT_2_3()
    End Sub

    Public Sub XLSX_EXPORT()
        Excel_Format = Excel_Formats.xlsx
        XLSX_EXPORT_2_3()
    End Sub

    Private Sub XLSX_EXPORT_2_3()
        Dim msg As String

        Dim pos As Short
        Dim col As Integer
        Dim colspan As Integer


        ' The position loop overwrites ActualPos; it is restored before saving.
        SaveActualPos = ActualPos

        'New application
        XLSX_Document = New SLDocument

        XLSX_CREATE_STYLES()
        XLSX_LEFT_TEXT_STYLE = XLSX_LEFT_TEXT_STYLE_WITHOUT_BORDERS


        'logo inserted here, rows start at +1 ...
        XLS_Define_Logo()
        ' After the logo, XlsRow points just past the picture, so the title rows follow it.
        XLSX_InsertLogo()
        'now XlsRow is the last row of the picture + 1 ..., XlsRow +=1 means beginning with data table

        'col indexed from 1
        XLS_Define_Columns()


        XLS_Titolo()

        XLS_PrintHeaderPrez()

        XLSX_LEFT_TEXT_STYLE = XLSX_LEFT_TEXT_STYLE_WITH_BORDERS

        ' The totals read by the summary tables are reset at the start of each export.
        Tot_accessory_price = 0
        Tot_accessory_Quant = 0
        For i As Short = 0 To 25
            Tot_fancoil_price(i) = 0
            Tot_fancoil_Quant(i) = 0
        Next

        'used for the sum of prices in evidence auto grassetto
        XlsSumFrom = XlsRow + 1

        For pos = 1 To InOff.NumOfPositions
            ActualPos = pos

            XLS_SetDataOfOnePos()
            'NEL NUOVO FORMAT PRESENTAZIONE XLS SONO TUTTE LE RIGHE SUCCESSIVE DEL FOGLIO DI CALCOLO
            XLSX_PrtPrez()      'for PRICE SPREADSHEET

        Next pos
        ' Together with XlsSumFrom, this brackets the rows written for the positions; for example,
        ' starting at row 12 with three one-row positions gives 13 to 15.
        XlsSumTo = XlsRow

        ' One user code gets neither the total line nor the address lines.
        If (IsUser("GARRINIX")) Then
            'non deve comparire nemmeno la riga con il totale
        Else
            XLSX_TotalLine()

            XLSX_LEFT_TEXT_STYLE = XLSX_LEFT_TEXT_STYLE_WITHOUT_BORDERS

            'informazioni e fiscali
            XlsAddressLines()
        End If


        'resize to fit text
        XLSX_Document.AutoFitColumn(Start_Col + XlsDescrNumOfCols, End_Col, 80)
        ' The columns after the description are autofitted up to End_Col with a limit of 80. The
        ' description columns share a width of 84 split evenly (3 columns give 28 each), the net
        ' and total columns are fixed at 11, and the first description column gets 2 more.
        col = XlsDescrCol
        colspan = XlsDescrCol + XlsDescrNumOfCols - 1
        XLSX_Document.SetColumnWidth(col, colspan, (84 / (XlsDescrNumOfCols)))
        If XlsNettoCol > 0 Then XLSX_Document.SetColumnWidth(XlsNettoCol, 11)
        If XlsQxPrCol > 0 Then XLSX_Document.SetColumnWidth(XlsQxPrCol, 11)
        XLSX_Document.SetColumnWidth(XlsDescrCol, XLSX_Document.GetColumnWidth(XlsDescrCol) + 2)

        ' The sheet is renamed before the summary table and reselected afterward, so the file
        ' opens on "Products".
        XLSX_Document.RenameWorksheet(SLDocument.DefaultFirstSheetName, "Products")

        'summary table
        If (IsUser("MELREMEX")) Then
            If (Excel_Format = Excel_Formats.xlsx3) Then
                XLSX_SummaryTable_3()
            Else
                XLSX_SummaryTable()
            End If

        End If

        'click on x sheet col1 row 1
        XLSX_Document.SelectWorksheet("Products")

        ActualPos = SaveActualPos

        For i As Short = 0 To 9
            ' Tries up to ten names in the temp folder, numbered 0 to 9, and saves to the first
            ' one not in use. The prefix is PROG_USER or a fixed one for certain users; if all ten
            ' are busy, the user is told and nothing is saved or shown.
            Dim TempPath As String = My.Computer.FileSystem.SpecialDirectories.Temp
            ProjArchiv = TempPath & "\" & PROG_USER & "_FC_" & i & ".XLSX"
            If (IsUser("GARRINIX")) Then
                ProjArchiv = TempPath & "\" & "OBREVEL" & "_FC_" & i & ".XLSX"
            ElseIf (IsUser("JALRAREL") And PROG_USER2 = "DRAVIRIA") Then
                ProjArchiv = TempPath & "\" & PROG_USER2 & "_FC_" & i & ".XLSX"
            End If

            If Not (FileInUse(ProjArchiv)) Then
                XLSX_Document.SaveAs(ProjArchiv)
                Exit For
            Else
                If (i = 9) Then
                    msg = "Cannot open the ouput file:" & Chr(13) & "Please close some of the open " & ProjArchiv & " files"
                    MsgBox(msg)
                    Exit Sub
                End If
            End If

        Next

        If (IsUser("MELREMEX")) Then
            'per togliere il filtro automatico agli headers
            XLSX_PROTECT_SHEET()
        End If

        ' Reached only after a successful save.
        XLSX_SHOW_FILE()
    End Sub


End Module
