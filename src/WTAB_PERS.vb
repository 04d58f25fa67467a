Option Compare Text
Module WTAB_PERS
    ''' <summary>
    ''' Shared row cursor into XLS_tb for every helper below; each block must advance it by exactly
    ''' the number of rows it covers, or all later reads shift.
    ''' </summary>
    Dim RowPos As Short
    Dim XLS_tb As DataTable
    Dim test As String
    ''' <summary>
    ''' User slot at first, then the sheet column that holds this user's names and flags once 3 has
    ''' been added.
    ''' </summary>
    Dim testuser_IdModello As Short
    Dim ctemp_flag As String
    ''' <summary>
    ''' Module-level loop counter shared by both subs.
    ''' </summary>
    Dim i As Short
    Public Sub ReadPersonalizes()
        XLS_tb = XLS_CreateTable("Generale", "", "")
        RowPos = 0
        ' Rows 0 to 7: column 1 gives the currency name and column 2 the price factor.
        For i = 0 To 7
            PriceFactorVals(i) = ValFromField(2)
            CurrencyNames(i) = StringFromField(1)
            RowPos = RowPos + 1
        Next
        ' The loop leaves RowPos at 8, so the database version is read from row 14.
        RowPos = RowPos + 6
        DataBaseVersion = StringFromField(1)
        CreateLangFile()
        RowPos = 0
        test = ""
        While RowPos <= XLS_tb.Rows.Count - 1
            test = Microsoft.VisualBasic.Left(StringFromField(0), 2)
            If test = "/*" Then Exit While
            RowPos = RowPos + 1
        End While
        ' With no marker, error 51 is set and the sub returns without choosing a user column or
        ' reading any flags.
        If test <> "/*" Then
            FANCOIL_SELECTION_ERROR_CODE = 51
            Exit Sub
        End If
        ' Skips the marker row and the row after it, where the permission rows begin.
        RowPos = RowPos + 2
        ctemp_flag = ""
        ' The checks are independent, so if several match the last one wins; if none matches,
        ' testuser_IdModello keeps whatever value it already had.
        If IsUser("GARREREL") Then testuser_IdModello = 0
        If IsUser("ROVER") Then testuser_IdModello = 1
        If IsUser("JALRAREL") Then testuser_IdModello = 2
        If IsUser("RENSANEX") Then testuser_IdModello = 3
        If IsUser("OEM") Then testuser_IdModello = 4
        If IsUser("RENSALIO") Then testuser_IdModello = 17
        If IsUser("CYBETEC") Then testuser_IdModello = 12
        If IsUser("ZENVORO") Then testuser_IdModello = 13
        If IsUser("QUAVEVEL") Then testuser_IdModello = 5
        ' In a single-line If both statements after Then are conditional, so the blank suffix is
        ' set only for this user.
        If IsUser("FAIR") Then testuser_IdModello = 6 : ctemp_flag = " "
        If IsUser("MELREMEX") Then testuser_IdModello = 7
        If IsUser("SYTANIX") Then testuser_IdModello = 8
        If IsUser("GARRINIX") Then testuser_IdModello = 9
        If IsUser("CYRODOR") Then testuser_IdModello = 10
        If IsUser("WELNOTIA") Then testuser_IdModello = 11
        If IsUser("ZENROBEX") Then testuser_IdModello = 14
        If IsUser("MILAZO") Then testuser_IdModello = 15
        If IsUser("SYROTOR") Then testuser_IdModello = 16
        ' Slots start at sheet column 3, so slot 17 reads from column 20 and slot 0 from column 3.
        testuser_IdModello = testuser_IdModello + 3
        ' PersPermitted advances RowPos on each call, so this reads 18 consecutive rows, one per
        ' fan type.
        For i = 1 To 18
            PermittedFantypes(i) = PersPermitted(testuser_IdModello)
        Next i
        ' The override runs after the 18 rows are consumed, so the cursor stays aligned for the
        ' flags that follow.
        If ATLAS_PROGRAM_VERSION = True Then
            For i = 1 To 18
                PermittedFantypes(i) = False
            Next i
            PermittedFantypes(15) = True
            PermittedFantypes(16) = True
            PermittedFantypes(17) = True
            PermittedFantypes(18) = True
        End If
        ' Three more consecutive rows, for language, background and filter.
        PermittedLingua = PersPermitted(testuser_IdModello)
        PermittedSfondo = PersPermitted(testuser_IdModello)
        PermittedFiltro = PersPermitted(testuser_IdModello)
    End Sub
    ''' <summary>
    ''' Reads 18 model names and then the size names per family and phase. Each read row's column 2
    ''' must equal the expected size index; on a mismatch it sets error 51 and shows a message, but
    ''' reading continues.
    ''' </summary>
    Public Sub ReadModels()
        Dim iModello As Int16
        Dim iScaldamento As Int16
        Dim iPh As Int16
        Dim testUU As Int16
        Dim ErrMsg As String
        Dim NumModelli As Short
        For i = 1 To 18
            test = Trim(StringFromField(testuser_IdModello))
            FC(i).Model = test + ctemp_flag
            RowPos = RowPos + 1
        Next
        ' Skips two rows between the model list and the first size table.
        RowPos = RowPos + 1
        RowPos = RowPos + 1
        For iPh = 1 To 4
            For iScaldamento = 1 To 7
                test = Trim(StringFromField(testuser_IdModello))
                FC(2).SZ(iScaldamento).Nam(iPh) = test 'modello GRF
                ' GR names come from the size number rather than the sheet. For size 3, RENSANEX
                ' gives "30" and GARRINIX gives "-03-2".
                test = Format$(iScaldamento, "0")
                If IsUser("RENSANEX") Then test = test + "0"
                If IsUser("GARRINIX") Then test = "-0" & test & "-2"
                FC(3).SZ(iScaldamento).Nam(iPh) = test 'modello GR
                testUU = -1
                ' Val of an empty or non-numeric cell gives 0, so a blank column 2 fails this
                ' check.
                testUU = Val(StringFromField(2))
                ' One user is exempt from the index check in this block and in some of the blocks
                ' below.
                If (Not IsUser("MELREMEX")) AndAlso (testUU <> iScaldamento) Then
                    FANCOIL_SELECTION_ERROR_CODE = 51
                    ErrMsg = ("ERR.COILS CRT")
                    DoMsgBox(ErrMsg, 30000)
                End If
                RowPos = RowPos + 1
            Next
        Next
        RowPos = RowPos + 1
        ' Three groups of 7 rows: group 1 fills phase 1, group 2 fills phases 2 and 3, and group 3
        ' fills phases 4 and 5 with the same name.
        For i = 1 To 3
            If i = 1 Then iPh = 1
            If i = 1 Then iModello = 0
            If i = 2 Then iPh = 2
            If i = 2 Then iModello = 3
            If i = 3 Then iPh = 4
            If i = 3 Then iModello = 5
            ' Sizes here start at 0, so a blank column 2 passes the check for size 0.
            For iScaldamento = 0 To 6
                test = Trim(StringFromField(testuser_IdModello))
                FC(5).SZ(iScaldamento).Nam(iPh) = test 'modello M
                If iModello > 0 Then FC(5).SZ(iScaldamento).Nam(iModello) = test
                testUU = -1
                testUU = Val(StringFromField(2))
                If testUU <> iScaldamento Then
                    FANCOIL_SELECTION_ERROR_CODE = 51
                    ErrMsg = ("ERR.COILS SK")
                    DoMsgBox(ErrMsg, 30000)
                End If
                RowPos = RowPos + 1
            Next
        Next
        ' Two groups of 5 rows: group 1 fills phase 1 and group 2 fills phases 2 and 3.
        For i = 1 To 2
            If i = 1 Then iPh = 1
            If i = 1 Then iModello = 0
            If i = 2 Then iPh = 2
            If i = 2 Then iModello = 3
            For iScaldamento = 1 To 5
                test = Trim(StringFromField(testuser_IdModello))
                FC(13).SZ(iScaldamento).Nam(iPh) = test 'modello M-ECM
                If iModello > 0 Then FC(13).SZ(iScaldamento).Nam(iModello) = test
                testUU = -1
                testUU = Val(StringFromField(2))
                If testUU <> iScaldamento Then
                    FANCOIL_SELECTION_ERROR_CODE = 51
                    ErrMsg = ("ERR.COILS SK-ECM")
                    DoMsgBox(ErrMsg, 30000)
                End If
                RowPos = RowPos + 1
            Next
        Next
        RowPos = RowPos + 1
        ' After one separator row, 30 rows (6 phases × 5 sizes) are skipped without being read.
        For iPh = 1 To 6
            For iScaldamento = 1 To 5
                RowPos = RowPos + 1 'vuoto (modello GRC)
            Next
        Next
        RowPos = RowPos + 1
        ' 5 phases × 9 sizes = 45 rows.
        For iPh = 1 To 5
            For iScaldamento = 1 To 9
                test = Trim(StringFromField(testuser_IdModello))
                FC(1).SZ(iScaldamento).Nam(iPh) = test 'modello GPC
                testUU = -1
                testUU = Val(StringFromField(2))
                If (Not IsUser("MELREMEX")) AndAlso (testUU <> iScaldamento) Then
                    FANCOIL_SELECTION_ERROR_CODE = 51
                    ErrMsg = ("ERR.COILS CRC")
                    DoMsgBox(ErrMsg, 30000)
                End If
                RowPos = RowPos + 1
            Next
        Next
        For iPh = 1 To 5
            For iScaldamento = 1 To 4
                test = Trim(StringFromField(testuser_IdModello))
                ' The 20 rows (5 × 4) supply names for two families at once.
                FC(4).SZ(iScaldamento).Nam(iPh) = test 'modello GT
                FC(9).SZ(iScaldamento).Nam(iPh) = test 'modello GT
                testUU = -1
                testUU = Val(StringFromField(2))
                If (Not IsUser("MELREMEX")) AndAlso (testUU <> iScaldamento) Then
                    FANCOIL_SELECTION_ERROR_CODE = 51
                    ErrMsg = ("ERR.COILS CRS")
                    DoMsgBox(ErrMsg, 30000)
                End If
                RowPos = RowPos + 1
            Next
        Next
        For iPh = 1 To 5
            ' The row count per phase comes from NumModel(6), so the sheet must hold exactly that
            ' many rows for each of the 5 phases.
            NumModelli = NumModel(6)
            For iScaldamento = 1 To NumModelli
                test = Trim(StringFromField(testuser_IdModello))
                FC(6).SZ(iScaldamento).Nam(iPh) = test 'modello CCN
                FC(11).SZ(iScaldamento).Nam(iPh) = test 'modello CCN
                testUU = -1
                testUU = Val(StringFromField(2))
                If (Not IsUser("MELREMEX")) AndAlso (testUU <> iScaldamento) Then
                    FANCOIL_SELECTION_ERROR_CODE = 51
                    ErrMsg = ("ERR.COILS CCN")
                    DoMsgBox(ErrMsg, 30000)
                End If
                RowPos = RowPos + 1
            Next
        Next
        For iPh = 1 To 4
            For iScaldamento = 1 To 7
                test = Trim(StringFromField(testuser_IdModello))
                FC(8).SZ(iScaldamento).Nam(iPh) = test 'modello GRT-ECM
                test = Format$(iScaldamento, "0")
                If IsUser("RENSANEX") Then test = test + "0"
                testUU = -1
                testUU = Val(StringFromField(2))
                If (Not IsUser("MELREMEX")) AndAlso (testUU <> iScaldamento) Then
                    FANCOIL_SELECTION_ERROR_CODE = 51
                    ErrMsg = ("ERR.COILS CRT-ECM")
                    DoMsgBox(ErrMsg, 30000)
                End If
                RowPos = RowPos + 1
            Next
        Next
        For iPh = 1 To 5
            For iScaldamento = 1 To 9
                test = Trim(StringFromField(testuser_IdModello))
                FC(10).SZ(iScaldamento).Nam(iPh) = test 'modello GRC-ECM
                testUU = -1
                testUU = Val(StringFromField(2))
                If testUU <> iScaldamento Then
                    FANCOIL_SELECTION_ERROR_CODE = 51
                    ErrMsg = ("ERR.COILS CRC-ECM")
                    DoMsgBox(ErrMsg, 30000)
                End If
                RowPos = RowPos + 1
            Next
        Next
        RowPos = RowPos + 1
        For iPh = 1 To 6
            ' After one separator row, 6 phases × NumModel(12) rows.
            NumModelli = NumModel(12)
            For iScaldamento = 1 To NumModelli
                test = Trim(StringFromField(testuser_IdModello))
                FC(12).SZ(iScaldamento).Nam(iPh) = test 'modello MTO
                testUU = -1
                testUU = Val(StringFromField(2))
                If testUU <> iScaldamento Then
                    FANCOIL_SELECTION_ERROR_CODE = 51
                    ErrMsg = ("ERR.COILS MTO")
                    DoMsgBox(ErrMsg, 30000)
                End If
                RowPos = RowPos + 1
            Next
        Next
        ' A single phase only; each name is shared by families 7 and 14.
        iPh = 1
        NumModelli = NumModel(7)
        For iScaldamento = 1 To NumModelli
            test = Trim(StringFromField(testuser_IdModello))
            FC(7).SZ(iScaldamento).Nam(iPh) = test 'modelli CVP
            FC(14).SZ(iScaldamento).Nam(iPh) = test 'modellli (EC) CVP
            testUU = -1
            testUU = Val(StringFromField(2))
            If testUU <> iScaldamento Then
                FANCOIL_SELECTION_ERROR_CODE = 51
                ErrMsg = ("ERR.COILS CVP")
                DoMsgBox(ErrMsg, 30000)
            End If
            RowPos = RowPos + 1
        Next
        ' No sheet reads from here on: the name is the size digit followed by the phase digit, so
        ' size 2 in phase 3 gives "23".
        For iPh = 1 To 3
            For iScaldamento = 1 To NumModel(15)
                FC(15).SZ(iScaldamento).Nam(iPh) = CStr(iScaldamento) & CStr(iPh)
            Next
        Next
        For iPh = 1 To 3
            For iScaldamento = 1 To NumModel(16)
                FC(16).SZ(iScaldamento).Nam(iPh) = CStr(iScaldamento) & CStr(iPh)
            Next
        Next
        For iPh = 1 To 3
            ' Size and phase are mapped through lookup lists, so size 3 in phase 2 gives "6" & "3"
            ' = "63"; this list has entries up to index 4, so NumModel(17) above 4 would index
            ' past its end.
            Dim iScaldamentoList() As Integer = {0, 2, 4, 6, 9}                 'ccn
            Dim iPhList() As Integer = {0, 2, 3, 4, 0, 0, 0}
            For iScaldamento = 1 To NumModel(17)
                FC(17).SZ(iScaldamento).Nam(iPh) = CStr(iScaldamentoList(iScaldamento)) & CStr(iPhList(iPh))
            Next
        Next
        For iPh = 1 To 3
            ' The shorter list here allows NumModel(18) up to 3.
            Dim iScaldamentoList() As Integer = {0, 2, 4, 6}                 'ccn
            Dim iPhList() As Integer = {0, 2, 3, 4, 0, 0, 0}
            For iScaldamento = 1 To NumModel(18)
                FC(18).SZ(iScaldamento).Nam(iPh) = CStr(iScaldamentoList(iScaldamento)) & CStr(iPhList(iPh))
            Next
        Next
    End Sub
    ''' <summary>
    ''' Returns "" for a null cell, otherwise the cell converted to String; RowPos must be a valid
    ''' row index or the row lookup fails.
    ''' </summary>
    Private Function StringFromField(ByVal FieldIndex As Short) As String
        With XLS_tb.Rows(RowPos)
            StringFromField = ""
            If .IsNull(FieldIndex) = False Then StringFromField = .Item(FieldIndex)
        End With
    End Function
    ''' <summary>
    ''' True only when the trimmed cell in column k is "Y" in any case. Unlike the other helpers, it
    ''' also moves RowPos to the next row.
    ''' </summary>
    Private Function PersPermitted(ByRef k As Short) As Boolean
        PersPermitted = False
        If UCase(Trim(StringFromField(k))) = "Y" Then PersPermitted = True
        RowPos = RowPos + 1
    End Function
    ''' <summary>
    ''' Returns 0 for a null cell; otherwise the cell is converted implicitly to Double, which
    ''' throws for text that is not numeric.
    ''' </summary>
    Private Function ValFromField(ByVal FieldIndex As Short) As Double
        With XLS_tb.Rows(RowPos)
            ValFromField = 0
            If .IsNull(FieldIndex) = False Then ValFromField = .Item(FieldIndex)
        End With
    End Function
End Module
