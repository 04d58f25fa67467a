' Writes one quotation position and its selected accessories as rows of an Excel worksheet through
' the late-bound objSheet, and adds each row to module-level price and quantity totals.
' XLS_PrtPrez first prints a bold reference line. Unless accessories alone are selected, it then
' writes a model row, followed by one row per selected accessory. For each row, text is put in F
' and XLS_PrintLine0 is called, and the cells on XlsRow are then filled in the columns named by
' the Xls*Col fields. A column is skipped when its field is zero or less. Xls_Apply_NUMBER_FORMAT
' clears a cell and sets its decimal format before a value goes in, and Option Compare Text makes
' prefix tests such as Left(a, 2) = "HT" case-insensitive.
Option Compare Text

Imports System.Math

Partial Module vbvar
    ''' <summary>
    ''' Running accessory totals: each printed accessory adds its ValToPrint times its piece count
    ''' to the price, and its piece count to the quantity.
    ''' </summary>
    Private Tot_accessory_price As Single
    Private Tot_accessory_Quant As Integer

    Private NumUnit As Short
    Private a As String, ModelP_short As String

    ''' <summary>
    ''' Written as the model code instead of ModelP_short when the user is MELREMEX.
    ''' </summary>
    Private ActualModelName_1speed_GARREREL As String

    Private XlsRow As Short
    Private XlsDescrCol As Integer


    '**************************************************
    '* XLs report - Part summary ready for production
    '**************************************************
    Private Tot_fancoil_Quant(25) As Integer
    ''' <summary>
    ''' Totals per fan type, indexed by inp(ActualPos).FanType over 0 to 25. An index outside that
    ''' range fails, and On Error Resume Next then skips that addition.
    ''' </summary>
    Private Tot_fancoil_price(25) As Single

    '**************************************************
    '* Print Model in Excel 
    '**************************************************
    Private Sub XLS_PrtPrez()
        ' t2 carries the decimal count passed to the local rounding formula, so accessory rows
        ' round their net price like the model row.
        Dim t2 As String = ""
        Dim XlsWrtCell As Object
        ' Any failing COM call or index is skipped and execution goes on, so a bad cell leaves the
        ' row partly written instead of stopping the report.
        On Error Resume Next
        F = "Rif.: " & inp(ActualPos).Posiz
        Call XLS_PrintLine0(-1, 1, 1)
        ' Bold is set on XlsRow after printing, which relies on XlsRow naming the line just
        ' printed.
        objSheet.Cells(XlsRow, XlsDescrCol).Font.Bold = True
        If AccesoriesSelection = False Then
            F = MODEL_NAME_TO_PREZ()
            Call XLS_PrintLine0(-1, 1, 1)

            ''ACCESSORY
            XlsWrtCell = objSheet.Cells(XlsRow, XlsSiglaCol)
            If IsUser("MELREMEX") Then
                XlsWrtCell.Value = ActualModelName_1speed_GARREREL
            Else
                XlsWrtCell.Value = ModelP_short
            End If
            'PREZZO
            Call GiveModelPrice()
            i = inp(ActualPos).FanType
            ' For example, ValToPrint 120.5 with NumUnit 3 adds 361.5 to the price total and 3 to
            ' the quantity total for that fan type.
            Tot_fancoil_price(i) = Tot_fancoil_price(i) + ValToPrint * inp(ActualPos).NumUnit
            Tot_fancoil_Quant(i) = Tot_fancoil_Quant(i) + inp(ActualPos).NumUnit
            If XlsPriceCol > 0 Then
                'this part shuold not be called
                XlsWrtCell = objSheet.Cells(XlsRow, XlsPriceCol)
                Xls_Apply_NUMBER_FORMAT(XlsWrtCell, 2)
                XlsWrtCell.Value = ValToPrint
            End If

            'quant
            If XlsQuantCol > 0 Then
                'this part shuold not be called
                XlsWrtCell = objSheet.Cells(XlsRow, XlsQuantCol)
                XlsWrtCell.Value = inp(ActualPos).NumUnit
            End If

            ''Cod magaz
            If XlsPartCol > 0 Then
                'this part shuold not be called
                XlsWrtCell = objSheet.Cells(XlsRow, XlsPartCol)
                ' The leading apostrophe makes Excel keep the code as text, so leading zeros and
                ' numeric-looking codes stay unchanged.
                XlsWrtCell.Value = "'" & Trim(CodiceMagaz)
            End If


            If XlsQxPrCol > 0 Then
                'this part shuold not be called
                XlsWrtCell = objSheet.Cells(XlsRow, XlsQxPrCol)
                Xls_Apply_NUMBER_FORMAT(XlsWrtCell, 2)
                ' A formula instead of a value, so Excel recomputes the line total if the price or
                ' quantity cell of the same row is edited.
                XlsWrtCell.Value = "=" & XLS_ColumnName(XlsPriceCol) & CStr(XlsRow) & _
                      "*" & XLS_ColumnName(XlsQuantCol) & CStr(XlsRow)
                XlsWrtCell.VerticalAlignment = 2
            End If


            If XlsScontoCol > 0 Then
                'this part shuold not be called
                XlsWrtCell = objSheet.Cells(XlsRow, XlsScontoCol)
                Xls_Apply_NUMBER_FORMAT(XlsWrtCell, 2)
                ' Stores the discount as a percent: Sconto 0.85 writes 15, and the net formula
                ' then gives QxPr*(100-15)/100, that is QxPr*0.85.
                XlsWrtCell.Value = 100 - Sconto * 100
                XlsWrtCell.VerticalAlignment = 2
            End If


            If TYPE2_EXCEL_EXPORT Then
                t2 = "2"
            Else
                t2 = "1"
            End If
            If XlsNettoCol > 0 Then
                XlsWrtCell = objSheet.Cells(XlsRow, XlsNettoCol)
                Xls_Apply_NUMBER_FORMAT(XlsWrtCell, 2)
                If TYPE2_EXCEL_EXPORT Then
                    t2 = "2"
                    ' Without rounding, the plain formula can go through Value.
                    XlsWrtCell.Value = "=" & XLS_ColumnName(XlsQxPrCol) & CStr(XlsRow) & "*(100-" & _
                        XLS_ColumnName(XlsScontoCol) & CStr(XlsRow) & ")/100"
                Else
                    t2 = "1"
                    If IsUser("MELREMEX") Then t2 = "2"
                    ' FormulaLocal is needed because the rounding function name from
                    ' XCEL_LocalRound and the ";" argument separator are in the workbook's local
                    ' language.
                    F = "=" & XCEL_LocalRound(XCEL_LANG_NUM)
                    F = F & "((" & XLS_ColumnName(XlsQxPrCol) & CStr(XlsRow)
                    F = F & "*(100-" & XLS_ColumnName(XlsScontoCol) & CStr(XlsRow) & _
                                  ")/100);" & t2 & ")"
                    XlsWrtCell.FormulaLocal = F
                End If
                XlsWrtCell.VerticalAlignment = 2
            End If

        End If

        ' t2 is only set when the model row was printed; for accessory-only output it is set here
        ' so accessory net totals round to 1 decimal, or 2 for MELREMEX.
        If t2 = "" Then
            t2 = "1"
            If IsUser("MELREMEX") Then t2 = "2"
        End If

        Dim NumAcc As Integer
        ' Accessory codes run from 1 to NumAcc, and only selected ones get a row. A count of zero
        ' prints none.
        NumAcc = GET_Num_Acc()
        For CodAcc = 1 To NumAcc
            If IsAccSelected(CodAcc) Then

                ValToPrint = AcsrPrice(CodAcc)
                ' FattPrezzo is applied to every family except MTL and CCN. Currency change comes
                ' next and decimal rounding last, so the written price and totals use the rounded
                ' figure.
                If IS_MTL() Then
                    'do nothing
                ElseIf IS_CCN() Or IS_CCN_ECM() Then
                    'do nothing
                Else
                    ValToPrint = ValToPrint * FattPrezzo
                End If

                ValToPrint = SET_CHANGE(ValToPrint)

                ValToPrint = SetDecimals(ValToPrint)

                F = accNam(0)
                XLS_PrintLine0(-1, 1, 1)

                'PART
                If XlsPartCol > 0 Then
                    XlsWrtCell = objSheet.Cells(XlsRow, XlsPartCol)
                    ' JALRAREL shows "-" instead of a part code.
                    If IsUser("JALRAREL") Then
                        XlsWrtCell.Value = "-"
                    Else
                        XlsWrtCell.Value = "'" & Trim(Get_AccLin("PARTE"))
                    End If
                    XlsWrtCell.VerticalAlignment = 2
                End If

                ''ACCESSORY
                XlsWrtCell = objSheet.Cells(XlsRow, XlsSiglaCol)
                If IS_NEW_ACC() Then
                    a = Get_AccLin_NEW("SIGLA")
                Else
                    If IsUser("JALRAREL") Then
                        a = AccLin.SIGLA_USER
                        ' A blank user code falls back to the standard code in parentheses.
                        If Trim(a) = "" Then a = "(" & AccLin.SIGLA & ")"
                    ElseIf IsUser("MELREMEX") Then
                        a = Get_AccLin("SIGLA_USER")
                    ElseIf IsUser("QUAVEVEL") Then
                        a = AccLin.SIGLA_USER
                    Else
                        a = AccLin.SIGLA
                    End If
                End If

                If IsUser("RENSALIO OEM") Then
                    a = Trim(a)
                    ' The Mid statement overwrites the first two characters in place and keeps the
                    ' length, so "HTA5" becomes "RSA5".
                    If Left(a, 2) = "HT" Then Mid(a, 1) = "RS"
                ElseIf IsUser("GARRINIX") Then
                    'replace "HTA" with "SPPC"
                    a = Trim(a)
                    ' Unlike the RENSALIO case the code grows by one character: "HTA5" becomes
                    ' "SPPC5".
                    If Left(a, 3) = "HTA" Then a = "SPPC" & Mid$(a, 4)
                End If

                XlsWrtCell.Value = a
                XlsWrtCell.VerticalAlignment = 2

                'PREZZO
                'no need to search acc also for icons... but is better...
                Tot_accessory_price = Tot_accessory_price + ValToPrint * Give_Acc_Pieces(CodAcc)
                Tot_accessory_Quant = Tot_accessory_Quant + Give_Acc_Pieces(CodAcc)


                If XlsPriceCol > 0 Then
                    'this part shuold not be called
                    XlsWrtCell = objSheet.Cells(XlsRow, XlsPriceCol)
                    Xls_Apply_NUMBER_FORMAT(XlsWrtCell, 2)
                    XlsWrtCell.Value = ValToPrint
                    XlsWrtCell.VerticalAlignment = 2
                End If

                'quant
                If XlsQuantCol > 0 Then
                    'this part shuold not be called
                    XlsWrtCell = objSheet.Cells(XlsRow, XlsQuantCol)
                    XlsWrtCell.Value = Give_Acc_Pieces(CodAcc)
                    XlsWrtCell.VerticalAlignment = 2
                End If


                If XlsQxPrCol > 0 Then
                    XlsWrtCell = objSheet.Cells(XlsRow, XlsQxPrCol)
                    Xls_Apply_NUMBER_FORMAT(XlsWrtCell, 2)
                    XlsWrtCell.Value = "=" & XLS_ColumnName(XlsPriceCol) & CStr(XlsRow) & _
                          "*" & XLS_ColumnName(XlsQuantCol) & CStr(XlsRow)
                    XlsWrtCell.VerticalAlignment = 2
                End If


                If XlsScontoCol > 0 Then
                    'this part shuold not be called
                    XlsWrtCell = objSheet.Cells(XlsRow, XlsScontoCol)
                    Xls_Apply_NUMBER_FORMAT(XlsWrtCell, 2)
                    XlsWrtCell.Value = 100 - Sconto * 100
                    XlsWrtCell.VerticalAlignment = 2
                End If

                If XlsNettoCol > 0 Then
                    XlsWrtCell = objSheet.Cells(XlsRow, XlsNettoCol)
                    Xls_Apply_NUMBER_FORMAT(XlsWrtCell, 2)
                    If TYPE2_EXCEL_EXPORT Then
                        XlsWrtCell.Value = "=" & XLS_ColumnName(XlsQxPrCol) & CStr(XlsRow) & _
                            "*(100-" & XLS_ColumnName(XlsScontoCol) & CStr(XlsRow) & ")/100"
                    Else
                        ' Same net formula as the model row. t2 comes from that row or from the
                        ' fallback above.
                        XlsWrtCell.FormulaLocal = "=" & XCEL_LocalRound(XCEL_LANG_NUM) & _
                            "((" & XLS_ColumnName(XlsQxPrCol) & CStr(XlsRow) & _
                                  "*(100-" & XLS_ColumnName(XlsScontoCol) & CStr(XlsRow) & _
                                  ")/100);" & t2 & ")"
                    End If
                    XlsWrtCell.VerticalAlignment = 2
                End If
            End If
        Next

    End Sub

    '**************************************************
    '* Apply number format 
    '**************************************************
    Private Sub Xls_Apply_NUMBER_FORMAT(ByVal Cell1 As Object, Optional ByVal Decimals As Integer = 2)
        Dim dec As String
        ' Decimals 2 gives "0.00" (NumberFormat always uses "." as decimal separator); zero or less gives "0".
        If Decimals <= 0 Then
            dec = "0"
        Else
            ' Space then Replace yields Decimals zeros: 3 gives "000", and dec becomes "0.000".
            dec = Space(Decimals)
            dec = Replace(dec, " ", "0")
            dec = "0." & dec
        End If

        ' Clear wipes content and format, so this must run before the value is written. Running it
        ' afterward would erase the value.
        Cell1.Clear()
        Cell1.NumberFormat = dec

    End Sub

End Module
