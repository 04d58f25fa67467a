' Works out the model code and description, and the accessory-sheet layout, for the product row at
' inp(PUBLIC_DEFS.ActualPos). MELREMEX_MODEL_AND_MODELDESCR tests the family predicates and reads
' the row's option fields together with the globals mdIdx and CoilType. It uses them to index
' per-family multi-dimensional tables and stores the results in MELREMEX_MODEL and
' MELREMEX_MODELDESCR. MELREMEX_XLSX_ACC_SHEET_PARMS picks the worksheet name and column letters
' for the same family. It then converts those letters into offsets from the start column in the
' Table_Col fields, shifting the description offset by Lang_Name_Code. Option Compare Text makes
' every = string test in the module ignore case.
Option Compare Text
Option Explicit On
Imports System
Imports Microsoft.VisualBasic
Imports System.IO


Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet


Module A_MELREMEX


    ''' <summary>
    ''' Worksheet that holds the accessory rows for the current family.
    ''' MELREMEX_XLSX_ACC_SHEET_PARMS sets it, and it is left empty after a call in which no family
    ''' test holds.
    ''' </summary>
    Public MELREMEX_XLS_SHEET_NAME As String


    ''' <summary>
    ''' Column letters in spreadsheet notation, one per accessory field, filled per family by
    ''' MELREMEX_XLSX_ACC_SHEET_PARMS and then turned into Table_Col offsets. Two fields may share
    ''' one letter, as VERSION and MOTOR do on several sheets.
    ''' </summary>
    Public MELREMEX_Col_MAG_CODE_ELLELIA As String
    Public MELREMEX_Col_ALFA_SIGLA_ELLELIA As String
    Public MELREMEX_Col_ALFA_SIGLA_MELREMEX As String
    Public MELREMEX_Col_DESCR As String
    Public MELREMEX_Col_Price As String
    Public MELREMEX_Col_VERSION As String
    Public MELREMEX_Col_MOTOR As String
    Public MELREMEX_Col_SIZE1 As String
    Public MELREMEX_Col_SIZE2 As String
    Public MELREMEX_Col_PIPE As String
    Public MELREMEX_Col_CONNECTION_SIDE As String
    Public MELREMEX_Col_ACC_NUM As String
    ''' <summary>
    ''' Column of the Italian description. The French, German and Russian descriptions are read from
    ''' the three columns right after it.
    ''' </summary>
    Public MELREMEX_Col_ITALIAN As String


    ''' <summary>
    ''' First column of the table. Every Table_Col offset is measured from it.
    ''' </summary>
    Public MELREMEX_START_COL As String
    Public MELREMEX_END_COL As String
    Public MELREMEX_START_ROW As Integer
    Public MELREMEX_END_ROW As Integer
    ''' <summary>
    ''' Each Table_Col value is an offset from MELREMEX_START_COL, set by
    ''' MELREMEX_XLSX_ACC_SHEET_PARMS. It is not a sheet column number.
    ''' </summary>
    Public Table_Col_MAG_CODE_ELLELIA As Integer
    Public Table_Col_ALFA_SIGLA_ELLELIA As Integer
    Public Table_Col_ALFA_SIGLA_MELREMEX As Integer
    Public Table_Col_DESCR As Integer
    Public Table_Col_Price As Integer
    Public Table_Col_VERSION As Integer
    Public Table_Col_MOTOR As Integer
    Public Table_Col_SIZE1 As Integer
    Public Table_Col_SIZE2 As Integer
    Public Table_Col_PIPE As Integer
    Public Table_Col_ALARM As Integer
    Public Table_Col_CONNECTION_SIDE As Integer
    Public Table_Col_ACC_NUM As Integer


    Public XLSX_MELREMEX_File_Stream As IO.FileStream
    Public MELREMEX_XLSX_document As SpreadsheetDocument
    Public MELREMEX_Workbook_Part As WorkbookPart


#Region "MELREMEX"

    ''' <summary>
    ''' Results of MELREMEX_MODEL_AND_MODELDESCR for the current position: the model code and its
    ''' description text.
    ''' </summary>
    Public MELREMEX_MODEL As String
    Public MELREMEX_MODELDESCR As String
    ''' <summary>
    ''' Every family lowers mdIdx and CoilType by 1 before indexing, except that the SK branch
    ''' passes mdIdx unchanged. The description tables carry one more leading dimension than the
    ''' model tables, and every family except SK and SKJ fixes it at 0. An index outside a table's
    ''' bounds raises IndexOutOfRangeException.
    ''' </summary>
    Public Sub MELREMEX_MODEL_AND_MODELDESCR()

        Dim Fil_idx As Integer
        Dim Side_idx As Integer

        Dim TypeIdx As Integer

        ' These blocks are separate Ifs, not ElseIf, so when several family tests hold, the last
        ' one wins. When none holds, MELREMEX_MODEL and MELREMEX_MODELDESCR keep their previous
        ' values.
        If IS_CRSO() Or (IS_CRS_ECM()) Then

            Fil_idx = inp(PUBLIC_DEFS.ActualPos).Filter
            Side_idx = inp(PUBLIC_DEFS.ActualPos).Connection_Side


            ' TypeIdx selects plane 0 when IS_CRSO holds and plane 1 for the IS_CRS_ECM case of
            ' the shared CRS tables. CRSL, CVP and CCN use the same 0/1 split.
            If IS_CRSO() Then TypeIdx = 0 Else TypeIdx = 1

            ' Filter and Connection_Side index the tables as they are, without the minus one
            ' applied to mdIdx and CoilType.
            MELREMEX_MODELDESCR = MELREMEX_CRS_MODELDESCR(0, TypeIdx, mdIdx - 1, CoilType - 1, Fil_idx, Side_idx)
            MELREMEX_MODEL = MELREMEX_CRS_MODELS(TypeIdx, mdIdx - 1, CoilType - 1, Fil_idx, Side_idx)

        End If


        If IS_CRSL() Or (IS_CRSL_ECM()) Then

            Fil_idx = inp(PUBLIC_DEFS.ActualPos).Filter
            Side_idx = inp(PUBLIC_DEFS.ActualPos).Connection_Side


            If IS_CRSL() Then TypeIdx = 0 Else TypeIdx = 1

            MELREMEX_MODELDESCR = MELREMEX_CRSL_MODELDESCR(0, TypeIdx, mdIdx - 1, CoilType - 1, Fil_idx, Side_idx)
            MELREMEX_MODEL = MELREMEX_CRSL_MODELS(TypeIdx, mdIdx - 1, CoilType - 1, Fil_idx, Side_idx)

        End If


        If IS_CVP() Or (IS_CVP_ECM()) Then


            ' IIf evaluates both arms and returns Object, which is converted to Integer on
            ' assignment.
            TypeIdx = IIf(IS_CVP(), 0, 1)


            ' Esecuz is a bit set. Each option test masks it with one option's code, and any
            ' nonzero result counts as True.
            Dim EseCode As Integer = inp(PUBLIC_DEFS.ActualPos).Esecuz
            Dim Rem_Cont_Idx As Integer = 0
            ' The order of these tests matters. When both the remote control and MB board bits are
            ' set, the second test runs last, so Rem_Cont_Idx ends at 2, not 1.
            If (EseCode And CVP_CodeOf(CVP_indexof_RemoteControl)) Then Rem_Cont_Idx = 1
            If (EseCode And CVP_CodeOf(CVP_indexof_MBelectronicBoard)) Then Rem_Cont_Idx = 2

            Dim El_Heater_idx As Integer = IIf(EseCode And CVP_CodeOf(CVP_indexof_ElectricHeater), 1, 0)

            Dim Valve_Idx As Integer = 0
            ' In the same way the three-way valve overrides the two-way one, giving 0 for no
            ' valve, 1 for two-way and 2 for three-way.
            If (EseCode And CVP_CodeOf(CVP_indexof_TwoWayValve)) Then Valve_Idx = 1
            If (EseCode And CVP_CodeOf(CVP_indexof_ThreeWayValve)) Then Valve_Idx = 2


            ' CVP tables are indexed by valve, control and heater choices instead of CoilType and
            ' filter.
            MELREMEX_MODELDESCR = MELREMEX_CVP_MODELDESCR(0, TypeIdx, mdIdx - 1, Valve_Idx, Rem_Cont_Idx, El_Heater_idx)
            MELREMEX_MODEL = MELREMEX_CVP_MODELS(TypeIdx, mdIdx - 1, Valve_Idx, Rem_Cont_Idx, El_Heater_idx)

        End If


        If IS_CCN() Or (IS_CCN_ECM()) Then

            Fil_idx = inp(PUBLIC_DEFS.ActualPos).Filter
            Side_idx = inp(PUBLIC_DEFS.ActualPos).Connection_Side


            If IS_CCN() Then TypeIdx = 0 Else TypeIdx = 1


            ' Altezza e speed range
            Dim Hidx = inp(PUBLIC_DEFS.ActualPos).Height
            ' Height and SpeedRange add two dimensions, used only by the CCN tables, between the
            ' filter and connection side indexes.
            Dim Sidx = inp(PUBLIC_DEFS.ActualPos).SpeedRange


            MELREMEX_MODELDESCR = MELREMEX_CCN_MODELDESCR(0, TypeIdx, mdIdx - 1, CoilType - 1, Fil_idx, Hidx, Sidx, Side_idx)
            MELREMEX_MODEL = MELREMEX_CCN_MODELS(TypeIdx, mdIdx - 1, CoilType - 1, Fil_idx, Hidx, Sidx, Side_idx)

        End If


        If IS_SK() Or (IS_SKECM()) Then
            Dim idx As Integer = IIf(IS_SK(), 0, 1)

            Dim MB_idx As Integer = inp(PUBLIC_DEFS.ActualPos).SK_Version_MB
            Dim El_idx As Integer = inp(PUBLIC_DEFS.ActualPos).SK_Version_Eectric_Res

            ' Position in this list is the language slot of the SK description table: EN 0, IT 1,
            ' FR 2, GE 3, RU 4. Array.IndexOf compares with Equals, so this match is
            ' case-sensitive, unlike the = tests under Option Compare Text.
            Dim names() As String = {"EN", "IT", "FR", "GE", "RU"}
            Dim lang As String = PUBLIC_DEFS.Lang_Name_Code
            Dim index As Integer = Array.IndexOf(names, lang)

            ' Any code not in the list, including one that differs only in case, falls back to
            ' slot 0.
            If (index < 0) Then
                index = 0
            End If

            ' Unlike every other family, mdIdx is passed here without subtracting 1, and the
            ' standard/ECM index idx comes after the coil index instead of first.
            MELREMEX_MODELDESCR = MELREMEX_SK_MODELDESCR(index, mdIdx, CoilType - 1, idx, MB_idx, El_idx)
            MELREMEX_MODEL = MELREMEX_SK_MODELS(mdIdx, CoilType - 1, idx, MB_idx, El_idx)

        End If


        ' Same language lookup as SK, but SKJ has one table with no standard/ECM split, and it
        ' uses mdIdx - 1.
        If IS_SKJECM() Then
            Dim MB_idx As Integer = inp(PUBLIC_DEFS.ActualPos).SK_Version_MB
            Dim El_idx As Integer = inp(PUBLIC_DEFS.ActualPos).SK_Version_Eectric_Res

            Dim names() As String = {"EN", "IT", "FR", "GE", "RU"}
            Dim lang As String = PUBLIC_DEFS.Lang_Name_Code
            Dim index As Integer = Array.IndexOf(names, lang)

            If (index < 0) Then
                index = 0
            End If

            MELREMEX_MODELDESCR = MELREMEX_SKJ_MODELDESCR(index, mdIdx - 1, CoilType - 1, MB_idx, El_idx)
            MELREMEX_MODEL = MELREMEX_SKJ_MODELS(mdIdx - 1, CoilType - 1, MB_idx, El_idx)


        End If

        If IS_MTL() Then

            ' MTL and MTL_ECM each have their own tables, indexed only by model, coil and
            ' connection side, so the filter plays no part.
            Side_idx = inp(PUBLIC_DEFS.ActualPos).Connection_Side
            MELREMEX_MODELDESCR = MELREMEX_MT_MODELDESCR(0, mdIdx - 1, CoilType - 1, Side_idx)
            MELREMEX_MODEL = MELREMEX_MT_MODELS(mdIdx - 1, CoilType - 1, Side_idx)

        End If


        If IS_MTL_ECM() Then

            Side_idx = inp(PUBLIC_DEFS.ActualPos).Connection_Side
            MELREMEX_MODELDESCR = MELREMEX_MTLECM_MODELDESCR(0, mdIdx - 1, CoilType - 1, Side_idx)
            MELREMEX_MODEL = MELREMEX_MTLECM_MODELS(mdIdx - 1, CoilType - 1, Side_idx)

        End If

        If IS_CRC() Or (IS_CRC_ECM()) Then

            ' Esecuz is shifted by 1 and Filter by 2 to reach 0-based indexes, so Esecuz must be
            ' at least 1 and Filter at least 2. For example, Filter 2 gives index 0, while Filter
            ' 1 gives -1 and raises IndexOutOfRangeException.
            Dim Esecuz_idx As Integer = inp(PUBLIC_DEFS.ActualPos).Esecuz - 1
            Fil_idx = inp(PUBLIC_DEFS.ActualPos).Filter - 2
            Side_idx = inp(PUBLIC_DEFS.ActualPos).Connection_Side
            Dim SR_idx As Integer = inp(PUBLIC_DEFS.ActualPos).SpeedRange


            ' The two CRC variants have separate tables, so Esecuz_idx takes the leading dimension
            ' where other families put a standard/ECM index.
            If IS_CRC() Then
                MELREMEX_MODELDESCR = MELREMEX_CRC_MODELDESCR(0, Esecuz_idx, mdIdx - 1, CoilType - 1, Fil_idx, Side_idx, SR_idx)
                MELREMEX_MODEL = MELREMEX_CRC_MODELS(Esecuz_idx, mdIdx - 1, CoilType - 1, Fil_idx, Side_idx, SR_idx)
            End If

            ' The CRC_ECM tables are indexed without the speed range.
            If IS_CRC_ECM() Then
                MELREMEX_MODELDESCR = MELREMEX_CRC_ECM_MODELDESCR(0, Esecuz_idx, mdIdx - 1, CoilType - 1, Fil_idx, Side_idx)
                MELREMEX_MODEL = MELREMEX_CRC_ECM_MODELS(Esecuz_idx, mdIdx - 1, CoilType - 1, Fil_idx, Side_idx)
            End If

        End If


    End Sub


    ''' <summary>
    ''' The family tests run as If/ElseIf in a fixed order, so the first one that holds wins,
    ''' whereas in MELREMEX_MODEL_AND_MODELDESCR the last one wins. Call this before reading
    ''' MELREMEX_XLS_SHEET_NAME or any Table_Col value, because those are only meaningful for the
    ''' family tested in the latest call.
    ''' </summary>
    Public Sub MELREMEX_XLSX_ACC_SHEET_PARMS()

        ' Every column letter is cleared first, so a family that has no such column leaves it
        ' empty. MELREMEX_Col_ITALIAN, MELREMEX_START_COL and MELREMEX_END_COL are not cleared, so
        ' when no family matches they keep the values from the previous call.
        MELREMEX_XLS_SHEET_NAME = ""
        MELREMEX_Col_MAG_CODE_ELLELIA = ""
        MELREMEX_Col_ALFA_SIGLA_ELLELIA = ""
        MELREMEX_Col_ALFA_SIGLA_MELREMEX = ""
        MELREMEX_Col_DESCR = ""
        MELREMEX_Col_Price = ""
        MELREMEX_Col_VERSION = ""
        MELREMEX_Col_MOTOR = ""
        MELREMEX_Col_SIZE1 = ""
        MELREMEX_Col_SIZE2 = ""
        MELREMEX_Col_PIPE = ""
        MELREMEX_Col_CONNECTION_SIDE = ""
        MELREMEX_Col_ACC_NUM = ""

        If IS_CVP() Or IS_CVP_ECM() Then

            MELREMEX_XLS_SHEET_NAME = "WFx_Acc"
            MELREMEX_Col_MAG_CODE_ELLELIA = "B"
            MELREMEX_Col_ALFA_SIGLA_ELLELIA = "C"
            MELREMEX_Col_ALFA_SIGLA_MELREMEX = "D"
            MELREMEX_Col_DESCR = "E"
            MELREMEX_Col_Price = "F"
            MELREMEX_Col_VERSION = "G"
            MELREMEX_Col_MOTOR = "H"
            MELREMEX_Col_SIZE1 = "I"
            MELREMEX_Col_SIZE2 = "J"
            MELREMEX_Col_ACC_NUM = "K"
            MELREMEX_Col_ITALIAN = "L"
            ' For CVP the table ends at K, just before the Italian column, so the language
            ' description columns lie past the end column.
            MELREMEX_END_COL = "K"

            MELREMEX_START_COL = "B"


        ElseIf IS_CCN() Or IS_CCN_ECM() Then

            MELREMEX_XLS_SHEET_NAME = "CFAx_Acc"
            MELREMEX_Col_MAG_CODE_ELLELIA = "A"
            MELREMEX_Col_ALFA_SIGLA_ELLELIA = "B"
            MELREMEX_Col_ALFA_SIGLA_MELREMEX = "C"
            MELREMEX_Col_DESCR = "D"
            MELREMEX_Col_Price = "E"
            MELREMEX_Col_MOTOR = "G"
            ' VERSION reuses the motor column, so both offsets come out equal.
            MELREMEX_Col_VERSION = MELREMEX_Col_MOTOR
            MELREMEX_Col_SIZE1 = "H"
            MELREMEX_Col_SIZE2 = "I"
            MELREMEX_Col_PIPE = "J"
            MELREMEX_Col_ACC_NUM = "K"
            MELREMEX_Col_ITALIAN = "L"
            MELREMEX_END_COL = "K"

            MELREMEX_START_COL = "A"

        ElseIf IS_SK() Or (IS_SKECM()) Then

            MELREMEX_XLS_SHEET_NAME = "CWx_ctrl_MB"
            MELREMEX_Col_MAG_CODE_ELLELIA = "A"
            MELREMEX_Col_ALFA_SIGLA_ELLELIA = "C"
            MELREMEX_Col_ALFA_SIGLA_MELREMEX = "D"
            MELREMEX_Col_DESCR = "E"
            MELREMEX_Col_Price = "F"
            MELREMEX_Col_VERSION = "G"
            MELREMEX_Col_MOTOR = "H"
            MELREMEX_Col_SIZE1 = "I"
            MELREMEX_Col_SIZE2 = "J"
            MELREMEX_Col_PIPE = "K"
            MELREMEX_Col_ACC_NUM = "L"
            MELREMEX_Col_ITALIAN = "N"
            MELREMEX_END_COL = "L"

            MELREMEX_START_COL = "A"

        ElseIf IS_SKJECM() Then

            MELREMEX_XLS_SHEET_NAME = "CWJ_ACC"
            MELREMEX_Col_MAG_CODE_ELLELIA = "C"
            MELREMEX_Col_ALFA_SIGLA_ELLELIA = "A"
            MELREMEX_Col_ALFA_SIGLA_MELREMEX = "B"
            MELREMEX_Col_DESCR = "J"
            MELREMEX_Col_Price = "D"
            MELREMEX_Col_VERSION = "E"
            ' This sheet has no motor column, so the letter is set empty again explicitly.
            MELREMEX_Col_MOTOR = ""
            MELREMEX_Col_SIZE1 = "F"
            MELREMEX_Col_SIZE2 = "G"
            MELREMEX_Col_PIPE = "H"
            MELREMEX_Col_ACC_NUM = "I"
            MELREMEX_Col_ITALIAN = "K"
            MELREMEX_END_COL = "J"

            MELREMEX_START_COL = "A"

        ElseIf IS_CRSO() Or IS_CRS_ECM() Then

            MELREMEX_XLS_SHEET_NAME = "DFx_ctrl"
            MELREMEX_Col_MAG_CODE_ELLELIA = "A"
            MELREMEX_Col_ALFA_SIGLA_ELLELIA = "C"
            MELREMEX_Col_ALFA_SIGLA_MELREMEX = "D"
            MELREMEX_Col_DESCR = "E"
            MELREMEX_Col_Price = "F"
            ' VERSION and MOTOR both read column I, so their offsets are equal.
            MELREMEX_Col_VERSION = "I"
            MELREMEX_Col_MOTOR = "I"
            MELREMEX_Col_SIZE1 = "J"
            MELREMEX_Col_SIZE2 = "K"
            MELREMEX_Col_PIPE = "L"
            MELREMEX_Col_ACC_NUM = "M"
            MELREMEX_Col_ITALIAN = "N"
            MELREMEX_END_COL = "M"

            MELREMEX_START_COL = "A"

        ElseIf IS_CRSL() Or IS_CRSL_ECM() Then

            MELREMEX_XLS_SHEET_NAME = "DFxL_acc"
            MELREMEX_Col_MAG_CODE_ELLELIA = "D"
            MELREMEX_Col_ALFA_SIGLA_ELLELIA = "C"
            ' One column holds both the ELLELIA and the MELREMEX sigla.
            MELREMEX_Col_ALFA_SIGLA_MELREMEX = "C"
            MELREMEX_Col_DESCR = "B"
            MELREMEX_Col_Price = "E"
            MELREMEX_Col_VERSION = "F"
            ' As on the DFx sheet, VERSION and MOTOR share one column, here F.
            MELREMEX_Col_MOTOR = "F"
            MELREMEX_Col_SIZE1 = "G"
            MELREMEX_Col_SIZE2 = "H"
            MELREMEX_Col_PIPE = "I"
            MELREMEX_Col_ACC_NUM = "J"
            MELREMEX_Col_ITALIAN = "K"
            MELREMEX_END_COL = "N"

            ' Connection side sits in the start column itself, so its offset is 0.
            MELREMEX_Col_CONNECTION_SIDE = "A"
            MELREMEX_START_COL = "A"

        ElseIf IS_MTL() Then

            MELREMEX_XLS_SHEET_NAME = "BFS_acc"
            MELREMEX_Col_MAG_CODE_ELLELIA = "A"
            MELREMEX_Col_ALFA_SIGLA_ELLELIA = "B"
            MELREMEX_Col_ALFA_SIGLA_MELREMEX = "C"
            MELREMEX_Col_DESCR = "D"
            MELREMEX_Col_Price = "E"
            MELREMEX_Col_SIZE1 = "F"
            MELREMEX_Col_SIZE2 = "G"
            MELREMEX_Col_ACC_NUM = "H"
            MELREMEX_Col_ITALIAN = "K"


            MELREMEX_Col_VERSION = "I"
            MELREMEX_Col_PIPE = "J"
            MELREMEX_END_COL = "J"
            MELREMEX_START_COL = "A"

        ElseIf IS_MTL_ECM() Then

            MELREMEX_XLS_SHEET_NAME = "BFEL_acc"
            MELREMEX_Col_MAG_CODE_ELLELIA = "A"
            ' This sheet has no ELLELIA sigla column, so it stays empty.
            MELREMEX_Col_ALFA_SIGLA_ELLELIA = ""
            MELREMEX_Col_ALFA_SIGLA_MELREMEX = "B"
            MELREMEX_Col_DESCR = "I"
            MELREMEX_Col_Price = "C"
            MELREMEX_Col_SIZE1 = "D"
            MELREMEX_Col_SIZE2 = "E"
            MELREMEX_Col_ACC_NUM = "G"
            MELREMEX_Col_ITALIAN = "J"
            MELREMEX_Col_VERSION = "H"

            ' PIPE is the only column between SIZE2 and ACC_NUM on this sheet.
            MELREMEX_Col_PIPE = "F"
            MELREMEX_END_COL = "I"
            MELREMEX_START_COL = "A"

        ElseIf IS_CRC() Or (IS_CRC_ECM()) Then

            MELREMEX_XLS_SHEET_NAME = "FxAx_Acc_mounted"
            MELREMEX_Col_MAG_CODE_ELLELIA = "A"
            MELREMEX_Col_ALFA_SIGLA_ELLELIA = "C"
            MELREMEX_Col_ALFA_SIGLA_MELREMEX = "D"
            MELREMEX_Col_DESCR = "E"
            MELREMEX_Col_Price = "F"
            MELREMEX_Col_PIPE = "H"
            ' Connection side is column N. Numbering A as 1 with start A, its offset is 14 - 1 =
            ' 13.
            MELREMEX_Col_CONNECTION_SIDE = "N"
            MELREMEX_Col_SIZE1 = "I"
            MELREMEX_Col_SIZE2 = "J"
            MELREMEX_Col_VERSION = "K"
            MELREMEX_Col_MOTOR = "L"
            MELREMEX_Col_ACC_NUM = "M"
            MELREMEX_Col_ITALIAN = "O"
            MELREMEX_END_COL = "N"

            MELREMEX_START_COL = "A"

        End If


        ' Each column letter becomes an offset from MELREMEX_START_COL, so the start column itself
        ' maps to 0. For example, if letters are numbered A=1, B=2 and so on, the CVP price column
        ' F gives 6 - 2 = 4.
        Dim StartIdx As Short = Col_Idx_Base1(MELREMEX_START_COL)

        Table_Col_MAG_CODE_ELLELIA = Col_Idx_Base1(MELREMEX_Col_MAG_CODE_ELLELIA) - StartIdx
        Table_Col_ALFA_SIGLA_ELLELIA = Col_Idx_Base1(MELREMEX_Col_ALFA_SIGLA_ELLELIA) - StartIdx
        Table_Col_ALFA_SIGLA_MELREMEX = Col_Idx_Base1(MELREMEX_Col_ALFA_SIGLA_MELREMEX) - StartIdx
        Table_Col_DESCR = Col_Idx_Base1(MELREMEX_Col_DESCR) - StartIdx
        ' Held in a local, not a module field, because it is only used to derive the description
        ' offset below.
        Dim Table_Col_ITALIAN As Short = Col_Idx_Base1(MELREMEX_Col_ITALIAN) - StartIdx
        ' The language picks the description column. IT reads the Italian column, and FR, GE and
        ' RU read the one, two and three columns after it, so those four columns must sit side by
        ' side in that order on every sheet. Any other code, EN included, keeps the column in
        ' MELREMEX_Col_DESCR. Under Option Compare Text these tests ignore case.
        If Lang_Name_Code = "IT" Then Table_Col_DESCR = Table_Col_ITALIAN
        ' Example for CVP, numbering A as 1: the Italian column L gives 12 - 2 = 10, so FR reads
        ' offset 11, GE 12 and RU 13.
        If Lang_Name_Code = "FR" Then Table_Col_DESCR = Table_Col_ITALIAN + 1
        If Lang_Name_Code = "GE" Then Table_Col_DESCR = Table_Col_ITALIAN + 2
        If Lang_Name_Code = "RU" Then Table_Col_DESCR = Table_Col_ITALIAN + 3

        ' These offsets do not depend on the language; only the description offset above does.
        Table_Col_Price = Col_Idx_Base1(MELREMEX_Col_Price) - StartIdx
        Table_Col_VERSION = Col_Idx_Base1(MELREMEX_Col_VERSION) - StartIdx
        Table_Col_MOTOR = Col_Idx_Base1(MELREMEX_Col_MOTOR) - StartIdx
        Table_Col_SIZE1 = Col_Idx_Base1(MELREMEX_Col_SIZE1) - StartIdx
        Table_Col_SIZE2 = Col_Idx_Base1(MELREMEX_Col_SIZE2) - StartIdx
        Table_Col_PIPE = Col_Idx_Base1(MELREMEX_Col_PIPE) - StartIdx
        ' Only the CRSL and CRC branches set a connection side letter. For every other family it
        ' keeps the empty value from the clearing at the top.
        Table_Col_CONNECTION_SIDE = Col_Idx_Base1(MELREMEX_Col_CONNECTION_SIDE) - StartIdx
        Table_Col_ACC_NUM = Col_Idx_Base1(MELREMEX_Col_ACC_NUM) - StartIdx

    End Sub

#End Region


End Module
