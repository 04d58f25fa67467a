' Fills the shared ARI state with suggested fin and tube wall thicknesses and with fluid
' properties, mostly by writing ARI fields rather than returning values. Callers must set the
' geometry, pitch code and fin and tube materials beforehand, since every branch reads them. The
' fin list depends on MaxFinPitch being called after each candidate thickness is stored in
' ARI.FinCod.Thickn. The AvailFin and AvailTub lists are 1-based and counted by NumOf, which each
' builder resets to zero first. Option Compare Text makes every string comparison here
' case-insensitive, including the pitch codes.
Option Compare Text

Partial Module COILS_ARI41067Mdl_2012

    Public Sub GiveAllFinThick()         'Dà le suggerite
        Dim i, j As Short
        ' Reset first so the list never holds entries from an earlier call; the fixed-geometry
        ' branches then overwrite slot 1.
        ARI.AvailFin.NumOf = 0
        If ARI.Geometria = ARI.GeoCod.P2522 Or ARI.Geometria = ARI.GeoCod.P2525 Then

            ARI.AvailFin.NumOf = 1
            ARI.AvailFin.Thickn(1) = 0.1

        ElseIf ARI.Geometria = ARI.GeoCod.P5440 Then
            ARI.AvailFin.NumOf = 1
            ARI.AvailFin.Thickn(1) = 0.12

        ElseIf Trim(ARI.PASSO) = "P38-3/8" Or Trim(ARI.PASSO) = "P45-1/2" Or Trim(ARI.PASSO) = "P50-1/2" Then

            ARI.AvailFin.NumOf = 1
            If ARI.FinCod.MATER = ARI.FinCod.FeZn Then
                ARI.AvailFin.Thickn(ARI.AvailFin.NumOf) = 0.48
            Else
                ARI.AvailFin.Thickn(ARI.AvailFin.NumOf) = 0.4
            End If
        Else
            ' Tries seven candidate thicknesses from thinnest to thickest, and each can enter the
            ' list at most once. After the loop ARI.FinCod.Thickn holds the last thickness tried,
            ' not a chosen one.
            For i = 1 To 7
                For j = 1 To 2
                    If i = 1 Then ARI.FinCod.Thickn = 0.1
                    If i = 2 Then ARI.FinCod.Thickn = 0.11
                    If i = 3 Then ARI.FinCod.Thickn = 0.13
                    If i = 4 Then ARI.FinCod.Thickn = 0.15
                    If i = 5 Then ARI.FinCod.Thickn = 0.2
                    If i = 6 Then ARI.FinCod.Thickn = 0.25
                    If i = 7 Then
                        ARI.FinCod.Thickn = 0.4
                        If ARI.FinCod.MATER = ARI.FinCod.FeZn Then
                            ARI.FinCod.Thickn = 0.34
                        End If
                    End If
                    ' The thickness is stored before this call and the MaxPitchSTD and MaxPitchALT
                    ' fields are read right after it, so this order must stay. It runs once per
                    ' collar pass, twice for the same thickness when the first pass fails.
                    MaxFinPitch()
                    ' The first pass tests the standard collar (type 0), and the second tests the
                    ' alternative collar only when the standard one did not fit.
                    If j = 1 Then

                        If ARI.FinCod.MaxPitchSTD >= ARI.FinCod.Pitch Then
                            ARI.AvailFin.NumOf = ARI.AvailFin.NumOf + 1
                            ARI.AvailFin.Thickn(ARI.AvailFin.NumOf) = ARI.FinCod.Thickn
                            ARI.AvailFin.CollarType(ARI.AvailFin.NumOf) = 0
                            ' Exits only the j loop, so a thickness that fits with the standard
                            ' collar skips the alternative test. For example, if 0.1 passes on j =
                            ' 1 the entry is (0.1, 0) and i moves on to 0.11.
                            Exit For
                        End If

                    Else
                        If ARI.FinCod.MaxPitchALT >= ARI.FinCod.Pitch Then
                            ARI.AvailFin.NumOf = ARI.AvailFin.NumOf + 1
                            ARI.AvailFin.Thickn(ARI.AvailFin.NumOf) = ARI.FinCod.Thickn
                            ' On the alternative pass, pitch code P30-16 gets collar type 2 and
                            ' every other code gets type 1.
                            If Trim(ARI.PASSO) = "P30-16" Then
                                ARI.AvailFin.CollarType(ARI.AvailFin.NumOf) = 2
                            Else
                                ARI.AvailFin.CollarType(ARI.AvailFin.NumOf) = 1
                            End If
                        End If
                    End If

                Next j
            Next i
        End If
    End Sub

    Public Function CalcSpessAleStd() As Single
        Dim Diam As Single
        Dim Coef As String
        'Calcola la spessore alette più sottile standard
        If ARI.Geometria = 11 Then
            ' Geometry code 11 skips the pitch and material rules and returns at once.
            CalcSpessAleStd = 0.1
            Exit Function
        End If

        Diam = DecP(ARI.Dati.PA)
        ' Stays blank when no rule below matches, and Val then turns it into 0.
        Coef = "   "

        ' The rule blocks run in sequence, so a later match overwrites an earlier Coef. For
        ' example, P40-16 with Aisi304 fins sets .15, no later block matches, and the result is
        ' 0.15.
        If Trim(ARI.PASSO) = "P60-16" Or Trim(ARI.PASSO) = "P40-16" Then

            If ARI.FinCod.MATER = ARI.FinCod.Aisi304 Or ARI.FinCod.MATER = ARI.FinCod.Aisi316 Then
                Coef = ".15"
            End If
        End If

        If Trim(ARI.PASSO) = "P60-16" Or Trim(ARI.PASSO) = "P40-16" Or Trim(ARI.PASSO) = "P30-16" Then
            If ARI.FinCod.MATER = ARI.FinCod.alumin Then
                If ARI.TubMat = ARI.TubCod.Fe Or ARI.TubMat = ARI.TubCod.Aisi304 Or ARI.TubMat = ARI.TubCod.Aisi316 Then
                    Coef = ".20"
                Else
                    Coef = ".13"
                End If
                ' A diameter above 4.99, or the value -1, raises aluminium fins on these pitches
                ' to .25 whatever the tube material. For example, P30-16 aluminium fins on Fe
                ' tubes go from .20 to .25.
                If Diam > 4.99 Or Diam = -1 Then
                    Coef = ".25"
                End If
            End If
        End If

        If Trim(ARI.PASSO) = "P60-16" Or Trim(ARI.PASSO) = "P40-16" Or _
     Trim(ARI.PASSO) = "P30-16" Or Trim(ARI.PASSO) = "P30-12" Then
            If ARI.FinCod.MATER = ARI.FinCod.Cu Or ARI.FinCod.MATER = ARI.FinCod.CuSn Then
                Coef = ".11"
            End If
            If ARI.FinCod.MATER = ARI.FinCod.Aluver Or ARI.FinCod.MATER = ARI.FinCod.AlMg Then
                Coef = ".13"
            End If
        End If

        If Trim(ARI.PASSO) = "P30-12" Then
            If ARI.FinCod.MATER = ARI.FinCod.alumin Then
                Coef = ".1"
            End If
        End If
        If Trim(ARI.PASSO) = "P60-21" Then
            If ARI.FinCod.MATER = ARI.FinCod.FeZn Then
                Coef = ".34"
            End If
            If ARI.FinCod.MATER = ARI.FinCod.alumin Or ARI.FinCod.MATER = ARI.FinCod.Fe Then
                Coef = ".25"
            End If
        End If

        If Trim(ARI.PASSO) = "P38-3/8" Or Trim(ARI.PASSO) = "P45-1/2" Or Trim(ARI.PASSO) = "P50-1/2" Then
            If ARI.FinCod.MATER = ARI.FinCod.FeZn Then
                Coef = ".48"
            Else
                Coef = ".40"
            End If
        End If

        ' The coefficient is kept as text and turned into a number only here.
        CalcSpessAleStd = Val(Coef)
    End Function


    Public Sub GiveAllTubThick()   'Dà le suggerite
        ' Any combination of tube material and geometry not matched below leaves NumOf at 0, which
        ' means no suggested thickness.
        ARI.AvailTub.NumOf = 0
        If ARI.TubMat = ARI.TubCod.Cu Or ARI.TubMat = ARI.TubCod.CuSn Then

            If ARI.Geometria = ARI.GeoCod.P3012 Then
                ARI.AvailTub.NumOf = 2            'thk to choose from
                ARI.AvailTub.Thickn(1) = 0.35
                ARI.AvailTub.Thickn(2) = 0.5

            ElseIf ARI.Geometria = ARI.GeoCod.P2522 Or ARI.Geometria = ARI.GeoCod.P2525 Then
                ARI.AvailTub.NumOf = 1            'thk
                ARI.AvailTub.Thickn(1) = 0.3

            ElseIf ARI.Geometria = ARI.GeoCod.P5440 Then
                ARI.AvailTub.NumOf = 1            'thk
                ARI.AvailTub.Thickn(1) = 0.75

            ElseIf ARI.Geometria <= 2 Or ARI.Geometria = ARI.GeoCod.P4016 Then
                ARI.AvailTub.NumOf = 5
                ARI.AvailTub.Thickn(1) = 0.4
                ARI.AvailTub.Thickn(2) = 0.5
                ARI.AvailTub.Thickn(3) = 0.7
                ARI.AvailTub.Thickn(4) = 1
                ARI.AvailTub.Thickn(5) = 1.25

            End If

        ElseIf ARI.TubMat = ARI.TubCod.Fe Then

            If ARI.Geometria = ARI.GeoCod.P6016 Or ARI.Geometria = ARI.GeoCod.P4016 Then
                ARI.AvailTub.NumOf = 1
                ARI.AvailTub.Thickn(1) = 1.5
            ElseIf ARI.Geometria = ARI.GeoCod.P6021 Then
                ARI.AvailTub.NumOf = 2
                ARI.AvailTub.Thickn(1) = 1.5
                ARI.AvailTub.Thickn(2) = 2
            ElseIf ARI.Geometria = ARI.GeoCod.P5440 Then
                ARI.AvailTub.NumOf = 1
                ARI.AvailTub.Thickn(1) = 1
            End If

        ElseIf ARI.TubMat = ARI.TubCod.FeZn Then
            If ARI.Geometria = ARI.GeoCod.P6021 Then
                ARI.AvailTub.NumOf = 2
                ARI.AvailTub.Thickn(1) = 1.5
                ARI.AvailTub.Thickn(2) = 2
            End If

        ElseIf ARI.TubMat = ARI.TubCod.Aisi304 Then

            If ARI.Geometria = ARI.GeoCod.P6016 Or ARI.Geometria = ARI.GeoCod.P4016 Then
                ARI.AvailTub.NumOf = 2
                ARI.AvailTub.Thickn(1) = 1
                ' The thicknesses are stored in the order given, not sorted, so the list order is
                ' not ascending.
                ARI.AvailTub.Thickn(2) = 0.6
            ElseIf ARI.Geometria = ARI.GeoCod.P6021 Then
                ARI.AvailTub.NumOf = 2
                ARI.AvailTub.Thickn(1) = 1
                ARI.AvailTub.Thickn(2) = 1.5
            End If

        ElseIf ARI.TubMat = ARI.TubCod.Aisi316 Then

            If ARI.Geometria = ARI.GeoCod.P6016 Or ARI.Geometria = ARI.GeoCod.P4016 Then
                ARI.AvailTub.NumOf = 1
                ARI.AvailTub.Thickn(1) = 1
            ElseIf ARI.Geometria = ARI.GeoCod.P6021 Then
                ARI.AvailTub.NumOf = 2
                ARI.AvailTub.Thickn(1) = 1
                ARI.AvailTub.Thickn(2) = 1.5
            End If

        ElseIf ARI.TubMat = ARI.TubCod.alum Then
            If ARI.Geometria = ARI.GeoCod.P6016 Or ARI.Geometria = ARI.GeoCod.P6021 Or ARI.Geometria = ARI.GeoCod.P4016 Then
                ARI.AvailTub.NumOf = 2
                ARI.AvailTub.Thickn(1) = 1
                ARI.AvailTub.Thickn(2) = 1.5
            End If

        ElseIf ARI.TubMat = ARI.TubCod.CuNi10 Or ARI.TubMat = ARI.TubCod.CuNi30 Then
            If ARI.Geometria = ARI.GeoCod.P6016 Or ARI.Geometria = ARI.GeoCod.P4016 Then
                ARI.AvailTub.NumOf = 1
                ARI.AvailTub.Thickn(1) = 1
            End If
        End If
    End Sub

    Private Sub OpenFluids()
    End Sub

    Public Sub GiveFluidNam()
    End Sub

    Public Sub glycolARI()
        ' Air is recognised by the first three characters of glycEr. The AIR check comes first, so
        ' it wins even when FluidoInt would also select the liquid branch.
        If Left(ARI.glycEr, 3) = "AIR" Then

            ARI.AirSide.FluidoInt = 21
            ' Properties are taken at the mean of the inlet and outlet temperatures. glycEr is
            ' then overwritten with the error message from FluidProps.
            ARI.AirSide.TMED = (ARI.glycTE + ARI.glycTU) / 2
            Call FluidProps(ARI.AirSide, False)
            ARI.glycEr = RTrim(ARI.AirSide.ErMesg)
            ARI.glycVIS = ARI.AirSide.VIS
            ARI.glycPS = ARI.AirSide.PesoSpecif
            ' Conductivity and specific heat are scaled by 0.86 and 4.186 before storing, so the
            ' glyc fields use different units from the FluidProps outputs.
            ARI.glycCON = ARI.AirSide.LiqConductiv / 0.86
            ARI.glycCS = ARI.AirSide.CalSpecif * 4.186

        ElseIf ARI.FluidoInt = ARI.FluidCod.Glycol Or ARI.FluidoInt > 6 Then

            ARI.TubeSide.TMED = (ARI.glycTE + ARI.glycTU) / 2
            ' Setting both ends to the mean makes FluidProps work at a single temperature.
            ARI.TubeSide.TE = ARI.TubeSide.TMED
            ARI.TubeSide.TU = ARI.TubeSide.TMED
            ARI.TubeSide.Perc = ARI.glycPERC
            If ARI.FluidoInt = ARI.FluidCod.Glycol Then
                ARI.TubeSide.FluidoInt = 1
            Else
                ' Codes above 6 are shifted down by 5, so 7 becomes 2 and 8 becomes 3, while
                ' Glycol always maps to 1.
                ARI.TubeSide.FluidoInt = ARI.FluidoInt - 5
            End If
            Call FluidProps(ARI.TubeSide, False)
            ARI.glycEr = RTrim(ARI.TubeSide.ErMesg)
            ARI.glycVIS = ARI.TubeSide.VIS
            ARI.glycPS = ARI.TubeSide.PesoSpecif
            ARI.glycCON = ARI.TubeSide.LiqConductiv / 0.86
            ARI.glycCS = ARI.TubeSide.CalSpecif * 4.186
            ' IsRF is set from the table type that FluidProps reports for the chosen fluid. When
            ' neither branch applies, no glyc field or IsRF changes.
            If ARI.TubeSide.TABLETYPE = 4 Then
                ARI.IsRF = True
            Else
                ARI.IsRF = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the argument equals one fixed name. Under Option Compare Text the
    ''' match ignores letter case.
    ''' </summary>
    Public Function CLIEN(ByRef a As String) As Boolean

        If ("GARLAVIA" = a) Then
            Return True
        Else
            Return False
        End If
    End Function

End Module
