' Holds shared helpers for startup, model naming and reading the options of the current position.
' Option Compare Text makes string comparisons with = and Like case-insensitive throughout.
' InitializeProgramData resets the shared tables, fills NumModel, probes the working disk, loads
' data through PRELIMDEF and writes defaults into position 1. FindModels2 walks sizes and coil
' types, keeps the slots that GiveThisSizeModels approves and builds names through RefineSizeName
' and RefineSizeNameSK. Nearly every routine reads inp(ActualPos) through the IS_ helpers and
' branches on IsUser, so ActualPos and PROG_USER must be set first; results land in shared globals
' rather than return values.
Option Compare Text


Imports SpreadsheetLight
Imports System.Data.OleDb
Imports PELNEDOR.Wtabelle2
Imports System.IO
Imports PELNEDOR.PUBLIC_DEFS
Imports System.ComponentModel
Imports System.Runtime.CompilerServices


Module Utils

    Public objMonitor As New Object        'used to lock object under multithread programming

    ''' <summary>
    ''' Members start at 1, so a variable of this type left at its default 0 matches none of them.
    ''' </summary>
    Public Enum PDF_VIEW              'enum for all representations
        SAVE_AND_VIEW = 1
        SAVE = 2
        PRINT = 3
    End Enum



    ''' <summary>
    ''' Reads ResaMax of the current position and returns True for -1 and -3 only; every other
    ''' value, including 0, gives False.
    ''' </summary>
    Function OnlyOneSize() As Boolean

        If inp(ActualPos).ResaMax = -1 Or inp(ActualPos).ResaMax = -3 Then
            Return True
        End If
        Return False

    End Function


    ''' <summary>
    ''' Maps a coil slot (CoilType) and a Fun value to the column index that CoilClassInXLS reads.
    ''' With ATLAS_PROGRAM_VERSION set, the slot number is returned unchanged; otherwise the series
    ''' of the current position, tested through the IS_ helpers, picks a rule block. A slot or Fun
    ''' value with no rule leaves IDX at its default 0, e.g. slot 2 on the CRT types returns 0.
    ''' GiveThisSizeModels calls it with Fun 2 for the main coil class and Fun 1 for the additional
    ''' one.
    ''' </summary>
    Function GiveXLS_COIL_IDX(FanTyp As Short, Fun As Short, CoilType As Short) As Short
        Dim IDX As Short

        If PUBLIC_DEFS.ATLAS_PROGRAM_VERSION Then
            IDX = CoilType
        Else
            ' Single-coil types: only slot 1 maps, to column 1; every other slot returns 0.
            If IS_CRR() Or IS_CFR() Or IS_CFF_ECM() Or IS_CVP() Or IS_CVP_ECM Or IS_CRR_ECM() Then
                If CoilType = 1 Then IDX = 1

            End If
            ' Example for this block: slot 3 returns 2 with Fun 2 and 3 with Fun 1. Slot 5 reuses
            ' columns 4 and 3, the same columns that slots 2 and 3 read.
            If IS_CRC() Or IS_CRC_ECM() Or IS_CRSO() Or IS_CRS_ECM Or IS_CRSL() Or IS_CRSL_ECM() Or IS_CCN() Or IS_CCN_ECM() Then
                If CoilType = 1 Then IDX = 1
                If CoilType = 2 Then IDX = 4
                If CoilType = 3 And Fun = 2 Then IDX = 2
                If CoilType = 3 And Fun = 1 Then IDX = 3
                If CoilType = 4 And Fun = 2 Then IDX = 5
                If CoilType = 4 And Fun = 1 Then IDX = 6

                If CoilType = 5 And Fun = 2 Then IDX = 4
                If CoilType = 5 And Fun = 1 Then IDX = 3

            End If

            ' Here slots 3 and 4 share column 2 for Fun 2, and slots 5 and 6 share column 5 for
            ' Fun 2, so different slots can read the same coil class.
            If IS_MTL_ECM() Or IS_MTL() Then
                If CoilType = 1 Then IDX = 1
                If CoilType = 2 Then IDX = 4
                If CoilType = 3 And Fun = 2 Then IDX = 2
                If CoilType = 3 And Fun = 1 Then IDX = 3

                If CoilType = 4 And Fun = 2 Then IDX = 2
                If CoilType = 4 And Fun = 1 Then IDX = 6

                If CoilType = 5 And Fun = 2 Then IDX = 5
                If CoilType = 5 And Fun = 1 Then IDX = 3

                If CoilType = 6 And Fun = 2 Then IDX = 5
                If CoilType = 6 And Fun = 1 Then IDX = 6

            End If

            ' Only slots 1 and 3 are mapped for these types; slots 2, 4, 5 and 6 return 0.
            If IS_CRT() Or IS_CRTECM() Then
                If CoilType = 1 Then IDX = 1
                If CoilType = 3 And Fun = 2 Then IDX = 2
                If CoilType = 3 And Fun = 1 Then IDX = 3
            End If
            ' Slot 2 and slots above 4 return 0 for the SK types.
            If IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
                If CoilType = 1 Then IDX = 1
                If CoilType = 3 And Fun = 2 Then IDX = 2
                If CoilType = 3 And Fun = 1 Then IDX = 3
                If CoilType = 4 And Fun = 2 Then IDX = 4
                If CoilType = 4 And Fun = 1 Then IDX = 5
            End If
        End If
        Return IDX
    End Function

    ''' <summary>
    ''' Returns the folder prefix "c:\saboff\" only when FilNam exists there and is at least 100
    ''' bytes long. Otherwise it returns "", so the caller opens the name relative to the current
    ''' directory. A 99-byte file in that folder counts as absent.
    ''' </summary>
    Function PathOfSaboff(ByRef FilNam As String) As String
        Dim PATH As String

        PATH = "c:\saboff\"
        If Dir$(PATH & FilNam, vbNormal) = "" Then
            PATH = ""
        Else
            If FileLen(PATH + FilNam) < 100 Then PATH = ""
        End If
        PathOfSaboff = PATH
    End Function

    ''' <summary>
    ''' Closes FilNum first, so a handle already open on that number does not make FileOpen fail. It
    ''' then opens the file read-only in binary mode with shared access, taking the folder chosen by
    ''' PathOfSaboff.
    ''' </summary>
    Sub OpenFromSaboff(ByRef FilNam As String, ByRef FilNum As Short)
        Dim PATH As String
        PATH = PathOfSaboff(FilNam)
        FileClose(FilNum)
        FileOpen(FilNum, PATH + FilNam, OpenMode.Binary, OpenAccess.Read, OpenShare.Shared)
    End Sub

    ''' <summary>
    ''' Loads the data tables in a fixed sequence: the workbook first, the general price table
    ''' before the user-specific price tables, and OpenFrames last among the shared loads.
    ''' InitializeProgramData calls it after the working disk has been probed and before defaults
    ''' are written.
    ''' </summary>
    Public Sub PRELIMDEF()
        READ_WORKBOOK()
        ReadPersonalizes()
        ReadModels()
        ReadPriceTable()
        ReadExcelLanguages()
        ReadTable()
        Read_DATITEC()
        ReadAccessoryTable()
        OpenFrames()
        If IsUser("MELREMEX") Then
            READ_MELREMEX_PRICES()
        End If
        If IsUser("JALRAREL") Then
            READ_JALRAREL_PRICES()
        End If
    End Sub

    ''' <summary>
    ''' Returns the first size index that FindModels2 loops from. It is 1 normally and 0 when the
    ''' user and fan type allow the extra size at index 0. The ElseIf chain stops at the first
    ''' matching branch, so a user caught by an earlier branch never reaches a later list that names
    ''' it again. Example: in the last branch, FanType 5 with Esecuz 3 returns 0, while Esecuz 2
    ''' returns 1.
    ''' </summary>
    Function GiveFirstMod() As Short
        Dim i As Short
        Dim fant, eser As Short

        fant = inp(ActualPos).FanType
        eser = inp(ActualPos).Esecuz
        i = 1
        If IsUser("FAIR") Then
            If fant = 5 Or fant = 13 Then
                ' In this branch the size at index 0 is offered only when SK_Version_Eectric_Res
                ' is 0.
                If inp(ActualPos).SK_Version_Eectric_Res = 0 Then i = 0
            End If
        ElseIf IsUser("MTA TALTAVIO") Then
            If fant = 5 Or fant = 13 Then
                i = 0
            End If
        ElseIf IsUser("MELREMEX") Then
            If fant = 5 Then
                i = 0
            End If
        ElseIf IsUser("GARREREL RENSALIO OEM FAIR SYTANIX JALRAREL DRAVIRIA GARRINIX SYROTOR MILAZO ZENROBEX") Then
            If fant = 5 Then
                If eser = 1 Or eser = 3 Then
                    i = 0
                End If
            End If
        End If
        Return i
    End Function

    ''' <summary>
    ''' Converts a number typed with a decimal comma to Double. The first comma becomes a point and
    ''' Val parses the result, e.g. "12,5" gives 12.5. Text that does not start with a number yields
    ''' 0. The argument is copied to tempstr first, so the caller's string is left as it was.
    ''' </summary>
    Function DecP(ByRef a As String) As Double

        On Error Resume Next
        Dim i As Short
        Dim tempstr As String
        tempstr = a
        i = InStr(tempstr, ",", CompareMethod.Text)
        If i <> 0 Then
            ' Used as a statement, Mid$ overwrites characters in place; with a one-character
            ' replacement it changes exactly the comma.
            Mid$(tempstr, i) = "."
        End If
        DecP = Val(tempstr)
    End Function

    ''' <summary>
    ''' Does the same comma-to-point swap as DecP but returns text, e.g. "3,75" becomes "3.75". Only
    ''' the first comma is replaced.
    ''' </summary>
    Function DecPoint(ByRef a As String) As String
        Dim i As Short
        Dim tempstr As String
        tempstr = a
        i = InStr(tempstr, ",", CompareMethod.Text)
        If i <> 0 Then Mid$(tempstr, i) = "."
        DecPoint = tempstr
    End Function

    ''' <summary>
    ''' Appends the current FANCOIL_SELECTION_ERROR_CODE as name and number. For example, "No model"
    ''' with a code named N of value 4 becomes "No model / N = 4". A value not defined in
    ''' ERROR_CODES is shown as UNKNOWN. Because f is ByRef, the caller's variable also receives the
    ''' suffix.
    ''' </summary>
    Sub DoMsgBox(ByRef f As String, Optional ByVal X As Short = 30000I)
        Dim a As ERROR_CODES
        a = FANCOIL_SELECTION_ERROR_CODE
        If Not System.Enum.IsDefined(GetType(ERROR_CODES), a) Then a = ERROR_CODES.UNKNOWN
        f += " / " & System.Enum.GetName(GetType(ERROR_CODES), a) & " = " & CStr(a)
        ' In DLL mode nothing is displayed and the text is left in ERROR_MESSAGE. X keeps its
        ' default 30000 when no MsgBox style was passed, and that value selects the plain MsgBox
        ' call.
        If ISDLL Then
            ERROR_MESSAGE = f
        ElseIf X <> 30000 Then
            MsgBox(f, X)               'reports message to user without saving into a global string
        Else
            MsgBox(f)               'reports message to user
        End If

    End Sub


    ''' <summary>
    ''' Writes starting values into the shared defaults and into inp(ActualPos), so ActualPos must
    ''' already point at the position to reset. The Risc group starts from the 2T defaults; the 4T
    ''' and _ATLAS defaults are only stored in their globals here. A few fields differ by user.
    ''' </summary>
    Sub Set_Default_Input()
        DefaultRiscTE2T = 50
        DefaultRiscTE4T = 70
        DefaultRiscTU2T = 40
        DefaultRiscTU4T = 60
        DefaultRiscTS = 20    '30/9
        DefaultRiscTS_ATLAS = 15  '30/9
        DefaultRiscTE_ATLAS = 85
        DefaultRiscTU_ATLAS = 75

        ' DateString gives month-day-year with a four-digit year. The pieces are rearranged into
        ' day-month followed by the last two digits of the year.
        InOff.Dat = Mid(DateString, 4, 2) + "-" + Left(DateString, 2) + "-" + Right(DateString, 2)

        inp(ActualPos).Raff.TS = 27
        ' One user also gets its own values for dBA, Raff.PSI and PowerDat; all other users get
        ' only dBA and dBa_Dat here.
        If IsUser("MELREMEX") Then
            inp(ActualPos).dBA = 35
            inp(ActualPos).dBa_Dat = 0
            inp(ActualPos).Raff.PSI = 2000
            inp(ActualPos).PowerDat = 2
        Else
            inp(ActualPos).dBA = 50
            inp(ActualPos).dBa_Dat = 0
        End If


        inp(ActualPos).UR1 = 48
        inp(ActualPos).TH = 19
        inp(ActualPos).Raff.TE = 7
        inp(ActualPos).Raff.ITU = 12
        inp(ActualPos).Raff.IQW = 500
        inp(ActualPos).Raff.IQWI = 0.139
        inp(ActualPos).Raff.IDPW = 1
        inp(ActualPos).Raff.IDPWI = 10
        inp(ActualPos).Risc.TS = DefaultRiscTS
        inp(ActualPos).Risc.TE = DefaultRiscTE2T
        inp(ActualPos).Risc.ITU = DefaultRiscTU2T
        inp(ActualPos).Risc.IQW = 500
        inp(ActualPos).Risc.IQWI = 0.139
        inp(ActualPos).Risc.IDPW = 1
        inp(ActualPos).Risc.IDPWI = 10
        ' SicPerc, the InOff flags and LRec are shared globals, not per-position fields, so
        ' resetting any position also resets them.
        SicPerc = 0
        InOff.StampoDescr = -1
        InOff.PrintDatiTec = -1
        ' Only for this user are the three print flags set to -1; for others they keep whatever
        ' value they already had.
        If IsUser("GARRINIX") Then
            InOff.StampoCondiz = -1
            InOff.StampoDISE = -1
            InOff.StampoIntestaz = -1
        End If


        LRec = 500

    End Sub

    ''' <summary>
    ''' Assigns fixed page margins and sets UniMis to -1; no file is read.
    ''' </summary>
    Sub ReadParm()
        On Error Resume Next
        TopMarg1 = 5
        TopMarg2 = 2
        LeftMarg = 5
        RightMarg = 2
        BottomMarg = 5
        UniMis = -1

    End Sub


    ''' <summary>
    ''' Copies the Raff inputs of the current position into the shared working globals PR, TS, TE,
    ''' TU, QW and IDPW. PR takes Raff.PS instead of Raff.PR whenever IsSensPower is nonzero.
    ''' </summary>
    Sub SetRaffVar()
        PR = inp(ActualPos).Raff.PR
        If inp(ActualPos).IsSensPower <> 0 Then PR = inp(ActualPos).Raff.PS
        TS = inp(ActualPos).Raff.TS
        TE = inp(ActualPos).Raff.TE
        TU = inp(ActualPos).Raff.ITU
        QW = inp(ActualPos).Raff.IQW
        IDPW = inp(ActualPos).Raff.IDPW
    End Sub
    ''' <summary>
    ''' Does the same copy for the Risc group, but PR always comes from Risc.PS here, with no
    ''' IsSensPower check. Both routines write the same globals, so each call replaces what the
    ''' other one set.
    ''' </summary>
    Sub SetRiscVar()
        PR = inp(ActualPos).Risc.PS
        TS = inp(ActualPos).Risc.TS
        TE = inp(ActualPos).Risc.TE
        TU = inp(ActualPos).Risc.ITU
        QW = inp(ActualPos).Risc.IQW
        IDPW = inp(ActualPos).Risc.IDPW
    End Sub

    Sub WritedParm()
    End Sub


    ''' <summary>
    ''' Decides whether the program runs from a read-only location by trying to create aaa.bas in
    ''' the current directory. In DLL mode the probe is skipped, so isCDROM stays 0 and WORKINGDISK
    ''' stays empty.
    ''' </summary>
    Sub ChekCDROM()
        Dim hDrive, i, j As Short
        Dim ff As String

        isCDROM = 0
        WORKINGDISK = ""
        If ISDLL Then

        Else
            ''''''''''''''TROVA PRESENZA CDROM
            On Error Resume Next
            ' File number 1 is closed first, so the probe cannot fail merely because that number
            ' is still open.
            FileClose(1)
            FileOpen(1, "aaa.bas", OpenMode.Binary, OpenAccess.Write)
            ' A failed create means the current directory cannot be written. isCDROM becomes -1,
            ' WORKINGDISK becomes c:\, and the sub returns before the close and delete because no
            ' file was created.
            If Err.Number <> 0 Then
                isCDROM = -1 '-1 OK CDROM E' DISPON. MANCA PRESENZA FLOPPY
                WORKINGDISK = "c:\"
                Err.Clear()
                Exit Sub
            End If
            ' A writable directory that is not on drive C is treated the same way. The choice of
            ' c:\ is undone when Dir$ on it raises an error or finds no file.
            If UCase(Left(CurDir(), 2)) <> "C:" Then
                isCDROM = -1 '-1 OK CDROM E' DISPON. MANCA PRESENZA FLOPPY
                WORKINGDISK = "c:\"
                ff = Dir$(WORKINGDISK, vbNormal)
                If Err.Number <> 0 Or ff = "" Then
                    isCDROM = 0
                    WORKINGDISK = ""
                    Err.Clear()
                End If
            End If
            ' On Error Resume Next is still in force here, so a failed close or delete is ignored.
            FileClose(1)
            File.Delete("aaa.bas")
        End If
    End Sub

    ''' <summary>
    ''' Runs the full startup sequence. ActualPos is set to 1 before Set_Default_Input writes into
    ''' inp(ActualPos). The NumModel table and ChekCDROM come before PRELIMDEF loads the data
    ''' tables.
    ''' </summary>
    Sub InitializeProgramData()
        Dim i, j, k As Integer

        ReadParm()
        ' Each Exec entry, each inp position and the nested FC, SZ and SP tables are reset, so a
        ' repeated call starts from empty state.
        For i = 0 To UBound(Exec)
            Exec(i).Initialize()
        Next


        ' Assigning Nothing resets each position to its default value.
        For i = 0 To UBound(inp)
            inp(i) = Nothing
        Next

        For i = 0 To UBound(FC)
            FC(i).Initialize()
            For j = 0 To UBound(FC(i).SZ)
                FC(i).SZ(j).Initialize()
                For k = 0 To UBound(FC(i).SZ(j).SP)
                    FC(i).SZ(j).SP(k).Initialize()
                Next
            Next
        Next
        At_prog_start = True
        ' Unless Break_On_All_Errors is set, an error while reading CurDir is ignored. The On
        ' Error GoTo 0 below ends that scope, so later steps raise errors normally.
        If Not Break_On_All_Errors Then
            On Error Resume Next   '7/11/2006
        End If

        If ISDLL Then

        Else
            ModulePath = CurDir()
        End If
        On Error GoTo 0 '7/11/2006
        AnnullaNam = "Cancel"
        OkNam = "OK"
        FontScreenNam = "Screen Font"
        StampaNam = "PRINT"
        InOff.NumOfPositions = 1
        ActualPos = 1
        BKCOL = 7
        On Error GoTo 0   '7/11/2006
        Initialize_AccSelected()
        ' NumModel is indexed by fan type number, not by position, and NumModel(fant) is the last
        ' size index FindModels2 visits for that type. Example: FanType 12 is searched from
        ' GiveFirstMod() to size 7.
        NumModel(1) = 9  'crc
        NumModel(10) = 9  'crc ECM
        NumModel(2) = 7  'crt
        NumModel(8) = 7  'crtecm
        NumModel(3) = 4  'crr
        NumModel(4) = 4  'crsO
        NumModel(9) = 3  'crs ECM
        NumModel(23) = 7  'crsL
        NumModel(24) = 4   'crsL ECM
        NumModel(5) = 6  'sk
        NumModel(6) = 3  'CCN
        NumModel(11) = 3  'CCN_ECM
        NumModel(7) = 4 'CVP 
        NumModel(14) = 4  'CVP_ECM
        NumModel(12) = 7 'MTL
        NumModel(25) = 5 'MTL_ECM
        NumModel(13) = 5  'SK ECM
        NumModel(22) = 2   'SK_j_ECM
        NumModel(15) = 10 'ATLAS
        NumModel(16) = 6  'ATLAS_ECM
        NumModel(17) = 4  'EXPORT
        NumModel(18) = 3  'EXPORT_ECM
        NumModel(19) = 5  'CFR OEM
        NumModel(20) = 5  'CFR_ECM OEM
        NumModel(21) = 4  'CRR_ECM OEM
        ChekCDROM()
        SetProgVersion()
        ArchivRecordLength = 8000
        PRELIMDEF()
        Set_Default_Input()
        Parm.Fase = 0
        Parm.PrecPag = 0
        Parm.NumOfFrames = 0
        AddTo_LOG_MESSAGES("InitializeProgramData=END")

    End Sub

    Public Sub SetProgVersion()
        ' ATTENZIONE: STANDARD A 3 LETTERE !!!!
        'SE SI CAMBIA LUNGHEZZA CAMBIA LA LUNGHEZZA FRASE PRINT() DATI TEC.
        'E ANCHE LA LUNG. FRASE NELLA FUNZ. PRELIMDEF DELLA VAR FCS.WS1  
        InOff.ProgramName = "FCS"

        InOff.ProgramVersion = FCS_GARREREL.VERSION
    End Sub


    ''' <summary>
    ''' Chooses the price column for the current user. One branch also depends on CURRENCY_CODE and
    ''' picks between two columns used by earlier branches: 1 selects one and any other value the
    ''' other. A user matching no key gets PREZZO_SAB, which the last named branch also returns.
    ''' </summary>
    Public Function UserIdx() As PriceIndex
        Dim U_Idx As PriceIndex

        If IsUser("JALRAREL") Then
            U_Idx = PriceIndex.PREZZO_Jalrarel
        ElseIf IsUser("ROCA") Then
            U_Idx = PriceIndex.PREZZO_rensanex
        ElseIf IsUser("FAIR") Then
            U_Idx = PriceIndex.PREZZO_FAIR
        ElseIf IsUser("SYROTOR") Then
            If CURRENCY_CODE = 1 Then
                U_Idx = PriceIndex.PREZZO_rensanex
            Else
                U_Idx = PriceIndex.PREZZO_FAIR
            End If
        ElseIf IsUser("GARREREL") Then
            U_Idx = PriceIndex.PREZZO_SAB
        Else
            U_Idx = PriceIndex.PREZZO_SAB
        End If

        Return U_Idx

    End Function
    ''' <summary>
    ''' Fills the 1-based parallel arrays Texts_Field, LangNamesShown, LangNamesCode and
    ''' Texts_Field_ALT with the languages offered to the current user, in display order, and sets
    ''' NumOfLangNames to their count. Only Texts_Field_ALT is cleared first; the other arrays keep
    ''' old entries past the count, so readers must stop at NumOfLangNames. A user matching no
    ''' branch gets a count of 0.
    ''' </summary>
    Public Sub GiveLangNames()
        Dim l As Short
        Dim i As Integer

        ' Texts_Field_ALT is zeroed from index 1, so every entry that a branch does not set keeps
        ' 0.
        l = UBound(Texts_Field_ALT, 1)
        For i = 1 To l

            Texts_Field_ALT(i) = 0
        Next

        ' Branch order matters. The two users that IsUser also matches against any list containing
        ' OEM are tested before the OEM branch below, so they receive their own lists.
        i = 0

        If IsUser("CYBETEC") Then
            i = i + 1
            Texts_Field(i) = 53     'english
            LangNamesShown(i) = "English"
            LangNamesCode(i) = "EN"
            Texts_Field_ALT(i) = 1
        ElseIf IsUser("SYROTOR") Then
            i = i + 1
            Texts_Field(i) = 65     'german
            LangNamesShown(i) = "German"
            LangNamesCode(i) = "GE"
            Texts_Field_ALT(i) = 3

        ElseIf IsUser("ZENVORO") Then
            i = i + 1
            Texts_Field(i) = 54     'english
            LangNamesShown(i) = "English"
            LangNamesCode(i) = "EN"
            Texts_Field_ALT(i) = 1

            i = i + 1
            Texts_Field(i) = 55     'french
            LangNamesShown(i) = "French"
            LangNamesCode(i) = "FR"
            Texts_Field_ALT(i) = 4

            i = i + 1
            Texts_Field(i) = 56     'german
            LangNamesShown(i) = "German"
            LangNamesCode(i) = "GE"
            Texts_Field_ALT(i) = 3
        ElseIf IsUser("ZENROBEX") Then
            ''''''''''''''''''''''''''''
            'IMPOST OFFERTE+DATITEC+PROPOSAL OFFER
            i = i + 1
            Texts_Field(i) = 58     'italian
            LangNamesShown(i) = "Italian"
            LangNamesCode(i) = "IT"
            Texts_Field_ALT(i) = 2
            i = i + 1
            Texts_Field(i) = 57     'english
            LangNamesShown(i) = "English"
            LangNamesCode(i) = "EN"
            Texts_Field_ALT(i) = 1
            i = i + 1
            Texts_Field(i) = 59     'german
            LangNamesShown(i) = "German"
            LangNamesCode(i) = "GE"
            Texts_Field_ALT(i) = 3
            i = i + 1
            Texts_Field(i) = 60     'french
            LangNamesShown(i) = "French"
            LangNamesCode(i) = "FR"
            Texts_Field_ALT(i) = 4
        ElseIf IsUser("MILAZO") Then
            ''''''''''''''''''''''''''''
            'IMPOST OFFERTE+DATITEC+PROPOSAL OFFER
            i = i + 1
            Texts_Field(i) = 63     'ger
            LangNamesShown(i) = "German"
            LangNamesCode(i) = "GE"
            Texts_Field_ALT(i) = 3
            i = i + 1
            Texts_Field(i) = 62     'italian
            LangNamesShown(i) = "Italian"
            LangNamesCode(i) = "IT"
            Texts_Field_ALT(i) = 2
            i = i + 1
            Texts_Field(i) = 61     'english
            LangNamesShown(i) = "English"
            LangNamesCode(i) = "EN"
            Texts_Field_ALT(i) = 1
            i = i + 1
            Texts_Field(i) = 64     'french
            LangNamesShown(i) = "French"
            LangNamesCode(i) = "FR"
            Texts_Field_ALT(i) = 4
        ElseIf IsUser("RENSALIO OEM") Then
            ''''''''''''''''''''''''''''
            i = i + 1
            Texts_Field(i) = 21     'ITALIAN
            LangNamesShown(i) = "Italian"
            LangNamesCode(i) = "IT"
            Texts_Field_ALT(i) = 2
            i = i + 1
            Texts_Field(i) = 20     'english
            LangNamesShown(i) = "English"
            LangNamesCode(i) = "EN"
            Texts_Field_ALT(i) = 1
            i = i + 1
            Texts_Field(i) = 22     'spanish
            LangNamesShown(i) = "Spanish"
            LangNamesCode(i) = "ES"
            Texts_Field_ALT(i) = 5
            i = i + 1
            Texts_Field(i) = 23     'GERMAN
            LangNamesShown(i) = "German"
            LangNamesCode(i) = "GE"
            Texts_Field_ALT(i) = 3
            i = i + 1
            Texts_Field(i) = 24     'FRENCH
            LangNamesShown(i) = "French"
            LangNamesCode(i) = "FR"
            Texts_Field_ALT(i) = 4
            i = i + 1
            Texts_Field(i) = 25     'Portug
            LangNamesShown(i) = "Portug"
            LangNamesCode(i) = "PO"
            Texts_Field_ALT(i) = 6
            i = i + 1
            Texts_Field(i) = 26     'Russa
            LangNamesShown(i) = "Russian"
            LangNamesCode(i) = "RU"
            Texts_Field_ALT(i) = 1
        ElseIf IsUser("MTA") Then
            ''''''''''''''''''''''''''''
            i = i + 1
            Texts_Field(i) = 48     'italian
            LangNamesShown(i) = "Italian"
            LangNamesCode(i) = "IT"
            Texts_Field_ALT(i) = 2
            i = i + 1
            Texts_Field(i) = 47     'english
            LangNamesShown(i) = "English"
            LangNamesCode(i) = "EN"
            Texts_Field_ALT(i) = 1
            i = i + 1
            Texts_Field(i) = 49     'GERMAN
            LangNamesShown(i) = "German"
            LangNamesCode(i) = "GE"
            Texts_Field_ALT(i) = 3
            i = i + 1
            Texts_Field(i) = 50     'FRENCH
            LangNamesShown(i) = "French"
            LangNamesCode(i) = "FR"
            Texts_Field_ALT(i) = 4
        ElseIf IsUser("FAIR") Then
            ''''''''''''''''''''''''''''
            i = i + 1
            Texts_Field(i) = 27     'FRENCH
            LangNamesShown(i) = "French"
            LangNamesCode(i) = "FR"
            Texts_Field_ALT(i) = 4
            i = i + 1
            Texts_Field(i) = 28     'ENGLISH
            LangNamesShown(i) = "English"
            LangNamesCode(i) = "EN"
            Texts_Field_ALT(i) = 1
            i = i + 1
            Texts_Field(i) = 29     'Portug
            LangNamesShown(i) = "Portug"
            LangNamesCode(i) = "PO"
            Texts_Field_ALT(i) = 6
        ElseIf IsUser("WELNOTIA") Then
            ''''''''''''''''''''''''''''
            i = i + 1
            Texts_Field(i) = 52     'GERMAN   'A'important  because reports print only in Texts_Field(1)
            LangNamesShown(i) = "German"
            LangNamesCode(i) = "GE"
            Texts_Field_ALT(i) = 3
            i = i + 1
            Texts_Field(i) = 51     'ENGLISH
            LangNamesShown(i) = "English"
            LangNamesCode(i) = "EN"
            Texts_Field_ALT(i) = 1
        ElseIf IsUser("QUAVEVEL") Then
            ''''''''''''''''''''''''''''
            i = i + 1
            Texts_Field(i) = 30     'ENGLISH   'A'important  because reports print only in Texts_Field(1)
            LangNamesShown(i) = "English"
            LangNamesCode(i) = "EN"
            Texts_Field_ALT(i) = 1
        ElseIf IsUser("ROCA") Then
            ''''''''''''''''''''''''''''
            i = i + 1
            ' This branch sets no Texts_Field_ALT values, so all of its entries keep the 0 written
            ' above.
            Texts_Field(i) = 5     'spanish
            LangNamesShown(i) = "Spanish"
            LangNamesCode(i) = "ES"
            i = i + 1
            Texts_Field(i) = 6     'portug
            LangNamesShown(i) = "Portug"
            LangNamesCode(i) = "PO"
            i = i + 1
            Texts_Field(i) = 12     'FRENCH
            LangNamesShown(i) = "French"
            LangNamesCode(i) = "FR"
            i = i + 1
            Texts_Field(i) = 11     'ENGLISH
            LangNamesShown(i) = "English"
            LangNamesCode(i) = "EN"
        ElseIf IsUser("SYTANIX") Then
            ''''''''''''''''''''''''''''
            i = i + 1
            Texts_Field(i) = 39     'ENGLISH   'A'important  because reports print only in Texts_Field(1)
            LangNamesShown(i) = "English"
            LangNamesCode(i) = "EN"
            Texts_Field_ALT(i) = 1

            i = i + 1
            Texts_Field(i) = 40     'Italian
            LangNamesShown(i) = "Italian"
            LangNamesCode(i) = "IT"
            Texts_Field_ALT(i) = 2
            i = i + 1
            Texts_Field(i) = 41     'FRENCH
            LangNamesShown(i) = "French"
            LangNamesCode(i) = "FR"
            Texts_Field_ALT(i) = 4
            i = i + 1
            Texts_Field(i) = 42     'SPANISH
            LangNamesShown(i) = "Spanish"
            LangNamesCode(i) = "ES"
            Texts_Field_ALT(i) = 5
            i = i + 1
            Texts_Field(i) = 43     'GERMAN
            LangNamesShown(i) = "German"
            LangNamesCode(i) = "GE"
            Texts_Field_ALT(i) = 3
            i = i + 1
            Texts_Field(i) = 44     'NETHERLAND/DUTCH
            LangNamesShown(i) = "Dutch"
            LangNamesCode(i) = "NL"
            Texts_Field_ALT(i) = 1
        ElseIf IsUser("CARRIER") Then
            ''''''''''''''''''''''''''''
            i = i + 1
            Texts_Field(i) = 66     'english
            LangNamesShown(i) = "English"
            LangNamesCode(i) = "EN"
            Texts_Field_ALT(i) = 1
            i = i + 1
            Texts_Field(i) = 67     'italian
            LangNamesShown(i) = "Italian"
            LangNamesCode(i) = "IT"
            Texts_Field_ALT(i) = 2
            i = i + 1
            Texts_Field(i) = 68     'german
            LangNamesShown(i) = "German"
            LangNamesCode(i) = "GE"
            Texts_Field_ALT(i) = 3
            i = i + 1
            Texts_Field(i) = 69     'french
            LangNamesShown(i) = "French"
            LangNamesCode(i) = "FR"
            Texts_Field_ALT(i) = 4
            i = i + 1
            Texts_Field(i) = 70     'spanish
            LangNamesShown(i) = "Spanish"
            LangNamesCode(i) = "ES"
            Texts_Field_ALT(i) = 5
        ElseIf IsUser("ROVER") Then
            ''''''''''''''''''''''''''''
            i = i + 1
            ' This single-entry branch, like the next one, leaves Texts_Field_ALT at 0.
            Texts_Field(i) = 19     'ENGLISH   'A'important  because reports print only in Texts_Field(1)
            LangNamesShown(i) = "English"
            LangNamesCode(i) = "EN"
        ElseIf IsUser("TALTAVIO") Then
            '''''''''''''''''''''''''''''

            i = i + 1
            Texts_Field(i) = 1      ' previously was  9    'ENGLISH   'A'important  because reports print only in Texts_Field(1)
            LangNamesShown(i) = "English"
            LangNamesCode(i) = "EN"

        ElseIf IsUser("GARREREL") Then

            ' PROGRAM_SUBTYPE "FRANCE" reduces the list to a single entry; any other subtype gets
            ' the full list. Neither path sets Texts_Field_ALT.
            If PROGRAM_SUBTYPE = "FRANCE" Then
                ''''''''''''''''''''''''''''
                'IMPOST OFFERTE+DATITEC+PROPOSAL OFFER
                i = i + 1
                Texts_Field(i) = 4      'FRENCH
                LangNamesShown(i) = "French"
                LangNamesCode(i) = "FR"

            Else
                ''''''''''''''''''''''''''''
                'IMPOST OFFERTE+DATITEC+PROPOSAL OFFER
                'TEXT(2) ITALIAN,TEXT(3) ENGLISHm TEXT(4) GERMAN ,TEXT(5) FRENCH
                i = i + 1
                Texts_Field(i) = 2      'Italian
                LangNamesShown(i) = "Italian"
                LangNamesCode(i) = "IT"

                i = i + 1
                Texts_Field(i) = 1     'English
                LangNamesShown(i) = "English"
                LangNamesCode(i) = "EN"

                i = i + 1
                Texts_Field(i) = 3     'GERMAN
                LangNamesShown(i) = "German"
                LangNamesCode(i) = "GE"

                i = i + 1
                Texts_Field(i) = 4      'FRENCH
                LangNamesShown(i) = "French"
                LangNamesCode(i) = "FR"

                i = i + 1
                Texts_Field(i) = 8     'Serb
                LangNamesShown(i) = "Serb"
                LangNamesCode(i) = "SE"

                i = i + 1
                Texts_Field(i) = 5      'spanish
                LangNamesShown(i) = "Spanish"
                LangNamesCode(i) = "ES"
                i = i + 1
                Texts_Field(i) = 6      'portug
                LangNamesShown(i) = "Portug"
                LangNamesCode(i) = "PO"

                i = i + 1
                Texts_Field(i) = 7      'Polish
                LangNamesShown(i) = "Polish"
                LangNamesCode(i) = "PL"

                i = i + 1
                Texts_Field(i) = 9      'czech
                LangNamesShown(i) = "CZECH"
                LangNamesCode(i) = "CZ"

                i = i + 1
                Texts_Field(i) = 10     'russa
                LangNamesShown(i) = "Russian"
                LangNamesCode(i) = "RU"
            End If
        ElseIf IsUser("MELREMEX") Then
            ''''''''''''''''''''''''''''
            'IMPOST OFFERTE+DATITEC+PROPOSAL OFFER
            i = i + 1
            Texts_Field(i) = 31      'English
            LangNamesShown(i) = "English"
            LangNamesCode(i) = "EN"
            Texts_Field_ALT(i) = 1
            i = i + 1
            Texts_Field(i) = 32      'Italian
            LangNamesShown(i) = "Italian"
            LangNamesCode(i) = "IT"
            Texts_Field_ALT(i) = 2
            i = i + 1
            Texts_Field(i) = 33     'GERMAN
            LangNamesShown(i) = "German"
            LangNamesCode(i) = "GE"
            Texts_Field_ALT(i) = 3
            i = i + 1
            Texts_Field(i) = 34      'FRENCH
            LangNamesShown(i) = "French"
            LangNamesCode(i) = "FR"
            Texts_Field_ALT(i) = 4
            i = i + 1
            Texts_Field(i) = 35     'spanish
            LangNamesShown(i) = "Spanish"
            LangNamesCode(i) = "ES"
            Texts_Field_ALT(i) = 5
            i = i + 1
            Texts_Field(i) = 36      'Polish
            LangNamesShown(i) = "Polish"
            LangNamesCode(i) = "PL"
            Texts_Field_ALT(i) = 1
            i = i + 1
            Texts_Field(i) = 37      'portug
            LangNamesShown(i) = "Portug"
            LangNamesCode(i) = "PO"
            Texts_Field_ALT(i) = 1
            i = i + 1
            Texts_Field(i) = 38      'russa
            LangNamesShown(i) = "Russian"
            LangNamesCode(i) = "RU"
            Texts_Field_ALT(i) = 1
        ElseIf IsUser("DRAVIRIA") Then
            i = i + 1
            Texts_Field(i) = 71      'ENGLISH
            LangNamesShown(i) = "English"
            LangNamesCode(i) = "EN"
            Texts_Field_ALT(i) = 1

        ElseIf IsUser("JALRAREL") Then
            i = i + 1
            Texts_Field(i) = 13      'Italian
            LangNamesShown(i) = "Italian"
            LangNamesCode(i) = "IT"
            Texts_Field_ALT(i) = 2
            i = i + 1
            Texts_Field(i) = 14      'ENGLISH
            LangNamesShown(i) = "English"
            LangNamesCode(i) = "EN"
            Texts_Field_ALT(i) = 1
            ' This third entry sets no Texts_Field_ALT, so it keeps 0 while its neighbours get
            ' values.
            i = i + 1
            Texts_Field(i) = 15      'Russian
            LangNamesShown(i) = "Russian"
            LangNamesCode(i) = "RU"
            i = i + 1
            Texts_Field(i) = 16     'french
            LangNamesShown(i) = "French"
            LangNamesCode(i) = "FR"
            Texts_Field_ALT(i) = 4
            i = i + 1
            Texts_Field(i) = 17     'spanish
            LangNamesShown(i) = "Spanish"
            LangNamesCode(i) = "ES"
            Texts_Field_ALT(i) = 5
            i = i + 1
            Texts_Field(i) = 18      'german
            LangNamesShown(i) = "German"
            LangNamesCode(i) = "GE"
            Texts_Field_ALT(i) = 3

        ElseIf IsUser("GARRINIX") Then
            i = i + 1
            Texts_Field(i) = 45      'ENGLISH 
            LangNamesShown(i) = "English"
            LangNamesCode(i) = "EN"
            Texts_Field_ALT(i) = 1
            i = i + 1
            Texts_Field(i) = 46      'RUSSIAN
            LangNamesShown(i) = "Russian"
            LangNamesCode(i) = "RU"
            Texts_Field_ALT(i) = 1
        End If

        ' i counts the entries added. For example, a branch that adds four languages leaves 4
        ' here, and index 1 holds the first language listed.
        NumOfLangNames = i

    End Sub

    ''' <summary>
    ''' Searches the first ThisSizeNumberOfModels entries of ThisSizeCoilTypes, so the answer
    ''' reflects only the most recent GiveThisSizeModels call. Example: if that call kept slots 1
    ''' and 3, CoilType 3 gives True and CoilType 2 gives False.
    ''' </summary>
    Public Function ThereIsModelByCoil(CoilType As Short) As Boolean
        Dim k As Short
        For k = 1 To ThisSizeNumberOfModels
            If CoilType = ThisSizeCoilTypes(k) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds, for one size index, the list of coil slots 1 to 6 that form valid models for the
    ''' current fan type and coil count. Results go to the shared arrays ThisSizeModels,
    ''' ThisSizeCoilTypes, ThisSizeMainCoilClasses and ThisSizeAdditionalCoilClasses, packed from
    ''' index 1. The count goes to ThisSizeNumberOfModels and the joined names to
    ''' EachSizeAllModelsName. Any exception is swallowed, leaving whatever had been filled before
    ''' it.
    ''' </summary>
    Public Sub GiveThisSizeModels(size_idx As Short)
        Try
            Dim numcoils, fant, eser, a, Type_IDX, xls_idx As Integer
            Dim ModelName, x, y, ss, ss2, ssAdd As String
            Dim j, mainCC, addCC As Short

            numcoils = inp(ActualPos).NumOfCoils
            fant = inp(ActualPos).FanType
            eser = inp(ActualPos).Esecuz
            a = fant

            ' The six slots are cleared before the size_idx check. A negative size therefore
            ' leaves empty slots but keeps the previous count and joined name.
            For j = 1 To 6
                ThisSizeModels(j) = ""
                ThisSizeCoilTypes(j) = 0
                ThisSizeMainCoilClasses(j) = 0
                ThisSizeAdditionalCoilClasses(j) = 0
            Next


            If size_idx < 0 Then Exit Sub
            EachSizeAllModelsName(size_idx) = ""
            ThisSizeNumberOfModels = 0


            ss2 = ""
            For j = 1 To 6
                x = FC(a).SZ(size_idx).Nam(j)            'Original modelname from the archive 
                ' For this user the archive name is replaced by the Exec table entry for the
                ' current Esecuz. For the SK ECM types with SK_ECM_VERSION_MB = 2 and Esecuz 2,
                ' row 3 is used instead.
                If IsUser("TALTAVIO") Then
                    If IS_CVP_ECM() Then

                    Else
                        Dim ff As Object
                        ff = eser
                        If IS_SKECM() Or IS_SKJECM() Then
                            If SK_ECM_VERSION_MB = 2 And eser = 2 Then
                                ff = 3
                            End If
                        End If
                        x = PUBLIC_DEFS.Exec(ff).MODEL(numcoils, size_idx, fant)
                    End If
                End If

                ' With ATLAS_PROGRAM_VERSION set, the name is built from numbers. Example for the
                ' export type: size_idx 2 and slot 3 give a1(2) = 4 and a2(3) = 4, so x = "44".
                ' Other types join size and slot directly, so size 2, slot 3 gives "23". A
                ' size_idx past the end of a1 throws and ends the routine through the Catch.
                If ATLAS_PROGRAM_VERSION Then
                    If IS_EXPORT() Then
                        Dim a1() As Integer = {0, 2, 4, 6, 9}
                        Dim a2() As Integer = {0, 2, 3, 4, 0, 0, 0}
                        x = a1(size_idx) & a2(j)
                    ElseIf IS_EXPORT_ECM() Then
                        Dim a1() As Integer = {0, 2, 4, 6}
                        Dim a2() As Integer = {0, 2, 3, 4, 0, 0, 0}
                        x = a1(size_idx) & a2(j)
                    Else
                        x = size_idx & j
                    End If
                End If


                ' Slots with no name in the archive ("" or "-") are left out.
                If x = "" Or x = "-" Then

                Else
                    If IsUser("FAIR") Then
                        ss = ""
                    Else
                        ss = FC(a).Model
                    End If

                    ' RefineSizeName takes ss and x by reference and may rewrite both the range
                    ' prefix and the size part before they are joined below.
                    RefineSizeName(ss, x, size_idx, j)

                    y = "-"
                    ' The slot is kept only if its main coil class, read from the Fun 2 column, is
                    ' 1 or 2. y holds only a display tag and acts as the keep flag.
                    mainCC = CoilClassInXLS(a, GiveXLS_COIL_IDX(fant, 2, j))
                    If mainCC = 1 Then y = "Std"
                    If mainCC = 2 Then y = "Hi"
                    If y = "-" Then GoTo Skip_N_Models
                    ssAdd = "-"

                    ' The additional class, read from the Fun 1 column, must be 3 or 4 for
                    ' two-coil units and must be absent for any other coil count, so each slot
                    ' fits only one of the two cases. Example: addCC = 3 with NumOfCoils 1 skips
                    ' the slot.
                    addCC = CoilClassInXLS(a, GiveXLS_COIL_IDX(fant, 1, j))
                    If addCC = 3 Then ssAdd = "Std2"
                    If addCC = 4 Then ssAdd = "Hi2"

                    If numcoils = 2 Then
                        If ssAdd = "-" Then GoTo Skip_N_Models
                    Else
                        If ssAdd <> "-" Then GoTo Skip_N_Models
                    End If




                    ' The count is raised before storing, which keeps the arrays packed: kept
                    ' slots take indices 1, 2, and so on, whatever slot numbers they came from.
                    ThisSizeNumberOfModels = ThisSizeNumberOfModels + 1
                    ThisSizeMainCoilClasses(ThisSizeNumberOfModels) = mainCC
                    If numcoils = 2 Then ThisSizeAdditionalCoilClasses(ThisSizeNumberOfModels) = addCC

                    ' Most cases put a space between range prefix and size; the listed cases join
                    ' them directly, so "R" and "07" give "R07" instead of "R 07".
                    If IS_SKJECM() And IsUser("JALRAREL") Then
                        x = ss & x
                    ElseIf ATLAS_PROGRAM_VERSION Or IsUser("WELNOTIA QUAVEVEL MTA GARRINIX") Then
                        x = ss & x
                    Else
                        x = ss & " " & x
                    End If

                    '###########################################
                    'x must be the model description
                    ThisSizeModels(ThisSizeNumberOfModels) = x
                    '###########################################


                    ThisSizeCoilTypes(ThisSizeNumberOfModels) = j
                End If

