' Works out coil geometry, registers code tables and material conductivities, picks the
' fin-to-tube bond resistance, and runs the calculation loop over the fin spacings. Every method
' reads and writes fields of the shared ARI object instead of taking arguments or returning
' values. CalcBondResistance compares materials and geometry against the code fields that
' GetTubFinCodes assigns. CalcoloBatterie sets up the spacings and hands over to CicloFinSpac,
' which runs each spacing through the introductory, operation and conclusive sections, saves its
' results and finally picks the most economical one. Errors travel as text in ARI.ErMesg.
Option Compare Text
Option Explicit On

Partial Module COILS_ARI41067Mdl_2012
    ''' <summary>
    ''' Spiral coils (SPIR nonzero) overwrite several of the plain-fin results, so each plain
    ''' formula must come before its spiral override.
    ''' </summary>
    Public Sub AriGeomCalc()
        Dim TOLRF As Single

        ARI.AI = ARI.DI * ARI.RealTotNT * ARI.LT / 318344

        ' The product of the two dimensions is divided by 1,000,000, the same scaling the other
        ' area terms use; l=1000 and H=500 give 0.5.
        ARI.AF = ARI.l * ARI.H / 1000000
        If ARI.SPIR <> 0 Then
            ' YR scales YN by the ratio DN/DiamE, and YF is then set to the same value so the
            ' later formulas that use YF pick up the spiral value.
            ARI.YR = ARI.YN * ARI.DN / ARI.DiamE
            ARI.YF = ARI.YR
        End If

        ' Tube surface per tube minus the part taken by the fin term NF*YF*(DiamE-2*LC), summed
        ' over RealTotNT tubes. The spiral form on the next line uses TotNT instead.
        ARI.AP = ARI.PI / 1000000 * (ARI.RealTotNT * ARI.DiamE * ARI.LT - ARI.RealTotNT * ARI.NF * ARI.YF * (ARI.DiamE - 2 * ARI.LC))
        If ARI.SPIR <> 0 Then ARI.AP = ARI.PI / 1000000 * ARI.DiamE * ARI.TotNT * (ARI.LT - ARI.NF * ARI.YR)
        ' With no fins the secondary surface is set to zero directly.
        If ARI.NF = 0 Then
            ARI.ASUP = 0
        Else
            ARI.ASUP = ARI.NF * (2 * ARI.LF * ARI.LD - ARI.PI / 2 * ARI.NH * (ARI.DiamE + 2 * ARI.YF) ^ 2 + ARI.PI * (ARI.DiamE + 2 * ARI.YF) * (ARI.NH - ARI.RealTotNT) * ARI.LC) / 1000000
        End If
        If ARI.SPIR <> 0 Then ARI.ASUP = ARI.PI / 1000000 * ARI.NF * ARI.TotNT * (ARI.DN * (ARI.DN - ARI.DiamE) + (ARI.DF ^ 2 - ARI.DN ^ 2) / 2 + ARI.DF * ARI.YE)

        ARI.AB = ARI.PI * ARI.DiamE * ARI.TotNT * ARI.NF * ARI.YF / 1000000
        ARI.AO = ARI.AP + ARI.ASUP

        ' b is the outer-to-inner surface ratio, and RT below depends on it, so AI must be
        ' nonzero.
        ARI.b = ARI.AO / ARI.AI

        ' Equivalent fin radius taken from the face area per tube. LF=1000, LD=100 and
        ' RealTotNT=50 give sqrt(100000/(PI*50)), about 25.2. HalfRow raises that by 10% to about
        ' 27.7, and spiral coils replace it with DF/2.
        ARI.XE = Math.Sqrt(ARI.LF * ARI.LD / (ARI.PI * ARI.RealTotNT))
        If ARI.HalfRow <> 0 Then ARI.XE = ARI.XE * 1.1
        If ARI.SPIR <> 0 Then ARI.XE = ARI.DF / 2

        ' XB is the radius at the fin root including YF, or the bare radius DiamE/2 on spiral
        ' coils; w and RR below come from XE and XB.
        ARI.XB = (ARI.DiamE + 2 * ARI.YF) / 2
        If ARI.SPIR <> 0 Then ARI.XB = ARI.DiamE / 2

        ARI.w = ARI.XE - ARI.XB

        ARI.RR = ARI.XE / ARI.XB
        ' Tube wall term: b*DI/(2000*KT)*ln(DiamE/DI).
        ARI.RT = ARI.b * ARI.DI / (2000 * ARI.KT) * Math.Log(ARI.DiamE / ARI.DI)
        ' Fins with conductivity KF below 30 get the smaller factor. With PowerTolerPerc=5,
        ' AO/AF=20 and KF=222, TOLRF=0.006 and TOLER = 1+0.05*(1+0.12) = 1.056.
        If ARI.KF < 30 Then TOLRF = 0.003 Else TOLRF = 0.006
        ARI.TOLER = 1 + ARI.PowerTolerPerc / 100 * (1 + TOLRF * ARI.AO / ARI.AF)
    End Sub
    ''' <summary>
    ''' Fills the code fields that the rest of the module compares against, and the conductivity
    ''' tables indexed by those codes.
    ''' </summary>
    Public Sub GetTubFinCodes()
        SetStandardAirConsts()

        'Geometry ARI 410-67
        ARI.GeoCod.P6016 = 1
        ARI.GeoCod.P3016 = 2
        ARI.GeoCod.P3012 = 3
        ARI.GeoCod.P6021 = 4
        ARI.GeoCod.P3838 = 5
        ARI.GeoCod.P4512 = 6
        ARI.GeoCod.P5012 = 7
        ARI.GeoCod.p6016T = 8
        ARI.GeoCod.p3012T = 9
        ARI.GeoCod.P4016 = 10
        ARI.GeoCod.P2522 = 11
        ARI.GeoCod.P2525 = 12
        ARI.GeoCod.P5440 = 13
        ARI.GeoCod.GeomSpec = 99

        'Fluid
        ARI.FluidCod.Acqua = 1
        ARI.FluidCod.Speciale = 2
        ARI.FluidCod.Vapore = 3
        ARI.FluidCod.Freon = 4
        ARI.FluidCod.Glycol = 5
        ARI.FluidCod.Olio = 6

        'This are the CORRECT ARI CODES
        ARI.FreoCod.Steam = 33
        ARI.FreoCod.Ammonia = 22
        ARI.FreoCod.R12 = 19
        ARI.FreoCod.R124 = 26
        ARI.FreoCod.R134a = 16
        ARI.FreoCod.R22 = 14
        ARI.FreoCod.R227 = 34
        ARI.FreoCod.R23 = 13
        ARI.FreoCod.R402A = 1
        ARI.FreoCod.R404A = 4
        ARI.FreoCod.R407C = 7
        ARI.FreoCod.R410A = 32
        ARI.FreoCod.R502 = 21
        ARI.FreoCod.R507 = 17


        'This are the OLD CODES, not ARI
        ARI.FreoCodOld.R12 = 1
        ARI.FreoCodOld.R22 = 2
        ARI.FreoCodOld.R502 = 3
        ARI.FreoCodOld.R134a = 4
        ARI.FreoCodOld.NH3 = 5
        ARI.FreoCodOld.R407C = 6
        ARI.FreoCodOld.R404A = 7
        ARI.FreoCodOld.R124 = 8
        ARI.FreoCodOld.R507 = 9
        ARI.FreoCodOld.R410A = 10
        ARI.FreoCodOld.R718 = 11
        ARI.FreoCodOld.R402A = 12
        ARI.FreoCodOld.R227 = 13
        ARI.FreoCodOld.R23 = 14

        'Vaporizator feed type
        ARI.FeedCod.Nullo = 0
        ARI.FeedCod.Pompa = 2
        ARI.FeedCod.ValvolaEspansione = 1

        'Materials
        ARI.FinCod.alumin = 1
        ARI.FinCod.Cu = 2
        ARI.FinCod.CuSn = 3
        ARI.FinCod.Aluver = 4
        ARI.FinCod.AlMg = 5
        ARI.FinCod.Fe = 6
        ARI.FinCod.FeZn = 7
        ARI.FinCod.Aisi304 = 8
        ARI.FinCod.Aisi316 = 9

        ARI.TubCod.Cu = 1
        ARI.TubCod.CuSn = 2
        ARI.TubCod.CuNi10 = 3
        ARI.TubCod.CuNi30 = 4
        ARI.TubCod.Fe = 5
        ARI.TubCod.FeZn = 6
        ARI.TubCod.Aisi304 = 7
        ARI.TubCod.Aisi316 = 8
        ARI.TubCod.alum = 9

        'Conducibilità termiche delle alette:
        ARI.FinCod.ConducFin(ARI.FinCod.alumin) = 222
        ARI.FinCod.ConducFin(ARI.FinCod.Cu) = 338
        ARI.FinCod.ConducFin(ARI.FinCod.CuSn) = 338
        ARI.FinCod.ConducFin(ARI.FinCod.Aluver) = 222
        ARI.FinCod.ConducFin(ARI.FinCod.AlMg) = 222
        ARI.FinCod.ConducFin(ARI.FinCod.Fe) = 51.8
        ARI.FinCod.ConducFin(ARI.FinCod.FeZn) = 60
        ARI.FinCod.ConducFin(ARI.FinCod.Aisi304) = 16.2
        ARI.FinCod.ConducFin(ARI.FinCod.Aisi316) = 16.2

        'Conducibilità termiche dei tubi:
        ARI.TubCod.ConducTub(ARI.TubCod.Cu) = 338
        ARI.TubCod.ConducTub(ARI.TubCod.CuSn) = 338
        ARI.TubCod.ConducTub(ARI.TubCod.CuNi10) = 44.9
        ARI.TubCod.ConducTub(ARI.TubCod.CuNi30) = 29.4
        ARI.TubCod.ConducTub(ARI.TubCod.Fe) = 51.8
        ARI.TubCod.ConducTub(ARI.TubCod.FeZn) = 51.8
        ARI.TubCod.ConducTub(ARI.TubCod.Aisi304) = 16.2
        ARI.TubCod.ConducTub(ARI.TubCod.Aisi316) = 16.2
        ARI.TubCod.ConducTub(ARI.TubCod.alum) = 222

        'ARI options and settings flags:
        '   Collectors:
        ARI.COpt.CollSizeByVel = Chr(1)
        ARI.COpt.CollMatCu = Chr(2)
        ARI.COpt.WithFlanges = Chr(4)
        ARI.COpt.WithCFlanges = Chr(8)
        ARI.COpt.Frame304 = Chr(16) 'Inox 304
        ARI.COpt.Frame316 = Chr(32) 'Inox 316
        ARI.COpt.FrameAlu = Chr(64) 'Alluminio
        ARI.COpt.FrameCopper = Chr(128) 'Rame
        ARI.COpt.QualityStep1 = Chr(1)
        ARI.COpt.QualityStep2 = Chr(2)
        ARI.COpt.ARIWithFactors = Chr(4)
        ARI.COpt.ARIWithoutFactors = Chr(8)
        ARI.COpt.HHModel1 = Chr(16)
        ARI.COpt.HHModel2 = Chr(32)
        ARI.COpt.HHModel3 = Chr(64)
        ARI.COpt.HHModel4 = Chr(112)
        ARI.COpt.Victaulic = Chr(128)
        ARI.COpt.HHbacinella316 = 2
        ARI.COpt.HHEliminatorFrameFor = 4
    End Sub
    ''' <summary>
    ''' The result is chosen by fin material first, then tube material, and for some pairs by
    ''' geometry and YF. A pair with no entry sets ErMesg to "WRONGMAT" and leaves BondResistance at
    ''' 0.
    ''' </summary>
    Public Sub CalcBondResistance()
        'calc Rxo: bond resistance between fin and tube

        ARI.BondResistance = 0 'Becomes 0 if spacing is 0 (punched tube)
        ' Spacing below 0.1 exits before any material check, so no "WRONGMAT" is raised.
        If ARI.FinSpac < 0.1 Then Exit Sub

        If ARI.FinMat = ARI.FinCod.Aluver Then
            If ARI.TubMat = ARI.TubCod.Aisi304 Or _
               ARI.TubMat = ARI.TubCod.Aisi316 Then
                ARI.BondResistance = 0.00033
                Exit Sub
            End If
            If ARI.TubMat = ARI.TubCod.CuNi10 Or _
               ARI.TubMat = ARI.TubCod.CuNi30 Then
                ARI.BondResistance = 0.00026
                Exit Sub
            End If
            If ARI.TubMat = ARI.TubCod.Cu Or _
               ARI.TubMat = ARI.TubCod.CuSn Or _
               ARI.TubMat = ARI.TubCod.alum Then
                ARI.BondResistance = 0.00019
                Exit Sub
            End If
            If ARI.TubMat = ARI.TubCod.Fe Then
                ARI.BondResistance = 0.00025
                Exit Sub
            End If
            ARI.ErMesg = "WRONGMAT"
            Exit Sub
        End If

        If ARI.FinMat = ARI.FinCod.Aisi304 Or _
           ARI.FinMat = ARI.FinCod.Aisi316 Then
            If ARI.TubMat = ARI.TubCod.Aisi304 Or _
               ARI.TubMat = ARI.TubCod.Aisi316 Then
                ARI.BondResistance = 0.00074
                Exit Sub
            End If
            If ARI.TubMat = ARI.TubCod.CuNi10 Or _
               ARI.TubMat = ARI.TubCod.CuNi30 Then
                ARI.BondResistance = 0.00045
                Exit Sub
            End If
            If ARI.TubMat = ARI.TubCod.Cu Or _
               ARI.TubMat = ARI.TubCod.CuSn Or _
               ARI.TubMat = ARI.TubCod.alum Then
                ARI.BondResistance = 0.00016
                Exit Sub
            End If
            ARI.ErMesg = "WRONGMAT"
            Exit Sub
        End If

        ' With Cu, CuSn or alum tubes the value stays 0, unless an alumin or AlMg fin is on P6016,
        ' P3016 or P4016 with YF below 0.131. For example, alumin on Cu with P3016 and YF=0.12
        ' gives 0.000025, but YF=0.15 leaves 0.
        If ARI.FinMat = ARI.FinCod.alumin Or _
           ARI.FinMat = ARI.FinCod.Cu Or _
           ARI.FinMat = ARI.FinCod.CuSn Or _
           ARI.FinMat = ARI.FinCod.AlMg Then
            If ARI.TubMat = ARI.TubCod.Aisi304 Or _
               ARI.TubMat = ARI.TubCod.Aisi316 Then
                ARI.BondResistance = 0.00016
                Exit Sub
            End If
            If ARI.TubMat = ARI.TubCod.CuNi10 Or _
               ARI.TubMat = ARI.TubCod.CuNi30 Then
                ARI.BondResistance = 0.00008
                Exit Sub
            End If
            If ARI.TubMat = ARI.TubCod.Cu Or _
               ARI.TubMat = ARI.TubCod.CuSn Or _
               ARI.TubMat = ARI.TubCod.alum Then
                'Fintope
                If ARI.FinMat = ARI.FinCod.alumin Or _
                   ARI.FinMat = ARI.FinCod.AlMg Then
                    If ARI.Geometria = ARI.GeoCod.P6016 Or _
                       ARI.Geometria = ARI.GeoCod.P3016 Or _
                       ARI.Geometria = ARI.GeoCod.P4016 Then
                        If ARI.YF < 0.131 Then
                            ARI.BondResistance = 0.000025
                            Exit Sub
                        End If
                    End If
                End If
                Exit Sub
            End If

            If ARI.TubMat = ARI.TubCod.Fe Then
                ' Geometry P6021 keeps 0 with Fe tubes; any other geometry gets 0.00006.
                If ARI.Geometria = ARI.GeoCod.P6021 Then
                    Exit Sub
                Else
                    ARI.BondResistance = 0.00006
                    Exit Sub
                End If
            End If
            ARI.ErMesg = "WRONGMAT"
            Exit Sub
        End If

        If ARI.FinMat = ARI.FinCod.Fe Then
            If ARI.TubMat = ARI.TubCod.Fe Then
                If ARI.Geometria = ARI.GeoCod.P6021 Then
                    Exit Sub
                Else
                    ARI.BondResistance = 0.00012
                    Exit Sub
                End If
            End If
            ARI.ErMesg = "WRONGMAT"
            Exit Sub
        End If

        ' FeZn fins are accepted only on geometry P6021, with zero resistance, whatever the tube
        ' material.
        If ARI.FinMat = ARI.FinCod.FeZn Then
            If ARI.Geometria = ARI.GeoCod.P6021 Then
                Exit Sub
            Else
                ARI.ErMesg = "WRONGMAT"
                Exit Sub
            End If
        End If

        ' Fin codes not handled above, such as out-of-range values, end here.
        ARI.ErMesg = "WRONGMAT"
    End Sub
    Public Sub CalcoloBatterie()
        'Must return with error messages if problems
        On Error GoTo L1

        FinSpacingValues()
        CicloFinSpac()

L0:
        Exit Sub 'Questa riga si va a visualizzare solo se non å provenuti da errori.
L1:
        ARI.ErMesg = "CHECK INPUT DATA"
        LOCALSMsg()
        Resume L0
    End Sub
    ''' <summary>
    ''' Runs after the three sections succeed for one spacing. A circuit problem is reported at once
    ''' but does not stop the loop.
    ''' </summary>
    Public Sub MoreOneFinSpCalc()
        Call FinalData()
        Call ChechVelocity()
        Call ChechCircuits()
        If ARI.CircNotPossib <> 0 Then
            ' Str puts a leading space before a positive number, so PA=1200 appends "( 1200 Pa)".
            ARI.ErMesg = ARI.ErMesg & "(" & Str(ARI.PA) & " Pa)"
            Call PrintErMsg()
            ' Resetting to spaces makes the first-character test in CicloFinSpac see no error for
            ' the next spacing.
            ARI.ErMesg = "                              "
        End If
        ' Saving here for each spacing is what SelectcMostEconom chooses among after the loop.
        SaveCalcValsOfFinSpac()
    End Sub
    Public Sub CicloFinSpac()
        Dim IDX As Short
        ' The bounds are converted with CInt and the range is inclusive. FinSpacIDX counts from 0,
        ' so IDX1=3 and IDX2=5 give 0, 1 and 2.
        For IDX = CInt(ARI.FinSpcs.IDX1) To CInt(ARI.FinSpcs.IDX2)
            ARI.FinSpacIDX = IDX - ARI.FinSpcs.IDX1
            Call IntroductiveSection()
            ' A first character other than a space means an error. It is shown, marked with a
            ' leading "*", and the loop stops without calling SelectcMostEconom.
            If Left(ARI.ErMesg, 1) <> " " Then
                LOCALSMsg()
                ARI.ErMesg = "*" & ARI.ErMesg
                Exit Sub
            End If
            Call CoilOperationCalc()
            If Left(ARI.ErMesg, 1) <> " " Then
                LOCALSMsg()
                ARI.ErMesg = "*" & ARI.ErMesg
                Exit Sub
            End If
            Call ConclusiveSection()
            If Left(ARI.ErMesg, 1) <> " " Then
                LOCALSMsg()
                ARI.ErMesg = "*" & ARI.ErMesg
                Exit Sub
            End If
            Call MoreOneFinSpCalc()
        Next IDX
        ' Reached only when every spacing passed all three sections, including when the range is
        ' empty.
        Call SelectcMostEconom()
    End Sub
End Module
