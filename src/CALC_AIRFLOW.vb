Option Compare Text

''' <summary>
''' AIR FLOW (M3/H, AIRFLOW) AND FAN MOTOR POWER (W) OF THE CANDIDATE BEING CALCULATED (SERIES
''' INP(ACTUALPOS).FANTYPE, SIZE MDIDX) WHERE THEY ARE NOT A PLAIN FC().SZ().SP() VALUE. THE
''' EXTERNAL PRESSURE INP().EXTPRESSIDX IS AN INDEX OF FC().EXTPRESS(), OR PA FOR MTL AND THE
''' MELREMEX CRC (ASKMOBIL'S TEXT BOX).
''' </summary>
Module CALC_AIRFLOW

    ' MTL AND THE MELREMEX CRC TAKE THE EXTERNAL PRESSURE AS A VALUE IN PA (ASKMOBIL'S EXTPRESSVAL); THE
    ' OTHER SERIES CHOOSE ONE OF THEIR STANDARD PRESSURES FC().EXTPRESS() BY INDEX.
    Public Function EXT_PRESS_BY_TEXT_BOX() As Boolean
        Return IS_MTL() Or (IsUser("MELREMEX") And (IS_CRC() Or IS_CRC_ECM()))
    End Function

    ''' <summary>
    ''' INTERPOLATES BETWEEN THE TWO TABLE SPEEDS WHOSE VOLTAGES ENCLOSE ACTUALVOLT (BEYOND THE
    ''' TABLE, THE END PAIR): VOLT_INTERPOLATION_FACTOR 1 GIVES SPEED VOLT_INTERPOLATION_INDEX, 0 THE
    ''' SPEED AFTER IT. SETS MIN/MAXVOLTAGE, AIRFLOW (COOLING OR HEATING), AIRFLOW_NOMINAL AND, FOR
    ''' THE CRC ECM WITH AN EXTERNAL PRESSURE, ITS FACTOR AND MIN_AVAIL_SPEED, THE LOWEST SPEED
    ''' (COUNTED FROM 1 = LOWEST) THAT CAN GIVE THAT PRESSURE.
    ''' </summary>
    Public Sub AirFlow_From_Volt(ByVal FanType As Short, ByVal md As Short, ByVal Coil As Short, ByVal Heating As Boolean)
        Dim n As Short = NumOfSpeeds_for_Speed_Range_ALL(FanType, -11), i As Short, v0, v1 As Single
        Dim e As Short = inp(ActualPos).ExtPressIdx
        MinVoltage = 99 : MaxVoltage = 0 : min_avail_speed = 1
        For i = 1 To n
            MinVoltage = Math.Min(MinVoltage, VoltOfSpeed(FanType, i))
            MaxVoltage = Math.Max(MaxVoltage, VoltOfSpeed(FanType, i))
        Next
        For i = 1 To n - 2
            If (ActualVolt - VoltOfSpeed(FanType, i)) * (ActualVolt - VoltOfSpeed(FanType, i + 1)) <= 0 Then Exit For
        Next
        v0 = VoltOfSpeed(FanType, i) : v1 = VoltOfSpeed(FanType, i + 1)
        VOLT_INTERPOLATION_INDEX = i
        VOLT_INTERPOLATION_FACTOR = (ActualVolt - v1) / (v0 - v1)
        With FC(FanType).SZ(md)
            AirFlow_Nominal = ByVolt(.SP(i).AirFlow(Coil), .SP(i + 1).AirFlow(Coil))
            If Heating Then
                AirFlow = ByVolt(.SP(i).AirFlowRealHeating(Coil), .SP(i + 1).AirFlowRealHeating(Coil))
            Else
                AirFlow = ByVolt(.SP(i).AirFlowReal(Coil), .SP(i + 1).AirFlowReal(Coil))
            End If
        End With
        If IS_CRC_ECM() And e > 0 And Not IsUser("MELREMEX") Then
            v0 = ByVolt(FattPressEst_CRC_ECM_OnMaxM3h(e, i, md), FattPressEst_CRC_ECM_OnMaxM3h(e, i + 1, md))
            AirFlow = AirFlow * v0 : AirFlow_Nominal = AirFlow_Nominal * v0
            Do While min_avail_speed <= n AndAlso FattPressEst_CRC_ECM_OnMaxM3h(e, min_avail_speed, md) < 0.001
                min_avail_speed = min_avail_speed + 1
            Loop
        End If
    End Sub

    Private Function ByVolt(ByVal AtIndex As Single, ByVal AtNext As Single) As Single
        Return AtNext + (AtIndex - AtNext) * VOLT_INTERPOLATION_FACTOR
    End Function

    ''' <summary>
    ''' Y AT X ON THE LINE THROUGH THE POINTS (X(I), Y(I)), I = 0..LAST, FROM THE FIRST SEGMENT THAT
    ''' HOLDS X (OTHERWISE THE LAST SEGMENT, EXTENDED).
    ''' </summary>
    Private Function Interp(ByVal Last As Integer, ByVal X As Func(Of Integer, Single), ByVal Y As Func(Of Integer, Single), ByVal At As Single) As Single
        Dim i As Integer
        For i = 1 To Last - 1
            If (At - X(i - 1)) * (At - X(i)) <= 0 Then Exit For
        Next
        If X(i) = X(i - 1) Then Return Y(i)
        Return Y(i - 1) + (Y(i) - Y(i - 1)) * (At - X(i - 1)) / (X(i) - X(i - 1))
    End Function

    ' CRSO: THE COIL'S FREE AIR FLOW TIMES THE EXTERNAL PRESSURE FACTOR; MOTOR POWER FROM THE FAN
    ' CURVE OF THE SPEED AT THAT AIR FLOW.
    Public Sub AirFlowCRSO(ByVal Speed As Short, ByVal Coil As Short)
        Dim s As Short = Speed - 1, z As Short = mdIdx - 1
        AirFlow = FC(inp(ActualPos).FanType).SZ(mdIdx).SP(Speed).AirFlowReal(Coil) * FattPressEst_CRS_OnMaxM3h(inp(ActualPos).ExtPressIdx, Speed, mdIdx)
        MotorWatt = Interp(CRSO_max_col(s, z), Function(i) CRSO_m3h(i, s, z), Function(i) CRSO_Watt(i, s, z), AirFlow)
    End Sub

    Public Sub AirFlowCRSL(ByVal Speed As Short, ByVal Coil As Short)
        Dim s As Short = Speed - 1, z As Short = mdIdx - 1
        AirFlow = FC(inp(ActualPos).FanType).SZ(mdIdx).SP(Speed).AirFlowReal(Coil) * FattPressEst_CRSL_OnMaxM3h(inp(ActualPos).ExtPressIdx, Speed, mdIdx)
        MotorWatt = Interp(CRSL_max_col(z), Function(i) CRSL_m3h(i, z), Function(i) CRSL_Watt(i, s, z), AirFlow)
    End Sub

    ' MTL: THE FAN CURVE GIVES THE AIR FLOW AT THE EXTERNAL PRESSURE (PA); THE COIL'S FREE AIR FLOW
    ' TAKES THE SAME SHARE OF THE CURVE'S FREE AIR FLOW.
    Public Sub AirFlowMTO(ByVal Speed As Short, ByVal Coil As Short)
        Dim s As Short = Speed - 1, z As Short = mdIdx - 1, q As Single
        Dim Pa As Func(Of Integer, Single) = Function(i) MT_Pascal(i, s, z), m3h As Func(Of Integer, Single) = Function(i) MT_m3h(i, s, z)
        q = Interp(MT_max_col(s, z), Pa, m3h, inp(ActualPos).ExtPressIdx)
        AirFlow = FC(inp(ActualPos).FanType).SZ(mdIdx).SP(Speed).AirFlowReal(Coil) * q / Interp(MT_max_col(s, z), Pa, m3h, 0)
        MotorWatt = Interp(MT_max_col(s, z), m3h, Function(i) MT_Watt(i, s, z), q)
    End Sub

    ' MELREMEX CRC: THE EXTERNAL PRESSURE (PA) FACTOR INTERPOLATED BETWEEN THE STANDARD PRESSURES,
    ' AND 0.93 WITH THE G3 FILTER.
    Public Sub AirFlowCRC_MELREMEX_with_G3_ExtPress(ByVal Speed As Short, ByVal Coil As Short)
        Dim ft As Short = inp(ActualPos).FanType, f As Single = 1
        If Is_Melremex_G3_Filter() Then f = 0.93
        If IS_CRC() Then
            f = f * Interp(5, Function(i) FC(ft).ExtPress(i), Function(i) FattPressEst_CRC_OnMaxM3h(i, Speed, mdIdx), inp(ActualPos).ExtPressIdx)
        Else
            f = f * Interp(10, Function(i) FC(ft).ExtPress(i), Function(i) FattPressEst_CRC_ECM_OnMaxM3h(i, Speed, mdIdx), inp(ActualPos).ExtPressIdx)
        End If
        AirFlow = FC(ft).SZ(mdIdx).SP(Speed).AirFlowReal(Coil) * f
        AirFlow_Nominal = FC(ft).SZ(mdIdx).SP(Speed).AirFlow(Coil) * f
    End Sub

    ' CRS ECM, ALL SPEEDS OF SIZE MDIDX AND COIL TYPE (1 TO 3) AT THE EXTERNAL PRESSURE P (PA):
    ' AIR FLOW C + N P + N2 P^2 + N3 P^3, MOTOR POWER PA.
    Public Sub AirFlows_SLIM_ECM()
        Dim p As Single = FC(9).ExtPress(inp(ActualPos).ExtPressIdx), c As Short = Math.Min(CInt(CoilType), 3), s As Short
        For s = 1 To UBound(CRS_ECM_AirFlow)
            CRS_ECM_AirFlow(s) = Math.Max(0, CRS_ECM_C(s, mdIdx, c) + p * (CRS_ECM_n(s, mdIdx, c) + p * (CRS_ECM_n2(s, mdIdx, c) + p * CRS_ECM_n3(s, mdIdx, c))))
            CRS_ECM_Motor_W(s) = CRS_ECM_Pa(s, mdIdx, c)
        Next
    End Sub

    ' CRSL AND MTL ECM, ALL SPEEDS OF SIZE MDIDX: THE AIR FLOW OF THE SPEED AT THE EXTERNAL PRESSURE
    ' FROM THEIR TABLE, THE MOTOR POWER FROM THE FAN CURVE OF THE SPEED AT THAT AIR FLOW.
    Public Sub AirFlows_CRSL_ECM()
        Dim z As Short = mdIdx - 1, s As Short
        For s = 1 To UBound(m3h_CRSL_ECM, 2)
            Dim t As Short = s - 1
            CRSL_ECM_AirFlow(s) = m3h_CRSL_ECM(mdIdx, s, inp(ActualPos).ExtPressIdx)
            CRSL_ECM_Motor_W(s) = Interp(CRSL_ECM_max_col(z), Function(i) CRSL_ECM_m3h(i, z), Function(i) CRSL_ECM_Watt(i, t, z), CRSL_ECM_AirFlow(s))
        Next
    End Sub

    Public Sub AirFlows_MTL_ECM()
        Dim z As Short = mdIdx - 1, s As Short
        For s = 1 To UBound(m3h_MTL_ECM, 2)
            Dim t As Short = s - 1
            MTL_ECM_AirFlow(s) = m3h_MTL_ECM(mdIdx, s, inp(ActualPos).ExtPressIdx)
            MTL_ECM_Motor_W(s) = Interp(MTL_ECM_max_col(0, z), Function(i) MTL_ECM_m3h(0, i, z), Function(i) MTL_ECM_Watt(0, i, t, z), MTL_ECM_AirFlow(s))
        Next
    End Sub

End Module
