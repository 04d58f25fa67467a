' Loads coil geometry, fan airflow, noise and fan-curve tables from spreadsheet rows into shared
' module arrays such as batter, FC, the CRSO_ and MT_ curve arrays and the CVP/CCN speed tables.
' All routines share module-level cursors (RowPos, FLDShift, FanTyp, SizeIdx, CoilIdx, SpeedIdx,
' Coil_Idx_For_Airflow), which a caller or an outer routine sets before an inner reader uses them.
' Some coil readers call GetTxtLin5XLS themselves; the others read Fld as an earlier call left it.
' The curve readers walk fixed row blocks per size and speed, and the section readers move RowPos
' by fixed offsets between table sections, so the row layout and these offsets must agree.
Partial Module WTAB_DATITEC2


    ''' <summary>
    ''' Fills the heating-coil fields of batter(FanTyp, SizeIdx, CoilIdx) from columns 9 to 17. It
    ''' does not fetch a row, so the caller must have loaded Fld first.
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

        ' Airflow runs up the columns while noise runs down them: SpeedIdx 1 reads airflow from
        ' Fld(19) and dBa from Fld(28), and SpeedIdx 5 reads Fld(23) and Fld(24). Both airflow
        ' fields get the same value, and they are indexed by Coil_Idx_For_Airflow, not CoilIdx.
        For SpeedIdx = 1 To 5
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(Coil_Idx_For_Airflow) = DecP(Fld(18 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(Coil_Idx_For_Airflow) = DecP(Fld(18 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(Coil_Idx_For_Airflow) = DecP(Fld(29 - SpeedIdx))
        Next SpeedIdx

    End Sub

    ''' <summary>
    ''' Fetches its own row, then takes both cooling and heating data for one coil from columns 2 to
    ''' 12 of that row.
    ''' </summary>
    Private Sub READ_BATTERIE_CRS_CCN_2_tubi()

        GetTxtLin5XLS()

        batter(FanTyp, SizeIdx, CoilIdx).Tubes = DecP(Fld(2))
        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(3))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = DecP(Fld(4))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = DecP(Fld(5))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = DecP(Fld(6))


        ' For FanTyp 4, column 7 goes to the separate CoeffFreddo_CRS_ECM table and the batter
        ' cooling coefficient comes from column 14 instead.
        If FanTyp = 4 Then  ' modificato pr du³cct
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


        ' Column 14 is read here as the second fin pitch, but only for these three types; for
        ' FanTyp 4 the same column feeds CoeffFreddo above.
        If FanTyp = 6 Or FanTyp = 23 Or FanTyp = 24 Then
            batter(FanTyp, SizeIdx, CoilIdx).PassoAlette2 = DecP(Fld(14))
        End If

        ' For FanTyp 6 the three standard speeds come from columns 15 to 17 and the three special
        ' speeds from 18 to 20.
        If FanTyp = 6 Then
            For SpeedIdx = 1 To 3
                CCN_standard_speed(SpeedIdx, SizeIdx, CoilIdx) = DecP(Fld(14 + SpeedIdx))
            Next SpeedIdx

            For SpeedIdx = 1 To 3
                CCN_special_speed(SpeedIdx, SizeIdx, CoilIdx) = DecP(Fld(17 + SpeedIdx))
            Next SpeedIdx
        End If
    End Sub

    ''' <summary>
    ''' Fills the cooling-coil fields from columns 1 to 8 plus 18 of the row already in Fld. It does
    ''' not fetch a row itself.
    ''' </summary>
    Private Sub READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Freddo()

        batter(FanTyp, SizeIdx, CoilIdx).Rows = DecP(Fld(1))
        batter(FanTyp, SizeIdx, CoilIdx).FinLen = DecP(Fld(2))
        batter(FanTyp, SizeIdx, CoilIdx).Circuits = DecP(Fld(3))
        batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati = DecP(Fld(4))

        If FanTyp = 4 Then   ' modificato pr du³cct

            CoeffFreddo_CRS_ECM(SizeIdx, CoilIdx) = DecP(Fld(5))
            batter(FanTyp, SizeIdx, CoilIdx).CoeffFreddo = DecP(Fld(17)) '17 per duct, 12 panoramico

        Else


            batter(FanTyp, SizeIdx, CoilIdx).CoeffFreddo = DecP(Fld(5))

        End If
        batter(FanTyp, SizeIdx, CoilIdx).LungEquivFreddo = DecP(Fld(6))
        batter(FanTyp, SizeIdx, CoilIdx).PassoAlette = DecP(Fld(7))
        batter(FanTyp, SizeIdx, CoilIdx).Tubes = DecP(Fld(8))
        batter(FanTyp, SizeIdx, CoilIdx).Geometria = DecP(Fld(18))

        ' These are the same columns (21 to 26) that the heating reader uses for the FanTyp 6
        ' speed tables.
        If FanTyp = 6 Then

            For SpeedIdx = 1 To 3
                CCN_standard_speed(SpeedIdx, SizeIdx, CoilIdx) = DecP(Fld(20 + SpeedIdx))
            Next SpeedIdx

            For SpeedIdx = 1 To 3
                CCN_special_speed(SpeedIdx, SizeIdx, CoilIdx) = DecP(Fld(23 + SpeedIdx))
            Next SpeedIdx

        End If

    End Sub

    ''' <summary>
    ''' Writes to the same batter element as the cooling reader, but reads Tubes from column 16
    ''' instead of 8 and PassoAlette from 15 instead of 7. If both readers run for one element, the
    ''' one that runs second decides those two fields.
    ''' </summary>
    Private Sub READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Caldo()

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
            Next SpeedIdx

            For SpeedIdx = 1 To 3
                CCN_special_speed(SpeedIdx, SizeIdx, CoilIdx) = DecP(Fld(23 + SpeedIdx))
            Next SpeedIdx

        End If


    End Sub

    ''' <summary>
    ''' Reads fan curves (airflow, pressure, power) for every size of NumModel(4) at 5 speeds.
    ''' RowPos is reset to 1, so earlier reads do not change where it starts. The arrays are
    ''' zero-based, with MAXSamples+1 sample slots taken from the first XLS_tb row.
    ''' </summary>
    Private Sub Read_CRSO_WATT_Pascal()
        Dim SpeedMax As Integer
        Dim SizeMax_RW As Integer
        Dim i As Integer
        Dim MAXSamples As Integer
        Dim NumValidAirFlow As Integer
        Dim TestVal As Single

        SpeedMax = 5
        SizeMax_RW = PUBLIC_DEFS.NumModel(4)
        MAXSamples = UBound(XLS_tb(0))
        RowPos = 1
        ReDim CRSO_m3h(MAXSamples, SpeedMax - 1, SizeMax_RW - 1)
        ReDim CRSO_Pascal(MAXSamples, SpeedMax - 1, SizeMax_RW - 1)
        ReDim CRSO_Watt(MAXSamples, SpeedMax - 1, SizeMax_RW - 1)
        ReDim CRSO_max_col(SpeedMax - 1, SizeMax_RW - 1)

        For SizeIdx = 0 To SizeMax_RW - 1
            For SpeedIdx = 0 To SpeedMax - 1
                ' The airflow row ends at its first zero. With values 100, 200, 300, 0, the zero
                ' is found at i = 3, NumValidAirFlow becomes 2 and samples 0 to 2 are kept. A zero
                ' in the first slot gives -1, so the pressure and power loops below do not run. A
                ' row with no zero keeps all MAXSamples+1 values.
                NumValidAirFlow = MAXSamples
                For i = 0 To MAXSamples
                    TestVal = ValFromField(i)
                    If TestVal = 0 Then
                        NumValidAirFlow = i - 1
                        Exit For
                    End If

                    CRSO_m3h(i, SpeedIdx, SizeIdx) = TestVal

                Next i
                ' The last valid index is stored so users of the curve know how far the samples
                ' go.
                CRSO_max_col(SpeedIdx, SizeIdx) = NumValidAirFlow


                ' The pressure row follows the airflow row and is read with the same i, so each
                ' pressure value pairs with the airflow in the same slot.
                RowPos = RowPos + 1

                For i = 0 To NumValidAirFlow
                    CRSO_Pascal(i, SpeedIdx, SizeIdx) = ValFromField(i)
                Next i

                RowPos = RowPos + 1

                For i = 0 To NumValidAirFlow
                    CRSO_Watt(i, SpeedIdx, SizeIdx) = ValFromField(i)
                Next i

                ' Each speed block takes 5 rows: airflow, pressure, power and two skipped rows.
                RowPos = RowPos + 3

            Next SpeedIdx  'ciclo velocity

            ' After 5 speed blocks RowPos has moved by 25, and 2 more rows separate the sizes.
            ' Size 0 starts at row 1 and size 1 at row 28.
            RowPos = RowPos + 2
        Next SizeIdx   'ciclo size


    End Sub  'crso 

    ''' <summary>
    ''' Uses the same block layout as the CRSO reader, but the size count comes from NumModel(12)
    ''' and the sample count is fixed at 23 slots (0 to 22) instead of following the sheet width.
    ''' </summary>
    Private Sub Read_MTO_WATT_Pascal()
        Dim SpeedMax As Integer
        Dim SizeMax_RW As Integer
        Dim i As Integer
        Dim MAXSamples As Integer
        Dim NumValidAirFlow As Integer
        Dim TestVal As Single

        SpeedMax = 5
        SizeMax_RW = PUBLIC_DEFS.NumModel(12)
        MAXSamples = 22
        RowPos = 1
        ReDim MT_m3h(MAXSamples, SpeedMax - 1, SizeMax_RW - 1)
        ReDim MT_Pascal(MAXSamples, SpeedMax - 1, SizeMax_RW - 1)
        ReDim MT_Watt(MAXSamples, SpeedMax - 1, SizeMax_RW - 1)
        ReDim MT_max_col(SpeedMax - 1, SizeMax_RW - 1)

        For SizeIdx = 0 To SizeMax_RW - 1
            For SpeedIdx = 0 To SpeedMax - 1
                NumValidAirFlow = MAXSamples
                For i = 0 To MAXSamples
                    TestVal = ValFromField(i)
                    ' A zero ends the airflow row, exactly as in the CRSO reader. If all 23 values
                    ' are non-zero, NumValidAirFlow stays 22.
                    If TestVal = 0 Then
                        NumValidAirFlow = i - 1
                        Exit For
                    End If

                    MT_m3h(i, SpeedIdx, SizeIdx) = TestVal

                Next i
                MT_max_col(SpeedIdx, SizeIdx) = NumValidAirFlow


                RowPos = RowPos + 1

                For i = 0 To NumValidAirFlow
                    MT_Pascal(i, SpeedIdx, SizeIdx) = ValFromField(i)
                Next i

                RowPos = RowPos + 1

                For i = 0 To NumValidAirFlow
                    MT_Watt(i, SpeedIdx, SizeIdx) = ValFromField(i)
                Next i

                RowPos = RowPos + 3

            Next SpeedIdx  'ciclo velocity

            RowPos = RowPos + 2
        Next SizeIdx   'ciclo size


    End Sub

    ''' <summary>
    ''' Reads FanTyp 21 coils as coil class 1 only, one call per size. RowPos moves on from wherever
    ''' the previous section left it rather than being reset.
    ''' </summary>
    Private Sub Read_CRR_ECM_data()
        Dim F_to_read As Short

        FanTyp = 21

        F_to_read = PUBLIC_DEFS.NumModel(FanTyp)
        FLDShift = 1
        RowPos = RowPos + 4  'fondamentale questo sennò salto la descrizione del ventilatore adiacente
        CoilIdx = 1
        Coil_Idx_For_Airflow = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1
        For SizeIdx = 1 To F_to_read
            READ_BATTERIE_CVP_CRRECM()
        Next SizeIdx

    End Sub

    ''' <summary>
    ''' Reads FanTyp 7 and then FanTyp 14 with identical setup, then reads the standard-speed/noise
    ''' section and the dimension section.
    ''' </summary>
    Private Sub Read_CVP_data()
        Dim F_to_read As Short
        Dim NumFanCvP As Integer
        Dim fanloop As Short
        Dim Extra_Cvp_Slots As Short

        For fanloop = 1 To 2
            If fanloop = 1 Then FanTyp = 7
            If fanloop = 2 Then FanTyp = 14

            F_to_read = PUBLIC_DEFS.NumModel(FanTyp)
            FLDShift = 1
            RowPos = RowPos + 4  'fondamentale questo sennò salto la descrizione del ventilatore adiacente
            CoilIdx = 1
            Coil_Idx_For_Airflow = 1
            CoilClassInXLS(FanTyp, CoilIdx) = 1
            For SizeIdx = 1 To F_to_read
                READ_BATTERIE_CVP_CRRECM()
            Next SizeIdx
        Next fanloop
        ' F_to_read still holds NumModel(14) from the last loop pass, so both later sections use
        ' the size count of FanTyp 14.
        FLDShift = 2
        RowPos = RowPos + 3 'queste sono le velocità standard

        For SizeIdx = 1 To F_to_read
            GetTxtLin5XLS()
            ' Column 1 must match the expected size number. On a mismatch the code sets error code
            ' 51, shows the message and exits the program; Exit Sub stops reading if control comes
            ' back.
            If Val(Fld(1)) <> SizeIdx Then
                FANCOIL_SELECTION_ERROR_CODE = 51
                DoMsgBox("errore CVP standard speeds", 30000)

                ExitProgImmediate()
                Exit Sub
            End If
            ' The three standard speeds are stored in reverse column order: SpeedIdx 1 reads
            ' Fld(4) and SpeedIdx 3 reads Fld(2).
            For SpeedIdx = 1 To 3

                CVP_standard_speed(SizeIdx, SpeedIdx) = DecP(Fld(5 - SpeedIdx))

            Next SpeedIdx
            ' FanTyp 14 has 5 noise slots: rating comes from columns 11 down to 7 and criteria
            ' from 17 down to 13.
            Extra_Cvp_Slots = 5
            FanTyp = 14

            For SpeedIdx = 1 To Extra_Cvp_Slots
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating = DecP(Fld(12 - SpeedIdx))
            Next SpeedIdx
            For SpeedIdx = 1 To Extra_Cvp_Slots
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria = DecP(Fld(18 - SpeedIdx))
            Next SpeedIdx
            ' FanTyp 7 has 6 slots: rating comes from columns 24 down to 19 and criteria from 31
            ' down to 26. FanTyp is left at 7 after this loop.
            FanTyp = 7

            Extra_Cvp_Slots = 6
            For SpeedIdx = 1 To Extra_Cvp_Slots
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating = DecP(Fld(25 - SpeedIdx))
            Next SpeedIdx
            For SpeedIdx = 1 To Extra_Cvp_Slots
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria = DecP(Fld(32 - SpeedIdx))
            Next SpeedIdx

        Next SizeIdx

        RowPos = RowPos + 3 'qui legge le dimensioni di ingombro dei cvp
        FanTyp = 7
        NumFanCvP = 14

        ' The row is fetched for every size whatever the user check gives. The check only decides
        ' whether dimensions are stored, and FanTyp 14 gets a copy of the FanTyp 7 string.
        For SizeIdx = 1 To F_to_read
            GetTxtLin5XLS()

            If IsUser("MELREMEX") Then
                FC(FanTyp).SZ(SizeIdx).DIMENSION = Fld(6) & " x " & Fld(7) & " x " & Fld(8)
                FC(NumFanCvP).SZ(SizeIdx).DIMENSION = FC(FanTyp).SZ(SizeIdx).DIMENSION
            End If

        Next SizeIdx

    End Sub

    ''' <summary>
    ''' Reads FanTyp 17 and then FanTyp 18. For each type it reads three coil rows per size and then
    ''' an airflow table.
    ''' </summary>
    Private Sub Read_EXPORT_data()
        Dim F_to_read As Integer
        Dim CoilMec As Short
        Dim i As Short
        Dim CoilCrr As Short
        Dim CoilAir As Short

        FanTyp = 17
        F_to_read = PUBLIC_DEFS.NumModel(FanTyp)

        FLDShift = 1
        RowPos = RowPos + 3  'fondamentale questo sennò salto la descrizione del ventilatore adiacente
        For SizeIdx = 1 To F_to_read
            ' Each size has three coil rows, which use the same column layout as the 2-pipe
            ' reader, including column 14 as the second fin pitch.
            For CoilMec = 1 To 3
                GetTxtLin5XLS()
                CoilClassInXLS(FanTyp, CoilMec) = 1

                batter(FanTyp, SizeIdx, CoilMec).Tubes = DecP(Fld(2))
                batter(FanTyp, SizeIdx, CoilMec).Rows = DecP(Fld(3))
                batter(FanTyp, SizeIdx, CoilMec).FinLen = DecP(Fld(4))
                batter(FanTyp, SizeIdx, CoilMec).Circuits = DecP(Fld(5))
                batter(FanTyp, SizeIdx, CoilMec).TubiSaltati = DecP(Fld(6))
                batter(FanTyp, SizeIdx, CoilMec).CoeffFreddo = DecP(Fld(7))
                batter(FanTyp, SizeIdx, CoilMec).LungEquivFreddo = DecP(Fld(8))
                batter(FanTyp, SizeIdx, CoilMec).CoeffCaldo = DecP(Fld(9))
                batter(FanTyp, SizeIdx, CoilMec).LungEquivCaldo = DecP(Fld(10))
                batter(FanTyp, SizeIdx, CoilMec).PassoAlette = DecP(Fld(11))
                batter(FanTyp, SizeIdx, CoilMec).Geometria = DecP(Fld(12))
                batter(FanTyp, SizeIdx, CoilMec).PassoAlette2 = DecP(Fld(14))

            Next CoilMec
        Next SizeIdx
        RowPos = RowPos + 3  'Questo serve a fare SVOLTARE IN BASSO
        ' This reads exactly 30 rows, whatever NumModel(17) is. Size, coil and speed come from
        ' columns 3 to 5 of each row, so rows can come in any order. MotorW is per speed and not
        ' per coil, so the last row for a size and speed wins. SizeIdx is left holding the last
        ' row's size.
        For i = 1 To 30
            GetTxtLin5XLS()
            SizeIdx = DecP(Fld(3))
            Coil_Idx_For_Airflow = DecP(Fld(4))
            SpeedIdx = DecP(Fld(5))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(Coil_Idx_For_Airflow) = DecP(Fld(2))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(Coil_Idx_For_Airflow) = DecP(Fld(2))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(Coil_Idx_For_Airflow) = DecP(Fld(6))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(7))
        Next i

        FanTyp = 18
        F_to_read = PUBLIC_DEFS.NumModel(FanTyp)

        FLDShift = 1
        RowPos = RowPos + 3  'fondamentale questo sennò salto la descrizione del ventilatore adiacente

        For SizeIdx = 1 To F_to_read
            For CoilCrr = 1 To 3
                GetTxtLin5XLS()
                CoilClassInXLS(FanTyp, CoilCrr) = 1
                batter(FanTyp, SizeIdx, CoilCrr).Tubes = DecP(Fld(2))
                batter(FanTyp, SizeIdx, CoilCrr).Rows = DecP(Fld(3))
                batter(FanTyp, SizeIdx, CoilCrr).FinLen = DecP(Fld(4))
                batter(FanTyp, SizeIdx, CoilCrr).Circuits = DecP(Fld(5))
                batter(FanTyp, SizeIdx, CoilCrr).TubiSaltati = DecP(Fld(6))
                batter(FanTyp, SizeIdx, CoilCrr).CoeffFreddo = DecP(Fld(7))
                batter(FanTyp, SizeIdx, CoilCrr).LungEquivFreddo = DecP(Fld(8))
                batter(FanTyp, SizeIdx, CoilCrr).CoeffCaldo = DecP(Fld(9))
                batter(FanTyp, SizeIdx, CoilCrr).LungEquivCaldo = DecP(Fld(10))
                batter(FanTyp, SizeIdx, CoilCrr).PassoAlette = DecP(Fld(11))
                batter(FanTyp, SizeIdx, CoilCrr).Geometria = DecP(Fld(12))
                batter(FanTyp, SizeIdx, CoilCrr).PassoAlette2 = DecP(Fld(14))

            Next CoilCrr
        Next SizeIdx

        RowPos = RowPos + 3  'Questo serve a fare SVOLTARE IN BASSO
        ' Rows run size, then coil, then speeds 1 to 6, which is 18 rows per size. Unlike FanTyp
        ' 17, AirFlowReal (column 6) and AirFlow (column 3) come from different columns.
        For SizeIdx = 1 To F_to_read
            For CoilAir = 1 To 3
                Coil_Idx_For_Airflow = CoilAir
                For SpeedIdx = 1 To 6
                    GetTxtLin5XLS()
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(Coil_Idx_For_Airflow) = DecP(Fld(6))
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(Coil_Idx_For_Airflow) = DecP(Fld(3))
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(Coil_Idx_For_Airflow) = DecP(Fld(5))
                    ' Motor power is taken only from the coil-1 rows, so the other coils' column 4
                    ' is ignored.
                    If CoilAir = 1 Then FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(4))
                Next SpeedIdx
            Next CoilAir
        Next SizeIdx

    End Sub
End Module
