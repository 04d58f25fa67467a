' Sizes a finned coil by searching row counts and circuit counts for cooling and heating duty,
' with all state shared through ARI. CoolingSectionA sets AirG0, DeltaTEnt, TempDiffer and the
' target flags that CoolingRowsCycle reads. CoolingRowsCycle and HeatingRowsCycle try each row
' count in turn, and for each one call CircuitsCoolingCycle or CircuitsHeatingCycle to pick a
' circuit count before computing power. CoilOperationCalc drives Nucleo, and when ResaMax is set
' it searches the requested power by halving steps. ErMesg carries failures: a leading space means
' no error, and the callers stop when it changes.
Option Compare Text

Imports VB = Microsoft.VisualBasic

Partial Module COILS_ARI41067Mdl_2012

    ''' <summary>
    ''' Walks tubes-in-series values from MaxTubInSer down to 1 and turns each into a circuit count
    ''' NC. For FreoNum 0 the first count whose pressure drop is under MaxDPW is taken; otherwise
    ''' the search runs until evaporator power starts to fall.
    ''' </summary>
    Public Sub CircuitsCoolingCycle()
        Dim CircIndex As Short

        ARI.CircuitSelectdByCoilHeigth = False
        For CircLoop As Short = ARI.MaxTubInSer To 1 Step -1
            ARI.CircValLoop = CircLoop

            If ARI.PrefixedCirc = 0 Then
                ' CircIndex is CircValLoop rounded down to even, so odd values above 2 are
                ' skipped: 5 gives 4 and is skipped, while 1 gives 0 and is kept by the >2 test.
                CircIndex = 2 * Int(ARI.CircValLoop / 2)
                If CircIndex < ARI.CircValLoop And ARI.CircValLoop > 2 Then GoTo NextCialculation

                ' Adding 0.49 rounds up only from a fraction of .51: 48 tubes over 6 gives 8, and
                ' 50 over 4 gives 12.99, hence 12.
                ARI.NC = Int(ARI.RealTotNT / ARI.CircValLoop + 0.49)
                If ARI.CircValLoop > 1 Then
                    ' Counts below MinCircNum or equal to the previous candidate are skipped,
                    ' except at CircValLoop 1, which is always evaluated as the last resort.
                    If ARI.NC < ARI.MinCircNum Or ARI.NC = ARI.PrecCircNum Then GoTo NextCialculation
                End If

            End If

            ' Remembered so that the next, smaller CircValLoop is skipped when rounding yields the
            ' same NC.
            ARI.PrecCircNum = ARI.NC
            If ARI.FreoNum = 0 Then
                ' Non frigo - percorso lato tubi
                CalcPressDrop()
                If Not ARI.IsGlycol And ARI.VW > 2.3 Then GoTo NextCialculation
                '------------------------------------------------------------
                If ARI.DPWmH2O < ARI.MaxDPW Then
                    ' ExitLoop stays False for every client other than HH and PRIDEVIK, so the
                    ' first candidate under MaxDPW ends the search.
                    Dim ExitLoop As Boolean = False
                    If CLIEN("HH") Or CLIEN("PRIDEVIK") Then

                        If ARI.ISDLL = 0 Then
                            Exit For
                        End If
                        If ARI.ISDLLTWINCOIL Then
                            Exit For
                        End If
                        ' For HH and PRIDEVIK with ISDLL set and no twin coil, the search goes on
                        ' while QuotB per circuit is 150 or more. NC grows as the loop runs, e.g.
                        ' QuotB 900 with NC 5 gives 180 and keeps looking, while NC 7 gives 128.6
                        ' and stops.
                        If ARI.QuotB / ARI.NC < 150 Then
                            Exit For
                        End If
                        ExitLoop = True
                        ARI.CircuitSelectdByCoilHeigth = True
                    End If
                    If Not ExitLoop Then Exit For
                End If

            Else
                'Frigo
                FreonTubeSideParms()
                EvaporatorPower()
                ' In normal mode with a fixed circuit count, zero evaporator power means that
                ' count cannot work, so "circuits" is reported.
                If ARI.CalcPower = 0 And ARI.PrefixedCirc > 0 And Not ARI.ResaMax Then
                    ARI.ErMesg = "circuits"
                    Exit For
                End If

                PrintInfoLine()

                ' Stops once power drops below the previous candidate's while the previous
                ' DeltaTDrop was under 2. BestCircuit then keeps the earlier count; otherwise this
                ' count becomes the new best.
                If ARI.CalcPower < ARI.PrecPower And ARI.DtPrec < 2 Then Exit For
                ARI.BestCircuit = ARI.NC
                ARI.PrecPower = ARI.CalcPower
                ARI.DtPrec = ARI.DeltaTDrop
            End If
NextCialculation:
            ' A nonzero PrefixedCirc means NC was supplied, so only the first pass runs and NC is
            ' not recomputed.
            If ARI.PrefixedCirc <> 0 Then Exit For

        Next

    End Sub

    ''' <summary>
    ''' Heating version of CircuitsCoolingCycle. It returns from the sub instead of leaving the
    ''' loop, uses CondenserPower with a DeltaTDrop threshold of 3, and adds a steam rejection rule.
    ''' </summary>
    Public Sub CircuitsHeatingCycle()
        Dim IdxPari As Short
        ' Circuits cycle during heating
        For CircLoop As Short = ARI.MaxTubInSer To 1 Step -1
            ARI.CircValLoop = CircLoop
            If ARI.PrefixedCirc <= 0 Then
                IdxPari = 2 * Int(ARI.CircValLoop / 2)
                If IdxPari < ARI.CircValLoop And ARI.CircValLoop > 2 Then GoTo NextCialculation

                ARI.NC = Int(ARI.RealTotNT / ARI.CircValLoop + 0.49)
                ' For steam, a candidate is rejected when
                ' QW·LiqDensity/(TubeSection·NC·GasDensity) exceeds 15; like the minimum and
                ' duplicate tests, this is waived at CircValLoop 1.
                If (ARI.FreoNum = ARI.FreoCod.Steam And (ARI.QW * ARI.LiqDensity / (ARI.TubeSection * ARI.NC * ARI.GasDensity)) > 15) Or ARI.NC < ARI.MinCircNum Or ARI.NC = ARI.PrecCircNum Then
                    If ARI.CircValLoop > 1 Then
                        GoTo NextCialculation

                    End If
                End If

            End If

            ARI.PrecCircNum = ARI.NC
            If ARI.FreoNum = 0 Then
                ' Non frigo - percorso lato tubi
                CalcPressDrop()
                If Not ARI.IsGlycol And ARI.VW > 2.3 Then GoTo NextCialculation

            Else
                'Frigo
                FreonTubeSideParms()
                CondenserPower()
                PrintInfoLine()
                If ARI.CalcPower < ARI.PrecPower And ARI.DtPrec < 3 Then Exit Sub
                ARI.BestCircuit = ARI.NC
                ARI.PrecPower = ARI.CalcPower
                ARI.DtPrec = ARI.DeltaTDrop
                ' Refrigerant candidates jump past the MaxDPW test, which only FreoNum 0 uses.
                GoTo NextCialculation
            End If

            ' For FreoNum 0 the first candidate under MaxDPW is accepted by returning.
            If ARI.DPWmH2O < ARI.MaxDPW Then Exit Sub
NextCialculation:
            If ARI.PrefixedCirc <> 0 Then Exit Sub

        Next
    End Sub

''' <summary>
''' With ResaMax set, it looks for a requested power at which Nucleo's CalcPower matches the request
''' within 0.1%. It starts from an estimate and takes at most 20 correction rounds.
''' </summary>
Public Sub CoilOperationCalc()
        Dim DeltaQ, DeltaQf, ReqPower As Single
        Dim I, N1 As Short
        Dim Converged As Boolean
        ' Funzionamento con resa prefissata
        If ARI.ResaMax Then
            ' Calcolo la potenza indicativa
            ReqPower = Math.Abs(ARI.TE - ARI.T1_Entering_DryBulb) * 1.225 * ARI.CpAriaUmid_kcal * ARI.StdMCH * 0.5
            ' When TE is below the entering dry bulb, the estimate uses the enthalpy drop from
            ' humid entering air to dry air at TE instead of a temperature difference.
            If ARI.TE - ARI.T1_Entering_DryBulb < 0 Then ReqPower = (Enthalpy_Val_kcal(ARI.T1_Entering_DryBulb, ARI.UmidRel1 * 0.01, ARI.PRESS_Ata) - Enthalpy_Val_kcal(ARI.TE, 0.0#, ARI.PRESS_Ata)) * 1.225 * ARI.StdMCH * 0.5
            ' The first correction is half the estimate and halves every round, so an estimate of
            ' 10000 steps by 5000, then 2500, then 1250.
            DeltaQf = ReqPower * 0.5
            DeltaQ = 0.0#
            For I = 1 To 20
                Converged = False
                ' Nucleo is repeated with the same request until CalcPower moves by less than 0.1%
                ' of the request; DeltaQ keeps the previous result across rounds and is never
                ' reset.
                For N1 = 1 To 10
                    ARI.ReqPowerKcalh = ReqPower
                    Nucleo()
                    If Math.Abs(DeltaQ - ARI.CalcPower) < ARI.ReqPowerKcalh * 0.001 Then
                        Converged = True
                        Exit For
                    End If
                    DeltaQ = ARI.CalcPower
                Next N1
                If Math.Abs(ARI.CalcPower - ARI.ReqPowerKcalh) < ARI.ReqPowerKcalh * 0.001 Then Exit For
                ' A request that does not settle, or yields less than asked, is lowered; one that
                ' yields more is raised. For example, 10000 giving 8000 tries 5000, and if that
                ' gives 6000 the next try is 7500.
                If Not Converged Then
                    ReqPower = ReqPower - DeltaQf
                ElseIf ARI.CalcPower < ARI.ReqPowerKcalh Then
                    ReqPower = ReqPower - DeltaQf
                Else
                    ReqPower = ReqPower + DeltaQf
                End If
                DeltaQf = DeltaQf * 0.5
            Next
            ' oppure individuo la potenza della bobina
        Else
            Nucleo()
            If Left(ARI.ErMesg, 1) <> " " Then Exit Sub
        End If
    End Sub

    '-------------------------------------------------------Ý--------
    Public Sub CoolingRowsCycle()
        ' Tries row counts from NR1 upward and returns at the first whose CalcPower exceeds
        ' ReqPowerKcalh. A failed CalcWithOverallDim redoes the row at Reharburate, capped by
        ' NumIt at 20. An air-off target reruns from CalcOfVals, capped by AriCycles at 5.
        Dim NumIt As Short ' Contatore del numero di iterazioni
        For RowLoop As Single = ARI.NR1 To ARI.NR2
            ARI.NR = RowLoop
            ARI.HalfRow = 0
            ' Gestione delle mezze ranghe
            If ARI.NR = 0 Then
                ARI.NR = 1
                ARI.HalfRow = -1
            End If
            NumIt = 0
Reharburate:
            NumIt = NumIt + 1
            If NumIt > 20 Then
                ARI.ErMesg = "coil calculation not possible: change data" 'INCALCOLABILE: Cambiare dati!
                Exit Sub
            End If
            'Inizializzo la potenza calcolata a zero
            ARI.CalcPower = 0.0#
            ' With 24 tubes per row, 4 rows and 2 missing tubes, RealTotNT is 94.
            ARI.RealTotNT = ARI.NT * ARI.NR - ARI.MissingTubes
            HalfRow() ' Gestione mezze ranghe
            If ARI.FreoNum > 0 Then ARI.DeltaTEnt = ARI.TempDiffer

            CalcFaceParms()
            ARI.SupIntern = ARI.SurfOfOneTube * ARI.RealTotNT
            ' Length per tube is IA/1000 plus BendEquLen, so IA 1200 with BendEquLen 0.1 gives 1.3
            ' per tube.
            ARI.TotEquivLen = ARI.RealTotNT * (ARI.IA / 1000 + ARI.BendEquLen)
            ARI.FrazTrattata = 1 - Math.Exp(-ARI.SupIntern * ARI.HfExternal / ARI.AirG0)
            ARI.AriCycles = 0
CalcOfVals:
            ' Calcolo (iterativo )delle temperature uscita al variare della T ingresso
            If Not ARI.IsWithRcFix Then
                Call CalcValsFromRC()
                If Left(ARI.ErMesg, 1) <> " " Then GoTo FineAriCalcolo
            End If
            CalcMoreValsFromRC()
            ' Aggiunto il 2812 per tenere conto del ritorno di temperatura rapido a monte della bobina
            If ARI.PARALLEL <> 0 Then
                ' DU is the difference left at the outlet after removing ReqPowerKcalh from air of
                ' capacity AirGC; a negative value means the request is unreachable, and the power
                ' stays 0.
                ARI.DU = ARI.T1_Entering_DryBulb - ARI.ReqPowerKcalh / ARI.AirGC - ARI.TU
            Else
                ARI.DU = ARI.TempDiffer - ARI.ReqPowerKcalh / ARI.AirGC
            End If
            If ARI.DU < 0 Then GoTo FineAriCalcolo

            ARI.MaxPossibPower = 1 / (ARI.FoulingFac + 1 / ARI.HRExternal) * ARI.SupIntern
            ' The floor keeps the logarithm's argument positive when the entering difference is
            ' zero or negative.
            If ARI.DeltaTEnt <= 0 Then ARI.DeltaTEnt = 0.0000000001
            ' Within 0.1% the log mean reduces to DeltaTEnt, which avoids 0/0. Otherwise, for
            ' example, DeltaTEnt 20 and DU 5 give 15/ln 4 ≈ 10.8.
            If Math.Abs((ARI.DeltaTEnt - ARI.DU) / ARI.DU) < 0.001 Then
                ARI.MaxPossibPower = ARI.MaxPossibPower * ARI.DeltaTEnt
            Else
                ' Calcolo della potenza massima possibile
                ARI.MaxPossibPower = ARI.MaxPossibPower * (ARI.DeltaTEnt - ARI.DU) / Math.Log(ARI.DeltaTEnt / ARI.DU)
            End If
            If ARI.ExecAriCalc = 0 Then
                If ARI.ResaMax = 0 Then
                    ' A row count whose ceiling is below ReqPowerKcalh/1.2 is skipped, so a
                    ' request of 12000 needs at least 10000.
                    If ARI.MaxPossibPower < ARI.ReqPowerKcalh / 1.2 Then GoTo FineAriCalcolo
                End If
            End If
            PrelimCoolingCircNum()
            CircuitsCoolingCycle()
            If Left(ARI.ErMesg, 1) <> " " Then Exit Sub
            ' Power is recomputed at BestCircuit because the circuit loop can stop on a weaker
            ' candidate.
            If ARI.FreoNum > 0 Then
                'Per i refrigeranti prendo esattamente il numero di circuiti
                ARI.NC = ARI.BestCircuit
                FreonTubeSideParms()
                EvaporatorPower()
                PrintInfoLine()
            Else
                InternalCoeff()
                ARI.GlobalU = 1 / (ARI.FoulingFac + 1 / ARI.HRExternal + 1 / ARI.Hinternal)
                ' Scales the ceiling, which ignored Hinternal, by GlobalU over the outside-only
                ' coefficient 1/(FoulingFac + 1/HRExternal).
                ARI.CalcPower = ARI.MaxPossibPower * ARI.GlobalU * (ARI.FoulingFac + 1 / ARI.HRExternal)
                CrossFlowPower()
                PrintInfoLine()
            End If
            If ARI.ExecAriCalc Then
                ARI.AriCycles = ARI.AriCycles + 1
                AriCalc()
                ' PressedKey 10 aborts; the "*" prefix makes the callers' leading-space test see
                ' an error.
                If ARI.PressedKey = 10 Then
                    LOCALSMsg()
                    ARI.ErMesg = "*" + ARI.ErMesg
                    Exit Sub
                End If
                ARI.CalcPower = ARI.NR / ARI.NrReq * ARI.ReqPowerKcalh
                If Not ARI.IsWithAirOffTemp Then GoTo FineAriCalcolo
                If ARI.AriCycles <= 5 Then
                    If System.Math.Abs(ARI.T2_Leaving_dry_bulb - ARI.AirT2) > 0.02 Then
                        ' Mi muovo nella direzione dell'errore relativo
                        ARI.ReqPowerKcalh = ARI.ReqPowerKcalh * (ARI.T1_Entering_DryBulb - ARI.AirT2) / (ARI.T1_Entering_DryBulb - ARI.T2_Leaving_dry_bulb)
                        GoTo CalcOfVals
                    End If
                End If
            End If
FineAriCalcolo:
            If ARI.Overall Then
                Call CalcWithOverallDim()
                ' Until CalcWithOverallDim returns a message starting with "OK", the same row
                ' count is redone; on success ErMesg is reset to spaces.
                If Left(ARI.ErMesg, 2) <> "OK" Then GoTo Reharburate
                ARI.ErMesg = "                              "
            End If
            ' Rows ascend, so the smallest row count exceeding the request is kept.
            If ARI.CalcPower > ARI.ReqPowerKcalh Then Exit Sub
        Next

    End Sub

''' <summary>
''' Prepares the cooling inputs: it makes QW positive, sets flags for a fixed RC and for an air-off
''' dry-bulb target, computes air capacities and entering differences, and zeroes MinCircNum so the
''' circuit cycles apply no minimum.
''' </summary>
Public Sub CoolingSectionA()
        ARI.QW = Math.Abs(ARI.QW)
        ARI.IsWithAirOffTemp = 0
        ARI.AirT2 = DecP(ARI.Dati.t2)
        ' Leaving dry bulb becomes the target only when none of UR2, TBU2 or J2 is given.
        If DecP(ARI.Dati.t2) <> 0 And DecP(ARI.Dati.UR2) = 0 And DecP(ARI.Dati.TBU2) = 0 And DecP(ARI.Dati.J2) = 0 Then
            ARI.IsWithAirOffTemp = True
        End If
        ARI.AirEntalpy1 = Enthalpy_Val_kcal(ARI.T1_Entering_DryBulb, ARI.UmidRel1 * 0.01, ARI.PRESS_Ata)
        ARI.IsWithRcFix = 0
        If DecP(ARI.Dati.RC) > 0.0# Then ARI.IsWithRcFix = True
        ARI.AirG0 = ARI.StdMCH * 1.225 * ARI.CpAriaUmid_kcal
        ' With both a target and a fixed RC, the request is AirG0 times the air drop divided by
        ' RC.
        If ARI.IsWithAirOffTemp And ARI.IsWithRcFix Then ARI.ReqPowerKcalh = ARI.AirG0 * (ARI.T1_Entering_DryBulb - ARI.AirT2) / ARI.RC
        ARI.AirG = ARI.StdMCH * 1.225
        ' Corretto 23/08/01 e messo questo if, prima c'era un if non condizionale
        If ARI.PARALLEL <> 0 Then
            ARI.DeltaTEnt = ARI.T1_Entering_DryBulb - ARI.TE
        Else
            ARI.DeltaTEnt = ARI.T1_Entering_DryBulb - ARI.TU
        End If
        If ARI.FreoNum > 0 Then
            ' Refrigerant measures against FluidSaturTempAtDewPoint instead of TE.
            ARI.TempDiffer = ARI.T1_Entering_DryBulb - ARI.FluidSaturTempAtDewPoint
        Else
            ARI.TempDiffer = ARI.T1_Entering_DryBulb - ARI.TE
        End If
        ARI.MinCircNum = 0.0#
        Exit Sub
    End Sub


    ''' <summary>
    ''' Sets EffectiveFaceHi and, for a single row or an Overall coil, the face velocity VaEffect:
    ''' ActualAirMCH over 3600, divided by IA times face height, times 1e6.
    ''' </summary>
    Public Sub FinalData()
        If ARI.IsGeomSpec Then
            'Dati geometrici specifici
            ARI.EffectiveFaceHi = ARI.QuotB
        ElseIf ARI.NR = 1 Then
            'Caso di altezza della singola riga quella definita dal passo
            'In testa non considero le mezze ranghe
            ARI.EffectiveFaceHi = ARI.NT * Val(Mid$(Trim$(ARI.PASSO), 2, 2))
            If Trim$(ARI.PASSO) = "P60-27" Then ARI.EffectiveFaceHi = ARI.EffectiveFaceHi + 15
            ARI.VaEffect = ARI.ActualAirMCH / 3600 / ARI.IA / ARI.EffectiveFaceHi * 1000000
        Else
            ARI.EffectiveFaceHi = ARI.QuotB
        End If
        ' Caso degli Overall
        If ARI.Overall Then
            ARI.VaEffect = ARI.ActualAirMCH / 3600 / ARI.IA / ARI.EffectiveFaceHi * 1000000
        End If
    End Sub
    '-----------------------------------------------------------------------------------------------
    Public Sub HeatingRowsCycle()
        ' Heating counterpart of CoolingRowsCycle. Its ceiling uses DTM, it has no air-off
        ' iteration, and a failed CalcWithOverallDim restarts at CalcOfVals, where NumIt counts.
        Dim SaveNC, NumIt As Short             '-- Contatore del numero di iterazioni
        For RowLoop As Single = ARI.NR1 To ARI.NR2
            ARI.NR = RowLoop
            ARI.HalfRow = 0
            '-- Gestione delle mezze ranghe
            If ARI.NR = 0 Then
                ARI.NR = 1
                ARI.HalfRow = -1
            End If
            NumIt = 0
