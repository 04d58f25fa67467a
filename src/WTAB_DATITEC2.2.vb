' Loads fan-coil catalogue tables for three fan families (FanTyp 1, 2 and 8) into shared arrays:
' coil geometry and coefficients go into batter, per-size and per-speed air flow, sound and motor
' power go into FC, and external-pressure factors go into per-family arrays. Each family reader
' sets FanTyp and then walks fixed blocks. It advances RowPos between blocks, calls GetTxtLin5XLS
' for each row and converts Fld columns with DecP. The READ_BATTERIE helpers take no arguments and
' use the module-level FanTyp, SizeIdx and CoilIdx set by the caller. The helpers drive SpeedIdx
' themselves, so callers loop only over sizes. Blocks must keep the order written, because the
' RowPos offsets between them are relative.
Partial Module WTAB_DATITEC2

    ''' <summary>
    ''' Reads family 1 with a fixed nine sizes and six speeds. It loads geometry for six coil
    ''' indexes in four blocks, then sound, motor power, noise, external-pressure factors and
    ''' standard speeds. It ends the program if the standard-speed rows are out of size order.
    ''' </summary>
    Private Sub ReadCRCdata()
        Dim i As Short

        '*****************************************************************************
        '*      FILL CRC fan - BATTERIE
        '*****************************************************************************

        '************************ 1 RANGO BATTERIES CON 2 TBI ************************

        FLDShift = 1
        ' Every later block position depends on this and the following RowPos offsets, so adding a
        ' row to any block shifts all blocks after it.
        RowPos = RowPos + 5
        FanTyp = 1
        CoilIdx = 1
        ' CoilClassInXLS gives each coil index of this family a class: coils 1, 2 and 5 get 1,
        ' coil 4 gets 2, coil 3 gets 3 and coil 6 gets 4.
        CoilClassInXLS(FanTyp, CoilIdx) = 1
        ' SizeIdx is module-level, so the helper uses it directly to pick the batter and FC slots,
        ' reading one row per size.
        For SizeIdx = 1 To 9
            READ_BATTERIE_CRC_2_tubi()
        Next SizeIdx
        '************************ 2 RANGO BATTERIES CON 4 TBI ************************

        RowPos = RowPos + 6
        FLDShift = 2
        CoilClassInXLS(FanTyp, 2) = 1
        CoilClassInXLS(FanTyp, 3) = 3
        For SizeIdx = 1 To 9
            ' One row holds both coils of a size. The Freddo and Caldo readers fetch no row
            ' themselves and take different columns of the same Fld, so this call must come before
            ' both.
            GetTxtLin5XLS()
            CoilIdx = 2
            READ_BATTERIE_CRC_4_tubi_Freddo()

            CoilIdx = 3
            READ_BATTERIE_CRC_4_tubi_Caldo()
        Next SizeIdx

        '************************ 3 RANGO BATTERIES CON 2 CIRCUITI **************************

        FLDShift = 1
        ' Uses the same 2-tube layout as the first block, stored under coil index 4 with class 2.
        RowPos = RowPos + 6
        CoilIdx = 4
        CoilClassInXLS(FanTyp, CoilIdx) = 2
        For SizeIdx = 1 To 9
            READ_BATTERIE_CRC_2_tubi()
        Next SizeIdx

        '************************ 4 RANGO BATTERIES CON 4 TBI in 2 CIRCUITI *************

        RowPos = RowPos + 6
        FLDShift = 2
        CoilClassInXLS(FanTyp, 5) = 1
        CoilClassInXLS(FanTyp, 6) = 4
        For SizeIdx = 1 To 9
            ' Coils 5 and 6 share this single row the same way coils 2 and 3 do above.
            GetTxtLin5XLS()

            CoilIdx = 5
            READ_BATTERIE_CRC_4_tubi_Freddo()

            CoilIdx = 6
            READ_BATTERIE_CRC_4_tubi_Caldo()

        Next SizeIdx
        '************************ 5.1 Dati resa ************************

        FLDShift = 1
        RowPos = RowPos + 3
        ' Reads two blocks of nine rows, one block each for coils 1 and 2. Columns run in reverse:
        ' SpeedIdx 1 reads Fld(7) for dBa and Fld(13) for MotorW, while SpeedIdx 6 reads Fld(2)
        ' and Fld(8). MotorW has no coil index, so the coil 2 pass overwrites the values written
        ' for coil 1.
        For CoilIdx = 1 To 2
            For SizeIdx = 1 To 9
                GetTxtLin5XLS()
                For SpeedIdx = 1 To 6
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(8 - SpeedIdx))
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(14 - SpeedIdx))
                Next

            Next
        Next


        ' Coils 3 to 6 have no sound rows of their own and take coil 1's dBa, so this must run
        ' after the loop above.
        For CoilIdx = 3 To 6
            For SizeIdx = 1 To 9
                For SpeedIdx = 1 To 6
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(1)
                Next


            Next
        Next

        '************************'NOISE DATA 1#'************************

        RowPos = RowPos + 2
        ' Reads two rows per size, the first for NoiseCriteria and the second for NoiseRating,
        ' both with the same reversed columns as dBa.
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

        '********************** Correzione portata aria per pressione esterna ********************

        For i = 1 To 5
            ' Sets pressure steps of 10, 20, 30, 40 and 50 for i = 1 to 5. The factor table below
            ' also fills index 0, which gets no pressure here.
            FC(1).ExtPress(i) = i * 10
        Next

        FLDShift = 2

        RowPos = RowPos + 5

        '*************************** CARICA i valori *******************************

        For SizeIdx = 1 To 9
            ' Reads six rows per size, one per speed in ascending order, with a three-row gap
            ' after each size.
            For SpeedIdx = 1 To 6
                GetTxtLin5XLS()
                ' Column 1 is the reference flow, so each factor is a column divided by it, and
                ' index 0 divides column 1 by itself. For example, Fld(1) = 500 and Fld(3) = 450
                ' give a factor of 0.9 at index 2.
                Dim PortataMax As Single = DecP(Fld(1))
                For i = 0 To 5
                    Dim PortataEffAtt As Single = DecP(Fld(i + 1))
                    FattPressEst_CRC_OnMaxM3h(i, SpeedIdx, SizeIdx) = PortataEffAtt / PortataMax
                Next


            Next
            RowPos = RowPos + 3
        Next
        '*************************** LEGGI ED AGGIUSTA LA VELOCITA STANDARD
        FLDShift = 2
        For SizeIdx = 1 To 9
            GetTxtLin5XLS()
            ' The size check on column 1 is skipped when IsUser matches the given name. Otherwise
            ' a mismatch sets error code 51, shows the message and ends the program before any
            ' later size is read.
            If Not IsUser("MELREMEX") Then

                If Val(Fld(1)) <> SizeIdx Then
                    FANCOIL_SELECTION_ERROR_CODE = 51
                    Dim stringa As String = "errore CRC standard speeds"
                    DoMsgBox(stringa, 30000)
                    ExitProgImmediate()
                    Exit Sub
                End If

            End If
            For SpeedIdx = 1 To 3
                ' Reads three standard speeds per size in reverse: speed 1 comes from Fld(4) and
                ' speed 3 from Fld(2).
                CRC_STD_speed(SizeIdx, SpeedIdx) = DecP(Fld(5 - SpeedIdx))
            Next
        Next


    End Sub

    ''' <summary>
    ''' Reads one row for the current FanTyp, SizeIdx and CoilIdx. Columns 2 to 12 fill geometry
    ''' plus both cooling and heating coefficients. Fld(15) to Fld(20) give AirFlowReal and Fld(21)
    ''' to Fld(26) give AirFlow for speeds 1 to 6.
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
    ''' Reads the cooling coil from the row the caller already fetched. Geometry comes from columns
    ''' 1 to 8, the geometry code from column 18, and air flows from Fld(21) to Fld(26) and Fld(27)
    ''' to Fld(32). Only the cooling coefficient fields are set.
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
    ''' Reads the heating coil from the same row as the cooling reader, using columns 9 to 16.
    ''' Column 18 and the air flow columns are shared, so both coils of a size get identical
    ''' geometry codes and flows.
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


    ''' <summary>
    ''' Reads the same geometry columns as the CRC 2-tube reader but no air flows. The family
    ''' readers that use it load flows from separate blocks later.
    ''' </summary>
    Private Sub READ_BATTERIE_CRS_CCN_CRT_SKJ_2_tubi()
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
    ''' Reads family 2 with NumModel(FanTyp) sizes and six speeds. It loads 2-tube and 4-tube
    ''' geometry, then sound, motor power and air flow blocks, then external-pressure factors stored
    ''' exactly as read.
    ''' </summary>
    Private Sub ReadCRTdata()
        Dim LastMod As Short


        FanTyp = 2

        ' If NumModel is zero or less, every size loop below runs no times and fetches no rows.
        LastMod = NumModel(FanTyp)


        '*****************************************************************************
        '*      FILL CRS fan - EER
        '*****************************************************************************

        '************************ 1 RANGO BATTERIES CON 2 TBI ************************

        FLDShift = 1
        RowPos = RowPos + 4
        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1
        For SizeIdx = 1 To LastMod
            READ_BATTERIE_CRS_CCN_CRT_SKJ_2_tubi()
        Next SizeIdx
        '************************ 2 RANGO BATTERIES CON 4 TBI ************************

        RowPos = RowPos + 4
        FLDShift = 2
        CoilClassInXLS(FanTyp, 2) = 1
        CoilClassInXLS(FanTyp, 3) = 3
        For SizeIdx = 1 To LastMod
            GetTxtLin5XLS()
            CoilIdx = 2
            READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Freddo()

            CoilIdx = 3
            READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Caldo()
        Next SizeIdx


        '************************ 5.1 Dati resa ************************

        CoilIdx = 1
        FLDShift = 1
        RowPos = RowPos + 3
        ' Sound rows exist only for coil 1 and use reversed columns, so SpeedIdx 1 reads Fld(7)
        ' and SpeedIdx 6 reads Fld(2).
        For SizeIdx = 1 To LastMod
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 6
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(8 - SpeedIdx))
            Next

        Next

        RowPos = RowPos + 1
        For SizeIdx = 1 To LastMod
            GetTxtLin5XLS()

            For SpeedIdx = 1 To 6
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(8 - SpeedIdx))
            Next


        Next

        ' For coils 1 and 2, reads a one-row gap and AirFlowReal rows, then a gap and AirFlow
        ' rows. Columns run forward, from speed 1 at Fld(2) to speed 6 at Fld(7).
        For CoilIdx = 1 To 2
            '================== dati eer cc
            RowPos = RowPos + 1
            For SizeIdx = 1 To LastMod
                GetTxtLin5XLS()
                For SpeedIdx = 1 To 6
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(SpeedIdx + 1))
                Next

            Next
            RowPos = RowPos + 1
            For SizeIdx = 1 To LastMod
                GetTxtLin5XLS()
                For SpeedIdx = 1 To 6
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(SpeedIdx + 1))
                Next

            Next
        Next

        ' Coils 2 and 3 copy coil 1's sound. Coil 3 then copies coil 2's flows, so the heating
        ' coil of a 4-tube pair ends with the cooling coil's flows.
        For CoilIdx = 2 To 3

            For SizeIdx = 1 To LastMod
                For SpeedIdx = 1 To 6
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(1)
                Next


            Next

        Next

        CoilIdx = 3

        For SizeIdx = 1 To LastMod
            For SpeedIdx = 1 To 6
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(2)
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(2)
            Next


        Next


        ' Standard speeds for this family are fixed here rather than read from the sheet.
        CRT_standard_speed(1) = 5
        CRT_standard_speed(2) = 3
        CRT_standard_speed(3) = 2
        '********************** Correzione portata aria per pressione esterna ********************

        FLDShift = 2
        For i = 1 To 3
            ' Sets pressure steps of 5, 10 and 15.
            FC(2).ExtPress(i) = i * 5
        Next

        RowPos = RowPos + 4

        '*************************** CARICA i valori *******************************

        For SpeedIdx = 6 To 1 Step -1
            GetTxtLin5XLS()
            For i = 1 To 3
                FattPressEst_CRT_OnMaxM3h(i, SpeedIdx) = DecP(Fld(i))
            Next

        Next
    End Sub

    ''' <summary>
    ''' Follows the same layout as ReadCRTdata for FanTyp 8, but with three speeds and an extra
    ''' AirFlowRealHeating block per coil. Speeds 4 to 6 are never written here.
    ''' </summary>
    Private Sub Read_CRT_ECM_data()
        Dim LastMod As Short, SpeedNum As Short

        FanTyp = 8

        LastMod = NumModel(FanTyp)

        ' SpeedNum sets every speed loop bound and the reversed column formula below.
        SpeedNum = 3
        '*****************************************************************************
        '*      FILL CRS fan - EER
        '*****************************************************************************

        '************************ 1 RANGO BATTERIES CON 2 TBI ************************

        FLDShift = 1
        RowPos = RowPos + 4
        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1
        For SizeIdx = 1 To LastMod
            READ_BATTERIE_CRS_CCN_CRT_SKJ_2_tubi()
        Next SizeIdx
        '************************ 2 RANGO BATTERIES CON 4 TBI ************************

        RowPos = RowPos + 4
        FLDShift = 2
        CoilClassInXLS(FanTyp, 2) = 1
        CoilClassInXLS(FanTyp, 3) = 3
        For SizeIdx = 1 To LastMod
            GetTxtLin5XLS()
            CoilIdx = 2
            READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Freddo()

            CoilIdx = 3
            READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Caldo()
        Next SizeIdx


        '************************ 5.1 Dati resa ************************

        CoilIdx = 1
        FLDShift = 1
        RowPos = RowPos + 3
        For SizeIdx = 1 To LastMod
            GetTxtLin5XLS()
            ' With SpeedNum 3, speed 1 reads Fld(4) and speed 3 reads Fld(2).
            For SpeedIdx = 1 To SpeedNum
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(2 + SpeedNum - SpeedIdx))
            Next

        Next

        RowPos = RowPos + 1
        For SizeIdx = 1 To LastMod
            GetTxtLin5XLS()

            For SpeedIdx = 1 To SpeedNum
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(2 + SpeedNum - SpeedIdx))
            Next


        Next

        ' Reads three blocks per coil, each after a one-row gap: AirFlowReal, then
        ' AirFlowRealHeating, then AirFlow.
        For CoilIdx = 1 To 2
            '================== dati eer cc
            RowPos = RowPos + 1
            For SizeIdx = 1 To LastMod
                GetTxtLin5XLS()
                For SpeedIdx = 1 To SpeedNum
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(SpeedIdx + 1))
                Next

            Next
            RowPos = RowPos + 1
            For SizeIdx = 1 To LastMod
                GetTxtLin5XLS()
                For SpeedIdx = 1 To SpeedNum
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowRealHeating(CoilIdx) = DecP(Fld(SpeedIdx + 1))
                Next

            Next
            RowPos = RowPos + 1
            For SizeIdx = 1 To LastMod
                GetTxtLin5XLS()
                For SpeedIdx = 1 To SpeedNum
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(SpeedIdx + 1))
                Next

            Next
        Next

        For CoilIdx = 2 To 3

            For SizeIdx = 1 To LastMod
                For SpeedIdx = 1 To SpeedNum
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(1)
                Next


            Next

        Next

        ' Coil 3 copies all three flows from coil 2, so this must follow the coil 2 blocks above.
        CoilIdx = 3

        For SizeIdx = 1 To LastMod
            For SpeedIdx = 1 To SpeedNum
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(2)
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowRealHeating(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowRealHeating(2)
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(2)
            Next


        Next


        '********************** Correzione portata aria per pressione esterna ********************

        FLDShift = 2
        For i = 1 To 3
            FC(8).ExtPress(i) = i * 5
        Next

        RowPos = RowPos + 4

        '*************************** CARICA i valori *******************************

        For SpeedIdx = SpeedNum To 1 Step -1
            GetTxtLin5XLS()
            For i = 1 To 3
                FattPressEst_CRT_ECM_OnMaxM3h(i, SpeedIdx) = DecP(Fld(i))
            Next

        Next
    End Sub


End Module
