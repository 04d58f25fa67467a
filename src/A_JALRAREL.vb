''' <summary>
''' Holds the spreadsheet layout and the chosen model code and description for one product family's
''' accessory data, all in Public module fields that callers read after each call. The family tests
''' (IS_CRC, IS_CVP, IS_SK and the like) drive both procedures. JALRAREL_MODEL_AND_MODELDESCR fills
''' JALRAREL_MODEL and JALRAREL_MODELDESCR from per-family lookup arrays, indexed by mdIdx, CoilType
''' and the current input's Esecuz. JALRAREL_XLSX_ACC_SHEET_PARMS picks the accessory sheet name and
''' its column letters, then turns the letters into offsets counted from JALRAREL_START_COL.
''' </summary>
Module A_JALRAREL
    ''' <summary>
    ''' Each JALRAREL_Col_ field holds a column letter on the current family's accessory sheet, or
    ''' "" when that sheet has no such column; JALRAREL_XLSX_ACC_SHEET_PARMS fills them.
    ''' </summary>
    Public JALRAREL_XLS_SHEET_NAME As String
    Public JALRAREL_Col_MAG_CODE_ELLELIA As String
    Public JALRAREL_Col_ALFA_SIGLA_ELLELIA As String
    Public JALRAREL_Col_ALFA_SIGLA_JALRAREL As String
    Public JALRAREL_Col_DESCR As String
    Public JALRAREL_Col_Price As String
    Public JALRAREL_Col_VERSION As String
    Public JALRAREL_Col_MOTOR As String
    Public JALRAREL_Col_SIZE1 As String
    Public JALRAREL_Col_SIZE2 As String
    Public JALRAREL_Col_PIPE As String
    Public JALRAREL_Col_CONNECTION_SIDE As String
    Public JALRAREL_Col_ALARM As String
    Public JALRAREL_Col_ACC_NUM As String
    Public JALRAREL_Col_ITALIAN As String

    ''' <summary>
    ''' JALRAREL_START_COL is "A" for every family handled here, and JALRAREL_END_COL is that
    ''' family's last mapped letter, so together they bound the column span; the row bounds are not
    ''' assigned in this module.
    ''' </summary>
    Public JALRAREL_START_COL As String
    Public JALRAREL_END_COL As String
    Public JALRAREL_START_ROW As Integer
    Public JALRAREL_END_ROW As Integer

    ''' <summary>
    ''' Offset of the JALRAREL code column from JALRAREL_START_COL, set at the end of
    ''' JALRAREL_XLSX_ACC_SHEET_PARMS; for CRC it is the index of "K" minus the index of "A".
    ''' </summary>
    Public Table_Col_ALFA_SIGLA_JALRAREL As Integer


    '---------------------------------------------------------------------------
    'definizione dei file CODICI da leggere
    Public XLSX_JALRAREL_File_Stream As IO.FileStream
    Public JALRAREL_XLSX_document As DocumentFormat.OpenXml.Packaging.SpreadsheetDocument
    Public JALRAREL_Workbook_Part As DocumentFormat.OpenXml.Packaging.WorkbookPart
 
    '---------------------------------------------------------------------
    Public JALRAREL_MODEL As String
    Public JALRAREL_MODELDESCR As String
    ''' <summary>
    ''' The family blocks are separate Ifs, not ElseIf, so a later matching block overwrites an
    ''' earlier one, and when no family matches both results keep whatever they held before the
    ''' call.
    ''' </summary>
    Sub JALRAREL_MODEL_AND_MODELDESCR()
        Dim idx_config As Integer


        ' The first index is 0 for the base family and 1 for its ECM variant; mdIdx and CoilType
        ' are read as 1-based and shifted down by one, so mdIdx = 3 and CoilType = 1 select
        ' [class, 2, 0].
        If (IS_CRSL() Or IS_CRSL_ECM()) Then
            JALRAREL_MODELDESCR = JALRAREL_CRSL_MODELDESCR(IIf(IS_CRSL(), 0, 1), mdIdx - 1, CoilType - 1)
            JALRAREL_MODEL = JALRAREL_CRSL_MODELS(IIf(IS_CRSL(), 0, 1), mdIdx - 1, CoilType - 1)
        End If


        If (IS_MTL_ECM() Or IS_MTL()) Then
            JALRAREL_MODELDESCR = JALRAREL_MT_MODELDESCR(IIf(IS_MTL(), 0, 1), mdIdx - 1, CoilType - 1)
            JALRAREL_MODEL = JALRAREL_MT_MODELS(IIf(IS_MTL(), 0, 1), mdIdx - 1, CoilType - 1)

        End If

        If (IS_CVP() Or IS_CVP_ECM()) Then
            Dim _idx_class As Integer = IIf(IS_CVP(), 0, 1)
            ' For CVP, Esecuz is read as a set of bit flags, each tested by And against the mask
            ' from CVP_CodeOf; a non-zero result counts as True.
            Dim _Code As Integer = inp(ActualPos).Esecuz
            Dim _idx_RemoteControl As Integer
            _idx_RemoteControl = 0
            If (_Code And CVP_CodeOf(CVP_indexof_RemoteControl)) Then _idx_RemoteControl = 1
            ' Test order matters: if both the remote-control and the electronic-board bits are
            ' set, the index ends at 2, not 1.
            If (_Code And CVP_CodeOf(CVP_indexof_MBelectronicBoard)) Then _idx_RemoteControl = 2


            Dim _idx_Electric As Integer
            _idx_Electric = IIf(_Code And CVP_CodeOf(CVP_indexof_ElectricHeater), 1, 0)

            Dim _idx_Valve As Integer
            _idx_Valve = 0
            If (_Code And CVP_CodeOf(CVP_indexof_TwoWayValve)) Then _idx_Valve = 1
            ' As above, a set three-way bit overrides the two-way bit, giving index 2.
            If (_Code And CVP_CodeOf(CVP_indexof_ThreeWayValve)) Then _idx_Valve = 2

            ' The description array has one more leading dimension than the model array, always
            ' indexed with 0 here.
            JALRAREL_MODELDESCR = JALRAREL_CVP_MODELDESCR(0, _idx_class, mdIdx - 1, _idx_Valve, _idx_RemoteControl, _idx_Electric)
            JALRAREL_MODEL = JALRAREL_CVP_MODELS(_idx_class, mdIdx - 1, _idx_Valve, _idx_RemoteControl, _idx_Electric)
        End If

        If (IS_CCN()) Then
            JALRAREL_MODELDESCR = JALRAREL_CCN_MODELDESCR(mdIdx - 1, CoilType - 1)
            JALRAREL_MODEL = JALRAREL_CCN_MODELS(mdIdx - 1, CoilType - 1)
        End If

        If (IS_CCN_ECM()) Then
            JALRAREL_MODELDESCR = JALRAREL_CCN_ECM_MODELDESCR(mdIdx - 1, CoilType - 1)
            JALRAREL_MODEL = JALRAREL_CCN_ECM_MODELS(mdIdx - 1, CoilType - 1)

        End If

        If (IS_CRC() Or IS_CRC_ECM()) Then
            ' For CRC, Esecuz is a plain 1-based configuration number, not a bit set, so Esecuz =
            ' 2 selects configuration index 1.
            idx_config = inp(ActualPos).Esecuz - 1

            If (IS_CRC()) Then
                JALRAREL_MODELDESCR = JALRAREL_CRC_MODELDESCR(idx_config, mdIdx - 1, CoilType - 1)
                JALRAREL_MODEL = JALRAREL_CRC_MODELS(idx_config, mdIdx - 1, CoilType - 1)
            End If
            If (IS_CRC_ECM()) Then
                JALRAREL_MODELDESCR = JALRAREL_CRC_ECM_MODELDESCR(idx_config, mdIdx - 1, CoilType - 1)
                JALRAREL_MODEL = JALRAREL_CRC_ECM_MODELS(idx_config, mdIdx - 1, CoilType - 1)
            End If

        End If


        If (IS_SK() Or IS_SKECM()) Then
            idx_config = inp(ActualPos).Esecuz - 1

            Dim idx_class As Integer = IIf(IS_SK(), 0, 1)
            ' Unlike the other families, mdIdx is used here without subtracting 1, and the index
            ' order is model, coil, configuration, then class.
            JALRAREL_MODELDESCR = JALRAREL_SK_MODELDESCR(mdIdx, CoilType - 1, idx_config, idx_class)
            JALRAREL_MODEL = JALRAREL_SK_MODELS(mdIdx, CoilType - 1, idx_config, idx_class)
        End If

        If (IS_SKJECM()) Then
            ' Esecuz minus 1 becomes the last index of the SKJ arrays.
            Dim idx_right As Integer = inp(ActualPos).Esecuz - 1
            JALRAREL_MODELDESCR = JALRAREL_SKJ_MODELDESCR(mdIdx - 1, CoilType - 1, idx_right)
            JALRAREL_MODEL = JALRAREL_SKJ_MODELS(mdIdx - 1, CoilType - 1, idx_right)
        End If
    End Sub

    ''' <summary>
    '''  setta le colonne e il nome del foglio excell dove leggere gli ACCESSORI
    ''' </summary>
    Sub JALRAREL_XLSX_ACC_SHEET_PARMS()

        ' Every column is cleared first so that columns a family does not set cannot keep another
        ' family's letters. JALRAREL_Col_ITALIAN, START_COL and END_COL are not cleared here. If no
        ' family matches, START_COL and END_COL keep their earlier values.
        JALRAREL_XLS_SHEET_NAME = ""
        JALRAREL_Col_MAG_CODE_ELLELIA = ""
        JALRAREL_Col_ALFA_SIGLA_ELLELIA = ""
        JALRAREL_Col_ALFA_SIGLA_JALRAREL = ""
        JALRAREL_Col_DESCR = ""

        JALRAREL_Col_Price = ""
        JALRAREL_Col_VERSION = ""
        JALRAREL_Col_MOTOR = ""
        JALRAREL_Col_SIZE1 = ""
        JALRAREL_Col_SIZE2 = ""
        JALRAREL_Col_PIPE = ""
        JALRAREL_Col_CONNECTION_SIDE = ""

        JALRAREL_Col_ALARM = ""
        JALRAREL_Col_ACC_NUM = ""

        ' The ElseIf chain means only the first matching family, in the order CRC, CCN, CVP, SK,
        ' SKJ, CRSL, MTL, sets the layout.
        If (IS_CRC() Or IS_CRC_ECM()) Then

            If (IS_CRC()) Then
                JALRAREL_XLS_SHEET_NAME = "ACC_YFCN(CRC)"
            End If
            If (IS_CRC_ECM()) Then
                JALRAREL_XLS_SHEET_NAME = "ACC_YFCN-ECM(CRC)"
            End If


            JALRAREL_Col_ALFA_SIGLA_JALRAREL = "K"
            JALRAREL_Col_MAG_CODE_ELLELIA = "L"
            JALRAREL_Col_DESCR = "M"
            JALRAREL_Col_Price = "N"

            JALRAREL_Col_SIZE1 = "B"
            JALRAREL_Col_SIZE2 = "J"

            JALRAREL_Col_ACC_NUM = "O"
            JALRAREL_Col_VERSION = "A"
            JALRAREL_Col_PIPE = "P"
            JALRAREL_Col_ALARM = "Q"

            JALRAREL_END_COL = "Q"

            JALRAREL_START_COL = "A"

        ElseIf (IS_CCN() Or IS_CCN_ECM()) Then


            If (IS_CCN()) Then
                JALRAREL_XLS_SHEET_NAME = "ACC_YFCC(CCN)"
            End If
            If (IS_CCN_ECM()) Then
                JALRAREL_XLS_SHEET_NAME = "ACC_YFCC-ECM(CCN)"

            End If


            JALRAREL_Col_ALFA_SIGLA_JALRAREL = "A"

            ' Version and JALRAREL code share column "A" on this sheet, so both offsets come out
            ' equal.
            JALRAREL_Col_VERSION = "A"
            JALRAREL_Col_SIZE1 = "B"
            JALRAREL_Col_SIZE2 = "D"
            JALRAREL_Col_MAG_CODE_ELLELIA = "E"
            JALRAREL_Col_DESCR = "F"
            JALRAREL_Col_Price = "G"
            JALRAREL_Col_ACC_NUM = "H"
            JALRAREL_Col_PIPE = "I"
            JALRAREL_Col_ALARM = "J"
            JALRAREL_END_COL = "J"

            JALRAREL_START_COL = "A"

        ElseIf (IS_CVP() Or IS_CVP_ECM()) Then

            ' Both CVP variants read the same sheet, unlike the other paired families.
            JALRAREL_XLS_SHEET_NAME = "ACC_YHVP(CVP)"

            JALRAREL_Col_MAG_CODE_ELLELIA = "G"

            JALRAREL_Col_ALFA_SIGLA_ELLELIA = ""

            JALRAREL_Col_ALFA_SIGLA_JALRAREL = "F"
            JALRAREL_Col_DESCR = "H"
            JALRAREL_Col_Price = "I"

            JALRAREL_Col_VERSION = "A"

            JALRAREL_Col_MOTOR = "A"

            JALRAREL_Col_SIZE1 = "B"
            JALRAREL_Col_SIZE2 = "E"

            JALRAREL_Col_ACC_NUM = "J"

            ' The CVP and SKJ branches also clear JALRAREL_Col_ITALIAN, which the initial clearing
            ' skips.
            JALRAREL_Col_ITALIAN = ""

            JALRAREL_END_COL = "J"

            JALRAREL_START_COL = "A"


        ElseIf (IS_SK() Or IS_SKECM()) Then
            JALRAREL_XLS_SHEET_NAME = "ACC_YHK(SK)"

            JALRAREL_Col_MAG_CODE_ELLELIA = "J"

            JALRAREL_Col_ALFA_SIGLA_JALRAREL = "I"
            JALRAREL_Col_DESCR = "K"

            JALRAREL_Col_Price = "L"

            JALRAREL_Col_VERSION = "A"

            'size 1 è il coil length e size 2 il coil height table=6
            JALRAREL_Col_SIZE1 = "B"
            JALRAREL_Col_SIZE2 = "H"

            JALRAREL_Col_PIPE = "M"

            JALRAREL_Col_ACC_NUM = "N"
            JALRAREL_Col_ALARM = "O"

            JALRAREL_END_COL = "O"

            JALRAREL_START_COL = "A"

        ElseIf (IS_SKJECM()) Then


            ' The SKJ sheet has no size, motor or alarm columns, so those letters remain "".
            JALRAREL_XLS_SHEET_NAME = "ACC_YHK-ECM(SKJ)"

            JALRAREL_Col_VERSION = "A"

            JALRAREL_Col_ALFA_SIGLA_JALRAREL = "B"
            JALRAREL_Col_MAG_CODE_ELLELIA = "C"
            JALRAREL_Col_DESCR = "D"
            JALRAREL_Col_Price = "E"
            JALRAREL_Col_PIPE = "F"
            JALRAREL_Col_ACC_NUM = "G"
            JALRAREL_END_COL = "G"

            JALRAREL_START_COL = "A"

            JALRAREL_Col_MOTOR = ""
            JALRAREL_Col_SIZE1 = ""

            JALRAREL_Col_SIZE2 = ""

            JALRAREL_Col_ALFA_SIGLA_ELLELIA = ""
            JALRAREL_Col_ITALIAN = ""


        ElseIf (IS_CRSL() Or IS_CRSL_ECM()) Then

            If (IS_CRSL()) Then
                JALRAREL_XLS_SHEET_NAME = "ACC_YHPL(CRS)"
            Else
                JALRAREL_XLS_SHEET_NAME = "ACC_YHPL-ECM(CRS)"
            End If

            JALRAREL_Col_VERSION = "A"
            ' Version and first size share column "A" here and in the MTL branch.
            JALRAREL_Col_SIZE1 = "A"
            JALRAREL_Col_SIZE2 = "G"
            JALRAREL_Col_ALFA_SIGLA_JALRAREL = "H"
            JALRAREL_Col_MAG_CODE_ELLELIA = "I"
            JALRAREL_Col_DESCR = "J"
            JALRAREL_Col_Price = "K"
            JALRAREL_Col_PIPE = "L"
            JALRAREL_Col_ACC_NUM = "M"
            JALRAREL_Col_ALARM = "N"
            JALRAREL_END_COL = "N"

            JALRAREL_START_COL = "A"


        ElseIf (IS_MTL() Or IS_MTL_ECM()) Then

            If (IS_MTL()) Then
                JALRAREL_XLS_SHEET_NAME = "ACC_RFHP-O(MTL)"
            Else
                JALRAREL_XLS_SHEET_NAME = "ACC_RFHPO-ECM(MTL)"
            End If

            JALRAREL_Col_VERSION = "A"
            JALRAREL_Col_SIZE1 = "A"
            JALRAREL_Col_SIZE2 = "G"
            JALRAREL_Col_ALFA_SIGLA_JALRAREL = "H"
            JALRAREL_Col_MAG_CODE_ELLELIA = "I"
            JALRAREL_Col_DESCR = "J"
            JALRAREL_Col_Price = "K"
            JALRAREL_Col_PIPE = "L"
            JALRAREL_Col_ACC_NUM = "M"

            ' MTL maps no alarm column, so JALRAREL_Col_ALARM stays "" and the span ends at "M".
            JALRAREL_END_COL = "M"

            JALRAREL_START_COL = "A"


        End If

        ' Each offset is the column's index minus the start column's index, so with START_COL "A"
        ' the price column "N" of CRC gives the index of "N" minus the index of "A".
        Dim StartColumnIdx As Short = Col_Idx_Base1(JALRAREL_START_COL)

        Table_Col_MAG_CODE_ELLELIA = Col_Idx_Base1(JALRAREL_Col_MAG_CODE_ELLELIA) - StartColumnIdx
        Table_Col_ALFA_SIGLA_JALRAREL = Col_Idx_Base1(JALRAREL_Col_ALFA_SIGLA_JALRAREL) - StartColumnIdx
        Table_Col_DESCR = Col_Idx_Base1(JALRAREL_Col_DESCR) - StartColumnIdx
        Table_Col_Price = Col_Idx_Base1(JALRAREL_Col_Price) - StartColumnIdx
        Table_Col_VERSION = Col_Idx_Base1(JALRAREL_Col_VERSION) - StartColumnIdx
        Table_Col_SIZE1 = Col_Idx_Base1(JALRAREL_Col_SIZE1) - StartColumnIdx
        Table_Col_SIZE2 = Col_Idx_Base1(JALRAREL_Col_SIZE2) - StartColumnIdx
        Table_Col_PIPE = Col_Idx_Base1(JALRAREL_Col_PIPE) - StartColumnIdx
        ' Letters left "" by the current family, such as alarm for CVP and MTL, are still passed
        ' to Col_Idx_Base1, so the resulting offset depends on what it returns for an empty
        ' string.
        Table_Col_ALARM = Col_Idx_Base1(JALRAREL_Col_ALARM) - StartColumnIdx
        Table_Col_ACC_NUM = Col_Idx_Base1(JALRAREL_Col_ACC_NUM) - StartColumnIdx
    End Sub


End Module
