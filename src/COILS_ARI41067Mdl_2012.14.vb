' Rates a coil by running a fixed sequence of sizing steps that all read and write the shared ARI
' state. Nucleo does the first-section sizing, then follows either the cooling or the heating row
' cycle, limits the row count, and computes air pressure drop and leaving air conditions. A
' failure shows as an ErMesg whose first character is not a blank, and Nucleo stops at each check
' once that happens. Other routines store per-fin-spacing results in ARI.Solution, keep the
' cheapest priced one, and derive the tube pitch label and tube outer diameter from the geometry
' code.
Option Compare Text

Partial Module COILS_ARI41067Mdl_2012

    Sub Nucleo()
        Call Section1Calc()
        ' A leading non-blank character in ErMesg means the previous step failed, so nothing
        ' further is computed.
        If Left(ARI.ErMesg, 1) <> " " Then Exit Sub
        ' HeatOrCool 2 takes the cooling path; any other value takes the heating path.
        If ARI.HeatOrCool = 2 Then
            Call CoolingSectionA()
            Call CoolingRowsCycle()
            ' This runs before the error check, so a row count above NR2 without a fixed row input
            ' stops here.
            Call ChkMaxRows()
            If Left(ARI.ErMesg, 1) <> " " Then Exit Sub
            Call CalcDPAria()
            Call CalcAirOffConditions()
        Else
            Call HeatingDTM()
            Call HeatingRowsCycle()
            Call ChkMaxRows()
            If Left(ARI.ErMesg, 1) <> " " Then Exit Sub
            ' On a spray coil the leaving temperature is taken from T2_Leaving_dry_bulb and
            ' relative humidity is not recomputed.
            If ARI.IsSprayCoil Then ARI.AirT2 = ARI.T2_Leaving_dry_bulb
            If ARI.IsSprayCoil Then
            Else
                If ARI.UmidRel1 > 0 Then
                    ' Leaving enthalpy is entering enthalpy plus power over air mass, using 1.225
                    ' times StdMCH; e.g. J1AirIn 10, power 12250, StdMCH 1000 gives 10 +
                    ' 12250/1225 = 20.
                    Dim qt As Single = ARI.J1AirIn + ARI.ReqPowerKcalh / (1.225 * ARI.StdMCH)
                    ARI.UR2 = Rel_Umid(ARI.AirT2, Abs_Humid_2_kcal(ARI.AirT2, qt), ARI.PRESS_Ata)
                    ' A negative computed humidity is clamped to zero.
                    If ARI.UR2 < 0 Then ARI.UR2 = 0
                End If
            End If
            Call CalcDPAria()
        End If
        ' When both client and reference start with "6021", the fin-spacing check below is
        ' skipped.
        If (Left(ARI.Dati.Cliente, 4) = "6021") And (Left(ARI.Dati.riferim, 4) = "6021") Then Exit Sub
        If ARI.FinCod.MATER = 7 And ARI.Geometria = ARI.GeoCod.P6021 And ARI.PA < 4.5 And ARI.NR > 4 Then
            ARI.ErMesg = "WRONG FIN SPACING FOR FE-ZN WITH NR>4"
            ' With RDT set, the error is kept and returned; otherwise it is shown through
            ' LOCALSMsg and ErMesg is reset to blanks, so the result still counts as valid.
            If ARI.RDT Then Exit Sub
            Call LOCALSMsg()
            ARI.ErMesg = "                              "
        End If
    End Sub
    ''' <summary>
    ''' A positive NR2 is the row limit, and zero disables it. An excess NR is cut to NR2 only when
    ''' NrInput is positive; otherwise an error is set.
    ''' </summary>
    Private Sub ChkMaxRows()
        If ARI.NR2 > 0 Then
            If ARI.NR > ARI.NR2 Then
                If ARI.NrInput > 0 Then
                    ARI.NR = ARI.NR2
                Else
                    ARI.ErMesg = "MORE THEN 40 rows required"
                    Exit Sub
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs only in DLL mode, with fin spacing input starting with "F" or equal to "-1", a range
    ''' wider than one index, and prices enabled.
    ''' </summary>
    Sub SelectcMostEconom()
        If ARI.ISDLL = 0 Then Exit Sub
        If UCase(Left(ARI.Dati.PA, 1)) = "F" Then
        ElseIf Trim(ARI.Dati.PA) = "-1" Then
        Else
            Exit Sub
        End If
        If ARI.FinSpcs.IDX1 = ARI.FinSpcs.IDX2 Then Exit Sub
        If Not ARI.ConPrezzi Then Exit Sub
        Dim i As Int16
        Dim II As Int16
        Dim k As Int16
        k = 0
        ' Solution slots are offset so that IDX1 maps to slot 0. k becomes Not 0 = -1, which is
        ' True, once any slot has a nonzero price.
        For i = ARI.FinSpcs.IDX1 To ARI.FinSpcs.IDX2
            II = i - ARI.FinSpcs.IDX1
            If ARI.Solution(II).Prezzo <> 0.0 Then
                k = Not k
                Exit For
            End If
        Next
        If Not k Then Exit Sub
        k = 0
        ' A zero price counts as missing. k tracks the lowest nonzero price, starting from slot 0;
        ' prices 0, 120, 95 move k to 1, then to 2.
        For i = ARI.FinSpcs.IDX1 + 1 To ARI.FinSpcs.IDX2
            II = i - ARI.FinSpcs.IDX1
            If ARI.Solution(II).Prezzo <> 0.0 AndAlso (ARI.Solution(k).Prezzo = 0.0 OrElse ARI.Solution(II).Prezzo < ARI.Solution(k).Prezzo) Then k = II
        Next
        ' The winner is copied into slot 0, and the range shrinks to a single index.
        If k Then ARI.Solution(0) = ARI.Solution(k)
        ARI.FinSpcs.IDX1 = 1
        ARI.FinSpcs.IDX2 = 1
    End Sub
    ''' <summary>
    ''' Copies the current results into the Solution slot for FinSpacIDX, so SelectcMostEconom can
    ''' compare their prices.
    ''' </summary>
    Public Sub SaveCalcValsOfFinSpac()
        Dim i As Int16
        i = ARI.FinSpacIDX
        ARI.Solution(i).CapilDiamOut = ARI.Capil.DiamOut
        ARI.Solution(i).CoilFTA = ARI.CoilFTA
        ARI.Solution(i).CoilFTB = ARI.CoilFTB
        ARI.Solution(i).CoilWeight = ARI.CoilWeight
        ARI.Solution(i).DeltaTDrop = ARI.DeltaTDrop
        ARI.Solution(i).DPAmmH2O = ARI.DPAmmH2O
        ARI.Solution(i).DPWmH2O = ARI.DPWmH2O
        ARI.Solution(i).FrameDepth = ARI.FrameDepth
        ARI.Solution(i).HalfRow = ARI.HalfRow
        ARI.Solution(i).IA = ARI.IA
        ARI.Solution(i).InletConnection = ARI.InletConnection
        ARI.Solution(i).NC = ARI.NC
        ARI.Solution(i).NR = ARI.NR
        ARI.Solution(i).NrReq = ARI.NrReq
        ARI.Solution(i).OutConnection = ARI.OutConnection
        ARI.Solution(i).PA = ARI.PA
        ARI.Solution(i).Prezzo = ARI.Prezzo
        ARI.Solution(i).QuotB = ARI.QuotB
        ARI.Solution(i).QW = ARI.QW
        ARI.Solution(i).RC = ARI.RC
        ARI.Solution(i).RealTotNT = ARI.RealTotNT
        ARI.Solution(i).ReqrdT2 = ARI.T2Reqrd
        ARI.Solution(i).TS2 = ARI.TS2
        ARI.Solution(i).TU = ARI.TU
        ARI.Solution(i).UR2R = ARI.UR2R
        ARI.Solution(i).VW = ARI.VW
        ARI.Solution(i).ReqPowerKcalh = ARI.ReqPowerKcalh
        ARI.Solution(i).YF = ARI.YF
    End Sub
    Sub Section1Calc()
        Call TubParmCalc()
        'calc dell'aria2
        ARI.AirT2 = ARI.ReqPowerKcalh / (1.225 * ARI.CpAriaUmid_kcal * ARI.StdMCH)
        If ARI.HeatOrCool = 1 Then
            ARI.AirT2 = ARI.AirT2 + ARI.T1_Entering_DryBulb
        Else
            ARI.AirT2 = ARI.T1_Entering_DryBulb - ARI.AirT2
        End If
        'calc del liquido TU
        If ARI.FreoNum > 0 Then
            ARI.QW = ARI.ReqPowerKcalh / (ARI.FreonDJ * ARI.LiqDensity)
        Else
            ' Without an input flow, flow comes from the TE–TU difference; e.g. power 10000, heat
            ' capacity 1, density 1000, TE 7, TU 12 gives 10000/1000/5 = 2. With an input flow, TU
            ' is derived instead.
            If Not ARI.IsQwFromInput Then
                ARI.QW = ARI.ReqPowerKcalh / (ARI.LiqHeatCapac * ARI.LiqDensity)
                If ARI.HeatOrCool = 2 Then
                    ARI.QW = ARI.QW / (ARI.TU - ARI.TE)
                Else
                    ARI.QW = ARI.QW / (ARI.TE - ARI.TU)
                End If
            Else
                ARI.TU = ARI.ReqPowerKcalh / (ARI.QW * ARI.LiqHeatCapac * ARI.LiqDensity)
                If ARI.HeatOrCool = 2 Then
                    ARI.TU = ARI.TE + ARI.TU
                Else
                    ARI.TU = ARI.TE - ARI.TU
                End If
            End If
        End If
        ARI.TubeSection = 2.82 * ARI.CoilTubeDiamIn * ARI.CoilTubeDiamIn
    End Sub
    Sub GivePasso()
        If ARI.IsGeomSpec Then
            ' A specific geometry builds the label as "P", then the pitch, then "-" and the outer
            ' diameter rounded to an integer.
            ARI.PASSO = "P" & Format(ARI.GeomSpec.TubePitch, "") & "-" & Format(ARI.GeomSpec.CoilTubeOutDiam, "0")
            Exit Sub
        End If
        ' Each geometry code owns a 7-character slot; Geometria 2 starts at 8 and gives "P30-16 ".
        ARI.PASSO = Mid("P60-16 P30-16 P30-12 P60-21 P38-3/8P45-1/2P50-1/2P60-16 P30-12 P40-16 P25-22 P25-25 P54-40", ARI.Geometria * 7 - 6, 7)
    End Sub
    Public Sub TubDiam()
        ' The first matching branch wins. A ".001" PA selects special diameters before the general
        ' geometry and material rules.
        If ARI.Dati.PA = ".001" And ARI.Geometria = ARI.GeoCod.P3838 And (ARI.TubMat = ARI.TubCod.Aisi304 Or ARI.TubMat = ARI.TubCod.Aisi316) Then
            ARI.CoilTubeOutDiam = 15.7
        ElseIf ARI.Dati.PA = ".001" And (ARI.Geometria = ARI.GeoCod.P4016 Or ARI.Geometria = ARI.GeoCod.P6016 Or ARI.Geometria = ARI.GeoCod.P3016) Then
            ARI.CoilTubeOutDiam = 15.7
        ElseIf ARI.Dati.PA = ".001" And ARI.Geometria = ARI.GeoCod.P6021 Then
            ARI.CoilTubeOutDiam = 21.3
        ElseIf ARI.Dati.PA = ".001" And ARI.Geometria = ARI.GeoCod.P3012 Then
            ARI.CoilTubeOutDiam = 11.5
        ElseIf ARI.Geometria = ARI.GeoCod.P3838 And ARI.TubMat < 3 Then
            ARI.CoilTubeOutDiam = 16
        ElseIf ARI.Geometria = ARI.GeoCod.P6021 And ARI.TubMat = ARI.TubCod.FeZn Then
            ARI.CoilTubeOutDiam = 21
        ElseIf ARI.Geometria = ARI.GeoCod.P2522 Or ARI.Geometria = ARI.GeoCod.P2525 Then
            ARI.CoilTubeOutDiam = 9.95
        ElseIf ARI.Geometria = ARI.GeoCod.P5440 Then
            ARI.CoilTubeOutDiam = 22
        Else
            ' The fallback reads a 5-character field; Geometria 3 starts at 11, reads "12.20", and
            ' Val gives 12.2.
            ARI.CoilTubeOutDiam = Val(Mid("16.5016.5012.2021.7017.2021.3021.3016.5012.2 16.50", ARI.Geometria * 5 - 4, 5))
        End If
    End Sub
    Public Sub ReadGeomSpec()
    End Sub
End Module
