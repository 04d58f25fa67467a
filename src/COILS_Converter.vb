' Turns the raw text fields of ARI.Dati into the numeric working fields of ARI that later
' calculations read, and flags input that cannot be handled. Converter is the entry point and runs
' a fixed sequence: it resets the working values, converts units and fluid, humidity and air data,
' adds the bond resistance to the fouling factor, sets saturation temperatures for steam or Freon,
' and checks the fin geometry. Each rejection writes ARI.ErMesg and sets ARI.PressedKey to 10.
' Later steps still run, so a later rejection can overwrite an earlier message. Text compare makes
' the "Spr.C." and "WRONGMAT" checks ignore case.
Option Compare Text

Module COILS_Converter
    ''' <summary>
    ''' AllowedARIGeom is a Short holding only True (-1) or False (0), so the bitwise Not in
    ''' Converter is -1 exactly when it holds False.
    ''' </summary>
    Private AllowedARIGeom As Short, I As Short, F As String

    Sub Converter()
        With ARI
            .PressedKey = 4
            .QUEF = 0
            .QADRY = 0
            .X = 0
            .FF = 0

            ' DatiAtExit must follow this call. It adds to the FF just read, which is still 0 from
            ' the reset above if conversion stopped early.
            TakeDataFromDatiDat()

            DatiAtExit()

            ARI.IsSteamCoil = 0
            HiPrefixed()

            ' A fin spacing below 0.1 is handled as a bare tube before the geometry check.
            If ARI.FinSpac < 0.1 Then BareTubeParm()

            AllowedGeom()

            If Not AllowedARIGeom Then
                NotAllowedGeom()
            Else
            End If
        End With
    End Sub


    Private Sub WrongMat()
        ARI.ErMesg = "NOT ALLOWED: COIL MATERIAL"
        ARI.PressedKey = 10
    End Sub

    Private Sub NotAllowedGeom()
        ARI.ErMesg = "NOT ALLOWED: COIL GEOMETRY"
        ARI.PressedKey = 10
    End Sub


    Private Sub TakeDataFromDatiDat()
        ' ConvGeoData returns 1 for a rejected geometry and 2 for a rejected material. Any other
        ' value continues.
        I = ConvGeoData()
        If I = 1 Then
            NotAllowedGeom()
            Exit Sub
        ElseIf I = 2 Then
            WrongMat()
            Exit Sub
        Else
            ' A negative value in TBU1 marks special Cp mode, which later forces UR1I and T1wb to
            ' 0.
            If DecP(ARI.Dati.TBU1) < 0 Then
                ARI.IsSpecialCp = True
            Else
                ARI.IsSpecialCp = False
            End If

            If DecP(ARI.Dati.RC) <> 0 Then
                ARI.ErMesg = "Rc fix not admitted"
                ARI.PressedKey = 10
                Exit Sub
            Else
                If ARI.FluidoInt = ARI.FluidCod.Olio Then
                    'Olio
                    ARI.DensGlycol = ARI.PesoSpecif
                    ARI.CpGlycol = ARI.CalSpecif * 4.186
                    ARI.kGlycol = ARI.LiqConductiv / 0.86
                    ARI.VisGlycol = ARI.VIS
                    ARI.TubeWallVisc = ARI.VIS
                ElseIf ARI.FluidoInt = ARI.FluidCod.Speciale Then
                    ConverPhysicalProp()
                ElseIf ARI.FluidoInt = ARI.FluidCod.Vapore Or ARI.FluidoInt = ARI.FluidCod.Freon _
                    Or ARI.FluidoInt = ARI.FluidCod.Acqua Or ARI.FluidoInt >= 5 Then

                Else
                    FluidNotAdmitted()
                    Exit Sub
                End If

                ARI.UR1I = DecP(ARI.Dati.UR1)
                If ARI.IsSpecialCp Then ARI.UR1I = 0

                ARI.T1wb = DecP(ARI.Dati.TBU1)

                If ARI.Dati.TBU2 = "Spr.C." Then
                    ARI.IsSprayCoil = True
                Else
                    ARI.IsSprayCoil = False
                End If

                If ARI.IsSpecialCp Then ARI.T1wb = 0

                ARI.TW1 = DecP(ARI.Dati.TE)
                ' An empty or zero TE field falls back to ARI.TE.
                If ARI.TW1 = 0 Then ARI.TW1 = ARI.TE
                ARI.TW2 = DecP(ARI.Dati.TU)

                ARI.PS = DecP(ARI.Dati.PRESSARIA)
                ARI.UDB = DecP(ARI.Dati.t2)           'degrees Celsius dry bulb
                ARI.URH = DecP(ARI.Dati.UR2)          'relative humdity %

                ' Values above 100 go through the exponential formula. For example, 333 gives
                ' 0.96710526, which becomes about 979.9 after the scaling below. In SI, 1.01325
                ' becomes 1 and then 1013.25. Zero or negative input ends at the 1013.25 default.
                If ARI.PS > 100 Then
                    ARI.PS = (0.9671052631578947 * Math.Exp(-0.000112809 * (ARI.PS - 333)))
                ElseIf ARI.SIUnits Then
                    ARI.PS = ARI.PS / 1.01325
                End If
                ARI.PS = ARI.PS * 1013.25
                If ARI.PS <= 0 Then ARI.PS = 1013.25


                ' The sign of J1 picks the branch. J1 = -8 gives X = 0.008, which is used
                ' directly. A positive J1 gives a negative X and goes to Abs_Humid_2_kcal. Both
                ' branches overwrite UR1I, even in special Cp mode.
                ARI.X = -DecP(ARI.Dati.J1) / 1000
                If ARI.X > 0 Then
                    ARI.Pbatter = ARI.PS
                    ARI.UR = ARIRelHum(ARI.T1_Entering_DryBulb, ARI.X, ARI.Pbatter)
                    ARI.UR1I = ARI.UR
                ElseIf ARI.X < 0 Then

                    ARI.J1 = DecP(ARI.Dati.J1)

                    If ARI.SIUnits Then ARI.J1 = ARI.J1 / 4.186

                    ARI.X = Abs_Humid_2_kcal(ARI.T1_Entering_DryBulb, ARI.J1)
                    ARI.Pbatter = ARI.PS
                    ARI.UR = ARIRelHum(ARI.T1_Entering_DryBulb, ARI.X, ARI.Pbatter)
                    ARI.UR1I = ARI.UR
                Else
                    ARI.X = 0
                End If

                ' A positive mass flow takes precedence. For example, SI kgh 2 gives WA60 2000.
                ' QADRY is only set from the volume flow, so otherwise it keeps the 0 from
                ' Converter.
                If DecP(ARI.Dati.kgh) > 0 Then
                    If ARI.SIUnits Then
                        ARI.WA60 = (DecP(ARI.Dati.kgh)) * 1000
                    Else
                        ARI.WA60 = (DecP(ARI.Dati.kgh)) / 3.6
                    End If
                Else
                    If ARI.UNITS = 1 Then
                        ARI.QADRY = (DecP(ARI.Dati.m3h)) * ARI.KGM3 / 1.2 * 3600
                        ARI.WA60 = (DecP(ARI.Dati.m3h)) * ARI.KGM3 * 1000
                    Else
                        ARI.QADRY = (DecP(ARI.Dati.m3h)) * ARI.KGM3 / 1.2
                        ARI.WA60 = (DecP(ARI.Dati.m3h)) * ARI.KGM3 / 3.6
                    End If
                End If


                If ARI.SIUnits Then
                    ARI.FF = DecP(ARI.Dati.FF)
                Else
                    ARI.FF = DecP(ARI.Dati.FF) * 0.86
                End If

                If ARI.SIUnits Then
                    ARI.WWI = DecP(ARI.Dati.litrih)
                Else
                    ARI.WWI = DecP(ARI.Dati.litrih) / 3600
                End If

                If ARI.SIUnits Then
                    ARI.QT = DecP(ARI.Dati.KCALH) * 1000
                Else
                    ARI.QT = DecP(ARI.Dati.KCALH) / 0.86
                End If

                ' A missing duty is taken from ARI.KCAL in two cases: when the inlet is colder
                ' than the air and URH is 0, or when the inlet is hotter than the air.
                If ARI.QT <= 0 And ARI.TW1 < ARI.T1_Entering_DryBulb And ARI.URH = 0 Then ARI.QT = ARI.KCAL / 0.86
                If ARI.QT <= 0 And ARI.TW1 > ARI.T1_Entering_DryBulb Then ARI.QT = ARI.KCAL / 0.86

                ARI.GycolPerc = DecP(ARI.Dati.Perc)
                ARI.GlycolTwmInp = ARI.TempMed
            End If

        End If
    End Sub

    Private Sub ConverPhysicalProp()
        ARI.DensGlycol = DecP(ARI.Dati.PesoSpec)
        ' A negative density is read as a value scaled by 1000. For example, -1050 becomes 1.05.
        If ARI.DensGlycol < 0 Then ARI.DensGlycol = -ARI.DensGlycol / 1000
        ARI.CpGlycol = DecP(ARI.Dati.calSpec)
        ARI.kGlycol = DecP(ARI.Dati.conducib)
        ARI.VisGlycol = DecP(ARI.Dati.viscos)
        ARI.TubeWallVisc = ARI.VisGlycol

        ' Only non-SI input is rescaled. SI values are used as entered.
        If ARI.SIUnits Then
        Else
            ARI.CpGlycol = ARI.CpGlycol * 4.186
            ARI.kGlycol = ARI.kGlycol / 0.86
        End If
    End Sub

    Private Sub FluidNotAdmitted()
        ARI.ErMesg = "TUBE SIDE FLUID TYPE NOT ADMITTED"
        ARI.PressedKey = 10
    End Sub

    Private Sub DatiAtExit()
        CalcBondResistance()

        F = UCase(ARI.ErMesg)
        ' InStr returns the 1-based position of the match, so any position above 0 means
        ' "WRONGMAT" occurs somewhere in an earlier message.
        I = InStr(F, "WRONGMAT", CompareMethod.Text)
        If I > 0 Then WrongMat()
        ARI.FF = ARI.BondResistance + ARI.FF
    End Sub

    Private Sub HiPrefixed()
        ARI.HiInput = 0
        If ARI.FluidoInt = ARI.FluidCod.Vapore Then ARI.IsSteamCoil = True
        ' Steam and Freon have no tube-side liquid flow, so WWI is cleared. TW1 and TW2 come from
        ' the saturation temperatures. HeatOrCool = 1 uses the condenser outlet, and any other
        ' value uses the evaporator inlet.
        If ARI.FluidoInt = ARI.FluidCod.Vapore Or ARI.FluidoInt = ARI.FluidCod.Freon Then

            ARI.WWI = 0
            If ARI.HeatOrCool = 1 Then
                ARI.TW1 = ARI.FluidSaturTempAtDewPoint
                ARI.TW2 = ARI.TempCondOut

                ARI.HiInput = ARI.Hinternal / 0.86

            Else
                ARI.TW1 = ARI.TempEvapoInlet
                ARI.TW2 = ARI.FluidSaturTempAtDewPoint
                ARI.HiInput = ARI.Hinternal / 0.86

            End If

        End If
    End Sub

    Private Sub AllowedGeom()
        AllowedARIGeom = True

        ' With NF equal to 0 every geometry is accepted, including turbo fins.
        If ARI.NF = 0 Then Exit Sub

        'Turbo Fin
        If ARI.IsTurboFin Then AllowedARIGeom = False

        ' Rules only ever clear the flag, so a turbo-fin rejection stands whatever the spacing.
        ' P2522, P2525 and P5440 accept any spacing, and any geometry not listed is rejected.
        If ARI.Geometria = ARI.GeoCod.P6016 Or ARI.Geometria = ARI.GeoCod.P4016 Then
            'Range 1.5<FP<=8

            'Alette: (Geometria = ARIP6016 or Geometria = ARIP4016)
            If ARI.FinSpac > 8.1 Then AllowedARIGeom = False
            If ARI.FinSpac < 1.5 Then AllowedARIGeom = False
        ElseIf ARI.Geometria = ARI.GeoCod.P2522 Then
        ElseIf ARI.Geometria = ARI.GeoCod.P2525 Then
        ElseIf ARI.Geometria = ARI.GeoCod.P5440 Then
        ElseIf ARI.Geometria = ARI.GeoCod.P3016 Then
            If ARI.FinSpac > 5.1 Then AllowedARIGeom = False
            If ARI.FinSpac < 1.5 Then AllowedARIGeom = False
        ElseIf ARI.Geometria = ARI.GeoCod.P3012 Then
            If ARI.FinSpac > 4.1 Then AllowedARIGeom = False
            If ARI.FinSpac < 1.5 Then AllowedARIGeom = False

        ElseIf ARI.Geometria = ARI.GeoCod.P6021 Then
            ' Tube material is checked before fin material. For example, P6021 with FeZn tubes at
            ' spacing 3.0 is rejected (below 3.9), while Fe fins on other tubes accept it (2.4 or
            ' more).
            If ARI.TubMat = ARI.TubCod.FeZn Then
                If ARI.FinSpac > 13.1 Then AllowedARIGeom = False 'aggiornato 13.1 (era 9.1)
                If ARI.FinSpac < 3.9 Then AllowedARIGeom = False 'aggiornato 3.9 (era 2.1)
            ElseIf ARI.FinMat = ARI.FinCod.Fe Or ARI.FinMat = ARI.FinCod.Aisi304 Or ARI.FinMat = ARI.FinCod.Aisi316 Then
                If ARI.FinSpac > 13.1 Then AllowedARIGeom = False 'aggiornato 13.1 (era 9.1)
                If ARI.FinSpac < 2.4 Then AllowedARIGeom = False 'aggiornato 2.4 (era 2.1)
            Else
                If ARI.FinSpac > 13.1 Then AllowedARIGeom = False 'aggiornato 13.1 (era 9.1)
                If ARI.FinSpac < 1.9 Then AllowedARIGeom = False 'aggiornato 1.9 (era 2.1)
            End If
        Else
            AllowedARIGeom = False
        End If

    End Sub

End Module
    
