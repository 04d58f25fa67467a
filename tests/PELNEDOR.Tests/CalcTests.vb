''' <summary>
''' THE OPERATING DATA SCREEN (PHASE 60) AND THE SELECTION (PHASE 64, EXECALC) ON THE DEFAULT CRC
''' UNIT AND ON CRSL ECM, WITH THE INPUT SET AS ASKMOBIL LEAVES IT: 2.5 KW COOLING AT 27 C / 19 C
''' WET BULB WITH 7 TO 12 C WATER.
''' </summary>
Public Class CalcTests
    ''' <summary>
    ''' THE DEFAULT UNIT AS PROGRAMDATA.LOAD LEAVES IT, TAKEN BY THE FIRST TEST THAT RUNS. IT IS
    ''' SHARED, SO IT OUTLIVES THE NEW INSTANCE XUNIT MAKES FOR EACH TEST. A FANTYPE OF 0 MEANS IT
    ''' HAS NOT BEEN TAKEN YET.
    ''' </summary>
    Private Shared Start As InpDatEachUnit

    Public Sub New()
        ProgramData.Load()
        If Start.FanType = 0 Then Start = inp(1)
        ' EACH TEST STARTS FROM THAT UNIT, SO A FAN TYPE OR REQUEST CHANGED BY AN EARLIER TEST
        ' DOES NOT CARRY OVER.
        inp(1) = Start
        ' SCELTO -1 MEANS NO ROW IS CHOSEN YET. EXECALC'S CHOICE IS READ FROM IT LATER.
        inp(1).FanType = 1 : inp(1).NumOfCoils = 1 : inp(1).ResaMax = 0 : inp(1).Scelto = -1 : inp(1).IsSensPower = 0
        ' PR HOLDS THE SAME 2500 TIMES F860. THE TESTS DIVIDE A ROW'S POWER BY F860 TO COMPARE IT
        ' WITH 2500.
        inp(1).Raff.PRI = 2500 : inp(1).Raff.PR = 2500 * F860 : inp(1).Raff.TS = 27 : inp(1).TH = 19
        inp(1).Raff.TE = 7 : inp(1).Raff.ITU = 12
        ' -1 IS TRUE: THE AIR WET BULB AND BOTH WATER TEMPERATURES ARE GIVEN, AND THE WATER FLOW
        ' AND DROP ARE NOT.
        IsAirTh = -1 : IsWaterTemp = -1 : IsWaterFlow = 0 : IsWaterDrop = 0
    End Sub

    ' THE SPEED RANGE AS ASKMOBIL AND MAINPROG SET IT; THEN EXECALC, ANSWERING ITS MESSAGE BOXES.
    ' RETURNS HOW MANY IT SHOWED.
    Private Shared Function Calc(ByVal QualiFun As Short, ByVal Range As Func(Of Short)) As Integer
        inp(1).QualiFun = QualiFun
        Def_Params_Of_Speed_Input()
        ' RANGE IS A DELEGATE, SO ITS VALUE IS READ ONLY AFTER DEF_PARAMS_OF_SPEED_INPUT HAS RUN,
        ' NOT WHEN THE CALLER WRITES THE ARGUMENT.
        inp(1).speed = Range() : Selected_Speed_Range = inp(1).speed
        ' THE TIMER TICKS ON THE TEST'S THREAD. A MESSAGE BOX RUNS ITS OWN MESSAGE LOOP, SO THE
        ' TICKS STILL FIRE WHILE EXECALC WAITS ON IT.
        Dim Boxes As Integer = 0, T As New Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               For Each w As Form In Application.OpenForms
                                   ' "&" IS STRIPPED SO THAT A MNEMONIC CAPTION SUCH AS "&OK"
                                   ' STILL MATCHES.
                                   Dim Ok = w.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "OK")
                                   ' ONLY ONE FORM IS ANSWERED PER TICK. BOXES COUNTS THE CLICKS,
                                   ' SO 0 MEANS EXECALC SHOWED NO BOX.
                                   If Ok IsNot Nothing Then Boxes += 1 : Ok.PerformClick() : Exit For
                               Next
                           End Sub
        T.Start() : ExeCalc() : T.Stop()
        Return Boxes
    End Function

    Private Shared Function Rows(ByVal First As Integer, ByVal Last As Integer) As IEnumerable(Of One_Of_values)
        ' THE INDEXES RUN FROM FIRST TO LAST INCLUSIVE: ROWS(3, 5) GIVES THE VALUES OF ROWS 3, 4
        ' AND 5. LAST = FIRST - 1 GIVES AN EMPTY LIST, AND A SMALLER LAST MAKES ENUMERABLE.RANGE
        ' THROW.
        Return Enumerable.Range(First, Last - First + 1).Select(Function(k) Values_From_Calc(k))
    End Function

    <Fact>
    Public Sub OperatingData_BackThenNext_StoresTheValues()
        ' QUALIFUN 3 ASKS FOR COOLING AND HEATING, SO BOTH GROUPS ARE EXPECTED TO BE VISIBLE.
        inp(1).QualiFun = 3
        Dim f As New AskOperData2
        f.Show() : Application.DoEvents()
        f.CmdBack.PerformClick()
        Assert.Equal(10S, Parm.PressedKey)
        ' A FRESH FORM IS NEEDED BECAUSE THE FIRST ONE WAS LEFT THROUGH BACK.
        f = New AskOperData2
        f.Show() : Application.DoEvents()
        Dim Cool = f.GrpRaff.Controls.OfType(Of TextBox).ToList, Heat = f.GrpRisc.Controls.OfType(Of TextBox).ToList
        Assert.True(f.GrpRaff.Visible And f.GrpRisc.Visible)
        ' THE COOLING BOXES, IN CONTROL ORDER, SHOW THE FIVE VALUES THE CONSTRUCTOR SET.
        Assert.Equal({"2500", "27", "19", "7", "12"}, Cool.Select(Function(b) b.Text))
        Assert.Equal(4, Heat.Count)
        Cool(0).Text = "3000" : Heat(0).Text = "4000"
        f.CmdNext.PerformClick()
        Assert.Equal(4S, Parm.PressedKey)
        ' NEXT STORES THE TYPED 3000 SCALED BY F860, THE SAME WAY THE CONSTRUCTOR STORES 2500.
        Assert.Equal(3000 * F860, inp(1).Raff.PR, 2)
        Assert.Equal(4000 * F860, inp(1).Risc.PS, 2)
        Assert.Equal(0S, RevisioCalc)
    End Sub

    <Fact>
    Public Sub CrcCooling_RowsBracketTheRequest_FirstFittingRowChosen()
        Assert.Equal(0, Calc(2, Function() InpPosSpeed_3Standard))
        Assert.Equal("", FANCOIL_SELECTION_ERROR_MESSAGE)
        Dim r = Rows(ymin, ymax).ToList
        ' THE ROWS SPAN MORE THAN ONE SIZE AND MORE THAN ONE SPEED, NOT ONE SIZE REPEATED.
        Assert.True(r.Select(Function(v) v.md).Distinct.Count > 1)
        Assert.True(r.Select(Function(v) v.ForTo_Speed_Value).Distinct.Count > 1)
        Assert.True(Enumerable.Range(ymin, ymax - ymin + 1).Select(Function(k) CoilTypeTab1(k)).Distinct.Count > 1)
        ' ONE ROW BELOW AND ONE ABOVE 2500 SHOW THAT THE LISTED POWERS BRACKET THE REQUEST.
        Assert.Contains(r, Function(v) v.Power / F860 < 2500)
        Assert.Contains(r, Function(v) v.Power / F860 > 2500)
        ' VAL READS THE LEADING NUMBER AND GIVES 0 FOR AN EMPTY CELL. WITH MARGINS "-3", "" AND
        ' "12" IN ROWS 5, 6 AND 7, THE FIRST POSITIVE MARGIN IS ROW 7, SO SCELTO MUST BE 7.
        Dim First = Enumerable.Range(ymin, ymax - ymin + 1).First(Function(k) Val(Txts(CCols.Marg, k)) > 0)
        Assert.Equal(CShort(First), inp(1).Scelto)
    End Sub

    <Fact>
    Public Sub HeatingAndCooling_FillsBothPasses()
        inp(1).Risc.PS = 3000 * F860
        Calc(3, Function() 2S)
        Assert.Equal("", FANCOIL_SELECTION_ERROR_MESSAGE)
        ' THE SECOND PASS STARTS TWO ROWS AFTER THE FIRST ENDS: IF YMAX IS 9, Y2MIN IS 11.
        Assert.True(ymax >= ymin And y2min = ymax + 2 And y2max >= y2min)
        ' THE SENSIBLE COLUMN IS EMPTY ON EVERY SECOND-PASS ROW BUT FILLED ON THE FIRST ROW OF THE
        ' FIRST PASS.
        Assert.All(Enumerable.Range(y2min, y2max - y2min + 1), Sub(k) Assert.Equal("", Txts(CCols.SensibW, k)))
        Assert.NotEqual("", Txts(CCols.SensibW, ymin))
    End Sub

    <Fact>
    Public Sub CrslEcm_OneToTenVolt_RowsByVoltage_M3h_RowsAtTheGivenAirFlow()
        inp(1).FanType = 24
        Calc(2, Function() InpPosSpeed_1_TO_10V)
        Assert.Equal("", FANCOIL_SELECTION_ERROR_MESSAGE)
        Dim Names = Enumerable.Range(ymin, ymax - ymin + 1).Select(Function(k) Txts(CCols.Speed, k)).ToList
        ' ON THE 1-TO-10 V RANGE, EACH ROW'S SPEED IS NAMED BY A VOLTAGE.
        Assert.All(Names, Sub(n) Assert.EndsWith(" V", n))
        Assert.True(Names.Distinct.Count > 1)
        Assert.All(Rows(ymin, ymax), Sub(v) Assert.True(v.AirFlowM3h > 0))

        ' M3/H: 500 M3/H GIVEN ON THE OPERATING DATA SCREEN LIES BETWEEN TWO SPEEDS' FLOWS; EVERY ROW
        ' IS RATED AT THE SPEED OF ITS SIZE WHOSE FLOW IS THE LEAST NOT BELOW IT.
        Selected_Speed_Range = InpPosSpeed_m3h
        Dim f As New AskOperData2
        f.Show() : Application.DoEvents()
        ' THE LAST TEXT BOX OF THE COOLING GROUP TAKES THE 500 M3/H.
        f.GrpRaff.Controls.OfType(Of TextBox).Last.Text = "500"
        f.CmdNext.PerformClick()
        Calc(2, Function() InpPosSpeed_m3h)
        Assert.Equal("", FANCOIL_SELECTION_ERROR_MESSAGE)
        Names = Enumerable.Range(ymin, ymax - ymin + 1).Select(Function(k) Txts(CCols.Speed, k)).ToList
        Assert.True(Names.Distinct.Count > 1)
        For k = ymin To ymax
            Dim md = CInt(Values_From_Calc(k).md), Flow = Function(s As Integer) m3h_CRSL_ECM(md, s, inp(1).ExtPressIdx)
            ' SPEEDS WHOSE FLOW IS BELOW 500 ARE DROPPED, AND THE LOWEST REMAINING FLOW WINS. WITH
            ' FLOWS 420, 510 AND 630, SPEED 2 (510) IS EXPECTED. IF NO SPEED REACHES 500, FIRST
            ' THROWS.
            Dim Speed = Enumerable.Range(1, UBound(m3h_CRSL_ECM, 2)).Where(Function(s) Flow(s) >= 500).OrderBy(Flow).First
            Assert.Equal(GiveSpeedNameToCalcGrid2_ALL(24, Speed), Txts(CCols.Speed, k))
        Next
        ' THE OFFER SETS THE SIZE OF THE CHOSEN ROW (THE FIRST) AND NAMES ITS SPEED, NOT THE LAST SIZE'S.
        mdIdx = Values_From_Calc(ymin).md
        ' MDIDX MUST BE SET FIRST, BECAUSE THE SPEED LOOKUP NAMES THE SPEED FOR WHATEVER SIZE IT
        ' HOLDS.
        Assert.Equal(Txts(CCols.Speed, ymin), GiveSpeedNameToCalcGrid2_ALL(24, ActualSpeed_From_ActualSpeedIdx(24, InpPosSpeed_m3h)))
    End Sub

    <Fact>
    Public Sub WaterWarmerThanAir_OneMessage_BackToOperatingData()
        ' WATER ENTERING AT 30 C IS WARMER THAN THE 27 C AIR. EXPECTED: ONE BOX, ERROR CODE 6 AND
        ' PRESSEDKEY 10, THE SAME KEY AS BACK.
        inp(1).Raff.TE = 30
        Assert.Equal(1, Calc(2, Function() InpPosSpeed_3Standard))
        Assert.Equal(6S, FANCOIL_SELECTION_ERROR_CODE)
        Assert.Equal(10S, Parm.PressedKey)
        Assert.NotEqual("", FANCOIL_SELECTION_ERROR_MESSAGE)
    End Sub

    <Fact>
    Public Sub RequestNoSizeCanMeet_SelectionNotPossible()
        ' NO SIZE CAN MEET 60000, SO THE ROW RANGE COMES OUT EMPTY (YMAX < YMIN) AND ONE BOX IS
        ' SHOWN.
        inp(1).Raff.PR = 60000 * F860
        Assert.Equal(1, Calc(2, Function() InpPosSpeed_3Standard))
        Assert.True(ymax < ymin)
        Assert.Equal(10S, Parm.PressedKey)
    End Sub
End Class
