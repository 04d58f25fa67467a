' Rates a finned coil that exchanges heat between air and a liquid in its tubes (glycol, oil or a
' special fluid). All inputs and results pass through the shared record COILS_AriDataTyp_2012.ARI,
' which the caller fills beforehand. calc4109_DO first sets geometry, liquid flow and the
' liquid-side coefficient. It then iterates the tube wall temperature while splitting the air path
' at enthalpy HB into a dry part and a wet part, recorded in BAGN as "DRY", "PAR" or "TOT". From
' that split it derives the dry area ACD, the wet area ACW, the rows needed, the leaving air
' state, the pressure drops and RC. The order of helper calls matters because they are interleaved
' with field writes; for example, FinEffic runs once with f set to the dry coefficient and once
' with the wet one.
Option Compare Text
Imports PELNEDOR.COILS_AriDataTyp_2012
Imports System
Partial Module COILS_ARI41067Mdl_2012 'file subroutines added

    Public Sub calc4109_DO()
        ' SUP1 is the available area AO divided by AF and by the row count NR.
        COILS_AriDataTyp_2012.ARI.SUP1 = COILS_AriDataTyp_2012.ARI.AO / COILS_AriDataTyp_2012.ARI.AF / COILS_AriDataTyp_2012.ARI.NR
        ' AIX is one tube's inner cross-section times the circuit count NC, scaled by 1e6; with DI
        ' = 10 it gives 78.54 * NC / 1e6.
        COILS_AriDataTyp_2012.ARI.AIX = COILS_AriDataTyp_2012.ARI.DI ^ 2 * 3.1416 / 4 * COILS_AriDataTyp_2012.ARI.NC / 1000000.0!
        ' LE counts straight lengths plus one bend length KB per pass after the first. For
        ' example, LS = 1000, RealTotNT = TotNT = 24, NC = 4 and KB = 50 give 0.001 * (6000 + 250)
        ' = 6.25.
        COILS_AriDataTyp_2012.ARI.LE = 0.001 * (COILS_AriDataTyp_2012.ARI.LS * COILS_AriDataTyp_2012.ARI.RealTotNT / COILS_AriDataTyp_2012.ARI.NC + COILS_AriDataTyp_2012.ARI.KB * (COILS_AriDataTyp_2012.ARI.TotNT / COILS_AriDataTyp_2012.ARI.NC - 1.0!))
        EnteringDewPoint()
        ' The Then branch is empty on purpose so that spray coils always continue. Any other coil
        ' skips the whole calculation, jumping to the end, when T21 (read after EnteringDewPoint)
        ' is below TW1.
        If COILS_AriDataTyp_2012.ARI.IsSprayCoil <> 0 Then
        ElseIf COILS_AriDataTyp_2012.ARI.T21 < COILS_AriDataTyp_2012.ARI.TW1 Then
            GoTo Label_4109_10
        End If
        AriCoeffs()
        ' Inx2 and Inx3 are Variants here because only j carries the As Short clause.
        Dim Inx2, Inx3, j As Short, tsx1, tdbAtTgmEstim, surftempAtTgmEstim, DhsMin, dhabdhs As Single
        Dim check As Boolean
        Dim Raddum As Single, Rawdum As Single
        Dim rer1, rer2, rer3, RerMax As Single
        Dim del1 As Single
        Dim refriteration As Boolean
        check = True
        ' The unscaled RaD and RaW are kept before scaling. Only Rawdum is read later, in CAppr.
        ' The scaled RaD and RaW stay in ARI and are used by every other step in this routine.
        Raddum = COILS_AriDataTyp_2012.ARI.RaD
        Rawdum = COILS_AriDataTyp_2012.ARI.RaW
        COILS_AriDataTyp_2012.ARI.RaD *= COILS_AriDataTyp_2012.ARI.SurfFactVal 'Surf factor added
        COILS_AriDataTyp_2012.ARI.RaW *= COILS_AriDataTyp_2012.ARI.SurfFactVal
        refriteration = True

        COILS_AriDataTyp_2012.ARI.RaD /= COILS_AriDataTyp_2012.ARI.CROSS_FACTOR 'Cross Factor
        COILS_AriDataTyp_2012.ARI.RaW /= COILS_AriDataTyp_2012.ARI.CROSS_FACTOR
