' Computes coil performance quantities from shared state held in ARI and AirConst: water-side and
' air-side pressure drops, moist-air psychrometrics, material labels, standard tube wall thickness
' and the contact ratio RC. The psychrometric functions read the AirConst constants, so
' SetStandardAirConsts or SetAirConstsWithSolvent must run before any of them. CalcValsFromRC sets
' ARI.RC, which CalcMoreValsFromRC then divides by. Leaving-air conditions are found from an
' enthalpy balance and inverted through Get_Satur_Temp and the humidity helpers. Option Compare
' Text makes the Program string tests in WaterDP ignore case.
Option Compare Text

Partial Module COILS_ARI41067Mdl_2012
    Public Sub CalcPressDrop()
        TubParmCalc()
        ' Water viscosity uses the mean of TE and TU; for example, TempMed 20 gives VIS ≈
        ' 0.00161·e^6.41 ≈ 0.98 and ViscoPoise ≈ 0.0098. For any other fluid, ViscoPoise keeps the
        ' value it already had.
        ARI.TempMed = (ARI.TE + ARI.TU) / 2
        If (ARI.FluidoInt = ARI.FluidCod.Acqua) Then
            ARI.VIS = 0.00161 * Math.Exp(1879.37 / (273 + ARI.TempMed))
            ARI.ViscoPoise = ARI.VIS / 100
        End If
        ARI.TubParmPT = 0.229 * ARI.LiqDensity ^ 0.8 * ARI.ViscoPoise ^ 0.2 / ARI.TubParmF2
        Dim Temp As Single = ARI.LungEquiv
        ARI.VW = ARI.QW / (ARI.TubeSection * ARI.NC)
        ARI.DPWmH2O = ARI.TubParmPL * ARI.VW
        ARI.NumOfRey = ARI.TubParmP1 * ARI.VW
        If ARI.NumOfRey > 100 Then ARI.DPWmH2O = ARI.TubParmPT * ARI.VW ^ (1.8)
        If ARI.IsRF <> 0 Then
            ' With IsRF set, two velocity heads (v²ρ/2g) are added per bend. The bend count is
            ' NT·NR/NC + 2, so NT=10, NR=4, NC=4 gives 12.
            Dim nk As Single = ARI.NT * ARI.NR / ARI.NC + 2
            Dim vel As Single = ARI.VW * ARI.VW * ARI.LiqDensity / (2.0F * 9.81)
            ARI.DPWmH2O = ARI.DPWmH2O * ARI.TotEquivLen / ARI.NC + 2 * vel * nk
        Else
            ARI.DPWmH2O = ARI.DPWmH2O * (ARI.TotEquivLen / ARI.NC + Temp)
        End If
    End Sub
    Function FinMat(ByVal z As Short) As String
        ' Names sit in fixed 7-character slots, so z=1 reads characters 1–7 and z=2 reads 8–14.
        ' RTrim removes the padding.
        FinMat = RTrim(Mid("Al     Cu     Cu-Sn  Aluver AlMg2.5Fe     Fe-Zn  Aisi304Aisi316", z * 7 - 6, 7))
    End Function
    Function TubMat(ByVal z As Short) As String
        TubMat = RTrim(Mid("Cu     Cu-Sn  CuNi-10CuNi-30Fe     Fe-Zn  Aisi304Aisi316Al     ", z * 7 - 6, 7))
    End Function
    Function VideoTubMat(ByVal z As Short) As String
        ' Uses the same slot order as TubMat but with shorter display labels for the two Aisi
        ' grades.
        VideoTubMat = RTrim(Mid("Cu     Cu-Sn  CuNi-10CuNi-30Fe     Fe-Zn  304    316    Al     ", z * 7 - 6, 7))
    End Function
    Public Sub SetAirConstsWithSolvent()
        Dim p As Single = 760 '/* pressione standard */
        Dim MM As Single

        AirConst.MolarWeightAir = 28.9645 '/* peso molecolare medio dell'aria pulita e secca */
        ' Only codes up to 1 load the water constants. For higher codes, every AirConst value
        ' stays as it was. MolarWeightRatio comes out at about 0.622.
        If AirConst.ChemicalCode <= 1 Then
            MM = 18.01528
            AirConst.MolarWeightRatio = MM / AirConst.MolarWeightAir
            AirConst.WaterName = "Water"
            AirConst.TemperatureRange = ""
            AirConst.DryCp = 0.24
            AirConst.SteamLatent1 = 597
            AirConst.SteamLatent2 = 607.22
            AirConst.SteamSensible1 = 0.46
            AirConst.SteamSensible2 = 0.444
        Else
            'selection case of solvent
        End If

    End Sub

    Public Sub SetStandardAirConsts()
        AirConst.ChemicalCode = 1
        SetAirConstsWithSolvent()
    End Sub

    Public Function VapPress(ByRef E As Single) As Single
        Dim AR As Single
        Dim sa As Single
        Dim Sb As Single
        ' Returns saturation pressure in the units named by the comment below, with E in °C. Above
        ' code 1 it uses an Antoine-type form with the solvent's SatA and SatB. Otherwise it picks
        ' one of three water ranges: an exponential fit below 4 °C, another above 150 °C, and in
        ' between a correlation in the distance AR from 647.27 K. For example, E=0 gives exp(17.35
        ' − 6140/273) ≈ 0.0059.
        If AirConst.ChemicalCode > 1 Then
            VapPress = Math.Exp(AirConst.SatA - AirConst.SatB / (E + 230))
        Else
            If E < 4 Then
                sa = 17.35
                Sb = 6140
                VapPress = Math.Exp(sa - Sb / (E + 273))
            ElseIf E > 150 Then
                sa = 12.7012
                Sb = 4717.06
                VapPress = Math.Exp(sa - Sb / (E + 273))
            Else
                Dim t As Single
                t = E + 273.15
                AR = 647.27 - t
                VapPress = -AR / t * (3.2437814 + 0.00586826 * AR + AR ^ 3 * 0.0000000117024) / (1 + 0.00218785 * AR)
                VapPress = 10 ^ VapPress * 218.167 '/*atmosferic*/
            End If
        End If
    End Function

    Public Function ARISatVaporPress(ByRef T As Single) As Single
        ARISatVaporPress = VapPress(T) * 1013.25 ' Pa
    End Function

    Public Function ARIRelHum(ByRef T As Single, ByRef X As Single, ByRef Pbatter As Single) As Single
        Dim pv As Single
        pv = ARISatVaporPress(T)
        ' Vapour partial pressure comes from mixing ratio as P·X/(ratio+X). Pbatter must therefore
        ' be in the same unit as ARISatVaporPress.
        Dim Pa As Single = Pbatter * X / (AirConst.MolarWeightRatio + X)
        ARIRelHum = 100 * Pa / pv
    End Function

    Public Function AbsHumid1(ByRef TS As Single, ByRef TBU As Single, ByRef PRESS As Single) As Single
        ' Psychrometric relation: saturation humidity at the wet bulb, corrected by the sensible
        ' heat dry air loses from TS down to TBU, over the latent-plus-sensible term at TS. This
        ' version uses the first latent and sensible constants.
        AbsHumid1 = AbsHumid(TBU, 100, PRESS) * (AirConst.SteamLatent1 + AirConst.SteamSensible1 * TBU - TBU) - AirConst.DryCp * (TS - TBU)
        AbsHumid1 /= AirConst.SteamLatent1 + AirConst.SteamSensible1 * TS - TBU
    End Function

    Public Function ARIAbsUmidity(ByRef TS As Single, ByRef TBU As Single, ByRef Pbatter As Single) As Single
        Dim pv As Single
        pv = ARISatVaporPress(TBU)
        ' If the pressure is below the saturation pressure at the wet bulb, the saturation
        ' humidity would be negative or infinite, so 99999 is returned instead.
        If Pbatter < pv Then
            ARIAbsUmidity = 99999
        Else
            Dim X1 As Single
            X1 = AirConst.MolarWeightRatio * pv / (Pbatter - pv)
            ' Same wet-bulb relation as AbsHumid1, but built on the second latent and sensible
            ' constant pair. Negative results are clamped to 0.
            ARIAbsUmidity = (X1 * (AirConst.SteamLatent2 + AirConst.SteamSensible2 * TBU - TBU) - AirConst.DryCp * (TS - TBU))
            ARIAbsUmidity /= (AirConst.SteamLatent2 + AirConst.SteamSensible2 * TS - TBU)
            If ARIAbsUmidity < 0 Then ARIAbsUmidity = 0
        End If
    End Function

    Public Function Enthalpy_Val_kcal(ByRef E As Single, ByRef J As Single, ByRef PRESS As Single) As Single
        Dim x As Single
        ' J is a fraction, and AbsHumid expects percent, hence the ×100. A J of 1 gives the
        ' saturated enthalpy.
        x = AbsHumid(E, J * 100, PRESS)
        Enthalpy_Val_kcal = AirEnthal(E, x)
    End Function

    Public Function AirEnthal(ByRef T As Single, ByRef X As Single) As Single
        ' Moist-air enthalpy per unit of dry air. For T=20 and X=0.01: 0.24·20 + (597 +
        ' 0.46·20)·0.01 ≈ 4.8 + 6.06 = 10.86.
        AirEnthal = AirConst.DryCp * T + (AirConst.SteamLatent1 + AirConst.SteamSensible1 * T) * X
    End Function

    Public Function AbsHumid(ByRef T As Single, ByRef UR As Single, ByRef PRESS As Single) As Single
        Dim Pv As Single
        Pv = VapPress(T) * UR / 100
        AbsHumid = AirConst.MolarWeightRatio * Pv / (PRESS - Pv)
    End Function

    Public Function Abs_Humid_2_kcal(ByRef T As Single, ByRef J As Single) As Single
        ' Solves AirEnthal for X at a given temperature and enthalpy.
        Abs_Humid_2_kcal = (J - AirConst.DryCp * T) / (AirConst.SteamLatent1 + AirConst.SteamSensible1 * T)
    End Function

    Public Function Rel_Umid(ByRef T As Single, ByRef X As Single, ByRef PRESS As Single) As Single
        Dim Pv As Single
        ' PRESS must be in the units of VapPress. For X=0.01 and PRESS=1, Pv = 0.01/0.632 ≈
        ' 0.0158.
        Pv = PRESS * X / (AirConst.MolarWeightRatio + X)
        Rel_Umid = 100 * Pv / VapPress(T)
    End Function

    Public Function WetBulb(ByRef J As Single, ByRef TS As Single, ByRef XS As Single, ByRef PRESS As Single) As Single
        Dim T As Single
        Dim i As Short
        Dim x As Single, XX As Single

        ' Returns 0 (the function default) when TS is above 45 or PRESS is not exactly 1.
        If (TS > 45) Or PRESS <> 1 Then Exit Function
        ' The starting guess is a fifth-order polynomial in the enthalpy J.
        T = 0.000000280631 * J ^ 5 - 0.0000418189 * J ^ 4 + 0.00268015 * J ^ 3 - 0.10152 * J ^ 2 + 2.88672 * J - 6.01452
        i = 0
