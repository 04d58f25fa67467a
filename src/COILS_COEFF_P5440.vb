' Computes ARI coil coefficients (ARI.RaD, ARI.DPST, ARI.RaW, ARI.DPSW) from tabulated performance
' points, given the air velocity, row count and fin spacing in ARI. Coefficients_P5450 loads each
' of six tables in turn: three row counts (1, 2, 6) times two fin spacings (P1, P2). CALC1 and AB
' fit a log-log line to each table through the two breakpoints that bracket the velocity. The fits
' are then evaluated at the velocity and blended linearly, first across fin spacing and then
' across row count, before correction factors are applied. All working values live in module-level
' fields, so each call overwrites what the previous call left.
Imports System
Imports System.Math
Imports PELNEDOR.COILS_AriDataTyp_2012.ARI

Module COILS_COEFF_P5440
    ''' <summary>
    ''' i and j name the grid cell CALC1 writes into and must be set before each call. k holds the
    ''' chosen table segment and L is only the loop counter.
    ''' </summary>
    Dim i, j, k, L As Int16
    ''' <summary>
    ''' Grid arrays indexed (row slot 1..3 for r1, r2, R3; spacing slot 1..2 for P1, P2), with index
    ''' 0 unused. CALC1 fills them with the log-log intercept (a arrays) and slope (b arrays), and
    ''' the loop in Coefficients_P5450 then overwrites each a cell with the value at the current
    ''' velocity.
    ''' </summary>
    Dim aRd(3, 2) As Single
    Dim aPd(3, 2) As Single
    Dim aRw(3, 2) As Single
    Dim aPw(3, 2) As Single
    Dim bRd(3, 2) As Single
    Dim bPd(3, 2) As Single
    Dim bRw(3, 2) As Single
    Dim bPw(3, 2) As Single
    ''' <summary>
    ''' del picks which pair of row slots is blended (0 for slots 1-2, 1 for slots 2-3). FR and FP
    ''' are the blend weights for row count and fin spacing.
    ''' </summary>
    Dim del, lgv, FP, FR, P1, P2, r1, r2, R3 As Single
    Dim aRd1, aPd1, aRw1, aPw1, aRd2, aPd2, aRw2, aPw2 As Single
    Dim x1, X2, y1, y2, a, b, AirVelocity As Single
    ''' <summary>
    ''' Breakpoint tables filled by the P6021 routines, using indices 1..4 with 0 unused. RD and PD
    ''' go with the velocities in VD, and RW and PW with those in VW.
    ''' </summary>
    Dim VD(4), RD(4), PD(4), VW(4), RW(4), PW(4) As Single

    ''' <summary>
    ''' Fills the 3x2 grid, evaluates every cell at ARI.VA, and blends by ARI.FinSpac and ARI.NR. It
    ''' then divides the Ra outputs by ARI.ExtSurfFact and multiplies the DP outputs by it, applies
    ''' the optional special-gas and out-of-range spacing corrections, and applies the geometry
    ''' factor.
    ''' </summary>
    Public Sub Coefficients_P5450()
        ' ARI 450.
        AirVelocity = ARI.VA
        ' Log needs a positive velocity; zero or a negative value gives a non-finite lgv and
        ' non-finite outputs.
        lgv = Log(AirVelocity)

        'FILL AXISTAB
        If ARI.FinMat = ARI.FinCod.Fe Or ARI.FinMat = ARI.FinCod.Aisi304 Or ARI.FinMat = ARI.FinCod.Aisi316 Then
            ' STEEL
            If ARI.FinSpac < 5.5# Then
                ' Each table routine overwrites the shared VD..PW arrays, so CALC1 must run right
                ' after its table and before the next one is loaded.
                r1 = 1 : r2 = 2 : R3 = 6 : P1 = 2.5 : P2 = 5 : i = 1 : j = 1 : P6021fe1r25() : CALC1()
                i = 1 : j = 2 : P6021fe1r5() : CALC1() : i = 2 : j = 1 : P6021fe2r25() : CALC1()
                i = 2 : j = 2 : P6021fe2r5() : CALC1() : i = 3 : j = 1 : P6021fe6r25() : CALC1()
                i = 3 : j = 2 : P6021fe6r5() : CALC1()
            Else
                r1 = 1 : r2 = 2 : R3 = 6 : P1 = 5 : P2 = 10 : i = 1 : j = 1 : P6021fe1r5() : CALC1()
                i = 1 : j = 2 : P6021fe1r10() : CALC1() : i = 2 : j = 1 : P6021fe2r5() : CALC1()
                i = 2 : j = 2 : P6021fe2r10() : CALC1() : i = 3 : j = 1 : P6021fe6r5() : CALC1()
                i = 3 : j = 2 : P6021fe6r10() : CALC1()
            End If
        Else
            If ARI.FinSpac < 5.5# Then
                ' Cells are filled in a different order here than in the steel branch; this is
                ' harmless because each CALC1 call writes only cell (i, j).
                r1 = 1 : r2 = 2 : R3 = 6 : P1 = 2 : P2 = 5 : i = 1 : j = 1 : P6021_1r_2pa() : CALC1()
                i = 2 : j = 1 : P6021_2r_2pa() : CALC1() : i = 3 : j = 1 : P6021_6r_2pa() : CALC1()
                i = 1 : j = 2 : P6021_1r_5pa() : CALC1() : i = 2 : j = 2 : P6021_2r_5pa() : CALC1()
                i = 3 : j = 2 : P6021_6r_5pa() : CALC1()
            Else
                r1 = 1 : r2 = 2 : R3 = 6 : P1 = 5 : P2 = 10 : i = 1 : j = 1 : P6021_1r_5pa() : CALC1()
                i = 2 : j = 1 : P6021_2r_5pa() : CALC1() : i = 3 : j = 1 : P6021_6r_5pa() : CALC1()
                i = 1 : j = 2 : P60211r10() : CALC1() : i = 2 : j = 2 : P60212r10() : CALC1()
                i = 3 : j = 2 : P60216r10() : CALC1()
            End If
        End If

        ' FA AND FB
        For i = 1 To 3
            For j = 1 To 2
                ' Evaluates the fitted line ln y = a + b ln v at the current velocity, turning
                ' each cell from an intercept into the interpolated table value.
                aRd(i, j) = Exp(aRd(i, j) + bRd(i, j) * lgv) : aPd(i, j) = Exp(aPd(i, j) + bPd(i, j) * lgv)
                aRw(i, j) = Exp(aRw(i, j) + bRw(i, j) * lgv) : aPw(i, j) = Exp(aPw(i, j) + bPw(i, j) * lgv)
            Next
        Next
        ' Row-count weight. For NR = 4, del = 1 and FR = (4 - 6) / (2 - 6) = 0.5, an even mix of
        ' the 2-row and 6-row slots. For NR = 1, del = 0 and FR = (1 - 2) / (1 - 2) = 1, so only
        ' the 1-row slot is used.
        If r1 = r2 Then
            del = 0 : FR = 1
        ElseIf ARI.NR > r2 Then
            del = 1 : FR = (ARI.NR - R3) / (r2 - R3)
        Else
            del = 0 : FR = (ARI.NR - r2) / (r1 - r2)
        End If

        ' The pitches are compared at one decimal so the division below never has a zero
        ' denominator. For steel with FinSpac = 3, FP = (3 - 5) / (2.5 - 5) = 0.8.
        If Int(P1 * 10) = Int(P2 * 10) Then
            FP = 1
        Else
            FP = (ARI.FinSpac - P2) / (P1 - P2)
        End If

        ' Clamping keeps the blends inside the table grid. Row counts above 6 or below 1 take the
        ' nearest slot, and spacing outside P1..P2 is handled by the ratio scaling further down.
        If FR < 0.0# Then FR = 0.0#
        If FR > 1.0# Then FR = 1.0#
        If FP < 0.0# Then FP = 0.0#
        If FP > 1.0# Then FP = 1.0#

        ' Blends across fin spacing within the two row slots chosen by del. FP = 1 gives the P1
        ' column and FP = 0 gives the P2 column.
        aRd1 = aRd(1 + del, 1) * FP + aRd(1 + del, 2) * (1.0# - FP)
        aPd1 = aPd(1 + del, 1) * FP + aPd(1 + del, 2) * (1.0# - FP)
        aRw1 = aRw(1 + del, 1) * FP + aRw(1 + del, 2) * (1.0# - FP)
        aPw1 = aPw(1 + del, 1) * FP + aPw(1 + del, 2) * (1.0# - FP)
        aRd2 = aRd(2 + del, 1) * FP + aRd(2 + del, 2) * (1.0# - FP)
        aPd2 = aPd(2 + del, 1) * FP + aPd(2 + del, 2) * (1.0# - FP)
        aRw2 = aRw(2 + del, 1) * FP + aRw(2 + del, 2) * (1.0# - FP)
        aPw2 = aPw(2 + del, 1) * FP + aPw(2 + del, 2) * (1.0# - FP)

        ' FINALE COEFFICIENT Cd & Cw
        ARI.RaD = aRd1 * FR + aRd2 * (1 - FR)
        ' FR weights the first chosen row slot and 1 - FR the second.
        ARI.DPST = aPd1 * FR + aPd2 * (1 - FR)

        ARI.RaW = aRw1 * FR + aRw2 * (1 - FR)
        ARI.DPSW = aPw1 * FR + aPw2 * (1 - FR)

        'EXTERNAL FINISHED SURFACE CORRECTION FACTOR FROM ARI-410L FOR CONDUCTANCE and DP (DPtot=DParia)

        ARI.RaD = ARI.RaD / ARI.ExtSurfFact : ARI.DPST = ARI.DPST * ARI.ExtSurfFact
        ARI.RaW = ARI.RaW / ARI.ExtSurfFact : ARI.DPSW = ARI.DPSW * ARI.ExtSurfFact

        'SPECIAL GAS FACTOR CORRECTION
        If ARI.IsSpecialGas Then
            ARI.RaD = ARI.RaD / ARI.SpecGasESF : ARI.DPST = ARI.DPST * ARI.SpecGasDpaMult
            ARI.RaW = ARI.RaW / ARI.SpecGasESF : ARI.DPSW = ARI.DPSW * ARI.SpecGasDpaMult
        End If

        ' Because FP was clamped, spacings outside the grid get a proportional pressure-drop
        ' scaling instead. With P1 = 2.5 and FinSpac = 2, both DP values are multiplied by 1.25.
        If ARI.FinSpac < P1 Then
            ARI.DPST = ARI.DPST * (P1 / ARI.FinSpac)
            ARI.DPSW = ARI.DPSW * (P1 / ARI.FinSpac)
        ElseIf ARI.FinSpac > P2 Then
            ARI.DPST = ARI.DPST * (P2 / ARI.FinSpac)
            ARI.DPSW = ARI.DPSW * (P2 / ARI.FinSpac)
        End If

        ' Only the P5440 geometry takes a further 0.7 factor on both Ra outputs; the DP outputs
        ' are left unchanged.
        If ARI.Geometria = ARI.GeoCod.P5440 Then
            ARI.RaD = ARI.RaD * 0.7
            ARI.RaW = ARI.RaW * 0.7
        End If

    End Sub

    ''' <summary>
    ''' Fits the currently loaded table into cell (i, j). It picks the velocity segment separately
    ''' for the VD and VW breakpoints and calls AB once for each of the four value columns.
    ''' </summary>
    Private Sub CALC1()
        ' Stops at the first breakpoint above the velocity. A velocity below VD(2) uses segment
        ' 1-2 and one at or above VD(3) uses segment 3-4, so values outside the table are
        ' extrapolated. k is copied inside the loop because L ends at 5 when no exit happens.
        For L = 2 To 4
            k = L
            If AirVelocity < VD(k) Then Exit For
        Next
        ' AB reads x1, X2, y1 and y2 from the shared fields and returns a and b through them. X2
        ' is deliberately left unchanged for the PD fit on the next line.
        x1 = VD(k - 1) : X2 = VD(k) : y1 = RD(k - 1) : y2 = RD(k) : AB() : aRd(i, j) = a : bRd(i, j) = b
        y1 = PD(k - 1) : y2 = PD(k) : AB() : aPd(i, j) = a : bPd(i, j) = b

        For L = 2 To 4
            k = L
            If AirVelocity < VW(k) Then Exit For
        Next
        x1 = VW(k - 1) : X2 = VW(k) : y1 = RW(k - 1) : y2 = RW(k) : AB() : aRw(i, j) = a : bRw(i, j) = b
        y1 = PW(k - 1) : y2 = PW(k) : AB() : aPw(i, j) = a : bPw(i, j) = b
    End Sub

    ''' <summary>
    ''' Fits ln y = a + b ln x through (x1, y1) and (x2, y2). For (1, 4) and (2, 2), b = ln 2 / ln
    ''' 0.5 = -1 and a = ln 2 + ln 2 = ln 4, giving y = 4 / x. All four inputs must be positive and
    ''' x1 must differ from X2.
    ''' </summary>
    Private Sub AB()
        b = Log(y1 / y2) / Log(x1 / X2) : a = Log(y2) - b * Log(X2)
    End Sub


    ''' <summary>
    ''' Each table routine sets the same VD and VW breakpoints and differs only in its RD, PD, RW
    ''' and PW values. Breakpoints rise with the index, which the segment search in CALC1 relies on.
    ''' </summary>
    Private Sub P6021_1r_2pa()
        VD(4) = 4.587847 : VD(3) = 2.619062 : VD(2) = 1.738785 : VD(1) = 1.018438
        RD(4) = 0.01719236 : RD(3) = 0.02357477 : RD(2) = 0.029529 : RD(1) = 0.0392649
        PD(4) = 64.50933 : PD(3) = 23.91118 : PD(2) = 11.57911 : PD(1) = 4.491276
        VW(4) = 4.376042 : VW(3) = 2.494132 : VW(2) = 1.706944 : VW(1) = 0.9703819
        RW(4) = 0.01283344 : RW(3) = 0.02132393 : RW(2) = 0.02904576 : RW(1) = 0.04444486
        PW(4) = 103.8491 : PW(3) = 38.48553 : PW(2) = 19.7213 : PW(1) = 7.254379
    End Sub
    Private Sub P6021_2r_2pa()
        VD(4) = 4.587847 : VD(3) = 2.619062 : VD(2) = 1.738785 : VD(1) = 1.018438
        RD(4) = 0.0173176 : RD(3) = 0.02353145 : RD(2) = 0.02936596 : RD(1) = 0.03940197
        PD(4) = 89.69911 : PD(3) = 33.26716 : PD(2) = 16.11258 : PD(1) = 6.250327
        VW(4) = 4.376042 : VW(3) = 2.494132 : VW(2) = 1.706944 : VW(1) = 0.9703819
        RW(4) = 0.01309818 : RW(3) = 0.02159897 : RW(2) = 0.02902702 : RW(1) = 0.04373949
        PW(4) = 144.4819 : PW(3) = 53.62029 : PW(2) = 27.49216 : PW(1) = 10.12181
    End Sub
    Private Sub P6021_6r_2pa()
        VD(4) = 4.587847 : VD(3) = 2.619062 : VD(2) = 1.738785 : VD(1) = 1.018438
        RD(4) = 0.0169258 : RD(3) = 0.02348885 : RD(2) = 0.02961031 : RD(1) = 0.03924394
        PD(4) = 73.50541 : PD(3) = 27.28446 : PD(2) = 13.21833 : PD(1) = 5.128357
        VW(4) = 4.376042 : VW(3) = 2.494132 : VW(2) = 1.706944 : VW(1) = 0.9703819
        RW(4) = 0.01192456 : RW(3) = 0.01958802 : RW(2) = 0.02588105 : RW(1) = 0.03906197
        PW(4) = 118.9538 : PW(3) = 44.23216 : PW(2) = 22.6793 : PW(1) = 8.3511
    End Sub
    Private Sub P6021_1r_5pa()
        VD(4) = 4.587847 : VD(3) = 2.619062 : VD(2) = 1.738785 : VD(1) = 1.018438
        RD(4) = 0.01577191 : RD(3) = 0.02167945 : RD(2) = 0.02708895 : RD(1) = 0.03603251
        PD(4) = 28.2234 : PD(3) = 10.46124 : PD(2) = 5.065889 : PD(1) = 1.964943
        VW(4) = 4.376042 : VW(3) = 2.494132 : VW(2) = 1.706944 : VW(1) = 0.9703819
        RW(4) = 0.01402518 : RW(3) = 0.02187383 : RW(2) = 0.028374 : RW(1) = 0.0422476
        PW(4) = 45.41566 : PW(3) = 16.82668 : PW(2) = 8.619663 : PW(1) = 3.169402
    End Sub
    Private Sub P6021_2r_5pa()
        VD(4) = 4.587847 : VD(3) = 2.619062 : VD(2) = 1.738785 : VD(1) = 1.018438
        RD(4) = 0.01574631 : RD(3) = 0.02165332 : RD(2) = 0.02707827 : RD(1) = 0.03600089
        PD(4) = 39.26424 : PD(3) = 14.55727 : PD(2) = 7.049944 : PD(1) = 2.73463
        VW(4) = 4.376042 : VW(3) = 2.494132 : VW(2) = 1.706944 : VW(1) = 0.9703819
        RW(4) = 0.01380918 : RW(3) = 0.02158813 : RW(2) = 0.02799446 : RW(1) = 0.04159714
        PW(4) = 63.22829 : PW(3) = 23.44209 : PW(2) = 12.01337 : PW(1) = 4.419468
    End Sub
    Private Sub P6021_6r_5pa()
        VD(4) = 4.587847 : VD(3) = 2.619062 : VD(2) = 1.738785 : VD(1) = 1.018438
        RD(4) = 0.01575175 : RD(3) = 0.02162532 : RD(2) = 0.02709089 : RD(1) = 0.03602557
        PD(4) = 32.1999 : PD(3) = 11.94263 : PD(2) = 5.784355 : PD(1) = 2.24386
        VW(4) = 4.376042 : VW(3) = 2.494132 : VW(2) = 1.706944 : VW(1) = 0.9703819
        RW(4) = 0.01378871 : RW(3) = 0.02133721 : RW(2) = 0.02744177 : RW(1) = 0.04006493
        PW(4) = 51.99072 : PW(3) = 19.30088 : PW(2) = 9.895337 : PW(1) = 3.645269
    End Sub
    Private Sub P60211r10()
        VD(4) = 4.587847 : VD(3) = 2.619062 : VD(2) = 1.738785 : VD(1) = 1.018438
        RD(4) = 0.01767975 : RD(3) = 0.02397325 : RD(2) = 0.02974898 : RD(1) = 0.0393031
        PD(4) = 17.41799 : PD(3) = 6.4561 : PD(2) = 3.126386 : PD(1) = 1.212654
        VW(4) = 4.376042 : VW(3) = 2.494132 : VW(2) = 1.706944 : VW(1) = 0.9703819
        RW(4) = 0.01837393 : RW(3) = 0.02657375 : RW(2) = 0.03356352 : RW(1) = 0.04819337
        PW(4) = 28.01982 : PW(3) = 10.37967 : PW(2) = 5.316838 : PW(1) = 1.954004
    End Sub
    Private Sub P60212r10()
        VD(4) = 4.587847 : VD(3) = 2.619062 : VD(2) = 1.738785 : VD(1) = 1.018438
        RD(4) = 0.01766234 : RD(3) = 0.02394743 : RD(2) = 0.02976375 : RD(1) = 0.039256
        PD(4) = 24.23551 : PD(3) = 8.984463 : PD(2) = 4.350957 : PD(1) = 1.687682
        VW(4) = 4.376042 : VW(3) = 2.494132 : VW(2) = 1.706944 : VW(1) = 0.9703819
        RW(4) = 0.01838024 : RW(3) = 0.02660384 : RW(2) = 0.03354573 : RW(1) = 0.04784431
        PW(4) = 39.00204 : PW(3) = 14.45422 : PW(2) = 7.405999 : PW(1) = 2.72339
    End Sub
    Private Sub P60216r10()
        VD(4) = 4.587847 : VD(3) = 2.619062 : VD(2) = 1.738785 : VD(1) = 1.018438
        RD(4) = 0.01768814 : RD(3) = 0.02393269 : RD(2) = 0.02975081 : RD(1) = 0.0392377
        PD(4) = 19.87961 : PD(3) = 7.371377 : PD(2) = 3.570031 : PD(1) = 1.384825
        VW(4) = 4.376042 : VW(3) = 2.494132 : VW(2) = 1.706944 : VW(1) = 0.9703819
        RW(4) = 0.01852985 : RW(3) = 0.02661779 : RW(2) = 0.03346533 : RW(1) = 0.04749651
        PW(4) = 32.05594 : PW(3) = 11.89227 : PW(2) = 6.094761 : PW(1) = 2.243196
    End Sub

    Private Sub P6021fe1r10()
        VD(4) = 4.587847 : VD(3) = 2.619062 : VD(2) = 1.738785 : VD(1) = 1.018438
        RD(4) = 0.01385978 : RD(3) = 0.02005285 : RD(2) = 0.02630992 : RD(1) = 0.03623418
        PD(4) = 17.41799 : PD(3) = 6.456103 : PD(2) = 3.126387 : PD(1) = 1.212655
        VW(4) = 4.376042 : VW(3) = 2.494132 : VW(2) = 1.706944 : VW(1) = 0.9703819
        RW(4) = 0.01421626 : RW(3) = 0.01936513 : RW(2) = 0.02385929 : RW(1) = 0.03410775
        PW(4) = 28.01644 : PW(3) = 10.37774 : PW(2) = 5.315784 : PW(1) = 1.953475
    End Sub
    Private Sub P6021fe1r25()
        VD(4) = 4.587847 : VD(3) = 2.619062 : VD(2) = 1.738785 : VD(1) = 1.018438
        RD(4) = 0.01324794 : RD(3) = 0.01872183 : RD(2) = 0.02416143 : RD(1) = 0.03211815
        PD(4) = 50.80152 : PD(3) = 18.83013 : PD(2) = 9.118574 : PD(1) = 3.536889
        VW(4) = 4.376042 : VW(3) = 2.494132 : VW(2) = 1.706944 : VW(1) = 0.9703819
        RW(4) = 0.008436264 : RW(3) = 0.01176801 : RW(2) = 0.01479236 : RW(1) = 0.02140833
        PW(4) = 81.76714 : PW(3) = 30.29852 : PW(2) = 15.52417 : PW(1) = 5.709342
    End Sub
    Private Sub P6021fe1r5()
        VD(4) = 4.587847 : VD(3) = 2.619062 : VD(2) = 1.738785 : VD(1) = 1.018438
        RD(4) = 0.01297988 : RD(3) = 0.01868357 : RD(2) = 0.02451213 : RD(1) = 0.03334348
        PD(4) = 28.22343 : PD(3) = 10.46125 : PD(2) = 5.065894 : PD(1) = 1.964945
        VW(4) = 4.376042 : VW(3) = 2.494132 : VW(2) = 1.706944 : VW(1) = 0.9703819
        RW(4) = 0.01082349 : RW(3) = 0.01488192 : RW(2) = 0.01840193 : RW(1) = 0.02669693
        PW(4) = 45.40892 : PW(3) = 16.82249 : PW(2) = 8.617654 : PW(1) = 3.16806
    End Sub
    Private Sub P6021fe2r10()
        VD(4) = 4.587847 : VD(3) = 2.619062 : VD(2) = 1.738785 : VD(1) = 1.018438
        RD(4) = 0.01385825 : RD(3) = 0.02005121 : RD(2) = 0.02630702 : RD(1) = 0.03623258
        PD(4) = 24.23552 : PD(3) = 8.984469 : PD(2) = 4.350961 : PD(1) = 1.687684
        VW(4) = 4.376042 : VW(3) = 2.494132 : VW(2) = 1.706944 : VW(1) = 0.9703819
        RW(4) = 0.01409897 : RW(3) = 0.01915846 : RW(2) = 0.0237587 : RW(1) = 0.03415954
        PW(4) = 38.9898 : PW(3) = 14.44836 : PW(2) = 7.402525 : PW(1) = 2.721583
    End Sub
    Private Sub P6021fe2r25()
        VD(4) = 4.587847 : VD(3) = 2.619062 : VD(2) = 1.738785 : VD(1) = 1.018438
        RD(4) = 0.01324653 : RD(3) = 0.01872305 : RD(2) = 0.02416501 : RD(1) = 0.03211738
        PD(4) = 70.65216 : PD(3) = 26.19986 : PD(2) = 12.68913 : PD(1) = 4.922214
        VW(4) = 4.376042 : VW(3) = 2.494132 : VW(2) = 1.706944 : VW(1) = 0.9703819
        RW(4) = 0.008506908 : RW(3) = 0.01181843 : RW(2) = 0.01483491 : RW(1) = 0.02129889
        PW(4) = 113.7817 : PW(3) = 42.21101 : PW(2) = 21.63799 : PW(1) = 7.96467
    End Sub
    Private Sub P6021fe2r5()
        VD(4) = 4.587847 : VD(3) = 2.619062 : VD(2) = 1.738785 : VD(1) = 1.018438
        RD(4) = 0.01298027 : RD(3) = 0.0186842 : RD(2) = 0.02451276 : RD(1) = 0.03334431
        PD(4) = 39.26425 : PD(3) = 14.55728 : PD(2) = 7.049955 : PD(1) = 2.734635
        VW(4) = 4.376042 : VW(3) = 2.494132 : VW(2) = 1.706944 : VW(1) = 0.9703819
        RW(4) = 0.01055442 : RW(3) = 0.01444535 : RW(2) = 0.01801111 : RW(1) = 0.02596489
        PW(4) = 63.18893 : PW(3) = 23.42429 : PW(2) = 12.00348 : PW(1) = 4.414911
    End Sub
    Private Sub P6021fe6r10()
        VD(4) = 4.587847 : VD(3) = 2.619062 : VD(2) = 1.738785 : VD(1) = 1.018438
        RD(4) = 0.01385785 : RD(3) = 0.02005149 : RD(2) = 0.02630793 : RD(1) = 0.03623366
        PD(4) = 19.87959 : PD(3) = 7.371384 : PD(2) = 3.570036 : PD(1) = 1.384827
        VW(4) = 4.376042 : VW(3) = 2.494132 : VW(2) = 1.706944 : VW(1) = 0.9703819
        RW(4) = 0.0142286 : RW(3) = 0.01928899 : RW(2) = 0.0236727 : RW(1) = 0.03363892
        PW(4) = 32.02793 : PW(3) = 11.87984 : PW(2) = 6.088337 : PW(1) = 2.240399
    End Sub
    Private Sub P6021fe6r25()
        VD(4) = 4.587847 : VD(3) = 2.619062 : VD(2) = 1.738785 : VD(1) = 1.018438
        RD(4) = 0.01324552 : RD(3) = 0.01871718 : RD(2) = 0.02415382 : RD(1) = 0.0321133
        PD(4) = 57.91302 : PD(3) = 21.49033 : PD(2) = 10.41034 : PD(1) = 4.038721
        VW(4) = 4.376042 : VW(3) = 2.494132 : VW(2) = 1.706944 : VW(1) = 0.9703819
        RW(4) = 0.008177322 : RW(3) = 0.01122112 : RW(2) = 0.01389447 : RW(1) = 0.01884132
        PW(4) = 93.49551 : PW(3) = 34.75549 : PW(2) = 17.82611 : PW(1) = 6.56769
    End Sub
    Private Sub P6021fe6r5()
        VD(4) = 4.587847 : VD(3) = 2.619062 : VD(2) = 1.738785 : VD(1) = 1.018438
        RD(4) = 0.01297669 : RD(3) = 0.01868115 : RD(2) = 0.02450849 : RD(1) = 0.03333996
        PD(4) = 32.19979 : PD(3) = 11.94264 : PD(2) = 5.784365 : PD(1) = 2.243864
        VW(4) = 4.376042 : VW(3) = 2.494132 : VW(2) = 1.706944 : VW(1) = 0.9703819
        RW(4) = 0.01050575 : RW(3) = 0.01431306 : RW(2) = 0.01773721 : RW(1) = 0.0255291
        PW(4) = 51.91496 : PW(3) = 19.27068 : PW(2) = 9.880497 : PW(1) = 3.639522
    End Sub
    ' BILANCIATI PRECEDENTEMENTE
    Private Sub P6021fz1r10()
        ' Same layout as the tables above, with the shared velocity breakpoints and its own value
        ' columns.
        VD(4) = 4.587847 : VD(3) = 2.619062 : VD(2) = 1.738785 : VD(1) = 1.018438
        RD(4) = 0.010932153 : RD(3) = 0.01659068 : RD(2) = 0.0218287 : RD(1) = 0.03085882
        PD(4) = 17.41799 : PD(3) = 6.4561 : PD(2) = 3.126386 : PD(1) = 1.212654
        VW(4) = 4.376042 : VW(3) = 2.494132 : VW(2) = 1.706944 : VW(1) = 0.9703819
        RW(4) = 0.01064605 : RW(3) = 0.01521794 : RW(2) = 0.01933023 : RW(1) = 0.02909214
        PW(4) = 28.01941 : PW(3) = 10.37937 : PW(2) = 5.316667 : PW(1) = 1.953907
    End Sub


End Module
