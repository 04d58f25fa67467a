' Rates a coil at one operating point, reading inputs from and writing results to the shared ARI
' record. calc4105_DO settles the water flow and range, the tube velocity and circuit length, and
' the air, metal and water resistances. From these it derives an effectiveness or log-mean heat
' rate, the rows needed, and the leaving air state. It calls AriCoeffs and FinEffic partway
' through and the pressure-drop routines at the end. calc4106 picks CROSS_FACTOR and reruns
' calc4106_DO, refining the factor from the current temperatures when CROSS is set.
Imports PELNEDOR.COILS_ARI410Mdl
Imports PELNEDOR.COILS_AriDataTyp_2012


Partial Module COILS_ARI41067Mdl_2012
    Sub calc4105_DO()

        Dim b As Single
        Dim c1 As Single
        Dim d1 As Single
        Dim E1 As Single
        Dim g1 As Single
        Dim i1 As Single
        Dim x3 As Single
        Dim y3 As Single
        Dim vgas As Single
        Dim z3 As Single

        Dim ao As Single
        Dim ria As Single
        Dim pin As Single
        Dim dpa As Single

        ARI.RC = 1
        ARI.J1 = ARI.h1

        ' Steam coils get a token 0.001 for water flow and range, and the water-side flow
        ' calculation is skipped.
        If (ARI.IsSteamCoil) Then
            ARI.DTW = 0.001
            ARI.WW = 0.001
            GoTo Fine1
        End If

        ' With WWI given, flow is WWI*1000 and the range follows from the load. TW2 falls below
        ' TW1 when the air enters colder than the water.
        If ARI.WWI > 0 Then
            ARI.WW = ARI.WWI * 1000
            ARI.DTW = ARI.QT / ARI.WW / (ARI.F4)
            If (ARI.T1_Entering_DryBulb < ARI.TW1) Then
                ARI.TW2 = ARI.TW1 - ARI.DTW
            Else
                ARI.TW2 = ARI.TW1 + ARI.DTW

            End If
        Else
            ' Abs makes the range independent of which water temperature is larger.
            ARI.DTW = Math.Abs(ARI.TW1 - ARI.TW2)
            ARI.WW = ARI.QT / ARI.DTW / (ARI.F4)
        End If

Fine1:

        ' ao is the circular bore area from DI, and AIX scales it by NC and 1e-6.
        ao = ((ARI.DI) ^ 2 * 3.1416) / 4

        ARI.AIX = ao * ARI.NC / 1000000
        ' Catalogue mode fixes velocity at 1.2192 and solves NC from flow, so AIX is recomputed
        ' with the new NC.
        If ARI.CATALOGO Then
            ARI.VW = 1.2192
            ARI.NC = ARI.WW / ao / ARI.VW
            ARI.AIX = ao * ARI.NC / 1000000
            GoTo Fine
        End If
        If ARI.FreoNum = 0 Then
            ARI.VW = ARI.WW / ao / ARI.NC
            GoTo Fine
        Else
            ARI.VW = ARI.GasVelocity
            GoTo Fine
        End If