CalcOfVals:
            NumIt = NumIt + 1
            If NumIt > 20 Then
                ARI.ErMesg = "coil calculation not possible: change data"  'INCALCOLABILE: Cambiare dati!
                Exit Sub
            End If
            ARI.RealTotNT = ARI.NR * ARI.NT - ARI.MissingTubes
            HalfRow()          '-- Gestione mezze ranghe
            CalcFaceParms()
            '-- Superficie interna della bobina
            ARI.SupIntern = ARI.SurfOfOneTube * ARI.RealTotNT
            '-- Potenza massima possibile
            ARI.MaxPossibPower = 1 / (ARI.FoulingFac + 1 / ARI.HfExternal) * ARI.DTM * ARI.SupIntern
            ARI.TotEquivLen = ARI.RealTotNT * (ARI.IA / 1000 + ARI.BendEquLen)
            ARI.CalcPower = 0.0#
            If ARI.ExecAriCalc = 0 Then
                If ARI.ResaMax = 0 Then
                    If ARI.MaxPossibPower < ARI.ReqPowerKcalh / 1.2 Then GoTo FineAriCalcolo
                End If
            End If
            PrelimHeatingCircNum()
            CircuitsHeatingCycle()
            ' SaveNC holds CROSS, not a circuit count. It is restored after the power step, so the
            ' HH override below applies to this row count only.
            SaveNC = ARI.CROSS
            ARI.CalculationMadeInCrossFlow = False
            If ARI.FreoNum > 0 Then
                'Per i refrigeranti prendo esattamente il numero di circuiti
                'Se la pompa ritorna -1, vuol dire che non trova circuiti buoni neanche convenienti
                If ARI.CalcPower = -1 Then GoTo FineAriCalcolo
                ARI.NC = ARI.BestCircuit
                FreonTubeSideParms()
                CondenserPower()
                PrintInfoLine()
            Else
                If CLIEN("HH") Then
                    'Aggiunto controllo per non fare calcoli in contro corrente
                    ' se non espressamente richiesto dal cliente
                    If Val(ARI.Dati.CROSS) <= 0 Then
                        ' Pitch 25 with 24 tubes and 4 circuits gives 150, which forces cross
                        ' flow.
                        If ARI.TubePitch * ARI.NT / ARI.NC >= 150 Then
                            ARI.CROSS = -1
                            ARI.CalculationMadeInCrossFlow = True
                        End If
                    End If
                End If
                InternalCoeff()
                ARI.GlobalU = 1 / (ARI.FoulingFac + 1 / ARI.HfExternal + 1 / ARI.Hinternal)
                ARI.CalcPower = ARI.MaxPossibPower * ARI.GlobalU * (ARI.FoulingFac + 1 / ARI.HfExternal)
                CrossFlowPower()
                PrintInfoLine()
            End If
            If ARI.ExecAriCalc Then
                AriCalc()
                If ARI.PressedKey = 10 Then
                    LOCALSMsg()
                    ARI.ErMesg = "*" + ARI.ErMesg
                    Exit Sub
                End If
                ARI.CalcPower = ARI.NR / ARI.NrReq * ARI.ReqPowerKcalh
            End If
            ARI.CROSS = SaveNC
FineAriCalcolo:
            If ARI.Overall Then
                Call CalcWithOverallDim()
                If Left(ARI.ErMesg, 2) <> "OK" Then GoTo CalcOfVals
                ARI.ErMesg = "                              "
            End If
            If ARI.CalcPower > ARI.ReqPowerKcalh Then Exit Sub
        Next
    End Sub
End Module