1:      XX = AbsHumid(T, 100, PRESS)
        x = (XX * (AirConst.SteamLatent1 + AirConst.SteamSensible1 * T - T) - AirConst.DryCp * (TS - T)) / (AirConst.SteamLatent1 + AirConst.SteamSensible1 * TS - T)
        ' Stops when the humidity from the trial wet bulb is within ±0.2 % of XS. Otherwise it
        ' moves T by 0.01 toward the target, never above TS, and after 300 steps it returns
        ' whatever T has reached.
        If x < XS * 1.002 And x > XS * 0.998 Then GoTo 2
        If x > XS Then T = T - 0.01 Else T = T + 0.01
        If T > TS Then T = TS
        i = i + 1
        If i > 300 Then GoTo 2
        GoTo 1
2:      WetBulb = T

    End Function

    Public Function Get_Satur_Temp(ByRef HP As Single, ByRef PRESS As Single) As Single
        Dim XPOS As Single
        XPOS = -100
        Dim XHP As Single
        XHP = 200
        Dim HR As Single
        Dim XH As Single = -1.0E+20
        ' Coarse-to-fine search from −100 using steps of 20, 2, 0.2, 0.02 and 0.002. Each pass
        ' advances until the saturated enthalpy exceeds HP, or falls below the previous value,
        ' then backs off one step. The result lies within 0.002 below the crossing, and the first
        ' pass can reach at most 100.
        For i As Short = 1 To 5
            XHP = XHP * 0.1
            For j As Short = 1 To 10
                XPOS = XPOS + XHP
                HR = Enthalpy_Val_kcal(XPOS, 1, PRESS)
                If HR > HP Then Exit For
                If HR < XH Then Exit For
                XH = HR
            Next
            XPOS = XPOS - XHP
        Next
        Get_Satur_Temp = XPOS
    End Function

    Public Function DryAirDP() As Single
        Dim fcorr As Single
        ' Scales by the absolute mean air temperature over a pressure term, then multiplies the
        ' per-row drop by the row count.
        fcorr = (273.15 + (((ARI.T1_Entering_DryBulb) + (ARI.T2_Leaving_dry_bulb)) / 2)) / (2.909 * ARI.PS / 10)
        DryAirDP = ARI.DPST * fcorr * ARI.NR
    End Function

    Public Function WetAirDP() As Single
        Dim fcorr As Single
        fcorr = (273.15 + (((ARI.T1_Entering_DryBulb) + (ARI.T2_Leaving_dry_bulb)) / 2)) / (2.909 * ARI.PS / 10) '    /*  aria a bulbo secco. */
        WetAirDP = ARI.DPSW * fcorr * ARI.NR
    End Function

    Public Function WaterDP() As Single
        Dim d0 As Single
        ' d0 is a per-tube length allowance that grows with DI. The return-bend term is dropped
        ' when there is a single circuit.
        d0 = 0.052 + 0.0288 * ARI.DI
        Dim dRitorno As Single
        dRitorno = 0.3 * ARI.DI ^ 1.2
        If ARI.NC = 1 Then dRitorno = 0
        If ARI.Program = "410-9" Or ARI.Program = "410-8" Then
            ' For programs 410-9 and 410-8, a glycol correlation applies: the 1.8 power of
            ' velocity above Reynolds 1500, and linear in velocity below it.
            If ARI.Reynolds > 1500 Then
                WaterDP = 0.229 * ARI.DensGlycol ^ 0.8 * (ARI.VisGlycol / 100) ^ 0.2 / (ARI.DI / 15) ^ 1.2 * ARI.VW ^ (1.8)
            Else
                WaterDP = 1.45 * (ARI.VisGlycol / 100) / (ARI.DI / 15) ^ 2 * ARI.VW
            End If
        Else
            WaterDP = 1.845 / ARI.DI ^ 1.2
            ' Raised by 25 % when the water enters colder than the entering air.
            If ARI.TW1 < ARI.T1_Entering_DryBulb Then WaterDP *= 1.25
            WaterDP = ARI.VW ^ (1.78) * WaterDP
        End If
        ' The per-length gradient is multiplied by the circuit's tube length, with LT scaled by
        ' 0.001, plus the return-bend term, then by 9.81.
        WaterDP = WaterDP * (ARI.RealTotNT * (ARI.LT * 0.001 + d0) / ARI.NC + dRitorno) * 9.81
    End Function

    Public Function One_Off(ByVal z As Short, ByVal a As String, ByVal l As Short) As Single
        ' Reads field z of width l; for example, z=3 and l=2 read characters 5–6. Val turns the
        ' text into a number and ignores spaces.
        One_Off = Val(Mid(a, (z - 1) * l + 1, l))
    End Function

    Public Function ChkTubMat() As Integer
        '  Return code: 0 = materiale tubo non standard,
        '              -1 = materiale tubo standard

        ChkTubMat = -1
        Dim i As Short
        Dim CollarinoTubo As Short
        CollarinoTubo = ARI.Geometria
        ' Geometry codes 8 and 10 are treated as 1, and 9 as 3. The 8 remap happens before the
        ' 11/12/13 tests, and the others happen after them.
        If CollarinoTubo = 8 Then CollarinoTubo = 1
        If CollarinoTubo = 11 Then
            ARI.SpessTubStd = "0.3"
            Exit Function
        End If
        If CollarinoTubo = 12 Then
            ARI.SpessTubStd = "0.3"
            Exit Function
        End If
        ' For code 13, only Cu and Fe return a fixed thickness here. Any other material falls
        ' through to the table search.
        If CollarinoTubo = 13 Then
            If ARI.TubMat = ARI.TubCod.Cu Then
                ARI.SpessTubStd = "0.75"
                Exit Function
            End If
            If ARI.TubMat = ARI.TubCod.Fe Then
                ARI.SpessTubStd = "1.00"
                Exit Function
            End If
        End If
        If CollarinoTubo = 10 Then CollarinoTubo = 1
        If CollarinoTubo = 9 Then CollarinoTubo = 3
        Const ncs As Short = 14
        Dim st1 As String, st2 As String, st3 As String, st4 As String
        st1 = "1 3 1 4 5 6 5 8 1 5 1 1 4 "
        st2 = "2 3 2 4 5 7 5 8 1 5 1 1 4 "
        st3 = "1 1 3 5 5 5 7 5 7 1 5 9 7 "
        st4 = "2 2 4 6 6 6 8 6 8 2 5 9 8 "
        ' A row matches when the material lies between st3 and st4 and the geometry lies between
        ' st1 and st2, each read as a 2-character field. On a match, i stays at that row.
        For i = 1 To ncs
            If ARI.TubMat >= One_Off(i, st3, 2) And ARI.TubMat <= One_Off(i, st4, 2) _
            And CollarinoTubo >= One_Off(i, st1, 2) And CollarinoTubo <= One_Off(i, st2, 2) _
            Then Exit For
        Next
        ' With no match, the tube material is flagged non-standard. StandardMatTub gets the lower
        ' material bound of the first row whose geometry range fits.
        If i > ncs Then
            ARI.StandardMatTub = 1
            ChkTubMat = 0 ' Non standard Tub Material
            For i = 1 To ncs
                If CollarinoTubo >= One_Off(i, st1, 2) And CollarinoTubo <= One_Off(i, st2, 2) Then
                    ARI.StandardMatTub = CInt(One_Off(i, st3, 2))
                    Exit For
                End If
            Next
        End If
        ' The thickness is taken from 4-character slot i.
        ARI.SpessTubStd = Mid(".400.3501.001.502.102.351.501.501.00.7501.501.001.000.40", i * 4 - 3, 4)
    End Function

    Public Sub CalcAirOffConditions()
        Dim HP As Single
        ' When ExecAriCalc is set, the given leaving dry and wet bulbs are used as they are.
        If (ARI.ExecAriCalc) Then
            ARI.AirT2 = ARI.T2_Leaving_dry_bulb
            ARI.LeavingWB = ARI.T2wb_Leaving_Air_Wet_Bulb
            Exit Sub
        End If
        ' Leaving enthalpy is the entering enthalpy minus the removed power per unit of air flow.
        ' Relative humidity then follows at the current AirT2.
        HP = ARI.AirEntalpy1 - ARI.ReqPowerKcalh / ARI.AirG
        ARI.UR2 = Rel_Umid(ARI.AirT2, Abs_Humid_2_kcal(ARI.AirT2, HP), ARI.PRESS_Ata)
        If ARI.UR2 < 0 Then ARI.UR2 = 0
        ' Above saturation, the leaving air is placed on the saturation curve. It uses either
        ' LeavingWB or the temperature whose saturated enthalpy equals HP; both IsWithAirOffTemp
        ' branches do the latter.
        If ARI.UR2 > 100 Then
            If Utils.DecP(ARI.Dati.TBU2) Then
                ARI.AirT2 = ARI.LeavingWB
                ARI.UR2 = 100
            Else
                If ARI.IsWithAirOffTemp Then
                    ARI.AirT2 = Get_Satur_Temp(HP, ARI.PRESS_Ata)
                    ARI.UR2 = 100
                    ARI.LeavingWB = ARI.AirT2
                Else
                    ARI.AirT2 = Get_Satur_Temp(HP, ARI.PRESS_Ata)
                    ARI.UR2 = 100
                    ARI.LeavingWB = ARI.AirT2
                End If
            End If
        End If
        ' Keeps the wet bulb from exceeding the dry bulb.
        If ARI.LeavingWB > ARI.AirT2 Then ARI.LeavingWB = ARI.AirT2
    End Sub

    Public Sub CalcMoreValsFromRC()
        ARI.AirGC = ARI.AirG0 / ARI.RC

        Dim RcT As Single = ARI.RC
        ' Unless PA equals 0.001, RC is floored at 0.5 (P3016) or 0.66 (other geometries) for one
        ' factor of the square root only. With RC=0.4 and the 0.66 floor, the divisor is √0.264 ≈
        ' 0.51 instead of 0.4.
        If Not ARI.PA = 0.001 Then
            If ARI.Geometria = ARI.GeoCod.P3016 Then
                If ARI.RC < 0.5 Then RcT = 0.5
            Else
                If ARI.RC < 0.66 Then RcT = 0.66
            End If
        End If
        ARI.HRExternal = ARI.HfExternal / Math.Sqrt(RcT * ARI.RC)
    End Sub

    Public Sub CalcValsFromRC()
        Dim AirT2T As Single, DeltaZ1 As Single
        Dim DeltaZ2 As Single

        ARI.ErMesg = "                              "
        ' Without a given leaving air temperature, RC is a sensible-over-total enthalpy-drop
        ' ratio, CpAriaUmid·ΔT/Δh. For example, 0.245·15/6 ≈ 0.61. The smaller of two estimates is
        ' kept, one at the treated fraction and one at full air flow.
        If Not ARI.IsWithAirOffTemp Then
            If ARI.AriCycles > 0 Then
                ARI.RC = ARI.AirG0 * (ARI.T1_Entering_DryBulb - ARI.AirT2) / ARI.ReqPowerKcalh
            Else
                DeltaZ1 = ARI.AirEntalpy1 - ARI.ReqPowerKcalh / (ARI.AirG * ARI.FrazTrattata)
                AirT2T = Get_Satur_Temp(DeltaZ1, ARI.PRESS_Ata)
                If AirT2T < ARI.TE Then AirT2T = ARI.TE
                ' If the saturation pressure at the trial temperature reaches the air pressure, RC
                ' is set to 1.
                If VapPress(AirT2T) > ARI.PRESS_Ata Then
                    ARI.RC = 1
                Else
                    '/* Calculation of critical empiric contact ratio  */
                    ARI.RC = ARI.CpAriaUmid_kcal * (ARI.T1_Entering_DryBulb - AirT2T) / (ARI.AirEntalpy1 - DeltaZ1)
                    DeltaZ2 = ARI.AirEntalpy1 - ARI.ReqPowerKcalh / ARI.AirG
                    AirT2T = Get_Satur_Temp(DeltaZ2, ARI.PRESS_Ata)
                    DeltaZ1 = ARI.CpAriaUmid_kcal * (ARI.T1_Entering_DryBulb - AirT2T) / (ARI.AirEntalpy1 - DeltaZ2)
                    If ARI.RC > DeltaZ1 Then ARI.RC = DeltaZ1
                End If
            End If
            ' RC is always forced into 0..1, with 1 used for anything outside that range.
            If ARI.RC > 1 Or ARI.RC < 0 Then
                ARI.RC = 1
            End If
        Else
            ' With a given leaving temperature, the treated-fraction temperature is found first.
            ' If it lies more than 2 below TE, the routine exits with the error text and RC
            ' unchanged.
            If ARI.UmidRel1 <= 0 Then
                ARI.RC = 1
            ElseIf ARI.AriCycles > 0 Then
                ARI.RC = ARI.AirG0 * (ARI.T1_Entering_DryBulb - ARI.AirT2) / ARI.ReqPowerKcalh
            Else
                AirT2T = ARI.T1_Entering_DryBulb - (ARI.T1_Entering_DryBulb - ARI.AirT2) / ARI.FrazTrattata
                If AirT2T < ARI.TE - 2 Then
                    ARI.ErMesg = "Cannot make calc.:too few rows"
                    Exit Sub
                Else
                    If AirT2T < ARI.TE Then AirT2T = ARI.TE
                    ' DeltaZ1 holds a saturated enthalpy here and is reused for the second ratio
                    ' below.
                    DeltaZ1 = Enthalpy_Val_kcal(AirT2T, 1, ARI.PRESS_Ata)
                    If VapPress(AirT2T) > ARI.PRESS_Ata Then
                        ARI.RC = 1
                    Else
                        '/* Calculation of critical empiric contact ratio  */
                        ARI.RC = ARI.CpAriaUmid_kcal * (ARI.T1_Entering_DryBulb - AirT2T) / (ARI.AirEntalpy1 - DeltaZ1)
                        DeltaZ2 = Enthalpy_Val_kcal(ARI.AirT2, 1, ARI.PRESS_Ata)
                        DeltaZ1 = (ARI.CpAriaUmid_kcal * (ARI.T1_Entering_DryBulb - ARI.AirT2)) / (ARI.AirEntalpy1 - DeltaZ2)
                        If ARI.RC > DeltaZ1 Then ARI.RC = DeltaZ1
                    End If
                End If
            End If
            If ARI.RC > 1 Or ARI.RC < 0 Then ARI.RC = 1
            ' The required power is recomputed from the final RC, so RC must be settled first.
            ' Water flow or the outlet temperature then follows from it.
            ARI.ReqPowerKcalh = ARI.AirG0 * (ARI.T1_Entering_DryBulb - ARI.AirT2) / ARI.RC
            ' Derives QW from the water temperature rise, or from FreonDJ when FreoNum is
            ' positive. When QW is an input, TU is derived instead and DeltaTEnt is measured
            ' against TE or TU depending on PARALLEL.
            If CBool(ARI.FreoNum = 0) And Not ARI.IsQwFromInput Then
                ARI.QW = ARI.ReqPowerKcalh / ((ARI.TU - ARI.TE) * ARI.LiqHeatCapac * ARI.LiqDensity)
            ElseIf ARI.FreoNum > 0 Then
                ARI.QW = ARI.ReqPowerKcalh / (ARI.FreonDJ * ARI.LiqDensity)
            ElseIf ARI.IsQwFromInput Then
                ARI.TU = ARI.TE + ARI.ReqPowerKcalh / (ARI.QW * ARI.LiqHeatCapac * ARI.LiqDensity)
                If ARI.PARALLEL Then
                    ARI.DeltaTEnt = ARI.T1_Entering_DryBulb - ARI.TE
                Else
                    ARI.DeltaTEnt = ARI.T1_Entering_DryBulb - ARI.TU
                End If
            End If
        End If

    End Sub
    Public Sub CalcWithOverallDim()
        Dim Appo As Short

        If ARI.CoilFTA = 0 Then
            Appo = ARI.IA
        Else
            ' The fin height is adjusted by the amount by which CoilFTA exceeds OverallA. For
            ' example, OverallA 1000, CoilFTA 1100 and IA 1000 give 900.
            Appo = ARI.OverallA - (ARI.CoilFTA - ARI.IA)
        End If

        ARI.ErMesg = "                              "
        ' "OK" means the dimension already fits. Otherwise IA is replaced and ErMesg is left
        ' blank.
        If Appo = ARI.IA Then
            ARI.ErMesg = "OK"
        Else
            ARI.IA = Appo
        End If

    End Sub

End Module
