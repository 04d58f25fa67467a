' Sets fin, air-side and water-side parameters for a coil calculation by writing them into the
' shared ARI state, and looks up the largest allowed fin pitch for a fin pattern, fin material and
' thickness. DATIFIX either copies a specified geometry through GeomSpec or loads fixed constants
' that it rescales by ARI.PA; both paths then run DpwParm, which derives water pressure-drop terms
' from ARI.CoilTubeDiamIn. MaxFinPitch is the lookup table: it reads ARI.PASSO, ARI.FinCod.MATER,
' ARI.FinCod.Thickn and ARI.TubMat and writes only the MaxPitch fields. AvailFinMat and StdFinThik
' drive it by setting a thickness, calling it and reading those fields back, so every input it
' reads must be set before they run.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Module COILS_ARI41067Mdl_2012


	''' <summary>
	''' Returns 0 when the data is accepted and -1 when it is rejected: pattern P30-16 with RDT and
	''' PA of 4 or more (unless the CLIEN check passes), or a PA that fits neither accepted range
	''' below.
	''' </summary>
	Function DATIFIX() As Integer
		
        Dim bb, bt As String
        Dim HPa, HPb, HPc, dummy1, dummy2, dummy3, xx As Single
		Dim IsEqual As Short '-1 = True, 0 = False
        DATIFIX = 0
		
		' ********* ATTENZIONE ***************************
		' La combinazione Al/Zn non viene considerata, quindi per una fin in Alumino Zincato viene posto
		' un valore di HFB troppo grande, che crea problemi nel caso di resa a parete secca
		'********************************************************************************************
		
		Dim FinMatNam As String
        FinMatNam = RTrim(ARI.FinMatNam)
        If FinMatNam = "AlMg2.5" Then FinMatNam = "Al"

        ' GeomSpec has to run before DpwParm, because DpwParm reads ARI.CoilTubeDiamIn and
        ' GeomSpec is what sets it on this path.
        If ARI.IsGeomSpec Then
            GeomSpec()
            DpwParm()

        Else
            ' *******************************************************************
            ' *** Escluso un CLIENTE specifico, PASSO-PA 4-30x16 : PA >= 4 no firme ***
            ' *******************************************************************
            If CLIEN("DALDENIA") Then
            Else
                ' The jump to Ext skips all the parameter setup below, so the ARI values from any
                ' earlier run stay in place.
                If ARI.RDT And Trim$(ARI.PASSO) = "P30-16" And ARI.PA >= 4 Then
                    DATIFIX = -1
                    GoTo Ext
                End If
            End If

            bb = Trim$(ARI.PASSO)
            bt = "Al"

            ARI.NominalDiamIn = 9.35
            HPa = 2.0#
            ARI.TubePitch = 25.0#

            ARI.HalfTubeHeight = 0.0# 'NO GH

            ARI.DpaMinRc = 0.05
            ARI.DpaVelExpo = 1.8
            ARI.DpaNrExpo = 1
            dummy1 = -1.8
            dummy2 = 1.6
            dummy3 = 3
            ' *********** Caso Pa = 8 ******************
            ARI.HFA = 495.0# : ARI.HFB = 0.45
            ARI.DpaBaseCost = 0.3

            ' PA is accepted as is when it equals -1.8, or, with ExecAriCalc, when it lies
            ' strictly between -2.06 and -1.54.
            If ARI.PA = dummy1 Or (ARI.ExecAriCalc And Math.Abs(ARI.PA - dummy1) < 0.26) Then
                IsEqual = -1
            ElseIf dummy1 < 0 Then
                If ARI.PA >= dummy2 And ARI.PA <= dummy3 Then ' ripristino valori da PA = 8
                    ' HFA and DpaBaseCost are scaled by 1.8/PA. For example, PA = 2 gives xx =
                    ' 0.9, HFA = 495 × 0.9 = 445.5 and DpaBaseCost = 0.3 × 0.9 = 0.27.
                    xx = -dummy1 / ARI.PA
                    dummy1 = ARI.PA
                    ARI.HFA = ARI.HFA * xx
                    ARI.DpaBaseCost = ARI.DpaBaseCost * xx
                    IsEqual = -1
                End If
            End If

            ' ********** SCOP *************
            DpwParm()
            ' IsEqual is still 0 when PA fitted neither range. DpwParm has already run by this
            ' point, so the water-side values are written even when the result is -1.
            If (IsEqual) = 0 Then
                DATIFIX = -1
            ElseIf ARI.IsTurboFin Then
                ' These factors multiply the values already scaled by PA. With PA = 2 on P6016,
                ' HFA becomes 445.5 × 1.25 = 556.875 and DpaBaseCost becomes 0.27 × 1.55 = 0.4185.
                If ARI.Geometria = ARI.GeoCod.P6016 Then
                    ARI.HFA = ARI.HFA * 1.25
                    ARI.DpaBaseCost = ARI.DpaBaseCost * 1.55
                End If
                If ARI.Geometria = ARI.GeoCod.P3012 Then
                    ' Which pair of factors applies to P3012 depends on whether the entering
                    ' dry-bulb temperature is below TE.
                    If ARI.T1_Entering_DryBulb < ARI.TE Then
                        ARI.HFA = ARI.HFA * 1.25
                        ARI.DpaBaseCost = ARI.DpaBaseCost * 1.2
                    Else
                        ARI.HFA = ARI.HFA * 1.13
                        ARI.DpaBaseCost = ARI.DpaBaseCost * 1.33
                    End If
                End If
            End If

        End If

Ext:

    End Function

    ''' <summary>
    ''' Every value here comes from ARI.CoilTubeDiamIn. For d = 10, d^1.2 ≈ 15.849, which gives
    ''' heating ≈ 0.1164, bend length 0.052 + 0.288 = 0.34, collector ≈ 4.755 and cooling ≈ 0.1455
    ''' (always 1.25 × heating).
    ''' </summary>
    Private Sub DpwParm()
        ARI.WaterDpCosHeating = 1.845 / (ARI.CoilTubeDiamIn ^ (6.0# / 5.0#))
        ARI.BendEquLen = 0.052 + (0.0288 * ARI.CoilTubeDiamIn)
        ARI.ColleEquLen = 0.3 * (ARI.CoilTubeDiamIn ^ (6 / 5))
        ARI.WaterDpCosCooling = ARI.WaterDpCosHeating * 1.25
    End Sub

    ''' <summary>
    ''' Loads the pressure-drop constants for a specified geometry and derives the tube sizes from
    ''' ARI.GeomSpec and ARI.TubThick.
    ''' </summary>
    Public Sub GeomSpec()
        Dim dummyI, dummyJ As Short
        Dim n3 As Short
        '*** GEOM SPECIFICATA

        ARI.TubePitch = ARI.GeomSpec.TubePitch

        'Minimum Resistance Constant
        ARI.DpaMinRc = 0

        'Velocity Exponent
        ARI.DpaVelExpo = 1.84

        'Number of Rows Exponent
        ARI.DpaNrExpo = 1

        ' Fin Alt      12/2016
        ARI.HFA = 36
        ARI.HFB = 0.6

        'Coil Base Cost
        ARI.DpaBaseCost = 0.05


        'new :fine DecEng march '09

        ARI.CoilTubeOutDiam = ARI.GeomSpec.CoilTubeOutDiam
        ' The inner diameter is the outer diameter less two wall thicknesses; for example, 9.52 −
        ' 2 × 0.35 = 8.82.
        ARI.CoilTubeDiamIn = ARI.CoilTubeOutDiam - (ARI.TubThick * 2)
        ARI.NominalDiamIn = ARI.CoilTubeDiamIn
        ' Int rounds down, so only whole tube pitches are counted; for example, QuotB 510 with
        ' pitch 25 gives 20.4, which becomes 20 tubes.
        ARI.NT = Int(ARI.QuotB / ARI.TubePitch)

        ARI.HalfTubeHeight = 0 'NO GH

        ' The string and numeric forms of PA are both set before GivePasso runs, so it sees the
        ' same value in each.
        ARI.Dati.PA = ".001"
        ARI.PA = 0.001!

        GivePasso()

    End Sub


    ''' <summary>
    ''' Returns -1 as soon as one thickness in t(1..9), taken thinnest first, gets a positive
    ''' standard pitch for ARI.FinMat on the current pattern, and returns 0 otherwise.
    ''' </summary>
    Public Function AvailFinMat() As Short
        '-------------------------------------
        Dim dummyE As Single
        Dim t(9) As Single
        Dim Ret, mat, MatI As Short
        Dim stdth As Single


        '--- Ritorna lo spessore minimo att. disp. per il Materiale
        '    impostato in ARI.FinCod.MATER

        Ret = 0
        'STD Thickness ---------------
        t(1) = 0.1 : t(2) = 0.11 : t(3) = 0.13 : t(4) = 0.15
        t(5) = 0.2 : t(6) = 0.25 : t(7) = 0.34
        t(8) = 0.4 : t(9) = 0.48
        'Check StdThickness --------
        mat = ARI.FinCod.MATER
        stdth = ARI.FinCod.Thickn
        ' MATER is swapped to FinMat so the lookup uses that material. MATER and Thickn are put
        ' back afterwards, but the MaxPitch fields keep the result of the last thickness tried.
        ARI.FinCod.MATER = ARI.FinMat
        ' -> cod. alfab. uni materiale


        For MatI = 1 To 9
            ARI.FinCod.Thickn = t(MatI)
            MaxFinPitch()
            ' An unknown pattern makes MaxFinPitch return -1, which fails this test, so such a
            ' pattern returns 0.
            If ARI.FinCod.MaxPitchSTD > 0 Then
                Ret = -1
                Exit For
            End If

        Next
        ARI.FinCod.MATER = mat
        ARI.FinCod.Thickn = stdth

Ext:
        AvailFinMat = Ret

    End Function

    ''' <summary>
    ''' Picks the thinnest fin thickness whose maximum pitch reaches ARI.FinCod.Pitch, trying
    ''' standard limits before alternative ones. The result goes in StdThickn, and CollarType is set
    ''' only when an alternative limit was used.
    ''' </summary>
    Sub StdFinThik()
        Dim calc, Element As Short

        ARI.FinCod.StdThickn = 0
        ARI.FinCod.CollarType = 0 'NA,Full Collar,PA-30-x16

        ' These fixed geometries get their thickness without any pitch check and leave CollarType
        ' at 0.
        If ARI.Geometria = ARI.GeoCod.P2522 Or ARI.Geometria = ARI.GeoCod.P2525 Then
            ARI.FinCod.Thickn = 0.1
            ARI.FinCod.StdThickn = ARI.FinCod.Thickn
            Exit Sub
        End If

        If ARI.Geometria = ARI.GeoCod.P5440 Then
            ARI.FinCod.Thickn = 0.12
            ARI.FinCod.StdThickn = ARI.FinCod.Thickn
            Exit Sub
        ElseIf Trim$(ARI.PASSO) = "P38-3/8" Or Trim$(ARI.PASSO) = "P45-1/2" Or Trim$(ARI.PASSO) = "P50-1/2" Then
            ' FeZn fins on these patterns get 0.48; every other material gets 0.4.
            If ARI.FinCod.MATER = ARI.FinCod.FeZn Then
                ARI.FinCod.Thickn = 0.48
            Else
                ARI.FinCod.Thickn = 0.4
            End If
            ARI.FinCod.StdThickn = ARI.FinCod.Thickn
            Exit Sub
        End If

        'STD Thickness ---------------
        For calc = 1 To 2 ' 1 = STD ; 2 = ALT

            ' Thicknesses are tried from thinnest to thickest, so the first one that passes is the
            ' smallest that works.
            For Element = 1 To 8 ' Spessori 
                If Element = 1 Then ARI.FinCod.Thickn = 0.1
                If Element = 2 Then ARI.FinCod.Thickn = 0.11
                If Element = 3 Then ARI.FinCod.Thickn = 0.12
                If Element = 4 Then ARI.FinCod.Thickn = 0.13
                If Element = 5 Then ARI.FinCod.Thickn = 0.15
                If Element = 6 Then ARI.FinCod.Thickn = 0.2
                If Element = 7 Then ARI.FinCod.Thickn = 0.25
                If Element = 8 Then ARI.FinCod.Thickn = 0.4
                ' For FeZn, the last step becomes 0.34 in place of 0.4, which matches the only
                ' FeZn entry in MaxFinPitch.
                If Element = 8 AndAlso ARI.FinCod.MATER = ARI.FinCod.FeZn Then ARI.FinCod.Thickn = 0.34
                MaxFinPitch()
                If calc = 1 Then ' STD
                    If ARI.FinCod.MaxPitchSTD >= ARI.FinCod.Pitch Then
                        ARI.FinCod.StdThickn = ARI.FinCod.Thickn
                    End If
                Else ' ALT
                    If ARI.FinCod.MaxPitchALT >= ARI.FinCod.Pitch Then
                        ARI.FinCod.StdThickn = ARI.FinCod.Thickn
                        If Trim$(ARI.PASSO) = "P30-16" Then
                            ARI.FinCod.CollarType = 2 'PA-30-x16
                        Else
                            ARI.FinCod.CollarType = 1 'Full Collar
                        End If
                    End If
                End If
                ' Any nonzero StdThickn ends both loops. If nothing passes, StdThickn and
                ' CollarType stay 0 and Thickn is left at the last value tried. For example,
                ' aluminium on P60-16 with Pitch 12 fails every standard limit (at most 7.5) and
                ' then stops at 0.25, where the alternative limit is 12.5, with CollarType 1.
                If ARI.FinCod.StdThickn Then GoTo Ext
            Next Element
        Next calc
Ext:
    End Sub

    ''' <summary>
    ''' Writes the MaxPitch fields from a table keyed by pattern, material and exact thickness.
    ''' Combinations not listed stay at 0, and a pattern not listed gives MaxPitchSTD = -1.
    ''' </summary>
    Public Sub MaxFinPitch()
        Dim min0 As Short
        ' min0 is -1 for tube materials 5 through 8 and 0 otherwise; it drives the thin-fin rule
        ' for patterns P60-16, P40-16 and P30-16.
        If ARI.TubMat > 4 And ARI.TubMat < 9 Then min0 = -1

        ' All three limits are cleared first so no value from an earlier call survives.
        ARI.FinCod.MaxPitchSTD = 0
        ARI.FinCod.MaxPitchALT = 0
        ARI.FinCod.MaxPitchROW1 = 0

        'Note: i nuovi pitch sono in 1/10 di pollice !
        'RIPRISTINA I VECCHI VALORI ALL'OCCORRENZA !!!  

        '- Geom. standard : MOLTE FIN
        If Trim$(ARI.PASSO) = "P60-16" Or Trim$(ARI.PASSO) = "P40-16" Then

            If ARI.FinCod.MATER = ARI.FinCod.alumin Then
                If ARI.FinCod.Thickn = 0.13 Then
                    ARI.FinCod.MaxPitchSTD = 5
                End If
                If ARI.FinCod.Thickn = 0.2 Then
                    ARI.FinCod.MaxPitchSTD = 7
                    ARI.FinCod.MaxPitchALT = 10
                End If
                If ARI.FinCod.Thickn = 0.25 Then
                    ARI.FinCod.MaxPitchSTD = 7.5
                    ARI.FinCod.MaxPitchALT = 12.5
                End If
                If ARI.FinCod.Thickn = 0.4 Then
                    ARI.FinCod.MaxPitchSTD = 6
                End If
                ' ********** SCOP *************
                If (ARI.FinCod.Thickn < 0.19) And min0 Then ARI.FinCod.MaxPitchSTD = 0
            ElseIf ARI.FinCod.MATER = ARI.FinCod.AlMg Then
                If ARI.FinCod.Thickn = 0.13 Then
                    ARI.FinCod.MaxPitchSTD = 4
                End If
                If ARI.FinCod.Thickn = 0.25 Then
                    ARI.FinCod.MaxPitchSTD = 4
                    ARI.FinCod.MaxPitchALT = 8
                End If
                ' ********** SCOP *************
                If (ARI.FinCod.Thickn < 0.19) And min0 Then
                    ARI.FinCod.MaxPitchSTD = 0
                    ARI.FinCod.MaxPitchALT = 0
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Aluver Then
                If ARI.FinCod.Thickn = 0.13 Then
                    ARI.FinCod.MaxPitchSTD = 4
                End If
                If ARI.FinCod.Thickn = 0.25 Then
                    ARI.FinCod.MaxPitchSTD = 6
                    ARI.FinCod.MaxPitchALT = 10
                End If
                If ARI.FinCod.Thickn = 0.4 Then
                    ARI.FinCod.MaxPitchSTD = 4
                End If
                ' ********** SCOP *************
                If (ARI.FinCod.Thickn < 0.19) And min0 Then
                    ARI.FinCod.MaxPitchSTD = 0
                    ARI.FinCod.MaxPitchALT = 0
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Cu Or ARI.FinCod.MATER = ARI.FinCod.CuSn Then
                If ARI.FinCod.Thickn = 0.11 Then
                    ARI.FinCod.MaxPitchSTD = 5
                End If
                If ARI.FinCod.Thickn = 0.2 Then
                    ARI.FinCod.MaxPitchSTD = 7
                    ARI.FinCod.MaxPitchALT = 10
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Aisi304 Then
                If ARI.FinCod.Thickn = 0.15 Then
                    ARI.FinCod.MaxPitchSTD = 6
                    ARI.FinCod.MaxPitchALT = 10
                    ' The first-row limit is set only for the stainless materials on these
                    ' patterns; it stays 0 everywhere else.
                    ARI.FinCod.MaxPitchROW1 = 6
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Aisi316 Then
                If ARI.FinCod.Thickn = 0.15 Then
                    ARI.FinCod.MaxPitchSTD = 6
                    ARI.FinCod.MaxPitchALT = 8
                    ARI.FinCod.MaxPitchROW1 = 6
                End If
            End If

            '- Geom. standard : MENO FIN
            'il resto e' come PA 30X16 
        ElseIf Trim$(ARI.PASSO) = "P30-16" Then

            If ARI.FinCod.MATER = ARI.FinCod.alumin Then
                If ARI.FinCod.Thickn = 0.13 Then
                    ARI.FinCod.MaxPitchSTD = 4
                End If
                If ARI.FinCod.Thickn = 0.2 Then
                    ARI.FinCod.MaxPitchSTD = 4
                    ARI.FinCod.MaxPitchALT = 7
                End If
                If ARI.FinCod.Thickn = 0.25 Then
                    ARI.FinCod.MaxPitchSTD = 4
                    ARI.FinCod.MaxPitchALT = 7
                End If
                ' ********** SCOP *************
                If (ARI.FinCod.Thickn < 0.19) And min0 Then
                    ARI.FinCod.MaxPitchSTD = 0
                    ARI.FinCod.MaxPitchALT = 0
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.AlMg Then
                If ARI.FinCod.Thickn = 0.13 Then
                    ARI.FinCod.MaxPitchSTD = 4
                End If
                If ARI.FinCod.Thickn = 0.25 Then
                    ARI.FinCod.MaxPitchSTD = 4
                End If
                ' ********** SCOP *************
                If (ARI.FinCod.Thickn < 0.19) And min0 Then
                    ARI.FinCod.MaxPitchSTD = 0
                    ARI.FinCod.MaxPitchALT = 0
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Aluver Then
                If ARI.FinCod.Thickn = 0.13 Then
                    ARI.FinCod.MaxPitchSTD = 4
                End If
                If ARI.FinCod.Thickn = 0.25 Then
                    ARI.FinCod.MaxPitchSTD = 4
                    ARI.FinCod.MaxPitchALT = 6
                End If
                ' ********** SCOP *************
                If (ARI.FinCod.Thickn < 0.19) And min0 Then
                    ARI.FinCod.MaxPitchSTD = 0
                    ARI.FinCod.MaxPitchALT = 0
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Cu Or ARI.FinCod.MATER = ARI.FinCod.CuSn Then
                If ARI.FinCod.Thickn = 0.11 Then
                    ARI.FinCod.MaxPitchSTD = 4
                End If
                If ARI.FinCod.Thickn = 0.2 Then
                    ARI.FinCod.MaxPitchSTD = 4
                    ARI.FinCod.MaxPitchALT = 7
                End If
            End If

        ElseIf Trim$(ARI.PASSO) = "P30-12" Then

            ' Patterns P30-12 and P60-21 have no tube-material rule, so thin fins keep their
            ' limits whatever ARI.TubMat is.
            If ARI.FinCod.MATER = ARI.FinCod.alumin Then
                If ARI.FinCod.Thickn = 0.1 Then
                    ARI.FinCod.MaxPitchSTD = 3
                End If
                If ARI.FinCod.Thickn = 0.13 Then
                    ARI.FinCod.MaxPitchSTD = 5
                End If
                If ARI.FinCod.Thickn = 0.2 Then
                    ARI.FinCod.MaxPitchSTD = 5
                End If
                If ARI.FinCod.Thickn = 0.25 Then
                    ARI.FinCod.MaxPitchSTD = 5
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.AlMg Then
                If ARI.FinCod.Thickn = 0.13 Then
                    ARI.FinCod.MaxPitchSTD = 3
                End If
                If ARI.FinCod.Thickn = 0.25 Then
                    ARI.FinCod.MaxPitchSTD = 3
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Aluver Then
                If ARI.FinCod.Thickn = 0.13 Then
                    ARI.FinCod.MaxPitchSTD = 5
                End If
                If ARI.FinCod.Thickn = 0.25 Then
                    ARI.FinCod.MaxPitchSTD = 5
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Cu Or ARI.FinCod.MATER = ARI.FinCod.CuSn Then
                If ARI.FinCod.Thickn = 0.11 Then
                    ARI.FinCod.MaxPitchSTD = 3
                End If
                If ARI.FinCod.Thickn = 0.2 Then
                    ARI.FinCod.MaxPitchSTD = 5
                End If
            End If

        ElseIf Trim$(ARI.PASSO) = "P60-21" Then

            '---- PAG. 7 ----
            If ARI.FinCod.MATER = ARI.FinCod.alumin Then
                If ARI.FinCod.Thickn = 0.25 Then
                    ARI.FinCod.MaxPitchSTD = 7
                    ARI.FinCod.MaxPitchALT = 10
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.Fe Then
                If ARI.FinCod.Thickn = 0.25 Then
                    ARI.FinCod.MaxPitchSTD = 7
                    ARI.FinCod.MaxPitchALT = 13
                End If
            ElseIf ARI.FinCod.MATER = ARI.FinCod.FeZn Then
                If ARI.FinCod.Thickn = 0.34 Then
                    ARI.FinCod.MaxPitchSTD = 7
                    ARI.FinCod.MaxPitchALT = 13
                End If
            End If
        Else
            ' -1 tells an unknown pattern apart from a known pattern with an unlisted combination,
            ' which leaves 0.
            ARI.FinCod.MaxPitchSTD = -1
        End If


    End Sub
End Module
