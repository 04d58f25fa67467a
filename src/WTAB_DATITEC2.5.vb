' Loads fan-coil catalog data for the ATLAS, MT/MTO, CRS/CCN and CFF ECM families from a
' spreadsheet that is read row by row into the shared batter coil table, the FC table (by family,
' size and speed) and related module arrays. Each reader first sets the module-level FanTyp,
' because NumModel(FanTyp) gives the number of size rows in each block. It then walks a fixed
' series of blocks: GetTxtLin5XLS fills Fld with the next row, and RowPos is increased by hand to
' skip header rows between blocks. The shared indices SizeIdx, SpeedIdx, CoilIdx,
' Coil_Idx_For_Airflow and FLDShift are module-level state and are set here before each coil
' reader call. Rows must be consumed in exactly the sheet's order, so one extra or missing read
' shifts every later section.
Partial Module WTAB_DATITEC2

    ''' <summary>
    ''' Reads three consecutive coil blocks for the current FanTyp into batter(FanTyp, size, 1..3),
    ''' one row per size, and marks all three coils as class 1 in CoilClassInXLS. The caller must
    ''' set FanTyp and move RowPos to the first data row beforehand.
    ''' </summary>
    Private Sub READ_ATLAS_COILS()

        Dim Coilxmodel As Short
        Coilxmodel = NumModel(FanTyp)

        ' ######     ATLAS COILS    ##########

        FLDShift = 1

        Dim Idx As Short

        For Idx = 1 To 3
            CoilIdx = Idx

            CoilClassInXLS(FanTyp, CoilIdx) = 1 'Copper coil

            For SizeIdx = 1 To Coilxmodel
                GetTxtLin5XLS() 'reads line from XLS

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
                ' Column 13 is not stored here because it holds the size number checked below.
                batter(FanTyp, SizeIdx, CoilIdx).PassoAlette2 = DecP(Fld(14))

                ' Column 13 acts as an alignment check: the third row of a block must read 3. A
                ' skipped or extra row makes it read 2 or 4, so the method sets error code 51 and
                ' ends the program. The bad row's values are already written by then.
                If Val(Fld(13)) <> SizeIdx Then
                    FANCOIL_SELECTION_ERROR_CODE = 51
                    DoMsgBox("errore ATLAS coils", 30000)
                    ExitProgImmediate()
                    Exit Sub
                End If

            Next
        Next
    End Sub

    ''' <summary>
    ''' Loads family 15, then family 16. Each gets its coil blocks through READ_ATLAS_COILS and then
    ''' a fan table, with three header rows skipped before each part.
    ''' </summary>
    Private Sub Read_ATLAS_data()
        RowPos = RowPos + 3

        ' ######     ATLAS    ##########

        FanTyp = 15
        READ_ATLAS_COILS()

        RowPos = RowPos + 3

        ' ARR_DBA is declared outside the loops so that the sound levels read on a size's first
        ' airflow row are reused for its second and third rows. Index 0 is never used.
        Dim ARR_DBA(4) As Single
        Dim Coilxmodel As Short
        Coilxmodel = NumModel(FanTyp)

        Dim AirIdx As Short

        For SizeIdx = 1 To Coilxmodel
            For AirIdx = 1 To 3
                ' Family 15 has one row per size and airflow index, with all four speeds side by
                ' side in columns.
                GetTxtLin5XLS() 'reads line from XLS

                Coil_Idx_For_Airflow = AirIdx

                For SpeedIdx = 1 To 4
                    ' For speed s the columns are: AirFlow at 1+s, sound at 5+s, AirFlowReal at
                    ' 9+s and MotorW at 14+s. For s = 2 these are columns 3, 7, 11 and 16.
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(Coil_Idx_For_Airflow) = DecP(Fld(9 + SpeedIdx))
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(Coil_Idx_For_Airflow) = DecP(Fld(1 + SpeedIdx))

                    ' Sound and motor power are read only from the first airflow row. Rows 2 and 3
                    ' of the same size inherit the ARR_DBA values and leave MotorW untouched.
                    If AirIdx = 1 Then
                        ARR_DBA(SpeedIdx) = DecP(Fld(5 + SpeedIdx))
                        FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(14 + SpeedIdx))
                    End If

                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(Coil_Idx_For_Airflow) = ARR_DBA(SpeedIdx)
                Next
            Next
        Next

        ' FanTyp must change before READ_ATLAS_COILS and NumModel run, since both index by it.
        FanTyp = 16

        RowPos = RowPos + 3
        READ_ATLAS_COILS()


        RowPos = RowPos + 3

        ' Recomputed because the size count now belongs to family 16, not family 15.
        Coilxmodel = NumModel(FanTyp)

        For SizeIdx = 1 To Coilxmodel
            For AirIdx = 1 To 3

                Coil_Idx_For_Airflow = AirIdx

                ' Family 16 has six speeds and one row per speed, so each size spans 3 x 6 = 18
                ' rows.
                For SpeedIdx = 1 To 6
                    GetTxtLin5XLS() 'reads line from XLS

                    ' Column 3 feeds both AirFlowReal and AirFlow, so the two are equal for this
                    ' family. MotorW is taken only from the first airflow index.
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(Coil_Idx_For_Airflow) = DecP(Fld(3))
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(Coil_Idx_For_Airflow) = DecP(Fld(3))
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(Coil_Idx_For_Airflow) = DecP(Fld(5))
                    If AirIdx = 1 Then FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(4))

                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Loads family 12 in this order: two 2-tube coil blocks, then four 4-tube blocks in which each
    ''' row supplies a cold coil and a hot coil, then dimension rows, then noise rows.
    ''' Coil_Idx_For_Airflow steps from 1 to 6 across the coil blocks.
    ''' </summary>
    Private Sub Read_MTO_data()

        ' ######    MT/MTO     ##############
        FanTyp = 12

        Dim Coilxmodel As Short 'Max idx for array dimensions
        Coilxmodel = NumModel(FanTyp)

        FLDShift = 1

        RowPos = RowPos + 4

        ' ********* VENTILANTE O DILUIZIONE ESTERNA (fan_typ: ?) 
        CoilIdx = 1 'First type: Fresh air coil 3 tubi
        Coil_Idx_For_Airflow = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1

        For SizeIdx = 1 To Coilxmodel
            READ_BATTERIE_MTL_MTLECM_2_tubi()
        Next

        CoilIdx = 4 '4° coil DX
        Coil_Idx_For_Airflow = 2
        CoilClassInXLS(FanTyp, CoilIdx) = 2

        For SizeIdx = 1 To Coilxmodel
            READ_BATTERIE_MTL_MTLECM_2_tubi()
        Next

        Coil_Idx_For_Airflow = 3 'NON CI SON0, CI SONO LE PORTATE DELLO SPLIT P.100 e P.140
        RowPos = RowPos + 4

        ' The 4-tube blocks below use FLDShift 2, while the 2-tube blocks above used 1.
        FLDShift = 2

        ' ********* 2° TIPO  FREDDO 4 TUBI
        For SizeIdx = 1 To Coilxmodel
            ' One row per size serves two coils: the cold reader fills coil 2 and the hot reader
            ' fills coil 3, with no new row read between the two calls.
            GetTxtLin5XLS() 'reads line from XLS

            CoilIdx = 2
            CoilClassInXLS(FanTyp, CoilIdx) = 1

            READ_BATTERIE_MTL_MTLECM_4_tubi_Freddo()

            CoilIdx = 3
            CoilClassInXLS(FanTyp, CoilIdx) = 3
            READ_BATTERIE_MT67_4_tubi_Caldo()
        Next

        ' ********* 3° TIPO  CALDO 4 TUBI
        Coil_Idx_For_Airflow = 4 'SOLO PER il CALDO, dato che le portate del DX sono nella R.O
        For SizeIdx = 1 To Coilxmodel
            ' The row is read for every size even though only sizes 1-5 are stored, so the next
            ' block starts on the right row. For size 6 and up the row is simply consumed.
            GetTxtLin5XLS()

            If SizeIdx <= 5 Then
                CoilIdx = 2
                CoilClassInXLS(FanTyp, CoilIdx) = 1
                READ_BATTERIE_MTL_MTLECM_4_tubi_Freddo()

                ' In this block the hot data goes to coil 6 with class 4 instead of coil 3.
                CoilIdx = 6
                CoilClassInXLS(FanTyp, CoilIdx) = 4
                READ_BATTERIE_MT67_4_tubi_Caldo()
            End If

        Next

        Coil_Idx_For_Airflow = 5
        For SizeIdx = 1 To Coilxmodel 'questa seconda volta può essere greater che maxidx
            GetTxtLin5XLS()

            ' This block pairs cold coil 5 (class 2) with hot coil 3 (class 3) for every size.
            CoilIdx = 5
            CoilClassInXLS(FanTyp, CoilIdx) = 2

            READ_BATTERIE_MTL_MTLECM_4_tubi_Freddo()

            CoilIdx = 3
            CoilClassInXLS(FanTyp, CoilIdx) = 3
            READ_BATTERIE_MT67_4_tubi_Caldo()
        Next

        Coil_Idx_For_Airflow = 6
        For SizeIdx = 1 To Coilxmodel
            GetTxtLin5XLS() 'reads line from XLS

            ' As in the fourth block, only sizes 1-5 are stored, pairing cold coil 5 with hot coil
            ' 6.
            If SizeIdx <= 5 Then
                CoilIdx = 5

                CoilClassInXLS(FanTyp, CoilIdx) = 2

                READ_BATTERIE_MTL_MTLECM_4_tubi_Freddo()

                CoilIdx = 6
                CoilClassInXLS(FanTyp, CoilIdx) = 4
                READ_BATTERIE_MT67_4_tubi_Caldo()
            End If

        Next

        RowPos = RowPos + 2

        For SizeIdx = 1 To Coilxmodel
            GetTxtLin5XLS() 'reads line from XLS

            ' The row is read for every user to keep later sections aligned. DIMENSION is filled
            ' only when IsUser("MELREMEX") is true.
            If IsUser("MELREMEX") Then
                FC(FanTyp).SZ(SizeIdx).DIMENSION = Fld(19) & " x " & Fld(20) & " x " & Fld(21)
            End If
        Next

        RowPos = RowPos + 4

        ' Each size has two rows: the first gives NoiseRating for speeds 1-5 in columns 1-5, and
        ' the second gives NoiseCriteria in the same columns.
        For SizeIdx = 1 To Coilxmodel
            GetTxtLin5XLS() 'reads line from XLS

            For SpeedIdx = 1 To 5
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating = DecP(Fld(SpeedIdx))
            Next

            GetTxtLin5XLS() 'reads line from XLS

            For SpeedIdx = 1 To 5
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria = DecP(Fld(SpeedIdx))
            Next
        Next

    End Sub

    ''' <summary>
    ''' Loads family 6 and mirrors it into family 11 (FanTypCruscotto). Coil entries are assigned
    ''' across after each read. Fan tables are read from the same rows: family 6 from columns 1-6
    ''' and family 11 from columns 10-15, with speeds shifted down by one.
    ''' </summary>
    Private Sub ReadCCNdata()

        Dim FanTypCruscotto As Short

        ' ######     CRS    ##########
        FanTyp = 6

        FanTypCruscotto = 11

        Dim Coilxmodel As Short
        Coilxmodel = NumModel(FanTyp)

        FLDShift = 1

        RowPos = RowPos + 4 'riga del file XLS

        'FRE4CRS
        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1

        CoilClassInXLS(FanTypCruscotto, CoilIdx) = 1

        For SizeIdx = 1 To Coilxmodel
            READ_BATTERIE_CRS_CCN_2_tubi()

            ' Assigns family 6's newly read coil to family 11 under the same size and coil index,
            ' so both families share the coil data.
            batter(FanTypCruscotto, SizeIdx, CoilIdx) = batter(FanTyp, SizeIdx, CoilIdx)

        Next

        'FASE0
        FLDShift = 1 'older value that didnt include the 210 col of the variable speed or volts column
        CoilIdx = 4
        CoilClassInXLS(FanTyp, CoilIdx) = 2
        CoilClassInXLS(FanTypCruscotto, CoilIdx) = 2

        For SizeIdx = 1 To Coilxmodel
            READ_BATTERIE_CRS_CCN_2_tubi()

            batter(FanTypCruscotto, SizeIdx, CoilIdx) = batter(FanTyp, SizeIdx, CoilIdx)

        Next

        RowPos = RowPos + 4

        FLDShift = 2

        CoilClassInXLS(FanTyp, 2) = 1
        CoilClassInXLS(FanTypCruscotto, 2) = 1

        CoilClassInXLS(FanTyp, 3) = 3
        CoilClassInXLS(FanTypCruscotto, 3) = 3

        ' Each row carries a cold coil and a hot coil. This loop fills coils 2 and 3, and the next
        ' loop fills coils 5 and 6 with the same pattern.
        For SizeIdx = 1 To Coilxmodel
            GetTxtLin5XLS()

            CoilIdx = 2
            READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Freddo()

            batter(FanTypCruscotto, SizeIdx, CoilIdx) = batter(FanTyp, SizeIdx, CoilIdx)

            CoilIdx = 3
            READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Caldo()

            batter(FanTypCruscotto, SizeIdx, CoilIdx) = batter(FanTyp, SizeIdx, CoilIdx)

        Next

        CoilClassInXLS(FanTyp, 5) = 1
        CoilClassInXLS(FanTypCruscotto, 5) = 1

        CoilClassInXLS(FanTyp, 6) = 4
        CoilClassInXLS(FanTypCruscotto, 6) = 4

        For SizeIdx = 1 To Coilxmodel
            GetTxtLin5XLS()

            CoilIdx = 5
            READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Freddo()

            batter(FanTypCruscotto, SizeIdx, CoilIdx) = batter(FanTyp, SizeIdx, CoilIdx)

            CoilIdx = 6
            READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Caldo()

            batter(FanTypCruscotto, SizeIdx, CoilIdx) = batter(FanTyp, SizeIdx, CoilIdx)

        Next

        FLDShift = 2 'older value that didnt include the 210 col of the variable speed or volts column

        ' A single row of fan voltages: columns 10-15 go to CCN_ECM_5SPEEDS_VOLTS indices 5 down
        ' to 0, so column 10 is index 5 and column 15 is index 0.
        GetTxtLin5XLS()

        Dim col As Short
        col = 1

        For SpeedIdx = 6 To 1 Step -1
            CCN_ECM_5SPEEDS_VOLTS(SpeedIdx - 1) = DecP(Fld(col + 9))
            col = col + 1
        Next

        RowPos = RowPos + 2

        CoilIdx = 1 'Normal cooling only 1 coil

        ' These rows list speeds from highest to lowest. With col = 1 the loop is at speed 6, so
        ' Fld(1) goes to family 6 speed 6 and Fld(10) goes to family 11 speed 5.
        For SizeIdx = 1 To Coilxmodel
            GetTxtLin5XLS()

            col = 1

            For SpeedIdx = 6 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(col))
                FC(FanTypCruscotto).SZ(SizeIdx).SP(SpeedIdx - 1).dBa(CoilIdx) = DecP(Fld(col + 9)) 'offset 9 = 5+4 which are northa factory and torino
                col = col + 1
            Next
        Next

        RowPos = RowPos + 1

        For SizeIdx = 1 To Coilxmodel
            GetTxtLin5XLS()

            col = 1

            For SpeedIdx = 6 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(col))
                FC(FanTypCruscotto).SZ(SizeIdx).SP(SpeedIdx - 1).MotorW = DecP(Fld(col + 9))
                col = col + 1
            Next
        Next

        RowPos = RowPos + 1

        For SizeIdx = 1 To Coilxmodel
            GetTxtLin5XLS()

            col = 1

            ' The airflow rows run in ascending speed order instead: Fld(1) is family 6 speed 1
            ' and Fld(10) is family 11 speed 0.
            For SpeedIdx = 1 To 6
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(col))
                FC(FanTypCruscotto).SZ(SizeIdx).SP(SpeedIdx - 1).AirFlowReal(CoilIdx) = DecP(Fld(col + 9))
                col = col + 1
            Next
        Next

        RowPos = RowPos + 1

        For SizeIdx = 1 To Coilxmodel
            GetTxtLin5XLS()

            col = 1

            For SpeedIdx = 1 To 6
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(col))
                FC(FanTypCruscotto).SZ(SizeIdx).SP(SpeedIdx - 1).AirFlow(CoilIdx) = DecP(Fld(col + 9))
                col = col + 1
            Next
        Next

        RowPos = RowPos + 1

        For SizeIdx = 1 To Coilxmodel
            GetTxtLin5XLS()

            col = 1

            ' Noise rating, noise criteria and both throw distances return to descending speed
            ' order, like sound and motor power.
            For SpeedIdx = 6 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating = DecP(Fld(col))
                FC(FanTypCruscotto).SZ(SizeIdx).SP(SpeedIdx - 1).NoiseRating = DecP(Fld(col + 9))
                col = col + 1
            Next
        Next

        RowPos = RowPos + 1

        For SizeIdx = 1 To Coilxmodel
            GetTxtLin5XLS()

            col = 1

            For SpeedIdx = 6 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria = DecP(Fld(col))
                FC(FanTypCruscotto).SZ(SizeIdx).SP(SpeedIdx - 1).NoiseCriteria = DecP(Fld(col + 9))
                col = col + 1
            Next
        Next

        RowPos = RowPos + 1

        For SizeIdx = 1 To Coilxmodel
            GetTxtLin5XLS()

            col = 1

            For SpeedIdx = 6 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).ThrowDistanceHeating = DecP(Fld(col))
                FC(FanTypCruscotto).SZ(SizeIdx).SP(SpeedIdx - 1).ThrowDistanceHeating = DecP(Fld(col + 9))
                col = col + 1
            Next
        Next

        RowPos = RowPos + 1

        For SizeIdx = 1 To Coilxmodel
            GetTxtLin5XLS()

            col = 1

            For SpeedIdx = 6 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).ThrowDistanceCooling = DecP(Fld(col))
                FC(FanTypCruscotto).SZ(SizeIdx).SP(SpeedIdx - 1).ThrowDistanceCooling = DecP(Fld(col + 9))
                col = col + 1
            Next
        Next

        Dim Idx As Integer, fantypidx As Integer

        'leggo dati cruscotto
        For Idx = 1 To 2
            If Idx = 1 Then fantypidx = FanTyp
            If Idx = 2 Then fantypidx = FanTypCruscotto
            ' CoilIdx is the module-level variable, so after this loop it no longer holds 1.
            For CoilIdx = 2 To 6

                For SizeIdx = 1 To Coilxmodel
                    For SpeedIdx = 2 - Idx To 7 - Idx
                        ' Coils 2-6 get the sound and airflow values of coil 1 for both families.
                        ' Family 6 covers speeds 1-6 and family 11 covers speeds 0-5.
                        FC(fantypidx).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = FC(fantypidx).SZ(SizeIdx).SP(SpeedIdx).dBa(1)
                        FC(fantypidx).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = FC(fantypidx).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(1)
                        FC(fantypidx).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = FC(fantypidx).SZ(SizeIdx).SP(SpeedIdx).AirFlow(1)
                    Next
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Loads family 20 in this order: one 2-tube coil block, one row of fan factors per size into
    ''' CFF_FACTORS, then sound, motor power and three airflow tables for six speeds.
    ''' </summary>
    Private Sub Read_CFF_ECM_data()
        Dim VelocitaMAX As Integer = 6

        FLDShift = 1

        RowPos = RowPos + 4 'section name + 2 lines

        ' ######     CFF2    ##########

        FanTyp = 20
        Dim Coilxmodel As Short
        Coilxmodel = NumModel(FanTyp)

        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1

        For SizeIdx = 1 To Coilxmodel
            READ_BATTERIE_CRS_CCN_CRT_SKJ_2_tubi()
        Next

        RowPos = RowPos + 2

        Dim Col As Integer
        Dim FactorIdx As Short

        For SizeIdx = 1 To Coilxmodel
            ' With Col = 2, Max_Speed, Fc_High_speed and Fc come from columns 2, 3 and 4.
            Col = 2 '2 order NOT units RPM STEP

            GetTxtLin5XLS()

            'CFF_FACTORS
            CFF_FACTORS(SizeIdx).Max_Speed = DecP(Fld(Col))
            CFF_FACTORS(SizeIdx).Fc_High_speed = DecP(Fld(Col + 1))
            CFF_FACTORS(SizeIdx).Fc = DecP(Fld(Col + 2))
            CFF_FACTORS(SizeIdx).Initialize()

            ' Coefficients are read right to left: C(FactorIdx) takes column 10 - FactorIdx, so
            ' C(0) is column 10 and C(5) is column 5. They are written after Initialize() has run
            ' for this size.
            For FactorIdx = 0 To 5
                CFF_FACTORS(SizeIdx).C(FactorIdx) = DecP(Fld(Col + 8 - FactorIdx))
            Next
        Next

        RowPos = RowPos + 3
        CoilIdx = 1

        For SizeIdx = 1 To Coilxmodel

            GetTxtLin5XLS()

            For SpeedIdx = 1 To VelocitaMAX
                ' Speed s reads column 8 - s, so speed 6 is in column 2 and speed 1 is in column
                ' 7. Motor power below uses the same layout.
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(8 - SpeedIdx))
            Next
        Next

        RowPos = RowPos + 1

        For SizeIdx = 1 To Coilxmodel

            GetTxtLin5XLS()

            For SpeedIdx = 1 To VelocitaMAX
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(8 - SpeedIdx))
            Next
        Next

        RowPos = RowPos + 1
        CoilIdx = 1

        For SizeIdx = 1 To Coilxmodel

            GetTxtLin5XLS()

            For SpeedIdx = 1 To VelocitaMAX
                ' The airflow tables are ascending: speed s is column s + 1, giving speed 1 in
                ' column 2 and speed 6 in column 7.
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(SpeedIdx + 1))
            Next
        Next

        RowPos = RowPos + 1
        CoilIdx = 1

        For SizeIdx = 1 To Coilxmodel

            GetTxtLin5XLS()

            For SpeedIdx = 1 To VelocitaMAX
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowRealHeating(CoilIdx) = DecP(Fld(SpeedIdx + 1))
            Next
        Next

        RowPos = RowPos + 1
        CoilIdx = 1

        For SizeIdx = 1 To Coilxmodel

            GetTxtLin5XLS()

            For SpeedIdx = 1 To VelocitaMAX
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(SpeedIdx + 1))
            Next
        Next

        ' Moves RowPos one more row after the last airflow table.
        RowPos = RowPos + 1

    End Sub

End Module
