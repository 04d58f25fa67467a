' Exports the current offer to a new Excel workbook through late-bound COM automation. XLS_EXPORT
' is the entry point. It checks that Excel is usable and starts or reuses an Excel instance. It
' then picks a per-user logo and column layout, calls XLS_Titolo and XLS_PrintHeaderPrez, and
' calls XLS_SetDataOfOnePos and XLS_PrtPrez for each offer position before adding totals, an
' optional summary and the user's address. The module-level column indices, the XlsRow cursor and
' the sum range are shared state, so XLS_Define_Logo, XLS_Define_Columns and the position loop
' must run in that order before the totals use them. Option Compare Text makes the = string
' comparisons here ignore case.
Option Compare Text

Imports System.Math

Partial Module vbvar

    ''' <summary>
    ''' Holds ActualPos across the export, because the position loop overwrites ActualPos;
    ''' XLS_EXPORT restores it in its Finally block even when an error escapes.
    ''' </summary>
    Dim SaveActualPos As Short

    ''' <summary>
    ''' Late-bound references to the Excel application, the new workbook and its first sheet; all
    ''' three are Object, are set by XLS_StartExcel and are reset to Nothing when XLS_EXPORT ends.
    ''' </summary>
    Dim objExcel, objWorkbook, objSheet As Object
    ''' <summary>
    ''' Sheet column numbers, 1-based, filled by XLS_Define_Columns; a value of 0 marks a field the
    ''' current layout does not write. XlsDescrNumOfCols is how many columns the description spans.
    ''' </summary>
    Dim XlsDescrNumOfCols As Integer
    Dim XlsSiglaCol As Integer
    Dim XlsPartCol As Integer
    Dim XlsPriceCol, XlsQuantCol, XlsQxPrCol, XlsScontoCol As Integer
    Dim XlsNettoCol, XlsAddressCol As Integer
    ''' <summary>
    ''' XlsSumFrom and XlsSumTo bound the rows summed by the total formulas; XlsRow_after_logo
    ''' records the first row below the logo, as chosen by XLS_Define_Logo.
    ''' </summary>
    Dim XlsSumFrom, XlsSumTo, XlsRow_after_logo As Integer

    ''' <summary>
    ''' Set by XLS_Define_Logo; XLS_InsertLogo replaces a resource name held here with the path of
    ''' the extracted file.
    ''' </summary>
    Dim LOGO_FILE_PATH As String
    Dim LOGO_SCALE_FACTOR As Single

    ''' <summary>
    ''' Selects the xls or xlsx layout; XLS_Define_Columns collapses the description columns only
    ''' for xlsx.
    ''' </summary>
    Dim Excel_Format As Excel_Formats

    ''' <summary>
    ''' Writes one bold total cell at XlsRow in column col, with number format 2, holding a sum over
    ''' rows XlsSumFrom to XlsSumTo of that same column. FormulaLocal is used because the function
    ''' name comes from XCEL_LocalSum for the configured language; column 14 with rows 9 to 11 gives
    ''' "=&lt;local sum&gt;(N9:N11)". Under On Error Resume Next, any failing step is skipped and
    ''' the remaining steps still run.
    ''' </summary>
    Private Sub XlsOneTotalVal(ByVal col As Integer)
        Dim XlsColName As String
        Dim TmpObj As Object

        On Error Resume Next
        XlsColName = XLS_ColumnName(col)
        TmpObj = objSheet.Cells(XlsRow, col)
        Xls_Apply_NUMBER_FORMAT(TmpObj, 2)
        TmpObj.FormulaLocal = "=" & XCEL_LocalSum(XCEL_LANG_NUM) & "(" & XlsColName & XlsSumFrom & ":" & XlsColName & XlsSumTo & ")"
        TmpObj.VerticalAlignment = 2
        TmpObj.Font.Bold = True
    End Sub

    ''' <summary>
    ''' Writes the total label through the shared F text and XLS_PrintLine0, then bolds the
    ''' description cell of whatever row XlsRow then holds. It puts sum formulas for columns
    ''' XlsQxPrCol and XlsNettoCol in that same row. It relies on XLS_EXPORT having set XlsSumFrom
    ''' and XlsSumTo first.
    ''' </summary>
    Private Sub XlsTotalLine()

        F = "Total amount"
        If IsUser("MELREMEX") Then F = "Order total amount"
        XLS_PrintLine0(-1, 1, 1)
        objSheet.Cells(XlsRow, XlsDescrCol).Font.Bold = True

        XlsOneTotalVal(XlsQxPrCol)
        XlsOneTotalVal(XlsNettoCol)
    End Sub

    ''' <summary>
    ''' Runs only when PrintUserData is set. It skips two rows, then writes a frame line, a blank
    ''' line and the user's settings fields, one line per XLS_PrintLine0 call, all in XlsAddressCol.
    ''' Each line is passed through F, so F is assigned before every call.
    ''' </summary>
    Private Sub XlsAddressLines()
        If My_Settings.PrintUserData Then
            XlsRow += 2
            FrameParm(97)
            F = FramLin()
            XLS_PrintLine0(XlsAddressCol, 1, 1)
            F = ""
            XLS_PrintLine0(XlsAddressCol, 1, 1)
            F = My_Settings.Nome
            XLS_PrintLine0(XlsAddressCol, 1, 1)
            F = My_Settings.Cognome
            XLS_PrintLine0(XlsAddressCol, 1, 1)
            F = My_Settings.Societa
            XLS_PrintLine0(XlsAddressCol, 1, 1)
            F = My_Settings.Indirizzo
            XLS_PrintLine0(XlsAddressCol, 1, 1)
            ' Empty parts still leave their separators: with CAP, Citta and Provincia all empty,
            ' the line is "  ()".
            F = My_Settings.CAP & " " & My_Settings.Citta & " (" & My_Settings.Provincia & ")"
            XLS_PrintLine0(XlsAddressCol, 1, 1)
            F = My_Settings.Stato
            XLS_PrintLine0(XlsAddressCol, 1, 1)
            F = "Tel. " & My_Settings.Telefono & " - Fax " & My_Settings.Fax
            XLS_PrintLine0(XlsAddressCol, 1, 1)
            F = "e-mail: " & My_Settings.Email
            XLS_PrintLine0(XlsAddressCol, 1, 1)
        End If
    End Sub

    ''' <summary>
    ''' Converts a 1-based column number to its letter name in bijective base 26: the remainder
    ''' picks the rightmost letter, and subtracting 1 after the division gives 26 letters per digit
    ''' with no zero. For 28, x1 = 27 gives B, then x1 = 27 \ 26 - 1 = 0 gives A, so the result is
    ''' "AB"; 14 gives "N"; values below 1 return an empty string.
    ''' </summary>
    Private Function XLS_ColumnName(ByVal col As Long) As String
        Dim x1 As Integer

        XLS_ColumnName = ""
        x1 = col - 1
        Do Until x1 < 0
            XLS_ColumnName = Chr(Asc("A") + (x1 Mod 26)) + XLS_ColumnName
            x1 = x1 \ 26 - 1
        Loop
    End Function

    ''' <summary>
    ''' Entry point for the export. It fixes the format to xls, asks XLS_Verify_Version whether
    ''' Excel can be used, and stops with a message if ExcelUnavailableMsg is non-empty. Otherwise
    ''' it builds the sheet inside Try, so Finally always hands Excel back to the user and restores
    ''' ActualPos. There is no Catch, so errors still reach the caller after that cleanup.
    ''' </summary>
    Public Sub XLS_EXPORT()
        Dim i As Short

        Excel_Format = Excel_Formats.xls
        XLS_Verify_Version(objExcel)
        If ExcelUnavailableMsg <> "" Then
            MsgBox(ExcelUnavailableMsg, MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' Saved before Try so that the restore in Finally has a value even if startup fails.
        SaveActualPos = ActualPos
        Try
            XLS_StartExcel()

            XLS_Define_Logo()
            XLS_InsertLogo()
            XLS_Define_Columns()

            'salvataggio ActualPos corretto
            SaveActualPos = ActualPos

            'con larghezza colonna descrizioni x 12
            If IsUser("GARRINIX") Then
                ' GARRINIX has a single description column (see XLS_Define_Columns), so that
                ' column is widened instead of spanning several columns.
                objSheet.Columns(XlsDescrCol).ColumnWidth = objSheet.Columns(XlsDescrCol).ColumnWidth * 12
            End If
            'con larghezza colonna numeri codice (sigla) x 1.6
            objSheet.Columns(XlsSiglaCol).ColumnWidth = objSheet.Columns(XlsSiglaCol).ColumnWidth * 1.6

            XLS_Titolo()
            XLS_PrintHeaderPrez()

            ' Each export starts its running totals at zero; the loop below clears entries 0 to 25
            ' of both fancoil arrays.
            Tot_accessory_price = 0
            Tot_accessory_Quant = 0

            For i = 0 To 25
                Tot_fancoil_price(i) = 0.0
                Tot_fancoil_Quant(i) = 0
            Next

            ' The sum range starts on the row after the header and ends on whatever row XlsRow
            ' holds after the last position. A header ending on row 8, followed by positions
            ' filling rows 9 to 11, gives the range 9 to 11 for XlsOneTotalVal.
            XlsSumFrom = XlsRow + 1
            ' ActualPos is the shared selector read by the per-position routines, so it is set to
            ' each position from 1 to NumOfPositions in turn.
            For i = 1 To InOff.NumOfPositions
                ActualPos = i
                XLS_SetDataOfOnePos()
                XLS_PrtPrez()
            Next
            XlsSumTo = XlsRow

            ' GARRINIX gets no totals, summary or address block.
            If IsUser("GARRINIX") Then
                'senza right footer
            Else
                XlsTotalLine()

                'La stampa del riepilogo è richiesta per Melremex
                If IsUser("MELREMEX") Then
                    XlsSummaryTable()
                End If

                XlsAddressLines()
            End If

        Finally
            ' During the build Excel was hidden, with alerts and screen updating off. They are
            ' switched back on here whether or not the build succeeded, so the user sees the
            ' workbook.
            If objExcel IsNot Nothing Then
                objExcel.Visible = True
                objExcel.DisplayAlerts = True
                objExcel.ScreenUpdating = True
            End If

            ' The references are dropped, and Revoke pairs with the MessageFilter.Register call in
            ' XLS_StartExcel.
            objSheet = Nothing
            objWorkbook = Nothing
            objExcel = Nothing
            MessageFilter.Revoke()
            ActualPos = SaveActualPos
        End Try

    End Sub

    ''' <summary>
    ''' Gets an Excel instance, reusing objExcel if one is held, and replaces it with a new one if
    ''' setting Visible raises error &amp;H1CE. It then registers the message filter, turns off
    ''' alerts and screen updating, and checks the Office language against XCEL_LANG_NUM. Last, it
    ''' creates the workbook and sheet that all later writes use.
    ''' </summary>
    Private Sub XLS_StartExcel()

        If IsNothing(objExcel) Then objExcel = CreateObject("Excel.Application")

        ' Unless the &H1CE branch runs, On Error Resume Next stays in force for the rest of this
        ' sub, so later failing calls are skipped rather than raised.
        On Error Resume Next

        objExcel.Visible = False
        If Err.Number = &H1CE Then
            Err.Clear()
            On Error GoTo 0
            objExcel = CreateObject("Excel.Application")
            objExcel.Visible = False
        End If

        MessageFilter.Register()

        objExcel.DisplayAlerts = False
        objExcel.ScreenUpdating = False

        Dim Current_XcelLanguage As Integer
        Dim Must_XcelLanguage As Integer
        Dim Verify_XcelLanguage, Suggest_XcelLanguage As Integer
        Dim Msg As String

        ' LanguageId(2) reads the Office user-interface language as a Windows locale ID.
        Current_XcelLanguage = objExcel.LanguageSettings.LanguageId(2)
        Must_XcelLanguage = XCEL_LANG_NUM

        ' Verify_XcelLanguage ends as 1 when the locale matches XCEL_LANG_NUM. It ends as 0 on a
        ' mismatch, with Suggest_XcelLanguage naming the expected setting, and as 2 for a locale
        ' that is not listed. Locale 1031 with XCEL_LANG_NUM = 6 gives 0, with suggestion 2.
        Verify_XcelLanguage = 1
        Select Case Current_XcelLanguage
            Case 1033 'Inglese (US)
                If Must_XcelLanguage <> 0 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 0
                End If
            Case 2057 'Inglese (UK)
                If Must_XcelLanguage <> 0 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 0
                End If
            Case 3081 'Inglese (Australia)
                If Must_XcelLanguage <> 0 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 0
                End If
            Case 10249 'Inglese (Belize)
                If Must_XcelLanguage <> 0 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 0
                End If
            Case 4105 'Inglese (Canada)
                If Must_XcelLanguage <> 0 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 0
                End If
            Case 9225 'Inglese (Caraibi)
                If Must_XcelLanguage <> 0 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 0
                End If
            Case 14345 'Inglese (Indonesia)
                If Must_XcelLanguage <> 0 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 0
                End If
            Case 6153 'Inglese (Irlanda)
                If Must_XcelLanguage <> 0 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 0
                End If
            Case 8201 'Inglese (Giamaica)
                If Must_XcelLanguage <> 0 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 0
                End If
            Case 5129 'Inglese (Nuova Zelanda)
                If Must_XcelLanguage <> 0 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 0
                End If
            Case 13321 'Inglese (Filippine)
                If Must_XcelLanguage <> 0 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 0
                End If
            Case 7177 'Inglese (Sudafrica)
                If Must_XcelLanguage <> 0 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 0
                End If
            Case 11273 'Inglese (Trinidad)
                If Must_XcelLanguage <> 0 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 0
                End If
            Case 12297 'Inglese (Zimbabwe)
                If Must_XcelLanguage <> 0 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 0
                End If
            Case 1043 'Olandese (Belgio)
                If Must_XcelLanguage <> 1 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 1
                End If
            Case 1031 'Tedesco (Germania)
                If Must_XcelLanguage <> 2 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 2
                End If
            Case 3079 'Tedesco (Austria)
                If Must_XcelLanguage <> 2 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 2
                End If
            Case 5127 'Tedesco (Liechtenstein)
                If Must_XcelLanguage <> 2 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 2
                End If
            Case 4103 'Tedesco (Lussemburgo)
                If Must_XcelLanguage <> 2 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 2
                End If
            Case 2055 'Tedesco (Svizzera)
                If Must_XcelLanguage <> 2 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 2
                End If
            Case 1036 'Francese (Francia)
                If Must_XcelLanguage <> 3 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 3
                End If
            Case 3084 'Francese (Canada)
                If Must_XcelLanguage <> 3 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 3
                End If
            Case 5132 'Francese (Lussemburgo)
                ' Here Suggest_XcelLanguage is set even when the setting already matches; it is
                ' shown only on a mismatch, so the result is the same.
                Suggest_XcelLanguage = 3
                If Must_XcelLanguage <> 3 Then
                    Verify_XcelLanguage = 0
                End If
            Case 6156 'Francese (Monaco)
                Suggest_XcelLanguage = 3
                If Must_XcelLanguage <> 3 Then
                    Verify_XcelLanguage = 0
                End If
            Case 4108 'Francese (Svizzera)
                If Must_XcelLanguage <> 3 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 3
                End If
            Case 1034 'Spagnolo (Spagna)
                If Must_XcelLanguage <> 4 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 4
                End If
            Case 1035 'Finlandese (Finlandia)
                If Must_XcelLanguage <> 5 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 5
                End If
            Case 1040 'Italiano (Italia)
                If Must_XcelLanguage <> 6 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 6
                End If
            Case 2064 'Italiano (Svizzera)
                If Must_XcelLanguage <> 6 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 6
                End If
            Case 1053 'Svedese (Svezia)
                If Must_XcelLanguage <> 7 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 7
                End If
            Case 2070 'Portoghese (Portogallo)
                If Must_XcelLanguage <> 8 Then
                    Verify_XcelLanguage = 0
                    Suggest_XcelLanguage = 8
                End If

            ' Suggest_XcelLanguage keeps its default of 0 here, but the message for code 2 does
            ' not show it.
            Case Else
                Verify_XcelLanguage = 2
        End Select

        ' Msg labels the configured XCEL_LANG_NUM as the actual setting and the value derived from
        ' Excel's locale as the correct one; it is shown only when Verify_XcelLanguage is 0.
        Msg = vbCr & "Actual setting: " & XCEL_LANGS(Must_XcelLanguage)
        Msg &= vbCr & "Correct setting: " & XCEL_LANGS(Suggest_XcelLanguage)

        ' GARRINIX never sees either message; for every other user the export goes on after the
        ' message.
        If IsUser("GARRINIX") Then
        Else

            If Verify_XcelLanguage = 0 Then
                MsgBox("For a correct export to MS Excel, please set the installed MS Office version language in the initial configuration input of the program." & Msg)
            Else
                If Verify_XcelLanguage = 2 Then
                    MsgBox("Cannot make a correct export to MS Excel, because of the installed MS Office version language.")
                End If
            End If

        End If

        ' The workbook is created whatever the language check found, and its first sheet becomes
        ' objSheet for all later writes.
        objWorkbook = objExcel.Workbooks.Add
        objSheet = objWorkbook.Sheets(1)
    End Sub

    ''' <summary>
    ''' Sets the sheet column of each output field, first to the defaults and then to per-user
    ''' overrides. For xlsx with a multi-column description, the description shrinks to one column
    ''' and the address moves to the description column. Every used column then shifts left by
    ''' XlsDescrNumOfCols - 1: with the defaults, 8 description columns give a shift of 7, so sigla
    ''' 10 becomes 3 and netto 16 becomes 9, while columns at 0 stay 0.
    ''' </summary>
    Private Sub XLS_Define_Columns()
        XlsDescrCol = 2
        XlsAddressCol = 4
        XlsDescrNumOfCols = 8
        XlsSiglaCol = 10
        XlsPartCol = 11
        XlsPriceCol = 12
        XlsQuantCol = 13
        XlsQxPrCol = 14
        XlsScontoCol = 15
        XlsNettoCol = 16

        ' GARRINIX keeps only the description and sigla columns; the zeros mark fields that are
        ' not written.
        If IsUser("GARRINIX") Then
            XlsDescrCol = 2
            XlsAddressCol = 0
            XlsDescrNumOfCols = 1
            XlsSiglaCol = 3
            XlsPartCol = 0
            XlsPriceCol = 0
            XlsQuantCol = 0
            XlsQxPrCol = 0
            XlsScontoCol = 0
            XlsNettoCol = 0

        ElseIf IsUser("JALRAREL") Then
            ' JALRAREL drops the part column and moves the price through netto columns one column
            ' left.
            XlsDescrCol = 2
            XlsAddressCol = 4
            XlsDescrNumOfCols = 8
            XlsSiglaCol = 10
            XlsPartCol = 0
            XlsPriceCol = 11
            XlsQuantCol = 12
            XlsQxPrCol = 13
            XlsScontoCol = 14
            XlsNettoCol = 15
        End If

        If Excel_Format = Excel_Formats.xlsx Then
            If XlsDescrNumOfCols > 1 Then
                XlsDescrCol = 2
                XlsAddressCol = XlsDescrCol

                If XlsSiglaCol > 0 Then XlsSiglaCol -= XlsDescrNumOfCols - 1
                If XlsPartCol > 0 Then XlsPartCol -= XlsDescrNumOfCols - 1
                If XlsPriceCol > 0 Then XlsPriceCol -= XlsDescrNumOfCols - 1
                If XlsQuantCol > 0 Then XlsQuantCol -= XlsDescrNumOfCols - 1
                If XlsQxPrCol > 0 Then XlsQxPrCol -= XlsDescrNumOfCols - 1
                If XlsScontoCol > 0 Then XlsScontoCol -= XlsDescrNumOfCols - 1
                If XlsNettoCol > 0 Then XlsNettoCol -= XlsDescrNumOfCols - 1
                XlsDescrNumOfCols = 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Chooses the logo, its scale factor and the first writable row for each user. Users without a
    ''' logo start at row 2 and leave LOGO_SCALE_FACTOR unchanged. LOGO_FILE_PATH is cleared first
    ''' because XLS_InsertLogo overwrites it with a file path, so a value from an earlier export is
    ''' not reused.
    ''' </summary>
    Private Sub XLS_Define_Logo()

        LOGO_FILE_PATH = ""
        If IsUser("JALRAREL") Then
            ' Under Option Compare Text this comparison ignores case.
            If PROG_USER2 = "DRAVIRIA" Then
                LOGO_FILE_PATH = "PELNEDOR.logo DRAVIRIA.jpg"
            Else
                LOGO_FILE_PATH = "PELNEDOR.MarchioJALRAREL-1.jpg"
            End If
            LOGO_SCALE_FACTOR = 9.090909
            XlsRow = 6

        ElseIf IsUser("QUAVEVEL") Then
            LOGO_FILE_PATH = "PELNEDOR.logo.bmp"
            LOGO_SCALE_FACTOR = 4.0
            XlsRow = 6

        ElseIf IsUser("MELREMEX") Then
            LOGO_FILE_PATH = "PELNEDOR.LOGO_MELREMEX.jpg"
            LOGO_SCALE_FACTOR = 4.0
            XlsRow = 6

        ElseIf IsUser("GARRINIX") Then
            LOGO_FILE_PATH = "PELNEDOR.Logo_Obrevel.jpg"
            LOGO_SCALE_FACTOR = 5.0
            XlsRow = 6

        ElseIf IsUser("SYROTOR") Then
            LOGO_FILE_PATH = "PELNEDOR.Syrotor.jpg"
            LOGO_SCALE_FACTOR = 5.0
            XlsRow = 6

        ElseIf IsUser("MILAZO") Then
            LOGO_FILE_PATH = "PELNEDOR.HO_Logo_4c_rot.jpg"
            LOGO_SCALE_FACTOR = 2.0
            XlsRow = 6

        ElseIf IsUser("GARREREL") Then
            LOGO_FILE_PATH = "PELNEDOR.LOGO_CATALOGO.JPG"
            LOGO_SCALE_FACTOR = 5.0
            XlsRow = 7

        Else
            XlsRow = 2

        End If

        ' From here on, XlsRow is the first row below the logo area.
        XlsRow_after_logo = XlsRow

    End Sub

    ''' <summary>
    ''' Places the logo chosen by XLS_Define_Logo on objSheet at left 60 and top 10. Names
    ''' containing "PELNEDOR." are embedded resources that RESOURCE_TO_FILE first writes to a file.
    ''' If Dir cannot find the path, the routine shows a message and adds no logo, but the export
    ''' goes on.
    ''' </summary>
    Private Sub XLS_InsertLogo()
        ' Inserimento del LOGO

        Dim XLS_LOGO_WIDTH, XLS_LOGO_HEIGHT As Single

        If LOGO_FILE_PATH = "" Then Exit Sub

        If LOGO_FILE_PATH.Contains("PELNEDOR.") Then LOGO_FILE_PATH = RESOURCE_TO_FILE(LOGO_FILE_PATH)
        If Dir(LOGO_FILE_PATH) = "" Then
            MsgBox("MISSING file for LOGO")
            Exit Sub
        End If

        ' Pixel size of each user's logo; these branches pair with the users listed in
        ' XLS_Define_Logo.
        If IsUser("JALRAREL") Then
            XLS_LOGO_WIDTH = 1482.0
            XLS_LOGO_HEIGHT = 498.0

        ElseIf IsUser("QUAVEVEL") Then
            XLS_LOGO_WIDTH = 408.0
            XLS_LOGO_HEIGHT = 150.0

        ElseIf IsUser("MELREMEX") Then
            XLS_LOGO_WIDTH = 600.0
            XLS_LOGO_HEIGHT = 201.0

        ElseIf IsUser("GARRINIX") Then
            XLS_LOGO_WIDTH = 700.0
            XLS_LOGO_HEIGHT = 146.0

        ElseIf IsUser("SYROTOR") Then
            XLS_LOGO_WIDTH = 903.0
            XLS_LOGO_HEIGHT = 262.0

        ElseIf IsUser("MILAZO") Then
            XLS_LOGO_WIDTH = 200.0
            XLS_LOGO_HEIGHT = 71.0

        ElseIf IsUser("GARREREL") Then
            XLS_LOGO_WIDTH = 600.0
            XLS_LOGO_HEIGHT = 340.0

        End If

        ' Pixel size divided by the per-user factor gives the size in points. For JALRAREL, 1482 /
        ' 9.090909 is about 163 and 498 / 9.090909 is about 54.8.
        XLS_LOGO_WIDTH /= LOGO_SCALE_FACTOR
        XLS_LOGO_HEIGHT /= LOGO_SCALE_FACTOR

        ' The picture is not linked to the file and is saved with the workbook; GetFullPath
        ' resolves a relative path against this process's current directory before Excel receives
        ' it.
        objSheet.Shapes.AddPicture(IO.Path.GetFullPath(LOGO_FILE_PATH), False, True, 60, 10, XLS_LOGO_WIDTH, XLS_LOGO_HEIGHT)

    End Sub

End Module