Label_4109_3:
        ' FinEffic runs with f set to the dry-surface coefficient 1 / RaD. RMD is then taken from
        ' RF + RT as they stand right after that call.
        COILS_AriDataTyp_2012.ARI.FA = 1.0! / COILS_AriDataTyp_2012.ARI.RaD
        COILS_AriDataTyp_2012.ARI.f = COILS_AriDataTyp_2012.ARI.FA 'Added 30/03/96
        FinEffic() ' Internal subroutine '
        COILS_AriDataTyp_2012.ARI.RMD = COILS_AriDataTyp_2012.ARI.RF + COILS_AriDataTyp_2012.ARI.RT
        COILS_AriDataTyp_2012.ARI.WA = COILS_AriDataTyp_2012.ARI.WA60
        ' A given mean liquid temperature overrides the average of TW1 and TW2. Property lookups
        ' are skipped for Speciale and Olio fluids, so their properties must already be in ARI.
        If COILS_AriDataTyp_2012.ARI.GlycolTwmInp <> 0 Then
            COILS_AriDataTyp_2012.ARI.TWMforFW = COILS_AriDataTyp_2012.ARI.GlycolTwmInp
            If Not ((COILS_AriDataTyp_2012.ARI.FluidoInt = COILS_AriDataTyp_2012.ARI.FluidCod.Speciale) Or (COILS_AriDataTyp_2012.ARI.FluidoInt = COILS_AriDataTyp_2012.ARI.FluidCod.Olio)) Then
                GlycAtTwmInp()
            End If
        Else
            COILS_AriDataTyp_2012.ARI.TWMforFW = (COILS_AriDataTyp_2012.ARI.TW1 + COILS_AriDataTyp_2012.ARI.TW2) / 2.0!
            If Not ((COILS_AriDataTyp_2012.ARI.FluidoInt = COILS_AriDataTyp_2012.ARI.FluidCod.Speciale) Or (COILS_AriDataTyp_2012.ARI.FluidoInt = COILS_AriDataTyp_2012.ARI.FluidCod.Olio)) Then
                GlycAtTMED()
            End If
        End If
        ' Without an input flow WWI, the mass flow comes from the energy balance. For example, QT
        ' = 10000, DTW = 5 and CpGlycol = 4.18 give WW ≈ 478.5. If TW1 equals TW2, DTW is 0 and WW
        ' becomes infinite in Single arithmetic.
        If Not (COILS_AriDataTyp_2012.ARI.WWI > 0) Then
            COILS_AriDataTyp_2012.ARI.DTW = Math.Abs(COILS_AriDataTyp_2012.ARI.TW1 - COILS_AriDataTyp_2012.ARI.TW2)
            COILS_AriDataTyp_2012.ARI.WW = COILS_AriDataTyp_2012.ARI.QT / COILS_AriDataTyp_2012.ARI.DTW / COILS_AriDataTyp_2012.ARI.CpGlycol
        Else
            COILS_AriDataTyp_2012.ARI.WW = COILS_AriDataTyp_2012.ARI.WWI * 1000.0! * COILS_AriDataTyp_2012.ARI.DensGlycol
        End If
        COILS_AriDataTyp_2012.ARI.GlycolMassVel = COILS_AriDataTyp_2012.ARI.WW / COILS_AriDataTyp_2012.ARI.AIX
        COILS_AriDataTyp_2012.ARI.VW = COILS_AriDataTyp_2012.ARI.GlycolMassVel / COILS_AriDataTyp_2012.ARI.DensGlycol / 1000000.0!
        COILS_AriDataTyp_2012.ARI.Reynolds = 1000 * COILS_AriDataTyp_2012.ARI.VW * COILS_AriDataTyp_2012.ARI.DI * COILS_AriDataTyp_2012.ARI.DensGlycol / COILS_AriDataTyp_2012.ARI.VisGlycol
        COILS_AriDataTyp_2012.ARI.Prandtl = COILS_AriDataTyp_2012.ARI.CpGlycol * COILS_AriDataTyp_2012.ARI.VisGlycol / COILS_AriDataTyp_2012.ARI.kGlycol
        ' Three correlations are computed and the largest is kept. For Re = 10000 and DI/LS =
        ' 0.01: rer1 ≈ 36.5, rer2 ≈ 0.116 * 336.3 * 1.047 ≈ 40.8 and rer3 ≈ 8.6, so rer2 wins and
        ' Colburn ≈ 0.00408.
        rer1 = 0.023 * COILS_AriDataTyp_2012.ARI.Reynolds ^ (0.8)
        rer2 = 0.116 * (COILS_AriDataTyp_2012.ARI.Reynolds ^ (0.666) - 125) * (1 + (COILS_AriDataTyp_2012.ARI.DI / COILS_AriDataTyp_2012.ARI.LS) ^ (0.666))
        rer3 = 1.86 * (COILS_AriDataTyp_2012.ARI.Reynolds * (COILS_AriDataTyp_2012.ARI.DI / COILS_AriDataTyp_2012.ARI.LS)) ^ (0.333)
        RerMax = rer1
        If rer2 > RerMax Then RerMax = rer2
        If rer3 > RerMax Then RerMax = rer3
        COILS_AriDataTyp_2012.ARI.Colburn = RerMax / COILS_AriDataTyp_2012.ARI.Reynolds
        ' With a given flow, the liquid temperature change follows from QT. TW2 is then TW1 plus
        ' DTW, or TW1 minus DTW for a spray coil, which overwrites any TW2 the caller supplied.
        If COILS_AriDataTyp_2012.ARI.WWI > 0 Then
            COILS_AriDataTyp_2012.ARI.DTW = COILS_AriDataTyp_2012.ARI.QT / (COILS_AriDataTyp_2012.ARI.WW * COILS_AriDataTyp_2012.ARI.CpGlycol)
            COILS_AriDataTyp_2012.ARI.TW2 = COILS_AriDataTyp_2012.ARI.TW1 + COILS_AriDataTyp_2012.ARI.DTW
            If COILS_AriDataTyp_2012.ARI.IsSprayCoil <> 0 Then COILS_AriDataTyp_2012.ARI.TW2 = COILS_AriDataTyp_2012.ARI.TW1 - COILS_AriDataTyp_2012.ARI.DTW
        End If
        ' y is the liquid temperature change per unit of air enthalpy change. It links any air
        ' enthalpy on the coil to the liquid temperature at the same point. It divides by zero if
        ' h1 equals H2.
        COILS_AriDataTyp_2012.ARI.y = (COILS_AriDataTyp_2012.ARI.TW2 - COILS_AriDataTyp_2012.ARI.TW1) / (COILS_AriDataTyp_2012.ARI.h1 - COILS_AriDataTyp_2012.ARI.H2)
        ' tsx1 holds the previous wall temperature estimate, starting from the mean liquid
        ' temperature; the loop stops when successive estimates differ by less than 1.
        tsx1 = COILS_AriDataTyp_2012.ARI.TWMforFW
        COILS_AriDataTyp_2012.ARI.TubeWallTemp = tsx1
        Inx2 = 0
        Do
            If Not ((COILS_AriDataTyp_2012.ARI.FluidoInt = COILS_AriDataTyp_2012.ARI.FluidCod.Speciale) Or (COILS_AriDataTyp_2012.ARI.FluidoInt = COILS_AriDataTyp_2012.ARI.FluidCod.Olio)) Then GlycAtWallTemp()
            COILS_AriDataTyp_2012.ARI.ViscRatio = (COILS_AriDataTyp_2012.ARI.TubeWallVisc / COILS_AriDataTyp_2012.ARI.VisGlycol) ^ 0.14
            ' In VB, 2 / 3 is floating division, so the Prandtl exponent is about 0.667, not 0. A
            ' positive HiInput replaces this computed coefficient entirely.
            COILS_AriDataTyp_2012.ARI.FW = COILS_AriDataTyp_2012.ARI.Colburn * COILS_AriDataTyp_2012.ARI.CpGlycol * COILS_AriDataTyp_2012.ARI.GlycolMassVel / (COILS_AriDataTyp_2012.ARI.ViscRatio * COILS_AriDataTyp_2012.ARI.Prandtl ^ (2 / 3)) ' Water side heat trasfer coeff
            If COILS_AriDataTyp_2012.ARI.HiInput > 0 Then COILS_AriDataTyp_2012.ARI.FW = COILS_AriDataTyp_2012.ARI.HiInput
            ' RW is the liquid-side resistance, including fouling FF, scaled by b.
            COILS_AriDataTyp_2012.ARI.RW = COILS_AriDataTyp_2012.ARI.b * (1.0! / COILS_AriDataTyp_2012.ARI.FW + COILS_AriDataTyp_2012.ARI.FF)
            COILS_AriDataTyp_2012.ARI.CAppr = (COILS_AriDataTyp_2012.ARI.RW + COILS_AriDataTyp_2012.ARI.RMD) / (1.018 * Rawdum)
            If COILS_AriDataTyp_2012.ARI.IsSprayCoil <> 0 Then
                COILS_AriDataTyp_2012.ARI.HB = COILS_AriDataTyp_2012.ARI.h1
                GoTo Label_4109_24
            End If
            ' HB is the air enthalpy where the coil surface turns wet, from a linear balance using
            ' CAppr as the resistance ratio. A spray coil fixes HB at h1, which always classifies
            ' it as "TOT".
            COILS_AriDataTyp_2012.ARI.HB = (COILS_AriDataTyp_2012.ARI.T21 - COILS_AriDataTyp_2012.ARI.TW2 + COILS_AriDataTyp_2012.ARI.y * COILS_AriDataTyp_2012.ARI.h1 + COILS_AriDataTyp_2012.ARI.CAppr * COILS_AriDataTyp_2012.ARI.H21) / (COILS_AriDataTyp_2012.ARI.CAppr + COILS_AriDataTyp_2012.ARI.y)
