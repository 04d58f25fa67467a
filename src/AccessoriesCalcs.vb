' Filters the accessory catalogue for the unit at inp(ActualPos) down to a grid list, and stores a
' piece count for each accessory inside that unit's AccSelected and AccSelected2 strings.
' AccessoriesFillData reads each catalogue record, runs it through customer, series, coil-count,
' size and version checks, and writes a reason for every rejection into Why_Not_Included. It then
' sorts the accepted records by ORDINAM and lets InsertAutoAcsory preselect some of them.
' OPENXML_FillData_NEW builds the same grid arrays from a spreadsheet table instead, and gives
' each accepted row one piece. Set_Accessory_Pieces writes the counts and Give_Acc_Pieces and
' IsAccSelected read them. All of these share module state and ActualPos, so they act on whichever
' unit position is current when they are called.
Option Compare Text

''' <summary>
''' Option Compare Text makes every string =, &lt;&gt; and &lt; in this module ignore case, so tests
''' such as UCase(x) = "S" and x = "COMMENT" match either case. String.Contains, StartsWith and
''' EndsWith are method calls and are not affected by this setting.
''' </summary>
Module AccessoriesCalcs
    ''' <summary>
    ''' Holds the [2T] or [4T] tag for each grid row, at the same 1-based index as AcsoryRecno. Row
    ''' 0 is never used.
    ''' </summary>
    Private MSGs_2T_4T(300) As String
    ''' <summary>
    ''' Holds the per-row text that lists the main and additional coil sizes. It is filled only when
    ''' a two-coil unit has two different size lists.
    ''' </summary>
    Private MSGs_Valvs(300) As String
    ''' <summary>
    ''' Execution code of the current position. It is tested bit by bit against CVP_CodeOf flags,
    ''' and it is also used as the index into Exec for the SK, CFR, CRR and standard version codes.
    ''' </summary>
    Private Esec As Int16
    Private FanType As Int16

    ''' <summary>
    ''' Reason for the check currently being run. Each check sets it before testing, so that
    ''' AddWhy_Not appends the text that matches the failure.
    ''' </summary>
    Private Why_Not As String
    ''' <summary>
    ''' Rejection text indexed by catalogue record number. It is "OK" for a record that was added to
    ''' the grid, and it stays empty for a record that passed every check but did not fit in the
    ''' grid.
    ''' </summary>
    Public Why_Not_Included(1000) As String
    ''' <summary>
    ''' Sort key for each grid row, read with Val from AccLin.ORDINAM. It is swapped together with
    ''' AcsoryRecno and AcsorySIGLA during the sort.
    ''' </summary>
    Private ORDINAM(300) As Int64
    ''' <summary>
    ''' Catalogue record number shown at each grid row, 1 to AccGridNumOfItems. Its upper bound of
    ''' 300 also limits how many rows AccessoriesFillData can add.
    ''' </summary>
    Public AcsoryRecno(300) As Int16
    ''' <summary>
    ''' Code shown for each grid row. For QUAVEVEL this is SIGLA_USER, otherwise SIGLA; the
    ''' spreadsheet fill uses its alfa sigla column.
    ''' </summary>
    Public AcsorySIGLA(300) As String
    Public AccGridNumOfItems As Int16
    ''' <summary>
    ''' When True at the end of AccessoriesFillData, the ORDINAM sort is skipped and the rows keep
    ''' catalogue order. AccessoriesFillData sets it to False at its start.
    ''' </summary>
    Public AcsoryOriginalOrder As Boolean
    ''' <summary>
    ''' Returns False when ActualSer is one of the space-separated tokens in AccLin.SERIE, and True
    ''' otherwise. Both strings are padded with a space on each side, so only whole tokens match.
    ''' For example, " CRC " is found in " CRC QZB ", but " CRR " is not found in " CRRECM ".
    ''' </summary>
    Private Function NOT_SERIE(ByVal ActualSer As String) As Boolean
        Dim s1 As String
        Dim S As String
        Dim k As Int32
        s1 = " " & UCase(Trim(ActualSer)) & " "
        S = " " & UCase(Trim(AccLin.SERIE)) & " "

        ' Both strings are already upper case, and CompareMethod.Text also ignores case, so a
        ' lowercase literal such as "crsECM" matches too.
        k = InStr(S, s1, CompareMethod.Text)
        If k > 0 Then
            NOT_SERIE = False
        Else
            NOT_SERIE = True
        End If
    End Function
    ''' <summary>
    ''' Rebuilds the accessory grid for the current position from all AcsryNumOfRec catalogue
    ''' records. Up to the series checks, a failing check jumps straight to
    ''' Exit_Accessory_Verification, so only one reason is recorded. After that point the checks
    ''' keep running, so several reasons can collect, separated by " / ". Each rejected record has
    ''' its pieces reset to zero.
    ''' </summary>
    Public Sub AccessoriesFillData()
        Dim SeriesType As srs
        AcsoryOriginalOrder = False
        Try
            Why_Not = ""
            Dim s_2T_versions As String
            Dim s_4T_versions As String
            Dim MSG_2T_4T As String
            Dim MSG_Valvs As String
            s_2T_versions = ""
            s_4T_versions = ""
            MSG_2T_4T = ""
            MSG_Valvs = ""


            Dim k As Int16
            Dim j As Int16
            Dim y As Int64
            Dim MaxSize_IN_Table As Int16
            Dim SW_SELECTED As Int16
            Dim Acc_Sigla_Selected As String
            Dim CVP_Valve_Tipo As String
            Dim CVP_Tipo As String

            ' A negative MaxSize_IN_Table turns off both the size-range test and the size-list
            ' test further down.
            If AccesoriesSelection Then
                MaxSize_IN_Table = AccesoriesSelection_Size
            Else
                MaxSize_IN_Table = mdIdx
            End If
            FanType = inp(ActualPos).FanType

            ' For SK and SKECM, a size of 0 is treated as size 1, so catalogue ranges that start
            ' at 1 still accept it.
            If Utils.IS_SK() Or Utils.IS_SKECM() Then
                If MaxSize_IN_Table = 0 Then MaxSize_IN_Table = 1
            End If

            Dim AuxTxt As String

            AccGridNumOfItems = 0

            Esec = inp(ActualPos).Esecuz

            ' AcsryRecNum is not a local variable. AddWhy_Not reads it to choose which
            ' Why_Not_Included entry to extend, and GetFileAcsry runs with it set to the current
            ' record.
            For AcsryRecNum = 1 To AcsryNumOfRec

                Why_Not_Included(AcsryRecNum) = ""
                GetFileAcsry()

                ' SW_SELECTED is an Int16 that starts at -1, the numeric value of True. Each
                ' failing check stores False, which is 0, and the final If tests for a non-zero
                ' value.
                SW_SELECTED = -1
                Why_Not = ""
                CVP_Tipo = ""
                SW_SELECTED = -1

                ' Users other than QUAVEVEL never see records whose GARREREL field is "F".
                If IsUser("QUAVEVEL") = False Then
                    Why_Not = "only for QUAVEVEL"
                    If UCase(AccLin.GARREREL) = "F" Then
                        SW_SELECTED = False
                        AddWhy_Not()
                        GoTo Exit_Accessory_Verification
                    End If
                End If

                ' Users other than SYROTOR drop records whose IsForMelremex field is "A".
                If IsUser("SYROTOR") = False Then
                    Why_Not = "only for SYROTOR"
                    If Trim(AccLin.IsForMelremex) = "A" Then
                        SW_SELECTED = False
                        AddWhy_Not()
                        GoTo Exit_Accessory_Verification
                    End If
                End If

                ' SYROTOR drops records marked "@@" in DESCR, and records whose DESCR, PARTE and
                ' SIGLA_USER are all blank.
                If IsUser("SYROTOR") = True Then
                    Why_Not = "not for SYROTOR"

                    If Trim(AccLin.DESCR) = "@@" Or (Trim(AccLin.DESCR) = "" And Trim(AccLin.PARTE) = "" And Trim(AccLin.SIGLA_USER) = "") Then
                        SW_SELECTED = False
                        AddWhy_Not()
                        GoTo Exit_Accessory_Verification
                    End If

                End If

                ' Users other than MELREMEX drop records whose IsForMelremex field is "T".
                If IsUser("MELREMEX") = False Then
                    Why_Not = "only for MELREMEX"
                    If Trim(AccLin.IsForMelremex) = "T" Then
                        SW_SELECTED = False
                        AddWhy_Not()
                        GoTo Exit_Accessory_Verification
                    End If
                End If

                ' For MELREMEX, records with an empty PARTE are dropped on CRSO, CRS_ECM, MTL, CVP
                ' and CVP_ECM. Records marked "NT" are dropped on every series.
                If IsUser("MELREMEX") Then
                    If Utils.IS_CRSO() Or Utils.IS_CRS_ECM() Or Utils.IS_MTL() Or Utils.IS_CVP() Or Utils.IS_CVP_ECM() Then
                        Why_Not = "not for MELREMEX1"
                        If Trim(AccLin.PARTE) = "" Then
                            SW_SELECTED = False
                            AddWhy_Not()
                            GoTo Exit_Accessory_Verification
                        End If
                    End If

                    Why_Not = "not for MELREMEX2"
                    If Trim(AccLin.IsForMelremex) = "NT" Then
                        SW_SELECTED = False
                        AddWhy_Not()
                        GoTo Exit_Accessory_Verification
                    End If


                End If

                ' Only the first matching customer branch runs. MELREMEX has an empty branch, so
                ' it skips the GARREREL="S" requirement. Any customer not named here needs
                ' GARREREL="S".
                If IsUser("JALRAREL") Then
                    Why_Not = "not for JALRAREL"

                    ' JALRAREL needs a positive price, so DecP values up to 0.0001 count as no
                    ' price. The SIGLA_USER tests below also drop placeholder codes that begin
                    ' with "...." or equal "N.A.".
                    If DecP(AccLin.PriceJalrarel) <= 0.0001 Then
                        SW_SELECTED = False
                        AddWhy_Not()
                        GoTo Exit_Accessory_Verification
                    End If

                    If Left(AccLin.SIGLA_USER, 4) = "...." Then
                        SW_SELECTED = False
                        AddWhy_Not()
                        GoTo Exit_Accessory_Verification
                    End If

                    If Trim(AccLin.SIGLA_USER) = "N.A." Then
                        SW_SELECTED = False
                        AddWhy_Not()
                        GoTo Exit_Accessory_Verification
                    End If

                ElseIf IsUser("RENSANEX") Then
                    Why_Not = "not for RENSANEX"
                    ' RENSANEX keeps only records flagged "R".
                    If UCase(AccLin.rensanex) <> "R" Then
                        SW_SELECTED = False
                        AddWhy_Not()
                        GoTo Exit_Accessory_Verification
                    End If

                ElseIf IsUser("QUAVEVEL") Then
                    Why_Not = "not for QUAVEVEL"
                    ' QUAVEVEL needs a user code, because the grid later shows SIGLA_USER for this
                    ' customer.
                    Acc_Sigla_Selected = Trim(AccLin.SIGLA_USER)
                    If Acc_Sigla_Selected = "" Then
                        SW_SELECTED = False
                        AddWhy_Not()
                        GoTo Exit_Accessory_Verification
                    End If

                ElseIf IsUser("MELREMEX") Then

                Else
                    Why_Not = "not for GARREREL"
                    If UCase(AccLin.GARREREL) <> "S" Then
                        SW_SELECTED = False
                        AddWhy_Not()
                        GoTo Exit_Accessory_Verification
                    End If

                End If


                If IsUser("GARRINIX") Then
                    Why_Not = "not for GARRINIX"
                    ' This test reads SIGLA and not SIGLA_USER.
                    Acc_Sigla_Selected = Trim(AccLin.SIGLA)
                    ' HTA is tested first because it also starts with HT. GARRINIX keeps HTA codes
                    ' and rejects every other HT code.
                    If Left(Acc_Sigla_Selected, 3) = "HTA" Then
                    ElseIf Left(Acc_Sigla_Selected, 2) = "HT" Then
                        SW_SELECTED = False
                        AddWhy_Not()
                        GoTo Exit_Accessory_Verification
                    End If


                End If


                ' A record with an empty SERIE is rejected here and skips every later check,
                ' because all of those checks sit in the Else branch.
                Why_Not = "<<<< NO SERIES SPECIFIED >>>>"

                If Trim(AccLin.SERIE) = "" Then
                    SW_SELECTED = False
                    AddWhy_Not()
                Else

                    ' The series name comes from the srs enumeration's name for FanType.
                    ' SeriesType is never assigned; only its type is used for the lookup.
                    Why_Not = "not for series " & SeriesType.GetType().GetEnumName(FanType)

                    ' Each IS_* test that is true for the current unit requires its own token in
                    ' SERIE. A record that does not list the running series is dropped with the
                    ' message set above.
                    If Utils.IS_CVP() Or Utils.IS_CVP_ECM() Then
                        If NOT_SERIE("CVP") Then
                            SW_SELECTED = False
                            AddWhy_Not()
                            GoTo Exit_Accessory_Verification
                        End If
                    End If

                    If Utils.IS_CRR_ECM() Then
                        If NOT_SERIE("CRRECM") Then
                            SW_SELECTED = False
                            AddWhy_Not()
                            GoTo Exit_Accessory_Verification
                        End If
                    End If


                    If Utils.IS_MTL() Then
                        If NOT_SERIE("MTO") Then
                            SW_SELECTED = False
                            AddWhy_Not()
                            GoTo Exit_Accessory_Verification
                        End If
                    End If

                    If Utils.IS_SK() Then
                        If NOT_SERIE("SK") Then
                            SW_SELECTED = False
                            AddWhy_Not()
                            GoTo Exit_Accessory_Verification
                        End If
                    End If
                    If Utils.IS_SKECM() Then
                        If NOT_SERIE("SKECM") Then
                            SW_SELECTED = False
                            AddWhy_Not()
                            GoTo Exit_Accessory_Verification
                        End If
                    End If

                    If Utils.IS_SKJECM() Then
                        If NOT_SERIE("SKJ") Then
                            SW_SELECTED = False
                            AddWhy_Not()
                            GoTo Exit_Accessory_Verification
                        End If
                    End If

                    If Utils.IS_CRSO() Then
                        If NOT_SERIE("CRS") Then
                            SW_SELECTED = False
                            AddWhy_Not()
                            GoTo Exit_Accessory_Verification
                        End If
                    End If

                    If Utils.IS_CRS_ECM() Then
                        If NOT_SERIE("crsECM") Then
                            SW_SELECTED = False
                            AddWhy_Not()
                            GoTo Exit_Accessory_Verification
                        End If
                    End If

                    If Utils.IS_CRR() Then
                        If NOT_SERIE("CRR") Then
                            SW_SELECTED = False
                            AddWhy_Not()
                            GoTo Exit_Accessory_Verification
                        End If
                    End If
                    If Utils.IS_CFR() Then
                        If NOT_SERIE("CFR") Then
                            SW_SELECTED = False
                            AddWhy_Not()
                            GoTo Exit_Accessory_Verification
                        End If
                    End If
                    If Utils.IS_CFF_ECM() Then
                        If NOT_SERIE("CFRECM") Then
                            SW_SELECTED = False
                            AddWhy_Not()
                            GoTo Exit_Accessory_Verification
                        End If
                    End If


                    If Utils.IS_CRR_ECM() Then
                        If NOT_SERIE("CRRECM") Then
                            SW_SELECTED = False
                            AddWhy_Not()
                            GoTo Exit_Accessory_Verification
                        End If
                    End If
                    If Utils.IS_CRT() Then
                        If NOT_SERIE("CRT") Then
                            SW_SELECTED = False
                            AddWhy_Not()
                            GoTo Exit_Accessory_Verification
                        End If
                    End If


                    If Utils.IS_CRC() Then
                        If ((Utils.IsUser("QUAVEVEL"))) Then
                            ' For QUAVEVEL on CRC, the record passes if it lists either CRC or QZB.
                            If NOT_SERIE("CRC") And NOT_SERIE("QZB") Then
                                SW_SELECTED = False
                                AddWhy_Not()
                                GoTo Exit_Accessory_Verification
                            End If
                        Else
                            If NOT_SERIE("CRC") Then
                                SW_SELECTED = False
                                AddWhy_Not()
                                GoTo Exit_Accessory_Verification
                            End If
                        End If
                    End If

                    If Utils.IS_CRC_ECM() Then
                        If NOT_SERIE("crcECM") Then
                            SW_SELECTED = False
                            AddWhy_Not()
                            GoTo Exit_Accessory_Verification
                        End If
                    End If

                    If Utils.IS_CRTECM() Then
                        If NOT_SERIE("crtECM") Then
                            SW_SELECTED = False
                            AddWhy_Not()
                            GoTo Exit_Accessory_Verification
                        End If
                    End If

                    If Utils.IS_CCN() Then
                        If NOT_SERIE("CCN") Then
                            SW_SELECTED = False
                            AddWhy_Not()
                            GoTo Exit_Accessory_Verification
                        End If
                    End If

                    If Utils.IS_CCN_ECM() Then
                        If NOT_SERIE("ccnECM") Then
                            SW_SELECTED = False
                            AddWhy_Not()
                            GoTo Exit_Accessory_Verification
                        End If
                    End If

                    ' These variables are declared outside the loop, so they are cleared for each
                    ' record here. Every accepted record passes this point, so no text from an
                    ' earlier record can be stored with it.
                    s_2T_versions = ""
                    s_4T_versions = ""
                    MSG_2T_4T = ""
                    MSG_Valvs = ""

                    ' Chooses the 2T and 4T size lists for the series. CRR, CFR and CFF_ECM read
                    ' no 4T list, so a non-empty Sizes2T_CRR always puts the record in the 2T-only
                    ' branch below.
                    If Utils.IS_CRC() Or Utils.IS_CRC_ECM() Then s_2T_versions = AccLin.Sizes2T_CRC
                    If Utils.IS_CRSO() Or Utils.IS_CRS_ECM() Then s_2T_versions = AccLin.Sizes2T_SLIM
                    If Utils.IS_CRR() Or Utils.IS_CFR() Or Utils.IS_CFF_ECM() Then s_2T_versions = AccLin.Sizes2T_CRR
                    If Utils.IS_CRT() Or Utils.IS_CRTECM() Then s_2T_versions = AccLin.Sizes2T_CRT

                    If Utils.IS_CRC() Or Utils.IS_CRC_ECM() Then s_4T_versions = AccLin.Sizes4T_CRC
                    If Utils.IS_CRSO() Or Utils.IS_CRS_ECM() Then s_4T_versions = AccLin.Sizes4T_SLIM
                    If Utils.IS_CRT() Or Utils.IS_CRTECM() Then s_4T_versions = AccLin.Sizes4T_CRT

                    s_2T_versions = Trim(s_2T_versions)
                    s_4T_versions = Trim(s_4T_versions)

                    ' With both lists empty there is no coil or size limit. With only one list
                    ' filled, the accessory is limited to that coil count and is tagged, whatever
                    ' the size. With both lists filled, the unit's size must appear in the list
                    ' for its coil count. A NumOfCoils other than 1 or 2 skips the list test.
                    If s_2T_versions = "" And s_4T_versions = "" Then
                    ElseIf s_2T_versions = "" Then    ' This accessory is only for 4T
                        Why_Not = "For 4T"
                        If inp(ActualPos).NumOfCoils = 1 Then
                            SW_SELECTED = False
                            AddWhy_Not()
                        End If
                        MSG_2T_4T = "[4T]"

                    ElseIf s_4T_versions = "" Then    ' This accessory is only for 2T
                        Why_Not = "For 2T"
                        If inp(ActualPos).NumOfCoils = 2 Then
                            SW_SELECTED = False
                            AddWhy_Not()
                        End If
                        MSG_2T_4T = "[2T]"

                    ElseIf inp(ActualPos).NumOfCoils = 1 Then    ' It is defined for both 4T and 2T

                        ' The test is skipped when MaxSize_IN_Table is negative, which is the case
                        ' that stands for all sizes.
                        If MaxSize_IN_Table >= 0 Then
                            Why_Not = "not for 2T size " & MaxSize_IN_Table
                            ' The size text must match a whole space-separated token of the list.
                            ' For example, size 3 is found in "1 2 3 4".
                            If InStr(" " & s_2T_versions & " ", " " & Trim(Format(MaxSize_IN_Table)) & " ") < 1 Then
                                SW_SELECTED = False
                                AddWhy_Not()
                            End If
                        End If

                    ElseIf inp(ActualPos).NumOfCoils = 2 Then ' 4T
                        If MaxSize_IN_Table >= 0 Then
                            Why_Not = "not for 4T size " & MaxSize_IN_Table
                            ' This is the same whole-token match as in the 2T case, but against
                            ' the 4T list.
                            If InStr(" " & s_4T_versions & " ", " " & Trim(Format(MaxSize_IN_Table)) & " ") < 1 Then
                                SW_SELECTED = False
                                AddWhy_Not()
                            End If
                        End If
                    End If

                    ' The size note is built only for a two-coil unit whose two lists are both
                    ' filled and different. For example, "1 2 3" and "2 3" give "(Main coil sizes
                    ' 1 2 3; additional coil sizes 2 3)".
                    If inp(ActualPos).NumOfCoils = 1 Then
                    ElseIf s_2T_versions = "" Or s_4T_versions = "" Then
                    ElseIf s_2T_versions = s_4T_versions Then
                    Else
                        MSG_Valvs = "(Main coil sizes " & s_2T_versions & "; additional coil sizes " & s_4T_versions & ")"
                    End If


                    ' Chooses the size-range columns that belong to the series. IS_CRR, which is
                    ' not listed here, falls into the Else branch and uses the plain SIZE1 and
                    ' SIZE2 columns.
                    Dim Size1 As Int16
                    Dim Size2 As Int16
                    Size1 = 0
                    Size2 = 0
                    If Utils.IS_CRSO() Or Utils.IS_CRS_ECM() Then
                        Size1 = Val(AccLin.SIZE1FSL)
                        Size2 = Val(AccLin.SIZE2FSL)

                    ElseIf Utils.IS_CCN() Or Utils.IS_CCN_ECM() Then
                        Size1 = Val(AccLin.SIZE1CCN)
                        Size2 = Val(AccLin.SIZE2CCN)
                    ElseIf IS_MTL() Then
                        Size1 = Val(AccLin.SIZE1MT)
                        Size2 = Val(AccLin.SIZE2MT)
                    ElseIf Utils.IS_SK() Or Utils.IS_SKECM() Or Utils.IS_SKJECM() Then
                        Size1 = Val(AccLin.SIZE1SK)
                        Size2 = Val(AccLin.SIZE2SK)

                    ElseIf Utils.IS_CRR_ECM() Or Utils.IS_CFR() Or Utils.IS_CFF_ECM() Then
                        Size1 = Val(AccLin.SIZE1CRR)
                        Size2 = Val(AccLin.SIZE2CRR)


                    Else
                        Size1 = Val(AccLin.SIZE1)
                        Size2 = Val(AccLin.SIZE2)

                    End If
                    ' A Size2 of zero means a single size. For example, Size1=3 and Size2=0 give
                    ' the range 3..3, so size 4 is rejected with "not for size 4". A range of 5..8
                    ' accepts size 6.
                    If Size2 = 0 Then Size2 = Size1

                    ' A Size1 of zero puts no size limit on the record.
                    If Size1 = 0 Then
                        '160211 it is OK
                    ElseIf MaxSize_IN_Table < 0 Then
                        '(size ALL) if MaxSize_IN_Table was computer for all sizes)
                    ElseIf MaxSize_IN_Table < Size1 Then
                        Why_Not = "not for size " & MaxSize_IN_Table
                        SW_SELECTED = False
                        AddWhy_Not()
                    ElseIf MaxSize_IN_Table > Size2 Then
                        Why_Not = "not for size " & MaxSize_IN_Table
                        SW_SELECTED = False
                        AddWhy_Not()
                    End If

                    Dim VERS As String

                    ' VERS is a list of version tokens, each ending in "-". The following steps
                    ' take recognised tokens out or replace VERS with "-". A leading "-" later
                    ' makes the version test pass.
                    VERS = AccLin.VERS

                    If Utils.IS_CVP() Or Utils.IS_CVP_ECM() Then
                        ' For CVP, an "ALL-" token accepts every version. Any other value of VERS
                        ' is checked against the unit's valve and option bits in Esec.
                        If InStr(VERS, "ALL-", CompareMethod.Text) Then
                        Else
                            CVP_Valve_Tipo = ""
                            ' The two-way valve bit is tested first, so a unit that has both bits
                            ' set counts as "2V".
                            If (Esec And CVP_CodeOf(CVP_indexof_TwoWayValve)) Then

                                CVP_Valve_Tipo = "2V"
                            ElseIf (Esec And CVP_CodeOf(CVP_indexof_ThreeWayValve)) Then
                                CVP_Valve_Tipo = "3V"
                            End If

                            ' "ALLNV-" accepts units with no valve. Because "ALLNV-" also contains
                            ' "NV-", a unit with a valve fitted is then rejected by the next test.
                            If InStr(VERS, "ALLNV-", CompareMethod.Text) > 0 And (CVP_Valve_Tipo = "") Then
                            Else
                                Why_Not = "not for VALVE VERSIONS"
                                If InStr(VERS, "NV-", CompareMethod.Text) > 0 And (CVP_Valve_Tipo <> "") Then
                                    SW_SELECTED = False
                                    AddWhy_Not()
                                Else

                                    ' Builds a version code for the unit: B for CVP or C for
                                    ' CVP_ECM, then T for remote control or else M for the MB
                                    ' board, then E for the electric heater. For example, CVP_ECM
                                    ' with the MB board and a heater gives "CME", and the record
                                    ' must contain "CME-".
                                    If Utils.IS_CVP() Then
                                        CVP_Tipo = "B"
                                    Else
                                        CVP_Tipo = "C"
                                    End If

                                    If (Esec And CVP_CodeOf(CVP_indexof_RemoteControl)) Then
                                        CVP_Tipo = CVP_Tipo & "T"
                                    ElseIf (Esec And CVP_CodeOf(CVP_indexof_MBelectronicBoard)) Then
                                        CVP_Tipo = CVP_Tipo & "M"
                                    End If
                                    If (Esec And CVP_CodeOf(CVP_indexof_ElectricHeater)) Then
                                        CVP_Tipo = CVP_Tipo & "E"
                                    End If

                                    Why_Not = "not for this VERSION: " & CVP_Tipo

                                    If InStr(VERS, CVP_Tipo & "-", CompareMethod.Text) = 0 Then
                                        SW_SELECTED = False
                                        AddWhy_Not()
                                    Else

                                    End If
                                End If
                            End If
                        End If
                        ' Setting VERS to "-" makes the generic coil and version tests below pass
                        ' for CVP, because the CVP rule has already been applied.
                        VERS = "-"
                    End If


                    ' A "2T-" token limits the accessory to one-coil units. The token is blanked
                    ' out with spaces so that the version test below does not see it. "4T-" is
                    ' handled the same way for two-coil units.
                    k = InStr(VERS, "2T-", CompareMethod.Text)
                    If k > 0 Then
                        Mid(VERS, k, 3) = "   "
                        Why_Not = "not for 4T"
                        If Not inp(ActualPos).NumOfCoils = 1 Then
                            SW_SELECTED = False
                            AddWhy_Not()
                        End If
                    End If

                    k = InStr(VERS, "4T-", CompareMethod.Text)
                    If k > 0 Then
                        Mid(VERS, k, 3) = "   "
                        Why_Not = "not for 2T"
                        If Not inp(ActualPos).NumOfCoils = 2 Then
                            SW_SELECTED = False
                            AddWhy_Not()
                        End If
                    End If
                    ' For SK and SKECM, an "SK-" token turns VERS into "-". This skips the
                    ' NoElecRes, IR0 and IR filters and the final version test.
                    If Utils.IS_SK() Or Utils.IS_SKECM() Then
                        If InStr(VERS, "SK-", CompareMethod.Text) > 0 Then
                            VERS = "-"
                        End If

                        If Utils.IS_SK() Then
                            ' For SK, the unit's SK code is the version code that the IR0 and IR
                            ' rules test against, with "MB" and empty as the key values.
                            CVP_Tipo = RTrim(Exec(Esec).SKCode0)
                        End If
                        If Utils.IS_SKECM() Then
                            CVP_Tipo = RTrim(Exec(Esec).SK_ECMCode0)
                        End If

                        ' InStr returns a position, and any non-zero position counts as True here.
                        ' Both IR branches then set VERS to "-", so that the final version test
                        ' does not use the code read above.
                        If InStr(VERS, "NoElecRes-", CompareMethod.Text) Then
                            Why_Not = "not for SK E"
                            If Exec(Esec).SKCode = "E" Then
                                SW_SELECTED = False
                                AddWhy_Not()
                            End If
                        End If
                        If InStr(VERS, "IR0-", CompareMethod.Text) Then
                            Why_Not = "not for SK MB"
                            If CVP_Tipo = "MB" Then
                                SW_SELECTED = False
                                AddWhy_Not()
                            End If
                            VERS = "-"
                        ElseIf InStr(VERS, "IR-", CompareMethod.Text) Then
                            Why_Not = "only for SK MB"
                            If CVP_Tipo = "" Then
                                SW_SELECTED = False
                                AddWhy_Not()
                            End If
                            VERS = "-"
                        End If


                    ElseIf Utils.IS_SKJECM() Then

                        ' SKJECM reads the MB and electric-heater options from the unit's own
                        ' version fields instead of from Exec.
                        Dim sk_mb_ok As Boolean
                        Dim sk_resel_ok As Boolean
                        sk_mb_ok = inp(ActualPos).SK_Version_MB > 0
                        sk_resel_ok = inp(ActualPos).SK_Version_Eectric_Res > 0
                        If InStr(VERS, "NoElecRes-", CompareMethod.Text) Then
                            Why_Not = "not for SK E"
                            If sk_resel_ok Then
                                SW_SELECTED = False
                                AddWhy_Not()
                            End If
                        End If
                        If InStr(VERS, "IR0-", CompareMethod.Text) Then
                            Why_Not = "not for SK MB"
                            If sk_mb_ok Then
                                SW_SELECTED = False
                                AddWhy_Not()
                            End If
                            VERS = "-"
                        ElseIf InStr(VERS, "IR-", CompareMethod.Text) Then
                            Why_Not = "only for SK MB"
                            If Not sk_mb_ok Then
                                SW_SELECTED = False
                                AddWhy_Not()
                            End If
                            VERS = "-"
                        End If


                    ElseIf Utils.IS_CCN() Or Utils.IS_CCN_ECM() Or Utils.IS_MTL() Or Utils.IS_CVP() Or Utils.IS_CVP_ECM() Or Utils.IS_CRR() Or Utils.IS_CRSO() Or Utils.IS_CRS_ECM() Then
                        ' These series have no generic version test. A VERS of "-" always passes
                        ' the test below.
                        VERS = "-"

                    ElseIf Utils.IS_CFR() Or Utils.IS_CFF_ECM() Then
                        ' "IV-IO" is changed to "IVIO" before "-" is appended, so the token that
                        ' is searched for is "IVIO-".
                        CVP_Tipo = Exec(Esec).CFR_Code
                        If CVP_Tipo = "IV-IO" Then CVP_Tipo = "IVIO"

                    ElseIf Utils.IS_CRR_ECM() Then
                        CVP_Tipo = Exec(Esec).CRR_Code
                    Else
                        CVP_Tipo = RTrim(Exec(Esec).STDCode)
                    End If
                    ' Trimming removes the spaces left by the blanked 2T and 4T tokens, so the
                    ' first character that is checked is a real token character.
                    VERS = Trim(VERS)

                    Dim Vers_is_OK As Boolean

                    Vers_is_OK = False
                    ' MELREMEX only: a VERS containing IVIO also accepts IV and IO units.
                    ' String.Contains is case-sensitive, unlike InStr with CompareMethod.Text.
                    If IsUser("MELREMEX") Then
                        If VERS.Contains("IVIO") Then
                            If CVP_Tipo = "IV" Or CVP_Tipo = "IO" Then Vers_is_OK = True
                        End If
                    End If

                    AuxTxt = Microsoft.VisualBasic.Left(VERS, 1)

                    ' The version test passes for any of these: the MELREMEX IVIO case, a VERS
                    ' starting with "-", or a unit with no version code. Otherwise VERS must
                    ' contain the code followed by "-". For example, code "IV" passes with "IO-
                    ' IV-" but is rejected with "IO-".
                    If Vers_is_OK Then
                        'AcceptAll versions
                    ElseIf AuxTxt = "-" Or AuxTxt = " " Then
                    ElseIf CVP_Tipo = "" Then
                    ElseIf InStr(VERS, CVP_Tipo & "-", CompareMethod.Text) > 0 Then
                    Else
                        AuxTxt = CVP_Tipo
                        Why_Not = "not for version " & AuxTxt

                        SW_SELECTED = False
                        AddWhy_Not()
                    End If

                    Dim Parte As String

                    Parte = AccLin.PARTE
                    ' GARREREL needs a part code and a non-zero price. A part code missing from
                    ' SorteList_PRICES leaves s empty, which Val reads as 0 and rejects.
                    If IsUser("GARREREL") Then
                    If Parte = "" Or Parte = "-" Then
                        Why_Not = " Cod Mag missing for version GARREREL or FR"
                        SW_SELECTED = False
                        AddWhy_Not()
                    Else
                        Dim s As String

                        s = ""
                        ' The price lookup only reads keys that exist, so a missing part leaves s
                        ' empty instead of raising an error.
                        If WTAB_DATITEC2.SorteList_PRICES.ContainsKey(Parte) Then
                            s = WTAB_DATITEC2.SorteList_PRICES(Parte)
                        End If
                        Why_Not = AccLin.SIGLA & " price=0 for version GARREREL or FR"
                        If Val(s) = 0 Then
                            SW_SELECTED = False
                            AddWhy_Not()
                        Else

                        End If

                    End If
                    End If

                End If
