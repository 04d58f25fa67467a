' Loads a price list, held as rows of text fields returned by WORK_BOOK(13), into the shared Exec,
' CVP and CFF tables, after setting per-user execution codes and suffixes. ReadPriceTable drives
' the load: it sets the module fields SerIdx, ExecIdx, modelIdx, Coil, Sizes and Coil1..Coil4,
' then calls OneGrup, OneLin and CopyPrecGrup, which read those fields instead of taking
' parameters. RowPos is the one cursor into the sheet; each OneLin call and each explicit skip
' moves it forward one row. The call sequence must therefore match the sheet's row layout exactly,
' and one extra or missing row shifts every later series. Option Compare Text makes the InStr
' tests on row text case-insensitive.
Option Compare Text

Module WTAB_LISTINO2

    Private FanTyp As Short
    Private SizeIdx As Short
    Private CoilIdx As Short
    Private SerIdx As Short

    Private XLS_tb As String()()
    ''' <summary>
    ''' Current sheet row. Every reader uses it through StringFromField and ValFromField, and only
    ''' increments move it, so the reading order is the layout contract.
    ''' </summary>
    Private RowPos As Short
    Private RowText As String
    ''' <summary>
    ''' Coil1..Coil2 and Coil3..Coil4 are the two coil ranges that OneGrup reads and CopyPrecGrup
    ''' copies.
    ''' </summary>
    Private Coil, Coil1, Coil2, Coil3, Coil4 As Short
    Private Sizes As Short

    ''' <summary>
    ''' When False, OneLin only advances RowPos, so rows are still counted but nothing is stored.
    ''' </summary>
    Private TakeData As Boolean
    Private ExecIdx As Short
    Private modelIdx As Short
    ''' <summary>
    ''' Holds the price column index from Get_PricesField, but CopyPrecGrup also uses it as its loop
    ''' variable over price slots. Get_PricesField must therefore be called after all copies.
    ''' </summary>
    Private UserIdx As Short
    Private CostructionIdx As Short

    Private k, i As Short
    Private TmpValue As Single

    ''' <summary>
    ''' Fills the tables in a fixed section order. Each section sets the series, execution and coil
    ''' ranges and then consumes its rows. Section comments give the series; the row counts traced
    ''' below must match the sheet.
    ''' </summary>
    Public Sub ReadPriceTable()

        TakeData = True

        ' Default standard codes for executions 1 to 6. The user branches below may redefine them
        ' or copy them into Code.
        Exec(1).STDCode = "MV"
        Exec(2).STDCode = "MO"
        Exec(3).STDCode = "IV"
        Exec(4).STDCode = "IO"
        Exec(5).STDCode = "MVB"
        Exec(6).STDCode = "MVBG"

        Exec(1).CFR_Code = "MV"
        Exec(2).CFR_Code = "MVR"
        Exec(3).CFR_Code = "IV-IO"

        Exec(1).CRR_Code = "MV"
        Exec(2).CRR_Code = "IV"

        If IsUser("GARRINIX") Then
            Exec(1).CRR_Code = "F"
            Exec(2).CRR_Code = "C"
        End If

        ' The first matching customer wins, so the order of these tests matters. RENSALIO OEM
        ' matches first and gets no Code at all, not even the STDCode copy below.
        If IsUser("RENSALIO OEM") Then
        ElseIf IsUser("MILAZO") Then
            Exec(1).Code = "GV"
            Exec(2).Code = "GH"
            Exec(3).Code = "EV"
            Exec(4).Code = "EH"

        ElseIf IsUser("MTA") Then
            Exec(1).Code = "M"
            Exec(2).Code = "M"
            Exec(3).Code = "E"
            Exec(4).Code = "C"

            Exec(1).Code2 = " V"
            Exec(2).Code2 = " H"
            Exec(3).Code2 = ""
            Exec(4).Code2 = ""

            Exec(1).STDCode = "MV"
            Exec(2).STDCode = "MO"
            Exec(3).STDCode = "IV"
            Exec(4).STDCode = "MVB"

        ElseIf IsUser("GARRINIX") Then
            Exec(1).Code = "B"
            Exec(2).Code = "F"
            Exec(3).Code = "C"
            Exec(4).Code = "C"
            Exec(5).Code = "F"

        ElseIf IsUser("SYTANIX") Then
            Exec(1).Code = "V"
            Exec(2).Code = "H"
            Exec(3).Code = "N"
            Exec(4).Code = "N"
            Exec(5).Code = "B"

        ElseIf IsUser("QUAVEVEL") Then
            Exec(1).Code = "F"
            Exec(2).Code = "F"
            Exec(3).Code = "T"
            Exec(4).Code = "A"
            Exec(5).Code = "A"
            Exec(6).Code = "M"

            Exec(1).STDCode = "MV"
            Exec(2).STDCode = "MV"
            Exec(3).STDCode = "MO"
            Exec(4).STDCode = "IV"
            Exec(5).STDCode = "IO"
            Exec(6).STDCode = "MVB"

        ElseIf IsUser("FAIR") Then
            Exec(1).Code = "Allège"
            Exec(2).Code = "Plafond"
            Exec(3).Code = "NC"    '(Taratura)
            Exec(4).Code = "NC"  '( a parete) 
            Exec(5).Code = "Sol" '(a Pavimento)
            Exec(6).Code = "...."

        ElseIf IsUser("JALRAREL DRAVIRIA") Then
            Exec(1).Code = "VC"
            Exec(2).Code = "HC"
            Exec(3).Code = "CD"
            Exec(4).Code = "CD"
            Exec(5).Code = ".."
            Exec(6).Code = "...."

        Else
            ' Users not matched above get Code equal to STDCode for all six executions.
            For ExecIdx = 1 To 6
                Exec(ExecIdx).Code = Exec(ExecIdx).STDCode
            Next ExecIdx
        End If

        ' Suffix tables are filled only for indices 1 to 4, or 1 to 2 for the ECM variants. Other
        ' indices keep whatever they held before.
        Exec(1).SKCode = "" : Exec(2).SKCode = "E" : Exec(3).SKCode = "" : Exec(4).SKCode = "E"
        Exec(1).SK_ECMCode = "" : Exec(2).SK_ECMCode = "E" : Exec(3).SK_ECMCode = "" : Exec(4).SK_ECMCode = "E"

        Exec(1).SKCode0 = "" : Exec(2).SKCode0 = "" : Exec(3).SKCode0 = "MB" : Exec(4).SKCode0 = "MB"
        Exec(1).SK_ECMCode0 = "" : Exec(2).SK_ECMCode0 = "" : Exec(3).SK_ECMCode0 = "MB" : Exec(4).SK_ECMCode0 = "MB"

        Exec(1).SKCode0JALRAREL = "" : Exec(2).SKCode0JALRAREL = "" : Exec(3).SKCode0JALRAREL = "MP" : Exec(4).SKCode0JALRAREL = "MP"
        Exec(1).SK_ECMCode0JALRAREL = "" : Exec(2).SK_ECMCode0JALRAREL = "MP"

        Exec(1).SKCode0SYVIVIA = "" : Exec(2).SKCode0SYVIVIA = "" : Exec(3).SKCode0SYVIVIA = "MB" : Exec(4).SKCode0SYVIVIA = "MB"
        Exec(1).SK_ECMCode0SYVIVIA = "" : Exec(2).SK_ECMCode0SYVIVIA = "MB"

        Exec(1).SKCode0FAIR = "Deco SR" : Exec(2).SKCode0FAIR = "Deco SR-E" : Exec(3).SKCode0FAIR = "Deco IR" : Exec(4).SKCode0FAIR = "Deco IR-E"
        Exec(1).SK_ECMCode0FAIR = "Deco SR" : Exec(2).SK_ECMCode0FAIR = "Deco IR"

        ' These user overrides must come after the defaults above, or the defaults would overwrite
        ' them.
        If IsUser("MTA") Then
            Exec(1).SKCode = "" : Exec(2).SKCode = "T"
            Exec(1).SKCode0 = "" : Exec(2).SKCode0 = "T"
            Exec(1).SK_ECMCode = "" : Exec(2).SK_ECMCode = "T"
            Exec(1).SK_ECMCode0 = "" : Exec(2).SK_ECMCode0 = "T"
        End If

        If IsUser("ZENROBEX") Then
            Exec(1).SKCode0 = "" : Exec(2).SKCode0 = "RE"
            Exec(1).SK_ECMCode0 = ""
        End If

        ' For this user only codes are set, and no sheet rows are read.
        If IsUser("MTA") Then
            Exit Sub
        End If

        ' Row-major table: XLS_tb(row)(field). Reading starts at row 2 after the header skip
        ' below.
        XLS_tb = WORK_BOOK(13)

        RowPos = 1
        ' The first series uses 9 sizes. With coils 1–2 and then 3–5, each OneGrup call consumes
        ' 9×2 + 9×3 = 45 rows.
        Sizes = 9

        RowPos = RowPos + 1 'price table header 

        '******  EXEC MV  H *****
        SerIdx = 1
        Coil1 = 1 : Coil2 = 2 : Coil3 = 3 : Coil4 = 5
        ExecIdx = 1
        OneGrup()
        ExecIdx = 2
        OneGrup()

        ExecIdx = 3
        OneGrup()
        ExecIdx = 4
        ' Execution 4 takes a copy of execution 3 and consumes no rows.
        CopyPrecGrup()

        ExecIdx = 5  'MVB H
        OneGrup()

        '******  EXEC RVL H (MODI)   *****
        Coil1 = 1 : Coil2 = 1 : Coil3 = 3 : Coil4 = 3
        SerIdx = 2
        Sizes = NumModel(SerIdx)
        ExecIdx = 1
        OneGrup()
        ExecIdx = 2
        OneGrup()
        ExecIdx = 5
        ' Execution 5 copies execution 2 rather than the preceding index 4. That is why the source
        ' is passed explicitly.
        CopyPrecGrup(2)
        ExecIdx = 3
        OneGrup()
        ExecIdx = 4
        CopyPrecGrup()

        Sizes = 4

        '******  EXEC IR V *****
        SerIdx = 3
        ExecIdx = 1
        Coil = 1
        ' Four rows, coil 1 only.
        For modelIdx = 1 To Sizes
            Call OneLin()
        Next

        '******  EXEC REEL H 6-8 rows *****
        '  only One way valve

        Sizes = 4
        SerIdx = 4
        ExecIdx = 4
        Coil1 = 1 : Coil2 = 2 : Coil3 = 3 : Coil4 = 5
        ' 4 sizes × (2 + 3) coils = 20 rows.
        OneGrup()

        Sizes = 6

        '******  EXEC "SBAU"  V / H  *****
        SerIdx = 5
        ExecIdx = 1
        ' Runs for ExecIdx 1 and then 3; the next step gives 5 and ends the loop. Model indices
        ' start at 0 here, so each pass reads 7 rows of coil 1. It then reads 14 rows interleaved
        ' as model 0 coil 2, model 0 coil 3, model 1 coil 2, and so on.
        Do
            Coil = 1
            For modelIdx = 0 To Sizes : Call OneLin() : Next
            For modelIdx = 0 To Sizes
                For Coil = 2 To 3
                    Call OneLin()
                Next
            Next
            ExecIdx = ExecIdx + 2
        Loop Until ExecIdx > 3

        '******  EXEC DNP V *****
        '  only One way valve
        SerIdx = 12
        ExecIdx = 4
        ' Coils are read in the order 1, 2, 3, 5, 4, 6 per model. This is 5 × 6 = 30 rows, and the
        ' order must follow the sheet.
        For modelIdx = 1 To 5   'models: 180 220 260 300 350    
            Coil = 1 : Call OneLin()
            Coil = 2 : Call OneLin()
            Coil = 3 : Call OneLin()
            Coil = 5 : Call OneLin()
            Coil = 4 : Call OneLin()
            Coil = 6 : Call OneLin()
        Next

        '******  EXEC "SBRU" FC *****
        SerIdx = 5
        ExecIdx = 2
        Sizes = 6  'models
        ' Runs for ExecIdx 2 and 4, 7 rows each (models 0 to 6).
        Do
            Coil = 1
            For modelIdx = 0 To Sizes : Call OneLin() : Next
            ExecIdx = ExecIdx + 2
        Loop Until ExecIdx > 4

        '******  EXEC DNS V/EV *****

        SerIdx = 13
        Sizes = 5  'models
        ExecIdx = 1   'V
        Coil = 1
        ' DNS reads 5 models per block: two coil blocks for V and two for EV, then one block each
        ' for H and EH, 30 rows in all.
        For modelIdx = 1 To Sizes : Call OneLin() : Next
        Coil = 2
        For modelIdx = 1 To Sizes : Call OneLin() : Next

        ExecIdx = 3  'EV
        If IsUser("MTA") Then ExecIdx = 2
        Coil = 1
        For modelIdx = 1 To Sizes : Call OneLin() : Next
        Coil = 2
        For modelIdx = 1 To Sizes : Call OneLin() : Next

        ExecIdx = 2  'H
        If IsUser("MTA") Then ExecIdx = 3
        Coil = 1
        For modelIdx = 1 To Sizes : Call OneLin() : Next

        ExecIdx = 4  'EH
        Coil = 1
        For modelIdx = 1 To Sizes : Call OneLin() : Next

        '******  EXEC DFV FC *****
        SerIdx = 6
        Sizes = NumModel(SerIdx)
        Coil1 = 1 : Coil2 = 2 : Coil3 = 3 : Coil4 = 5
        ExecIdx = 4
        OneGrup()

        '******  EXEC DNV FC *****
        SerIdx = 11
        Sizes = NumModel(SerIdx)
        Coil1 = 1 : Coil2 = 2 : Coil3 = 3 : Coil4 = 5
        ExecIdx = 4
        OneGrup()

        '******  EXEC RVL V (MODI)  *****
        Coil1 = 1 : Coil2 = 1 : Coil3 = 3 : Coil4 = 3
        SerIdx = 8
        Sizes = NumModel(SerIdx)
        ExecIdx = 1
        OneGrup()
        ExecIdx = 2
        OneGrup()
        ExecIdx = 5
        CopyPrecGrup(2)
        ExecIdx = 3
        OneGrup()
        ExecIdx = 4
        CopyPrecGrup()

        '******  EXEC MOB PD  H *****
        SerIdx = 10

        ' Both arrays are read only from index 1, so element 0 is padding. modNum maps j = 1..4 to
        ' executions 3, 2, 1, 5, and VcalNum maps k = 1..5 to coils 1, 3, 4, 2, 5.
        Dim modNum() As Integer =
            {0, 3, 2, 1, 5} ' 2017 Sequence: MV MO IV IO MVB  modNum(ExecIdx)= GARREREL series sequence:  MO=1   MV=2   MVB=3  IO=4  IV=5) 
        Dim VcalNum() As Integer = {0, 1, 3, 4, 2, 5} 'condensate coils sequence number  

        ' Models 2, 4, 6, 7 and 9 remain after the skips. For each, 5 coils × 4 executions give
        ' 100 rows in all.
        For modelIdx = 2 To 9
            If modelIdx = 3 Or modelIdx = 5 Or modelIdx = 8 Then Continue For   'skip model 068 077 105
            ' This loop variable k is local to the loop and hides the module-level k.
            For k As Short = 1 To 5
                Coil = VcalNum(k)
                For j As Short = 1 To 4
                    ExecIdx = modNum(j)
                    Call OneLin()
                Next
            Next
        Next

        '******  EXEC REEL H 6-8 rows *****

        ExecIdx = 4
        Sizes = NumModel(SerIdx)
        Coil1 = 1 : Coil2 = 2 : Coil3 = 3 : Coil4 = 5
        ' Execution 4 of series 10 copies execution 3 over coils 1–2 and 3–5 without reading rows.
        CopyPrecGrup(3)


        '******  EXEC RVL 2 rows H ( MODP) *****
        ExecIdx = 4
        SerIdx = 9
        ' 3 models × coils 1 to 5 = 15 rows.
        For modelIdx = 1 To 3
            For Coil = 1 To 5 : Call OneLin() : Next
        Next

        '******  EXEC DNP H *****
        'chenged coil numbering 6/9/2012
        '  from 3 to 5 coils validating 4/2017
        SerIdx = 12
        ExecIdx = 4
        For modelIdx = 6 To 7
            Coil = 1 : Call OneLin()
            Coil = 2 : Call OneLin()
            Coil = 3 : Call OneLin()
            Coil = 5 : Call OneLin()
        Next
        ' One separator row between the coil sections and the CVP block.
        RowPos = RowPos + 1


        Call Set_Base_Values_For_CVP_Version()

        UserIdx = Get_PricesField()

        ' 2 series × 18 blocks × 4 sizes = 144 rows. i only counts blocks. Each row's slot is
        ' chosen by the construction flags parsed from its model text, so two rows with the same
        ' flags and size overwrite the same slot, and the later row wins.
        For SerIdx = 0 To 1

            For i = 1 To 18
                For SizeIdx = 1 To 4
                    RowText = StringFromField(0) 'modello
                    CostructionIdx = 0  'costruzione

                    ' Construction is a bit set made by OR-ing flag codes. For example, a model
                    ' text containing "-MB" and "-2V" gets the MB board code Or the two-way valve
                    ' code.
                    If InStr(RowText, "-T") <> 0 Then CostructionIdx = CostructionIdx Or CVP_CodeOf(CVP_indexof_RemoteControl)

                    If InStr(RowText, "-MB") <> 0 Then CostructionIdx = CostructionIdx Or CVP_CodeOf(CVP_indexof_MBelectronicBoard)

                    ' The heater flag needs "-E-" or "-E " in the text. A model ending in "-E"
                    ' with nothing after it does not match.
                    If InStr(RowText, "-E-") > 0 Or InStr(RowText, "-E ") > 0 Then    'only electric heater 
                        CostructionIdx = CostructionIdx Or CVP_CodeOf(CVP_indexof_ElectricHeater)

                        ' For JALRAREL, electric-heater rows store nothing: the jump skips the
                        ' valve flags and all assignments. RowPos is still advanced at the label,
                        ' so the rows stay aligned.
                        If IsUser("JALRAREL") Then
                            GoTo SKIP_COSTR_PANEL
                        End If
                    End If

                    If InStr(RowText, "-2V") <> 0 Then CostructionIdx = CostructionIdx Or CVP_CodeOf(CVP_indexof_TwoWayValve)
                    If InStr(RowText, "-3V") <> 0 Then CostructionIdx = CostructionIdx Or CVP_CodeOf(CVP_indexof_ThreeWayValve)

                    ' The list price comes from the user-specific column chosen by
                    ' Get_PricesField.
                    CVP_Price(SerIdx, SizeIdx, CostructionIdx, 0) = ValFromField(UserIdx)
                    ' SYROTOR keeps a second price, from field 16, in slot 1.
                    If IsUser("SYROTOR") Then CVP_Price(SerIdx, SizeIdx, CostructionIdx, 1) = ValFromField(16)

                    CVP_MODEL_GARREREL(SerIdx, SizeIdx, CostructionIdx) = Trim(StringFromField(6))
                    CVP_DIMENSION(SerIdx, SizeIdx, CostructionIdx) = Trim(StringFromField(15))

                    If IsUser("SYROTOR MILAZO") Then

                        If IsUser("SYROTOR") Then
                            RowText = Trim(StringFromField(8))
                        Else
                            RowText = Trim(StringFromField(12))
                        End If
                        CVP_MODEL(SerIdx, SizeIdx, CostructionIdx) = RowText

                        If IsUser("SYROTOR") Then
                            CVP_CodiceMagaz(SerIdx, SizeIdx, CostructionIdx) = StringFromField(7)
                        Else  '(MILAZO)
                            CVP_CodiceMagaz(SerIdx, SizeIdx, CostructionIdx) = StringFromField(11)
                        End If

                    ElseIf IsUser("CARRIER") Then
                        CVP_MODEL(SerIdx, SizeIdx, CostructionIdx) = Trim(StringFromField(17))

                    ElseIf IsUser("TALTAVIO") Then
                        CVP_MODEL(SerIdx, SizeIdx, CostructionIdx) = Trim(StringFromField(21))

                    Else
                        CVP_CodiceMagaz(SerIdx, SizeIdx, CostructionIdx) = StringFromField(5)
                    End If

                    If IsUser("GARRINIX") Then
                        ' Only the first row of a series and construction with a non-empty field
                        ' 22 sets the description. It stores field 22, a "|" and field 23, for
                        ' example "A" and "B" give "A|B".
                        If CVP_MODEL_DESCR_BY_EXECUTION(SerIdx, CostructionIdx) = "" Then
                            RowText = StringFromField(22)
                            If RowText <> "" Then
                                RowText &= "|" & StringFromField(23)
                                CVP_MODEL_DESCR_BY_EXECUTION(SerIdx, CostructionIdx) = RowText
                            End If
                        End If
                    End If
