' Converts a CoilInputData record into the string and flag fields of ARI.Dati and related ARI
' state, and adjusts some inputs for the "HH" and "PRIDEVIK" clients. IndataToDati writes numbers
' as formatted strings and packs construction options into bytes held as single characters. It
' also maps fluid and refrigerant numbers to one-character codes. It updates InData in place, so
' the caller sees the changes it makes. AcquaCalda and AcquaFredda close the water-side heat
' balance on ARI.TE, ARI.TU, ARI.QW and ARI.ReqPowerKcalh, and report problems through ARI.ErMesg.
Partial Module COILS_ARI41067Mdl_2012

    ''' <summary>
    ''' InData is ByRef: CollMat, TubeMaterial, TUBETHICK, ARI410 and Overall can be rewritten here.
    ''' Because On Error Resume Next is active, a failing statement is skipped and the routine goes
    ''' on. Two model-code checks below end it early, leaving the later Dati fields unwritten.
    ''' </summary>
    Public Sub IndataToDati(ByRef InData As CoilInputData)
        On Error Resume Next

        ARI.MissingTubes = InData.MissingTubes
        ARI.LungEquiv = InData.LungEquiv

        GetTubFinCodes()
        ' OPTIONS starts at zero here, so the pan, eliminator and condenser bits set later are the
        ' only bits it can carry.
        ARI.Dati.OPTIONS = 0
        ARI.InputDiam = InData.ConnDiam

        ARI.Dati.Cliente = ""
        ARI.Dati.riferim = ""
        ARI.Dati.UNITS = "1"
        ' Any nonzero CROSS is sent as "1". The low-temperature case below can still override it
        ' with 2.
        If InData.CROSS = 0 Then
            ARI.Dati.CROSS = "0"
        Else
            ARI.Dati.CROSS = "1"
        End If

        ARI.HHLowTempExecution = False

        ' Low-temperature execution applies only to HH or PRIDEVIK water coils (FunctionType 1)
        ' with t1 at most TE and at most -30, and only when ISDLL is nonzero. For example, t1 =
        ' -35 and TE = 7 set the flag.
        If Clien("HH") Or Clien("PRIDEVIK") Then
            If InData.FunctionType = 1 Then
                If InData.t1 <= InData.TE Then
                    If InData.t1 <= -30 Then
                        If ARI.ISDLL <> 0 Then ARI.HHLowTempExecution = True
                    End If
                End If
            End If
        End If

        ' In a single-line If both statements after the colon are conditional: CROSS becomes 2 and
        ' CollMat becomes 2, which turns on the CollMatCu bit below.
        If ARI.HHLowTempExecution Then ARI.Dati.CROSS = 2 : InData.CollMat = 2


        ' For hot HH/PRIDEVIK water coils (TE > 100) with no tube material or thickness given,
        ' material defaults to 1. TE of 140 or more switches it to 5 and leaves thickness 0.
        ' Otherwise thickness is 1.0 when TU > 100, else 0.7. For example, TE 120 and TU 90 give
        ' material 1 and thickness 0.7.
        If Clien("HH") Or Clien("PRIDEVIK") Then
            If InData.FunctionType = 1 Then
                If InData.t1 <= InData.TE Then
                    If InData.TE > 100 Then
                        If ARI.ISDLL <> 0 Then
                            If InData.TUBETHICK = 0 Then
                                If InData.TubeMaterial = 0 Then
                                    InData.TubeMaterial = 1
                                    If InData.TE >= 140 Then
                                        InData.TubeMaterial = 5
                                    ElseIf InData.TU > 100 Then
                                        InData.TUBETHICK = 1.0
                                    Else
                                        InData.TUBETHICK = 0.7
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Dim A As Int16 = 0 : Dim B As Int16 : Dim C As Int16
        ARI.HeaderSizeIdx = InData.HeaderSizeIdx

        ' ConstrOpt is one character whose code is the OR of the Asc values of the chosen COpt
        ' characters. Each option therefore acts as a bit, and the FrameMat tests set at most one
        ' frame bit.
        If InData.CollMat = 2 Then A = A Or Asc(ARI.COpt.CollMatCu)
        If InData.Flang = 2 Then A = A Or Asc(ARI.COpt.WithFlanges)
        If InData.CFlang = 2 Then A = A Or Asc(ARI.COpt.WithCFlanges)
        If InData.FrameMat = 1 Then A = A Or Asc(ARI.COpt.Frame304)
        If InData.FrameMat = 2 Then A = A Or Asc(ARI.COpt.Frame316)
        If InData.FrameMat = 3 Then A = A Or Asc(ARI.COpt.FrameAlu)
        If InData.FrameMat = 4 Then A = A Or Asc(ARI.COpt.FrameCopper)
        ARI.Dati.ConstrOpt = Chr(A)
        ' HH always gets ARI410 = 2, so only ARIWithoutFactors is chosen below.
        If Clien("HH") Then InData.ARI410 = 2

        ' A is reused to build the second option byte, ConstrOpt1.
        A = 0
        If InData.ARI410 = 1 Then A = A Or Asc(ARI.COpt.ARIWithFactors)
        If InData.ARI410 = 2 Then A = A Or Asc(ARI.COpt.ARIWithoutFactors)
        If InData.Quality = 1 Then A = A Or Asc(ARI.COpt.QualityStep1)
        If InData.Quality = 2 Then A = A Or Asc(ARI.COpt.QualityStep2)

        ' The HH model is the units digit of Val1. It is kept only for HH with a digit from 1 to
        ' 4, and then Overall is forced to 1. For example, Val1 = 213 gives model 3.
        ARI.HHModel = CInt(InData.Val1 Mod 10)
        If Not Clien("HH") Then
            ARI.HHModel = 0
        ElseIf ARI.HHModel < 1 Then
            ARI.HHModel = 0
        ElseIf ARI.HHModel > 4 Then
            ARI.HHModel = 0
        Else
            If ARI.HHModel = 1 Then
                A = A Or Asc(ARI.COpt.HHModel1)
            ElseIf ARI.HHModel = 2 Then
                A = A Or Asc(ARI.COpt.HHModel2)
            ElseIf ARI.HHModel = 3 Then
                A = A Or Asc(ARI.COpt.HHModel3)
            ElseIf ARI.HHModel = 4 Then
                A = A Or Asc(ARI.COpt.HHModel4)
            End If
            InData.Overall = 1
        End If

        ' Victaulic (Flang 3) goes into ConstrOpt1, while plain flanges (Flang 2) went into
        ' ConstrOpt.
        If InData.Flang = 3 Then A = A Or Asc(ARI.COpt.Victaulic)
        ARI.Dati.ConstrOpt1 = Chr(A)

        ' Only runs for HH with a valid model. Val1 \ 100 requests the 316 pan and the tens digit
        ' requests the eliminator frame. The pan needs model 2 or more and the frame needs model 3
        ' or more. For example, Val1 = 213 gives pan 2, frame 1 and model 3, so both bits are set.
        ' Clearing uses And with (255 Xor bit).
        If Not Clien("HH") Then
        ElseIf ARI.HHModel = 0 Then
        Else

            ARI.HHbacinella316 = InData.Val1 \ 100
            ARI.HHEliminatorFrameFor = (InData.Val1 Mod 100) \ 10
            If ARI.HHbacinella316 = 0 Then
                ARI.Dati.OPTIONS = ARI.Dati.OPTIONS And (255 Xor ARI.COpt.HHbacinella316)
            ElseIf ARI.HHModel < 2 Then
                ARI.ErMesg = "Model code" & Str(InData.Val1) &
                                   ": Aisi 316 pan not possible for air heating coil"
                Exit Sub
            Else
                ARI.Dati.OPTIONS = ARI.Dati.OPTIONS Or ARI.COpt.HHbacinella316
            End If

            If ARI.HHEliminatorFrameFor = 0 Then
                ARI.Dati.OPTIONS = ARI.Dati.OPTIONS And (255 Xor ARI.COpt.HHEliminatorFrameFor)
            ElseIf ARI.HHModel < 3 Then
                ARI.ErMesg = "Model code" & Str(InData.Val1) &
                                   ": Frame for eliminator not possible for tis coil model"
                Exit Sub
            Else
                ARI.Dati.OPTIONS = ARI.Dati.OPTIONS Or ARI.COpt.HHEliminatorFrameFor
            End If
        End If

        ARI.Dati.rifDisk = ""
        ARI.Dati.DATA2 = ""

        ' A zero air density is sent as an empty KGM3 instead of "0.00000".
        ARI.Dati.m3h = Format(InData.QAI, "0.00000")
        ARI.Dati.KGM3 = Format(InData.AirDens, "0.00000")
        If InData.AirDens = 0 Then ARI.Dati.KGM3 = ""
        ARI.Dati.kgh = ""

        ARI.Dati.t1 = Format(InData.t1, "0.0000")
        ARI.Dati.UR1 = Format(InData.UR, "0.000")
        ARI.Dati.TBU1 = Format(InData.WB, "0.000")
        ARI.Dati.J1 = ""

        ARI.Dati.t2 = Format(InData.t2i, "0.000")
        ARI.Dati.UR2 = Format(InData.U2I, "0.000")
        ARI.Dati.TBU2 = ""
        ARI.Dati.J2 = ""

        ARI.Dati.KCALH = Format(InData.PRI, "0.00000")

        ' For twin coils a negative PRI moves into J1 as "=" plus its magnitude, and KCALH is
        ' blanked. For example, -12.5 gives "=12.500".
        If ARI.TwinCoil Then
            If InData.PRI < 0 Then
                ARI.Dati.J1 = "=" & Format(-InData.PRI, "0.000")
                ARI.Dati.KCALH = ""
            End If
        End If

        ARI.Dati.TE = Format(InData.TE, "0.00")
        ARI.Dati.TU = Format(InData.TU, "0.00")

        ARI.Dati.NCI = Format(InData.NCI, "0")
        ARI.Dati.litrih = Format(InData.QWI, "0.00000")
        ARI.Dati.DpwMax = Format(InData.DWI, "0.000")
        ARI.Dati.ProgVersion = "4"
        ' The ".000000" format drops the leading zero, so 0.5 is written ".500000".
        ARI.Dati.PesoSpec = Format(InData.gl, ".000000")
        ARI.Dati.calSpec = Format(InData.CPI, ".000000")
        ARI.Dati.conducib = Format(InData.KI, ".000000")
        ARI.Dati.viscos = Format(InData.VLI, ".000000")
        ARI.Dati.PressVapore = ""
        ARI.Dati.TMED = Format(InData.GLYCOLTEMP, "0.00")
        ARI.Dati.numRefrig = ""
        ARI.Dati.trtv = ""
        ARI.Dati.Perc = Format(InData.GLYCOLCONC, "0.000")
        ARI.Dati.a = Format(InData.IA, "0")
        ARI.Dati.b = Format(InData.IBI, "0")
        ARI.Dati.VA = Format(InData.VAI, "0.000")
        ARI.Dati.FF = ""
        ARI.Dati.TECorSI = ""

        ARI.Dati.FluidoInt = Chr(0)

        ARI.Dati.NcGas = Format(InData.NcGas, "0")
        ' NcGas of zero or below is sent as "1".
        If InData.NcGas <= 0 Then ARI.Dati.NcGas = "1"
        ARI.Dati.PosizVap = Format(InData.PosizVap, "0")
        ARI.Dati.PRESSARIA = ""
        ARI.Dati.SpessTub = Format(InData.TUBETHICK, ".0000")
        ARI.Dati.MatTubi = Format(InData.TubeMaterial, "0")
        ARI.Dati.MatAlet = Format(InData.FinMaterial, "0")

        ' FixedCOILGEOM + 48 gives the digit characters '0' to '9' for values 0 to 9.
        ARI.Dati.Geometria = Chr(InData.FixedCOILGEOM + 48)

        ARI.Dati.SpessAle = Format(InData.FINTHICK, ".000")
        If InData.FINTHICK = 0 Then ARI.Dati.SpessAle = ""

        ' Fin spacing has special codes: 0 gives "F", -2 gives "-1", and -1 gives ".001". For -1,
        ' ARI410 below 1 only sets a message and execution continues.
        ARI.Dati.PA = Format(InData.FixedFINSPACING, "0.000")
        If InData.FixedFINSPACING = 0 Then ARI.Dati.PA = "F"
        If InData.FixedFINSPACING = -2 Then ARI.Dati.PA = "-1"
        If InData.FixedFINSPACING = -1 Then
            ARI.Dati.PA = ".001"
            If InData.ARI410 < 1 Then
                ARI.ErMesg = "For bare tube coils, set InData.ARI410 to 1 or 2"
            End If
        End If

        ARI.Dati.FC = Format(InData.FC, ".000")

        ' The format depends on the new factor.
        If InData.PriceFactorP40 > 99 Then
            ' Factors above 99 are written as whole numbers and others with three decimals, so 150
            ' gives "150" and 1.2 gives "1.200".
            ARI.Dati.CoeffPrezzo = Format(InData.PriceFactorP40, "0")
        Else
            ARI.Dati.CoeffPrezzo = Format(InData.PriceFactorP40, "0.000")
        End If

        ARI.Dati.FA = ""

        ARI.Dati.RC = ""
        ARI.Dati.Ricircolo = ""

        ARI.Dati.TliqTsurr = ""
        ARI.Dati.NR = Format(InData.NRI, ".000")

        ' HH with a nonzero Val1 always ends as "O", whatever Overall holds.
        If InData.Overall = 1 Then
            ARI.Dati.OverallFinned = "O"
        Else
            ARI.Dati.OverallFinned = "F"
        End If
        If Not Clien("HH") Then
        ElseIf InData.Val1 = 0 Then
        Else
            ARI.Dati.OverallFinned = "O"
        End If

        ARI.Dati.TOLER = Format(InData.TOLER, "0")

        ' Function/Aria Acqua ecc
        If InData.FunctionType = 1 Then ' WaterCoil
            ARI.Dati.FluidoInt = "1"c
        ElseIf InData.FunctionType = 2 Then
            'SteamCoil
            B = IIf(InData.FluidNum > 1, InData.FluidNum + 5, 5)
            ARI.Dati.FluidoInt = Chr(B + 48)

        ElseIf InData.FunctionType = 5 Then ' BrineCoil
            ' AcquaMare
            ARI.Dati.FluidoInt = "2"c
        ElseIf InData.FunctionType = 3 Then ' RefcoolCoil
            ARI.Dati.FluidoInt = "3"c
            ' Refrigerant-cooling and condenser coils both move TE and TU into trtv and TliqTsurr.
            ' Only FunctionType 3 then blanks TE and TU.
            ARI.Dati.trtv = Format(InData.TE, "0.000")
            ARI.Dati.TliqTsurr = Format(InData.TU, "0.000")
            ARI.Dati.TE = ""
            ARI.Dati.TU = ""
        ElseIf InData.FunctionType = 4 Then ' Condenser
            ARI.Dati.FluidoInt = "4"c
            ARI.Dati.trtv = Format(InData.TE, "0.000")
            ARI.Dati.TliqTsurr = Format(InData.TU, "0.000")

            ' Old refrigerant numbers in FluidNum are translated to the new codes. Unmatched
            ' values pass through unchanged into NewRefNum, which is sent as a single character.
            C = InData.FluidNum
            If C = ARI.FreoCodOld.R12 Then
                C = ARI.FreoCod.R12
            ElseIf C = ARI.FreoCodOld.R22 Then
                C = ARI.FreoCod.R22
            ElseIf C = ARI.FreoCodOld.R502 Then
                C = ARI.FreoCod.R502
            ElseIf C = ARI.FreoCodOld.R134a Then
                C = ARI.FreoCod.R134a
            ElseIf C = ARI.FreoCodOld.NH3 Then
                C = ARI.FreoCod.Ammonia
            ElseIf C = ARI.FreoCodOld.R407C Then
                C = ARI.FreoCod.R407C
            ElseIf C = ARI.FreoCodOld.R404A Then
                C = ARI.FreoCod.R404A
            ElseIf C = ARI.FreoCodOld.R124 Then
                C = ARI.FreoCod.R124
            ElseIf C = ARI.FreoCodOld.R507 Then
                C = ARI.FreoCod.R507
            ElseIf C = ARI.FreoCodOld.R410A Then
                C = ARI.FreoCod.R410A
            ElseIf C = ARI.FreoCodOld.R718 Then
                C = ARI.FreoCod.Steam
            ElseIf C = ARI.FreoCodOld.R402A Then
                C = ARI.FreoCod.R402A
            ElseIf C = ARI.FreoCodOld.R227 Then
                C = ARI.FreoCod.R227
            ElseIf C = ARI.FreoCodOld.R23 Then
                C = ARI.FreoCod.R23
            End If

            ARI.NewRefNum = C

            ARI.Dati.numRefrig = "15"
            ARI.Dati.NewRefr = Chr(ARI.NewRefNum)
            ARI.Dati.Ricircolo = "1"

            ' Val2 = 1 sets bit 0 of OPTIONS. Any other value clears only that bit.
            If InData.Val2 = 1 Then
                ARI.Dati.OPTIONS = ARI.Dati.OPTIONS Or &H1
            Else
                ARI.Dati.OPTIONS = ARI.Dati.OPTIONS And &HFE
            End If

        End If
    End Sub

    ''' <summary>
    ''' Heating water: with both temperatures, QW = power / (TE - TU) / PesoSpecif / CalSpecif, so
    ''' 10000 / (80 - 60) / 1 / 1 = 500. With one temperature and IsQwFromInput, the flow is read
    ''' from Dati.litrih and the missing temperature is derived. A temperature of zero counts as not
    ''' given.
    ''' </summary>
    Public Sub AcquaCalda()

        ' Equal temperatures, both zero included, are caught first so the next branches never
        ' divide by zero through TE - TU.
        If ARI.TE = ARI.TU Then
            ARI.QW = 0
        ElseIf ARI.ResaMax And ARI.ReqPowerKcalh = 0 And ARI.TE = 0 Then
            ARI.ErMesg = "For MaxVal Cap. Give water inlet temp"
        ElseIf ARI.TE <> 0 And ARI.TU <> 0 Then
            ARI.QW = ARI.ReqPowerKcalh / (ARI.TE - ARI.TU) / ARI.PesoSpecif / ARI.CalSpecif
        ElseIf ARI.TE <> 0 And ARI.IsQwFromInput Then
            ' SIUnits scales the read flow by 3600 before it is used.
            ARI.QW = Utils.DecP(ARI.Dati.litrih)
            If ARI.SIUnits Then ARI.QW = ARI.QW * 3600
            ARI.TU = ARI.TE - ARI.ReqPowerKcalh / ARI.QW / ARI.PesoSpecif / ARI.CalSpecif
        ElseIf ARI.TU <> 0 And ARI.IsQwFromInput Then
            ARI.QW = Utils.DecP(ARI.Dati.litrih)
            If ARI.SIUnits Then ARI.QW = ARI.QW * 3600
            ARI.TE = ARI.TU + ARI.ReqPowerKcalh / ARI.QW / ARI.PesoSpecif / ARI.CalSpecif
        Else
            ARI.ErMesg = "Missing input of water data"
        End If
    End Sub
    ''' <summary>
    ''' Mirrors AcquaCalda with the signs reversed for chilled water: TE 7, TU 12 and power 5000
    ''' give 5000 / 5 = 1000. A given inlet yields a higher outlet, and a given outlet yields a
    ''' lower inlet.
    ''' </summary>
    Public Sub AcquaFredda()

        If ARI.TE = ARI.TU Then
            ARI.QW = 0
        ElseIf ARI.ResaMax And ARI.ReqPowerKcalh = 0 And ARI.TE = 0 Then
            ARI.ErMesg = "Give water inlet temp"
        ElseIf ARI.TE <> 0 And ARI.TU <> 0 Then
            ' A ReqPowerKcalh of zero here gives QW = 0 even with distinct temperatures.
            ARI.QW = ARI.ReqPowerKcalh / (ARI.TU - ARI.TE) / ARI.PesoSpecif / ARI.CalSpecif
        ElseIf ARI.TE <> 0 And ARI.IsQwFromInput Then
            ARI.QW = Utils.DecP(ARI.Dati.litrih)
            If ARI.SIUnits Then ARI.QW = ARI.QW * 3600
            ARI.TU = ARI.TE + ARI.ReqPowerKcalh / ARI.QW / ARI.PesoSpecif / ARI.CalSpecif
        ElseIf ARI.TU <> 0 And ARI.IsQwFromInput Then
            ARI.QW = Utils.DecP(ARI.Dati.litrih)
            If ARI.SIUnits Then ARI.QW = ARI.QW * 3600
            ARI.TE = ARI.TU - ARI.ReqPowerKcalh / ARI.QW / ARI.PesoSpecif / ARI.CalSpecif
        Else
            ARI.ErMesg = "Missing input of water data"
        End If
    End Sub

End Module
