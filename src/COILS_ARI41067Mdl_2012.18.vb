Option Compare Text

Imports PELNEDOR.COILS_AriDataTyp_2012

Partial Module COILS_ARI41067Mdl_2012

#Region "   Calcoli Batterie  "
    ''' <summary>
    ''' Fixed-length record. Changing field order, types or string sizes changes the record layout.
    ''' </summary>
    Public Structure CalcoliBatterie
        Dim NR As Short                                 'Numero di ranghi
        Dim NT As Short                                 'Numero di tubi per fila
        Dim LA As Short
        Dim PA As Single
        Dim NC As Short                                 'Numero di circuiti ( se < o = 0 non e' ancora calcolato )
        Dim NSEZ As Short                               'Numero sezioni
        <VBFixedString(8)> Dim geom As String           'geometria che si sta' calcolando (o calcolata)
        <VBFixedString(2)> Dim funz As String           'funzionamento : solo scaldante per ora
        <VBFixedString(8)> Dim MatTubi As String        'Materiale dei tubi
        <VBFixedString(8)> Dim MatAlette As String      'Materiale delle alette
        Dim NumeroCalcolo As Short                      'Identifica univocamente il calcolo
        Dim TE As Single                                'Temp Inl Aria
        Dim TU As Single                                'Temp Inl Acqua
        Dim VW As Single                                'Velocita' Acqua
        Dim dpw As Single                               'Perdita di carico Acqua
        Dim t1 As Single                                'Temp Outl Acqua
        Dim t2 As Single                                'Temp Outl Aria
        Dim VA As Single                                'Velocita' Aria
        Dim DPA As Single                               'Perdita di carico Aria
        Dim free2 As Short
        Dim b As Short
        Dim P As Single
        <VBFixedString(18)> Dim Cliente As String       'Rag. Soc.
        <VBFixedString(16)> Dim riferim As String       'Riferimento tecnico
        Dim ARI As Short                                'Flag di calcolo ARI in corso
        Dim UR2R As Single                              'Umidita' relativa d'uscita richiesta per calcolo
        Dim Price As Single
        <VBFixedString(50)> Dim COILMODEL As String
        Dim QW As Single                        'Potenzialita' Termica
        Dim CapilDiamIn As Single               'Diam.capill in pollici  (con 3 decimali)
        Dim CapilDiamOut As Single              'Diam.capill in mm.X100
        Dim CapilLeng As Short                  'Lung.capillare in cm
        Dim CoilFTA As Short
        Dim CoilFTB As Short
        Dim FrameDepth As Short
        Dim NrReq As Single                     'Numero di Nr richiesto
        Dim CoilWeight As Single                'Peso netto in chilogrammi
        Dim Volint As Single                    'Volume Interno al coil Litri
        Dim SpessTub As Single                  'Spessore Tubi espresso in mm.X100
        Dim SpessAle As Single                  'Spessore Alette espresso in mm.X100
        <VBFixedString(6)> Dim InletConnection As String
        <VBFixedString(6)> Dim OutConnection As String
        Dim Superf As Single                    'Superficie  m2
        <VBFixedString(24)> Dim FREE As String
    End Structure
#End Region
#Region "   Correzioni Varie  "
    ''' <summary>
    ''' Each array holds 9 elements (0..8). Initialize must run before use, and its ReDim sizes must
    ''' match the attributes.
    ''' </summary>
    Public Structure ExtraPrzVals
        <VBFixedArray(8)> Dim CostoLAM() As Single
        Dim SfridTelai As Single
        <VBFixedArray(8)> Dim ColleCOSTFE() As Single
        <VBFixedArray(8)> Dim ColleCOSTCU() As Single
        <VBFixedArray(8)> Dim FLANGUNI() As Single
        <VBFixedArray(8)> Dim CUFILETT() As Single
        <VBFixedArray(8)> Dim CUCARTELL() As Single
        <VBFixedArray(8)> Dim SALDFLANG() As Single
        Dim COSTMI As Single
        Dim ColleSFRIDO As Single
        <VBFixedArray(8)> Dim ColleSPESSFE() As Single
        <VBFixedArray(8)> Dim ColleSPESSCU() As Single
        Public Sub Initialize()
            ReDim CostoLAM(8)
            ReDim ColleCOSTFE(8)
            ReDim ColleCOSTCU(8)
            ReDim FLANGUNI(8)
            ReDim CUFILETT(8)
            ReDim CUCARTELL(8)
            ReDim SALDFLANG(8)
            ReDim ColleSPESSFE(8)
            ReDim ColleSPESSCU(8)
        End Sub
    End Structure
#End Region
#Region "Refr62"
    ''' <summary>
    ''' Text record of 96 characters: 5 for temperature plus 13 fields of 7.
    ''' </summary>
    Public Structure RefrData
        '   Record for each refrigerant LIQUID/GAS TEMP
        <VBFixedString(5)> Dim TEMP As String            'LIQUID/GAS TEMP
        <VBFixedString(7)> Dim LPRESS As String          'PRESSIONE LIQUIDO
        <VBFixedString(7)> Dim vpress As String         'PRESSIONE VAPORE
        <VBFixedString(7)> Dim LDENSI As String         '   DENSITA' LIQUIDO
        <VBFixedString(7)> Dim VDENSI As String         '   DENSITA' VAPORE
        <VBFixedString(7)> Dim ENTALL As String         '   ENTALPIA LIQUIDO
        <VBFixedString(7)> Dim ENTALv As String         '   ENTALPIA VAPORE
        <VBFixedString(7)> Dim ENTROP As String         '   ENTROPIA VAPORE SURRISCALDATO
        <VBFixedString(7)> Dim LVISCO As String         '   VISCOSITA DI LIQUIDO
        <VBFixedString(7)> Dim VVISCO As String         '   VISCOSITA DI VAPORE
        <VBFixedString(7)> Dim LCONDUC As String        '   CONDUCIBILITA' DI LIQUIDO
        <VBFixedString(7)> Dim LIQUIDCP As String       '   Calore specifico Liquido Kcal/(kgK)
        <VBFixedString(7)> Dim VAPCP As String          '   Calore specifico Vapore  Kcal/(kgK)
        <VBFixedString(7)> Dim GASCONDUC As String      '    CONDUCIBILITA' DI GAS
    End Structure
    ''' <summary>
    ''' Text record of 26 characters: 5 plus 3 fields of 7.
    ''' </summary>
    Public Structure SurrData
        '   Record for each vapour degree of super heating, in kelvin degrees
        <VBFixedString(5)> Dim tsur As String          'Tsurrisc
        <VBFixedString(7)> Dim vol As String           'Volume Specifico di Vapore
        <VBFixedString(7)> Dim Entha As String         'ENTALPIA di Vapore kCAL/kg
        <VBFixedString(7)> Dim Entro As String         'ENTROPIA  kCAL/(kg kelvin)
    End Structure

    ''' <summary>
    ''' Text record of 54 characters: 5, five fields of 7, and 14.
    ''' </summary>
    Public Structure RefrMap
        <VBFixedString(5)> Dim UniMisPos As String
        <VBFixedString(7)> Dim a As String      'scaling factor  to compute liquid Temp
        <VBFixedString(7)> Dim Start As String  'Start of LIQTEMP scale (kelvin)
        <VBFixedString(7)> Dim b As String 'scaling factor for pressure (Pascal)
        <VBFixedString(7)> Dim LAST As String
        <VBFixedString(7)> Dim C As String     'scaling factors to compute vapor pressure
        <VBFixedString(14)> Dim Freon As String      'FREON TYPE
    End Structure

    Public Structure RefrValues
        Dim TEMP As Single                'kelvin     Temperatura
        Dim LPRESS As Single              'kg/cm2 Liquid Pressure
        Dim vpress As Single              'kg/cm2 Vapor  Pressure
        Dim LDENSI As Single              'kg/m3  Liquid Density
        Dim VDENSI As Single              'kg/m3  Vapor Density
        Dim ENTALL As Single              'kcal/kg  Enthalpy di LIQUIDO
        Dim ENTALv As Single              'kcal/kg  Enthalpy di VAPORE
        Dim ENTROP As Single              'kcal/kg  Entropia di VAPORE
        Dim LVISCO As Single              'kg/(m hours)  Viscosita'
        Dim VVISCO As Single              'kg/(m hours)  Viscosita'
        Dim LCONDUC As Single             'kcal/(m hours kelvin)  Conducibility
        'LIQUIDO E VAPORE
        Dim LIQUIDCP As Single            'Calore specifico  Kcal/(kg K)
        Dim VAPCP As Single               'Calore specifico  Kcal/(kg K)
        Dim GASCONDUC As Single           'Gas Conducibility
        'Solo per  VALVOLA TERMOSTATICA
        Dim LTempAtVPress As Single       'Temperatura del Liquido alla VPress
        Dim PressDyDx As Single           'Derivata della Pressione rispetto la Temp per interpol. lineare
        'Solo per  COMPRESS
        Dim SurrTEMP As Single            'Temp Surr
        Dim SurrVOL As Single             'Volume Specifico  Surr
        Dim SurrENTHA As Single           'Enthalpy Surr
        Dim SurrENTRO As Single           'Entropia Surr
        Dim ErrCode As Short              '   0   OK
    End Structure
    ''' <summary>
    ''' X holds 16 elements (0..15). Initialize must run before use.
    ''' </summary>
    Public Structure IdxedRefrValues
        Dim TEMP As Single
        <VBFixedArray(15)> Dim X() As Single
        Public Sub Initialize()
            ReDim X(15)
        End Sub
    End Structure
#End Region

    Public Sub IntroductiveSection()
        ARI.CircuitSelectdByCoilHeigth = False
        ARI.CalculationMadeInCrossFlow = False

        ' With variable fin spacing, the pitch is taken from the table at FinSpacIDX offset by
        ' IDX1.
        If Not ARI.IsFixedFinSpac Then ARI.PA = ARI.FinSpcs.Vals(ARI.FinSpacIDX + ARI.FinSpcs.IDX1)

        If UCase(Left(ARI.Dati.SpessAle, 1)) = "F" Then

            ' Dati.PA is temporarily set to the current pitch so CalcSpessAleStd sees it. The
            ' entered text is restored afterwards.
            Dim InitializedPA As String = ARI.Dati.PA

            ARI.Dati.PA = Format(ARI.PA, "0.0")
            ARI.SpessAleStd = CalcSpessAleStd()
            ARI.YF = ARI.SpessAleStd

            ARI.Dati.PA = InitializedPA
        ElseIf Trim(ARI.Dati.PA) = "-1" And Utils.DecP(ARI.Dati.SpessAle) = 0 Then
            ARI.FinCod.Pitch = ARI.PA
            StdFinThik()
            ARI.SpessAleStd = ARI.FinCod.StdThickn
            ARI.YF = ARI.SpessAleStd
        End If

        SurfaceFactor()

        FreonPrelim()

        If (ARI.CicloStampa) And (Not ARI.IsFixedFinSpac) And (Not ARI.CicloStampaMultipla) Then
            If ARI.Overall Then ARI.ErMesg = "FIX FIN SPACE TO PRINT WITH FIXED Overall DIMENSION"
        End If
        ' Processing continues only while ErMesg starts with a blank. Any error text set above
        ' skips the rest of the preparation.
        If Left(ARI.ErMesg, 1) = " " Then
            '       Select No. of rows
            ARI.PrefixedCirc = CSng(Utils.DecP(ARI.Dati.NCI))
            ARI.NR1 = 1
            ARI.HalfRow = 0
            If InStr(ARI.CommandArgs, "/7AIR") > 0 Then
            Else
                ' P4016 starts the row count at 0 unless /7AIR is given.
                If ARI.Geometria = ARI.GeoCod.P4016 Then ARI.NR1 = 0
            End If
            If CLIEN("ZENDARIX") Or CLIEN("PRIDEVIK") Then
                If (ARI.T1_Entering_DryBulb >= ARI.TE) Then
                    If ARI.ISDLL Then ARI.NR1 = 2
                End If
            End If
            '   NR forced with a /7Nr command
            If ARI.NrInput > 0 Then
                ARI.NR1 = ARI.NrInput
            End If
            '   40 Rows by default or forced NR with a /7Nr command
            ARI.NR2 = 40
            If ARI.NrInput > 0 Then
                ARI.NR2 = ARI.NrInput
            End If

            If (ARI.CicloStampa) And (Not ARI.IsFixedFinSpac) And (Not ARI.CicloStampaMultipla) Then
                ' A single print cycle with variable fin spacing reuses the rows and circuits
                ' already chosen for this fin spacing index. NR1 = NR2 limits the search to one
                ' row count.
                ARI.NR1 = CInt(ARI.Solution(ARI.FinSpacIDX).NR)
                ARI.NR2 = ARI.NR1
                ARI.PrefixedCirc = ARI.Solution(ARI.FinSpacIDX).NC
            End If

            '       Get Fouling and Bond resistance factors
            ARI.FoulingFac = CSng(Utils.DecP(ARI.Dati.FF))
            ' 0.86 converts the SI fouling resistance to the kcal-based units used here. The bond
            ' resistance is converted the same way.
            If ARI.SIUnits Then ARI.FoulingFac = ARI.FoulingFac / 0.86
            If ARI.Geometria = ARI.GeoCod.P4016 Then
                ARI.FinSpac = ARI.PA : CalcBondResistance()
                ARI.FoulingFac = ARI.FoulingFac + ARI.BondResistance / 0.86
            ElseIf RTrim(ARI.FinMatNam) = "Aluver" Then
                ARI.FoulingFac = ARI.FoulingFac + 0.0002
            End If

            ARI.UR2 = 0 : ARI.NC = 0

            ' Water and brine coils need either a maximum water drop or a prefixed circuit count.
            If ARI.FreoNum = 0 And ARI.MaxDPW = 0 And ARI.PrefixedCirc = 0 Then ARI.ErMesg = "missing dpw MaxVal" : Exit Sub

            '   Water Properties
            ARI.IsGlycol = 0
            ARI.LiqHeatCapac = 1
            ARI.LiqDensity = 1
            ARI.ViscoPoise = ARI.VIS / 100
            ARI.LiqConduct = 1
            ' Water properties stay at 1. Special fluids and fluid codes above 4 take the mixture
            ' values. IsGlycol -1 is True.
            If (ARI.FluidoInt = ARI.FluidCod.Speciale) Or (ARI.FluidoInt > 4) Then
                '   Glycol/water mixture or special fluid
                ARI.LiqHeatCapac = ARI.CalSpecif
                ARI.LiqDensity = ARI.PesoSpecif
                ARI.ViscoPoise = ARI.VIS / 100
                ARI.LiqConduct = ARI.LiqConductiv
                ARI.IsGlycol = -1
            End If

            '       Select type of feed
            ARI.CoilFeedCode = ARI.FeedCod.Nullo
            If ARI.FreoNum > 0 Then
                ARI.CoilFeedCode = ARI.FeedCod.ValvolaEspansione
                Dim DistribRatio As Single = CSng(Utils.DecP(ARI.Dati.Ricircolo))
                If ARI.HeatOrCool = 1 Then
                    ARI.GasInFract = 1
                    ARI.GasOutFract = 0
                ElseIf Not (DistribRatio = 1) Then
                    ARI.CoilFeedCode = ARI.FeedCod.Pompa
                    ' With pump feed, the inlet fluid temperature is capped at the air inlet. The
                    ' outlet gas fraction is 1 / ratio, so 4 gives 0.25.
                    If ARI.TU > ARI.TE Then ARI.TU = ARI.TE
                    ARI.GasOutFract = 1 / DistribRatio
                Else
                    ARI.GasOutFract = 1
                End If
            End If

            '   Select the calculation coil type
            If DATIFIX() Then ARI.ErMesg = "coil type" : Exit Sub

            '   Water pressure drop coefficient
            ARI.DPW0 = ARI.WaterDpCosHeating
            If ARI.HeatOrCool = 2 Then
                ARI.DPW0 = ARI.WaterDpCosCooling
                If ARI.TE > 25 Then
                    ' Above 25 C the coefficient becomes a near-geometric mean. For example, 4 and
                    ' 9 give 36 ^ 0.51, about 6.22.
                    ARI.DPW0 = (ARI.WaterDpCosHeating * ARI.WaterDpCosCooling) ^ 0.51
                End If
            End If

        End If

    End Sub

#Region "CalcDPAria"
    '
    '   CalcDPAria  Calculate Air pressure drop
    '
    Public Sub CalcDPAria()
        Dim kAirFntUr As Single
        If ARI.ExecAriCalc Then
            ' Pa divided by 9.81 gives mm of water column.
            ARI.AirPressDrop = ARI.DPAJ / 9.81
            If ARI.WithFactors Then ARI.AirPressDrop = ARI.AirPressDrop * 0.9
        Else
            If ARI.HeatOrCool = 2 Then
                If Not ARI.IsWithAirOffTemp Then ARI.AirT2 = ARI.T1_Entering_DryBulb - (ARI.ReqPowerKcalh / ARI.AirGC)
            End If

            If ARI.Geometria = ARI.GeoCod.P4016 Then
                Dim DpAcqua_Estate, DpAcqua_Inverno, FracH As Single
                DpAcqua_Estate = ARI.DPST * ARI.NR
                DpAcqua_Inverno = ARI.DPSW * ARI.NR
                ARI.AirPressDrop = DpAcqua_Estate
                If ARI.HeatOrCool = 2 Then
                    ' Summer and winter drops are blended by RC mapped onto 0..1. RC 0.8 gives 0.6
                    ' summer plus 0.4 winter. RC at or below 0.5 gives pure winter, and RC at or
                    ' above 1 gives pure summer.
                    FracH = 2 * ARI.RC - 1
                    If FracH < 0 Then FracH = 0
                    If FracH > 1 Then FracH = 1
                    ARI.AirPressDrop = (DpAcqua_Estate * FracH) + (DpAcqua_Inverno * (1 - FracH))
                End If
                ARI.AirPressDrop = ARI.AirPressDrop / 9.81
                ARI.AirPressDrop = ARI.AirPressDrop * 0.8
            Else
                ARI.AirPressDrop = ARI.ExtSurfFact * ARI.DpaBaseCost * ARI.VaStd ^ ARI.DpaVelExpo * ARI.NR ^ ARI.DpaNrExpo
                '   Wet coil correction RC**-1.65
                If ARI.HeatOrCool = 2 Then
                    Dim RcExped = ARI.RC
                    ' RC is floored at DpaMinRc so that RC ^ -1.65 stays finite. For example, RC
                    ' 0.8 gives a factor of about 1.445.
                    If RcExped < ARI.DpaMinRc Then RcExped = ARI.DpaMinRc
                    kAirFntUr = RcExped ^ -1.65
                    ARI.AirPressDrop = ARI.AirPressDrop * kAirFntUr
                End If
            End If
            '   Adapt dp air for mean air temperature different from 15 C

            ARI.AirPressDrop = ARI.AirPressDrop * (273 + (ARI.AirT2 + ARI.T1_Entering_DryBulb) / 2) / 288
            If Trim(ARI.PASSO) = "P30-16" Then ARI.AirPressDrop = ARI.AirPressDrop * 0.83
            If Trim(ARI.PASSO) = "P60-16" Then ARI.AirPressDrop = ARI.AirPressDrop * 0.7
        End If
        ' A fin pitch of exactly 0.001 skips the fin spacing correction.
        If Not ARI.PA = 0.001 Then
            '       correct pressure drop for fin spacing different from reference value
            Dim YF As Single
            YF = ARI.SpessAleStd
            If ARI.Geometria = ARI.GeoCod.P4016 Then YF = 0.25
            ' Scales by the ratio of free fin gaps, standard thickness against actual ARI.YF,
            ' raised to the velocity exponent. The local YF hides ARI.YF. PA must exceed ARI.YF.
            ' For example, PA 2.5, standard 0.12 and actual 0.15 give (2.38 / 2.35) ^ exponent.
            ARI.AirPressDrop = ARI.AirPressDrop * ((ARI.PA - YF) / (ARI.PA - ARI.YF)) ^ ARI.DpaVelExpo
        End If

    End Sub
#End Region
#Region "CalcFaceParms"
    '
    '   Calc face area and air velocity
    '
    Public Sub CalcFaceParms()

        ' Face area in m2 from mm dimensions: tube length times (tubes per row x tube pitch plus
        ' half a tube). For example, 1000 x (10 x 25 + 12.5) / 1000000 = 0.2625 m2.
        ARI.FaceM2 = (ARI.IA * ((ARI.NT * ARI.TubePitch) + ARI.HalfTubeHeight)) / 1000000

        ' Converts m3/h to m/s over the face. For example, 3600 m3/h on 0.5 m2 gives 2 m/s. FaceM2
        ' must be above zero.
        ARI.VaStd = ARI.StdMCH / (3600 * ARI.FaceM2)
        ' The external coefficient is scaled by the nominal to actual tube diameter ratio.
        ARI.HfExternal = ARI.ExtSurfFact * ARI.HFA * ARI.VaStd ^ ARI.HFB * (ARI.NominalDiamIn / ARI.CoilTubeDiamIn)
        ARI.SurfOfOneTube = 3.14 * ARI.CoilTubeDiamIn * ARI.IA / (1000000 * ARI.SurfFactVal)
        If ARI.ExecAriCalc Then
        Else
            If ARI.Geometria = ARI.GeoCod.P4016 Then CalcHf() : ARI.SurfOfOneTube = ARI.SurfOfOneTube * 1.1
        End If

    End Sub
#End Region
#Region "CondenserPower"
    '
    '   Calc power of condenser
    '
    Public Sub CondenserPower()
        ARI.DeltaTEnt = ARI.TempDiffer - ARI.DeltaTDrop - ARI.EnvelopDrop
        ' A negative entering difference means no condensing is possible. Power is reported as 0,
        ' and the current NC is kept as the best circuit.
        If ARI.DeltaTEnt < 0 Then
            ARI.BestCircuit = CInt(ARI.NC)
            ARI.CalcPower = 0
            Exit Sub
        End If
        ARI.MeanGasRey = ARI.MeanLiqRey * Math.Sqrt(ARI.LiqDensity / ARI.GasDensity)
        ' The largest of the three internal film coefficients is kept. ReqPowerKcalh must be
        ' nonzero.
        ARI.Hinternal = 23.3 * ARI.CondP01 * ARI.MeanGasRey ^ 0.24 * (ARI.SupIntern / ARI.ReqPowerKcalh) ^ 0.2
        Dim Hi As Single = 0.0631 * ARI.CondP01 * ARI.MeanGasRey ^ 0.8 * (ARI.SupIntern / ARI.ReqPowerKcalh) ^ 0.2
        If Hi > ARI.Hinternal Then ARI.Hinternal = Hi

        Hi = ARI.FreonPX * ARI.NumOfRey ^ 0.8
        If Hi > ARI.Hinternal Then ARI.Hinternal = Hi

        If ARI.IsTurboFin Then
            If ARI.Geometria = ARI.GeoCod.P3012 Then
                ARI.Hinternal = ARI.Hinternal * 1.7
            End If
        End If

        ' Fouling, internal film and external film act as resistances in series.
        ARI.GlobalU = 1 / (ARI.FoulingFac + (1 / ARI.Hinternal) + (1 / ARI.HfExternal))
        If ARI.IsSprayCoil Then
            ARI.DTM = 10
        Else
            ' Log mean temperature difference. Both differences must be positive and unequal. For
            ' example, 20 and 5 give 15 / ln 4 = 10.82.
            ARI.DTM = ((ARI.DeltaTEnt - ARI.DU) / Math.Log(ARI.DeltaTEnt / ARI.DU))
        End If
        ARI.CalcPower = ARI.GlobalU * ARI.SupIntern * ARI.DTM

    End Sub
#End Region
#Region "CrossFlowPower"
    '
    '   Calc power in cross flow
    '
    Public Sub CrossFlowPower()
        ' When CROSS is off, CalcPower keeps the value set by the other power routines.
        If Not ARI.CROSS Then Exit Sub
        ' Ratio of air to liquid heat capacity flow. QW must be above zero.
        Dim Pni As Single = ARI.AirGC / (ARI.QW * ARI.LiqDensity * ARI.LiqHeatCapac)
        Dim NTUw = ARI.GlobalU * ARI.SupIntern / ARI.AirGC
        ' Cross-flow effectiveness. For example, Pni 0.5 and NTUw 1 give 1 - exp(-0.5 x 0.632) =
        ' 0.271.
        Dim RCF As Single = 1 - Math.Exp(-Pni * (1 - Math.Exp(-NTUw)))
        ARI.CalcPower = ARI.QW * ARI.LiqHeatCapac * ARI.LiqDensity * RCF * ARI.TempDiffer
    End Sub
#End Region
#Region "EvaporatorPower"
    '
    '   CALC EVAPORATING COIL POWER
    '
    Public Sub EvaporatorPower()

        ' Air outlet temperature (inlet minus required power over AirGC) minus refrigerant
        ' temperature after the drop. For example, 27 - 10000/1000 - (5 + 1) = 11.
        ARI.DU = ARI.T1_Entering_DryBulb - (ARI.ReqPowerKcalh / ARI.AirGC) - (ARI.FluidSaturTempAtInlet + ARI.DeltaTDrop)

        ' A negative approach at the air outlet means the duty cannot be met, so power is 0.
        If ARI.DU < 0 Then
            ARI.CalcPower = 0
            Exit Sub
        End If
        Dim FRX2 As Single = ARI.NumOfRey * ARI.NumOfRey * ARI.evapoXK
        ARI.Hinternal = 0.0082 * ARI.NussParm * FRX2 ^ 0.4
        'Espressione alternativa per alimentazione a pompa
        If ARI.CoilFeedCode = ARI.FeedCod.Pompa Then
            ARI.Hinternal = 0.0009 * ARI.NussParm * Math.Sqrt(FRX2)
        End If

        ARI.GlobalU = 1 / (ARI.FoulingFac + (1 / ARI.HRExternal) + (1 / ARI.Hinternal))
        ' DU must be positive and differ from TempDiffer for the log mean.
        ARI.DTM = ((ARI.TempDiffer - ARI.DU) / Math.Log(ARI.TempDiffer / ARI.DU))
        ARI.CalcPower = ARI.GlobalU * ARI.SupIntern * ARI.DTM

    End Sub
#End Region
#Region "Condensed_Water_KgH"
    Public Function condensed_water_kgh() As Single
        condensed_water_kgh = 0
        ' Returns 0 when the air does not cool, inlet RH or temperature is 0, the coil is dry (RC
        ' = 1), or no outlet RH is required.
        If (ARI.T2Reqrd > ARI.T1_Entering_DryBulb) Then Exit Function
        If (ARI.UmidRel1 = 0 Or ARI.T1_Entering_DryBulb = 0) Then Exit Function
        If (ARI.RC = 1.0) Then Exit Function
        If (Math.Abs(ARI.UR2R) < 0.01) Then Exit Function

        Dim PartialPressureVapor As Single = VapPress(ARI.T1_Entering_DryBulb) * ARI.UmidRel1 / 100
        ' Humidity ratio from the vapour partial pressure. Inlet minus outlet gives the water
        ' removed per kg of dry air.
        Dim X As Single = AirConst.MolarWeightRatio * PartialPressureVapor / (ARI.PRESS_Ata - PartialPressureVapor)
        PartialPressureVapor = VapPress(ARI.T2Reqrd) * ARI.UR2R / 100
        X = X - AirConst.MolarWeightRatio * PartialPressureVapor / (ARI.PRESS_Ata - PartialPressureVapor)
        ' Negative removal is clamped so the result never goes below 0 kg/h.
        If (X < 0) Then X = 0
        condensed_water_kgh = (ARI.DryKGH * X)

    End Function
#End Region

End Module
