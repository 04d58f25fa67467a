' Keeps the current input record inp(ActualPos) and two checked lists in step with each other:
' MTO_ACCESSORIES holds the filter, plenum and connection-side options, and CKCOMBO_LIST2 holds
' options whose checked items are ORed into the bitmask CKCOMBO_INPUT through each item's CODE
' value. The Set_* methods copy record fields into check states and the mask, and the Save_*
' methods decode the mask back into record fields, one pair per unit family (CCN, CRC, CVP, CFF).
' The ItemCheck handlers drive the user's path through these methods and then call SetResaMaxModel
' and SetModelsByCoil. CLICKSTOP is a shared flag: while it is nonzero, both ItemCheck handlers
' return at once, so code can change check states without re-entering them.
Partial Friend Class AskMobil
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Mirrors MTO_ACCESSORIES_ItemCheck: Filter 1 checks item 0 (G3) and Filter 2 checks item 1
    ''' (F6), so the two filter items are never both checked.
    ''' </summary>
    Private Sub Set_MTO_ACCESSORIES_State()

        With MTO_ACCESSORIES
            Select Case inp(ActualPos).Filter
                Case 1
                    .SetItemCheckState(0, CheckState.Checked)
                    .SetItemCheckState(1, CheckState.Unchecked)
                Case 2
                    .SetItemCheckState(0, CheckState.Unchecked)
                    .SetItemCheckState(1, CheckState.Checked)
                ' Filter 0 or any other value clears both filter items.
                Case Else
                    .SetItemCheckState(0, CheckState.Unchecked)
                    .SetItemCheckState(1, CheckState.Unchecked)
            End Select

            Select Case inp(ActualPos).Plenum
                Case 1
                    .SetItemCheckState(2, CheckState.Checked)
                Case Else
                    .SetItemCheckState(2, CheckState.Unchecked)
            End Select

            ' Item 3 is read and written only for the MELREMEX user.
            If IsUser("MELREMEX") Then

                Select Case inp(ActualPos).Connection_Side
                    Case 1
                        .SetItemCheckState(3, CheckState.Checked)
                    Case Else
                        .SetItemCheckState(3, CheckState.Unchecked)
                End Select
            End If

        End With

    End Sub

    ''' <summary>
    ''' For CCN and CRC units, the standard model enables both speed-range items, while the ECM
    ''' model forces SpeedRange to 0, checks the standard item and disables both, so the user cannot
    ''' change it.
    ''' </summary>
    Private Sub CKCOMBO_LIST2_Set_SpeedRange_Melremex_at_Loasd()

        With CKCOMBO_LIST2
            If IS_CCN() Or IS_CCN_ECM() Then

                If IS_CCN() Then
                    .Item(CCN_Melremex_idxSpeedRange_1) = MyCheckedListBox.MyItemTypeEnum.Active
                    .Item(CCN_Melremex_idxSpeedRange_2) = MyCheckedListBox.MyItemTypeEnum.Active
                Else
                    inp(ActualPos).SpeedRange = 0
                    .SetItemCheckState(CCN_Melremex_idxSpeedRange_1, CheckState.Checked)
                    .SetItemCheckState(CCN_Melremex_idxSpeedRange_2, CheckState.Unchecked)
                    .Item(CCN_Melremex_idxSpeedRange_1) = MyCheckedListBox.MyItemTypeEnum.Disabled
                    .Item(CCN_Melremex_idxSpeedRange_2) = MyCheckedListBox.MyItemTypeEnum.Disabled
                End If
                ' Round trip: the check states are turned into a mask, the mask is saved into the
                ' record, and the checks are redrawn from the code so that the list matches what
                ' was saved.
                CKCOMBO_LIST2_Set_Esecuz_Code_From_State()
                Save_CCN_ESECUZ_MELREMEX()
                CKCOMBO_LIST2_Set_State_From_Esecuz_Code()

            ElseIf IS_CRC() Or IS_CRC_ECM() Then

                If IS_CRC() Then
                    .Item(idx_CRC_MELREMEX_Special_Speed) = MyCheckedListBox.MyItemTypeEnum.Active
                    .Item(idx_CRC_MELREMEX_Standard_Speed) = MyCheckedListBox.MyItemTypeEnum.Active
                Else
                    inp(ActualPos).SpeedRange = 0
                    .SetItemCheckState(idx_CRC_MELREMEX_Standard_Speed, CheckState.Checked)
                    .SetItemCheckState(idx_CRC_MELREMEX_Special_Speed, CheckState.Unchecked)
                    .Item(idx_CRC_MELREMEX_Special_Speed) = MyCheckedListBox.MyItemTypeEnum.Disabled
                    .Item(idx_CRC_MELREMEX_Standard_Speed) = MyCheckedListBox.MyItemTypeEnum.Disabled
                End If
                CKCOMBO_LIST2_Set_Esecuz_Code_From_State()
                Save_CRC_ESECUZ_MELREMEX()
                CKCOMBO_LIST2_Set_State_From_Esecuz_Code()

            End If
            ' Runs for every unit type, including those that match neither branch.
            SetResaMaxModel()
            SetModelsByCoil()
        End With

    End Sub

    ''' <summary>
    ''' Redraws CKCOMBO_LIST2 from CKCOMBO_INPUT, then makes sure each group numbered 100 or more
    ''' has at least one checked item. It does nothing until idxEsecuz and CODE are set.
    ''' </summary>
    Private Sub CKCOMBO_LIST2_Set_State_From_Esecuz_Code()

        If idxEsecuz < 0 Then Exit Sub
        If CODE Is Nothing Then Exit Sub

        ' CLICKSTOP is set to -1 so that the SetItemCheckState calls below do not run
        ' CHK_COMBO_LIST2_ItemCheck. The caller's value is restored at the end.
        Dim clickstoplast As Short = CLICKSTOP
        CLICKSTOP = -1

        Dim MaxBorda As Integer
        Dim i As Integer

        With CKCOMBO_LIST2
            For i = 0 To .Items.Count - 1
                ' The test is true when the item's CODE shares any bit with the mask. Every item
                ' is set explicitly, so stale checks are cleared.
                If (CKCOMBO_INPUT And CODE(i)) Then
                    .SetItemCheckState(i, CheckState.Checked)
                Else
                    .SetItemCheckState(i, CheckState.Unchecked)
                End If
            Next

            ' Each run of neighbouring items with the same GROUP value has a start index (aB1), an
            ' end index (aB2), a group value (aS) and a count of checked items (aN). Runs are
            ' numbered from 1, so the arrays have room for ten runs.
            Dim aB1(10) As Integer
            Dim aB2(10) As Integer
            Dim [aS](10) As Integer
            Dim aN(10) As Integer

            MaxBorda = 1

            aB1(MaxBorda) = 0
            [aS](MaxBorda) = GROUP(0)
            aN(MaxBorda) = 0

            ' Example: GROUP = {100,100,5,200,200} gives run 1 = items 0–1, run 2 = item 2 and run
            ' 3 = items 3–4 with group 200. If neither item 3 nor item 4 is checked, item 3 is
            ' checked.
            For i = 1 To .Items.Count - 1
                If GROUP(i) <> GROUP(i - 1) Then
                    MaxBorda = MaxBorda + 1
                    aN(MaxBorda) = 0
                    aB1(MaxBorda) = i
                    [aS](MaxBorda) = GROUP(i)
                End If
                aB2(MaxBorda) = i
                If .GetItemCheckState(i) = CheckState.Checked Then
                    aN(MaxBorda) = aN(MaxBorda) + 1
                End If
            Next

            ' Groups below 100 may end up with nothing checked. Only groups of 100 or more get
            ' their first item forced on.
            For i = 1 To MaxBorda
                If [aS](i) < 100 Then
                ElseIf aN(i) < 1 Then
                    .SetItemCheckState(aB1(i), CheckState.Checked)
                End If
            Next

        End With

        CHK_COMBO_LIST2_Cross_Disables()
        CHK_COMBO_LIST2_LBL_Text()
        CLICKSTOP = clickstoplast

    End Sub

    ''' <summary>
    ''' Maps a paired fan type back to its base type, for example FanType 11 gives 6 and 24 gives
    ''' 23. Types without a pair are returned unchanged.
    ''' </summary>
    Private Function MELREMEX_Give_Fantype_NO_Motor() As Integer

        Select Case inp(ActualPos).FanType

            Case 11
                Return 6
            Case 13
                Return 5
            Case 10
                Return 1
            Case 9
                Return 4
            Case 24
                Return 23
            Case 14
                Return 7
            Case Else
                Return inp(ActualPos).FanType

        End Select

    End Function

    ''' <summary>
    ''' MotorType 1 turns a fan type into its paired value and MotorType 0 turns it back. The pairs
    ''' are the same as in MELREMEX_Give_Fantype_NO_Motor. For example, MotorType 1 with FanType 6
    ''' gives 11, and MotorType 0 with FanType 11 gives 6. Any other type or MotorType is returned
    ''' unchanged.
    ''' </summary>
    Private Function MELREMEX_Give_Fantype_from_Motor() As Integer

        Dim Motor_Type As Integer = inp(ActualPos).MotorType
        Dim FanType As Integer = inp(ActualPos).FanType

        If Motor_Type = 1 Then
            If FanType = 6 Then Return 11
            If FanType = 5 Then Return 13
            If FanType = 1 Then Return 10
            If FanType = 4 Then Return 9
            If FanType = 23 Then Return 24
            If FanType = 7 Then Return 14
        End If

        If Motor_Type = 0 Then
            If FanType = 11 Then Return 6
            If FanType = 13 Then Return 5
            If FanType = 10 Then Return 1
            If FanType = 9 Then Return 4
            If FanType = 24 Then Return 23
            If FanType = 14 Then Return 7
        End If

        Return FanType

    End Function

    ''' <summary>
    ''' Decodes the CRC mask into the Melremex_* flags and the record's Esecuz, SpeedRange, Filter
    ''' and Connection_Side fields. It is the inverse of Set_CRC_MELREMEX_CheckState.
    ''' </summary>
    Private Sub Save_CRC_ESECUZ_MELREMEX()

        ' These are checked in this order, so if more than one bit is set, Uncased wins. If none
        ' is set, Melremex_RETURN_AIR_SIDE keeps its earlier value.
        If CKCOMBO_INPUT And CRC_Melremex_CodeOf(idx_CRC_MELREMEX_Return_Bottom) Then
            Melremex_RETURN_AIR_SIDE = 2
        End If
        If CKCOMBO_INPUT And CRC_Melremex_CodeOf(idx_CRC_MELREMEX_Return_Front) Then
            Melremex_RETURN_AIR_SIDE = 1
        End If
        If CKCOMBO_INPUT And CRC_Melremex_CodeOf(idx_CRC_MELREMEX_Uncased) Then
            Melremex_RETURN_AIR_SIDE = 3
        End If

        ' Return side and Esecuz numbers cross over: side 1 gives Esecuz 2 and side 2 gives Esecuz
        ' 1. Set_CRC_MELREMEX_CheckState reads Esecuz back with the same pairing.
        If Melremex_RETURN_AIR_SIDE = 1 Then
            inp(ActualPos).Esecuz = 2
        End If
        If Melremex_RETURN_AIR_SIDE = 2 Then
            inp(ActualPos).Esecuz = 1
        End If
        If Melremex_RETURN_AIR_SIDE = 3 Then
            inp(ActualPos).Esecuz = 3
        End If

        ' SpeedRange is 1 only when the special-speed bit is set. Otherwise it is 0.
        If CKCOMBO_INPUT And CRC_Melremex_CodeOf(idx_CRC_MELREMEX_Special_Speed) Then
            Melremex_Special_Speed = True
        Else
            Melremex_Special_Speed = False
        End If
        inp(ActualPos).SpeedRange = 0
        If Melremex_Special_Speed = True Then inp(ActualPos).SpeedRange = 1

        ' The G3 bit is tested just below and always overwrites Melremex_G3_Filter, so this branch
        ' only clears Melremex_Without_Filter.
        If CKCOMBO_INPUT And CRC_Melremex_CodeOf(idx_CRC_MELREMEX_Standard_filter) Then
            Melremex_G3_Filter = False
            Melremex_Without_Filter = False
        End If

        If CKCOMBO_INPUT And CRC_Melremex_CodeOf(idx_CRC_MELREMEX_G3_filter) Then
            Melremex_G3_Filter = True
        Else
            Melremex_G3_Filter = False
        End If
        ' CRC filter codes are 1, 2 and 3, with 2 as the default. Filter becomes 1 only if
        ' Melremex_Without_Filter is already true, and G3 overrides both.
        inp(ActualPos).Filter = 2
        If Melremex_Without_Filter = True Then
            inp(ActualPos).Filter = 1
        End If
        If Melremex_G3_Filter = True Then
            inp(ActualPos).Filter = 3
        End If

        ' The connection side is 0 only when the left-side bit is set. Any other mask gives 1, the
        ' right side.
        If CKCOMBO_INPUT And CRC_Melremex_CodeOf(idx_CRC_MELREMEX_LeftSide) Then
            inp(ActualPos).Connection_Side = 0
        Else
            inp(ActualPos).Connection_Side = 1
        End If

        ' InsSpeeds and SetExtPress run after all the record fields are written, so they see the
        ' new values.
        InsSpeeds()

        SetExtPress()

    End Sub

    ''' <summary>
    ''' Decodes the CCN mask: each option is a pair whose second item sets a flag and the matching
    ''' record field to 1, and whose absent bit gives 0.
    ''' </summary>
    Private Sub Save_CCN_ESECUZ_MELREMEX()

        If (CKCOMBO_INPUT And CCN_Melremex_CodeOf(CCN_Melremex_idxHeight_2)) Then
            Melremex_Special_Height = True
        Else
            Melremex_Special_Height = False
        End If
        If (CKCOMBO_INPUT And CCN_Melremex_CodeOf(CCN_Melremex_idxFilter_2)) Then
            Melremex_G3_Filter = True
        Else
            Melremex_G3_Filter = False
        End If
        If (CKCOMBO_INPUT And CCN_Melremex_CodeOf(CCN_Melremex_idxSpeedRange_2)) Then
            Melremex_Special_Speed = True
        Else
            Melremex_Special_Speed = False
        End If

        ' Note that CCN uses Filter 0/1 (1 = G3), CRC uses 1/2/3 and MTO_ACCESSORIES uses 0/1/2,
        ' so Filter values only make sense together with the unit family.
        inp(ActualPos).Height = 0
        If Melremex_Special_Height Then
            inp(ActualPos).Height = 1
        End If
        inp(ActualPos).SpeedRange = 0
        If Melremex_Special_Speed Then
            inp(ActualPos).SpeedRange = 1
        End If
        inp(ActualPos).Filter = 0
        If Melremex_G3_Filter Then
            inp(ActualPos).Filter = 1
        End If
        If (CKCOMBO_INPUT And CCN_Melremex_CodeOf(CCN_Melremex_idxLeftSide)) Then
            inp(ActualPos).Connection_Side = 0
        Else
            inp(ActualPos).Connection_Side = 1
        End If

    End Sub

    ''' <summary>
    ''' Inverse of Save_CCN_ESECUZ_MELREMEX. Example: Filter 1, Height 0, SpeedRange 1 and
    ''' Connection_Side 1 check Filter_2, Height_1, SpeedRange_2 and RightSide, and OR those four
    ''' codes into the mask.
    ''' </summary>
    Private Sub Set_CCN_MELREMEX_CheckState()

        Dim idxok As Integer

        With CKCOMBO_LIST2

            ' The mask is rebuilt from scratch, so bits from an earlier unit do not carry over.
            CKCOMBO_INPUT = 0

            If inp(ActualPos).Filter = 1 Then
                idxok = CCN_Melremex_idxFilter_2
            Else
                idxok = CCN_Melremex_idxFilter_1
            End If
            ' Only the chosen item is checked. The other item of the pair is not unchecked here,
            ' and CLICKSTOP is not changed, so the ItemCheck handler reacts according to its value
            ' at call time.
            .SetItemCheckState(idxok, CheckState.Checked)
            CKCOMBO_INPUT = CKCOMBO_INPUT Or CCN_Melremex_CodeOf(idxok)

            If inp(ActualPos).Height = 1 Then
                idxok = CCN_Melremex_idxHeight_2
            Else
                idxok = CCN_Melremex_idxHeight_1
            End If
            .SetItemCheckState(idxok, CheckState.Checked)
            CKCOMBO_INPUT = CKCOMBO_INPUT Or CCN_Melremex_CodeOf(idxok)

            If inp(ActualPos).SpeedRange = 1 Then
                idxok = CCN_Melremex_idxSpeedRange_2
            Else
                idxok = CCN_Melremex_idxSpeedRange_1
            End If
            .SetItemCheckState(idxok, CheckState.Checked)
            CKCOMBO_INPUT = CKCOMBO_INPUT Or CCN_Melremex_CodeOf(idxok)

            If inp(ActualPos).Connection_Side = 1 Then
                idxok = CCN_Melremex_idxRightSide
            Else
                idxok = CCN_Melremex_idxLeftSide
            End If
            .SetItemCheckState(idxok, CheckState.Checked)
            CKCOMBO_INPUT = CKCOMBO_INPUT Or CCN_Melremex_CodeOf(idxok)

        End With

    End Sub

    ''' <summary>
    ''' Inverse of Save_CRC_ESECUZ_MELREMEX, using the same crossed pairing: Esecuz 1 gives
    ''' Return_Bottom and 2 gives Return_Front.
    ''' </summary>
    Private Sub Set_CRC_MELREMEX_CheckState()

        Dim a As Integer, idxok As Integer

        CKCOMBO_INPUT = 0

        With CKCOMBO_LIST2

            ' An Esecuz outside 1 to 3 leaves idxok at 0, so item 0 gets checked and its code is
            ' ORed in.
            Select Case inp(ActualPos).Esecuz
                Case 1
                    idxok = idx_CRC_MELREMEX_Return_Bottom
                Case 2
                    idxok = idx_CRC_MELREMEX_Return_Front
                Case 3
                    idxok = idx_CRC_MELREMEX_Uncased
            End Select
            .SetItemCheckState(idxok, CheckState.Checked)
            CKCOMBO_INPUT = CKCOMBO_INPUT Or CRC_Melremex_CodeOf(idxok)

            ' Filter 1 (without filter) has no item, so idxok keeps the return-air index from
            ' above. That item is checked again and no filter item is checked.
            Select Case inp(ActualPos).Filter
                Case 1
                Case 2
                    idxok = idx_CRC_MELREMEX_Standard_filter
                Case 3
                    idxok = idx_CRC_MELREMEX_G3_filter
            End Select
            .SetItemCheckState(idxok, CheckState.Checked)
            CKCOMBO_INPUT = CKCOMBO_INPUT Or CRC_Melremex_CodeOf(idxok)

            ' SpeedRange and Connection_Side values other than 0 or 1 likewise keep the previous
            ' idxok.
            a = inp(ActualPos).SpeedRange
            If a = 0 Then
                idxok = idx_CRC_MELREMEX_Standard_Speed
            ElseIf a = 1 Then
                idxok = idx_CRC_MELREMEX_Special_Speed
            End If
            .SetItemCheckState(idxok, CheckState.Checked)
            CKCOMBO_INPUT = CKCOMBO_INPUT Or CRC_Melremex_CodeOf(idxok)

            a = inp(ActualPos).Connection_Side
            If a = 0 Then
                idxok = idx_CRC_MELREMEX_LeftSide
            ElseIf a = 1 Then
                idxok = idx_CRC_MELREMEX_RightSide
            End If
            .SetItemCheckState(idxok, CheckState.Checked)
            CKCOMBO_INPUT = CKCOMBO_INPUT Or CRC_Melremex_CodeOf(idxok)

        End With

    End Sub

    ''' <summary>
    ''' CVP and CFF store the whole mask as Esecuz. CShort raises an OverflowException if the mask
    ''' does not fit in a Short.
    ''' </summary>
    Private Sub Save_CVP_ESECUZ()
        inp(ActualPos).Esecuz = CShort(CKCOMBO_INPUT)
    End Sub

    Private Sub Save_CFF_ESECUZ()
        inp(ActualPos).Esecuz = CShort(CKCOMBO_INPUT)
    End Sub

    ''' <summary>
    ''' Only sets checks, over indices 0 to CVP_NumOf inclusive. Items whose bits are clear keep
    ''' their current state.
    ''' </summary>
    Private Sub Set_CVP_CheckState()

        CKCOMBO_INPUT = inp(ActualPos).Esecuz
        With CKCOMBO_LIST2
            For i As Short = 0 To CVP_NumOf
                If CKCOMBO_INPUT And CVP_CodeOf(i) Then
                    .SetItemCheckState(i, CheckState.Checked)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Same as Set_CVP_CheckState, using CFF_CodeOf and CFF_NumOf.
    ''' </summary>
    Private Sub Set_CFF_CheckState()

        CKCOMBO_INPUT = inp(ActualPos).Esecuz
        With CKCOMBO_LIST2
            For i As Short = 0 To CFF_NumOf
                If CKCOMBO_INPUT And CFF_CodeOf(i) Then
                    .SetItemCheckState(i, CheckState.Checked)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Runs before the item's state changes, so e.NewValue, not GetItemCheckState, holds the
    ''' clicked item's coming state.
    ''' </summary>
    Private Sub CHK_COMBO_LIST2_ItemCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CKCOMBO_LIST2.ItemCheck

        ' The SetItemCheckState calls below raise ItemCheck again. The flag makes those nested
        ' calls exit at once.
        If CLICKSTOP Then Exit Sub
        CLICKSTOP = -1

        Dim i As Integer
        Dim actstate As Integer
        Dim NewStateOK As Integer

        With CKCOMBO_LIST2

            If e.NewValue = CheckState.Checked Then

                ' Checking a disabled or comment item is cancelled by restoring its current state.
                If .Item(e.Index) = MyCheckedListBox.MyItemTypeEnum.Disabled Or _
                   .Item(e.Index) = MyCheckedListBox.MyItemTypeEnum.Comment Then
                    e.NewValue = .GetItemCheckState(e.Index)
                    CLICKSTOP = 0
                    Exit Sub
                End If

                ' Items sharing a GROUP value act like radio buttons: checking one unchecks the
                ' others in that group.
                For i = 0 To .Items.Count - 1
                    If i = e.Index Then Continue For
                    If GROUP(i) = GROUP(e.Index) Then
                        If .GetItemCheckState(i) = CheckState.Checked Then
                            .SetItemCheckState(i, CheckState.Unchecked)
                        End If
                    End If
                Next
            Else
                ' Unchecking a comment item goes ahead, but nothing is recomputed.
                If .Item(e.Index) = MyCheckedListBox.MyItemTypeEnum.Comment Then
                    CLICKSTOP = 0
                    Exit Sub
                End If

            End If

            ' idx1 and idx2 are the first and last indices that carry the clicked group. Items
            ' between them may belong to other groups.
            Dim idx1 As Integer = -1
            Dim idx2 As Integer

            Dim att As Integer = GROUP(e.Index)
            Dim num0 As Integer = 0

            For i = 0 To .Items.Count - 1
                If GROUP(i) = att Then
                    If idx1 < 0 Then
                        idx1 = i
                    End If
                    idx2 = i
                    If i = e.Index Then
                        NewStateOK = CInt(e.NewValue)
                    Else
                        NewStateOK = CInt(.GetItemCheckState(i))
                    End If
                    If NewStateOK = CheckState.Checked Then
                        num0 = num0 + 1
                    End If
                End If
            Next

            'evitas che venga "deselezionata" tutta un coppia di checkbox (tranne per i comment!)
            If att < 100 Then
            Else
                ' No item of the group would stay checked. If the clicked item is disabled, the
                ' first non-disabled item in idx1..idx2 is checked instead. Otherwise the uncheck
                ' is cancelled.
                If num0 < 1 Then
                    If .Item(e.Index) = MyCheckedListBox.MyItemTypeEnum.Disabled Then
                        For i = idx1 To idx2
                            If Not .Item(i) = MyCheckedListBox.MyItemTypeEnum.Disabled Then
                                .SetItemCheckState(i, CheckState.Checked)
                                Exit For
                            End If
                        Next
                    Else
                        e.NewValue = CheckState.Checked
                    End If
                End If
            End If

            ' Disabled and comment items never add bits to the mask, even when checked.
            CKCOMBO_INPUT = 0

            For i = 0 To .Items.Count - 1
                If i = e.Index Then
                    actstate = CInt(e.NewValue)
                Else
                    actstate = CInt(.GetItemCheckState(i))
                End If
                If .Item(i) = MyCheckedListBox.MyItemTypeEnum.Disabled Then Continue For
                If .Item(i) = MyCheckedListBox.MyItemTypeEnum.Comment Then Continue For
                If actstate = CheckState.Checked Then
                    CKCOMBO_INPUT = CKCOMBO_INPUT Or CODE(i)
                End If
            Next
        End With

        ' Only the Melremex user decodes CCN and CRC masks into record fields. CVP and CFF ECM
        ' store the raw mask for every user.
        If IsUser("MELREMEX") Then
            If (IS_CCN() Or IS_CCN_ECM()) Then
                Save_CCN_ESECUZ_MELREMEX()
            ElseIf (IS_CRC() Or IS_CRC_ECM()) Then
                Save_CRC_ESECUZ_MELREMEX()
            End If
        End If

        If IS_CVP() Or IS_CVP_ECM() Then
            Save_CVP_ESECUZ()
        End If
        If IS_CFF_ECM() Then
            Save_CFF_ESECUZ()
        End If

        SetResaMaxModel()
        SetModelsByCoil()

        CLICKSTOP = 0

    End Sub

    ''' <summary>
    ''' Item 0 is G3, 1 is F6, 2 is plenum and 3 is connection side, the same layout as
    ''' Set_MTO_ACCESSORIES_State. Item 3 is read only for the Melremex user.
    ''' </summary>
    Private Sub MTO_ACCESSORIES_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles MTO_ACCESSORIES.ItemCheck

        If CLICKSTOP Then Exit Sub
        CLICKSTOP = -1

        Dim i As Integer
        Dim jj As Integer

        With MTO_ACCESSORIES

            Dim G3_Filter_Idx As Integer = 0
            Dim F6_Filter_Idx As Integer = 1
            Dim Plenum_Idx As Integer = 2
            Dim Connex_Side_Idx As Integer = 3

            ' Starts from the current states and replaces the clicked one with e.NewValue, giving
            ' the states as they will be after this click.
            Dim G3State As CheckState = .GetItemCheckState(G3_Filter_Idx)
            Dim F6State As CheckState = .GetItemCheckState(F6_Filter_Idx)
            Dim PlenState As CheckState = .GetItemCheckState(Plenum_Idx)
            Dim ConnexSideState As CheckState = CheckState.Unchecked

            If (IsUser("MELREMEX")) Then
                ConnexSideState = .GetItemCheckState(Connex_Side_Idx)
            End If

            ' jj is the other filter item, which gets unchecked when the clicked filter becomes
            ' checked. It stays -1 for plenum and connection-side clicks.
            jj = -1
            If e.Index = G3_Filter_Idx Then
                jj = F6_Filter_Idx
                G3State = e.NewValue
                If e.NewValue = CheckState.Checked Then
                    F6State = CheckState.Unchecked
                End If

            ElseIf e.Index = F6_Filter_Idx Then
                jj = G3_Filter_Idx
                F6State = e.NewValue
                ' On MTL ECM units, F6 is refused outright. On MTL units, the user must answer Yes
                ' to a warning whose default button is No.
                If IS_MTL_ECM() Then
                    If F6State = CheckState.Checked Then
                        Dim ms As String
                        ms = "F6 filter not available for this unit"
                        MsgBox(ms)
                        e.NewValue = CheckState.Unchecked
                        CLICKSTOP = 0
                        Exit Sub
                    End If
                ElseIf IS_MTL() Then
                    If F6State = CheckState.Checked Then
                        Dim s As String = ASKMOBIL_UTIL.s_2_4.FilterMesg1 & vbCr & ASKMOBIL_UTIL.s_2_4.FilterMesg2
                        If MsgBox(s, MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.No Then
                            e.NewValue = CheckState.Unchecked
                            CLICKSTOP = 0
                            Exit Sub
                        End If
                    End If
                End If
                ' Reread after the prompt. The click went ahead only if the user answered Yes or
                ' no prompt was shown.
                F6State = e.NewValue
                If e.NewValue = CheckState.Checked Then
                    G3State = CheckState.Unchecked
                End If

            ElseIf e.Index = Connex_Side_Idx Then
                ConnexSideState = e.NewValue
                If ConnexSideState = CheckState.Checked Then
                    inp(ActualPos).Connection_Side = 1
                Else
                    inp(ActualPos).Connection_Side = 0
                End If

                SetResaMaxModel()
                SetModelsByCoil()

            Else
                PlenState = e.NewValue
                If PlenState = CheckState.Checked Then
                    inp(ActualPos).Plenum = 1
                Else
                    inp(ActualPos).Plenum = 0
                End If
            End If

            If Not jj < 0 Then
                If e.NewValue = CheckState.Checked Then
                    If .GetItemCheckState(jj) = CheckState.Checked Then
                        .SetItemCheckState(jj, CheckState.Unchecked)
                    End If
                End If
            End If

            ' Filter is recomputed on every click, plenum included: G3 gives 1, F6 gives 2 and
            ' neither gives 0. G3 wins if both were somehow checked.
            If G3State = CheckState.Checked Then
                i = 1
            ElseIf F6State = CheckState.Checked Then
                i = 2
            Else
                i = 0
            End If
            inp(ActualPos).Filter = CShort(i)

        End With
        CLICKSTOP = 0

    End Sub

    ''' <summary>
    ''' Refreshes the cross-disables and the summary label whenever the selection moves.
    ''' </summary>
    Private Sub CHK_COMBO_LIST2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CKCOMBO_LIST2.SelectedIndexChanged
        CHK_COMBO_LIST2_Cross_Disables()
        CHK_COMBO_LIST2_LBL_Text()
    End Sub

    ''' <summary>
    ''' Toggles the drop-down list. If the list is visible or CHECKED_COMBO_LISTLostFocus is set,
    ''' the click hides it and clears the flag. Otherwise it shows the list on top with focus and
    ''' sets its height.
    ''' </summary>
    Private Sub CHK_COMBO_BTN_DROPDOWN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHECKED_COMBO_BTN_DROPDOWN.Click, CHECKED_COMBO_LABEL.Click
        If CKCOMBO_LIST2.Visible Or CHECKED_COMBO_LISTLostFocus Then
            CKCOMBO_LIST2.Visible = False
            CHECKED_COMBO_LISTLostFocus = False
        Else
            CKCOMBO_LIST2.Visible = True
            CKCOMBO_LIST2.BringToFront()
            CKCOMBO_LIST2.Focus()

            CKCOMBO_LIST2_Height_Set()
        End If
    End Sub

End Class
