' Reads fan-coil catalogue tables from a loaded spreadsheet, XLS_tb, which is an array of rows
' where each row is an array of fields. The data goes into module-level structures: per fan type,
' size and speed it holds air flows, dB(A), motor watts, noise indices and external-pressure
' factors, plus separate dB(A) grids for several series. Every reader moves through rows with the
' shared cursor RowPos. Most readers use GetTxtLin5XLS, which copies the current row into Fld
' shifted by FLDShift and then advances the cursor. So each reader must set RowPos and FLDShift
' before reading, and the RowPos increments between blocks skip heading rows. Block order must
' match the sheet exactly, because one missing or extra row moves every later value.
Option Strict Off
Option Explicit On

Imports System.Math

Partial Module WTAB_DATITEC2

    ''' <summary>
    ''' Fills fan type 3 for NumModel(3) sizes and 3 speeds, all on coil index 1. The sheet order is
    ''' one coil row per size, then blocks of dB(A), motor watts, real air flow and rated air flow,
    ''' each with one row per size after skipped heading rows.
    ''' </summary>
    Private Sub ReadCRRdata()
        Dim LastModelIndex As Short
        FLDShift = 1 ' serve per incremento sugli indici dell EH.row array popolato da GetTxtLin5XLS
        ' RowPos continues from wherever the caller left it; the first 4 rows here are headings.
        RowPos = RowPos + 4
        FanTyp = 3  'radiali
        LastModelIndex = NumModel(FanTyp)
        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1
        ' SizeIdx, CoilIdx and FanTyp are not local, so the coil reader runs with them set to the
        ' current size, coil 1 and type 3.
        For SizeIdx = 1 To LastModelIndex
            READ_BATTERIE_CRS_CCN_CRT_SKJ_2_tubi()
        Next
        RowPos = RowPos + 3

        CoilIdx = 1
        For SizeIdx = 1 To LastModelIndex
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                ' Speeds are stored right to left: speed 1 takes Fld(4) and speed 3 takes Fld(2),
                ' which with a shift of 1 means columns 4 down to 2.
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(5 - SpeedIdx))
            Next


        Next


        RowPos = RowPos + 1

        For SizeIdx = 1 To LastModelIndex
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(5 - SpeedIdx))
            Next

        Next
        RowPos = RowPos + 1
        CoilIdx = 1
        For SizeIdx = 1 To LastModelIndex
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                ' Air flows run left to right instead: speed 1 takes Fld(2) and speed 3 takes
                ' Fld(4).
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(SpeedIdx + 1))
            Next

        Next

        RowPos = RowPos + 1
        CoilIdx = 1
        For SizeIdx = 1 To LastModelIndex
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 3
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(SpeedIdx + 1))
            Next

        Next

    End Sub

    ''' <summary>
    ''' Fills fan type 4 for a fixed 4 sizes, 5 speeds and six coil slots. The sheet order is 2-pipe
    ''' rows for slots 1 and 4, then 4-pipe rows that each feed a cold and a hot slot (2/3 and 5/6).
    ''' After those come dB(A), watts and both air flows for slot 1, then noise rating/criteria
    ''' pairs and the external-pressure table.
    ''' </summary>
    Private Sub ReadCRSdata()


        Dim LastModelIndex As Short
        Dim c As Short

        LastModelIndex = 4 ' cuando la part externa CRS
        FLDShift = 1 ' serve per incremento sugli indci dell EH.row array popolato da GetTxtLin5XLS

        RowPos = RowPos + 4

        FanTyp = 4  'assiali a traverse
        CoilIdx = 1 'max 6 change also batt CRS
        ' CoilClassInXLS gives each slot of this fan type a coil class: slots 1, 2 and 5 get 1,
        ' slot 4 gets 2, slot 3 gets 3 and slot 6 gets 4.
        CoilClassInXLS(FanTyp, CoilIdx) = 1
        For SizeIdx = 1 To LastModelIndex
            READ_BATTERIE_CRS_CCN_2_tubi()
        Next
        FLDShift = 1 ' serve per incremento sugli indci dell EH.row array popolato da GetTxtLin5XLS
        RowPos = RowPos + 1
        CoilIdx = 4 'change also batt CRS
        CoilClassInXLS(FanTyp, CoilIdx) = 2
        For SizeIdx = 1 To LastModelIndex
            READ_BATTERIE_CRS_CCN_2_tubi()
        Next
        RowPos = RowPos + 4

        ' With a shift of 2, Fld(1) holds column 2, so the first two columns of each row are never
        ' read.
        FLDShift = 2 ' serve per incremento sugli indci dell EH.row array popolato da GetTxtLin5XLS
        CoilClassInXLS(FanTyp, 2) = 1
        CoilClassInXLS(FanTyp, 3) = 3
        For SizeIdx = 1 To LastModelIndex
            ' Each row is fetched once per size, and then both the cold and hot readers run on the
            ' same Fld contents, with CoilIdx switched between the calls.
            GetTxtLin5XLS()
            CoilIdx = 2
            READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Freddo()
            CoilIdx = 3
            READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Caldo()

        Next
        RowPos = RowPos + 1
        CoilClassInXLS(FanTyp, 5) = 1
        CoilClassInXLS(FanTyp, 6) = 4
        For SizeIdx = 1 To LastModelIndex
            GetTxtLin5XLS()
            CoilIdx = 5
            READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Freddo()
            CoilIdx = 6
            READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Caldo()
        Next


        FLDShift = 2 ' serve per incremento sugli indci dell EH.row array popolato da GetTxtLin5XLS
        RowPos = RowPos + 3
        CoilIdx = 1
        For SizeIdx = 1 To LastModelIndex
            GetTxtLin5XLS()
            c = 1
            ' Sound and power columns list the highest speed first: c counts up while SpeedIdx
            ' counts down, so Fld(1) goes to speed 5 and Fld(5) goes to speed 1.
            For SpeedIdx = 5 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(c))
                c = c + 1
            Next
        Next


        RowPos = RowPos + 1

        For SizeIdx = 1 To LastModelIndex
            GetTxtLin5XLS()
            c = 1
            For SpeedIdx = 5 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(c))
                c = c + 1
            Next

        Next
        RowPos = RowPos + 1
        For SizeIdx = 1 To LastModelIndex
            GetTxtLin5XLS()
            c = 1
            ' Air-flow columns list the lowest speed first: Fld(1) goes to speed 1.
            For SpeedIdx = 1 To 5
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(c))
                c = c + 1
            Next

        Next

        RowPos = RowPos + 1

        For SizeIdx = 1 To LastModelIndex
            GetTxtLin5XLS()
            c = 1
            For SpeedIdx = 1 To 5
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(c))
                c = c + 1
            Next
            ' Fields 8, 9 and 10 are joined with " x " separators, and the same text is also
            ' copied to fan type 9.
            FC(FanTyp).SZ(SizeIdx).DIMENSION = Fld(8) + " x " + Fld(9) + " x " + Fld(10)
            FC(9).SZ(SizeIdx).DIMENSION = FC(FanTyp).SZ(SizeIdx).DIMENSION ' ad hoc per rimpiazzare centrif ID=9 leggendo poi dim nel label

        Next


        ' Only slot 1 was read from the sheet for sound and air flow, so slots 2 to 6 reuse those
        ' values and this loop must come after those reads; MotorW and the noise indices have no
        ' coil index and need no copy.
        For CoilIdx = 2 To 6  ' 2 to "Standard Coils" defined = 1         
            For SizeIdx = 1 To LastModelIndex
                For SpeedIdx = 1 To 5
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(1)

                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(1)
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(1)
                Next
            Next

        Next
        RowPos = RowPos + 2

        For SizeIdx = 1 To LastModelIndex
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 5
                ' Noise columns also list the highest speed first: speed 1 takes Fld(5) and speed
                ' 5 takes Fld(1).
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating = DecP(Fld(6 - SpeedIdx))
            Next
            'NOISE COMFORT CONTINUOS (CRITERIA)
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 5
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria = DecP(Fld(6 - SpeedIdx))
            Next
        Next

        RowPos = RowPos + 3

        ' This header row of the pressure table holds eight external pressures in Fld(2..9),
        ' stored as ExtPress(1..8).
        GetTxtLin5XLS()
        Dim kk As Short
        For kk = 1 To 8
            FC(FanTyp).ExtPress(kk) = DecP(Fld(kk + 1))
        Next
        For SizeIdx = 1 To LastModelIndex

            For SpeedIdx = 1 To 5

                ' There is one row per size and speed, so 4 sizes give 20 rows.
                GetTxtLin5XLS()
                For kk = 0 To 8
                    ' Each value is divided by Fld(1) of the same row, so index 0 is the ratio of
                    ' the first column to itself; for example, a row of 500, 450, 400 gives 1,
                    ' 0.9, 0.8.
                    FattPressEst_CRS_OnMaxM3h(kk, SpeedIdx, SizeIdx) = DecP(Fld(kk + 1)) / DecP(Fld(1))
                Next
            Next
        Next

        ' Maps three speeds onto the five-speed index: sizes 1 to 3 use speeds 4, 3 and 2, and
        ' size 4 uses 3, 2 and 1.
        For SizeIdx = 1 To LastModelIndex
            For SpeedIdx = 1 To 3
                If SizeIdx = 4 Then
                    CRS_standard_speed(SizeIdx, SpeedIdx) = 4 - SpeedIdx
                Else
                    CRS_standard_speed(SizeIdx, SpeedIdx) = 5 - SpeedIdx
                End If
            Next

        Next

    End Sub

    ''' <summary>
    ''' Reads 7 sizes by 5 speeds of dB(A) against 18 external pressures. RowPos starts at 1, so row
    ''' 0 is never read.
    ''' </summary>
    Private Sub Read_MTO_DBA()

        Dim LastModelIndex As Short

        RowPos = 1
        LastModelIndex = 7 ', che in excel vanno da 7 a 13

        ' A shift of 0 makes Fld(1) column 0, so Fld(Ii + 1) is column Ii.
        FLDShift = 0 ' serve per incremento sugli indci dell EH.row array popolato da GetTxtLin5XLS

        GetTxtLin5XLS()
        Dim Ii As Short
        For Ii = 0 To 17
            dBA_MTO_EXT_PRESS(Ii) = CShort(DecP(Fld(Ii + 1)))
        Next


        For SizeIdx = 1 To LastModelIndex
            For SpeedIdx = 1 To 5
                GetTxtLin5XLS()
                For Ii = 0 To 17
                    ' Each of the 35 data rows holds three groups of 18 columns: columns 0–17 are
                    ' out, 18–35 are in and 36–53 are global. CShort rounds each value to a whole
                    ' number and raises an error outside the Short range.
                    dBA_MTO_out(SizeIdx, SpeedIdx, Ii) = CShort(DecP(Fld(Ii + 1)))
                    dBA_MTO_in(SizeIdx, SpeedIdx, Ii) = CShort(DecP(Fld(Ii + 19)))
                    dBA_MTO_global(SizeIdx, SpeedIdx, Ii) = CShort(DecP(Fld(Ii + 37)))
                Next

            Next

        Next

    End Sub

    ''' <summary>
    ''' Same pattern for 3 sizes, 19 speeds and 12 pressures: one header row, then 57 data rows.
    ''' Values here keep their fractions because no CShort is applied.
    ''' </summary>
    Private Sub Read_CRS_ECM_DBA()

        Dim LastModelIndex As Short

        RowPos = 1
        LastModelIndex = 3

        FLDShift = 0 ' serve per incremento sugli indci dell EH.row array popolato da GetTxtLin5XLS
        Dim ii As Short
        GetTxtLin5XLS()

        'ITEM	EXT PRESS	6	8	10 12 15	18	 20	23	25	28	30	

        For ii = 0 To 11
            dBA_CRS_ECM_EXT_PRESS(ii) = CShort(DecP(Fld(ii + 1)))
        Next
        For SizeIdx = 1 To LastModelIndex
            For SpeedIdx = 1 To 19
                GetTxtLin5XLS()
                For ii = 0 To 11

                    ' The groups are columns 0–11 for out, 12–23 for in and 24–35 for global.
                    dBA_CRS_ECM_out(SizeIdx, SpeedIdx, ii) = DecP(Fld(ii + 1))
                    dBA_CRS_ECM_in(SizeIdx, SpeedIdx, ii) = DecP(Fld(ii + 13))
                    dBA_CRS_ECM_global(SizeIdx, SpeedIdx, ii) = DecP(Fld(ii + 25))

                Next
            Next

        Next


        ' After 3 skipped rows, each size has two rows: rating first, then criteria.
        RowPos = RowPos + 3
        For SizeIdx = 1 To LastModelIndex
            GetTxtLin5XLS()
            For SpeedIdx = 19 To 1 Step -1
                ' The 19 speeds run right to left and start one column in: speed 19 takes Fld(2)
                ' and speed 1 takes Fld(20), so Fld(1) is not used.
                CRS_ECM_NoiseRating(SizeIdx, SpeedIdx) = DecP(Fld(21 - SpeedIdx))
            Next

            GetTxtLin5XLS()
            For SpeedIdx = 19 To 1 Step -1
                CRS_ECM_NoiseCriteria(SizeIdx, SpeedIdx) = DecP(Fld(21 - SpeedIdx))
            Next
        Next

    End Sub

    ''' <summary>
    ''' No header row is read here: 20 data rows (4 sizes by 5 speeds) start at row 1, with 9
    ''' columns per group (out 0–8, in 9–17, global 18–26), all rounded by CShort.
    ''' </summary>
    Private Sub Read_CRSO_DBA()

        Dim LastModelIndex As Short

        RowPos = 1
        LastModelIndex = 4

        FLDShift = 0 ' serve per incremento sugli indci dell EH.row array popolato da GetTxtLin5XLS
        Dim ii As Short
        For SizeIdx = 1 To LastModelIndex
            For SpeedIdx = 1 To 5
                GetTxtLin5XLS()

                '  'Item	80	100	125	140	150	180	200	225	250
                For ii = 0 To 8

                    dBA_CRSO_out(SizeIdx, SpeedIdx, ii) = CShort(DecP(Fld(ii + 1)))
                    dBA_CRSO_in(SizeIdx, SpeedIdx, ii) = CShort(DecP(Fld(ii + 10)))
                    dBA_CRSO_global(SizeIdx, SpeedIdx, ii) = CShort(DecP(Fld(ii + 19)))

                Next

            Next

        Next

    End Sub

    ''' <summary>
    ''' Copies the current row into Fld, where Fld(i) is column i − 1 + FLDShift; with a shift of 2,
    ''' Fld(1) is column 2. Fields past the end of the row become empty strings, so short rows fill
    ''' with blanks. The upper bound of Fld sets how many fields are filled. RowPos must be a valid
    ''' row index.
    ''' </summary>
    Private Sub GetTxtLin5XLS()

        Dim LastField As Integer
        Dim LastReadableField As Short

        Dim FieldIdx As Short
        Dim j1 As Short
        LastField = XLS_tb(RowPos).GetUpperBound(0)  ' altrimenti array riempito con a e b
        LastReadableField = Fld.GetUpperBound(0)

        For FieldIdx = 1 To LastReadableField
            Fld(FieldIdx) = ""
            j1 = FieldIdx - 1 + FLDShift
            If j1 > LastField Then
                Fld(FieldIdx) = ""  'aggiorna
            Else
                Fld(FieldIdx) = XLS_tb(RowPos)(j1) 'note: in the previous version it was with j, different DBK_CRR.xls format
            End If


        Next

        ' Advancing here lets callers read consecutive rows just by calling again; the readers'
        ' own RowPos increments only skip rows they do not fetch.
        RowPos = RowPos + 1
    End Sub


    ''' <summary>
    ''' Uses the module-level i, J, k and v: for sizes 1–5, speeds 1–3 and entries 1–11, it writes
    ''' the entry at fourth index J times v into fourth index k. J, k and v must be set before the
    ''' call, and i is overwritten.
    ''' </summary>
    Private Sub DoOne()
        For SizeIdx = 1 To 5
            For SpeedIdx = 1 To 3
                For i = 1 To 11
                    FattPressEstM3OnMaxM3hMT(i, SpeedIdx, SizeIdx, k) = FattPressEstM3OnMaxM3hMT(i, SpeedIdx, SizeIdx, J) * v
                Next i
            Next SpeedIdx
        Next SizeIdx

    End Sub


    ''' <summary>
    ''' Reads the given column of the current row directly, ignoring FLDShift and leaving RowPos
    ''' unchanged; Val takes the leading number, so "12abc" gives 12 and "abc" gives 0.
    ''' </summary>
    Private Function ValFromField(ByVal FieldIndex As Short) As Double
        ValFromField = Val(XLS_tb(RowPos)(FieldIndex))
    End Function

    ''' <summary>
    ''' Same direct access as ValFromField, returning the raw text.
    ''' </summary>
    Private Function StringFromField(ByVal FieldIndex As Short) As String
        StringFromField = XLS_tb(RowPos)(FieldIndex)
    End Function


    ''' <summary>
    ''' Same layout and steps as ReadCRSdata, but for fan type 23 with NumModel(23) sizes. Eight
    ''' heading rows are skipped first, the dimension text goes to fan type 24, and no
    ''' standard-speed map is built.
    ''' </summary>
    Private Sub Read_CRSL_data()

        Dim LastModelIndex As Short
        Dim c As Short

        LastModelIndex = NumModel(23)
        FLDShift = 1   'translate from unwanted field
        RowPos = RowPos + 8
        FanTyp = 23  'assiali a traverse con ECM
        Dim ID As Integer = 24
        CoilIdx = 1
        CoilClassInXLS(FanTyp, CoilIdx) = 1
        For SizeIdx = 1 To LastModelIndex
            READ_BATTERIE_CRS_CCN_2_tubi()
        Next
        FLDShift = 1 ' shift dovuta a campo non usato dopo Image
        RowPos = RowPos + 1

        CoilIdx = 4 'change also batt CRS

        CoilClassInXLS(FanTyp, CoilIdx) = 2
        For SizeIdx = 1 To LastModelIndex
            READ_BATTERIE_CRS_CCN_2_tubi()
        Next

        FLDShift = 2 ' serve per incremento sugli indci dell EH.row array popolato da GetTxtLin5XLS

        RowPos = RowPos + 4
        ' Same slot-to-class map as fan type 4: slots 2 and 5 get class 1, slot 3 gets 3 and slot
        ' 6 gets 4.
        CoilClassInXLS(FanTyp, 2) = 1 'aggiunta in posizine suggerita
        CoilClassInXLS(FanTyp, 3) = 3
        For SizeIdx = 1 To LastModelIndex
            GetTxtLin5XLS()
            CoilIdx = 2
            READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Freddo()
            CoilIdx = 3
            READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Caldo()
        Next
        RowPos = RowPos + 1
        CoilClassInXLS(FanTyp, 5) = 1 'aggiunta in posizine suggerita
        CoilClassInXLS(FanTyp, 6) = 4
        For SizeIdx = 1 To LastModelIndex
            GetTxtLin5XLS()
            CoilIdx = 5
            READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Freddo()
            CoilIdx = 6
            READ_BATTERIE_CRS_CCN_CRT_SKJ_4_tubi_Caldo()

        Next

        FLDShift = 2 ' serve per incremento sugli indci dell EH.row array popolato da GetTxtLin5XLS
        RowPos = RowPos + 3

        ' linea dbA 5 6 7 8 9
        CoilIdx = 1
        For SizeIdx = 1 To LastModelIndex
            GetTxtLin5XLS()
            c = 1
            For SpeedIdx = 5 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = DecP(Fld(c))
                c = c + 1
            Next
        Next
        'linea potenza elettrica
        RowPos = RowPos + 1
        For SizeIdx = 1 To LastModelIndex
            GetTxtLin5XLS()
            c = 1
            For SpeedIdx = 5 To 1 Step -1
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).MotorW = DecP(Fld(c))
                c = c + 1
            Next
        Next
        ' linea portata m3 / m3h free coil
        RowPos = RowPos + 1
        For SizeIdx = 1 To LastModelIndex
            GetTxtLin5XLS()

            c = 1
            For SpeedIdx = 1 To 5
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = DecP(Fld(c))
                c = c + 1
            Next
        Next
        ' linea portata m3 / m3h riferita a condizioni std EN 1397
        RowPos = RowPos + 1
        For SizeIdx = 1 To LastModelIndex
            GetTxtLin5XLS()
            c = 1
            For SpeedIdx = 1 To 5
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = DecP(Fld(c))
                c = c + 1
            Next
            ' Fields 8 to 10 are joined with " x " and copied to fan type ID, which is 24.
            FC(FanTyp).SZ(SizeIdx).DIMENSION = Fld(8) + " x " + Fld(9) + " x " + Fld(10)
            FC(ID).SZ(SizeIdx).DIMENSION = FC(FanTyp).SZ(SizeIdx).DIMENSION

        Next

        ' Copies slot 1 sound and air flow to slots 2–6, so it must run after the slot 1 reads
        ' above.
        For CoilIdx = 2 To 6
            'batt ncalda e raffred e piastr

            For SizeIdx = 1 To LastModelIndex
                For SpeedIdx = 1 To 5
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).dBa(1)

                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlowReal(1)
                    FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(CoilIdx) = FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).AirFlow(1)
                Next
            Next

        Next
        RowPos = RowPos + 2

        For SizeIdx = 1 To LastModelIndex
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 5
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseRating = DecP(Fld(6 - SpeedIdx))
            Next
            'NOISE COMFORT CONTINUOS (CRITERIA)
            GetTxtLin5XLS()
            For SpeedIdx = 1 To 5
                FC(FanTyp).SZ(SizeIdx).SP(SpeedIdx).NoiseCriteria = DecP(Fld(6 - SpeedIdx))
            Next
        Next

        RowPos = RowPos + 3

        GetTxtLin5XLS()
        For c = 1 To 8
            FC(FanTyp).ExtPress(c) = DecP(Fld(c + 1))
        Next
        For SizeIdx = 1 To LastModelIndex
            For SpeedIdx = 1 To 5
                GetTxtLin5XLS()
                For c = 0 To 8
                    ' Same ratio to the row's first column as for type 4: 500, 450, 400 gives 1,
                    ' 0.9, 0.8.
                    FattPressEst_CRSL_OnMaxM3h(c, SpeedIdx, SizeIdx) = DecP(Fld(c + 1)) / DecP(Fld(1))
                Next
            Next

        Next

    End Sub

    ''' <summary>
    ''' Reads per-size blocks of 11 rows starting at row 0: one air-flow row, 5 Pascal rows and 5
    ''' watt rows, so size s starts at row 11 × s. Columns are read directly, and all arrays are
    ''' zero-based.
    ''' </summary>
    Private Sub Read_CRSL_WATT_Pascal()

        Dim nField As Integer
        Dim LastModelIndex As Integer
        Dim SpeedCount As Integer
        Dim col As Integer

        SpeedCount = 5
        LastModelIndex = NumModel(23)


        ' UBound e' il numero dell ultimo elemento dell'array , limite superiore ( Lbound e' Base sup 0 )
        nField = XLS_tb(0).GetUpperBound(0)

        ' The column count comes from row 0 only, so every later row needs at least that many
        ' columns or ValFromField fails.
        RowPos = 0
        ' ReDim without Preserve clears any earlier contents and sizes the arrays from nField and
        ' NumModel(23).
        ReDim CRSL_m3h(nField, LastModelIndex - 1)
        ReDim CRSL_Pascal(nField, SpeedCount - 1, LastModelIndex - 1)
        ReDim CRSL_Watt(nField, SpeedCount - 1, LastModelIndex - 1)
        ReDim CRSL_max_col(LastModelIndex - 1)

        For SizeIdx = 0 To LastModelIndex - 1
            Dim max_col As Integer = nField

            ' Only the seventh size (index 6) reads the last column in its Pascal and watt rows;
            ' the others stop one column earlier, leave that cell at 0 and record the bound in
            ' CRSL_max_col.
            If SizeIdx = 6 Then
                CRSL_max_col(SizeIdx) = max_col
            Else
                CRSL_max_col(SizeIdx) = max_col - 1
            End If
            max_col = CRSL_max_col(SizeIdx)


            ' lettura aria m3h
            For col = 0 To nField
                ' The air-flow row always reads every column through nField, whatever max_col is.
                CRSL_m3h(col, SizeIdx) = ValFromField(col)
            Next
            ' letture da 5 righe dati dB(A) in pascal
            For SpeedIdx = 0 To SpeedCount - 1
                ' The increment comes before the read, so the first Pascal row is the one right
                ' after the air-flow row.
                RowPos = RowPos + 1
                For col = 0 To max_col
                    CRSL_Pascal(col, SpeedIdx, SizeIdx) = ValFromField(col)
                Next col
            Next SpeedIdx
            ' letture da 5 righe dati W elettrici
            For SpeedIdx = 0 To SpeedCount - 1
                RowPos = RowPos + 1
                For col = 0 To max_col
                    CRSL_Watt(col, SpeedIdx, SizeIdx) = ValFromField(col)
                Next col
            Next SpeedIdx

            ' This moves from the last watt row to the next size's air-flow row: size 0 uses rows
            ' 0–10 and size 1 starts at row 11.
            RowPos = RowPos + 1
        Next SizeIdx


    End Sub

End Module
