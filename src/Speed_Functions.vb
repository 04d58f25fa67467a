Option Compare Text

''' <summary>
''' THE SPEED RANGES OF ASKMOBIL'S SPEED LIST (SHOWN_SPEEDS). SELECTED_SPEED_RANGE IS THE CHOSEN
''' POSITION, FROM 1 (= INP().SPEED). EVERY SERIES LISTS MAXIMUM, MEDIUM AND MINIMUM SPEED (1 TO 3,
''' ONE SPEED EACH) AND THE THREE TOGETHER (4); THEN, WHERE THE SERIES HAS THEM: ITS 5 STANDARD
''' SPEEDS, ALL THE SPEEDS OF ITS TABLE, THE VOLTAGE THAT GIVES THE REQUIRED CAPACITY, 10 TO 1 V IN
''' 1 V STEPS, A GIVEN AIR FLOW (M3/H) AND EACH OF 10 V ... 1 V ALONE, IN THIS ORDER. AN
''' INPPOSSPEED_* OF 0 IS A RANGE THE SERIES DOES NOT LIST. THE CALCULATION RUNS THE STEPS
''' FIRSTSPEED..LASTSPEED OF THE RANGE; ACTUALSPEED_FROM_ACTUALSPEEDIDX GIVES THE TABLE SPEED OF A
''' STEP: THE ROW OF FC().SZ().SP(), OR OF THE VOLT TABLES OF THE CRS, CRSL AND MTL ECM SERIES.
''' </summary>
Module Speed_Functions

    Public Selected_Speed_Range As Short
    Public InpPosSpeed_3Standard As Short = 4
    Public InpPosSpeed_5Standard, InpPosSpeed_ALL, InpPosSpeed_VOLTS_From_Performance, InpPosSpeed_1_TO_10V, InpPosSpeed_m3h, InpPosSpeed_1_OF_10V As Short
    Public ActualSpeed, FirstSpeed, LastSpeed As Short
    Public MaxVoltage, MinVoltage As Single
    ' CRC ECM: VOLTAGES OF ITS 8 SPEEDS FROM THE HIGHEST (TABLE SPEED 8) DOWN: THE 5 MEASURED ONES
    ' AND, BETWEEN THEM, THE 3 THE LOADER AVERAGES (SPEEDS 7, 4 AND 2).
    Public CRC_ECM_8SPEEDS_VOLTS() As Single = {0, 10, 8.75, 7.5, 5, 4, 3, 2, 1}

    ''' <summary>
    ''' FILLS SHOWN_SPEEDS (EMPTY AFTER THE LAST RANGE) AND THE INPPOSSPEED_* OF THE SERIES OF
    ''' INP(ACTUALPOS). THE VOLTAGE-FROM-CAPACITY RANGE IS NAMED BY LINE 1 OF FRAME 99.
    ''' </summary>
    Public Sub Def_Params_Of_Speed_Input()
        Dim ft As Short = inp(ActualPos).FanType, n As Short = 4, k As Short, NumSp As Short = NumOfSpeeds_for_Speed_Range_ALL(ft, -11)
        Dim Volts As Boolean = IS_CRC_ECM() Or IS_CVP_ECM() Or IS_CRR_ECM() Or IS_CRS_ECM() Or IS_CRSL_ECM() Or IS_MTL_ECM()
        Array.Clear(Shown_Speeds, 0, Shown_Speeds.Length)
        For k = 1 To 4
            Shown_Speeds(k) = VelocNam(k)
        Next
        InpPosSpeed_5Standard = NextPos(n, IS_CRC_ECM() Or IS_CRS_ECM() Or IS_CRSL_ECM() Or IS_MTL_ECM(), VelocNam(4) & " (5)")
        InpPosSpeed_ALL = NextPos(n, NumSp > 3, VelocNam(4) & " (" & NumSp & ")")
        InpPosSpeed_VOLTS_From_Performance = 0
        If IS_CRC_ECM() Or IS_CCN_ECM() Or IS_SKECM() Then
            FrameParm(99)
            InpPosSpeed_VOLTS_From_Performance = NextPos(n, True, FramLin())
        End If
        InpPosSpeed_1_TO_10V = NextPos(n, Volts, "1-2...10 V")
        InpPosSpeed_m3h = NextPos(n, IS_CRS_ECM() Or IS_CRSL_ECM() Or IS_MTL_ECM(), "m3/h")
        ' THE ONE-VOLTAGE STEPS WHERE THE CALCULATION TAKES THE AIR FLOW OF EACH FROM THE VOLTAGE.
        Volts = IS_CVP_ECM() Or IS_CRS_ECM() Or IS_CRSL_ECM() Or IS_MTL_ECM() Or (IS_CRC_ECM() And IsUser("MELREMEX"))
        InpPosSpeed_1_OF_10V = NextPos(n, Volts, "10 V")
        If Volts Then
            For k = 9 To 1 Step -1
                n = n + 1
                Shown_Speeds(n) = k & " V"
            Next
        End If
    End Sub

    Private Function NextPos(ByRef n As Short, ByVal Listed As Boolean, ByVal Name As String) As Short
        If Not Listed Then Return 0
        n = n + 1
        Shown_Speeds(n) = Name
        Return n
    End Function

    Public Function Speed_Range_Names_in_input(ByVal Pos As Short) As String
        Return Shown_Speeds(Pos)
    End Function

    ''' <summary>
    ''' HOW MANY SPEEDS THE TABLES OF THE SERIES HOLD, ALL OF WHICH THE "ALL" RANGE RUNS THROUGH
    ''' (SPEEDRANGE: THE CALLERS PASS -11 FOR THAT RANGE).
    ''' </summary>
    Public Function NumOfSpeeds_for_Speed_Range_ALL(ByVal FanType As Short, ByVal SpeedRange As Integer) As Integer
        Select Case FanType
            Case 1, 2, 6, 7, 11, 16, 18 : Return 6
            Case 4, 12, 14, 21, 22, 23 : Return 5
            Case 10 : Return 8
            Case 15 : Return 4
            Case 9 : Return CRS_ECM_FullNumOfSpeeds
            Case 24 : Return CRSL_ECM_FullNumOfSpeeds
            Case 25 : Return MTL_ECM_FullNumOfSpeeds
        End Select
        Return 3
    End Function

    Public Function Last_Speed_ALL() As Integer
        Return NumOfSpeeds_for_Speed_Range_ALL(inp(ActualPos).FanType, InpPosSpeed_ALL)
    End Function

    ''' <summary>
    ''' THE TABLE SPEED OF STEP SPEEDIDX OF THE SELECTED RANGE (OF A ONE-SPEED RANGE, SPEEDIDX IS ITS
    ''' POSITION) FOR SIZE MDIDX, OR -1 WHEN THE SERIES HAS NO SUCH SPEED. THE M3/H RANGE TAKES THE
    ''' SPEED WITH THE LEAST AIR FLOW NOT BELOW INP().M3H (AIRFLOWS_*_ECM FILLS THE FLOWS OF MDIDX).
    ''' </summary>
    Public Function ActualSpeed_From_ActualSpeedIdx(ByVal FanType As Short, ByVal SpeedIdx As Short) As Short
        Dim r As Short = Selected_Speed_Range, sp As Short = -1, k As Short, q() As Single = Nothing
        If r = InpPosSpeed_m3h Then
            If FanType = 9 Then AirFlows_SLIM_ECM() : q = CRS_ECM_AirFlow
            If FanType = 24 Then AirFlows_CRSL_ECM() : q = CRSL_ECM_AirFlow
            If FanType = 25 Then AirFlows_MTL_ECM() : q = MTL_ECM_AirFlow
            For k = 1 To UBound(q)
                If q(k) >= inp(ActualPos).m3h AndAlso (sp < 0 OrElse q(k) < q(sp)) Then sp = k
            Next
        ElseIf r = InpPosSpeed_ALL Then
            sp = SpeedIdx
        ElseIf r = InpPosSpeed_1_TO_10V Or (r >= InpPosSpeed_1_OF_10V And InpPosSpeed_1_OF_10V > 0) Then
            ' STEP K IS 11 - K VOLT.
            sp = SpeedIdx
            If FanType = 9 Then sp = 2 * SpeedIdx - 1
            If FanType = 24 Then sp = CRSL_ECM_standard_speed10(SpeedIdx)
            If FanType = 25 Then sp = MTL_ECM_standard_speed10(SpeedIdx)
        ElseIf r = InpPosSpeed_5Standard And SpeedIdx <= 5 Then
            If FanType = 9 Then sp = CRS_ECM_standard_speed5(SpeedIdx)
            If FanType = 10 Then sp = (New Short() {0, 8, 6, 4, 3, 1})(SpeedIdx)
            If FanType = 24 Then sp = CRSL_ECM_standard_speed5(SpeedIdx)
            If FanType = 25 Then sp = MTL_ECM_standard_speed5(SpeedIdx)
        ElseIf SpeedIdx <= 3 Then
            Select Case FanType
                Case 1 : sp = CRC_STD_speed(mdIdx, SpeedIdx)
                Case 2 : sp = CRT_standard_speed(SpeedIdx)
                Case 4 : sp = CRS_standard_speed(mdIdx, SpeedIdx)
                Case 6, 11 : sp = CCN_STD_SPEED(SpeedIdx, mdIdx, CoilType)
                Case 7 : sp = CVP_standard_speed(mdIdx, SpeedIdx)
                Case 9 : sp = CRS_ECM_standard_speed3(mdIdx, SpeedIdx)
                Case 10 : sp = (New Short() {0, 8, 4, 1})(SpeedIdx)
                Case 12, 14, 21, 22 : sp = 7 - 2 * SpeedIdx
                Case 23 : sp = 5 - SpeedIdx
                Case 24 : sp = CRSL_ECM_standard_speed3(mdIdx, SpeedIdx)
                Case 25 : sp = MTL_ECM_standard_speed3(mdIdx, SpeedIdx)
                Case Else : sp = 4 - SpeedIdx
            End Select
        End If
        If sp < 1 Or sp > NumOfSpeeds_for_Speed_Range_ALL(FanType, -11) Then Return -1
        Return sp
    End Function

    ''' <summary>
    ''' THE SPEED COLUMN OF THE RESULTS GRID FOR STEP SPEEDIDX: MAXIMUM/MEDIUM/MINIMUM, THE VOLTAGE
    ''' OF THE VOLTAGE RANGES (ACTUALVOLT) OR THE NAME OF THE TABLE SPEED.
    ''' </summary>
    Public Function GiveSpeedNameToCalcGrid(ByVal FanType As Short, ByVal SpeedIdx As Short) As String
        Dim r As Short = Selected_Speed_Range
        If r <= InpPosSpeed_3Standard Then Return ShortVelocNam(SpeedIdx)
        If (r = InpPosSpeed_VOLTS_From_Performance Or r = InpPosSpeed_1_TO_10V Or (r >= InpPosSpeed_1_OF_10V And InpPosSpeed_1_OF_10V > 0)) _
            And Not (FanType = 9 Or FanType = 24 Or FanType = 25) Then Return Format(ActualVolt, "0.0") & " V"
        Return GiveSpeedNameToCalcGrid2_ALL(FanType, ActualSpeed_From_ActualSpeedIdx(FanType, SpeedIdx))
    End Function

    ' NAME OF TABLE SPEED SPEED: ITS VOLTAGE FOR THE ECM SERIES WITH VOLT TABLES, ELSE ITS NUMBER.
    Public Function GiveSpeedNameToCalcGrid2_ALL(ByVal FanType As Short, ByVal Speed As Short) As String
        If FanType = 9 Or FanType = 10 Or FanType = 24 Or FanType = 25 Then Return VoltOfSpeed(FanType, Speed) & " V"
        Return CStr(Speed)
    End Function

    ''' <summary>
    ''' THE CONTROL VOLTAGE OF TABLE SPEED SPEED OF THE ECM SERIES (THE CVP AND CRR ECM SPEEDS 1-5
    ''' ARE 1, 3, 5, 7.5 AND 10 V).
    ''' </summary>
    Public Function VoltOfSpeed(ByVal FanType As Short, ByVal Speed As Short) As Single
        Select Case FanType
            Case 9 : Return CRS_ECM_VOLT(Speed)
            Case 10 : Return CRC_ECM_8SPEEDS_VOLTS(9 - Speed)
            Case 11 : Return CCN_ECM_5SPEEDS_VOLTS(Speed - 1)
            Case 24 : Return CRSL_ECM_VOLT(Speed)
            Case 25 : Return MTL_ECM_VOLT(Speed)
            Case 13 : Return SK_ECM_3SPEEDS_VOLTS(Speed)
        End Select
        Return (New Single() {0, 1, 3, 5, 7.5, 10})(Speed)
    End Function

    ''' <summary>
    ''' VOLTAGE LIMITS OF THE SERIES AND THE AIR FLOW AT ACTUALVOLT, FOR THE VOLTAGE RANGES.
    ''' </summary>
    Public Sub SetVoltToAirflowParms()
        AirFlow_From_Volt(inp(ActualPos).FanType, mdIdx, Coil_Idx_For_Airflow, Fun = 1)
    End Sub

End Module
