' Loads fan-coil catalogue tables from sheet rows into module-level arrays: coil geometry in
' batter, per-size and per-speed fan data in FC, and per-speed motor tables for one ECM range. The
' readers share a row cursor (RowPos), a column offset (FLDShift) and the current indices FanTyp,
' SizeIdx, CoilIdx and Coil_Idx_For_Airflow, which select the slot that a read line fills. Row
' positions only move forward by relative amounts, so the readers must run in the same order as
' the sheet's blocks. Read_CRS_ECM_data copies coil geometry from fan type 4 into slot 9, so type
' 4 has to be loaded before it runs.
Partial Module WTAB_DATITEC2

    Private Sub Read_CRS_ECM_data()
        Dim SZMAX As Short = 3
        ' Each motor block has 19 rows, and five standard speeds are chosen from among them.
        CRS_ECM_FullNumOfSpeeds = 19 : CRS_ECM_MaxNumOfSpeeds = 5
        Dim bound As Single
        ' (10 - bound) * 2 + 1 puts each standard speed on a row of the 19-row table: bound 1
        ' gives row 19, 3 gives 15, 5 gives 11, 7.5 gives 6 and 10 gives row 1.
        bound = 1
        CRS_ECM_standard_speed5(5) = (10 - bound) * 2 + 1
        bound = 3
        CRS_ECM_standard_speed5(4) = (10 - bound) * 2 + 1
        bound = 5
        CRS_ECM_standard_speed5(3) = (10 - bound) * 2 + 1
        bound = 7.5
        CRS_ECM_standard_speed5(2) = (10 - bound) * 2 + 1
        bound = 10
        CRS_ECM_standard_speed5(1) = (10 - bound) * 2 + 1

        ' Row choice for three speeds by first index: index 1 gives rows 3, 7 and 11, index 2
        ' gives 5, 9 and 13, and index 3 gives 4, 8 and 12.
        CRS_ECM_standard_speed3(1, 3) = 11 : CRS_ECM_standard_speed3(2, 3) = 13 : CRS_ECM_standard_speed3(3, 3) = 12
        CRS_ECM_standard_speed3(1, 2) = 7 : CRS_ECM_standard_speed3(2, 2) = 9 : CRS_ECM_standard_speed3(3, 2) = 8
        CRS_ECM_standard_speed3(1, 1) = 3 : CRS_ECM_standard_speed3(2, 1) = 5 : CRS_ECM_standard_speed3(3, 1) = 4

        Dim SPmax As Integer = CRS_ECM_FullNumOfSpeeds
        ' ReDim discards earlier contents; the loops below fill only indices from 1 up to 19
        ' speeds, 3 sizes and 3 coils.
        ReDim CRS_ECM_VOLT(SPmax)
        ReDim CRS_ECM_n3(SPmax, SZMAX, 3)
        ReDim CRS_ECM_n2(SPmax, SZMAX, 3)
        ReDim CRS_ECM_n(SPmax, SZMAX, 3)
        ReDim CRS_ECM_C(SPmax, SZMAX, 3)
        ReDim CRS_ECM_Pa(SPmax, SZMAX, 3)
        ReDim CRS_ECM_AirFlow(SPmax)
        ReDim CRS_ECM_Motor_W(SPmax)
        ' The cursor restarts at 1, and the loops consume 3 coils × 3 sizes × (19 rows + 1
        ' separator) = 180 rows.
        RowPos = 1

        For Coil As Short = 1 To 3
            For SizeIdx = 1 To SZMAX
                Dim SpIdx As Integer = 1
                For j As Short = 1 To CRS_ECM_FullNumOfSpeeds
                    ' VOLT has no size or coil index, so every block overwrites it and the block
                    ' for coil 3, size 3 leaves the final values.
                    CRS_ECM_VOLT(SpIdx) = ValFromField(0)
                    ' Blocks where both size and coil are 2 or less have three value columns (n2,
                    ' n, C). Every other block has five, with n3 first and Pa last, so n2, n and C
                    ' each move one column to the right.
                    If SizeIdx <= 2 And Coil <= 2 Then
                        CRS_ECM_n2(SpIdx, SizeIdx, Coil) = ValFromField(1)
                        CRS_ECM_n(SpIdx, SizeIdx, Coil) = ValFromField(2)
                        CRS_ECM_C(SpIdx, SizeIdx, Coil) = ValFromField(3)
                    Else
                        CRS_ECM_n3(SpIdx, SizeIdx, Coil) = ValFromField(1)
                        CRS_ECM_n2(SpIdx, SizeIdx, Coil) = ValFromField(2)
                        CRS_ECM_n(SpIdx, SizeIdx, Coil) = ValFromField(3)
                        CRS_ECM_C(SpIdx, SizeIdx, Coil) = ValFromField(4)
                        CRS_ECM_Pa(SpIdx, SizeIdx, Coil) = ValFromField(5)
                    End If
                    RowPos += 1 : SpIdx += 1
                Next
                ' Skips the one separator row after each 19-row block.
                RowPos += 1
            Next SizeIdx
        Next Coil

        ' Slot 9 takes the geometry of fan type 4 for sizes 1 to 3 and coils 1 to 6, except the
        ' cooling coefficient, which comes from CoeffFreddo_CRS_ECM.
        FanTyp = 4
        For CoilIdx = 1 To 6
            For SizeIdx = 1 To SZMAX
                batter(9, SizeIdx, CoilIdx).Tubes = batter(FanTyp, SizeIdx, CoilIdx).Tubes
                batter(9, SizeIdx, CoilIdx).Rows = batter(FanTyp, SizeIdx, CoilIdx).Rows
                batter(9, SizeIdx, CoilIdx).FinLen = batter(FanTyp, SizeIdx, CoilIdx).FinLen
                batter(9, SizeIdx, CoilIdx).Circuits = batter(FanTyp, SizeIdx, CoilIdx).Circuits
                batter(9, SizeIdx, CoilIdx).TubiSaltati = batter(FanTyp, SizeIdx, CoilIdx).TubiSaltati
                batter(9, SizeIdx, CoilIdx).CoeffFreddo = CoeffFreddo_CRS_ECM(SizeIdx, CoilIdx)
                batter(9, SizeIdx, CoilIdx).LungEquivFreddo = batter(FanTyp, SizeIdx, CoilIdx).LungEquivFreddo
                batter(9, SizeIdx, CoilIdx).CoeffCaldo = batter(FanTyp, SizeIdx, CoilIdx).CoeffCaldo
                batter(9, SizeIdx, CoilIdx).LungEquivCaldo = batter(FanTyp, SizeIdx, CoilIdx).LungEquivCaldo
                batter(9, SizeIdx, CoilIdx).PassoAlette = batter(FanTyp, SizeIdx, CoilIdx).PassoAlette
                batter(9, SizeIdx, CoilIdx).Geometria = batter(FanTyp, SizeIdx, CoilIdx).Geometria
                CoilClassInXLS(9, CoilIdx) = CoilClassInXLS(FanTyp, CoilIdx)
            Next
        Next CoilIdx

        ' Sixteen pressure steps 5 Pa apart: i = 1 gives 5 and i = 16 gives 80.
        For i = 1 To 2 ^ 4 'tutti i ventilatori hanno ENTRO 16 Pa di pressione statica
            FC(9).ExtPress(i) = ((i) * 5)
        Next i

    End Sub

    Private Sub ReadCRC_ECM_data()
        ' The cursor continues from where the previous reader stopped, and six rows are skipped
        ' before the first coil block.
        FLDShift = 1 : RowPos += 6

        FanTyp = 10 '================================
        ' Two-pipe coils go in slots 1 and 4, one reader call for each of the nine sizes.
        ' CoilClassInXLS records the class number for each slot.
        CoilIdx = 1 : CoilClassInXLS(FanTyp, CoilIdx) = 1
        For SizeIdx = 1 To 9 : READ_BATTERIE_CRC_2_tubi() : Next
        CoilIdx = 4 : CoilClassInXLS(FanTyp, CoilIdx) = 2
        For SizeIdx = 1 To 9 : READ_BATTERIE_CRC_2_tubi() : Next

        ' In the four-pipe section, each size fetches one line, and the cooling slot and heating
        ' slot (2/3, then 5/6) are both read from it.
        RowPos += 6 : FLDShift = 2 '===========================================
        CoilClassInXLS(FanTyp, 2) = 1 : CoilClassInXLS(FanTyp, 3) = 3
        For SizeIdx = 1 To 9
            GetTxtLin5XLS()
            CoilIdx = 2 : READ_BATTERIE_CRC_4_tubi_Freddo()
            CoilIdx = 3 : READ_BATTERIE_CRC_4_tubi_Caldo()
        Next
        CoilClassInXLS(FanTyp, 5) = 1 : CoilClassInXLS(FanTyp, 6) = 4
        For SizeIdx = 1 To 9
            GetTxtLin5XLS()
            CoilIdx = 5 : READ_BATTERIE_CRC_4_tubi_Freddo()
            CoilIdx = 6 : READ_BATTERIE_CRC_4_tubi_Caldo()
        Next

        FLDShift = 1
        RowPos += 3 '===============================================================
        For CoilIdx = 1 To 2
            For SizeIdx = 1 To 9
                GetTxtLin5XLS()
                For SpeedIdx = 1 To 5
                    ' Values run in reverse speed order: noise for speed 1 is in Fld(7) and for
                    ' speed 5 in Fld(3), motor power runs from Fld(13) to Fld(9). MotorW has no
                    ' coil index, so the coil-2 rows overwrite the coil-1 values.
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(9 - SpeedIdx - 1))
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(15 - SpeedIdx - 1))
                Next SpeedIdx
            Next SizeIdx
        Next CoilIdx

        ' Coil slots 3 to 6 reuse the noise of coil slot 1. Speed 6 is copied as well, though only
        ' speeds 1 to 5 are read above.
        For CoilIdx = 3 To 6
            For SizeIdx = 1 To 9
                For SpeedIdx = 1 To 6
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(1)
                Next SpeedIdx
            Next SizeIdx
        Next CoilIdx


        RowPos += 3
        ' Two lines per size, noise criteria first and then noise rating, using the same reversed
        ' columns as dBa.
        For SizeIdx = 1 To 9
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 5
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria = DecP(Fld(9 - SpeedIdx - 1))
            Next
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 5
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating = DecP(Fld(9 - SpeedIdx - 1))
            Next
        Next SizeIdx

        'maggiora con plenum di rendimento 85% (=100%-10fbm+5delta)
        Dim PressIdx As Short
        ' Ten pressure steps from 5 to 50.
        For PressIdx = 1 To 10 : FC(10).ExtPress(PressIdx) = ((PressIdx) * 5) : Next PressIdx

        RowPos += 5 : FLDShift = 2
        Dim j As Short
        Dim SpeedIdxConvers() As Short
        ' Maps speed slots 1 to 8 to measured speeds 1 to 5: slots 1, 3, 5, 6 and 8 take measured
        ' speeds 1 to 5, and slots 2, 4 and 7 (value 0) are interpolated later.
        SpeedIdxConvers = {0, 1, 0, 2, 0, 3, 4, 0, 5}
        ' Descending order is needed because each source index is no larger than its target. SP(8)
        ' gets SP(5) before SP(5) is overwritten by SP(3), and SP(6) gets SP(4) before SP(4)
        ' receives SP(0). Going upward would copy values that had already been moved.
        For j = 8 To 1 Step -1
            SpeedIdx = SpeedIdxConvers(j)
            For SizeIdx = 1 To 9
                For CoilIdx = 1 To 6
                    FC(FanTyp).SZ(SizeIdx).SP(j).AirFlowReal(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx)
                    FC(FanTyp).SZ(SizeIdx).SP(j).AirFlow(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx)
                    FC(FanTyp).SZ(SizeIdx).SP(j).dBa(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx)
                    FC(FanTyp).SZ(SizeIdx).SP(j).MotorW = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW
                    FC(FanTyp).SZ(SizeIdx).SP(j).NoiseRating = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating
                    FC(FanTyp).SZ(SizeIdx).SP(j).NoiseCriteria = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria
                Next CoilIdx
            Next SizeIdx
        Next j
        ' Each gap slot takes the mean of its two neighbours, which are always mapped slots. For
        ' example, slot 4 averages slot 3 (measured speed 2) and slot 5 (measured speed 3).
        ' Airflow is zeroed here and filled from the sheet below.
        For j = 1 To 8
            SpeedIdx = SpeedIdxConvers(j)
            If SpeedIdx = 0 Then
                For SizeIdx = 1 To 9
                    FC(FanTyp).SZ(SizeIdx).SP(j).MotorW = (FC(FanTyp).SZ(SizeIdx).SP(j - 1).MotorW + FC(FanTyp).SZ(SizeIdx).SP(j + 1).MotorW) / 2
                    FC(FanTyp).SZ(SizeIdx).SP(j).NoiseRating = (FC(FanTyp).SZ(SizeIdx).SP(j - 1).NoiseRating + FC(FanTyp).SZ(SizeIdx).SP(j + 1).NoiseRating) / 2
                    FC(FanTyp).SZ(SizeIdx).SP(j).NoiseCriteria = (FC(FanTyp).SZ(SizeIdx).SP(j - 1).NoiseCriteria + FC(FanTyp).SZ(SizeIdx).SP(j + 1).NoiseCriteria) / 2
                    For CoilIdx = 1 To 6
                        FC(FanTyp).SZ(SizeIdx).SP(j).AirFlowReal(CoilIdx) = 0
                        FC(FanTyp).SZ(SizeIdx).SP(j).AirFlow(CoilIdx) = 0
                        FC(FanTyp).SZ(SizeIdx).SP(j).dBa(CoilIdx) = (FC(FanTyp).SZ(SizeIdx).SP(j - 1).dBa(CoilIdx) + FC(FanTyp).SZ(SizeIdx).SP(j + 1).dBa(CoilIdx)) / 2
                    Next CoilIdx
                Next SizeIdx
            End If
        Next

        Dim DeltaPress() As Object
        ' Indexed by speed slot j, with index 0 unused; the divisor applies only to coil slots 4
        ' to 6.
        DeltaPress = {0, 1.02, 1.025, 1.03, 1.035, 1.04, 1.045, 1.048, 1.052}


        For SizeIdx = 1 To 9
            ' Pressure blocks are read only for sizes 2, 4, 6, 7 and 9, with one line per speed
            ' slot, eight lines per size.
            If Not (SizeIdx = 1 Or SizeIdx = 3 Or SizeIdx = 5 Or SizeIdx = 8) Then
                For j = 1 To 8
                    SpeedIdx = SpeedIdxConvers(j)
                    GetTxtLin5XLS()
                    For PressIdx = 0 To 10
                        AirFlow = DecP(Fld(1))
                        ' Each pressure column is stored as a ratio to the airflow in column 1, so
                        ' PressIdx 0 yields 1 whenever that airflow is nonzero.
                        FattPressEst_CRC_ECM_OnMaxM3h(PressIdx, j, SizeIdx) = DecP(Fld(PressIdx + 1)) / AirFlow
                        For CoilIdx = 1 To 6
                            Dim Delta As Single = 1
                            If CoilIdx > 3 Then Delta = DeltaPress(j)
                            ' Only interpolated slots take airflow from this line; measured slots
                            ' keep the values set by the coil readers. For example, with j = 4,
                            ' coil 5 and AirFlow 500, AirFlow becomes 500 / 1.035 ≈ 483.1 and
                            ' AirFlowReal becomes 500 / 1.05 / 1.035 ≈ 460.1.
                            If SpeedIdx = 0 Then
                                FC(FanTyp).SZ(SizeIdx).SP(j).AirFlow(CoilIdx) = AirFlow / Delta
                                FC(FanTyp).SZ(SizeIdx).SP(j).AirFlowReal(CoilIdx) = AirFlow / 1.05 / Delta
                            End If
                        Next
                    Next
                Next j
                ' Three rows are skipped between size blocks but not after size 9.
                If Not SizeIdx = 9 Then RowPos += 3
            End If
        Next SizeIdx

    End Sub
    ''' <summary>
    ''' Fetches one line and fills the coil geometry from fields 2 to 12 and 14, then six speeds
    ''' laid out as contiguous column groups.
    ''' </summary>
    Private Sub READ_BATTERIE_CVP_CRRECM()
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
            ' Column groups: real airflow in 15 to 20 ascending, then dBa in 26 to 21, motor power
            ' in 32 to 27 and nominal airflow in 38 to 33, each descending with speed. Per-speed
            ' values go to slot Coil_Idx_For_Airflow, which the caller sets apart from CoilIdx.
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(Coil_Idx_For_Airflow) = DecP(Fld(14 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(Coil_Idx_For_Airflow) = DecP(Fld(39 - SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(Coil_Idx_For_Airflow) = DecP(Fld(27 - SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(33 - SpeedIdx))
            If FanTyp = 21 Then
                ' Only for fan type 21: heating airflow comes from fields 39 to 44 and is stored
                ' under CoilIdx, not Coil_Idx_For_Airflow.
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowRealHeating(CoilIdx) = DecP(Fld(38 + SpeedIdx))
            End If
        Next SpeedIdx
    End Sub

    ''' <summary>
    ''' Same geometry columns as the reader above, but with five speeds. Nominal and real airflow
    ''' both come from fields 15 to 19, dBa runs from 24 down to 20, and no motor power is read.
    ''' </summary>
    Private Sub READ_BATTERIE_MTL_MTLECM_2_tubi()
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
        Next SpeedIdx
    End Sub

    ''' <summary>
    ''' Fetches no line of its own: it reads the current one, so the caller must call GetTxtLin5XLS
    ''' first. Its columns differ from the two-pipe layout, with rows in field 1, tubes in field 8
    ''' and geometry in field 17.
    ''' </summary>
    Private Sub READ_BATTERIE_MTL_MTLECM_4_tubi_Freddo()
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
            ' Airflow comes from fields 19 to 23, and dBa runs from field 28 for speed 1 down to
            ' field 24 for speed 5.
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(Coil_Idx_For_Airflow) = DecP(Fld(18 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(Coil_Idx_For_Airflow) = DecP(Fld(18 + SpeedIdx))
            FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(Coil_Idx_For_Airflow) = DecP(Fld(29 - SpeedIdx))
        Next SpeedIdx
    End Sub

End Module