Label_4109_24:
            COILS_AriDataTyp_2012.ARI.BAGN = "PAR"
            ' Classification: HB at or above h1 means the coil is wet from the inlet ("TOT"). HB
            ' below H2 is clamped to H2 and the coil is treated as all dry, with TWB = TW1.
            ' Otherwise it is partly wet ("PAR").
            If COILS_AriDataTyp_2012.ARI.HB < COILS_AriDataTyp_2012.ARI.h1 Then GoTo Label_4109_8
            COILS_AriDataTyp_2012.ARI.BAGN = "TOT"
            SetAllWet() 'internal subroutine
Label_4109_8:
            If COILS_AriDataTyp_2012.ARI.IsSprayCoil <> 0 Then
                COILS_AriDataTyp_2012.ARI.TWB = COILS_AriDataTyp_2012.ARI.TW2
                GoTo Label_4109_36
            End If
            If COILS_AriDataTyp_2012.ARI.HB >= COILS_AriDataTyp_2012.ARI.H2 Then GoTo Label_4109_46
            COILS_AriDataTyp_2012.ARI.HB = COILS_AriDataTyp_2012.ARI.H2
            COILS_AriDataTyp_2012.ARI.BAGN = "DRY"
            COILS_AriDataTyp_2012.ARI.TWB = COILS_AriDataTyp_2012.ARI.TW1
            GoTo Label_4109_36
