Partial Friend Class AskMobil
    Inherits System.Windows.Forms.Form

#Region "Buttons"
    Private Sub CmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNext.Click
        SetReqNextStep(1, Me)
    End Sub

    Private Sub CmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBack.Click
        SetReqNextStep(2, Me)
    End Sub

    ' PRESSEDKEY IS STILL 31111, SO FORMCLOSING ASKS "EXIT?" AND YES ENDS THE PROGRAM.
    Private Sub Cmd_EXIT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmd_EXIT.Click
        SetReqNextStep(4, Me)
    End Sub

    ' A CLICK ON THE FORM, A FRAME, A LABEL OR A COMBO CLOSES THE OPEN CHECK LIST.
    Private Sub lbl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Click
        CKCOMBO_LIST2.Visible = False
    End Sub
#End Region

#Region "Execution"
    ''' <summary>
    ''' Fills lst(idxEsecuz) with the versions of the series. Esecuz is the index of the chosen
    ''' version in its description table (from 0 for the MELREMEX CRS table, from 1 otherwise). The
    ''' entry chosen before a refill (Previous_ESECUZ_Descr) stays chosen when the new list holds it;
    ''' otherwise the stored Esecuz is shown, or the first entry.
    ''' </summary>
    Private Sub FillEsecuz()
        Dim Descr() As String = DescrOfVERSIONS, First As Short = 1, i As Short
        NumOfVERSIONS = NumOfMobilInput
        If IsUser("MELREMEX") And (IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM()) Then
            Descr = DescrOfVERSIONS_CRS_MELREMEX : First = 0 : NumOfVERSIONS = 4
        ElseIf IsUser("FAIR") And (IS_CCN() Or IS_CCN_ECM()) Then
            Descr = DescrOfVERSIONS_CCN_FAIR : NumOfVERSIONS = 2
        ElseIf IS_SK() Then
            Descr = SkDescrOfVERSIONS : NumOfVERSIONS = NumOfMobilInputSK
        ElseIf IS_SKECM() Then
            Descr = Sk_ECM_DescrOfVERSIONS : NumOfVERSIONS = NumOfMobilInputSK_ECM
        ElseIf IS_SKJECM() Then
            Descr = SKJ_ECM_DescrOfVERSIONS : NumOfVERSIONS = NumOfMobilInputSKJ_ECM
        ElseIf IS_CFR() Then
            Descr = DescrOfVERSIONS_CFR_CFRECM : NumOfVERSIONS = 3
        ElseIf IS_CRR_ECM() Then
            Descr = DescrOfVERSIONS_CRRECM : NumOfVERSIONS = 2
        End If
        With lst(idxEsecuz)
            .Items.Clear()
            For i = First To First + NumOfVERSIONS - 1
                .Items.Add(Descr(i))
            Next
            i = .Items.IndexOf(Previous_ESECUZ_Descr)
            If i < 0 Then i = inp(ActualPos).Esecuz - First
            If i < 0 Or i >= .Items.Count Then i = 0
            .SelectedIndex = i
            inp(ActualPos).Esecuz = i + First
        End With
    End Sub

    ' RETTANGOLARE - CIRCOLARE: THE PLAIN LIST OF THE NEW SERIES, SHOWING THE STORED ESECUZ.
    ' THE CHECK-LIST SERIES KEEP THEIR OWN CODE.
    Private Sub SetEsecuz()
        Previous_ESECUZ_Descr = ""
        If idxEsecuz < 0 Or IS_CVP() Or IS_CVP_ECM() Or IS_CFF_ECM() Then Exit Sub
        If IsUser("MELREMEX") And (IS_CCN() Or IS_CRC() Or IS_CCN_ECM() Or IS_CRC_ECM()) Then Exit Sub
        FillEsecuz()
        If IsUser("MELREMEX") Then setEsecuz_Melremex()
    End Sub

    Private Sub Give_SelectedEsecuzName()
        If IS_CVP() Or IS_CVP_ECM() Then
            SelectedEsecuzName = CVP_EsecuzName()
        ElseIf IS_CFF_ECM() Then
            SelectedEsecuzName = CFF_EsecuzName()
        ElseIf IS_MTL() Or IS_MTL_ECM() Then
            SelectedEsecuzName = MTO_EsecuzName()
        ElseIf IsUser("MELREMEX") And (IS_CCN() Or IS_CCN_ECM()) Then
            SelectedEsecuzName = CCN_MELREMEX_EsecuzName()
        ElseIf IsUser("MELREMEX") And (IS_CRC() Or IS_CRC_ECM()) Then
            SelectedEsecuzName = CRC_MELREMEX_EsecuzName()
        Else
            SelectedEsecuzName = SelectedText(idxEsecuz)
        End If
    End Sub

    Private Sub Give_Selected_NumOfCoils_Name()
        Selected_NumOfCoils_Name = SelectedText(idxNumOfCoils)
    End Sub

    Private Sub Give_SelectedMotorTypeName()
        SelectedMotorTypeName = SelectedText(idxMotorType)
    End Sub

    ' TEXT OF THE CHOSEN ENTRY; "" FOR A ROW THE FORM DOES NOT SHOW OR AN EMPTY CHOICE.
    Private Function SelectedText(ByVal Index As Short) As String
        If Index < 0 Then Return ""
        Return CStr(lst(Index).SelectedItem)
    End Function
