' Rates one water coil for the current selection inp(ActualPos) and publishes the results in
' shared module-level variables. COIL_CALC fills InData from that shared state, scales the
' capacity factor InData.FC through SafetyFactors, calls Faco, and reads OutData back into P, PSE,
' dpw, TU or QW, LeavingAirTemp and Condensed_water. Order matters: SafetyFactors changes an
' input, so it runs before Faco. DpwMultipliers changes an output, so it runs after Faco and
' before dpw is read. Both correction routines pick their factors from FanType, Fun, NR, the
' glycol index and the coil count, and multiply or divide them in cumulatively.
Option Compare Text

Module COILS_New_Coil_Main

    Public Sub COILS_Main()
    End Sub
    ''' <summary>
    ''' Scales InData.FC in place by empirical factors, each applied on top of the previous ones.
    ''' COIL_CALC calls it before Faco unless the command line contains &lt;SENZA-FC&gt;. Example,
    ''' generic branch with plain water, Fun = 1 and NR = 1: FC × 0.82 × 1.1 = FC × 0.902.
    ''' </summary>
    Private Sub SafetyFactors(ByVal GlycolConcIdx As Short)
        Dim FType As Short

        ' Il ritiro viene effettuato solo per i coil <> al fantype

        FType = inp(ActualPos).FanType
        ' Fan types 15 and 16 leave FC exactly as COIL_CALC built it.
        If FType = 15 Or FType = 16 Then Exit Sub
        ' The codes folded to 0 here and below all take the generic branch, together with any code
        ' that is already zero or negative.
        If FType = 17 Or FType = 18 Then FType = 0
        If FType = 7 Then FType = 0
        If FType = 14 Then FType = 0 ' incrementi a preventivo
        If FType = 21 Then FType = 0
        If FType = 4 Then FType = 0 ' VFWD
        If FType = 23 Then FType = 0 ' VAWD
        If FType = 24 Then FType = 0 ' PFWD
        If FType = 25 Then FType = 0 ' PAWD
        If FType = 19 Or FType = 20 Then FType = 0 ' Fancoils

        ' Only Livelli values 1 and 2 are tested in the branches, so any other coil count gets no
        ' coil-count factor.
        Dim Livelli As Short = inp(ActualPos).NumOfCoils

        ' While a series is under development, every fan type except 15 and 16 uses the generic
        ' factors.
        If Is_SERIES_UNDER_DEVELOPEMENT Then FType = 0
        If FType <= 0 Then
            '          SE ACQUA GLICOLATA 
            If GlycolConcIdx > 0 Then
                ' For Fun = 1 the glycol and plain-water factors are the same; the two cases
                ' differ only for Fun = 2 (0.74 against 0.94).
                If Fun = 1 Then
                    InData.FC = InData.FC * 0.82 ' factory check 
                    If NR = 1 Then InData.FC = InData.FC * 1.1
                ElseIf Fun = 2 Then
                    InData.FC = InData.FC * 0.74
                End If
                ' SE ACQUA SEMPLICE
            Else
                If Fun = 1 Then
                    InData.FC = InData.FC * 0.82 ' FACTORIY CHECK 
                    If NR = 1 Then InData.FC = InData.FC * 1.1
                ElseIf Fun = 2 Then
                    InData.FC = InData.FC * 0.94
                End If
            End If
        Else
            If FType = 12 Or FType = 25 Then
                ' With Fun = 1, one to three rows give 0.94 and more rows give 0.96; with any
                ' other Fun, only exactly three rows give 0.92.
                If Fun = 1 Then
                    If NR = 1 Then
                        InData.FC = InData.FC * 0.94
                    ElseIf NR = 2 Then
                        InData.FC = InData.FC * 0.94
                    ElseIf NR = 3 Then
                        InData.FC = InData.FC * 0.94
                    Else
                        InData.FC = InData.FC * 0.96
                    End If
                Else
                    If NR = 3 Then
                        InData.FC = InData.FC * 0.92
                    Else
                        InData.FC = InData.FC * 0.96
                    End If
                End If
                If GlycolConcIdx > 0 Then
                    If Fun = 1 Then
                        InData.FC = InData.FC * 0.97
                        ' For two coils this nearly cancels the glycol factor: 0.97 × 1.03 ≈
                        ' 0.9991.
                        If Livelli = 2 Then InData.FC = InData.FC * 1.03
                    Else
                        InData.FC = InData.FC * 0.94
                    End If
                End If
            ElseIf FType = 6 Or FType = 11 Then
                ' For this type, Fun values other than 1 get factors above 1 (1.02 or 1.05), so FC
                ' rises instead of falling.
                If Fun = 1 Then
                    If NR = 1 Then
                        InData.FC = InData.FC * 0.91 'FACTORY CHECK
                    Else
                        InData.FC = InData.FC * 0.8
                    End If
                Else
                    If NR = 3 Then
                        InData.FC = InData.FC * 1.02
                    Else
                        InData.FC = InData.FC * 1.05
                    End If
                End If
                If GlycolConcIdx > 0 Then
                    If Fun = 1 Then
                        InData.FC = InData.FC * 0.98
                    Else
                        InData.FC = InData.FC * 0.93
                    End If
                End If
            ElseIf FType = 2 Or FType = 8 Then
                ' Both row cases give 0.9, so for Fun = 1 the row count does not change the
                ' result; other Fun values get no row factor here.
                If Fun = 1 Then
                    If NR = 1 Then
                        InData.FC = InData.FC * 0.9
                    Else
                        InData.FC = InData.FC * 0.9
                    End If
                End If
                If GlycolConcIdx > 0 Then
                    If Fun = 2 Then
                        InData.FC = InData.FC * 0.9
                    Else
                        InData.FC = InData.FC * 0.9
                        ' Glycol with Fun other than 2 and two coils: 0.9 × 1.09 = 0.981 overall.
                        If Livelli = 2 Then InData.FC = InData.FC * 1.09
                    End If
                Else
                    ' With plain water only single-coil units are corrected; two-coil units keep
                    ' FC from the row factor alone.
                    If Livelli = 1 Then
                        If Fun = 2 Then
                            InData.FC = InData.FC * 0.97
                        Else
                            InData.FC = InData.FC * 0.92
                        End If
                    End If
                End If
            ElseIf FType = 3 Then
                If Fun = 1 Then
                    If NR = 1 Then
                        InData.FC = InData.FC * 0.9
                    Else
                        InData.FC = InData.FC * 0.86
                    End If
                Else
                    InData.FC = InData.FC * 0.94
                End If
                If GlycolConcIdx > 0 Then
                    If Fun = 2 Then
                        InData.FC = InData.FC * 0.92
                    Else
                        InData.FC = InData.FC * 0.93
                    End If
                End If
            ElseIf FType = 1 Or FType = 10 Then
                ' Fun other than 1 gets no row factor for these types, only the glycol factor
                ' below.
                If Fun = 1 Then
                    If NR = 1 Then
                        InData.FC = InData.FC * 0.9
                    Else
                        InData.FC = InData.FC * 0.8
                    End If
                End If
                If GlycolConcIdx > 0 Then
                    If Fun = 2 Then
                        InData.FC = InData.FC * 0.95
                    Else
                        InData.FC = InData.FC * 0.98
                    End If
                End If
            ElseIf FType = 5 Or FType = 13 Then
                ' Applied for every Fun value; with Fun = 2 the net factor is 1.01 / 1.05 ≈
                ' 0.9619.
                InData.FC = InData.FC / 1.05
                If Fun = 2 Then
                    InData.FC = InData.FC * 1.01
                End If
                If GlycolConcIdx > 0 Then
                    If Fun = 2 Then
                        InData.FC = InData.FC * 0.96
                    Else
                        InData.FC = InData.FC * 0.98
                    End If
                End If
            ElseIf FType = 4 Or FType = 9 Then
                ' Fun = 2 and Fun = 1 get separate factors; any other Fun value skips both.
                If Fun = 2 Then
                    InData.FC = InData.FC * 0.93
                End If
                If Fun = 1 Then
                    If NR = 1 Then
                        InData.FC = InData.FC * 0.91
                    Else
                        InData.FC = InData.FC * 0.83
                    End If
                End If
                If GlycolConcIdx > 0 Then
                    If Fun = 2 Then
                        InData.FC = InData.FC * 0.93 ' CON GLICOLE MINORE DI PRIMA 
                    Else
                        InData.FC = InData.FC * 0.97
                    End If
                Else
                    ' The extra 0.97 applies only to plain water, Fun = 1 and two coils.
                    If Livelli = 2 Then
                        If Fun = 1 Then
                            InData.FC = InData.FC * 0.97
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Corrects the engine's water pressure drop OutData.w after the calculation. It must run after
    ''' GARLAVIA and before w is copied to dpw. Dividing by a factor below 1 raises w: the generic
    ''' pure-water case with Fun = 1 gives w / 0.736 ≈ 1.359 × w.
    ''' </summary>
    Private Sub DpwMultipliers(ByVal GlycolConcIdx As Short)
        Dim FType As Short

        ' Uses the same fan-type folding as SafetyFactors, so both routines send a given code to
        ' the same branch; types 15 and 16 leave w untouched.
        FType = inp(ActualPos).FanType
        If FType = 15 Or FType = 16 Then Exit Sub
        If FType = 17 Or FType = 18 Then FType = 0
        If FType = 7 Then FType = 0
        If FType = 14 Then FType = 0 ' incrementi a preventivo
        If FType = 21 Then FType = 0
        If FType = 4 Then FType = 0
        If FType = 23 Then FType = 0 ' VAWD
        If FType = 24 Then FType = 0 ' PFWD
        If FType = 25 Then FType = 0 ' PAWD
        If FType = 19 Or FType = 20 Then FType = 0 ' Fancoils

        Dim Livelli As Short = inp(ActualPos).NumOfCoils

        If Is_SERIES_UNDER_DEVELOPEMENT Then FType = 0
        ' Fun = 2 divides by 0.69 (≈ × 1.449) with or without glycol.
        If FType <= 0 Then
            '                        SE ACQUA GLICOLATA 
            If GlycolConcIdx > 0 Then
                If Fun = 1 Then
                    OutData.w = OutData.w / 0.8 'Factory
                ElseIf Fun = 2 Then
                    OutData.w = OutData.w / 0.69
                End If
                ' Se acqua pura
            Else
                If Fun = 1 Then
                    OutData.w = OutData.w / 0.736
                ElseIf Fun = 2 Then
                    OutData.w = OutData.w / 0.69
                End If
            End If
        Else
            If FType = 6 Or FType = 11 Then
                If Fun = 2 Then
                    ' The two divisions combine to w / 0.675 ≈ 1.481 × w.
                    OutData.w = OutData.w / 0.75 / 0.9 ' FACTORY CHECK 1/0.9 done to bring factory check closer to computed values (at 7 ranges)
                End If
                If Fun = 1 Then
                    ' Combined w / 0.8025 ≈ 1.246 × w; two coils add a further / 0.85, for a total
                    ' of about 1.466 × w.
                    OutData.w = OutData.w / 0.75 / 1.07 ' Factory Check
                    If Livelli = 2 Then
                        OutData.w = OutData.w / 0.85
                    End If
                End If
                If GlycolConcIdx > 0 Then
                    If Fun = 1 Then
                        ' Glycol, Fun = 1, single coil: / 1.06 / 0.76 on top of the earlier
                        ' factors.
                        OutData.w = OutData.w / 1.06
                        If Livelli = 1 Then
                            OutData.w = OutData.w / 0.76
                        End If
                    End If
                Else