Label_4109_46:
            ' TWB is the liquid temperature at the dry/wet boundary, moved back from TW2 by y
            ' times the air enthalpy drop before the boundary.
            COILS_AriDataTyp_2012.ARI.TWB = COILS_AriDataTyp_2012.ARI.TW2 - COILS_AriDataTyp_2012.ARI.y * (COILS_AriDataTyp_2012.ARI.h1 - COILS_AriDataTyp_2012.ARI.HB)
Label_4109_36:
            COILS_AriDataTyp_2012.ARI.HB1 = COILS_AriDataTyp_2012.ARI.HB
            COILS_AriDataTyp_2012.ARI.TWB1 = COILS_AriDataTyp_2012.ARI.TWB
            COILS_AriDataTyp_2012.ARI.TWm = (COILS_AriDataTyp_2012.ARI.TW1 + COILS_AriDataTyp_2012.ARI.TWB) / 2.0!
            COILS_AriDataTyp_2012.ARI.HM = (COILS_AriDataTyp_2012.ARI.HB + COILS_AriDataTyp_2012.ARI.H2) / 2.0!
            FindSurfTemp() 'internal subroutine Finds SaturateSurfaceTemp at Tgm
            ' X is taken at saturation (dry bulb equal to dew point at TSM). The enthalpy is then
            ' re-evaluated 0.1 higher, so M2CP is the slope of the saturated enthalpy curve over
            ' the moist-air heat capacity del1.
            COILS_AriDataTyp_2012.ARI.X = ARIAbsUmidity(COILS_AriDataTyp_2012.ARI.TSM, COILS_AriDataTyp_2012.ARI.TSM, COILS_AriDataTyp_2012.ARI.Pbatter)
            COILS_AriDataTyp_2012.ARI.EnthJ = AirEnthal(COILS_AriDataTyp_2012.ARI.TSM, COILS_AriDataTyp_2012.ARI.X)
            COILS_AriDataTyp_2012.ARI.J1 = COILS_AriDataTyp_2012.ARI.EnthJ
            del1 = COILS_AriDataTyp_2012.AirConst.DryCp + COILS_AriDataTyp_2012.AirConst.SteamSensible2 * COILS_AriDataTyp_2012.ARI.X
            COILS_AriDataTyp_2012.ARI.T = COILS_AriDataTyp_2012.ARI.TSM + 0.1
            COILS_AriDataTyp_2012.ARI.X = ARIAbsUmidity(COILS_AriDataTyp_2012.ARI.T, COILS_AriDataTyp_2012.ARI.T, COILS_AriDataTyp_2012.ARI.Pbatter)
            COILS_AriDataTyp_2012.ARI.EnthJ = AirEnthal(COILS_AriDataTyp_2012.ARI.T, COILS_AriDataTyp_2012.ARI.X)
            COILS_AriDataTyp_2012.ARI.J2 = COILS_AriDataTyp_2012.ARI.EnthJ
            COILS_AriDataTyp_2012.ARI.M2CP = (COILS_AriDataTyp_2012.ARI.J2 - COILS_AriDataTyp_2012.ARI.J1) / (0.1 * del1)
            ' FAW is the wet-surface coefficient. The second FinEffic call uses it, and RMW is
            ' read from RF + RT afterwards. This is why RMD must be taken before this point.
            COILS_AriDataTyp_2012.ARI.FAW = COILS_AriDataTyp_2012.ARI.M2CP / COILS_AriDataTyp_2012.ARI.RaW
            COILS_AriDataTyp_2012.ARI.f = COILS_AriDataTyp_2012.ARI.FAW 'Added 30/03/96
            FinEffic() '-----------------------------Internal subroutine
            COILS_AriDataTyp_2012.ARI.RMW = COILS_AriDataTyp_2012.ARI.RF + COILS_AriDataTyp_2012.ARI.RT
            COILS_AriDataTyp_2012.ARI.C = (COILS_AriDataTyp_2012.ARI.RW + COILS_AriDataTyp_2012.ARI.RMW) / (1.018 * COILS_AriDataTyp_2012.ARI.RaW)
            If COILS_AriDataTyp_2012.ARI.IsSprayCoil <> 0 Then 'added condition
                COILS_AriDataTyp_2012.ARI.HB = COILS_AriDataTyp_2012.ARI.h1
                GoTo Label_4109_21
            End If
            ' HB is recomputed with the wet ratio C. BAGN below still reflects the classification
            ' made earlier in this pass with CAppr.
            COILS_AriDataTyp_2012.ARI.HB = (COILS_AriDataTyp_2012.ARI.T21 - COILS_AriDataTyp_2012.ARI.TW2 + COILS_AriDataTyp_2012.ARI.y * COILS_AriDataTyp_2012.ARI.h1 + COILS_AriDataTyp_2012.ARI.C * COILS_AriDataTyp_2012.ARI.H21) / (COILS_AriDataTyp_2012.ARI.C + COILS_AriDataTyp_2012.ARI.y)
