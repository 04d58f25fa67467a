Option Compare Text

Imports DocumentFormat.OpenXml
Imports SpreadsheetLight
Imports System.Data.OleDb
Imports Microsoft

Module WTAB_PERS2
        ''' <summary>
        ''' Row cursor shared by all routines and helpers. The loops advance it by exactly one row
        ''' per record, so an extra or missing row in the sheet shifts every following block.
        ''' </summary>
        Private RowPos As Short
        Private XLS_tb()() As String 'sheet
        Private ls As String
        ''' <summary>
        ''' Suffix appended to every name in the first ReadModels block; it is empty except for the
        ''' one user code that sets it to a single space.
        ''' </summary>
        Private u1 As String
        ''' <summary>
        ''' Holds the user's column index, plus 3 after the offset in ReadPersonalizes. It is kept
        ''' between calls so ReadModels reads the same column.
        ''' </summary>
        Private User_Column As Short
        Private i As Short

    ''' <summary>
    ''' Reads the fixed header rows, then finds the personalisation section and fills the permission
    ''' flags. On return RowPos points at the first of the 25 model rows that ReadModels expects.
    ''' </summary>
    Public Sub ReadPersonalizes()

        'Personalizes
        XLS_tb = WORK_BOOK(11)
        ' Header rows start at index 1. Rows 1–8 each give a price factor in column 2 and a
        ' currency name in column 1, so after the loop RowPos is 9.
        RowPos = 1

        For i = 0 To 7
            PriceFactorVals(i) = ValFromField(2)
            CurrencyNames(i) = StringFromField(1)
            RowPos += 1
        Next i

        ' 9 + 6 = 15, so the database version always comes from column 1 of row 15.
        RowPos += 6
        DataBaseVersion = StringFromField(1)

        CreateLangFile()

        'Titolo
        RowPos = 1
        ls = ""
        Do
            ls = Left(StringFromField(0), 2)
            If ls = "/*" Then Exit Do
            RowPos += 1
        Loop

        If ls <> "/*" Then
            FANCOIL_SELECTION_ERROR_CODE = 51
            Exit Sub
        End If
        ' Steps past the marker row and the row after it, to the first personalisation row.
        RowPos += 2

        'Lettura personalizzazioni
        u1 = ""
        ' Each IsUser test runs on its own, so when several codes match, the last matching line
        ' wins. When none matches, User_Column keeps its previous value, which is zero on the
        ' first call.
        If IsUser("CLIMAVEN") Then User_Column = 20
        If IsUser("SABIANA") Then User_Column = 0
        If IsUser("ROVER") Then User_Column = 1
        If IsUser("JALRAREL") Then
            ' For this user code, a second user value picks index 19 instead of 2.
            If PROG_USER2 = "HITACHI" Then
                User_Column = 19
            Else
                User_Column = 2
            End If
        End If

        If IsUser("ROCA") Then User_Column = 3
        If IsUser("OEM") Then User_Column = 4
        If IsUser("ALARKO") Then User_Column = 17
        If IsUser("CARRIER") Then User_Column = 18
        If IsUser("HIDRIA") Then User_Column = 12
        If IsUser("AIRWELL") Then User_Column = 13
        If IsUser("FLAKT") Then User_Column = 5
        If IsUser("FAIR") Then
            User_Column = 6
            ' A single space in u1 makes this user's model names in ReadModels end with a space.
            u1 = " "
        End If
        If IsUser("MELREMEX") Then User_Column = 7
        If IsUser("LENNOX") Then User_Column = 8
        If IsUser("GARRINIX") Then User_Column = 9
        If IsUser("MTA") Then User_Column = 10
        If IsUser("KAMPMANN") Then User_Column = 11
        If IsUser("RHOSS") Then User_Column = 14
        If IsUser("HOVAL") Then User_Column = 15
        If IsUser("ARBONIA") Then User_Column = 16

        ' The first three sheet columns hold shared data (the marker in column 0, names in column
        ' 1, numbers in column 2), so index n maps to column n+3; for example, index 5 reads
        ' column 8.
        User_Column += 3

        For i = 1 To 25
            ' There is one row per fan type 1–25. The DLL flag must be read first, because
            ' PersPermittedDLL leaves RowPos alone while PersPermitted reads the same row and then
            ' advances. A cell such as "yd" sets both flags.
            PermittedFantypesDLL(i) = PersPermittedDLL(User_Column)
            PermittedFantypes(i) = PersPermitted(User_Column)
        Next i

        ' In this build only fan types 15–18 stay permitted, and the DLL flags read above are left
        ' untouched.
        If ATLAS_PROGRAM_VERSION Then
            For i = 1 To 25
                PermittedFantypes(i) = False
            Next
            PermittedFantypes(15) = True
            PermittedFantypes(16) = True
            PermittedFantypes(17) = True
            PermittedFantypes(18) = True
        End If

        ' The row after the 25 fan-type rows holds the language permission. This read also
        ' advances RowPos to the first model row.
        PermittedLingua = PersPermitted(User_Column)

    End Sub

    ''' <summary>
    ''' Continues from the RowPos and User_Column left by ReadPersonalizes and fills
    ''' FC(n).SZ(size).Nam(variant) block by block. Each read row gives a name from the user column,
    ''' and column 2 is checked against the expected size. A mismatch sets
    ''' FANCOIL_SELECTION_ERROR_CODE to 51 and shows a message, but reading goes on.
    ''' </summary>
    Public Sub ReadModels()

        'Modelli
        'NON TOCCARE FAN == 24, FAN == 23

        For i = 1 To 25
            ' Rows map to FC(1) through FC(25) in order, and the trimmed name gets u1 appended.
            ls = Trim(StringFromField(User_Column))
            FC(i).Model = ls & u1
            RowPos += 1
        Next i

        'Skj CDR
        RowPos += 1
        ' Two rows are skipped between the model list and the first coil block.
        RowPos += 1

        Dim ss As Short
        Dim c1 As Short = 1
        Dim pap, c2 As Short
        Dim fcNum As Integer
        Dim im As Integer()

        ' 4 variants × 7 sizes = 28 rows. FC(3) names are built, not read: size 3 gives "3", "30"
        ' for ROCA, or "-03-2" for GARRINIX.
        For c1 = 1 To 4
            For pap = 1 To 7
                ls = Trim(StringFromField(User_Column))
                FC(2).SZ(pap).Nam(c1) = ls

                ls = Format(pap, "0")
                If IsUser("ROCA") Then ls &= "0"
                If IsUser("GARRINIX") Then ls = "-0" & ls & "-2"
                FC(3).SZ(pap).Nam(c1) = ls

                ss = -1
                ' Val parses the leading number of the cell, and the result is converted to Short,
                ' so "3" and "3.0" both match size 3. An empty or non-numeric cell gives 0 and
                ' fails the check.
                ss = Val(StringFromField(2))

                ' One user code skips the size check here and in several blocks below, but its
                ' names are still read.
                If IsUser("MELREMEX") = False Then
                    If ss <> pap Then
                        FANCOIL_SELECTION_ERROR_CODE = 51
                        DoMsgBox("ERR.COILS CRT", 30000)
                    End If
                End If

                RowPos += 1
            Next pap

        Next c1

        'Skj  ##############################################################

        RowPos += 1
        ' Three groups of seven rows fill five variants: group 1 fills variant 1, group 2 fills
        ' variants 2 and 3, and group 3 fills variants 4 and 5. A c2 of 0 means no copy.
        For i = 1 To 3
            If i = 1 Then c1 = 1
            If i = 1 Then c2 = 0
            If i = 2 Then c1 = 2
            If i = 2 Then c2 = 3
            If i = 3 Then c1 = 4
            If i = 3 Then c2 = 5

            ' Sizes here run from 0 to 6, so column 2 must hold 0 on the first row of each group,
            ' unlike the other blocks, which start at 1.
            For pap = 0 To 6

                ls = Trim(StringFromField(User_Column))
                FC(5).SZ(pap).Nam(c1) = ls
                If c2 > 0 Then FC(5).SZ(pap).Nam(c2) = ls

                ss = -1
                ss = Val(StringFromField(2))

                If ss <> pap Then
                    FANCOIL_SELECTION_ERROR_CODE = 51
                    DoMsgBox("ERR.COILS SK", 30000)
                End If

                RowPos += 1
            Next pap
        Next i

        'Skj-ECM
        For i = 1 To 2
            ' Same pairing with two groups of five sizes: variant 1 alone, then variants 2 and 3
            ' together, 10 rows in all.
            If i = 1 Then c1 = 1
            If i = 1 Then c2 = 0
            If i = 2 Then c1 = 2
            If i = 2 Then c2 = 3

            For pap = 1 To 5
                ls = Trim(StringFromField(User_Column))
                FC(13).SZ(pap).Nam(c1) = ls
                If c2 > 0 Then FC(13).SZ(pap).Nam(c2) = ls

                ss = -1
                ss = Val(StringFromField(2))

                If ss <> pap Then
                    FANCOIL_SELECTION_ERROR_CODE = 51
                    DoMsgBox("ERR.COILS SK-ECM", 30000)
                End If

                RowPos += 1

            Next pap
        Next i

        'Crc ###############################################################

        RowPos += 1

        ' After one spacer row, 6 × 5 = 30 rows are skipped without reading, then one more spacer
        ' row follows.
        For c1 = 1 To 6

            For pap = 1 To 5
                RowPos += 1
            Next pap
        Next c1

        RowPos += 1
        ' Five variants of nine sizes, 45 rows in all, for FC(1).
        For c1 = 1 To 5

            For pap = 1 To 9

                ls = Trim(StringFromField(User_Column))
                FC(1).SZ(pap).Nam(c1) = ls

                ss = -1
                ss = Val(StringFromField(2))

                If IsUser("MELREMEX") = False Then
                    If ss <> pap Then
                        FANCOIL_SELECTION_ERROR_CODE = 51
                        DoMsgBox("ERR.COILS CRC", 30000)
                    End If
                End If

                RowPos += 1
            Next pap
        Next c1

        ' CRS ##############################################################

        For c1 = 1 To 5

            For pap = 1 To 4

                ls = Trim(StringFromField(User_Column))
                FC(4).SZ(pap).Nam(c1) = ls
                ' FC(4) and FC(9) receive identical names from the same 20 rows.
                FC(9).SZ(pap).Nam(c1) = ls

                ss = -1
                ss = Val(StringFromField(2))

                If IsUser("MELREMEX") = False Then
                    If ss <> pap Then
                        FANCOIL_SELECTION_ERROR_CODE = 51
                        DoMsgBox("ERR.COILS CRS", 30000)
                    End If
                End If

                RowPos += 1
            Next pap
        Next c1

        'ccn
        For c1 = 1 To 5

            ' The row count depends on NumModel(6), and FC(6) and FC(11) share these names.
            For pap = 1 To NumModel(6)

                ls = Trim(StringFromField(User_Column))
                FC(6).SZ(pap).Nam(c1) = ls
                FC(11).SZ(pap).Nam(c1) = ls

                ss = -1
                ss = Val(StringFromField(2))

                If IsUser("MELREMEX") = False Then
                    If ss <> pap Then
                        FANCOIL_SELECTION_ERROR_CODE = 51
                        DoMsgBox("ERR.COILS CCN", 30000)
                    End If
                End If

                RowPos += 1

            Next pap
        Next c1

        'CRT
        For c1 = 1 To 4
            For pap = 1 To 7
                ls = Trim(StringFromField(User_Column))
                FC(8).SZ(pap).Nam(c1) = ls

                ls = Format(pap, "0")
                If IsUser("ROCA") Then ls &= "0"

                ss = -1
                ss = Val(StringFromField(2))

                If IsUser("MELREMEX") = False Then
                    If ss <> pap Then
                        FANCOIL_SELECTION_ERROR_CODE = 51
                        DoMsgBox("ERR.COILS CRT-ECM", 30000)
                    End If
                End If

                RowPos += 1
            Next pap
        Next c1

        'CRC
        For c1 = 1 To 5
            ' FC(10) takes 45 rows, and its size check applies to every user.
            For pap = 1 To 9

                ls = Trim(StringFromField(User_Column))
                FC(10).SZ(pap).Nam(c1) = ls

                ss = -1
                ss = Val(StringFromField(2))

                If ss <> pap Then
                    FANCOIL_SELECTION_ERROR_CODE = 51
                    DoMsgBox("ERR.COILS CRC-ECM", 30000)
                End If

                RowPos += 1
            Next pap
        Next c1

        'MTO
        RowPos += 1
        ' After a spacer row come six variants of NumModel(12) sizes each.
        For c1 = 1 To 6

            For pap = 1 To NumModel(12)

                ls = Trim(StringFromField(User_Column))
                FC(12).SZ(pap).Nam(c1) = ls

                ss = -1
                ss = Val(StringFromField(2))

                If ss <> pap Then
                    FANCOIL_SELECTION_ERROR_CODE = 51
                    DoMsgBox("ERR.COILS MTO", 30000)
                End If

                RowPos += 1

            Next pap
        Next c1

        'cvp
        c1 = 1
        ' Only variant 1 is filled, and FC(7) and FC(14) share it.
        For pap = 1 To NumModel(7)

            ls = Trim(StringFromField(User_Column))
            FC(7).SZ(pap).Nam(c1) = ls
            FC(14).SZ(pap).Nam(c1) = ls

            ss = -1
            ss = Val(StringFromField(2))

            If ss <> pap Then
                FANCOIL_SELECTION_ERROR_CODE = 51
                DoMsgBox("ERR.COILS CVP", 30000)
            End If

            RowPos += 1
        Next pap

        'Drr
        For c1 = 1 To 3
            For pap = 1 To NumModel(15)

                ' No rows are read here and RowPos does not move. The name is the size followed by
                ' the variant, so size 2, variant 3 gives "23".
                FC(15).SZ(pap).Nam(c1) = pap & c1
            Next pap
        Next c1

        'Dkr
        For c1 = 1 To 3

            For pap = 1 To NumModel(16)

                FC(16).SZ(pap).Nam(c1) = pap & c1
            Next pap
        Next c1

        ' DKS/DKDW .. manca col DKDW
        For c1 = 1 To 3
            Dim rr1(), rr2() As Integer
            rr1 = New Integer() {0, 2, 4, 6, 9}
            rr2 = New Integer() {0, 2, 3, 4, 0, 0, 0}

            For pap = 1 To NumModel(17)

                ' rr1 maps size and rr2 maps variant, so size 3, variant 2 gives rr1(3) & rr2(2) =
                ' "63". rr1 has indices up to 4, so NumModel(17) must not exceed 4.
                FC(17).SZ(pap).Nam(c1) = rr1(pap) & rr2(c1)
            Next pap
        Next c1

        'DKQ DKHW
        For c1 = 1 To 3
            Dim rr1(), rr2() As Integer
            rr1 = New Integer() {0, 2, 4, 6}
            rr2 = New Integer() {0, 2, 3, 4, 0, 0, 0}

            For pap = 1 To NumModel(18)

                ' Here rr1 stops at index 3, so NumModel(18) must not exceed 3; size 2, variant 1
                ' gives "42".
                FC(18).SZ(pap).Nam(c1) = rr1(pap) & rr2(c1)
            Next pap
        Next c1

        'CFR ECM
        c1 = 1
        ' FC(19) and FC(20) share variant 1, read from NumModel(19) rows.
        For pap = 1 To NumModel(19)

            ls = Trim(StringFromField(User_Column))
            FC(19).SZ(pap).Nam(c1) = ls
            FC(20).SZ(pap).Nam(c1) = ls

            ss = -1
            ss = Val(StringFromField(2))

            If ss <> pap Then
                FANCOIL_SELECTION_ERROR_CODE = 51
                DoMsgBox("ERR.COILS CFR_ECM", 30000)
            End If

            RowPos += 1
        Next pap

        c1 = 1
        fcNum = 21
        ' FC(21) fills variant 1 only, and a spacer row follows.
        For pap = 1 To NumModel(fcNum)

            ls = Trim(StringFromField(User_Column))
            FC(fcNum).SZ(pap).Nam(c1) = ls

            ss = -1
            ss = Val(StringFromField(2))

            If ss <> pap Then
                FANCOIL_SELECTION_ERROR_CODE = 51
                DoMsgBox("ERR.COILS CRR_ECM", 30000)
            End If

            RowPos += 1
        Next pap

        RowPos += 1

        ' SK01 ECM  DKRT
        fcNum = 22
        ' Same two-group pairing as before: variant 1, then variants 2 and 3 from one set of rows.
        For i = 1 To 2
            If i = 1 Then c1 = 1
            If i = 1 Then c2 = 0
            If i = 2 Then c1 = 2
            If i = 2 Then c2 = 3

            For pap = 1 To NumModel(fcNum)
                ls = Trim(StringFromField(User_Column))
                FC(fcNum).SZ(pap).Nam(c1) = ls
                If c2 > 0 Then FC(fcNum).SZ(pap).Nam(c2) = ls

                ss = -1
                ss = Val(StringFromField(2))

                If ss <> pap Then
                    FANCOIL_SELECTION_ERROR_CODE = 51
                    DoMsgBox("ERR.COILS SKJ-ECM", 30000)
                End If

                RowPos += 1
            Next pap
        Next i

        'CRS   SKJ
        For c1 = 1 To 5

            For pap = 1 To NumModel(23)

                ls = Trim(StringFromField(User_Column))
                FC(23).SZ(pap).Nam(c1) = ls

                ss = -1
                ss = Val(StringFromField(2))

                If IsUser("MELREMEX") = False Then
                    If ss <> pap Then
                        FANCOIL_SELECTION_ERROR_CODE = 51
                        DoMsgBox("ERR.COILS CRSL", 30000)
                    End If
                End If

                RowPos += 1
            Next pap
        Next c1

        RowPos += 1

        'CRE SKL
        For c1 = 1 To 5

            ' Five variants of NumModel(24) rows each fill FC(24).
            For pap = 1 To NumModel(24)

                ls = Trim(StringFromField(User_Column))
                FC(24).SZ(pap).Nam(c1) = ls

                ss = -1
                ss = Val(StringFromField(2))

                RowPos += 1
            Next pap
        Next c1

        'MTL
        im = New Integer() {0, 1, 2, 3, 4, 5, 6}
        Dim idx As Short
        For idx = 1 To 6
            ' im maps idx 1–6 to the same numbers, so variants 1 to 6 of FC(25) are filled in
            ' order.
            c1 = im(idx)

            For pap = 1 To NumModel(25)

                ls = Trim(StringFromField(User_Column))
                FC(25).SZ(pap).Nam(c1) = ls

                ss = -1
                ss = Val(StringFromField(2))

                If ss <> pap Then
                    FANCOIL_SELECTION_ERROR_CODE = 51
                    DoMsgBox("ERR.COILS MTL_ECM", 30000)
                End If

                RowPos += 1
            Next pap
        Next idx

    End Sub

    Private Function StringFromField(ByVal FieldIndex As Short) As String
        ' Returns the cell at column FieldIndex of the current row without moving RowPos, so the
        ' row must have at least FieldIndex + 1 cells.
        StringFromField = XLS_tb(RowPos)(FieldIndex)
    End Function

    Private Function PersPermitted(ByRef k As Short) As Boolean
        PersPermitted = False

        ' UCase is needed because String.Contains compares ordinally and ignores Option Compare
        ' Text; "y" or "yes" both give True. The function then consumes the row by advancing
        ' RowPos.
        Dim ss As String = UCase(Trim(StringFromField(k)))
        If ss.Contains("Y") Then PersPermitted = True

        RowPos += 1
    End Function

    Private Function PersPermittedDLL(ByRef k As Short) As Boolean
        ' Same kind of test for a D, but RowPos is left where it is, so the caller can read the
        ' same row again.
        Dim ss As String = UCase(Trim(StringFromField(k)))
        If ss.Contains("D") Then Return True Else Return False
    End Function

    Private Function ValFromField(FieldIndex As Short) As Double
        ' Val reads the leading numeric part of the cell, so empty or non-numeric text gives 0;
        ' RowPos is not moved.
        ValFromField = Val(XLS_tb(RowPos)(FieldIndex))
    End Function


End Module
