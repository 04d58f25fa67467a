' Validates and prepares coil-calculation input held in the shared ARI state, then derives
' fin-spacing ranges, the surface factor, refrigerant codes and tube-side heat-transfer
' parameters. Each check reports by writing a "WARNING:" text into ARI.ErMesg, and a message whose
' first character is a space means no message. CheckDataCycle resets calculated values, runs the
' conversion and check routines in a fixed order and reads ErMesg after each step. When ARI.RDT is
' set it stops at the first message; otherwise it shows warnings through LOCALSMsg and goes on.
' Option Compare Text makes every string equality here, such as client and pitch names,
' case-insensitive.
Option Compare Text
Partial Module COILS_ARI41067Mdl_2012
    ''' <summary>
    ''' Decides whether the fin spacing is fixed and checks it against geometry and fin material.
    ''' With ARI.RDT set the first warning ends the method; otherwise a later warning overwrites an
    ''' earlier one in ErMesg.
    ''' </summary>
    Public Sub CheckInput1()

        ARI.PA = DecP(ARI.Dati.PA)
        ' In selection and multi-print cycles a spacing of 0 or -1 means the spacing may vary, so
        ' PA is normalized to 0. Outside these cycles IsFixedFinSpac keeps its previous value.
        If (ARI.CicloSelezione Or ARI.CicloStampaMultipla) Then
            ARI.IsFixedFinSpac = True
            If (ARI.PA = 0 Or ARI.PA = -1) Then
                ARI.IsFixedFinSpac = False
                ARI.PA = 0
            End If
        End If

        ' Special geometries skip only the pitch check; the galvanized check below still applies.
        If ARI.IsGeomSpec Then GoTo sk_Tbsuper
        ' The first case needs a fixed spacing under 2.5 on P6021 with fin material code above 1.
        ' The second flags P6016 spacing above 6 for fin codes above 1 and below 8, whether the
        ' spacing is fixed or not.
        If ((ARI.Geometria = ARI.GeoCod.P6021 And ARI.FinCod.MATER > 1 And ARI.PA < 2.5) And ARI.IsFixedFinSpac) Or (ARI.Geometria = ARI.GeoCod.P6016 And ARI.PA > 6 And ARI.FinCod.MATER > 1 And ARI.FinCod.MATER < 8) Then
            ARI.ErMesg = "WARNING: mistaken fin spacing"
            If ARI.RDT Then Exit Sub
        End If

sk_Tbsuper:
        ' Galvanized tubes with fin material 7 need a fixed spacing of at least 3.9; a free
        ' spacing is never flagged here.
        If ((ARI.TubMat = ARI.TubCod.FeZn And ARI.FinCod.MATER = 7) And ARI.IsFixedFinSpac And (ARI.PA < 3.9)) Then
            ARI.ErMesg = "WARNING: fin spacing  FeZn < 4 "
            If ARI.RDT Then Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Checks tube material against the internal fluid, then face dimensions A and B against limits
    ''' that depend on client, Overall mode, geometry and vertical coil count. For dimension
    ''' messages in RDT mode, a positive FiltroDimensioni shows the message at once and clears it so
    ''' checking continues; otherwise the method stops.
    ''' </summary>
    Public Sub CheckInput2()
        Dim c As String
        Dim ComparedDim As Short
        Dim CompareDimB As Short
        'CheckInput2-----------------------------------------------------------------------------
        If (ARI.FluidoInt = ARI.FluidCod.Vapore And (ARI.TubMat < 5 Or ARI.TubMat = ARI.TubCod.alum)) Then
            ARI.ErMesg = "WARNING: tube material not suitable for steam"
            If ARI.RDT Then Exit Sub
        End If
        If ARI.FluidoInt = ARI.FluidCod.Freon Then
            If ARI.FreoNum = ARI.FreoCod.Ammonia Then
                If (ARI.TubMat = ARI.TubCod.Cu Or ARI.TubMat = ARI.TubCod.CuSn Or ARI.TubMat = ARI.TubCod.CuNi10 _
                    Or ARI.TubMat = ARI.TubCod.CuNi30 Or ARI.TubMat = ARI.TubCod.alum) Then
                    ARI.ErMesg = "WARNING: tube material not suitable for AMMONIA"
                    If ARI.RDT Then Exit Sub
                End If
            End If
        End If

        ComparedDim = 1600


        c = RTrim(ARI.REGISTRATION.Cliente)
        If c = "AIRCOIL" Then ComparedDim = 2280
        If (ARI.TubMat = ARI.TubCod.FeZn And ARI.FinCod.MATER = 7 And ARI.QuotB > ComparedDim) Then
            ARI.ErMesg = "WARNING: dimension B >" & Str(ComparedDim) & " galva. not possible"
            If ARI.RDT Then
                If Val(ARI.PERM.FiltroDimensioni) > 0 Then
                    LOCALSMsg()
                    ARI.ErMesg = "                              "
                Else
                    Exit Sub
                End If
            End If
        End If

        ' CompareDimB is the limit on A and ComparedDim the per-coil limit on B. Later assignments
        ' override earlier ones, so AIREDIF or FACO beats WRG, and a geometry code below 4 raises
        ' the A limit to 8000 even in Overall mode.
        CompareDimB = 5600
        ComparedDim = 2400
        If c = "WRG" Or c = "WRGD" Then ComparedDim = 2520
        If c = "AIREDIF" Or CLIEN("FACO") Then ComparedDim = 5000

        If ARI.Overall Then
            CompareDimB = 5900
            ' Overall sizes add 80 to the B limit, so WRG gives 2600.
            ComparedDim = ComparedDim + 80
        End If
        If ARI.Geometria < 4 Then CompareDimB = 8000
        If c = "VANSPAL" Or c = "VANSPCLI" Then CompareDimB = 8600

        If (ARI.IA > CompareDimB) Then
            ARI.ErMesg = "WARNING: dimension A >" & Str(CompareDimB)
            If ARI.RDT Then
                If Val(ARI.PERM.FiltroDimensioni) > 0 Then
                    LOCALSMsg()
                    ARI.ErMesg = "                              "
                Else
                    Exit Sub
                End If
            End If
        End If
        ' Example: WRG, Overall mode and 2 vertical coils give (2520+80)*2 = 5200. The product is
        ' stored in a Short, so it must stay within the Short range.
        ComparedDim = ComparedDim * ARI.NumOfVerticCoils

        If ARI.QuotB > ComparedDim Then
            ARI.ErMesg = "WARNING: dimension B >" & Str(ComparedDim)
            If ARI.RDT Then
                If Val(ARI.PERM.FiltroDimensioni) > 0 Then
                    LOCALSMsg()
                    ARI.ErMesg = "                              "
                Else
                    Exit Sub
                End If
            End If
        End If
        'CheckInput2-----------------------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' Fills FinSpcs.Vals with candidate spacings and sets IDX1..IDX2 as the slice to try. A fixed
    ''' spacing leaves both indexes at 1. Within each branch, later matches override earlier ones.
    ''' </summary>
    Public Sub FinSpacingValues()

        ARI.FinSpcs.IDX2 = 1 : ARI.FinSpcs.IDX1 = 1

        If ARI.IsFixedFinSpac Then Exit Sub
        If Trim(ARI.PASSO) = "P60-21" Then
            ' The table runs from 2.0 to 8 in slots 1 to 8. The default slice 2..5 is 2.5 to 5; a
            ' PA of -1 moves it to 5 to 8, and FeZn fins, tested last, give 4 to 8.
            ARI.FinSpcs.Vals(1) = 2.0 : ARI.FinSpcs.Vals(2) = 2.5 : ARI.FinSpcs.Vals(3) = 3.0 : ARI.FinSpcs.Vals(4) = 4.0 : ARI.FinSpcs.Vals(5) = 5
            ARI.FinSpcs.Vals(6) = 6 : ARI.FinSpcs.Vals(7) = 7 : ARI.FinSpcs.Vals(8) = 8 : ARI.FinSpcs.IDX1 = 2 : ARI.FinSpcs.IDX2 = 5
            If Utils.DecP(ARI.Dati.PA) = -1 Then ARI.FinSpcs.IDX1 = 5 : ARI.FinSpcs.IDX2 = 8
            If ARI.FinCod.MATER = ARI.FinCod.FeZn Then ARI.FinSpcs.IDX1 = 4 : ARI.FinSpcs.IDX2 = 8

        Else
            ' The table runs from 1.6 to 8 in slots 1 to 9, and the default slice is 1.6 to 4.0.
            ' Example: HeatOrCool 2 on P30-12 gives slots 2..4, which is 2.0 to 3.
            ARI.FinSpcs.Vals(1) = 1.6 : ARI.FinSpcs.Vals(2) = 2.0 : ARI.FinSpcs.Vals(3) = 2.5 : ARI.FinSpcs.Vals(4) = 3 : ARI.FinSpcs.Vals(5) = 4.0
            ARI.FinSpcs.Vals(6) = 5 : ARI.FinSpcs.Vals(7) = 6 : ARI.FinSpcs.Vals(8) = 7 : ARI.FinSpcs.Vals(9) = 8 : ARI.FinSpcs.IDX1 = 1 : ARI.FinSpcs.IDX2 = 5
            If ARI.HeatOrCool = 2 Then
                ARI.FinSpcs.IDX1 = 2
            End If
            If Trim(ARI.PASSO) = "P30-12" Or Trim(ARI.PASSO) = "P30-16" Then
                ARI.FinSpcs.IDX2 = 4
            End If
            If ARI.FinCod.MATER = ARI.FinCod.CuSn Then
                ARI.FinSpcs.IDX1 = 3
            End If
            ' These geometry rules reset both ends, so they replace any earlier IDX1/IDX2 change.
            ' Aluminium fins with PA -1 on P6016 or P4016 end up with 5 to 8.
            If (ARI.Geometria = ARI.GeoCod.P6016 And (ARI.FinCod.MATER = ARI.FinCod.Aisi304 Or ARI.FinCod.MATER = ARI.FinCod.Aisi316)) Then ARI.FinSpcs.IDX1 = 2 : ARI.FinSpcs.IDX2 = 6
            If ((ARI.Geometria = ARI.GeoCod.P6016 Or ARI.Geometria = ARI.GeoCod.P4016) And ARI.FinCod.MATER = ARI.FinCod.alumin And Utils.DecP(ARI.Dati.PA) = -1) Then ARI.FinSpcs.IDX1 = 6 : ARI.FinSpcs.IDX2 = 9
        End If

    End Sub

    ''' <summary>
    ''' Sets the surface factor and power tolerance. Under ExecAriCalc without factors they are
    ''' forced to 1 and 0.
    ''' </summary>
    Public Sub SurfaceFactor()
        Dim F0 As Single
        If ARI.ExecAriCalc Then
            If Not ARI.WithFactors Then
                ARI.SurfFactVal = 1
                ARI.PowerTolerPerc = 0
                Exit Sub
            End If
        End If
        F0 = DecP(ARI.Dati.FC)
        ' Under ExecAriCalc the entered factor is used unchanged; only the other path applies the
        ' tube-material multipliers.
        If ARI.ExecAriCalc Then GoTo sk_GoToFine
        ' Example: FC 0.9 on geometry 3 with fin code 2 and FeZn tubes gives 0.9*1.1 = 0.99.
        If ARI.Geometria <= 4 And ARI.FinCod.MATER < 6 Then
            If ARI.TubMat = ARI.TubCod.Fe Or ARI.TubMat = ARI.TubCod.FeZn Then F0 = F0 * 1.1
            If ARI.TubMat = ARI.TubCod.Aisi304 Or ARI.TubMat = ARI.TubCod.Aisi316 Then F0 = F0 * 1.2
            If ARI.TubMat = ARI.TubCod.CuNi10 Or ARI.TubMat = ARI.TubCod.CuNi30 Then F0 = F0 * 1.15
        End If

sk_GoToFine:
        ' A zero or unparsable factor stays zero through the multipliers and becomes 1 here,
        ' meaning no correction.
        If F0 = 0 Then F0 = 1
        ARI.SurfFactVal = F0
        ARI.PowerTolerPerc = DecP(ARI.Dati.TOLER)

    End Sub

    Public Sub AzzerCalculatedVals()
        ARI.UmidRel1 = 0 : ARI.EnteringWB = 0 : ARI.J1AirIn = 0 : ARI.X1gg = 0 : ARI.UmidRel2 = 0 : ARI.LeavingWB = 0 : ARI.J2AirIn = 0 : ARI.X2gg = 0 : ARI.T2Reqrd = 0
        ' Unlike the other values, specific weight and specific heat are reset to 1, not 0.
        ARI.UR2R = 0 : ARI.RC = 0 : ARI.QW = 0 : ARI.VW = 0 : ARI.DPWmH2O = 0 : ARI.PesoSpecif = 1 : ARI.CalSpecif = 1 : ARI.LiqConductiv = 0 : ARI.VIS = 0
        ARI.DeltaTDrop = 0
    End Sub

    ''' <summary>
    ''' Resolves NewRefNum and FreoNum from the entered refrigerant number. For fluids other than
    ''' steam and freon NewRefNum is left untouched, so FreoNum takes its previous value.
    ''' </summary>
    Public Sub ConverFreoCodes()

        ARI.IsNewRefr = True
        If (Left(Trim(ARI.Dati.TBU1), 1) = "?") Then ARI.IsNewRefr = False

        If ARI.FluidoInt = ARI.FluidCod.Vapore Then
            ARI.NewRefNum = ARI.FreoCod.Steam
        End If
        If ARI.FluidoInt = ARI.FluidCod.Freon Then
            ' Code 15 takes the refrigerant code as the character code of the first character of
            ' NewRefr, so that field must not be empty.
            If Val(ARI.Dati.numRefrig) = 15 Then                'Ammoniaca
                ARI.NewRefNum = Asc(ARI.Dati.NewRefr)
            Else
                Dim oldvalueref As Short
                ' Val yields 0 for non-numeric text. Codes not matched below pass through
                ' unchanged.
                oldvalueref = CShort(Val(ARI.Dati.numRefrig))
                If oldvalueref = ARI.FreoCodOld.R12 Then
                    oldvalueref = ARI.FreoCod.R12
                ElseIf oldvalueref = ARI.FreoCodOld.R22 Then
                    oldvalueref = ARI.FreoCod.R22
                ElseIf oldvalueref = ARI.FreoCodOld.R502 Then
                    oldvalueref = ARI.FreoCod.R502
                ElseIf oldvalueref = ARI.FreoCodOld.R134a Then
                    oldvalueref = ARI.FreoCod.R134a
                ElseIf oldvalueref = ARI.FreoCodOld.NH3 Then
                    oldvalueref = ARI.FreoCod.Ammonia
                ElseIf oldvalueref = ARI.FreoCodOld.R407C Then
                    oldvalueref = ARI.FreoCod.R407C
                ElseIf oldvalueref = ARI.FreoCodOld.R404A Then
                    oldvalueref = ARI.FreoCod.R404A
                ElseIf oldvalueref = ARI.FreoCodOld.R124 Then
                    oldvalueref = ARI.FreoCod.R124
                ElseIf oldvalueref = ARI.FreoCodOld.R507 Then
                    oldvalueref = ARI.FreoCod.R507
                ElseIf oldvalueref = ARI.FreoCodOld.R410A Then
                    oldvalueref = ARI.FreoCod.R410A
                ElseIf oldvalueref = ARI.FreoCodOld.R718 Then
                    oldvalueref = ARI.FreoCod.Steam
                ElseIf oldvalueref = ARI.FreoCodOld.R402A Then
                    oldvalueref = ARI.FreoCod.R402A
                ElseIf oldvalueref = ARI.FreoCodOld.R227 Then
                    oldvalueref = ARI.FreoCod.R227
                ElseIf oldvalueref = ARI.FreoCodOld.R23 Then
                    oldvalueref = ARI.FreoCod.R23
                End If
                ARI.NewRefNum = oldvalueref
            End If
        End If
        ARI.FreoNum = ARI.NewRefNum

    End Sub
    ''' <summary>
    ''' FreoNum stays 0 unless the fluid is steam or freon, and steam always ends as FreoCod.Steam.
    ''' The entered temperature TE seeds all four saturation temperatures as a starting point.
    ''' </summary>
    Public Sub FreonPrelim()
        ARI.FreoNum = 0

        If ARI.FluidoInt = ARI.FluidCod.Vapore Or ARI.FluidoInt = ARI.FluidCod.Freon Then
            ARI.FreoNum = ARI.NewRefNum
            ARI.EnvelopDrop = 0

            ARI.TE = DecP(ARI.Dati.trtv)

            ARI.FluidSaturTempAtMidPoint = ARI.TE
            ARI.FluidSaturTempAtDewPoint = ARI.TE
            ARI.FluidSaturTempAtBoilingPoint = ARI.TE
            ARI.FluidSaturTempAtInlet = ARI.TE


            ARI.TU = DecP(ARI.Dati.TliqTsurr)
            ' A set bit 0 in OPTIONS means the entered temperature is not the dew point. A leading
            ' "^" in TBU2 forces dew-point input regardless.
            If (ARI.Dati.OPTIONS And 1) > 0 Then
                ARI.InputIsSaturTempAtDewPoint = False
            Else
                ARI.InputIsSaturTempAtDewPoint = True
            End If
            If (Left(ARI.Dati.TBU2, 1) = "^") Then ARI.InputIsSaturTempAtDewPoint = True
        End If
        If ARI.FluidoInt = ARI.FluidCod.Vapore Then
            ARI.FreoNum = ARI.FreoCod.Steam
        End If
    End Sub
    ''' <summary>
    ''' Non-glycol fluids use one water correlation. Glycol takes the largest of three correlations,
    ''' all scaled by FreonPX, so TubParmCalc must run first and NumOfRey must already be set.
    ''' </summary>
    Public Sub InternalCoeff()

        Dim ICD, ECD As Single

        ' ICD, the tube inner diameter over dimension A, enters only the glycol correlations.
        ICD = ARI.CoilTubeDiamIn / ARI.IA

        If ARI.IsGlycol Then GoTo FREONE
        ' The result grows with VW^0.8 and mean temperature, and the (15/D)^0.2 term raises it for
        ' tubes narrower than 15.
        ARI.Hinternal = (15 / ARI.CoilTubeDiamIn) ^ 0.2 * (2850 + 41.6 * ((ARI.TE + ARI.TU) / 2)) * ARI.VW ^ 0.8
        Exit Sub

FREONE:
        Dim A1, A2 As Single                                      'FORMULA DI DITTUS
        A1 = 0.023 * ARI.NumOfRey ^ 0.8 * ARI.FreonPX

        ' THEORY OF DITTUS AND BOELTER

        A2 = 0.116 * (ARI.NumOfRey ^ 0.666 - 125) * (1 + ICD ^ 0.666) * ARI.FreonPX

        ' FORMULA DI SIEDER E TATE
        ECD = 1.86 * (ARI.NumOfRey * ICD) ^ 0.333 * ARI.FreonPX

        ' Example with Re 10000 and ICD 0.012: A1 = 0.023*1585 = 36.5, A2 = 0.116*(461-125)*1.053
        ' = 41.0, and ECD = 1.86*120^0.333 = 9.2, all times FreonPX. A2 is therefore used.
        ARI.Hinternal = A1

        If A2 > ARI.Hinternal Then ARI.Hinternal = A2
        If ECD > ARI.Hinternal Then ARI.Hinternal = ECD

    End Sub

    ''' <summary>
    ''' Only water gets its viscosity computed here. For other fluids ViscoPoise, LiqDensity,
    ''' LiqHeatCapac and LiqConduct must already be set, since they divide or scale every result.
    ''' </summary>
    Public Sub TubParmCalc()

        ARI.TempMed = (ARI.TE + ARI.TU) / 2

        If ARI.FluidoInt = ARI.FluidCod.Acqua Then

            ' nuova versione 29.11.2004 ----------------------
            ARI.VIS = 0.00161 * Math.Exp(1879.37 / (273 + ARI.TempMed))

            ' Example: a TempMed of 20 gives 0.00161*e^(1879.37/293) = 0.983, so ViscoPoise is
            ' 0.00983.
            ARI.ViscoPoise = ARI.VIS / 100                      'poise

            ' fine nuova versione 29.11.2004 ----------------------
        End If

        ' These are diameter ratios against 15. A 15 tube gives F1 = F2 = 1, so PL and PT reduce
        ' to their bare formulas.
        ARI.TubParmF1 = (ARI.CoilTubeDiamIn / 15) ^ 2
        ARI.TubParmF2 = (ARI.CoilTubeDiamIn / 15) ^ 1.2

        ARI.TubParmP1 = (10 * ARI.LiqDensity * ARI.CoilTubeDiamIn) / ARI.ViscoPoise

        ' This is the cube root of a Prandtl-type group times conductivity over diameter.
        ' InternalCoeff multiplies each glycol correlation by it.
        ARI.FreonPX = ((360 * ARI.ViscoPoise * ARI.LiqHeatCapac) / ARI.LiqConduct) ^ 0.333 * ARI.LiqConduct * 1000 / ARI.CoilTubeDiamIn

        ARI.TubParmPL = 1.45 * ARI.ViscoPoise / ARI.TubParmF1

        ARI.TubParmPT = 0.229 * (ARI.LiqDensity ^ 0.8) * (ARI.ViscoPoise ^ 0.2) / ARI.TubParmF2
    End Sub

    ''' <summary>
    ''' After PrelimFLUIDS any message stops the sequence. After CheckInputData, CheckInput1 and
    ''' FaceDimens outside RDT mode, the message is shown, then cleared if it contains "WARNING:";
    ''' any other message ends the sequence. In RDT mode each checked message stops it.
    ''' </summary>
    Public Sub CheckDataCycle()

        AzzerCalculatedVals()
        ' The blank message is spaces, since every test below reads only the first character.
        ARI.ErMesg = "                              "
        PrelimConver()
        ' Outside RDT mode a PrelimConver message is left in ErMesg rather than acted on here.
        If Left(ARI.ErMesg, 1) <> " " Then
            If ARI.RDT Then
                GoTo sk_Fine
            End If
        End If

        ConverFreoCodes()

        PrelimFLUIDS()
        If Left(ARI.ErMesg, 1) <> " " Then
            GoTo sk_Fine
        End If

        CheckInputData()
        If Left(ARI.ErMesg, 1) <> " " Then
            If ARI.RDT Then
                GoTo sk_Fine
            Else
                LOCALSMsg()
                If InStr(UCase(ARI.ErMesg), "WARNING:") Then
                    ARI.ErMesg = "                              "
                Else
                    GoTo sk_Fine
                End If
            End If
        End If

        CheckInput1()
        If Left(ARI.ErMesg, 1) <> " " Then
            If ARI.RDT Then
                GoTo sk_Fine
            Else
                LOCALSMsg()
                If InStr(UCase(ARI.ErMesg), "WARNING:") Then
                    ARI.ErMesg = "                              "
                Else
                    GoTo sk_Fine
                End If
            End If
        End If
        FaceDimens()
        If Left(ARI.ErMesg, 1) <> " " Then
            If ARI.RDT Then
                GoTo sk_Fine
            Else
                LOCALSMsg()
                If InStr(UCase(ARI.ErMesg), "WARNING:") Then
                    ARI.ErMesg = "                              "
                Else
                    GoTo sk_Fine
                End If
            End If
        End If
        CheckInput2()
        If Left(ARI.ErMesg, 1) <> " " Then
            If ARI.RDT Then
                GoTo sk_Fine
            End If
        End If

' Outside RDT mode, leftover warnings such as one from CheckInput2 are shown and cleared; in RDT
' mode they are kept.
sk_Fine:
        If Left(ARI.ErMesg, 1) <> " " Then
            If ARI.RDT Then
            Else
                If InStr(UCase(ARI.ErMesg), "WARNING:") Then
                    LOCALSMsg()
                    ARI.ErMesg = "                              "
                End If
            End If
        End If

        ' Anything still here is an error or an RDT-mode warning. It is shown and marked with a
        ' leading "*".
        If Left(ARI.ErMesg, 1) <> " " Then
            LOCALSMsg()
            ARI.ErMesg = "*" & ARI.ErMesg
        End If

    End Sub


End Module
