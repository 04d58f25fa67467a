' Builds the printed description of a selected unit. It chooses which numbered entries to print by
' setting X before each PrintAll call, composes the model text in ModelP, and emits lines by
' setting F before each SendPrn call. It also derives speed-range names and the air-flow value for
' the chosen speed. Fixed text comes from successive FramLin calls, and every path makes the same
' calls in the same order, even when the result is thrown away. The methods share module fields,
' so values such as Esec, NumOfCoils, ExecCode and SelectedSpeedValue must be set before the print
' routines run. Option Compare Text makes = and <> ignore case, so a GrigliaSK of "htc" matches
' "HTC".
Option Compare Text
Imports PELNEDOR.Speed_Functions

Partial Module vbvar
#Region "Public Vars.For_1_VEL_1_FAN_TILL_SAB3"

    ''' <summary>
    ''' Used as an index into the speed-name lookups, and added to Selected_Speed_Range in an Int16
    ''' sum when the 1 to 10 V range is selected.
    ''' </summary>
    Dim SelectedSpeedValue As Int16
    ''' <summary>
    ''' ModelDescr copies RaffRows_1speed into NR for the row lines. If RiscRows_1speed is above
    ''' 1.01, the alternative line is used with its value rounded in.
    ''' </summary>
    Dim RaffRows_1speed As Single, RiscRows_1speed As Single

#End Region
#Region "Public Vars.For_Sk_EC_OEM_RENSANEX_etc_REPORT"

#End Region
#Region "Public Vars.For_SK_EC_OEM_RENSANEX_etc_Report"
    ''' <summary>
    ''' ModelDescr2's search loop overwrites this field, so afterwards it holds the first non-empty
    ''' value found, or an empty string if there is none.
    ''' </summary>
    Dim CodiceMagaz As String
    ''' <summary>
    ''' Read right after Give_MODEL_DESCR_BY_EXECUTION is called. When it is empty, the code falls
    ''' back to appending ExecCode.
    ''' </summary>
    Dim MODEL_DESCR_BY_EXECUTION As String

#End Region
#Region "Public Vars.For_Versions"
    ''' <summary>
    ''' Esec picks the framed line or version description. Each family accepts its own set of
    ''' values, and an unmatched value leaves that line unprinted.
    ''' </summary>
    Dim FanType As Int16, Esec As Int16
    Dim GrigliaSK As String

#End Region
#Region "Public Vars.ExecCode.ExecSTDCode"
    ''' <summary>
    ''' When ExecSTDCode starts with "I", entries 22 and 62 are not printed.
    ''' </summary>
    Dim ExecCode As String, ExecSTDCode As String
#End Region
#Region "Public Vars.NumOfCoils"
    ''' <summary>
    ''' 2 and 1 each enable one of two consecutive framed lines. Any other value prints neither
    ''' line.
    ''' </summary>
    Dim NumOfCoils As Int16

#End Region
#Region "Public Vars.a1234567---f1"
    ''' <summary>
    ''' These fields are reused as scratch by several methods, so their contents hold only within
    ''' one call chain. ModelDescr fills a1, a2 and b7, and ModelDescr2 then reads them.
    ''' </summary>
    Dim a1 As String, a2 As String, a3 As String, a4 As String, a5 As String, a6 As String, b6 As String, b7 As String, a7 As String
    Dim ModelP As String, F As String, f1 As String

#End Region
#Region "Public Vars.ValToPrint"
    ''' <summary>
    ''' Set by GiveAirFlow for the caller to print.
    ''' </summary>
    Dim ValToPrint As Single

#End Region
#Region "Public Vars.i.X.J.SpeedIdx"
    ''' <summary>
    ''' Dim at module level makes these fields private to vbvar, despite the region names. X is set
    ''' before each PrintAll call, i holds a position from InStr, and J chooses the coil-row layout.
    ''' </summary>
    Dim i As Int16, X As Int16, J As Int16, SpeedIdx As Int16

#End Region
#Region "Public Vars.AirFlowM3h_1speed"

    Dim AirFlowM3h_1speed As Single

