Option Strict Off
Option Explicit On
Partial Module COILS_ARI41067Mdl_2012

    '   
    '**************************************************************************************
    '*                        SUBROUTINE PRELIMHEATINGCIRCNUM                             *
    '*                                                                                    *
    ' ACCA 9 - Heating Coil Ratings
    '*
    '*                                                                                    *
    '*  This subroutine has the following functions:                                      *
    '*     - Computes total number of circuits                                            *
    '**************************************************************************************
    Sub PrelimHeatingCircNum()
        ' A steam coil with no circuit count given, and PosizVap not 6, gets one circuit per tube
        ' (RealTotNT for half rows). Storing it in PrefixedCirc sends the code below to the
        ' fixed-count branch, so no minimum-circuit search runs.
        If ARI.FreoNum = ARI.FreoCod.Steam And ARI.PosizVap <> 6 And DecP(ARI.Dati.NCI) = 0 Then
            ARI.NC = ARI.NT * ARI.NR
            If ARI.HalfRow Then
                ARI.NC = ARI.RealTotNT
            End If
            ARI.PrefixedCirc = ARI.NC
        End If
        '
        If ARI.PrefixedCirc <= 0 Then
            'calculate number of circuits if circuits field set to 0.
            MinCircuitNum()
            ARI.BestCircuit = 1
            ARI.PrecPower = 0
            ARI.CalcPower = -1
            ARI.DtPrec = 0
            If ARI.MinCircNum <= 1 Then
                ARI.MaxTubInSer = ARI.RealTotNT
            Else
                ' Int(x + 0.99) rounds up unless the fraction is under 0.01. For example, 30 tubes
                ' over 4 circuits gives 7.5 + 0.99, so 8 tubes in series. The MinCircNum <= 1
                ' branch also avoids dividing by zero.
                ARI.MaxTubInSer = Int(ARI.RealTotNT / ARI.MinCircNum + 0.99)
            End If
            ARI.PrecCircNum = 0
        Else
            ARI.MaxTubInSer = 1
            ' A count between 0 and 1 is a fraction of all tubes. For example, NT 10, NR 4 and
            ' 0.25 gives Int(10 + 0.5) = 10 circuits. This uses NT * NR even for half-row coils.
            If ARI.PrefixedCirc < 1 Then

                ' chiudi circuiti: circuiti comandati da 0 a 1 (no one pass)
                ARI.NC = Int(ARI.NT * ARI.NR * ARI.PrefixedCirc + 0.5)
                ARI.BestCircuit = ARI.NC
            Else
                ARI.NC = ARI.PrefixedCirc
                ARI.BestCircuit = ARI.NC
            End If

        End If
    End Sub

    '   
    '**************************************************************************************
    '*                        SUBROUTINE PRELIMDEFS                                       *
    '*                                                                                    *
    '*                                                                                    *
    '*  This subroutine has the following functions:                                      *
    '*     - Set Heat transfer tube and fin codes                                         *
    '**************************************************************************************
    Sub PrelimDefs()
        ARI.revisinput = 0
        ARI.revisione = 0
        ' selection of tube and fin code
        GetTubFinCodes()
    End Sub

    '   
    '**************************************************************************************
    '*                        SUBROUTINE FREONTUBESIDEPARMS                               *
    '*                                                                                     *
    '*  This subroutine has the following functions:                                       *
    '*   - Computes freon pressure drop                                                    *
    '**************************************************************************************
    Sub FreonTubeSideParms()
        Dim a As Single

        a = ARI.TubeSection * ARI.NC

        If ARI.HeatOrCool = 2 Then
            ' condenser
            ARI.FreonPX = 425 * ARI.FreonDJ / (ARI.NT * ARI.IA * 0.001)
        End If
        ' On a condenser this uses the FreonPX just set above; otherwise it uses the incoming
        ' value.
        ARI.evapoXK = ARI.FreonPX * ARI.NC / ARI.NR
        ARI.VW = ARI.QW / a
        ARI.NumOfRey = ARI.TubParmP1 * ARI.VW
        Dim vl As Single = ARI.VW * ARI.MeanLiqFract
        ARI.GasVelocity = ARI.VW * ARI.LiqDensity / ARI.GasDensity
        Dim vg As Single = ARI.GasVelocity * ARI.MeanGasFract

        ARI.MeanLiqRey = ARI.TubParmP1 * vl
        ARI.MeanGasRey = ARI.TubParmP2 * vg

        Dim mLiq As Single = ARI.TubParmPL * vl
        Dim mGas As Single = ARI.DpParmP8 * vg

        Dim turb As Single = 0
        ' Above a Reynolds number of 5000 the linear laminar gradient is replaced by a
        ' velocity^1.8 form. turb counts the turbulent phases (0 to 2), so the sqrt(alfa)
        ' coefficient in phi is 0.5, 1.5 or 2.5.
        If ARI.MeanLiqRey > 5000 Then
            mLiq = ARI.TubParmPT * vl ^ 1.8
            turb = turb + 1
        End If
        If ARI.MeanGasRey > 5000 Then
            mGas = ARI.DpParmP9 * vg ^ 1.8
            turb = turb + 1
        End If
        Dim alfa As Single = Math.Sqrt(mGas / mLiq)
        Dim phi As Single = 1 + alfa + (0.5 + turb) * Math.Sqrt(alfa)
        ' The two-phase multiplier is applied squared to the liquid gradient over the total
        ' equivalent length, then divided by NC.
        ARI.FreonDPW = mLiq * phi * phi * ARI.TotEquivLen / ARI.NC
        If ARI.IsTurboFin Then
            If ARI.Geometria = ARI.GeoCod.P3012 Then
                ARI.FreonDPW = ARI.FreonDPW * 1.05
            End If
        End If

        Dim jf As Single
        jf = ARI.DpParmP7 * ARI.VW * ARI.VW
        If ARI.HeatOrCool = 2 Then
            '   condenser

        Else
            '   evaporator
            If ARI.GasDensity / ARI.LiqDensity < 0.002 Then
                jf = 0
            End If
        End If
        ARI.FreonDPW = ARI.FreonDPW + jf

        ' This is the inverse of MinCircuitNum, which turns a temperature difference into an
        ' allowed drop with the same mH2oPerGrado.
        ARI.DeltaTDrop = ARI.FreonDPW / ARI.mH2oPerGrado
    End Sub

    '   
    '**************************************************************************************
    '*                        SUBROUTINE HEATINGDTM                                       *
    '*                                                                                    *
    '*  This subroutine has the following functions:                                      *
    '*     - Calculate delta temperature for heating based on tecnology and circuiting    *
    '**************************************************************************************
    Sub HeatingDTM()
        ' 1.225 is standard air density in kg/m3.
        ARI.AirGC = 1.225 * ARI.CpAriaUmid_kcal * ARI.StdMCH

        'block (A.12712020)
        ARI.TempDiffer = ARI.TE - ARI.T1_Entering_DryBulb

        If ARI.IsSprayCoil Then
            ' Spray coils replace a difference under 0.1 with 10, so DTM is never near zero or
            ' negative.
            If ARI.TempDiffer < 0.1 Then ARI.TempDiffer = 10
            ARI.DTM = ARI.TempDiffer
        Else
            If ARI.PARALLEL Then
                ' parallel flow or counterflow
                ARI.DU = ARI.TE - ARI.T1_Entering_DryBulb
                ARI.DeltaTEnt = ARI.TU - ARI.AirT2
            Else
                ' cross flow
                ARI.DU = ARI.TE - ARI.AirT2
                ARI.DeltaTEnt = ARI.TU - ARI.T1_Entering_DryBulb
            End If

            ' Refrigerant sides use the saturation temperature at both ends, overriding the end
            ' differences set above. Only the air temperatures then vary.
            If ARI.FreoNum > 0 Then
                ARI.TempDiffer = ARI.FluidSaturTempAtDewPoint - ARI.T1_Entering_DryBulb
                ARI.DeltaTEnt = ARI.TempDiffer
                ARI.DU = ARI.FluidSaturTempAtDewPoint - ARI.AirT2
            End If

            ' Any non-positive end difference gives DTM 0 instead of a log of a non-positive
            ' number.
            If ARI.DeltaTEnt <= 0 Or ARI.DU <= 0 Then
                ARI.DTM = 0
            ElseIf Math.Abs(ARI.DeltaTEnt / ARI.DU - 1) < 0.001 Then
                ARI.DTM = (ARI.DeltaTEnt + ARI.DU) / 2
            Else
                ARI.DTM = (ARI.DeltaTEnt - ARI.DU) / Math.Log(ARI.DeltaTEnt / ARI.DU)
            End If
        End If
    End Sub

    '   
    '**************************************************************************************
    '*                        SUBROUTINE MINCIRCUITNUM                                    *
    '*                                                                                    *
    '*  This subroutine has the following functions:                                      *
    '*     - Compute recommended number of circuits if the input is zero.                 *
    '**************************************************************************************
    Sub MinCircuitNum()
        'S17718 start

        ' compute minimum number of circuits
        ' freon
        If ARI.FreoNum > 0 Then
            ' FreonDPW is overwritten here with the drop allowed for the current TempDiffer.
            ARI.FreonDPW = ARI.TempDiffer * ARI.mH2oPerGrado

            If ARI.IsSprayCoil Then
                ARI.MinCircNum = 1
            Else
                ' The drop varies as NC^-2.8 (velocity^1.8 times length per circuit), so solving
                ' for NC takes the power 1/2.8 = 5/14. The water formula uses 1.78 and 1/2.78 for
                ' the same reason.
                ARI.MinCircNum = (ARI.DpParmP9 * ARI.TotEquivLen / ARI.FreonDPW * (ARI.QW * ARI.LiqDensity / ARI.GasDensity * ARI.MeanGasFract / ARI.TubeSection) ^ 1.8) ^ (5 / 14)
            End If
            ' Glycol
        ElseIf ARI.IsGlycol Then
            ARI.MinCircNum = (ARI.TubParmPT * ARI.TotEquivLen / ARI.MaxDPW * (ARI.QW / ARI.TubeSection) ^ 1.8) ^ (5 / 14)
            ARI.VW = ARI.QW / (ARI.MinCircNum * ARI.TubeSection)
            ARI.NumOfRey = ARI.TubParmP1 * ARI.VW
            ' If the turbulent estimate gives a Reynolds number under 1500, the count is
            ' recomputed with the laminar law, where the drop varies as NC^-2, hence the power
            ' 0.5.
            If ARI.NumOfRey < 1500 Then
                ARI.MinCircNum = (ARI.TubParmPL * ARI.TotEquivLen / ARI.MaxDPW * ARI.QW / ARI.TubeSection) ^ 0.5
            End If
        Else
            ' Water
            ARI.MinCircNum = (ARI.DPW0 * ARI.TotEquivLen / ARI.MaxDPW * (ARI.QW / ARI.TubeSection) ^ 1.78) ^ (1 / 2.78)
            ' Above 100 degrees, a second lower bound from a velocity limit falling with TE
            ' applies. CShort rounds to nearest, ties to even, and throws past 32767.
            If ARI.TE > 100 Then
                Dim Tei As Single = 9377 / ARI.TE ^ 1.859
                Dim xj As Short = CShort(ARI.QW / ARI.TubeSection / Tei)
                If xj > ARI.MinCircNum Then ARI.MinCircNum = xj
            End If

        End If
    End Sub

    '   
    '**************************************************************************************
    '*                        SUBROUTINE CHECHCIRCUITS                                    *
    '*                                                                                    *
    '*  This subroutine has the following functions:                                      *
    '*     - Set a fape if the total number of circuits is n circuit is not possible      *
    '*       based on some geometric rules and on the working fluid                       *
    '**************************************************************************************
    Public Sub ChechCircuits()

        'error messaging added 92k
        Dim CxR As Single

        ARI.CircNotPossib = 0
        If ARI.NC <= 0 Then
            'S17946 did not check for nc <= 0 before - cntl here for consistency
            ARI.CircNotPossib = -1
        Else
            ' CxR is tubes per circuit, rounded half up by Fix(x + 0.5). When NC <= 0, CxR stays
            ' 0, but the flag is already set.
            CxR = ARI.NR * ARI.NT / ARI.NC
            If ARI.HalfRow Then
                CxR = ARI.RealTotNT / ARI.NC
            End If
            CxR = Fix(CxR + 0.5)
        End If

        'S18111 start
        If ARI.Geometria = ARI.GeoCod.P3016 Then
            ' p30-16
            ' 135 degree elbow return -- continuous, tapered header
            If CxR < 2 Then ARI.CircNotPossib = -1
            If ARI.NR >= 6 And ARI.NR <= 12 Then
                ' For P3016, 9 to 12 rows need at least 6 tubes per circuit, and 6 to 8 rows need
                ' at least 4.
                If ARI.NR > 8 And CxR < 6 Then
                    ARI.CircNotPossib = -1
                ElseIf CxR < 4 Then
                    ARI.CircNotPossib = -1
                End If
            End If

        Else
            ' 180 degree return
            If ARI.TubMat > 4 And ARI.NC > ARI.NT * 2 Then ARI.CircNotPossib = -1

            ' one circuit coil
            If CxR < 2 And ARI.FluidoInt <> ARI.FluidCod.Vapore Then ARI.CircNotPossib = -1
            'S18111 end

            If ARI.NR >= 9 And ARI.NR <= 12 Then
                If CxR < 4 Then ARI.CircNotPossib = -1
            End If

        End If

        ' The flag is -1, which VB treats as True.
        If ARI.CircNotPossib Then
            ARI.ErMesg = "circuiting not possible"
        End If

    End Sub

    '   
    '**************************************************************************************
    '*                        SUBROUTINE CHECHVELOCITY                                    *
    '*                                                                                    *
    '*  This subroutine has the following functions:                                      *
    '*     - Check if fluid velocity is within the range of applicability                 *
    '*                                                                                    *
    '**************************************************************************************
    Sub ChechVelocity()
        ARI.WaterHighVel = 0
        ARI.SteamHighVel = 0
        'S19884 also issue rating limit message for high velocity on steam coils
        If ARI.FluidoInt = ARI.FluidCod.Vapore And ARI.GasVelocity > 15 Then
            ARI.ErMesg = "Steam high velocity"
            ARI.SteamHighVel = -1
            PrintErMsg()
            ARI.ErMesg = "                              "
        End If

        If ARI.FreoNum = 0 And Not ARI.IsGlycol And ARI.VW > 2.3 Then
            ARI.ErMesg = "high Water velocity"
            ARI.WaterHighVel = -1
            PrintErMsg()
            ARI.ErMesg = "                              "
        End If

    End Sub

    '   
    '**************************************************************************************
    '*                        SUBROUTINE CONCLUSIVESECTION                                *
    '*                                                                                    *
    '*  This subroutine has the following functions:                                      *
    '*     - Append to the result string additional alphabetic information                *
    '*     - Calculate resuce coil heigh for the capacity matching percentage distributc  *
    '*     - Compute the heat transfer capacity recovery parameter from the airflides     *
    '*     - Compute the final temperature of the air leaving the resuced heigth coil     *
    '*     - Compute the final relative humidity of the air leaving the resuced heigth    *
    '*     - Recalculate the condensed water from the resuced height                      *
    '*     - Compute the water/freon pressure drop and velocity                           *
    '**************************************************************************************
    Sub ConclusiveSection()
        ' Fluid codes above 6 are classed with water and glycol.
        If ARI.FluidoInt = ARI.FluidCod.Acqua Or ARI.FluidoInt = ARI.FluidCod.Glycol Or ARI.FluidoInt > 6 Then
            'The Person enter if he used standard tubes and stadard fins 
            If ARI.T1_Entering_DryBulb > ARI.TE Then ARI.FunctionString = "AR"
            If ARI.T1_Entering_DryBulb < ARI.TE And ARI.TE > 110 Then ARI.FunctionString = "AS"
            If ARI.T1_Entering_DryBulb < ARI.TE And ARI.TE <= 110 Then ARI.FunctionString = "AC"
        ElseIf ARI.FluidoInt = ARI.FluidCod.Vapore Then
            ARI.FunctionString = "VA"
        ElseIf ARI.FluidoInt = ARI.FluidCod.Freon Then
            If ARI.T1_Entering_DryBulb < ARI.AirT2 Then
                ARI.FunctionString = "CO"
            Else
                ARI.FunctionString = "ED"
                If ARI.CoilFeedCode = ARI.FeedCod.Pompa Then ARI.FunctionString = "P"
            End If
        ElseIf ARI.FluidoInt = ARI.FluidCod.Speciale Then
            ARI.FunctionString = "FS"
        Else
            ARI.FunctionString = "OD"
        End If

        If ARI.ExecAriCalc Then
            'S23315 ari dp already computed in ariloop
            ARI.DPAmmH2O = ARI.AirPressDrop
            'completed adding dp to ari data (from ariloop routine)
        Else
            ARI.DPAmmH2O = ARI.AirPressDrop / ARI.PRESS_Ata
            If ARI.NR = 1 And ARI.HalfTubeHeight <> 0 Then
                'dry coil half rows
                'S20175 fix this code for dryhalfrows, correct NT on next line, corrected values of sum of vel and march for DPheight to NT+half and A1F to the resized coil
                ARI.DPAmmH2O = ARI.NT / (ARI.NT + ARI.HalfTubeHeight)
                ARI.DPAmmH2O = ARI.AirPressDrop * ARI.DPAmmH2O ^ ARI.DpaVelExpo
            End If

        End If

        ' The factor is (1 + mean of x1 and x2 / 1000)^2.
        If ARI.IsSolventConden Then ARI.DPAmmH2O = ARI.DPAmmH2O * (1 + 0.5 * (ARI.x1 + ARI.x2) * 0.001) ^ 2

        ' 999 marks an uncomputable rating. Otherwise, rows scale with the power ratio. For
        ' example, NR 4, 8000 required and 10000 computed gives 3.2 rows.
        If ARI.CalcPower <= 0.000001 Then
            ARI.NrReq = 999
            ARI.ErMesg = "UNABLE TO CALCULATE PERFORMANCE WITH THESE INPUT DATA"
        ElseIf ARI.ExecAriCalc = 0 Then
            ARI.NrReq = ARI.NR * ARI.ReqPowerKcalh / ARI.CalcPower
        End If
        If ARI.HalfRow And ARI.CalcPower > 0.000001 Then ARI.NrReq = ARI.NrReq / 2

        'stored required information
        ARI.T2Reqrd = ARI.AirT2
        ARI.UR2R = ARI.UR2
        ARI.UmidRel2 = ARI.UR2

        ' compute condensated water 
        Dim x1 As Single = ARI.x1
        ' Scaled by 1000 to match the units of x1. If the leaving humidity exceeds x1,
        ' Condensed_water is negative.
        Dim ua2 As Single = AbsHumid(ARI.AirT2, ARI.UR2, ARI.PRESS_Ata) * 1000
        Dim qg As Single = ARI.WA60 / 1000 * 3600
        ARI.Condensed_water = (x1 - ua2) / 1000 * qg

        If ARI.FreoNum > 0 Then
            ARI.DPWmH2O = ARI.FreonDPW
            ' Steam and FreoNum 33 report gas velocity. With warmer entering air and Ricircolo
            ' above 1.01, it is divided by Ricircolo.
            If ARI.FluidoInt = ARI.FluidCod.Vapore Or ARI.FreoNum = 33 Then
                ARI.VW = ARI.GasVelocity
                If ARI.T1_Entering_DryBulb > ARI.TE Then
                    If DecP(ARI.Dati.Ricircolo) > 1.01 Then
                        ARI.VW = ARI.GasVelocity / DecP(ARI.Dati.Ricircolo)
                    End If
                End If
            End If
        End If
    End Sub

End Module
