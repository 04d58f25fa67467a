' Rates a coil by running a fixed chain of steps and then picking one calculation routine for the
' case at hand. AriCalc calls the input transfer, the defaults, the conversion, the geometry and
' the inlet-air steps in order, then chooses calc4105, 4106, 4108 or 4109 (or the catalog routine)
' from the spray flag, the fluid code and the air and fluid temperatures. The temperature helpers
' below all use one search: start at a lower bound, step up by a tenth of the range, back off one
' step once a test is passed, then cut the step by ten, for four or five passes. All values pass
' through the shared ARI fields, and each search overwrites ARI.X.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System

Partial Module COILS_ARI41067Mdl_2012


    Public ParaStart(200) As Integer
    Public FreonsSTART() As Short
    Public FreonsLAST() As Short
    Public FreoNames() As String
    Public FreoLongNames() As String
    Public FreoMinTSAT() As Single
    Public FreoMaxTSAT() As Single
    Public NumOfFreons As Short
    Dim FreonsFileNum As Short
    Dim FreonsFileSurr As Short
    Public FreonsUNITS() As Short
    Public STARTSURR() As Short
    Public IsDensity() As Short
    Public NumTsurrisc() As Short
    Public NumTsaturaz() As Short

    Dim ShiftEntha() As Single
    Dim ShiftEntro() As Single
    Dim ExtraPrz As ExtraPrzVals
    Dim AlettaAl15 As Single
    Dim AlettaAl20 As Single
    Dim AlettaAl25 As Single
    Dim AlettaAluver15 As Single
    Dim AlettaAlMg As Single
    Dim AlettaCu12 As Single
    Dim AlettaCu20 As Single
    Dim StagnAlette As Single
    Dim StagnaTubi As Single
    Dim MoltiplMaggCost As Single
    Dim MoltiplPass16 As Single
    Dim MoltiplPass20 As Single
    Dim MoltiplPass25 As Single
    Dim MoltiplPass30 As Single
    Dim MoltiplPass40 As Single
    Dim MoltipBase As Single
    Dim DopCircFix As Single
    Dim DopCircVar As Single
    Dim PesoAlettAl015x60x30 As Single
    Dim PesoAlettAluver015x60x30 As Single
    Dim PesoAlettCu012x60x30 As Single
    Dim SfridAlette As Single
    Dim SfridTubiCu As Single
    Dim Tubo58x04Cu As Single
    Dim Tubo58x05Cu As Single
    Dim Tubo58x07Cu As Single
    Dim Tubo58x10Cu As Single
    Dim PMultiplier As Single
    Public PriceInizialDone As Short
    Public PrecClie As String
    Public PriceInizialAccettata As Short
    Public ClienAccettato As Short
    Dim FluidStart As Short
    Dim NumOfFluids As Short
    Dim IsFluidOpen As Short

    ''' <summary>
    ''' Steps run in a set order, and ARI.PressedKey = 10 is the stop signal checked after Converter
    ''' and AirInDatCalc; catalog mode sets it itself once CATALOGO4106 returns.
    ''' </summary>
    Sub AriCalc()

        TranferData()
        prelim()
        Converter()
        If ARI.PressedKey = 10 Then Exit Sub
        AriGeomCalc()
        AirInDatCalc()
        If ARI.PressedKey = 10 Then Exit Sub
        If ARI.CATALOGO <> 0 Then
            ARI.Program = "410-6"
            CATALOGO4106()
            ARI.PressedKey = 10
            Exit Sub
        End If
        If ARI.IsSprayCoil <> 0 Then
            If ARI.FluidoInt >= 5 Or ARI.FluidoInt = ARI.FluidCod.Speciale Then
                ARI.Program = "410-9"
                calc4109()
            Else
                ARI.Program = "410-6"
                calc4106()
                ' Only the calc4106 paths scale ARI.WW by 1000; the 4109, 4108 and 4105 paths
                ' leave it as computed.
                ARI.WW = ARI.WW * 1000
            End If
            Exit Sub
        End If
        ' This branch needs three things: entering dry bulb above TW1, dry bulb below 300, and
        ' either a positive x1 or a negative DecP of Dati.J1; otherwise the else branch runs
        ' calc4108 or calc4105 directly.
        If ARI.T1_Entering_DryBulb > ARI.TW1 And ARI.T1_Entering_DryBulb < 300 And (ARI.x1 > 0 Or Utils.DecP(ARI.Dati.J1) < 0) Then
            If ARI.FluidoInt >= 5 Or ARI.FluidoInt = ARI.FluidCod.Speciale Then
                ARI.Program = "410-9"
                calc4109()
                ' A second routine replaces the first when ACD is over 98 percent of AC; for
                ' example ACD 99 and AC 100 gives 99, so calc4108 runs and its results overwrite
                ' those of calc4109.
                If ARI.ACD / ARI.AC * 100 > 98 Then
                    ARI.Program = "410-8"
                    calc4108()
                End If
            Else
                ARI.Program = "410-6"
                calc4106()
                ARI.WW = ARI.WW * 1000
                If ARI.ACD / ARI.AC * 100 > 98 Then
                    ARI.Program = "410-5"
                    calc4105()
                End If
            End If
        Else
            If ARI.FluidoInt >= 5 Or ARI.FluidoInt = ARI.FluidCod.Speciale Then
                ARI.Program = "410-8"
                calc4108()
            Else
                ARI.Program = "410-5"
                calc4105()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs after TranferData and before Converter, so these defaults overwrite any earlier values;
    ''' F4 is the kcal to kJ factor and f3 the seconds in an hour.
    ''' </summary>
    Private Sub prelim()

        ARI.StandardCalc = -1
        ARI.Program = "410-6"
        ARI.WhatCp = 1
        ARI.OutImperial = 0
        ARI.f3 = 3600.0F
        ARI.F4 = 4.1868F
        ARI.PI = 3.1416F
        ARI.SPIR = 0

    End Sub

    Private Sub TranferData()

        ARI.KCAL = ARI.ReqPowerKcalh
        If ARI.FluidoInt = ARI.FluidCod.Vapore Then
            If ARI.DeltaTDrop > 0 Then
                ' The condensing outlet is always set below the dew-point saturation temperature:
                ' a saturation temperature of 100 with no positive drop gives 99.9.
                ARI.TempCondOut = ARI.FluidSaturTempAtDewPoint - ARI.DeltaTDrop
            Else
                ARI.TempCondOut = ARI.FluidSaturTempAtDewPoint - 0.1
            End If
            ARI.TempEvapoInlet = ARI.FluidSaturTempAtDewPoint
        Else
            ' Outside the Vapore case DeltaTDrop is used as given, with no check for zero or
            ' negative values.
            ARI.TempCondOut = ARI.FluidSaturTempAtBoilingPoint - ARI.DeltaTDrop
            ARI.TempEvapoInlet = ARI.FluidSaturTempAtInlet + ARI.DeltaTDrop
        End If
        ARI.LT = ARI.IA
        ARI.H = ARI.QuotB
        ARI.DI = ARI.CoilTubeDiamIn

    End Sub

    Public Sub EnteringDewPoint()

        Dim Delta, DewP, SatVap As Single
        Dim I, J As Short

        ARI.X = ARIAbsUmidity(ARI.T1_Entering_DryBulb, ARI.T1wb, ARI.Pbatter)
        ' Vapour partial pressure from humidity ratio, p = P*x/(ratio + x), which is the target
        ' the search below matches against saturation pressure.
        DewP = ARI.Pbatter * ARI.X / (AirConst.MolarWeightRatio + ARI.X)
        ' The search floor drops to -40 or -60 for colder entering air, so it starts below the dew
        ' point being sought.
        ARI.T21 = -20.0
        If ARI.T1_Entering_DryBulb < 0 Then ARI.T21 = -40.0
        If ARI.T1_Entering_DryBulb < -30 Then ARI.T21 = -60.0
        Delta = ARI.T1wb - ARI.T21
        ' Four passes of up to ten steps: with T1wb 20 and start -20 the steps are 4, 0.4, 0.04
        ' and 0.004. Setting J to 99 after stepping back ends the inner loop.
        For I = 1 To 4 Step 1
            Delta = Delta / 10
            For J = 1 To 10
                ARI.T21 = ARI.T21 + Delta
                SatVap = ARISatVaporPress(ARI.T21)
                If SatVap > DewP Then
                    ARI.T21 = ARI.T21 - Delta
                    J = 99
                End If
            Next J
        Next I
        ' A dew point under TW1 gives no wet area, so the whole of AO is put in AC and ACD and ACW
        ' is zeroed; otherwise H21 is the saturated-air enthalpy at the dew point.
        If ARI.T21 < ARI.TW1 Then
            ARI.AC = ARI.AO
            ARI.ACD = ARI.AO
            ARI.ACW = 0.0
        Else
            ARI.X = ARIAbsUmidity(ARI.T21, ARI.T21, ARI.Pbatter)
            ARI.EnthJ = AirEnthal(ARI.T21, ARI.X)
            ARI.H21 = ARI.EnthJ * ARI.F4
        End If
    End Sub


    Public Sub FindSurfTemp()

        Dim Deltah, Hsl, Delt As Single
        Dim I, J As Short
        Dim T1, TW2 As Single

        T1 = ARI.T21
        TW2 = ARI.TWm
        ' For spray coils the bounds swap, so the search runs from T21 up towards TWm.
        If ARI.IsSprayCoil <> 0 Then
            TW2 = ARI.T21
            T1 = ARI.TWm
        End If
        Delt = T1 - TW2

        ARI.TSM = TW2
        For I = 1 To 4
            Delt = Delt / 10
            For J = 1 To 10
                ARI.TSM = ARI.TSM + Delt
                ARI.X = ARIAbsUmidity(ARI.TSM, ARI.TSM, ARI.Pbatter)
                ARI.EnthJ = AirEnthal(ARI.TSM, ARI.X)
                Hsl = ARI.EnthJ * ARI.F4
                ' TSM is the first point where the line TWm + CAppr*(HM - Hsl) falls below the
                ' surface temperature. The step back after each pass also runs when no crossing
                ' was found, so the next pass resumes from the ninth step.
                Deltah = ARI.TWm + ARI.CAppr * (ARI.HM - Hsl)
                If Deltah < ARI.TSM Then
                    Exit For
                End If
            Next J
            ARI.TSM = ARI.TSM - Delt
        Next I

    End Sub

    Public Sub SurfTempAtInlet()

        Dim Deltah, Delt As Single
        Dim I, J As Short
        Dim T1, TW2 As Single

        T1 = ARI.T1_Entering_DryBulb
        TW2 = ARI.TW2
        If ARI.IsSprayCoil <> 0 Then
            TW2 = ARI.T21
            T1 = ARI.TW1
            ' For spray coils the lower bound is the smaller of T21 and TW2.
            If ARI.TW2 < TW2 Then TW2 = ARI.TW2
        End If
        Delt = T1 - TW2

        ARI.TS1 = TW2
        For I = 1 To 4
            Delt = Delt / 10
            For J = 1 To 10
                ARI.TS1 = ARI.TS1 + Delt
                ARI.X = ARIAbsUmidity(ARI.TS1, ARI.TS1, ARI.Pbatter)
                ARI.EnthJ = AirEnthal(ARI.TS1, ARI.X)
                ARI.HS1 = ARI.EnthJ * ARI.F4
                ' Same balance as FindSurfTemp but anchored on TW2 and inlet enthalpy h1, giving
                ' TS1 and its saturated enthalpy HS1.
                Deltah = ARI.TW2 + ARI.C * (ARI.h1 - ARI.HS1)
                If Deltah < ARI.TS1 Then
                    ARI.TS1 = ARI.TS1 - Delt
                    J = 99
                End If
            Next J
        Next I

    End Sub

    Public Sub SurfTemAtOutlet()

        Dim Deltah, Delt As Single
        Dim I, J As Short
        Dim T1, TW1 As Single

        T1 = ARI.T1_Entering_DryBulb
        TW1 = ARI.TW1
        If ARI.IsSprayCoil <> 0 Then
            TW1 = ARI.T21
            T1 = ARI.TW1
        End If
        Delt = T1 - TW1

        ARI.TS2 = TW1
        For I = 1 To 4
            Delt = Delt / 10
            For J = 1 To 10
                ARI.TS2 = ARI.TS2 + Delt
                ARI.X = ARIAbsUmidity(ARI.TS2, ARI.TS2, ARI.Pbatter)
                ARI.EnthJ = AirEnthal(ARI.TS2, ARI.X)
                ARI.HS2 = ARI.EnthJ * ARI.F4
                ' Outlet balance anchored on TW1 and leaving enthalpy H2; HS2 holds the saturated
                ' enthalpy at the TS2 found.
                Deltah = ARI.TW1 + ARI.C * (ARI.H2 - ARI.HS2)
                If Deltah < ARI.TS2 Then
                    Exit For
                End If
            Next J
            ARI.TS2 = ARI.TS2 - Delt
        Next I

    End Sub

    Public Sub EffectSurfTemp()

        Dim Hsl, Delt, TW2 As Single
        Dim I, J As Short
        Dim TT1 As Single

        TT1 = ARI.T1_Entering_DryBulb
        TW2 = ARI.TW1
        If ARI.IsSprayCoil <> 0 Then
            TW2 = ARI.T21
            TT1 = ARI.TW1
        End If
        Delt = TT1 - TW2

        ARI.TES = TW2
        For I = 1 To 4
            Delt = Delt / 10
            For J = 1 To 10
                ARI.TES = ARI.TES + Delt
                ARI.X = ARIAbsUmidity(ARI.TES, ARI.TES, ARI.Pbatter)
                ARI.EnthJ = AirEnthal(ARI.TES, ARI.X)
                Hsl = ARI.EnthJ * ARI.F4
                ' TES is the temperature whose saturated-air enthalpy first exceeds HES, so its
                ' enthalpy matches HES to within the last step.
                If Hsl > ARI.HES Then
                    Exit For
                End If
            Next J
            ARI.TES = ARI.TES - Delt
        Next I

    End Sub


    Public Sub LeavingCondit()

        Dim Hsl, Delt, TDewp, Tt, T1, TW1 As Single
        Dim I, J As Short

        Tt = ARI.H2 / ARI.F4
        ' The leaving dry bulb is raised to at least the saturation temperature for enthalpy H2 at
        ' PRESS_Ata.
        TDewp = Get_Satur_Temp(Tt, ARI.PRESS_Ata)
        If ARI.T2_Leaving_dry_bulb < TDewp Then ARI.T2_Leaving_dry_bulb = TDewp
        T1 = ARI.T2_Leaving_dry_bulb
        TW1 = ARI.TW1
        If ARI.IsSprayCoil <> 0 Then
            TW1 = ARI.T21
            T1 = ARI.T2_Leaving_dry_bulb
        End If
        Delt = T1 - TW1

        ARI.T2wb_Leaving_Air_Wet_Bulb = TW1
        ' Five passes instead of four give one more decimal place for the leaving wet bulb; it
        ' stops where air enthalpy at T2 first exceeds H2.
        For I = 1 To 5
            Delt = Delt / 10
            For J = 1 To 10
                ARI.T2wb_Leaving_Air_Wet_Bulb = ARI.T2wb_Leaving_Air_Wet_Bulb + Delt
                ARI.X = ARIAbsUmidity(ARI.T2_Leaving_dry_bulb, ARI.T2wb_Leaving_Air_Wet_Bulb, ARI.Pbatter)
                ARI.EnthJ = AirEnthal(ARI.T2_Leaving_dry_bulb, ARI.X)
                Hsl = ARI.EnthJ * ARI.F4
                If Hsl > ARI.H2 Then
                    Exit For
                End If
            Next J
            ARI.T2wb_Leaving_Air_Wet_Bulb = ARI.T2wb_Leaving_Air_Wet_Bulb - Delt
        Next I

        ' x2 is X times 1000. For non-spray coils it is capped at the entering x1, so the leaving
        ' humidity ratio is never reported above the entering value.
        ARI.x2 = ARI.X * 1000
        If ARI.IsSprayCoil = 0 Then
            If ARI.x2 > ARI.x1 Then
                ARI.x2 = ARI.x1
                ARI.X = ARI.x2 / 1000
            End If
        End If

        ARI.UR2 = ARIRelHum(ARI.T2_Leaving_dry_bulb, ARI.X, ARI.Pbatter)
        ' A humidity over 100 or a wet bulb above the dry bulb is reported as saturated air: UR2
        ' becomes 100 and the dry bulb takes the wet-bulb value.
        If ARI.UR2 > 100 Or ARI.T2wb_Leaving_Air_Wet_Bulb > ARI.T2_Leaving_dry_bulb Then
            ARI.UR2 = 100
            ARI.T2_Leaving_dry_bulb = ARI.T2wb_Leaving_Air_Wet_Bulb
        End If

    End Sub

    Public Sub calc4105()
        ' CROSS_FACTOR is reset to 1 on each call before calc4105_DO runs.
        ARI.CROSS_FACTOR = 1
        calc4105_DO()
    End Sub

End Module
