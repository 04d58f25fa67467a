' Stores each edit made on the form's indexed list and text controls into the record for the
' current position, PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos), and refreshes the lists that depend on
' it. AtChange dispatches on the control index, saves the new value, then calls helpers such as
' SetResaMaxModel, which refills the model list through InsModels and reselects the stored model.
' Two helpers convert between a three-entry coil list and the pair NumOfCoils and
' SK_Version_Eectric_Res. Several steps enable a disabled list just long enough to set its
' selection. Option Compare Text makes the string comparisons here case-insensitive.
Option Compare Text

Partial Friend Class AskMobil
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets whether the idxEsecuz list is enabled and which entry it shows. It returns at once for
    ''' the CCN, CRC and CVP families and their ECM variants.
    ''' </summary>
    Private Sub setEsecuz_Melremex()


        Dim i As Integer


        If IS_CCN() Or IS_CRC() Or IS_CCN_ECM() Or IS_CRC_ECM() Then
            Exit Sub
        End If
        If IS_CVP() Or IS_CVP_ECM() Then Exit Sub

        With lst(CInt(idxEsecuz))


            If IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
                .Enabled = True




            ElseIf IS_SK() Then
                .Enabled = False


            ElseIf IS_CRS_ECM() Or IS_CRSO() Or IS_CRSL_ECM() Or IS_CRSL() Then
                .Enabled = True

                Dim Filter As Short
                Dim inlet As Short
                Dim esecuz As Short

                ' Filter and Connection_Side are each limited to 0 or 1, and an out-of-range value
                ' is also written back as 0. The two are combined as Filter*2 + inlet, so Filter 1
                ' with inlet 0 selects entry 2.
                Filter = PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).Filter
                If Filter < 0 Or Filter > 1 Then
                    Filter = 0
                    PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).Filter = 0
                End If

                inlet = PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).Connection_Side

                If inlet < 0 Or inlet > 1 Then
                    inlet = 0
                    PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).Connection_Side = 0
                End If

                If Filter = 0 And inlet = 0 Then esecuz = 0
                If Filter = 0 And inlet = 1 Then esecuz = 1
                If Filter = 1 And inlet = 0 Then esecuz = 2
                If Filter = 1 And inlet = 1 Then esecuz = 3

                lst(CInt(idxEsecuz)).SelectedIndex = esecuz


            Else
                .Enabled = False
            End If

            ' A disabled list always gets a fixed Esecuz of 1, or 4 for MTL models, and shows
            ' entry i-1 (4 gives index 3). The list is enabled only while its selection is set.
            If .Enabled = False Then


                i = 1

                If IS_MTL() Or IS_MTL_ECM() Then i = 4

                PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).Esecuz = CShort(i)


                ' Selection is only set when the list has entries, because setting SelectedIndex
                ' on an empty list throws.
                If lst(CInt(idxEsecuz)).Items.Count > 0 Then
                    .Enabled = True
                    lst(CInt(idxEsecuz)).SelectedIndex = i - 1
                    .Enabled = False
                End If
            End If

        End With


        Exit Sub


    End Sub

    ''' <summary>
    ''' Refills the idxQualiFun list from QualifunNams starting at element 1. It adds six names, or
    ''' four when the current position has two coils. A negative idxQualiFun means the list is
    ''' absent, and nothing is done.
    ''' </summary>
    Private Sub Fill_QualiFun()
        Dim qualiTot As Int32

        If idxQualiFun < 0 Then Exit Sub

        qualiTot = 6

        If PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).NumOfCoils = 2 Then qualiTot = 4

        lst(CInt(idxQualiFun)).Items.Clear()

        For i As Int32 = 1 To qualiTot
            lst(CInt(idxQualiFun)).Items.Add(QualifunNams(CInt(i)))

        Next


    End Sub

    ''' <summary>
    ''' Handles a change on the control with the given index. CLICKSTOP is -1 while the handler
    ''' runs, so selection changes made by the helpers re-enter here and return at once. It is reset
    ''' to 0 at the end.
    ''' </summary>
    Private Sub AtChange(ByRef Index As Short)

        If CLICKSTOP Then Exit Sub

        CLICKSTOP = -1

        LastModified = Index
        ' With Resume Next a failing step is skipped and the later steps still run, so CLICKSTOP
        ' is still cleared.
        On Error Resume Next

        If Index = idxMotorType Then
            AtChange_MotorType(False)

        ElseIf Index = idxEsecuz Then
            Call AtChange_Esecuz()

        ElseIf Index = idxPosizNam Then
            PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).Posiz = tx1(idxPosizNam).Text
            ' Entry ActualPos-1 is rewritten because positions start at 1, e.g. position 3 named A
            ' becomes "3) A".
            lst(CInt(idxPosizsList)).Items(CInt(PUBLIC_DEFS.ActualPos - 1)) = Format(PUBLIC_DEFS.ActualPos, "0") & ") " & RTrim(CStr(PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).Posiz))

        ElseIf Index = idxNumUnit Then

            ' Val gives 0 for non-numeric text, and the next line raises that to 1.
            PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).NumUnit = CShort(Val(tx1(idxNumUnit).Text))
            If PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).NumUnit < 1 Then PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).NumUnit = 1

        ElseIf Index = idxPosizsList Then
            ' List index 0 is position 1. The helper then refreshes the form for the newly
            ' selected record.
            PUBLIC_DEFS.ActualPos = CShort(lst(CInt(idxPosizsList)).SelectedIndex + 1)

            FixData_atLoad_or_atChangPos()


        ElseIf Index = idxFanType Then
            AtChange_FanType()

        ElseIf Index = idxNumOfCoils Then


            ' For FAIR users on SK models the list has three entries, decoded by
            ' FAIR_NumOfCoils_from_Show. Otherwise the coil count is index+1.
            If (IS_SK() Or IS_SKECM()) And IsUser("FAIR") Then
                FAIR_NumOfCoils_from_Show()
            Else
                PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).NumOfCoils = CShort(lst(CInt(idxNumOfCoils)).SelectedIndex + 1)
            End If


            If (IS_CCN() Or IS_CCN_ECM()) And IsUser("FAIR") Then
                SetCCNParms()

            End If


            ChkQualiFun()

            If IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
                GiveDescrOfVersions()
                FillEsecuz()


            End If

            SetResaMaxModel()


            SetModelsByCoil()
            If IsUser("MELREMEX") Then
                If IS_SK() Or IS_SKECM() Then
                    GiveDescrOfVersions_SK_MELREMEX()
                    FillEsecuz()


                End If


            End If
        ElseIf Index = idxQualiFun Then
            PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).QualiFun = CShort(lst(CInt(idxQualiFun)).SelectedIndex + 1)
            ChkQualiFun()
            If IsUser("MELREMEX") Then
                SetResaMaxModel()

                SetModelsByCoil()
            End If

        ElseIf Index = idxSpeed Then
            PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).speed = CShort(lst(CInt(idxSpeed)).SelectedIndex + 1)

            If PUBLIC_DEFS.ATLAS_PROGRAM_VERSION Then

                SetResaMaxModel()

                SetModelsByCoil()


            End If

        ElseIf Index = idxResaMax Then

            ' ResaMax holds the negated index, so index 1 is stored as -1. Models, speeds and the
            ' list height are then rebuilt to match.
            PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMax = CShort(-lst(CInt(idxResaMax)).SelectedIndex)

            SetResaMaxModel()
            InsSpeeds()


            SetModelsByCoil()
            CKCOMBO_LIST2_Height_Set()


        ElseIf Index = idxResaMaxModel Then

            PUBLIC_DEFS.FirstMd = GiveFirstMod()
            ' ModelSizes maps 1-based list slots to model indices, filled by InsModels, so list
            ' index 0 reads ModelSizes(1).
            PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMaxModel = PUBLIC_DEFS.ModelSizes(CInt(lst(CInt(idxResaMaxModel)).SelectedIndex + 1))
            SetModelsByCoil()




        ElseIf Index = idxCoilOption Then

            PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).CoilOption = CShort(lst(CInt(idxCoilOption)).SelectedIndex)


        ElseIf Index = idxPowerDat Then

            PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).PowerDat = CShort(lst(CInt(idxPowerDat)).SelectedIndex + 1)
            ' A VB True converts to Short -1, so each flag here is -1 when its condition holds and
            ' 0 otherwise.
            PUBLIC_DEFS.IsTotPower = CShort(PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).PowerDat = 1)
            PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).IsSensPower = CShort(PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).PowerDat = 2)

        ElseIf Index = idxWaterDat Then

            PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).WaterDat = CShort(lst(CInt(idxWaterDat)).SelectedIndex + 1)
            PUBLIC_DEFS.IsWaterFlow = CShort(PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).WaterDat = 1)
            PUBLIC_DEFS.IsWaterTemp = CShort(PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).WaterDat = 2)
            PUBLIC_DEFS.IsWaterDrop = CShort(PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).WaterDat = 3)


        ElseIf Index = idxMaxNoiseLevel Then
            PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).dBa_Dat = CShort(lst(CInt(idxMaxNoiseLevel)).SelectedIndex)


        ElseIf Index = idxGlycolDat Then

            PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).GlycolConcIdx = CShort(lst(CInt(idxGlycolDat)).SelectedIndex)
        ElseIf Index = idxExtPress Then

            ' ATENTION Could be float during compute but verify listbox because VMT is single!
            If EXT_PRESS_BY_TEXT_BOX() Then
                ' In text-box mode the typed number, parsed by DecP, is stored instead of a list
                ' index. CShort rounds any fraction.
                PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ExtPressIdx = CShort(DecP(ExtPressVal.Text))
            Else
                PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ExtPressIdx = CShort(lst(CInt(idxExtPress)).SelectedIndex)
            End If


        ElseIf Index = idxAirDat Then
            PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).AirDat = CShort(lst(CInt(idxAirDat)).SelectedIndex + 1)

            ' AirDat may only be 1 or 2. With no selection, -1 + 1 gives 0, so it is reset to 1
            ' and the first entry is selected.
            If PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).AirDat < 1 Or PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).AirDat > 2 Then
                PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).AirDat = 1
                If lst(CInt(idxAirDat)).Enabled = True Then
                    lst(CInt(idxAirDat)).SelectedIndex = 0
                Else

                    lst(CInt(idxAirDat)).Enabled = True
                    lst(CInt(idxAirDat)).SelectedIndex = 0
                    lst(CInt(idxAirDat)).Enabled = False


                End If


            End If


            PUBLIC_DEFS.IsAirRh = CShort(PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).AirDat = 1)
            PUBLIC_DEFS.IsAirTh = CShort(PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).AirDat = 2)

        ElseIf Index = idxDatAzzer Then
            ' DatAzzer is global rather than stored per position.
            PUBLIC_DEFS.DatAzzer = CShort(lst(CInt(idxDatAzzer)).SelectedIndex + 1)

        End If

        CLICKSTOP = 0

    End Sub

    ''' <summary>
    ''' Decodes the three-entry list. Entry 1 is one coil, entry 2 is one coil with
    ''' SK_Version_Eectric_Res 1, and entry 3 is two coils. Both fields are reset first so no
    ''' earlier choice survives.
    ''' </summary>
    Private Sub FAIR_NumOfCoils_from_Show()

        Dim idx As Integer

        idx = lst(CInt(idxNumOfCoils)).SelectedIndex + 1

        ' inp(ActualPos).NumOfCoils goes from 1 to 2, not 1 to 3
        PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).SK_Version_Eectric_Res = 0
        PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).NumOfCoils = 1

        If idx = 2 Then
            PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).SK_Version_Eectric_Res = 1
        ElseIf idx = 3 Then
            PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).NumOfCoils = 2

        End If


    End Sub

    ''' <summary>
    ''' Inverse of FAIR_NumOfCoils_from_Show. A NumOfCoils of 0 or less counts as one coil, and
    ''' values above 2 leave the selection unchanged.
    ''' </summary>
    Private Sub FAIR_NumOfCoils_To_Show()

        If PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).NumOfCoils <= 1 Then
            If PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).SK_Version_Eectric_Res = 0 Then
                lst(CInt(idxNumOfCoils)).SelectedIndex = 0
            Else
                lst(CInt(idxNumOfCoils)).SelectedIndex = 1
            End If
        ElseIf PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).NumOfCoils = 2 Then
            lst(CInt(idxNumOfCoils)).SelectedIndex = 2
        End If

    End Sub

    ''' <summary>
    ''' The model list stays disabled unless OnlyOneSize is true. In that case it is refilled and
    ''' set to the stored ResaMaxModel.
    ''' </summary>
    Private Sub SetResaMaxModel()
        lst(CInt(idxResaMaxModel)).Enabled = False
        If OnlyOneSize() Then
            InsModels()


            Dim q As Short = -1, z As Short
            For z = 1 To CShort(lst(CInt(idxResaMaxModel)).Items.Count)
                ' Finds the slot holding the stored model. If the model appears more than once,
                ' the last match wins.
                If PUBLIC_DEFS.ModelSizes(CInt(z)) = PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMaxModel Then q = z - 1
            Next
            If q < 0 Then
                ' If the stored model is not listed, the first listed model is used instead.
                ' ModelSizes(1) is still -100 when no model was added, and that case falls back to
                ' 1.
                PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMaxModel = PUBLIC_DEFS.ModelSizes(1)
                If PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMaxModel < 0 Then PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMaxModel = 1
                q = 0
            End If
            lst(CInt(idxResaMaxModel)).Enabled = True
            If lst(CInt(idxResaMaxModel)).Items.Count > 0 Then lst(CInt(idxResaMaxModel)).SelectedIndex = q


        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the model list and ModelSizes together. FindModels2 runs first, before FirstMd,
    ''' LastMd and ModelNamesPlus are read.
    ''' </summary>
    Private Sub InsModels()

        FindModels2()

        ' Every slot is marked -100 so that slots past the last added model match no model index.
        For i As Short = 0 To UBound(PUBLIC_DEFS.ModelSizes)
            PUBLIC_DEFS.ModelSizes(CInt(i)) = -100
        Next

        lst(CInt(idxResaMaxModel)).Items.Clear()
        ' The loop counter is the shared PUBLIC_DEFS.mdIdx, so the loop leaves it past LastMd.
        ' Names equal to "-" are skipped.
        For PUBLIC_DEFS.mdIdx = PUBLIC_DEFS.FirstMd To PUBLIC_DEFS.LastMd
            If PUBLIC_DEFS.ModelNamesPlus(CInt(PUBLIC_DEFS.mdIdx)) = "-" Then GoTo nextModel

            lst(CInt(idxResaMaxModel)).Items.Add(PUBLIC_DEFS.ModelNamesPlus(CInt(PUBLIC_DEFS.mdIdx)))

            ' Items.Count after the Add is the 1-based slot. For example, the third added model
            ' goes to ModelSizes(3), which is list index 2.
            PUBLIC_DEFS.ModelSizes(lst(CInt(idxResaMaxModel)).Items.Count) = PUBLIC_DEFS.mdIdx

nextModel:
        Next

    End Sub


End Class
