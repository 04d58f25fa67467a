' Sizes the face of an air coil and prepares the geometry and air-side data for the heat-transfer
' calculation, all through the shared ARI state. FaceDimens derives face width IA and height QuotB
' from the input fields or from air flow and face velocity, snaps the height to whole tube rows,
' and sets face area, tubes per row and face velocity. CalcHf copies IA and QuotB into LT and H,
' so FaceDimens must run first. It then calls ConvGeoData, which maps the geometry code to
' spacings, checks material combinations and calls HalfRow, and, for bare tubes, BareTubeParm,
' before the coefficient and fin-efficiency routines. DecodeCalcMethod, crcCalc and
' PrelimCoolingCircNum are separate helpers on the same state.
Option Explicit On
Imports System.Math

Partial Module COILS_ARI41067Mdl_2012

    Public Sub FaceDimens()
        Dim w As Single, FH As Single, PAS As Single
        Dim KIS As Single, NTM1X As Single, A2 As Single
        Dim RANGHX As Short
        Dim AAC As Short, NONAS As Short
        Dim QUOTE As Single, Margin As Single

        ARI.HalfTubeHeight = One_Off(ARI.Geometria, "00000000.5.5.5.5.0.0.0.0.0", 2)

        QUOTE = One_Off(ARI.Geometria, "60603060384550603040252554", 2)
        ' PAS is read from the two characters after the first one of the trimmed PASSO; Val gives
        ' 0 for non-numeric text.
        PAS = Val(Mid(Trim(ARI.PASSO), 2, 2))

        ' For special geometries the spec pitch replaces both PAS and QUOTE, so GeomSpec must set
        ' TubePitch.
        If ARI.IsGeomSpec Then
            GeomSpec()
            PAS = ARI.TubePitch
            QUOTE = ARI.TubePitch
        End If

        w = DecP(ARI.Dati.a)
        ' A negative width is read as scaled by 100, so -12.5 becomes 1250.
        If (w < 0) Then w = -w * 100
        FH = DecP(ARI.Dati.b)
        KIS = DecP(ARI.Dati.VA)

        ARI.NumOfVerticCoils = 1

        ' Only the bits of ConstrOpt1 shared with the code of "p" decide the high head model,
        ' which is matched against each model option character in turn.
        Dim k As Short = Asc(ARI.Dati.ConstrOpt1) And Asc("p")
        If k = Asc(ARI.COpt.HHModel1) Then
            ARI.HHModel = 1
        ElseIf k = Asc(ARI.COpt.HHModel2) Then
            ARI.HHModel = 2
        ElseIf k = Asc(ARI.COpt.HHModel3) Then
            ARI.HHModel = 3
        ElseIf k = Asc(ARI.COpt.HHModel4) Then
            ARI.HHModel = 4
        Else
            ARI.HHModel = 0
        End If

        ' The sub-model code is the base model plus 10 for the eliminator frame (models 3 and 4)
        ' and plus 100 for the 316 tray (models 2 to 4). For example, model 3 with both options
        ' gives 113. A value of -1 is the VB True flag.
        If ARI.HHModel > 0 Then
            'ONE OF HIGH HEAD MODELS: FACE DIMENSIONS ARE CALC IN WSM100
            '"HHMachine100.HHMachine Proc.CalcFaceDimens"
            ARI.HHSubModel = ARI.HHModel
            ARI.HHbacinella316 = 0
            ARI.HHEliminatorFrameFor = 0
            If ARI.HHModel >= 3 Then
                If (ARI.Dati.OPTIONS And ARI.COpt.HHEliminatorFrameFor) <> 0 Then
                    ARI.HHSubModel = ARI.HHSubModel + 10
                    ARI.HHEliminatorFrameFor = -1
                End If
            End If
            If ARI.HHModel >= 2 Then
                If (ARI.Dati.OPTIONS And ARI.COpt.HHbacinella316) <> 0 Then
                    ARI.HHSubModel = ARI.HHSubModel + 100
                    ARI.HHbacinella316 = -1
                End If
            End If
        End If

        ' Standard models try the input combinations in this order: width and height, width and
        ' velocity, height and velocity, then velocity alone. If none matches, IA and QuotB keep
        ' the values they already hold.
        If ARI.HHModel <= 0 Then
            If (w <> 0) And (FH <> 0) Then
                ARI.IA = w
                ARI.QuotB = FH
                ' With overall dimensions, the inputs are outer sizes and a margin is taken off
                ' the height before rounding. The margin is 80, or 40 when running as a DLL for
                ' the CLIEN match and the height is at most 1200.
                If ARI.Overall <> 0 Then
                    ARI.OverallA = CInt(ARI.IA)
                    ARI.OverallB = CInt(ARI.QuotB)
                    'MARGIN DEFT = 80
                    Margin = 80
                    If ARI.ISDLL = -1 Then
                        If CLIEN("PRIDEVIK") Then
                            If ARI.QuotB <= 1200 Then
                                Margin = 40
                            End If
                        End If
                    End If
                    ARI.QuotB = ARI.QuotB - Margin
                End If
                ' Assigning to a Short rounds, so the height becomes a whole number of rows. For
                ' example, with QuotB 1000, QUOTE 60 and HalfTubeHeight 0.5, 16.67 - 0.5 = 16.17
                ' rounds to 16, and the height becomes 16.5 * 60 = 990.
                NONAS = (ARI.QuotB / QUOTE) - ARI.HalfTubeHeight
                RANGHX = NONAS
                ARI.QuotB = (RANGHX + ARI.HalfTubeHeight) * QUOTE
                ' The jump skips width rounding, so a given width is kept exactly.
                GoTo 100
            End If

            ' Getting here with Overall set means the width or height was missing, so the face
            ' data is left unset.
            If ARI.Overall Then
                ARI.ErMesg = "Overall dimension must be given in input"
                Exit Sub
            End If

            If (w <> 0) And (KIS <> 0) Then
                ARI.IA = w
                A2 = KIS
                ' Height in mm is the flow converted to m³/s, divided by velocity and width, times
                ' 1e6. For example, 7200 m³/h at 2.5 m/s with width 1000 gives 2 / 2.5 / 1000 *
                ' 1e6 = 800.
                ARI.QuotB = ARI.ActualAirMCH / 3600 / A2 / ARI.IA * 1000000.0!
                NONAS = (ARI.QuotB / QUOTE) - ARI.HalfTubeHeight
                RANGHX = NONAS
                ARI.QuotB = (RANGHX + ARI.HalfTubeHeight) * QUOTE
                GoTo 100
            End If

            ' Here the width is computed after the height is rounded, then it goes through the
            ' width rounding below.
            If (FH <> 0) And (KIS <> 0) Then
                ARI.QuotB = FH
                A2 = KIS
                NONAS = (ARI.QuotB / QUOTE) - ARI.HalfTubeHeight
                RANGHX = NONAS
                ARI.QuotB = (RANGHX + ARI.HalfTubeHeight) * QUOTE
                ARI.IA = ARI.ActualAirMCH / 3600 / A2 / ARI.QuotB * 1000000.0!
            ElseIf (KIS <> 0) And (w = 0) And (FH = 0) Then
                A2 = KIS
                ARI.FaceM2 = ARI.ActualAirMCH / 3600 / A2
                ' The height is taken as the square root of area/1.6 in metres, converted to rows,
                ' which makes the width about 1.6 times the height. For example, an area of 1.6 m²
                ' gives 1000 mm before row rounding.
                RANGHX = Sqrt(ARI.FaceM2 / 1.6) / QUOTE * 1000 - ARI.HalfTubeHeight
                ARI.QuotB = (RANGHX + ARI.HalfTubeHeight) * QUOTE
                ARI.IA = ARI.FaceM2 / ARI.QuotB * 1000000.0!
            End If
        End If

        ' The width is rounded to 10 mm below 500 and to 100 mm above 1000. Between those, adding
        ' 25 before rounding to 50 moves values upward: 710 gives 735 / 50 = 14.7, which rounds to
        ' 15, giving 750.
        If ARI.IA < 500 Then
            AAC = ARI.IA / 10
            ARI.IA = AAC * 10
        ElseIf ARI.IA > 1000 Then
            AAC = ARI.IA / 100
            ARI.IA = AAC * 100
        Else
            AAC = (ARI.IA + 25) / 50
            ARI.IA = AAC * 50
        End If