#End Region

#Region "Function, coil option, external pressure, speeds"
    ''' <summary>
    ''' Refills the function list for the number of coils and shows inp(ActualPos).QualiFun. With
    ''' two coils the dm3h functions 5 and 6 are not offered and become 3 and 4. Heating alone
    ''' (QualiFun 1) asks no air humidity.
    ''' </summary>
    Private Sub ChkQualiFun()
        If idxQualiFun < 0 Then Exit Sub
        Fill_QualiFun()
        With lst(idxQualiFun)
            If inp(ActualPos).QualiFun > .Items.Count Then inp(ActualPos).QualiFun = inp(ActualPos).QualiFun - 2
            .SelectedIndex = inp(ActualPos).QualiFun - 1
        End With
        If idxAirDat > 0 Then lst(idxAirDat).Enabled = (inp(ActualPos).QualiFun <> 1)
    End Sub

    ''' <summary>
    ''' The coil option list: entry 0 takes every coil; with one size (ResaMax -1 or -3) entry k is
    ''' the k-th model of that size, ThisSizeModels(k), as the calculation reads CoilOption k.
    ''' </summary>
    Private Sub SetModelsByCoil()
        If idxCoilOption < 0 Then Exit Sub
        Dim k As Short
        With lst(idxCoilOption)
            .Items.Clear()
            .Items.Add(s36.AllCoilsOption)
            If OnlyOneSize() Then
                GiveThisSizeModels(inp(ActualPos).ResaMaxModel)
                For k = 1 To ThisSizeNumberOfModels
                    .Items.Add(ThisSizeModels(k))
                Next
            End If
            k = inp(ActualPos).CoilOption
            If k < 0 Or k >= .Items.Count Then k = 0
            .SelectedIndex = k
            .Enabled = (.Items.Count > 1)
        End With
    End Sub

    Private Sub SetExtPress()
        If idxExtPress <= 0 Then Exit Sub
        Dim i As Short, ByText As Boolean = EXT_PRESS_BY_TEXT_BOX()
        Give_NumberOfExternalPressures()
        ExtPressVal.Visible = ByText
        With lst(idxExtPress)
            .Visible = Not ByText
            .Items.Clear()
            For i = 0 To NumberOfExternalPressures
                .Items.Add(Format(FC(inp(ActualPos).FanType).ExtPress(i), "0"))
            Next
            ' SERIES WITHOUT EXTERNAL PRESSURES KEEP 0 Pa.
            .Enabled = (NumberOfExternalPressures > 0)
            If ByText Then
                ExtPressVal.Text = Format(inp(ActualPos).ExtPressIdx, "0")
            Else
                If inp(ActualPos).ExtPressIdx < 0 Or inp(ActualPos).ExtPressIdx > NumberOfExternalPressures Then inp(ActualPos).ExtPressIdx = 0
                .SelectedIndex = inp(ActualPos).ExtPressIdx
            End If
        End With
    End Sub

    ' THE ECM SPEED NAMES ARE THE CONTROL VOLTAGES OF THE LOADED SPEED TABLES, E.G. "7.5 V" (THE
    ' PRINTOUT ADDS "olt").
    Private Sub Read_VelocNam()
        VelocNam_CRS_ECM_19 = VoltNames(CRS_ECM_VOLT)
        VelocNam_CRSL_ECM_15 = VoltNames(CRSL_ECM_VOLT)
        VelocNam_MTL_ECM_17 = VoltNames(MTL_ECM_VOLT)
    End Sub

    Private Function VoltNames(ByVal Volts() As Single) As String()
        Return Array.ConvertAll(Volts, Function(v) v & " V")
    End Function

    ' THE SPEED RANGES DEF_PARAMS_OF_SPEED_INPUT LEFT IN SHOWN_SPEEDS: FROM 1 UP TO THE FIRST EMPTY ONE.
    Private ReadOnly Property NunOfInputSpeeds() As Short
        Get
            Dim n As Short = 0
            Do While n < UBound(Shown_Speeds) AndAlso Shown_Speeds(n + 1) <> ""
                n = n + 1
            Loop
            Return n
        End Get
    End Property
#End Region

End Class