Label_4109_21:
            COILS_AriDataTyp_2012.ARI.MeanAirEnth = 0.5 * (COILS_AriDataTyp_2012.ARI.h1 + COILS_AriDataTyp_2012.ARI.H2)
            ' In the "DRY" case the wall temperature equals TWMforFW. On the first pass tsx1 holds
            ' that same value, so the loop exits immediately.
            If COILS_AriDataTyp_2012.ARI.BAGN = "DRY" Then
                COILS_AriDataTyp_2012.ARI.AirTempAtTgm = 0.0!
                COILS_AriDataTyp_2012.ARI.TubeWallTemp = COILS_AriDataTyp_2012.ARI.TWMforFW
                COILS_AriDataTyp_2012.ARI.SurfTempAtTgm = 0.0!
            ElseIf COILS_AriDataTyp_2012.ARI.BAGN = "PAR" And COILS_AriDataTyp_2012.ARI.MeanAirEnth >= COILS_AriDataTyp_2012.ARI.HB Then
                COILS_AriDataTyp_2012.ARI.AirTempAtTgm = COILS_AriDataTyp_2012.ARI.T1_Entering_DryBulb - 0.5 * COILS_AriDataTyp_2012.ARI.QT / (1.018 * COILS_AriDataTyp_2012.ARI.WA60)
                COILS_AriDataTyp_2012.ARI.TubeWallTemp = COILS_AriDataTyp_2012.ARI.TWMforFW + COILS_AriDataTyp_2012.ARI.RW * (COILS_AriDataTyp_2012.ARI.AirTempAtTgm - COILS_AriDataTyp_2012.ARI.TWm) / (COILS_AriDataTyp_2012.ARI.RaD + COILS_AriDataTyp_2012.ARI.RMD + COILS_AriDataTyp_2012.ARI.RW)
                COILS_AriDataTyp_2012.ARI.SurfTempAtTgm = 0.0!
            Else
                tdbAtTgmEstim = COILS_AriDataTyp_2012.ARI.T21
                surftempAtTgmEstim = COILS_AriDataTyp_2012.ARI.TWMforFW
                ' The spray coil swaps the starting pair, which reverses the search direction.
                If COILS_AriDataTyp_2012.ARI.IsSprayCoil <> 0 Then
                    surftempAtTgmEstim = COILS_AriDataTyp_2012.ARI.T21
                    tdbAtTgmEstim = COILS_AriDataTyp_2012.ARI.TWMforFW
                End If
                dhabdhs = tdbAtTgmEstim - surftempAtTgmEstim
                COILS_AriDataTyp_2012.ARI.SurfTempAtTgm = surftempAtTgmEstim
                ' The search runs coarse to fine. The starting gap is divided by 10 four times,
                ' each level stepping forward until DhsMin falls below the trial and then stepping
                ' back once. A gap of 10 gives steps of 1, 0.1, 0.01 and 0.001. AirEnthAtTgm keeps
                ' the value from the last trial evaluated, which lies one step past the final
                ' SurfTempAtTgm.
                For Inx3 = 1 To 4
                    dhabdhs /= 10.0!
                    For j = 1 To 10
                        COILS_AriDataTyp_2012.ARI.SurfTempAtTgm += dhabdhs
                        COILS_AriDataTyp_2012.ARI.X = ARIAbsUmidity(COILS_AriDataTyp_2012.ARI.SurfTempAtTgm, COILS_AriDataTyp_2012.ARI.SurfTempAtTgm, COILS_AriDataTyp_2012.ARI.Pbatter)
                        COILS_AriDataTyp_2012.ARI.EnthJ = AirEnthal(COILS_AriDataTyp_2012.ARI.SurfTempAtTgm, COILS_AriDataTyp_2012.ARI.X)
                        COILS_AriDataTyp_2012.ARI.AirEnthAtTgm = COILS_AriDataTyp_2012.ARI.EnthJ * COILS_AriDataTyp_2012.ARI.F4
                        DhsMin = COILS_AriDataTyp_2012.ARI.TWMforFW + COILS_AriDataTyp_2012.ARI.C * (COILS_AriDataTyp_2012.ARI.MeanAirEnth - COILS_AriDataTyp_2012.ARI.AirEnthAtTgm)
                        If DhsMin < COILS_AriDataTyp_2012.ARI.SurfTempAtTgm Then Exit For
                    Next
                    COILS_AriDataTyp_2012.ARI.SurfTempAtTgm -= dhabdhs
                Next
                ' The wall temperature adds the liquid resistance's share of the enthalpy
                ' potential between mean air and saturated surface.
                COILS_AriDataTyp_2012.ARI.TubeWallTemp = COILS_AriDataTyp_2012.ARI.TWMforFW + COILS_AriDataTyp_2012.ARI.RW * (COILS_AriDataTyp_2012.ARI.MeanAirEnth - COILS_AriDataTyp_2012.ARI.AirEnthAtTgm) / (1.018 * COILS_AriDataTyp_2012.ARI.RaW)
            End If
            ' The loop makes at most 21 passes: Inx2 reaches 21 after 21 unconverged passes, and
            ' the jump then leaves with the last estimate.
            If Math.Abs(COILS_AriDataTyp_2012.ARI.TubeWallTemp - tsx1) < 1.0! Then GoTo Label_4109_30
            tsx1 = COILS_AriDataTyp_2012.ARI.TubeWallTemp
            Inx2 += 1
            If Inx2 > 20 Then GoTo Label_4109_30
        Loop