Exit_Accessory_Verification:

                ' Accepted records are added only while fewer than UBound(AcsoryRecno) rows exist,
                ' which allows at most 300 rows. Rejected records, and accepted records that do
                ' not fit, get zero pieces, so any earlier selection of them is cleared.
                If SW_SELECTED Then
                    If AccGridNumOfItems < UBound(AcsoryRecno) Then
                        Why_Not_Included(AcsryRecNum) = "OK"

                        AccGridNumOfItems = AccGridNumOfItems + 1
                        AcsoryRecno(AccGridNumOfItems) = AcsryRecNum
                        ' The row takes the catalogue record number and its ORDINAM sort key. The
                        ' sort below relies on both.
                        ORDINAM(AccGridNumOfItems) = Val(AccLin.ORDINAM)
                        If IsUser("QUAVEVEL") Then
                            Acc_Sigla_Selected = Trim(AccLin.SIGLA_USER)
                        Else
                            Acc_Sigla_Selected = Trim(AccLin.SIGLA)
                        End If
                        MSGs_2T_4T(AccGridNumOfItems) = MSG_2T_4T
                        MSGs_Valvs(AccGridNumOfItems) = MSG_Valvs
                        AcsorySIGLA(AccGridNumOfItems) = Acc_Sigla_Selected
                    Else
                        Call Set_Accessory_Pieces(AcsryRecNum, 0)

                    End If
                Else
                    Call Set_Accessory_Pieces(AcsryRecNum, 0)
                End If
            Next

            ' The ORDINAM sort runs unless AcsoryOriginalOrder has been set to True by this point.
            If AcsoryOriginalOrder Then
                GoTo InsertAuto
            End If
            ' This is a bubble sort by ascending ORDINAM that moves AcsoryRecno and AcsorySIGLA
            ' together. Items swap only when strictly smaller, so rows with equal keys keep
            ' catalogue order. For example, keys 30, 10, 20 end as 10, 20, 30.
            For k = 1 To AccGridNumOfItems
                For j = 2 To AccGridNumOfItems
                    If ORDINAM(j) < ORDINAM(j - 1) Then
                        ' y is an Int64 and holds either the swapped ORDINAM value or, for a
                        ' moment, the record number.
                        y = ORDINAM(j)
                        ORDINAM(j) = ORDINAM(j - 1)
                        ORDINAM(j - 1) = y
                        y = AcsoryRecno(j)
                        Acc_Sigla_Selected = AcsorySIGLA(j)
                        AcsoryRecno(j) = AcsoryRecno(j - 1)
                        AcsorySIGLA(j) = AcsorySIGLA(j - 1)
                        AcsoryRecno(j - 1) = y
                        AcsorySIGLA(j - 1) = Acc_Sigla_Selected
                    End If
                Next
            Next