100:    ARI.FaceM2 = ARI.IA * ARI.QuotB / 1000000.0#
        ' Tubes per row are floored: QuotB 990 with PAS 60 and half height 0.5 gives 16.5 - 0.5 =
        ' 16.
        NTM1X = Int(ARI.QuotB / PAS - ARI.HalfTubeHeight)
        ARI.NT = NTM1X
        ' With overall dimensions the face velocity is left at 0.
        If ARI.Overall Then
            ARI.VaEffect = 0
            Exit Sub
        End If
        ' Face velocity in m/s is flow in m³/h over 3600, divided by face area in m².
        ARI.VaEffect = ARI.ActualAirMCH / 3600 / ARI.FaceM2
    End Sub

    Public Sub CalcHf()
        'EXTERNAL HEAT TRANSFER COEFFICIENT CALCULATION
        ARI.LT = ARI.IA
        ARI.H = ARI.QuotB
        ARI.DI = ARI.CoilTubeDiamIn
        ARI.F4 = 4.1868
        ARI.PI = 3.1416
        ARI.SPIR = 0

        ' Error 1 rejects the geometry and error 2 rejects the material. Both stop before any
        ' coefficient is computed, with PressedKey set to 10.
        Dim ErrNum As Short = ConvGeoData()

        If ErrNum = 1 Then
            ARI.ErMesg = "NOT ALLOWED: COIL GEOMETRY"
            ARI.PressedKey = 10
            Exit Sub
        End If

        If ErrNum = 2 Then
            ARI.ErMesg = "NOT ALLOWED: COIL MATERIAL"
            ARI.PressedKey = 10
            Exit Sub
        End If

        ' ConvGeoData sets FinSpac to 0 for bare tubes, so this test selects the bare-tube
        ' property set.
        If ARI.FinSpac < 0.1 Then BareTubeParm()

        AriGeomCalc()

        ' The standard velocity is scaled by 1.225/1.2, about 1.021.
        ARI.VA = ARI.VaStd * 1.225 / 1.2
        AriCoeffs()
        ARI.FA = 1 / ARI.RaD
        ARI.f = ARI.FA
        FinEffic()

        ARI.RMD = ARI.RF + ARI.RT
        ' The external coefficient is b divided by the sum of air-side, fin and tube resistances,
        ' times 0.86.
        ARI.HfExternal = ARI.b / (ARI.RaD + ARI.RMD) * 0.86
    End Sub

    Public Sub BareTubeParm()
        ' GEO comes from the spec for special geometries, is 1 for P3016, and is 2 otherwise.
        If ARI.IsGeomSpec Then
            ARI.BTUB.GEO = ARI.GeomSpec.InLinea1Alternati2
        ElseIf ARI.Geometria = ARI.GeoCod.P3016 Then
            ARI.BTUB.GEO = 1
        Else
            ARI.BTUB.GEO = 2
        End If
        ARI.BTUB.ranghi = ARI.NR
        ARI.BTUB.TubeSpac = ARI.TubeSpac
        ARI.BTUB.RowSpac = ARI.RowSpac
        ARI.BTUB.DI = ARI.DI
        ARI.BTUB.DiamE = ARI.DiamE
        If ARI.IsSpecialGas Then
            ' The special-gas density is scaled by the ratio of the absolute entering temperature
            ' to the absolute mean temperature.
            ARI.BTUB.GAM = ARI.SpecGasGam * (273 + ARI.T1_Entering_DryBulb) / (273 + (ARI.T1_Entering_DryBulb + ARI.T2_Leaving_dry_bulb) / 2)
            ARI.BTUB.CP = ARI.SpecGasCP
            ARI.BTUB.conducib = ARI.SpecGasConduc
            ARI.BTUB.MU = ARI.SpecGasVisc
        Else
            ' Air properties come from glycolARI, called with the name AIR at 100 percent. The
            ' results are then converted: density times 1000, conductivity times 0.86 and cp
            ' divided by 4.186.
            ARI.glycEr = "AIR"
            ARI.glycTE = ARI.T1_Entering_DryBulb
            ARI.glycTU = ARI.T2_Leaving_dry_bulb
            ARI.glycPERC = 1
            glycolARI()
            ARI.BTUB.GAM = ARI.glycPS
            ARI.BTUB.CP = ARI.glycCS
            ARI.BTUB.conducib = ARI.glycCON
            ARI.BTUB.MU = ARI.glycVIS
            ARI.BTUB.GAM = ARI.BTUB.GAM * 1000
            ARI.BTUB.conducib = ARI.BTUB.conducib * 0.86
            ARI.BTUB.CP = ARI.BTUB.CP / 4.186
        End If

    End Sub

    Public Function ConvGeoData() As Integer
        'COIL GEOMETRY MUST BE CONVERTED FROM INTERNAL TO SPECIFIC CODE
        Dim ErrNum As Integer = 0

        ARI.FinSpac = DecP(ARI.Dati.PA)
        ' When no fin spacing is given, the default PA is used.
        If ARI.FinSpac <= 0 Then ARI.FinSpac = ARI.PA

        ' The default of 30 stays for geometries that set only the tube pitch.
        ARI.RowSpac = 30.0#
        If ARI.IsGeomSpec Then
            ARI.DI = ARI.GeomSpec.CoilTubeOutDiam - ARI.TubThick * 2
            ARI.TubeSpac = ARI.GeomSpec.TubePitch
            ARI.RowSpac = ARI.GeomSpec.RowSpac
            GivePasso()
        ElseIf ARI.Geometria = ARI.GeoCod.P6016 Then  '60-60-30
            ARI.TubeSpac = 60.0#
        ElseIf ARI.Geometria = ARI.GeoCod.P3016 Then
            ARI.TubeSpac = 30.0#
        ElseIf ARI.Geometria = ARI.GeoCod.P4016 Then  '40-40-40
            ARI.TubeSpac = 40.0#
            ARI.RowSpac = 34.64
        ElseIf ARI.Geometria = ARI.GeoCod.P2522 Then
            ARI.TubeSpac = 25.0#
            ARI.RowSpac = 21.65
        ElseIf ARI.Geometria = ARI.GeoCod.P2525 Then
            ARI.TubeSpac = 25.0#
            ARI.RowSpac = 25.0#
        ElseIf ARI.Geometria = ARI.GeoCod.P5440 Then  'Solo CUNI70
            ARI.TubeSpac = 54.0#
            ARI.RowSpac = 40.0#
        ElseIf ARI.Geometria = ARI.GeoCod.P3012 Then
            ARI.TubeSpac = 30.0#
        ElseIf ARI.Geometria = ARI.GeoCod.P6021 Then
            ARI.TubeSpac = 60.0#
            ARI.RowSpac = 52.0#
        ElseIf ARI.Geometria = ARI.GeoCod.P3838 Then
            ' P3838 is accepted only as a bare coil.
            If ARI.FinSpac < 0.1 Then   'SOLO NUDA, MAI CON ALETTATURA
                ARI.TubeSpac = 38.0#
                ARI.RowSpac = 33.0#
            Else
                ErrNum = 1
                Return ErrNum
            End If
        Else
            ' An unknown geometry returns 1 before any further state is changed.
            ErrNum = 1
            Return ErrNum
        End If

        ARI.LD = ARI.NR * ARI.RowSpac
        ' LF and l are provisional; LF is set again from tube pitch further down.
        ARI.LF = ARI.H   'VALORI FINTI PRIMA DI START ARI
        ARI.l = ARI.LT   'VALORI FINTI PRIMA DI START ARI
        ' Tubes per row are floored: H 990 with pitch 60 gives 16, then total tubes are that times
        ' NR, less MissingTubes.
        ARI.NtPerRow = Int(ARI.H / ARI.TubeSpac)
        ARI.TotNT = ARI.NtPerRow * ARI.NR
        ARI.RealTotNT = ARI.TotNT - ARI.MissingTubes

        HalfRow()

        ARI.KT = ARI.TubCod.ConducTub(ARI.TubMat)

        ARI.FinMat = Val(ARI.Dati.MatAlet)
        ARI.KF = ARI.FinCod.ConducFin(ARI.FinMat)

        ARI.DiamE = ARI.TubThick * 2 + ARI.DI

        ' Material checks apply only to finned coils. Stainless fins need P6016, P4016 or P6021
        ' and stainless tubes. P5440 accepts any tube, P3016 needs one of four copper alloys, and
        ' other geometries outside those three need Cu or CuSn.
        If ARI.FinSpac >= 0.1 Then
            If ARI.FinMat = ARI.FinCod.Aisi304 Or ARI.FinMat = ARI.FinCod.Aisi316 Then
                'AISI 304 e 316 ALLOWED ONLY FOR 60-60-30, 40-40-40, 60-60-21
                If Not (ARI.Geometria = ARI.GeoCod.P6016 Or ARI.Geometria = ARI.GeoCod.P4016 Or ARI.Geometria = ARI.GeoCod.P6021) Then
                    ErrNum = 2
                    Return ErrNum
                End If
                If Not (ARI.TubMat = ARI.TubCod.Aisi304 Or ARI.TubMat = ARI.TubCod.Aisi316) Then
                    ErrNum = 2
                    Return ErrNum
                End If
            End If
            'material of tube
            If ARI.Geometria = ARI.GeoCod.P5440 Then
            ElseIf ARI.Geometria = ARI.GeoCod.P3016 Then
                If Not (ARI.TubMat = ARI.TubCod.Cu Or ARI.TubMat = ARI.TubCod.CuSn Or ARI.TubMat = ARI.TubCod.CuNi10 Or ARI.TubMat = ARI.TubCod.CuNi30) Then
                    ErrNum = 2
                    Return ErrNum
                End If
            Else
                If Not (ARI.Geometria = ARI.GeoCod.P6016 Or ARI.Geometria = ARI.GeoCod.P4016 Or ARI.Geometria = ARI.GeoCod.P6021) Then
                    If Not (ARI.TubMat = ARI.TubCod.Cu Or ARI.TubMat = ARI.TubCod.CuSn) Then
                        ErrNum = 2
                        Return ErrNum
                    End If
                End If
            End If
        End If 'ARI.FinSpac>=0.1

        ' Zeroing FinSpac marks the coil as bare for CalcHf. Otherwise the fin count is the length
        ' over the spacing, rounded by CShort.
        If ARI.FinSpac < 0.1 Then
            ARI.NF = 0
            ARI.FinSpac = 0
            ARI.YF = 0
        Else
            ARI.NF = CShort(ARI.LT / ARI.FinSpac)
        End If

        ARI.YN = ARI.YF
        ARI.YE = ARI.YF
        ARI.LF = ARI.TubeSpac * ARI.NtPerRow
        ARI.NH = ARI.TotNT
        ARI.LS = ARI.LT + 100
        ' LC is the free gap between fins, found by subtracting the fin thickness from the
        ' spacing.
        ARI.LC = ARI.FinSpac - ARI.YF
        ARI.FattDpw = 1
        ARI.FattSicu = 1

        'AC PLAIN FINS BIG AND SMALL COIL AND ARI 410
        ARI.SPIR = 0

        Return ErrNum
    End Function

    Public Sub HalfRow()

        ' The Short assignment rounds half to even, and an odd result is then made even. For
        ' example, 33 gives 16.5 + 1 = 17.5, which becomes 18, and 30 gives 15, which becomes 16.
        If ARI.HalfRow = 0 Then Exit Sub
        Dim P As Short = ARI.RealTotNT
        P = P / 2 + P Mod 2
        If P Mod 2 <> 0 Then P = P + 1
        ARI.RealTotNT = P
    End Sub

    Public Sub DecodeCalcMethod()

        Dim p As Short = 0

        ' For ProgVersion below 3, bits 4 and 8 of ConstrOpt1 are cleared before decoding.
        If Val(ARI.Dati.ProgVersion) < 3 Then p = -1

        If p <> 0 Then
            p = Asc(ARI.Dati.ConstrOpt1) And &HF3
            ARI.Dati.ConstrOpt1 = Chr(p)
        End If

        ' The with-factors bit is tested first, so it wins when both bits are set. Special
        ' geometries force the calculation on with factors.
        If (Asc(ARI.Dati.ConstrOpt1) And Asc(ARI.COpt.ARIWithFactors)) <> 0 Then
            ARI.ExecAriCalc = -1
            ARI.WithFactors = -1
        ElseIf (Asc(ARI.Dati.ConstrOpt1) And Asc(ARI.COpt.ARIWithoutFactors)) <> 0 Then
            ARI.ExecAriCalc = -1
            ARI.WithFactors = 0
        Else
            ARI.ExecAriCalc = 0
            ARI.WithFactors = 0
            If ARI.IsGeomSpec Then
                ARI.ExecAriCalc = -1
                ARI.WithFactors = -1
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sums the character codes of the string, so an empty string gives 0 and character order does
    ''' not change the result.
    ''' </summary>
    Public Function crcCalc(ByRef a As String) As Integer
        Dim i As Short
        Dim p As Short
        Dim s As Integer

        s = 0

        p = Len(a)
        For i = 1 To p
            s = s + Asc(Mid(a, i, 1))
        Next i
        Return s
    End Function

    Public Sub PrelimCoolingCircNum()
        'PRELIMINARY ESTIMATION OF THE NUMBER OF CIRCUITS
        ARI.MaxTubInSer = ARI.RealTotNT
        If ARI.PrefixedCirc > 0 Then
            ' A value between 0 and 1 is a fraction of all tubes: NT 16, NR 4 and 0.25 give 16
            ' circuits. A value of 1 or more is the circuit count itself.
            If ARI.PrefixedCirc < 1 Then 'TENTATIVE
                ARI.NC = Int(ARI.NT * ARI.NR * ARI.PrefixedCirc + 0.5)
                ARI.BestCircuit = ARI.NC
            Else
                ARI.NC = ARI.PrefixedCirc
                ARI.BestCircuit = ARI.NC
            End If
        Else
            MinCircuitNum()
            ARI.BestCircuit = 1   'TENTATIVO
            ARI.PrecPower = -1
            ARI.DtPrec = 0
            If ARI.MinCircNum > 1 Then
                ' Adding 0.99 before Int rounds up in practice: 64 tubes over 3 circuits gives
                ' 21.33 + 0.99, which becomes 22.
                ARI.MaxTubInSer = Int(ARI.RealTotNT / ARI.MinCircNum + 0.99)
            End If
            ARI.PrecCircNum = 0
        End If
    End Sub

End Module
