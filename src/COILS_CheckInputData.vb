' Checks and completes a coil's air-side input before sizing. CheckInputData parses the text
' fields of ARI.Dati into the module's Single fields, applies unit conversion and special
' encodings, and copies the values onto ARI. It then picks cooling or heating from air and fluid
' temperatures and runs AirCooling or AirHeating, which fill in the missing air state and
' whichever of power, T1 or T2 was not given. The module fields keep the values as entered, with
' zero meaning "not given", so both helpers depend on CheckInputData setting them first. Errors go
' into ARI.ErMesg, and the routine then returns early.
Option Compare Text
Module COILS_CheckInputData

    ''' <summary>
    ''' The i-prefixed fields hold the parsed inputs, and the helpers test them rather than ARI to
    ''' know what the user actually supplied.
    ''' </summary>
    Private UR, XS, TBU, TS_aria, iT1, iUR1, iTBU1, iJ1, iT2, iUR2, iTBU2, iJ2, iKcalh, X, T, J, HJ As Single


    Public Sub CheckInputData()

        iT1 = DecP(ARI.Dati.t1)
        iUR1 = DecP(ARI.Dati.UR1)
        iTBU1 = DecP(ARI.Dati.TBU1)
        iJ1 = DecP(ARI.Dati.J1)
        iT2 = DecP(ARI.Dati.t2)
        iUR2 = DecP(ARI.Dati.UR2)
        iTBU2 = DecP(ARI.Dati.TBU2)
        iJ2 = DecP(ARI.Dati.J2)
        iKcalh = DecP(ARI.Dati.KCALH)

        ARI.IsSprayCoil = 0
        ' The "Spr.C." text in the leaving wet-bulb field marks a spray coil. IsSprayCoil is set
        ' to -1, the VB value of True, and heating mode is forced.
        If ARI.Dati.TBU2 = "Spr.C." Then
            ARI.IsSprayCoil = -1
            ARI.HeatOrCool = 1
            ARI.CpAriaUmid_kcal = 0.24
        End If
        'correct the Cp kcal for KG of humidity
        If iTBU1 < 0 Then ARI.CpAriaUmid_kcal = -iTBU1 : iTBU1 = 0

        If ARI.SIUnits Then
            ' Converts kJ/kg to kcal/kg (50 becomes about 11.94) and kW to kcal/h (10 becomes
            ' 8600). A negative J1 is left as it is because it encodes humidity.
            If iJ1 > 0 Then iJ1 = iJ1 * 860 / 3600
            iJ2 = iJ2 * 860 / 3600
            iKcalh = iKcalh * 860
        End If

        ' A negative J1 is absolute humidity in g/kg, so -10 passes 0.010 to Rel_Umid. J1 is then
        ' cleared, so only the relative-humidity branch builds the entering state.
        If iJ1 < 0 Then
            iUR1 = Rel_Umid(iT1, -iJ1 / 1000, ARI.PRESS_Ata)
            iJ1 = 0
        End If

        ARI.T1_Entering_DryBulb = iT1
        ARI.UmidRel1 = iUR1
        ARI.EnteringWB = iTBU1
        ARI.J1AirIn = iJ1
        ARI.AirT2 = iT2
        ARI.UmidRel2 = iUR2
        ARI.LeavingWB = iTBU2
        ARI.J2AirIn = iJ2
        ARI.ReqPowerKcalh = iKcalh
        'question absed on water input
        If ARI.TE > ARI.AirT2 And ARI.T1_Entering_DryBulb = 0 And ARI.ReqPowerKcalh > 0 Then
            ' Back-calculates a missing T1 from the leaving temperature and the power. iT1 is
            ' updated too, so the later tests treat T1 as given.
            ARI.T1_Entering_DryBulb = ARI.AirT2 - ARI.ReqPowerKcalh / (ARI.DryKGH * AirConst.DryCp)
            iT1 = ARI.T1_Entering_DryBulb
        End If
        '............................................................
        If Not (iKcalh <> 0 Or ARI.ResaMax) Then

            If iT1 > iT2 Then
                AirCooling()
                AcquaFredda()
            ElseIf iT1 < iT2 Then
                AirHeating()
                AcquaCalda()
            Else
                ARI.ErMesg = "MISSING AIR TEMPERATURE" : Exit Sub

            End If
            GoTo 15
        End If

        ' And binds tighter than Or, so steam always goes to heating, while Freon goes there only
        ' when the air enters colder than TE.
        If ARI.FluidoInt = ARI.FluidCod.Vapore Or ARI.FluidoInt = ARI.FluidCod.Freon And ARI.T1_Entering_DryBulb < ARI.TE Then AirHeating() : GoTo 15
        If iT1 = 0 And iT2 <> 0 And ARI.TE = 0 And ARI.TU <> 0 Then ARI.ErMesg = "PLS CHANGE LAY-OUT: CANNOT FIX HEATING OR COOLING" : Exit Sub

        ' Any known air temperature below a known fluid temperature, or a fluid that cools from TE
        ' to TU, selects heating. A spray coil is always treated as heating.
        If (iT1 <> 0 And ARI.TE <> 0 And iT1 < ARI.TE) Or (iT1 <> 0 And ARI.TU <> 0 And iT1 < ARI.TU) Or (iT2 <> 0 And ARI.TE <> 0 And iT2 < ARI.TE) Or (ARI.TE <> 0 And ARI.TU <> 0 And ARI.TE > ARI.TU) Then
            AcquaCalda()
            AirHeating()
        ElseIf (iT1 <> 0 And ARI.TE <> 0 And iT1 > ARI.TE) Or (iT1 <> 0 And ARI.TU <> 0 And iT1 > ARI.TU) Or (iT2 <> 0 And ARI.TE <> 0 And iT2 > ARI.TE) Or (ARI.TE <> 0 And ARI.TU <> 0 And ARI.TE < ARI.TU) Then
            If ARI.IsSprayCoil = False Then
                AcquaFredda()
                AirCooling()
            Else
                AcquaCalda()
                AirHeating()
            End If

        Else
            If ARI.IsSprayCoil = False Then ARI.ErMesg = "DEFECTIVE LAY-OUT/9" : Exit Sub

        End If