Label_4109_30:
        ' The split is reclassified with the converged HB. The "TOT" path jumps past the
        ' dry-section block, so QTD, TB, ACD, QTW and TS1 are not set here.
        COILS_AriDataTyp_2012.ARI.BAGN = "PAR"
        If COILS_AriDataTyp_2012.ARI.HB < COILS_AriDataTyp_2012.ARI.h1 Then GoTo Label_4109_32
        COILS_AriDataTyp_2012.ARI.BAGN = "TOT"
        SetAllWet() 'subroutine
        GoTo Label_4109_37
Label_4109_32:
        If COILS_AriDataTyp_2012.ARI.HB >= COILS_AriDataTyp_2012.ARI.H2 Then GoTo Label_4109_38
        COILS_AriDataTyp_2012.ARI.HB = COILS_AriDataTyp_2012.ARI.H2
        COILS_AriDataTyp_2012.ARI.BAGN = "DRY"
        COILS_AriDataTyp_2012.ARI.TWB = COILS_AriDataTyp_2012.ARI.TW1
Label_4109_38:
        ' QTD is the heat removed in the dry part. For "DRY", HB = H2 and TWB = TW1, so the dry
        ' part spans the whole coil.
        COILS_AriDataTyp_2012.ARI.QTD = COILS_AriDataTyp_2012.ARI.WA * (COILS_AriDataTyp_2012.ARI.h1 - COILS_AriDataTyp_2012.ARI.HB)
        COILS_AriDataTyp_2012.ARI.TB = COILS_AriDataTyp_2012.ARI.T1_Entering_DryBulb - COILS_AriDataTyp_2012.ARI.QTD / (1.018 * COILS_AriDataTyp_2012.ARI.WA)
        ' DTM is the log-mean difference between the air-to-liquid gaps at the two ends of the dry
        ' part. For example, gaps of 18 and 12 give 6 / ln 1.5 ≈ 14.8. Equal gaps give 0/0.
        COILS_AriDataTyp_2012.ARI.DTM = (COILS_AriDataTyp_2012.ARI.T1_Entering_DryBulb - COILS_AriDataTyp_2012.ARI.TW2 - (COILS_AriDataTyp_2012.ARI.TB - COILS_AriDataTyp_2012.ARI.TWB)) / Math.Log((COILS_AriDataTyp_2012.ARI.T1_Entering_DryBulb - COILS_AriDataTyp_2012.ARI.TW2) / (COILS_AriDataTyp_2012.ARI.TB - COILS_AriDataTyp_2012.ARI.TWB))
        ' Area equals heat times total series resistance over DTM. QTD = 1000, resistances summing
        ' to 0.05 and DTM = 14.8 give ACD ≈ 3.38.
        COILS_AriDataTyp_2012.ARI.ACD = COILS_AriDataTyp_2012.ARI.QTD * (COILS_AriDataTyp_2012.ARI.RW + COILS_AriDataTyp_2012.ARI.RaD + COILS_AriDataTyp_2012.ARI.RMD) / COILS_AriDataTyp_2012.ARI.DTM
        Dim CooledWithDry, HeatWithDry As Boolean
        CooledWithDry = False : HeatWithDry = False
        COILS_AriDataTyp_2012.ARI.QTW = COILS_AriDataTyp_2012.ARI.QT - COILS_AriDataTyp_2012.ARI.QTD
        COILS_AriDataTyp_2012.ARI.TS1 = COILS_AriDataTyp_2012.ARI.T21
