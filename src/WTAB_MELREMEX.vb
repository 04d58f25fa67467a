Option Compare Text

''' <summary>
''' Holds the lookup tables filled from the embedded price list. With Option Compare Text, every "="
''' between strings here ignores case, so "s", "fvas" or "comment line" in the sheet match like
''' their upper-case forms. In the description tables the first index picks the text: 0 for the main
''' description column, and 1 to 4 for the four language columns, which only the SK and SKJ readers
''' fill.
''' </summary>
Module WTAB_MELREMEX

    '=============================================================
    Public MELREMEX_Shared_String_Array() As String

    '=============================================================


    '=====================Melremex VCAS models ========================================================================--Manca il prefisso CR
    Public MELREMEX_CRS_PRICES(1, 3, 4, 1) As Single    'Alimentazione, Modello, colonne, Stadi
    Public MELREMEX_CRS_MODELS(1, 3, 4, 1, 1) As String    'Stadi
    Public MELREMEX_CRS_MODELDESCR(4, 1, 3, 4, 1, 1) As String   'Stadi
    Public MELREMEX_CRS_PART_CODES(1, 3, 4, 1, 1) As String    'Stadi

    Public MELREMEX_CRSL_PRICES(1, 6, 4, 1) As Single    'Alimentazione, Modello, colonne, Stadi
    Public MELREMEX_CRSL_MODELS(1, 6, 4, 1, 1) As String    'Stadi
    Public MELREMEX_CRSL_MODELDESCR(4, 1, 6, 4, 1, 1) As String   'Stadi
    Public MELREMEX_CRSL_PART_CODES(1, 6, 4, 1, 1) As String    'Stadi


    Public MELREMEX_CRC_PRICES(2, 8, 4, 1, 1) As Single    'Tipologia, Modello, colonne, Altezze, Stadi
    Public MELREMEX_CRC_MODELS(2, 8, 4, 1, 1, 1) As String    'Stadi
    Public MELREMEX_CRC_MODELDESCR(4, 2, 8, 4, 1, 1, 1) As String   'Stadi
    Public MELREMEX_CRC_PART_CODES(2, 8, 4, 1, 1, 1) As String    'Stadi
    Public MELREMEX_CRC_DIMENSIONS(2, 8) As String                'Dimensioni unita'

    Public MELREMEX_CRC_ECM_PRICES(2, 8, 4, 1) As Single
    Public MELREMEX_CRC_ECM_MODELS(2, 8, 4, 1, 1) As String
    Public MELREMEX_CRC_ECM_MODELDESCR(4, 2, 8, 4, 1, 1) As String
    Public MELREMEX_CRC_ECM_PART_CODES(2, 8, 4, 1, 1) As String


    Public MELREMEX_MT_PRICES(7, 5) As Single
    Public MELREMEX_MT_MODELS(7, 5, 1) As String
    Public MELREMEX_MT_MODELDESCR(4, 7, 5, 1) As String
    Public MELREMEX_MT_PART_CODES(7, 5, 1) As String

    Public MELREMEX_MTLECM_PRICES(4, 5) As Single
    Public MELREMEX_MTLECM_MODELS(4, 5, 1) As String
    Public MELREMEX_MTLECM_MODELDESCR(4, 4, 5, 1) As String
    Public MELREMEX_MTLECM_PART_CODES(4, 5, 1) As String

    '=======================Melremex  4 Pipe  ========================================================================


    Public MELREMEX_SK_PRICES(6, 3, 1, 1, 1) As Single
    Public MELREMEX_SK_MODELS(6, 3, 1, 1, 1) As String
    Public MELREMEX_SK_MODELDESCR(4, 6, 3, 1, 1, 1) As String
    Public MELREMEX_SK_PART_CODES(6, 3, 1, 1, 1) As String
    Public MELREMEX_SK_DIMENSIONS(6) As String

    Public MELREMEX_SKJ_PRICES(1, 3, 1, 1) As Single
    Public MELREMEX_SKJ_MODELS(1, 3, 1, 1) As String
    Public MELREMEX_SKJ_MODELDESCR(4, 1, 3, 1, 1) As String
    Public MELREMEX_SKJ_PART_CODES(1, 3, 1, 1) As String

    '=======================Melremex  4 Tubes  ========================================================================

    Public MELREMEX_CCN_PRICES(1, 2, 4, 1, 1, 1) As Single
    Public MELREMEX_CCN_MODELS(1, 2, 4, 1, 1, 1, 1) As String
    Public MELREMEX_CCN_MODELDESCR(4, 1, 2, 4, 1, 1, 1, 1) As String
    Public MELREMEX_CCN_PART_CODES(1, 2, 4, 1, 1, 1, 1) As String
    Public MELREMEX_CCN_DIMENSIONS(1, 2) As String

    Public MELREMEX_CVP_PRICES(1, 3, 2, 2, 1) As Single
    Public MELREMEX_CVP_MODELS(1, 3, 2, 2, 1) As String
    Public MELREMEX_CVP_MODELDESCR(4, 1, 3, 2, 2, 1) As String
    Public MELREMEX_CVP_PART_CODES(1, 3, 2, 2, 1) As String


    Private theSheet As DocumentFormat.OpenXml.Spreadsheet.Sheet
    Private Worksheet_Part As DocumentFormat.OpenXml.Packaging.WorksheetPart


    ''' <summary>
    ''' Copies every shared string into MELREMEX_Shared_String_Array in file order, so a cell's
    ''' shared-string index can be used directly as an array index. ReDim takes an upper bound, so
    ''' the array has one slot more than there are items.
    ''' </summary>
    Private Sub MELREMEX_READ_THE_WHOLE_SHARED_STRING_TABLE(ByVal Spreadsheet_document As DocumentFormat.OpenXml.Packaging.SpreadsheetDocument)

        Dim workbookPart As DocumentFormat.OpenXml.Packaging.WorkbookPart = Spreadsheet_document.WorkbookPart
        Dim SharedStringTable As DocumentFormat.OpenXml.Packaging.SharedStringTablePart = Spreadsheet_document.WorkbookPart.SharedStringTablePart
        Dim SharedStringItems = SharedStringTable.SharedStringTable.Elements(Of DocumentFormat.OpenXml.Spreadsheet.SharedStringItem)()

        ReDim MELREMEX_Shared_String_Array(SharedStringItems.Count())

        Dim i As Integer = 0
        ' Position, not content, ties each string to the index stored in cells. InnerText joins
        ' all runs of a rich-text item into one string.
        For Each cel2 In SharedStringTable.SharedStringTable.ChildElements
            MELREMEX_Shared_String_Array(i) = cel2.InnerText
            i = i + 1
        Next
    End Sub


    ''' <summary>
    ''' Loads all ten model families. The spreadsheet is opened once from the assembly's embedded
    ''' resources and kept in MELREMEX_XLSX_document; later calls reuse it and the shared strings read
    ''' on the first call.
    ''' </summary>
    Public Sub READ_MELREMEX_PRICES()
        Dim XLSXfile2 As String = "ELLELIA_TRN.xlsx"
        Dim resourcePath As String = ""

        If MELREMEX_XLSX_document Is Nothing Then
            resourcePath = "PELNEDOR." & XLSXfile2
            ' The resource name is the root namespace plus the file name.
            ' GetManifestResourceStream returns Nothing when no resource has that name, and Open
            ' then fails.
            Dim s As System.IO.Stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(resourcePath)
            ' False opens the package read-only.
            MELREMEX_XLSX_document = DocumentFormat.OpenXml.Packaging.SpreadsheetDocument.Open(s, False)
            MELREMEX_READ_THE_WHOLE_SHARED_STRING_TABLE(MELREMEX_XLSX_document)

        End If

        ' MELREMEX_CreateTable reads sheets through MELREMEX_Workbook_Part, so it must be set before any
        ' reader runs.
        MELREMEX_Workbook_Part = MELREMEX_XLSX_document.WorkbookPart

        ' Each reader sets MELREMEX_START_COL, MELREMEX_END_COL and MELREMEX_Col_ITALIAN before building
        ' its table, so no column settings carry over from one call to the next.
        READ_MELREMEX_CRS_MODELS()
        READ_MELREMEX_CRSL_MODELS()
        READ_MELREMEX_CRC_MODELS()
        READ_MELREMEX_CRC_ECM_MODELS()
        READ_MELREMEX_MT_MODELS()
        READ_MELREMEX_MTLECM_MODELS()
        READ_MELREMEX_SK_MODELS()
        READ_MELREMEX_SKJ_MODELS()
        READ_MELREMEX_CCN_MODELS()
        READ_MELREMEX_CVP_MODELS()

    End Sub


    ''' <summary>
    ''' Builds a jagged table from one sheet. A1 holds the last data row and B1 the first, both
    ''' inclusive, and outer index 0 is the row named in B1. The inner index is the column offset
    ''' from MELREMEX_START_COL. The readers use col_idx_base1(letter) - 1, which matches this offset
    ''' only while the start column's index is 1. Sets MELREMEX_END_ROW and MELREMEX_START_ROW, which the
    ''' caller's loop relies on, and replaces theSheet and Worksheet_Part on every call.
    ''' </summary>
    Function MELREMEX_CreateTable(ByVal sheetName As String) As String()()
        Dim ret As String()()
        Dim Column_Count, currentRow_INDX As Integer
        Dim currentCol_INDX As Integer
        Dim startCol_IDX As String = MELREMEX_START_COL
        Dim startCol As Integer = Col_Idx_Base1(startCol_IDX)

        ' The sheet is found by its tab name. A name that is not present gives Nothing here, and
        ' the next line throws.
        theSheet = MELREMEX_Workbook_Part.Workbook.Descendants(Of DocumentFormat.OpenXml.Spreadsheet.Sheet)().Where(Function(sheet) sheet.Name = sheetName).FirstOrDefault()
        Worksheet_Part = MELREMEX_Workbook_Part.GetPartById(theSheet.Id)

        Dim Cellx_ref As String
        Dim intVal As Integer

        Dim endRow_STR As DocumentFormat.OpenXml.Spreadsheet.Cell

        ' A1 holds the last data row of the sheet. It may be stored as a number or as a shared
        ' string.
        endRow_STR = Worksheet_Part.Worksheet.Descendants(Of DocumentFormat.OpenXml.Spreadsheet.Cell)().Where(Function(cell) cell.CellReference = "A1").FirstOrDefault()
        intVal = CInt(endRow_STR.InnerText)
        If endRow_STR.DataType Is Nothing Then
            'The cell holds the number itself
        Else
            If endRow_STR.DataType.Value = DocumentFormat.OpenXml.Spreadsheet.CellValues.SharedString Then
                intVal = MELREMEX_Shared_String_Array(Integer.Parse(intVal))
            End If
        End If
        MELREMEX_END_ROW = intVal
        ' A zero only shows a message; loading goes on with that value.
        If MELREMEX_END_ROW = 0 Then
            MsgBox("MELREMEX_END_ROW ")
        End If

        Dim startRow_Str As DocumentFormat.OpenXml.Spreadsheet.Cell
        ' B1 holds the first data row and is read as a stored number only.
        startRow_Str = Worksheet_Part.Worksheet.Descendants(Of DocumentFormat.OpenXml.Spreadsheet.Cell)().Where(Function(cell) cell.CellReference = "B1").FirstOrDefault()
        intVal = CInt(startRow_Str.InnerText)
        MELREMEX_START_ROW = intVal
        If MELREMEX_START_ROW = 0 Then
            MsgBox("MELREMEX_START_ROW")
        End If

        Dim endCol_IDX As String = MELREMEX_END_COL
        Dim endCol As Integer = Col_Idx_Base1(endCol_IDX)
        ' When a first language column is set, the end column becomes that column plus three, so
        ' the four description columns fall inside the range whatever MELREMEX_END_COL says. For "L"
        ' this is column O, for "J" column M.
        If MELREMEX_Col_ITALIAN <> "" Then                         'Select if to read the Italian or German column selection
            endCol = Col_Idx_Base1(MELREMEX_Col_ITALIAN) + 3
        End If
        Column_Count = endCol - startCol
        ' The table has laenge + 1 rows because both ends are inclusive. With A1 = 60 and B1 = 4
        ' it holds rows 4 to 60 at indexes 0 to 56.
        Dim laenge As Integer = MELREMEX_END_ROW - MELREMEX_START_ROW

        Dim Workbook_rows As IEnumerable(Of DocumentFormat.OpenXml.Spreadsheet.Cell) = Worksheet_Part.Worksheet.Descendants(Of DocumentFormat.OpenXml.Spreadsheet.Cell)()

        ReDim ret(laenge)
        Dim numer() As Char = "0123456789".ToCharArray()

        For Each zelle In Workbook_rows


            Cellx_ref = zelle.CellReference
            ' Splits a reference such as "D17" at its first digit: "D" gives the column and 17 the
            ' row.
            Dim ch1 As Integer = Cellx_ref.IndexOfAny(numer)
            Dim str2 As String = Cellx_ref.Substring(0, ch1)
            Dim stri As String = Cellx_ref.Substring(ch1)
            Dim currentColumn_IDX As Integer = Col_Idx_Base1(str2)
            Dim currentRow_IDX As Integer = Integer.Parse(stri)

            currentCol_INDX = currentColumn_IDX - startCol
            currentRow_INDX = currentRow_IDX - MELREMEX_START_ROW


            ' Cells outside the column or row range are dropped, so data right of the end column
            ' is never read.
            If currentCol_INDX < 0 Or currentCol_INDX > Column_Count Then
                'No more columns to be depicted, even if data exists
            Else
                If currentRow_INDX < 0 Or currentRow_INDX > laenge Then
                    'unwanted row
                Else
                    ' Cells without child elements stay Nothing in the row. The readers pass them
                    ' through Trim, which turns Nothing into an empty string, and Val of that is
                    ' 0. An empty index column therefore becomes -1 once a reader subtracts one,
                    ' and the array store throws.
                    If zelle.ChildElements.Count = 0 Then
                        'Empty cell
                    Else
                        ' A row array is created only when the row has a non-empty cell inside the
                        ' column range, and it is sized Column_Count + 1. Rows with no such cell
                        ' stay Nothing. The readers index every row from 0 to the end, so each
                        ' sheet row between B1 and A1 needs at least one filled cell in range, or
                        ' the reader throws.
                        If ret(currentRow_INDX) Is Nothing Then
                            ReDim ret(currentRow_INDX)(Column_Count)
                        End If

                        ' Shared-string cells hold an index into MELREMEX_Shared_String_Array. Other
                        ' cells keep their stored text, where numbers use a period as decimal
                        ' separator, as Val in the readers expects.
                        If Not zelle.DataType Is Nothing AndAlso zelle.DataType.Value = DocumentFormat.OpenXml.Spreadsheet.CellValues.SharedString Then
                            ret(currentRow_INDX)(currentCol_INDX) = MELREMEX_Shared_String_Array(Integer.Parse(zelle.InnerText))
                        Else
                            ' Cells without a CellValue, such as inline strings, fall back to the
                            ' text of all their children.
                            If zelle.CellValue Is Nothing Then
                                ret(currentRow_INDX)(currentCol_INDX) = zelle.InnerText
                            Else
                                ret(currentRow_INDX)(currentCol_INDX) = zelle.CellValue.InnerText
                            End If
                        End If
                    End If
                End If
            End If

        Next
        Return ret
    End Function
    ''' <summary>
    ''' Fills the MELREMEX_CRS tables from sheet "DFx_ducted", one row per model variant. A row whose
    ''' column F reads "COMMENT LINE" is skipped. Column F also holds the S/R value, so data rows
    ''' must not use that text there. Later rows with the same indexes overwrite earlier ones.
    ''' </summary>
    Private Sub READ_MELREMEX_CRS_MODELS()
        Dim current_model As String
        Dim table As String()()
        Dim i As Integer
        Dim X_PART_STATUS As Integer
        Dim X_PART As String
        Dim X_MODEL As String
        Dim X_DESCR As String
        Dim X_PRICE As Single
        Dim X_ALIM As Integer
        Dim X_COand100 As Integer
        Dim X_SWITCH As Integer
        Dim Y_MODEL As Integer
        Dim COMMENT_LINE As String

        Dim X_PS_COL_IDX As Integer
        Dim X_PM_COL_IDX As Integer
        Dim X_DESCR_COL_IDX As Integer
        Dim X_PRICE_COL_IDX As Integer
        Dim X_ALIM_COL_IDX As Integer
        Dim X_COL_COL_IDX As Integer
        Dim X_COand100_COL_IDX As Integer
        Dim X_MMODEL_COL_IDX As Integer       'Matchs Pmodel
        Dim X_PMODEL_COL_IDX As Integer       'Pump modell
        Dim comment_col_idx As Integer

        MELREMEX_START_COL = "A"
        MELREMEX_END_COL = "K"
        MELREMEX_Col_ITALIAN = ""
        table = MELREMEX_CreateTable("DFx_ducted")


        COMMENT_LINE = "COMMENT LINE"               'make sure it exists in the xlsx table  ---

        comment_col_idx = col_idx_base1("F") - 1     'Colonna invisibile

        X_PS_COL_IDX = col_idx_base1("A") - 1
        X_PM_COL_IDX = col_idx_base1("B") - 1
        X_DESCR_COL_IDX = col_idx_base1("C") - 1
        X_PRICE_COL_IDX = col_idx_base1("D") - 1
        X_ALIM_COL_IDX = col_idx_base1("F") - 1          'col F
        X_COL_COL_IDX = col_idx_base1("G") - 1
        X_COand100_COL_IDX = col_idx_base1("H") - 1
        X_MMODEL_COL_IDX = col_idx_base1("J") - 1
        X_PMODEL_COL_IDX = col_idx_base1("K") - 1

        X_DESCR = ""
        X_PART = ""
        X_MODEL = ""


        For i = 0 To (MELREMEX_END_ROW - MELREMEX_START_ROW)


            current_model = Trim(table(i)(comment_col_idx))
            If current_model = COMMENT_LINE Then
                'A comment Line, ignore the line, and process the next line
            Else

                X_PART = Trim(table(i)(X_PS_COL_IDX))
                X_MODEL = Trim(table(i)(X_PM_COL_IDX))
                X_DESCR = Trim(table(i)(X_DESCR_COL_IDX))
                ' Val reads up to the first character it cannot parse and always takes a period as
                ' decimal point: "1250.5" gives 1250.5, "1.250,50" gives 1.25, and an empty cell
                ' gives 0.
                X_PRICE = CSng(Val(Trim(table(i)(X_PRICE_COL_IDX))))
                ' "S" gives 0; any other text, empty included, gives 1.
                X_ALIM = IIf(Trim(table(i)(X_ALIM_COL_IDX)) = "S", 0, 1)   ' S  or R  indicate the location of the step heater coils
                X_COand100 = IIf(Trim(table(i)(X_COL_COL_IDX)) = "G3", 1, 0)  'G4 or G3 
                X_SWITCH = IIf(Trim(table(i)(X_COand100_COL_IDX)) = "L", 0, 1)  'devia a P o N 
                ' Columns J and K hold 1-based numbers, stored here 0-based. The array bounds
                ' allow J from 1 to 4 and K from 1 to 5; anything outside throws.
                Y_MODEL = CInt(Val(Trim(table(i)(X_MMODEL_COL_IDX))) - 1)
                X_PART_STATUS = CInt(Val(Trim(table(i)(X_PMODEL_COL_IDX))) - 1)

                ' The price has no X_SWITCH index, so two rows that differ only in column H share
                ' one price and the later row's price is kept.
                MELREMEX_CRS_PRICES(X_ALIM, Y_MODEL, X_PART_STATUS, X_COand100) = X_PRICE
                MELREMEX_CRS_MODELS(X_ALIM, Y_MODEL, X_PART_STATUS, X_COand100, X_SWITCH) = X_MODEL
                MELREMEX_CRS_MODELDESCR(0, X_ALIM, Y_MODEL, X_PART_STATUS, X_COand100, X_SWITCH) = X_DESCR
                MELREMEX_CRS_PART_CODES(X_ALIM, Y_MODEL, X_PART_STATUS, X_COand100, X_SWITCH) = X_PART
            End If


        Next i

    End Sub
    ''' <summary>
    ''' Same layout as the CRS reader on sheet "DFxL", except that the part code comes from column B
    ''' and the model from column A. Column J may run from 1 to 7 here.
    ''' </summary>
    Private Sub READ_MELREMEX_CRSL_MODELS()
        Dim current_model As String
        Dim table As String()()
        Dim i As Integer
        Dim X_PART_STATUS As Integer
        Dim X_PART As String
        Dim X_MODEL As String
        Dim X_DESCR As String
        Dim X_PRICE As Single
        Dim X_ALIM As Integer
        Dim X_COand100 As Integer
        Dim X_SWITCH As Integer
        Dim Y_MODEL As Integer
        Dim COMMENT_LINE As String

        Dim X_PS_COL_IDX As Integer
        Dim X_PM_COL_IDX As Integer
        Dim X_DESCR_COL_IDX As Integer
        Dim X_PRICE_COL_IDX As Integer
        Dim X_ALIM_COL_IDX As Integer
        Dim X_COL_COL_IDX As Integer
        Dim X_COand100_COL_IDX As Integer
        Dim X_MMODEL_COL_IDX As Integer       'Matchs Pmodel
        Dim X_PMODEL_COL_IDX As Integer       'Pump modell
        Dim comment_col_idx As Integer


        MELREMEX_START_COL = "A"
        MELREMEX_END_COL = "K"
        MELREMEX_Col_ITALIAN = ""
        table = MELREMEX_CreateTable("DFxL")

        COMMENT_LINE = "COMMENT LINE"               'make sure it exists in the xlsx table  ---

        comment_col_idx = col_idx_base1("F") - 1     'Colonna invisibile
        X_PS_COL_IDX = col_idx_base1("B") - 1
        X_PM_COL_IDX = col_idx_base1("A") - 1
        X_DESCR_COL_IDX = col_idx_base1("C") - 1
        X_PRICE_COL_IDX = col_idx_base1("D") - 1
        X_ALIM_COL_IDX = col_idx_base1("F") - 1
        X_COL_COL_IDX = col_idx_base1("G") - 1
        X_COand100_COL_IDX = col_idx_base1("H") - 1
        X_MMODEL_COL_IDX = col_idx_base1("J") - 1
        X_PMODEL_COL_IDX = col_idx_base1("K") - 1

        X_DESCR = ""
        X_PART = ""
        X_MODEL = ""


        For i = 0 To (MELREMEX_END_ROW - MELREMEX_START_ROW)


            current_model = Trim(table(i)(comment_col_idx))
            If current_model = COMMENT_LINE Then
                'A coment Line, ignore the line, and process the next line
            Else

                X_PART = Trim(table(i)(X_PS_COL_IDX))
                X_MODEL = Trim(table(i)(X_PM_COL_IDX))
                X_DESCR = Trim(table(i)(X_DESCR_COL_IDX))
                X_PRICE = CSng(Val(Trim(table(i)(X_PRICE_COL_IDX))))
                X_ALIM = IIf(Trim(table(i)(X_ALIM_COL_IDX)) = "S", 0, 1)   ' S  or R
                X_COand100 = IIf(Trim(table(i)(X_COL_COL_IDX)) = "G3", 1, 0)  'G4 or G3 
                X_SWITCH = IIf(Trim(table(i)(X_COand100_COL_IDX)) = "L", 0, 1)
                Y_MODEL = CInt(Val(Trim(table(i)(X_MMODEL_COL_IDX))) - 1)
                X_PART_STATUS = CInt(Val(Trim(table(i)(X_PMODEL_COL_IDX))) - 1)
                ' As in the CRS table, rows that differ only in column H share one price.
                MELREMEX_CRSL_PRICES(X_ALIM, Y_MODEL, X_PART_STATUS, X_COand100) = X_PRICE
                MELREMEX_CRSL_MODELS(X_ALIM, Y_MODEL, X_PART_STATUS, X_COand100, X_SWITCH) = X_MODEL
                MELREMEX_CRSL_MODELDESCR(0, X_ALIM, Y_MODEL, X_PART_STATUS, X_COand100, X_SWITCH) = X_DESCR
                MELREMEX_CRSL_PART_CODES(X_ALIM, Y_MODEL, X_PART_STATUS, X_COand100, X_SWITCH) = X_PART
            End If
        Next i

    End Sub


    ''' <summary>
    ''' Fills the MELREMEX_CRC tables from sheet "FxAS_fcu". Column M is both the comment marker and
    ''' the model number, so a comment row holds "COMMENT LINE" in M instead of a number.
    ''' </summary>
    Private Sub READ_MELREMEX_CRC_MODELS()
        Dim current_model As String
        Dim table As String()()
        Dim i As Integer
        Dim X_PART As String
        Dim X_MODEL As String
        Dim X_DESCR As String
        Dim X_PRICE As Single
        Dim X_ALIM As Integer
        Dim X_TYPE As Integer
        Dim X_DIMENSION As String
        Dim X_SERVORESISTENZA As Integer
        Dim X_HTYPE As Integer                'Orizzontal or vertical
        Dim Y_MODEL As Integer
        Dim Z_TYPE As Integer                 'Flight config
        Dim COMMENT_LINE As String

        Dim X_PS_COL_IDX As Integer
        Dim X_PM_COL_IDX As Integer
        Dim X_DESCR_COL_IDX As Integer
        Dim X_PRICE_COL_IDX As Integer
        Dim X_TYPE_COL_IDX As Integer
        Dim X_ALIM_COL_IDX As Integer
        Dim X_COL_COL_IDX As Integer
        Dim X_COand100_COL_IDX As Integer
        Dim X_MMODEL_COL_IDX As Integer       'Matchs Pmodel
        Dim X_PMODEL_COL_IDX As Integer       'Pump model
        Dim X_DIMENSION_IDX As Integer        'Dimension
        Dim comment_col_idx As Integer
        Dim inputstr As String                     'Temp string for the type



        MELREMEX_START_COL = "A"
        MELREMEX_END_COL = "O"
        MELREMEX_Col_ITALIAN = ""
        table = MELREMEX_CreateTable("FxAS_fcu")               ' SORTING WITH hS = 0/1 so H = 1

        COMMENT_LINE = "COMMENT LINE"               'make sure it exists in the xlsx table  ---

        comment_col_idx = col_idx_base1("M") - 1     'Colonna invisibile

        X_PS_COL_IDX = col_idx_base1("A") - 1
        X_PM_COL_IDX = col_idx_base1("C") - 1
        X_DESCR_COL_IDX = col_idx_base1("D") - 1
        X_PRICE_COL_IDX = col_idx_base1("E") - 1
        X_TYPE_COL_IDX = col_idx_base1("F") - 1          ' 1F 2C 3K
        X_ALIM_COL_IDX = col_idx_base1("I") - 1
        X_COL_COL_IDX = col_idx_base1("K") - 1      'Serpentino
        X_COand100_COL_IDX = col_idx_base1("L") - 1  'preselettore Acceso spento
        X_MMODEL_COL_IDX = col_idx_base1("M") - 1
        X_PMODEL_COL_IDX = col_idx_base1("N") - 1
        X_DIMENSION_IDX = col_idx_base1("O") - 1

        X_DESCR = ""
        X_PART = ""
        X_MODEL = ""

        For i = 0 To (MELREMEX_END_ROW - MELREMEX_START_ROW)
            current_model = Trim(table(i)(comment_col_idx))
            If current_model = COMMENT_LINE Then
                'A comment Line, ignore the line, and process the next line
            Else


                X_PART = Trim(table(i)(X_PS_COL_IDX))            'Codice
                X_MODEL = Trim(table(i)(X_PM_COL_IDX))
                X_DESCR = Trim(table(i)(X_DESCR_COL_IDX))
                X_PRICE = CSng(Val(Trim(table(i)(X_PRICE_COL_IDX))))
                ' A type text other than FVAS, FCAS or FKAS leaves X_TYPE at the previous data
                ' row's value, or 0 on the first row.
                inputstr = Trim(table(i)(X_TYPE_COL_IDX))
                If inputstr = "FVAS" Then
                    X_TYPE = 0                  'Vert conser
                End If
                If inputstr = "FCAS" Then
                    X_TYPE = 1                  'Vert conser
                End If
                If inputstr = "FKAS" Then
                    X_TYPE = 2                  'Vert conser
                End If
                X_ALIM = IIf(Trim(table(i)(X_ALIM_COL_IDX)) = "S", 0, 1)   ' S  or R
                X_HTYPE = IIf(Trim(table(i)(X_COL_COL_IDX)) = "A", 1, 0)  ' A or S
                X_SERVORESISTENZA = IIf(Trim(table(i)(X_COand100_COL_IDX)) = "L", 0, 1)

                ' In the sheet, column M runs 1 to 9 and column N 1 to 5; both are stored 0-based.
                Y_MODEL = CInt(Val(Trim(table(i)(X_MMODEL_COL_IDX))) - 1)
                Z_TYPE = CInt(Val(Trim(table(i)(X_PMODEL_COL_IDX))) - 1)               'Flight configuration
                X_DIMENSION = Trim(table(i)(X_DIMENSION_IDX))                      ' Valid only if the 5 frist columns are equal

                ' The price is keyed without X_SERVORESISTENZA, so rows that differ only in column
                ' L share the later price.
                MELREMEX_CRC_PRICES(X_TYPE, Y_MODEL, Z_TYPE, X_HTYPE, X_ALIM) = X_PRICE        ' z riservato per A N
                MELREMEX_CRC_MODELS(X_TYPE, Y_MODEL, Z_TYPE, X_HTYPE, X_SERVORESISTENZA, X_ALIM) = X_MODEL
                MELREMEX_CRC_MODELDESCR(0, X_TYPE, Y_MODEL, Z_TYPE, X_HTYPE, X_SERVORESISTENZA, X_ALIM) = X_DESCR
                MELREMEX_CRC_PART_CODES(X_TYPE, Y_MODEL, Z_TYPE, X_HTYPE, X_SERVORESISTENZA, X_ALIM) = X_PART
                ' Only rows with a dimension text write it. A later non-empty dimension for the
                ' same type and model replaces the earlier one.
                If X_DIMENSION <> "" Then
                    MELREMEX_CRC_DIMENSIONS(X_TYPE, Y_MODEL) = X_DIMENSION
                End If
            End If
        Next i
    End Sub

    Private Sub READ_MELREMEX_CRC_ECM_MODELS()                   '-------
        Dim current_model As String
        Dim table As String()()
        Dim i As Integer
        Dim X_PART As String
        Dim X_MODEL As String
        Dim X_DESCR As String
        Dim X_PRICE As Single
        Dim X_TYPE As Integer
        Dim X_SERVORESISTENZA As Integer
        Dim X_HTYPE As Integer                'Orizzontal or vertical
        Dim Y_MODEL As Integer
        Dim Z_TYPE As Integer                 'Flight config
        Dim COMMENT_LINE As String

        Dim X_PS_COL_IDX As Integer
        Dim X_PM_COL_IDX As Integer
        Dim X_DESCR_COL_IDX As Integer
        Dim X_PRICE_COL_IDX As Integer
        Dim X_TYPE_COL_IDX As Integer
        Dim X_COL_COL_IDX As Integer
        Dim X_COand100_COL_IDX As Integer
        Dim X_MMODEL_COL_IDX As Integer       'Matchs Pmodel
        Dim X_PMODEL_COL_IDX As Integer       'Pump model
        Dim comment_col_idx As Integer
        Dim inputstr As String                     'Temp string for the type



        MELREMEX_START_COL = "A"
        MELREMEX_END_COL = "N"
        MELREMEX_Col_ITALIAN = ""
        table = MELREMEX_CreateTable("FxAE_fcU")               ' SORTING WITH hS = 0/1 so H = 1

        COMMENT_LINE = "COMMENT LINE"               'make sure it exists in the xlsx table  ---

        comment_col_idx = col_idx_base1("M") - 1     'Colonna invisibile

        X_PS_COL_IDX = col_idx_base1("A") - 1
        X_PM_COL_IDX = col_idx_base1("C") - 1
        X_DESCR_COL_IDX = col_idx_base1("D") - 1
        X_PRICE_COL_IDX = col_idx_base1("E") - 1
        X_TYPE_COL_IDX = col_idx_base1("F") - 1          ' 1F 2C 3K
        X_COL_COL_IDX = col_idx_base1("K") - 1      'Serpentino
        X_COand100_COL_IDX = col_idx_base1("L") - 1  'preselettore Acceso spento
        X_MMODEL_COL_IDX = col_idx_base1("M") - 1
        X_PMODEL_COL_IDX = col_idx_base1("N") - 1

        X_DESCR = ""
        X_PART = ""
        X_MODEL = ""

        ' Every model slot starts as "-", so a combination with no sheet row holds that text
        ' rather than Nothing. The loop bounds match the array bounds (2, 8, 4, 1, 1).
        For i = 0 To 2
            For n = 0 To 8
                For k = 0 To 4
                    For j = 0 To 1
                        For r = 0 To 1
                            MELREMEX_CRC_ECM_MODELS(i, n, k, j, r) = "-"                          'Serve per convertire il modello in valore Numerico
                        Next
                    Next
                Next
            Next
        Next


        For i = 0 To (MELREMEX_END_ROW - MELREMEX_START_ROW)
            current_model = Trim(table(i)(comment_col_idx))
            If current_model = COMMENT_LINE Then
                'A comment Line, ignore the line, and process the next line
            Else


                X_PART = Trim(table(i)(X_PS_COL_IDX))            'Codice
                X_MODEL = Trim(table(i)(X_PM_COL_IDX))
                X_DESCR = Trim(table(i)(X_DESCR_COL_IDX))
                X_PRICE = CSng(Val(Trim(table(i)(X_PRICE_COL_IDX))))
                ' As in the CRC reader, an unknown type text keeps the previous row's X_TYPE.
                inputstr = Trim(table(i)(X_TYPE_COL_IDX))
                If inputstr = "FVAE" Then
                    X_TYPE = 0                  'Vert conser
                End If
                If inputstr = "FCAE" Then
                    X_TYPE = 1                  'Vert conser
                End If
                If inputstr = "FKAE" Then
                    X_TYPE = 2                  'Vert conser
                End If
                X_HTYPE = IIf(Trim(table(i)(X_COL_COL_IDX)) = "A", 1, 0)  ' A or S
                X_SERVORESISTENZA = IIf(Trim(table(i)(X_COand100_COL_IDX)) = "L", 0, 1)

                Y_MODEL = CInt(Val(Trim(table(i)(X_MMODEL_COL_IDX))) - 1)
                Z_TYPE = CInt(Val(Trim(table(i)(X_PMODEL_COL_IDX))) - 1)               'Flight configuration

                ' ECM prices have no X_SERVORESISTENZA index, so rows that differ only in column L
                ' share the later price.
                MELREMEX_CRC_ECM_PRICES(X_TYPE, Y_MODEL, Z_TYPE, X_HTYPE) = X_PRICE        ' z riservato per A N
                MELREMEX_CRC_ECM_MODELS(X_TYPE, Y_MODEL, Z_TYPE, X_HTYPE, X_SERVORESISTENZA) = X_MODEL
                MELREMEX_CRC_ECM_MODELDESCR(0, X_TYPE, Y_MODEL, Z_TYPE, X_HTYPE, X_SERVORESISTENZA) = X_DESCR
                MELREMEX_CRC_ECM_PART_CODES(X_TYPE, Y_MODEL, Z_TYPE, X_HTYPE, X_SERVORESISTENZA) = X_PART
            End If
        Next i
    End Sub


    ''' <summary>
    ''' Fills the MELREMEX_MTLECM tables from sheet "BFEL". Column J is both the comment marker and the
    ''' model number.
    ''' </summary>
    Private Sub READ_MELREMEX_MTLECM_MODELS()
        Dim current_model As String
        Dim table As String()()
        Dim i As Integer
        Dim X_PART As String
        Dim X_MODEL As String
        Dim X_DESCR As String
        Dim X_PRICE As Single
        Dim X_ALIM As Integer
        Dim X_CONSERVER As Integer
        Dim Y_MODEL As Integer
        Dim COMMENT_LINE As String

        Dim X_PS_COL_IDX As Integer
        Dim X_PM_COL_IDX As Integer
        Dim X_DESCR_COL_IDX As Integer
        Dim X_PRICE_COL_IDX As Integer
        Dim X_ALIM_COL_IDX As Integer
        Dim X_MMODEL_COL_IDX As Integer       'Matchs Pmodel
        Dim X_PMODEL_COL_IDX As Integer       'Pump model
        Dim comment_col_idx As Integer


        MELREMEX_START_COL = "A"
        MELREMEX_END_COL = "J"
        MELREMEX_Col_ITALIAN = ""
        table = MELREMEX_CreateTable("BFEL")

        COMMENT_LINE = "COMMENT LINE"               'make sure it exists in the xlsx table  ---

        comment_col_idx = col_idx_base1("J") - 1     'Colonna invisibile
        X_PS_COL_IDX = col_idx_base1("C") - 1
        X_PM_COL_IDX = col_idx_base1("B") - 1
        X_DESCR_COL_IDX = col_idx_base1("E") - 1
        X_PRICE_COL_IDX = col_idx_base1("D") - 1
        X_ALIM_COL_IDX = col_idx_base1("G") - 1
        X_MMODEL_COL_IDX = col_idx_base1("I") - 1
        X_PMODEL_COL_IDX = col_idx_base1("J") - 1

        X_DESCR = ""
        X_PART = ""
        X_MODEL = ""


        For i = 0 To (MELREMEX_END_ROW - MELREMEX_START_ROW)

            current_model = Trim(table(i)(comment_col_idx))
            If current_model = COMMENT_LINE Then
                'A coment Line, ignore the line, and process the next line


            Else
                X_PART = Trim(table(i)(X_PS_COL_IDX))
                X_MODEL = Trim(table(i)(X_PM_COL_IDX))
                X_DESCR = Trim(table(i)(X_DESCR_COL_IDX))
                X_PRICE = CSng(Val(Trim(table(i)(X_PRICE_COL_IDX))))
                ' Only the first character of column G counts: "3V" gives 2. Digits 1 to 5 fit the
                ' array; an empty cell gives -1 and throws.
                X_ALIM = CInt(Val(Left(Trim(table(i)(X_ALIM_COL_IDX)), 1)) - 1)   ' 1 V 2V 3V 4V
                X_CONSERVER = IIf(Trim(table(i)(X_MMODEL_COL_IDX)) = "L", 0, 1)
                Y_MODEL = CInt(Val(Trim(table(i)(X_PMODEL_COL_IDX))) - 1)

                MELREMEX_MTLECM_PRICES(X_ALIM, Y_MODEL) = X_PRICE
                MELREMEX_MTLECM_MODELS(X_ALIM, Y_MODEL, X_CONSERVER) = X_MODEL
                MELREMEX_MTLECM_MODELDESCR(0, X_ALIM, Y_MODEL, X_CONSERVER) = X_DESCR
                MELREMEX_MTLECM_PART_CODES(X_ALIM, Y_MODEL, X_CONSERVER) = X_PART
            End If
        Next i

    End Sub


    ''' <summary>
    ''' Same as the MTLECM reader for sheet "BFS_ducted", except that the part code and description
    ''' come from columns A and C. Column G may start with 1 to 8 here.
    ''' </summary>
    Private Sub READ_MELREMEX_MT_MODELS()

        Dim current_model As String
        Dim table As String()()
        Dim i As Integer
        Dim X_PART As String
        Dim X_MODEL As String
        Dim X_DESCR As String
        Dim X_PRICE As Single
        Dim X_ALIM As Integer
        Dim X_CONSERVER As Integer
        Dim Y_MODEL As Integer
        Dim COMMENT_LINE As String


        Dim X_PS_COL_IDX As Integer
        Dim X_PM_COL_IDX As Integer
        Dim X_DESCR_COL_IDX As Integer
        Dim X_PRICE_COL_IDX As Integer
        Dim X_ALIM_COL_IDX As Integer
        Dim X_MMODEL_COL_IDX As Integer       'Matchs Pmodel
        Dim X_PMODEL_COL_IDX As Integer       'Pump model
        Dim comment_col_idx As Integer

        MELREMEX_START_COL = "A"
        MELREMEX_END_COL = "J"
        MELREMEX_Col_ITALIAN = ""
        table = MELREMEX_CreateTable("BFS_ducted")


        COMMENT_LINE = "COMMENT LINE"               'make sure it exists in the xlsx table  ---

        comment_col_idx = col_idx_base1("J") - 1     'Colonna invisibile
        X_PS_COL_IDX = col_idx_base1("A") - 1
        X_PM_COL_IDX = col_idx_base1("B") - 1
        X_DESCR_COL_IDX = col_idx_base1("C") - 1
        X_PRICE_COL_IDX = col_idx_base1("D") - 1
        X_ALIM_COL_IDX = col_idx_base1("G") - 1
        X_MMODEL_COL_IDX = col_idx_base1("I") - 1
        X_PMODEL_COL_IDX = col_idx_base1("J") - 1

        X_DESCR = ""
        X_PART = ""
        X_MODEL = ""


        For i = 0 To (MELREMEX_END_ROW - MELREMEX_START_ROW)

            current_model = Trim(table(i)(comment_col_idx))
            If current_model = COMMENT_LINE Then
                'A coment Line, ignore the line, and process the next line
            Else
                X_PART = Trim(table(i)(X_PS_COL_IDX))
                X_MODEL = Trim(table(i)(X_PM_COL_IDX))
                X_DESCR = Trim(table(i)(X_DESCR_COL_IDX))
                X_PRICE = CSng(Val(Trim(table(i)(X_PRICE_COL_IDX))))
                X_ALIM = CInt(Val(Left(Trim(table(i)(X_ALIM_COL_IDX)), 1)) - 1)   ' 1 V 2V 3V 4V
                X_CONSERVER = IIf(Trim(table(i)(X_MMODEL_COL_IDX)) = "L", 0, 1)
                Y_MODEL = CInt(Val(Trim(table(i)(X_PMODEL_COL_IDX))) - 1)

                MELREMEX_MT_PRICES(X_ALIM, Y_MODEL) = X_PRICE
                MELREMEX_MT_MODELS(X_ALIM, Y_MODEL, X_CONSERVER) = X_MODEL
                MELREMEX_MT_MODELDESCR(0, X_ALIM, Y_MODEL, X_CONSERVER) = X_DESCR
                MELREMEX_MT_PART_CODES(X_ALIM, Y_MODEL, X_CONSERVER) = X_PART
            End If
        Next i
    End Sub
    ''' <summary>
    ''' Fills the MELREMEX_SK tables from sheet "CWx_cassettes". Column F is both the comment marker
    ''' and the size digit. Slot 0 of the descriptions comes from column C, and slots 1 to 4 from
    ''' columns L to O.
    ''' </summary>
    Private Sub READ_MELREMEX_SK_MODELS()
        Dim current_model As String
        Dim table As String()()
        Dim X_PART As String
        Dim X_MODEL As String
        Dim X_DESCR As String
        Dim X_PRICE As Single
        Dim X_ALIM As Integer
        Dim X_COand100 As Integer
        Dim X_COSTI As Integer
        Dim X_SWITCH As Integer
        Dim HTYPE As Integer
        Dim X_DIMENSION As String
        Dim COMMENT_LINE As String

        Dim X_PS_COL_IDX As Integer
        Dim X_PM_COL_IDX As Integer
        Dim X_DESCR_COL_IDX As Integer
        Dim X_PRICE_COL_IDX As Integer
        Dim X_ALIM_COL_IDX As Integer
        Dim X_COL_COL_IDX As Integer
        Dim X_COand100_COL_IDX As Integer
        Dim X_SWITCH_COL_IDX As Integer
        Dim X_COSTI_COL_IDX As Integer
        Dim X_DIMENSION_IDX As Integer
        Dim comment_col_idx As Integer
        Dim i As Integer

        MELREMEX_START_COL = "A"
        MELREMEX_END_COL = "O"
        MELREMEX_Col_ITALIAN = "L"
        table = MELREMEX_CreateTable("CWx_cassettes")

        COMMENT_LINE = "COMMENT LINE"               'make sure it exists in the xlsx table  ---


        comment_col_idx = col_idx_base1("F") - 1     'get the comment index Colonna F
        X_PS_COL_IDX = col_idx_base1("A") - 1
        X_PM_COL_IDX = col_idx_base1("B") - 1
        X_DESCR_COL_IDX = col_idx_base1("C") - 1
        X_PRICE_COL_IDX = col_idx_base1("D") - 1
        X_ALIM_COL_IDX = col_idx_base1("F") - 1
        X_COL_COL_IDX = col_idx_base1("G") - 1
        X_COand100_COL_IDX = col_idx_base1("H") - 1
        X_SWITCH_COL_IDX = col_idx_base1("I") - 1
        X_COSTI_COL_IDX = col_idx_base1("J") - 1
        X_DIMENSION_IDX = col_idx_base1("K") - 1

        X_DESCR = ""
        X_PART = ""
        X_MODEL = ""


        For i = 0 To (MELREMEX_END_ROW - MELREMEX_START_ROW)

            current_model = Trim(table(i)(comment_col_idx))
            If current_model = COMMENT_LINE Then
                'A comment Line, ignore the line, and process the next line
            Else
                X_PART = Trim(table(i)(X_PS_COL_IDX))
                X_MODEL = Trim(table(i)(X_PM_COL_IDX))
                X_DESCR = Trim(table(i)(X_DESCR_COL_IDX))
                X_PRICE = CSng(Val(Trim(table(i)(X_PRICE_COL_IDX))))
                ' Unlike the other readers, this one stores the first digit of column F without
                ' subtracting one, so it must run from 0 to 6; "3V" gives index 3.
                X_ALIM = CInt(Val(Left(Trim(table(i)(X_ALIM_COL_IDX)), 1)))   ' 1 V 2V 3V 4V
                ' Column G runs 1 to 4 in the sheet.
                X_COand100 = CInt(Val(Trim(table(i)(X_COL_COL_IDX))) - 1)                                   ' 0 30  1 60    Program ID
                X_COSTI = IIf(Trim(table(i)(X_COSTI_COL_IDX)) = "N", 0, 1)
                X_SWITCH = IIf(Trim(table(i)(X_SWITCH_COL_IDX)) = "N", 0, 1)        ' 0 = 2P   1  = 4P            
                HTYPE = IIf(Trim(table(i)(X_COand100_COL_IDX)) = "S", 0, 1)           ' S   or V
                ' Dimensions are kept per column F value only. Later non-empty text for the same
                ' value replaces the earlier one.
                X_DIMENSION = Trim(table(i)(X_DIMENSION_IDX))                         ' Valid only if the 5 frist columns are equal
                If X_DIMENSION <> "" Then
                    MELREMEX_SK_DIMENSIONS(X_ALIM) = X_DIMENSION
                End If

                MELREMEX_SK_PRICES(X_ALIM, X_COand100, HTYPE, X_SWITCH, X_COSTI) = X_PRICE
                MELREMEX_SK_MODELS(X_ALIM, X_COand100, HTYPE, X_SWITCH, X_COSTI) = X_MODEL

                MELREMEX_SK_MODELDESCR(0, X_ALIM, X_COand100, HTYPE, X_SWITCH, X_COSTI) = X_DESCR

                Dim tableau_COL_IDX As Integer                 'computes the first italian column
                tableau_COL_IDX = Col_Idx_Base1(MELREMEX_Col_ITALIAN) - 1

                ' Slot J always takes column L + J - 1, so slots 1 to 4 follow the order of
                ' columns L to O.
                For J = 1 To 4                                  'Puts the descriptions in a vector either Italian French etc
                    If Lang_Name_Code = "IT" Then
                        Table_Col_DESCR = tableau_COL_IDX
                    End If
                    If Lang_Name_Code = "FR" Then
                        Table_Col_DESCR = tableau_COL_IDX + 1
                    End If
                    If Lang_Name_Code = "GE" Then
                        Table_Col_DESCR = tableau_COL_IDX + 2
                    End If
                    If Lang_Name_Code = "RU" Then
                        Table_Col_DESCR = tableau_COL_IDX + 3
                    End If
                    MELREMEX_SK_MODELDESCR(J, X_ALIM, X_COand100, HTYPE, X_SWITCH, X_COSTI) = Trim(table(i)(tableau_COL_IDX + J - 1))
                Next J


                MELREMEX_SK_PART_CODES(X_ALIM, X_COand100, HTYPE, X_SWITCH, X_COSTI) = X_PART


            End If


        Next i
    End Sub


    Private Sub READ_MELREMEX_SKJ_MODELS()

        Dim current_model As String
        Dim table As String()()
        Dim i As Integer
        Dim X_PART As String
        Dim X_MODEL As String
        Dim X_DESCR As String
        Dim X_PRICE As Single
        Dim X_ALIM As Integer
        Dim X_COand100 As Integer
        Dim X_COSTI As Integer
        Dim X_SWITCH As Integer
        Dim COMMENT_LINE As String

        Dim X_PS_COL_IDX As Integer
        Dim X_PM_COL_IDX As Integer
        Dim X_DESCR_COL_IDX As Integer
        Dim X_PRICE_COL_IDX As Integer
        Dim X_ALIM_COL_IDX As Integer
        Dim X_COL_COL_IDX As Integer                  'H  
        Dim X_COand100_COL_IDX As Integer             'Ventillateur
        Dim X_COSTI_COL_IDX As Integer
        Dim comment_col_idx As Integer
        MELREMEX_START_COL = "A"
        MELREMEX_END_COL = "M"
        MELREMEX_Col_ITALIAN = "J"
        table = MELREMEX_CreateTable("CWJ")


        COMMENT_LINE = "COMMENT LINE"               'make sure it exists in the xlsx table  ---

        comment_col_idx = col_idx_base1("E") - 1     'Colonna invisibile
        X_PS_COL_IDX = col_idx_base1("C") - 1
        X_PM_COL_IDX = col_idx_base1("B") - 1
        X_DESCR_COL_IDX = col_idx_base1("I") - 1
        X_PRICE_COL_IDX = col_idx_base1("D") - 1
        X_ALIM_COL_IDX = col_idx_base1("E") - 1
        X_COL_COL_IDX = col_idx_base1("F") - 1
        X_COand100_COL_IDX = col_idx_base1("G") - 1
        X_COSTI_COL_IDX = col_idx_base1("H") - 1

        X_DESCR = ""
        X_PART = ""
        X_MODEL = ""


        For i = 0 To (MELREMEX_END_ROW - MELREMEX_START_ROW)

                current_model = Trim(table(i)(comment_col_idx))
                If current_model = COMMENT_LINE Then
                    'A comment Line, ignore the line, and process the next line
                Else
                X_PART = Trim(table(i)(X_PS_COL_IDX))
                X_MODEL = Trim(table(i)(X_PM_COL_IDX))
                X_DESCR = Trim(table(i)(X_DESCR_COL_IDX))
                X_PRICE = CSng(Val(Trim(table(i)(X_PRICE_COL_IDX))))
                X_ALIM = CInt(Val(Left(Trim(table(i)(X_ALIM_COL_IDX)), 1)) - 1)   ' 1 V 2V 3V 4V
                ' Column F runs 1 to 4 in the sheet.
                X_COand100 = CInt(Val(Trim(table(i)(X_COL_COL_IDX))) - 1)
                ' "N" in column G, and likewise in column H below, gives 0; any other text gives
                ' 1.
                X_COSTI = IIf(Trim(table(i)(X_COand100_COL_IDX)) = "N", 0, 1)

                X_SWITCH = IIf(Trim(table(i)(X_COSTI_COL_IDX)) = "N", 0, 1)
                MELREMEX_SKJ_PRICES(X_ALIM, X_COand100, X_COSTI, X_SWITCH) = X_PRICE
                MELREMEX_SKJ_MODELS(X_ALIM, X_COand100, X_COSTI, X_SWITCH) = X_MODEL
                MELREMEX_SKJ_MODELDESCR(0, X_ALIM, X_COand100, X_COSTI, X_SWITCH) = X_DESCR

                Dim tableau_COL_IDX As Integer                 'computes the first italian column
                tableau_COL_IDX = Col_Idx_Base1(MELREMEX_Col_ITALIAN) - 1

                ' Slot n takes the n-th column counted from J, so slots 1 to 4 hold columns J to
                ' M.
                For J = 1 To 4                                  'Puts the descriptions in a vector either Italian French etc
                    If Lang_Name_Code = "IT" Then
                        Table_Col_DESCR = tableau_COL_IDX
                    End If
                    If Lang_Name_Code = "FR" Then
                        Table_Col_DESCR = tableau_COL_IDX + 1
                    End If
                    If Lang_Name_Code = "GE" Then
                        Table_Col_DESCR = tableau_COL_IDX + 2
                    End If
                    If Lang_Name_Code = "RU" Then
                        Table_Col_DESCR = tableau_COL_IDX + 3
                    End If
                    MELREMEX_SKJ_MODELDESCR(J, X_ALIM, X_COand100, X_COSTI, X_SWITCH) = Trim(table(i)(tableau_COL_IDX + J - 1))
                Next J
                MELREMEX_SKJ_PART_CODES(X_ALIM, X_COand100, X_COSTI, X_SWITCH) = X_PART

                End If

        Next i
    End Sub

    ''' <summary>
    ''' Fills the MELREMEX_CCN tables from sheet "CFAx_cassettes". Column E is both the comment marker
    ''' and the S/R value.
    ''' </summary>
    Private Sub READ_MELREMEX_CCN_MODELS()

        Dim current_model As String
        Dim table As String()()
        Dim i As Integer
        Dim X_PART_STATUS As Integer
        Dim X_PART As String
        Dim X_MODEL As String
        Dim X_DESCR As String
        Dim X_PRICE As Single
        Dim X_ALIM As Integer
        Dim X_COand100 As Integer
        Dim X_TYPE As Integer
        Dim X_DIMENSION As String
        Dim X_HTYPE As Integer                'Orizzontal or vertical
        Dim Y_MODEL As Integer
        Dim Z_TYPE As Integer
        Dim COMMENT_LINE As String

        Dim X_PS_COL_IDX As Integer
        Dim X_PM_COL_IDX As Integer
        Dim X_DESCR_COL_IDX As Integer
        Dim X_PRICE_COL_IDX As Integer
        Dim X_ALIM_COL_IDX As Integer
        Dim X_COL_COL_IDX As Integer
        Dim X_COand100_COL_IDX As Integer
        Dim X_HTYPE_COL_IDX As Integer
        Dim X_MMODEL_COL_IDX As Integer
        Dim X_Z_COL_IDX As Integer
        Dim X_TACCA_IDX As Integer            'Tacca omissis
        Dim X_DIMENSION_IDX As Integer        'Dimension
        Dim comment_col_idx As Integer


        MELREMEX_START_COL = "A"
        MELREMEX_END_COL = "L"
        MELREMEX_Col_ITALIAN = ""
        table = MELREMEX_CreateTable("CFAx_cassettes")          '  SORTING WITH hS = 0/1 so H = 1


        COMMENT_LINE = "COMMENT LINE"               'make sure it exists in the xlsx table  ---

        comment_col_idx = col_idx_base1("E") - 1     'Colonna invisibile

        X_PS_COL_IDX = col_idx_base1("A") - 1
        X_PM_COL_IDX = col_idx_base1("B") - 1
        X_DESCR_COL_IDX = col_idx_base1("C") - 1
        X_PRICE_COL_IDX = col_idx_base1("D") - 1
        X_ALIM_COL_IDX = col_idx_base1("E") - 1
        X_COL_COL_IDX = col_idx_base1("F") - 1
        X_COand100_COL_IDX = col_idx_base1("G") - 1
        X_HTYPE_COL_IDX = col_idx_base1("H") - 1
        X_MMODEL_COL_IDX = col_idx_base1("I") - 1
        X_Z_COL_IDX = col_idx_base1("J") - 1
        X_TACCA_IDX = col_idx_base1("K") - 1
        X_DIMENSION_IDX = col_idx_base1("L") - 1

        X_DESCR = ""
        X_PART = ""
        X_MODEL = ""


        For i = 0 To (MELREMEX_END_ROW - MELREMEX_START_ROW)


            current_model = Trim(table(i)(comment_col_idx))
            If current_model = COMMENT_LINE Then
                'A coment Line, ignore the line, and process the next line
            Else
                X_PART = Trim(table(i)(X_PS_COL_IDX))
                X_MODEL = Trim(table(i)(X_PM_COL_IDX))
                X_DESCR = Trim(table(i)(X_DESCR_COL_IDX))
                X_PRICE = CSng(Val(Trim(table(i)(X_PRICE_COL_IDX))))
                X_ALIM = IIf(Trim(table(i)(X_ALIM_COL_IDX)) = "S", 0, 1)   ' S  or R
                X_COand100 = IIf(Trim(table(i)(X_COL_COL_IDX)) = "G3", 1, 0)  'G4 or G3 
                ' "R" gives 1; "A" and any other text give 0.
                X_TYPE = IIf(Trim(table(i)(X_COand100_COL_IDX)) = "R", 1, 0)     'should be  A or R
                X_HTYPE = IIf(Trim(table(i)(X_HTYPE_COL_IDX)) = "L", 0, 1)  'devio a P o N 
                Y_MODEL = CInt(Val(Trim(table(i)(X_MMODEL_COL_IDX))) - 1)
                Z_TYPE = CInt(Val(Trim(table(i)(X_Z_COL_IDX))) - 1)
                X_PART_STATUS = IIf(Trim(table(i)(X_TACCA_IDX)) = "S", 0, 1)
                X_DIMENSION = Trim(table(i)(X_DIMENSION_IDX))                      ' Valid only if the 5 frist columns are equal
                ' The price is keyed without X_HTYPE, so rows that differ only in column H share
                ' the later price.
                MELREMEX_CCN_PRICES(X_ALIM, Y_MODEL, Z_TYPE, X_COand100, X_TYPE, X_PART_STATUS) = X_PRICE        ' z riservato per A N
                MELREMEX_CCN_MODELS(X_ALIM, Y_MODEL, Z_TYPE, X_COand100, X_TYPE, X_PART_STATUS, X_HTYPE) = X_MODEL
                MELREMEX_CCN_MODELDESCR(0, X_ALIM, Y_MODEL, Z_TYPE, X_COand100, X_TYPE, X_PART_STATUS, X_HTYPE) = X_DESCR
                MELREMEX_CCN_PART_CODES(X_ALIM, Y_MODEL, Z_TYPE, X_COand100, X_TYPE, X_PART_STATUS, X_HTYPE) = X_PART
                ' Dimensions are keyed by the column G value and the model, not by supply or
                ' column F.
                If X_DIMENSION <> "" Then
                    MELREMEX_CCN_DIMENSIONS(X_TYPE, Y_MODEL) = X_DIMENSION
                End If
            End If
        Next i
    End Sub


    ''' <summary>
    ''' Fills the MELREMEX_CVP tables from sheet "WFx_hiwall". Column E is both the comment marker and
    ''' the supply number, 1 to 4. All four tables take the same five indexes, so each row keeps its
    ''' own price.
    ''' </summary>
    Private Sub READ_MELREMEX_CVP_MODELS()
        Dim current_model As String
        Dim table As String()()
        Dim i As Integer
        Dim X_PART As String
        Dim X_MODEL As String
        Dim X_DESCR As String
        Dim X_PRICE As Single
        Dim X_ALIM As Integer
        Dim X_COand100 As Integer
        Dim X_TYPE As Integer
        Dim X_HTYPE As Integer                'Orizzontal or vertical
        Dim X_SWITCH As Integer
        Dim X_A_N As String
        Dim COMMENT_LINE As String

        Dim X_PS_COL_IDX As Integer
        Dim X_PM_COL_IDX As Integer
        Dim X_DESCR_COL_IDX As Integer
        Dim X_PRICE_COL_IDX As Integer
        Dim X_COL_COL_IDX As Integer
        Dim X_COand100_COL_IDX As Integer
        Dim X_MMODEL_COL_IDX As Integer       'Matchs Pmodel
        Dim X_PMODEL_COL_IDX As Integer       'Pump model
        Dim comment_col_idx As Integer
        Dim X_ALIM_COL_IDX0 As Integer

        MELREMEX_START_COL = "A"
        MELREMEX_END_COL = "K"
        MELREMEX_Col_ITALIAN = ""
        table = MELREMEX_CreateTable("WFx_hiwall")          '  SORTING WITH hS = 0/1 so H = 1


        COMMENT_LINE = "COMMENT LINE"               'make sure it exists in the xlsx table  ---

        comment_col_idx = col_idx_base1("E") - 1     'Colonna invisibile

        X_PS_COL_IDX = col_idx_base1("A") - 1
        X_PM_COL_IDX = col_idx_base1("B") - 1
        X_DESCR_COL_IDX = col_idx_base1("C") - 1
        X_PRICE_COL_IDX = col_idx_base1("D") - 1
        X_ALIM_COL_IDX0 = col_idx_base1("E") - 1
        X_COL_COL_IDX = col_idx_base1("F") - 1
        X_COand100_COL_IDX = col_idx_base1("G") - 1
        X_MMODEL_COL_IDX = col_idx_base1("H") - 1
        X_PMODEL_COL_IDX = col_idx_base1("I") - 1

        X_DESCR = ""
        X_PART = ""
        X_MODEL = ""


        For i = 0 To (MELREMEX_END_ROW - MELREMEX_START_ROW)


            current_model = Trim(table(i)(comment_col_idx))
            If current_model = COMMENT_LINE Then
                'A comment Line, ignore the line, and process the next line


            Else
                X_PART = Trim(table(i)(X_PS_COL_IDX))
                X_MODEL = Trim(table(i)(X_PM_COL_IDX))
                X_DESCR = Trim(table(i)(X_DESCR_COL_IDX))
                X_PRICE = CSng(Val(Trim(table(i)(X_PRICE_COL_IDX))))
                X_ALIM = CInt(Val(Trim(table(i)(X_ALIM_COL_IDX0))) - 1)   ' 1 V 2V 3V 4V
                ' Column F runs 1 to 3 in the sheet.
                X_COand100 = CInt(Val(Trim(table(i)(X_COL_COL_IDX))) - 1)                           ' Stadi
                X_A_N = Trim(table(i)(X_COand100_COL_IDX))
                ' "N" gives 0, "IR" gives 1, and any other text, empty included, gives 2.
                X_TYPE = IIf(X_A_N = "N", 0, IIf(X_A_N = "IR", 1, 2))
                X_HTYPE = IIf(Trim(table(i)(X_MMODEL_COL_IDX)) = "N", 0, 1)                     'devio a P o N 
                X_SWITCH = IIf(Trim(table(i)(X_PMODEL_COL_IDX)) = "S", 0, 1)                      'Selettore
                ' The first index comes from column I ("S" gives 0), not from column E.
                MELREMEX_CVP_PRICES(X_SWITCH, X_ALIM, X_COand100, X_TYPE, X_HTYPE) = X_PRICE
                MELREMEX_CVP_MODELS(X_SWITCH, X_ALIM, X_COand100, X_TYPE, X_HTYPE) = X_MODEL
                MELREMEX_CVP_MODELDESCR(0, X_SWITCH, X_ALIM, X_COand100, X_TYPE, X_HTYPE) = X_DESCR
                MELREMEX_CVP_PART_CODES(X_SWITCH, X_ALIM, X_COand100, X_TYPE, X_HTYPE) = X_PART
            End If
        Next i

    End Sub

End Module