Skip_N_Models:  'continue

            Next


            ' For this user at most one model per size is reported: the first kept slot.
            If IsUser("TALTAVIO") Then
                If ThisSizeNumberOfModels > 1 Then ThisSizeNumberOfModels = 1
            End If


            ' Names are joined with " & ", so two kept models A and B give "A & B".
            If ThisSizeNumberOfModels > 0 Then
                ModelName = ThisSizeModels(1)
                For j = 2 To ThisSizeNumberOfModels
                    ModelName = ModelName & " & " & ThisSizeModels(j)
                Next
                EachSizeAllModelsName(size_idx) = ModelName


            End If

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Matches PROG_USER as a whole word inside a space-separated list. For example, "GARREREL
    ''' MILAZO" becomes " GARREREL MILAZO ", which contains " MILAZO ", so it matches. A partial
    ''' word such as "MID" does not match. String.Contains is ordinal, so the match is
    ''' case-sensitive despite Option Compare Text.
    ''' </summary>
    Public Function IsUser(USERS As String) As Boolean
        Dim u1 As String = " " & USERS & " "
        Dim u2 As String = " " & PROG_USER & " "
        If u1.Contains(u2) Then Return True
        ' The two users tested here also match any list that contains the word OEM, so they enter
        ' every OEM branch that no earlier branch has claimed.
        If PROG_USER = "CYBETEC" Or PROG_USER = "ZENVORO" Then
            If u1.Contains(" OEM ") Then Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Fills placeholder letters in the size name for fan types 5 and 13. For most other fan types
    ''' it appends the first character of the Exec code for the current Esecuz to the range name.
    ''' Mid$ overwrites one character at the first match only, so the name length never changes.
    ''' </summary>
    Public Sub RefineSizeNameQUAVEVEL(ByRef RangeName As String, ByRef SizeName As String)    '17/11/2003
        Dim a As Short
        Dim temp As String
        Dim fant As Integer = inp(ActualPos).FanType
        Dim eser As Integer = inp(ActualPos).Esecuz
        If fant = 5 Then
            'SK - SUBSTITUTE  X with 1  (1 option for fitting joints)
            a = InStr(UCase(SizeName), "x", CompareMethod.Text)
            If a < 1 Then
                a = InStr(UCase(SizeName), "X", CompareMethod.Text)
            End If
            ' Example: "12xdy" with Esecuz equal to SKVERSION_MB_ElecRes becomes "121dy", then
            ' "1211y" and finally "12110", since that value turns both x and d into 1.
            If a > 0 Then
                temp = "0"
                If eser = SKVERSION_MB Then temp = "1"
                If eser = SKVERSION_MB_ElecRes Then temp = "1"
                Mid$(SizeName, a) = temp
            End If

            a = InStr(SizeName, "d", CompareMethod.Text)
            If a > 0 Then
                temp = "0"
                If eser = SKVERSION_ElecRes Then temp = "1"
                If eser = SKVERSION_MB_ElecRes Then temp = "1"
                Mid$(SizeName, a) = temp
            End If
            a = InStr(UCase(SizeName), "y", CompareMethod.Text)
            If a < 1 Then
                a = InStr(UCase(SizeName), "Y", CompareMethod.Text)
            End If
            If a > 0 Then
                Mid$(SizeName, a) = "0"
            End If
        ElseIf fant = 13 Then
            ' SK ECM - SUBSTITUTE  X with 1  (1 option for fitting joints)
            a = InStr(UCase(SizeName), "x", CompareMethod.Text)
            If a < 1 Then
                a = InStr(UCase(SizeName), "X", CompareMethod.Text)
            End If

            If a > 0 Then
                temp = "0"
                If eser = SK_ECM_VERSION_MB Then
                    temp = "1"
                End If

                Mid$(SizeName, a) = temp
            End If

            a = InStr(SizeName, "d", CompareMethod.Text)
            If a > 0 Then
                Mid$(SizeName, a) = "0"
            End If

            a = InStr(UCase(SizeName), "y", CompareMethod.Text)
            If a < 1 Then
                a = InStr(UCase(SizeName), "Y", CompareMethod.Text)
            End If
            If a > 0 Then
                temp = "0"
                If eser = SK_ECM_VERSION_MB Then
                    temp = "2"
                End If
                Mid$(SizeName, a) = temp
            End If
        Else
            ' Fan types 4, 12 and 6 are left unchanged. For 9, 10 and 11 the last character of the
            ' size becomes 5, e.g. "080" becomes "085", and type 10 also gets the Exec code
            ' initial on the range. Every other type gets only that initial.
            If fant = 4 Then
            ElseIf fant = 12 Then
            ElseIf fant = 6 Then
            ElseIf fant = 9 Or fant = 10 Or fant = 11 Then
                a = Len(SizeName)
                Mid$(SizeName, a) = "5"
                If fant = 10 Then
                    RangeName = RangeName + Left(Exec(eser).Code, 1)
                End If

            Else

                RangeName = RangeName + Left(Exec(eser).Code, 1)

            End If



        End If
    End Sub


    ''' <summary>
    ''' Adds the SK version codes from the Exec table to the range and size names, with one branch
    ''' per user group. The branches that end in Exit Sub skip the IS_SK step at the bottom, so only
    ''' the first group and the default branch can also receive the trailing "-" and SKCode.
    ''' </summary>
    Public Sub RefineSizeNameSK(ByRef RangeName As String, ByRef SizeName As String, FanType As Integer)    '17/11/2003
        Dim eser As Integer = inp(ActualPos).Esecuz
        Dim rSK As String

        If IsUser("JALRAREL DRAVIRIA") Then
            ' For this combination both names are rebuilt. The range becomes "YHK", with "-MP"
            ' added when SK_Version_MB is above 0. The size gets "-ECM " in front, plus "-E" at
            ' the end when SK_Version_Eectric_Res is above 0.
            If IsUser("JALRAREL") And IS_SKJECM() Then
                Dim SK_Version_MB As Integer = inp(ActualPos).SK_Version_MB
                Dim SK_Version_Eectric_Res As Integer = inp(ActualPos).SK_Version_Eectric_Res
                RangeName = "YHK"
                SizeName = "-ECM " & SizeName
                If SK_Version_MB > 0 Then RangeName = RangeName & "-MP"
                If SK_Version_Eectric_Res > 0 Then SizeName = SizeName & "-E"
            ElseIf IS_SK() Then    '2=FAN ONLY,=MODBOARD+FAN    '8/15/2005
                rSK = Exec(eser).SKCode0JALRAREL
                If rSK <> "" Then RangeName = RangeName & rSK

            Else
                rSK = Exec(eser).SK_ECMCode0JALRAREL
                If rSK <> "" Then Mid$(RangeName, 4, 1) = rSK     'SUBSTITUTE H WITH E

            End If
        ElseIf IsUser("MTA") Then  'MTA
            If IS_SK() Then    '2=FAN ONLY,=MODBOARD+FAN    '8/15/2005
                SizeName = " " & SizeName & Exec(eser).SKCode
            Else
                SizeName = " " & SizeName & Exec(eser).SK_ECMCode
            End If

            Exit Sub
        ElseIf IsUser("FAIR") Then  'FAIR
            If IS_SK() Then    '2=FAN ONLY,=MODBOARD+FAN    '8/15/2005
                SizeName = Exec(eser).SKCode0FAIR & " " & SizeName
            Else
                SizeName = Exec(eser).SK_ECMCode0FAIR & " " & SizeName
            End If
            Exit Sub

        ElseIf IsUser("GARRINIX") Then
            If IS_SK() Then    '2=FAN ONLY,=MODBOARD+FAN    '8/15/2005
                rSK = Exec(eser).SKCode0SYVIVIA & Exec(eser).SKCode
            Else
                rSK = Exec(eser).SK_ECMCode0SYVIVIA & Exec(eser).SK_ECMCode
            End If
            SizeName = SizeName & rSK
            Exit Sub
        ElseIf IsUser("ZENROBEX") Then
            If IS_SK() Then
                ' Only the ElecRes Esecuz changes the name: every "2T" in the size is replaced by
                ' SKCode0 of that Exec row.
                If eser = SKVERSION_ElecRes Then    'where "E" is used instead "H"
                    SizeName = SizeName.Replace("2T", Exec(eser).SKCode0)
                End If
            End If
            Exit Sub

        Else
            rSK = ""
            ' For the ECM types the Exec row is fixed rather than taken from Esecuz. Row 3
            ' supplies the range code when SK_Version_MB > 0, and row 2 supplies the size suffix
            ' when SK_Version_Eectric_Res > 0.
            If IS_SKJECM() Or IS_SKECM() Then
                Dim SK_Version_MB As Integer = inp(ActualPos).SK_Version_MB
                Dim SK_Version_Eectric_Res As Integer = inp(ActualPos).SK_Version_Eectric_Res
                If SK_Version_MB > 0 Then rSK = Exec(3).SKCode0
                If SK_Version_Eectric_Res > 0 Then SizeName = SizeName & "-" & Exec(2).SKCode
            ElseIf IS_SK() Then    '2=FAN ONLY,=MODBOARD+FAN    '8/15/2005
                rSK = Exec(eser).SKCode0
            Else
                rSK = Exec(eser).SK_ECMCode0
            End If
            ' Example: range "R" with rSK = "M" becomes "R-M"; an empty rSK leaves the range as it
            ' is.
            If rSK <> "" Then RangeName = RangeName & "-" & rSK
        End If

        ' Only the first user group and the default branch reach this step. For plain SK a
        ' non-empty SKCode is appended after "-", so "07" becomes "07-B" when SKCode is "B".
        If IS_SK() Then    '2=FAN ONLY,=MODBOARD+FAN    '8/15/2005
            If Exec(eser).SKCode <> "" Then SizeName = SizeName & "-" & Exec(eser).SKCode
        End If

    End Sub

    ''' <summary>
    ''' Turns a base range name and size name into the final model name parts for the current
    ''' position, in place through the ByRef arguments. Users with lookup tables get the whole name
    ''' in RangeName and an empty SizeName; other users get suffixes from Esecuz bit flags or Exec
    ''' codes. Callers join the two parts after it returns. Exceptions are swallowed, so on failure
    ''' the arguments keep whatever had been assigned so far.
    ''' </summary>
    Public Sub RefineSizeName(ByRef RangeName As String,
                              ByRef SizeName As String,
                              size_idx As Integer,
                              Local_CoilType As Integer)
        Dim Model_Size As Integer = 9999

        Try
            Dim rSK As String = ""
            Dim rd As String = ""
            Dim T As Short '31/8/2005
            Dim s1 As String


            Dim fant As Integer = inp(ActualPos).FanType
            Dim numcoils As Integer = inp(ActualPos).NumOfCoils
            Dim eser As Integer = inp(ActualPos).Esecuz

            ' ff is an Object, so Exec(ff) takes either eser or the substitute row 3. MODEL is
            ' indexed by coil count, size and fan type, and its result replaces both parts.
            If IsUser("TALTAVIO") And Not IS_CVP_ECM() Then
                Dim ff As Object
                ff = eser
                If IS_SKECM() Or IS_SKJECM() Then
                    If SK_ECM_VERSION_MB = 2 And eser = 2 Then
                        ff = 3
                    End If
                End If
                RangeName = PUBLIC_DEFS.Exec(ff).MODEL(numcoils, size_idx, fant)
                SizeName = ""
                Exit Sub
            End If

            ' For this user every series reads a lookup table. The tables take 0-based indices,
            ' hence size_idx - 1 and Local_CoilType - 1; only the SK table receives size_idx
            ' unshifted. If no series matches, rd stays "" and both names end up empty.
            If IsUser("MELREMEX") Then
                If IS_CRSO() Or IS_CRS_ECM() Then
                    Dim CRSType As Integer
                    Dim Filt As Integer = inp(ActualPos).Filter
                    Dim S As Integer = inp(ActualPos).Connection_Side
                    If IS_CRSO() Then CRSType = 0 Else CRSType = 1
                    rd = MELREMEX_CRS_MODELS(CRSType, size_idx - 1, Local_CoilType - 1, Filt, S)
                End If

                If IS_CRSL() Or IS_CRSL_ECM() Then
                    Dim CRSType As Integer
                    ' Filter and Connection_Side are reduced to 0 or 1 here, so any value above 0
                    ' selects the second column.
                    Dim Filt As Integer = IIf(inp(ActualPos).Filter > 0, 1, 0)
                    Dim S As Integer = IIf(inp(ActualPos).Connection_Side > 0, 1, 0)
                    If IS_CRSL() Then CRSType = 0 Else CRSType = 1
                    rd = MELREMEX_CRSL_MODELS(CRSType, size_idx - 1, Local_CoilType - 1, Filt, S)

                End If


                If IS_CVP() Or IS_CVP_ECM() Then 'CVP

                    If Local_CoilType = 1 Then 'OR THIS FUNCTION IS CALLED ONLY FOR COIL TYPE=1,
                        'OTHERWAISE IT MUST BE TYPE-COIL DEPENDENT 
                        'BUT CVP IS ONLY SINGLE TUBE VERSION

                        Dim CVPType As Integer = IIf(IS_CVP(), 0, 1)
                        Dim inputecs = inp(ActualPos).Esecuz
                        Dim CT As Integer = 0
                        ' Esecuz holds version bits, and CVP_CodeOf gives the bit for each option.
                        ' The checks run in order, so with both control bits set CT ends at 2, and
                        ' with both valve bits set V ends at 2. Example: remote-control and
                        ' two-way-valve bits give CT = 1, V = 1 and ElHeat = 0.
                        If inputecs And CVP_CodeOf(CVP_indexof_RemoteControl) Then CT = 1
                        If inputecs And CVP_CodeOf(CVP_indexof_MBelectronicBoard) Then CT = 2

                        Dim ElHeat As Integer = IIf(inputecs And CVP_CodeOf(CVP_indexof_ElectricHeater), 1, 0)

                        Dim V As Integer = 0 'NORMAL  '31/8/2005
                        If inputecs And CVP_CodeOf(CVP_indexof_TwoWayValve) Then V = 1
                        If inputecs And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then V = 2

                        Model_Size = size_idx - 1
                        rd = MELREMEX_CVP_MODELS(CVPType, Model_Size, V, CT, ElHeat)


                    Else
                        rd = "-"
                    End If

                End If


                If IS_CCN() Or IS_CCN_ECM() Then 'CCN


                    Dim CCNType As Integer
                    Dim Filt As Integer = inp(ActualPos).Filter
                    Dim S As Integer = inp(ActualPos).Connection_Side
                    If IS_CCN() Then CCNType = 0 Else CCNType = 1
                    Dim H As Integer = inp(ActualPos).Height
                    Dim Sp As Integer = inp(ActualPos).SpeedRange


                    rd = MELREMEX_CCN_MODELS(CCNType, size_idx - 1, Local_CoilType - 1, Filt, H, Sp, S)


                End If


                If IS_SK() Or IS_SKECM() Then 'SK
                    Dim SKType As Integer
                    SKType = IIf(IS_SK(), 0, 1)
                    Dim SK_Version As Integer
                    Dim SK_Version_MB As Integer = inp(ActualPos).SK_Version_MB 'MODBOARD
                    Dim SK_Version_Eectric_Res As Integer = inp(ActualPos).SK_Version_Eectric_Res 'ELE_RES

                    ' Slots above 4 have no SK entry, so rd becomes "-", the marker this module
                    ' uses for no model.
                    If Local_CoilType > 4 Then
                        rd = "-"
                    Else
                        rd = MELREMEX_SK_MODELS(size_idx, Local_CoilType - 1, SKType, SK_Version_MB, SK_Version_Eectric_Res)
                    End If
                End If


                If IS_SKJECM() Then 'SK
                    Dim SK_Version_MB As Integer = inp(ActualPos).SK_Version_MB 'MODBOARD
                    Dim SK_Version_Eectric_Res As Integer = inp(ActualPos).SK_Version_Eectric_Res 'ELE_RES

                    If Local_CoilType > 4 Then
                        rd = "-"
                    Else
                        rd = MELREMEX_SKJ_MODELS(size_idx - 1, Local_CoilType - 1, SK_Version_MB, SK_Version_Eectric_Res)
                    End If
                End If

                If IS_MTL() Then 'MT  4/6/2008
                    Dim S As Integer = inp(ActualPos).Connection_Side
                    rd = MELREMEX_MT_MODELS(size_idx - 1, Local_CoilType - 1, S)
                End If  'MT   
                If IS_MTL_ECM() Then 'MT  4/6/2008
                    Dim S As Integer = inp(ActualPos).Connection_Side
                    rd = MELREMEX_MTLECM_MODELS(size_idx - 1, Local_CoilType - 1, S)
                End If  'MT   

                If IS_CRC() Or IS_CRC_ECM() Then 'CRC
                    ' Esecuz 1 to 3 becomes table index 0 to 2. Filter is shifted by 2, so Filter
                    ' 2 gives index 0.
                    Dim CT As Integer = inp(ActualPos).Esecuz - 1   '1,2,3
                    Dim Filt As Integer = inp(ActualPos).Filter - 2  'from 1to 4 -> 0 to 2
                    Dim S As Integer = inp(ActualPos).Connection_Side
                    Dim Sp As Integer = inp(ActualPos).SpeedRange

                    If IS_CRC() Then rd = MELREMEX_CRC_MODELS(CT, size_idx - 1, Local_CoilType - 1, Filt, S, Sp)
                    If IS_CRC_ECM() Then rd = MELREMEX_CRC_ECM_MODELS(CT, size_idx - 1, Local_CoilType - 1, Filt, S)

                End If
                RangeName = rd
                SizeName = ""
                Exit Sub
            End If

            If IsUser("JALRAREL") Then
                ' This user also reads tables. CT is Esecuz - 1, and only the SK table takes
                ' size_idx unshifted.
                Dim CT As Integer = inp(ActualPos).Esecuz - 1   '1,2,3

                If IS_CRC() Then rd = JALRAREL_CRC_MODELS(CT, size_idx - 1, Local_CoilType - 1)
                If IS_CRC_ECM() Then rd = JALRAREL_CRC_ECM_MODELS(CT, size_idx - 1, Local_CoilType - 1)

                If IS_CCN() Then rd = JALRAREL_CCN_MODELS(size_idx - 1, Local_CoilType - 1)
                If IS_CCN_ECM() Then rd = JALRAREL_CCN_ECM_MODELS(size_idx - 1, Local_CoilType - 1)
                If IS_SK() Or IS_SKECM() Then
                    rd = JALRAREL_SK_MODELS(size_idx, Local_CoilType - 1, CT, IIf(IS_SK(), 0, 1))
                End If
                If IS_SKJECM() Then 'SK
                    rd = JALRAREL_SKJ_MODELS(size_idx - 1, Local_CoilType - 1, CT)
                End If
                If IS_CRSL() Or IS_CRSL_ECM() Then

                    Try
                        ' Slots above 5 leave rd at its earlier value "". A lookup error is shown
                        ' in a message box instead of ending the routine.
                        If Local_CoilType > 5 Then

                        Else
                            rd = JALRAREL_CRSL_MODELS(IIf(IS_CRSL(), 0, 1), size_idx - 1, Local_CoilType - 1)
                        End If
                    Catch ex As Exception
                        MsgBox(ex.ToString)
                    End Try

                End If

                If IS_MTL() Or IS_MTL_ECM() Then 'MT

                    rd = JALRAREL_MT_MODELS(IIf(IS_MTL(), 0, 1), size_idx - 1, Local_CoilType - 1)
                End If

                If IS_CVP() Or IS_CVP_ECM() Then 'CVP   '16/10/2005

                    If Local_CoilType = 1 Then 'OR THIS FUNCTION IS CALLED ONLY FOR COIL TYPE=1, 
                        'OTHERWAISE IT MUST BE TYPE-COIL DEPENDENT 
                        'BUT CVP IS ONLY SINGLE TUBE VERSION

                        Dim CVPType As Integer = IIf(IS_CVP(), 0, 1)
                        Dim inputecs As Object = inp(ActualPos).Esecuz
                        Dim CtrlType As Integer = 0
                        If inputecs And CVP_CodeOf(CVP_indexof_RemoteControl) Then CtrlType = 1
                        If inputecs And CVP_CodeOf(CVP_indexof_MBelectronicBoard) Then CtrlType = 2

                        Dim ElHeat As Integer = IIf(inputecs And CVP_CodeOf(CVP_indexof_ElectricHeater), 1, 0)

                        Dim V As Integer = 0 'NORMAL
                        If inputecs And CVP_CodeOf(CVP_indexof_TwoWayValve) Then V = 1
                        If inputecs And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then V = 2

                        Model_Size = size_idx - 1
                        rd = JALRAREL_CVP_MODELS(CVPType, Model_Size, V, CtrlType, ElHeat)
                    Else
                        rd = "-"
                    End If

                End If
                RangeName = rd
                SizeName = ""
                Exit Sub
            End If

            ' For this user the names stay as they are, apart from " EC" appended for CVP ECM.
            If IsUser("WELNOTIA") Then
                If IS_CVP_ECM() Then SizeName = SizeName & " EC"
                Exit Sub
            End If

            If IS_CVP() Or IS_CVP_ECM() Then
                If IsUser("GARRINIX") Then 'CVP   

                    RangeName = RangeName & "-"
                    ' These are single-line If ... Else If statements: MB is appended only when
                    ' the remote bit is absent, and V3 only when the two-way bit is absent.
                    ' Example: remote, heater and three-way bits turn size "07" into "07REV3",
                    ' while the range gets "-".
                    If eser And CVP_CodeOf(CVP_indexof_RemoteControl) Then SizeName = SizeName & "R" Else If eser And CVP_CodeOf(CVP_indexof_MBelectronicBoard) Then SizeName = SizeName & "MB"
                    If eser And CVP_CodeOf(CVP_indexof_ElectricHeater) Then SizeName = SizeName & "E"

                    If eser And CVP_CodeOf(CVP_indexof_TwoWayValve) Then SizeName = SizeName & "V2" Else If eser And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then SizeName = SizeName & "V3"
                    Exit Sub
                End If

                ' Example: CVP with the MB-board and three-way bits turns "07" into "071-6"; with
                ' no control bit and no valve bit it becomes "071-1".
                If IsUser("QUAVEVEL") Then 'CVP 
                    If IS_CVP() Then
                        SizeName = SizeName & "1"
                    Else
                        SizeName = SizeName & "5"
                    End If


                    If eser And CVP_CodeOf(CVP_indexof_RemoteControl) Then
                        If eser And CVP_CodeOf(CVP_indexof_TwoWayValve) Then
                            SizeName = SizeName & "-Y"
                        ElseIf eser And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then
                            SizeName = SizeName & "-Z"
                        Else
                            SizeName = SizeName & "-X"
                        End If

                    ElseIf eser And CVP_CodeOf(CVP_indexof_MBelectronicBoard) Then
                        If eser And CVP_CodeOf(CVP_indexof_TwoWayValve) Then
                            SizeName = SizeName & "-5"
                        ElseIf eser And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then
                            SizeName = SizeName & "-6"
                        Else
                            SizeName = SizeName & "-4"
                        End If
                    Else
                        If eser And CVP_CodeOf(CVP_indexof_TwoWayValve) Then
                            SizeName = SizeName & "-2"
                        ElseIf eser And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then
                            SizeName = SizeName & "-3"
                        Else
                            SizeName = SizeName & "-1"
                        End If

                    End If

                    Exit Sub
                End If
                ' Options go onto the range name in a fixed order: control, then heater, then
                ' valve. Example: remote and two-way bits turn "R" into "R-I-2W".
                If IsUser("MILAZO") Then 'CVP 

                    If eser And CVP_CodeOf(CVP_indexof_RemoteControl) Then
                        RangeName = RangeName & "-I"
                    ElseIf eser And CVP_CodeOf(CVP_indexof_MBelectronicBoard) Then
                        RangeName = RangeName & "-MB"
                    End If


                    If eser And CVP_CodeOf(CVP_indexof_ElectricHeater) Then
                        RangeName = RangeName & "-E"
                    End If

                    If eser And CVP_CodeOf(CVP_indexof_TwoWayValve) Then
                        RangeName = RangeName & "-2W"
                    ElseIf eser And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then
                        RangeName = RangeName + "-3W"
                    End If


                    Exit Sub
                End If


                ' Default CVP naming. Example: remote, heater and three-way bits turn range "R"
                ' into "R-T-E-3V".
                Dim ss1 As String = ""
                Dim ss2 As String = ""
                If eser And CVP_CodeOf(CVP_indexof_RemoteControl) Then
                    If IsUser("MELREMEX") Then
                        ss1 = "-IR"
                    Else
                        ss1 = "-T"
                    End If

                ElseIf eser And CVP_CodeOf(CVP_indexof_MBelectronicBoard) Then
                    ss1 = "-MB"
                End If
                If eser And CVP_CodeOf(CVP_indexof_ElectricHeater) Then
                    If IsUser("MELREMEX") Then
                        ss2 = "-EH"
                    Else
                        ss2 = "-E"
                    End If

                End If
                If IsUser("MELREMEX") Then
                    RangeName = RangeName + ss2 + ss1
                Else
                    RangeName = RangeName + ss1 + ss2
                End If

                If eser And CVP_CodeOf(CVP_indexof_TwoWayValve) Then
                    RangeName = RangeName + "-2V"
                ElseIf eser And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then
                    RangeName = RangeName + "-3V"
                End If

                Exit Sub
            End If

            ' CFF ECM options are appended to the range, and the routine then continues to the
            ' per-user part below. Where both bits of one group are set, the later check wins: MV
            ' over IV, two-way over three-way, ECO over TOUCH. Example: IV, three-way and TOUCH
            ' bits add "-IV-3V-CB-T".
            If IS_CFF_ECM() Then  'CFF

                Dim ss1 As String = ""
                Dim ss2 As String = ""
                Dim ss3 As String = ""
                If eser And CFF_CodeOf(CFF_indexof_IV) Then ss1 = "-IV"
                If eser And CFF_CodeOf(CFF_indexof_MV) Then ss1 = "-MV"
                If eser And CFF_CodeOf(CFF_indexof_ThreeWayValve) Then ss2 = "-3V"
                If eser And CFF_CodeOf(CFF_indexof_TwoWayValve) Then ss2 = "-2V"
                If eser And CFF_CodeOf(CFF_indexof_Command_TOUCH) Then ss3 = "-CB-T"
                If eser And CFF_CodeOf(CFF_indexof_Command_ECO) Then ss3 = "-CB-E"

                RangeName = RangeName + ss1 + ss2 + ss3
            End If

            ' Per-user size refinements; users not listed fall to the Else part at the end.
            If IsUser("QUAVEVEL") Then
                RefineSizeNameQUAVEVEL(RangeName, SizeName)
            ElseIf IsUser("MILAZO") Then
                If IS_CRC() Or IS_CRC_ECM() Or IS_CRT() Or IS_CRTECM() Then SizeName = SizeName & " " & Exec(eser).Code
                If fant = 5 Or fant = 13 Then RefineSizeNameSK(RangeName, SizeName, fant)
            ElseIf IsUser("MTA") Then
                If fant = 1 Then 'CRC
                    ' Example for fan type 1: Exec codes "A" and "B" around size "07" give "A07B".
                    ' For type 10, Esecuz up to 2 puts "-I" after the second code ("A07B-I"), and
                    ' above 2 after the first ("A-I07B").
                    SizeName = Exec(eser).Code & SizeName & Exec(eser).Code2
                End If
                If fant = 10 Then 'CRC ECM
                    Dim ss1, ss2 As String
                    ss1 = Exec(eser).Code
                    ss2 = Exec(eser).Code2
                    If eser <= 2 Then
                        ss2 = ss2 & "-I"
                    End If
                    If eser > 2 Then
                        ss1 = ss1 & "-I"
                    End If
                    SizeName = ss1 & SizeName & ss2
                End If
                If fant = 5 Or fant = 13 Then RefineSizeNameSK(RangeName, SizeName, fant)
            ElseIf IsUser("GARRINIX") Then
                ' Fan types 1 and 10 get the Exec code appended; CRR ECM gets "-2" followed by its
                ' CRR_Code.
                If fant = 1 Or fant = 10 Then
                    SizeName = SizeName & Exec(eser).Code
                End If
                If IS_CRR_ECM() Then
                    SizeName = SizeName + "-2" + Exec(eser).CRR_Code
                End If
                If fant = 5 Or fant = 13 Then RefineSizeNameSK(RangeName, SizeName, fant)
            ElseIf IsUser("MELREMEX") Then
                SizeName = Trim$(SizeName)
                '''''''''''''''''''''''''''''
                If fant = 5 Or fant = 13 Then 'SK
                    If inp(ActualPos).MotorType = 0 Then
                        RangeName = RangeName + "S"
                    Else
                        RangeName = RangeName + "E"
                    End If

                    ' The pipe suffix is -2P for one coil and -4P otherwise. Esecuz 2 adds a size
                    ' tag: size 1 gives -E15, sizes 2 and 3 give -E25, and larger sizes give -E30.
                    If numcoils = 1 Then
                        SizeName = SizeName & "-2P"
                    Else
                        SizeName = SizeName & "-4P"
                    End If
                    If eser = 2 Then
                        If size_idx = 1 Then
                            SizeName = SizeName & "-E15"
                        ElseIf size_idx <= 3 Then
                            SizeName = SizeName & "-E25"
                        Else
                            SizeName = SizeName & "-E30"
                        End If

                    End If

                    '####################################################
                ElseIf IS_CCN() Or IS_CCN_ECM() Then 'CCN
                    If inp(ActualPos).MotorType = 0 Then
                        RangeName = RangeName + "S"
                    Else
                        RangeName = RangeName + "E"
                    End If
                    ' Example: special height, G3 filter and fan type 6 at normal speed give s1 =
                    ' "R 3 1", so size "05" becomes " 05 R 3 1".
                    If Is_Melremex_Special_Height() Then
                        s1 = "R"
                    Else
                        s1 = "X"
                    End If

                    If Is_Melremex_G3_Filter() Then
                        s1 = s1 & " 3"
                    Else
                        s1 = s1 & " X"
                    End If
                    'FILTERS: X,2,3

                    If fant = 11 Then
                        s1 = s1 & " 1"
                    ElseIf fant = 6 Then
                        If Is_Melremex_Special_Speed() Then
                            s1 = s1 & " 2"
                        Else
                            s1 = s1 & " 1"
                        End If
                    End If
                    SizeName = " " & SizeName & " " & s1
                    '####################################################
                ElseIf IS_CRC() Or IS_CRC_ECM() Then 'CRC

                    Dim ROWS As String = ""
                    ' With two coils the third character of the size holds the row count and moves
                    ' to ROWS; "073" gives size "07" and ROWS "3".
                    If numcoils = 2 Then 'THERE ARE 2 KINDS OF ROWS
                        ROWS = Mid(SizeName, 3, 1)
                        SizeName = Left(SizeName, 2)
                    End If

                    ' The return-air side is stored in Esecuz through Is_Melremex_RETURN_AIR_SIDE.
                    ' A value outside 1 to 3 is written back as 1, which changes Esecuz.
                    If Is_Melremex_RETURN_AIR_SIDE < 1 Or Is_Melremex_RETURN_AIR_SIDE > 3 Then
                        Is_Melremex_RETURN_AIR_SIDE = 1
                    End If
                    ' Example: side 2 picks "C", so s1 starts as "CA". With MotorType 0, size
                    ' "07", one coil and QualiFun 2 it grows to "CAS07AAX". Adding "*", "1" for
                    ' normal speed and "3" for a G3 filter gives "CAS07AAX*13".
                    s1 = Mid("VCK", Is_Melremex_RETURN_AIR_SIDE, 1) & "A"


                    'SIZE 07-08-09-10-11-12
                    '#######################################
                    'SPEED 1-2
                    '##################################################
                    'NORMAL = X
                    'FILTER WITH DIFFUSER F (7÷12)
                    'FILTER ONLY FG= C (3,4,5,6,7,8,9) F (10,11,12)
                    '###################################################

                    If inp(ActualPos).MotorType = 0 Then
                        s1 = s1 + "S"
                    Else
                        s1 = s1 + "E"
                    End If
                    s1 = s1 + SizeName + "A"

                    ' Two-coil units replace the function letter and X with "D" plus the row
                    ' count, e.g. "D3".
                    If numcoils = 2 Then
                        s1 = s1 + "D" + ROWS
                    Else
                        If inp(ActualPos).QualiFun = 2 Then
                            s1 = s1 + "A"
                        ElseIf inp(ActualPos).QualiFun = 1 Then
                            s1 = s1 + "B"
                        ElseIf inp(ActualPos).QualiFun = 4 Or inp(ActualPos).QualiFun = 6 Then
                            s1 = s1 + "C"
                        ElseIf inp(ActualPos).QualiFun = 3 Or inp(ActualPos).QualiFun = 5 Then
                            s1 = s1 + "C"
                        End If
                        s1 = s1 + "X"

                    End If
                    s1 = s1 + "*"
                    If Is_Melremex_Special_Speed() Then 'SPEED
                        s1 = s1 + "2"
                    Else
                        s1 = s1 + "1"
                    End If

                    If Is_Melremex_Without_Filter() Then
                        s1 = s1 + "W"
                    ElseIf Is_Melremex_G3_Filter() Then
                        s1 = s1 + "3"
                    Else
                        s1 = s1 + "X"
                    End If

                    SizeName = s1

                    '####################################################
                ElseIf IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then 'CRS
                    ' One-coil sizes get an X, then R or L for the connection side, then A or X
                    ' for the filter. Example: "09" becomes "09XRA" for a right-side unit with a
                    ' G3 filter.
                    If inp(ActualPos).NumOfCoils = 1 Then
                        SizeName = SizeName & "X"
                    End If
                    '####################################################
                    If Is_Melremex_Connection_Side_Right() Then 'CONNECTION SIDE
                        SizeName = SizeName + "R"
                    Else
                        SizeName = SizeName + "L"
                    End If
                    If Is_Melremex_G3_Filter() Then
                        SizeName = SizeName + "A"
                    Else
                        SizeName = SizeName + "X"
                    End If
                    '####################################################
                ElseIf IS_MTL_ECM() Or IS_MTL() Then 'MT  4/6/2008
                    If Is_Melremex_Connection_Side_Right() Then 'CONNECTION SIDE
                        SizeName = SizeName + "R"
                    Else
                        SizeName = SizeName + "L"
                    End If
                Else
                    '###########################################
                End If

            Else
                If IsUser("SYTANIX") Then
                    If fant = 1 Or fant = 10 Then
                        ' Every "*" in the range name is replaced by the Exec code of the current
                        ' Esecuz.
                        RangeName = Replace(RangeName, "*", Exec(eser).Code, 1, -1, vbTextCompare)
                    End If
                    If fant = 5 Then 'SK
                        'IL SIMBOLO, CON CUI SOSTITU-IRE A E NEL RANGE CODE E' *
                        '   I CODICI DA INSERIRE AL POSTO DL SIMBOLO NEL SIZE NAME sono:

                        T = InStr(UCase(SizeName), "*", CompareMethod.Text)
                        If T > 0 Then
                            s1 = ""

                            ' Esecuz 1 gives "ST", 3 gives "IR", 2 gives "EH" and 4 gives "IREH",
                            ' because the EH check appends after the IR check.
                            If eser = 1 Then s1 = "ST"             'defauld NO_MB  NO_E
                            If eser = 3 Or eser = 4 Then s1 = "IR" 'INT REMOT
                            If eser = 2 Or eser = 4 Then s1 = s1 & "EH"     'eFFE_ele
                            '######################
                            SizeName = Replace(SizeName, "*", s1, 1, -1, vbTextCompare)
                        End If
                    End If

                    If fant = 13 Then 'SK ECM
                        'IL SIMBOLO, CON CUI SOSTITU-IRE A E NEL RANGE CODE E' *
                        '   I CODICI DA INSERIRE AL POSTO DL SIMBOLO NEL SIZE NAME sono:

                        T = InStr(UCase(SizeName), "*", CompareMethod.Text)
                        If T > 0 Then
                            s1 = ""

                            If eser = 1 Then s1 = "ST"             'defauld NO_MB  NO_E
                            If eser = 2 Then s1 = "IR" 'INT REMOT
                            SizeName = Replace(SizeName, "*", s1, 1, -1, vbTextCompare)
                        End If
                    End If

                ElseIf IsUser("ZENVORO") Then
                    If IS_CCN_ECM() Then
                        T = InStr(SizeName, "-", CompareMethod.Text)
                        ' String.Replace changes every "-", so "08-2" becomes "08 EC-2".
                        If T > 0 Then SizeName = SizeName.Replace("-", " EC-")
                    End If
                ElseIf IsUser("FAIR") And (IS_CCN() Or IS_CCN_ECM()) Then
                    If eser = 2 Then
                        ' Indexed by size_idx 1 to 3, so size 2 appends "2F1150"; index 0 appends
                        ' nothing.
                        Dim SZN() As String = {"", "2F350", "2F1150", "2F1400"}
                        SizeName = SizeName & SZN(size_idx)
                    End If

                Else

                    If IS_ATLAS_ECM() Then
                    ElseIf IS_ATLAS() Then
                        ' speed 1 appends "46A" and any other value "68A"; the export type below
                        ' follows the same rule with C.
                        If inp(ActualPos).speed = 1 Then
                            RangeName = RangeName & "46A"
                        Else
                            RangeName = RangeName & "68A"
                        End If

                    ElseIf IS_EXPORT() Then
                        If inp(ActualPos).speed = 1 Then
                            RangeName = RangeName & "46C"
                        Else
                            RangeName = RangeName & "68C"
                        End If
                    ElseIf IS_EXPORT_ECM() Then
                    Else

                        ' Fan types 5, 13 and 22 go through RefineSizeNameSK; CRR ECM gets a space
                        ' and its CRR_Code.
                        If fant = 5 Or fant = 13 Or fant = 22 Then
                            RefineSizeNameSK(RangeName, SizeName, fant)
                        ElseIf IS_CRR_ECM() Then
                            SizeName = SizeName + " " + Exec(eser).CRR_Code
                        End If


                    End If
                End If
            End If

        Catch ex As Exception


        End Try
    End Sub

    Sub AddTo_LOG_MESSAGES(a As String)
    End Sub

    ''' <summary>
    ''' For the listed users with CURRENCY_CODE 1, multiplies the price by RATIO_EUR_CHF, so 100
    ''' with ratio r returns 100 × r. Other users and currencies get x back unchanged. x is ByVal,
    ''' so the caller's value is not altered.
    ''' </summary>
    Public Function Set_CHANGE(x As Single) As Single
        If IsUser("GARREREL MILAZO") Then   '26/2/2021 EX PABAL 21/11/2009
            If CURRENCY_CODE = 1 Then
                'PRICESTANDART IN CHF
                x = x * RATIO_EUR_CHF
            End If
        End If
        Return x
    End Function

    ''' <summary>
    ''' Rounds a price by adding 0.501 and truncating with Int. The two-decimal cases round to
    ''' cents, e.g. 12.346 gives Int(1235.101) / 100 = 12.35. The other cases round to whole units,
    ''' e.g. 12.5 gives 13 and 12.4 gives 12. For one user group the choice follows CURRENCY_CODE,
    ''' with 1 giving cents.
    ''' </summary>
    Function SetDecimals(x As Single) As Single
        If IsUser("MELREMEX") Then
            SetDecimals = Int(x * 100 + 0.501) / 100         '4/3/2008    previous version   int(x+.501)
        ElseIf IsUser("GARREREL MILAZO") Then
            If CURRENCY_CODE = 1 Then 'PRICESTANDART IN CHF
                SetDecimals = Int(x * 100 + 0.501) / 100         '4/3/2008    previous version   int(x+.501)
            Else
                SetDecimals = Int(x + 0.501)
            End If
        ElseIf IsUser("JALRAREL SYROTOR") Then '25/2/2010
            SetDecimals = Int(x * 100 + 0.501) / 100         '4/3/2008    previous version   int(x+.501)
        Else
            SetDecimals = Int(x + 0.501)
        End If


    End Function

    ''' <summary>
    ''' Refreshes NumberOfExternalPressures and then reads FC(FanType).ExtPress at that index, so
    ''' the count doubles as the index of the entry returned. Example: CRC gives count 5 and returns
    ''' ExtPress(5); types with count 0 return ExtPress(0). One user with the CRC types gets a fixed
    ''' 50 instead. The order matters because the lookup reads the global set by the call.
    ''' </summary>
    Public Function MAX_Eternal_Pressure() As Integer
        If IsUser("MELREMEX") And (IS_CRC_ECM() Or IS_CRC()) Then Return 50 '05/02/2021  4/9/2020

        Give_NumberOfExternalPressures()
        Return FC(inp(ActualPos).FanType).ExtPress(NumberOfExternalPressures)
    End Function


    ''' <summary>
    ''' Sets the shared NumberOfExternalPressures from the series of the current position; types not
    ''' listed get 3. The result is kept in a global, so it must be recomputed after the position or
    ''' fan type changes.
    ''' </summary>
    Public Sub Give_NumberOfExternalPressures()
        Dim a As Integer = 0

        If IS_CRR() Or IS_CRR_ECM() Or IS_CFR() Or IS_CFF_ECM() Or IS_CVP() Or IS_CVP_ECM() Or IS_CCN() Or IS_CCN_ECM() Or IS_SK() _
                        Or IS_SKECM() Or IS_SKJECM() Then
            a = 0

        ElseIf IS_MTL_ECM() Then
            a = 12

        ElseIf IS_MTL() Then
            a = 25

        ElseIf IS_CRSO() Or IS_CRSL() Then
            a = 8

        ElseIf IS_CRS_ECM() Then
            a = 16

        ElseIf IS_CRSL_ECM() Then
            a = 8

        ElseIf IS_CRC() Then
            a = 5
        ElseIf IS_CRC_ECM() Then
            a = 10
        Else
            a = 3
        End If
        NumberOfExternalPressures = a

    End Sub


    ''' <summary>
    ''' Maps the two SK flags, written as (MB, Eectric_Res), to a version number: (0,0) gives 1,
    ''' (0,1) gives 2, (1,0) gives 3 and (1,1) gives 4. Any other flag value, such as 2, falls back
    ''' to 1.
    ''' </summary>
    Function GET_SK_VERSION(Model_Size As Integer)
        Dim SK_Version_MB As Integer = inp(ActualPos).SK_Version_MB 'MODBOARD  VERSIONE DI DEFAULT=0
        Dim SK_Version_Eectric_Res As Integer = inp(ActualPos).SK_Version_Eectric_Res 'ELE_RES   VERSIONE DI DEFAULT=0

        Dim k As Integer = 1  'THE DEFAULT
        If SK_Version_MB = 0 And SK_Version_Eectric_Res = 1 Then k = 2
        If SK_Version_MB = 1 And SK_Version_Eectric_Res = 0 Then k = 3
        If SK_Version_MB = 1 And SK_Version_Eectric_Res = 1 Then k = 4
        Return k
    End Function



    ''' <summary>
    ''' Uses the same 1-to-4 mapping to pick a name from ExecNamSK_4_options. For one user, outside
    ''' the SKJ ECM type and with Model_Size 0 or more, the heater power is appended when the
    ''' electric flag is 1 and AccesoriesSelection is False; Model_Size 2 appends " 25 kW". A
    ''' negative Model_Size skips the suffix.
    ''' </summary>
    Function GET_SK_VERSION_NAME(Model_Size As Integer)
        Dim SK_Version_MB As Integer = inp(ActualPos).SK_Version_MB  'MODBOARD
        Dim SK_Version_Eectric_Res As Integer = inp(ActualPos).SK_Version_Eectric_Res 'ELE_RES

        Dim k As Integer = 1 'THE DEFAULT
        If SK_Version_MB = 0 And SK_Version_Eectric_Res = 1 Then k = 2
        If SK_Version_MB = 1 And SK_Version_Eectric_Res = 0 Then k = 3
        If SK_Version_MB = 1 And SK_Version_Eectric_Res = 1 Then k = 4
        Dim Version_name As String = ""
        Version_name = ExecNamSK_4_options(k)

        If IS_SKJECM() Then
            'do nothing
        ElseIf Model_Size >= 0 Then
            If IsUser("MELREMEX") Then
                Dim ResToHeatingPower() As Integer = {7, 15, 25, 25, 30, 30, 30}
                If AccesoriesSelection Then 'if you select order from ("Print_WinSelection") then  accessories are not necessary
                Else
                    If SK_Version_Eectric_Res = 1 Then Version_name = Version_name & " " & ResToHeatingPower(Model_Size) & " kW"
                End If
            End If

        End If
        Return Version_name

    End Function

    ''' <summary>
    ''' Builds ModelNamesPlus for every size from GiveFirstMod() to NumModel(FanType). For each coil
    ''' type up to GiveNumOfCoilTypes() it sets the global CoilType, rebuilds the size data with
    ''' GiveThisSizeModels and skips coil types not kept there. Each kept type gets its names
    ''' refined and joined or replaced by a user lookup table, and the names of one size are joined
    ''' with three spaces. Any exception ends the whole run silently, leaving later sizes with their
    ''' previous values.
    ''' </summary>
    Public Sub FindModels2()

        Try
            Dim FORO As Integer
            Dim RangeName As String
            Dim SizeName, Local_ModelName, appoggio As String
            Dim CoilIdx, fant As Integer
            Dim CoilNum As Integer

            Dim ModelName As String

            fant = inp(ActualPos).FanType
            FirstMd = GiveFirstMod()
            LastMd = NumModel(fant)
            CoilIdx = GiveNumOfCoilTypes()

            ' FORO is the size index for FC(...).SZ and ModelNamesPlus. The lookup tables again
            ' receive FORO - 1, except the SK tables, which receive FORO.
            For FORO = FirstMd To LastMd
                appoggio = "-"
                For CoilNum = 1 To CoilIdx
                    ' CoilType is a module global, so it keeps the last coil type after the run.
                    ' GiveThisSizeModels is repeated for each coil type of the same size.
                    CoilType = CoilNum

                    GiveThisSizeModels(FORO)

                    If Not ThereIsModelByCoil(CoilType) Then Continue For


                    RangeName = FC(fant).Model
                    SizeName = FC(fant).SZ(FORO).Nam(CoilType)
                    ' Empty or "-" size names jump to Salta_modello, the end of the inner loop
                    ' body, which acts as Continue For.
                    If SizeName = "" Or SizeName = "-" Then
                        GoTo Salta_modello
                    End If
                    RefineSizeName(RangeName, SizeName, FORO, CoilType)

                    ' Example: range "CRC" and size "07" give "CRC 07" for most users and "CRC07"
                    ' for the listed series and users. One user puts "-" between them for fan
                    ' types 1 and 10.
                    If IsUser("SYTANIX") Then
                        If fant = 1 Or fant = 10 Then
                            ModelName = RangeName + "-" + SizeName
                        Else
                            ModelName = RangeName + SizeName
                        End If
                    Else
                        If IS_ATLAS() Or IS_ATLAS_ECM() Or IS_EXPORT() Or IS_EXPORT_ECM() Or IsUser("WELNOTIA MTA QUAVEVEL GARRINIX") Then
                            ModelName = RangeName + SizeName
                        ElseIf IsUser("MELREMEX") And (IS_CRC() Or IS_CRC_ECM()) Then
                            ModelName = RangeName + SizeName
                        Else
                            ModelName = RangeName + " " + SizeName
                        End If
                    End If


                    ' For this user and the SK types, the joined name is discarded and taken from
                    ' the SK model table, indexed by the pipe code from FAIR_SK_PIPE_E, the size,
                    ' the coil, the motor type and Esecuz - 1.
                    If IsUser("FAIR") And (IS_SK() Or IS_SKECM()) Then '24/01/2017
                        Dim fan_ecm As Integer = IIf(IS_SK(), 0, 1)
                        Dim ExecIdx As Integer = inp(ActualPos).Esecuz - 1
                        ' Motor_IE2 flips SK_Version_ELVIRA, so 0 becomes 1 and 1 becomes 0.
                        Dim Motor_IE2 As Object = 1 - inp(ActualPos).SK_Version_ELVIRA

                        Dim pipelenght As Integer = FAIR_SK_PIPE_E()

                        ModelName = Trim(FAIR_SK_MODELS(pipelenght, FORO, CoilType - 1, fan_ecm, ExecIdx, Motor_IE2))
                    End If


                    ' This user's tables overwrite ModelName entirely, so the spacing chosen above
                    ' does not reach them. Indices are shifted by 1 except for the SK table.
                    If IsUser("MELREMEX") Then
                        If IS_CRSO() Or IS_CRS_ECM() Then
                            Dim CRSType As Integer
                            Dim Filt As Integer = inp(ActualPos).Filter
                            Dim S As Integer = inp(ActualPos).Connection_Side
                            If IS_CRSO() Then CRSType = 0 Else CRSType = 1

                            ModelName = MELREMEX_CRS_MODELS(CRSType, FORO - 1, CoilType - 1, Filt, S)
                        End If
                        If IS_CRSL() Or IS_CRSL_ECM() Then
                            Dim CRSType As Integer
                            Dim Filt As Integer = IIf(inp(ActualPos).Filter > 0, 1, 0)
                            Dim S As Integer = IIf(inp(ActualPos).Connection_Side > 0, 1, 0)
                            If IS_CRSL() Then CRSType = 0 Else CRSType = 1
                            ModelName = MELREMEX_CRSL_MODELS(CRSType, FORO - 1, CoilType - 1, Filt, S)
                        End If



                        If IS_CVP() Or IS_CVP_ECM() Then 'CVP

                            If CoilType = 1 Then 'OR THIS FUNCTION IS CALLED ONLY FOR COIL TYPE=1,
                                'OTHERWAISE IT MUST BE TYPE-COIL DEPENDENT 
                                'BUT CVP IS ONLY SINGLE TUBE VERSION

                                Dim CVPType As Integer = IIf(IS_CVP(), 0, 1)
                                Dim InputCav As Object = inp(ActualPos).Esecuz
                                Dim CT As Integer = 0
                                If InputCav And CVP_CodeOf(CVP_indexof_RemoteControl) Then CT = 1
                                If InputCav And CVP_CodeOf(CVP_indexof_MBelectronicBoard) Then CT = 2

                                Dim ElHeat As Integer = IIf(InputCav And CVP_CodeOf(CVP_indexof_ElectricHeater), 1, 0)

                                Dim V As Integer = 0 'NORMAL
                                If InputCav And CVP_CodeOf(CVP_indexof_TwoWayValve) Then V = 1
                                If InputCav And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then V = 2

                                ModelName = MELREMEX_CVP_MODELS(CVPType, FORO - 1, V, CT, ElHeat)
                            Else
                                ModelName = "-"
                            End If
                        End If

                        If IS_CCN() Or IS_CCN_ECM() Then 'CCN
                            Dim CCNType As Integer
                            Dim Filt As Integer = inp(ActualPos).Filter
                            Dim S As Integer = inp(ActualPos).Connection_Side
                            If IS_CCN() Then CCNType = 0 Else CCNType = 1
                            Dim H As Integer = inp(ActualPos).Height
                            Dim Sp As Integer = inp(ActualPos).SpeedRange
                            ModelName = MELREMEX_CCN_MODELS(CCNType, FORO - 1, CoilType - 1, Filt, H, Sp, S)

                        End If

                        If IS_SK() Or IS_SKECM() Then 'SK
                            Dim SKType As Integer = IIf(IS_SK(), 0, 1)
                            Dim SK_Version_MB As Integer = inp(ActualPos).SK_Version_MB 'MODBOARD
                            Dim SK_Version_Eectric_Res As Integer = inp(ActualPos).SK_Version_Eectric_Res 'ELE_RES

                            ModelName = MELREMEX_SK_MODELS(FORO, CoilType - 1, SKType, SK_Version_MB, SK_Version_Eectric_Res)
                        End If

                        If IS_SKJECM() Then 'SK
                            'FAN_ELE, MB_FAN,  MB_FAN_ELE

                            Dim SK_Version_MB As Integer = inp(ActualPos).SK_Version_MB 'MODBOARD
                            Dim SK_Version_Eectric_Res As Integer = inp(ActualPos).SK_Version_Eectric_Res 'ELE_RES
                            ModelName = MELREMEX_SKJ_MODELS(FORO - 1, CoilType - 1, SK_Version_MB, SK_Version_Eectric_Res)

                        End If

                        If IS_MTL() Then 'MT
                            Dim S As Integer = inp(ActualPos).Connection_Side
                            ModelName = MELREMEX_MT_MODELS(FORO - 1, CoilType - 1, S)
                        End If
                        If IS_MTL_ECM() Then 'MT ECM
                            Dim S As Integer = inp(ActualPos).Connection_Side
                            ModelName = MELREMEX_MTLECM_MODELS(FORO - 1, CoilType - 1, S)
                        End If

                        If IS_CRC() Or IS_CRC_ECM() Then 'CRC
                            Dim CT As Integer = inp(ActualPos).Esecuz - 1  'from 1to 3 -> 0 to 2
                            Dim Filt As Integer = inp(ActualPos).Filter - 2     'from 1to 4 -> 0 to 2
                            Dim S As Integer = inp(ActualPos).Connection_Side
                            Dim Sp As Integer = inp(ActualPos).SpeedRange

                            If IS_CRC() Then ModelName = MELREMEX_CRC_MODELS(CT, FORO - 1, CoilType - 1, Filt, S, Sp)
                            If IS_CRC_ECM() Then ModelName = MELREMEX_CRC_ECM_MODELS(CT, FORO - 1, CoilType - 1, Filt, S)

                        End If

                    End If



                    If IsUser("JALRAREL") Then
                        ' Esecuz 1 to 3 becomes table index 0 to 2 for the tables below.
                        Dim CT As Integer = inp(ActualPos).Esecuz - 1  'from 1to 3 -> 0 to 2
                        If ModelName = "" Or ModelName = "-" Then GoTo Salta_modello

                        If IS_CRC() Or IS_CRC_ECM() Then 'CRC

                            If IS_CRC() Then ModelName = JALRAREL_CRC_MODELS(CT, FORO - 1, CoilType - 1)
                            If IS_CRC_ECM() Then ModelName = JALRAREL_CRC_ECM_MODELS(CT, FORO - 1, CoilType - 1)
                        End If
                        If IS_CCN() Then ModelName = JALRAREL_CCN_MODELS(FORO - 1, CoilType - 1)
                        If IS_CCN_ECM() Then ModelName = JALRAREL_CCN_ECM_MODELS(FORO - 1, CoilType - 1)
                        If IS_SK() Or IS_SKECM() Then ModelName = JALRAREL_SK_MODELS(FORO, CoilType - 1, CT, IIf(IS_SK(), 0, 1))
                        If IS_SKJECM() Then ModelName = JALRAREL_SKJ_MODELS(FORO - 1, CoilType - 1, CT)

                        If IS_CVP() Or IS_CVP_ECM() Then 'CVP
                            If CoilType = 1 Then 'OR THIS FUNCTION IS CALLED ONLY FOR COIL TYPE=1,
                                'OTHERWAISE IT MUST BE TYPE-COIL DEPENDENT 
                                'BUT CVP IS ONLY SINGLE TUBE VERSION
                                Dim CVPType As Integer = IIf(IS_CVP(), 0, 1)
                                Dim inputecs As Object = inp(ActualPos).Esecuz
                                Dim CtrlType As Integer = 0
                                If inputecs And CVP_CodeOf(CVP_indexof_RemoteControl) Then CtrlType = 1
                                If inputecs And CVP_CodeOf(CVP_indexof_MBelectronicBoard) Then CtrlType = 2

                                Dim ElHeat As Integer = IIf(inputecs And CVP_CodeOf(CVP_indexof_ElectricHeater), 1, 0)

                                Dim V As Integer = 0 'NORMAL
                                If inputecs And CVP_CodeOf(CVP_indexof_TwoWayValve) Then V = 1
                                If inputecs And CVP_CodeOf(CVP_indexof_ThreeWayValve) Then V = 2

                                ModelName = JALRAREL_CVP_MODELS(CVPType, FORO - 1, V, CtrlType, ElHeat)
                            Else
                                ModelName = "-"
                            End If
                        End If
                    End If


                    'SET OF DIFFERENT MODELS
                    If ModelName = "" Or ModelName = "-" Then GoTo Salta_modello


                    ' appoggio starts as "-" for each size. The first model replaces it and later
                    ' ones follow after three spaces, e.g. "A 1   A 2".
                    If appoggio = "-" Then
                        appoggio = ""
                    Else
                        appoggio = appoggio + "   "
                    End If
                    appoggio = appoggio + ModelName

                    ' For these users a CVP size keeps only the CVP_MODEL name, replacing what was
                    ' gathered for that size so far; the index passed is the raw Esecuz.
                    If IsUser("CARRIER TALTAVIO") Then
                        If IS_CVP() Or IS_CVP_ECM() Then
                            Dim EC As Short = 0
                            If IS_CVP_ECM() Then EC = 1
                            Dim sk_idx As Integer = inp(ActualPos).Esecuz
                            appoggio = CVP_MODEL(EC, FORO, sk_idx)
                        End If
                    End If


Salta_modello:
                Next
                ' Stored once per size after all coil types, so a size whose coil types were all
                ' skipped stores "-".
                ModelNamesPlus(FORO) = appoggio
            Next

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Returns the pipe column for the SK table. One coil or fewer gives 0 without the electric
    ''' flag and 1 with it; exactly two coils give 2. Any other coil count leaves k at 0.
    ''' </summary>
    Public Function FAIR_SK_PIPE_E() As Integer

        Dim k As Integer 'NORMAL 'PIPE
        If inp(ActualPos).NumOfCoils <= 1 Then
            If inp(ActualPos).SK_Version_Eectric_Res = 0 Then
                k = 0
            Else
                k = 1
            End If

        Else
            If inp(ActualPos).NumOfCoils = 2 Then   '2 rows  with  5 rows
                k = 2
            End If

        End If
        Return k


    End Function


    ''' <summary>
    ''' Each IS_ helper compares FanType of inp(ActualPos) with one srs member, so the answers
    ''' follow whichever position ActualPos points at when called.
    ''' </summary>
    Public Function IS_CRC() As Boolean
        Return inp(ActualPos).FanType = srs.CRC
    End Function

    Public Function IS_CRC_ECM() As Boolean
        Return inp(ActualPos).FanType = srs.CRC_ECM
    End Function

    Public Function IS_CRT() As Boolean
        Return inp(ActualPos).FanType = srs.CRT
    End Function

    Public Function IS_CRR() As Boolean
        Return inp(ActualPos).FanType = srs.CRR
    End Function

    Public Function IS_CFR() As Boolean
        Return inp(ActualPos).FanType = srs.CFR
    End Function

    Public Function IS_CFF_ECM() As Boolean
        Return inp(ActualPos).FanType = srs.CFF_ECM
    End Function

    Public Function IS_CRR_ECM() As Boolean
        Return inp(ActualPos).FanType = srs.CRR_ECM
    End Function

    Public Function IS_CRSO() As Boolean
        Return inp(ActualPos).FanType = srs.CRSO
    End Function
    Public Function IS_CRSL() As Boolean
        Return inp(ActualPos).FanType = srs.CRSL
    End Function
    ''' <summary>
    ''' The SK family is split across IS_SK, IS_SKECM and IS_SKJECM, so code meant for every SK
    ''' variant has to test all three.
    ''' </summary>
    Public Function IS_SK() As Boolean
        Return inp(ActualPos).FanType = srs.SK
    End Function
    Public Function IS_CCN() As Boolean
        Return inp(ActualPos).FanType = srs.CCN
    End Function
    Public Function IS_CVP() As Boolean
        Return inp(ActualPos).FanType = srs.CVP
    End Function
    Public Function IS_CVP_ECM() As Boolean
        Return inp(ActualPos).FanType = srs.CVP_ECM
    End Function
    Public Function IS_CRTECM() As Boolean
        Return inp(ActualPos).FanType = srs.CRTECM
    End Function
    Public Function IS_CRS_ECM() As Boolean
        Return inp(ActualPos).FanType = srs.CRS_ECM
    End Function
    Public Function IS_CRSL_ECM() As Boolean
        Return inp(ActualPos).FanType = srs.CRSL_ECM
    End Function
    Public Function IS_CCN_ECM() As Boolean
        Return inp(ActualPos).FanType = srs.CCN_ECM
    End Function
    Public Function IS_MTL() As Boolean
        Return inp(ActualPos).FanType = srs.MTL
    End Function
    Public Function IS_MTL_ECM() As Boolean
        Return inp(ActualPos).FanType = srs.MTL_ECM
    End Function
    Public Function IS_SKECM() As Boolean
        Return inp(ActualPos).FanType = srs.SKECM
    End Function
    Public Function IS_SKJECM() As Boolean
        Return inp(ActualPos).FanType = srs.SKJ_ECM
    End Function
    Public Function IS_ATLAS() As Boolean
        Return inp(ActualPos).FanType = srs.ATLAS
    End Function
    Public Function IS_ATLAS_ECM() As Boolean
        Return inp(ActualPos).FanType = srs.ATLAS_ECM
    End Function
    Public Function IS_EXPORT() As Boolean
        Return inp(ActualPos).FanType = srs.EXPORT
    End Function
    Public Function IS_EXPORT_ECM() As Boolean
        Return inp(ActualPos).FanType = srs.EXPORT_ECM
    End Function


    ''' <summary>
    ''' Chooses the CVP option layout for the current user: the array index that holds each option,
    ''' the group number of each index and the bit code of each option. CVP_NumOf is set to the
    ''' three-way-valve index, which CVP_EsecuzName uses as its loop bound. It must run before any
    ''' routine tests Esecuz against CVP_CodeOf.
    ''' </summary>
    Public Sub Set_Base_Values_For_CVP_Version()


        If IsUser("DRAVIRIA") Then   'For DRAVIRIA
            CVP_NumOf = creator.CVP_DRAVIRIA.CVP_Indexof_ThreeWayValve
            CVP_indexof_ElectricHeater = creator.CVP_DRAVIRIA.CVP_Indexof_ElectricHeater
            CVP_indexof_RemoteControl = creator.CVP_DRAVIRIA.CVP_indexof_RemoteControl
            CVP_indexof_MBelectronicBoard = creator.CVP_DRAVIRIA.CVP_indexof_MBelectronicBoard
            CVP_indexof_TwoWayValve = creator.CVP_DRAVIRIA.CVP_indexof_TwoWayValve
            CVP_indexof_ThreeWayValve = creator.CVP_DRAVIRIA.CVP_indexof_ThreeWayValve
            ' ReDim without Preserve clears DescrOfVERSIONS_CVP, so descriptions must be filled
            ' after this call.
            ReDim DescrOfVERSIONS_CVP(CVP_NumOf)

            ' In this layout the remote control and MB board share group 1 and the two valves
            ' share group 2, matching the either-or tests in RefineSizeName.
            GROUP_VERSION_CVP(creator.CVP_DRAVIRIA.CVP_indexof_RemoteControl) = 1
            GROUP_VERSION_CVP(creator.CVP_DRAVIRIA.CVP_indexof_MBelectronicBoard) = 1
            GROUP_VERSION_CVP(creator.CVP_DRAVIRIA.CVP_indexof_TwoWayValve) = 2
            GROUP_VERSION_CVP(creator.CVP_DRAVIRIA.CVP_indexof_ThreeWayValve) = 2


        ElseIf IsUser("CARRIER") Then   'For CARRIER
            CVP_NumOf = creator.CVP_CARRIER.CVP_Indexof_ThreeWayValve
            CVP_indexof_RemoteControl = creator.CVP_CARRIER.CVP_indexof_RemoteControl
            CVP_indexof_ElectricHeater = creator.CVP_CARRIER.CVP_Indexof_ElectricHeater
            CVP_indexof_TwoWayValve = creator.CVP_CARRIER.CVP_indexof_TwoWayValve
            CVP_indexof_ThreeWayValve = creator.CVP_CARRIER.CVP_indexof_ThreeWayValve
            CVP_indexof_MBelectronicBoard = creator.CVP_CARRIER.CVP_indexof_MBelectronicBoard

            ReDim DescrOfVERSIONS_CVP(CVP_NumOf)

            ' This layout puts the remote control in group 0, the heater in group 1 and the two
            ' valves in group 2; no group is set for the MB board.
            GROUP_VERSION_CVP(CVP_indexof_RemoteControl) = 0
            GROUP_VERSION_CVP(CVP_indexof_ElectricHeater) = 1
            GROUP_VERSION_CVP(CVP_indexof_TwoWayValve) = 2
            GROUP_VERSION_CVP(CVP_indexof_ThreeWayValve) = 2
        Else
            CVP_NumOf = creator.CVP_STANDARD.CVP_Indexof_ThreeWayValve
            CVP_indexof_ElectricHeater = creator.CVP_STANDARD.CVP_Indexof_ElectricHeater
            CVP_indexof_RemoteControl = creator.CVP_STANDARD.CVP_indexof_RemoteControl
            CVP_indexof_MBelectronicBoard = creator.CVP_STANDARD.CVP_indexof_MBelectronicBoard
            CVP_indexof_TwoWayValve = creator.CVP_STANDARD.CVP_indexof_TwoWayValve
            CVP_indexof_ThreeWayValve = creator.CVP_STANDARD.CVP_indexof_ThreeWayValve

            ReDim DescrOfVERSIONS_CVP(CVP_NumOf)

            ' The heater stands alone in group 0, the two control options share group 1 and the
            ' valves group 2.
            GROUP_VERSION_CVP(creator.CVP_STANDARD.CVP_indexof_ElectricHeater) = 0
            GROUP_VERSION_CVP(creator.CVP_STANDARD.CVP_indexof_RemoteControl) = 1
            GROUP_VERSION_CVP(creator.CVP_STANDARD.CVP_indexof_MBelectronicBoard) = 1
            GROUP_VERSION_CVP(creator.CVP_STANDARD.CVP_indexof_TwoWayValve) = 2
            GROUP_VERSION_CVP(creator.CVP_STANDARD.CVP_indexof_ThreeWayValve) = 2
        End If


        ' The bit codes are the same for every user; only the index each one is stored at differs.
        ' Esecuz And CVP_CodeOf(CVP_indexof_TwoWayValve) is nonzero exactly when the two-way-valve
        ' bit is set.
        CVP_CodeOf(CVP_indexof_ElectricHeater) = creator.CVP_CODES.CVP_ElectricHeater
        CVP_CodeOf(CVP_indexof_RemoteControl) = creator.CVP_CODES.CVP_RemoteControl
        CVP_CodeOf(CVP_indexof_MBelectronicBoard) = creator.CVP_CODES.CVP_MBelectronicBoard
        CVP_CodeOf(CVP_indexof_TwoWayValve) = creator.CVP_CODES.CVP_TwoWayValve
        CVP_CodeOf(CVP_indexof_ThreeWayValve) = creator.CVP_CODES.CVP_ThreeWayValve


    End Sub
    ''' <summary>
    ''' Does the same setup for CFF, where CFF_NumOf is the TOUCH index and bounds CFF_EsecuzName.
    ''' MV and IV share group 111, the two valves group 1, and the ECO and TOUCH commands group 2.
    ''' These groups match the pairs in which RefineSizeName lets the later check win.
    ''' </summary>
    Public Sub Set_Base_Values_For_CFF_Version()

        CFF_NumOf = creator.CFF.CFF_Indexof_Command_TOUCH
        CFF_indexof_MV = creator.CFF.CFF_indexof_MV
        CFF_indexof_IV = creator.CFF.CFF_indexof_IV
        CFF_indexof_TwoWayValve = creator.CFF.CFF_indexof_TwoWayValve
        CFF_indexof_ThreeWayValve = creator.CFF.CFF_indexof_ThreeWayValve
        CFF_indexof_Command_ECO = creator.CFF.CFF_indexof_Command_ECO
        CFF_indexof_Command_TOUCH = creator.CFF.CFF_indexof_Command_TOUCH

        GROUP_VERSION_CFF(creator.CFF.CFF_indexof_MV) = 111                     '111              CFFMV
        GROUP_VERSION_CFF(creator.CFF.CFF_indexof_IV) = 111                     '111                CFFIV
        GROUP_VERSION_CFF(creator.CFF.CFF_indexof_TwoWayValve) = 1                      '1       CFF2V
        GROUP_VERSION_CFF(creator.CFF.CFF_indexof_ThreeWayValve) = 1                      '1       CFF3V
        GROUP_VERSION_CFF(creator.CFF.CFF_indexof_Command_ECO) = 2                      '2       CFFECO
        GROUP_VERSION_CFF(creator.CFF.CFF_indexof_Command_TOUCH) = 2                      '2      CFFTOUCH

        CFF_CodeOf(CFF_indexof_MV) = creator.CFF_CODES._MV
        CFF_CodeOf(CFF_indexof_IV) = creator.CFF_CODES._IV
        CFF_CodeOf(CFF_indexof_TwoWayValve) = creator.CFF_CODES._2V
        CFF_CodeOf(CFF_indexof_ThreeWayValve) = creator.CFF_CODES._3V
        CFF_CodeOf(CFF_indexof_Command_ECO) = creator.CFF_CODES._ECO
        CFF_CodeOf(CFF_indexof_Command_TOUCH) = creator.CFF_CODES._TOUCH

    End Sub

    ''' <summary>
    ''' Gives the number of coil types FindModels2 tries per size: 4 unless a rule below overrides
    ''' it. The Ifs run in sequence and the last match wins, so CRS ECM is set to 6 and then to 5
    ''' and returns 5. Example: MTL returns 6 and CVP returns 1.
    ''' </summary>
    Public Function GiveNumOfCoilTypes() As Short
        Dim fant As Integer = inp(ActualPos).FanType
        Dim CoilIdx As Short = 4
        If IS_ATLAS() Or IS_ATLAS_ECM() Or IS_EXPORT() Or IS_EXPORT_ECM() Then CoilIdx = 3
        If IS_MTL_ECM() Or IS_MTL() Then CoilIdx = 6
        If IS_CRSO() Then CoilIdx = 6
        If IS_CRSL() Then CoilIdx = 6
        If IS_CRSL_ECM() Then CoilIdx = 6
        If IS_CRS_ECM() Then CoilIdx = 6
        If IS_CRC() Then CoilIdx = 5
        If IS_CRC_ECM() Then CoilIdx = 5
        If IS_CRS_ECM() Then CoilIdx = 5
        If IS_CVP() Or IS_CVP_ECM() Or IS_CRR_ECM() Then CoilIdx = 1
        If IS_CFR() Or IS_CFF_ECM() Then CoilIdx = 1
        If IS_CCN() Or IS_CCN_ECM() Then CoilIdx = 5
        Return CoilIdx


    End Function


    ''' <summary>
    ''' Lists, in index order, the descriptions of every option whose bit is set in Esecuz, joined
    ''' with " + ". Bits at indices 1 and 3 give "D1 + D3", where Dn is DescrOfVERSIONS_CVP(n); no
    ''' bits set gives "".
    ''' </summary>
    Public Function CVP_EsecuzName() As String
        Dim SS As String = ""

        Dim i As Integer
        For i = 0 To CVP_NumOf
            If inp(ActualPos).Esecuz And CVP_CodeOf(i) Then AddOne_DescrOfVERSION(SS, DescrOfVERSIONS_CVP(i))
        Next
        Return SS
    End Function

    ''' <summary>
    ''' Does the same for CFF options, reading DescrOfVERSIONS_CFF up to CFF_NumOf.
    ''' </summary>
    Public Function CFF_EsecuzName() As String
        Dim SS As String = ""

        Dim i As Integer
        For i = 0 To CFF_NumOf
            If inp(ActualPos).Esecuz And CFF_CodeOf(i) Then AddOne_DescrOfVERSION(SS, DescrOfVERSIONS_CFF(i))
        Next
        Return SS
    End Function

    ''' <summary>
    ''' A Filter value of 1 or 2 adds one of the first two descriptions and Plenum 1 adds the third.
    ''' For one user, Connection_Side 1 adds the fourth.
    ''' </summary>
    Public Function MTO_EsecuzName() As String
        Dim SS As String = ""
        If inp(ActualPos).Filter = 1 Then AddOne_DescrOfVERSION(SS, DescrOfVERSION_MT(1))
        If inp(ActualPos).Filter = 2 Then AddOne_DescrOfVERSION(SS, DescrOfVERSION_MT(2))
        If inp(ActualPos).Plenum = 1 Then AddOne_DescrOfVERSION(SS, DescrOfVERSION_MT(3))
        If IsUser("MELREMEX") Then 'MT
            If inp(ActualPos).Connection_Side = 1 Then AddOne_DescrOfVERSION(SS, DescrOfVERSION_MT(4))
        End If
        Return SS
    End Function

    ''' <summary>
    ''' Appends DESCR with " + " in front only when a already holds text, so the first item has no
    ''' leading separator. An empty DESCR after existing text still adds the separator.
    ''' </summary>
    Private Sub AddOne_DescrOfVERSION(ByRef a As String, DESCR As String)
        If a <> "" Then a = a + " + "
        a = a + DESCR
    End Sub

    ''' <summary>
    ''' Filter codes differ by series. For the CRC types, 3 means G3 and 1 means no filter (see the
    ''' helper below), while the CRS, CCN and MTL types use 1 for G3. Other series return False.
    ''' </summary>
    Public Function Is_Melremex_G3_Filter() As Boolean
        If IS_CRC() Or IS_CRC_ECM() Then
            Return (inp(ActualPos).Filter = 3)
        ElseIf IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then
            Return inp(ActualPos).Filter = 1
        ElseIf IS_CCN() Or IS_CCN_ECM() Then
            Return inp(ActualPos).Filter = 1
        ElseIf IS_MTL_ECM() Or IS_MTL() Then
            Return inp(ActualPos).Filter = 1
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Connection_Side 1 means right for the listed series. Any other series returns False, which
    ''' the naming code turns into L.
    ''' </summary>
    Public Function Is_Melremex_Connection_Side_Right() As Boolean
        If IS_MTL_ECM() Or IS_MTL() Or
            IS_MTL_ECM() Or
           IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Or
           IS_CRC() Or IS_CRC_ECM() Or IS_CCN() Or IS_CCN_ECM() Then
            Return inp(ActualPos).Connection_Side = 1
        Else
            Return False
        End If
    End Function


    Public Function Is_Melremex_Without_Filter() As Boolean
        If IS_CRC() Or IS_CRC_ECM() Then
            Return (inp(ActualPos).Filter = 1)
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Height 1 counts as special only for the CCN types.
    ''' </summary>
    Public Function Is_Melremex_Special_Height() As Boolean
        If IS_CCN() Or IS_CCN_ECM() Then
            Return (inp(ActualPos).Height = 1)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' SpeedRange 1 counts as special for the CRC and CCN types; every other series returns False.
    ''' </summary>
    Public Function Is_Melremex_Special_Speed() As Boolean
        If IS_CRC() Or IS_CRC_ECM() Then
            Return (inp(ActualPos).SpeedRange = 1)
        ElseIf IS_CCN() Or IS_CCN_ECM() Then
            Return (inp(ActualPos).SpeedRange = 1)
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Has no field of its own: it reads and writes Esecuz of the current position, so setting it
    ''' changes the version that every Esecuz-based test sees.
    ''' </summary>
    Public Property Is_Melremex_RETURN_AIR_SIDE As Integer
        Get
            Return inp(ActualPos).Esecuz  'use other variable....
        End Get
        Set(value As Integer)
            inp(ActualPos).Esecuz = value    'use other variable....
        End Set
    End Property

    ''' <summary>
    ''' Returns a description from the Exec table only for one user: the Russian text when
    ''' Lang_Name_Code is "RU" and the English text otherwise, with Nothing turned into "". Every
    ''' other user gets "".
    ''' </summary>
    Function GET_MODEL_DESCR_BY_EXECUTION(esecuz As Integer, idx_Coil As Integer, FanType As Integer) As String

        Dim description As String = ""

        If IsUser("GARRINIX") Then
            If Lang_Name_Code = "RU" Then
                description = Exec(esecuz).MODEL_DESCR_BY_EXECUTION_RUSS(idx_Coil, FanType)
            Else
                description = Exec(esecuz).MODEL_DESCR_BY_EXECUTION_ENGL(idx_Coil, FanType)
            End If
            If description = Nothing Then
                description = ""
            End If
        End If
        Return description
    End Function
End Module
