' Loads price and coil-selection data from a workbook embedded in the assembly into module-level
' multidimensional arrays, which other code then indexes by configuration. READ_JALRAREL_PRICES
' opens the workbook once, caches its shared strings, then runs one reader per sheet. Each reader
' sets the shared start and end column values, calls JALRAREL_CreateTable to turn its sheet into a
' jagged string table, and turns chosen columns of each row into array indexes.
' JALRAREL_CreateTable leaves the data's row range in JALRAREL_START_ROW and JALRAREL_END_ROW,
' which each reader uses at once, so the readers must run one after another. Option Compare Text
' makes the "=" string tests in this file case-insensitive, including sheet names, cell references
' and the "COMMENT LINE" marker.
Option Compare Text

Imports System.Math
Imports System.IO
Imports System.Windows.Forms
Imports A = DocumentFormat.OpenXml
Imports A14 = DocumentFormat.OpenXml.Office2010.Drawing
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports System.Reflection

Module A_JALRAREL_MODELS
    ''' <summary>
    ''' Indexed by the shared-string index that SharedString cells store. It is filled only when the
    ''' workbook is first opened, so later reads of the same document reuse it.
    ''' </summary>
    Public JALRAREL_Shared_String_Array() As String

    ''' <summary>
    ''' Left pointing at the sheet of the latest JALRAREL_CreateTable call; each call overwrites it.
    ''' </summary>
    Dim theSheet As Sheet
    ''' <summary>
    ''' WorksheetPart of the sheet found by the latest JALRAREL_CreateTable call. That call uses it
    ''' for the A1 and B1 lookups and for the full cell scan, and the next call overwrites it.
    ''' </summary>
    Dim Worksheet_Part As WorksheetPart

    'Variable storing prices (from CRC file)
    Public JALRAREL_CRC_PRICES(3, 8, 4) As Single
    'Variable storing codes of suggested coils (from CRC file)
    Public JALRAREL_CRC_MODELS(3, 8, 4) As String

    ''' <summary>
    ''' Descriptions (from CRC file), same indexes as JALRAREL_CRC_PRICES.
    ''' </summary>
    Public JALRAREL_CRC_MODELDESCR(3, 8, 4) As String
    'Variable storing part codes(from CRC file)
    Public JALRAREL_CRC_PART_CODES(3, 8, 4) As String


    'Variable storing prices (from CRC_ECM file)
    Public JALRAREL_CRC_ECM_PRICES(3, 8, 4) As Single
    'Variable storing codes of suggested coils (from CRC_ECM file)
    Public JALRAREL_CRC_ECM_MODELS(3, 8, 4) As String
    'Variable storing descriptions (from CRC_ECM file)
    Public JALRAREL_CRC_ECM_MODELDESCR(3, 8, 4) As String
    'Variable storing part codes(from CRC_ECM file)
    Public JALRAREL_CRC_ECM_PART_CODES(3, 8, 4) As String

    'Variable storing prices
    Public JALRAREL_CCN_ECM_PRICES(2, 4) As Single
    'Variable storing codes of suggested coils
    Public JALRAREL_CCN_ECM_MODELS(2, 4) As String

    ''' <summary>
    ''' Descriptions, same indexes as JALRAREL_CCN_ECM_PRICES.
    ''' </summary>
    Public JALRAREL_CCN_ECM_MODELDESCR(2, 4) As String
    ' variabile storing part codes
    Public JALRAREL_CCN_ECM_PART_CODES(2, 4) As String


    'Variable storing prices
    Public JALRAREL_CCN_PRICES(2, 4) As Single
    'Variable storing codes of suggested coils
    Public JALRAREL_CCN_MODELS(2, 4) As String

    ''' <summary>
    ''' Descriptions, same indexes as JALRAREL_CCN_PRICES.
    ''' </summary>
    Public JALRAREL_CCN_MODELDESCR(2, 4) As String
    ' variabile storing part codes
    Public JALRAREL_CCN_PART_CODES(2, 4) As String

    'Variable storing prices (Courtsey Step)
    Public JALRAREL_CRSL_PRICES(1, 6, 4) As Single
    'Variable storing codes of suggested coils (Courtsey Step)
    Public JALRAREL_CRSL_MODELS(1, 6, 4) As String
    'Variable storing description  (Courtsey Step)(not written in file)
    Public JALRAREL_CRSL_MODELDESCR(1, 6, 4) As String
    'Variable storing part codes (Courtsey Step)
    Public JALRAREL_CRSL_PART_CODES(1, 6, 4) As String

    'Variable storing prices (CMT)
    Public JALRAREL_MT_PRICES(1, 6, 5) As Single
    'Variable storing codes of suggested coils (CMT)
    Public JALRAREL_MT_MODELS(1, 6, 5) As String
    'Variable storing description  (CMT)(not written in file)
    Public JALRAREL_MT_MODELDESCR(1, 6, 5) As String
    'Variable storing part codes for suggested coil (CMT)
    Public JALRAREL_MT_PART_CODES(1, 6, 5) As String

    'Variable storing prices (HKC)
    Public JALRAREL_SK_PRICES(6, 4, 4, 1) As Single
    'Variable storing codes of suggested coils (HKC)
    Public JALRAREL_SK_MODELS(6, 4, 4, 1) As String
    'Variable storing description  (HKC)(not written in file)
    Public JALRAREL_SK_MODELDESCR(6, 4, 4, 1) As String
    'Variable storing part codes (HKC)
    Public JALRAREL_SK_PART_CODES(6, 4, 4, 1) As String

    'Variable storing prices (HKC_DSM)
    Public JALRAREL_SKJ_PRICES(1, 3, 3) As Single
    'Variable storing codes of suggested coils (HKC_DSM)
    Public JALRAREL_SKJ_MODELS(1, 3, 3) As String
    'Variable storing description  (HKC_DSM)(not written in file)
    Public JALRAREL_SKJ_MODELDESCR(1, 3, 3) As String
    'Variable storing part codes (HKC_DSM)
    Public JALRAREL_SKJ_PART_CODES(1, 3, 3) As String

    'Variable storing prices (cvp)
    Public JALRAREL_CVP_PRICES(1, 3, 2, 2, 1) As Single
    'Variable storing codes of suggested coils (cvp)
    Public JALRAREL_CVP_MODELS(1, 3, 2, 2, 1) As String
    'Variable storing description  (cvp)(not written in file)
    Public JALRAREL_CVP_MODELDESCR(4, 1, 3, 2, 2, 1) As String
    'Variable storing part codes (cvp)
    Public JALRAREL_CVP_PART_CODES(1, 3, 2, 2, 1) As String

    ''storage of all shared strings (all worksheets)
    Private Sub JALRAREL_READ_THE_WHOLE_SHARED_STRING_TABLE(ByVal Spreadsheet_document As SpreadsheetDocument)
        ' Copies the children of the shared string table into the array in order, so position i
        ' matches the index a SharedString cell holds. InnerText joins the text of all runs in an
        ' item, so rich-text entries come out as plain text.
        Dim workbookPart As WorkbookPart = Spreadsheet_document.WorkbookPart
        Dim sharedStringTablePart As SharedStringTablePart =
                                      Spreadsheet_document.WorkbookPart.SharedStringTablePart
        Dim theTable As IEnumerable(Of DocumentFormat.OpenXml.Spreadsheet.SharedStringItem) =
            sharedStringTablePart.SharedStringTable.Elements(Of DocumentFormat.OpenXml.Spreadsheet.SharedStringItem)()
        ' ReDim takes an upper bound, so Count items give Count + 1 slots: 250 items give indexes
        ' 0 to 250, and the last slot stays Nothing.
        ReDim JALRAREL_Shared_String_Array(theTable.Count())
        Dim i As Integer = 0
        For Each oneElement As DocumentFormat.OpenXml.OpenXmlElement In sharedStringTablePart.SharedStringTable.ChildElements
            JALRAREL_Shared_String_Array(i) = oneElement.InnerText()
            i = i + 1
        Next
    End Sub

    ''reads the prices & etc.
    Public Sub READ_JALRAREL_PRICES()
        ' The workbook is looked up among the assembly's embedded resources under "PELNEDOR."
        ' followed by the file name. It is opened read-only (False), and it and its shared strings
        ' load only while JALRAREL_XLSX_document is Nothing, so repeated calls reuse both.
        Dim JALRAREL_filename As String = "ELLELIA_QUARELIN.xlsx"
        If JALRAREL_XLSX_document Is Nothing Then
            Dim PricesName As String = "PELNEDOR." & JALRAREL_filename
            Dim pricesfileInputStream As Stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(PricesName)
            JALRAREL_XLSX_document = SpreadsheetDocument.Open(pricesfileInputStream, False)
            JALRAREL_READ_THE_WHOLE_SHARED_STRING_TABLE(JALRAREL_XLSX_document)
        End If
        ' Set on every call because JALRAREL_CreateTable finds sheets through
        ' JALRAREL_Workbook_Part.
        JALRAREL_Workbook_Part = JALRAREL_XLSX_document.WorkbookPart
        ' Each reader sets the shared column bounds, builds its table and reads the row range
        ' before the next reader replaces those values. The global arrays are not cleared here, so
        ' on a repeated call any slot that no sheet row fills keeps its earlier value. The CRC_ECM
        ' model codes are the exception, because their reader resets them to "-".
        READ_JALRAREL_CRC_MODELS()
        READ_JALRAREL_CRC_ECM_MODELS()
        READ_JALRAREL_CCN_MODELS()
        READ_JALRAREL_CCN_ECM_MODELS()
        ' The SK and SKJ readers do not set JALRAREL_Col_ITALIAN, so they take whatever value the
        ' reader before them left, which is "" while CCN_ECM runs first.
        READ_JALRAREL_SK_MODELS()
        READ_JALRAREL_SKJ_MODELS()
        READ_JALRAREL_CRSL_MODELS()
        READ_JALRAREL_MT_MODELS()
        READ_JALRAREL_CVP_MODELS()
    End Sub

    ''' <summary>
    ''' Returns rows indexed by (sheet row - JALRAREL_START_ROW) and columns by offset from
    ''' JALRAREL_START_COL. It also sets JALRAREL_START_ROW and JALRAREL_END_ROW for the caller.
    ''' </summary>
    Public Function JALRAREL_CreateTable(ByVal sheetName As String) As String()()
        ' Builds the table in one pass over every cell of the sheet. It drops cells outside the
        ' row and column window and creates each row array only when a value lands in it.
        Dim target_col_Idx, target_row_Idx, ELLELIA_index_row, ELLELIA_index_col, ELLELIA_n_cols, ELLELIA_n_rows, cell_col_idx, cell_row_idx As Integer
        Dim celleRiga(), openXML_cell_Loc, celleColonna As String
        Dim JALRAREL_pos(), Ciphers_cell() As Char
        Dim cell_DataType As A.EnumValue(Of CellValues)
        Dim ELLELIA_last_row As Integer

        ' Readers address a column as Col_Idx_Base1(X) - 1. They therefore rely on the start
        ' column being "A", which every reader sets, and on "A" mapping to 1 here.
        celleColonna = JALRAREL_START_COL
        Dim ELLELIA_start_col As Integer = Col_Idx_Base1(celleColonna)

        ' FirstOrDefault gives Nothing when no sheet has this name, and the next line dereferences
        ' it. Every reader's sheet name must therefore exist in the workbook, compared without
        ' regard to case.
        theSheet = (From sheet In JALRAREL_Workbook_Part.Workbook.Descendants(Of Sheet)()
                   Where (CStr(sheet.Name) = sheetName)).FirstOrDefault()

        Worksheet_Part = DirectCast(JALRAREL_Workbook_Part.GetPartById(theSheet.Id), WorksheetPart)

        'the LAST ROW of the sheet:
        Dim FooCell As Cell = (From cell In Worksheet_Part.Worksheet.Descendants(Of Cell)()
                                Where cell.CellReference = "A1" Select cell).FirstOrDefault()
        ' A1 holds the last data row, either as a number or as a shared string that contains the
        ' number. With any other cell type ELLELIA_last_row stays 0 and the message below is
        ' shown. A1 must be present, because FooCell is dereferenced.
        If FooCell.DataType Is Nothing Then
            ELLELIA_last_row = CInt(FooCell.InnerText())
        ElseIf FooCell.DataType.Value = CellValues.SharedString Then
            ELLELIA_last_row = CInt(JALRAREL_Shared_String_Array(Integer.Parse(FooCell.InnerText)))
        End If
        JALRAREL_END_ROW = ELLELIA_last_row
        If JALRAREL_END_ROW = 0 Then MsgBox("JALRAREL_END_ROW ")

        'on the last col (=A) the first emply row
        FooCell = (From cell In Worksheet_Part.Worksheet.Descendants(Of Cell)()
                         Where cell.CellReference = "B1" Select cell).FirstOrDefault()

        ' B1 holds the first data row and goes through an implicit String-to-Integer conversion.
        ' Unlike A1, it is not looked up in the shared strings.
        ELLELIA_index_row = FooCell.InnerText
        JALRAREL_START_ROW = ELLELIA_index_row
        If JALRAREL_START_ROW = 0 Then MsgBox("JALRAREL_START_ROW")
        ' By default the last column read is JALRAREL_END_COL. The check below can move it.
        ELLELIA_index_col = Col_Idx_Base1(JALRAREL_END_COL)

        ' When set, the last column read is three to the right of this column instead of
        ' JALRAREL_END_COL.
        If JALRAREL_Col_ITALIAN <> "" Then
            ELLELIA_index_col = Col_Idx_Base1(JALRAREL_Col_ITALIAN) + 3
        End If

        Dim theCells_row As IEnumerable(Of Cell) = Worksheet_Part.Worksheet.Descendants(Of Cell)()

        ' Example: start "A" and end "H" give 8 - 1 = 7 when A maps to 1, so each row array below
        ' gets slots 0 to 7, which are the eight columns A to H.
        ELLELIA_n_cols = ELLELIA_index_col - ELLELIA_start_col

        ' Both ends are inclusive. START_ROW 5 and END_ROW 40 give 35, and the outer array gets
        ' indexes 0 to 35, which are 36 sheet rows.
        ELLELIA_n_rows = JALRAREL_END_ROW - JALRAREL_START_ROW

        ' Rows are created lazily, so a sheet row with no stored value inside the column window
        ' stays Nothing. Every reader indexes each row from 0 to the row count, so every row in
        ' the range needs at least one value in the window.
        Dim target_Array(ELLELIA_n_rows)() As String
        JALRAREL_pos = "0123456789".ToCharArray

        For Each oneCell As Cell In theCells_row
            openXML_cell_Loc = oneCell.CellReference()
            ' Splits the reference at its first digit. "AB17" gives the letters "AB" and row 17.
            ' With START_ROW 5 that cell lands at row index 12, and its column offset is the
            ' number of AB minus the number of the start column.
            Dim cell_letters_start_idx As Integer = openXML_cell_Loc.IndexOfAny(JALRAREL_pos)
            Dim cell_letters As String = openXML_cell_Loc.Substring(0, cell_letters_start_idx)
            cell_col_idx = Col_Idx_Base1(cell_letters)
            Dim cell_num As Integer = Integer.Parse(openXML_cell_Loc.Substring(cell_letters_start_idx))
            target_col_Idx = cell_col_idx - ELLELIA_start_col
            target_row_Idx = cell_num - JALRAREL_START_ROW
            ' Cells outside the window are skipped. This includes the A1 and B1 header cells
            ' whenever the first data row is above 1.
            If target_col_Idx < 0 Or target_col_Idx > ELLELIA_n_cols Then
                Continue For
            End If
            If target_row_Idx < 0 Or target_row_Idx > ELLELIA_n_rows Then
                Continue For
            End If
            ' Cells with no child element (formatted but empty) are skipped, so their slot stays
            ' Nothing. The readers turn such a slot into "" through Trim.
            If oneCell.ChildElements.Count = 0 Then Continue For

            ' ON FIRST INSERT INITIALIZES NEW ROW ARRAY
            If target_Array(target_row_Idx) Is Nothing Then
                ReDim target_Array(target_row_Idx)(ELLELIA_n_cols)
            End If
            cell_DataType = oneCell.DataType
            ' A SharedString cell stores an index into the cached array. Other cells use the
            ' CellValue text when it exists, which for a formula cell is the cached result,
            ' whereas the cell's own InnerText would join the formula and value text. InnerText is
            ' used only when there is no CellValue element, as with an inline string.
            If cell_DataType IsNot Nothing AndAlso cell_DataType.Value = CellValues.SharedString Then
                target_Array(target_row_Idx)(target_col_Idx) = JALRAREL_Shared_String_Array(Integer.Parse(oneCell.InnerText))
            Else
                If (oneCell.CellValue Is Nothing) Then
                    target_Array(target_row_Idx)(target_col_Idx) = oneCell.InnerText
                Else
                    target_Array(target_row_Idx)(target_col_Idx) = oneCell.CellValue.InnerText
                End If
            End If

            ' When PROG_USER2 equals "DRAVIRIA", in any letter case, every stored value goes
            ' through SUBST before the readers see it.
            If PROG_USER2 = "DRAVIRIA" Then target_Array(target_row_Idx)(target_col_Idx) = SUBST(target_Array(target_row_Idx)(target_col_Idx))

        Next oneCell

        Return target_Array
    End Function
    ''reads prices & CODES for coils to be chosen
    Private Sub READ_JALRAREL_CRSL_MODELS() ' reads prices & CODES for coils to be chosen
        ' Loads the YHPL(CRS) sheet into the CRSL arrays. Column A gives the part code, B the
        ' model code, C the price and D the description. G, E and F give the three indexes in that
        ' order: G is used as written, while E and F are 1-based. Example: G=1, E=3, F=2 fills
        ' slot (1,2,1). The bounds (1,6,4) allow G 0 to 1, E 1 to 7 and F 1 to 5.
        Dim ELLELIA_sheet_NAME As String = "YHPL(CRS)"

        JALRAREL_START_COL = "A"
        JALRAREL_END_COL = "G"

        JALRAREL_Col_ITALIAN = ""

        Dim JALRAREL_TABLE As String()() = JALRAREL_CreateTable(ELLELIA_sheet_NAME)

        Dim COMMENT_LINE As String = "COMMENT LINE"
        Dim RX_COMMENT_LINE_col_idx As Integer = Col_Idx_Base1("D") - 1
        Dim RX_PART_code_col_idx As Integer = Col_Idx_Base1("A") - 1
        Dim R_price_col_idx As Integer = Col_Idx_Base1("B") - 1
        Dim R_model_idx As Integer = Col_Idx_Base1("D") - 1
        Dim R_capacity_idx As Integer = Col_Idx_Base1("C") - 1
        Dim R_config_idx As Integer = Col_Idx_Base1("E") - 1
        Dim R_n_of_row_idx As Integer = Col_Idx_Base1("F") - 1
        Dim R_coño_idx As Integer = Col_Idx_Base1("G") - 1
        Dim coil_part_codes As String = ""
        Dim coil_code As String = ""
        Dim coil_model_desctription As String = ""

        Dim price As Single
        Dim mod_idx, N_of_Row, coño_idx As Integer

        Dim row As Integer = 0

        Dim comment_text As String


        Dim acolperAZ As Integer
        ' Must be read right after the JALRAREL_CreateTable call above.
        Dim target_n_of_rows As Integer = JALRAREL_END_ROW - JALRAREL_START_ROW
        ' Covers every row from JALRAREL_START_ROW to JALRAREL_END_ROW inclusive; target_n_of_rows
        ' must be computed right after JALRAREL_CreateTable, since the next call changes those
        ' values.
        For acolper = row To target_n_of_rows


            ' Column D is both the comment marker and the description. The marker test runs before
            ' any index is parsed, because Val of the marker text is 0, which would give index -1
            ' for E and F.
            comment_text = Trim(JALRAREL_TABLE(acolper)(RX_COMMENT_LINE_col_idx))
            If comment_text = COMMENT_LINE Then Continue For
            coil_part_codes = Trim(JALRAREL_TABLE(acolper)(RX_PART_code_col_idx))
            coil_code = Trim(JALRAREL_TABLE(acolper)(R_price_col_idx))
            coil_model_desctription = Trim(JALRAREL_TABLE(acolper)(R_model_idx))

            ' Val reads the leading number with "." as decimal separator whatever the culture, and
            ' gives 0 for an empty cell. The Double result is narrowed to Single on assignment.
            price = Val(Trim(JALRAREL_TABLE(acolper)(R_capacity_idx)))
            ' CInt rounds to the nearest whole number, so index columns are expected to hold whole
            ' 1-based numbers: "3" becomes 2, and an empty cell becomes -1.
            mod_idx = CInt(Val(Trim(JALRAREL_TABLE(acolper)(R_n_of_row_idx))) - 1)
            N_of_Row = CInt(Val(Trim(JALRAREL_TABLE(acolper)(R_config_idx))) - 1)

            coño_idx = CInt(Val(Trim(JALRAREL_TABLE(acolper)(R_coño_idx))))

            JALRAREL_CRSL_PRICES(coño_idx, N_of_Row, mod_idx) = price
            JALRAREL_CRSL_MODELS(coño_idx, N_of_Row, mod_idx) = coil_code
            JALRAREL_CRSL_MODELDESCR(coño_idx, N_of_Row, mod_idx) = coil_model_desctription
            JALRAREL_CRSL_PART_CODES(coño_idx, N_of_Row, mod_idx) = coil_part_codes
        Next

    End Sub
    ''reads prices & COILCODES for coils to be chosen (crc coils)
    Private Sub READ_JALRAREL_CRC_MODELS() ' reads prices & CODES for coils to be chosen


        ' Loads YFCN(CRC) into the CRC arrays. Column A gives the part code, B the model code, C
        ' the price and H the description. D, E and G are 1-based indexes for the three
        ' dimensions, and column F is not read. Example: D=2, E=5, G=1 fills slot (1,4,0). The
        ' bounds (3,8,4) allow D 1 to 4, E 1 to 9 and G 1 to 5.
        Dim ELLELIA_sheet_NAME As String = "YFCN(CRC)"
        JALRAREL_START_COL = "A"
        JALRAREL_END_COL = "H"

        JALRAREL_Col_ITALIAN = ""

        Dim JALRAREL_TABLE As String()() = JALRAREL_CreateTable(ELLELIA_sheet_NAME)

        Dim COMMENT_LINE As String = "COMMENT LINE"
        Dim R_col_IDX As Integer = Col_Idx_Base1("G") - 1
        Dim R_PART_code_col_idx As Integer = Col_Idx_Base1("A") - 1
        Dim R_price_col_idx As Integer = Col_Idx_Base1("B") - 1
        Dim R_model_idx As Integer = Col_Idx_Base1("H") - 1
        Dim R_capacity_idx As Integer = Col_Idx_Base1("C") - 1
        Dim R_config_idx As Integer = Col_Idx_Base1("D") - 1

        Dim R_mod_idx As Integer = Col_Idx_Base1("E") - 1
        Dim R_model_abailable_idx As Integer = Col_Idx_Base1("G") - 1
        Dim coil_part_codes As String = ""
        Dim coil_code As String = ""
        Dim coil_model_desctription As String = ""

        Dim price As Single
        Dim mod_idx, N_of_Row, model_abailable_index As Integer

        Dim row As Integer = 0

        Dim comment_text As String

        Dim target_n_of_rows As Integer = JALRAREL_END_ROW - JALRAREL_START_ROW
        For acolper = row To target_n_of_rows

            comment_text = Trim(JALRAREL_TABLE(acolper)(R_col_IDX))

            ' G is both the marker column and the third index, so comment rows must be dropped
            ' here, before Val turns the marker text into 0 and the index into -1.
            If comment_text = COMMENT_LINE Then Continue For

            coil_part_codes = Trim(JALRAREL_TABLE(acolper)(R_PART_code_col_idx))


            coil_code = Trim(JALRAREL_TABLE(acolper)(R_price_col_idx))
            coil_model_desctription = Trim(JALRAREL_TABLE(acolper)(R_model_idx))

            price = Val(Trim(JALRAREL_TABLE(acolper)(R_capacity_idx)))
            N_of_Row = CInt(Val(Trim(JALRAREL_TABLE(acolper)(R_config_idx))) - 1)
            mod_idx = CInt(Val(Trim(JALRAREL_TABLE(acolper)(R_mod_idx))) - 1)
            model_abailable_index = CInt(Val(Trim(JALRAREL_TABLE(acolper)(R_model_abailable_idx))) - 1)


            JALRAREL_CRC_PRICES(N_of_Row, mod_idx, model_abailable_index) = price
            JALRAREL_CRC_MODELS(N_of_Row, mod_idx, model_abailable_index) = coil_code
            JALRAREL_CRC_MODELDESCR(N_of_Row, mod_idx, model_abailable_index) = coil_model_desctription
            JALRAREL_CRC_PART_CODES(N_of_Row, mod_idx, model_abailable_index) = coil_part_codes

        Next
    End Sub
    ''reads prices & CODES for coils to be chosen (crc ECM coils)
    Private Sub READ_JALRAREL_CRC_ECM_MODELS() ' reads prices & CODES for coils to be chosen

        ' Same column layout as the CRC reader, applied to the YFCN-ECM(CRC) sheet and the CRC_ECM
        ' arrays.
        Dim ELLELIA_sheet_NAME As String = "YFCN-ECM(CRC)"
        JALRAREL_START_COL = "A"
        JALRAREL_END_COL = "H"

        JALRAREL_Col_ITALIAN = ""

        Dim JALRAREL_TABLE As String()() = JALRAREL_CreateTable(ELLELIA_sheet_NAME)

        Dim COMMENT_LINE As String = "COMMENT LINE"
        Dim R_col_IDX As Integer = Col_Idx_Base1("G") - 1
        Dim R_PART_code_col_idx As Integer = Col_Idx_Base1("A") - 1
        Dim R_price_col_idx As Integer = Col_Idx_Base1("B") - 1
        Dim R_model_idx As Integer = Col_Idx_Base1("H") - 1
        Dim R_capacity_idx As Integer = Col_Idx_Base1("C") - 1
        Dim R_config_idx As Integer = Col_Idx_Base1("D") - 1

        Dim R_mod_idx As Integer = Col_Idx_Base1("E") - 1
        Dim R_model_abailable_idx As Integer = Col_Idx_Base1("G") - 1
        Dim coil_part_codes As String = ""
        Dim coil_code As String = ""
        Dim coil_model_desctription As String = ""

        Dim price As Single
        Dim mod_idx, N_of_Row, model_abailable_index As Integer

        Dim row As Integer = 0

        Dim comment_text As String

        Dim target_n_of_rows As Integer = JALRAREL_END_ROW - JALRAREL_START_ROW

        ' Pre-fills all 4 × 9 × 5 = 180 model codes with "-", so a combination that no sheet row
        ' supplies reads "-" rather than Nothing or a value left by an earlier call. Prices,
        ' descriptions and part codes are not pre-filled. These loop variables are reused for the
        ' row parsing below, which overwrites them.
        For N_of_Row = 0 To 3
            For mod_idx = 0 To 8
                For model_abailable_index = 0 To 4
                    JALRAREL_CRC_ECM_MODELS(N_of_Row, mod_idx, model_abailable_index) = "-"
                Next
            Next
        Next
        For acolper = row To target_n_of_rows

            comment_text = Trim(JALRAREL_TABLE(acolper)(R_col_IDX))

            If comment_text = COMMENT_LINE Then Continue For

            coil_part_codes = Trim(JALRAREL_TABLE(acolper)(R_PART_code_col_idx))


            coil_code = Trim(JALRAREL_TABLE(acolper)(R_price_col_idx))
            coil_model_desctription = Trim(JALRAREL_TABLE(acolper)(R_model_idx))

            price = Val(Trim(JALRAREL_TABLE(acolper)(R_capacity_idx)))
            N_of_Row = CInt(Val(Trim(JALRAREL_TABLE(acolper)(R_config_idx))) - 1)
            mod_idx = CInt(Val(Trim(JALRAREL_TABLE(acolper)(R_mod_idx))) - 1)
            model_abailable_index = CInt(Val(Trim(JALRAREL_TABLE(acolper)(R_model_abailable_idx))) - 1)

            JALRAREL_CRC_ECM_PRICES(N_of_Row, mod_idx, model_abailable_index) = price
            JALRAREL_CRC_ECM_MODELS(N_of_Row, mod_idx, model_abailable_index) = coil_code
            JALRAREL_CRC_ECM_MODELDESCR(N_of_Row, mod_idx, model_abailable_index) = coil_model_desctription
            JALRAREL_CRC_ECM_PART_CODES(N_of_Row, mod_idx, model_abailable_index) = coil_part_codes
        Next
    End Sub
    ''reads prices & CODES for coils to be chosen (CMT coils)
    Private Sub READ_JALRAREL_MT_MODELS() ' reads prices & CODES for coils to be chosen


        ' Loads RFHP-O(MTL) into the MT arrays with the same column roles as the CRSL reader: G as
        ' written for the first index, E and F as 1-based. The bounds (1,6,5) let F reach 6 here.
        ' Example: G=0, E=7, F=6 fills slot (0,6,5).
        Dim ELLELIA_sheet_NAME As String = "RFHP-O(MTL)"
        JALRAREL_START_COL = "A"
        JALRAREL_END_COL = "G"

        JALRAREL_Col_ITALIAN = ""

        Dim JALRAREL_TABLE As String()() = JALRAREL_CreateTable(ELLELIA_sheet_NAME)

        Dim COMMENT_LINE As String = "COMMENT LINE"
        Dim RX_COMMENT_LINE_col_idx As Integer = Col_Idx_Base1("D") - 1
        Dim RX_PART_code_col_idx As Integer = Col_Idx_Base1("A") - 1
        Dim R_price_col_idx As Integer = Col_Idx_Base1("B") - 1
        Dim R_model_idx As Integer = Col_Idx_Base1("D") - 1
        Dim R_capacity_idx As Integer = Col_Idx_Base1("C") - 1
        Dim R_config_idx As Integer = Col_Idx_Base1("E") - 1
        Dim R_n_of_row_idx As Integer = Col_Idx_Base1("F") - 1
        Dim R_coño_idx As Integer = Col_Idx_Base1("G") - 1
        Dim coil_part_codes As String = ""
        Dim coil_code As String = ""
        Dim coil_model_desctription As String = ""

        Dim price As Single
        Dim mod_idx, N_of_Row, coño_idx As Integer

        Dim row As Integer = 0
        Dim CX_N_MODELS_AVAIL_IDX As Integer
        Dim CY_N_OF_COILS_INSERTED_IDX As Integer

        Dim comment_text As String


        Dim acolperAZ As Integer
        Dim target_n_of_rows As Integer = JALRAREL_END_ROW - JALRAREL_START_ROW
        ' As in the other readers, D is the marker column and must be tested before the indexes
        ' are parsed.
        For acolper = row To target_n_of_rows

            comment_text = Trim(JALRAREL_TABLE(acolper)(RX_COMMENT_LINE_col_idx))
            If comment_text = COMMENT_LINE Then Continue For
            coil_part_codes = Trim(JALRAREL_TABLE(acolper)(RX_PART_code_col_idx))
            coil_code = Trim(JALRAREL_TABLE(acolper)(R_price_col_idx))
            coil_model_desctription = Trim(JALRAREL_TABLE(acolper)(R_model_idx))

            price = Val(Trim(JALRAREL_TABLE(acolper)(R_capacity_idx)))
            coño_idx = CInt(Val(Trim(JALRAREL_TABLE(acolper)(R_coño_idx))))
            mod_idx = CInt(Val(Trim(JALRAREL_TABLE(acolper)(R_n_of_row_idx))) - 1)
            N_of_Row = CInt(Val(Trim(JALRAREL_TABLE(acolper)(R_config_idx))) - 1)


            JALRAREL_MT_PRICES(coño_idx, N_of_Row, mod_idx) = price
            JALRAREL_MT_MODELS(coño_idx, N_of_Row, mod_idx) = coil_code
            JALRAREL_MT_MODELDESCR(coño_idx, N_of_Row, mod_idx) = coil_model_desctription
            JALRAREL_MT_PART_CODES(coño_idx, N_of_Row, mod_idx) = coil_part_codes
        Next
    End Sub
    ''reads prices & CODES for coils to be chosen (HKC coils)
    Private Sub READ_JALRAREL_SK_MODELS() ' reads prices & CODES for coils to be chosen


        ' Loads YHK(SK) into the SK arrays. Column A gives the part code, B the model code, C the
        ' price, and G both the description and the comment marker. D, E, F and H give the four
        ' indexes. Example: D "2", E "3", F "1", H "1" fills slot (2,2,0,1).
        Dim ELLELIA_sheet_NAME As String = "YHK(SK)"
        JALRAREL_START_COL = "A"
        JALRAREL_END_COL = "H"
        Dim JALRAREL_TABLE As String()() = JALRAREL_CreateTable(ELLELIA_sheet_NAME)

        Dim COMMENT_LINE As String = "COMMENT LINE"
        Dim R_col_IDX As Integer = Col_Idx_Base1("G") - 1
        Dim R_PART_code_col_idx As Integer = Col_Idx_Base1("A") - 1
        Dim R_price_col_idx As Integer = Col_Idx_Base1("B") - 1
        Dim R_model_idx As Integer = Col_Idx_Base1("G") - 1
        Dim R_capacity_idx As Integer = Col_Idx_Base1("C") - 1
        Dim R_config_idx As Integer = Col_Idx_Base1("D") - 1

        Dim R_mod_idx As Integer = Col_Idx_Base1("E") - 1
        Dim R_model_abailable_idx As Integer = Col_Idx_Base1("F") - 1
        Dim R_vetro_idx As Integer = Col_Idx_Base1("H") - 1
        Dim coil_part_codes As String = ""
        Dim coil_code As String = ""
        Dim coil_model_desctription As String = ""

        Dim price As Single
        Dim mod_idx, N_of_Row, model_abailable_index, vetro_Idx As Integer

        Dim row As Integer = 0

        Dim comment_text As String

        ' Must be read right after the JALRAREL_CreateTable call above.
        Dim target_n_of_rows As Integer = JALRAREL_END_ROW - JALRAREL_START_ROW
        For acolper = row To target_n_of_rows

            comment_text = Trim(JALRAREL_TABLE(acolper)(R_col_IDX))
            If comment_text = COMMENT_LINE Then Continue For

            coil_part_codes = Trim(JALRAREL_TABLE(acolper)(R_PART_code_col_idx))


            coil_code = Trim(JALRAREL_TABLE(acolper)(R_price_col_idx))
            coil_model_desctription = Trim(JALRAREL_TABLE(acolper)(R_model_idx))

            price = Val(Trim(JALRAREL_TABLE(acolper)(R_capacity_idx)))
            ' Only the first character of D counts and is used without subtracting 1, so "3" and
            ' "3x" both give 3 and the range is 0 to 6. A value such as "12" reads as 1.
            N_of_Row = CInt(Val(Left(Trim(JALRAREL_TABLE(acolper)(R_config_idx)), 1)))
            ' E and F are 1-based (1 to 5), while H below is used as written (0 or 1).
            mod_idx = CInt(Val(Trim(JALRAREL_TABLE(acolper)(R_mod_idx))) - 1)
            model_abailable_index = CInt(Val(Trim(JALRAREL_TABLE(acolper)(R_model_abailable_idx))) - 1)
            vetro_Idx = CInt(Val(Trim(JALRAREL_TABLE(acolper)(R_vetro_idx))))

            JALRAREL_SK_PRICES(N_of_Row, mod_idx, model_abailable_index, vetro_Idx) = price
            JALRAREL_SK_MODELS(N_of_Row, mod_idx, model_abailable_index, vetro_Idx) = coil_code
            JALRAREL_SK_PART_CODES(N_of_Row, mod_idx, model_abailable_index, vetro_Idx) = coil_part_codes
            JALRAREL_SK_MODELDESCR(N_of_Row, mod_idx, model_abailable_index, vetro_Idx) = coil_model_desctription

        Next
    End Sub

    ''reads prices & CODES for coils to be chosen 
    Private Sub READ_JALRAREL_SKJ_MODELS() ' reads prices & CODES for coils to be chosen

        ' Loads YHK-ECM(SKJ) into the SKJ arrays. Column A is stored as the part code, B as the
        ' model code, C as the price, and G serves as both description and marker. D, E and F give
        ' the indexes. Example: D "2", E "4", F "1" fills slot (1,3,0). The bounds (1,3,3) allow D
        ' 1 to 2 and E and F 1 to 4.
        Dim ELLELIA_sheet_NAME As String = "YHK-ECM(SKJ)"
        JALRAREL_START_COL = "A"
        JALRAREL_END_COL = "G"
        Dim JALRAREL_TABLE As String()() = JALRAREL_CreateTable(ELLELIA_sheet_NAME)

        Dim COMMENT_LINE As String = "COMMENT LINE"
        Dim R_col_IDX As Integer = Col_Idx_Base1("G") - 1
        Dim R_PART_code_col_idx As Integer = Col_Idx_Base1("A") - 1
        Dim R_price_col_idx As Integer = Col_Idx_Base1("B") - 1
        Dim R_model_idx As Integer = Col_Idx_Base1("G") - 1
        Dim R_capacity_idx As Integer = Col_Idx_Base1("C") - 1
        Dim R_config_idx As Integer = Col_Idx_Base1("D") - 1

        Dim R_mod_idx As Integer = Col_Idx_Base1("E") - 1
        Dim R_model_abailable_idx As Integer = Col_Idx_Base1("F") - 1
        Dim coil_code As String = ""
        Dim coil_model_desctription As String = ""

        Dim price As Single
        Dim mod_idx, N_of_Row, model_abailable_index, vetro_Idx As Integer

        Dim row As Integer = 0

        Dim comment_text As String

        Dim target_n_of_rows As Integer = JALRAREL_END_ROW - JALRAREL_START_ROW
        Dim RX_EXPANSION_VALVE As String = ""
        For acolper = row To target_n_of_rows

            comment_text = Trim(JALRAREL_TABLE(acolper)(R_col_IDX))
            If comment_text = COMMENT_LINE Then Continue For

            RX_EXPANSION_VALVE = Trim(JALRAREL_TABLE(acolper)(R_PART_code_col_idx))
            coil_code = Trim(JALRAREL_TABLE(acolper)(R_price_col_idx))
            coil_model_desctription = Trim(JALRAREL_TABLE(acolper)(R_model_idx))


            price = Val(Trim(JALRAREL_TABLE(acolper)(R_capacity_idx)))
            ' Unlike the SK reader, the first character of D has 1 subtracted here, so "1" gives
            ' index 0.
            N_of_Row = CInt(Val(Left(Trim(JALRAREL_TABLE(acolper)(R_config_idx)), 1)) - 1)
            mod_idx = CInt(Val(Trim(JALRAREL_TABLE(acolper)(R_mod_idx))) - 1)
            model_abailable_index = CInt(Val(Trim(JALRAREL_TABLE(acolper)(R_model_abailable_idx))) - 1)

            JALRAREL_SKJ_PRICES(N_of_Row, mod_idx, model_abailable_index) = price
            JALRAREL_SKJ_MODELS(N_of_Row, mod_idx, model_abailable_index) = coil_code
            JALRAREL_SKJ_PART_CODES(N_of_Row, mod_idx, model_abailable_index) = RX_EXPANSION_VALVE
            JALRAREL_SKJ_MODELDESCR(N_of_Row, mod_idx, model_abailable_index) = coil_model_desctription
        Next
    End Sub

    ''reads prices & CODES for coils to be chosen 
    Private Sub READ_JALRAREL_CCN_MODELS() ' reads prices & CODES for coils to be chosen

        ' Loads YFCC(CCN) into the two-dimensional CCN arrays. Column A gives the part code, B the
        ' model code, C the price, and G both the description and the comment marker. E and F are
        ' 1-based first and second indexes, and D is not read. Example: E=3, F=1 fills slot (2,0).
        ' The bounds (2,4) allow E 1 to 3 and F 1 to 5.
        Dim ELLELIA_sheet_NAME As String = "YFCC(CCN)"
        JALRAREL_START_COL = "A"
        JALRAREL_END_COL = "G"

        JALRAREL_Col_ITALIAN = ""

        Dim JALRAREL_TABLE As String()() = JALRAREL_CreateTable(ELLELIA_sheet_NAME)

        Dim COMMENT_LINE As String = "COMMENT LINE"
        Dim RX_part_code_col_idx As Integer = Col_Idx_Base1("A") - 1
        Dim R_price_col_idx As Integer = Col_Idx_Base1("B") - 1
        Dim R_capacity_idx As Integer = Col_Idx_Base1("C") - 1
        Dim R_mod_idx As Integer = Col_Idx_Base1("E") - 1
        Dim R_n_of_row_idx As Integer = Col_Idx_Base1("F") - 1
        Dim R_model_description_idx As Integer = Col_Idx_Base1("G") - 1
        Dim R_model_abailable_idx As Integer = Col_Idx_Base1("G") - 1
        Dim coil_part_codes As String = ""
        Dim coil_code As String = ""
        Dim coil_model_desctription As String = ""

        Dim price As Single
        Dim mod_idx, N_of_Row As Integer

        Dim row As Integer = 0

        Dim comment_text As String

        ' Must be read right after the JALRAREL_CreateTable call above.
        Dim target_n_of_rows As Integer = JALRAREL_END_ROW - JALRAREL_START_ROW

        For acolper = row To target_n_of_rows

            comment_text = Trim(JALRAREL_TABLE(acolper)(R_model_abailable_idx))
            If comment_text = COMMENT_LINE Then Continue For

            coil_part_codes = Trim(JALRAREL_TABLE(acolper)(RX_part_code_col_idx))


            coil_code = Trim(JALRAREL_TABLE(acolper)(R_price_col_idx))
            coil_model_desctription = Trim(JALRAREL_TABLE(acolper)(R_model_description_idx))

            price = Val(Trim(JALRAREL_TABLE(acolper)(R_capacity_idx)))
            mod_idx = CInt(Val(Trim(JALRAREL_TABLE(acolper)(R_mod_idx))) - 1)
            N_of_Row = CInt(Val(Trim(JALRAREL_TABLE(acolper)(R_n_of_row_idx))) - 1)

            JALRAREL_CCN_PRICES(mod_idx, N_of_Row) = price
            JALRAREL_CCN_MODELS(mod_idx, N_of_Row) = coil_code
            JALRAREL_CCN_MODELDESCR(mod_idx, N_of_Row) = coil_model_desctription
            JALRAREL_CCN_PART_CODES(mod_idx, N_of_Row) = coil_part_codes

        Next

    End Sub
    ''reads prices & CODES for coils to be chosen 
    Private Sub READ_JALRAREL_CCN_ECM_MODELS() ' reads prices & CODES for coils to be chosen

        ' Same column layout as the CCN reader, applied to the YFCC-ECM(CCN) sheet and the CCN_ECM
        ' arrays.
        Dim ELLELIA_sheet_NAME As String = "YFCC-ECM(CCN)"
        JALRAREL_START_COL = "A"
        JALRAREL_END_COL = "G"

        JALRAREL_Col_ITALIAN = ""

        Dim JALRAREL_TABLE As String()() = JALRAREL_CreateTable(ELLELIA_sheet_NAME)

        Dim COMMENT_LINE As String = "COMMENT LINE"
        Dim RX_part_code_col_idx As Integer = Col_Idx_Base1("A") - 1
        Dim R_price_col_idx As Integer = Col_Idx_Base1("B") - 1
        Dim R_capacity_idx As Integer = Col_Idx_Base1("C") - 1
        Dim R_mod_idx As Integer = Col_Idx_Base1("E") - 1
        Dim R_n_of_row_idx As Integer = Col_Idx_Base1("F") - 1
        Dim R_model_description_idx As Integer = Col_Idx_Base1("G") - 1
        Dim R_model_abailable_idx As Integer = Col_Idx_Base1("G") - 1
        Dim coil_part_codes As String = ""
        Dim coil_code As String = ""
        Dim coil_model_desctription As String = ""

        Dim price As Single
        Dim mod_idx, N_of_Row As Integer

        Dim row As Integer = 0

        Dim comment_text As String

        Dim target_n_of_rows As Integer = JALRAREL_END_ROW - JALRAREL_START_ROW

        For acolper = row To target_n_of_rows

            comment_text = Trim(JALRAREL_TABLE(acolper)(R_model_abailable_idx))
            If comment_text = COMMENT_LINE Then Continue For

            coil_part_codes = Trim(JALRAREL_TABLE(acolper)(RX_part_code_col_idx))


            coil_code = Trim(JALRAREL_TABLE(acolper)(R_price_col_idx))
            coil_model_desctription = Trim(JALRAREL_TABLE(acolper)(R_model_description_idx))

            price = Val(Trim(JALRAREL_TABLE(acolper)(R_capacity_idx)))
            mod_idx = CInt(Val(Trim(JALRAREL_TABLE(acolper)(R_mod_idx))) - 1)
            N_of_Row = CInt(Val(Trim(JALRAREL_TABLE(acolper)(R_n_of_row_idx))) - 1)

            JALRAREL_CCN_ECM_PRICES(mod_idx, N_of_Row) = price
            JALRAREL_CCN_ECM_MODELS(mod_idx, N_of_Row) = coil_code
            JALRAREL_CCN_ECM_MODELDESCR(mod_idx, N_of_Row) = coil_model_desctription
            JALRAREL_CCN_ECM_PART_CODES(mod_idx, N_of_Row) = coil_part_codes

        Next

    End Sub

    ''reads prices & CODES for coils to be chosen 
    Private Sub READ_JALRAREL_CVP_MODELS() ' reads prices & CODES for coils to be chosen

        Dim ELLELIA_sheet_NAME As String = "YHVP(CVP)"
        JALRAREL_START_COL = "A"
        JALRAREL_END_COL = "I"

        JALRAREL_Col_ITALIAN = ""

        Dim JALRAREL_TABLE As String()() = JALRAREL_CreateTable(ELLELIA_sheet_NAME)

        Dim COMMENT_LINE As String = "COMMENT LINE"
        Dim RX_MODEL_ABAILABLE_IDX As Integer = Col_Idx_Base1("I") - 1
        Dim R_part_code_col_idx As Integer = Col_Idx_Base1("B") - 1
        Dim R_price_col_idx As Integer = Col_Idx_Base1("A") - 1
        Dim RX_CODICE_IDX As Integer = Col_Idx_Base1("I") - 1
        Dim RX_CAPACITY_idx As Integer = Col_Idx_Base1("C") - 1
        Dim RX_MODEL_idx As Integer = Col_Idx_Base1("D") - 1
        Dim RX_N_OF_ROW_idx As Integer = Col_Idx_Base1("E") - 1
        Dim RX_POLARITY_idx As Integer = Col_Idx_Base1("F") - 1
        Dim RX_COOLED_FOR_idx As Integer = Col_Idx_Base1("G") - 1
        Dim RX_COILTYPE_IDX As Integer = Col_Idx_Base1("H") - 1
        Dim coil_part_codes As String = ""
        Dim coil_code As String = ""
        Dim coil_model_desctription As String = ""

        Dim price As Single
        Dim mod_idx, N_of_Row, ROW_DISTRIB, COILTYPE_IDX, COIL_COOLED_FOR_IDX As Integer

        Dim row As Integer = 0

        Dim comment_text As String

        ' Must be read right after the JALRAREL_CreateTable call above.
        Dim target_n_of_rows As Integer = JALRAREL_END_ROW - JALRAREL_START_ROW

        Dim RX_polarity, RX_coiltype As String
        For acolper = row To target_n_of_rows


            comment_text = Trim(JALRAREL_TABLE(acolper)(RX_MODEL_ABAILABLE_IDX))
            If comment_text = COMMENT_LINE Then Continue For

            coil_part_codes = Trim(JALRAREL_TABLE(acolper)(R_part_code_col_idx))
            coil_code = Trim(JALRAREL_TABLE(acolper)(R_price_col_idx))
            coil_model_desctription = Trim(JALRAREL_TABLE(acolper)(RX_CODICE_IDX))


            price = Val(Trim(JALRAREL_TABLE(acolper)(RX_CAPACITY_idx)))
            mod_idx = CInt(Val(Trim(JALRAREL_TABLE(acolper)(RX_MODEL_idx))) - 1)
            N_of_Row = CInt(Val(Trim(JALRAREL_TABLE(acolper)(RX_N_OF_ROW_idx))) - 1)

            RX_polarity = Trim(JALRAREL_TABLE(acolper)(RX_POLARITY_idx))
            ' "N" maps to 0, "IR" to 1, and any other text, including an empty cell, maps to 2.
            ' IIf evaluates both branches and returns Object, which is converted implicitly to
            ' Integer.
            ROW_DISTRIB = IIf(RX_polarity = "N", 0, IIf(RX_polarity = "IR", 1, 2))

            COIL_COOLED_FOR_IDX = IIf(Trim(JALRAREL_TABLE(acolper)(RX_COOLED_FOR_idx)) = "N", 0, 1) 'N=>ROOM

            RX_coiltype = Trim(JALRAREL_TABLE(acolper)(RX_COILTYPE_IDX))
            ' Any value other than "S", including an empty cell, gives 1. Example: D=2, E=3,
            ' F="IR", G="N", H="S" fills slot (0,1,2,1,0).
            COILTYPE_IDX = IIf(RX_coiltype = "S", 0, 1)    ' RX_COILTYPE_IDX = S=> A,B,C

            JALRAREL_CVP_PRICES(COILTYPE_IDX, mod_idx, N_of_Row, ROW_DISTRIB, COIL_COOLED_FOR_IDX) = price
            JALRAREL_CVP_MODELS(COILTYPE_IDX, mod_idx, N_of_Row, ROW_DISTRIB, COIL_COOLED_FOR_IDX) = coil_code

            ' The description array has an extra leading dimension of size 5, and only its slice 0
            ' is filled here.
            JALRAREL_CVP_MODELDESCR(0, COILTYPE_IDX, mod_idx, N_of_Row, ROW_DISTRIB, COIL_COOLED_FOR_IDX) = coil_model_desctription
            JALRAREL_CVP_PART_CODES(COILTYPE_IDX, mod_idx, N_of_Row, ROW_DISTRIB, COIL_COOLED_FOR_IDX) = coil_part_codes
        Next

    End Sub


End Module
