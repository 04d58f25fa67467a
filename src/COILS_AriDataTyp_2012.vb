Option Compare Text

''' <summary>
''' Working data of the coil engine: the record ARI, its code tables and sub-records, and the air
''' constants; FluidProps and OutputConver.
''' </summary>
Module COILS_AriDataTyp_2012

    Structure AriGeoCodes
        Dim GeomSpec, P2522, P2525, P3012, p3012T, P3016, P3838, P4016, P4512, P5012, P5440, P6016, p6016T, P6021 As Single
    End Structure

    Structure AriFluidCodes
        Dim Acqua, Freon, Glycol, Olio, Speciale, Vapore As Single
    End Structure

    Structure AriFreonCodes
        Dim Ammonia, NH3, R12, R124, R134a, R22, R227, R23, R402A, R404A, R407C, R410A, R502, R507, R718, Steam As Single
    End Structure

    Structure AriFeedCodes
        Dim Nullo, Pompa, ValvolaEspansione As Single
    End Structure

    ''' <summary>
    ''' Only the scalar fields are usable at once. ConducFin stays Nothing until
    ''' AriDataTyp.Initialize sizes it to ten entries, 0 to 9.
    ''' </summary>
    Structure AriFinCodes
        Dim Aisi304, Aisi316, AlMg, alumin, Aluver, CollarType, Cu, CuSn, Fe, FeZn, MATER, MaxPitchALT, MaxPitchROW1 As Single
        Dim MaxPitchSTD, Pitch, StdThickn, Thickn As Single
        Dim ConducFin() As Single
    End Structure

    Structure AriTubCodes
        Dim Aisi304, Aisi316, alum, Cu, CuNi10, CuNi30, CuSn, Fe, FeZn As Single
        ''' <summary>
        ''' ConducTub is likewise Nothing until Initialize gives it entries 0 to 9.
        ''' </summary>
        Dim ConducTub() As Single
    End Structure

    ' Option flags: each character carries its bits.
    Structure AriOptions
        Dim ARIWithFactors, ARIWithoutFactors, CollMatCu, CollSizeByVel, Frame304, Frame316, FrameAlu, FrameCopper As String
        Dim HHModel1, HHModel2, HHModel3, HHModel4, QualityStep1, QualityStep2, Victaulic, WithCFlanges, WithFlanges As String
        ''' <summary>
        ''' These two are Short here, while AriDataTyp declares fields with the same names as
        ''' Single. Copying between them goes through a numeric conversion.
        ''' </summary>
        Dim HHbacinella316, HHEliminatorFrameFor As Short
    End Structure

    ''' <summary>
    ''' Initialize sizes both arrays of AvailFin to 0..7 but only Thickn of AvailTub, to 0..5.
    ''' AvailTub.CollarType stays Nothing.
    ''' </summary>
    Structure AriAvailable
        Dim NumOf As Single
        Dim Thickn(), CollarType() As Single
    End Structure

    ''' <summary>
    ''' Vals gets entries 0 to 9 from Initialize.
    ''' </summary>
    Structure AriFinSpacings
        Dim IDX1, IDX2 As Single
        Dim Vals() As Single
    End Structure

    Structure AriTubeData
        Dim conducib, CP, DI, DiamE, GAM, GEO, MU, ranghi, RowSpac, TubeSpac As Single
    End Structure

    Structure AriCapillary
        Dim DiamOut As Single
    End Structure

    Structure AriGeomSpec
        Dim CoilTubeOutDiam, InLinea1Alternati2, RowSpac, TubePitch As Single
    End Structure

    ' Fluid property record (TubeSide, AirSide) filled by FluidProps.
    Structure AriFluidRec
        ''' <summary>
        ''' FluidProps branches on FluidoInt: 21 takes the air formulas, 1 and 2 the glycol ones,
        ''' and any other value only sets ErMesg. TABLETYPE is not read there.
        ''' </summary>
        Dim FluidoInt, TABLETYPE As Short
        ''' <summary>
        ''' FluidProps reads only TMED, plus Perc for glycol. It writes VIS, PesoSpecif,
        ''' LiqConductiv and CalSpecif. TE and TU are not touched.
        ''' </summary>
        Dim TE, TU, TMED, Perc, VIS, PesoSpecif, LiqConductiv, CalSpecif As Single
        ''' <summary>
        ''' After a successful FluidProps call ErMesg holds 30 spaces. On failure it holds the error
        ''' text.
        ''' </summary>
        Dim ErMesg As String
    End Structure

    ''' <summary>
    ''' ARI.Solution has ten of these records (0..9) once Initialize has run. OutputConver reads
    ''' only Solution(0).
    ''' </summary>
    Structure AriSolution
        Dim CapilDiamOut, CoilFTA, CoilFTB, CoilWeight, DeltaTDrop, DPAmmH2O, DPWmH2O, FrameDepth, HalfRow, IA As Single
        Dim InletConnection, NC, NR, NrReq, OutConnection, PA, Prezzo, QuotB, QW, RC, RealTotNT, ReqPowerKcalh As Single
        Dim ReqrdT2, TS2, TU, UR2R, VW, YF As Single
    End Structure

    Structure AriPerm
        Dim User, FiltroDimensioni, Cliente As String
    End Structure

    ''' <summary>
    ''' Record of the random file dati.dat: all text, except the OPTIONS bit mask.
    ''' </summary>
    Structure AriDati
        ''' <summary>
        ''' Declaration order is the record layout. Random-file record I/O writes the fields in this
        ''' order at these fixed widths, so moving or resizing one field shifts every later field in
        ''' existing files. Shorter text is padded and longer text is cut to the width.
        ''' </summary>
        <VBFixedString(12)> Dim a As String
        <VBFixedString(12)> Dim b As String
        <VBFixedString(12)> Dim calSpec As String
        <VBFixedString(18)> Dim Cliente As String
        <VBFixedString(12)> Dim CoeffPrezzo As String
        <VBFixedString(12)> Dim conducib As String
        <VBFixedString(1)> Dim ConstrOpt As String
        <VBFixedString(1)> Dim ConstrOpt1 As String
        <VBFixedString(1)> Dim CROSS As String
        <VBFixedString(10)> Dim DATA2 As String
        <VBFixedString(12)> Dim DpwMax As String
        <VBFixedString(12)> Dim FA As String
        <VBFixedString(12)> Dim FC As String
        <VBFixedString(12)> Dim FF As String
        <VBFixedString(1)> Dim FluidoInt As String
        <VBFixedString(1)> Dim Geometria As String
        <VBFixedString(12)> Dim J1 As String
        <VBFixedString(12)> Dim J2 As String
        <VBFixedString(12)> Dim KCALH As String
        <VBFixedString(12)> Dim kgh As String
        <VBFixedString(12)> Dim KGM3 As String
        <VBFixedString(12)> Dim litrih As String
        <VBFixedString(12)> Dim m3h As String
        <VBFixedString(12)> Dim MatAlet As String
        <VBFixedString(12)> Dim MatTubi As String
        <VBFixedString(12)> Dim NcGas As String
        <VBFixedString(12)> Dim NCI As String
        <VBFixedString(1)> Dim NewRefr As String
        <VBFixedString(12)> Dim NR As String
        <VBFixedString(12)> Dim numRefrig As String
        ''' <summary>
        ''' As a Byte, OPTIONS takes a single byte in the record instead of a text field.
        ''' </summary>
        Dim OPTIONS As Byte
        <VBFixedString(1)> Dim OverallFinned As String
        <VBFixedString(12)> Dim PA As String
        <VBFixedString(12)> Dim Perc As String
        <VBFixedString(12)> Dim PesoSpec As String
        <VBFixedString(12)> Dim PosizVap As String
        <VBFixedString(12)> Dim PRESSARIA As String
        <VBFixedString(12)> Dim PressVapore As String
        <VBFixedString(1)> Dim ProgVersion As String
        <VBFixedString(12)> Dim RC As String
        <VBFixedString(12)> Dim Ricircolo As String
        <VBFixedString(16)> Dim rifDisk As String
        <VBFixedString(16)> Dim riferim As String
        <VBFixedString(12)> Dim SpessAle As String
        <VBFixedString(12)> Dim SpessTub As String
        <VBFixedString(12)> Dim t1 As String
        <VBFixedString(12)> Dim t2 As String
        <VBFixedString(12)> Dim TBU1 As String
        <VBFixedString(12)> Dim TBU2 As String
        <VBFixedString(12)> Dim TE As String
        <VBFixedString(12)> Dim TECorSI As String
        <VBFixedString(12)> Dim TliqTsurr As String
        <VBFixedString(12)> Dim TMED As String
        <VBFixedString(12)> Dim TOLER As String
        <VBFixedString(12)> Dim trtv As String
        <VBFixedString(12)> Dim TU As String
        <VBFixedString(1)> Dim UNITS As String
        <VBFixedString(12)> Dim UR1 As String
        <VBFixedString(12)> Dim UR2 As String
        <VBFixedString(12)> Dim VA As String
        <VBFixedString(12)> Dim viscos As String
    End Structure

    ''' <summary>
    ''' ARI is a Structure, so assigning it copies every value field. The arrays, however, are
    ''' references, so both copies share the same Solution and nested arrays. None of those arrays
    ''' exist until Initialize is called.
    ''' </summary>
    Structure AriDataTyp
        Dim AB, AC, ACD, ActualAirMCH, ACW, AF, AI, AirEntalpy1, AirEnthAtTgm, AirG, AirG0, AirGC, AirPressDrop As Single
        Dim AirT2, AirTempAtTgm, AIX, AO, AP, AriCycles, ASUP, b, BendEquLen, BestCircuit, BondResistance, C As Single
        Dim C0, CalcPower, CalSpecif, CAppr, CATALOGO, CC, CicloSelezione, CicloStampa, CicloStampaMultipla, CircNotPossib As Single
        Dim CircValLoop, CoilFeedCode, CoilFTA, CoilFTB, CoilTubeDiamIn, CoilTubeOutDiam, CoilWeight, Colburn As Single
        Dim ColleEquLen, Condensed_water, CondP01, ConPrezzi, CP, CpARI, CpAriaUmid_kcal, CPG, CpGlycol, CROSS_FACTOR As Single
        Dim DeltaTDrop, DeltaTEnt, DensGlycol, DF, DHM, DI, DiamE, DN, DpaBaseCost, DPAJ, DpaMinRc, DPAmmH2O As Single
        Dim DpaNrExpo, DpaVelExpo, DpParmP7, DpParmP8, DpParmP9, DPST, DPSW, dpw, DPW0, DPWmH2O, DryKGH, DTA As Single
        Dim DTM, DtPrec, DTW, DU, E, EC, EffectiveFaceHi, EnteringWB, EnthJ, EnvelopDrop, evapoXK, ExecAriCalc As Single
        Dim ExtFrame, ExtSurfFact, f, f3, F4, FA, FaceM2, FattDpw, FattSicu, FAW, FF, FinMat, FinSpac, FinSpacIDX As Single
        Dim FluidSaturTempAtBoilingPoint, FluidSaturTempAtDewPoint, FluidSaturTempAtInlet, FluidSaturTempAtMidPoint As Single
        Dim FoulingFac, FrameDepth, FrazTrattata, FreonDJ, FreonDPW, FreonPX, FreoNum, FW, GAMMASEC, GAMMAU, GasDensity As Single
        Dim GasInFract, GasOutFract, GasVelocity, GlobalU, glycCON, glycCS, GlycolFricFac, GlycolMassVel, GlycolTwmInp As Single
        Dim glycPERC, glycPS, glycTE, glycTU, glycVIS, GycolPerc, H, h1, H2, H21, HalfRow, HalfTubeHeight, HB As Single
        Dim HB1, HeaderSizeIdx, HeatOrCool, HES, HFA, HFB, HfExternal, HHbacinella316, HHEliminatorFrameFor, HHModel As Single
        Dim HHSubModel, HiInput, Hinternal, HM, HRExternal, HS1, HS2, IA, InletConnection, InputDiam, ISDLL, J1 As Single
        Dim J1AirIn, J2, J2AirIn, KB, KCAL, KF, KGARIAS, KGARIAU, kGlycol, KGM3, KT, l, LC, LD, LE, LeavingWB As Single
        Dim LF, LiqConduct, LiqConductiv, LiqDensity, LiqHeatCapac, LS, LT, LungEquiv, M2CP, MaxDPW, MaxPossibPower As Single
        Dim MaxTubInSer, MeanAirEnth, MeanGasFract, MeanGasRey, MeanLiqFract, MeanLiqRey, mH2oPerGrado, MinCircNum As Single
        Dim MissingTubes, NC, NcGas, NewRefNum, NF, NH, NominalDiamIn, NR, NR1, NR2, NrInput, NrReq, NT, NtPerRow As Single
        Dim NumOfRey, NumOfVerticCoils, NussParm, OrifDiamMm, OrifDpkPa, OutConnection, OutImperial, Overall As Single
        Dim OverallA, OverallB, PA, Pbatter, PesoSpecif, PI, PosizVap, PowerTolerPerc, Prandtl, PrecCircNum, PrecPower As Single
        Dim PrefixedCirc, PRESS_Ata, PressedKey, Prezzo, PS, QA, QADRY, QS, QT, QTD, QTW, QUEF, QuotB, QW, RaD As Single
        Dim RatioM, RaW, RC, RDT, RealTotNT, ReqPowerKcalh, ResaMax, revisinput, revisione, Reynolds, RF, RMD As Single
        Dim RMW, RowSpac, RR, RT, RW, SEZFRONT, SIUnits, SpecGasConduc, SpecGasCP, SpecGasDpaMult, SpecGasESF As Single
        Dim SpecGasGam, SpecGasVisc, SpessAleStd, SPIR, StandardCalc, StandardMatTub, StdMCH, SteamHighVel, SUP1 As Single
        Dim SupIntern, SurfFactVal, SurfOfOneTube, SurfTempAtTgm, T, T1_Entering_DryBulb, T1wb, T21, T2_Leaving_dry_bulb As Single
        Dim T2Reqrd, T2wb_Leaving_Air_Wet_Bulb, TB, TE, TempCondOut, TempDiffer, TempEvapoInlet, TempMed, TES As Single
        Dim TOLER, TotEquivLen, TotNT, TS1, TS2, TSM, TU, TubePitch, TubeSection, TubeSpac, TubeWallTemp, TubeWallVisc As Single
        Dim TubMat, TubParmF1, TubParmF2, TubParmP1, TubParmP2, TubParmPL, TubParmPT, TubThick, TW1, TW2, TWB As Single
        Dim TWB1, TwinCoil, TWm, TWMforFW, UDB, UmidRel1, UmidRel2, UNITS, UR, UR1, UR1I, UR2, UR2R, URH, VA As Single
        Dim VaEffect, VaStd, VIS, ViscoPoise, ViscRatio, VisGlycol, VW, w, WA, WA60, WaterDpCosCooling, WaterDpCosHeating As Single
        Dim WaterHighVel, WhatCp, WithFactors, WW, WWI, X, x1, X1gg, x2, X2gg, XB, XE, y, YE, YF, YN, YR As Single
        Dim CalculationMadeInCrossFlow, CircuitSelectdByCoilHeigth, CROSS, FluidoInt, Geometria, HHLowTempExecution As Short
        Dim InputIsSaturTempAtDewPoint, IsCHC410Program, ISDLLTWINCOIL, IsFixedFinSpac, IsGeomSpec, IsGlycol As Short
        Dim IsNewRefr, IsQwFromInput, IsRefrSpec, IsRF, IsSolventConden, IsSpecialCp, IsSpecialGas, IsSprayCoil As Short
        Dim IsSteamCoil, IsTurboFin, IsWithAirOffTemp, IsWithRcFix, PARALLEL As Short
        ''' <summary>
        ''' String fields of a Structure start as Nothing, not as a blank string. FluidProps and
        ''' OutputConver rely on ErMesg starting with a space when there is no error.
        ''' </summary>
        Dim BAGN, CommandArgs, ErMesg, Faco, FinMatNam, FunctionString, glycEr, PASSO, Program, SpessTubStd As String
        Dim Dati As AriDati
        Dim Solution() As AriSolution
        Dim COpt As AriOptions
        Dim GeoCod As AriGeoCodes
        Dim FinCod As AriFinCodes
        Dim TubCod As AriTubCodes
        Dim FluidCod As AriFluidCodes
        Dim FreoCod, FreoCodOld As AriFreonCodes
        Dim FeedCod As AriFeedCodes
        Dim PERM, REGISTRATION As AriPerm
        Dim BTUB As AriTubeData
        Dim GeomSpec As AriGeomSpec
        Dim Capil As AriCapillary
        Dim TubeSide, AirSide As AriFluidRec
        Dim FinSpcs As AriFinSpacings
        Dim AvailFin, AvailTub As AriAvailable
        ''' <summary>
        ''' ReDim without Preserve allocates fresh zeroed arrays. It must run before any code
        ''' indexes these arrays, and calling it again discards their contents.
        ''' </summary>
        Public Sub Initialize()
            ReDim FinCod.ConducFin(9)
            ReDim TubCod.ConducTub(9)
            ReDim FinSpcs.Vals(9)
            ReDim AvailFin.Thickn(7)
            ReDim AvailFin.CollarType(7)
            ReDim AvailTub.Thickn(5)
            ReDim Solution(9)
        End Sub
    End Structure

    Structure AirConstants
        Dim ChemicalCode As Short
        Dim DryCp, MolarWeightAir, MolarWeightRatio, SatA, SatB, SteamLatent1, SteamLatent2, SteamSensible1, SteamSensible2 As Single
        Dim WaterName, TemperatureRange As String
    End Structure

    ''' <summary>
    ''' ARI is the one shared working record. FluidProps writes into a record passed ByRef, and
    ''' OutputConver reads ARI.ErMesg and ARI.Solution(0) directly.
    ''' </summary>
    Public ARI As AriDataTyp
    ' Water: kcal/kg K, kg/kmol, kcal/kg; SatA/SatB give the vapour pressure in atm as Exp(SatA - SatB / (t + 230)).
    Public AirConst As New AirConstants With {.ChemicalCode = 1, .DryCp = 0.24, .MolarWeightAir = 28.9645, .MolarWeightRatio = 0.62198, .SatA = 11.778, .SatB = 3886.8,
        .SteamLatent1 = 597, .SteamLatent2 = 607.22, .SteamSensible1 = 0.46, .SteamSensible2 = 0.444, .WaterName = "Water", .TemperatureRange = ""}

    ''' <summary>
    ''' Properties at F.TMED of F.FluidoInt 1 (ethylene glycol) or 2 (propylene glycol) in water at
    ''' F.Perc % by volume, or 21 (air): PesoSpecif kg/l, CalSpecif kcal/(kg K), LiqConductiv
    ''' kcal/(h m K), VIS cP. ErMesg stays blank unless the fluid or temperature is not covered.
    ''' </summary>
    Public Sub FluidProps(ByRef F As AriFluidRec, ByVal EngUnits As Boolean)
        ' T is in °C for the polynomial fits; Tk is the same temperature in kelvin for the density
        ' and viscosity terms.
        Dim T As Single = F.TMED, Tk As Single = F.TMED + 273.15
        ' The blank start of ErMesg is the no-error signal that OutputConver tests with Left(…,
        ' 1).
        F.ErMesg = Space(30)
        If F.FluidoInt = 21 Then
            ' This scales the density at 0 °C by 273.15/Tk. At 20 °C it gives 0.0012929 × 273.15 /
            ' 293.15 ≈ 0.0012047 kg/l.
            F.PesoSpecif = 0.0012929 * 273.15 / Tk
            ' 1.006 kJ/(kg K) divided by 4.1868 gives about 0.2403 kcal/(kg K).
            F.CalSpecif = 1.006 / 4.1868
            ' The fit gives W/(m K), and ×0.86 turns it into kcal/(h m K). At 20 °C that is
            ' (0.0241 + 0.00156) × 0.86 ≈ 0.0221.
            F.LiqConductiv = (0.0241 + 0.000078 * T) * 0.86
            ' The power law in kelvin gives exactly 0.01716 cP at 0 °C and rises with temperature.
            F.VIS = 0.01716 * (Tk / 273.15) ^ 0.7
            ' Air exits here, so its Perc is never read and no freezing check applies.
            Exit Sub
        End If
        ' Any unsupported fluid leaves all property fields as they were before the call.
        If F.FluidoInt < 1 Or F.FluidoInt > 2 Then F.ErMesg = "FLUID NOT AVAILABLE" : Exit Sub
        ' Glycol: density at 20 C and slope, volume contraction, cp at 20 C kJ/(kg K), cp excess,
        ' conductivity W/(m K), molar mass, ln viscosity A + B/Tk, Grunberg-Nissan term, freezing a*c + b*c^2.
        Dim C() As Double = If(F.FluidoInt = 1, {1.1135, -0.00075, 0.05, 2.36, 0, 0.252, 62.07, -8.519, 3374, 4.16, -0.178, -0.01083},
                                                {1.0361, -0.0007, 0.09, 2.48, 1, 0.2, 76.09, -11.253, 4458, 7.03, -0.145, -0.0105})
        ' Perc is in percent here. For FluidoInt 1 at 30 % the limit is −0.178 × 30 − 0.01083 ×
        ' 900 ≈ −15.09 °C. A lower T sets the message and leaves the properties unchanged.
        If T < C(10) * F.Perc + C(11) * F.Perc ^ 2 Then F.ErMesg = "TEMPERATURE BELOW FREEZING POINT" : Exit Sub
        ' fi is the volume fraction, e.g. Perc 30 gives 0.3.
        Dim fi As Single = F.Perc / 100
        ' This is the density of pure water in kg/l, with its maximum of 1 at 3.9863 °C.
        Dim rw As Single = 1 - (T - 3.9863) ^ 2 * (T + 288.9414) / 508929.2 / (T + 68.12963)
        ' The glycol density falls linearly from its value at 20 °C.
        Dim rg As Single = C(0) + C(1) * (T - 20)
        ' w converts the volume fraction to a mass fraction by weighting each part with its
        ' density.
        Dim w As Single = fi * rg / (fi * rg + (1 - fi) * rw)
        ' The contraction factor 1 + C(2)·fi·(1 − fi) is largest at fi = 0.5 and vanishes for pure
        ' water or pure glycol.
        F.PesoSpecif = (fi * rg + (1 - fi) * rw) * (1 + C(2) * fi * (1 - fi))
        ' Cp is blended by mass fraction, with water at 4.18 kJ/(kg K). The excess term only
        ' counts for FluidoInt 2, since C(4) is 0 for FluidoInt 1. Dividing by 4.1868 gives kcal.
        F.CalSpecif = (w * (C(3) + 0.005 * (T - 20)) + (1 - w) * 4.18 + C(4) * w * (1 - w)) / 4.1868
        ' This is the water conductivity in W/(m K). At 20 °C it is 0.5706 + 0.03512 − 0.00258 ≈
        ' 0.6031.
        Dim kw As Single = 0.5706 + 0.001756 * T - 0.00000646 * T * T
        ' The mass-weighted blend, less the interaction correction, is converted by 0.86 into
        ' kcal/(h m K).
        F.LiqConductiv = (w * C(5) + (1 - w) * kw - 0.72 * w * (1 - w) * (kw - C(5))) * 0.86
        ' x is the glycol mole fraction, using 18.015 as the water molar mass.
        Dim x As Single = w / C(6) / (w / C(6) + (1 - w) / 18.015)
        ' The log viscosities are blended by mole fraction. For x = 0 at 20 °C the water term is
        ' 507.88 / 143.85 − 3.527 ≈ 0.0036, so VIS ≈ 1.004 cP.
        F.VIS = Math.Exp(x * (C(7) + C(8) / Tk) + (1 - x) * (507.88 / (Tk - 149.3) - 3.527) + x * (1 - x) * C(9))
    End Sub

    ''' <summary>
    ''' Result of the run (Solution(0)) in the units COIL_CALC reads: P kW, w kPa, QW l/s, t2 and TU C.
    ''' </summary>
    Public Sub OutputConver(ByRef InData As CoilInputData, ByRef OutData As CoilOutputData)
        ' OutData.er is set only when ErMesg does not start with a space. Otherwise it keeps what
        ' the caller put there.
        If Left(ARI.ErMesg, 1) <> " " Then OutData.er = Trim(ARI.ErMesg)
        With ARI.Solution(0)
            ' Dividing by 860 turns kcal/h into kW, e.g. 8600 kcal/h gives 10 kW.
            OutData.P = .ReqPowerKcalh / 860
            OutData.RC = .RC
            ' Multiplying by 9.81 turns metres of water into kPa, e.g. 2 m gives 19.62 kPa.
            OutData.w = .DPWmH2O * 9.81
            ' Dividing by 3600 turns l/h into l/s, e.g. 1800 l/h gives 0.5 l/s.
            OutData.QW = .QW / 3600
            OutData.t2 = .ReqrdT2
            ' InData is ByRef, so the caller's input record takes the TU found by the run.
            InData.TU = .TU
        End With
    End Sub
End Module
