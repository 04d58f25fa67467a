' Loads fan-coil technical data from spreadsheet sheets into the program's global tables.
' Read_DATITEC points the shared XLS_tb at one WORK_BOOK sheet after another and calls a reader
' for each. The readers share module-level cursors (RowPos, FanTyp, SizeIdx, CoilIdx, SpeedIdx)
' and the Fld row buffer. Several readers continue from the RowPos left by the previous one, so
' the order of calls on a sheet is part of the layout. Option Compare Text makes string
' comparisons such as PROGRAM_SUBTYPE = "FRANCE" case-insensitive.
Option Compare Text
Imports System.Math
Imports SpreadsheetLight

Partial Module WTAB_DATITEC2

    '03.2017
    'gestione connessione moduli ECM chiocciola - riziomi
    '(vedi FANS_DB_CREATE determinare il relativo indice : 8)
    '0=FC1/FC2 1=FC4, 2=FC9 3=FC16 4=FC22
    Public CRSO_m3h(,,) As Single
    Public CRSO_Pascal(,,) As Single
    Public CRSO_Watt(,,) As Single
    Public CRSO_max_col(,) As Integer


    '10.2018 MT ECM
    Public MT_m3h(,,) As Single
    Public MT_Pascal(,,) As Single
    Public MT_Watt(,,) As Single
    Public MT_max_col(,) As Integer

    ''' <summary>
    ''' The CRSL and CRSL_ECM airflow tables have one dimension fewer than their Pascal and Watt
    ''' tables, and MTL_ECM has one more dimension in Pascal and Watt than in airflow.
    ''' </summary>
    Public CRSL_m3h(,) As Single
    Public CRSL_Pascal(,,) As Single
    Public CRSL_Watt(,,) As Single
    Public CRSL_max_col() As Integer

    Public CRSL_ECM_m3h(,) As Single
    Public CRSL_ECM_Pascal(,,) As Single
    Public CRSL_ECM_Watt(,,) As Single
    Public CRSL_ECM_max_col() As Integer

    Public MTL_ECM_m3h(,,) As Single
    Public MTL_ECM_Pascal(,,,) As Single
    Public MTL_ECM_Watt(,,,) As Single
    Public MTL_ECM_max_col(,) As Integer

    Public FAIR_SK_ACCESSORIES_USE_TABLE(,,,,,,) As Integer
    Public FAIR_SK_ACCESSORY_CODES() As Integer

    '01.2017/09.2018 predisposizione inserimento batterie maggiorate
    '(reading layout)
    Dim XLS_tb()() As String

    ''' <summary>
    ''' These are scratch state shared by every reader in this module, so a value left by one reader
    ''' is seen by the next unless it is set again. Readers that step through a sheet with RowPos
    ''' depend on this.
    ''' </summary>
    Dim RowPos As Short
    Dim SpeedIdx As Short
    Dim FanTyp As Short
    Dim SizeIdx As Short
    Dim CoilIdx As Short
    Dim CoilTypeIdx As Short
    Dim a As String
    Dim J As Short
    Dim k As Short
    ''' <summary>
    ''' Fld holds the fields of the current row, indices 0 to 60; the readers address columns by
    ''' fixed index, and some blocks address them in reverse order of speed.
    ''' </summary>
    Dim Fld(60) As String
    Dim Coil_Idx_For_Airflow As Short
    Dim i As Short
    Dim v As Single
    Dim FLDShift As Short

    Dim CoeffFreddo_CRS_ECM(4, 6) As Single
    Public MotorW_SKECM14(3) As Object
    Public CFF_FACTORS(5) As CFF_FACTOR
    Public SorteList_PRICES As New SortedList(Of String, String)
    ''' <summary>
    ''' These four tables have the same shape, so one index tuple names the price, model,
    ''' description and part code of the same entry.
    ''' </summary>
    Public FAIR_SK_PRICES(2, 6, 2, 1, 2, 1) As Single
    Public FAIR_SK_MODELS(2, 6, 2, 1, 2, 1) As String
    Public FAIR_SK_MODELDESCR(2, 6, 2, 1, 2, 1) As String
    Public FAIR_SK_PART_CODES(2, 6, 2, 1, 2, 1) As String

    ''' <summary>
    ''' Every row after row 0 is read up to the last row of the sheet. Fields 3 to 8 give the six
    ''' indices of CERTIF_VALS, fields 0 to 2 give the values, and a negative fan index makes the
    ''' row be skipped.
    ''' </summary>
    Private Sub Read_CERTIF()
        Dim Fanidx As Short
        ' This local SizeIdx hides the module-level one, so loading certification data leaves the
        ' shared cursor untouched.
        Dim SizeIdx As Short
        Dim CertSpeedIdx As Short
        Dim FreeColings_Idx As Short
        Dim FGas_RefrigType_Idx As Short
        Dim FKWDriver As Short
        Dim WRIF As New PUBLIC_DEFS.CERTIF_Data
        Try
            RowPos = 1
            Do While RowPos <= XLS_tb.GetUpperBound(0)
                Fanidx = ValFromField(3)
                If Fanidx >= 0 Then
                    SizeIdx = ValFromField(4)
                    CertSpeedIdx = ValFromField(5)
                    FreeColings_Idx = ValFromField(6)
                    FGas_RefrigType_Idx = ValFromField(7)
                    FKWDriver = ValFromField(8)

                    WRIF.kPa = ValFromField(0)
                    WRIF.kWTot = ValFromField(1)
                    ' At certification speed index 0 the sensible capacity is not read from field
                    ' 2 but set equal to the total capacity.
                    If CertSpeedIdx = 0 Then
                        WRIF.kWSens = WRIF.kWTot
                    Else
                        WRIF.kWSens = ValFromField(2)
                    End If

                    CERTIF_VALS(Fanidx, SizeIdx, CertSpeedIdx, FreeColings_Idx, FGas_RefrigType_Idx, FKWDriver) = WRIF

                End If
                RowPos = RowPos + 1
            Loop

        Catch ex As Exception
            ' Rows stored before the exception stay in CERTIF_VALS; only the error code 51 and the
            ' message show that loading stopped early.
            FANCOIL_SELECTION_ERROR_CODE = 51
            Utils.DoMsgBox(ex.ToString, 30000)
        End Try

    End Sub
    ''' <summary>
    ''' The sheet in WORK_BOOK(10) holds blocks for many fan families, and the readers from
    ''' ReadSKDATA to Read_MTL_ECM_data run over it in this order. ReadSKDATA sets RowPos to 13, and
    ''' Read_SK_JUMBO_data moves forward from where Read_CRR_ECM_data stopped, so adding, removing
    ''' or reordering a reader moves every later block.
    ''' </summary>
    Public Sub Read_DATITEC()

        XLS_tb = WORK_BOOK(10)

        ReadSKDATA()
        ReadCRCdata()
        ReadCRSdata()
        ReadCCNdata()
        ReadCRRdata()
        ReadCRTdata()

        Read_CRT_ECM_data()
        ReadCRC_ECM_data()
        Read_MTO_data()
        Read_CVP_data()
        Read_ATLAS_data()
        Read_EXPORT_data()
        Read_CFF_ECM_data()
        Read_CRR_ECM_data()

        Read_SK_JUMBO_data()


        Read_CRSL_data()
        Read_CRSL_ECM_data()
        Read_MTL_ECM_data()

        ' From here on each reader gets its own sheet.
        XLS_tb = WORK_BOOK(2)
        Read_CRS_ECM_data()

        XLS_tb = WORK_BOOK(1)
        Read_CERTIF()

        XLS_tb = WORK_BOOK(14) 'SUPPLY WATT PASCAL
        Read_MTO_WATT_Pascal()

        XLS_tb = WORK_BOOK(8) 'SUPPLY WATT PASCAL
        Read_CRSO_WATT_Pascal()

        XLS_tb = WORK_BOOK(9) 'SUPPLY DBA
        Read_CRSO_DBA()

        XLS_tb = WORK_BOOK(15) 'SUPPLY dba
        Read_MTO_DBA()

        XLS_tb = WORK_BOOK(3) 'SUPPLY DBA
        Read_CRS_ECM_DBA()

        XLS_tb = WORK_BOOK(4) 'SUPPLY WATT PASCAL
        Read_CRSL_WATT_Pascal()

        XLS_tb = WORK_BOOK(5) 'SUPPLY DBA
        Read_CRSL_DBA()


        'CRSL_ECM
        XLS_tb = WORK_BOOK(6) 'SUPPLY WATT PASCAL
        Read_CRSL_ECM_WATT_Pascal()

        XLS_tb = WORK_BOOK(7) 'SUPPLY DBA
        Read_CRSL_ECM_DBA_M3H()


        XLS_tb = WORK_BOOK(16) 'SUPPLY WATT PASCAL
        Read_MTL_ECM_WATT_Pascal()

        XLS_tb = WORK_BOOK(17) 'SUPPLY DBA
        Read_MTL_ECM_DBA_M3H()


        XLS_tb = WORK_BOOK(22) 'gestione codici batteria-ventilatore fair-sk ecommerce : 19.04.2023
        READ_FAIR_SK_MODELS()


        ' France takes precedence over the GARREREL user. For any other setup the price list is
        ' not loaded here.
        If PROGRAM_SUBTYPE = "FRANCE" Then
            XLS_tb = WORK_BOOK(21) 'prezzi da listino xls contenuto in WORK_BOOK(21)
            Read_SorteList_PRICES()
        ElseIf IsUser("GARREREL") Then
            XLS_tb = WORK_BOOK(23) 'prezzi da listino xls contenuto in WORK_BOOK(23)
            Read_SorteList_PRICES()
        End If

    End Sub
    ''' <summary>
    ''' Reads fan type 22 for sizes 1 to NumModel(22): a block of two-pipe coil rows, then, after 6
    ''' rows, one row per size for the four-pipe coils, then, after 3 more rows, the speed table.
    ''' </summary>
    Private Sub Read_SK_JUMBO_data()

        FLDShift = 1

        RowPos = RowPos + 13
        FanTyp = 22
        CoilIdx = 1
        Dim nm As Integer = NumModel(22)
        CoilClassInXLS(FanTyp, CoilIdx) = 1

        For SizeIdx = 1 To nm
            READ_BATTERIE_CRS_CCN_CRT_SKJ_2_tubi()
        Next

        RowPos = RowPos + 6
        FLDShift = 2
        For SizeIdx = 1 To nm
            ' One row per size fills both the cooling coil 2, class 1, and the heating coil 3,
            ' class 3.
            GetTxtLin5XLS()
            CoilIdx = 2 : CoilClassInXLS(FanTyp, CoilIdx) = 1
            READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Freddo()
            CoilIdx = 3 : CoilClassInXLS(FanTyp, CoilIdx) = 3
            READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Caldo()
        Next

        RowPos = RowPos + 3
        FLDShift = 1

        SizeIdx = 1
        Do While SizeIdx <= nm
            GetTxtLin5XLS()
            ' Five speeds are read, and coils 1 to 3 get the same airflow and noise. Speed 1 takes
            ' AirFlowReal from Fld(2), AirFlow from Fld(17), dBa from Fld(11) and MotorW from
            ' Fld(16); speed 5 takes Fld(6), Fld(21), Fld(7) and Fld(12), so the noise and motor
            ' columns run from the highest speed down.
            For SpeedIdx = 1 To 5
                For CoilIdx = 1 To 3
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(1 + SpeedIdx))
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(16 + SpeedIdx))
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(12 - SpeedIdx))
                Next
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(17 - SpeedIdx))
            Next
            SizeIdx = SizeIdx + 1
        Loop

    End Sub
    ''' <summary>
    ''' RowPos is set to 13 outright here, so this reader fixes the start of sheet 10. Fan type 5
    ''' uses sizes 0 to 6 and fan type 13 uses sizes 1 to 5, and one separator row is skipped
    ''' between their blocks.
    ''' </summary>
    Private Sub ReadSKDATA()

        FLDShift = 1

        RowPos = 13
        FanTyp = 5
        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1

        For SizeIdx = 0 To 6
            READ_BATTERIE_SK_2_tubi()
        Next

        RowPos = RowPos + 1
        FanTyp = 13
        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1
        For SizeIdx = 1 To 5
            READ_BATTERIE_SK_2_tubi()
        Next

        FanTyp = 5
        RowPos = RowPos + 7
        ' Coil pairs 2/3 and 4/5 are the four-pipe cooling and heating coils. Fan type 5 marks
        ' coil 4 as class 2 and fan type 13 marks it as class 1.
        FLDShift = 2
        CoilClassInXLS(FanTyp, 2) = 1
        CoilClassInXLS(FanTyp, 3) = 3
        CoilClassInXLS(FanTyp, 4) = 2
        CoilClassInXLS(FanTyp, 5) = 3

        For SizeIdx = 0 To 6
            ' CoilTypeIdx takes 2 and then 4, so each size uses two rows: one for coils 2 and 3,
            ' and one for coils 4 and 5.
            For CoilTypeIdx = 2 To 4 Step 2
                READ_BATTERIE_SK_4_tubi()
            Next
        Next


        FanTyp = 13
        RowPos = RowPos + 1
        CoilClassInXLS(FanTyp, 2) = 1
        CoilClassInXLS(FanTyp, 3) = 3
        CoilClassInXLS(FanTyp, 4) = 1
        CoilClassInXLS(FanTyp, 5) = 3


        For SizeIdx = 1 To 5
            For CoilTypeIdx = 2 To 4 Step 2
                READ_BATTERIE_SK_4_tubi()
            Next
        Next

        FanTyp = 5
        RowPos = RowPos + 5

        For SizeIdx = 0 To 6
            GetTxtLin5XLS()
            ' With three speeds, speed 1 reads dBa from Fld(4) and MotorW from Fld(7), and speed 3
            ' reads Fld(2) and Fld(5).
            For SpeedIdx = 1 To 3
                For CoilIdx = 1 To 3
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(5 - SpeedIdx))
                Next
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(8 - SpeedIdx))
            Next
        Next

        RowPos = RowPos + 1
        For SizeIdx = 0 To 6
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating = DecP(Fld(5 - SpeedIdx))
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria = DecP(Fld(8 - SpeedIdx))
            Next
        Next

        RowPos = RowPos + 1
        For SizeIdx = 0 To 6
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                ' Cooling and heating throw distance are both filled from the same column.
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).ThrowDistanceCooling = DecP(Fld(5 - SpeedIdx))
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).ThrowDistanceHeating = DecP(Fld(5 - SpeedIdx))
            Next
        Next


        RowPos = RowPos + 2
        FanTyp = 13

        For SizeIdx = 1 To 5
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                For CoilIdx = 1 To 3
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(5 - SpeedIdx))
                Next
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(8 - SpeedIdx))
                ' Only size 1 gives the ECM motor power, from Fld(10), Fld(9) and Fld(8) for
                ' speeds 1 to 3; index 0 of MotorW_SKECM14 is not filled here.
                If SizeIdx = 1 Then
                    'MotorW of ECM Speeds
                    MotorW_SKECM14(SpeedIdx) = DecP(Fld(11 - SpeedIdx))
                End If
            Next
        Next

        RowPos = RowPos + 1
        For SizeIdx = 1 To 5
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating = DecP(Fld(5 - SpeedIdx))
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria = DecP(Fld(8 - SpeedIdx))
            Next
        Next

        RowPos = RowPos + 1
        For SizeIdx = 1 To 5
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).ThrowDistanceCooling = DecP(Fld(5 - SpeedIdx))
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).ThrowDistanceHeating = DecP(Fld(5 - SpeedIdx))
            Next
        Next

        'Read ECM Steps Voltage
        GetTxtLin5XLS()
        ' The voltages come from the last row of the SK block, in the same reverse order: speed 1
        ' from Fld(4) down to speed 3 from Fld(2).
        For SpeedIdx = 1 To 3
            SK_ECM_3SPEEDS_VOLTS(SpeedIdx) = DecP(Fld(5 - SpeedIdx))
        Next

    End Sub
    ''' <summary>
    ''' Reads one row into the coil at the current FanTyp, SizeIdx and CoilIdx: geometry and
    ''' coefficients from Fld(2) to Fld(12), AirFlow from Fld(15) to Fld(17) and AirFlowReal from
    ''' Fld(18) to Fld(20) for speeds 1 to 3.
    ''' </summary>
    Private Sub READ_BATTERIE_SK_2_tubi()
        GetTxtLin5XLS()

        batter(FanTyp, SizeIdx, CoilIdx).Tubes = DecP(Fld(2))
        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(3))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = DecP(Fld(4))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = DecP(Fld(5))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = DecP(Fld(6))
        batter(FanTyp, SizeIdx, CoilIdx).CoeffFreddo = DecP(Fld(7))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivFreddo = DecP(Fld(8))
        batter(FanTyp, SizeIdx, CoilIdx).CoeffCaldo = DecP(Fld(9))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivCaldo = DecP(Fld(10))
        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(11))
        batter(FanTyp, SizeIdx, CoilIdx).Geometria = DecP(Fld(12))

        For SpeedIdx = 1 To 3
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(14 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(17 + SpeedIdx))
        Next


    End Sub
    ''' <summary>
    ''' Reads one row that describes two coils. The cooling coil at CoilTypeIdx uses Fld(1) to
    ''' Fld(6), and the heating coil at CoilTypeIdx + 1 uses Fld(7) to Fld(12). Both share Tubes,
    ''' PassoAlette, Geometria and the same airflow columns.
    ''' </summary>
    Private Sub READ_BATTERIE_SK_4_tubi()
        GetTxtLin5XLS()
        CoilIdx = CoilTypeIdx

        batter(FanTyp, SizeIdx, CoilIdx).Tubes = DecP(Fld(15))
        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(1))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = DecP(Fld(2))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = DecP(Fld(3))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = DecP(Fld(4))
        batter(FanTyp, SizeIdx, CoilIdx).CoeffFreddo = DecP(Fld(5))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivFreddo = DecP(Fld(6))
        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(13))
        batter(FanTyp, SizeIdx, CoilIdx).Geometria = DecP(Fld(16))

        For SpeedIdx = 1 To 3
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(18 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(21 + SpeedIdx))
        Next

        ' CoilIdx is left at CoilTypeIdx + 1 on return, which changes the shared value seen by
        ' later code.
        CoilIdx = CoilTypeIdx + 1
        batter(FanTyp, SizeIdx, CoilIdx).Tubes = DecP(Fld(15))
        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(7))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = DecP(Fld(8))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = DecP(Fld(9))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = DecP(Fld(10))
        ' The heating coil gets only the heating coefficient, and the cooling coil above gets only
        ' the cooling one; the other coefficient of each is not set by this row.
        batter(FanTyp, SizeIdx, CoilIdx).CoeffCaldo = DecP(Fld(11))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivCaldo = DecP(Fld(12))
        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(13))
        batter(FanTyp, SizeIdx, CoilIdx).Geometria = DecP(Fld(16))

        For SpeedIdx = 1 To 3
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(18 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(21 + SpeedIdx))
        Next

    End Sub


End Module
