' Drives the multi-select option checklist CKCOMBO_LIST2, which stands in for the single combo
' lst(idxEsecuz) for some product families. At load, Set_ChekList_Data_at_Load builds description,
' group, bit-code and disable tables for each family. A Fill_ wrapper then points the shared CODE,
' GROUP, VERSIONS and DISABLE_Request_from* arrays at one family's tables and calls
' CHK_COMBO_LIST2_Fill_DescrOfVERSIONS to rebuild the list. The checked rows are folded into the
' bit mask CKCOMBO_INPUT, CHK_COMBO_LIST2_Cross_Disables greys out rows blocked by checked rows,
' and the label lists the checked rows. The shared arrays must be set before any of these readers
' run, and each table they read needs an entry for every list index.
Option Compare Text
Option Explicit On
Imports vb = Microsoft.VisualBasic
Imports System.Math
Imports DocumentFormat.OpenXml.Drawing.Charts
Imports Xceed.Words.NET

Partial Class AskMobil
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Greys out each row that a checked row blocks, and re-enables blocked rows whose blockers are
    ''' all unchecked. DISABLE_Request_from*(i) holds the index of the row that row i blocks when
    ''' checked, spread over four tables. Row 0 is never examined, either as a target or as a
    ''' blocker, so a table value of 0 blocks nothing. Example: with CFF_DISABLES(CFF_indexof_IV) =
    ''' CFF_indexof_Command_TOUCH, checking the IV row disables and unchecks the TOUCH row.
    ''' </summary>
    Private Sub CHK_COMBO_LIST2_Cross_Disables()
        Dim i, idio, idd As Short
        Dim No_checked, Required_versione_is_present As Boolean

        ' CLICKSTOP is saved here and restored at the end, so the caller's value survives. It is
        ' -1 while the rows are scanned.
        Dim CLICKSTOP_OLD As Short = CLICKSTOP
        CLICKSTOP = -1
        With CKCOMBO_LIST2
            For idio = 1 To .Items.Count - 1
                No_checked = False
                Required_versione_is_present = False
                ' Scans every other row for one that names idio as its target. For each row i,
                ' only the first table whose entry equals idio is consulted, and the first checked
                ' blocker ends the scan. Required_versione_is_present records that some row can
                ' block idio, even when no such row is checked.
                For i = 1 To .Items.Count - 1
                    If idio = i Then
                    ElseIf DISABLE_Request_from(i) = idio Then
                        Required_versione_is_present = True
                        If .GetItemCheckState(i) = CheckState.Checked Then
                            No_checked = True
                            Exit For
                        End If
                    ElseIf DISABLE_Request_from2(i) = idio Then
                        Required_versione_is_present = True
                        If .GetItemCheckState(i) = CheckState.Checked Then
                            No_checked = True
                            Exit For
                        End If
                    ElseIf DISABLE_Request_from3(i) = idio Then
                        Required_versione_is_present = True
                        If .GetItemCheckState(i) = CheckState.Checked Then
                            No_checked = True
                            Exit For
                        End If
                    ElseIf DISABLE_Request_from4(i) = idio Then
                        Required_versione_is_present = True
                        If .GetItemCheckState(i) = CheckState.Checked Then
                            No_checked = True
                            Exit For
                        End If
                    End If
                Next i

                If No_checked Then
                    If .Item(idio) <> MyCheckedListBox.MyItemTypeEnum.Disabled Then
                        ' DISABLE IT AND EVENTUALLY REMOVE FROM CHECKED

                        .Item(idio) = MyCheckedListBox.MyItemTypeEnum.Disabled

                        ' A disabled row must not stay checked. CLICKSTOP is set to 0 just for the
                        ' SetItemCheckState call and then takes back the saved value.
                        If .GetItemCheckState(idio) = CheckState.Checked Then
                            CLICKSTOP = 0
                            .SetItemCheckState(idio, CheckState.Unchecked)
                            CLICKSTOP = CLICKSTOP_OLD
                        End If
                    Else
                        ' GIA SPENTO
                    End If
                Else
                    ' Rows that no table ever targets keep whatever state they had. Only blockable
                    ' rows are re-enabled here, and they stay unchecked.
                    If Required_versione_is_present Then
                        If .Item(idio) = MyCheckedListBox.MyItemTypeEnum.Disabled Then
                            ' RE_ENABLE IT AND KEEP OFF
                            .Item(idio) = MyCheckedListBox.MyItemTypeEnum.Active
                        End If
                    End If

                End If
            Next idio

            ' A second pass is needed because the first pass can uncheck a blocker after its
            ' target was already disabled. Example: row 5 blocks row 2, row 7 blocks row 5, and
            ' rows 5 and 7 are checked. The first pass disables 2 and then unchecks 5, so 2 has no
            ' checked blocker left and is re-enabled here. Only this one extra pass runs.
            For idd = 1 To .Items.Count - 1

                If .Item(idd) = MyCheckedListBox.MyItemTypeEnum.Disabled Then
                    No_checked = False
                    Required_versione_is_present = False
                    For i = 1 To .Items.Count - 1
                        If idd = i Then
                        ElseIf DISABLE_Request_from(i) = idd Then
                            Required_versione_is_present = True
                            If .GetItemCheckState(i) = CheckState.Checked Then
                                No_checked = True
                                Exit For
                            End If
                        ElseIf DISABLE_Request_from2(i) = idd Then
                            Required_versione_is_present = True
                            If .GetItemCheckState(i) = CheckState.Checked Then
                                No_checked = True
                                Exit For
                            End If
                        ElseIf DISABLE_Request_from3(i) = idd Then
                            Required_versione_is_present = True
                            If .GetItemCheckState(i) = CheckState.Checked Then
                                No_checked = True
                                Exit For
                            End If
                        ElseIf DISABLE_Request_from4(i) = idd Then
                            Required_versione_is_present = True
                            If .GetItemCheckState(i) = CheckState.Checked Then
                                No_checked = True
                                Exit For
                            End If
                        End If
                    Next i
                    If Required_versione_is_present Then
                        If No_checked = False Then
                            .Item(idd) = MyCheckedListBox.MyItemTypeEnum.Active
                        End If
                    Else
                    End If
                Else
                End If
            Next idd

        End With
        CLICKSTOP = CLICKSTOP_OLD
    End Sub

    ''' <summary>
    ''' Writes the checked, active rows into CHECKED_COMBO_LABEL separated by "; ", skipping
    ''' disabled and header rows. Checked rows "A" and "B" give "A; B", and with nothing checked the
    ''' label reads "Standard".
    ''' </summary>
    Private Sub CHK_COMBO_LIST2_LBL_Text()
        Dim LBL_TEXT As String = ""
        Dim Idx_Elem As Integer
        For Idx_Elem = 0 To CKCOMBO_LIST2.Items.Count - 1
            If CKCOMBO_LIST2(Idx_Elem) = MyCheckedListBox.MyItemTypeEnum.Disabled Then
            ElseIf CKCOMBO_LIST2(Idx_Elem) = MyCheckedListBox.MyItemTypeEnum.Comment Then
            ElseIf CKCOMBO_LIST2.GetItemChecked(Idx_Elem) = True Then
                If LBL_TEXT <> "" Then LBL_TEXT = LBL_TEXT & "; "
                LBL_TEXT = LBL_TEXT & CKCOMBO_LIST2.Items(Idx_Elem)
            End If
        Next Idx_Elem
        If LBL_TEXT = "" Then LBL_TEXT = "Standard"
        CHECKED_COMBO_LABEL.Text = LBL_TEXT
        ' The plain combo is hidden here only when idxEsecuz is above 0.
        If idxEsecuz > 0 Then lst(idxEsecuz).Visible = False
    End Sub
    ''' <summary>
    ''' Builds the option name from the bits of CKCOMBO_INPUT, joined with " + " in table order. The
    ''' loop runs to CCN_Melremex_NumOf inclusive, so the code and description tables need NumOf + 1
    ''' entries.
    ''' </summary>
    Private Function CCN_MELREMEX_EsecuzName() As String
        Dim A As String = ""
        Dim i As Integer
        For i = 0 To CCN_Melremex_NumOf
            ' The And mask is nonzero when the row's bit is set, and VB turns that into True.
            ' Example for CCN: CKCOMBO_INPUT = 5 sets bits 1 and 4, which pick the Filter_1 and
            ' Height_1 rows, so the result is their two descriptions joined by " + ". A row whose
            ' code is 0 never matches.
            If (CKCOMBO_INPUT And CCN_Melremex_CodeOf(i)) Then
                If A <> "" Then A = A & " + "
                A = A & DescrOfVERSIONS_CCN_Melremex(i)
            End If
        Next i
        Return A
    End Function
    ''' <summary>
    ''' Works like CCN_MELREMEX_EsecuzName over the CRC tables and likewise reads CRC_Melremex_NumOf
    ''' + 1 entries. Example: CKCOMBO_INPUT = 72 (64 + 8) names the Standard_Speed and
    ''' Standard_filter rows.
    ''' </summary>
    Private Function CRC_MELREMEX_EsecuzName() As String
        Dim A As String = ""
        Dim i As Integer
        For i = 0 To CRC_Melremex_NumOf
            If (CKCOMBO_INPUT And CRC_Melremex_CodeOf(i)) Then
                If A <> "" Then A = A & " + "
                A = A & DescrOfVERSIONS_CRC_Melremex(i)
            End If
        Next i
        Return A
    End Function

    ''' <summary>
    ''' Rebuilds CKCOMBO_LIST2 from the VERSIONS, GROUP and CODE that the Fill_ wrapper just set,
    ''' then restores the check marks and the bit mask. Rows whose GROUP is -1 become Comment
    ''' headers that are never counted, and all others start Active. GROUP needs an entry for each
    ''' index up to UBound(VERSIONS).
    ''' </summary>
    Private Sub CHK_COMBO_LIST2_Fill_DescrOfVERSIONS()
        CHECKED_COMBO_BTN_DROPDOWN.Visible = True
        CHECKED_COMBO_LABEL.Visible = True
        CHECKED_COMBO_PICT.Visible = True


        MTO_ACCESSORIES.Visible = False
        ' Indexes lst with idxEsecuz directly, so callers need idxEsecuz >= 0 here.
        lst(idxEsecuz).Visible = False

        Dim i As Short
        With CKCOMBO_LIST2
            .Items.Clear()
            CKCOMBO_LIST2.Items.AddRange(VERSIONS)
            For i = 0 To UBound(VERSIONS)
                If GROUP(i) = -1 Then
                    .Item(i) = MyCheckedListBox.MyItemTypeEnum.Comment
                Else
                    .Item(i) = MyCheckedListBox.MyItemTypeEnum.Active
                End If
            Next
        End With


        If IS_CRC() Or IS_CRC_ECM() Then
            Set_CRC_MELREMEX_CheckState()
        End If
        If IS_CVP() Or IS_CVP_ECM() Then
            Set_CVP_CheckState()
        End If
        If IS_CFF_ECM() Then
            Set_CFF_CheckState()
        End If
        If IS_CCN() Or IS_CCN_ECM() Then
            Set_CCN_MELREMEX_CheckState()
        End If
        ' Check marks are set from the stored code first, and then CKCOMBO_INPUT is rebuilt from
        ' the rows. When idxEsecuz >= 0, the mask ends up holding only the bits of rows that are
        ' checked and not disabled or headers.
        CKCOMBO_LIST2_Set_State_From_Esecuz_Code()
        CKCOMBO_LIST2_Set_Esecuz_Code_From_State()
    End Sub

    ''' <summary>
    ''' Points the shared CODE, GROUP, VERSIONS and four disable tables at the CFF data before the
    ''' common filler reads them. CFF is the only family here that supplies all four disable tables.
    ''' </summary>
    Private Sub CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CFF()
        CODE = CFF_CodeOf
        GROUP = GROUP_VERSION_CFF

        VERSIONS = DescrOfVERSIONS_CFF


        DISABLE_Request_from = CFF_DISABLES
        DISABLE_Request_from2 = CFF_DISABLES2
        DISABLE_Request_from3 = CFF_DISABLES3
        DISABLE_Request_from4 = CFF_DISABLES4
        CHK_COMBO_LIST2_Fill_DescrOfVERSIONS()
    End Sub

    ''' <summary>
    ''' CVP supplies two disable tables. The other two are ReDim-ed to indexes 0..5, which leaves
    ''' them at their default value (0 for a numeric table). The bound still has to cover every list
    ''' index, because the cross-disable loops read these tables by row.
    ''' </summary>
    Private Sub CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CVP()
        CODE = CVP_CodeOf
        GROUP = GROUP_VERSION_CVP

        VERSIONS = DescrOfVERSIONS_CVP


        DISABLE_Request_from = CVP_DISABLES
        DISABLE_Request_from2 = CVP_DISABLES2
        ReDim DISABLE_Request_from3(5)
        ReDim DISABLE_Request_from4(5)
        CHK_COMBO_LIST2_Fill_DescrOfVERSIONS()
    End Sub
    ''' <summary>
    ''' Same pattern for the MELREMEX CCN list, with the two unused tables sized 0..11 so they span
    ''' its row indexes.
    ''' </summary>
    Private Sub CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CCN_Melremex()
        CODE = CCN_Melremex_CodeOf
        GROUP = GROUP_VERSION_CCN_Melremex

        VERSIONS = DescrOfVERSIONS_CCN_Melremex


        DISABLE_Request_from = CCN_Melremex_DISABLES
        DISABLE_Request_from2 = CCN_Melremex_DISABLES2
        ReDim DISABLE_Request_from3(11)
        ReDim DISABLE_Request_from4(11)
        CHK_COMBO_LIST2_Fill_DescrOfVERSIONS()
    End Sub
    ''' <summary>
    ''' Same pattern for the MELREMEX CRC list, with the two unused tables sized 0..12.
    ''' </summary>
    Private Sub CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CRC_Melremex()
        CODE = CRC_Melremex_CodeOf
        GROUP = GROUP_VERSION_CRC_Melremex

        VERSIONS = DescrOfVERSIONS_CRC_Melremex


        DISABLE_Request_from = CRC_Melremex_DISABLES
        DISABLE_Request_from2 = CRC_Melremex_DISABLES2
        ReDim DISABLE_Request_from3(12)
        ReDim DISABLE_Request_from4(12)
        CHK_COMBO_LIST2_Fill_DescrOfVERSIONS()
    End Sub

    ''' <summary>
    ''' Picks the control that edits the option. The checklist is used for CVP, CVP_ECM, CFF_ECM and
    ''' MELREMEX CCN/CRC; otherwise the plain combo lst(idxEsecuz) is used. A negative idxEsecuz
    ''' hides all of them, because lst cannot be indexed with it.
    ''' </summary>
    Private Sub PreSet_ChekList_Data_at_Load()
        If idxEsecuz >= 0 Then
            If IS_CVP() Or IS_CVP_ECM() Or IS_CFF_ECM() Or (IsUser("MELREMEX") And (IS_CCN() Or IS_CRC() Or IS_CCN_ECM() Or IS_CRC_ECM())) Then
                lst(idxEsecuz).Visible = False
                CHECKED_COMBO_BTN_DROPDOWN.Visible = True
                CHECKED_COMBO_LABEL.Visible = True
                CHECKED_COMBO_PICT.Visible = True
            Else
                CHECKED_COMBO_BTN_DROPDOWN.Visible = False
                CHECKED_COMBO_LABEL.Visible = False
                CHECKED_COMBO_PICT.Visible = False
                CKCOMBO_LIST2.Visible = False
                CKCOMBO_LIST2.BringToFront()
                lst(idxEsecuz).Visible = True
            End If

            CKCOMBO_LIST2.HorizontalScrollbar = False
            CKCOMBO_LIST2.CheckOnClick = True

            With MTO_ACCESSORIES
                If IS_MTL() Or IS_MTL_ECM() Then
                    .Visible = True
                    lst(idxEsecuz).Visible = False
                Else
                    .Visible = False
                    If IS_CVP() Or IS_CVP_ECM() Or IS_CFF_ECM() Then
                    Else
                        lst(idxEsecuz).Visible = True
                    End If
                End If
                ' Assigning Items(0) to Items(2) replaces existing entries, so MTO_ACCESSORIES
                ' must already hold at least three items.
                .Items(0) = ASKMOBIL_UTIL.s_2_4.FiltroG3
                .Items(1) = ASKMOBIL_UTIL.s_2_4.FiltroF6
                .Items(2) = ASKMOBIL_UTIL.s_2_4.Plenum

                ' DescrOfVERSION_MT is offset by one from the list, so list item k is described by
                ' entry k + 1.
                DescrOfVERSION_MT(1) = .Items(0)
                DescrOfVERSION_MT(2) = .Items(1)
                DescrOfVERSION_MT(3) = .Items(2)
                ' MELREMEX gets a fourth accessory, list item 3, whose description goes in entry
                ' 4.
                If IsUser("MELREMEX") Then
                    ' Items.Add appends, so "RC" lands at list item 3 only when the list held
                    ' exactly three items beforehand.
                    MTO_ACCESSORIES.Items.Add("RC")
                    MTO_ACCESSORIES.HorizontalScrollbar = False
                    MTO_ACCESSORIES.ColumnWidth = 124
                    DescrOfVERSION_MT(4) = "Right connection"
                End If
            End With
        Else
            ' With a negative index, every option control is hidden and lst is never touched.
            CHECKED_COMBO_BTN_DROPDOWN.Visible = False
            CHECKED_COMBO_LABEL.Visible = False
            CHECKED_COMBO_PICT.Visible = False
            CKCOMBO_LIST2.Visible = False
            MTO_ACCESSORIES.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' Builds the MELREMEX CCN tables: four header rows (GROUP -1), each followed by two options
    ''' that share a group number from 100 to 103. Each row gets a power-of-two bit for
    ''' CKCOMBO_INPUT and a description. Only the description table is re-sized here, so
    ''' GROUP_VERSION_CCN_Melremex and CCN_Melremex_CodeOf must already span every index used.
    ''' </summary>
    Private Sub Set_ChekList_Data_CCN()
        ReDim DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_NumOf)
        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxFilter) = -1
        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxFilter_1) = 100
        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxFilter_2) = 100


        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxHeight) = -1
        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxHeight_1) = 101
        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxHeight_2) = 101


        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxSpeedRange) = -1
        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxSpeedRange_1) = 102
        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxSpeedRange_2) = 102


        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxCONNECTION) = -1
        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxLeftSide) = 103
        GROUP_VERSION_CCN_Melremex(CCN_Melremex_idxRightSide) = 103

        ' Each option has its own bit, so a selection is the OR of its codes. For example,
        ' Filter_2 with Height_1 and RightSide gives 2 + 4 + 256 = 262. The CONNECTION header also
        ' carries a code, 64, but a Comment row is never OR-ed in from the list.
        CCN_Melremex_CodeOf(CCN_Melremex_idxFilter_1) = 1
        CCN_Melremex_CodeOf(CCN_Melremex_idxFilter_2) = 2
        CCN_Melremex_CodeOf(CCN_Melremex_idxHeight_1) = 4
        CCN_Melremex_CodeOf(CCN_Melremex_idxHeight_2) = 8
        CCN_Melremex_CodeOf(CCN_Melremex_idxSpeedRange_1) = 16
        CCN_Melremex_CodeOf(CCN_Melremex_idxSpeedRange_2) = 32
        CCN_Melremex_CodeOf(CCN_Melremex_idxCONNECTION) = 64
        CCN_Melremex_CodeOf(CCN_Melremex_idxLeftSide) = 128
        CCN_Melremex_CodeOf(CCN_Melremex_idxRightSide) = 256


        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxFilter) = ASKMOBIL_UTIL.s_2_4.lbl_idxFilter
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxFilter_1) = ASKMOBIL_UTIL.s_2_4.lst_idxFilter_1
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxFilter_2) = ASKMOBIL_UTIL.s_2_4.lst_idxFilter_2
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxHeight) = ASKMOBIL_UTIL.s_2_4.lbl_idxHeight
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxHeight_1) = ASKMOBIL_UTIL.s_2_4.lst_idxHeight_1
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxHeight_2) = ASKMOBIL_UTIL.s_2_4.lst_idxHeight_2
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxSpeedRange) = ASKMOBIL_UTIL.s_2_4.lbl_idxSpeedRange
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxSpeedRange_1) = ASKMOBIL_UTIL.s_2_4.lst_idxSpeedRange_1
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxSpeedRange_2) = ASKMOBIL_UTIL.s_2_4.lst_idxSpeedRange_2
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxCONNECTION) = ASKMOBIL_UTIL.s_2_4.lst_CONNECTION
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxLeftSide) = ASKMOBIL_UTIL.s_2_4.lst_CONNECTION_1
        DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_idxRightSide) = ASKMOBIL_UTIL.s_2_4.lst_CONNECTION_2



        ' The loop covers every index up to CCN_Melremex_NumOf, so entries not set above are also
        ' trimmed. VB's Trim turns an unset Nothing entry into an empty string.
        Dim i As Integer
        For i = 0 To CCN_Melremex_NumOf
            DescrOfVERSIONS_CCN_Melremex(i) = Trim(DescrOfVERSIONS_CCN_Melremex(i))
        Next i
    End Sub

    ''' <summary>
    ''' CRC counterpart of the CCN setup: headers for return-air side, speed, filter and connection,
    ''' with three return options and two options under each other header. No row is given bit 32.
    ''' None of the three CRC tables is re-sized here, so they must already span every index up to
    ''' CRC_Melremex_NumOf.
    ''' </summary>
    Private Sub Set_ChekList_Data_CRC()
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_RETURN_AIR_SIDE) = -1
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_Return_Front) = 100
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_Return_Bottom) = 100
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_Uncased) = 100

        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_SPEED) = -1
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_Standard_Speed) = 101
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_Special_Speed) = 101

        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_FILTER) = -1
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_Standard_filter) = 102
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_G3_filter) = 102

        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_CONNECTION) = -1
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_LeftSide) = 103
        GROUP_VERSION_CRC_Melremex(idx_CRC_MELREMEX_RightSide) = 103

        ' Example mask: Return_Bottom with Special_Speed, G3 filter and LeftSide gives 2 + 16 +
        ' 128 + 256 = 402.
        CRC_Melremex_CodeOf(idx_CRC_MELREMEX_Return_Front) = 1
        CRC_Melremex_CodeOf(idx_CRC_MELREMEX_Return_Bottom) = 2
        CRC_Melremex_CodeOf(idx_CRC_MELREMEX_Uncased) = 4
        CRC_Melremex_CodeOf(idx_CRC_MELREMEX_Standard_Speed) = 8
        CRC_Melremex_CodeOf(idx_CRC_MELREMEX_Special_Speed) = 16
        CRC_Melremex_CodeOf(idx_CRC_MELREMEX_Standard_filter) = 64
        CRC_Melremex_CodeOf(idx_CRC_MELREMEX_G3_filter) = 128
        CRC_Melremex_CodeOf(idx_CRC_MELREMEX_LeftSide) = 256
        CRC_Melremex_CodeOf(idx_CRC_MELREMEX_RightSide) = 512


        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_RETURN_AIR_SIDE) = ASKMOBIL_UTIL.s_2_4.lbl_CRC_MELREMEX_RETURN_AIR_SIDE
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_Return_Front) = ASKMOBIL_UTIL.s_2_4.lst_CRC_MELREMEX_Return_Front
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_Return_Bottom) = ASKMOBIL_UTIL.s_2_4.lst_CRC_MELREMEX_Return_Bottom
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_Uncased) = ASKMOBIL_UTIL.s_2_4.lst_CRC_MELREMEX_Uncased
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_SPEED) = ASKMOBIL_UTIL.s_2_4.lbl_CRC_MELREMEX_SPEED
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_Standard_Speed) = ASKMOBIL_UTIL.s_2_4.lst_CRC_MELREMEX_Standard_Speed
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_Special_Speed) = ASKMOBIL_UTIL.s_2_4.lst_CRC_MELREMEX_Special_Speed
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_FILTER) = ASKMOBIL_UTIL.s_2_4.lbl_CRC_MELREMEX_FILTER
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_Standard_filter) = ASKMOBIL_UTIL.s_2_4.lst_CRC_MELREMEX_Standard_filter
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_G3_filter) = ASKMOBIL_UTIL.s_2_4.lst_CRC_MELREMEX_G3_filter
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_CONNECTION) = ASKMOBIL_UTIL.s_2_4.lbl_CRC_MELREMEX_CONNECTIONS
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_LeftSide) = ASKMOBIL_UTIL.s_2_4.lst_CRC_MELREMEX_LeftSide
        DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_RightSide) = ASKMOBIL_UTIL.s_2_4.lst_CRC_MELREMEX_RightSide
        Dim i As Integer
        For i = 0 To CRC_Melremex_NumOf
            DescrOfVERSIONS_CRC_Melremex(i) = Trim(DescrOfVERSIONS_CRC_Melremex(i))
        Next i
    End Sub

    Private Sub Set_ChekList_Data_CVP()
        ' The row layout depends on the customer. DRAVIRIA has four rows with no heater, CARRIER
        ' places rows at the CVP_indexof_ positions, and everyone else gets five rows starting
        ' with the heater. Rows are read by index, so CVP_CodeOf and the CVP disable tables must
        ' follow the same layout.
        If IsUser("DRAVIRIA") Then
            ' This branch writes only indexes 0 to 3, so index 4 keeps whatever it held before.
            DescrOfVERSIONS_CVP(0) = ASKMOBIL_UTIL.s_2_4.remoteControl
            DescrOfVERSIONS_CVP(1) = ASKMOBIL_UTIL.s_2_4.MBelectronicBoard
            DescrOfVERSIONS_CVP(2) = ASKMOBIL_UTIL.s_2_4.TwoWayValve
            DescrOfVERSIONS_CVP(3) = ASKMOBIL_UTIL.s_2_4.ThreeWayValve
        ElseIf IsUser("CARRIER") Then
            DescrOfVERSIONS_CVP(CVP_indexof_ElectricHeater) = ASKMOBIL_UTIL.s_2_4.ElectricHeater
            DescrOfVERSIONS_CVP(CVP_indexof_RemoteControl) = ASKMOBIL_UTIL.s_2_4.remoteControl
            DescrOfVERSIONS_CVP(CVP_indexof_TwoWayValve) = ASKMOBIL_UTIL.s_2_4.TwoWayValve
            DescrOfVERSIONS_CVP(CVP_indexof_ThreeWayValve) = ASKMOBIL_UTIL.s_2_4.ThreeWayValve
        Else
            DescrOfVERSIONS_CVP(0) = ASKMOBIL_UTIL.s_2_4.ElectricHeater
            DescrOfVERSIONS_CVP(1) = ASKMOBIL_UTIL.s_2_4.remoteControl
            DescrOfVERSIONS_CVP(2) = ASKMOBIL_UTIL.s_2_4.MBelectronicBoard
            DescrOfVERSIONS_CVP(3) = ASKMOBIL_UTIL.s_2_4.TwoWayValve
            DescrOfVERSIONS_CVP(4) = ASKMOBIL_UTIL.s_2_4.ThreeWayValve
        End If
    End Sub

    Private Sub Set_ChekList_Data_CFF()
        DescrOfVERSIONS_CFF = ASKMOBIL_UTIL.s_2_4.DescrOfVERSIONS_CFF
    End Sub


    ''' <summary>
    ''' Builds all family tables and sets the cross-disable entries first, then fills the checklist
    ''' for the current family. The fills read these tables, so this order must hold. Checking the
    ''' CRC Return_Front row disables the G3 filter row, and checking the CFF IV row disables both
    ''' the TOUCH and ECO command rows.
    ''' </summary>
    Private Sub Set_ChekList_Data_at_Load()
        Set_ChekList_Data_CCN()
        Set_ChekList_Data_CRC()
        Set_ChekList_Data_CVP()
        Set_ChekList_Data_CFF()

        CRC_Melremex_DISABLES2(idx_CRC_MELREMEX_Return_Front) = idx_CRC_MELREMEX_G3_filter

        CFF_DISABLES(CFF_indexof_IV) = CFF_indexof_Command_TOUCH
        CFF_DISABLES2(CFF_indexof_IV) = CFF_indexof_Command_ECO


        ' Only MELREMEX gets the CCN and CRC checklists, and each fill is followed by the speed
        ' range setup.
        If IsUser("MELREMEX") Then
            ' Each fill overwrites the shared tables and the list, so if more than one family test
            ' is true, the last fill wins.
            If IS_CRC() Or IS_CRC_ECM() Then
                CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CRC_Melremex()
                CKCOMBO_LIST2_Set_SpeedRange_Melremex_at_Loasd()
            End If
            If IS_CCN() Or IS_CCN_ECM() Then
                CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CCN_Melremex()
                CKCOMBO_LIST2_Set_SpeedRange_Melremex_at_Loasd()
            End If
        End If


        If IS_CVP() Or IS_CVP_ECM() Then
            CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CVP()
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds CKCOMBO_INPUT as the OR of CODE(i) over checked rows that are neither disabled nor
    ''' headers. Example on the CCN list: checking Filter_1 and SpeedRange_2 gives 1 Or 32 = 33.
    ''' With idxEsecuz below 0 the mask is left untouched, and CODE needs an entry for every list
    ''' index.
    ''' </summary>
    Private Sub CKCOMBO_LIST2_Set_Esecuz_Code_From_State()
        If idxEsecuz < 0 Then Exit Sub

        CKCOMBO_INPUT = 0


        With CKCOMBO_LIST2
            Dim i As Integer
            For i = 0 To .Items.Count - 1
                If .Item(i) = MyCheckedListBox.MyItemTypeEnum.Disabled Then
                ElseIf .Item(i) = MyCheckedListBox.MyItemTypeEnum.Comment Then
                ElseIf .GetItemCheckState(i) = CheckState.Checked Then
                    CKCOMBO_INPUT = CKCOMBO_INPUT Or CODE(i)
                End If
            Next i

        End With
    End Sub


    ''' <summary>
    ''' Switches back to the single plain combo lst(idxEsecuz), hiding the checklist parts and the
    ''' accessory list. idxEsecuz must be a valid lst index.
    ''' </summary>
    Private Sub SetEsecuzVisible()
        MTO_ACCESSORIES.Visible = False
        CHECKED_COMBO_BTN_DROPDOWN.Visible = False
        CHECKED_COMBO_LABEL.Visible = False
        CHECKED_COMBO_PICT.Visible = False
        CKCOMBO_LIST2.Visible = False
        lst(idxEsecuz).Visible = True
    End Sub

End Class
