' Two preparation routines turn the raw text fields of ARI.Dati into the numeric working state of
' ARI before coil calculation. PrelimConver runs first in the order shown: it sets the gas,
' solvent and special-geometry flags, checks the geometry code, works out tube and fin dimensions,
' and computes air pressure, density and flow. Any failure leaves a text in ARI.ErMesg and returns
' early, so callers must check ErMesg. PrelimFLUIDS then fills the tube-side fluid properties from
' the fluid code. For glycol-type fluids it may solve for the leaving temperature by iteration.
Option Compare Text
Imports System.Math

Partial Module COILS_ARI41067Mdl_2012

    Public Sub PrelimConver()
        ' In a one-line If, every statement joined by colons before Else belongs to the Then
        ' branch. The flags ExecAriCalc and WithFactors are only ever set to -1 here and are never
        ' reset.
        If Left(Trim(ARI.Dati.TBU1), 1) = "%" Then ARI.IsSpecialGas = True : ARI.ExecAriCalc = -1 : ARI.WithFactors = -1 Else ARI.IsSpecialGas = False
        ' Here both IsSolventConden = False and ChemicalCode = 1 belong to the Else branch.
        If Left(Trim(ARI.Dati.TBU1), 1) = "*" Then ARI.IsSolventConden = True : ARI.ExecAriCalc = -1 : ARI.WithFactors = -1 Else ARI.IsSolventConden = False : AirConst.ChemicalCode = 1
        SetAirConstsWithSolvent()


        ' Subtracting 48 from the character code turns a digit character into its value, so "3"
        ' becomes 3.
        ARI.Geometria = Asc(ARI.Dati.Geometria) - 48
        If ARI.Geometria = ARI.GeoCod.GeomSpec Then
            ARI.IsGeomSpec = True
            ReadGeomSpec()
            ARI.ExecAriCalc = -1
            ARI.WithFactors = -1
        Else
            ARI.IsGeomSpec = False
        End If

        If ARI.Dati.OverallFinned = "O" Then ARI.Overall = -1 Else ARI.Overall = 0

        ' A limit of 1.2 times the input is allowed. For example, 10 becomes 12, and in SI it
        ' becomes 12 / 9.81, about 1.22.
        ARI.MaxDPW = 1.2 * DecP(ARI.Dati.DpwMax)
        If ARI.SIUnits <> 0 Then
            ARI.MaxDPW = ARI.MaxDPW / 9.81
        End If
        ARI.IsQwFromInput = CBool(DecP(ARI.Dati.litrih) > 0)
        ARI.FluidoInt = Asc(ARI.Dati.FluidoInt) - 48
        'if input table contains 0 assume 1
        ARI.NcGas = CInt(Val(ARI.Dati.NcGas))
        If ARI.NcGas < 1 Then ARI.NcGas = 1

        ARI.PRESS_Ata = DecP(ARI.Dati.PRESSARIA)

        ' Inputs above 100 go through the exponential formula. An input of 333 gives exactly
        ' 0.9671052631578947.
        If ARI.PRESS_Ata > 100 Then
            ARI.PRESS_Ata = 0.9671052631578947 * Math.Exp(-0.000112809 * (ARI.PRESS_Ata - 333))
        Else
            If ARI.SIUnits <> 0 Then
                ARI.PRESS_Ata = ARI.PRESS_Ata / 1.01325
            End If
        End If
        ' A blank or zero pressure falls back to 1, so the density scaling at the air section does
        ' not zero out the flow.
        If ARI.PRESS_Ata = 0 Then ARI.PRESS_Ata = 1
        ' A value of 1 selects CROSS and 2 selects PARALLEL; any other value sets neither.
        ARI.CROSS = CBool(Val(ARI.Dati.CROSS) = 1)
        ARI.PARALLEL = CBool(Val(ARI.Dati.CROSS) = 2)

        ' For one specific user value, or when ISDLL is 0, the code is kept unchanged. Otherwise
        ' only the listed geometries pass, and any other code is set to 0 and rejected below.
        If RTrim(ARI.PERM.User) = "GARLAVIA" Then
            'nothing
        ElseIf ARI.ISDLL = 0 Then 'test Geometries
            'nothing
        ElseIf ARI.Geometria = ARI.GeoCod.P3012 Then

        ElseIf ARI.Geometria = ARI.GeoCod.P6016 Or ARI.Geometria = ARI.GeoCod.P3016 Then
            ' DateString has the form mm-dd-yyyy. mm is taken from the first two characters and aa
            ' from the last two digits of the year. The geometry is cleared when aa lies between 1
            ' and 98, or when aa is 0 and the month is after March.
            Dim S$ = DateString
            Dim mm% = CShort(Val(Mid$(S$, 1, 2)))
            Dim aa% = CShort(Val(Mid$(S$, Len(S$) - 1, 2)))
            If aa% > 0 And aa% < 99 Then ARI.Geometria = 0
            If aa% = 0 And mm% > 3 Then ARI.Geometria = 0
        ElseIf ARI.Geometria = ARI.GeoCod.P4016 Then
            'nothing
        ElseIf ARI.Geometria = ARI.GeoCod.P2522 Or ARI.Geometria = ARI.GeoCod.P2525 Or ARI.Geometria = ARI.GeoCod.P5440 Then
            'nothing
        Else
            ARI.Geometria = 0
        End If
        If ARI.Geometria <= 0 Then
            ARI.ErMesg = "WRONG COIL GEOMETRY CODE"
            Exit Sub
        End If
        With ARI

            .IsTurboFin = 0
            ' Turbo-fin variants are mapped to their base geometry before GivePasso, so pitch
            ' lookup sees the base code and only IsTurboFin records the variant.
            If ARI.Geometria = ARI.GeoCod.p6016T Then
                ARI.Geometria = ARI.GeoCod.P6016
                ARI.IsTurboFin = -1
            End If
            If ARI.Geometria = ARI.GeoCod.p3012T Then
                ARI.Geometria = ARI.GeoCod.P3012
                ARI.IsTurboFin = -1
            End If
            GivePasso()

            .TubMat = Val(.Dati.MatTubi)
            If ARI.IsGeomSpec Then
                'nothing
            Else
                TubDiam()
            End If
            .TubThick = DecP(.Dati.SpessTub)
            ' A zero thickness means the standard thickness for the tube material is used. If the
            ' material check fails, the routine stops with an error.
            If .TubThick = 0 Then
                If Not ChkTubMat() Then
                    .ErMesg = "Cannot calculate standard thickness"
                    Exit Sub
                Else
                    .TubThick = DecP(.SpessTubStd)
                End If
            End If
            ' The outer diameter comes from TubDiam or ReadGeomSpec. For example, 9.52 outer with
            ' 0.35 wall gives 8.82 inner.
            .CoilTubeDiamIn = .CoilTubeOutDiam - .TubThick * 2

            .FinCod.MATER = Val(.Dati.MatAlet)
            .FinMat = Val(.Dati.MatAlet)
            .YF = DecP(.Dati.SpessAle)
            .SpessAleStd = CalcSpessAleStd()
            ' A zero or negative fin thickness falls back to the standard value computed just
            ' before.
            If .YF <= 0 Then .YF = .SpessAleStd
            .ExtSurfFact = DecP(.Dati.FA)
            If .ExtSurfFact = 0 Then .ExtSurfFact = 1
            .RC = DecP(.Dati.RC)
            ' Values above 2 are scaled down, so 5 becomes 0.0005. Values of 2 or less are kept as
            ' entered.
            If .RC > 2 Then .RC = .RC / 10000
            .NR = DecP(.Dati.NR)
            ' CInt rounds rather than truncates, so NrInput is the nearest whole row count.
            .NrInput = CInt(.NR) ' for ARI 410/540

            .FinMatNam = FinMat(CShort(.FinCod.MATER))

            If .FluidoInt = ARI.FluidCod.Olio Then
                Dim tm! 'temperatura media
                tm! = DecP(.Dati.TMED)
                ' When no mean temperature is given, the average of TE and TU is used. If either
                ' is zero, an error is recorded but the formulas below still run with tm = 0.
                If tm! = 0 Then
                    .TE = DecP(.Dati.TE)
                    .TU = DecP(.Dati.TU)
                    If .TE <> 0 And .TU <> 0 Then
                        tm! = (.TE + .TU) / 2
                    Else
                        .ErMesg = "Missing oil temp."
                    End If
                End If
                ' At tm = 50 the formulas give PesoSpecif 0.835, CalSpecif about 0.4977 and
                ' LiqConductiv about 0.1113.
                .PesoSpecif = 0.865 - 0.0006000001 * tm!
                .CalSpecif = 0.454 + 0.0008733 * tm!
                .LiqConductiv = 0.1143 - (tm! / 16855)
                .VIS = (.PesoSpecif / 10) _
                    * Exp(Exp(-0.730314 + (771.016 / (tm! + 273))))
            End If
            .IsRefrSpec = 0
            If .FluidoInt = ARI.FluidCod.Freon Then .IsRefrSpec = -1
            .ResaMax = 0
            ' ResaMax is set only when rows are given and neither t2 nor KCALH is entered.
            If .NrInput > 0 And _
                DecP(.Dati.t2) = 0 And _
                DecP(.Dati.KCALH) = 0 _
                Then .ResaMax = -1

            'air
            If DecP(.Dati.KGM3) = 0 Then
                .KGM3 = 1.225!
            Else
                .KGM3 = DecP(.Dati.KGM3)
            End If
            ' Density is scaled by pressure except for special gas. For example, 1.2 at 0.9
            ' becomes 1.08.
            If ARI.IsSpecialGas = True Then
            Else
                .KGM3 = .KGM3 * .PRESS_Ata
            End If
            ' Exactly one of m3h or kgh must be non-zero. Both non-zero is an error, and both zero
            ' passes with zero flow. For example, 12250 kg/h at density 1.225 gives 10000 actual
            ' and 10000 standard.
            If DecP(.Dati.m3h) = 0 Then
                .DryKGH = DecP(.Dati.kgh)
                If ARI.SIUnits <> 0 Then
                    .DryKGH = .DryKGH * 3600
                End If
                .ActualAirMCH = .DryKGH / .KGM3
                .StdMCH = .DryKGH / 1.225
            ElseIf DecP(.Dati.kgh) = 0 Then
                .ActualAirMCH = DecP(.Dati.m3h)
                ' This branch tests UNITS = 1 for the time conversion, while the mass branch tests
                ' SIUnits.
                If .UNITS = 1 Then
                    .ActualAirMCH = .ActualAirMCH * 3600
                End If
                .DryKGH = .ActualAirMCH * .KGM3
                .StdMCH = .DryKGH / 1.225
            Else
                .ErMesg = "air quantity"
                Exit Sub
            End If

        End With

    End Sub

    ''' <summary>
    ''' Fills ARI tube-side properties according to FluidoInt. It expects PrelimConver to have set
    ''' FluidoInt, Geometria and SIUnits first.
    ''' </summary>
    Public Sub PrelimFLUIDS()
        ARI.GasDensity = 1
        ARI.IsRF = 0
        With ARI
            If .FluidoInt = .FluidCod.Acqua Then
                .PesoSpecif = 1
                .CalSpecif = 1
                .TE = DecP(.Dati.TE)
                .TU = DecP(.Dati.TU)
                .TempMed = (.TE + .TU) / 2
                ' At a mean temperature of 27, this gives 0.00161 times e^(1879.37/300), about
                ' 0.846.
                .VIS = 0.00161 * Exp(1879.37 / (273 + .TempMed))
            ElseIf .FluidoInt = .FluidCod.Speciale Then
                .PesoSpecif = DecP(.Dati.PesoSpec)
                .CalSpecif = DecP(.Dati.calSpec)
                .LiqConductiv = DecP(.Dati.conducib)
                .VIS = DecP(.Dati.viscos)
                .TE = DecP(.Dati.TE)
                .TU = DecP(.Dati.TU)
                If .PesoSpecif < 0 Then 'because in SI the code is negative
                    ' An entry of -1000 gives a specific weight of 1 and marks the fluid with
                    ' IsRF.
                    .PesoSpecif = -.PesoSpecif / 1000
                    .IsRF = -1
                End If
                If .SIUnits <> 0 Then
                    ' For example, an SI value of 4.186 becomes about 1.0.
                    .CalSpecif = .CalSpecif * 860 / 3600
                    .LiqConductiv = .LiqConductiv * 0.86
                End If
            ElseIf .FluidoInt = .FluidCod.Vapore Then
                ' Position codes above 6 are cleared. An empty or zero position defaults to "1"
                ' for geometries below 4 and "6" otherwise.
                If DecP(.Dati.PosizVap) > 6 Then .Dati.PosizVap = " "
                If DecP(.Dati.PosizVap) = 0 Then
                    If .Geometria < 4 Then
                        .Dati.PosizVap = "1"
                    Else
                        .Dati.PosizVap = "6"
                    End If
                End If
                .PosizVap = CInt(DecP(.Dati.PosizVap))
                .TE = DecP(.Dati.trtv)
                .TU = .TE
            ElseIf .FluidoInt = .FluidCod.Freon Then
                .TE = DecP(.Dati.trtv)
                .TU = .TE
            Else
                .TE = DecP(.Dati.TE)
                .TU = DecP(.Dati.TU)
            End If
            Dim iic As Short
            Dim perc! ' FOR GLICOL
            Dim ter1!, QWdiv2!, Qkcal!
            Dim IsT1FromOut As Short
            ' Glycol maps to TubeSide code 1, and codes above 6 map by subtracting 5, so 7 becomes
            ' 2.
            If .FluidoInt = .FluidCod.Glycol Or .FluidoInt > 6 Then
                perc! = DecP(.Dati.Perc)
                .TubeSide.Perc = perc!
                If .FluidoInt = .FluidCod.Glycol Then
                    .TubeSide.FluidoInt = 1
                Else
                    .TubeSide.FluidoInt = .FluidoInt - 5
                End If
                If .TE = 0 Or .TU = 0 Then
                    .TempMed = DecP(.Dati.TMED)
                    .TubeSide.TE = .TempMed
                    .TubeSide.TU = .TempMed
                    If .TempMed = 0 Then
                        QWdiv2 = DecP(.Dati.litrih) : If .SIUnits <> 0 Then QWdiv2 = QWdiv2 * 3600
                        Qkcal = DecP(.Dati.KCALH) : If .SIUnits <> 0 Then Qkcal = Qkcal * 860
                        ' IsT1FromOut is set only when TE, the heat load and the flow are all
                        ' present. It starts at 0 from its declaration.
                        If .TE = 0 Then
                        ElseIf Qkcal <= 0 Then
                        ElseIf QWdiv2 <= 0 Then
                        Else
                            IsT1FromOut = -1
                        End If
                        ' When solving, TU starts equal to TE and the loop below refines it.
                        If IsT1FromOut Then
                            .TU = .TE
                            .TempMed = .TE
                            .TubeSide.TE = .TE
                            .TubeSide.TU = .TU
                        Else
                            If .TE = 0 Then
                                .TempMed = .TU
                                .TubeSide.TE = .TU
                                .TubeSide.TU = .TU
                            ElseIf .TU = 0 Then
                                .TempMed = .TE
                                .TubeSide.TE = .TE
                                .TubeSide.TU = .TE
                            Else
                                .TempMed = (.TE + .TU) / 2
                                .TubeSide.TE = .TE
                                .TubeSide.TU = .TU
                            End If
                        End If

                    End If
                Else
                    .TempMed = (.TE + .TU) / 2
                    .TubeSide.TE = .TE
                    .TubeSide.TU = .TU
                End If

                .TubeSide.TMED = .TempMed
                ' The first property call uses the chosen starting temperatures. Its error message
                ' is checked inside the loop and copied to ARI below.
                FluidProps(.TubeSide, False)
                If IsT1FromOut Then 'Computes wtr temp. from Qair=Qwtr assumption 
                    iic = 0
                    .T1_Entering_DryBulb = DecP(.Dati.t1)