Label_4109_37:
        SurfTempAtInlet() 'internal subroutine
        COILS_AriDataTyp_2012.ARI.BAGN = "PAR"
        If COILS_AriDataTyp_2012.ARI.HB < COILS_AriDataTyp_2012.ARI.h1 Then GoTo Label_4109_9

        ' When HB reaches h1 but TS1 is at or above T21, TS1 is capped and BAGN stays "PAR". Spray
        ' coils, and non-spray coils with TS1 below T21, become "TOT".
        If COILS_AriDataTyp_2012.ARI.IsSprayCoil <> 0 Then
            COILS_AriDataTyp_2012.ARI.BAGN = "TOT"
            SetAllWet()
            GoTo Label_4109_12
        ElseIf COILS_AriDataTyp_2012.ARI.TS1 >= COILS_AriDataTyp_2012.ARI.T21 Then
            COILS_AriDataTyp_2012.ARI.TS1 = COILS_AriDataTyp_2012.ARI.T21 'at inlet surface temp can not be > of dry bulb "1/10/97""
        Else
            COILS_AriDataTyp_2012.ARI.BAGN = "TOT"
            SetAllWet()
        End If

Label_4109_9:
        ' The dry clamp is skipped for spray coils.
        If COILS_AriDataTyp_2012.ARI.IsSprayCoil = 0 Then 'CONDITION ADDED
            If COILS_AriDataTyp_2012.ARI.HB >= COILS_AriDataTyp_2012.ARI.H2 Then GoTo Label_4109_12
            COILS_AriDataTyp_2012.ARI.HB = COILS_AriDataTyp_2012.ARI.H2
            COILS_AriDataTyp_2012.ARI.BAGN = "DRY"
        End If
