' Loads fan-coil performance, noise, price and model tables from the rows of XLS_tb into
' module-level arrays, for the three model families counted by NumModel(23), NumModel(24) and
' NumModel(25), plus the price and model lists. The readers share one cursor: RowPos, FLDShift,
' SizeIdx, SpeedIdx, CoilIdx and FanTyp are set here and then read by GetTxtLin5XLS, ValFromField
' and the READ_BATTERIE_* routines, so each step's sheet position depends on every row consumed
' before it. Read_CRSL_ECM_data must run before Read_CRSL_ECM_WATT_Pascal and
' Read_CRSL_ECM_DBA_M3H, because it sets CRSL_ECM_FullNumOfSpeeds, which both use to size their
' arrays. Option Compare Text makes every string comparison here case-insensitive.
Option Compare Text

Imports System.Math
Imports System.Collections.Generic

Partial Module WTAB_DATITEC2

    ''' <summary>
    ''' Groups three Single values with a coefficient array C, which stays Nothing until Initialize
    ''' runs.
    ''' </summary>
    Public Structure CFF_FACTOR
        Dim Max_Speed As Single
        Dim Fc_High_speed As Single
        Dim Fc As Single
        Dim C() As Single
        Public Sub Initialize()
            ' A structure field can't declare its array size, so the size is set here; ReDim C(5)
            ' gives six zeroed elements, indices 0 to 5.
            ReDim C(5)
        End Sub
    End Structure

    ''' <summary>
    ''' Reads five rows per size, one per speed, each holding three groups of nine noise values:
    ''' columns 1 to 9 go to the out table, 10 to 18 to the in table and 19 to 27 to the global
    ''' table.
    ''' </summary>
    Private Sub Read_CRSL_DBA()
        Dim NumOfSizes As Integer
        Dim FanIdx As Short

        RowPos = 1
        NumOfSizes = NumModel(23)
        FLDShift = 0
        ' RowPos is set only once, before the loops, so GetTxtLin5XLS alone drives the row
        ' sequence, and no rows are skipped between sizes.
        For SizeIdx = 1 To NumOfSizes
            For SpeedIdx = 1 To 5
                GetTxtLin5XLS()
                For FanIdx = 0 To 8
                    ' For FanIdx 0 the three tables take columns 1, 10 and 19; for FanIdx 8 they
                    ' take columns 9, 18 and 27.
                    dBA_CRSL_out(SizeIdx, SpeedIdx, FanIdx) = DecP(Fld(FanIdx + 1))
                    dBA_CRSL_in(SizeIdx, SpeedIdx, FanIdx) = DecP(Fld(FanIdx + 10))
                    dBA_CRSL_global(SizeIdx, SpeedIdx, FanIdx) = DecP(Fld(FanIdx + 19))
                Next FanIdx
            Next SpeedIdx
        Next SizeIdx
    End Sub

    ''' <summary>
    ''' Maps the standard 5-, 10- and 3-speed settings onto positions in CRSL_ECM_VOLT, then reads
    ''' the coil blocks, adjusting RowPos and FLDShift between blocks.
    ''' </summary>
    Private Sub Read_CRSL_ECM_data()
        Dim NumOfSizes As Short
        Dim SpeedIntervall As Single
        Dim iV As Integer
        Dim Standard_speed5() As Single = {1, 3, 5, 7.5, 10}

        FanTyp = 24

        NumOfSizes = NumModel(24)

        ModelSizes_CRSL_ECM = {0, 1, 2, 4, 7}

        ' FullNumOfSpeeds is the upper bound of CRSL_ECM_VOLT, so AirFlow and Motor_W get one slot
        ' per voltage entry; the later readers size their tables from this value.
        CRSL_ECM_FullNumOfSpeeds = CRSL_ECM_VOLT.GetUpperBound(0)
        ReDim CRSL_ECM_AirFlow(CRSL_ECM_FullNumOfSpeeds)
        ReDim CRSL_ECM_Motor_W(CRSL_ECM_FullNumOfSpeeds)

        For i = 0 To 8
            ' Nine external pressures, 0 to 80 in steps of 10.
            FC(FanTyp).ExtPress(i) = i * 10
        Next i

        CRSL_ECM_MaxNumOfSpeeds = 5

        'SPEED 5
        For SpeedIdx = 1 To 5
            ' Speed 1 takes the last entry, so speeds run from the highest voltage down: speed 1
            ' gives 10, speed 2 gives 7.5 and speed 5 gives 1. Array.IndexOf returns -1 when the
            ' voltage isn't in CRSL_ECM_VOLT.
            SpeedIntervall = Standard_speed5(5 - SpeedIdx)
            CRSL_ECM_standard_speed5(SpeedIdx) = Array.IndexOf(CRSL_ECM_VOLT, SpeedIntervall)
        Next SpeedIdx


        'SPEED 10
        For SpeedIntervall = 1 To 10
            ' This mapping is reversed too: voltage 1 lands in slot 10 and voltage 10 in slot 1.
            iV = 11 - SpeedIntervall
            CRSL_ECM_standard_speed10(iV) = Array.IndexOf(CRSL_ECM_VOLT, SpeedIntervall)
        Next SpeedIntervall

        'SPEED 3
        For SizeIdx = 1 To NumOfSizes
            For SpeedIdx = 1 To 3
                ' Row SizeIdx-1 of CRSL_ECM_VOLTS_3_SPEEDS holds that size's three voltages; speed
                ' 1 reads column 2 and speed 3 reads column 0.
                SpeedIntervall = CRSL_ECM_VOLTS_3_SPEEDS(SizeIdx - 1, 3 - SpeedIdx)
                CRSL_ECM_standard_speed3(SizeIdx, SpeedIdx) = Array.IndexOf(CRSL_ECM_VOLT, SpeedIntervall)
            Next SpeedIdx
        Next SizeIdx

        ' The readers below take no arguments, so CoilIdx, SizeIdx, FLDShift and the
        ' CoilClassInXLS entry set before each call are the only way they learn which coil and
        ' size to fill.
        FLDShift = 1
        RowPos += 4
        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1
        For SizeIdx = 1 To NumOfSizes
            ' No row is fetched in this loop, so the 2-tube reader advances through the rows
            ' itself for each size.
            READ_BATTERIE_CRS_CCN_2_tubi()
        Next SizeIdx

        FLDShift = 1
        RowPos += 1
        CoilIdx = 4
        CoilClassInXLS(FanTyp, CoilIdx) = 2
        For SizeIdx = 1 To NumOfSizes
            READ_BATTERIE_CRS_CCN_2_tubi()
        Next SizeIdx

        RowPos += 4
        FLDShift = 2
        For SizeIdx = 1 To NumOfSizes
            ' One fetched row per size feeds both readers: CoilIdx 2 (class 1) and then CoilIdx 3
            ' (class 3) are filled from the same fields, so GetTxtLin5XLS must come before both
            ' calls.
            GetTxtLin5XLS()
            CoilIdx = 2
            CoilClassInXLS(FanTyp, CoilIdx) = 1
            READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Freddo()

            CoilIdx = 3
            CoilClassInXLS(FanTyp, CoilIdx) = 3
            READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Caldo()
        Next SizeIdx

        RowPos += 1
        For SizeIdx = 1 To NumOfSizes
            ' The second 4-tube block pairs rows the same way, filling CoilIdx 5 (class 1) and
            ' CoilIdx 6 (class 4).
            GetTxtLin5XLS()
            CoilIdx = 5
            CoilClassInXLS(FanTyp, CoilIdx) = 1
            READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Freddo()

            CoilIdx = 6
            CoilClassInXLS(FanTyp, CoilIdx) = 4
            READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Caldo()
        Next SizeIdx

    End Sub

    ''' <summary>
    ''' Reads, for each size, one airflow row followed by N pressure rows and N watt rows, where N
    ''' is CRSL_ECM_FullNumOfSpeeds; ValFromField reads each row across its columns.
    ''' </summary>
    Private Sub Read_CRSL_ECM_WATT_Pascal()

        Dim NumOfVoltRows As Integer
        Dim NumOfSpeeds As Integer
        Dim NumOfSizes As Integer
        Dim iRow As Integer

        NumOfSpeeds = CRSL_ECM_FullNumOfSpeeds
        NumOfSizes = NumModel(24)

        ' The column count comes from the first sheet row: its last index becomes NumOfVoltRows,
        ' and every row is read across columns 0 to that index.
        NumOfVoltRows = XLS_tb(0).GetUpperBound(0)
        RowPos = 0

        ReDim CRSL_ECM_m3h(NumOfVoltRows, NumOfSizes - 1)
        ReDim CRSL_ECM_Pascal(NumOfVoltRows, NumOfSpeeds - 1, NumOfSizes - 1)
        ReDim CRSL_ECM_Watt(NumOfVoltRows, NumOfSpeeds - 1, NumOfSizes - 1)
        ReDim CRSL_ECM_max_col(NumOfSizes - 1)


        ' The airflow row sits at the block start, the pressure rows follow, then the watt rows,
        ' and the final increment steps to the next size; with N = 10 a block spans 21 rows.
        For SizeIdx = 0 To NumOfSizes - 1

            For iRow = 0 To NumOfVoltRows
                CRSL_ECM_m3h(iRow, SizeIdx) = ValFromField(iRow)
            Next

            For SpeedIdx = 0 To NumOfSpeeds - 1
                RowPos += 1
                For iRow = 0 To NumOfVoltRows
                    CRSL_ECM_Pascal(iRow, SpeedIdx, SizeIdx) = ValFromField(iRow)
                Next
            Next 'SpeedIdx

            For SpeedIdx = 0 To NumOfSpeeds - 1
                RowPos += 1
                For iRow = 0 To NumOfVoltRows
                    CRSL_ECM_Watt(iRow, SpeedIdx, SizeIdx) = ValFromField(iRow)
                Next
            Next 'SpeedIdx

            RowPos += 1
        Next 'SizeIdx

        ' max_col marks the first column whose airflow is 0.01 or less, or the last column if none
        ' is; for example, airflows 120, 240, 0, 0 give 2.
        For SizeIdx = 0 To NumOfSizes - 1
            CRSL_ECM_max_col(SizeIdx) = NumOfVoltRows
            For iRow = 0 To NumOfVoltRows
                If CRSL_ECM_m3h(iRow, SizeIdx) <= 0.01 Then
                    CRSL_ECM_max_col(SizeIdx) = iRow
                    Exit For
                End If
            Next iRow
        Next SizeIdx

    End Sub

    ''' <summary>
    ''' Index 0 of the size and speed dimensions stays unused, since both loops start at 1. Each
    ''' speed row holds four groups of nine values: in from columns 1 to 9, out from 10 to 18,
    ''' global from 19 to 27 and airflow from 28 to 36.
    ''' </summary>
    Private Sub Read_CRSL_ECM_DBA_M3H()
        Dim NumOfSizes As Integer
        Dim FanIdx As Short

        RowPos = 1
        NumOfSizes = NumModel(24)

        FLDShift = 0
        ReDim dBA_CRSL_ECM_in(NumOfSizes, CRSL_ECM_FullNumOfSpeeds, 8)
        ReDim dBA_CRSL_ECM_out(NumOfSizes, CRSL_ECM_FullNumOfSpeeds, 8)
        ReDim dBA_CRSL_ECM_global(NumOfSizes, CRSL_ECM_FullNumOfSpeeds, 8)
        ReDim m3h_CRSL_ECM(NumOfSizes, CRSL_ECM_FullNumOfSpeeds, 8)

        ReDim VelocNam_CRSL_ECM_15(CRSL_ECM_FullNumOfSpeeds)
        For SizeIdx = 1 To NumOfSizes
            For SpeedIdx = 1 To CRSL_ECM_FullNumOfSpeeds
                GetTxtLin5XLS()
                For FanIdx = 0 To 8
                    dBA_CRSL_ECM_in(SizeIdx, SpeedIdx, FanIdx) = DecP(Fld(FanIdx + 1))
                    dBA_CRSL_ECM_out(SizeIdx, SpeedIdx, FanIdx) = DecP(Fld(FanIdx + 10))
                    dBA_CRSL_ECM_global(SizeIdx, SpeedIdx, FanIdx) = DecP(Fld(FanIdx + 19))
                    m3h_CRSL_ECM(SizeIdx, SpeedIdx, FanIdx) = DecP(Fld(FanIdx + 28))
                Next FanIdx
            Next SpeedIdx
            ' One row is skipped after each size's speed rows.
            RowPos += 1

        Next SizeIdx

    End Sub

    ''' <summary>
    ''' Reads the family 25 coil blocks, continuing from the RowPos the caller left instead of
    ''' resetting it, and sets Coil_Idx_For_Airflow for each block.
    ''' </summary>
    Private Sub Read_MTL_ECM_data()
        Dim NumOfSizes As Short
        FanTyp = 25
        NumOfSizes = NumModel(FanTyp)

        FLDShift = 1
        RowPos += 5

        CoilIdx = 1
        Coil_Idx_For_Airflow = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1
        For SizeIdx = 1 To NumOfSizes
            READ_BATTERIE_MTL_MTLECM_2_tubi()
        Next 'SizeIdx

        CoilIdx = 4
        Coil_Idx_For_Airflow = 2
        CoilClassInXLS(FanTyp, CoilIdx) = 2
        For SizeIdx = 1 To NumOfSizes
            READ_BATTERIE_MTL_MTLECM_2_tubi()
        Next 'SizeIdx

        Coil_Idx_For_Airflow = 3
        RowPos += 4
        FLDShift = 2
        For SizeIdx = 1 To NumOfSizes
            GetTxtLin5XLS()
            CoilIdx = 2
            CoilClassInXLS(FanTyp, CoilIdx) = 1
            READ_BATTERIE_MTL_MTLECM_4_tubi_Freddo()

            CoilIdx = 3
            CoilClassInXLS(FanTyp, CoilIdx) = 3
            READ_BATTERIE_MT67_4_tubi_Caldo()
        Next SizeIdx

        Coil_Idx_For_Airflow = 5
        For SizeIdx = 1 To NumOfSizes
            GetTxtLin5XLS()
            CoilIdx = 5
            CoilClassInXLS(FanTyp, CoilIdx) = 2
            READ_BATTERIE_MTL_MTLECM_4_tubi_Freddo()

            CoilIdx = 3
            CoilClassInXLS(FanTyp, CoilIdx) = 3
            READ_BATTERIE_MT67_4_tubi_Caldo()
        Next SizeIdx

        Coil_Idx_For_Airflow = 6
        For SizeIdx = 1 To NumOfSizes
            GetTxtLin5XLS()
            ' The row is fetched for every size so RowPos stays aligned, but only sizes 1 to 5
            ' store this block.
            If SizeIdx <= 5 Then
                CoilIdx = 5
                CoilClassInXLS(FanTyp, CoilIdx) = 2
                READ_BATTERIE_MTL_MTLECM_4_tubi_Freddo()

                CoilIdx = 6
                CoilClassInXLS(FanTyp, CoilIdx) = 4
                READ_BATTERIE_MT67_4_tubi_Caldo()
            End If
        Next SizeIdx

        'RIGA VUOTA
        RowPos += 2
        '           DIMENSIONI
        For SizeIdx = 1 To NumOfSizes
            GetTxtLin5XLS()
            ' Dimensions from columns 19 to 21 are stored only when IsUser("MELREMEX") holds, but
            ' the row is read either way.
            If IsUser("MELREMEX") Then
                FC(FanTyp).SZ(SizeIdx).DIMENSION = Fld(19) & " x " & Fld(20) & " x " & Fld(21)
            End If
        Next SizeIdx

        'riga vuota
        RowPos += 4
        '           RUMOROSITA 
        For SizeIdx = 1 To NumOfSizes
            ' Each size takes two rows: the first fills NoiseRating and the second NoiseCriteria
            ' for speeds 1 to 5, from columns 1 to 5.
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 5
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating = DecP(Fld(SpeedIdx))
            Next SpeedIdx

            GetTxtLin5XLS()
            For SpeedIdx = 1 To 5
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria = DecP(Fld(SpeedIdx))
            Next SpeedIdx

        Next SizeIdx

    End Sub

    ''' <summary>
    ''' Reads 17 speed rows per size, each with four groups of 13 columns: airflow from 1 to 13, in
    ''' from 14 to 26, out from 27 to 39 and global from 40 to 52. One row is skipped after each
    ''' size.
    ''' </summary>
    Private Sub Read_MTL_ECM_DBA_M3H()
        Dim NumOfSizes As Integer
        Dim NumOfSpeeds As Integer
        Dim NumOfFans As Integer
        Dim FanIdx As Short

        RowPos = 0
        NumOfSizes = NumModel(25)

        FLDShift = 0
        NumOfSpeeds = 17
        NumOfFans = 13

        For SizeIdx = 1 To NumOfSizes
            For SpeedIdx = 1 To NumOfSpeeds
                GetTxtLin5XLS()
                For FanIdx = 0 To NumOfFans - 1
                    ' For FanIdx 12 the four tables take columns 13, 26, 39 and 52.
                    m3h_MTL_ECM(SizeIdx, SpeedIdx, FanIdx) = DecP(Fld(FanIdx + 1))
                    dBA_MTL_ECM_in(SizeIdx, SpeedIdx, FanIdx) = DecP(Fld(FanIdx + 1 + NumOfFans))
                    dBA_MTL_ECM_out(SizeIdx, SpeedIdx, FanIdx) = DecP(Fld(FanIdx + 1 + NumOfFans * 2))
                    dBA_MTL_ECM_global(SizeIdx, SpeedIdx, FanIdx) = DecP(Fld(FanIdx + 1 + NumOfFans * 3))
                Next FanIdx
            Next SpeedIdx
            RowPos += 1
        Next SizeIdx

    End Sub

    ''' <summary>
    ''' Works like the family 24 reader, but the whole size-by-size layout repeats for four
    ''' external-pressure blocks, so each table gets a leading block index; the speed mappings are
    ''' built here as well.
    ''' </summary>
    Private Sub Read_MTL_ECM_WATT_Pascal()
        Dim NumOfSpeeds As Integer
        Dim NumOfSizes As Integer
        Dim iNumExtPress As Integer
        Dim NumOfVoltRows As Integer
        Dim iExtPress As Integer
        Dim iRow As Integer


        For i = 0 To 12
            ' Thirteen pressures, 0 to 120 in tens, the same count as the 13 column groups in the
            ' noise and airflow table.
            FC(25).ExtPress(i) = (i) * 10
        Next

        iNumExtPress = 4
        NumOfSizes = NumModel(25)

        MTL_ECM_FullNumOfSpeeds = UBound(MTL_ECM_VOLT)
        ReDim MTL_ECM_AirFlow(MTL_ECM_FullNumOfSpeeds)
        ReDim MTL_ECM_Motor_W(MTL_ECM_FullNumOfSpeeds)
        NumOfSpeeds = MTL_ECM_FullNumOfSpeeds

        Dim Standard_speed5() As Single = {1, 3, 5, 7.5, 10}
        Dim SpeedIntervall As Single

        MTL_ECM_MaxNumOfSpeeds = 5
        'SPEED 5
        For SpeedIdx = 1 To 5
            SpeedIntervall = Standard_speed5(5 - SpeedIdx)
            MTL_ECM_standard_speed5(SpeedIdx) = Array.IndexOf(MTL_ECM_VOLT, SpeedIntervall)
        Next SpeedIdx


        'SPEED 10
        For SpeedIntervall = 1 To 10
            MTL_ECM_standard_speed10(11 - SpeedIntervall) = Array.IndexOf(MTL_ECM_VOLT, SpeedIntervall)
        Next SpeedIntervall

        'SPEED 3
        Dim SizeSpeeds(,) As Single = {{4.5, 7, 9}, {4, 6, 8}, {4.5, 6.5, 8}, {5.5, 7.5, 10}, {3, 5, 7}}

        For SizeIdx = 1 To NumOfSizes
            For SpeedIdx = 1 To 3
                ' Row SizeIdx-1 supplies that size's voltages; for size 1, speed 1 reads 9, speed
                ' 2 reads 7 and speed 3 reads 4.5.
                SpeedIntervall = SizeSpeeds(SizeIdx - 1, 3 - SpeedIdx)
                MTL_ECM_standard_speed3(SizeIdx, SpeedIdx) = Array.IndexOf(MTL_ECM_VOLT, SpeedIntervall)
            Next SpeedIdx
        Next SizeIdx

        NumOfVoltRows = XLS_tb(0).GetUpperBound(0)
        RowPos = 0

        ReDim MTL_ECM_m3h(iNumExtPress - 1, NumOfVoltRows, NumOfSizes - 1)
        ReDim MTL_ECM_Pascal(iNumExtPress - 1, NumOfVoltRows, NumOfSpeeds - 1, NumOfSizes - 1)
        ReDim MTL_ECM_Watt(iNumExtPress - 1, NumOfVoltRows, NumOfSpeeds - 1, NumOfSizes - 1)
        ReDim MTL_ECM_max_col(iNumExtPress - 1, NumOfSizes - 1)

        For iExtPress = 0 To iNumExtPress - 1
            For SizeIdx = 0 To NumOfSizes - 1
                For iRow = 0 To NumOfVoltRows
                    MTL_ECM_m3h(iExtPress, iRow, SizeIdx) = ValFromField(iRow)
                Next

                For SpeedIdx = 0 To NumOfSpeeds - 1
                    RowPos += 1
                    For iRow = 0 To NumOfVoltRows
                        MTL_ECM_Pascal(iExtPress, iRow, SpeedIdx, SizeIdx) = ValFromField(iRow)
                    Next
                Next 'SpeedIdx

                For SpeedIdx = 0 To NumOfSpeeds - 1
                    RowPos += 1
                    For iRow = 0 To NumOfVoltRows
                        MTL_ECM_Watt(iExtPress, iRow, SpeedIdx, SizeIdx) = ValFromField(iRow)
                    Next
                Next
                ' Two rows are skipped after each size, so with N speeds a size block spans 2N+2
                ' rows.
                RowPos += 2
            Next 'SizeIdx

            For SizeIdx = 0 To NumOfSizes - 1
                MTL_ECM_max_col(iExtPress, SizeIdx) = NumOfVoltRows
                For iRow = 0 To NumOfVoltRows
                    If MTL_ECM_m3h(iExtPress, iRow, SizeIdx) <= 0.01 Then
                        MTL_ECM_max_col(iExtPress, SizeIdx) = iRow
                        Exit For
                    End If
                Next iRow
            Next SizeIdx
            ' One more row separates each pressure block from the next, after max_col has been
            ' worked out for the block just read.
            RowPos += 1
        Next 'iExtPress
    End Sub

    ''' <summary>
    ''' Builds a key-to-price-text lookup from columns 0 and 1 of every row, starting at row 0; the
    ''' first row for a key wins, and later duplicates are only counted. RowPos is the loop
    ''' variable, so it ends one past the last row.
    ''' </summary>
    Private Sub Read_SorteList_PRICES()
        Try

            Dim DublicateKey As Integer = 0
            Dim ModelKEY As String
            Dim PriceValue As String

            For RowPos = 0 To XLS_tb.GetUpperBound(0)
                ModelKEY = XLS_tb(RowPos)(0)
                If SorteList_PRICES.ContainsKey(ModelKEY) = False Then
                    PriceValue = XLS_tb(RowPos)(1)
                    SorteList_PRICES.Add(ModelKEY, PriceValue)
                Else
                    DublicateKey += 1
                End If
            Next RowPos

        Catch ex As Exception
            ' A failure stops the load at that row and keeps the entries already added; it also
            ' sets error code 51 before showing the exception text.
            FANCOIL_SELECTION_ERROR_CODE = 51
            DoMsgBox(ex.ToString, 30000)
        End Try
    End Sub


    ''' <summary>
    ''' Fills the FAIR_SK price, model, description and part-code tables and an accessory-use table,
    ''' each indexed by six codes taken from one row's cells.
    ''' </summary>
    Public Sub READ_FAIR_SK_MODELS()
        Dim TESTO1 As String = "COMMENT LINE"
        Dim Testo2 As String = "ACCESSORY CODE"

        ' Col_Idx_Base1 gives a 1-based column number, so subtracting 1 gives the 0-based index
        ' used with XLS_tb rows. Column F serves both as the marker column and as the source of
        ' POW.
        Dim COLID_CONTINUOUS_FIELD As Integer = Col_Idx_Base1("F") - 1
        Dim COLID_MODEL_POWER_SUPPLY As Integer = Col_Idx_Base1("A") - 1
        Dim COLID_MODEL_VOLTAGE As Integer = Col_Idx_Base1("C") - 1
        Dim COLID_MODEL_POWER As Integer = Col_Idx_Base1("C") - 1
        Dim COLID_MODEL_DESCR As Integer = Col_Idx_Base1("E") - 1

        Dim COLID_VENT_NOM_CFM As Integer = Col_Idx_Base1("F") - 1
        Dim COLID_VENT_NOM_HP As Integer = Col_Idx_Base1("G") - 1
        Dim COLID_VENT_NOM_SPEED As Integer = Col_Idx_Base1("H") - 1
        Dim COLID_COOLING_CFM As Integer = Col_Idx_Base1("I") - 1
        Dim COLID_COOLING_ROWS As Integer = Col_Idx_Base1("J") - 1
        Dim COLID_HEATING_ELE_HFF As Integer = Col_Idx_Base1("K") - 1
        Dim COLID_HEATING_OUT As Integer = Col_Idx_Base1("L") - 1
        ' Accessory data spans columns L to CV, indexes 11 to 99, so k runs from 0 to 88, which is
        ' 89 entries.
        Dim COLID_PREFIX_ACCESSORIES As Integer = Col_Idx_Base1("CV") - 1

        Dim MODEL_PARTCODE As String = ""
        Dim MODEL_KEY As String = ""
        Dim MODEL_DESCR As String = ""
        Dim MODEL_PRICE As Single
        Dim POW As Integer
        Dim VOLT As Integer
        Dim NV As Integer
        Dim CF As Integer
        Dim HO As String = "" 'meglio inizializzare
        Dim VE As String = "" 'meglio inizializzare

        Dim FirstRowFordData As Integer = 2
        Dim CampoCOMMON_PARTIAL_CODE As String
        Dim NLastRow As Integer = XLS_tb.GetUpperBound(0)

        ' The bounds fix the valid codes: POW 0 to 2, NV 0 to 6, CF 0 to 2, VOLT 0 to 1, VE 0 to 2
        ' and HO 0 to 1.
        ReDim FAIR_SK_ACCESSORIES_USE_TABLE(2, 6, 2, 1, 2, 1, COLID_PREFIX_ACCESSORIES - COLID_HEATING_OUT)

        ' The first two rows are headers. Each "ACCESSORY CODE" row replaces the code list, so the
        ' last one wins. "COMMENT LINE" rows and rows without a rows value, blank ones included,
        ' are skipped; every other row is stored as a model.
        For iRow As Integer = FirstRowFordData To NLastRow
            CampoCOMMON_PARTIAL_CODE = Trim(XLS_tb(iRow)(COLID_CONTINUOUS_FIELD))
            If CampoCOMMON_PARTIAL_CODE = Testo2 Then
                ReDim FAIR_SK_ACCESSORY_CODES(COLID_PREFIX_ACCESSORIES - COLID_HEATING_OUT)
                For k As Short = 0 To COLID_PREFIX_ACCESSORIES - COLID_HEATING_OUT
                    ' Val returns 0 for text that doesn't start with a number, so non-numeric
                    ' cells store 0.
                    FAIR_SK_ACCESSORY_CODES(k) = CInt(Val(XLS_tb(iRow)(k + COLID_HEATING_OUT)))
                Next
            Else
                If CampoCOMMON_PARTIAL_CODE = TESTO1 Then Continue For 'GIà COME COMMENT

                ' Going by the code, the part code comes from column A, both the key and the
                ' description from column C, and the price from column E.
                MODEL_PARTCODE = Trim(XLS_tb(iRow)(COLID_MODEL_POWER_SUPPLY))
                MODEL_KEY = Trim(XLS_tb(iRow)(COLID_MODEL_VOLTAGE))
                MODEL_DESCR = Trim(XLS_tb(iRow)(COLID_MODEL_POWER))

                MODEL_PRICE = Val(Trim(XLS_tb(iRow)(COLID_MODEL_DESCR)))

                ' Under Option Compare Text these matches are case-insensitive, so "2P" counts as
                ' "2p"; any other value, blank included, gives 2.
                Select Case Trim(XLS_tb(iRow)(COLID_VENT_NOM_CFM))
                    Case "2p"
                        POW = 0
                    Case "2pE"
                        POW = 1
                    Case Else
                        POW = 2
                End Select

                ' VOLT is 0 when column G holds "S" and 1 otherwise.
                VOLT = CInt(IIf(Trim(XLS_tb(iRow)(COLID_VENT_NOM_HP)) = "S", 0, 1))

                NV = Val(Trim(XLS_tb(iRow)(COLID_COOLING_CFM)))

                ' A rows value of 1 to 3 gives index 0 to 2; an empty cell gives -1, and the
                ' row is skipped.
                CF = Val(Trim(XLS_tb(iRow)(COLID_COOLING_ROWS))) - 1
                If CF < 0 Then Continue For

                ' HO and VE are held as the strings "0", "1" or "2" and are converted to integers
                ' when used as array indices below.
                HO = CStr(IIf(Trim(XLS_tb(iRow)(COLID_HEATING_ELE_HFF)) = "E", 0, 1))

                Select Case Trim(XLS_tb(iRow)(COLID_VENT_NOM_SPEED))
                    Case "SR"
                        VE = CStr(0)
                    Case "MB"
                        VE = CStr(1)
                    Case Else
                        VE = CStr(2)
                End Select

                ' A later row with the same six codes overwrites the earlier one in all five
                ' tables.
                FAIR_SK_PRICES(POW, NV, CF, VOLT, VE, HO) = MODEL_PRICE

                FAIR_SK_MODELS(POW, NV, CF, VOLT, VE, HO) = MODEL_KEY

                FAIR_SK_MODELDESCR(POW, NV, CF, VOLT, VE, HO) = MODEL_DESCR

                FAIR_SK_PART_CODES(POW, NV, CF, VOLT, VE, HO) = MODEL_PARTCODE

                For k As Short = 0 To COLID_PREFIX_ACCESSORIES - COLID_HEATING_OUT
                    FAIR_SK_ACCESSORIES_USE_TABLE(POW, NV, CF, VOLT, VE, HO, k) = CInt(Val(XLS_tb(iRow)(k + COLID_HEATING_OUT)))
                Next
            End If
        Next
    End Sub

End Module