#End Region
#Region "Public Vars.SPEED_NAME_1speed"
    'Infatti siccome nella stanp le velocita sono elencate come 1,2,3 (non possono esserlo come 1,1.5,2)
    'dal momento che se scelte come Smallest speed *PROVA_ID sono tali velocita, le sue VELOC vanno 
    'ricalcolate qua' e NON nell'altra
    Dim SPEED_NAME_1speed As String

#End Region

#Region "VELACreatMaxMin"

    ''' <summary>
    ''' Indexed by SpeedIdx for the multi-speed ranges, so it must already be sized past SpeedIdx
    ''' when GiveAirFlow runs.
    ''' </summary>
    Dim H_AirFlowM3h() As Single

#End Region

#Region "PrtOneDescr"

    ''' <summary>
    ''' Prints the description entries in a fixed order. Each step chooses X from the family tests
    ''' and then calls PrintAll, and most steps set Paragraf first. Because VB's Or is not
    ''' short-circuit, every IS_ call in a test runs.
    ''' </summary>
    Private Sub PrtOneDescr()
        ' The grid entry (80 to 83) is only for the SK families. Any grid text other than HTB, HTC
        ' or HTD gets 80.
        If IS_SK() Or IS_SKECM() Then
            If GrigliaSK = "HTB" Then
                X = 81
            ElseIf GrigliaSK = "HTC" Then
                X = 82
            ElseIf GrigliaSK = "HTD" Then
                X = 83
            Else
                X = 80
            End If
            ' MELREMEX always gets 80, whatever GrigliaSK holds.
            If IsUser("MELREMEX") Then X = 80
            Paragraf = vbTrue
            PrintAll()
        End If
        If IS_SK() Or IS_SKECM() Then
            Paragraf = vbTrue : X = 74
            PrintAll()
        ElseIf (IS_CRC() Or IS_CRC_ECM() Or IS_CRT() Or IS_CRTECM() Or IS_CRR()) Then
            If Left(ExecSTDCode, 1) <> "I" Then
                Paragraf = vbTrue : X = 22
                PrintAll()
            End If
        End If
        If (IS_SK() Or IS_SKECM()) Then
            Paragraf = vbTrue
            If IS_SKECM() Then
                If Esec = SK_ECM_VERSION_MB_ElecRes _
                Or Esec = SK_ECM_VERSION_MB _
                Then X = 91 Else X = 90
            Else
                X = 92
            End If
            PrintAll()
        End If
        ' vbFalse is 0, so comparing the Boolean to it works like Not.
        If (IS_SK() Or IS_SKECM()) = vbFalse Then
            Paragraf = vbTrue
            If IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then X = 69 Else X = 57
            PrintAll()
        End If
        Paragraf = vbTrue : X = 58 : PrintAll()
        If IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then
            X = 70 : PrintAll()
        ElseIf (IS_SK() Or IS_SKECM()) Then
            X = 78 : PrintAll()
        Else
            X = 59 : PrintAll() : X = 61 : PrintAll()
            If Left(ExecSTDCode, 1) <> "I" Then
                X = 62 : PrintAll()
            End If
        End If
        Paragraf = vbTrue
        If IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then
            X = 71
        ElseIf IS_SK() Or IS_SKECM() Then
            If IS_SKECM() Then
                X = 89
            Else
                X = 75
            End If
        ElseIf IS_CRT() Or IS_CRTECM() _
            Or IS_CRR() Or IS_CRR_ECM() Then
            X = 47
        Else
            X = 23
        End If
        PrintAll()
        ' X is chosen here for every family, but it is printed only for non-SK units. For SK units
        ' the value is overwritten at 151 without being printed.
        If IS_CRSO() Or IS_CRSL() Then
            X = 73
        ElseIf IS_CRR() Then
            X = 24
        ElseIf IS_CRT() Then
            X = 28
        ElseIf IS_CRC_ECM() Or IS_CRS_ECM() Or IS_CRSL_ECM() Then
            X = 7
        ElseIf IS_CRTECM() Or IS_CRR_ECM() Then
            X = 63
        Else
            X = 64
        End If
        If (IS_SK() Or IS_SKECM()) = vbFalse Then
            Paragraf = vbTrue
            PrintAll()
        End If
        ' Later tests override earlier ones, so the final X comes from the last family test that
        ' matches, with SK winning over CRS.
        Paragraf = vbTrue : X = 25
        If IS_CRT() Or IS_CRTECM() Then X = 65
        If IS_CRR() Then X = 66
        If IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then X = 72
        If IS_SK() Or IS_SKECM() Then X = 76
        PrintAll()
        ' The CRS families skip this entry entirely.
        If IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then
        Else
            If IS_CRR() Then X = 68 Else X = 67
            If IS_SK() Or IS_SKECM() Then X = 77
            Paragraf = vbTrue
            PrintAll()
        End If
        If (IS_SK() Or IS_SKECM()) Then
            Paragraf = vbTrue
            X = 79
            PrintAll()
        End If
    End Sub

#End Region
#Region "ModelDescrQuavevel"

    ''' <summary>
    ''' Prints ModelP, then reads twelve framed lines in a fixed order and prints at most one of
    ''' them, chosen by family and Esec. The results of the FramLin calls at 177 and 187 are
    ''' discarded, but the calls keep the read order.
    ''' </summary>
    Private Sub ModelDescrQuavevel()
        F = ModelP
        SendPrn()
        F = FramLin()
        a1 = FramLin()
        a2 = FramLin()
        b7 = FramLin()
        a3 = FramLin()
        a4 = FramLin()
        a5 = FramLin()
        b6 = FramLin()
        a6 = FramLin()

        F = FramLin()
        a7 = FramLin()
        f1 = FramLin()
        F = ""
        ' For SK, Esec up to 2 uses a7 and anything higher uses f1, so every value prints. SKECM
        ' prints only for Esec 1 or 2. For other families, Esec 1 to 6 maps to a1..a5 and b6, so
        ' for example Esec 4 gives a4, while 0 or 7 prints nothing.
        If IS_SK() Then
            If Esec <= 2 Then
                F = a7
            ElseIf Esec >= 3 Then
                F = f1
            End If
        ElseIf IS_SKECM() Then
            If Esec = 1 Then
                F = a7
            ElseIf Esec = 2 Then
                F = f1
            End If
        ElseIf IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Or IS_MTL() Then
            F = a6
        ElseIf Esec = 1 Then
            F = a1
        ElseIf Esec = 2 Then
            F = a2
        ElseIf Esec = 3 Then
            F = a3
        ElseIf Esec = 4 Then
            F = a4
        ElseIf Esec = 5 Then
            F = a5
        ElseIf Esec = 6 Then
            F = b6
        End If
        If F <> "" Then
            SendPrn() : F = "\" : SendPrn()
        End If

        ' Both coil lines are always read. NumOfCoils decides which one, if either, is sent.
        F = FramLin()
        If NumOfCoils = 2 Then SendPrn()
        F = FramLin()
        If NumOfCoils = 1 Then SendPrn()

        F = "\" : SendPrn()
    End Sub