'API   The Condensed Water Error Minimization Factors are calculated
'      as the ratio between table results divided by the Condensed Water
'      at the Factory Check Conditions.
'      At the worst the Factory Check result will be achieved when
'      Table and Condensed Water At Factory Check are equal. In those
'      Conditions these factors will be equal to 1
                    If Livelli = 1 Then
                        If Fun = 1 Then
                            ' Dividing by 0.8684 raises w by about 15 %, while the two-coil factor
                            ' 1.0038 lowers it slightly.
                            OutData.w = OutData.w / 0.8684 'Factory Check Defined from 1 Coil
                        End If
                    Else
                        If Fun = 1 Then
                            OutData.w = OutData.w / 1.0038
                        End If
                    End If
                End If
            ElseIf FType = 1 Or FType = 10 Then
                ' The × 1.45 is applied for Fun 1 and 2 alike; any other Fun value skips it.
                If Fun = 2 Then
                    OutData.w = OutData.w * 1.45 'Era *1.17 e poi *1.36
                End If
                If Fun = 1 Then
                    OutData.w = OutData.w * 1.45
                End If
                If GlycolConcIdx > 0 Then
                    If Fun = 2 Then
                        OutData.w = OutData.w / 0.98
                    End If
                    If Fun = 1 Then
                        OutData.w = OutData.w / 0.94 ' Factory Check Piccolo banco
                        ' Glycol, Fun = 1, two coils: w × 1.45 / 0.94 / 1.14 ≈ 1.353 × w.
                        If Livelli = 2 Then
                            OutData.w = OutData.w / 1.14 ' Fattore di Mark-up forzato
                        End If
                    End If
                Else
                    If Fun = 2 Then
                        OutData.w = OutData.w / 0.98
                    End If
                    If Fun = 1 Then
                        OutData.w = OutData.w / 1.01
                    End If
                    ' The two-coil factors come on top of the single-coil ones just applied for
                    ' the same Fun value.
                    If Livelli = 2 Then
                        If Fun = 2 Then
                            OutData.w = OutData.w / 0.994
                        End If
                        If Fun = 1 Then
                            OutData.w = OutData.w / 1.029 'I must remove More acwuate  Mark-Up Factor of 1.29 Because if is used the datrician is wrong respect factory check, if not used factory check value is very close
                        End If
                    End If
                End If
            ElseIf FType = 3 Then
                ' The Fun = 1 path then takes one more division, by 0.82 with glycol or 0.9 with
                ' plain water.
                If Fun = 2 Then
                    OutData.w = OutData.w / 0.69
                End If
                If Fun = 1 Then
                    OutData.w = OutData.w / 0.81 ' Convenzionale Factory Check
                End If
                If GlycolConcIdx > 0 Then
                    If Fun = 1 Then
                        OutData.w = OutData.w / 0.82
                    End If
                Else
                    If Fun = 1 Then
                        OutData.w = OutData.w / 0.9
                    End If
                End If
            ElseIf FType = 2 Or FType = 8 Then
                ' Unconditional for these types, whatever Fun, NR or fluid; every later factor
                ' multiplies onto w / 0.66.
                OutData.w = OutData.w / 0.66
                If Fun = 1 Then
                    ' NR = 1 and NR above 1 are tested separately, so an NR between 0 and 1 gets
                    ' neither factor.
                    If NR = 1 Then
                        OutData.w = OutData.w / 1.07 ' Convenzionale Factory Check
                    End If
                    If NR > 1 Then
                        OutData.w = OutData.w / 1.15 ' Convenzionale Factory Check
                    End If
                End If
                If GlycolConcIdx > 0 Then
                    If Fun = 2 Then
                        OutData.w = OutData.w / 1.05
                    Else
                        OutData.w = OutData.w / 0.88
                        If Livelli = 2 Then
                            OutData.w = OutData.w / 1.15
                        End If
                    End If
                Else
                    ' Plain water with two coils takes no further factor.
                    If Livelli = 2 Then
                    Else
                        ' Plain water, single coil, Fun = 1, NR = 1: w / 0.66 / 1.07 / 1.03 /
                        ' 0.9155 ≈ 1.498 × w.
                        OutData.w = OutData.w / 1.03   ' fattore moltiplicativo
                        If Fun = 1 Then
                            OutData.w = OutData.w / 0.9155
                        End If
                    End If
                End If
            ElseIf FType = 5 Or FType = 13 Then
                If GlycolConcIdx > 0 Then
                    ' With glycol the × 1.1 applies for every Fun; with plain water only Fun = 2
                    ' gets it.
                    OutData.w = OutData.w * 1.1
                    If Fun = 1 Then
                        OutData.w = OutData.w / 0.905
                        If Livelli = 2 Then
                            OutData.w = OutData.w / 1.15
                        End If
                    End If
                Else
                    If Fun = 2 Then
                        OutData.w = OutData.w * 1.1
                    ElseIf Fun = 1 Then
                        '  For Second Coils of double  Coil Units
                        If Livelli = 2 Then
                            ' The one-coil and two-coil divisors differ only slightly: about ×
                            ' 1.1167 against × 1.1138.
                            OutData.w = OutData.w / 0.897855
                        Else
                            OutData.w = OutData.w / 0.8955
                        End If
                    End If
                End If
            ElseIf FType = 4 Or FType = 9 Then ' BANCO 44*115  FACTORY CHECK    ' COLLETTORI 1/0.91 gia' eseguiti prima
                If Fun = 2 Then
                    ' Fun = 2 gives w / 0.6825 ≈ 1.465 × w, and Fun = 1 gives w / 0.819 ≈ 1.221 ×
                    ' w.
                    OutData.w = OutData.w / 0.75 / 0.91
                End If
                If Fun = 1 Then
                    OutData.w = OutData.w / 0.9 / 0.91
                End If
                If Fun = 1 Then
                    If Livelli = 2 Then OutData.w = OutData.w / 0.86
                End If
                If GlycolConcIdx > 0 Then
                    If Fun = 1 Then
                        OutData.w = OutData.w / 0.82
                        If Livelli = 2 Then
                            ' Glycol, Fun = 1, two coils: the earlier / 0.86 and these / 0.82 /
                            ' 1.29 all stack.
                            OutData.w = OutData.w / 1.29
                        End If
                    End If
                Else
                    If Livelli = 2 Then
                        If Fun = 1 Then
                            OutData.w = OutData.w / 1.032 ' garantisce che I min  quadrati degli errori  per 2006_01 siano minimi
                        End If
                    Else
                        If Fun = 1 Then
                            OutData.w = OutData.w / 0.8643671
                        End If
                    End If
                End If
            ElseIf FType = 12 Or FType = 25 Then
                ' Fun = 1 with a single coil gets no row-independent factor here; it is corrected
                ' only in the plain-water branch below.
                If Fun = 2 Then
                    OutData.w = OutData.w / 0.89
                Else
                    If Livelli = 2 Then
                        OutData.w = OutData.w / 0.88
                    End If
                End If
                If GlycolConcIdx > 0 Then
                    If Fun = 1 Then
                        OutData.w = OutData.w / 0.834 'Fattore moltiplicativo di mark-up
                        If Livelli = 2 Then
                            OutData.w = OutData.w / 1.26
                        End If
                    Else
                        OutData.w = OutData.w / 1.04
                    End If
                Else
                    If Livelli = 1 Then
                        If Fun = 1 Then
                            OutData.w = OutData.w / 0.87525
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Performs the whole rating: it builds InData from shared state, calls Faco, and on success
    ''' writes P, dpw, LeavingAirTemp and Condensed_water plus TU or QW, and also PSE when Fun = 2.
    ''' On any failure P and PSE are 0 and OutData.er holds the reason. The glycol index chooses
    ''' both the fluid passed to Faco and the correction branches.
    ''' </summary>
    Public Sub COIL_CALC(ByRef Local_GlycolConcIdx As Short)

        Dim AirHumRel As Single

        ARI.Initialize()

        Dim FTYPE As Short
        Dim Local_Level1 As Short
        Dim RIPETITORE As Short
        Dim Perc_Tubi_Reali As Single

        FTYPE = inp(ActualPos).FanType
        Local_Level1 = inp(ActualPos).NumOfCoils

        ' From here on a runtime error stops the routine. OutData.er carries the error text and
        ' P and PSE end at 0.
        On Error GoTo COIL_CALC_Err
        'GARLAVIA CHECK
        If Fun = 1 Then ' Utilizzato per trattare I coil di raffreddamento e quelli di riscaldamento
            ' With Fun = 1 the relative humidity passed on is 0, which also makes the humidity
            ' ratio HAIR below 0.
            AirHumRel = 0
        Else
            AirHumRel = inp(ActualPos).UR1
        End If
        InData.NCI = NC
        ' A fractional row count is rounded up and the missing part counted as skipped tubes.
        ' Example: NR = 3.5 and NT = 10 give NRI 4 and RIPETITORE = 0.5 × 10 = 5 tubes.
        InData.NRI = Int(NR)
        Perc_Tubi_Reali = NR - InData.NRI
        RIPETITORE = 0
        If Perc_Tubi_Reali > 0 Then
            InData.NRI = InData.NRI + 1
            RIPETITORE = Perc_Tubi_Reali * NT
        End If
        ' Also catches a negative NR. The routine stops before Faco, with P and PSE at 0.
        If InData.NRI <= 0 Then  'NR=0
            OutData.er = "NR=0"
            P = PR * 0.001
            P = 0
            PSE = 0
            Exit Sub
        End If

        InData.CROSS = 0
        If CalcH2O_Batt_ec = 2 Then
            InData.CROSS = -1 ' PIANI SFALSATI PER VERIFICA COLLETTORI
        End If

        InData.FixedCOILGEOM = 0
        ' Codes 13 and 14 share fixed geometry 13 but differ in tube material and tube thickness;
        ' every other code uses the default materials and IBI = 25 × NT.
        If CalcH2OOttim = 5 Then InData.FixedCOILGEOM = 11
        If CalcH2OOttim = 8 Then InData.FixedCOILGEOM = 12
        If CalcH2OOttim = 13 Then InData.FixedCOILGEOM = 13
        If CalcH2OOttim = 14 Then InData.FixedCOILGEOM = 13
        If CalcH2OOttim = 13 Then
            InData.TubeMaterial = 1
            InData.TUBETHICK = 0.75
            InData.FINTHICK = 0.12
            InData.FinMaterial = 1
            InData.IBI = 54 * NT
        Else
            If CalcH2OOttim = 14 Then
                InData.TubeMaterial = 5
                InData.TUBETHICK = 1
                InData.FINTHICK = 0.12
                InData.FinMaterial = 1
                InData.IBI = 54 * NT
            Else
                InData.TubeMaterial = 1
                InData.TUBETHICK = 0.3
                InData.FINTHICK = 0.1
                InData.FinMaterial = 1
                InData.IBI = 25 * NT
            End If
        End If
        InData.FixedFINSPACING = PassoAlette
        InData.IA = Lpacco
        InData.Val1 = 0
        InData.PRI = 0
        ' AirFlow and QW are given per hour, and the engine takes them per second.
        InData.QAI = AirFlow / 3600
        InData.VAI = 0
        InData.t1 = TS
        InData.UR = AirHumRel
        InData.WB = 0
        InData.t2i = 0
        InData.U2I = 0
        InData.TE = TE
        InData.QWI = 0
        InData.TU = 0
        ' With IsWaterTemp set (and AutoWaterFlow not set), the leaving water temperature is given
        ' and QWI stays 0, so the flow is read back from OutData.QW at the end. The other modes
        ' give a flow and leave TU at 0.
        If AutoWaterFlow Then
            InData.QWI = QW / 3600  'Sono Portate Per Heat Piccolo Sviluppo Rispetto Alla Portata E Alla Temperatura Aria Accettabile
        Else
            If IsWaterTemp Then
                InData.TU = TU
            Else
                If IsWaterDrop Then
                    InData.QWI = QW / 3600 'Portata Dipendente Solo Dalla Temperatura di Acqua in Entrata
                Else
                    InData.QWI = QW / 3600  'Portata Idrica Fissata dall' Utente
                End If
            End If
        End If

        ' Adds the skipped tubes and the partial-row tubes from the rounding above.
        InData.MissingTubes = TubiSaltati + RIPETITORE
        ' FC starts as the reciprocal of the safety factor: FattSicu = 1.1 gives about 0.909.
        InData.FC = 1 / FattSicu

        'GARLAVIA CHECK
        If CalcH2OApplicazione = 0 Then
            InData.FC = InData.FC * 1.05
        End If
        ' Caso B1: righe aggiunte per ottimizzare calcoli coils combinati
        If Perc_Tubi_Reali > 0 Then
            ' Compensates for the rounded-up row count: NR = 3.5 gives FC × 4 / 3.5 ≈ 1.143.
            InData.FC = InData.FC * (InData.NRI / NR)
        End If

        If TubiSaltati > 0 Then
            ' Uses only TubiSaltati, not the partial-row tubes. Example: NRI 4, NT 10 and 4
            ' skipped tubes give (36 / 40)^0.1 ≈ 0.9895.
            InData.FC = InData.FC * Math.Pow(((InData.NRI * NT - TubiSaltati) / (InData.NRI * NT)), 0.1)
        End If
        ' The test ignores case, and any match position counts as true.
        If InStr(Command, "<SENZA-FC>", CompareMethod.Text) Then
        Else
            SafetyFactors(Local_GlycolConcIdx)
        End If

        InData.DWI = 0
        InData.LungEquiv = LungEquiv
        InData.FunctionType = 1 ' indica calcolo proprieta' dell' aria secca
        InData.FluidNum = 0
        Dim GlycolInxPlus As Short = Local_GlycolConcIdx

        ' Indices above 9 map to FluidNum 2 with concentration idx × 5 − 40 (10 → 10, 12 → 20).
        ' Indices 1 to 9 map to FluidNum 1 with idx × 5 + 5 (1 → 10, 9 → 50). Zero or negative
        ' keeps the dry-air settings.
        If GlycolInxPlus > 9 Then
            InData.FluidNum = 2 ' indica acqua glicolata
            InData.FunctionType = 2 ' indica calcolo proprieta' acqua glicolata
            InData.GLYCOLCONC = GlycolInxPlus * 5 - 40
        ElseIf GlycolInxPlus > 0 Then
            InData.FluidNum = 1
            InData.FunctionType = 2 ' indica calcolo proprieta' del liquido
            InData.GLYCOLCONC = GlycolInxPlus * 5 + 5
        End If

        InData.Overall = 0
        InData.KI = 0.5
        InData.CPI = 4.18
        InData.VLI = 1
        InData.gl = 1
        InData.ConnDiam = 0
        Dim jpw As Single
        Dim JP02c As Single
        Dim jpwvp1 As Single
        Dim VAPEUR As Single
        Dim HAIR As Single

        VAPEUR = VaporPress(TS)
        jpwvp1 = 0.6219779
        jpw = 1 / VAPEUR
        JP02c = AirHumRel / 100
        ' Humidity ratio from the relative humidity fraction JP02c and the reciprocal vapour
        ' pressure jpw. It is 0 whenever AirHumRel is 0.
        HAIR = (JP02c * jpwvp1) / (jpw - JP02c)

        ' Example: TS = 20 with HAIR = 0 gives 352.8 / 293 ≈ 1.204.
        InData.AirDens = 352.8 / (273 + TS) * (1 - HAIR)

        InData.HeaderSizeIdx = 0
        InData.Flang = 0
        InData.CFlang = 0
        InData.PosizVap = 0
        InData.CollMat = 0
        InData.ARI410 = 1
        InData.FrameMat = 0
        InData.Quality = 0
        InData.TOLER = 0
        InData.OWNER = "GARLAVIA"

        OutData.er = ""
        OutData.Info1 = ""
        ARI.PERM.User = "GARLAVIA"
        ' Faco reads InData and fills OutData. Everything after this line depends on OutData.er.
        Faco(InData, OutData)
        ' Text starting with "WARNING", in any case, counts as success. Any other error leaves
        ' dpw, TU, QW and the air outputs at their previous values.
        If UCase$(Left$(OutData.er, 7)) = "WARNING" Then
        ElseIf OutData.er <> "" Then
            P = PR * 0.001
            P = 0
            PSE = 0
            Exit Sub
        End If
        ' PSE is written only for Fun = 2; for any other Fun it keeps its value from an earlier
        ' call.
        P = OutData.P * 860
        If Fun = 2 Then
            PSE = OutData.P * 860 * OutData.RC
        End If

        ' Must run after Faco, so the correction applies to the computed w before it becomes dpw.
        DpwMultipliers(Local_GlycolConcIdx)
        dpw = OutData.w

        ' The extra 2 is added before the division: w = 98.1 gives (98.1 + 2) / 9.81 ≈ 10.2.
        If Utils.IS_CFF_ECM() Then
            dpw = dpw + 2
        End If
        dpw = dpw / 9.81

        ' TU is taken from InData.TU, not OutData; the IsWaterTemp case instead reads the computed
        ' flow back, converted to per hour.
        If AutoWaterFlow Then
            TU = InData.TU
        Else

            If IsWaterTemp Then
                Dim scarto As Single
                scarto = InData.TU
                QW = OutData.QW * 3600
            Else
                If IsWaterDrop Then
                    TU = InData.TU
                Else
                    TU = InData.TU
                End If
            End If
        End If

        LeavingAirTemp = OutData.t2
        ' Read from ARI after Faco and reduced by a fixed 1.1.
        Condensed_water = ARI.Condensed_water / 1.1 ' Condensed Water (g/h)
        Exit Sub

COIL_CALC_Err:
        ' Only P and PSE are reset here; dpw, TU, QW and the other outputs keep whatever they held
        ' when the error occurred.
        OutData.er = Err.Description
        P = 0
        PSE = 0

    End Sub

End Module