Fine:
        ARI.TWm = (ARI.TW1 + ARI.TW2) / 2
        ARI.SUP1 = ARI.AO / ARI.AF / ARI.NR
        ' Example: RealTotNT=24, NC=6, LS=1000, KB=50 gives 0.001*(4000+3*50)=4.15.
        g1 = 0.001# * (ARI.LS * ARI.RealTotNT / ARI.NC + ARI.KB * (ARI.RealTotNT / ARI.NC - 1))
        ARI.LE = g1
        AriCoeffs()
        ' RaD and RaW are read after AriCoeffs runs, then divided by CROSS_FACTOR, so that factor
        ' must be non-zero.
        ARI.RaD = ARI.RaD * ARI.SurfFactVal / ARI.CROSS_FACTOR
        ARI.RaW = ARI.RaW * ARI.SurfFactVal / ARI.CROSS_FACTOR
        ARI.FA = 1 / ARI.RaD
        ARI.f = ARI.FA
        FinEffic()
        ARI.RMD = ARI.RF + ARI.RT
        ARI.RatioM = ARI.CPG * ARI.QA / (ARI.F4 * ARI.WW)
        ' The water-side coefficient grows as VW^0.8 and shrinks as DI^0.2. At FW it is multiplied
        ' by a mean-water-temperature term.
        x3 = 4209.15 * System.Math.Pow(ARI.VW, 0.8) / System.Math.Pow(ARI.DI, 0.2)
        y3 = 1 / x3
        ARI.DTA = ARI.QT / (ARI.CPG * ARI.QA)
        ARI.T2_Leaving_dry_bulb = ARI.T1_Entering_DryBulb - ARI.DTA
        If (ARI.TW1 > ARI.T1_Entering_DryBulb) Then
            ARI.T2_Leaving_dry_bulb = ARI.T1_Entering_DryBulb + ARI.DTA
        End If
        ARI.DTW = ARI.QT / (ARI.F4 * ARI.WW)

        ' The mean water temperature sits half the range away from TW1, on the side the water
        ' moves toward.
        z3 = ARI.TW1 + ARI.DTW / 2
        If (ARI.T1_Entering_DryBulb < ARI.TW1) Then
            z3 = ARI.TW1 - ARI.DTW / 2
        End If
        ARI.TWm = z3
        ARI.FW = x3 * (1.352 + 0.0198 * ARI.TWm)
        ' HiInput overrides the correlation; steam coils otherwise use 6000.
        If ARI.HiInput > 0 Then
            ARI.FW = ARI.HiInput
        Else
            If (ARI.IsSteamCoil) Then
                ARI.FW = 6000
            End If
        End If
        ARI.RW = ARI.b * (1 / ARI.FW + ARI.FF)
        ria = ARI.RaD + ARI.RMD + ARI.RW
        dpa = Math.Abs(ARI.T1_Entering_DryBulb - ARI.TW1)
        ' C0 is area over air capacity times total resistance ria, acting as transfer units.
        ' Example: C0=1 on a steam coil gives E=1-e^-1≈0.632.
        ARI.C0 = ARI.AO / (ARI.CPG * ARI.QA * ria)
        If (ARI.IsSteamCoil) Then
            ARI.E = (1 - Math.Exp(-ARI.C0))
        Else
            ' One and two rows use closed forms in RatioM; more rows use the counterflow form.
            If ARI.NR = 1 Then
                ARI.E = (1 - Math.Exp(-ARI.RatioM * (1 - Math.Exp(-ARI.C0)))) / ARI.RatioM
            ElseIf ARI.NR = 2 Then
                ARI.E = Math.Exp(-ARI.C0 / 2)
                b = Math.Exp(ARI.RatioM * (1 - ARI.E))
                c1 = 1 / b
                d1 = (b + c1) / 2
                E1 = (b - c1) / 2
                ARI.E = (1 - c1 / (d1 + ARI.E * E1)) / ARI.RatioM

            Else
                ARI.E = Math.Exp(-ARI.C0 * (1 - ARI.RatioM))
                ARI.E = (1 - ARI.E) / (1 - ARI.RatioM * ARI.E)
            End If
        End If
        ARI.QS = ARI.CPG * ARI.QA * ARI.E * dpa
        vgas = ARI.QS
        ' Crossflow without HiInput rates on the water capacity; other cases use a log-mean
        ' temperature difference.
        If Not (ARI.HiInput > 0) And ARI.CROSS Then

            g1 = ARI.CPG * ARI.QA / (ARI.WW * ARI.F4)
            b = ARI.AO / (ARI.CPG * ARI.QA * ria)
            b = (1 - Math.Exp(-g1 * (1 - Math.Exp(-b))))
            ARI.QS = ARI.WW * ARI.F4 * b * dpa
        Else

            ' End differences pair inlet with inlet for parallel flow, or inlet with outlet
            ' otherwise, oriented so both are positive when heat flows.
            If (ARI.T1_Entering_DryBulb > ARI.TW1) Then
                If (ARI.PARALLEL) Then
                    i1 = ARI.T1_Entering_DryBulb - ARI.TW1
                    d1 = ARI.T2_Leaving_dry_bulb - ARI.TW2
                Else
                    i1 = ARI.T1_Entering_DryBulb - ARI.TW2
                    d1 = ARI.T2_Leaving_dry_bulb - ARI.TW1
                End If
            Else
                If (ARI.PARALLEL) Then
                    i1 = ARI.TW1 - ARI.T1_Entering_DryBulb
                    d1 = ARI.TW2 - ARI.T2_Leaving_dry_bulb
                Else
                    i1 = ARI.TW1 - ARI.T2_Leaving_dry_bulb
                    d1 = ARI.TW2 - ARI.T1_Entering_DryBulb
                End If
            End If
            ' A non-positive end difference means the temperatures cross. QS becomes 1e-6 so the
            ' NrReq division stays finite.
            If i1 <= 0 Or d1 <= 0 Then
                ARI.QS = 0.000001
                GoTo Fine2
            End If
            ' Near-equal ends use the arithmetic mean, avoiding log(1)=0. Example: i1=10, d1=5
            ' gives 5/ln2≈7.21.
            If Math.Abs(i1 - d1) < 0.2 Then
                pin = (i1 + d1) / 2
            Else
                pin = (i1 - d1) / Math.Log(i1 / d1)
            End If
            ARI.QS = ARI.AO * pin / ria
        End If
