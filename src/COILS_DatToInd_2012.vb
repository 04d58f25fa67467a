Option Compare Text
Module COILS_DatToInd_2012
    ''' <summary>
    ''' Fills InData from ARI.Dati; OutData is not touched here. The defaults are set before the
    ''' option bits are read, so a clear bit leaves its default in place.
    ''' </summary>
    Public Sub DatiToIndata(ByRef InData As COILS_Module1_2012.CoilInputData, ByRef OutData As COILS_Module1_2012.CoilOutputData)
        'Copia i dati di input dall'Array locale a DATI all'area globale di input 

        ARI.UNITS = 1                      ' forza sistema metrico

        GetTubFinCodes()   'cod.materiali tubi e alette

        InData.ARI410 = 0             '   opzioni ARI4.1.06.7

        InData.HeaderSizeIdx = 0
        InData.CollMat = 1   'default the CollMat to copper
        InData.Flang = 1        '   solo manicotto
        InData.CFlang = 1       '   calcolo ARI410 standard
        InData.FrameMat = 0     '   ARI default to 1145 per alette in alluminio
        InData.Quality = 0      '   no factors

        ' Each option field packs its flags into the character code of its first character. A
        ' nonzero And with a flag's code counts as set.
        Dim ConstrOpt As Short = Asc(ARI.Dati.ConstrOpt)
        Dim ConstrOpt1 As Short = Asc(ARI.Dati.ConstrOpt1)
        ' If both ARI bits are set, the with-factors choice wins because it is tested first.
        If ConstrOpt1 And Asc(ARI.COpt.ARIWithFactors) Then
            InData.ARI410 = 1
        ElseIf ConstrOpt1 And Asc(ARI.COpt.ARIWithoutFactors) Then
            InData.ARI410 = 2
        End If

        '   HEADER_SIZE_INDEX
        If ConstrOpt And Asc(ARI.COpt.CollSizeByVel) Then InData.HeaderSizeIdx = 1

        '   collector material
        If ConstrOpt And Asc(ARI.COpt.CollMatCu) Then InData.CollMat = 2

        '   flanges
        If ConstrOpt And Asc(ARI.COpt.WithFlanges) Then InData.Flang = 2
        ' Victaulic is tested after the flange bit, so it overrides Flang = 2.
        If ConstrOpt1 And Asc(ARI.COpt.Victaulic) Then InData.Flang = 3
        If ConstrOpt And Asc(ARI.COpt.WithCFlanges) Then InData.CFlang = 2

        '   frame material
        If ConstrOpt And Asc(ARI.COpt.Frame304) Then
            ' Only the first frame flag in the tested order is used: 304, then 316, then
            ' aluminium, then copper.
            InData.FrameMat = 1
        ElseIf ConstrOpt And Asc(ARI.COpt.Frame316) Then
            InData.FrameMat = 2
        ElseIf ConstrOpt And Asc(ARI.COpt.FrameAlu) Then
            InData.FrameMat = 3
        ElseIf ConstrOpt And Asc(ARI.COpt.FrameCopper) Then
            InData.FrameMat = 4
        End If

        '   quality
        If ConstrOpt1 And Asc(ARI.COpt.QualityStep1) Then
            InData.Quality = 1
        ElseIf ConstrOpt1 And Asc(ARI.COpt.QualityStep2) Then
            InData.Quality = 2
        End If

        ConstrOpt = Asc(ARI.Dati.ConstrOpt1) And &H70

        'VAL1
        InData.Val1 = 0
        ' The two options add as decimal digits. Both set gives 110, and only the eliminator frame
        ' gives 10.
        If (ARI.Dati.OPTIONS And ARI.COpt.HHbacinella316) <> 0 Then
            InData.Val1 += 100.0F             'opzione della backinella in acciaio inox 316 anche per le bande
        End If
        If (ARI.Dati.OPTIONS And ARI.COpt.HHEliminatorFrameFor) <> 0 Then
            InData.Val1 += 10.0F
        End If

        '   materiali tubi

        'inserito codici 30 = acciaio ramato, 50 = Titanio 
        InData.FixedCOILGEOM = Asc(ARI.Dati.Geometria) - Asc("0")
        InData.TubeMaterial = DecP(ARI.Dati.MatTubi)
        InData.TUBETHICK = DecP(ARI.Dati.SpessTub)

        InData.FinMaterial = DecP(ARI.Dati.MatAlet)
        InData.FINTHICK = DecP(ARI.Dati.SpessAle)
        ' The "-1" and F-prefix cases are checked before the numeric parse. ".001" is matched as
        ' text after the parse, so "0.001" does not give -1.
        If (Trim(ARI.Dati.PA) = "-1") Then 'CAMBIO PER SEQUENZA ALETTE
            InData.FixedFINSPACING = -2
        ElseIf (UCase(Left(ARI.Dati.PA, 1))) = "F" Then            'i codici F1 F2 F3 nascono solo come interfaccia per VENTFANS
            InData.FixedFINSPACING = 0
        Else
            InData.FixedFINSPACING = DecP(ARI.Dati.PA)
            If ARI.Dati.PA = ".001" Then InData.FixedFINSPACING = -1 'sequenza alette 1.0 per VENTHACCP 
        End If

        '   air side geometry
        InData.IA = DecP(ARI.Dati.a)
        InData.IBI = DecP(ARI.Dati.b)
        InData.PRI = DecP(ARI.Dati.KCALH)
        InData.QAI = DecP(ARI.Dati.m3h)
        InData.AirDens = DecP(ARI.Dati.KGM3)
        InData.VAI = DecP(ARI.Dati.VA)

        '   water side stuff
        InData.t1 = DecP(ARI.Dati.t1)
        InData.t2i = DecP(ARI.Dati.t2)
        InData.QWI = DecP(ARI.Dati.litrih)

        InData.TE = DecP(ARI.Dati.TE)   '       operating temperatures
        InData.TU = DecP(ARI.Dati.TU)

        InData.NCI = DecP(ARI.Dati.NCI)
        InData.NcGas = DecP(ARI.Dati.NcGas)
        InData.ConnDiam = 0       'code for ARI name of connection (12,0)

        InData.NRI = DecP(ARI.Dati.NR)

        InData.FC = DecP(ARI.Dati.FC)

        InData.DWI = DecP(ARI.Dati.DpwMax)
        InData.CHANGE = 0       '           always in metric units

        InData.PriceFactorP40 = DecP(ARI.Dati.CoeffPrezzo)  'ATTENZIONE inutile calcola ARI

        '   PHASE and CONDENSING:
        InData.FluidNum = Asc(ARI.Dati.FluidoInt) - Asc("0")       '   per a clima e frig   1=WAT 2=SDA 3=GLY 4=REF

        'USCITA TEMPERATURE AL VARIARE DEL FLUIDO   
        InData.GLYCOLTEMP = DecP(ARI.Dati.TMED)               '   for WATER only
        InData.GLYCOLCONC = DecP(ARI.Dati.Perc)               '   for WATER only

        InData.KI = DecP(ARI.Dati.conducib)
        InData.CPI = DecP(ARI.Dati.calSpec)
        InData.VLI = DecP(ARI.Dati.viscos)
        InData.gl = DecP(ARI.Dati.PesoSpec)

        '   psicrometria
        InData.UR = DecP(ARI.Dati.UR1)
        InData.WB = DecP(ARI.Dati.TBU1)
        InData.U2I = DecP(ARI.Dati.UR2)

        ' Option Compare Text makes this test match "o" as well as "O".
        If (ARI.Dati.OverallFinned = "O") Then
            InData.Overall = 1
        Else
            InData.Overall = 0
        End If

        InData.PosizVap = DecP(ARI.Dati.PosizVap)
        InData.TOLER = DecP(ARI.Dati.TOLER)
        InData.OWNER = "GARLAVIA"

        ' The 1.225 kg/m3 default must be in place before the next line divides by it. For
        ' example, 12250 kg/h then gives QAI 10000 m3/h. The conversion runs only when QAI is 0.
        If InData.AirDens = 0 Then InData.AirDens = 1.225!
        If InData.QAI = 0 Then InData.QAI = DecP(ARI.Dati.kgh) / InData.AirDens

        ' FluidNum is the digit of FluidoInt, so "4" gives 4. Any value outside 1 to 4 falls to
        ' Case Else as winter mode. There 5 and 6 both become 1, and higher codes drop by 5, so 7
        ' gives 2.
        Select Case InData.FluidNum
            Case 1
                InData.FunctionType = 1       'summer air conditioning
            Case 2
                InData.FunctionType = 5       'muntauer
            Case 3                      'Cooling with a HeatSink too cold
                InData.FunctionType = 3
                'ATTENTO!!!    radiative cooling requires TE and TU = theat_sink_temp, tliq
                InData.TE = DecP(ARI.Dati.trtv)
                InData.TU = DecP(ARI.Dati.TliqTsurr)
            Case 4
                'ATTENTO!!!    refrigerante:  requires TE and TU = Dew and liquid temp
                InData.FunctionType = 4
                InData.TE = DecP(ARI.Dati.trtv)
                InData.TU = DecP(ARI.Dati.TliqTsurr)
                ' From here on, FluidNum holds the refrigerant number instead of the fluid digit.
                InData.FluidNum = DecP(ARI.Dati.numRefrig)

                'NUOVO REFRIG-------------------------------------------------------------
                If InData.FluidNum = 15 Then
                    ' Code 15 takes the refrigerant from the character code of NewRefr and
                    ' translates it to the older numbering. Codes not listed pass through
                    ' unchanged.
                    ARI.NewRefNum = Asc(ARI.Dati.NewRefr)
                    Dim RefCode As Short = ARI.NewRefNum
                    Select Case RefCode
                        Case ARI.FreoCod.R12
                            RefCode = ARI.FreoCodOld.R12
                        Case ARI.FreoCod.R22
                            RefCode = ARI.FreoCodOld.R22
                        Case ARI.FreoCod.R502
                            RefCode = ARI.FreoCodOld.R502
                        Case ARI.FreoCod.R134a
                            RefCode = ARI.FreoCodOld.R134a
                        Case ARI.FreoCod.Ammonia
                            RefCode = ARI.FreoCodOld.NH3
                        Case ARI.FreoCod.R407C
                            RefCode = ARI.FreoCodOld.R407C
                        Case ARI.FreoCod.R404A
                            RefCode = ARI.FreoCodOld.R404A
                        Case ARI.FreoCod.R124
                            RefCode = ARI.FreoCodOld.R124
                        Case ARI.FreoCod.R507
                            RefCode = ARI.FreoCodOld.R507
                        Case ARI.FreoCod.R410A
                            RefCode = ARI.FreoCodOld.R410A
                        Case ARI.FreoCod.Steam
                            RefCode = ARI.FreoCodOld.R718
                        Case ARI.FreoCod.R402A
                            RefCode = ARI.FreoCodOld.R402A
                        Case ARI.FreoCod.R227
                            RefCode = ARI.FreoCodOld.R227
                        Case ARI.FreoCod.R23
                            RefCode = ARI.FreoCodOld.R23
                    End Select
                    InData.FluidNum = RefCode
                End If
                '------------------------------------------------------------------------------

                InData.Val2 = 0
                ' Bit 1 of OPTIONS sets Val2 only on the refrigerant path.
                If (ARI.Dati.OPTIONS And 1) > 0 Then
                    InData.Val2 = 1
                End If

            Case Else   '                   'winter air conditioning
                InData.FunctionType = 2
                If InData.FluidNum = 5 Then
                    InData.FluidNum = 1
                Else
                    InData.FluidNum -= 5
                End If
        End Select

        'check e correggi il reference dew point per le adiabatiche
        If (ARI.TwinCoil <> 0) AndAlso (Left(ARI.Dati.J1, 1) = "=") Then
            ' This runs last, so for twin coils it overrides PRI read from KCALH. For example, a
            ' J1 of "=12.5" gives PRI -12.5.
            InData.PRI = -DecP(Mid(ARI.Dati.J1, 2))
        End If

    End Sub

End Module