' Each pass sets TU to TE plus or minus Q / (flow × density × specific heat). For example, Q
' 10000, flow 1000, density 1 and cp 1 give a change of 10; with TE 7 and t1 27, TU becomes 17.
' The loop stops after 20 updates, when the change falls below 0.1, or when FluidProps reports an
' error.
NextIter:
                    iic = iic + 1
                    ter1! = .TU
                    If iic > 20 Then GoTo EndIter
                    .TempMed = (.TE + .TU) / 2
                    .TubeSide.TU = .TU
                    .TubeSide.TMED = .TempMed
                    FluidProps(.TubeSide, False)
                    If Not Trim(.TubeSide.ErMesg) = "" Then 'Not Temp. covered by prop tables or glycol calcurated in eng units
                        GoTo EndIter
                    End If
                    .TU = Qkcal / (QWdiv2 * .TubeSide.PesoSpecif * .TubeSide.CalSpecif)
                    ' Air entering warmer than TE means the fluid is heated, so TU rises above TE;
                    ' otherwise TU falls below it.
                    If .T1_Entering_DryBulb > .TE Then .TU = .TE + .TU Else .TU = .TE - .TU
                    If Math.Abs(.TU - ter1!) < 0.1 Then
                        GoTo EndIter
                    End If
                    GoTo NextIter
EndIter:
                End If
                ' This replaces any earlier ARI.ErMesg with the tube-side message, even a blank
                ' one.
                .ErMesg = .TubeSide.ErMesg
                .VIS = .TubeSide.VIS
                .PesoSpecif = .TubeSide.PesoSpecif
                .LiqConductiv = .TubeSide.LiqConductiv
                .CalSpecif = .TubeSide.CalSpecif

                ' Specific weights below 0.1 are treated as the IsRF case.
                If .PesoSpecif < 0.1 Then .IsRF = -1 Else .IsRF = 0

            End If
        End With
    End Sub

End Module