Fine2:
        ' Example: NR=4, QT=12000, QS=10000 gives 4.8 rows.
        ARI.NrReq = ARI.NR * ARI.QT / ARI.QS
        ARI.RW = ARI.b * (1 / ARI.FW + ARI.FF)
        ARI.J2 = ARI.J1 - ARI.QT / ARI.WA60
        If ARI.TW1 > ARI.T1_Entering_DryBulb Then ARI.J2 = ARI.J1 + ARI.QT / ARI.WA60
        ' Without inlet humidity, leaving humidity and wet bulb are reported as zero.
        If ARI.x1 <= 0 Then
            ARI.UR2 = 0
            ARI.T2wb_Leaving_Air_Wet_Bulb = 0
            GoTo fine3
        End If


        ARI.X = ARI.x1 / 1000
        ARI.UR2 = ARIRelHum(ARI.T2_Leaving_dry_bulb, ARI.X, ARI.Pbatter)
        ARI.x2 = ARI.x1

        Dim d3 As Single, a3 As Single
        Dim b3 As Short
        Dim c3 As Short
        Dim Ti As Single
        Dim enth As Single

        ' The wet bulb is searched from 2 below the lowest of 5 and the four temperatures, up to
        ' the leaving dry bulb. Each of four passes cuts the step tenfold and steps up until
        ' enthalpy passes J2, then backs off one step. Example: start 3, T2=20 gives steps 1.7,
        ' 0.17, 0.017, 0.0017.
        Ti = ARI.T2_Leaving_dry_bulb
        a3 = 5
        If a3 > ARI.TW2 Then a3 = ARI.TW2
        If a3 > ARI.TW1 Then a3 = ARI.TW1
        If a3 > ARI.T2_Leaving_dry_bulb Then a3 = ARI.T2_Leaving_dry_bulb
        If a3 > ARI.T1_Entering_DryBulb Then a3 = ARI.T1_Entering_DryBulb
        a3 = a3 - 2
        d3 = Ti - a3
        ARI.T2wb_Leaving_Air_Wet_Bulb = a3
        For b3 = 1 To 4
            d3 = d3 / 10#
            For c3 = 1 To 10
                ARI.T2wb_Leaving_Air_Wet_Bulb = ARI.T2wb_Leaving_Air_Wet_Bulb + d3
                ARI.X = ARIAbsUmidity(ARI.T2_Leaving_dry_bulb, ARI.T2wb_Leaving_Air_Wet_Bulb, ARI.Pbatter)
                ARI.EnthJ = AirEnthal(ARI.T2_Leaving_dry_bulb, ARI.X)
                enth = ARI.EnthJ * ARI.F4
                If enth > ARI.J2 Then
                    ARI.T2wb_Leaving_Air_Wet_Bulb = ARI.T2wb_Leaving_Air_Wet_Bulb - d3
                    Exit For
                End If
            Next
        Next
        ' An unchanged start value means no step was ever kept, so an error message is set.
        If ARI.T2wb_Leaving_Air_Wet_Bulb = a3 Then ARI.ErMesg = "ERRORE BULBO UMIDO USCITA"
fine3:
        ARI.DPAJ = DryAirDP()
        ARI.dpw = WaterDP()

    End Sub
    Sub calc4106()

        If ARI.CROSS Then
            ' With no prior leaving temperature (0 or NaN), a single pass runs at factor 1.
            If ARI.T2_Leaving_dry_bulb = 0 Or Single.IsNaN(ARI.T2_Leaving_dry_bulb) Then
                ARI.CROSS_FACTOR = 1
                calc4106_DO()
            Else
                Dim aa As Single, ab As Single
                Dim ac As Single, ad As Single
                Dim h As Single, i As Single
                Dim l As Short, crfm As Single
                crfm = 0
                ' Each pass recomputes the factor from the current temperatures, so changes made
                ' by calc4106_DO feed the next pass.
                For l = 1 To 5
                    aa = (ARI.TW1 - ARI.TW2) / (ARI.T2_Leaving_dry_bulb - ARI.T1_Entering_DryBulb)
                    ab = (ARI.T2_Leaving_dry_bulb - ARI.T1_Entering_DryBulb) / (ARI.TW1 - ARI.T1_Entering_DryBulb)
                    ' Nudging aa off 1 keeps aa-1 non-zero.
                    If Math.Abs(aa - 1) < 0.001 Then aa = 0.999
                    ac = Math.Sqrt(aa ^ 2 + 1)
                    ad = (1 - ab) / (1 - aa * ab)
                    If ad <= 0 Then
                        ad = 0
                    Else
                        ad = ac * Math.Log(ad) / (aa - 1)
                    End If
                    h = 2 - ab * (aa + 1 - ac)
                    i = 2 - ab * (aa + 1 + ac)
                    ' Invalid log arguments fall back to fixed factors, and a computed factor is
                    ' floored at 0.4. The factor is therefore at least 0.4, so the first pass can
                    ' never meet the 0.002 stop test.
                    If i = 0 Then
                        ad = 0.6
                    ElseIf h / i <= 0 Then
                        ad = 0.5
                    Else
                        ad = ad / Math.Log(h / i)
                        If ad < 0.4 Then ad = 0.4
                    End If
                    ARI.CROSS_FACTOR = ad
                    calc4106_DO()
                    ' Stops once the factor moves less than 0.002, or after five passes.
                    If Math.Abs(crfm - ad) < 0.002 Then Exit For
                    crfm = ad
                Next
            End If
        Else
            ARI.CROSS_FACTOR = 1
            calc4106_DO()
        End If

    End Sub
End Module