#End Region
#Region "ModelDescr2"

    ''' <summary>
    ''' Composes ModelP and leaves the name line in F for ModelDescr to print. It relies on a1, a2
    ''' and b7 already holding ModelDescr's framed lines. Every branch assigns F, so F on entry
    ''' never survives.
    ''' </summary>
    Private Sub ModelDescr2()
        If IsUser("JALRAREL") Then
            JALRAREL_MODEL_AND_MODELDESCR()
            F = ""
            ModelP = JALRAREL_MODELDESCR
            ' Trim guards against a blank execution name, which would otherwise add a trailing ",
            ' ".
            If (IS_MTL() Or IS_MTL_ECM()) And Trim(MTO_EsecuzName()) <> "" Then
                ModelP = ModelP & ", " & MTO_EsecuzName()
            End If
        Else
            If IsUser("GARRINIX") Then
                Give_MODEL_DESCR_BY_EXECUTION()
                ' For GARRINIX the execution description replaces the code. When the description is
                ' empty, the code is joined with no separator, except for SK and CRC families,
                ' which get nothing.
                If MODEL_DESCR_BY_EXECUTION <> "" Then
                    ModelP = ModelP & " " & MODEL_DESCR_BY_EXECUTION
                Else
                    ' The SK and CRC families get nothing appended when the execution description
                    ' is empty.
                    If (IS_SK() Or IS_SKECM()) = vbFalse Then
                        If (IS_CRC() Or IS_CRC_ECM()) = vbFalse Then
                            ModelP = ModelP & ExecCode
                        End If
                    End If
                End If
            ElseIf (IS_CRSO() Or IS_CRS_ECM() _
            Or IS_CRSL() Or IS_CRSL_ECM() _
            Or IS_MTL() Or IS_MTL_ECM() _
            Or IS_CCN() Or IS_CCN_ECM() _
            ) = vbFalse Then
                If ExecCode <> "" Then
                    If IsUser("SYROTOR") Then
                        ' The loop scans row ActualPos from column 1, skipping column 0, and stops
                        ' at the first non-empty code. If all are empty, ModelP ends with " ()".
                        For k As Integer = 1 To Values_For_Proj_Saving.GetUpperBound(1)
                            CodiceMagaz = Values_For_Proj_Saving(ActualPos, k).CodiceMagaz
                            If CodiceMagaz <> "" Then Exit For
                        Next
                        ModelP = ModelP & " (" & Trim(CodiceMagaz) & ")"
                    ElseIf IsUser("MILAZO") Then
                    ElseIf IsUser("GARREREL JALRAREL DRAVIRIA") Then
                        If IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
                        Else
                            ModelP = ModelP & "-" & ExecCode
                        End If
                    ElseIf IsUser("MELREMEX") And (IS_CRC() Or IS_CRC_ECM() Or IS_SKJECM()) Then
                    Else : ModelP = ModelP & "-" & ExecCode
                    End If
                End If
            End If
            ' In the SK families each user group gets its own fixed name string, and the final
            ' Else covers any other user.
            If IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
                If IsUser("ROVER") Then
                    F = "Lord"
                ElseIf IsUser("RENSALIO OEM QUAVEVEL FAIR") Then
                    F = "TopLine"
                ElseIf IsUser("MELREMEX RENSANEX JALRAREL DRAVIRIA") Then
                    F = ""
                ElseIf IsUser("GARRINIX") Then
                    F = "Cassette"
                ElseIf IsUser("SYROTOR") Then
                    F = "Condiline"
                Else
                    F = "SkyStar"
                End If
            ElseIf IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then
                F = b7
            ElseIf IS_MTL() Or IS_MTL_ECM() Then
                If IsUser("FAIR GARRINIX MELREMEX") Then
                    F = a2
                Else
                    F = a2 & " Maestro"
                End If
            ElseIf IsUser("MELREMEX") Then
                If IS_CVP() Or IS_CVP_ECM() Then
                    F = "W-Line"
                Else
                    F = ""
                End If
            Else : F = a1
            End If
        End If
    End Sub

#End Region
#Region "ModelDescr"
    ''' <summary>
    ''' Prints the full model block: the name line, ModelP, a version line, coil lines, row-count
    ''' lines and a connection-side line. The three FramLin reads at the start must come before
    ''' ModelDescr2, which builds F from a1, a2 and b7. The value read at 315 is always overwritten
    ''' there.
    ''' </summary>
    Private Sub ModelDescr()
        F = FramLin()
        a1 = FramLin()
        a2 = FramLin()
        b7 = FramLin()

        ModelDescr2()

        ' GARRINIX never prints that name line, even when F is set.
        If IsUser("GARRINIX") Then
        Else : If F <> "" Then SendPrn()
        End If

        F = ModelP : SendPrn()
        ' SK units get no separator after ModelP.
        If (IS_SK() Or IS_SKECM() Or IS_SKJECM()) = vbFalse Then
            F = "\" : SendPrn()
        End If
        ' The first match wins, so the order of these tests matters. JALRAREL, and GARRINIX once
        ' reached, print no version line.
        If IsUser("JALRAREL") Then
        ElseIf (IS_CCN() Or IS_CCN_ECM()) And IsUser("FAIR") Then
            F = DescrOfVERSIONS_CCN_FAIR(Esec)
            SendPrn()
        ElseIf IsUser("MELREMEX") And (IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM()) Then
            F = VERSIONS_CRS_MELREMEX()
            SendPrn()
        ElseIf IsUser("MELREMEX") And (IS_CRC() Or IS_CRC_ECM()) Then
            F = Name_Of_VERSIONS_CRC_Melremex()
            SendPrn()
        ElseIf IsUser("MELREMEX") And (IS_CCN() Or IS_CCN_ECM()) Then
            F = Name_Of_VERSIONS_CCN_Melremex()
            SendPrn()
        ElseIf IsUser("FAIR") And IS_SK() Then
            F = SkDescrOfVERSIONS(Esec)
            SendPrn()
        ElseIf IsUser("FAIR") And IS_SKECM() Then
            F = Sk_ECM_DescrOfVERSIONS(Esec)
            SendPrn()
        ElseIf IsUser("GARRINIX") Then
        ElseIf IS_CVP() Or IS_CVP_ECM() Then
            F = CVP_EsecuzName()
            SendPrn()
        ElseIf IS_CFF_ECM() Then
            F = CFF_EsecuzName()
            SendPrn()
        ElseIf IS_CRR_ECM() Then
            F = DescrOfVERSIONS_CRRECM(Esec)
            SendPrn()
        ElseIf IS_MTL() Or IS_MTL_ECM() Then
            F = MTO_EsecuzName()
            SendPrn()
        ElseIf (IS_SK() Or IS_SKECM() Or IS_SKJECM()) Then
            ' RTrim removes any trailing spaces from the version name.
            F = RTrim(GET_SK_VERSION_NAME(mdIdx))
            SendPrn()
        End If
        ' JALRAREL and GARRINIX never print the coil lines, though both lines are still read.
        F = FramLin()
        If Not IsUser("JALRAREL GARRINIX") Then
            If NumOfCoils = 2 Then SendPrn()
        End If
        F = FramLin()
        If Not IsUser("JALRAREL GARRINIX") Then
            If NumOfCoils = 1 Then SendPrn()
        End If
        ' This line prints only when CoilType is 2 and the family is not in the excluded list.
        F = FramLin()
        If (IS_SK() Or IS_SKECM() Or IS_SKJECM() _
        Or IS_CVP() Or IS_CVP_ECM() _
        Or IS_CRR_ECM() _
        Or IS_CFR() Or IS_CFF_ECM() _
        ) = vbFalse Then
            If CoilType = 2 Then SendPrn()
        End If

        ' The framed line read here is discarded and replaced by the separator, but reading it
        ' keeps the sequence aligned.
        F = FramLin() : F = "\" : SendPrn()
        If IS_MTL() Then
            ' MTL units with mdIdx 5 or higher get an extra line with out_of_scope_of_Certif
            ' wrapped as !(…).
            If mdIdx < 5 Then
            Else
                F = "!(" & out_of_scope_of_Certif & ")" : SendPrn()
                F = "\" : SendPrn()
            End If
        End If

        ' J selects the row-line layout: 0 prints none, 1 prints the single row line, and 2 prints
        ' the pair. The excluded families force J to 0 whatever NumOfCoils holds.
        J = NumOfCoils
        If IS_SK() Or IS_SKECM() Or IS_SKJECM() _
        Or IS_CVP() Or IS_CVP_ECM() _
        Or IS_CRR_ECM() _
        Or IS_CFR() Or IS_CFF_ECM() _
        Then J = 0

        NR = RaffRows_1speed
        F = FramLin() & " " : a1 = FramLin()
        If J = 1 Then
            ' Str puts a leading space before non-negative numbers, and LTrim removes it, so an NR
            ' of 3 gives "3 ".
            F = F & LTrim(Str(NR)) & " " & a1 : SendPrn()
        End If

        F = FramLin() : a1 = FramLin()
        If J = 2 Then
            SendPrn() : F = a1 : SendPrn()
        End If
        F = FramLin() & " " : a1 = FramLin() : a2 = FramLin()
        If J = 2 Then
            ' Example: a RiscRows_1speed of 2.6 is formatted as "3", and the Mid$ statement
            ' overwrites a2 starting at its first "#" without changing its length. A value of 1.01
            ' or less uses a1 unchanged.
            If RiscRows_1speed <= 1.01 Then
                F = F & LTrim(Str(NR)) & " " & a1 : SendPrn()
            Else
                i = InStr(a2, "#", CompareMethod.Text)
                If i > 0 Then
                    Mid$(a2, i) = Format$(RiscRows_1speed, "0")
                End If
                F = F & LTrim(Str(NR)) & " " & a2 : SendPrn()
            End If
        End If
        If J > 0 Then
            F = "\" : SendPrn()
        End If

        ' All four lines are read on every path. MTL units swap in the third and fourth lines for
        ' the side choice.
        a1 = FramLin() : a2 = FramLin() : a3 = FramLin() : a4 = FramLin()
        If IS_MTL() Or IS_MTL_ECM() Then a1 = a3 : a2 = a4
        If IsUser("MELREMEX") Then
            If Is_Melremex_Connection_Side_Right() Then F = a1 Else F = a2
            SendPrn()
        End If
    End Sub

#End Region

#Region "Name_Of_VERSIONS_CRC_Melremex"

    ''' <summary>
    ''' Joins the version, speed, filter and side names with " - ". Any code outside the mapped
    ''' values leaves its part empty, so an Esecuz of 4 makes the result start with " - ".
    ''' </summary>
    Private Function Name_Of_VERSIONS_CRC_Melremex() As String
        Dim versionName As String = ""
        If inp(ActualPos).Esecuz = 1 Then versionName = DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_Return_Bottom)
        If inp(ActualPos).Esecuz = 2 Then versionName = DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_Return_Front)
        If inp(ActualPos).Esecuz = 3 Then versionName = DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_Uncased)
        Dim speedName As String = ""
        If inp(ActualPos).SpeedRange = 0 Then speedName = DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_Standard_Speed)
        If inp(ActualPos).SpeedRange = 1 Then speedName = DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_Special_Speed)
        Dim filterName As String = ""
        If inp(ActualPos).Filter = 2 Then filterName = DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_Standard_filter)
        If inp(ActualPos).Filter = 3 Then filterName = DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_G3_filter)
        Dim sideName As String = ""
        If inp(ActualPos).Connection_Side = 0 Then sideName = DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_LeftSide)
        If inp(ActualPos).Connection_Side = 1 Then sideName = DescrOfVERSIONS_CRC_Melremex(idx_CRC_MELREMEX_RightSide)
        ' From ModelDescr this is reached only for CRC or CRC_ECM, so the speed part appears only
        ' for plain CRC.
        If IS_CRC() Then
            Return versionName & " - " & speedName & " - " & filterName & " - " & sideName
        Else
            Return versionName & " - " & filterName & " - " & sideName
        End If
    End Function

#End Region
#Region "Name_Of_VERSIONS_CCN_Melremex"

    ''' <summary>
    ''' Unlike the CRC version, each part falls back to a default index. Only the value 1 selects
    ''' the second filter, height and speed index and the right side, so for example a Filter of 0
    ''' uses CCN_Melremex_idxFilter_1.
    ''' </summary>
    Private Function Name_Of_VERSIONS_CCN_Melremex() As String
        Dim idx As Integer
        Dim filterName As String = ""
        If inp(ActualPos).Filter = 1 Then idx = CCN_Melremex_idxFilter_2 Else idx = CCN_Melremex_idxFilter_1
        filterName = DescrOfVERSIONS_CCN_Melremex(idx)
        Dim heightName As String = ""
        If inp(ActualPos).Height = 1 Then idx = CCN_Melremex_idxHeight_2 Else idx = CCN_Melremex_idxHeight_1
        heightName = DescrOfVERSIONS_CCN_Melremex(idx)
        Dim speedName As String = ""
        If inp(ActualPos).SpeedRange = 1 Then idx = CCN_Melremex_idxSpeedRange_2 Else idx = CCN_Melremex_idxSpeedRange_1
        speedName = DescrOfVERSIONS_CCN_Melremex(idx)
        Dim sideName As String = ""
        If inp(ActualPos).Connection_Side = 1 Then idx = CCN_Melremex_idxRightSide Else idx = CCN_Melremex_idxLeftSide
        sideName = DescrOfVERSIONS_CCN_Melremex(idx)
        Return filterName & " - " & heightName & " - " & speedName & " - " & sideName
    End Function