15:
        ' J flags a power that contradicts the temperatures. Each check is skipped for ResaMax.
        J = 0
        If ARI.ResaMax Then

        ElseIf ARI.TE < ARI.TU And ARI.AirT2 <> 0 And (ARI.AirT2 < ARI.TE Or ARI.T1_Entering_DryBulb < ARI.TU) Then
            J = 1
        Else
            If ARI.AirT2 = 0 And ARI.T1_Entering_DryBulb > ARI.TE Then
                ' When there is no leaving air temperature, the power cannot exceed what the air
                ' would give up when brought down to the enthalpy at TE.
                HJ = Enthalpy_Val_kcal(ARI.TE, 0, ARI.PRESS_Ata)
                If ARI.ReqPowerKcalh > ((ARI.J1AirIn - HJ) * ARI.DryKGH) Then
                    J = 1
                    GoTo 20
                End If
            End If

            If ARI.IsSprayCoil Then

            ElseIf ARI.TE > ARI.TU And (ARI.AirT2 > ARI.TE Or ARI.T1_Entering_DryBulb > ARI.TU) Then
                J = 1
            Else

            End If
        End If

20:
        If J > 0 Then ARI.ErMesg = "WRONG kcal/h " : Exit Sub

    End Sub
    Private Sub AirCooling()
        ARI.HeatOrCool = 2

        If iT1 <> 0 And iUR1 <> 0 Then
            ARI.X1gg = AbsHumid(ARI.T1_Entering_DryBulb, ARI.UmidRel1, ARI.PRESS_Ata)
            ARI.J1AirIn = AirEnthal(ARI.T1_Entering_DryBulb, ARI.X1gg)
            ARI.EnteringWB = WetBulb(ARI.J1AirIn, ARI.T1_Entering_DryBulb, ARI.X1gg, ARI.PRESS_Ata)
        End If

        If iT1 <> 0 And iTBU1 <> 0 Then
            ARI.X1gg = AbsHumid1(ARI.T1_Entering_DryBulb, ARI.EnteringWB, ARI.PRESS_Ata)
            ARI.J1AirIn = AirEnthal(ARI.T1_Entering_DryBulb, ARI.X1gg)
            ARI.UmidRel1 = Rel_Umid(ARI.T1_Entering_DryBulb, ARI.X1gg, ARI.PRESS_Ata)
        End If

        If iT1 <> 0 And iJ1 <> 0 Then
            ARI.X1gg = Abs_Humid_2_kcal(ARI.T1_Entering_DryBulb, ARI.J1AirIn)
            ARI.UmidRel1 = Rel_Umid(ARI.T1_Entering_DryBulb, ARI.X1gg, ARI.PRESS_Ata)
            TBU = WetBulb(ARI.J1AirIn, ARI.T1_Entering_DryBulb, ARI.X1gg, ARI.PRESS_Ata)
            ARI.EnteringWB = TBU
        End If

        ' ARI.Dati.TBU1 is parsed again because iTBU1 was zeroed. The humid-air Cp is rebuilt from
        ' X1gg unless a negative-wet-bulb override was entered.
        If ARI.Dati.TBU2 = "Spr.C." Or DecP(ARI.Dati.TBU1) >= 0 Then ARI.CpAriaUmid_kcal = AirConst.DryCp + AirConst.SteamSensible2 * ARI.X1gg
        If iT1 = 0 Then ARI.ErMesg = "MISSING T1" : Exit Sub

        If ARI.ResaMax Then Exit Sub

        If iT2 <> 0 And iUR2 > 0 Then
            ARI.X2gg = AbsHumid(ARI.AirT2, ARI.UmidRel2, ARI.PRESS_Ata)
            ARI.J2AirIn = AirEnthal(ARI.AirT2, ARI.X2gg)
            ARI.LeavingWB = WetBulb(ARI.J2AirIn, ARI.AirT2, ARI.X2gg, ARI.PRESS_Ata)
        End If

        If iT2 <> 0 And iTBU2 <> 0 Then
            ARI.X2gg = AbsHumid1(ARI.AirT2, ARI.LeavingWB, ARI.PRESS_Ata)
            ARI.J2AirIn = AirEnthal(ARI.AirT2, ARI.X2gg)
            ARI.UmidRel2 = Rel_Umid(ARI.AirT2, ARI.X2gg, ARI.PRESS_Ata)
        End If

        If iT2 <> 0 And iJ2 <> 0 Then
            ARI.X2gg = Abs_Humid_2_kcal(ARI.AirT2, ARI.J2AirIn)
            ARI.UmidRel2 = Rel_Umid(ARI.AirT2, ARI.X2gg, ARI.PRESS_Ata)
            ARI.LeavingWB = WetBulb(ARI.J2AirIn, ARI.AirT2, ARI.X2gg, ARI.PRESS_Ata)
        End If

        If iT2 = 0 And iKcalh = 0 And iJ2 = 0 Then ARI.ErMesg = "MISSING T2" : Exit Sub

        If ARI.RC = 0 Then
            ' With both temperatures and no humidity data, only sensible power is computed.
            ' Humidity outputs are cleared and RC becomes 1, so a later call takes the branch that
            ' follows.
            If iT1 <> 0 And iT2 <> 0 And iUR1 = 0 And iTBU1 = 0 And iJ1 = 0 And iUR2 = 0 And iTBU2 = 0 And iJ2 = 0 Then
                ARI.ReqPowerKcalh = ARI.DryKGH * ARI.CpAriaUmid_kcal * (ARI.T1_Entering_DryBulb - ARI.AirT2)
                ARI.UmidRel1 = 0
                ARI.EnteringWB = 0
                ARI.J1AirIn = 0
                ARI.UmidRel2 = 0
                ARI.LeavingWB = 0
                ARI.J2AirIn = 0
                ARI.RC = 1
                Exit Sub
            End If
        End If

        ' Sensible power divided by RC. For example, DryKGH 1000, Cp 0.24, 30 to 20 °C and RC 0.8
        ' give 2400/0.8 = 3000.
        If iT1 <> 0 And iT2 <> 0 And ARI.RC > 0 Then ARI.ReqPowerKcalh = ARI.DryKGH * ARI.CpAriaUmid_kcal * (ARI.T1_Entering_DryBulb - ARI.AirT2) / ARI.RC : Exit Sub

        If iKcalh = 0 Then
            ' Without power or a leaving enthalpy nothing more can be derived, so ReqPowerKcalh
            ' keeps its input value.
            If ARI.J2AirIn = 0 Then Exit Sub
            ARI.ReqPowerKcalh = ARI.DryKGH * (ARI.J1AirIn - ARI.J2AirIn)
        Else
            If iT2 = 0 And iUR2 <= 0 And iTBU2 = 0 And iJ2 = 0 And iT1 <> 0 And iUR1 <> 0 Then
                ARI.ReqPowerKcalh = iKcalh
                ARI.AirT2 = ARI.T1_Entering_DryBulb
                ARI.UmidRel2 = 0
                ARI.LeavingWB = 0
                ARI.X2gg = 0
            End If

            ' This test reads the RC typed in ARI.Dati, not ARI.RC. When RC was entered, T2
            ' follows from power scaled by RC.
            If iT1 <> 0 And DecP(ARI.Dati.RC) <> 0 Then
                ARI.AirT2 = ARI.T1_Entering_DryBulb - iKcalh * ARI.RC / (ARI.CpAriaUmid_kcal * ARI.DryKGH)
                Exit Sub
            ElseIf iT1 <> 0 And iUR1 = 0 And iTBU1 = 0 And iJ1 = 0 And iT2 = 0 Then
                ' Sensible-only T2. For example, 2400 kcal/h with Cp 0.24 and DryKGH 1000 gives T1
                ' minus 10.
                ARI.AirT2 = ARI.T1_Entering_DryBulb - ARI.ReqPowerKcalh / ARI.CpAriaUmid_kcal / ARI.DryKGH
                ARI.UmidRel1 = 0
                ARI.EnteringWB = 0
                ARI.J1AirIn = 0
                ARI.UmidRel2 = 0
                ARI.LeavingWB = 0
                ARI.J2AirIn = 0
                ARI.RC = 1
            End If

            If iT2 <> 0 And iUR2 <= 0 And iTBU2 = 0 And iJ2 = 0 And iT1 = 0 Then
                ARI.T1_Entering_DryBulb = ARI.AirT2 + ARI.ReqPowerKcalh / ARI.CpAriaUmid_kcal / ARI.DryKGH
                ARI.UmidRel1 = 0
                ARI.EnteringWB = 0
                ARI.J1AirIn = 0
                ARI.UmidRel2 = 0
                ARI.LeavingWB = 0
                ARI.J2AirIn = 0
                ARI.RC = 1
            End If

            If iT1 <> 0 And iT2 <> 0 And (iUR1 <> 0 Or iTBU1 <> 0 Or iJ1 <> 0) Then

                ' With the entering state known, the leaving enthalpy comes from the power.
                ' Humidity and wet bulb then follow at the given T2.
                ARI.J2AirIn = ARI.J1AirIn - ARI.ReqPowerKcalh / ARI.DryKGH
                X = Abs_Humid_2_kcal(ARI.AirT2, ARI.J2AirIn)
                ARI.X2gg = X
                ARI.UmidRel2 = Rel_Umid(ARI.AirT2, ARI.X2gg, ARI.PRESS_Ata)
                TS_aria = ARI.AirT2
                XS = ARI.X2gg
                TBU = WetBulb(ARI.J2AirIn, TS_aria, XS, ARI.PRESS_Ata)
                ARI.LeavingWB = TBU
            End If

            ' A leaving humidity together with both T2 and power over-specifies the coil.
            If iT2 <> 0 And (iUR2 > 0 Or iTBU2 <> 0 Or iJ2 <> 0) Then
                ARI.ErMesg = "DEFECTIVE LAY-OUT / 6" : Exit Sub

            End If
        End If

    End Sub
    Private Sub AirHeating()
        ARI.HeatOrCool = 1

        ' Heating never uses the sensible-heat factor RC, so it is fixed at 1.
        ARI.RC = 1
        If iT1 <> 0 And iUR1 <> 0 Then
            ARI.X1gg = AbsHumid(ARI.T1_Entering_DryBulb, ARI.UmidRel1, ARI.PRESS_Ata)
            ARI.J1AirIn = AirEnthal(ARI.T1_Entering_DryBulb, ARI.X1gg)
            ARI.EnteringWB = WetBulb(ARI.J1AirIn, ARI.T1_Entering_DryBulb, ARI.X1gg, ARI.PRESS_Ata)
        End If

        If iT1 <> 0 And iTBU1 <> 0 Then
            ARI.X1gg = AbsHumid1(ARI.T1_Entering_DryBulb, ARI.EnteringWB, ARI.PRESS_Ata)
            ARI.J1AirIn = AirEnthal(ARI.T1_Entering_DryBulb, ARI.X1gg)
            ARI.UmidRel1 = Rel_Umid(ARI.T1_Entering_DryBulb, ARI.X1gg, ARI.PRESS_Ata)
        End If

        If iT1 <> 0 And iJ1 <> 0 Then
            ARI.X1gg = Abs_Humid_2_kcal(ARI.T1_Entering_DryBulb, ARI.J1AirIn)
            ARI.UmidRel1 = Rel_Umid(ARI.T1_Entering_DryBulb, ARI.X1gg, ARI.PRESS_Ata)
            ARI.EnteringWB = WetBulb(ARI.J1AirIn, ARI.T1_Entering_DryBulb, ARI.X1gg, ARI.PRESS_Ata)
        End If
        If ARI.IsSprayCoil Or DecP(ARI.Dati.TBU1) >= 0 Then ARI.CpAriaUmid_kcal = AirConst.DryCp + AirConst.SteamSensible2 * ARI.X1gg

        If ARI.ResaMax Then Exit Sub

        If iT1 <> 0 And iT2 <> 0 Then
            ' Uses volume flow times density instead of DryKGH. For example, 1000 × 0.24 × 1.2 ×
            ' (30 - 10) = 5760.
            ARI.ReqPowerKcalh = ARI.ActualAirMCH * ARI.CpAriaUmid_kcal * ARI.KGM3 * (ARI.AirT2 - ARI.T1_Entering_DryBulb)
        ElseIf ARI.IsSprayCoil Then
            ' A spray coil needs no power or temperature pair here.
            Exit Sub
        ElseIf iT1 <> 0 And iKcalh <> 0 Then
            ARI.AirT2 = ARI.ReqPowerKcalh / ARI.KGM3 / ARI.CpAriaUmid_kcal / ARI.ActualAirMCH + ARI.T1_Entering_DryBulb
        ElseIf iT2 <> 0 And iKcalh <> 0 Then
            ARI.T1_Entering_DryBulb = ARI.AirT2 - ARI.ReqPowerKcalh / ARI.KGM3 / ARI.CpAriaUmid_kcal / ARI.ActualAirMCH
        Else
            ARI.ErMesg = "Missing input data of air"
            Exit Sub
        End If
    End Sub
End Module
