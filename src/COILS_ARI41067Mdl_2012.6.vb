' Works out the entering-air state and the air-side coil coefficients for a coil model that keeps
' all its state in the shared ARI object. AirInDatCalc turns the entering dry bulb, humidity, flow
' and coil face size into humidity ratio, enthalpy, density, mass and volume flow, leaving
' enthalpy, specific heat and face velocity ARI.VA. Coefficients reads ARI.VA. It picks a velocity
' table by geometry code, fin spacing and row count, fits a power law between the two nearest
' breakpoints, and writes RaD, DPST, RaW and DPSW, scaled by surface and gas factors. So
' AirInDatCalc has to have run for the current inputs before Coefficients uses that velocity. CtoF
' and FtoC are plain temperature conversions.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Partial Module COILS_ARI41067Mdl_2012

    ''' <summary>
    ''' Sets ARI.RaD, ARI.DPST, ARI.RaW and ARI.DPSW from the face velocity. It interpolates in
    ''' log-log space between the tabulated points that bracket it, then applies surface,
    ''' special-gas and fin-spacing corrections.
    ''' </summary>
    Sub Coefficients()

        ' Coefficients for cooling coils

        Dim Yv(3, 2), Yp(3, 2) As Single
        ' In each Y/Z pair, Y first holds the log-space constant and Z the exponent of a power law
        ' y = exp(Y) * v^Z. Later Y is overwritten with the value at the actual velocity. Only
        ' cell (1,1) is ever fitted; the other cells stay zero.
        Dim Zv(3, 2), Zp(3, 2) As Single
        Dim Yd(3, 2), Yw(3, 2) As Single
        Dim Zd(3, 2), Zw(3, 2) As Single
        Dim a, b, X As Single
        Dim Cv(4), Cd(4) As Single
        Dim Dv(4), Dp(4), Dd(4), Dw(4) As Single
        Dim WQ, Expo As Single
        Dim I, J, M As Single
        Dim K, L, N, Idx As Short

        ' Geometry P5440 is handled wholly by Coefficients_P5450, so none of the tables here apply
        ' to it.
        If ARI.Geometria = ARI.GeoCod.P5440 Then
            Coefficients_P5450()
            Return
        End If

        ' X is the natural log of the face velocity and feeds the power law below. A zero velocity
        ' makes Math.Log return negative infinity.
        WQ = ARI.VA
        X = Log(WQ)
        If ARI.Geometria = ARI.GeoCod.P2522 Then
            'Coefficients for 3/8" OD Coil
            Cv(4) = 3.0
            Cv(3) = 1.392477
            Cv(2) = 0.6463304
            Cv(1) = 0.3
            Cd(4) = 3.0
            Cd(3) = 1.392477
            Cd(2) = 0.6463304
            Cd(1) = 0.3

            ' Fin spacing below 2 selects the first table set with reference spacing 1.8;
            ' otherwise 2.1 is used. a and b are always set equal.
            If ARI.FinSpac < 2 Then
                a = 1.8 : b = 1.8
                If ARI.NR = 1 Then
                    Dv(4) = 0.01667354
                    Dv(3) = 0.02503023
                    Dv(2) = 0.03987304
                    Dv(1) = 0.06304755

                    Dd(4) = 19.17985
                    Dd(3) = 5.476939
                    Dd(2) = 1.565067
                    Dd(1) = 0.447528

                    Dp(4) = 0.01624082
                    Dp(3) = 0.02574024
                    Dp(2) = 0.04091836
                    Dp(1) = 0.06522407

                    Dw(4) = 28.272
                    Dw(3) = 8.072856
                    Dw(2) = 2.311468
                    Dw(1) = 0.6628495
                    I = 1 : J = 1

                ElseIf ARI.NR = 2 Then
                    Dv(4) = 0.01232811
                    Dv(3) = 0.0189862
                    Dv(2) = 0.02941389
                    Dv(1) = 0.04549584

                    Dd(4) = 23.53233
                    Dd(3) = 6.745129
                    Dd(2) = 1.932716
                    Dd(1) = 0.5527228

                    Dp(4) = 0.01407603
                    Dp(3) = 0.02047539
                    Dp(2) = 0.02966573
                    Dp(1) = 0.04601203

                    Dw(4) = 34.1149
                    Dw(3) = 9.789489
                    Dw(2) = 2.821265
                    Dw(1) = 0.813884
                    I = 2 : J = 2

                ElseIf ARI.NR = 3 Then
                    Dv(4) = 0.01229929
                    Dv(3) = 0.01894354
                    Dv(2) = 0.02935519
                    Dv(1) = 0.04543583

                    Dd(4) = 23.68199
                    Dd(3) = 6.794208
                    Dd(2) = 1.944713
                    Dd(1) = 0.5548255

                    Dp(4) = 0.01371535
                    Dp(3) = 0.0195232
                    Dp(2) = 0.02832339
                    Dp(1) = 0.04493541

                    Dw(4) = 34.28568
                    Dw(3) = 9.875051
                    Dw(2) = 2.854693
                    Dw(1) = 0.8218648
                    I = 3 : J = 3

                Else
                    Dv(4) = 0.01229112
                    Dv(3) = 0.01893319
                    Dv(2) = 0.02935145
                    Dv(1) = 0.0454894

                    Dd(4) = 23.80184
                    Dd(3) = 6.826663
                    Dd(2) = 1.950667
                    Dd(1) = 0.555513

                    Dp(4) = 0.01328027
                    Dp(3) = 0.0186103
                    Dp(2) = 0.02733067
                    Dp(1) = 0.04447509

                    Dw(4) = 34.44938
                    Dw(3) = 9.952667
                    Dw(2) = 2.878075
                    Dw(1) = 0.8253629
                    I = 4 : J = 4
                End If
            Else
                a = 2.1 : b = 2.1
                If ARI.NR = 1 Then
                    Dv(4) = 0.01664875
                    Dv(3) = 0.02501214
                    Dv(2) = 0.03985769
                    Dv(1) = 0.06304514

                    Dd(4) = 16.0365
                    Dd(3) = 4.577096
                    Dd(2) = 1.307244
                    Dd(1) = 0.373639

                    Dp(4) = 0.0164905
                    Dp(3) = 0.0258526
                    Dp(2) = 0.0409916
                    Dp(1) = 0.0651376

                    Dw(4) = 22.08965
                    Dw(3) = 6.305344
                    Dw(2) = 1.804224
                    Dw(1) = 0.5169488
                    I = 1 : J = 1

                ElseIf ARI.NR = 2 Then
                    Dv(4) = 0.01237121
                    Dv(3) = 0.01906264
                    Dv(2) = 0.02954554
                    Dv(1) = 0.04573337

                    Dd(4) = 19.89907
                    Dd(3) = 5.700256
                    Dd(2) = 1.632942
                    Dd(1) = 0.4671524

                    Dp(4) = 0.01442301
                    Dp(3) = 0.02089487
                    Dp(2) = 0.03032797
                    Dp(1) = 0.04691012

                    Dw(4) = 27.07248
                    Dw(3) = 7.76346
                    Dw(2) = 2.234935
                    Dw(1) = 0.6442655
                    I = 2 : J = 2

                ElseIf ARI.NR = 3 Then
                    Dv(4) = 0.01234314
                    Dv(3) = 0.01901736
                    Dv(2) = 0.0294807
                    Dv(1) = 0.04565907

                    Dd(4) = 20.01974
                    Dd(3) = 5.741308
                    Dd(2) = 1.643766
                    Dd(1) = 0.4692946

                    Dp(4) = 0.01407729
                    Dp(3) = 0.02004164
                    Dp(2) = 0.02911712
                    Dp(1) = 0.04565907

                    Dw(4) = 27.20293
                    Dw(3) = 7.827683
                    Dw(2) = 2.26047
                    Dw(1) = 0.6510339
                    I = 3 : J = 3

                Else
                    Dv(4) = 0.01232295
                    Dv(3) = 0.01898809
                    Dv(2) = 0.02944671
                    Dv(1) = 0.04563047

                    Dd(4) = 20.11855
                    Dd(3) = 5.769818
                    Dd(2) = 1.649645
                    Dd(1) = 0.4701075

                    Dp(4) = 0.01365432
                    Dp(3) = 0.01918141
                    Dp(2) = 0.02817468
                    Dp(1) = 0.04520326

                    Dw(4) = 27.3281
                    Dw(3) = 7.886066
                    Dw(2) = 2.279316
                    Dw(1) = 0.6543925
                    I = 4 : J = 4
                End If
            End If

        ElseIf ARI.Geometria = ARI.GeoCod.P2525 Then
            'Coefficients for 5/8" OD Coil
            Cv(1) = 0.3
            ' Same layout as the 3/8" branch, with breakpoints 0.3, 0.711, 1.687 and 4.0.
            Cv(2) = 0.7113787
            Cv(3) = 1.686866
            Cv(4) = 4.0
            Cd(1) = 0.3
            Cd(2) = 0.7113787
            Cd(3) = 1.686866
            Cd(4) = 4.0

            If ARI.FinSpac < 2 Then
                a = 1.8 : b = 1.8
                If ARI.NR = 1 Then
                    Dv(1) = 0.06024243
                    Dv(2) = 0.03463695
                    Dv(3) = 0.02016068
                    Dv(4) = 0.01143122

                    Dd(1) = 0.4839882
                    Dd(2) = 1.984041
                    Dd(3) = 8.135581
                    Dd(4) = 33.40737

                    Dp(1) = 0.06232989
                    Dp(2) = 0.0355265
                    Dp(3) = 0.02013573
                    Dp(4) = 0.01054101

                    Dw(1) = 0.7178699
                    Dw(2) = 2.930722
                    Dw(3) = 11.99866
                    Dw(4) = 49.30364
                    I = 1 : J = 1

                ElseIf ARI.NR = 2 Then
                    Dv(1) = 0.05950779
                    Dv(2) = 0.03515564
                    Dv(3) = 0.02112204
                    Dv(4) = 0.01225139

                    Dd(1) = 0.4461428
                    Dd(2) = 1.829151
                    Dd(3) = 7.484071
                    Dd(4) = 30.63547

                    Dp(1) = 0.06008228
                    Dp(2) = 0.03631704
                    Dp(3) = 0.02344468
                    Dp(4) = 0.01471986

                    Dw(1) = 0.6576219
                    Dw(2) = 2.671735
                    Dw(3) = 10.87646
                    Dw(4) = 44.51046
                    I = 2 : J = 2

                ElseIf ARI.NR = 3 Then
                    Dv(1) = 0.05947142
                    Dv(2) = 0.03511341
                    Dv(3) = 0.02081869
                    Dv(4) = 0.01224849

                    Dd(1) = 0.4480965
                    Dd(2) = 1.841302
                    Dd(3) = 7.538807
                    Dd(4) = 30.80729

                    Dp(1) = 0.05875043
                    Dp(2) = 0.03464555
                    Dp(3) = 0.02244327
                    Dp(4) = 0.01441251

                    Dw(1) = 0.6643817
                    Dw(2) = 2.702218
                    Dw(3) = 10.95931
                    Dw(4) = 44.67981
                    I = 3 : J = 3

                Else
                    Dv(1) = 0.05939269
                    Dv(2) = 0.03504726
                    Dv(3) = 0.02077415
                    Dv(4) = 0.01222165

                    Dd(1) = 0.4488109
                    Dd(2) = 1.847883
                    Dd(3) = 7.576989
                    Dd(4) = 30.95239

                    Dp(1) = 0.0580298
                    Dp(2) = 0.0333295
                    Dp(3) = 0.02137724
                    Dp(4) = 0.01415923

                    Dw(1) = 0.6676268
                    Dw(2) = 2.725214
                    Dw(3) = 11.0353
                    Dw(4) = 44.84145
                    I = 4 : J = 4
                End If
            Else
                a = 2.1 : b = 2.1
                If ARI.NR = 1 Then
                    Dv(1) = 0.06009027
                    Dv(2) = 0.0345372
                    Dv(3) = 0.02008288
                    Dv(4) = 0.01137915

                    Dd(1) = 0.4034701
                    Dd(2) = 1.654712
                    Dd(3) = 6.789381
                    Dd(4) = 27.89473

                    Dp(1) = 0.06202782
                    Dp(2) = 0.03542357
                    Dp(3) = 0.02016689
                    Dp(4) = 0.01091754

                    Dw(1) = 0.5589581
                    Dw(2) = 2.284237
                    Dw(3) = 9.357809
                    Dw(4) = 38.46466
                    I = 1 : J = 1

                ElseIf ARI.NR = 2 Then
                    Dv(1) = 0.05981379
                    Dv(2) = 0.03532264
                    Dv(3) = 0.02092398
                    Dv(4) = 0.01229662

                    Dd(1) = 0.3764543
                    Dd(2) = 1.543091
                    Dd(3) = 6.317111
                    Dd(4) = 25.8738

                    Dp(1) = 0.06109126
                    Dp(2) = 0.03701296
                    Dp(3) = 0.02388162
                    Dp(4) = 0.0150794

                    Dw(1) = 0.5197006
                    Dw(2) = 2.113445
                    Dw(3) = 8.613473
                    Dw(4) = 35.27209
                    I = 2 : J = 2

                ElseIf ARI.NR = 3 Then
                    Dv(1) = 0.05971305
                    Dv(2) = 0.03524561
                    Dv(3) = 0.02088074
                    Dv(4) = 0.0122809

                    Dd(1) = 0.3783874
                    Dd(2) = 1.553795
                    Dd(3) = 6.361242
                    Dd(4) = 26.01121

                    Dp(1) = 0.05971305
                    Dp(2) = 0.0354762
                    Dp(3) = 0.02300229
                    Dp(4) = 0.01487923

                    Dw(1) = 0.5253189
                    Dw(2) = 2.136404
                    Dw(3) = 8.675794
                    Dw(4) = 35.40132
                    I = 3 : J = 3

                Else
                    Dv(1) = 0.05967134
                    Dv(2) = 0.03520195
                    Dv(3) = 0.02085194
                    Dv(4) = 0.01226269

                    Dd(1) = 0.379209
                    Dd(2) = 1.560072
                    Dd(3) = 6.393875
                    Dd(4) = 26.12911

                    Dp(1) = 0.05895421
                    Dp(2) = 0.03432331
                    Dp(3) = 0.02204824
                    Dp(4) = 0.01457782

                    Dw(1) = 0.5283492
                    Dw(2) = 2.154478
                    Dw(3) = 8.732502
                    Dw(4) = 35.52639
                    I = 4 : J = 4
                End If
            End If
        Else
            ' Any geometry code other than the two handled returns 1000 for all four outputs and
            ' skips the fit.
            ARI.RaD = 1000.0
            ARI.DPST = 1000.0
            ARI.RaW = 1000.0
            ARI.DPSW = 1000.0
            Exit Sub
        End If

        'Interpolation Surface Air Velocity
        K = 1 : L = 1
        ' Finds the first breakpoint above the velocity. Idx keeps 4 if none is, so velocities
        ' above the top breakpoint and below the second one extrapolate from the end segments.
        ' Example: 3/8" coil, WQ = 2.0 fails 0.646 and 1.392 and stops at 3.0, giving Idx = 4 and
        ' the segment 1.392 to 3.0.
        For N = 2 To 4
            Idx = N
            If WQ < Cv(Idx) Then
                Exit For
            End If
        Next N
        Dim x1, y1, x2, y2 As Single
        x1 = Cv(Idx - 1) : y1 = Cv(Idx)
        x2 = Dv(Idx - 1) : y2 = Dv(Idx)
        ' The exponent is the slope in log-log space between the two tabulated points, and the
        ' constant makes the curve pass through the upper point. Example, 3/8" coil, fin spacing
        ' below 2, one row: ln(0.02503/0.01667) / ln(1.3925/3.0) = 0.4063 / -0.7675 = -0.5293. The
        ' constant is ln(0.01667) + 0.5293 * ln(3.0) = -3.5124.
        Expo = Log(x2 / y2) / Log(x1 / y1)
        Dim const_renamed As Single
        const_renamed = Log(y2) - Expo * Log(y1)
        Yv(K, L) = const_renamed
        Zv(K, L) = Expo
        ' DPST's curve reuses the Cv breakpoints and segment, paired with the Dd values.
        x2 = Dd(Idx - 1) : y2 = Dd(Idx)
        Expo = Log(x2 / y2) / Log(x1 / y1)
        const_renamed = Log(y2) - Expo * Log(y1)
        Yd(K, L) = const_renamed
        Zd(K, L) = Expo
        ' A separate search over Cd positions the RaW and DPSW curves. Since Cd equals Cv in both
        ' geometries, it lands on the same segment.
        For N = 2 To 4
            Idx = N
            If WQ < Cd(Idx) Then
                Exit For
            End If
        Next N
        x1 = Cd(Idx - 1) : y1 = Cd(Idx)
        x2 = Dp(Idx - 1) : y2 = Dp(Idx)
        Expo = Log(x2 / y2) / Log(x1 / y1)
        const_renamed = Log(y2) - Expo * Log(y1)
        Yp(K, L) = const_renamed
        Zp(K, L) = Expo
        x2 = Dw(Idx - 1) : y2 = Dw(Idx)
        Expo = Log(x2 / y2) / Log(x1 / y1)
        const_renamed = Log(y2) - Expo * Log(y1)
        Yw(K, L) = const_renamed
        Zw(K, L) = Expo

        'Radiator Surface Air Velocity
        For K = 1 To 3
            For L = 1 To 2
                ' Evaluates each power law at the real velocity. Cells never fitted still hold
                ' zero, so they become Exp(0) = 1. Continuing the example at WQ = 2.0: exp(-3.5124
                ' - 0.5293 * 0.6931) = 0.0207, which lies between 0.0250 and 0.0167.
                Yv(K, L) = Exp(Yv(K, L) + Zv(K, L) * X)
                Yd(K, L) = Exp(Yd(K, L) + Zd(K, L) * X)
                Yp(K, L) = Exp(Yp(K, L) + Zp(K, L) * X)
                Yw(K, L) = Exp(Yw(K, L) + Zw(K, L) * X)
            Next L
        Next K

' Calc easy of the interpolation
        Dim P, Q As Single
        If I = J Then
            P = 0.0 : Q = 1.0
        ElseIf ARI.NR > J Then
            P = 1.0 : Q = (ARI.NR - M) / (J - M)
        Else
            P = 0.0 : Q = (ARI.NR - J) / (I - J)
        End If

        Dim C1 As Single
        ' Comparing a and b to one decimal avoids dividing by their difference. Because a and b
        ' are equal in every table branch, C1 becomes 1 and column 1 carries full weight.
        If (Int(A * 10) = Int(B * 10)) Then
            C1 = 1.0 'evita errore divisione per zero
        Else
            C1 = (ARI.FinSpac - B) / (A - B)
        End If
        ' Clamping Q and C1 to 0..1 keeps the blends below inside the two tabulated points instead
        ' of extrapolating.
        If Q < 0.0 Then Q = 0.0
        If Q > 1.0 Then Q = 1.0
        If C1 < 0.0 Then C1 = 0.0
        If C1 > 1.0 Then C1 = 1.0

        'Surface Air Velocity
        Dim t1A, t2A, t1B, t2B As Single
        ' Blends columns 1 and 2 of row 1+P using C1.
        t1A = Yv(1 + P, 1) * C1 + Yv(1 + P, 2) * (1 - C1)
        t2A = Yd(1 + P, 1) * C1 + Yd(1 + P, 2) * (1 - C1)
        t1B = Yp(1 + P, 1) * C1 + Yp(1 + P, 2) * (1 - C1)
        t2B = Yw(1 + P, 1) * C1 + Yw(1 + P, 2) * (1 - C1)

        'Air Quantity
        Dim t3A, t4A, t3B, t4B As Single
        ' Blends row 2+P the same way, so the next step can weight the two rows by Q.
        t3A = Yv(2 + P, 1) * C1 + Yv(2 + P, 2) * (1 - C1)
        t4A = Yd(2 + P, 1) * C1 + Yd(2 + P, 2) * (1 - C1)
        t3B = Yp(2 + P, 1) * C1 + Yp(2 + P, 2) * (1 - C1)
        t4B = Yw(2 + P, 1) * C1 + Yw(2 + P, 2) * (1 - C1)

        'Interpolating function of surface air velocity
        ARI.RaD = t1A * Q + t3A * (1 - Q)
        ARI.DPST = t2A * Q + t4A * (1 - Q)
        ARI.RaW = t1B * Q + t3B * (1 - Q)
        ARI.DPSW = t2B * Q + t4B * (1 - Q)

        'Corrections
        ARI.RaD = ARI.RaD / ARI.ExtSurfFact
        ARI.DPST = ARI.DPST * ARI.ExtSurfFact
        ARI.RaW = ARI.RaW / ARI.ExtSurfFact
        ARI.DPSW = ARI.DPSW * ARI.ExtSurfFact
        ' Special gas applies a second pair of factors in the same pattern: RaD and RaW by
        ' SpecGasESF, DPST and DPSW by SpecGasDpaMult.
        If ARI.IsSpecialGas Then ' if special gas
            ARI.RaD = ARI.RaD / ARI.SpecGasESF
            ARI.DPST = ARI.DPST * ARI.SpecGasDpaMult
            ARI.RaW = ARI.RaW / ARI.SpecGasESF
            ARI.DPSW = ARI.DPSW * ARI.SpecGasDpaMult
        End If

        ' Pressure terms scale inversely with fin spacing away from the reference spacing a (equal
        ' to b). Example: reference 2.1 and fin spacing 2.5 multiplies DPST and DPSW by 2.1 / 2.5
        ' = 0.84. A spacing exactly equal to the reference leaves them unchanged.
        If ARI.FinSpac < A Then

            ARI.DPST = ARI.DPST * (A / ARI.FinSpac)
            ARI.DPSW = ARI.DPSW * (A / ARI.FinSpac)
        ElseIf ARI.FinSpac > B Then
            ARI.DPST = ARI.DPST * (B / ARI.FinSpac)
            ARI.DPSW = ARI.DPSW * (B / ARI.FinSpac)
        End If

    End Sub

    ''' <summary>
    ''' Derives the entering-air state and flows into ARI from either a relative humidity (UR1I) or
    ''' a wet bulb (T1wb). It then derives the leaving enthalpy, face velocity and specific heat,
    ''' and may fill in QT or QUEF when they arrive as zero.
    ''' </summary>
    Sub AirInDatCalc()

        Dim PVapor As Single

        ' Pbatter is the pressure used by all humidity calls in this routine.
        ARI.Pbatter = ARI.PS

        ' Calculate absolute humidity and enthalpy at T1 wetbulb

        If ARI.UR1I > 0 Then
            ' A positive UR1I means relative humidity was given, so the wet bulb that produces it
            ' is searched for below.
            ARI.UR1 = ARI.UR1I
            Dim Tmin, Tmax, df As Single
            Tmax = ARI.T1_Entering_DryBulb
            Tmin = -30 ' default
            ' Keeps the search range at least 30 degrees wide when the dry bulb is at or below
            ' -28. Example: dry bulb -29 gives Tmin = -59.
            If (Tmax - Tmin) <= 2 Then Tmin = Tmax - 30
            df = Tmax - Tmin
            ARI.T1wb = Tmin

            ' Each of the five passes divides the step by ten and walks up at most ten steps.
            ' Example: dry bulb 25 gives a range of 55, so steps are 5.5, 0.55 and so on down to
            ' 0.00055.
            For K As Short = 1 To 5
                df = df / 10
                For J As Short = 1 To 10
                    ARI.T1wb = ARI.T1wb + df
                    ARI.X = ARIAbsUmidity(ARI.T1_Entering_DryBulb, ARI.T1wb, ARI.Pbatter)
                    ARI.EnthJ = AirEnthal(ARI.T1_Entering_DryBulb, ARI.X)
                    ARI.x1 = ARI.X * 1000.0F
                    ARI.J1 = ARI.EnthJ
                    ' Stops the pass at the first wet bulb whose relative humidity exceeds the
                    ' target.
                    If ARIRelHum(ARI.T1_Entering_DryBulb, ARI.X, ARI.Pbatter) > ARI.UR1 Then Exit For
                Next J
                ' Backing off one step leaves T1wb at the last grid value not above the target,
                ' and the next pass refines from there. A pass that never exceeds the target ends
                ' one step below the pass's upper limit.
                ARI.T1wb = ARI.T1wb - df
            Next K
            ' If no pass ever moved off Tmin, the routine returns here, so nothing below runs for
            ' this input.
            If ARI.T1wb = Tmin Then
                ARI.PressedKey = 10 ' Return to data input
                Return
            End If
        End If
        ' Recomputed at the final wet bulb, because the search's last evaluation was at the
        ' overshoot step.
        ARI.X = ARIAbsUmidity(ARI.T1_Entering_DryBulb, ARI.T1wb, ARI.Pbatter)
        ARI.EnthJ = AirEnthal(ARI.T1_Entering_DryBulb, ARI.X)
        ARI.x1 = ARI.X * 1000.0F
        ' With neither humidity nor wet bulb given, x1 = -1 forces the dry-air branch below. Any
        ' negative humidity from ARIAbsUmidity also lands there.
        If ARI.UR1I = 0.0 And ARI.T1wb = 0.0 Then ARI.x1 = -1.0
        If ARI.x1 < 0.0 Then
            ARI.X = 0.0
            ARI.x1 = 0.0
            ARI.EnthJ = AirEnthal(ARI.T1_Entering_DryBulb, ARI.X)
        End If
        ' h1 is the entering enthalpy scaled by F4. The leaving enthalpy H2 and the capacity QT
        ' are derived on that scale.
        ARI.h1 = ARI.EnthJ * ARI.F4
        ' Ideal-gas density: pressure over 1013.25 gives atmospheres, 0.08205 is the gas constant
        ' in L·atm/(mol·K), and 273.15 converts to kelvin. The last divisor corrects for vapor
        ' content.
        ARI.GAMMAU = ARI.PS / 1013.25 * AirConst.MolarWeightAir / 0.08205 / (273.15 + ARI.T1_Entering_DryBulb) / (1.0F + 1 / AirConst.MolarWeightRatio * ARI.x1 / 1000.0F)
        ' Zeroing x1 makes the mass-flow and specific-heat lines below treat the air as dry.
        If ARI.IsSpecialCp Then
            ARI.x1 = 0
        End If

        ' KGARIAU is moist-air mass flow from volume flow and density. Dividing by (1 + x1/1000)
        ' gives the dry-air flow and dry-air density.
        ARI.KGARIAU = ARI.QUEF * ARI.GAMMAU
        ARI.KGARIAS = ARI.KGARIAU / (1.0F + ARI.x1 / 1000.0F)
        ARI.GAMMASEC = ARI.GAMMAU / (1.0F + ARI.x1 / 1000.0F)
        ' Whichever of QUEF and WA60 is given fills the other. The factor 3.6 is applied in
        ' opposite directions so the two routes agree.
        If ARI.QUEF > 0.0 Then
            ARI.WA60 = ARI.KGARIAS / 3.6
        Else
            ARI.QUEF = ARI.WA60 / ARI.GAMMASEC * 3.6
        End If
        ' When only a wet bulb was given, the relative humidity is derived from it and stored in
        ' both UR and UR1.
        If ARI.UR1I = 0.0 And ARI.T1wb > 0.0 Then
            ARI.J1 = ARI.EnthJ
            ARI.UR = ARIRelHum(ARI.T1_Entering_DryBulb, ARI.X, ARI.Pbatter)
            ARI.UR1 = ARI.UR
        End If
        ARI.WA = ARI.WA60 / 1000.0F
        ' A zero QT is filled from the leaving dry bulb UDB and relative humidity URH. Vapor
        ' pressure gives leaving humidity, clamped at zero, then enthalpy J2, and QT is the
        ' enthalpy drop times WA60.
        If ARI.QT = 0 Then
            PVapor = ARI.URH / 100.0F * ARISatVaporPress(ARI.UDB)
            ARI.x2 = AirConst.MolarWeightRatio * PVapor / (ARI.PS - PVapor)
            If ARI.x2 < 0 Then ARI.x2 = 0.0
            ARI.J2 = AirEnthal(ARI.UDB, ARI.x2)
            ARI.QT = (ARI.h1 - ARI.J2 * ARI.F4) * ARI.WA60
        End If
        Dim f1 As Single = 1.2
        ' A spray coil adds QT per unit flow to h1; otherwise it is removed. When QT was derived
        ' just above, a non-spray coil gets H2 = J2 * F4 exactly.
        If ARI.IsSprayCoil Then
            ARI.H2 = ARI.h1 + ARI.QT / ARI.WA60
        Else
            ARI.H2 = ARI.h1 - ARI.QT / ARI.WA60
        End If
        ' QA uses the fixed factor f1 rather than the GAMMASEC computed above. CPG is scaled by
        ' the same f1.
        ARI.QA = ARI.WA60 / f1

        ARI.SEZFRONT = ARI.H * ARI.l / 1000000.0F   '  mm2 ==> m2
        ' VA is the face velocity that Coefficients reads as WQ to pick and evaluate its tables.
        ARI.VA = ARI.QA / ARI.SEZFRONT / 1000

        ' Moist-air specific heat: the dry-air value plus the vapor term weighted by x1/1000,
        ' scaled by F4.
        ARI.CP = (AirConst.DryCp + AirConst.SteamSensible2 * ARI.x1 / 1000.0F) * ARI.F4
        ' A special Cp replaces the computed value with Dati.TBU1 passed through Utils.DecP,
        ' negated and scaled by F4.
        If ARI.IsSpecialCp Then
            ARI.CP = -Utils.DecP(ARI.Dati.TBU1) * ARI.F4
        End If

        ARI.CPG = f1 * ARI.CP
    End Sub

    ''' <summary>
    ''' Celsius to Fahrenheit: 20 gives 68. T is passed ByRef but is not changed.
    ''' </summary>
    Function CtoF(ByRef T As Single) As Single
        CtoF = CSng(T * 1.8 + 32.0)
    End Function

    ''' <summary>
    ''' Inverse of CtoF: 68 gives 20.
    ''' </summary>
    Function FtoC(ByRef TempFaren As Single) As Single
        FtoC = CSng((TempFaren - 32.0F) / 1.8)
    End Function

End Module
