Partial Module COILS_ARI41067Mdl_2012

    ''' <summary>
    ''' Iterates leaving water temperature and fluid properties to a fixed point, then wall
    ''' temperature, then leaving air state and pressure drops. Rerunning it rescales RaD and RaW
    ''' again unless something resets them.
    ''' </summary>
    Public Sub calc4108()

        Dim DTWmax As Single
        Dim Twm2 As Single
        Dim DTm As Single
        Dim TsecCalc As Single


        'INPUT INTERO

        ARI.RC = 1.0 'Fouling

        ARI.SUP1 = ARI.AO / ARI.AF / ARI.NR  'Ratio of total outside surface area to total finned Surface Area 

        ' Inside cross-section of NC tubes, divided by 1e6 to turn mm² into m². Example: DI=10,
        ' NC=4 gives 314.16 mm², or 3.14e-4 m².
        ARI.AIX = ARI.DI ^ 2 * 3.1416 / 4 * ARI.NC / 1000000.0 'Tube Internal Area (m²)


        ' SONO IN CONDIZIONI NOMINALI
        'Inserisce la ΔT tra temperatura dell'aria (T1_Entering_DryBulb) e ΔT media dell'acqua
        DTWmax = Math.Abs(ARI.T1_Entering_DryBulb - ARI.TW1)

        'Dato di partenza
        If ARI.DensGlycol <= 0 Then
            ' A zero or negative glycol density falls back to PesoSpecif so that WW below is not
            ' zero.
            ARI.DensGlycol = ARI.PesoSpecif
        End If

        If ARI.WWI > 0 Then ARI.WW = ARI.WWI * 1000.0 * ARI.DensGlycol

        'Temperatura dell'acqua in uscita
        'Lo scarto di 0.2 limita il ripetersi dell'iterazione
100:
        ' TW2 from the previous pass. The loop repeats until TW2 moves by less than 0.2. There is
        ' no pass limit.
        Twm2 = ARI.TW2
        If ARI.GlycolTwmInp <> 0.0 Then
            'Twm è stato definito come input, in questo caso ARI.GlycolTwmInp
            ARI.TWMforFW = ARI.GlycolTwmInp
            ' Speciale and Olio fluids keep their preset properties, so one extra pass settles
            ' TW2.
            If ARI.FluidoInt <> ARI.FluidCod.Speciale And ARI.FluidoInt <> ARI.FluidCod.Olio Then GlycAtTwmInp()
        Else
            'Twm è stato definito come media delle temperature di ingresso e uscita TW1, TW2
            ARI.TWMforFW = (ARI.TW1 + ARI.TW2) / 2.0
            If ARI.FluidoInt <> ARI.FluidCod.Speciale And ARI.FluidoInt <> ARI.FluidCod.Olio Then GlycAtTMED()
        End If


        If ARI.WWI > 0 Then
            'Ricava Dtw (7.1.4)
            ARI.DTW = ARI.QT / (ARI.WW * ARI.CpGlycol)

            'Direzione del flusso
            If ARI.TW1 > ARI.T1_Entering_DryBulb Then
                ARI.TW2 = ARI.TW1 - ARI.DTW  'l'acqua si raffredda
            Else
                ARI.TW2 = ARI.TW1 + ARI.DTW  'l'acqua si riscalda
            End If
        Else
            ARI.DTW = Math.Abs(ARI.TW1 - ARI.TW2)
            ARI.WW = ARI.QT / ARI.DTW / ARI.CpGlycol
        End If

        If Math.Abs(Twm2 - ARI.TW2) < 0.2 Then GoTo 200
        GoTo 100

200:

        'CORREZIONE PER GLICOLE  26_09_2008

        'Glicole etilenico, Glicole propilenico, altri tipi di Glicole

        ARI.GlycolMassVel = ARI.WW / ARI.AIX 'Glycol Mass Velocity (Kg/sec)

        ARI.VW = ARI.GlycolMassVel / ARI.DensGlycol / 1000000.0 'Glycol Velocity  (M/sec)

        ARI.Reynolds = 1000 * ARI.VW * ARI.DI * ARI.DensGlycol / ARI.VisGlycol 'Reynolds No.

        ARI.Prandtl = ARI.CpGlycol * ARI.VisGlycol / ARI.kGlycol 'Prandtl No. ()

        Dim r1 As Single, r2 As Single, r3 As Single, mod1 As Single

        'REYNOLDS TRANSITION
        'CORREZIONE PER GLICOLE 26_09_2008

        r1 = 0.023 * ARI.Reynolds ^ 0.8
        r2 = 0.116 * (ARI.Reynolds ^ 0.666 - 125) * (1 + (ARI.DI / ARI.LS) ^ 0.666)
        r3 = 1.86 * (ARI.Reynolds * (ARI.DI / ARI.LS)) ^ 0.333
        ' Takes the largest of the three correlations, so whichever regime gives the highest value
        ' governs.
        mod1 = r1 : If r2 > mod1 Then mod1 = r2
        If r3 > mod1 Then mod1 = r3


        ARI.Colburn = mod1 / ARI.Reynolds 'Colburn j Factor   ()

        'CALCOLO COEFFICIENTI  (PER IL CALCOLO IN vbQRes3 NON CONSIDERA IL RITORNO)  16_10_2007
        ' CORRAGGIUNTO VALORE DATO DA COEFFICIENTI NEL CASO V < 1 m/sec < Reynolds 3500 per Glicole
        AriCoeffs()

        Dim EnthSat As Single

        'Tubewall temperature first trial (°F)  (è invece un valore in °C)

        Dim FASE_UMIDA As Boolean = True

        ' Scales the stored resistances in place. FA and TsecCalc below use the scaled values.
        ARI.RaD = ARI.RaD * ARI.SurfFactVal  ' GESTIONE DEI SURFACE_FACTOR OEM 21_02_08
        ARI.RaW = ARI.RaW * ARI.SurfFactVal  ' GESTIONE DEI SURFACE_FACTOR OEM 21_02_08

        ARI.FA = 1.0 / ARI.RaD  'FILM CONDUCTANCE OF AIR (BTU - ° C - fph / sq.ft.)  (9.2.44)

        'CALCULATION 4.3 : Find Fin Efficiency
        ARI.f = ARI.FA
        FinEffic()

        ARI.RMD = ARI.RF + ARI.RT 'Ricava Rmd (7.1.22)

        'USCITA A SINISTRA [p PRIMA RIGA]

        ARI.RatioM = ARI.CPG * ARI.QA / (ARI.CpGlycol * ARI.WW)

        'Resistenza alla tradizione dell'acqua (7.1.16)
        DTm = ARI.TWMforFW

300:

        'Legge l'iterazione di un confronto tra due valori di temperatura (sembra lo scarto minimo)
        ARI.TubeWallTemp = DTm

        'Determina la viscosità dinamica all'interno della temperatura TWM
        If ARI.FluidoInt <> ARI.FluidCod.Speciale And ARI.FluidoInt <> ARI.FluidCod.Olio Then GlycAtWallTemp()

        ' Wall-to-bulk viscosity ratio raised to 0.14. A ratio of 2 gives about 1.10.
        ARI.ViscRatio = (ARI.TubeWallVisc / ARI.VisGlycol) ^ 0.14  'Viscosity Correction for Tube Side Heat Transfer (7.1.11)

        ARI.FW = ARI.Colburn * ARI.CpGlycol * ARI.GlycolMassVel / (ARI.ViscRatio * ARI.Prandtl ^ (2 / 3))  'SINISTRA separate = 1/p   (9.3.59)

        'Tube Wall Coefficeint (7.1.21)
        ARI.RW = ARI.b * (1 / ARI.FW + ARI.FF)

        'Overall coefficient (7.1.23)
        TsecCalc = ARI.RaD + ARI.RMD + ARI.RW

        '** Calculation of Desired Heat Transfer

        'Calcola il parametro della regione finita e del refrigerante (7.1.6)
        ARI.C0 = ARI.AO / (ARI.CPG * ARI.QA * TsecCalc)

        If ARI.CROSS <> 0 Then
            'Flussi incrociati
            ARI.RatioM = ARI.CPG * ARI.QA / (ARI.CpGlycol * ARI.WW)
            ARI.C0 = ARI.AO / (ARI.CPG * ARI.QA * TsecCalc)

            Dim FactorCross As Boolean = False

            ' Cross-flow effectiveness. Example: RatioM=0.5, C0=1 gives (1-e^-0.316)/0.5 ≈ 0.54.
            ARI.E = (1 - Math.Exp(-ARI.RatioM * (1 - Math.Exp(-ARI.C0)))) / ARI.RatioM   'Calcola il fattore efficace  7.1.10

            ARI.DTA = ARI.E * DTWmax 'calcola la media esta a DTA  (9.3.78)
            ARI.DTM = ARI.DTA / ARI.C0 'calcola Log Mean Temp Dif (air-walls)  (9.1.21)
            ARI.QS = ARI.CPG * ARI.QA * ARI.DTA

        Else
            'Calcola la media esta a DTA  (9.3.78)
            ARI.DTA = ARI.QT / (ARI.CPG * ARI.QA)

            ' Cooling sign by default, replaced just below when water is hotter than the air.
            ARI.T2_Leaving_dry_bulb = ARI.T1_Entering_DryBulb - ARI.DTA

            'Temp. di uscita
            If ARI.TW1 > ARI.T1_Entering_DryBulb Then
                'L'aria si riscalda
                ARI.T2_Leaving_dry_bulb = ARI.T1_Entering_DryBulb + ARI.DTA
            End If

            'Flussi non incrociati
            'Calcola Log Mean Temp Dif (air-walls)  (9.1.21)
            'L'ordine (inverso o no) di LOG MEAN H2OAIR e LOG MEAN AIRH20 dipende dalla direzione del flusso

            'Contro-corrente
            Dim MeanH2OAIR As Single
            Dim MeanAIRH2O As Single

            'Co-corrente
            If ARI.PARALLEL <> 0 Then
                ' Parallel flow pairs the inlets together. Counterflow pairs each air end with the
                ' opposite water end.
                MeanH2OAIR = ARI.TW1 - ARI.T1_Entering_DryBulb
                MeanAIRH2O = ARI.TW2 - ARI.T2_Leaving_dry_bulb
            Else
                MeanH2OAIR = ARI.TW2 - ARI.T1_Entering_DryBulb
                MeanAIRH2O = ARI.TW1 - ARI.T2_Leaving_dry_bulb
            End If

            ' Flipping both signs when water is colder keeps valid differences positive in either
            ' mode.
            If ARI.TW1 < ARI.T1_Entering_DryBulb Then
                MeanH2OAIR = -MeanH2OAIR
                MeanAIRH2O = -MeanAIRH2O
            End If

            ' Non-positive differences mean the temperatures cross, so DTM is set to 0 instead of
            ' taking a log.
            If MeanH2OAIR <= 0 Or MeanAIRH2O <= 0.0 Then
                ARI.DTM = 0
            ElseIf MeanAIRH2O = MeanH2OAIR Then
                ARI.DTM = MeanH2OAIR
            Else
                ' Example: differences 20 and 10 give -10/ln(0.5) ≈ 14.4.
                ARI.DTM = (MeanAIRH2O - MeanH2OAIR) / Math.Log(MeanAIRH2O / MeanH2OAIR)
            End If

            'Calcola Heat Transfer Rate  (9.2.41)
            ARI.QS = ARI.AO / TsecCalc * ARI.DTM

            'Modifica 09_03_2009 (corrispondente alla modifica in vbQRes3)
            ARI.QS = ARI.AO / TsecCalc * ARI.DTM

            Dim FactorFlow As Boolean = False

            'In questo caso non serve calcolare ARI.E
        End If

        'Evita l'iterazione nel caso in cui l'ipotetica temp. del tubo cambia di meno di 0.5 e mette in uscita ARI.TubeWallTemp

        If ARI.TW1 > ARI.T1_Entering_DryBulb Then
            ' The wall sits between mean water and air by the RW share of the total resistance
            ' times DTM.
            ARI.TubeWallTemp = ARI.TWMforFW - ARI.RW / TsecCalc * ARI.DTM
        Else
            ARI.TubeWallTemp = ARI.TWMforFW + ARI.RW / TsecCalc * ARI.DTM
        End If

        ' Converged when the wall temperature moves less than 0.5. Otherwise viscosity is
        ' recomputed at the new wall temperature.
        If Math.Abs(ARI.TubeWallTemp - DTm) < 0.5 Then GoTo 400
        DTm = ARI.TubeWallTemp

        GoTo 300

400:

        'percento di calore di correzione aggiunto o sottratto rispetto a sensibile nominale

        ARI.NrReq = ARI.NR * ARI.QT / ARI.QS
        ' Recomputed here because the cross-flow branch never sets the leaving dry bulb.
        ARI.T2_Leaving_dry_bulb = ARI.T1_Entering_DryBulb - ARI.DTA
        If ARI.TW1 > ARI.T1_Entering_DryBulb Then ARI.T2_Leaving_dry_bulb = ARI.T1_Entering_DryBulb + ARI.DTA  ' MODIFICA PER ERRORE SEGNO COMPARSO IN VERSIONE 7
        ARI.J1 = ARI.h1 : ARI.J2 = ARI.J1 - ARI.QT / ARI.WA60 'l'aria si raffredda
        If ARI.TW1 > ARI.T1_Entering_DryBulb Then ARI.J2 = ARI.J1 + ARI.QT / ARI.WA60  'Al contrario l'aria si riscalda
        ' With no entering moisture, UR2 and wet bulb are 0 and the wet bulb search is skipped.
        If ARI.x1 <= 0 Then ARI.UR2 = 0 : ARI.T2wb_Leaving_Air_Wet_Bulb = 0 : GoTo 2506

        ARI.X = ARI.x1 / 1000 'x = weight of moisture (never entering)

        ARI.UR2 = ARIRelHum(ARI.T2_Leaving_dry_bulb, ARI.X, ARI.Pbatter)

        ARI.x2 = ARI.x1 'without dummy for cycle

        Dim dtg As Single, tdb2 As Single, twStart As Single, i As Short, j As Short, k As Short

        tdb2 = ARI.T2_Leaving_dry_bulb
        twStart = ARI.TW1

        'Determine humid surface condition
        For i = 1 To 5
            ' Steps from twStart toward tdb2 in tenths, then hundredths and so on for four levels.
            ' After each level it backs off one step once saturated enthalpy passes J2. Example:
            ' tdb2=20, twStart=10 gives steps 1, 0.1, 0.01, 0.001.
            dtg = tdb2 - twStart : ARI.T2wb_Leaving_Air_Wet_Bulb = twStart
            For j = 1 To 4
                dtg = dtg / 10
                For k = 1 To 10
                    ARI.T2wb_Leaving_Air_Wet_Bulb = ARI.T2wb_Leaving_Air_Wet_Bulb + dtg

                    ARI.X = ARIAbsUmidity(ARI.T2_Leaving_dry_bulb, ARI.T2wb_Leaving_Air_Wet_Bulb, ARI.Pbatter)

                    ARI.EnthJ = AirEnthal(ARI.T2_Leaving_dry_bulb, ARI.X) 'determine the enthalpy of the saturated air

                    EnthSat = ARI.EnthJ * ARI.F4
                    If EnthSat > ARI.J2 Then Exit For
                Next k
                ARI.T2wb_Leaving_Air_Wet_Bulb = ARI.T2wb_Leaving_Air_Wet_Bulb - dtg
            Next j
            ' If no step advanced, the search restarts 10 degrees lower, up to five times.
            If ARI.T2wb_Leaving_Air_Wet_Bulb > twStart Then Exit For
            If i < 5 Then twStart = twStart - 10.0
        Next i

        ' A result still equal to twStart means no step was ever accepted.
        If ARI.T2wb_Leaving_Air_Wet_Bulb = twStart Then ARI.ErMesg = " ERRORE BULBO UMIDO USCITA"


2506:


        'REALE siamo nelle ipotesi di progetto, quindi può tenere conto anche della formazione e rimozione della condensa.
        'N.B. Attenzione alla doppia forma:

        '(AO / TsecCalc * DTm potrebbe essere TopF.2.48  GB84E007
        '         (2.12.35)   R-A11(F) 1.17.24 and others in additionS

        'dpw. viene lasciato in base Imperial (es. feet of water), questo si estende a tutto quanto rimane nel dpc, dpi...
        'eliminati tutti qualli (ad esempio) in Pa al metro.

        'Ricava DP Reali (SI) nelle condizioni del caso [ADEGUATO]
        '(Nessuna differenza lato aria ma lato acqua si)

        'DP Lato Aria Umida
        ARI.DPAJ = DryAirDP()

        ' Tube runs per circuit times LS, plus KB for each joint between runs, over 1000. Example:
        ' RealTotNT=24, NC=6 gives 4 runs and 3 joints.
        ARI.LE = 1 / 1000.0 * (ARI.LS * ARI.RealTotNT / ARI.NC + ARI.KB * (ARI.RealTotNT / ARI.NC - 1)) ' correct Panels in/out for single coil height   

        'DP Lato acqua: Caduta di pressione dovuta alla resistenza delle tubazioni

        If ARI.StandardCalc Then
            ' When StandardCalc is off, dpw keeps its previous value.
            ARI.dpw = WaterDP()
        End If
    End Sub


    Private Sub GlycAtTwmInp()
        ARI.glycTE = ARI.GlycolTwmInp
        ARI.glycTU = ARI.GlycolTwmInp
        ARI.glycPERC = ARI.GycolPerc
        glycolARI()
        ARI.DensGlycol = ARI.glycPS
        ARI.CpGlycol = ARI.glycCS
        ARI.kGlycol = ARI.glycCON
        ARI.VisGlycol = ARI.glycVIS
    End Sub

    Private Sub GlycAtTMED()
        ARI.glycTE = ARI.TW1
        ARI.glycTU = ARI.TW2
        ARI.glycPERC = ARI.GycolPerc
        glycolARI()
        ARI.DensGlycol = ARI.glycPS
        ARI.CpGlycol = ARI.glycCS
        ARI.kGlycol = ARI.glycCON
        ARI.VisGlycol = ARI.glycVIS
    End Sub

    ''' <summary>
    ''' Only TubeWallVisc changes. The bulk glycol properties stay at the mean-temperature values.
    ''' </summary>
    Private Sub GlycAtWallTemp()
        ARI.glycTE = ARI.TubeWallTemp
        ARI.glycTU = ARI.TubeWallTemp
        ARI.glycPERC = ARI.GycolPerc
        glycolARI()
        ARI.TubeWallVisc = ARI.glycVIS
    End Sub


    Public Sub calc4109()

        'ITERAZIONE

        Dim GUESS As Single, QGUES As Single, ERR As Single
        Dim N7 As Short, AA1 As Single, BB1 As Single, CC1 As Single
        Dim DD1 As Single, EE1 As Single


        If ARI.CROSS <> 0 Then
            'CORREZIONE ARI.CROSS_FACTOR 17_01_2011
            If ARI.T2_Leaving_dry_bulb = 0 Then ARI.CROSS_FACTOR = 1 : calc4109_DO() : Exit Sub

            ' GUESS is never below 0.4, so the first pass never exits. After five passes the last
            ' factor stands.
            QGUES = 0.0
            For N7 = 1 To 5
                AA1 = (ARI.TW1 - ARI.TW2) / (ARI.T2_Leaving_dry_bulb - ARI.T1_Entering_DryBulb)
                BB1 = (ARI.T2_Leaving_dry_bulb - ARI.T1_Entering_DryBulb) / (ARI.TW1 - ARI.T1_Entering_DryBulb)
                If Math.Abs(AA1 - 1.0) < 0.001 Then AA1 = 0.999
                CC1 = Math.Sqrt(AA1 ^ 2 + 1.0)
                GUESS = (1 - BB1) / (1 - AA1 * BB1)
                ' A non-positive log argument gives 0 instead of a log error.
                If GUESS <= 0.0 Then
                    GUESS = 0.0
                Else
                    GUESS = CC1 * Math.Log(GUESS) / (AA1 - 1)
                End If
                DD1 = 2 - BB1 * (AA1 + 1 - CC1)
                EE1 = 2 - BB1 * (AA1 + 1 + CC1)
                ' Fallbacks: 0.6 when EE1 is zero, 0.5 when the log ratio is non-positive, and
                ' otherwise a floor of 0.4.
                If EE1 = 0 Then
                    GUESS = 0.6
                Else
                    If DD1 / EE1 <= 0 Then GUESS = 0.5 : GoTo 302
                    GUESS = GUESS / Math.Log(DD1 / EE1)
                    If GUESS < 0.4 Then GUESS = 0.4
                End If
302:
                ARI.CROSS_FACTOR = GUESS

                calc4109_DO()

                ' The factor only moves between passes if calc4109_DO changes the temperatures
                ' read at the top of the loop.
                ERR = QGUES - GUESS
                If Math.Abs(ERR) < 0.002 Then Exit Sub
                QGUES = GUESS
            Next N7
        Else
            ARI.CROSS_FACTOR = 1
            calc4109_DO()
        End If
    End Sub


End Module
