' Reads accessory tables from an Excel workbook embedded in the assembly and works out which
' columns hold which accessory fields. NEW_ACC_XLSX_ACC_SHEET_PARMS picks a sheet name and column
' letters from the product flags and the user in Utils. It then turns each letter into a 0-based
' offset from NEW_ACC_START_COL and stores it in the _Col_ fields. NEW_ACC_CreateTable reads the
' column span set by that sub and the row span held in cells A1 and B1 of the named sheet, and
' returns the cells as a jagged string array indexed by those same offsets. The sub must therefore
' run before the function; the workbook and its shared strings are loaded once and reused.
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports System.IO
Imports System.Reflection

Module A_NEW_ACC
    ''' <summary>
    ''' Chosen by NEW_ACC_XLSX_ACC_SHEET_PARMS from the product flags and the user.
    ''' </summary>
    Public NEW_ACC_XLS_SHEET_NAME As String
    Private XLS_SHEET_NAME As String            ' nome del foglio da cui leggere le descrizioni 
    Public NEW_ACC_Col_MAG_CODE_ELLELIA As String         ' colonna di MAG_CODE delle accessorie
    Public NEW_ACC_Col_ALFA_SIGLA_ELLELIA As String 'colonna delle ALFA_SIGLA x collegare coil-acc
    Public NEW_ACC_Col_Price As String          ' colonna del prezzo delle accessorie 
    Public NEW_ACC_Col_VERSION As String
    Public NEW_ACC_Col_MOTOR As String
    Public NEW_ACC_Col_SIZE1 As String
    Public NEW_ACC_Col_SIZE2 As String
    Public NEW_ACC_Col_PIPE As String
    Public NEW_ACC_Col_ACC_NUM As String
    Public NEW_ACC_Col_FIRST_LANG As String
    Public NEW_ACC_START_COL As String          ' colonna di start delle info delle accessorie
    Public NEW_ACC_END_COL As String
    ''' <summary>
    ''' Filled by NEW_ACC_CreateTable from cell B1 (start) and cell A1 (end) of the sheet it reads.
    ''' </summary>
    Public NEW_ACC_START_ROW As Integer
    Public NEW_ACC_END_ROW As Integer
    ''' <summary>
    ''' Offsets from NEW_ACC_START_COL, so the start column itself is 0; they index the inner arrays
    ''' that NEW_ACC_CreateTable returns.
    ''' </summary>
    Public _Col_MAG_CODE_ELLELIA As Integer
    Public _Col_ALFA_SIGLA_ELLELIA As Integer
    Public _Col_DESCR As Integer                    'colonne della tabella x leggere la tabella
    Public _Col_Price As Integer
    Public _Col_VERSION As Integer
    Public _Col_MOTOR As Integer
    Public _Col_SIZE1 As Integer
    Public _Col_SIZE2 As Integer
    Public _Col_PIPE As Integer
    Public _Col_CONNECTION_SIDE As Integer
    Public _Col_ACC_NUM As Integer

    Public XLSX_NEW_ACC_File_Stream As FileStream

    ''' <summary>
    ''' Opened once from the embedded resource and kept for every later table read.
    ''' </summary>
    Public NEW_ACC_XLSX_document As SpreadsheetDocument
    Public NEW_ACC_Workbook_Part As WorkbookPart

    Public NEW_ACC_MODEL As String
    Public NEW_ACC_MODELDESCR As String
    Private theSheet As Sheet
    Private Worksheet_Part As WorksheetPart
    Private Shared_String_Array() As String     ' THE SHARED STRINGS OF ELLELIA.XLSX ITSELF

    ''' <summary>
    ''' The FAIR branch returns early and sets only the sheet name and the code, alfa-sigla, price,
    ''' number and description indices; _Col_VERSION, _Col_MOTOR, _Col_SIZE1, _Col_SIZE2 and
    ''' _Col_PIPE keep whatever values they held before.
    ''' </summary>
    Public Sub NEW_ACC_XLSX_ACC_SHEET_PARMS()
        If (Utils.IS_SK() Or Utils.IS_SKECM) And Utils.IsUser("FAIR") Then
            NEW_ACC_XLS_SHEET_NAME = "FAIR_SK_ACC"
            NEW_ACC_Col_ALFA_SIGLA_ELLELIA = "I"
            NEW_ACC_Col_MAG_CODE_ELLELIA = "B"
            NEW_ACC_Col_Price = "G"
            NEW_ACC_Col_ACC_NUM = "C"
            NEW_ACC_Col_FIRST_LANG = "D"
            NEW_ACC_END_COL = "I"
            NEW_ACC_START_COL = "A"

            Dim COLIDX1_BASE_FAIR As Short = Col_Idx_Base1(NEW_ACC_START_COL)

            _Col_MAG_CODE_ELLELIA = Col_Idx_Base1(NEW_ACC_Col_MAG_CODE_ELLELIA) - COLIDX1_BASE_FAIR    ' 0-based
            _Col_ALFA_SIGLA_ELLELIA = Col_Idx_Base1(NEW_ACC_Col_ALFA_SIGLA_ELLELIA) - COLIDX1_BASE_FAIR    ' 0-based
            Dim LANGS_FAIR As String() = {"EN", "FR", "PO"}
            ' The description column is the offset of FIRST_LANG plus the position of
            ' Lang_Name_Code in this short list, so FR gives D's offset plus 1; a code not in the
            ' list makes Array.IndexOf return -1, one below D's offset.
            _Col_DESCR = Col_Idx_Base1(NEW_ACC_Col_FIRST_LANG) - COLIDX1_BASE_FAIR + Array.IndexOf(LANGS_FAIR, Lang_Name_Code)

            _Col_Price = Col_Idx_Base1(NEW_ACC_Col_Price) - COLIDX1_BASE_FAIR    ' 0-based
            _Col_ACC_NUM = Col_Idx_Base1(NEW_ACC_Col_ACC_NUM) - COLIDX1_BASE_FAIR    ' 0-based
            Return
        End If
        ' Defaults for every other product; the branches below override some letters and the sheet
        ' name, and when none matches, NEW_ACC_XLS_SHEET_NAME keeps its previous value.
        NEW_ACC_Col_ALFA_SIGLA_ELLELIA = "A"
        NEW_ACC_Col_MAG_CODE_ELLELIA = "B"
        NEW_ACC_Col_Price = "C"
        NEW_ACC_Col_MOTOR = "D"
        NEW_ACC_Col_VERSION = "H"
        NEW_ACC_Col_SIZE1 = "E"
        NEW_ACC_Col_SIZE2 = "F"
        NEW_ACC_Col_ACC_NUM = "G"
        NEW_ACC_Col_PIPE = "J"
        NEW_ACC_Col_FIRST_LANG = "K"
        NEW_ACC_END_COL = "T"
        NEW_ACC_START_COL = "A"

        ' The SYROTOR language column. It is relative to FIRST_LANG unless a branch below replaces
        ' it.
        Dim ARB_COLIDX As Integer = 2 ' colonna di CRSL accessories 
        'NEMO-829
        If Utils.IS_MTL_ECM Then
            NEW_ACC_XLS_SHEET_NAME = "ACC MTL-ECM"
        End If
        If Utils.IS_CRSL Or Utils.IS_CRSL_ECM Then
            If Utils.IsUser("SYROTOR") Then
                NEW_ACC_XLS_SHEET_NAME = "ACC CRSL CRSL-ECM-ARB"
                NEW_ACC_Col_ALFA_SIGLA_ELLELIA = "D"
                NEW_ACC_Col_MAG_CODE_ELLELIA = "B"
                NEW_ACC_Col_MOTOR = "I"
                NEW_ACC_Col_SIZE1 = "J"
                NEW_ACC_Col_SIZE2 = "K"
                NEW_ACC_Col_ACC_NUM = "M"
                NEW_ACC_Col_PIPE = "L"
                NEW_ACC_Col_FIRST_LANG = "C"
                ' ARB_COLIDX now holds the absolute index of column C rather than a language
                ' offset; the CRSL override further down relies on that.
                ARB_COLIDX = Col_Idx_Base1(NEW_ACC_Col_FIRST_LANG)
                NEW_ACC_END_COL = "M"
                NEW_ACC_START_COL = "A"

            Else
                NEW_ACC_XLS_SHEET_NAME = "ACC CRSL CRSL-ECM"
            End If
        End If
        ' These checks are separate Ifs, so when more than one flag is true the last matching one
        ' decides the sheet name.
        If Utils.IS_CFF_ECM Or Utils.IS_CFR Then
            NEW_ACC_XLS_SHEET_NAME = "ACC CFF"
        End If
        If Utils.IS_SKJECM Then
            If Utils.IsUser("SYROTOR") Then
                NEW_ACC_XLS_SHEET_NAME = "ACC_SKJ_ARB"
                ARB_COLIDX = 0
            Else
                NEW_ACC_XLS_SHEET_NAME = "ACC SKJ"
            End If
        End If

        Dim COLIDX1_BASE As Short = Col_Idx_Base1(NEW_ACC_START_COL)

        _Col_MAG_CODE_ELLELIA = Col_Idx_Base1(NEW_ACC_Col_MAG_CODE_ELLELIA) - COLIDX1_BASE    ' 0-based
        _Col_ALFA_SIGLA_ELLELIA = Col_Idx_Base1(NEW_ACC_Col_ALFA_SIGLA_ELLELIA) - COLIDX1_BASE    ' 0-based
        ' The position in this list is the offset from FIRST_LANG: with the default letters, IT
        ' gives 1, so descriptions come from K's offset plus 1.
        Dim LANGS As String() = {"EN", "IT", "GE", "FR", "ES", "PO", "PL", "SE", "CZ", "RU"}
        If Utils.IsUser("GARRINIX") Then
            ' For GARRINIX only EN (0) and RU (9) can match real codes; any other code yields -1,
            ' which after the addition below points one below FIRST_LANG.
            LANGS = {"EN", "xx", "xx", "xx", "xx", "xx", "xx", "xx", "xx", "RU"}
        End If
        _Col_DESCR = Array.IndexOf(LANGS, Lang_Name_Code)
        If Utils.IsUser("SYROTOR") Then
            _Col_DESCR = ARB_COLIDX
        End If
        ' This must follow the SYROTOR override, because ARB_COLIDX is added here as a language
        ' offset. For SKJ, 0 means the first language column.
        _Col_DESCR = Col_Idx_Base1(NEW_ACC_Col_FIRST_LANG) - COLIDX1_BASE + _Col_DESCR
        If Utils.IS_CRSL Or Utils.IS_CRSL_ECM Then
            If Utils.IsUser("SYROTOR") Then
                ' For CRSL under SYROTOR the sum above is discarded: ARB_COLIDX already holds C's
                ' index, so subtracting the start index gives C's own offset with no language
                ' added.
                _Col_DESCR = ARB_COLIDX - COLIDX1_BASE
            End If
        End If

        ' These match the inner index of the rows from NEW_ACC_CreateTable, which subtracts the
        ' same START_COL index from each cell's column.
        _Col_Price = Col_Idx_Base1(NEW_ACC_Col_Price) - COLIDX1_BASE    ' 0-based
        _Col_VERSION = Col_Idx_Base1(NEW_ACC_Col_VERSION) - COLIDX1_BASE    ' 0-based
        _Col_MOTOR = Col_Idx_Base1(NEW_ACC_Col_MOTOR) - COLIDX1_BASE    ' 0-based
        _Col_SIZE1 = Col_Idx_Base1(NEW_ACC_Col_SIZE1) - COLIDX1_BASE    ' 0-based
        _Col_SIZE2 = Col_Idx_Base1(NEW_ACC_Col_SIZE2) - COLIDX1_BASE    ' 0-based
        _Col_PIPE = Col_Idx_Base1(NEW_ACC_Col_PIPE) - COLIDX1_BASE    ' 0-based
        _Col_ACC_NUM = Col_Idx_Base1(NEW_ACC_Col_ACC_NUM) - COLIDX1_BASE    ' 0-based
    End Sub

    Public Function NEW_ACC_CreateTable(ByVal sheetName As String) As String()()

        ' The workbook is opened read-only on the first call only; its shared-string texts are
        ' copied once into Shared_String_Array, indexed by the number a shared-string cell stores.
        If NEW_ACC_XLSX_document Is Nothing Then
            Dim resName As String = "PELNEDOR.ellelia.xlsx"
            Dim resStream As Stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(resName)
            NEW_ACC_XLSX_document = SpreadsheetDocument.Open(resStream, False)
            Shared_String_Array = NEW_ACC_XLSX_document.WorkbookPart.SharedStringTablePart.SharedStringTable.Elements(Of SharedStringItem).Select(Function(x) x.InnerText).ToArray
        End If
        NEW_ACC_Workbook_Part = NEW_ACC_XLSX_document.WorkbookPart

        Dim strRef1 = NEW_ACC_START_COL
        Dim col1idx As Integer = Col_Idx_Base1(strRef1)

        ' sheetName must exist in the workbook; otherwise theSheet is Nothing and reading its Id
        ' throws.
        theSheet = NEW_ACC_Workbook_Part.Workbook.Descendants(Of Sheet).Where(Function(sheet) CStr(sheet.Name) = sheetName).FirstOrDefault
        Worksheet_Part = CType(NEW_ACC_Workbook_Part.GetPartById(theSheet.Id), WorksheetPart)
        ' A1 holds the last data row and must be present. If it is a shared string, the number
        ' read first is the table index and is replaced by the text it points to, converted with
        ' CInt.
        Dim cell1 As Cell = Worksheet_Part.Worksheet.Descendants(Of Cell)().Where(Function(cell) CStr(cell.CellReference) = "A1").FirstOrDefault
        Dim sval As String = cell1.InnerText
        Dim strNumber As Integer = CInt(Val(sval))
        If Not cell1.DataType Is Nothing Then
            If cell1.DataType.Value = CellValues.SharedString Then
                'Lookup the value in the shared string table
                strNumber = CInt(Shared_String_Array(Integer.Parse(CStr(strNumber))))
            End If
        End If
        NEW_ACC_END_ROW = strNumber
        ' A zero only shows a message box; the method carries on with that value.
        If NEW_ACC_END_ROW = 0 Then MsgBox("NEW_ACC_END_ROW ")
        ' B1 is read without the shared-string lookup, so its raw stored value is taken as the
        ' first data row.
        cell1 = Worksheet_Part.Worksheet.Descendants(Of Cell)().Where(Function(cell) CStr(cell.CellReference) = "B1").FirstOrDefault
        sval = cell1.InnerText
        NEW_ACC_START_ROW = CInt(sval)
        If NEW_ACC_START_ROW = 0 Then MsgBox("NEW_ACC_START_ROW")

        Dim strRef = NEW_ACC_END_COL
        Dim col2idx As Integer = Col_Idx_Base1(strRef)


        Dim theCell = Worksheet_Part.Worksheet.Descendants(Of Cell)()
        ' ottengo il Nr colonne
        Dim nCols As Integer = col2idx - col1idx
        ' VB array bounds are upper indices, so both ends are inclusive: rows 3 to 10 give nRows 7
        ' and eight slots, with row 3 at index 0; likewise each row gets nCols+1 entries from
        ' START_COL to END_COL.
        Dim nRows As Integer = NEW_ACC_END_ROW - NEW_ACC_START_ROW
        Dim tab = New String(nRows)() {} ' jagged array
        ' Loop through the worksheet you want...
        Dim ENDS() As Char = "0123456789".ToCharArray
        ' Every cell of the sheet is visited, A1 and B1 included; cells outside the window are
        ' skipped, and rows with no kept cell stay Nothing, so callers must expect Nothing rows
        ' and entries.
        For Each mCell1 As Cell In theCell
            Dim cRef As String = mCell1.CellReference
            Dim cRef_b26 As String
            ' A reference such as K12 splits at its first digit: the letters before it give the
            ' column and the digits the row.
            Dim ix As Integer = cRef.IndexOfAny(ENDS)
            cRef_b26 = cRef.Substring(0, ix)
            Dim cIdx_b26 As Integer = Col_Idx_Base1(cRef_b26)
            Dim cInt_b10 As Integer = Integer.Parse(cRef.Substring(ix))

            Dim thisCol As Integer = cIdx_b26 - col1idx
            Dim thisRow As Integer = cInt_b10 - NEW_ACC_START_ROW
            If (thisCol < 0 Or thisCol > nCols) Then Continue For
            If (thisRow < 0 Or thisRow > nRows) Then Continue For
            If mCell1.ChildElements.Count = 0 Then Continue For   ' celle vuote
            If tab(thisRow) Is Nothing Then
                tab(thisRow) = New String(nCols) {}
            End If
            ' Attempt to get a shared string first 
            If Not mCell1.DataType Is Nothing Then
                If mCell1.DataType.Value = CellValues.SharedString Then
                    'Lookup the value in the shared string table
                    tab(thisRow)(thisCol) = Shared_String_Array(Integer.Parse(mCell1.InnerText))
                    Continue For
                End If
            End If
            ' Cells without a CellValue element, such as inline strings, fall back to their whole
            ' InnerText.
            If mCell1.CellValue Is Nothing Then
                tab(thisRow)(thisCol) = mCell1.InnerText
                Continue For
            End If

            ' Numbers and other values come back as their stored text, not as Excel would format
            ' them.
            tab(thisRow)(thisCol) = mCell1.CellValue.InnerText
        Next

        Return tab
    End Function

End Module