#End Region

#Region "GiveAirFlow"

    ''' <summary>
    ''' If SCELTA is true, the one-speed flow wins. Otherwise the four multi-speed ranges, or a
    ''' ResaMax of -3, read H_AirFlowM3h at SpeedIdx, and every other range falls back to
    ''' AirFlowM3h_1speed.
    ''' </summary>
    Private Sub GiveAirFlow()
        If SCELTA() Then
            ValToPrint = AirFlowM3h_1speed
        ElseIf Selected_Speed_Range = InpPosSpeed_3Standard _
            Or inp(ActualPos).ResaMax = -3 _
            Then
            ValToPrint = H_AirFlowM3h(SpeedIdx)
        ElseIf Selected_Speed_Range = InpPosSpeed_5Standard Then
            ValToPrint = H_AirFlowM3h(SpeedIdx)
        ElseIf Selected_Speed_Range = InpPosSpeed_ALL Then
            ValToPrint = H_AirFlowM3h(SpeedIdx)
        ElseIf Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
            ValToPrint = H_AirFlowM3h(SpeedIdx)
        Else
            ValToPrint = AirFlowM3h_1speed
        End If
    End Sub

#End Region

#Region "Speed_Range_Names_in_input_2"

    ''' <summary>
    ''' Starts from the input name of the selected range, optionally swaps in the grid speed name,
    ''' and then adds the volt form for the ECM families. A Return exits with that text directly;
    ''' otherwise the final value of the function name is returned.
    ''' </summary>
    Private Function Speed_Range_Names_in_input_2(Optional ByVal print_1_speed As Boolean = False) As String
        Speed_Range_Names_in_input_2 = Speed_Range_Names_in_input(Selected_Speed_Range)
        If print_1_speed Then
            If SCELTA() Then
                ' For ranges below the three-speed standard, the input name is kept even when
                ' print_1_speed is set.
                If Selected_Speed_Range < InpPosSpeed_3Standard Then
                Else
                    Speed_Range_Names_in_input_2 = GiveSpeedNameAsToCalcGrid()
                End If
            End If
        End If

        If IS_CRC_ECM() Or IS_CVP_ECM() Or IS_CRR_ECM() Then
            If Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                ' In the 1 to 10 V range, the entry offset by SelectedSpeedValue from the range
                ' position gives the name.
                Dim speed_pos As Int16 = Selected_Speed_Range + SelectedSpeedValue
                Return Speed_Range_Names_in_input(speed_pos) & "olt"
            ElseIf Selected_Speed_Range >= InpPosSpeed_1_OF_10V And InpPosSpeed_1_OF_10V > 0 Then
                Return Speed_Range_Names_in_input(Selected_Speed_Range) & "olt"
            End If
        ElseIf IS_CRS_ECM() Or IS_MTL_ECM() Or IS_CRSL_ECM() Then
            Dim actual_speed_locale As Integer
            ' With SCELTA true and a multi-speed range other than m3h, the chosen speed value is
            ' used directly. Otherwise the speed is derived from FanType and the range.
            If SCELTA() And Selected_Speed_Range >= InpPosSpeed_3Standard And Selected_Speed_Range <> InpPosSpeed_m3h Then
                actual_speed_locale = SelectedSpeedValue
            ElseIf Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                Return GiveSpeedNameAsToCalcGrid() & "olt"
            ElseIf Selected_Speed_Range >= InpPosSpeed_1_OF_10V And InpPosSpeed_1_OF_10V > 0 Then
                Return Speed_Range_Names_in_input(Selected_Speed_Range) & "olt"
            Else
                actual_speed_locale = ActualSpeed_From_ActualSpeedIdx(FanType, Selected_Speed_Range)
            End If
            Dim s As String = ""
            If IS_CRS_ECM() Then
                s = VelocNam_CRS_ECM_19(actual_speed_locale) & "olt"
            End If
            If IS_MTL_ECM() Then
                s = VelocNam_MTL_ECM_17(actual_speed_locale) & "olt"
            End If
            If IS_CRSL_ECM() Then
                s = VelocNam_CRSL_ECM_15(actual_speed_locale) & "olt"
            End If
            ' The standard and ALL ranges keep the name set earlier.
            If Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                Speed_Range_Names_in_input_2 = GiveSpeedNameAsToCalcGrid() & "olt"
            ElseIf Selected_Speed_Range = InpPosSpeed_3Standard _
                Or Selected_Speed_Range = InpPosSpeed_ALL _
                Then
            ElseIf Selected_Speed_Range = InpPosSpeed_m3h Then
                ' Example: with the m3h range and an m3h value of 850, the result is the speed
                ' name followed by " (", the range name, "=850)".
                Speed_Range_Names_in_input_2 = s & " (" & Speed_Range_Names_in_input_2 & "=" & Format$(inp(ActualPos).m3h) & ")"
            Else
                If Selected_Speed_Range < InpPosSpeed_3Standard Then
                    ' Ranges below the three-speed standard keep the input name and add the speed
                    ' name in parentheses.
                    Speed_Range_Names_in_input_2 = Speed_Range_Names_in_input_2 & " (" & s & ")"
                Else
                    Speed_Range_Names_in_input_2 = s
                End If
            End If
        End If
    End Function

