Option Compare Text

Partial Module vbvar

    ' THE OPERATING DATA OF FUN: WORD GETS ITS TABLE FOR ONE, THREE OR MORE SPEEDS, THE OTHER OUTPUTS THE TEXT TABLE.
    Private Sub PrtOpDat()
        SET_SPEEDS()
        If Not IS_WORD() Then
            TXT_PrtOpDat()
        ElseIf NumOfSpeeds <= 1 Then
            WORD_PrtOpDat1Speed()
        ElseIf NumOfSpeeds <= 3 Then
            WORD_PrtOpDat3Speed()
        Else
            WORD_PrtOpDat6Speed()
        End If
    End Sub

    Private Sub PrintDatiTec()
        SET_SPEEDS()
        If IS_WORD() Then WORD_PrintDatiTec() Else TXT_PrintDatiTec()
    End Sub

    Private Sub PrintAccessor()
        If IS_WORD() Then WORD_PrintAccessor() Else TXT_PrintAccessor()
    End Sub

    Private Sub PrtPrez()
        If IS_WORD() Then WORD_PrtPrez() Else TXT_PrtPrez()
    End Sub

#Region "TEXT TABLES"

    ''' <summary>
    ''' A TABLE OF THE TEXT OUTPUTS: A LEFT COLUMN OF LABWIDTH PERCENT AND NCOLS COLUMNS SHARING THE REST, RIGHT
    ''' ALIGNED OR (RIGHTCOLS FALSE) LEFT ALIGNED. ITS ROWS ARE SENT AS F = "LABEL" VBTAB "VALUE"... "\".
    ''' </summary>
    Private Sub TXT_TAB_START(ByVal NCols As Integer, ByVal LabWidth As Single, Optional ByVal RightCols As Boolean = True)
        Dim k As Integer, W(NCols) As Single, Stops(NCols - 1) As Single, Left(NCols - 1) As Single, Al(NCols) As Int32
        W(0) = LabWidth : Al(0) = -1
        For k = 1 To NCols
            W(k) = (100 - LabWidth) / NCols
            Left(k - 1) = LabWidth + W(k) * (k - 1)
            Stops(k - 1) = If(RightCols, Left(k - 1) + W(k), Left(k - 1))
            Al(k) = If(RightCols, 1, -1)
        Next
        F = "\" : SendPrn()
        If OutType = OUT_TYPE.PDF2 Then
            PDF2_SET_TABLE_COLUMNS(Stops, Al.Skip(1).ToArray())
        ElseIf OutType = OUT_TYPE.DOCX Then
            DOCX_TABS_ALIGN = Al
            DOCX_Current_Table = DOCX_Current_Paragraph.InsertTableAfterSelf(1, NCols + 1)
            DOCX_Current_Table.SetWidths(W)
            DOCX_Current_Table.AutoFit = Novacode.AutoFit.Window
            DOCX_TABLE_ROW = 0 : DOCX_COL = 0 : DOCX_ROW_HAS_TEXT = False
            DOCX_SECTION_TYPE = DOCX_SECTION.Simple_Text_With_Tabs
        Else
            SetTabStops_RTFBox(Left)
        End If
        USE_TABS = True
    End Sub

    Private Sub TXT_TAB_END()
        USE_TABS = False
        If OutType = OUT_TYPE.DOCX Then
            DOCX_Current_Paragraph = DOCX_Current_Table.InsertParagraphAfterSelf("")
            DOCX_SECTION_TYPE = DOCX_SECTION.Simple_Text
            DOCX_Current_Table = Nothing
        End If
    End Sub

    ' A ROW: THE LABEL AND THE VALUE OF EACH SAVED SPEED IN THE FORMAT FMT.
    Private Sub TXT_ROW(ByVal Label As String, ByVal Value As Func(Of Short, Object), ByVal Fmt As String)
        Dim k As Short
        F = Label
        For k = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
            F &= vbTab & Format(Value(k), Fmt)
        Next
        F &= "\" : SendPrn()
    End Sub

    ' THE TITLE OF A TABLE, BOLD, ON A LINE OF ITS OWN.
    Private Sub TXT_TITLE(ByVal Title As String)
        F = "\" : SendPrn()
        F = "!" & Trim(Title.Replace("\", "").Replace("!", "")) & "\" : SendPrn()
    End Sub

    ''' <summary>
    ''' THE OPERATING DATA OF FUN FOR THE SAVED SPEEDS, WITH THE LINES OF FRAME 84 IN THE ORDER OF
    ''' WORD_PRTOPDAT3SPEED ("LABEL:\ #FORMAT", SPLIT BY SPLIT_TEXT).
    ''' </summary>
    Private Sub TXT_PrtOpDat()
        Dim s As String, k As Integer
        Dim Row As Action(Of Boolean, Func(Of Short, Object)) = Sub(Show As Boolean, Value As Func(Of Short, Object))
                                                                   u = Wtabelle2.FramLin() : Split_Text()
                                                                   If Show Then TXT_ROW(F, Value, u)
                                                               End Sub
        Wtabelle2.FrameParm(84)
        TXT_TITLE(Wtabelle2.FramLin() & " " & FunzNam(Fun))
        TXT_TAB_START(NumOfSpeeds, 40)
        s = Wtabelle2.FramLin()
        k = s.IndexOf(":")
        If k > 0 Then s = s.Substring(0, k)
        TXT_ROW(s.Replace("\", ""), Function(i) H_SPEED_NAME(i), "")
        s = Wtabelle2.FramLin().Replace("\", "")
        If IS_CRS_ECM() Then TXT_ROW(s, Function(i) DecP(H_SPEED_NAME(i)), "0.0")
        Row(ExtPressIdx > 0, Function(i) EXT_PRESS_VAL())
        Row(True, Function(i) TS)
        Row(Fun = 2 And IsAirRh, Function(i) inp(ActualPos).UR1)
        Row(Fun = 2 And IsAirTh, Function(i) inp(ActualPos).TH)
        Row(True, Function(i) TE)
        Row(True, Function(i) H_TU(i))
        Row(True, Function(i) H_qw(i))
        Row(Fun = 2, Function(i) H_Power(i))
        Row(Fun = 2, Function(i) H_PSE(i))
        Row(Fun <> 2, Function(i) H_Power(i))
        Row(True, Function(i) H_dpw(i))
        u = Wtabelle2.FramLin() : s = Wtabelle2.FramLin()
        If GlycolConcIdx > 9 Then u = s
        Split_Text()
        If GlycolConcIdx > 0 Then TXT_ROW(F, Function(i) GlycolConc_from_Index(GlycolConcIdx), u)
        Row(True, Function(i) H_LAT(i))
        TXT_TAB_END()
    End Sub

    ''' <summary>
    ''' THE TECHNICAL DATA OF THE SAVED SPEEDS WITH THE LINES OF FRAME 34 IN THE ORDER OF WORD_PRINTDATITEC.
    ''' </summary>
    Private Sub TXT_PrintDatiTec()
        Dim Lin2, Lin3, s, d As String, x, k As Short
        FrameParm(34)
        TXT_TITLE(FramLin())
        Lin2 = FramLin()
        Lin2 = Left(Lin2, Len(Lin2) - 1)
        FramLin()
        Lin3 = FramLin()
        TXT_TAB_START(NumOfSpeeds, 40)
        If NumOfSpeeds > 1 Then
            TXT_ROW(Trim(Lin2), Function(i) H_SPEED_NAME(i), "")
            If IS_CRS_ECM() Then TXT_ROW(Lin3, Function(i) DecP(H_SPEED_NAME(i)), "0.0")
        Else
            TXT_ROW(Trim(Lin2), Function(i) Speed_Range_Names_in_input_2(True), "")
        End If
        TXT_ROW(FramLin(), Function(i)
                               SpeedIdx = i : GiveAirFlow()
                               Return ValToPrint
                           End Function, "0")
        TXT_ROW(FramLin(), Function(i) If(NumOfSpeeds = 1, MotorW_1speed, H_MotorW(i)), "0")
        FramLin()
        DEFINE_DBA_OUT()
        ' THE SOUND ROWS OF THE FUNCTIONS THAT HAVE VALUES, COOLING FIRST.
        For x = 2 To 1 Step -1
            For Each k In {1, 3, 2}
                If Enumerable.Range(FIRST_POS_OF_SPEEDS_SAVED, NumOfSpeeds).Any(Function(i) DBA_VALS(x, k, i) > 0) Then TXT_ROW(DBA_TEXT(x, k), Function(i) DBA_VALS(x, k, i), "0")
            Next
        Next
        Give_Dimensions(s, d, Lin3)
        If d <> "" Then F = s & vbTab & d & "\" : SendPrn()
        F = FramLin() & "\" : SendPrn()
        TXT_TAB_END()
    End Sub

    ''' <summary>
    ''' THE SELECTED ACCESSORIES, NUMBERED, UNDER THE TITLE OF FRAME 38 (SELECTION AS WORD_PRINTACCESSOR).
    ''' </summary>
    Private Sub TXT_PrintAccessor()
        Dim n As Integer
        FrameParm(38)
        TXT_TITLE(FramLin())
        TXT_TAB_START(1, 6, False)
        For CodAcc = 1 To GET_Num_Acc()
            ' GARRINIX LISTS EVERY ACCESSORY, SELECTED OR NOT.
            If IsAccSelected(CodAcc) Or (IsUser("GARRINIX") And Not IS_NEW_ACC()) Then
                GetFileAcsryOf(CodAcc)
                If accNam(2) <> "" Then
                    n += 1
                    F = n & vbTab & accNam(2) & "\" : SendPrn()
                End If
            End If
        Next
        TXT_TAB_END()
    End Sub

    ''' <summary>
    ''' THE PRICES OF THE POSITION (MODEL AND SELECTED ACCESSORIES) AS WORD_PRTPREZ: FRAME 33 GIVES THE TITLE, THE
    ''' THREE HEADING LINES OF SIX "@" FIELDS AND THE TOTAL'S LABEL. COLUMNS 1-6 ARE NAME, UNIT PRICE, QUANTITY,
    ''' AMOUNT, DISCOUNT % AND NET AMOUNT; GROSS PRICES ALONE KEEP 1-4, NET PRICES ALONE 1, 3 AND 6.
    ''' </summary>
    Private Sub TXT_PrtPrez()
        Dim Gross As Boolean = InOff.StampoPrezGross <> 0, Net As Boolean = InOff.StampoPrezNet <> 0
        Dim Cols() As Integer = Enumerable.Range(1, 6).Where(Function(n) (Gross = Net) Or (Gross And n <= 4) Or (Net And n <> 2 And n <> 4 And n <> 5)).ToArray()
        Dim Head(6), Title As String, J, c As Integer
        FrameParm(33)
        Title = FramLin() & " " & Valuta
        F = FramLin() & " " & Valuta
        If Net Then Title = F
        TXT_TITLE(Title)
        For J = 1 To 3
            F = FramLin()
            If J = 3 Then F = REPLACE_CARRENCY_SYMBOLS(F)
            Dim SPLT() As String = Split(F, "@")
            For c = 1 To 6
                Dim tx As String = Trim(SPLT(c - 1))
                Head(c) &= If(tx.EndsWith("-"), tx.Substring(0, tx.Length - 1), tx & " ")
            Next
        Next
        TXT_TAB_START(Cols.Length - 1, 40)
        ' AS IN WORD, THE HEADING OF THE NAME COLUMN (FIELD 1) IS LEFT EMPTY.
        Head(1) = ""
        PREZ_ROW(Cols, Head.Select(Function(h) Trim(h)).ToArray())
        PREZ_TOT_LIST = 0 : PREZ_TOT_NET = 0
        If Not AccesoriesSelection Then
            F = MODEL_NAME_TO_PREZ()
            GiveModelPrice()
            If Not IsUser("JALRAREL MELREMEX") Then F = F & " (" & CodiceMagaz & ")"
            PREZ_LINE(Cols, F, ValToPrint, NumUnit)
        End If
        For CodAcc = 1 To GET_Num_Acc()
            If IsAccSelected(CodAcc) Then
                ValToPrint = AcsrPrice(CodAcc)
                If Not (IS_MTL() Or IS_CCN() Or IS_CCN_ECM()) Then ValToPrint = ValToPrint * FattPrezzo
                ValToPrint = SetDecimals(Set_CHANGE(ValToPrint))
                PREZ_LINE(Cols, accNam(2), ValToPrint, Give_Acc_Pieces(CodAcc))
            End If
        Next
        PREZ_ROW(Cols, {"", FramLin(), "", "", If(Gross, Format(PREZ_TOT_LIST, "0.00"), ""), "", If(Net, Format(PREZ_TOT_NET, "0.00"), "")})
        TXT_TAB_END()
    End Sub

    ' A PRICE ROW: UNIT PRICE W1 FOR W2 PIECES, ADDED TO THE TOTALS (THE NET AMOUNT ROUNDED PER ROW).
    Private Sub PREZ_LINE(ByVal Cols() As Integer, ByVal Name As String, ByVal w1 As Single, ByVal w2 As Single)
        Dim h1 As Single = w1 * w2, h2 As Single = SetDecimals(h1 * Sconto)
        PREZ_TOT_LIST += h1 : PREZ_TOT_NET += h2
        PREZ_ROW(Cols, {"", Name, Format(w1, "0.00"), Format(w2, "0"), Format(h1, "0.00"), Format(100 - Sconto * 100, "0.00"), Format(h2, "0.00")})
    End Sub

    ' THE TEXTS OF COLUMNS COLS (FROM INDEX 1 OF TEXTS) AS ONE ROW.
    Private Sub PREZ_ROW(ByVal Cols() As Integer, ByVal Texts() As String)
        F = String.Join(vbTab, Cols.Select(Function(c) Texts(c))) & "\" : SendPrn()
    End Sub

#End Region

End Module