Label_4109_12:
        SurfTemAtOutlet() 'internal subroutine
        ' When a dry part exists, the wet part's inlet surface enthalpy HS1 is set to H21.
        If COILS_AriDataTyp_2012.ARI.QTD > 0 Then COILS_AriDataTyp_2012.ARI.HS1 = COILS_AriDataTyp_2012.ARI.H21

        Dim DHSL As Single
        ' DHSL is the ratio of air-to-surface enthalpy gaps at the wet part's two ends. DHM is
        ' their log mean, negated for spray coils. A ratio of exactly 1 makes the log zero and
        ' divides by it.
        DHSL = (COILS_AriDataTyp_2012.ARI.HB - COILS_AriDataTyp_2012.ARI.HS1) / (COILS_AriDataTyp_2012.ARI.H2 - COILS_AriDataTyp_2012.ARI.HS2)
        If DHSL > 0 Then
            COILS_AriDataTyp_2012.ARI.DHM = (COILS_AriDataTyp_2012.ARI.HB - COILS_AriDataTyp_2012.ARI.HS1 - (COILS_AriDataTyp_2012.ARI.H2 - COILS_AriDataTyp_2012.ARI.HS2)) / Math.Log(DHSL)
            If COILS_AriDataTyp_2012.ARI.IsSprayCoil <> 0 Then COILS_AriDataTyp_2012.ARI.DHM = -COILS_AriDataTyp_2012.ARI.DHM
            COILS_AriDataTyp_2012.ARI.ACW = 1.018 * COILS_AriDataTyp_2012.ARI.RaW * COILS_AriDataTyp_2012.ARI.QTW / COILS_AriDataTyp_2012.ARI.DHM
            Dim CooledWithWet, HeatWithWet As Boolean
            CooledWithWet = False : HeatWithWet = False
        Else
            ' A non-positive gap ratio gives the wet area the sentinel 999999, which then
            ' dominates AC, NrReq and the pressure-drop weighting.
            COILS_AriDataTyp_2012.ARI.ACW = 999999.0!
        End If
        If COILS_AriDataTyp_2012.ARI.BAGN = "DRY" Then COILS_AriDataTyp_2012.ARI.ACW = 0
        COILS_AriDataTyp_2012.ARI.AC = COILS_AriDataTyp_2012.ARI.ACD + COILS_AriDataTyp_2012.ARI.ACW
        ' The rows needed scale NR by required over available area; NR = 4, AC = 30 and AO = 24
        ' give 5.
        COILS_AriDataTyp_2012.ARI.NrReq = COILS_AriDataTyp_2012.ARI.NR * COILS_AriDataTyp_2012.ARI.AC / COILS_AriDataTyp_2012.ARI.AO
        ' CC acts as the wet part's transfer-unit count. EC = exp(-CC) is the fraction of the
        ' air-to-surface potential left at the outlet.
        COILS_AriDataTyp_2012.ARI.CC = COILS_AriDataTyp_2012.ARI.ACW / (1.0182 * COILS_AriDataTyp_2012.ARI.RaD * COILS_AriDataTyp_2012.ARI.WA60)
        COILS_AriDataTyp_2012.ARI.EC = Math.Exp(-COILS_AriDataTyp_2012.ARI.CC)
        If COILS_AriDataTyp_2012.ARI.EC <> 1 Then
            ' HES solves H2 = HES + (HB - HES) * EC. For example, HB = 50, H2 = 40 and CC = 1 (EC
            ' ≈ 0.368) give HES ≈ 34.18. EC equals 1 only when ACW is zero, and HES is then set to
            ' 0 to avoid dividing by zero.
            COILS_AriDataTyp_2012.ARI.HES = COILS_AriDataTyp_2012.ARI.HB - (COILS_AriDataTyp_2012.ARI.HB - COILS_AriDataTyp_2012.ARI.H2) / (1.0! - COILS_AriDataTyp_2012.ARI.EC)
        Else
            COILS_AriDataTyp_2012.ARI.HES = 0.0!
        End If
        COILS_AriDataTyp_2012.ARI.GlycolFricFac = 0.01
        EffectSurfTemp()
        ' The leaving dry bulb approaches TES from TB by the same factor EC.
        COILS_AriDataTyp_2012.ARI.T2_Leaving_dry_bulb = COILS_AriDataTyp_2012.ARI.TES + (COILS_AriDataTyp_2012.ARI.TB - COILS_AriDataTyp_2012.ARI.TES) * COILS_AriDataTyp_2012.ARI.EC
        LeavingCondit() 'internal subroutine
        If COILS_AriDataTyp_2012.ARI.IsCHC410Program <> 0 Then
            COILS_AriDataTyp_2012.ARI.DPAJ = WetAirDP() 'internal subroutine return the pressure drop for air
        Else
            If COILS_AriDataTyp_2012.ARI.StandardCalc <> 0 Then
                ' The dry and wet drops are weighted by area share; ACD = 10 and ACW = 30 give 25%
                ' dry and 75% wet.
                COILS_AriDataTyp_2012.ARI.DPAJ = DryAirDP() * COILS_AriDataTyp_2012.ARI.ACD / COILS_AriDataTyp_2012.ARI.AC + WetAirDP() * COILS_AriDataTyp_2012.ARI.ACW / COILS_AriDataTyp_2012.ARI.AC 'internal subroutine return the pressure drop for air
            Else
                COILS_AriDataTyp_2012.ARI.DPAJ = WetAirDP()
            End If
        End If

        ' Spray coils add 30% to the air pressure drop, after whichever formula applied.
        If COILS_AriDataTyp_2012.ARI.IsSprayCoil <> 0 Then COILS_AriDataTyp_2012.ARI.DPAJ *= 1.3
        If COILS_AriDataTyp_2012.ARI.StandardCalc <> 0 Then  'ADDED 30/03/96
            COILS_AriDataTyp_2012.ARI.dpw = WaterDP() 'internal subroutine return the pressure drop for water and Reynolds number, water outputs
        End If
        ' RC is CP times the dry-bulb drop over the enthalpy drop, capped at 1. For example, CP =
        ' 1.02, a drop of 10 and an enthalpy change of 20 give 0.51.
        COILS_AriDataTyp_2012.ARI.RC = Math.Abs(COILS_AriDataTyp_2012.ARI.CP * (COILS_AriDataTyp_2012.ARI.T1_Entering_DryBulb - COILS_AriDataTyp_2012.ARI.T2_Leaving_dry_bulb) / (COILS_AriDataTyp_2012.ARI.h1 - COILS_AriDataTyp_2012.ARI.H2))
        If COILS_AriDataTyp_2012.ARI.RC > 1 Then COILS_AriDataTyp_2012.ARI.RC = 1.0!
Label_4109_10:
    End Sub

    ''' <summary>
    ''' Forwards directly to Coefficients, whose results the main routine reads after calling it.
    ''' </summary>
    Public Sub AriCoeffs()
        Coefficients() ' internal subroutine
    End Sub

End Module
