' Loads the workbook embedded as a resource into WORK_BOOK, one jagged string array per sheet in
' WorkSheets order, and reads menu and language texts from it. READ_WORKBOOK builds the
' shared-string list first, then copies each sheet's declared rectangle into rows and columns
' counted from that rectangle's corner. The other routines only read WORK_BOOK. ReadExcelLanguages
' fills the spreadsheet-language arrays, CreateLangFile selects the TEXTS sheet and column, and
' FrameParm positions a cursor that each FramLin call reads and advances. READ_WORKBOOK must run
' before all of them, and FrameParm before FramLin.
Option Compare Text

Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

Module Wtabelle2
    ''' <summary>
    ''' Indexed by the shared-string number that text cells store, in the table's own order.
    ''' </summary>
    Public Shared_String_Array() As String

#If True Then
    Public WORK_BOOK(23)()() As String
    ''' <summary>
    ''' These values are matched by position to the sheet list in READ_WORKBOOK, not by name;
    ''' SAB_FR, for instance, reads sheet LISTINO_SAB_FR. UBOUND equals the last index.
    ''' </summary>
    Enum WorkSheets
        ACCESSORYES
        CERTIF
        CRS_ECM
        CRS_ECM_DBA
        CRSL
        CRSL2
        CRSL_ECM
        CRSL_ECM2
        CRSO
        CRSO2
        DatiTec
        Generale
        GEOM_DAT
        LISTINO
        MTO
        MTO2
        MTL_ECM
        MTL_ECM2
        TEXTS
        TxtIndex
        XLS_FUN_NAMES
        SAB_FR
        FAIR_SK
        ListGen21
        UBOUND = 23
    End Enum
    Public Sub ReadExcelLanguages()
        Dim N As Integer
        ' Uses this module's own XLS_tb and RowPos. Row 0 is skipped. In each row, column 0 is a
        ' language name and columns 1 and 2 are its local round and sum names. The last row
        ' matching the configured language (case-insensitive under Option Compare Text) sets
        ' XCEL_LANG_NUM; with no match, it keeps its previous value.
        XLS_tb = WORK_BOOK(WorkSheets.XLS_FUN_NAMES)
        N = XLS_tb.GetUpperBound(0)
        ReDim XCEL_LANGS(N), XCEL_LocalRound(N), XCEL_LocalSum(N)
        For RowPos = 1 To CShort(N)
            XCEL_LANGS(RowPos) = StringFromField(0)
            If XCEL_LANGS(RowPos) = My_Settings_ExcelLanguage() Then
                XCEL_LANG_NUM = RowPos
            End If
            XCEL_LocalRound(RowPos) = StringFromField(1)
            XCEL_LocalSum(RowPos) = StringFromField(2)
        Next
    End Sub
    Public Sub CreateLangFile()
        Dim BadLang As Boolean, lErrMessage As String
        Dim J As Short
        lErrMessage = ""
        ' Up to four attempts are made, and the first one that throws nothing ends the loop. After
        ' four failures, the last exception text and error code 51 are recorded.
        For J = 1 To 4
            Try
                BadLang = False : lErrMessage = ""
                TEXTS = WORK_BOOK(WorkSheets.TEXTS)
                TEXTS_col = Actual_Texts_Field
                RowPos = 1
            Catch ex As Exception
                BadLang = True
                lErrMessage = ex.ToString
            End Try
            If BadLang = False Then Exit For
        Next
        If BadLang Then
            ERROR_MESSAGE = lErrMessage
            FANCOIL_SELECTION_ERROR_CODE = 51
        Else
            If ALT_Texts_Field > 0 Then
                TEXTS = WORK_BOOK(WorkSheets.TEXTS)
                TEXTS_ALT_col = ALT_Texts_Field
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each letter's alphabet position (A = 1) is multiplied by 26 times the count of letters after
    ''' it. The last letter adds its position minus 1, and 1 is added at the end. Traces: "A" gives
    ''' 1, "Z" 26, "AA" 26 + 0 + 1 = 27, "BA" 52 + 0 + 1 = 53.
    ''' </summary>
    Public Function Col_Idx_Base1(ByVal columnName As String) As Short
        Dim c, n, m, N2 As Integer
        columnName = columnName.ToUpper
        Col_Idx_Base1 = 0
        N2 = columnName.Length - 1
        For c = 0 To columnName.Length - 1
            n = Asc(columnName(c)) - 64
            m = 0
            If N2 = 0 Then
                m = n - 1
            Else
                If n = 0 Then
                    m = 26 * N2
                Else
                    m = n * 26 * N2
                End If
            End If
            Col_Idx_Base1 = CShort(Col_Idx_Base1 + m)
            N2 -= 1
        Next
        Col_Idx_Base1 = CShort(Col_Idx_Base1 + 1)
    End Function
    ''' <summary>
    ''' FrameParm loads TEXTSINDEX on first use. TEXTS holds the TEXTS sheet; TEXTS_col and
    ''' TEXTS_ALT_col are its primary and fallback language columns.
    ''' </summary>
    Dim TEXTSINDEX()() As String
    Dim TEXTS()() As String
    Dim TEXTS_col As Integer
    Dim TEXTS_ALT()() As String
    Dim TEXTS_ALT_col As Integer
    Public Sub OpenFrames()
        Dim Leng As Short, i As Short
        Dim CurrencyIdx As Short, Language As Short
        IsLangItalian = False
        Language = Actual_Texts_Field
        If Language = 2 Then IsLangItalian = True
        If Language = 21 Then IsLangItalian = True
        If Language = 13 Then IsLangItalian = True
        CurrencyIdx = 0
        ' Each test overrides the previous one, so the last check sets index 1 for its user
        ' whatever the language. The index selects both the price factor and the currency name.
        If IsUser("GARREREL") Then If Language = 4 Then CurrencyIdx = 5
        If IsUser("JALRAREL") Then If Language = 13 Then CurrencyIdx = 3
        If IsUser("JALRAREL") Then If Language = 14 Then CurrencyIdx = 4
        If IsUser("JALRAREL") Then If Language = 15 Then CurrencyIdx = 7
        If IsUser("FAIR") Then CurrencyIdx = 1

        FattPrezzo = PriceFactorVals(CurrencyIdx)
        Valuta = CurrencyNames(CurrencyIdx)

        ' READ MENU TEXTS
        FrameParm(37)
        Dim lin As String
        For i = 1 To 6
            lin = FramLin()
            ' The text after the first "=" is kept: "Menu=Open" gives "Open". Without "=", InStr
            ' gives 0, Leng becomes 6, and the text from character 6 on is kept.
            Leng = CShort(InStr(lin, "=") + 1)
            If Leng <= 1 Then Leng = 6
            ExecNam(i) = RTrim(Mid(lin, CInt(Leng)))
        Next
        ' READ CONFIGURATION TEXTS
        FrameParm(1)
        ' Frame 1 starts with a line that is read and discarded, then four options, another
        ' discarded line, and two more options.
        lin = FramLin()
        For i = 1 To 4
            ExecNamSK_4_options(i) = FramLin()
        Next
        lin = FramLin()
        For i = 1 To 2
            ExecNamSK_2_options(i) = FramLin()
        Next
    End Sub

    Public Sub FrameParm(ByRef FramCode As Short)
        If TEXTSINDEX Is Nothing Then
            TEXTSINDEX = WORK_BOOK(WorkSheets.TxtIndex)
        End If
        ActualFramNum = FramCode
        ' Column 2 of TxtIndex row FramCode + 1 gives the group's first TEXTS row. Row FramCode +
        ' 2 gives the next group's start, stored minus 1. Example: values 120 and 127 for frame 37
        ' give rows 120 to 126. FramLin itself does not stop at that bound.
        TextsActualPos = CShort(TEXTSINDEX(FramCode + 1)(2))
        StartOfNextTextGrup = CShort(CDbl(TEXTSINDEX(FramCode + 2)(2)) - 1)
    End Sub
    Public Function FramLin() As String
        ' Past the last TEXTS row it returns "eof" without advancing. A blank primary entry falls
        ' back to the fallback column of the same row when ALT_Texts_Field is positive. The cursor
        ' moves on by one row per call either way.
        If TextsActualPos > TEXTS.GetUpperBound(0) Then
            Return "eof"
        End If
        FramLin = TEXTS(TextsActualPos)(TEXTS_col)
        If FramLin = "" Then
            If ALT_Texts_Field > 0 Then
                FramLin = TEXTS(TextsActualPos)(TEXTS_ALT_col)
            End If
        End If
        TextsActualPos = CShort(TextsActualPos + 1)
    End Function
    Function CCN_STD_SPEED(ByVal SpeedIdx As Short, ByVal mdIdx As Short, ByVal CoilType As Short) As Short
        Dim CoiIdx As Short
        ' The coil type is first turned into a table index. One user with the special-speed flag
        ' then reads the special table instead of the standard one.
        CoiIdx = GiveXLS_COIL_IDX(6, 2, CoilType)
        CCN_STD_SPEED = CCN_standard_speed(SpeedIdx, mdIdx, CoiIdx)
        If IsUser("MELREMEX") Then
            If Is_Melremex_Special_Speed() Then
                CCN_STD_SPEED = CCN_special_speed(SpeedIdx, mdIdx, CoiIdx)
            End If
        End If
    End Function

    Private Sub READ_THE_WHOLE_SHARED_STRING_TABLE(ByVal Spreadsheet_document As SpreadsheetDocument)
        ' Loads the full shared string table into a string array.
        Dim wbPart As DocumentFormat.OpenXml.Packaging.WorkbookPart = Spreadsheet_document.WorkbookPart
        Dim sst_part As DocumentFormat.OpenXml.Packaging.SharedStringTablePart = Spreadsheet_document.WorkbookPart.SharedStringTablePart

        ' Get all of the shared string elements (child):
        Dim sharedStringChildren As IEnumerable(Of SharedStringItem) = sst_part.SharedStringTable.Elements(Of SharedStringItem)()

        ' ReDim to Count leaves Count + 1 slots. InnerText joins a rich-text item's runs into
        ' plain text.
        ReDim Shared_String_Array(sharedStringChildren.Count)
        Dim String_Index As Integer = 0
        For Each child As DocumentFormat.OpenXml.OpenXmlElement In sst_part.SharedStringTable.ChildElements
            Shared_String_Array(String_Index) = child.InnerText
            String_Index += 1
        Next
    End Sub


    Public Sub READ_WORKBOOK()
        Dim SSN() As String = {"ACCESSORYES|C1", "CERTIF|B1", "CRS_ECM|B1",
        "CRS-ECM-DBA|A1", "CRSL|B1", "CRSL2|A1", "CRSL_ECM|B1", "CRSL_ECM2|A1",
        "CRSO|B1", "CRSO2|A1", "DatiTec|B1", "Generale|A1", "GEOM_DAT|S1",
        "LISTINO|B1", "MTO|B1", "MTO2|A1", "MTL_ECM|B1", "MTL_ECM2|A1",
        "TEXTS|B1", "TxtIndex|B1", "XLS_FUN_NAMES|B1", "LISTINO_SAB_FR|B1",
        "FAIR_SK|B1", "ListGen21|B1"}

        Dim XLS_File As String = ""
        ' The first embedded resource whose upper-cased name contains SAB.XLSX is used; the stream
        ' is opened read-only.
        Dim ManifestNameList = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceNames()
        For Each mname In ManifestNameList
            If mname.ToUpper.Contains("SAB.XLSX") Then XLS_File = mname : Exit For
        Next

        Using s As System.IO.Stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(XLS_File)
            ' Spreadsheet_document stuff: ------------------------------------------------------
            Using Spreadsheet_document As SpreadsheetDocument = SpreadsheetDocument.Open(s, False)
                READ_THE_WHOLE_SHARED_STRING_TABLE(Spreadsheet_document)

                Dim wbPart As DocumentFormat.OpenXml.Packaging.WorkbookPart = Spreadsheet_document.WorkbookPart

                For i As Integer = 0 To WorkSheets.UBOUND
                    Dim BS_x As String()
                    BS_x = SSN(i).Split("|"c)
                    Dim Sheet_Name As String = BS_x(0)
                    ' Each SSN entry is "sheet name|cell", and that cell holds the table range as
                    ' "first column|last column|first row|last row".
                    Dim theSheet As DocumentFormat.OpenXml.Spreadsheet.Sheet =
                       wbPart.Workbook.Descendants(Of Sheet)().Where(
                       Function(sheet) sheet.Name = Sheet_Name).FirstOrDefault()
                    ' Gets worksheet part:
                    Dim wsPart As WorksheetPart = DirectCast(wbPart.GetPartById(theSheet.Id), WorksheetPart)

                    ' Get the cell that holds the table range:
                    Dim Cell_Ref As String = BS_x(1)
                    Dim theCell As DocumentFormat.OpenXml.Spreadsheet.Cell =
                       wsPart.Worksheet.Descendants(Of DocumentFormat.OpenXml.Spreadsheet.Cell)().Where(
                       Function(cell) cell.CellReference = Cell_Ref).FirstOrDefault()
                    Dim theValue As String = theCell.InnerText
                    ' A text cell stores an index into the shared-string list rather than the text
                    ' itself.
                    If theCell.DataType.Value = CellValues.SharedString Then
                        theValue = Shared_String_Array(Integer.Parse(theValue))
                    End If
                    ' OK, got the value...

                    BS_x = theValue.Split("|"c)
                    Dim kk As Short
                    For kk = 0 To CShort(BS_x.GetUpperBound(0))
                        BS_x(kk) = Trim(BS_x(kk))
                    Next
                    ' Example: "B | F | 2 | 10" gives columns 2 to 6 and rows 2 to 10, so 9 rows
                    ' of 5 entries, with [0][0] being cell B2.
                    Dim First_Col_Index As Integer = Col_Idx_Base1(BS_x(0))
                    Dim Last_Col_Index As Integer = Col_Idx_Base1(BS_x(1))
                    Dim First_Row_Index As Integer = CInt(BS_x(2))
                    Dim Last_Row_Index As Integer = CInt(BS_x(3))
                    ' This holds every cell of the worksheet; each cell is placed by its own
                    ' reference.
                    Dim rows = wsPart.Worksheet.Descendants(Of Cell)()
                    Dim num_cols As Integer = Last_Col_Index - First_Col_Index
                    Dim num_rows As Integer = Last_Row_Index - First_Row_Index
                    Dim XLS_tab(num_rows)() As String
                    Dim nnn As Integer
                    For nnn = 0 To num_rows
                        ' Pre-filled with "", so empty or absent cells read as an empty string.
                        XLS_tab(nnn) = Enumerable.Repeat("", num_cols + 1).ToArray
                        ' Load the whole table from excel ( with a discreet rectangle)
                    Next
                    Dim CellArray = "0123456789".ToCharArray()
                    For Each r In rows
                        '  from "AA10" I extract "AA" and "10"
                        Dim CellAddress As String = r.CellReference
                        ' "AA10" splits at its first digit into "AA" (column 27) and row 10.
                        Dim n As Integer = CellAddress.IndexOfAny(CellArray)
                        Dim AlphaPart As String = CellAddress.Substring(0, n)
                        ' Computes the c and r  indexes
                        Dim ColNum As Integer = Col_Idx_Base1(AlphaPart)
                        Dim NumPart As Integer = Integer.Parse(CellAddress.Substring(n))
                        Dim RowIndex = NumPart
                        ' Computes the index in the array
                        Dim COL_INDEX As Integer = ColNum - First_Col_Index
                        Dim R_index As Integer = RowIndex - First_Row_Index
                        ' Cells outside the declared rectangle are ignored.
                        If COL_INDEX < 0 Or COL_INDEX > num_cols Then Continue For
                        If R_index < 0 Or R_index > num_rows Then Continue For
                        ' Load in the array
                        If (r.ChildElements.Count = 0) Then Continue For  ' nothing here!
                        ' Cells with no child element carry no value and stay "". Shared strings
                        ' are resolved through the list. Other cells take their CellValue text, or
                        ' their whole inner text when there is no CellValue.
                        If ((r.DataType IsNot Nothing) AndAlso (r.DataType.Value = CellValues.SharedString)) Then
                            XLS_tab(R_index)(COL_INDEX) = Shared_String_Array(Integer.Parse(r.InnerText))
                        Else
                            If r.CellValue Is Nothing Then XLS_tab(R_index)(COL_INDEX) = r.InnerText Else XLS_tab(R_index)(COL_INDEX) = r.CellValue.InnerText
                        End If
                        ' Option Compare Text makes this user test case-insensitive. Only the
                        ' TEXTS sheet passes through SUBST.
                        If PROG_USER2 = "DRAVIRIA" AndAlso Sheet_Name = "TEXTS" Then
                            XLS_tab(R_index)(COL_INDEX) = CStr(SUBST(XLS_tab(R_index)(COL_INDEX)))
                        End If
                    Next
                    WORK_BOOK(i) = XLS_tab
                Next

                Spreadsheet_document.Close()

            End Using
        End Using
    End Sub
    ''' <summary>
    ''' These are private to this module and separate from the same-named fields in WTAB_ACSRY2.
    ''' ReadExcelLanguages sets them, and StringFromField reads them.
    ''' </summary>
    Dim XLS_tb()() As String
    Dim RowPos As Short
    Private Function StringFromField(ByVal FieldIndex As Short) As String
        StringFromField = XLS_tb(RowPos)(FieldIndex)
    End Function
    Dim a As String
#End If

    Dim Fld(36) As String, Coil, Coil1, Coil2, Coil3, Coil4, Sizes As Short, TakeData As Boolean
    Dim SpeedIdx, FanTyp, SizeIdx, CoilIdx, CoilTypeIdx, SerIdx, ExecIdx, modelIdx, CodAcc, UserIdx As Short
    Dim J, k, i, FLDShift As Short
    Dim v As Single
End Module