InsertAuto:
            ' Preselection runs after sorting, so "first candidate" in InsertAutoAcsory means the
            ' lowest ORDINAM.
            Call InsertAutoAcsory()

        Catch ex As Exception
            ' Any exception ends the fill, sets error code 53 and shows the exception text. The
            ' grid count keeps whatever value it had reached.
            FANCOIL_SELECTION_ERROR_CODE = 53
            DoMsgBox(ex.ToString, 30000)
        End Try

    End Sub

    ''' <summary>
    ''' Appends the current Why_Not to the reason text of record AcsryRecNum, separated by " / ".
    ''' For example, "For 4T" and then "not for size 7" become "For 4T / not for size 7". It is only
    ''' meaningful while AccessoriesFillData is positioned on a record.
    ''' </summary>
    Private Sub AddWhy_Not()
        Dim x As String
        x = Why_Not_Included(AcsryRecNum)
        If x = "" Then
            x = Why_Not
        Else
            x = x & " / " & Why_Not
        End If
        Why_Not_Included(AcsryRecNum) = x
    End Sub
    Private Sub InsertAutoAcsory()
        ' No automatic preselection is made when AccesoriesSelection is set.
        If AccesoriesSelection Then Exit Sub

        Dim k_firstTaken As Int16
        Dim k As Int16
        Dim k_first_size As Int16
        Dim s As String


        ' MELREMEX takes the filter branch only. Because this is an If/ElseIf, a MELREMEX unit on
        ' SK never reaches the SK heater branch.
        If Utils.IsUser("MELREMEX") Then

            If Utils.IS_MTL() Or Utils.IS_MTL_ECM() Then
                Dim numF07 As Int32

                For k = 1 To AccGridNumOfItems
                    ' MELREMEX MTL: accessories whose DESCR contains G3 get NumUnit pieces only
                    ' when Filter = 1, and F6 only when Filter = 2. Otherwise they are cleared, so
                    ' exactly the matching filter accessory stays selected.
                    If PUBLIC_DEFS.AccLins(AcsoryRecno(k)).DESCR.Contains("G3") Then
                        If inp(ActualPos).Filter = 1 Then
                            numF07 = inp(ActualPos).NumUnit
                        Else
                            numF07 = 0
                        End If
                        Call Set_Accessory_Pieces(AcsoryRecno(k), numF07)
                    End If
                    If PUBLIC_DEFS.AccLins(AcsoryRecno(k)).DESCR.Contains("F6") Then
                        If inp(ActualPos).Filter = 2 Then
                            numF07 = inp(ActualPos).NumUnit
                        Else
                            numF07 = 0
                        End If
                        Call Set_Accessory_Pieces(AcsoryRecno(k), numF07)
                    End If
                Next
            End If
        ElseIf Utils.IS_SK() Or Utils.IS_SKECM() Then
            ' k_first_size remembers the first candidate row in grid order. k_firstTaken becomes
            ' non-zero as soon as any candidate already has pieces.
            k_firstTaken = 0
            k_first_size = 0
            ' SK: the heater candidates are HT codes (for SYROTOR, codes starting with Q and
            ' ending with SYROTOR) and MD-6 codes. If any candidate is already selected, nothing
            ' changes. Otherwise the first candidate gets NumUnit pieces.
            For k = 1 To AccGridNumOfItems

                ' Candidates are matched on the grid's display code in upper case, so for QUAVEVEL
                ' this is the SIGLA_USER value.
                s = UCase(Trim(AcsorySIGLA(k)))

                Dim QHT As Boolean
                If Utils.IsUser("SYROTOR") Then
                    QHT = s.StartsWith("Q") And s.EndsWith("SYROTOR")
                Else
                    QHT = Microsoft.VisualBasic.Left(s, 2) = "HT"
                End If

                ' For example, with candidates at rows 2 (HT) and 5 (MD-6) and neither one
                ' selected, row 2's record gets NumUnit pieces.
                If QHT Or Microsoft.VisualBasic.Left(s, 4) = "MD-6" Then
                    If k_first_size = 0 Then k_first_size = k
                    If IsAccSelected(AcsoryRecno(k)) Then
                        k_firstTaken = k
                        Exit For
                    End If
                End If

            Next

            ' A user's existing heater choice is left as it is; a default is set only when no
            ' candidate has pieces.
            If k_firstTaken = 0 Then
                If k_first_size > 0 Then
                    Call Set_Accessory_Pieces(AcsoryRecno(k_first_size), inp(ActualPos).NumUnit)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Stores the piece count for accessory i at 1-based position i of the unit's two selection
    ''' strings, using a layout chosen by ProgramVersion. Before 5, it stores the character "1" for
    ''' a positive count and "0" for a negative one. Before 9, it stores one character code clamped
    ''' to 0..255. From 9 on, it stores the low byte in AccSelected and the high byte in
    ''' AccSelected2. The strings must already be long enough, because the Mid statement does not
    ''' extend them.
    ''' </summary>
    Public Sub Set_Accessory_Pieces(ByRef i As Int16, ByRef pieces As Int16)
        Try
            Dim AccH As String
            Dim AccL As String
            Dim prg_vers As Integer
            Dim p1 As Integer
            Dim p2 As Integer
            Dim H As Integer
            ' Both characters start as NUL, so a count of zero clears position i in both strings
            ' in every format.
            AccH = vbNullChar
            AccL = vbNullChar

            prg_vers = Val(InOff.ProgramVersion)

            If pieces = 0 Then
            ElseIf prg_vers < 5 Then
                If pieces > 0 Then
                    AccH = "1"
                Else
                    AccH = "0"
                End If
            ElseIf prg_vers < 9 Then

                p1 = pieces
                If p1 > 255 Then p1 = 255
                If p1 < 0 Then p1 = 0

                ' For example, 12 pieces are stored as the character with code 12, and 300 pieces
                ' are clamped to 255.
                AccH = Chr(p1)
            Else
                p1 = pieces

                ' 65280 is 255*256, so the high byte never exceeds 255. For example, 300 gives
                ' p2=1 and p1=44. AccSelected gets code 44, AccSelected2 gets code 1, and
                ' Give_Acc_Pieces reads back 44+1*256=300.
                H = 65280
                If p1 > H Then p1 = H
                If p1 < 0 Then p1 = 0
                p2 = Int(p1 / 256)
                p1 = p1 - p2 * 256
                AccL = Chr(p2)
                AccH = Chr(p1)

            End If

            ' The Mid statement is 1-based. An index outside the string raises an exception, which
            ' is shown in the MsgBox and then ignored.
            Mid(inp(ActualPos).AccSelected, i, 1) = AccH
            ' In the formats before version 9, AccL is still NUL here, so the high-byte slot is
            ' zeroed.
            Mid(inp(ActualPos).AccSelected2, i, 1) = AccL
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Gives every accessory that is already selected the position's NumUnit pieces, so counts
    ''' follow a change in unit quantity. Unselected accessories stay at zero.
    ''' </summary>
    Public Sub Set_Accessory_Pieces_for_New_Position()
        Dim k As Int16

        For k = 1 To Len(inp(ActualPos).AccSelected)

            If IsAccSelected(k) = True Then
                Call Set_Accessory_Pieces(k, inp(ActualPos).NumUnit)
            End If

        Next
    End Sub

    Public Sub Initialize_AccSelected()
        ' 1000 NUL characters mean zero pieces for accessories 1 to 1000 in the later formats. The
        ' length also gives Set_Accessory_Pieces room to write.
        inp(ActualPos).AccSelected2 = New String(vbNullChar, 1000)
        inp(ActualPos).AccSelected = New String(vbNullChar, 1000)
    End Sub
    Public Sub Initialize_AccSelected2(ByRef InpOneUnit As InpDatEachUnit)
        ' Resets only the high-byte string of the given unit and leaves the low-byte counts in
        ' AccSelected as they are.
        InpOneUnit.AccSelected2 = New String(vbNullChar, 1000)
    End Sub
    Public Sub Initialize_AccSelected3(ByRef InpOneUnit As InpDatEachUnit)
        InpOneUnit.AccSelected2 = New String(vbNullChar, 1000)
        InpOneUnit.AccSelected = New String(vbNullChar, 1000)
    End Sub

    ''' <summary>
    ''' Forces both selection strings to exactly 1000 characters. Longer strings are cut, and
    ''' shorter ones are padded with NUL, which reads as zero pieces. For example, a 600-character
    ''' string gets 400 NULs appended.
    ''' </summary>
    Public Sub SET_LENGTH_AccSelected(ByRef InpOneUnit As InpDatEachUnit)
        Dim j As Int32
        If Len(InpOneUnit.AccSelected) > 1000 Then

            InpOneUnit.AccSelected = Mid(InpOneUnit.AccSelected, 1, 1000)

        ElseIf Len(InpOneUnit.AccSelected) < 1000 Then
            j = Len(InpOneUnit.AccSelected)
            InpOneUnit.AccSelected = InpOneUnit.AccSelected & New String(vbNullChar, 1000 - j)
        End If


        If Len(InpOneUnit.AccSelected2) > 1000 Then

            InpOneUnit.AccSelected2 = Mid(InpOneUnit.AccSelected2, 1, 1000)

        ElseIf Len(InpOneUnit.AccSelected2) < 1000 Then
            j = Len(InpOneUnit.AccSelected2)
            InpOneUnit.AccSelected2 = InpOneUnit.AccSelected2 & New String(vbNullChar, 1000 - j)
        End If

    End Sub

    ''' <summary>
    ''' Returns the piece count for accessory i, decoding the layout that Set_Accessory_Pieces used
    ''' for the current ProgramVersion. An index below 1 or past the end of AccSelected returns 0.
    ''' </summary>
    Public Function Give_Acc_Pieces(ByVal i As Int16) As Integer
        Dim AccH As String
        Dim AccL As String
        Dim p1 As Integer
        Dim prgv As Int16

        If i <= 0 Then
            p1 = 0
        ElseIf i > inp(ActualPos).AccSelected.Length Then
            p1 = 0
        Else
            prgv = Val(InOff.ProgramVersion)
            ' String indexing is zero-based, so i-1 reads the same character that Mid(…, i, 1)
            ' wrote. AccSelected2 is read at the same index, which relies on it being at least as
            ' long as AccSelected; the 1000-character setup keeps it so.
            AccL = inp(ActualPos).AccSelected(i - 1)
            AccH = inp(ActualPos).AccSelected2(i - 1)

            If prgv < 5 Then
                p1 = Val(AccL)
            ElseIf prgv < 9 Then
                p1 = Asc(AccL)
            Else
                ' From version 9 on, the low byte comes from AccSelected and the high byte from
                ' AccSelected2. These local names are swapped compared with Set_Accessory_Pieces,
                ' but the two bytes end up in the same positions.
                p1 = Asc(AccL) + Asc(AccH) * 256
            End If

        End If
        Give_Acc_Pieces = p1
    End Function

    ''' <summary>
    ''' An accessory counts as selected when its decoded piece count is positive. The old "1"
    ''' character format yields 1, so it counts as selected.
    ''' </summary>
    Public Function IsAccSelected(ByRef i As Int16) As Boolean
        Dim Pieces As Integer
        Pieces = Give_Acc_Pieces(i)
        If Pieces > 0 Then
            IsAccSelected = True
        Else
            IsAccSelected = False
        End If
    End Function

    ''' <summary>
    ''' Builds the grid from the rows of the spreadsheet table and gives each accepted row one
    ''' piece. Row r is shown as accessory r+1. Unlike AccessoriesFillData, it records no rejection
    ''' reasons, clears no pieces on rejected rows, does no sorting and does no automatic
    ''' preselection.
    ''' </summary>
    Public Sub OPENXML_FillData_NEW()
        Dim HCVP As Integer = -2
        Dim HMTL As Integer = -1

        Try
            ' This local Esec hides the module field, so the Exec lookups here use the current
            ' position's code without changing the field.
            Dim Esec As Int32
            Dim Size1 As Short
            Dim Size2 As Short


            Dim MaxSize_IN_Table As Int16

            MaxSize_IN_Table = mdIdx
            ' CRSL_ECM turns the model index into a size through ModelSizes_CRSL_ECM before the
            ' size-range test.
            If Utils.IS_CRSL_ECM() Then
                MaxSize_IN_Table = ModelSizes_CRSL_ECM(mdIdx)
            End If
            FanType = inp(ActualPos).FanType

            If Utils.IS_SK() Or Utils.IS_SKECM() Then
                If MaxSize_IN_Table = 0 Then MaxSize_IN_Table = 1
            End If


            AccGridNumOfItems = 0

            Esec = inp(ActualPos).Esecuz

            ' Called before the table is built and before the NEW_ACC_* column names and row
            ' bounds are read below.
            NEW_ACC_XLSX_ACC_SHEET_PARMS()

            ' Each row is an array of cell strings indexed by the _Col_* column positions.
            Dim NEW_ACC_low_case_list()() As String = NEW_ACC_CreateTable(NEW_ACC_XLS_SHEET_NAME)
            Dim SELECT_SW_HEAD = "COMMENT"   'So the name of the column to check about the selection input (field recommended in new system)
            Dim ACC_selection_ok As Boolean = True
            Dim WK_mot As String = ""
            Dim WK_MAG As String = ""
            Dim WK_ALFA_SIGLA As String = ""
            Dim WK_Descr As String = ""
            Dim WK_VERSION As String = ""
            Dim VALVES_FILTER As Object = ""
            Dim TAPPE_ETC As String = ""
            Dim Acc_Price_ As String = ""
            Dim ACC_NUM As Int32 = 0
            Dim NEXT_LINE_MIXING_KIT As Boolean = False
            Dim size_index_lowest As Integer = 0
            Dim size_index_highest As Integer = 0

            Dim idx As Integer = 0
            ' The loop covers LAST_ACC_Index+1 rows, from 0 to END_ROW−START_ROW inclusive.
            Dim LAST_ACC_Index As Object = NEW_ACC_END_ROW - NEW_ACC_START_ROW
            Dim CUSTOMER_SPECIFICS As New List(Of Integer)


            ' For FAIR on SK or SKECM, the size stays the raw mdIdx, the comment-row marker
            ' becomes "COMMENT LINE", and FAIR_SK_ACCESSORY_CODES is copied into
            ' CUSTOMER_SPECIFICS.
            If (Utils.IS_SK Or Utils.IS_SKECM) And Utils.IsUser("FAIR") Then
                SELECT_SW_HEAD = "COMMENT LINE"
                MaxSize_IN_Table = mdIdx

                CUSTOMER_SPECIFICS = WTAB_DATITEC2.FAIR_SK_ACCESSORY_CODES.ToList
            End If

            For acc_row As Int16 = idx To LAST_ACC_Index

                ' This branch is empty, so for FAIR on SK the row checks are skipped.
                ' ACC_selection_ok keeps its initial True, and every row in the range is added.
                If (Utils.IS_SK Or Utils.IS_SKECM) And Utils.IsUser("FAIR") Then

                Else

                    ' Reset for each row so that a rejection on one row does not carry over to the
                    ' next.
                    ACC_selection_ok = True

                    If NEW_ACC_Col_MOTOR <> "" Then
                        WK_mot = Trim(NEW_ACC_low_case_list(acc_row)(_Col_MOTOR))
                        ' A row whose motor cell equals the marker is a comment row and is
                        ' skipped. With Option Compare Text, the match ignores case.
                        If WK_mot = SELECT_SW_HEAD Then
                            ACC_selection_ok = False
                            GoTo NEXT_LINE_Acc_row
                        End If
                    End If

                    WK_MAG = Trim(NEW_ACC_low_case_list(acc_row)(_Col_MAG_CODE_ELLELIA))
                    WK_ALFA_SIGLA = Trim(NEW_ACC_low_case_list(acc_row)(_Col_ALFA_SIGLA_ELLELIA))
                    WK_Descr = Trim(NEW_ACC_low_case_list(acc_row)(_Col_DESCR))
                    Acc_Price_ = Val(NEW_ACC_low_case_list(acc_row)(_Col_Price))


                    ACC_NUM = Val(NEW_ACC_low_case_list(acc_row)(_Col_ACC_NUM))
                    WK_VERSION = NEW_ACC_low_case_list(acc_row)(_Col_VERSION)


                    ' AcsryRecNum takes the row's ACC_NUM value. The grid itself still uses
                    ' acc_row+1 as the record number.
                    AcsryRecNum = ACC_NUM


                    If NEW_ACC_Col_MOTOR <> "" Then WK_mot = Trim(NEW_ACC_low_case_list(acc_row)(_Col_MOTOR))
                    If NEW_ACC_Col_PIPE <> "" Then
                        TAPPE_ETC = Trim(NEW_ACC_low_case_list(acc_row)(_Col_PIPE))
                        ' A pipe cell of "2p" keeps the row for one-coil units only, and "4p" for
                        ' two-coil units only. Any other value puts no limit on the row.
                        If TAPPE_ETC = "2p" And inp(ActualPos).NumOfCoils <> 1 Then
                            ACC_selection_ok = False
                            GoTo NEXT_LINE_Acc_row

                        ElseIf TAPPE_ETC = "4p" And inp(ActualPos).NumOfCoils <> 2 Then
                            ACC_selection_ok = False
                            GoTo NEXT_LINE_Acc_row

                        End If
                    End If

                    If NEW_ACC_Col_SIZE1 = "" Then
                        Size1 = 0
                        Size2 = 0
                    Else
                        ' The size cells must hold numbers. CInt on an empty or non-numeric cell
                        ' raises an exception, and the outer Catch then ends the whole fill.
                        Size1 = CInt(NEW_ACC_low_case_list(acc_row)(_Col_SIZE1))
                        Size2 = CInt(NEW_ACC_low_case_list(acc_row)(_Col_SIZE2))
                    End If

                    If Size2 = 0 Then Size2 = Size1

                    ' This is the same size window as in the catalogue fill. For example, sizes
                    ' 2..4 reject size 5, and a Size1 of 0 accepts every size.
                    If Size1 = 0 Then
                        '160211 it is OK
                    ElseIf MaxSize_IN_Table < 0 Then
                        '(size ALL) if MaxSize_IN_Table was computer for all sizes)
                    ElseIf MaxSize_IN_Table < Size1 Then
                        ACC_selection_ok = False
                        GoTo NEXT_LINE_Acc_row
                    ElseIf MaxSize_IN_Table > Size2 Then
                        ACC_selection_ok = False
                        GoTo NEXT_LINE_Acc_row
                    End If


                    If Utils.IS_CRSL() Or Utils.IS_CRSL_ECM() Then

                        ' On CRSL and CRSL_ECM, motor "S" rows belong to CRSL only and "E" rows to
                        ' CRSL_ECM only. Other motor values fit both series.
                        If WK_mot = "S" And IS_CRSL() = False Then
                            ACC_selection_ok = False
                            GoTo NEXT_LINE_Acc_row

                        ElseIf WK_mot = "E" And IS_CRSL_ECM() = False Then
                            ACC_selection_ok = False
                            GoTo NEXT_LINE_Acc_row

                        End If

                    ElseIf Utils.IS_SKJECM() Then

                        Dim sk_mb_ok As Boolean
                        Dim sk_resel_ok As Boolean
                        sk_mb_ok = inp(ActualPos).SK_Version_MB > 0
                        sk_resel_ok = inp(ActualPos).SK_Version_Eectric_Res > 0
                        ' These are exact comparisons against the whole version cell, not
                        ' substring searches. "NoElecRes-" rejects units with an electric heater,
                        ' "IR0" rejects units with the MB board, and "IR" requires it.
                        If WK_VERSION = "NoElecRes-" Then
                            If sk_resel_ok Then
                                ACC_selection_ok = False
                                GoTo NEXT_LINE_Acc_row
                            End If
                        End If
                        If WK_VERSION = "IR0" Then
                            If sk_mb_ok Then
                                ACC_selection_ok = False
                                GoTo NEXT_LINE_Acc_row

                            End If

                        ElseIf WK_VERSION = "IR" Then
                            If Not sk_mb_ok Then
                                ACC_selection_ok = False
                                GoTo NEXT_LINE_Acc_row
                            End If

                        End If


                    ElseIf Utils.IS_CFR() OrElse Utils.IS_CFF_ECM() Then
                        'special care has to be taken for close/open valves
                        'the version codes in the table end with a dash

                        If WK_mot = "S" And IS_CFR() = False Then
                            ACC_selection_ok = False
                            GoTo NEXT_LINE_Acc_row

                        ElseIf WK_mot = "E" And IS_CFF_ECM() = False Then
                            ACC_selection_ok = False
                            GoTo NEXT_LINE_Acc_row

                        End If

                        Dim vvvv As String

                        ' "IV-IO" is mapped to "IVIO" so that the search string is "IVIO-".
                        ' String.Contains is case-sensitive, unlike the = comparisons in this
                        ' module.
                        vvvv = Exec(Esec).CFR_Code
                        If vvvv = "IV-IO" Then vvvv = "IVIO"
                        If WK_VERSION.Contains(vvvv & "-") = False Then
                            ACC_selection_ok = False
                            GoTo NEXT_LINE_Acc_row

                        End If
                    End If

                    If IsUser("GARREREL") Then

                        ' Same GARREREL rule as the file-based fill: a non-empty part code with a
                        ' non-zero price in SorteList_PRICES.
                        Select Case WK_MAG
                            ' An empty or "-" part code cannot have a price, so the row is
                            ' rejected straight away.
                            Case "", "-"
                                ACC_selection_ok = False
                                GoTo NEXT_LINE_Acc_row
                            Case Else
                                Dim s As String = ""

                                If WTAB_DATITEC2.SorteList_PRICES.ContainsKey(WK_MAG) Then
                                    s = WTAB_DATITEC2.SorteList_PRICES(WK_MAG)
                                End If

                                If Val(s) = 0 Then
                                    ACC_selection_ok = False
                                    GoTo NEXT_LINE_Acc_row

                                End If
                        End Select

                    End If

                End If