#End Region
#Region "GiveSpeedNameAsToCalcGrid"

    ''' <summary>
    ''' SCELTA or the 1 to 10 V range gives SPEED_NAME_1speed. Otherwise the name is looked up by
    ''' SelectedSpeedValue in the table for the family. The three family tests are separate Ifs, so
    ''' a family matching none of them returns an empty string.
    ''' </summary>
    Private Function GiveSpeedNameAsToCalcGrid() As String
        GiveSpeedNameAsToCalcGrid = ""
        If IS_CRS_ECM() Or IS_MTL_ECM() Or IS_CRSL_ECM() Then
            If SCELTA() Then
                GiveSpeedNameAsToCalcGrid = SPEED_NAME_1speed
            ElseIf Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                GiveSpeedNameAsToCalcGrid = SPEED_NAME_1speed
            Else
                ' di qui si potra' mandare indifferentemente sia 19sp che 17 sp               
                If IS_CRS_ECM() Then
                    GiveSpeedNameAsToCalcGrid = VelocNam_CRS_ECM_19(SelectedSpeedValue)
                End If
                If IS_MTL_ECM() Then
                    GiveSpeedNameAsToCalcGrid = VelocNam_MTL_ECM_17(SelectedSpeedValue)
                End If
                If IS_CRSL_ECM() Then
                    GiveSpeedNameAsToCalcGrid = VelocNam_CRSL_ECM_15(SelectedSpeedValue)
                End If
            End If
        Else
            If SCELTA() Then
                GiveSpeedNameAsToCalcGrid = SPEED_NAME_1speed
            ElseIf Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                GiveSpeedNameAsToCalcGrid = SPEED_NAME_1speed
            Else
                GiveSpeedNameAsToCalcGrid = GiveSpeedNameToCalcGrid2_ALL(FanType, SelectedSpeedValue)
            End If
        End If
    End Function

#End Region

End Module
