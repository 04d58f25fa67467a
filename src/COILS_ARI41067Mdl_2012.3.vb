Option Compare Text

Partial Module COILS_ARI41067Mdl_2012

    ''' <summary>
    ''' Rates the coil from the values in ARI and writes its results back to ARI. RaD and RaW
    ''' are scaled in place, so calling this again on the same ARI compounds the scaling.
    ''' </summary>
    Public Sub calc4106_DO()

        'TO BE USED FOR SA CALCULATIONS

        'THIS SECTION SETS BASE PARAMETERS
        Dim AFF As Single

        'This was a part of Aripar --------------------------------------
        AFF = (ARI.DI ^ 2 * 3.1416 / 4)
        'AIX = TUBE INTERNAL AREA, SQUARE M
        ARI.AIX = AFF * ARI.NC / 1000000.0!

        ' A given water flow sets the temperature rise. Otherwise the flow is derived from the
        ' entering and leaving water temperatures.
        If ARI.WWI > 0 Then
            'ENTERING FACE VELOCITY
            ARI.WW = ARI.WWI
            'WATER TEMPERUATRE RISE
            ARI.DTW = ARI.QT / ARI.WW / (ARI.F4 * 1000.0!)
            'LEAVING WATER TEMPERATURE
            ARI.TW2 = ARI.TW1 + ARI.DTW
            ' On a spray coil the water cools, so the leaving water temperature falls by DTW.
            If ARI.IsSprayCoil <> 0 Then
                ARI.TW2 = ARI.TW1 - ARI.DTW
            End If
        Else
            'WATER TEMPERUATRE RISE
            ARI.DTW = Math.Abs(ARI.TW1 - ARI.TW2)
            'ENTERING FACE VELOCITY
            ARI.WW = ARI.QT / ARI.DTW / (ARI.F4 * 1000.0!)
        End If

        'IF <> 0 THEN CATALOGUE COIL
        If ARI.CATALOGO <> 0 Then
            ' A catalogue coil fixes the water velocity and derives the circuit count from it.
            ARI.VW = 1.2192
            'Number of circuits
            ARI.NC = ARI.WW / AFF / ARI.VW * 1000.0!
        Else
            'WATER VELOCITY
            ARI.VW = ARI.WW / AFF / ARI.NC * 1000.0!
        End If

        'AVERAGE WATER TEMPERATURE J2-J1
        'CHANGED 10/20/2009
        ARI.TWMforFW = (ARI.TW1 + ARI.TW2) / 2.0!

        'SURFACE UTILIZATION
        ARI.SUP1 = ARI.AO / ARI.AF / ARI.NR
        'THE APPROACH
        ARI.LE = 0.001 * (ARI.LS * ARI.RealTotNT / ARI.NC + ARI.KB * (ARI.RealTotNT / ARI.NC - 1))

        'WATER SIDE FILM COEFFICIENTS KW/SQM C
        ARI.FW = 4209.15 * (1.352 + 0.0198 * ARI.TWMforFW) * (ARI.VW ^ 0.8) / (ARI.DI ^ 0.2)

        'CHECK TO SEE IF A FILM VALUE WAS PASSED
        If ARI.HiInput > 0 Then ARI.FW = ARI.HiInput

        'WATER SIDE THERMAL RESISTANCE
        ARI.RW = ARI.b * (1 / ARI.FW + ARI.FF)
        'AIR SIDE COEFFICIENT

        AriCoeffs()

        Dim DTD As Single
        Dim WetTB As Single

        'SURTACE FACTOR
        Dim RaDord As Single
        Dim RaWord As Single

        ' Keeps the unscaled resistances, because CAppr below must use RaW before the surface
        ' and cross factors are applied.
        RaDord = ARI.RaD
        RaWord = ARI.RaW

        Dim FP_HS As Single

        Dim Chels As Boolean = True
        ' These overwrite ARI.RaD and ARI.RaW, and the changes stay after the sub ends.
        ARI.RaD = ARI.RaD * ARI.SurfFactVal
        ARI.RaW = ARI.RaW * ARI.SurfFactVal

        'SENSIBLE COOL SECTION CALCULATION 
        '****************************
        Dim ALone As Boolean = True  'realized performance
        ARI.RaD = ARI.RaD / ARI.CROSS_FACTOR
        ARI.RaW = ARI.RaW / ARI.CROSS_FACTOR

        'FINDS THE AIR SIDE THERMAL RESISTANCE
        ARI.FA = 1 / ARI.RaD

        'Note cross_factor handled at top
        'ACTUAL DRY SECTION FIN EFFICIENCY
        ARI.f = ARI.FA
        'FinEffic routine does not have assignment to iTEMP like original
        'find RF and RD*A

        FinEffic()

        'finds rmd
        ARI.RMD = ARI.RF + ARI.RT

        ARI.WA = ARI.WA60
        'DRY COIL FRONTAL AREA

        ARI.CAppr = (ARI.RW + ARI.RMD) / (1.018 * RaWord)
        ' Slope of water temperature against air enthalpy, used to place the dry/wet boundary.
        ARI.y = (ARI.TW2 - ARI.TW1) / (ARI.h1 - ARI.H2)

        'LEAVING DEW POINT ENTHALPY FOR DRY SECTION
        EnteringDewPoint()

        If ARI.IsSprayCoil = 0 Then
            ' Returns before any area, row or pressure result is set, so those keep their
            ' earlier values.
            If ARI.T21 < ARI.TW1 Then Exit Sub
        End If

        If ARI.IsSprayCoil <> 0 Then
            ARI.HB = ARI.h1
        Else
            ARI.HB = (ARI.T21 - ARI.TW2 + ARI.y * ARI.h1 + ARI.CAppr * ARI.H21) / (ARI.CAppr + ARI.y)
        End If

        'CHECKS TO SEE IF AIR GOES LONG LINE 50 IN NEXT PROC
        ARI.BAGN = "PAR"
        ' A boundary at or above the entering enthalpy means the whole coil is wet.
        If ARI.HB >= ARI.h1 Then
            ARI.BAGN = "TOT"
            SetAllWet()
        End If

        If ARI.IsSprayCoil <> 0 Then
            ARI.TWB = ARI.TW2
        ElseIf ARI.HB < ARI.H2 Then
            ARI.HB = ARI.H2

            'CHANGED 042700
            ARI.BAGN = "DRY"
            ARI.TWB = ARI.TW1
        Else
            'CORRECTION FROM 020298
            ARI.TWB = ARI.TW2 - ARI.y * (ARI.h1 - ARI.HB)
        End If

        'AIR-WATER INTERFACE TEMPERATURE (TWm) AT MEAN BATH HEIGHT (HM)
        'CHANGED 042700
        ARI.HB1 = ARI.HB
        ARI.TWB1 = ARI.TWB

        ' Midpoint of the wet section, from the boundary down to the leaving state.
        ARI.TWm = (ARI.TW1 + ARI.TWB) / 2.0!
        ARI.HM = (ARI.HB + ARI.H2) / 2.0!
        'SENSIBLE COOLING SECTION

        FindSurfTemp()
        'ALSO THE NEW AIR DEW POINT
        'CHANGED 042700
        ARI.X = ARIAbsUmidity(ARI.TSM, ARI.TSM, ARI.Pbatter)
        'THE ENTHALPY
        ARI.EnthJ = AirEnthal(ARI.TSM, ARI.X)
        ARI.J1 = ARI.EnthJ
        'CALCULATES THE AVERAGE AIR SPECIFIC HEAT FROM SURFACE TEMP AND TB

        FP_HS = AirConst.DryCp + AirConst.SteamSensible2 * ARI.X

        'CALCULATES THE WARMING BY THE FAN
        'THE T2''S WETBULB TEMPERATURE
        ARI.CpARI = 1.018!
        ' A 0.1 degree step gives the slope of saturated enthalpy. For example, J2 - J1 = 0.3
        ' with FP_HS = 1.0 gives M2CP = 3.
        ARI.T = ARI.TSM + 0.1
        'CHANGED 042700
        ARI.X = ARIAbsUmidity(ARI.T, ARI.T, ARI.Pbatter)
        ARI.EnthJ = AirEnthal(ARI.T, ARI.X)
        ARI.J2 = ARI.EnthJ
        'ASSUMES FANS UPSTREAM
        ARI.M2CP = (ARI.J2 - ARI.J1) / (0.1 * FP_HS)

        'SE*TS THE DRY-WET LIMIT
        ARI.FAW = ARI.M2CP / ARI.RaW
        'DRY SECTION BALANCE FIN EFFIC
        ARI.f = ARI.FAW

        'FINDS THE EFFICIENCY
        FinEffic()
        'DRY THE RM
        ARI.RMW = ARI.RF + ARI.RT

        'FINDS THE RW TIMES A
        ARI.C = (ARI.RW + ARI.RMW) / (ARI.CpARI * ARI.RaW)

        If ARI.IsSprayCoil <> 0 Then
            ARI.HB = ARI.h1
        Else
            ' Same balance as above, now using the wet surface resistance C.
            ARI.HB = (ARI.T21 - ARI.TW2 + ARI.y * ARI.h1 + ARI.C * ARI.H21) / (ARI.C + ARI.y)
        End If
        'CHECKS TO SEE IF AIR GOES LONG LINE 152
        ARI.BAGN = "PAR"
        If ARI.HB >= ARI.h1 Then
            ARI.BAGN = "TOT"
            SetAllWet()
        Else
            If ARI.HB < ARI.H2 Then
                ARI.HB = ARI.H2
                ARI.BAGN = "DRY"
                ARI.TWB = ARI.TW1
            Else
                ARI.TWB = ARI.TW2 - ARI.y * (ARI.h1 - ARI.HB)
            End If

            'CONDENSATE HEADER
            'CHANGED 042700

            ARI.QTD = ARI.WA * (ARI.h1 - ARI.HB)
            ' Only sensible heat leaves the air in the dry section. For example, WA = 2 and
            ' QTD = 20 lower TB by 20 / (1.018 * 2) = 9.82.
            ARI.TB = ARI.T1_Entering_DryBulb - ARI.QTD / (ARI.CpARI * ARI.WA)

            DTD = ARI.T1_Entering_DryBulb - ARI.TW2
            WetTB = ARI.TB - ARI.TWB
            ' A ratio at or below zero has no logarithm, so DTM is set to a tiny value
            ' instead.
            If (DTD / WetTB) <= 0 Then
                'MEAN LOGAR.TEMP.DIFF.
                ARI.DTM = 0.0000000001
            Else
                'MEAN LOGAR.TEMP.DIFF.
                ARI.DTM = (DTD - WetTB) / Math.Log(DTD / WetTB)
            End If
            ARI.ACD = ARI.QTD * (ARI.RW + ARI.RaD + ARI.RMD) / ARI.DTM
            Chels = False
            ARI.QTW = ARI.QT - ARI.QTD

            'INITIAL VALUE
            ARI.TS1 = ARI.T21
        End If

        'CORRECTION FROM 020298
        SurfTempAtInlet()

        ARI.BAGN = "PAR"
        If ARI.HB >= ARI.h1 Then
            If ARI.IsSprayCoil <> 0 Then
                ARI.BAGN = "TOT"
                SetAllWet()
            Else
                ' Only a surface temperature below T21 turns the coil all wet. Otherwise TS1
                ' is clamped to T21 and the coil stays partly wet.
                If Not (ARI.TS1 < ARI.T21) Then
                    ARI.TS1 = ARI.T21
                Else
                    'is aired leaving
                    'CHANGED 042700
                    ARI.BAGN = "TOT"
                    SetAllWet()
                End If
            End If
        End If

        'Find the HS2 air surface enthalpy at the interface point
        If ARI.IsSprayCoil = 0 Then
            ' The 0.001 tolerance treats a boundary almost at H2 as fully dry.
            If ARI.HB <= (ARI.H2 + 0.001) Then
                ARI.HB = ARI.H2
                ARI.BAGN = "DRY"
            End If
        End If

        SurfTemAtOutlet()

        If ARI.QTD > 0 Then
            ARI.HS1 = ARI.H21
        End If

        Dim R As Single
        ' Both end differences must share a sign for the log mean below.
        R = (ARI.HB - ARI.HS1) / (ARI.H2 - ARI.HS2)

        If R > 0 Then

            'calculates the enhtalpy across the dry surface coil
            ARI.DHM = (ARI.HB - ARI.HS1 - (ARI.H2 - ARI.HS2)) / Math.Log(R)

            If ARI.IsSprayCoil <> 0 Then
                ' Sign flip so the spray coil's wet area comes out positive.
                ARI.DHM = -ARI.DHM
            End If

            ARI.ACW = ARI.CpARI * ARI.RaW * ARI.QTW / ARI.DHM
            ALone = False
        Else
            'PLANESCOILS ARE NEAR ZERO
            ARI.ACW = 999999
        End If

        ' A dry coil overrides the 999999 placeholder with zero wet area.
        If ARI.BAGN = "DRY" Then
            ARI.ACW = 0
        End If

        ' Rows scale with the area needed. For example, NR = 4, AC = 12 and AO = 10 give NrReq
        ' = 4.8.
        ARI.AC = ARI.ACD + ARI.ACW
        'Finds nr
        ARI.NrReq = ARI.NR * ARI.AC / ARI.AO
        'CONTACT FACTOR
        ARI.CC = ARI.ACW / (ARI.CpARI * ARI.RaD * ARI.WA60)

        'Gives air-effectiveness  (CAVEAT = EC DPND. ON FA )
        ARI.EC = Math.Exp(-ARI.CC)
        'Gives condensate surface enthalpy necessary from 1 nr
        If ARI.EC <> 1 Then
            ' EC is 1 only when CC is zero, which would divide by zero, so -10000 is stored
            ' instead.
            ARI.HES = ARI.HB - (ARI.HB - ARI.H2) / (1 - ARI.EC)
        Else
            ARI.HES = -10000
        End If

        EffectSurfTemp()

        'TERMINAL(LEAVING) TEMP.
        ARI.T2_Leaving_dry_bulb = ARI.TES + (ARI.TB - ARI.TES) * ARI.EC
        'LEAVING CONDITIONS
        LeavingCondit()

        ' dry/wet secion air-setting pressure drop
        If ARI.IsCHC410Program Then
            'NOTE pressure droip difference here from old programs
            ARI.DPAJ = WetAirDP()
        Else
            If ARI.StandardCalc Then
                ' Area-weighted. For example, ACD = 3 and ACW = 9 weight the dry drop by 0.25
                ' and the wet drop by 0.75.
                ARI.DPAJ = DryAirDP() * ARI.ACD / ARI.AC + WetAirDP() * ARI.ACW / ARI.AC
            Else
                ARI.DPAJ = WetAirDP()
            End If
        End If

        If ARI.IsSprayCoil <> 0 Then
            ' The spray coil factor is applied after whichever air pressure drop was chosen.
            ARI.DPAJ = ARI.DPAJ * 1.3
        End If

        ARI.dpw = WaterDP()

        ARI.RC = Math.Abs(ARI.CpARI * (ARI.T1_Entering_DryBulb - ARI.T2_Leaving_dry_bulb) / (ARI.h1 - ARI.H2))

        ' Sensible ratio is capped at 1.
        If ARI.RC > 1 Then
            ARI.RC = 1
        End If

    End Sub

    ''' <summary>
    ''' No dry section: the boundary sits at the entering state and the wet section takes the
    ''' whole load.
    ''' </summary>
    Private Sub SetAllWet()
        ARI.HB = ARI.h1
        ARI.TWB1 = ARI.TW2
        ARI.QTD = 0
        ARI.TB = ARI.T1_Entering_DryBulb
        ARI.TWB = ARI.TW2
        ARI.DTM = 0
        ARI.ACD = 0
        ARI.QTW = ARI.QT
    End Sub
End Module