NEXT_LINE_Acc_row:
                ' Each accepted row is appended to the grid and given one piece. The row is not
                ' checked against the 300-entry bound of the grid arrays.
                If ACC_selection_ok Then

                    AccGridNumOfItems += 1
                    ' Row indices start at 0, so the +1 gives 1-based accessory numbers that match
                    ' Mid positions in AccSelected.
                    AcsoryRecno(AccGridNumOfItems) = acc_row + 1
                    AcsorySIGLA(AccGridNumOfItems) = WK_ALFA_SIGLA
                    Call Set_Accessory_Pieces(acc_row + 1, 1)
                Else
                End If

            Next

EXIT_Next_line_Acc_row:

            idx = 0

        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 53
            DoMsgBox(ex.ToString, 30000)
        End Try

    End Sub

    ''' <summary>
    ''' True for the series whose accessories come from ellelia.xlsx (OPENXML_FillData_NEW), the
    ''' ones MainProg.ASKACSORIES shows with AccGrid_NEW.
    ''' </summary>
    Public Function IS_NEW_ACC() As Boolean
        ' The FAIR user switches only SK and SKECM to the spreadsheet fill. The other series
        ' listed here use it for every user.
        Return IS_CRSL() Or IS_CRSL_ECM() Or IS_MTL_ECM() Or IS_CFR() Or IS_CFF_ECM() Or IS_SKJECM() Or ((IS_SK() Or IS_SKECM()) And IsUser("FAIR"))
    End Function

End Module
