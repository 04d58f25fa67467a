''' <summary>
''' Loads fixed engineering tables from named spreadsheet tables into shared arrays: coil geometry
''' and coefficients in batter, per-size and per-speed airflow, dBa, motor and noise values under
''' FC(...).SZ(...).SP(...), pressure-correction ratios, standard-speed maps, certification values,
''' fan curves and dBA tables. Read_DATITEC sets XLS_tb to one table at a time and calls the private
''' readers in a fixed order. Every reader shares module-level cursors: RowPos is the current row,
''' FLDShift the first column copied into Fld, and FanTyp, SizeIdx, CoilIdx, SpeedIdx and
''' Coil_Idx_For_Airflow act as implicit arguments to the row helpers. Inside the DATITEC table each
''' reader advances RowPos from where the previous one stopped, so the order of calls and the exact
''' row count of each block both matter; the later tables restart at row 0. The public speed
''' functions turn a requested speed into a slot index, using literal arrays or tables that these
''' readers fill.
''' </summary>
Module WTAB_DATITEC
    ''' <summary>
    ''' Holds the cells of the row last loaded by GetTxtLin5XLS as strings; Fld(n) is column
    ''' n-1+FLDShift, so Fld(1) is the first column after the shift. That helper never writes
    ''' Fld(0), and values stay text until a reader passes them through DecP or Val.
    ''' </summary>
    Dim Fld(40) As String
    ''' <summary>
    ''' These index variables are shared by all readers: helpers such as READ_BATTERIE_CRC_2_tubi
    ''' take no arguments and write into batter and FC at whatever FanTyp, SizeIdx, CoilIdx and
    ''' SpeedIdx the caller last set, so the caller sets them before each call, and helpers that
    ''' loop over SpeedIdx leave it changed on return.
    ''' </summary>
    Dim SpeedIdx As Short
    Dim FanTyp As Short
    Dim SizeIdx As Short
    Dim CoilIdx As Short
    Dim CoilTypeIdx As Short
    ''' <summary>
    ''' Airflow slot used by the CVP, MT67, EXPORT and ATLAS readers, kept apart from CoilIdx so
    ''' that several row blocks describing the same coil entries can store their airflow and dBa in
    ''' different slots; Read_MTO_data, for example, fills slots 1 to 6 while reusing entries 2, 3,
    ''' 5 and 6.
    ''' </summary>
    Dim Coil_Idx_For_Airflow As Short
    ''' <summary>
    ''' Table currently being read; Read_DATITEC replaces it before each group of readers, and both
    ''' field accessors and GetTxtLin5XLS read from it, so a reader only sees the table assigned
    ''' just before it runs.
    ''' </summary>
    Dim XLS_tb As DataTable
    ''' <summary>
    ''' Row cursor into XLS_tb, shared across readers. GetTxtLin5XLS moves it one row per call, and
    ''' readers add fixed amounts to step over header and blank rows, so each "RowPos = RowPos + n"
    ''' encodes the sheet layout and must change together with it.
    ''' </summary>
    Dim RowPos As Short
    Dim a As String
    Dim J, k, i As Short
    ''' <summary>
    ''' Alternate cooling coefficient for the FanTyp 4 coils, indexed by size (up to 4) and coil
    ''' entry (up to 6). The CRS_CCN helpers fill it when FanTyp is 4, and Read_CRS_ECM_data copies
    ''' it into the FanTyp 9 coil entries.
    ''' </summary>
    Dim v, CoeffFreddo_CRS_ECM(4, 6) As Single
    ''' <summary>
    ''' Column offset used by GetTxtLin5XLS: with 1, Fld(1) is column 1; with 2, Fld(1) is column 2;
    ''' with 0 (the dBA tables), Fld(1) is column 0. It stays set until a reader changes it, so
    ''' helpers inherit the caller's shift.
    ''' </summary>
    Dim FLDShift As Short

    ''' <summary>
    ''' Fan curves from the CRSO table, indexed (point column, speed 0 to 4, size 0 to
    ''' NumModel(4)-1); Read_CRSO_CURVES sizes them with ReDim, and points past the last valid
    ''' column stay zero.
    ''' </summary>
    Public CRSO_m3h(,,) As Single
    Public CRSO_Pascal(,,) As Single
    Public CRSO_Watt(,,) As Single
    ''' <summary>
    ''' Last valid point column for each (speed, size) in the CRSO arrays; it is -1 when the airflow
    ''' row starts with a zero cell.
    ''' </summary>
    Public CRSO_max_col(,) As Integer
    '
    Public MT_m3h(,,) As Single
    ''' <summary>
    ''' Together with MT_m3h, these arrays follow the CRSO layout and are filled by Read_MTO_CURVES
    ''' from the MT_6_7 table with a fixed 23 point columns; MT_max_col plays the role of
    ''' CRSO_max_col.
    ''' </summary>
    Public MT_Pascal(,,) As Single
    Public MT_Watt(,,) As Single
    Public MT_max_col(,) As Integer

    ''' <summary>
    ''' The readers from ReadSKDATA to Read_EXPORT_data walk one DATITEC table without a reset:
    ''' ReadSKDATA starts the cursor at row 12 and each later reader starts where the previous
    ''' stopped plus its own skip, so inserting, dropping or reordering any of these calls shifts
    ''' every later block. ReadCRSdata must also run before Read_CRS_ECM_data, which copies its
    ''' FanTyp 4 coil entries.
    ''' </summary>
    Public Sub Read_DATITEC()

        XLS_tb = XLS_CreateTable("DATITEC", "", "")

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

        ' From here each table is read by a reader that starts RowPos at 0 itself, so these calls
        ' no longer depend on where the DATITEC readers stopped.
        XLS_tb = XLS_CreateTable("CRS_ECM", "", "")

        Read_CRS_ECM_data()

        XLS_tb = XLS_CreateTable("CERTIF_VALS", "", "")

        Read_CERTIF()

        XLS_tb = XLS_CreateTable("MT_6_7", "", "")

        Read_MTO_CURVES()


        XLS_tb = XLS_CreateTable("CRSO", "", "")

        Read_CRSO_CURVES()

        XLS_tb = XLS_CreateTable("CRSO2", "", "")

        Read_CRSO_DBA()

        XLS_tb = XLS_CreateTable("MTO2", "", "")
        Read_MTO_DBA()

        XLS_tb = XLS_CreateTable("CRS_ECM_DBA", "", "")
        Read_CRS_ECM_DBA()


    End Sub


    ''' <summary>
    ''' Walks every row of CERTIF_VALS: columns 3 to 8 give the indices Coil, sz, sp, pma, dig and
    ''' acc, and columns 0 to 2 the values. The Double from ValFromField is narrowed to Short, which
    ''' in Visual Basic rounds to the nearest whole number. Any exception ends the loop at that row;
    ''' rows already stored stay in CERTIF_VALS.
    ''' </summary>
    Private Sub Read_CERTIF()

        Dim Coil, sz, sp, pma, dig, acc As Short

        Dim crt_val As CERTIF_Data
        crt_val = New CERTIF_Data

        Try

            For RowPos = 0 To XLS_tb.Rows.Count - 1

                ' The coil cell is read first so the skip test below runs before the other columns
                ' are read; a blank cell reads as 0 through ValFromField, so blank rows are not
                ' skipped.
                Coil = ValFromField(3)

                If Coil < 0 Then Continue For
                sz = ValFromField(4)
                sp = ValFromField(5)
                pma = ValFromField(6)
                dig = ValFromField(7)
                acc = ValFromField(8)

                crt_val.kPa = ValFromField(0)
                crt_val.kWTot = ValFromField(1)
                ' With sp 0 the sensible value is taken from the total, so column 2 is ignored on
                ' those rows; a row with kWTot 2.4 and sp 0 stores kWSens 2.4.
                If sp = 0 Then
                    crt_val.kWSens = crt_val.kWTot
                Else
                    crt_val.kWSens = ValFromField(2)
                End If

                ' Rows carrying the same six indices write the same slot, so the last such row
                ' read is the one kept.
                CERTIF_VALS(Coil, sz, sp, pma, dig, acc) = crt_val

            Next


        Catch ex As Exception
            ' Error code 51 is the same code the row checks in ReadCRCdata, Read_CVP_data and
            ' READ_ATLAS_COILS set.
            FANCOIL_SELECTION_ERROR_CODE = 51
            DoMsgBox(ex.ToString, 30000)
        End Try


    End Sub

    ''' <summary>
    ''' Reads the first DATITEC blocks for FanTyp 5 (sizes 0 to 6) and FanTyp 13 (sizes 1 to 5): one
    ''' 2-pipe coil row per size, two 4-pipe rows per size, then dBa and motor, noise and throw
    ''' rows, and finally one row of three volt values. Because it places the shared cursor at row
    ''' 12, every later DATITEC reader depends on its row count.
    ''' </summary>
    Private Sub ReadSKDATA()
        '
        ' Skimmer 2 tubi
        '
        FLDShift = 1
        ' Fixed start row of the first block; every later DATITEC position is relative to this
        ' one.
        RowPos = 12


        FanTyp = 5

        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1
        For SizeIdx = 0 To 6
            READ_BATTERIE_SK_2_tubi()
        Next


        RowPos = RowPos + 1

        FanTyp = 13
        CoilClassInXLS(FanTyp, CoilIdx) = 1
        ' FanTyp 13 runs from size 1 to 5, so its block is 5 rows long, against 7 rows for FanTyp
        ' 5.
        For SizeIdx = 1 To 5
            READ_BATTERIE_SK_2_tubi()
        Next


        '
        ' Skimmer 4 tubi
        '
        FanTyp = 5
        ' Skip to the 4-pipe blocks; FLDShift 2 moves Fld(1) to column 2 for these rows.
        RowPos = RowPos + 7

        FLDShift = 2

        ' For FanTyp 5, entries 2 and 4 get classes 1 and 2, while FanTyp 13 below gives both
        ' class 1; entries 3 and 5 get class 3 for both types.
        CoilClassInXLS(FanTyp, 2) = 1
        CoilClassInXLS(FanTyp, 3) = 3
        CoilClassInXLS(FanTyp, 4) = 2
        CoilClassInXLS(FanTyp, 5) = 3

        For SizeIdx = 0 To 6
            ' CoilTypeIdx takes 2 then 4: each row fills a pair of coil entries (2 and 3, then 4
            ' and 5), so every size has two consecutive rows in this block.
            For CoilTypeIdx = 2 To 4 Step 2
                READ_BATTERIE_SK_4_tubi()
            Next
        Next

        '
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

        '
        ' dBa - Kg
        '
        FanTyp = 5
        ' dBa and motor rows: the same dBa value goes to coil entries 1 to 3, and columns run
        ' against speed, so speed 1 reads Fld(4) and speed 3 reads Fld(2); MotorW likewise reads
        ' Fld(7) down to Fld(5).
        RowPos = RowPos + 5
        For SizeIdx = 0 To 6
            GetTxtLin5XLS()

            For SpeedIdx = 1 To 3

                For CoilIdx = 1 To 3
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(5 - SpeedIdx))
                Next

                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(8 - SpeedIdx))

            Next
        Next

        ' One skipped row, then one noise row per size in the same reversed layout: rating from
        ' Fld(4..2) and criteria from Fld(7..5).
        RowPos = RowPos + 1
        For SizeIdx = 0 To 6
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating = DecP(Fld(5 - SpeedIdx))
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria = DecP(Fld(8 - SpeedIdx))

            Next
        Next


        ' One skipped row, then one throw row per size, speed 1 from Fld(4) and speed 3 from
        ' Fld(2).
        RowPos = RowPos + 1
        For SizeIdx = 0 To 6
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).ThrowDistanceCooling = DecP(Fld(5 - SpeedIdx))
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).ThrowDistanceHeating = DecP(Fld(5 - SpeedIdx))
            Next
        Next


        ' The FanTyp 13 blocks repeat the three FanTyp 5 blocks for sizes 1 to 5, after a two-row
        ' skip.
        RowPos = RowPos + 2
        FanTyp = 13
        For SizeIdx = 1 To 5
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3

                For CoilIdx = 1 To 3
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(5 - SpeedIdx))
                Next

                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(8 - SpeedIdx))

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


        ' speed for Skimmer ECM
        GetTxtLin5XLS()

        ' The last row holds three values for SK_ECM_3SPEEDS_VOLTS, again reversed: speed 1 from
        ' Fld(4) and speed 3 from Fld(2).
        For SpeedIdx = 1 To 3
            SK_ECM_3SPEEDS_VOLTS(SpeedIdx) = DecP(Fld(5 - SpeedIdx))
        Next
    End Sub
    ''' <summary>
    ''' Consumes one row and fills batter at the current FanTyp, SizeIdx and CoilIdx from Fld(2) to
    ''' Fld(12), leaving Fld(1) unread. For speeds 1 to 3 it then takes AirFlow from Fld(15..17) and
    ''' AirFlowReal from Fld(18..20), and returns with SpeedIdx at 4.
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
    ''' One row describes two coil entries: CoilTypeIdx gets the cooling fields Fld(1..6), and
    ''' CoilTypeIdx+1 gets the heating fields Fld(7..12). Both share Tubes Fld(15), PassoAlette
    ''' Fld(13), Geometria Fld(16) and the airflow columns Fld(19..24). CoilIdx is left at
    ''' CoilTypeIdx+1, and ReadSKDATA sets it again before using it.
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

        CoilIdx = CoilTypeIdx + 1
        '
        batter(FanTyp, SizeIdx, CoilIdx).Tubes = DecP(Fld(15))
        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(7))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = DecP(Fld(8))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = DecP(Fld(9))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = DecP(Fld(10))

        batter(FanTyp, SizeIdx, CoilIdx).CoeffCaldo = DecP(Fld(11))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivCaldo = DecP(Fld(12))

        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(13))
        batter(FanTyp, SizeIdx, CoilIdx).Geometria = DecP(Fld(16))

        For SpeedIdx = 1 To 3
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(18 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(21 + SpeedIdx))
        Next

    End Sub
    ''' <summary>
    ''' Reads FanTyp 1 for sizes 1 to 9: a 2-pipe block for coil 1, a 4-pipe block for entries 2 and
    ''' 3, a 2-pipe block for coil 4 and a 4-pipe block for entries 5 and 6, each nine rows after
    ''' its own skip. It then reads dBa and motor, noise, pressure-ratio and standard-speed blocks.
    ''' </summary>
    Private Sub ReadCRCdata()

        Dim PressIdx As Short

        '
        FLDShift = 1
        '
        ' 2 tubi
        '
        '
        RowPos = RowPos + 5

        ' Coil 1 block starts five rows past where ReadSKDATA stopped.
        FanTyp = 1
        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1

        For SizeIdx = 1 To 9
            READ_BATTERIE_CRC_2_tubi()
        Next

        '
        ' 4 tubi
        '
        '
        RowPos = RowPos + 6

        FLDShift = 2

        CoilClassInXLS(FanTyp, 2) = 1
        CoilClassInXLS(FanTyp, 3) = 3

        ' GetTxtLin5XLS runs here, not inside the 4-pipe helpers, so the Freddo and Caldo helpers
        ' both parse the same row; reading a row between them would shift every later block by
        ' one.
        For SizeIdx = 1 To 9
            GetTxtLin5XLS()
            CoilIdx = 2
            READ_BATTERIE_CRC_4_tubi_Freddo()
            CoilIdx = 3
            READ_BATTERIE_CRC_4_tubi_Caldo()
        Next
        '
        FLDShift = 1
        RowPos = RowPos + 6

        CoilIdx = 4
        CoilClassInXLS(FanTyp, CoilIdx) = 2
        For SizeIdx = 1 To 9
            READ_BATTERIE_CRC_2_tubi()
        Next
        '
        '
        RowPos = RowPos + 6

        FLDShift = 2

        CoilClassInXLS(FanTyp, 5) = 1
        CoilClassInXLS(FanTyp, 6) = 4

        For SizeIdx = 1 To 9
            GetTxtLin5XLS()
            CoilIdx = 5
            READ_BATTERIE_CRC_4_tubi_Freddo()
            CoilIdx = 6
            READ_BATTERIE_CRC_4_tubi_Caldo()
        Next
        '
        FLDShift = 1

        '
        ' LW - DBA
        '
        RowPos = RowPos + 3

        ' Two nine-row blocks, for coil 1 then coil 2. dBa for speed s reads Fld(8-s), from Fld(7)
        ' at speed 1 to Fld(2) at speed 6; MotorW reads Fld(13) down to Fld(8) and is written by
        ' both blocks, so the coil 2 block's values are the ones kept.
        For CoilIdx = 1 To 2
            For SizeIdx = 1 To 9
                GetTxtLin5XLS()
                For SpeedIdx = 1 To 6
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(8 - SpeedIdx))
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(14 - SpeedIdx))
                Next

            Next
        Next
        ' Entries 3 to 6 take coil 1's dBa, so the separately read coil 2 values apply to entry 2
        ' only.
        For CoilIdx = 3 To 6
            For SizeIdx = 1 To 9
                For SpeedIdx = 1 To 6
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(1)
                Next
            Next
        Next

        RowPos = RowPos + 2

        ' Each size has two rows, criteria then rating, both in the reversed Fld(8-s) order.
        For SizeIdx = 1 To 9
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 6
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria = DecP(Fld(8 - SpeedIdx))
            Next

            GetTxtLin5XLS()
            For SpeedIdx = 1 To 6
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating = DecP(Fld(8 - SpeedIdx))
            Next

        Next


        ' ExtPress steps are 10, 20, 30, 40 and 50 for PressIdx 1 to 5.
        For PressIdx = 1 To 5
            FC(1).ExtPress(PressIdx) = PressIdx * 10
        Next

        FLDShift = 2
        RowPos = RowPos + 5

        ' Per size: six rows, one per speed, then three skipped rows. Each factor is Fld(1+p)
        ' divided by Fld(1), so PressIdx 0 is always 1; with Fld(1)=600 and Fld(3)=540, PressIdx 2
        ' gets 0.9.
        For SizeIdx = 1 To 9
            For SpeedIdx = 1 To 6

                GetTxtLin5XLS()
                Dim AirFlowMx As Single = DecP(Fld(1))

                For PressIdx = 0 To 5
                    Dim Increment As Single = DecP(Fld(1 + PressIdx))
                    FattPressEst_CRC_OnMaxM3h(PressIdx, SpeedIdx, SizeIdx) = Increment / AirFlowMx
                Next

            Next

            RowPos = RowPos + 3

        Next

        '
        ' Riferimento velocita' standard
        '
        FLDShift = 2
        ' Each standard-speed row must carry its size number in Fld(1), which confirms the cursor
        ' reached this block at the right row; a mismatch shows a message and ends the program,
        ' except for the user matched by IsUser, whose rows are not checked.
        For SizeIdx = 1 To 9

            GetTxtLin5XLS()
            If Not IsUser("MELREMEX") Then
                If Val(Fld(1)) <> SizeIdx Then
                    FANCOIL_SELECTION_ERROR_CODE = 51
                    DoMsgBox("errore CRC standard speeds", 30000)
                    ExitProgImmediate()
                    Exit Sub
                End If
            End If

            ' Speed 1 comes from Fld(4) and speed 3 from Fld(2).
            For SpeedIdx = 1 To 3
                CRC_STD_speed(SizeIdx, SpeedIdx) = DecP(Fld(5 - SpeedIdx))
            Next
        Next

    End Sub

    ''' <summary>
    ''' Reads its own row. The geometry columns match the SK 2-pipe helper, but there are six speeds
    ''' and the airflow order is swapped: AirFlowReal from Fld(15..20), AirFlow from Fld(21..26).
    ''' </summary>
    Private Sub READ_BATTERIE_CRC_2_tubi()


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

        For SpeedIdx = 1 To 6
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(14 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(20 + SpeedIdx))
        Next


    End Sub

    ''' <summary>
    ''' Reads no row, so the caller must load Fld first. Cooling geometry comes from Fld(1..8) and
    ''' Geometria from Fld(18); six speeds of AirFlowReal come from Fld(21..26) and AirFlow from
    ''' Fld(27..32), columns the Caldo helper reads too, so both entries of a pair get equal
    ''' airflow.
    ''' </summary>
    Private Sub READ_BATTERIE_CRC_4_tubi_Freddo()


        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(1))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = DecP(Fld(2))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = DecP(Fld(3))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = DecP(Fld(4))

        batter(FanTyp, SizeIdx, CoilIdx).CoeffFreddo = DecP(Fld(5))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivFreddo = DecP(Fld(6))

        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(7))
        batter(FanTyp, SizeIdx, CoilIdx).Tubes = DecP(Fld(8))

        batter(FanTyp, SizeIdx, CoilIdx).Geometria = DecP(Fld(18))

        For SpeedIdx = 1 To 6
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(20 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(26 + SpeedIdx))
        Next

    End Sub
    ''' <summary>
    ''' Works on the row the caller loaded for the Freddo helper: heating geometry from Fld(9..15)
    ''' and Tubes from Fld(16), with Geometria and airflow from the same columns as Freddo.
    ''' </summary>
    Private Sub READ_BATTERIE_CRC_4_tubi_Caldo()


        batter(FanTyp, SizeIdx, CoilIdx).Tubes = DecP(Fld(16))
        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(9))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = DecP(Fld(10))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = DecP(Fld(11))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = DecP(Fld(12))

        batter(FanTyp, SizeIdx, CoilIdx).CoeffCaldo = DecP(Fld(13))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivCaldo = DecP(Fld(14))

        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(15))

        batter(FanTyp, SizeIdx, CoilIdx).Geometria = DecP(Fld(18))

        For SpeedIdx = 1 To 6
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(20 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(26 + SpeedIdx))
        Next

    End Sub

    '
    ' CRR CRT
    '
    Private Sub READ_BATTERIE_CRR_CRT_2_tubi()

        ' Reads one row and stores geometry only; the callers load airflow, dBa and motor values
        ' from separate blocks.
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

    End Sub

    ''' <summary>
    ''' Reads FanTyp 2 with NumModel(FanTyp) sizes: coil 1 in a 2-pipe block, entries 2 and 3 in a
    ''' 4-pipe block, then dBa, MotorW, two airflow blocks each for coils 1 and 2, fixed standard
    ''' speeds and six rows of pressure factors.
    ''' </summary>
    Private Sub ReadCRTdata()

        Dim NC As Short

        FanTyp = 2
        NC = NumModel(FanTyp)

        FLDShift = 1
        RowPos = RowPos + 4

        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1

        For SizeIdx = 1 To NC
            READ_BATTERIE_CRR_CRT_2_tubi()
        Next

        RowPos = RowPos + 4

        FLDShift = 2

        CoilClassInXLS(FanTyp, 2) = 1
        CoilClassInXLS(FanTyp, 3) = 3

        For SizeIdx = 1 To NC
            GetTxtLin5XLS()
            CoilIdx = 2
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Freddo()
            CoilIdx = 3
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Caldo()
        Next


        '
        ' dBa 
        '
        RowPos = RowPos + 3
        CoilIdx = 1
        FLDShift = 1

        For SizeIdx = 1 To NC
            GetTxtLin5XLS()
            ' Six speeds in reversed order: speed 1 from Fld(7), speed 6 from Fld(2).
            For SpeedIdx = 1 To 6
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(8 - SpeedIdx))
            Next
        Next

        '
        ' Kw
        RowPos = RowPos + 1
        For SizeIdx = 1 To NC
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 6
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(8 - SpeedIdx))
            Next
        Next
        '
        ' 2 coil: FREDDO
        '
        For CoilIdx = 1 To 2
            ' For each of coils 1 and 2: one skipped row and an AirFlowReal block, then one
            ' skipped row and an AirFlow block, with speed s from Fld(1+s) in both.
            RowPos = RowPos + 1
            For SizeIdx = 1 To NC
                GetTxtLin5XLS()
                For SpeedIdx = 1 To 6
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(1 + SpeedIdx))
                Next
            Next

            RowPos = RowPos + 1

            For SizeIdx = 1 To NC
                GetTxtLin5XLS()
                For SpeedIdx = 1 To 6
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(1 + SpeedIdx))
                Next
            Next
        Next    'coilidx

        '
        ' Dati 3 e 4 coil:d BA - AF
        '
        For CoilIdx = 2 To 3
            ' Entries 2 and 3 take coil 1's dBa; entry 3 then copies entry 2's airflow, the only
            ' 4-pipe airflow read for this type.
            For SizeIdx = 1 To NC
                For SpeedIdx = 1 To 6
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(1)
                Next
            Next
        Next
        '
        '
        CoilIdx = 3
        For SizeIdx = 1 To NC
            For SpeedIdx = 1 To 6
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(2)
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(2)
            Next
        Next


        ' SpeedIdx selezione CRT
        '
        CRT_standard_speed(1) = 5
        ' Speed 1 maps to slot 5, speed 2 to slot 3, speed 3 to slot 2.
        CRT_standard_speed(2) = 3
        CRT_standard_speed(3) = 2


        FLDShift = 2
        For i = 1 To 3
            FC(2).ExtPress(i) = i * 5
        Next


        '
        ' PRESS. ESTER. - Rapp. max/min portata aria
        '
        RowPos = RowPos + 4

        ' Rows run from speed 6 down to speed 1, each giving three factors in Fld(1..3) that are
        ' stored as read, not divided by an airflow as in the CRC blocks.
        For SpeedIdx = 6 To 1 Step -1
            GetTxtLin5XLS()
            For i = 1 To 3
                FattPressEst_CRT_OnMaxM3h(i, SpeedIdx) = DecP(Fld(i))
            Next
        Next

    End Sub
    '
    '
    Private Sub Read_CRT_ECM_data()

        ' Follows the ReadCRTdata layout for FanTyp 8, with three speeds instead of six and an
        ' extra AirFlowRealHeating block for each coil.
        Dim NC As Short

        FanTyp = 8
        NC = NumModel(FanTyp)

        FLDShift = 1
        RowPos = RowPos + 4

        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1

        For SizeIdx = 1 To NC
            READ_BATTERIE_CRR_CRT_2_tubi()
        Next

        RowPos = RowPos + 4

        FLDShift = 2

        CoilClassInXLS(FanTyp, 2) = 1
        CoilClassInXLS(FanTyp, 3) = 3

        For SizeIdx = 1 To NC
            GetTxtLin5XLS()
            CoilIdx = 2
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Freddo()
            CoilIdx = 3
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Caldo()

        Next


        '
        ' dBa 
        '
        RowPos = RowPos + 3
        CoilIdx = 1
        FLDShift = 1

        Dim MaxSpeeds As Short
        MaxSpeeds = 3

        For SizeIdx = 1 To NC
            GetTxtLin5XLS()
            For SpeedIdx = 1 To MaxSpeeds
                ' With MaxSpeeds 3 the column is Fld(5-s): speed 1 from Fld(4), speed 3 from
                ' Fld(2).
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(2 + MaxSpeeds - SpeedIdx))
            Next
        Next

        '
        ' Kw
        RowPos = RowPos + 1
        For SizeIdx = 1 To NC
            GetTxtLin5XLS()
            For SpeedIdx = 1 To MaxSpeeds
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(2 + MaxSpeeds - SpeedIdx))
            Next
        Next

        '
        ' 2 coil: FREDDO
        '
        For CoilIdx = 1 To 2
            ' For each of coils 1 and 2, three blocks, each after one skipped row: AirFlowReal,
            ' AirFlowRealHeating, AirFlow.
            RowPos = RowPos + 1
            For SizeIdx = 1 To NC
                GetTxtLin5XLS()
                For SpeedIdx = 1 To MaxSpeeds
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(1 + SpeedIdx))
                Next
            Next

            RowPos = RowPos + 1

            For SizeIdx = 1 To NC
                GetTxtLin5XLS()
                For SpeedIdx = 1 To MaxSpeeds
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowRealHeating(CoilIdx) = DecP(Fld(1 + SpeedIdx))
                Next
            Next

            RowPos = RowPos + 1

            For SizeIdx = 1 To NC
                GetTxtLin5XLS()
                For SpeedIdx = 1 To MaxSpeeds
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(1 + SpeedIdx))
                Next
            Next

        Next    'coilidx

        '
        ' Dati 3 e 4 coil:d BA - AF
        '
        For CoilIdx = 2 To 3
            For SizeIdx = 1 To NC
                For SpeedIdx = 1 To MaxSpeeds
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(1)
                Next
            Next
        Next

        '
        '
        CoilIdx = 3
        For SizeIdx = 1 To NC
            For SpeedIdx = 1 To MaxSpeeds
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(2)
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowRealHeating(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowRealHeating(2)
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(2)
            Next
        Next


        ' press. esterna
        FLDShift = 2
        For i = 1 To 3
            FC(8).ExtPress(i) = i * 5
        Next


        '
        ' PRESS. ESTER. - Rapp. max/min portata aria
        '
        RowPos = RowPos + 4

        ' Factor rows run from speed 3 down to speed 1.
        For SpeedIdx = MaxSpeeds To 1 Step -1
            GetTxtLin5XLS()
            For i = 1 To 3
                FattPressEst_CRT_ECM_OnMaxM3h(i, SpeedIdx) = DecP(Fld(i))
            Next
        Next


    End Sub
    ''' <summary>
    ''' Searches CRS_ECM_standard_speed5 for the value and returns its position 1 to 5, or 999 when
    ''' absent. After Read_CRS_ECM_data the table holds 1, 6, 11, 15 and 19 at positions 1 to 5, so
    ''' 11 returns 3 and 7 returns 999.
    ''' </summary>
    Public Function CRS_ECM_standard_5_speed_index_19(ByVal speed As Integer) As Short

        Dim SpeedNo As Short
        For SpeedNo = 1 To 5
            If speed = CRS_ECM_standard_speed5(SpeedNo) Then
                CRS_ECM_standard_5_speed_index_19 = SpeedNo
                Exit Function
            End If
        Next
        CRS_ECM_standard_5_speed_index_19 = 999
    End Function

    ''' <summary>
    ''' Sets the CRS_ECM speed counts and standard-speed tables, sizes the CRS_ECM arrays for 19
    ''' speeds, reads nine blocks from the CRS_ECM table, then builds the FanTyp 9 coil entries from
    ''' FanTyp 4.
    ''' </summary>
    Private Sub Read_CRS_ECM_data()

        Dim CoilsMax As Short = 3
        CRS_ECM_FullNumOfSpeeds = 19
        CRS_ECM_MaxNumOfSpeeds = 5

        ' Velocita' standard
        Dim V_10V As Single
        ' Each speed number is (10 - V_10V) * 2 + 1: 1 gives 19, 3 gives 15, 5 gives 11, 7.5 gives
        ' 6 and 10 gives 1, so position 1 holds speed 1 and position 5 holds speed 19.
        V_10V = 1
        CRS_ECM_standard_speed5(5) = (10 - V_10V) * 2 + 1
        V_10V = 3
        CRS_ECM_standard_speed5(4) = (10 - V_10V) * 2 + 1
        V_10V = 5
        CRS_ECM_standard_speed5(3) = (10 - V_10V) * 2 + 1
        V_10V = 7.5
        CRS_ECM_standard_speed5(2) = (10 - V_10V) * 2 + 1
        V_10V = 10
        CRS_ECM_standard_speed5(1) = (10 - V_10V) * 2 + 1

        ' For second index 1 the three entries are 3, 5 and 4; for 2 they are 7, 9 and 8; for 3
        ' they are 11, 13 and 12.
        CRS_ECM_standard_speed3(1, 3) = 11
        CRS_ECM_standard_speed3(2, 3) = 13
        CRS_ECM_standard_speed3(3, 3) = 12

        CRS_ECM_standard_speed3(1, 2) = 7
        CRS_ECM_standard_speed3(2, 2) = 9
        CRS_ECM_standard_speed3(3, 2) = 8

        CRS_ECM_standard_speed3(1, 1) = 3
        CRS_ECM_standard_speed3(2, 1) = 5
        CRS_ECM_standard_speed3(3, 1) = 4

        ' ReDim without Preserve clears earlier contents; sizing to CRS_ECM_FullNumOfSpeeds lets
        ' speed numbers 1 to 19 index the arrays directly.
        ReDim CRS_ECM_VOLT(CRS_ECM_FullNumOfSpeeds)
        ReDim CRS_ECM_n3(CRS_ECM_FullNumOfSpeeds, CoilsMax, 3)
        ReDim CRS_ECM_n2(CRS_ECM_FullNumOfSpeeds, CoilsMax, 3)
        ReDim CRS_ECM_n(CRS_ECM_FullNumOfSpeeds, CoilsMax, 3)
        ReDim CRS_ECM_C(CRS_ECM_FullNumOfSpeeds, CoilsMax, 3)
        ReDim CRS_ECM_Pa(CRS_ECM_FullNumOfSpeeds, CoilsMax, 3)
        ReDim CRS_ECM_AirFlow(CRS_ECM_FullNumOfSpeeds)
        ReDim CRS_ECM_Motor_W(CRS_ECM_FullNumOfSpeeds)
        ReDim CRS_ECM_dBA(CRS_ECM_FullNumOfSpeeds)

        Dim SPEED_CNT As Integer
        Dim FC9 As Integer
        Dim FanTypIdx As Short


        RowPos = 0

        ' Layout: for FanTypIdx 1 to 3 and SizeIdx 1 to 3, 19 rows (one per speed) followed by one
        ' separator row, which makes nine blocks of 20 rows. CRS_ECM_VOLT is rewritten by each
        ' block, so it ends with the last block's column 0.
        For FanTypIdx = 1 To 3
            For SizeIdx = 1 To CoilsMax
                SPEED_CNT = 1
                For SpeedRow As Short = 1 To CRS_ECM_FullNumOfSpeeds

                    CRS_ECM_VOLT(SPEED_CNT) = ValFromField(0)

                    ' Blocks with both indices at most 2 carry three coefficient columns (n2, n,
                    ' C); the rest carry five (n3, n2, n, C, Pa), so n3 and Pa stay zero for the
                    ' first four blocks.
                    If SizeIdx <= 2 And FanTypIdx <= 2 Then
                        CRS_ECM_n2(SPEED_CNT, SizeIdx, FanTypIdx) = ValFromField(1)
                        CRS_ECM_n(SPEED_CNT, SizeIdx, FanTypIdx) = ValFromField(2)
                        CRS_ECM_C(SPEED_CNT, SizeIdx, FanTypIdx) = ValFromField(3)
                    Else
                        CRS_ECM_n3(SPEED_CNT, SizeIdx, FanTypIdx) = ValFromField(1)
                        CRS_ECM_n2(SPEED_CNT, SizeIdx, FanTypIdx) = ValFromField(2)
                        CRS_ECM_n(SPEED_CNT, SizeIdx, FanTypIdx) = ValFromField(3)
                        CRS_ECM_C(SPEED_CNT, SizeIdx, FanTypIdx) = ValFromField(4)
                        CRS_ECM_Pa(SPEED_CNT, SizeIdx, FanTypIdx) = ValFromField(5)

                    End If


                    RowPos = RowPos + 1
                    SPEED_CNT = SPEED_CNT + 1
                Next
                RowPos = RowPos + 1
            Next
        Next

        ' FanTyp 9 entries for sizes 1 to 3 and coils 1 to 6 are copied from FanTyp 4, which
        ' ReadCRSdata filled earlier, except CoeffFreddo, which comes from CoeffFreddo_CRS_ECM,
        ' the alternate column the CRS_CCN helpers set aside when FanTyp was 4.
        FanTyp = 4
        FC9 = 9

        ' -----------------------
        ' CoilFreddo
        ' CoilCaldo

        For CoilIdx = 1 To 6

            For SizeIdx = 1 To CoilsMax
                CoilClassInXLS(FC9, CoilIdx) = CoilClassInXLS(FanTyp, CoilIdx)
                batter(FC9, SizeIdx, CoilIdx).Tubes = batter(FanTyp, SizeIdx, CoilIdx).Tubes
                batter(FC9, SizeIdx, CoilIdx).Rows = batter(FanTyp, SizeIdx, CoilIdx).Rows
                batter(FC9, SizeIdx, CoilIdx).FinLen = batter(FanTyp, SizeIdx, CoilIdx).FinLen
                batter(FC9, SizeIdx, CoilIdx).Circuits = batter(FanTyp, SizeIdx, CoilIdx).Circuits
                batter(FC9, SizeIdx, CoilIdx).TubiSaltati = batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati
                batter(FC9, SizeIdx, CoilIdx).CoeffFreddo = CoeffFreddo_CRS_ECM(SizeIdx, CoilIdx)
                batter(FC9, SizeIdx, CoilIdx).LungEquivFreddo = batter(FanTyp, SizeIdx, CoilIdx).LungEquivFreddo
                batter(FC9, SizeIdx, CoilIdx).CoeffCaldo = batter(FanTyp, SizeIdx, CoilIdx).CoeffCaldo
                batter(FC9, SizeIdx, CoilIdx).LungEquivCaldo = batter(FanTyp, SizeIdx, CoilIdx).LungEquivCaldo
                batter(FC9, SizeIdx, CoilIdx).PassoAlette = batter(FanTyp, SizeIdx, CoilIdx).PassoAlette
                batter(FC9, SizeIdx, CoilIdx).Geometria = batter(FanTyp, SizeIdx, CoilIdx).Geometria

            Next


        Next

        ' press est
        For i = 1 To 16
            ' ExtPress 1 to 16 become 5, 10, … 80.
            FC(FC9).ExtPress(i) = i * 5
        Next

    End Sub

    ''' <summary>
    ''' Reads FanTyp 10 for nine sizes. Unlike ReadCRCdata, the coil 1 and coil 4 blocks are back to
    ''' back, as are the 4-pipe blocks for entries 2/3 and 5/6. The five speeds read are then spread
    ''' over slots 1 to 8, gap slots get averaged dBa, motor and noise values, and their airflow
    ''' comes from the pressure table.
    ''' </summary>
    Private Sub ReadCRC_ECM_data()

        Dim PressIdx As Short

        '
        FLDShift = 1
        '
        ' 2 tubi
        '
        '
        RowPos = RowPos + 6

        FanTyp = 10
        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1

        For SizeIdx = 1 To 9
            READ_BATTERIE_CRC_2_tubi()
        Next

        ' No skip between the two 2-pipe blocks: coil 4's rows follow coil 1's directly.
        CoilIdx = 4
        CoilClassInXLS(FanTyp, CoilIdx) = 2

        For SizeIdx = 1 To 9
            READ_BATTERIE_CRC_2_tubi()
        Next

        '
        ' 4 tubi
        '
        '
        RowPos = RowPos + 6

        FLDShift = 2

        CoilClassInXLS(FanTyp, 2) = 1
        CoilClassInXLS(FanTyp, 3) = 3

        For SizeIdx = 1 To 9
            GetTxtLin5XLS()

            CoilIdx = 2
            READ_BATTERIE_CRC_4_tubi_Freddo()
            CoilIdx = 3
            READ_BATTERIE_CRC_4_tubi_Caldo()
        Next

        CoilClassInXLS(FanTyp, 5) = 1
        CoilClassInXLS(FanTyp, 6) = 4

        '
        ' Aggiunta batteria Ecm tubi saltati
        '
        For SizeIdx = 1 To 9
            GetTxtLin5XLS()
            CoilIdx = 5
            READ_BATTERIE_CRC_4_tubi_Freddo()
            CoilIdx = 6
            READ_BATTERIE_CRC_4_tubi_Caldo()

        Next
        '
        FLDShift = 1

        '
        ' LW - DBA
        '
        RowPos = RowPos + 3

        ' Two nine-row blocks for coils 1 and 2, speeds 1 to 5: dBa from Fld(7..3), MotorW from
        ' Fld(13..9), with MotorW kept from the coil 2 block.
        For CoilIdx = 1 To 2
            For SizeIdx = 1 To 9
                GetTxtLin5XLS()
                For SpeedIdx = 1 To 5
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(8 - SpeedIdx))
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(14 - SpeedIdx))
                Next

            Next
        Next
        For CoilIdx = 3 To 6
            For SizeIdx = 1 To 9
                For SpeedIdx = 1 To 6
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(1)
                Next
            Next
        Next


        ' After three skipped rows, two rows per size: criteria then rating, five speeds each.
        RowPos = RowPos + 3

        For SizeIdx = 1 To 9
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 5
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria = DecP(Fld(8 - SpeedIdx))
            Next

            GetTxtLin5XLS()
            For SpeedIdx = 1 To 5
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating = DecP(Fld(8 - SpeedIdx))
            Next

        Next


        ' ExtPress 1 to 10 become 5, 10, … 50.
        For PressIdx = 1 To 10
            FC(10).ExtPress(PressIdx) = PressIdx * 5
        Next

        FLDShift = 2
        RowPos = RowPos + 5

        Dim SpeedIdxTo As Short
        Dim IdxToReadType() As Short
        ' IdxToReadType maps each output slot to the speed read above: slots 1, 3, 5, 6 and 8 take
        ' speeds 1, 2, 3, 4 and 5, and slots 2, 4 and 7 hold 0, marking gaps.
        IdxToReadType = {0, 1, 0, 2, 0, 3, 4, 0, 5}


        ' Descending order matters because each slot copies from a speed index no greater than
        ' itself: slot 8 reads speed 5 and slot 6 reads speed 4 before those lower slots are
        ' overwritten. Ascending, slot 2 would receive SP(0) before slot 3 copied speed 2.
        For SpeedIdxTo = 8 To 1 Step -1

            ' Gap slots copy SP(0) here; the next loop replaces their motor, noise and dBa values.
            SpeedIdx = IdxToReadType(SpeedIdxTo)

            For SizeIdx = 1 To 9

                For CoilIdx = 1 To 6

                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdxTo).AirFlowReal(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx)
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdxTo).AirFlow(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx)
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdxTo).dBa(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx)
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdxTo).MotorW = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdxTo).NoiseRating = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdxTo).NoiseCriteria = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria
                Next

            Next

        Next


        ' Dati 3-4 e 6 Coil: dBa AF MotorW

        For SpeedIdxTo = 1 To 8
            ' A gap slot takes the mean of its neighbours, which are always read slots (2 between
            ' 1 and 3, 4 between 3 and 5, 7 between 6 and 8); MotorW 40 and 50 give 45. Its
            ' airflow is zeroed and refilled from the pressure table below.
            SpeedIdx = IdxToReadType(SpeedIdxTo)
            If (SpeedIdx = 0) Then

                For SizeIdx = 1 To 9

                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdxTo).MotorW = _
                       (FC(FanTyp).SZ(SizeIdx).SP(SpeedIdxTo - 1).MotorW + FC(FanTyp).SZ(SizeIdx).SP(SpeedIdxTo + 1).MotorW) / 2
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdxTo).NoiseRating = _
                       (FC(FanTyp).SZ(SizeIdx).SP(SpeedIdxTo - 1).NoiseRating + FC(FanTyp).SZ(SizeIdx).SP(SpeedIdxTo + 1).NoiseRating) / 2
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdxTo).NoiseCriteria = _
                        (FC(FanTyp).SZ(SizeIdx).SP(SpeedIdxTo - 1).NoiseCriteria + FC(FanTyp).SZ(SizeIdx).SP(SpeedIdxTo + 1).NoiseCriteria) / 2

                    For CoilIdx = 1 To 6

                        FC(FanTyp).SZ(SizeIdx).SP(SpeedIdxTo).AirFlowReal(CoilIdx) = 0
                        FC(FanTyp).SZ(SizeIdx).SP(SpeedIdxTo).AirFlow(CoilIdx) = 0

                        FC(FanTyp).SZ(SizeIdx).SP(SpeedIdxTo).dBa(CoilIdx) = _
                            (FC(FanTyp).SZ(SizeIdx).SP(SpeedIdxTo - 1).dBa(CoilIdx) + FC(FanTyp).SZ(SizeIdx).SP(SpeedIdxTo + 1).dBa(CoilIdx)) / 2


                    Next

                Next

            End If

        Next


        ' PRESS. ESTER. - Rapp. max/min portata aria
        '
        Dim IncrToInlet() As Object
        ' Divisors applied to the airflow of coil entries 4 to 6, one per slot, from 1.02 at slot
        ' 1 to 1.052 at slot 8; index 0 is not used.
        IncrToInlet = {0, 1.02, 1.025, 1.03, 1.035, 1.04, 1.045, 1.048, 1.052}


        For SizeIdx = 1 To 9
            ' Sizes 1, 3, 5 and 8 have no rows in this table, so the cursor does not move for them
            ' and their pressure factors stay unset.
            If SizeIdx = 1 Or SizeIdx = 3 Or SizeIdx = 5 Or SizeIdx = 8 Then Continue For

            ' Eight rows per size, one per slot. Each factor is Fld(1+p) divided by Fld(1) for p 0
            ' to 10, so p 0 is always 1.
            For SpeedIdxTo = 1 To 8
                SpeedIdx = IdxToReadType(SpeedIdxTo)

                GetTxtLin5XLS()

                For PressIdx = 0 To 10

                    ' Fld(1) is the row's reference airflow, the same value on each PressIdx pass.
                    AirFlow = DecP(Fld(1))
                    FattPressEst_CRC_ECM_OnMaxM3h(PressIdx, SpeedIdxTo, SizeIdx) = DecP(Fld(1 + PressIdx)) / AirFlow

                    For CoilIdx = 1 To 6
                        Dim multip As Single = 1
                        If CoilIdx > 3 Then multip = IncrToInlet(SpeedIdxTo)
                        ' Only gap slots take airflow from this table. For slot 2 with Fld(1)=500,
                        ' entries 1 to 3 get AirFlow 500 and AirFlowReal 500/1.05 ≈ 476.2, while
                        ' entries 4 to 6 get 500/1.025 ≈ 487.8 and ≈ 464.6; the same values are
                        ' rewritten on each of the 11 passes.
                        If SpeedIdx = 0 Then
                            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdxTo).AirFlow(CoilIdx) = (AirFlow / multip)
                            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdxTo).AirFlowReal(CoilIdx) = (AirFlow / 1.05 / multip)
                        End If

                    Next
                Next

            Next

            ' Three rows separate sizes, with none after size 9, so Read_MTO_data's own skip
            ' starts right after size 9's last row.
            If SizeIdx <> 9 Then RowPos = RowPos + 3

        Next

    End Sub
    ''' <summary>
    ''' Speed 1 gives slot 8, 2 gives 4, 3 gives 1; any argument above 3 raises
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Function CRC_ECM_standard_speed(ByVal speed As Integer) As Short
        CRC_ECM_standard_speed = (New Short() {0, 8, 4, 1})(speed)
    End Function
    ''' <summary>
    ''' Maps speeds 1 to 5 to slots 8, 6, 5, 3 and 1.
    ''' </summary>
    Public Function CRC_ECM_standard_5_speed(ByVal speed As Integer) As Short
        CRC_ECM_standard_5_speed = (New Short() {0, 8, 6, 5, 3, 1})(speed)

    End Function

    ''' <summary>
    ''' Inverse of CRC_ECM_standard_5_speed: slot 8 gives 1, 6 gives 2, 5 gives 3, 3 gives 4 and 1
    ''' gives 5, while gap slots 2, 4 and 7 give 0.
    ''' </summary>
    Public Function CRC_ECM_standard_5_speed_index(ByVal speed As Integer) As Short
        CRC_ECM_standard_5_speed_index = (New Short() {0, 5, 0, 4, 0, 3, 2, 0, 1})(speed)

    End Function
    ''' <summary>
    ''' Speeds 1 to 6 give 10 down to 5, that is 11 - speed.
    ''' </summary>
    Public Function EXPORT_ECM_standard_6_speed(ByVal speed As Integer) As Short

        EXPORT_ECM_standard_6_speed = (New Short() {0, 10, 9, 8, 7, 6, 5})(speed)
    End Function

    ''' <summary>
    ''' Same mapping as EXPORT_ECM_standard_6_speed: 11 - speed for speeds 1 to 6.
    ''' </summary>
    Public Function ATLAS_ECM_standard_6_speed(ByVal speed As Integer) As Short

        ATLAS_ECM_standard_6_speed = (New Short() {0, 10, 9, 8, 7, 6, 5})(speed)
    End Function
    ''' <summary>
    ''' Picks the table from inp(ActualPos).speed: when it is 2, speed 1 gives 2 and speed 2 gives
    ''' 1; otherwise speed 1 gives 4 and speed 2 gives 3. Only 0 to 2 index these arrays.
    ''' </summary>
    Public Function ATLAS_standard_speed(ByVal speed As Integer) As Short
        ' Seleziona le velocita' ATLAS
        Dim ATLAS_LO_ECM() As Short
        Dim ATLAS_LO() As Short

        ATLAS_LO_ECM = {0, 2, 1}
        ATLAS_LO = {0, 4, 3}
        '
        If inp(ActualPos).speed = 2 Then
            ATLAS_standard_speed = ATLAS_LO_ECM(speed)
        Else
            ATLAS_standard_speed = ATLAS_LO(speed)
        End If
    End Function
    ''' <summary>
    ''' For the user matched by IsUser, fixed tables apply: with Is_Melremex_Special_Speed true,
    ''' speeds 1, 2, 3 give 6, 4, 2, otherwise 5, 3, 1, and size is ignored. Every other user reads
    ''' CRC_STD_speed, filled per size by ReadCRCdata.
    ''' </summary>
    Public Function CRC_standard_speed(ByVal size As Integer, ByVal speed As Integer) As Short
        Dim crc_lims() As Short = {0, 5, 3, 1}
        '
        Dim crc_lims_ecm() As Short = {0, 6, 4, 2}

        If IsUser("MELREMEX") Then
            If Is_Melremex_Special_Speed() Then
                CRC_standard_speed = crc_lims_ecm(speed)
            Else
                CRC_standard_speed = crc_lims(speed)
            End If
        Else
            CRC_standard_speed = CRC_STD_speed(size, speed)
        End If

    End Function
    ''' <summary>
    ''' Reads its own row; geometry goes to CoilIdx and speed values to slot Coil_Idx_For_Airflow.
    ''' For speed s: AirFlowReal Fld(14+s), AirFlow Fld(39-s), dBa Fld(27-s), MotorW Fld(33-s);
    ''' speed 1 uses Fld 15, 38, 26 and 32, speed 6 uses 20, 33, 21 and 27.
    ''' </summary>
    Private Sub READ_BATTERIE_CVP()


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

        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette2 = DecP(Fld(14))

        For SpeedIdx = 1 To 6
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(Coil_Idx_For_Airflow) = DecP(Fld(14 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(Coil_Idx_For_Airflow) = DecP(Fld(39 - SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(Coil_Idx_For_Airflow) = DecP(Fld(27 - SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(33 - SpeedIdx))

        Next


    End Sub

    ''' <summary>
    ''' Reads its own row for five speeds; AirFlowReal and AirFlow both come from Fld(14+s), so they
    ''' are equal, and dBa runs from Fld(24) at speed 1 down to Fld(20).
    ''' </summary>
    Private Sub READ_BATTERIE_MT67_2_tubi()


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

        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette2 = DecP(Fld(14))

        For SpeedIdx = 1 To 5

            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(Coil_Idx_For_Airflow) = DecP(Fld(14 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(Coil_Idx_For_Airflow) = DecP(Fld(14 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(Coil_Idx_For_Airflow) = DecP(Fld(25 - SpeedIdx))

        Next

    End Sub
    ''' <summary>
    ''' Reads no row; the caller loads it. AirFlowReal and AirFlow both come from Fld(19..23) and
    ''' dBa from Fld(28..24), and the Caldo helper writes the same slot from the same columns.
    ''' </summary>
    Private Sub READ_BATTERIE_MT67_4_tubi_Freddo()



        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(1))

        batter(FanTyp, SizeIdx, CoilIdx).FinLen = DecP(Fld(2))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = DecP(Fld(3))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = DecP(Fld(4))


        batter(FanTyp, SizeIdx, CoilIdx).CoeffFreddo = DecP(Fld(5))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivFreddo = DecP(Fld(6))

        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(7))
        batter(FanTyp, SizeIdx, CoilIdx).Tubes = DecP(Fld(8))

        batter(FanTyp, SizeIdx, CoilIdx).Geometria = DecP(Fld(17))

        For SpeedIdx = 1 To 5
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(Coil_Idx_For_Airflow) = DecP(Fld(18 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(Coil_Idx_For_Airflow) = DecP(Fld(18 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(Coil_Idx_For_Airflow) = DecP(Fld(29 - SpeedIdx))
        Next

    End Sub
    ''' <summary>
    ''' Uses the caller's row: heating geometry from Fld(9..16), with Geometria Fld(17) shared with
    ''' the Freddo helper.
    ''' </summary>
    Private Sub READ_BATTERIE_MT67_4_tubi_Caldo()


        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(9))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = DecP(Fld(10))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = DecP(Fld(11))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = DecP(Fld(12))


        batter(FanTyp, SizeIdx, CoilIdx).CoeffCaldo = DecP(Fld(13))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivCaldo = DecP(Fld(14))

        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(15))
        batter(FanTyp, SizeIdx, CoilIdx).Tubes = DecP(Fld(16))
        batter(FanTyp, SizeIdx, CoilIdx).Geometria = DecP(Fld(17))

        For SpeedIdx = 1 To 5
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(Coil_Idx_For_Airflow) = DecP(Fld(18 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(Coil_Idx_For_Airflow) = DecP(Fld(18 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(Coil_Idx_For_Airflow) = DecP(Fld(29 - SpeedIdx))
        Next


    End Sub


    ''' <summary>
    ''' Reads its own row and branches on FanTyp: type 4 splits the cooling coefficient between
    ''' batter and CoeffFreddo_CRS_ECM, and type 6 adds PassoAlette2 and two speed triples.
    ''' </summary>
    Private Sub READ_BATTERIE_CRS_CCN_2_tubi()


        GetTxtLin5XLS()


        batter(FanTyp, SizeIdx, CoilIdx).Tubes = DecP(Fld(2))
        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(3))

        batter(FanTyp, SizeIdx, CoilIdx).FinLen = DecP(Fld(4))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = DecP(Fld(5))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = DecP(Fld(6))


        ' For FanTyp 4, batter takes its cooling coefficient from Fld(14), while Fld(7) is stored
        ' in CoeffFreddo_CRS_ECM for the FanTyp 9 entries; any other type uses Fld(7) directly.
        If FanTyp = 4 Then
            CoeffFreddo_CRS_ECM(SizeIdx, CoilIdx) = DecP(Fld(7))

            batter(FanTyp, SizeIdx, CoilIdx).CoeffFreddo = DecP(Fld(14))
        Else
            batter(FanTyp, SizeIdx, CoilIdx).CoeffFreddo = DecP(Fld(7))

        End If

        batter(FanTyp, SizeIdx, CoilIdx).LungEquivFreddo = DecP(Fld(8))

        batter(FanTyp, SizeIdx, CoilIdx).CoeffCaldo = DecP(Fld(9))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivCaldo = DecP(Fld(10))

        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(11))

        batter(FanTyp, SizeIdx, CoilIdx).Geometria = DecP(Fld(12))


        If FanTyp = 6 Then

            batter(FanTyp, SizeIdx, CoilIdx).PassoAlette2 = DecP(Fld(14))

        End If


        ' Per size and coil entry: CCN_standard_speed from Fld(15..17) and CCN_special_speed from
        ' Fld(18..20).
        If FanTyp = 6 Then

            For SpeedIdx = 1 To 3
                CCN_standard_speed(SpeedIdx, SizeIdx, CoilIdx) = DecP(Fld(14 + SpeedIdx))
            Next

            For SpeedIdx = 1 To 3
                CCN_special_speed(SpeedIdx, SizeIdx, CoilIdx) = DecP(Fld(17 + SpeedIdx))
            Next

        End If

    End Sub
    ''' <summary>
    ''' Shared by the CRS, CCN and CRT readers; it reads no row, so the caller loads it first. With
    ''' FanTyp 4, Fld(5) goes to CoeffFreddo_CRS_ECM and Fld(17) to batter; other types use Fld(5).
    ''' </summary>
    Private Sub READ_BATTERIE_CRS_CCN_CRT_4_tubi_Freddo()


        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(1))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = DecP(Fld(2))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = DecP(Fld(3))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = DecP(Fld(4))


        If FanTyp = 4 Then
            CoeffFreddo_CRS_ECM(SizeIdx, CoilIdx) = DecP(Fld(5))

            batter(FanTyp, SizeIdx, CoilIdx).CoeffFreddo = DecP(Fld(17))
        Else
            batter(FanTyp, SizeIdx, CoilIdx).CoeffFreddo = DecP(Fld(5))

        End If


        batter(FanTyp, SizeIdx, CoilIdx).LungEquivFreddo = DecP(Fld(6))

        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(7))
        batter(FanTyp, SizeIdx, CoilIdx).Tubes = DecP(Fld(8))

        batter(FanTyp, SizeIdx, CoilIdx).Geometria = DecP(Fld(18))


        ' For FanTyp 6, both this helper and the Caldo one write CCN speeds for their own CoilIdx
        ' from the same columns, standard Fld(21..23) and special Fld(24..26).
        If FanTyp = 6 Then

            For SpeedIdx = 1 To 3
                CCN_standard_speed(SpeedIdx, SizeIdx, CoilIdx) = DecP(Fld(20 + SpeedIdx))
            Next

            For SpeedIdx = 1 To 3
                CCN_special_speed(SpeedIdx, SizeIdx, CoilIdx) = DecP(Fld(23 + SpeedIdx))
            Next

        End If

    End Sub
    ''' <summary>
    ''' Uses the caller's row: Tubes from Fld(16) rather than Fld(8) as in Freddo, heating geometry
    ''' from Fld(9..15), and no FanTyp 4 branch.
    ''' </summary>
    Private Sub READ_BATTERIE_CRS_CCN_CRT_4_tubi_Caldo()


        batter(FanTyp, SizeIdx, CoilIdx).Tubes = DecP(Fld(16))
        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(9))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = DecP(Fld(10))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = DecP(Fld(11))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = DecP(Fld(12))

        batter(FanTyp, SizeIdx, CoilIdx).CoeffCaldo = DecP(Fld(13))
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivCaldo = DecP(Fld(14))

        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(15))

        batter(FanTyp, SizeIdx, CoilIdx).Geometria = DecP(Fld(18))


        If FanTyp = 6 Then

            For SpeedIdx = 1 To 3
                CCN_standard_speed(SpeedIdx, SizeIdx, CoilIdx) = DecP(Fld(20 + SpeedIdx))
            Next

            For SpeedIdx = 1 To 3
                CCN_special_speed(SpeedIdx, SizeIdx, CoilIdx) = DecP(Fld(23 + SpeedIdx))
            Next

        End If


    End Sub
    ''' <summary>
    ''' For each size (from 0) and speed 0 to 4 the CRSO table has five rows: airflow, pressure,
    ''' power and two unread rows; two more rows follow each size, which makes 27 rows per size.
    ''' </summary>
    Private Sub Read_CRSO_CURVES()
        '
        'Impostazione delle matrici
        Dim LastValidRow As Integer

        Dim NumVel As Integer = 5
        Dim NumSiz As Integer = NumModel(4)
        Dim Col_ As Integer

        Dim NumPrf As Integer
        ' Highest column index; the first array dimension spans every column of the table.
        NumPrf = XLS_tb.Columns.Count - 1

        RowPos = 0

        ReDim CRSO_m3h(NumPrf, NumVel - 1, NumSiz - 1)
        ReDim CRSO_Pascal(NumPrf, NumVel - 1, NumSiz - 1)
        ReDim CRSO_Watt(NumPrf, NumVel - 1, NumSiz - 1)
        ReDim CRSO_max_col(NumVel - 1, NumSiz - 1)

        Dim r As Single

        For SizeIdx = 0 To NumSiz - 1
            For SpeedIdx = 0 To NumVel - 1
                ' The airflow scan stops at the first zero or blank cell, and LastValidRow becomes
                ' the column before it: 800, 750, 700, 0 gives 2, so pressure and power are read
                ' from columns 0 to 2. A zero in column 0 gives -1 and nothing is read; a row with
                ' no zero keeps NumPrf.
                LastValidRow = NumPrf
                For Col_ = 0 To NumPrf  'Reading of the m3h row

                    r = ValFromField(Col_)
                    If r = 0 Then
                        LastValidRow = Col_ - 1
                        Exit For
                    Else
                        CRSO_m3h(Col_, SpeedIdx, SizeIdx) = r

                    End If
                Next

                CRSO_max_col(SpeedIdx, SizeIdx) = LastValidRow

                RowPos = RowPos + 1
                For Col_ = 0 To LastValidRow 'Reading of the Pascal row
                    CRSO_Pascal(Col_, SpeedIdx, SizeIdx) = ValFromField(Col_)
                Next

                RowPos = RowPos + 1
                For Col_ = 0 To LastValidRow 'Reading of the watt row
                    CRSO_Watt(Col_, SpeedIdx, SizeIdx) = ValFromField(Col_)
                Next

                RowPos = RowPos + 3

            Next

            RowPos = RowPos + 2
        Next

    End Sub
    ''' <summary>
    ''' Same row layout and zero-terminated scan as Read_CRSO_CURVES, for NumModel(12) sizes with a
    ''' fixed 22 as last point column; an airflow row with no zero reads columns 0 to 22, so the
    ''' table needs those columns.
    ''' </summary>
    Private Sub Read_MTO_CURVES()
        '
        'Impostazione delle matrici
        Dim LastValidRow As Integer

        Dim NumVel As Integer = 5
        Dim NumSiz As Integer = NumModel(12)
        Dim Col_ As Integer
        '

        Dim NumPrf As Integer = 22

        RowPos = 0

        ReDim MT_m3h(NumPrf, NumVel - 1, NumSiz - 1)
        ReDim MT_Pascal(NumPrf, NumVel - 1, NumSiz - 1)
        ReDim MT_Watt(NumPrf, NumVel - 1, NumSiz - 1)
        ReDim MT_max_col(NumVel - 1, NumSiz - 1)

        Dim r As Single

        For SizeIdx = 0 To NumSiz - 1
            For SpeedIdx = 0 To NumVel - 1
                LastValidRow = NumPrf
                For Col_ = 0 To NumPrf  'Reading of the m3h row

                    r = ValFromField(Col_)
                    If r = 0 Then
                        LastValidRow = Col_ - 1
                        Exit For
                    Else
                        MT_m3h(Col_, SpeedIdx, SizeIdx) = r

                    End If
                Next

                MT_max_col(SpeedIdx, SizeIdx) = LastValidRow

                RowPos = RowPos + 1
                For Col_ = 0 To LastValidRow 'Reading of the Pascal row
                    MT_Pascal(Col_, SpeedIdx, SizeIdx) = ValFromField(Col_)
                Next

                RowPos = RowPos + 1
                For Col_ = 0 To LastValidRow 'Reading of the watt row
                    MT_Watt(Col_, SpeedIdx, SizeIdx) = ValFromField(Col_)
                Next

                RowPos = RowPos + 3


            Next
            RowPos = RowPos + 2
        Next


    End Sub
    ''' <summary>
    ''' Reads coil blocks for FanTyp 7 then 14, each after a four-row skip, then one row per size
    ''' giving standard speeds and noise for both types, then dimension rows, and finally sets
    ''' CVP_ECM_standard_speed.
    ''' </summary>
    Private Sub Read_CVP_data()
        Dim NC As Short
        Dim MiniMaxi As Short

        For MiniMaxi = 1 To 2   ' Mini 1, maxi 2
            '
            If MiniMaxi = 1 Then FanTyp = 7
            If MiniMaxi = 2 Then FanTyp = 14
            ' NC is recomputed for each type, and after the loop it holds NumModel(14), which sets
            ' the row count of the later blocks.
            NC = NumModel(FanTyp)
            FLDShift = 1
            RowPos = RowPos + 4

            CoilIdx = 1
            ' Both types store geometry in coil entry 1 and speed values in airflow slot 1.
            Coil_Idx_For_Airflow = 1

            CoilClassInXLS(FanTyp, CoilIdx) = 1

            '
            ' CVP o CVT piccolo o grande stessi dati batterie-aria. Solo le dimensioni aumentano. 
            ' 2tubi/4tubi acc/ 4 tubi saltati
            '
            For SizeIdx = 1 To NC
                READ_BATTERIE_CVP()
            Next
        Next

        '
        ' DATA - Tabella 15
        '
        FLDShift = 2
        RowPos = RowPos + 3
        For SizeIdx = 1 To NC
            GetTxtLin5XLS()
            ' Each row must carry its size number in Fld(1); unlike ReadCRCdata, no user is exempt
            ' from this check.
            If Val(Fld(1)) <> SizeIdx Then
                FANCOIL_SELECTION_ERROR_CODE = 51
                DoMsgBox("errore CVP standard speeds", 30000)
                ExitProgImmediate()
                Exit Sub
            End If

            For SpeedIdx = 1 To 3

                CVP_standard_speed(SizeIdx, SpeedIdx) = DecP(Fld(5 - SpeedIdx))

            Next

            Dim Columns_End_Col As Short
            Columns_End_Col = 5

            ' The same row feeds both types: FanTyp 14 has five speeds, rating Fld(11..7) and
            ' criteria Fld(17..13); FanTyp 7 has six, rating Fld(24..19) and criteria Fld(31..26).
            ' FanTyp is left at 7.
            FanTyp = 14

            For SpeedIdx = 1 To Columns_End_Col
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating = DecP(Fld(12 - SpeedIdx))
            Next

            For SpeedIdx = 1 To Columns_End_Col
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria = DecP(Fld(18 - SpeedIdx))
            Next

            FanTyp = 7
            Columns_End_Col = 6

            For SpeedIdx = 1 To Columns_End_Col
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating = DecP(Fld(25 - SpeedIdx))
            Next

            For SpeedIdx = 1 To Columns_End_Col
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria = DecP(Fld(32 - SpeedIdx))
            Next

        Next
        '
        ' DIMENSIONI
        '
        Dim CVT_REC As Integer
        RowPos = RowPos + 3

        FanTyp = 7
        CVT_REC = 14

        For SizeIdx = 1 To NC
            GetTxtLin5XLS()

            ' Rows are consumed for every user, but only the user matched by IsUser gets
            ' DIMENSION, three cells joined with " x ", and the FanTyp 14 entry receives the same
            ' text.
            If IsUser("MELREMEX") Then
                FC(FanTyp).SZ(SizeIdx).DIMENSION = Fld(6) + " x " + Fld(7) + " x " + Fld(8)
                FC(CVT_REC).SZ(SizeIdx).DIMENSION = FC(FanTyp).SZ(SizeIdx).DIMENSION
            End If

        Next

        ' Speed 1 gives 5, speed 2 gives 3, speed 3 gives 1.
        CVP_ECM_standard_speed(1) = 5
        CVP_ECM_standard_speed(2) = 3
        CVP_ECM_standard_speed(3) = 1

    End Sub
    ''' <summary>
    ''' Reads FanTyp 17 (three coil rows per size, then 30 rows that carry their own indices) and
    ''' FanTyp 18 (three coil rows per size, then six rows per coil per size).
    ''' </summary>
    Private Sub Read_EXPORT_data()
        Dim NC As Integer
        Dim CoilNo As Short
        Dim n As Short

        FanTyp = 17

        NC = NumModel(FanTyp)
        FLDShift = 1
        RowPos = RowPos + 3

        For SizeIdx = 1 To NC

            For CoilNo = 1 To 3

                GetTxtLin5XLS()
                CoilClassInXLS(FanTyp, CoilNo) = 1
                '
                batter(FanTyp, SizeIdx, CoilNo).Tubes = DecP(Fld(2))
                batter(FanTyp, SizeIdx, CoilNo).Rows = DecP(Fld(3))

                batter(FanTyp, SizeIdx, CoilNo).FinLen = DecP(Fld(4))
                batter(FanTyp, SizeIdx, CoilNo).Circuits = DecP(Fld(5))
                batter(FanTyp, SizeIdx, CoilNo).TubiSaltati = DecP(Fld(6))

                batter(FanTyp, SizeIdx, CoilNo).CoeffFreddo = DecP(Fld(7))
                batter(FanTyp, SizeIdx, CoilNo).LungEquivFreddo = DecP(Fld(8))

                batter(FanTyp, SizeIdx, CoilNo).CoeffCaldo = DecP(Fld(9))
                batter(FanTyp, SizeIdx, CoilNo).LungEquivCaldo = DecP(Fld(10))

                batter(FanTyp, SizeIdx, CoilNo).PassoAlette = DecP(Fld(11))

                batter(FanTyp, SizeIdx, CoilNo).Geometria = DecP(Fld(12))

                batter(FanTyp, SizeIdx, CoilNo).PassoAlette2 = DecP(Fld(14))
            Next
        Next

        '
        ' DATA - Tabella 16
        '
        RowPos = RowPos + 3

        ' Exactly 30 rows are read, each naming its own size in Fld(3), airflow slot in Fld(4) and
        ' speed in Fld(5), so within the block row order is free but the count is fixed.
        For n = 1 To 30

            GetTxtLin5XLS()
            SizeIdx = DecP(Fld(3))
            Coil_Idx_For_Airflow = DecP(Fld(4))
            SpeedIdx = DecP(Fld(5))

            ' AirFlowReal and AirFlow both come from Fld(2).
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(Coil_Idx_For_Airflow) = DecP(Fld(2))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(Coil_Idx_For_Airflow) = DecP(Fld(2))

            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(Coil_Idx_For_Airflow) = DecP(Fld(6))

            ' MotorW is kept per speed, not per coil, so for the same size and speed each row
            ' overwrites it and the last one read stays.
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(7))

        Next

        '
        'MAXI EXPORT
        FanTyp = 18

        NC = NumModel(FanTyp)
        FLDShift = 1
        RowPos = RowPos + 3
        For SizeIdx = 1 To NC

            For CoilNo = 1 To 3

                GetTxtLin5XLS()

                CoilClassInXLS(FanTyp, CoilNo) = 1

                batter(FanTyp, SizeIdx, CoilNo).Tubes = DecP(Fld(2))
                batter(FanTyp, SizeIdx, CoilNo).Rows = DecP(Fld(3))

                batter(FanTyp, SizeIdx, CoilNo).FinLen = DecP(Fld(4))
                batter(FanTyp, SizeIdx, CoilNo).Circuits = DecP(Fld(5))
                batter(FanTyp, SizeIdx, CoilNo).TubiSaltati = DecP(Fld(6))

                batter(FanTyp, SizeIdx, CoilNo).CoeffFreddo = DecP(Fld(7))
                batter(FanTyp, SizeIdx, CoilNo).LungEquivFreddo = DecP(Fld(8))

                batter(FanTyp, SizeIdx, CoilNo).CoeffCaldo = DecP(Fld(9))
                batter(FanTyp, SizeIdx, CoilNo).LungEquivCaldo = DecP(Fld(10))

                batter(FanTyp, SizeIdx, CoilNo).PassoAlette = DecP(Fld(11))

                batter(FanTyp, SizeIdx, CoilNo).Geometria = DecP(Fld(12))

                batter(FanTyp, SizeIdx, CoilNo).PassoAlette2 = DecP(Fld(14))

            Next
        Next

        RowPos = RowPos + 3
        '
        ' Portata di aria
        '
        For SizeIdx = 1 To NC
            ' Six rows per coil per size, one per speed: AirFlowReal Fld(6), AirFlow Fld(3), dBa
            ' Fld(5); MotorW is taken only from coil 1's rows.
            For CoilNo = 1 To 3

                Coil_Idx_For_Airflow = CoilNo
                '
                For SpeedIdx = 1 To 6
                    GetTxtLin5XLS()
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(Coil_Idx_For_Airflow) = DecP(Fld(6))
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(Coil_Idx_For_Airflow) = DecP(Fld(3))
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(Coil_Idx_For_Airflow) = DecP(Fld(5))
                    If CoilNo = 1 Then FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(4))

                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' The caller sets FanTyp and positions RowPos. Rows are coil-major: every size for coil 1,
    ''' then for coil 2, then for coil 3. Each row's Fld(13) must equal its size, checked after the
    ''' row is stored; a mismatch shows a message and ends the program.
    ''' </summary>
    Private Sub READ_ATLAS_COILS()

        Dim NC As Short
        Dim CoilNo As Short

        NC = NumModel(FanTyp)
        FLDShift = 1

        For CoilNo = 1 To 3

            CoilIdx = CoilNo
            CoilClassInXLS(FanTyp, CoilIdx) = 1

            For SizeIdx = 1 To NC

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

                batter(FanTyp, SizeIdx, CoilIdx).PassoAlette2 = DecP(Fld(14))


                If Val(Fld(13)) <> SizeIdx Then
                    FANCOIL_SELECTION_ERROR_CODE = 51
                    DoMsgBox("errore ATLAS coils", 30000)
                    ExitProgImmediate()
                    Exit Sub
                End If

            Next

        Next
    End Sub
    Private Sub Read_ATLAS_data()
        Dim CoilNo As Short

        ' FanTyp 15 coil rows start three rows further on, and its data rows after another three.
        RowPos = RowPos + 3

        FanTyp = 15
        READ_ATLAS_COILS()

        RowPos = RowPos + 3
        '
        ' DATA - Tabella 18
        '
        Dim dBa(4) As Single

        ' FanTyp 15: one row per size and coil, four speeds, AirFlowReal Fld(10..13) and AirFlow
        ' Fld(2..5). dBa Fld(6..9) and MotorW Fld(15..18) come only from the coil 1 row; the local
        ' dBa array carries coil 1's values to coils 2 and 3, so coil 1's row must come first
        ' within each size.
        For SizeIdx = 1 To NumModel(FanTyp)

            For CoilNo = 1 To 3

                GetTxtLin5XLS()

                Coil_Idx_For_Airflow = CoilNo

                For SpeedIdx = 1 To 4

                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(Coil_Idx_For_Airflow) = DecP(Fld(9 + SpeedIdx))
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(Coil_Idx_For_Airflow) = DecP(Fld(1 + SpeedIdx))
                    If (CoilNo = 1) Then
                        dBa(SpeedIdx) = DecP(Fld(5 + SpeedIdx))
                        FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(14 + SpeedIdx))
                    End If

                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(Coil_Idx_For_Airflow) = dBa(SpeedIdx)


                Next
            Next
        Next

        FanTyp = 16

        ' FanTyp 16 uses the same coil-row layout and skips as FanTyp 15.
        RowPos = RowPos + 3
        READ_ATLAS_COILS()

        RowPos = RowPos + 3
        '
        ' DATA - Tabella 18
        '
        For SizeIdx = 1 To NumModel(FanTyp)

            For CoilNo = 1 To 3

                Coil_Idx_For_Airflow = CoilNo

                ' FanTyp 16: six rows per coil per size; AirFlowReal and AirFlow both from Fld(3),
                ' dBa from Fld(5), and MotorW only from coil 1 rows.
                For SpeedIdx = 1 To 6
                    GetTxtLin5XLS()
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(Coil_Idx_For_Airflow) = DecP(Fld(3))
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(Coil_Idx_For_Airflow) = DecP(Fld(3))

                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(Coil_Idx_For_Airflow) = DecP(Fld(5))

                    If (CoilNo = 1) Then FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(4))

                Next
            Next
        Next
    End Sub
    ''' <summary>
    ''' Reads FanTyp 12: two 2-pipe blocks, four 4-pipe blocks each with its own airflow slot, then
    ''' dimension and noise rows.
    ''' </summary>
    Private Sub Read_MTO_data()
        Dim NC As Short

        FanTyp = 12
        NC = NumModel(FanTyp)

        '
        ' DATA - Tabella 20
        '
        FLDShift = 1
        RowPos = RowPos + 4
        '
        ' BATTERIE TUBI SALTATI 2 TUBI
        '
        CoilIdx = 1
        Coil_Idx_For_Airflow = 1

        CoilClassInXLS(FanTyp, CoilIdx) = 1
        For SizeIdx = 1 To NC
            READ_BATTERIE_MT67_2_tubi()
        Next
        ' Coil entry 4 stores its airflow in slot 2: entry and slot numbers differ from here on.
        CoilIdx = 4
        Coil_Idx_For_Airflow = 2

        CoilClassInXLS(FanTyp, CoilIdx) = 2
        For SizeIdx = 1 To NC
            READ_BATTERIE_MT67_2_tubi()
        Next
        ' The first 4-pipe block pairs entries 2 and 3 and stores airflow in slot 3.
        Coil_Idx_For_Airflow = 3
        '
        ' BATTERIE TUBI MAGGIORATI 4 TUBI FREDDO e CALDO
        '
        RowPos = RowPos + 4
        FLDShift = 2
        For SizeIdx = 1 To NC
            GetTxtLin5XLS()

            CoilIdx = 2
            CoilClassInXLS(FanTyp, CoilIdx) = 1
            READ_BATTERIE_MT67_4_tubi_Freddo()

            CoilIdx = 3
            CoilClassInXLS(FanTyp, CoilIdx) = 3
            READ_BATTERIE_MT67_4_tubi_Caldo()
        Next
        Coil_Idx_For_Airflow = 4

        ' Slot 4 block: every size consumes a row, but only sizes 1 to 5 are stored, pairing
        ' entries 2 and 6; for those sizes entry 2's geometry is replaced by this block's values.
        For SizeIdx = 1 To NC
            GetTxtLin5XLS()

            If SizeIdx <= 5 Then

                CoilIdx = 2
                CoilClassInXLS(FanTyp, CoilIdx) = 1
                READ_BATTERIE_MT67_4_tubi_Freddo()
                CoilIdx = 6 '  'Aggiunta batteria Ecm tubi saltati
                CoilClassInXLS(FanTyp, CoilIdx) = 4

                READ_BATTERIE_MT67_4_tubi_Caldo()
            End If
        Next

        Coil_Idx_For_Airflow = 5

        ' Slot 5 block pairs entries 5 and 3 for every size.
        For SizeIdx = 1 To NC
            GetTxtLin5XLS()
            CoilIdx = 5
            CoilClassInXLS(FanTyp, CoilIdx) = 2

            READ_BATTERIE_MT67_4_tubi_Freddo()

            CoilIdx = 3
            CoilClassInXLS(FanTyp, CoilIdx) = 3
            READ_BATTERIE_MT67_4_tubi_Caldo()

        Next

        Coil_Idx_For_Airflow = 6
        For SizeIdx = 1 To NC
            GetTxtLin5XLS()
            ' Slot 6 block pairs entries 5 and 6, stored for sizes 1 to 5 only while a row is
            ' consumed for every size.
            If SizeIdx <= 5 Then

                CoilIdx = 5
                CoilClassInXLS(FanTyp, CoilIdx) = 2

                READ_BATTERIE_MT67_4_tubi_Freddo()

                CoilIdx = 6
                CoilClassInXLS(FanTyp, CoilIdx) = 4
                READ_BATTERIE_MT67_4_tubi_Caldo()

            End If

        Next

        ' One row per size; DIMENSION joins Fld(19..21) with " x " only for the user matched by
        ' IsUser.
        RowPos = RowPos + 2
        For SizeIdx = 1 To NC
            GetTxtLin5XLS()


            If IsUser("MELREMEX") Then
                FC(FanTyp).SZ(SizeIdx).DIMENSION = Fld(19) + " x " + Fld(20) + " x " + Fld(21)
            End If
        Next
        '
        ' Dati NC
        '
        RowPos = RowPos + 4

        ' Two rows per size, rating then criteria, with speeds 1 to 5 from Fld(1..5) in direct
        ' order.
        For SizeIdx = 1 To NC
            GetTxtLin5XLS()

            For SpeedIdx = 1 To 5
                'Noise data for Melremex selections
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating = DecP(Fld(SpeedIdx))
            Next

            GetTxtLin5XLS()


            For SpeedIdx = 1 To 5
                'Noise data for Melremex selections
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria = DecP(Fld(SpeedIdx))
            Next

        Next
    End Sub
    ''' <summary>
    ''' Reads FanTyp 6 and ECMFanType 11 from the same rows. After each coil read the entry is
    ''' assigned to the same slot of type 11. In the speed blocks the type 6 values sit in Fld(1..6)
    ''' and the type 11 values nine columns further, Fld(10..15), stored at speed indices 0 to 5
    ''' instead of 1 to 6.
    ''' </summary>
    Private Sub ReadCCNdata()

        Dim ECMFanType As Short

        FanTyp = 6

        Dim NC As Short
        ECMFanType = 11
        NC = NumModel(FanTyp)

        FLDShift = 1
        RowPos = RowPos + 4

        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1
        CoilClassInXLS(ECMFanType, CoilIdx) = 1

        For SizeIdx = 1 To NC
            READ_BATTERIE_CRS_CCN_2_tubi()
            batter(ECMFanType, SizeIdx, CoilIdx) = batter(FanTyp, SizeIdx, CoilIdx) ' Copia coil
        Next

        FLDShift = 1
        CoilIdx = 4
        CoilClassInXLS(FanTyp, CoilIdx) = 2
        CoilClassInXLS(ECMFanType, CoilIdx) = 2

        For SizeIdx = 1 To NC
            READ_BATTERIE_CRS_CCN_2_tubi()
            batter(ECMFanType, SizeIdx, CoilIdx) = batter(FanTyp, SizeIdx, CoilIdx) ' Copia coil
        Next
        '
        RowPos = RowPos + 4

        FLDShift = 2
        CoilClassInXLS(FanTyp, 2) = 1
        CoilClassInXLS(ECMFanType, 2) = 1

        CoilClassInXLS(FanTyp, 3) = 3
        CoilClassInXLS(ECMFanType, 3) = 3

        For SizeIdx = 1 To NC

            GetTxtLin5XLS()
            CoilIdx = 2
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Freddo()
            batter(ECMFanType, SizeIdx, CoilIdx) = batter(FanTyp, SizeIdx, CoilIdx) ' Copia coil
            CoilIdx = 3
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Caldo()
            batter(ECMFanType, SizeIdx, CoilIdx) = batter(FanTyp, SizeIdx, CoilIdx) ' Copia coil

        Next


        CoilClassInXLS(FanTyp, 5) = 1
        CoilClassInXLS(ECMFanType, 5) = 1
        CoilClassInXLS(FanTyp, 6) = 4
        CoilClassInXLS(ECMFanType, 6) = 4

        For SizeIdx = 1 To NC

            GetTxtLin5XLS()
            CoilIdx = 5
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Freddo()
            batter(ECMFanType, SizeIdx, CoilIdx) = batter(FanTyp, SizeIdx, CoilIdx) ' Copia coil

            CoilIdx = 6
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Caldo()
            batter(ECMFanType, SizeIdx, CoilIdx) = batter(FanTyp, SizeIdx, CoilIdx) ' Copia coil

        Next
        '
        FLDShift = 2

        ' Volt row: the loop runs speed 6 down to 1 while ColIdx runs 1 to 6, so Fld(10) goes to
        ' CCN_ECM_5SPEEDS_VOLTS(5) and Fld(15) to index 0.
        GetTxtLin5XLS()
        '
        Dim ColIdx As Short

        ColIdx = 1
        For SpeedIdx = 6 To 1 Step -1
            CCN_ECM_5SPEEDS_VOLTS(SpeedIdx - 1) = DecP(Fld(ColIdx + 9))
            ColIdx = ColIdx + 1
        Next

        '

        RowPos = RowPos + 2
        '
        CoilIdx = 1
        ' dBa rows: type 6 speed 6 from Fld(1) down to speed 1 from Fld(6); type 11 speed index 5
        ' from Fld(10) down to 0 from Fld(15). MotorW, noise and throw rows below use the same
        ' reversed pairing.
        For SizeIdx = 1 To NC

            GetTxtLin5XLS()
            ColIdx = 1
            For SpeedIdx = 6 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(ColIdx))
                FC(ECMFanType).SZ(SizeIdx).SP(SpeedIdx - 1).dBa(CoilIdx) = DecP(Fld(ColIdx + 9))
                ColIdx = ColIdx + 1
            Next
        Next

        RowPos = RowPos + 1
        For SizeIdx = 1 To NC

            GetTxtLin5XLS()
            ColIdx = 1
            For SpeedIdx = 6 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(ColIdx))
                FC(ECMFanType).SZ(SizeIdx).SP(SpeedIdx - 1).MotorW = DecP(Fld(ColIdx + 9))
                ColIdx = ColIdx + 1
            Next
        Next

        RowPos = RowPos + 1
        For SizeIdx = 1 To NC

            GetTxtLin5XLS()
            ColIdx = 1
            ' Airflow rows run in direct order: type 6 speed 1 from Fld(1), type 11 speed index 0
            ' from Fld(10).
            For SpeedIdx = 1 To 6
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(ColIdx))
                FC(ECMFanType).SZ(SizeIdx).SP(SpeedIdx - 1).AirFlowReal(CoilIdx) = DecP(Fld(ColIdx + 9))
                ColIdx = ColIdx + 1
            Next
        Next

        RowPos = RowPos + 1
        For SizeIdx = 1 To NC
            GetTxtLin5XLS()
            ColIdx = 1
            For SpeedIdx = 1 To 6
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(ColIdx))
                FC(ECMFanType).SZ(SizeIdx).SP(SpeedIdx - 1).AirFlow(CoilIdx) = DecP(Fld(ColIdx + 9))
                ColIdx = ColIdx + 1
            Next
        Next
        '
        '
        RowPos = RowPos + 1
        For SizeIdx = 1 To NC

            GetTxtLin5XLS()
            ColIdx = 1
            For SpeedIdx = 6 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating = DecP(Fld(ColIdx))
                FC(ECMFanType).SZ(SizeIdx).SP(SpeedIdx - 1).NoiseRating = DecP(Fld(ColIdx + 9))
                ColIdx = ColIdx + 1
            Next
        Next
        '
        RowPos = RowPos + 1
        For SizeIdx = 1 To NC

            GetTxtLin5XLS()
            ColIdx = 1
            For SpeedIdx = 6 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria = DecP(Fld(ColIdx))
                FC(ECMFanType).SZ(SizeIdx).SP(SpeedIdx - 1).NoiseCriteria = DecP(Fld(ColIdx + 9))
                ColIdx = ColIdx + 1
            Next
        Next

        '
        '
        RowPos = RowPos + 1
        For SizeIdx = 1 To NC

            GetTxtLin5XLS()
            ColIdx = 1
            For SpeedIdx = 6 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).ThrowDistanceHeating = DecP(Fld(ColIdx))
                FC(ECMFanType).SZ(SizeIdx).SP(SpeedIdx - 1).ThrowDistanceHeating = DecP(Fld(ColIdx + 9))
                ColIdx = ColIdx + 1
            Next
        Next
        '
        RowPos = RowPos + 1
        For SizeIdx = 1 To NC

            GetTxtLin5XLS()
            ColIdx = 1
            For SpeedIdx = 6 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).ThrowDistanceCooling = DecP(Fld(ColIdx))
                FC(ECMFanType).SZ(SizeIdx).SP(SpeedIdx - 1).ThrowDistanceCooling = DecP(Fld(ColIdx + 9))
                ColIdx = ColIdx + 1
            Next
        Next

        Dim FcIdx As Integer
        Dim FcTyp As Integer
        ' Copies coil 1's dBa and airflow into entries 2 to 6 over each type's own range: 2-FcIdx
        ' to 7-FcIdx gives speeds 1 to 6 for type 6 and 0 to 5 for type 11.
        For FcIdx = 1 To 2
            If FcIdx = 1 Then FcTyp = FanTyp
            If FcIdx = 2 Then FcTyp = ECMFanType


            For CoilIdx = 2 To 6

                For SizeIdx = 1 To NC
                    For SpeedIdx = 2 - FcIdx To 7 - FcIdx
                        FC(FcTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = FC(FcTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(1)
                        FC(FcTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = FC(FcTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(1)
                        FC(FcTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = FC(FcTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(1)
                    Next
                Next
            Next
        Next

        '
        '
        CCN_ECM_standard_speed(1) = 5
        ' Speed 1 gives 5, speed 2 gives 3, speed 3 gives 1.
        CCN_ECM_standard_speed(2) = 3
        CCN_ECM_standard_speed(3) = 1

    End Sub
    ''' <summary>
    ''' Reads FanTyp 3 with three speeds: a coil 1 block, then dBa, MotorW, AirFlowReal and AirFlow
    ''' blocks, each after a single skipped row.
    ''' </summary>
    Private Sub ReadCRRdata()

        Dim NC As Short

        FLDShift = 1
        RowPos = RowPos + 4
        FanTyp = 3
        NC = NumModel(FanTyp)

        CoilIdx = 1

        CoilClassInXLS(FanTyp, CoilIdx) = 1
        For SizeIdx = 1 To NC
            READ_BATTERIE_CRR_CRT_2_tubi()
        Next
        '
        ' dBa 
        '
        RowPos = RowPos + 3
        CoilIdx = 1
        For SizeIdx = 1 To NC
            GetTxtLin5XLS()

            ' dBa and MotorW are reversed, speed 1 from Fld(4); the airflow blocks run direct,
            ' speed 1 from Fld(2).
            For SpeedIdx = 1 To 3
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(5 - SpeedIdx))
            Next
        Next

        '
        ' Kw
        RowPos = RowPos + 1
        For SizeIdx = 1 To NC
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(5 - SpeedIdx))
            Next
        Next

        '
        ' 2 coil
        '
        RowPos = RowPos + 1
        CoilIdx = 1
        For SizeIdx = 1 To NC
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(1 + SpeedIdx))
            Next
        Next


        RowPos = RowPos + 1
        CoilIdx = 1
        For SizeIdx = 1 To NC
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(1 + SpeedIdx))
            Next
        Next
    End Sub
    ''' <summary>
    ''' Reads FanTyp 4 for a fixed four sizes. Besides its own arrays it fills CoeffFreddo_CRS_ECM
    ''' and the FanTyp 9 DIMENSION text, which Read_CRS_ECM_data and the FanTyp 9 entries rely on.
    ''' </summary>
    Private Sub ReadCRSdata()

        Dim NC As Short
        Dim ColIdx As Short
        Dim FrontBackVertical As Short

        NC = 4
        FLDShift = 1
        RowPos = RowPos + 4
        '
        ' BATTERIE TUBI SALTATI 2 TUBI mm. 135, 190,220
        '
        FanTyp = 4

        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1
        For SizeIdx = 1 To NC

            READ_BATTERIE_CRS_CCN_2_tubi()

        Next


        '
        ' BATTERIE TUBI SALTATI 2 TUBI mm. 135, 190,220 . AGGIUNTA PER CALDA
        '
        FLDShift = 1
        ' Coil 4 rows follow after one skipped row, with the same 2-pipe layout as coil 1.
        RowPos = RowPos + 1

        CoilIdx = 4
        CoilClassInXLS(FanTyp, CoilIdx) = 2

        For SizeIdx = 1 To NC
            READ_BATTERIE_CRS_CCN_2_tubi()
        Next

        '
        ' BATTERIE TUBI MAGGIORATI 4 TUBI 3 mm l= 135, 190,220
        '
        RowPos = RowPos + 4
        FLDShift = 2
        CoilClassInXLS(FanTyp, 2) = 1
        CoilClassInXLS(FanTyp, 3) = 3

        For SizeIdx = 1 To NC

            GetTxtLin5XLS()
            CoilIdx = 2
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Freddo()
            CoilIdx = 3
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Caldo()

        Next

        '
        ' BATTERIE TUBI MAGGIORATI 4 TUBI 3 mm. l= 135, 190,220. AGGIUNTA PER calda
        '

        RowPos = RowPos + 1
        CoilClassInXLS(FanTyp, 5) = 1
        CoilClassInXLS(FanTyp, 6) = 4

        For SizeIdx = 1 To NC

            GetTxtLin5XLS()
            CoilIdx = 5
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Freddo()
            CoilIdx = 6
            READ_BATTERIE_CRS_CCN_CRT_4_tubi_Caldo()
        Next

        FLDShift = 2

        '
        ' dBa 
        '
        RowPos = RowPos + 3
        ' From here FLDShift is 2; dBa for speeds 5 down to 1 comes from Fld(1..5), and MotorW
        ' below uses the same order.
        CoilIdx = 1

        For SizeIdx = 1 To NC
            GetTxtLin5XLS()
            ColIdx = 1
            For SpeedIdx = 5 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(ColIdx))
                ColIdx = ColIdx + 1
            Next
        Next


        '
        ' Watt
        '
        RowPos = RowPos + 1

        For SizeIdx = 1 To NC
            GetTxtLin5XLS()
            ColIdx = 1
            For SpeedIdx = 5 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(ColIdx))
                ColIdx = ColIdx + 1
            Next
        Next

        '
        ' portata aria
        '
        RowPos = RowPos + 1

        For SizeIdx = 1 To NC
            GetTxtLin5XLS()
            ColIdx = 1
            ' Airflow rows run direct, speed 1 from Fld(1); the AirFlow rows also carry the
            ' dimensions in Fld(8..10).
            For SpeedIdx = 1 To 5
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(ColIdx))
                ColIdx = ColIdx + 1
            Next
        Next

        RowPos = RowPos + 1

        For SizeIdx = 1 To NC

            GetTxtLin5XLS()
            ColIdx = 1
            For SpeedIdx = 1 To 5
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(ColIdx))
                ColIdx = ColIdx + 1
            Next
            '
            'Dimensions

            FC(FanTyp).SZ(SizeIdx).DIMENSION = Fld(8) + " x " + Fld(9) + " x " + Fld(10)
            FC(9).SZ(SizeIdx).DIMENSION = FC(FanTyp).SZ(SizeIdx).DIMENSION

        Next


        '
        ' INDICATORI DI POSIZIONE
        '
        For CoilIdx = 2 To 6
            ' Entries 2 to 6 take coil 1's dBa and airflow for speeds 1 to 5.
            For SizeIdx = 1 To NC
                For SpeedIdx = 1 To 5
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(1)
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(1)
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(1)

                Next

            Next
        Next

        ' fan noise data for melremex
        '
        RowPos = RowPos + 2
        ' Rating row then criteria row per size, speed s from Fld(6-s).
        For SizeIdx = 1 To NC
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 5
                'Noise data for Melremex selections
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating = DecP(Fld(6 - SpeedIdx))
            Next

            GetTxtLin5XLS()
            For SpeedIdx = 1 To 5
                'Noise data for Melremex selections
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria = DecP(Fld(6 - SpeedIdx))
            Next
        Next


        '
        ' PRESS. ESTER. - Rapp. max/min portata aria
        '
        RowPos = RowPos + 3

        ' One row gives eight ExtPress values from Fld(2..9).
        GetTxtLin5XLS()

        For FrontBackVertical = 1 To 8
            FC(FanTyp).ExtPress(FrontBackVertical) = DecP(Fld(FrontBackVertical + 1))

        Next


        '
        ' Rapporti
        '
        For SizeIdx = 1 To NC
            ' Five rows per size, one per speed. Each ratio is Fld(p+1)/Fld(1) for p 0 to 8, so p
            ' 0 is 1; Fld(1)=400 and Fld(4)=320 give 0.8 at p 3.
            For SpeedIdx = 1 To 5
                GetTxtLin5XLS()

                For FrontBackVertical = 0 To 8

                    FattPressEst_CRS_OnMaxM3h(FrontBackVertical, SpeedIdx, SizeIdx) = DecP(Fld(FrontBackVertical + 1)) / DecP(Fld(1))  ' rapporto aria Max/min = 1
                Next
            Next
        Next

        For SizeIdx = 1 To NC
            For SpeedIdx = 1 To 3
                ' Size 4 maps speeds 1 to 3 onto 3, 2, 1; every other size onto 4, 3, 2.
                If SizeIdx = 4 Then
                    CRS_standard_speed(SizeIdx, SpeedIdx) = 4 - SpeedIdx
                Else
                    CRS_standard_speed(SizeIdx, SpeedIdx) = 5 - SpeedIdx
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' With FLDShift 0, Fld(n+1) is column n. The first row holds 18 values for dBA_MTO_EXT_PRESS;
    ''' then 7 sizes times 5 speeds give 35 rows, each with dBA_MTO_out from columns 0 to 17 and
    ''' dBA_MTO_in from columns 18 to 35.
    ''' </summary>
    Private Sub Read_MTO_DBA()

        Dim n As Short

        RowPos = 0

        Dim NumSiz As Short
        NumSiz = 7

        FLDShift = 0

        GetTxtLin5XLS()

        For n = 0 To 17
            dBA_MTO_EXT_PRESS(n) = DecP(Fld(n + 1))
        Next

        For SizeIdx = 1 To NumSiz
            For SpeedIdx = 1 To 5


                GetTxtLin5XLS()

                For n = 0 To 17
                    dBA_MTO_out(SizeIdx, SpeedIdx, n) = DecP(Fld(n + 1))
                    dBA_MTO_in(SizeIdx, SpeedIdx, n) = DecP(Fld(n + 19))
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Header row of 12 values for dBA_CRS_ECM_EXT_PRESS; then 3 sizes times 19 speeds, with out
    ''' values in columns 0 to 11 and in values in 12 to 23. After three skipped rows come a rating
    ''' row and a criteria row per size, speed s from column 20-s: speed 19 from column 1, speed 1
    ''' from column 19.
    ''' </summary>
    Private Sub Read_CRS_ECM_DBA()

        Dim n As Short

        RowPos = 0
        Dim NumSiz As Short = 3

        FLDShift = 0

        GetTxtLin5XLS()

        For n = 0 To 11
            dBA_CRS_ECM_EXT_PRESS(n) = DecP(Fld(n + 1))
        Next

        For SizeIdx = 1 To NumSiz
            For SpeedIdx = 1 To 19


                GetTxtLin5XLS()

                For n = 0 To 11
                    dBA_CRS_ECM_out(SizeIdx, SpeedIdx, n) = DecP(Fld(n + 1))
                    dBA_CRS_ECM_in(SizeIdx, SpeedIdx, n) = DecP(Fld(n + 13))
                Next
            Next
        Next

        RowPos = RowPos + 3
        For SizeIdx = 1 To NumSiz
            GetTxtLin5XLS()
            For SpeedIdx = 19 To 1 Step -1
                CRS_ECM_NoiseRating(SizeIdx, SpeedIdx) = DecP(Fld(21 - SpeedIdx))
            Next
            GetTxtLin5XLS()
            For SpeedIdx = 19 To 1 Step -1
                CRS_ECM_NoiseCriteria(SizeIdx, SpeedIdx) = DecP(Fld(21 - SpeedIdx))
            Next
        Next

    End Sub

    ''' <summary>
    ''' No header row: 4 sizes times 5 speeds, each row giving nine dBA_CRSO_out values from columns
    ''' 0 to 8 and nine dBA_CRSO_in values from 9 to 17.
    ''' </summary>
    Private Sub Read_CRSO_DBA()

        Dim n As Short

        RowPos = 0
        Dim NumSiz As Integer = 4

        FLDShift = 0

        For SizeIdx = 1 To NumSiz
            For SpeedIdx = 1 To 5


                GetTxtLin5XLS()

                For n = 0 To 8
                    dBA_CRSO_out(SizeIdx, SpeedIdx, n) = DecP(Fld(n + 1))
                    dBA_CRSO_in(SizeIdx, SpeedIdx, n) = DecP(Fld(n + 10))
                Next
            Next
        Next

    End Sub
    ''' <summary>
    ''' Clears and refills Fld(1..40) from the row at RowPos, starting at column FLDShift; columns
    ''' past the table's last one and null cells give "". It always advances RowPos, so each call
    ''' consumes a row even when the caller ignores it. With FLDShift 2 and 20 columns, Fld(1..18)
    ''' hold columns 2 to 19 and Fld(19..40) are "".
    ''' </summary>
    Private Sub GetTxtLin5XLS()
        Dim ColIdx As Short

        For ColIdx = 1 To 40
            Fld(ColIdx) = "" ' Backup for empty cell
            Dim indx As Short
            indx = ColIdx - 1 + FLDShift

            If indx > XLS_tb.Columns.Count - 1 Then
                Fld(ColIdx) = ""
            Else
                Fld(ColIdx) = StringFromField(indx)
            End If
        Next

        RowPos = RowPos + 1
    End Sub

    Private Sub DoOne()
        For SizeIdx = 1 To 5
            For SpeedIdx = 1 To 3
                For i = 1 To 11
                    FattPressEstM3OnMaxM3hMT(i, SpeedIdx, SizeIdx, k) = FattPressEstM3OnMaxM3hMT(i, SpeedIdx, SizeIdx, J) * v
                Next

            Next
        Next
    End Sub

    ''' <summary>
    ''' Reads the current RowPos row without moving the cursor, so callers step RowPos themselves. A
    ''' null cell gives 0; any other cell goes through CDbl, which throws for text that is not a
    ''' number.
    ''' </summary>
    Private Function ValFromField(ByVal FieldIndex As Short) As Double
        Dim r As DataRow
        r = XLS_tb.Rows(RowPos)
        ValFromField = 0
        If Not r.IsNull(FieldIndex) Then
            ValFromField = CDbl(r.Item(FieldIndex))
        End If
    End Function

    ''' <summary>
    ''' Same as ValFromField but returns the cell as text, with "" for null; GetTxtLin5XLS builds
    ''' each Fld entry through it.
    ''' </summary>
    Private Function StringFromField(ByVal FieldIndex As Short) As String
        Dim r As DataRow
        r = XLS_tb.Rows(RowPos)
        StringFromField = ""
        If Not r.IsNull(FieldIndex) Then
            StringFromField = CStr(r.Item(FieldIndex))
        End If
    End Function


End Module
