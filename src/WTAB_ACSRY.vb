' Loads the accessory notes and the accessory list from two workbook sheets into global arrays.
' ReadAccessoryTable walks each sheet with the module's own XLS_tb and RowPos and calls
' GetFileAcsryELLELIA to fill the shared AccLin record from the current row. It then copies the
' description into AccessorNotes, or the whole record into AccLins. StringFromField and
' ValFromField read single cells of that row, giving "" or 0 for empty cells.
Option Compare Text

Imports System.Data
Imports System.Data.OleDb
Imports System.Math

Module WTAB_ACSRY
    ''' <summary>
    ''' These are separate from TABELLE's private table and cursor, and the helpers below read only
    ''' these.
    ''' </summary>
    Private XLS_tb As DataTable
    Private RowPos As Short

    Private J As Short
    Private k As Short
    Private i As Short


    Public Sub ReadAccessoryTable()

        XLS_tb = XLS_CreateTable("NOTE_ACCESSORI")


        RowPos = 0
        ' Notes are stored from index 1. The counter runs one past the last row and is corrected
        ' after the loop, so 3 rows give notes 1 to 3 and NumAccNotes 3.
        AcsryNumOfRec = 1


        Do While RowPos <= XLS_tb.Rows.Count - 1 ' faccio una dim e leggo i dati

            If RowPos > XLS_tb.Rows.Count - 1 Then Exit Do


            GetFileAcsryELLELIA()

            ReDim Preserve AccessorNotes(AcsryNumOfRec)
            AccessorNotes(AcsryNumOfRec) = AccLin.DESCR


            RowPos = RowPos + 1

            AcsryNumOfRec = AcsryNumOfRec + 1





        Loop

        AcsryNumOfRec = AcsryNumOfRec - 1
        NumAccNotes = AcsryNumOfRec
        Dispose_table("NOTE_ACCESSORI")
        Dispose_table("ACCESSORI")

        XLS_tb = XLS_CreateTable("ACCESSORI")
        ' Row 0 of ACCESSORI is skipped. With 10 rows, AccLins starts with bounds 0 to 9 and rows
        ' 1 to 9 are read.
        AcsryNumOfRec = XLS_tb.Rows.Count - 1
        ReDim AccLins(AcsryNumOfRec)
        Dim AccPos As Integer
        For RowPos = 1 To AcsryNumOfRec


            GetFileAcsryELLELIA()

            ' Slot = INTERNAL_CODE - 2, e.g. code 5 goes to slot 3; codes of 2 or less,
            ' non-numeric ones included, are dropped. Past the sheet's row count the array is
            ' grown to reach the slot and a later duplicate replaces the earlier; within it the
            ' first row with a code wins.
            AccPos = AccLin.INTERNAL_CODE - 2

            If AccPos > AcsryNumOfRec Then
                If AccPos > UBound(AccLins) Then ReDim Preserve AccLins(AccPos)
                AccLins(AccPos) = AccLin
            Else
                If AccPos >= 1 Then


                    ' A slot whose INTERNAL_CODE is still 0 or less counts as empty.
                    If AccLins(AccPos).INTERNAL_CODE <= 0 Then AccLins(AccPos) = AccLin

                End If

            End If

        Next
        ' NumAcc is the final upper bound, which can exceed the row count when a code grew the
        ' array, e.g. code 15 in a 10-row sheet gives slot 13.
        AcsryNumOfRec = UBound(AccLins)
        NumAcc = AcsryNumOfRec
        Dispose_table("ACCESSORI")
    End Sub

    ''' <summary>
    ''' Fills AccLin from row RowPos of XLS_tb in this order: flags, code, series, sizes and prices.
    ''' It then applies per-profile overrides of the code, part and price columns. Last comes the
    ''' description, taken from the column chosen by the text language.
    ''' </summary>
    Private Sub GetFileAcsryELLELIA()

        Dim tmp As String
        Dim ELLELIA As String
        Dim Sytanix As String
        Dim rensanex As String


        Dim vr As Short


        ' Reset on each row so that only the cases below that set a fallback column use one.
        ACC_DESCR_Field_ALT = 0
        tmp = UCase(StringFromField(25))
        ELLELIA = ""
        Sytanix = ""
        rensanex = ""
        ' Column 25 holds letter flags. Exactly "F" sets the first flag to "F", and any "S" sets
        ' it to "S" instead; "L" and "R" set the other two, so "SL" gives "S", "L" and "".
        If tmp = "F" Then ELLELIA = "F"
        If InStr(tmp, "S") Then ELLELIA = "S"
        If InStr(tmp, "L") Then Sytanix = "L"
        If InStr(tmp, "R") Then rensanex = "R"

        AccLin.GARREREL = ELLELIA
        AccLin.sytanix = Sytanix
        AccLin.rensanex = rensanex

        ' Null or non-numeric codes become 0, which ReadAccessoryTable drops.
        AccLin.INTERNAL_CODE = ValFromField(0)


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
        If IsUser("GARRINIX") Then
            tmp = StringFromField(3)
            If Trim(tmp) <> "" Then AccLin.SIGLA = tmp
        End If

        If IsUser("JALRAREL") Then
            AccLin.SIGLA_USER = StringFromField(32)

        End If


        AccLin.ORDINAM = StringFromField(35)
        AccLin.SIZE1MT = StringFromField(21)

        AccLin.SIZE2MT = StringFromField(22)
        AccLin.SIZE1CCN = StringFromField(23)
        AccLin.SIZE2CCN = StringFromField(24)

        AccLin.IsForMelremex = StringFromField(33)

        If IsUser("QUAVEVEL") Then
            AccLin.SIGLA_USER = StringFromField(34)

        End If


        AccLin.PARTE = StringFromField(4)

        If IsUser("RENSALIO OEM") Then

            ' For this profile, column 31 may hold "code/part". For example, "X12/Kit" sets SIGLA
            ' to "X12" and PARTE to "Kit"; without a slash both stay as read.
            tmp = Trim(StringFromField(31))
            If tmp <> "" Then
                vr = InStr(tmp, "/")
                If vr > 0 Then

                    AccLin.PARTE = Trim(Mid(tmp, vr + 1))
                    AccLin.SIGLA = Left(tmp, vr - 1)
                End If
            End If
        End If

        If IsUser("MILAZO") Then
            AccLin.PARTE = StringFromField(70) & " - " & StringFromField(71)
            AccLin.Prezzo = StringFromField(72)

        End If

        If IsUser("MELREMEX") Then
            AccLin.SIGLA_USER = StringFromField(74)
            ' Without a user code the standard one is shown in brackets, e.g. "[X12]".
            If AccLin.SIGLA_USER = "" Then AccLin.SIGLA_USER = "[" & AccLin.SIGLA & "]"
            AccLin.Prezzo = StringFromField(73)
            AccLin.PARTE = StringFromField(75)

        End If

        If IsUser("SYROTOR") Then
            AccLin.SIGLA_USER = StringFromField(67)
            AccLin.PARTE = StringFromField(66)
            AccLin.Price_SYROTOR_D = StringFromField(68)

        End If


        ' Column 36 is the default description column. Each text field picks its own, and some add
        ' a fallback column used when the chosen cell is blank, e.g. text field 15 reads column 59
        ' and falls back to 39.
        vr = 36
        Select Case Actual_Texts_Field
            Case 3
                vr = 38
            Case 4
                vr = 39
            Case 2
                vr = 37

            Case 5
                vr = 40

            Case 6
                vr = 41
            Case 7
                vr = 42
            Case 8
                vr = 54
            Case 9
                vr = 55
            Case 14
                vr = 56
            Case 15
                vr = 59
                ACC_DESCR_Field_ALT = 39
            Case 16
                vr = 60
                ACC_DESCR_Field_ALT = 40
            Case 12
                vr = 57
                ACC_DESCR_Field_ALT = 37
            Case 13
                vr = 58
                ACC_DESCR_Field_ALT = 36
            Case 17
                vr = 61
                ACC_DESCR_Field_ALT = 38
            Case 10
                vr = 43

            Case 11
                vr = 44
            Case 18
                vr = 45
                ACC_DESCR_Field_ALT = 36
            Case 19
                vr = 46
                ACC_DESCR_Field_ALT = 36
            Case 20
                vr = 47
                ACC_DESCR_Field_ALT = 37
            Case 21
                vr = 48
                ACC_DESCR_Field_ALT = 40
            Case 22
                vr = 49
                ACC_DESCR_Field_ALT = 38
            Case 23
                vr = 50
                ACC_DESCR_Field_ALT = 39
            Case 24
                vr = 41
            Case 25
                vr = 51
                ACC_DESCR_Field_ALT = 39
            Case 26
                vr = 52
                ACC_DESCR_Field_ALT = 36
            Case 27
                vr = 41

            Case 29
                vr = 53
                ACC_DESCR_Field_ALT = 36

        End Select
        ' Applied after the Select, so it overrides it, while the text-field checks that follow
        ' override this in turn. Those checks other than field 28 change only the column, so the
        ' fallback set here stays.
        If IsUser("MELREMEX") Then
            vr = 53
            ACC_DESCR_Field_ALT = 36
        End If

        If Actual_Texts_Field = 28 Then
            vr = 62
            ACC_DESCR_Field_ALT = 36

        End If


        If Actual_Texts_Field = 40 Then
            vr = 63
        End If

        If Actual_Texts_Field = 41 Then
            vr = 64

        End If
        If Actual_Texts_Field = 60 Then

            vr = 65
        End If

        If Actual_Texts_Field = 58 Then

            vr = 69
        End If
        If Actual_Texts_Field = 57 Then
            vr = 37
        End If
        If Actual_Texts_Field = 59 Then
            vr = 39
        End If
        If Actual_Texts_Field = 56 Then
            vr = 36
        End If


        AccLin.DESCR = StringFromField(vr)

        If ACC_DESCR_Field_ALT > 0 Then
            If Trim(AccLin.DESCR) = "" Then AccLin.DESCR = StringFromField(ACC_DESCR_Field_ALT)
        End If

        ' Keeps the sheet row index the record came from.
        AccLin.RowPos = RowPos


    End Sub

    ''' <summary>
    ''' Reads this module's XLS_tb and RowPos, not TABELLE's, and a null cell gives an empty string.
    ''' </summary>
    Private Function StringFromField(ByVal FieldIndex As Short) As String

        Dim tmp As String
        Dim dr As DataRow


        tmp = ""
        dr = XLS_tb.Rows(RowPos)
        If Not dr.IsNull(FieldIndex) Then tmp = dr(FieldIndex)

        Return tmp

    End Function

    ''' <summary>
    ''' Returns the cell as a number, or 0 when it is null or not numeric, e.g. "12" gives 12 and
    ''' "A3" gives 0.
    ''' </summary>
    Private Function ValFromField(ByVal FieldIndex As Short) As Double

        Dim tmp As Double
        Dim dr As DataRow


        tmp = 0
        dr = XLS_tb.Rows(RowPos)
        If Not dr.IsNull(FieldIndex) Then

            If IsNumeric((dr(FieldIndex))) Then
                tmp = dr(FieldIndex)
            End If
        End If

        Return tmp

    End Function
End Module
