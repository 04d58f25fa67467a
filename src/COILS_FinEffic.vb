Module COILS_FinEffic
    ''' <summary>
    ''' Scratch record shared by FinEffic and ARIInterpola.
    ''' </summary>
    Private Intpl As InterpolData
    ''' <summary>
    ''' Sets ARI.RF from fin efficiency read off the tables. NF = 0 returns RF 0, and an ARI.RR
    ''' below the last ZZ entry returns 10000. The tables are filled only on the first call, while
    ''' NZ is still 0.
    ''' </summary>
    Public Sub FinEffic()
        '  Subroutine  to obtain constant temperature (RF=0) fin
        '  efficiencies using the 1992 Research Manual II plots

        If ARI.NF = 0 Then ARI.RF = 0 : Exit Sub 'PATCH PER SMALL P&T

        'w = AIR VELOCITY Y.F. = KF TABULAR COMBINED FIN SURFACE FACTOR
        ' 'NF number of fins per foot (0.3048 metri)

        If Not (NZ = 5) Then SetFixedValues()
        'Interpolation to get proper fin efficiency at X location:

        Intpl.X = CSng(ARI.w * Math.Sqrt(2 * ARI.f / (ARI.KF * 1000 * ARI.YF)))
        ' ZZ descends from 4 to 1. The loop stops at the first pair whose lower bound z reaches,
        ' and trov = -1 is the True flag.
        z = ARI.RR
        trov = 0
        For I = 1 To NZ - 1           'search table for Z values
            If (z >= ZZ(I + 1)) Then trov = -1 : Exit For
        Next
        If (Not trov) Then  'ARI.RR limitato al range ammesso
            ARI.RF = 10000
            Exit Sub
        End If
        ' This clamp keeps I, I+1 and I+2 inside ZZ(1..5). For example, z = 1.2 stops at 4,
        ' becomes 3, and uses 2, 1.4 and 1. Values above 4 extrapolate from the first triple.
        If (I > NZ - 2) Then I = NZ - 2     'forzatura alla prima o ultima coppia ammessa
        IZ = I
        'While searching the Z values simultaneously assign the three temperatures
        'needed for interpolation in the table.
        Intpl.tx1 = ZZ(I)
        Intpl.TX2 = ZZ(I + 1)
        Intpl.TX3 = ZZ(I + 2)
        trov = 0
        For I = 1 To NX    'Now search the X-values
            If (Intpl.X <= TabX(I + 1)) Then trov = -1 : Exit For
        Next
        ' An X beyond the table falls back to the last triple: 3, 4, 6.
        If (I > NX - 2) Then I = NX - 2
        ' A triple starting at column 8 is never used; it becomes 7 (1.2, 1.4, 1.6).
        If I = NX1 - 1 Then I = NX1 - 2
        ix = I

        ' Y direction interpolation for increasing array values:
        For JX = 1 To 3
            ' This pass fits along Z for three neighbouring X columns. The second pass then fits
            ' those three results along X.
            YJ = ix + JX - 1
            Intpl.T = z
            Intpl.P1 = TabP(IZ, YJ)
            Intpl.P2 = TabP(IZ + 1, YJ)
            Intpl.P3 = TabP(IZ + 2, YJ)
            ARIInterpola()
            TabF(JX) = Intpl.P
        Next

        'now X axis interpolation:
        Intpl.P1 = TabF(1)
        Intpl.P2 = TabF(2)
        Intpl.P3 = TabF(3)
        Intpl.tx1 = TabX(ix)
        Intpl.TX2 = TabX(ix + 1)
        Intpl.TX3 = TabX(ix + 2)
        Intpl.T = Intpl.X
        ' From column 9 on, the fit is done on logarithms and then exponentiated back. Every X and
        ' table value there is positive, and X exceeds 1.6.
        If ix < NX1 Then GoTo hop         'interpolazione lineare per valori tabellari
        Intpl.P1 = Math.Log(Intpl.P1)
        Intpl.P2 = Math.Log(Intpl.P2)
        Intpl.P3 = Math.Log(Intpl.P3)
        Intpl.tx1 = Math.Log(Intpl.tx1)
        Intpl.TX2 = Math.Log(Intpl.TX2)
        Intpl.TX3 = Math.Log(Intpl.TX3)
        Intpl.T = Math.Log(Intpl.T)
hop:
        ARIInterpola()

        If ix < NX1 Then GoTo hop2
        Intpl.P = Math.Exp(Intpl.P)