SKIP_COSTR_PANEL:
                    RowPos = RowPos + 1
                Next    'Size_idx
            Next    'i
        Next    'ser_idx

        ' A single row holds the filter price, read from the same user price column.
        MELREMEX_G3_Filter_Price_CRS = ValFromField(UserIdx)
        RowPos = RowPos + 1   'Filtri MELREMEX G3

        '   CRS:
        '****************
        SerIdx = 21
        Sizes = NumModel(SerIdx)
        Coil = 1
        ' Per execution: Sizes rows of coil 1, then one separator row.
        For ExecIdx = 1 To 2
            For modelIdx = 1 To Sizes : Call OneLin() : Next
            RowPos = RowPos + 1
        Next

        'alim reti maha - GARRINIX
        SerIdx = 22
        Sizes = NumModel(SerIdx)
        ' Per execution: Sizes rows of coil 1, Sizes rows of coil 2 and one separator, so 4 ×
        ' (2×Sizes + 1) rows.
        For ExecIdx = 1 To 4
            Coil = 1
            For modelIdx = 1 To Sizes : Call OneLin() : Next
            Coil = 2
            For modelIdx = 1 To Sizes : Call OneLin() : Next
            RowPos = RowPos + 1
        Next

        'alim reti maha - FAIR
        SerIdx = 23
        Sizes = NumModel(SerIdx)
        ExecIdx = 4
        ' Sizes rows of alternating coils 1 and 2, then Sizes rows cycling coils 3, 5 and 4, then
        ' a separator row.
        For modelIdx = 1 To Sizes
            Coil = 1 : Call OneLin()
            Coil = 2 : Call OneLin()
        Next
        For modelIdx = 1 To Sizes
            Coil = 3 : Call OneLin()
            Coil = 5 : Call OneLin()
            Coil = 4 : Call OneLin()
        Next
        RowPos = RowPos + 1

        'alim reti maha - CYNOLIA
        SerIdx = 24
        Sizes = NumModel(SerIdx)
        ExecIdx = 4
        For modelIdx = 1 To Sizes
            Coil = 1 : Call OneLin()
            Coil = 2 : Call OneLin()
        Next
        For modelIdx = 1 To Sizes
            Coil = 3 : Call OneLin()
            Coil = 5 : Call OneLin()
            Coil = 4 : Call OneLin()
        Next
        RowPos = RowPos + 1

        'alim x retiregola maha - TORDARIA
        SerIdx = 25
        Sizes = NumModel(SerIdx)
        ExecIdx = 4
        ' As above, except the second pass also reads coil 6, giving four rows per model.
        For modelIdx = 1 To Sizes
            Coil = 1 : Call OneLin()
            Coil = 2 : Call OneLin()
        Next
        For modelIdx = 1 To Sizes
            Coil = 3 : Call OneLin()
            Coil = 5 : Call OneLin()
            Coil = 4 : Call OneLin()
            Coil = 6 : Call OneLin()
        Next
        RowPos = RowPos + 1


        '   CFF:
        '***************

        SerIdx = 20
        Sizes = NumModel(SerIdx)
        ' The CFF list has its own base values and price column, so the column is looked up again
        ' here.
        Call Set_Base_Values_For_CFF_Version()
        UserIdx = Get_PricesField()

        ' 12 blocks × Sizes rows. Construction flags come from substrings of the model text, and
        ' CFF prices are indexed only by size and construction, not by series.
        For i = 1 To 12
            For SizeIdx = 1 To Sizes
                RowText = StringFromField(0)  'modello
                CostructionIdx = 0   'costruzione
                If InStr(RowText, "MV") <> 0 Then CostructionIdx = CostructionIdx Or CFF_CodeOf(CFF_indexof_MV)
                If InStr(RowText, "IV") <> 0 Then CostructionIdx = CostructionIdx Or CFF_CodeOf(CFF_indexof_IV)
                If InStr(RowText, "2V") <> 0 Then CostructionIdx = CostructionIdx Or CFF_CodeOf(CFF_indexof_TwoWayValve)
                If InStr(RowText, "3V") <> 0 Then CostructionIdx = CostructionIdx Or CFF_CodeOf(CFF_indexof_ThreeWayValve)

                'Stat's
                If InStr(RowText, "CB-E") <> 0 Then CostructionIdx = CostructionIdx Or CFF_CodeOf(CFF_indexof_Command_ECO)
                If InStr(RowText, "CB-T") <> 0 Then CostructionIdx = CostructionIdx Or CFF_CodeOf(CFF_indexof_Command_TOUCH)

                CFF_Price(SizeIdx, CostructionIdx) = ValFromField(UserIdx)
                CFF_MODEL_GARREREL(SizeIdx, CostructionIdx) = Trim(StringFromField(0))
                CFF_CodiceMagaz(SizeIdx, CostructionIdx) = StringFromField(5)


                RowPos = RowPos + 1
            Next
        Next

    End Sub



    '**************************
    ' Code Official Garrerel H/V Series 
    '**************************
    Private Sub OneGrup()

        For modelIdx = 1 To Sizes
            For Coil = Coil1 To Coil2
                Call OneLin()
            Next
        Next

        For modelIdx = 1 To Sizes
            For Coil = Coil3 To Coil4
                Call OneLin()
            Next
        Next

    End Sub

    ''' <summary>
    ''' Stores one sheet row into Exec(ExecIdx) at the current coil, model and series, then moves to
    ''' the next row. Every exit path advances RowPos exactly once.
    ''' </summary>
    Private Sub OneLin()

        Dim j As Integer
        Dim PriceIdx As Integer

        If Not TakeData Then
            RowPos = RowPos + 1
            Exit Sub
        End If

        ' The execution description is filled only while it is still empty, so the first row of
        ' that coil and series with text supplies it.
        If IsUser("GARRINIX") Then
            If Exec(ExecIdx).MODEL_DESCR_BY_EXECUTION_RUSS(Coil, SerIdx) = "" Then
                j = 22
                If StringFromField(j) <> "" Then
                    Exec(ExecIdx).MODEL_DESCR_BY_EXECUTION_RUSS(Coil, SerIdx) = StringFromField(j)
                End If
                j = 23
                If StringFromField(j) <> "" Then Exec(ExecIdx).MODEL_DESCR_BY_EXECUTION_ENGL(Coil, SerIdx) = StringFromField(j)
            End If
        End If

        ' Fields 3, 2 and 4 map to price slots 2, 1 and 3. For SYROTOR, slots 1 and 2 are then
        ' overwritten with fields 9 and 16, rounded to 2 decimals.
        j = 3 'No Fan (MODN)
        PriceIdx = 2
        Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, PriceIdx) = (ValFromField(j))
        j = 2  'MODS
        PriceIdx = 1
        Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, PriceIdx) = (ValFromField(j))
        j = 4  'MODL
        PriceIdx = 3
        Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, PriceIdx) = (ValFromField(j))


        If IsUser("SYROTOR") Then
            j = 9
            PriceIdx = 1
            Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, PriceIdx) = Math.Round(ValFromField(j), 2)

            j = 16
            PriceIdx = 2
            Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, PriceIdx) = Math.Round(ValFromField(j), 2)
        End If

        ' The storage-code column depends on the first matching user test. Other users read field
        ' 5.
        If IsUser("SYROTOR") Then
            j = 7
        ElseIf IsUser("MILAZO") Then
            j = 11
        ElseIf IsUser("OEM") Then
            j = 14
        Else
            j = 5
        End If
        Dim MAG As String = StringFromField(j)
        Exec(ExecIdx).CodiceMagaz(Coil, modelIdx, SerIdx) = MAG


        ' Price slot 0 is the list price: field 10, field 13 or by default field 1, depending on
        ' the user.
        If IsUser("MILAZO") Then
            j = 10
        ElseIf IsUser("MELREMEX") Then
            j = 13
        Else
            j = 1
        End If
        PriceIdx = 0
        Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, PriceIdx) = (ValFromField(j))
        If IsUser("SYROTOR MILAZO") Then Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, PriceIdx) = Math.Round(Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, PriceIdx), 2)


        ' These model overrides run in sequence, so a user matching more than one test keeps the
        ' last assigned column.
        If IsUser("SYROTOR") Then
            j = 8
            Exec(ExecIdx).MODEL(Coil, modelIdx, SerIdx) = Trim(StringFromField(j))
        End If


        If IsUser("MILAZO") Then
            j = 12
            Exec(ExecIdx).MODEL(Coil, modelIdx, SerIdx) = Trim(StringFromField(j))
        End If

        If IsUser("TALTAVIO") Then
            j = 21
            Exec(ExecIdx).MODEL(Coil, modelIdx, SerIdx) = Trim(StringFromField(j))
        End If

        j = 6
        Exec(ExecIdx).MODEL_GARREREL(Coil, modelIdx, SerIdx) = Trim(StringFromField(j))

        j = 15
        Exec(ExecIdx).DIMENSION_OEM(Coil, modelIdx, SerIdx) = Trim(StringFromField(j))

        RowPos = RowPos + 1
    End Sub

    ''' <summary>
    ''' Copies prices (slots 0 to 6), storage codes, models and dimensions into Exec(ExecIdx) from
    ''' Exec(ExecIdx - 1), or from fromExecIdx when it is positive. It covers both coil ranges for
    ''' modelIdx 1..Sizes and reads no sheet rows. The source must already be filled, and the
    ''' descriptions are copied only in the first range.
    ''' </summary>
    Private Sub CopyPrecGrup(Optional fromExecIdx As Short = 0)
        Dim k As Short
        k = ExecIdx - 1
        If fromExecIdx > 0 Then k = fromExecIdx
        For modelIdx = 1 To Sizes
            For Coil = Coil1 To Coil2
                ' Uses the module field UserIdx as the slot counter, so it overwrites the stored
                ' price column index.
                For UserIdx = 0 To 6
                    Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, UserIdx) = Exec(k).Price(Coil, modelIdx, SerIdx, UserIdx)
                    Exec(ExecIdx).CodiceMagaz(Coil, modelIdx, SerIdx) = Exec(k).CodiceMagaz(Coil, modelIdx, SerIdx)

                    If IsUser("SYROTOR MILAZO") Then Exec(ExecIdx).MODEL(Coil, modelIdx, SerIdx) = Exec(k).MODEL(Coil, modelIdx, SerIdx)
                    If IsUser("GARRINIX") Then
                        Exec(ExecIdx).MODEL_DESCR_BY_EXECUTION_ENGL(Coil, SerIdx) = Exec(k).MODEL_DESCR_BY_EXECUTION_ENGL(Coil, SerIdx)
                        Exec(ExecIdx).MODEL_DESCR_BY_EXECUTION_RUSS(Coil, SerIdx) = Exec(k).MODEL_DESCR_BY_EXECUTION_RUSS(Coil, SerIdx)

                    End If
                    Exec(ExecIdx).MODEL_GARREREL(Coil, modelIdx, SerIdx) = Exec(k).MODEL_GARREREL(Coil, modelIdx, SerIdx)

                    Exec(ExecIdx).DIMENSION_OEM(Coil, modelIdx, SerIdx) = Exec(k).DIMENSION_OEM(Coil, modelIdx, SerIdx)

                Next
            Next
        Next

        For modelIdx = 1 To Sizes
            For Coil = Coil3 To Coil4
                For UserIdx = 0 To 6
                    Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, UserIdx) = Exec(k).Price(Coil, modelIdx, SerIdx, UserIdx)
                    Exec(ExecIdx).CodiceMagaz(Coil, modelIdx, SerIdx) = Exec(k).CodiceMagaz(Coil, modelIdx, SerIdx)
                    If IsUser("SYROTOR MILAZO") Then Exec(ExecIdx).MODEL(Coil, modelIdx, SerIdx) = Exec(k).MODEL(Coil, modelIdx, SerIdx)
                    Exec(ExecIdx).MODEL_GARREREL(Coil, modelIdx, SerIdx) = Exec(k).MODEL_GARREREL(Coil, modelIdx, SerIdx)
                    Exec(ExecIdx).DIMENSION_OEM(Coil, modelIdx, SerIdx) = Exec(k).DIMENSION_OEM(Coil, modelIdx, SerIdx)
                Next
            Next
        Next

    End Sub

    ''' <summary>
    ''' Returns the text in the given field of the current row. A row or field beyond the table's
    ''' bounds raises IndexOutOfRangeException.
    ''' </summary>
    Private Function StringFromField(ByVal FieldIndex As Short) As String
        Return XLS_tb(RowPos)(FieldIndex)
    End Function

    ''' <summary>
    ''' Val parses only the leading number, with a period as the decimal separator whatever the
    ''' locale: "12.5 x" gives 12.5, "12,5" gives 12, and empty text gives 0.
    ''' </summary>
    Private Function ValFromField(ByVal FieldIndex As Short) As Double
        Return Val(XLS_tb(RowPos)(FieldIndex))
    End Function

    ''' <summary>
    ''' Returns the sheet column of the current user's list price. The first matching test wins, and
    ''' unmatched users get column 1.
    ''' </summary>
    Private Function Get_PricesField() As Short

        If IsUser("JALRAREL") Then
            Return 4
        ElseIf IsUser("RENSANEX") Then
            Return 3
        ElseIf IsUser("FAIR") Then
            Return 2
        ElseIf IsUser("SYROTOR") Then
            Return 9
        ElseIf IsUser("MILAZO") Then
            Return 10
        ElseIf IsUser("MELREMEX") Then
            Return 13

        Else
            Return 1
        End If

    End Function

End Module
