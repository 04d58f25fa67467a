' Builds the accessory catalogue from the ACCESSORYES sheet of WORK_BOOK and serves the loaded
' accessory to callers. ReadAccessoryTable walks the sheet rows. For each row, GetFileAcsrySAB
' fills the shared AccLin from the row at RowPos, and the record is then filed into AccLins at a
' slot taken from its internal code. The lookup members map a position to a slot, load it into
' AccLin (or into AccLin_NEW when IS_NEW_ACC is true), and read names and prices from that record.
' ReadAccessoryTable must run after the workbook is loaded and before any lookup in the classic
' catalogue.
Option Compare Text
Module WTAB_ACSRY2
    Dim XLS_tb()() As String
    Dim RowPos As Short
    Dim J, k, i As Short

    Public Sub ReadAccessoryTable()
        XLS_tb = WORK_BOOK(WorkSheets.ACCESSORYES)
        ' The sheet's last row index sizes AccLins at first. Rows 0 and 1 are never read as
        ' records, because the loop below starts at row 2.
        AcsryNumOfRec = CShort(XLS_tb.GetUpperBound(0))

        ' Ridimensiona la tabella  
        ReDim AccLins(AcsryNumOfRec)
        Dim ACC_L_IDX As Integer
        For RowPos = 2 To AcsryNumOfRec
            GetFileAcsrySAB()
            ' <<<< INFLUENZATO DAL CODICE INTERNO dell'ACC !!!
            ACC_L_IDX = AccLin.INTERNAL_CODE - 2
            ' Example: a row with code 7 goes to slot 5. A code of 2 or less, or a blank code (Val
            ' gives 0), gives a slot below 1 and the row is dropped. When two rows share a code,
            ' the first one read keeps the slot, since an occupied slot (INTERNAL_CODE above zero)
            ' is skipped. Codes past the current bound grow the array, so its final size follows
            ' the largest code, not the row count.
            If ACC_L_IDX > UBound(AccLins) Then
                ReDim Preserve AccLins(ACC_L_IDX)
                AccLins(ACC_L_IDX) = AccLin
            Else
                If ACC_L_IDX < 1 Then Continue For
                If AccLins(ACC_L_IDX).INTERNAL_CODE > 0 Then Continue For
                AccLins(ACC_L_IDX) = AccLin
            End If
        Next
        ' The final upper bound becomes the record count, so it can differ from the number of
        ' sheet rows.
        AcsryNumOfRec = CShort(UBound(AccLins))
        NumAcc = AcsryNumOfRec
    End Sub

    Private Sub GetFileAcsrySAB()
        ' Reset first, so a fallback column chosen for the previous row cannot carry over to this
        ' one.
        ACC_DESCR_Field_ALT = 0
        Dim GRUP, CIVERSION, ROCA_GRUP As String
        Dim tstr As String = UCase(StringFromField(25))
        GRUP = ""
        CIVERSION = ""
        ROCA_GRUP = ""
        ' Column 25 holds letter flags. An exact "F" sets the group, any "S" overrides it with
        ' "S", and "L" and "R" set their own fields. For example, "FL" gives group "" with "L",
        ' while "FS" gives "S". A non-zero InStr position counts as true.
        If tstr = "F" Then GRUP = "F"
        If InStr(tstr, "S") Then GRUP = "S"
        If InStr(tstr, "L") Then CIVERSION = "L"
        If InStr(tstr, "R") Then ROCA_GRUP = "R"
        AccLin.GARREREL = GRUP
        AccLin.sytanix = CIVERSION
        AccLin.rensanex = ROCA_GRUP
        AccLin.INTERNAL_CODE = CShort(ValFromField(0))
        AccLin.SERIE = StringFromField(1)
        AccLin.SIGLA = StringFromField(2)
        AccLin.Sizes2T_CRT = StringFromField(6)
        AccLin.Sizes2T_CRR = StringFromField(7)
        AccLin.Sizes2T_SLIM = StringFromField(8)
        AccLin.Sizes2T_CRC = StringFromField(9)
        AccLin.Sizes4T_CRT = StringFromField(10)
        AccLin.Sizes4T_SLIM = StringFromField(11)
        AccLin.Sizes4T_CRC = StringFromField(12)
        AccLin.Prezzo = StringFromField(26)
        AccLin.prezzo2 = StringFromField(27)
        AccLin.prezzo3 = StringFromField(28)
        AccLin.PriceJalrarel = StringFromField(29)
        AccLin.PriceCMLSpanish = StringFromField(30)

        AccLin.SIZE1 = StringFromField(13)
        AccLin.SIZE2 = StringFromField(14)
        AccLin.SIZE1CRR = StringFromField(15)
        AccLin.SIZE2CRR = StringFromField(16)
        AccLin.SIZE1FSL = StringFromField(17)
        AccLin.SIZE2FSL = StringFromField(18)
        AccLin.SIZE1SK = StringFromField(19)
        AccLin.SIZE2SK = StringFromField(20)

        AccLin.VERS = StringFromField(5)
        'VERS SEZIONE
        If IsUser("GARRINIX") Then
            Dim STR As String = StringFromField(3)
            If Trim(STR) = "" Then
            Else
                AccLin.SIGLA = STR
            End If
        End If

        If IsUser("JALRAREL") Then AccLin.SIGLA_USER = StringFromField(32)
        AccLin.ORDINAM = StringFromField(35)

        AccLin.SIZE1MT = StringFromField(21)
        AccLin.SIZE2MT = StringFromField(22)
        AccLin.SIZE1CCN = StringFromField(23)
        AccLin.SIZE2CCN = StringFromField(24)

        AccLin.IsForMelremex = StringFromField(33)
        If IsUser("QUAVEVEL") Then AccLin.SIGLA_USER = StringFromField(34)


        AccLin.PARTE = StringFromField(4)

        If IsUser("RENSALIO OEM") Then
            ' Column 31 is split at its first slash: "AB12/ 9001" gives SIGLA "AB12" and PARTE
            ' "9001". Without a slash, both fields keep their earlier values.
            tstr = (Trim(StringFromField(31)))
            If tstr <> "" Then
                Dim KI As Short = CShort(InStr(tstr, "/"))
                If KI > 0 Then
                    AccLin.PARTE = Trim(Mid(tstr, KI + 1))
                    AccLin.SIGLA = Left(tstr, KI - 1)
                End If

            End If
        End If

        If IsUser("MILAZO") Then
            AccLin.PARTE = StringFromField(75) + " - " + StringFromField(76)
            AccLin.Prezzo = StringFromField(77)
        End If
        If IsUser("MELREMEX") Then
            AccLin.SIGLA_USER = StringFromField(79)
            ' A blank user code falls back to the bracketed SIGLA as set so far, e.g. "[AB12]".
            If AccLin.SIGLA_USER = "" Then AccLin.SIGLA_USER = "[" & AccLin.SIGLA & "]"
            AccLin.Prezzo = StringFromField(78)
            AccLin.PARTE = StringFromField(80)
        End If

        If IsUser("SYROTOR") Then
            AccLin.SIGLA_USER = StringFromField(72)
            AccLin.PARTE = StringFromField(71)
            AccLin.Price_SYROTOR_D = StringFromField(73)
            AccLin.prezzo2 = StringFromField(81)
        End If


        ' Gestione LINGUA ---------------------------
        Dim LangNUM As Short
        ' The language number picks the description column, 36 by default. Some languages also set
        ' ACC_DESCR_Field_ALT, a second column read when the first is blank. The tests are
        ' independent, so a later match overrides an earlier one.
        Dim DescrFieldIndex As Short = 36
        LangNUM = Actual_Texts_Field
        If LangNUM = 3 Then DescrFieldIndex = 38
        If LangNUM = 4 Then DescrFieldIndex = 39
        If LangNUM = 2 Then DescrFieldIndex = 37
        If LangNUM = 5 Then DescrFieldIndex = 40
        If LangNUM = 6 Then DescrFieldIndex = 41
        If LangNUM = 7 Then DescrFieldIndex = 42
        If LangNUM = 8 Then DescrFieldIndex = 59
        If LangNUM = 9 Then DescrFieldIndex = 60
        If LangNUM = 10 Then DescrFieldIndex = 51
        If LangNUM = 15 Then DescrFieldIndex = 61
        If LangNUM = 16 Then DescrFieldIndex = 64 : ACC_DESCR_Field_ALT = 39
        If LangNUM = 17 Then DescrFieldIndex = 65 : ACC_DESCR_Field_ALT = 40
        If LangNUM = 13 Then DescrFieldIndex = 62 : ACC_DESCR_Field_ALT = 37
        If LangNUM = 14 Then DescrFieldIndex = 63 : ACC_DESCR_Field_ALT = 36
        If LangNUM = 18 Then DescrFieldIndex = 66 : ACC_DESCR_Field_ALT = 38

        If LangNUM = 11 Then DescrFieldIndex = 43
        If LangNUM = 12 Then DescrFieldIndex = 44
        If LangNUM = 19 Then
            DescrFieldIndex = 45 : ACC_DESCR_Field_ALT = 36
        End If
        If LangNUM = 20 Then
            DescrFieldIndex = 46 : ACC_DESCR_Field_ALT = 36
        End If
        If LangNUM = 21 Then
            DescrFieldIndex = 47 : ACC_DESCR_Field_ALT = 37
        End If
        If LangNUM = 22 Then
            DescrFieldIndex = 48 : ACC_DESCR_Field_ALT = 40
        End If
        If LangNUM = 23 Then
            DescrFieldIndex = 49 : ACC_DESCR_Field_ALT = 38
        End If
        If LangNUM = 24 Then
            DescrFieldIndex = 50 : ACC_DESCR_Field_ALT = 39
        End If
        If LangNUM = 26 Then
            DescrFieldIndex = 51 : ACC_DESCR_Field_ALT = 36
        End If
        If LangNUM = 25 Then DescrFieldIndex = 41
        If LangNUM = 27 Then
            DescrFieldIndex = 52 : ACC_DESCR_Field_ALT = 39
        End If
        If LangNUM = 28 Then
            DescrFieldIndex = 53 : ACC_DESCR_Field_ALT = 36
        End If
        If LangNUM = 29 Then DescrFieldIndex = 41 ' Svedese
        ' For this user the block replaces every earlier choice: 31 to 34 and 38 have their own
        ' columns, and any other code gets column 54 with fallback 36. The later tests for 30, 45,
        ' 46 and 61 to 65 still change the column but keep that fallback unless they set one; e.g.
        ' 45 ends with column 68 and fallback 36.
        If IsUser("MELREMEX") Then
            If LangNUM = 31 Then
                DescrFieldIndex = 54 : ACC_DESCR_Field_ALT = 36
            ElseIf LangNUM = 38 Then
                DescrFieldIndex = 55
            ElseIf LangNUM = 34 Then
                DescrFieldIndex = 58 : ACC_DESCR_Field_ALT = 39
            ElseIf LangNUM = 33 Then
                DescrFieldIndex = 57 : ACC_DESCR_Field_ALT = 38
            ElseIf LangNUM = 32 Then
                DescrFieldIndex = 56 : ACC_DESCR_Field_ALT = 37
            Else
                DescrFieldIndex = 54 : ACC_DESCR_Field_ALT = 36
            End If
        End If
        If LangNUM = 30 Then
            DescrFieldIndex = 67 : ACC_DESCR_Field_ALT = 36
        End If
        If LangNUM = 45 Then
            DescrFieldIndex = 68
        End If
        If LangNUM = 46 Then
            DescrFieldIndex = 69
        End If
        If LangNUM = 65 Then
            DescrFieldIndex = 70
        End If
        If LangNUM = 63 Then
            DescrFieldIndex = 74
        End If
        If LangNUM = 62 Then
            DescrFieldIndex = 37
        End If
        If LangNUM = 64 Then
            DescrFieldIndex = 39
        End If

        If LangNUM = 61 Then
            DescrFieldIndex = 36
        End If


        ' ----------------------------------------
        AccLin.DESCR = StringFromField(DescrFieldIndex)
        ' The fallback is read only when a fallback column was chosen and the primary text trims
        ' to empty.
        If ACC_DESCR_Field_ALT > 0 Then
            If Trim(AccLin.DESCR) = "" Then AccLin.DESCR = StringFromField(ACC_DESCR_Field_ALT)
        End If


        AccLin.RowPos = RowPos

    End Sub


    ''' <summary>
    ''' FieldIndex counts from the first column of the range READ_WORKBOOK loaded, on the row at
    ''' RowPos. A column beyond that range raises IndexOutOfRangeException.
    ''' </summary>
    Private Function StringFromField(ByVal FieldIndex As Short) As String
        StringFromField = XLS_tb(RowPos)(FieldIndex)
    End Function
    Private Function ValFromField(ByVal FieldIndex As Short) As Double
        ValFromField = Val(XLS_tb(RowPos)(FieldIndex))
    End Function

    ''' <summary>
    ''' Loads accessory AcsryRecNum: slot AcsryRecNum of AccLins into AccLin or, for the new
    ''' accessories, into AccLin_NEW the ellelia.xlsx row of position AcsryRecNum - 2 (the readers
    ''' set AcsryRecNum to the position plus 2; position k is row k - 1).
    ''' </summary>
    Public Sub GetFileAcsry()
        If IS_NEW_ACC() Then
            ' Trace: GetFileAcsryOf(1) sets AcsryRecNum to 3, which reads row 0 of the table that
            ' NEW_ACC_Rows requests again on every call.
            AccLin_NEW = NEW_ACC_Rows()(AcsryRecNum - 3)
        Else
            ' Here AcsryRecNum is used directly as a slot, i.e. an internal code minus 2, as filed
            ' by ReadAccessoryTable.
            AccLin = AccLins(AcsryRecNum)
        End If
    End Sub

    Private Function NEW_ACC_Rows() As String()()
        NEW_ACC_XLSX_ACC_SHEET_PARMS()
        Return NEW_ACC_CreateTable(NEW_ACC_XLS_SHEET_NAME)
    End Function

    ''' <summary>
    ''' Number of accessory positions the offer walks: the sheet rows of the new accessories, the
    ''' listed items for GARRINIX (read through AcsoryRecno), otherwise every record.
    ''' </summary>
    Public Function GET_Num_Acc() As Int16
        If IS_NEW_ACC() Then
            ' The returned rows are discarded; the call only makes the sheet parameters and table
            ' ready before the row bounds are read. Example: rows 5 to 24 give 20 positions.
            NEW_ACC_Rows()
            Return NEW_ACC_END_ROW - NEW_ACC_START_ROW + 1
        ElseIf IsUser("GARRINIX") Then
            Return AccGridNumOfItems
        End If
        Return AcsryNumOfRec
    End Function

    ''' <summary>
    ''' Loads accessory position CodAcc, mapped as the offer readers map it.
    ''' </summary>
    Public Sub GetFileAcsryOf(ByVal CodAcc As Int16)
        ' Positions map to AcsryRecNum in one of three ways. New accessories add 2 to match
        ' GetFileAcsry's offset. One user goes through the AcsoryRecno list. Everyone else uses
        ' the position directly as the slot.
        If IS_NEW_ACC() Then
            AcsryRecNum = CodAcc + 2
        ElseIf IsUser("GARRINIX") Then
            AcsryRecNum = AcsoryRecno(CodAcc)
        Else
            AcsryRecNum = CodAcc
        End If
        GetFileAcsry()
    End Sub

    ''' <summary>
    ''' Loads accessory position CodAcc (GetFileAcsryOf) and returns its list price: for GARREREL
    ''' the price list by part code (the one the fill rules require), otherwise the sheet's price
    ''' column or the user's price column (UserIdx).
    ''' </summary>
    Public Function AcsrPrice(ByVal CodAcc As Int16) As Double
        Dim s As String = ""
        GetFileAcsryOf(CodAcc)
        If IsUser("GARREREL") Then
            ' This branch is tested before IS_NEW_ACC, so it also covers new accessories; in that
            ' case Get_AccLin reads the part code from AccLin_NEW.
            WTAB_DATITEC2.SorteList_PRICES.TryGetValue(Trim(Get_AccLin("PARTE")), s)
        ElseIf IS_NEW_ACC() Then
            s = AccLin_NEW(_Col_Price)
        Else
            ' UserIdx picks the price column: 0 Prezzo, 1 prezzo2, 2 prezzo3, 3 PriceJalrarel, 6
            ' PriceCMLSpanish. Indexes 4 and 5 give an empty string.
            s = {AccLin.Prezzo, AccLin.prezzo2, AccLin.prezzo3, AccLin.PriceJalrarel, "", "", AccLin.PriceCMLSpanish}(UserIdx())
        End If
        Return DecP(s)
    End Function

    ''' <summary>
    ''' Field FieldName of the loaded accessory: of AccLin, or through Get_AccLin_NEW for the new
    ''' accessories.
    ''' </summary>
    Public Function Get_AccLin(ByVal FieldName As String) As String
        If IS_NEW_ACC() Then Return Get_AccLin_NEW(FieldName)
        ' FieldName must match a public AccessorLine field exactly, since GetField is
        ' case-sensitive whatever Option Compare says. The value read from AccLin is converted to
        ' String on return.
        Return GetType(AccessorLine).GetField(FieldName).GetValue(AccLin)
    End Function

    ''' <summary>
    ''' SIGLA (code shown), PARTE (part code) or DESCR (user's language) of the loaded ellelia.xlsx
    ''' row AccLin_NEW.
    ''' </summary>
    Public Function Get_AccLin_NEW(ByVal FieldName As String) As String
        ' Option Compare Text makes these matches case-insensitive. Any other name returns "".
        Select Case FieldName
            Case "SIGLA" : Return AccLin_NEW(_Col_ALFA_SIGLA_ELLELIA)
            Case "PARTE" : Return AccLin_NEW(_Col_MAG_CODE_ELLELIA)
            Case "DESCR" : Return AccLin_NEW(_Col_DESCR)
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Name of the loaded accessory: 0 its description, otherwise code and description.
    ''' </summary>
    Public Function accNam(ByVal NameKind As Short) As String
        Dim s As String = Trim(Get_AccLin("DESCR"))
        If NameKind = 0 Then Return s
        ' Example: SIGLA "AB12" with DESCR "Filter" gives "AB12 Filter". A blank SIGLA leaves a
        ' leading space, which the outer Trim removes.
        Return Trim(Trim(Get_AccLin("SIGLA")) & " " & s)
    End Function

End Module