hop2:
        ' Table values are in thousandths of full efficiency, so 892 gives 0.892.
        EFFN = Intpl.P / 1000          'a valle dell'interpolazione
        EFF = EFFN
        ' ARI.ASUP is scaled by EFF while ARI.AP counts in full. For example, EFF 0.8, ASUP 90, AP
        ' 10 and AO 100 give ETA 0.82.
        ETA = (EFF * ARI.ASUP + ARI.AP) / ARI.AO
        ' An ETA of 1 gives RF 0. With ETA 0.82 and f 50, RF = 0.18 / 41 ≈ 0.0044.
        ARI.RF = (1 - ETA) / (ETA * ARI.f)
    End Sub

    ''' <summary>
    ''' Fits a quadratic through the three points and evaluates it at T measured from TX2. T is
    ''' overwritten, so callers set it before each call, and the three x values must differ. For
    ''' example, the points (1,1), (2,4), (3,9) at T = 2.5 give 6.25.
    ''' </summary>
    Private Sub ARIInterpola()
        Intpl.T = Intpl.T - Intpl.TX2
        Intpl.a1 = Intpl.P2
        Intpl.C1 = ((Intpl.P1 - Intpl.P2) / (Intpl.tx1 - Intpl.TX2) - _
                    (Intpl.P3 - Intpl.P2) / (Intpl.TX3 - Intpl.TX2)) / _
                   (Intpl.tx1 - Intpl.TX3)
        Intpl.B1 = (Intpl.P3 - Intpl.P2) / (Intpl.TX3 - Intpl.TX2) - _
                   Intpl.C1 * (Intpl.TX3 - Intpl.TX2)
        Intpl.P = Intpl.a1 + Intpl.B1 * Intpl.T + Intpl.C1 * Intpl.T * Intpl.T
    End Sub

    ''' <summary>
    ''' TabP rows follow ZZ and its columns follow TabX.
    ''' </summary>
    Private Sub SetFixedValues()
        '       Table X units are 1/ft
        '       Table P units are %
TAB5:   NZ = 5
        ZZ(1) = 4
        ZZ(2) = 3
        ZZ(3) = 2
        ZZ(4) = 1.4
        ZZ(5) = 1
        '---------------------------------------------------------
TAB13:  NX = 13
        ' Column 9, at X = 1.6, is the first column interpolated in log space.
        NX1 = 9  'new limit for logarithmic interpolation
        TabX(1) = 0
        TabX(2) = 0.2
        TabX(3) = 0.4
        TabX(4) = 0.6
        TabX(5) = 0.8
        TabX(6) = 1
        TabX(7) = 1.2
        TabX(8) = 1.4
        TabX(9) = 1.6
        TabX(10) = 2
        TabX(11) = 3
        TabX(12) = 4
        TabX(13) = 6
        '*************************************************************
        ' network for fin efficiency interpolation
        '*************************************************************
        TabP(1, 1) = 1000
        TabP(2, 1) = 1000
        TabP(3, 1) = 1000
        TabP(4, 1) = 1000
        TabP(5, 1) = 1000

        TabP(1, 2) = 963
        TabP(2, 2) = 970
        TabP(3, 2) = 974
        TabP(4, 2) = 977
        TabP(5, 2) = 980

        TabP(1, 3) = 892
        TabP(2, 3) = 915
        TabP(3, 3) = 923
        TabP(4, 3) = 933
        TabP(5, 3) = 940

        TabP(1, 4) = 801
        TabP(2, 4) = 831
        TabP(3, 4) = 855
        TabP(4, 4) = 873
        TabP(5, 4) = 892

        TabP(1, 5) = 696
        TabP(2, 5) = 734
        TabP(3, 5) = 769
        TabP(4, 5) = 802
        TabP(5, 5) = 827

        TabP(1, 6) = 608
        TabP(2, 6) = 652
        TabP(3, 6) = 686
        TabP(4, 6) = 723
        TabP(5, 6) = 757

        TabP(1, 7) = 527
        TabP(2, 7) = 569
        TabP(3, 7) = 613
        TabP(4, 7) = 654
        TabP(5, 7) = 640
        'attenzione
        TabP(1, 8) = 458
        TabP(2, 8) = 500
        TabP(3, 8) = 546
        TabP(4, 8) = 590
        TabP(5, 8) = 632

        TabP(1, 9) = 400
        TabP(2, 9) = 443
        TabP(3, 9) = 492
        TabP(4, 9) = 540
        TabP(5, 9) = 574

        TabP(1, 10) = 306
        TabP(2, 10) = 347
        TabP(3, 10) = 391
        TabP(4, 10) = 445
        TabP(5, 10) = 480

        TabP(1, 11) = 186
        TabP(2, 11) = 218
        TabP(3, 11) = 258
        TabP(4, 11) = 298
        TabP(5, 11) = 333

        TabP(1, 12) = 129
        TabP(2, 12) = 155
        TabP(3, 12) = 189
        TabP(4, 12) = 222
        TabP(5, 12) = 253

        TabP(1, 13) = 78
        TabP(2, 13) = 93
        TabP(3, 13) = 122
        TabP(4, 13) = 149
        TabP(5, 13) = 169
    End Sub
    Private Structure InterpolData
        Dim P1 As Single
        Dim P2 As Single
        Dim P3 As Single
        Dim a1 As Single
        Dim B1 As Single
        Dim C1 As Single
        Dim tx1 As Single
        Dim TX2 As Single
        Dim TX3 As Single
        Dim P As Single
        Dim T As Single
        Dim X As Single
    End Structure

    Private EFFN, ETA, EFF, z As Single
    ''' <summary>
    ''' This state is module-level and persists between calls. NZ = 5 marks the tables as filled.
    ''' </summary>
    Private YJ, JX, ix, IZ, I, NZ, NX, trov, NX1 As Short
    Private TabX(15) As Single                'TabX = Fin Dimensional Parameter
    Private TabP(5, 15) As Single     'TabP = Fin Efficiency
    Private TabF(3) As Single             'TabF = Fin Efficiency
    Private ZZ(5) As Single                  'ZZ = Fin Efficiency
End Module
