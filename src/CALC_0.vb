' Computes fan-coil coil performance for the current input row inp(ActualPos), alongside
' psychrometric helpers that relate dry bulb, wet bulb and relative humidity.
' COIL_PERFORMANCE_CALC is the entry point: it picks the coil data and airflow for the product
' family, copies the coil geometry into shared module globals, then runs either the fixed-row
' calculation or the water-flow iteration. The fixed-row path sets the calculation-mode flags from
' the family tests and the command line, runs COIL_CALC, and then applies the rerating
' adjustments. All results pass through shared globals such as AirFlow, P, PSE and QW, so
' ActualPos, mdIdx, Fun, CoilType and ActualSpeed must be set before the call.
Imports SpreadsheetLight
Imports System.Math
Imports PELNEDOR.PSEUDO_COILS
Module CALC_0

    ''' <summary>
    ''' Airflow column index chosen in COIL_PERFORMANCE_CALC. It is not reset per call, so a family
    ''' that matches no branch keeps the previous value.
    ''' </summary>
    Public Coil_Idx_For_Airflow As Short
    Private DTW As Single
    ''' <summary>
    ''' Relative humidity in percent from dry bulb TS and wet bulb TBU. It takes the saturation
    ''' humidity ratio at the wet bulb, corrects it by the dry-minus-wet difference to get the
    ''' actual humidity ratio x, converts x back to a vapour pressure, and divides by saturation
    ''' pressure at TS.
    ''' </summary>
    Public Function RelUmFromWB(ByRef TS As Single, ByRef TBU As Single) As Single
        Dim PVS As Single, x As Single, Appo_1 As Single, PVW As Single, PPW As Single
        PVW = VaporPress(TBU)
        ' The (1 - PVW) denominator treats total pressure as 1 in the units VaporPress returns.
        Appo_1 = 0.62198 * PVW / (1 - PVW)
        x = ((607.22 + 0.444 * TBU - TBU) * Appo_1 - 0.24 * (TS - TBU)) / (607.22 + 0.444 * TS - TBU)
        ' Inverse of the step above: turns the humidity ratio x back into a partial pressure
        ' against the same unit total pressure.
        PPW = (x / (0.62198 + x))
        PVS = VaporPress(TS)
        RelUmFromWB = (100 * PPW / PVS)
    End Function
    Public Function RelUmid(ByRef E As Single, ByRef J As Single) As Single
        Dim a As Single
        a = VaporPress(E)
        ' J less 0.24·E is divided by saturation pressure at E times (0.021·E + 371 + J). The 0.24
        ' term is the same dry-air term used in RelUmFromWB.
        RelUmid = (100 * (J - 0.24 * E) / (a * (0.021 * E + 371 + J)))
    End Function
    Public Function SatationT(ByRef HP As Single) As Single
        ' A fifth-order polynomial in HP evaluated directly. There is no range check, so values
        ' outside the fitted range are extrapolated.
        SatationT = (0.000000280631 * HP ^ 5 - 0.0000418189 * HP ^ 4 + 0.00268015 * HP ^ 3 - 0.10152 * HP ^ 2 + 2.88672 * HP - 6.01452)
    End Function
    '------ Dato Ts inward air dry bulb termperature and UM di calcolo
    '       Calculate Tsrel the digit that  agree with U
    Function ThFromRelUm(ByRef Tsec As Single, ByRef urel As Single) As Single

        ' Searches for the wet bulb x that makes RelUmFromWB(Tsec, x) reach urel, one decimal
        ' digit at a time. Step sizes are Tsec scaled by 0.1, 0.01, 0.001 and 0.0001, so Tsec = 20
        ' gives steps of 2, 0.2, 0.02 and 0.002.
        Dim Energy As Single, x As Single, i As Short, XINCR As Single, Usat As Single
        x = 0.0
        XINCR = 1
        i = 1
        ' Four passes, because i starts at 1 and the loop stops once it exceeds 4. If urel is
        ' never exceeded, x ends at about 1.111·Tsec. If Tsec is 0, every step is zero and the
        ' result is 0.
        Do
            XINCR = XINCR / 10.0
            Energy = Tsec * XINCR
            For j As Short = 1 To 10
                x = x + Energy
                Usat = RelUmFromWB(Tsec, x)
                ' On overshoot the last step is undone, and setting j to 99 makes Next end the
                ' inner loop. The next, finer pass then resumes from the value just below the
                ' target.
                If (Usat > urel) Then j = 99 : x = x - Energy
            Next j
            i = i + 1
        Loop Until i > 4
        ThFromRelUm = x

    End Function
    Public Function VaporPress(ByRef E As Single) As Single
        Dim Ta As Single, a As Single, z As Single
        Ta = E + 273.15
        ' z is the distance below 647.27 K. At z = 0, a is 0 and the result is exactly 218.167,
        ' the largest value this curve gives.
        z = 647.27 - Ta
        a = (-z / Ta) * (3.2437814 + 0.00586826 * z + 0.0000000117024 * (z ^ 3)) / (1.0 + 0.00218785 * z)
        VaporPress = (10.0 ^ a) * 218.167
    End Function
    '---------------------------------------------
    Private Sub COIL_PERFORMANCE_CALC_WithFixedRows()
        ' Uses the glycol concentration stored on the current input row.
        COIL_PERFORMANCE_CALC_By_GlycolConcIdx(inp(ActualPos).GlycolConcIdx)
    End Sub
    Private Sub COIL_PERFORMANCE_CALC_By_GlycolConcIdx(ByVal GlycolConcIdx As Short)

        Dim FanType As Short
        FanType = inp(ActualPos).FanType
        ' Families are tested in order, so a later If overrides an earlier one. The IS_CFF_ECM
        ' test and the "<APPL=0>" command-line switch both force 0 after the family list.
        CalcH2OApplicazione = 0 ' CAMBIO APPLICAZIONE CALCOLO : RISC A COSTO Costo (0) , Acqua di rete (1)
        If IS_CRR() Or IS_CRC() Or IS_CRC_ECM() Or IS_CRT() Or IS_CRTECM() Or IS_CCN() Or IS_CCN_ECM() Or IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then
            CalcH2OApplicazione = 1
        End If
        If IS_CFF_ECM() Then
            CalcH2OApplicazione = 0
        End If
        ' InStr returns the match position, and any non-zero position counts as True here.
        If InStr(Command(), "<APPL=0>", CompareMethod.Text) Then CalcH2OApplicazione = 0

        'CAMBIO BATTERIA A RIF.PERFORMANCE (0) o H2O echangers (1,2)
        CalcH2O_Batt_ec = 0
        ' The tests run in sequence and the last match wins. For example, IS_CRC gets 2 from the
        ' family list, while IS_CRR_ECM is not in that list and is set to 0 further down.
        If IS_ATLAS() Or IS_ATLAS_ECM() Then
            CalcH2O_Batt_ec = 2
        End If
        If IS_EXPORT() Or IS_EXPORT_ECM() Then
            CalcH2O_Batt_ec = 0
        End If
        If IS_CRR() Or IS_CRC() Or IS_CRC_ECM() Or IS_CRT() Or IS_CRTECM() Or IS_CCN() Or IS_CCN_ECM() Or IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then
            CalcH2O_Batt_ec = 2
        End If
        If IS_CFF_ECM() Then CalcH2O_Batt_ec = 0
        If IS_SK() Or IS_SKECM() Or IS_SKJECM() Or IS_CVP() Or IS_CVP_ECM() Or IS_CRR_ECM() Then CalcH2O_Batt_ec = 0
        If IS_MTL_ECM() Or IS_MTL() Then CalcH2O_Batt_ec = 0
        ' CalcH2O_Batt_ec is reset to 0 at the start. A family matched by none of the tests uses
        ' that value.
        If InStr(Command(), "<CROSS=0>", CompareMethod.Text) Then
            CalcH2O_Batt_ec = 0
        End If

        ' With "<ARICERT>" only ARI_CERT runs, and COIL_CALC and both rerating steps are skipped.
        If InStr(Command(), "<ARICERT>", CompareMethod.Text) Then
            ARI_CERT()
            Exit Sub
        End If
        ' Lets the form process pending messages before the calculation.
        System.Windows.Forms.Application.DoEvents()
        ' The rerating steps must follow COIL_CALC because they scale the P and PSE it produces.
        COIL_CALC(GlycolConcIdx)
        Sensible_Cooling_RERATED()
        Total_Cooling_RERATED()

    End Sub
    Private Sub Sensible_Cooling_RERATED()
        Dim coilindex As Short, RerateFactor As Single = 0
        coilindex = GiveXLS_COIL_IDX(inp(ActualPos).FanType, Fun, CoilType)
        Dim CoilClass As XLS_SINGLE_CoilClass = CType(CoilClassInXLS(inp(ActualPos).FanType, coilindex), XLS_SINGLE_CoilClass)
        ' Only for SKECM at size index 1 with two coils. For example, P = 3 and PSE = 1.5 gives a
        ' difference above 1, so PSE becomes 1.344.
        If IS_SKECM() And mdIdx = 1 And inp(ActualPos).NumOfCoils = 2 Then
            If (P - PSE > 1) Then
                RerateFactor = 0.896
                PSE = PSE * RerateFactor
            End If
        End If
    End Sub
    Private Sub Total_Cooling_RERATED()
        Dim coilindex As Short
        coilindex = GiveXLS_COIL_IDX(inp(ActualPos).FanType, Fun, CoilType)
        Dim CoilClass As XLS_SINGLE_CoilClass = CType(CoilClassInXLS(inp(ActualPos).FanType, coilindex), XLS_SINGLE_CoilClass)

        ' Scales P only when every listed input equals the given value exactly, and the floating
        ' comparisons make any other value skip the scaling. This case multiplies P by about
        ' 0.9097.
        If IS_CRC() And mdIdx = 6 And inp(ActualPos).NumOfCoils = 1 And CoilClass = XLS_SINGLE_CoilClass.HighPower Then
            If Fun = 2 And TE = 10.0 And TU = 15.0 And inp(ActualPos).AirDat = 2 And inp(ActualPos).Raff.TS = 27.0 _
                And inp(ActualPos).TH = 19.0 And inp(ActualPos).ExtPressIdx = 0 And ActualSpeed = 4 Then
                P = P * 2.52 / 2.77
            End If
        End If
        If (IS_CRR_ECM() And mdIdx = 4 And inp(ActualPos).NumOfCoils = 1) Then
            If Fun = 2 And TE = 10.0 And TU = 15.0 And inp(ActualPos).AirDat = 2 And inp(ActualPos).Raff.TS = 27.0 _
                And inp(ActualPos).TH = 19.0 And inp(ActualPos).ExtPressIdx = 0 And ActualSpeed = 1 Then
                ' The same exact-match scheme for CRR_ECM at size index 4 and speed 1, multiplying
                ' P by about 0.8961.
                P = P * 1.88 / 2.098
            End If
        End If
    End Sub
    '---------------------------------------------
    Private Sub COIL_PERFORMANCE_CALC_By_WaterDrop()

        Dim i As Short

        ' The starting water flow is 200 per circuit, and with no circuits P is zeroed before any
        ' division by QW.
        QW = NC * 200
        If NC = 0 Then P = 0 : Exit Sub
        P = PR
        If (inp(ActualPos).ResaMax <> 0) Then
            ' When ResaMax is set, the starting P is tied to the water flow instead of PR.
            P = QW * 5
        End If

        ' The outlet temperature is estimated once from the starting P and QW.
        TU = TE - P / (QW * GCP) * SE
        Do
            i = i + 1
            COIL_PERFORMANCE_CALC_WithFixedRows()
            ' Stops within 1% of the target drop IDPW, or after the fifth calculation because i is
            ' checked after its increment.
            If (Abs(dpw - IDPW) / IDPW < 0.01) Or (i > 4) Then Exit Do
            ' The exponent is 1/1.8, which assumes the drop grows with flow to the power 1.8. For
            ' example, dpw = 2·IDPW scales QW by about 0.68.
            QW = QW * (IDPW / dpw) ^ 0.5555555555555556
        Loop

    End Sub


    Public Sub COIL_PERFORMANCE_CALC()

        Dim bat As CoilData, SpeedIndex As Short, ExtPressIdx As Short
        Dim FanType As Short = inp(ActualPos).FanType
        Dim FanType_OnSelected As Short = FanType
        ' ATLAS_PROGRAM_VERSION is checked before any family. MTL sets no airflow index here
        ' because it is set later in the airflow block.
        If ATLAS_PROGRAM_VERSION Then
            CoilIdxEcoH2o = CoilType
            Coil_Idx_For_Airflow = CoilIdxEcoH2o
        ElseIf IS_CVP() Or IS_CVP_ECM() Or IS_CRR_ECM() Or IS_CRR() Or IS_CFR() Or IS_CFF_ECM() Or IS_CRC() Or IS_CRC_ECM() Or IS_CCN() Or IS_CCN_ECM() Or IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Or IS_MTL_ECM() Then
            CoilIdxEcoH2o = GiveXLS_COIL_IDX(FanType, Fun, CoilType)
            Coil_Idx_For_Airflow = CoilIdxEcoH2o
            If IS_CRC_ECM() Then
                ' For CRC_ECM coil type 5 in mode Fun = 1, the airflow uses index 4 while the coil
                ' data keeps index 5.
                If CoilType = 5 And (Fun = 1) Then Coil_Idx_For_Airflow = 4
            End If
        ElseIf IS_MTL() Then
            CoilIdxEcoH2o = GiveXLS_COIL_IDX(FanType, Fun, CoilType)
        ElseIf IS_CRT() Or IS_CRTECM() Then
            CoilIdxEcoH2o = GiveXLS_COIL_IDX(FanType, Fun, CoilType)
            ' For CRT, the airflow index depends only on the coil count: 1 for one coil, 2
            ' otherwise.
            If inp(ActualPos).NumOfCoils = 1 Then
                Coil_Idx_For_Airflow = 1
            Else
                Coil_Idx_For_Airflow = 2
            End If
        ElseIf IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
            CoilIdxEcoH2o = GiveXLS_COIL_IDX(FanType, Fun, CoilType)
            Coil_Idx_For_Airflow = CoilIdxEcoH2o
        End If

        bat = batter(FanType_OnSelected, mdIdx, CoilIdxEcoH2o)
        ' All three branches copy the same two values, and a family outside them keeps the
        ' previous NR.
        If IS_CVP() Or IS_CVP_ECM() Or IS_CRR_ECM() Or IS_CRR() Or IS_CFR() Or IS_CFF_ECM() Or IS_CRS_ECM() Or IS_SK() Or IS_SKECM() Or IS_SKJECM() Or IS_CRC() Or IS_CRC_ECM() Or IS_CCN() Or IS_CCN_ECM() Or IS_CRSO() Or IS_CRSL() Or IS_CRSL_ECM() Then
            NR = bat.Rows : CalcH2OOttim = bat.Geometria
        ElseIf IS_MTL_ECM() Or IS_MTL() Or IS_CRT() Or IS_CRTECM() Then
            NR = bat.Rows : CalcH2OOttim = bat.Geometria
        ElseIf ATLAS_PROGRAM_VERSION Then
            NR = bat.Rows : CalcH2OOttim = bat.Geometria
        End If

        SpeedIndex = ActualSpeed
        ExtPressIdx = inp(ActualPos).ExtPressIdx
        ' Branch order matters because the first match wins. The CRS, CRSL and MTL ECM families
        ' are tested before ATLAS_PROGRAM_VERSION here, the reverse of the index block above.
        If IS_CRSO() Then
            AirFlowCRSO(SpeedIndex, Coil_Idx_For_Airflow)
        ElseIf IS_CRSL() Then
            AirFlowCRSL(SpeedIndex, Coil_Idx_For_Airflow)
        ElseIf IS_CRS_ECM() Then
            ' ECM families take the airflow typed on the input row when the speed range is in m3h
            ' mode.
            If Selected_Speed_Range = InpPosSpeed_m3h Then
                AirFlow = inp(ActualPos).m3h
            Else
                AirFlow = CRS_ECM_AirFlow(CInt(ActualSpeed))
            End If
        ElseIf IS_CRSL_ECM() Then
            If Selected_Speed_Range = InpPosSpeed_m3h Then
                AirFlow = inp(ActualPos).m3h
            Else
                AirFlow = CRSL_ECM_AirFlow(CInt(ActualSpeed))
            End If
        ElseIf IS_MTL_ECM() Then
            If Selected_Speed_Range = InpPosSpeed_m3h Then
                AirFlow = inp(ActualPos).m3h
            Else
                AirFlow = MTL_ECM_AirFlow(CInt(ActualSpeed))
            End If
        ElseIf ATLAS_PROGRAM_VERSION Then
            AirFlow = FC(FanType).SZ(mdIdx).SP(SpeedIndex).AirFlowReal(Coil_Idx_For_Airflow)
        ElseIf IS_CCN() Or IS_CCN_ECM() Or IS_CRR() Or IS_CVP() Or IS_CVP_ECM() Then
            If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                ' These calls assign nothing here, so the AirFlow test below sees whatever they
                ' leave in the shared AirFlow.
                AirFlow_From_Volt(FanType, mdIdx, Coil_Idx_For_Airflow, False)
            ElseIf IS_CVP_ECM() And Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                AirFlow_From_Volt(FanType, mdIdx, Coil_Idx_For_Airflow, False)
            ElseIf IS_CVP_ECM() And (Selected_Speed_Range >= InpPosSpeed_1_OF_10V) And (InpPosSpeed_1_OF_10V > 0) Then
                AirFlow_From_Volt(FanType, mdIdx, Coil_Idx_For_Airflow, False)
            Else
                AirFlow = FC(FanType).SZ(mdIdx).SP(SpeedIndex).AirFlowReal(Coil_Idx_For_Airflow)
            End If
            ' For this user with the filter tested, airflow is cut to 93%.
            If IsUser("MELREMEX") Then
                If Is_Melremex_G3_Filter() Then
                    AirFlow = AirFlow * 0.93
                End If
            End If
        ElseIf IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
            If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                AirFlow_From_Volt(FanType_OnSelected, mdIdx, Coil_Idx_For_Airflow, False)
            Else
                AirFlow = FC(FanType_OnSelected).SZ(mdIdx).SP(SpeedIndex).AirFlowReal(Coil_Idx_For_Airflow)
            End If
        ElseIf IS_CRT() Then
            AirFlow = FC(FanType_OnSelected).SZ(mdIdx).SP(SpeedIndex).AirFlowReal(Coil_Idx_For_Airflow)
            ' A non-zero external-pressure index scales the table airflow by the pressure factor.
            If ExtPressIdx > 0 Then AirFlow = AirFlow * FattPressEst_CRT_OnMaxM3h(ExtPressIdx, SpeedIndex)
        ElseIf IS_CRTECM() Or IS_CFR() Or IS_CFF_ECM() Or IS_CRR_ECM() Then
            If IS_CRR_ECM() And Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                AirFlow_From_Volt(FanType, mdIdx, Coil_Idx_For_Airflow, Fun = 1)
            ElseIf Fun = 2 Then
                AirFlow = FC(FanType_OnSelected).SZ(mdIdx).SP(SpeedIndex).AirFlowReal(Coil_Idx_For_Airflow)
            Else
                AirFlow = FC(FanType_OnSelected).SZ(mdIdx).SP(SpeedIndex).AirFlowRealHeating(Coil_Idx_For_Airflow)
            End If
            If ExtPressIdx > 0 Then AirFlow = AirFlow * FattPressEst_CRT_OnMaxM3h(ExtPressIdx, SpeedIndex)
        ElseIf IS_CRC() Then
            If IsUser("MELREMEX") Then
                AirFlowCRC_MELREMEX_with_G3_ExtPress(SpeedIndex, Coil_Idx_For_Airflow)
            Else
                AirFlow = FC(FanType_OnSelected).SZ(mdIdx).SP(SpeedIndex).AirFlowReal(Coil_Idx_For_Airflow)
                If ExtPressIdx > 0 Then AirFlow = AirFlow * FattPressEst_CRC_OnMaxM3h(ExtPressIdx, SpeedIndex, mdIdx)
            End If
        ElseIf IS_CRC_ECM() Then
             If IsUser("MELREMEX") Then
                If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                    AirFlow_From_Volt(FanType, mdIdx, Coil_Idx_For_Airflow, False)
                ElseIf Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                    AirFlow_From_Volt(FanType, mdIdx, Coil_Idx_For_Airflow, False)
                ElseIf (Selected_Speed_Range >= InpPosSpeed_1_OF_10V) And (InpPosSpeed_1_OF_10V > 0) Then
                    AirFlow_From_Volt(FanType, mdIdx, Coil_Idx_For_Airflow, False)
                Else
                    AirFlowCRC_MELREMEX_with_G3_ExtPress(SpeedIndex, Coil_Idx_For_Airflow)
                End If
             Else
                If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                    AirFlow_From_Volt(FanType, mdIdx, Coil_Idx_For_Airflow, False)
                ElseIf Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                    AirFlow_From_Volt(FanType, mdIdx, Coil_Idx_For_Airflow, False)
                Else
                    AirFlow = FC(FanType_OnSelected).SZ(mdIdx).SP(SpeedIndex).AirFlowReal(Coil_Idx_For_Airflow)
                    If ExtPressIdx > 0 Then AirFlow = AirFlow * FattPressEst_CRC_ECM_OnMaxM3h(ExtPressIdx, SpeedIndex, mdIdx)
                End If
            End If
        ElseIf IS_MTL() Then
            Coil_Idx_For_Airflow = CoilType : AirFlowMTO(SpeedIndex, Coil_Idx_For_Airflow)
        End If


        ' AirFlow is not reset in this sub, so a family matched by no airflow branch is judged on
        ' the value left from before. Zero or negative airflow sets error code 5 and copies no
        ' coil data.
        If AirFlow <= 0 Then
            P = 0
            PSE = 0 : FANCOIL_SELECTION_ERROR_MESSAGE = OUT_OF_AIRFLOW_RANGE_ERROR_MESSAGE
            FANCOIL_SELECTION_ERROR_CODE = 5
        Else
            NC = bat.Circuits
            NT = bat.Tubes
            Lpacco = bat.FinLen
            TubiSaltati = bat.TubiSaltati
            ' Fun = 1 takes the heating coefficient and any other Fun takes the cooling one. The
            ' CFF_ECM override must come after this, because it only replaces FattSicu when Fun =
            ' 2.
            If Fun = 1 Then FattSicu = bat.CoeffCaldo Else FattSicu = bat.CoeffFreddo
            If IS_CFF_ECM() Then SAFETY_FACTOR_CFF_ECM(bat)
            If Fun = 1 Then LungEquiv = bat.LungEquivCaldo Else LungEquiv = bat.LungEquivFreddo
            PassoAlette = bat.PassoAlette
            ' In heating with a single coil, these families switch to the second fin pitch when
            ' one is given, meaning it is above 0.
            If IS_CCN_ECM() Or IS_MTL() Or IS_MTL_ECM() Or IS_CRSL() Then
                If Fun = 1 Then
                    If inp(ActualPos).NumOfCoils = 1 AndAlso bat.PassoAlette2 > 0 Then
                        PassoAlette = bat.PassoAlette2
                    End If
                End If
            End If
            ' IsWaterDrop selects the flow iteration, which itself calls the fixed-row calculation
            ' up to five times.
            If IsWaterDrop Then
                COIL_PERFORMANCE_CALC_By_WaterDrop()
            Else
                COIL_PERFORMANCE_CALC_WithFixedRows()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Replaces the cooling safety factor with one that depends on face velocity. Heating (Fun = 1)
    ''' keeps the factor already set by the caller.
    ''' </summary>
    Private Sub SAFETY_FACTOR_CFF_ECM(ByVal batt As CoilData)
        ''--- 04/07/2014 ---
        ''Otteniamo il Fattore di sicurezza da quello usato da Custom Select Filters
        If Fun = 2 Then
            ' s is 25·Tubes·FinLen scaled down by 10^6, and v is the per-second airflow over s.
            ' With zero Tubes or FinLen, s is 0 and v becomes positive infinity, because AirFlow
            ' is positive on this path, so the high-speed factor is taken.
            Dim s As Single = 25.0 * batt.Tubes * batt.FinLen / 1000000.0
            Dim v As Single = AirFlow / 3600 / s
            If v > CFF_FACTORS(mdIdx).Max_Speed Then
                FattSicu = CFF_FACTORS(mdIdx).Fc_High_speed
            Else
                ' Below Max_Speed the factor is the polynomial C(0) + C(1)·v + … + C(5)·v^5. For
                ' example, C(0) = 1, C(1) = 0.1 and the rest 0 at v = 2 gives 1.2.
                FattSicu = CFF_FACTORS(mdIdx).C(0)
                For k As Short = 1 To 5
                    FattSicu = FattSicu + CFF_FACTORS(mdIdx).C(k) * v ^ k
                Next
            End If
            ' Fc scales both branches, so the 1.2 above with Fc = 0.9 becomes 1.08.
            FattSicu = CFF_FACTORS(mdIdx).Fc * FattSicu
        End If

    End Sub
End Module
