' Appends a price table at the end of the Word document in ThisDocument. Its columns depend on
' InOff.StampoPrezNet and InOff.StampoPrezGross: six when both or neither are set, four for gross
' only and three for net only. WORD_PrtPrez writes a title row and a heading row from FramLin()
' texts, then a machine row unless AccesoriesSelection is set, then one row per selected
' accessory, then a totals row. Each price row adds its list total to PREZ_TOT_LIST and its
' discounted total to PREZ_TOT_NET, and the totals row prints those sums. The routine works
' through the shared Selection, rng, tbl and MyTableStyleName.
Option Compare Text
Option Strict Off
Option Explicit On

Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Validation
Imports SpreadsheetLight
Imports System.Data.OleDb
Imports System.IO.Ports
Imports System.Math
Imports System.Windows.Documents
Imports System.Windows.Controls
Imports System.Drawing
Imports Microsoft.Win32
Imports System.DirectoryServices
Imports System.Net.Mail
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports DocumentFormat.OpenXml.Math
Imports DocumentFormat.OpenXml.Drawing

Partial Module vbvar

    Private Sub WORD_PrtPrez()
        Dim LinR As Integer
        Dim wdCel As Integer
        Dim wdImcr As Integer
        Dim TAB_LARG_SING() As Integer
        Dim TAB_LARG_SING_1() As Integer
        Dim TAB_LARG_SING_2() As Integer
        Dim TAB_LARG_SING_3() As Integer
        Dim MyBorders As Object
        Dim numcols As Int16
        Dim numrows As Integer
        Dim MyTableWidth As Single
        Dim MyPageWidth As Single
        Dim MyLeftMargin As Single
        Dim MyRightMargin As Single
        Dim col_width_points As Single
        Dim FIN_COL As Boolean
        Dim i1 As Int16
        Dim j1 As Int16
        Dim J As Int16
        Dim k1 As Int16
        Dim tx As String
        Dim w1 As Single
        Dim h1 As Single
        Dim TAB(,) As String
        Dim SPLT() As String
        Dim KART As String
        Dim FMT As String
        Dim w2 As Single
        Dim h2 As Single
        Dim Cond1 As Integer
        Dim Cond2 As Integer

        LinR = 0
        wdCel = 1

        ' Column widths as percentages of the usable page width, one entry per printed column; the
        ' six-column set sums to 100.
        TAB_LARG_SING = {50, 10, 6, 12, 10, 12}
        TAB_LARG_SING_1 = {70, 10, 6, 12}
        TAB_LARG_SING_3 = {70, 6, 12}

        numcols = 6
        numrows = 6
        ' When neither flag is set, this default keeps all six columns, and the later column
        ' filters also keep every column.
        TAB_LARG_SING_2 = TAB_LARG_SING
        If InOff.StampoPrezNet And InOff.StampoPrezGross Then 'Con Net & Gross
        ElseIf InOff.StampoPrezGross Then 'Solo Gross
            TAB_LARG_SING_2 = TAB_LARG_SING_1
            numcols = 4
        ElseIf InOff.StampoPrezNet Then 'Solo Net
            TAB_LARG_SING_2 = TAB_LARG_SING_3
            numcols = 3
        End If

        ' Moves to the end of the document and types a new paragraph holding a space, so the table
        ' is placed below whatever the document already holds.
        Selection.EndOf(wdStory, wdMove)
        wdImcr = 0
        Selection.Collapse(Direction:=wdImcr)
        Selection.TypeParagraph()
        Selection.TypeText(" ")

        '---------------------------------------------------------------------------
        rng = ThisDocument.Content
        rng.Collapse(wdImcr)

        '--------------------------------------------------------------------------
        tbl = Selection.Tables.Add(rng, 1, numcols) 'Add table on rng with numcols
        ' The first row is marked as a heading row and rows may not split across pages, so a row
        ' never breaks over a page boundary.
        tbl.Rows(1).HeadingFormat = True
        tbl.Rows.AllowBreakAcrossPages = False

        '--------------------------------------------------------------------------
        If MyTableStyleName = "" Then
            'Style Creation
            MyTableStyleName = "MyTableStyle"
            ' The style is created only while MyTableStyleName is empty; later calls find the name
            ' set and reuse the same style.
            MyTableStyle = ThisDocument.Styles.Add(Name:=MyTableStyleName, Type:=3) '3 = table style

            'Additional formatting
            Cond1 = 4
            MyTableStyle.Table.Condition(Cond1).ParagraphFormat.KeepWithNext = True

            Cond2 = 0
            MyTableStyle.Table.Condition(Cond2).ParagraphFormat.KeepWithNext = True

        End If

        'Table Styles/Padding/Spacing
        'Table borders

        '--------------------------------------------------------------------------
        tbl.Style = MyTableStyleName
        tbl.LeftPadding = 4
        tbl.RightPadding = 4
        tbl.BottomPadding = 1
        tbl.TopPadding = 1

        MyBorders = tbl.Borders
        With MyBorders
            .Enable = 1
            .InsideLineStyle = 1
            .OutsideLineStyle = 7
        End With

        '---------------------------------------------------------------------------
        'PageSetup
        MyPageWidth = ThisDocument.PageSetup.PageWidth
        MyLeftMargin = ThisDocument.PageSetup.LeftMargin
        MyRightMargin = ThisDocument.PageSetup.RightMargin

        ' Usable width is page width minus both margins; for example 595 - 72 - 72 = 451 points,
        ' so 1% is 4.51 points.
        MyTableWidth = MyPageWidth - MyLeftMargin - MyRightMargin 'Table width in points
        col_width_points = MyTableWidth / 100 'Width of 1% of the table

        'Column widths as % of the table width
        tbl.Spacing = 0
        For i = 1 To numcols
            ' Arrays are zero-based while Word columns start at 1, hence i - 1; with 4.51 points
            ' per percent, a 50% first column is 225.5 points wide.
            tbl.Columns(i).Width = col_width_points * TAB_LARG_SING_2(i - 1)
        Next i

        '-------------------------------------------------------------
        '---------- Jactament del text de 1a Columna 
        'Setting the Format Alignment for column 1 LEFT
        tbl.Cell(wdCel, 1).Range.ParagraphFormat.Alignment = 0 'wdAlignParagraphLeft

        'Setting the Format Alignment for column 2 to numcols CENTER
        For i = 2 To numcols
            tbl.Cell(wdCel, i).Range.ParagraphFormat.Alignment = 1 'wdAlignParagraphCenter
        Next

        ' The texts for the title, heading and totals rows come from the FramLin() calls that
        ' follow.
        FrameParm(33) 'PRIMER FRAME LINE

        '-------------------------------------------------------------
        '---------- 1ª Fila de la taula
        u = "0.00" : F = FramLin() + " " + Valuta : KART = FramLin() + " " + Valuta
        If InOff.StampoPrezNet Then F = KART
        If Microsoft.VisualBasic.Left(F, 1) = "!" Then F = Mid(F, 2) 'Borem el "!"
        ' The title goes in cell 1 only; the row is merged across all columns at the end.
        tbl.Cell(wdCel, 1).Range.Text = F : tbl.Rows.Add() : wdCel = wdCel + 1

        '---------------------------------------------------------------------------------
        '---Afegim cada factor als camps corresponents --------------------------------
        '	Camps amb tabulació
        ReDim TAB(numrows, 3)
        For J = 1 To 3 Step 1

            F = FramLin()
            ' Only the third heading line goes through REPLACE_CARRENCY_SYMBOLS.
            If J = 3 Then F = REPLACE_CARRENCY_SYMBOLS(F)

            ' Each line must split on "@" into at least numrows (6) fields, since SPLT(k1 - 1) is
            ' read for every kept column.
            SPLT = Split(F, "@")
            i1 = 0

            ' Hidden columns are skipped so TAB is packed; with net only, fields 1, 3 and 6 land
            ' in TAB(1), TAB(2) and TAB(3). i1 restarts for each line and ends as the count of
            ' printed columns.
            For k1 = 1 To numrows Step 1
                FIN_COL = True
                If InOff.StampoPrezNet And InOff.StampoPrezGross Then 'Con Net & Gross
                ElseIf InOff.StampoPrezGross Then
                    If k1 > 4 Then FIN_COL = False 'Amaguem NET
                ElseIf InOff.StampoPrezNet Then
                    If k1 = 2 Then FIN_COL = False
                    If k1 = 4 Then FIN_COL = False
                    If k1 = 5 Then FIN_COL = False
                End If
                If FIN_COL Then
                    i1 = i1 + 1
                    TAB(i1, J) = Trim(SPLT(k1 - 1))
                End If
            Next
        Next

        ' Starts at column 2, so the heading row's first cell stays empty. Fragments "Pre-", "zzo"
        ' and "€" give "Prezzo € ": a trailing "-" joins the next fragment without a space.
        For k1 = 2 To i1
            F = ""
            For J = 1 To 3
                tx = TAB(k1, J)
                If tx.EndsWith("-") Then
                    'Es un valor sense decimals, tallem la "-" bastarda
                    tx = tx.Substring(0, tx.Length - 1)
                    F = F & tx
                Else
                    F = F & tx & " "
                End If
            Next

            'Diem el text de la fila, columna actuals.----
            tbl.Cell(wdCel, k1).Range.Text = F
        Next

        '----------------------------------------------
        FMT = "0.00"
        '---------- 2ª Fila de la taula la gran de dades
        If AccesoriesSelection Then
            ' Accessories-only output prints no machine row, so both totals start from zero.
            PREZ_TOT_LIST = 0 : PREZ_TOT_NET = 0
        Else

            'Prepare the text		
            F = MODEL_NAME_TO_PREZ() 'Nom curt centrat de la màquina
            GiveModelPrice() 'Calcula el preu de la màquina
            ' For this one user check the warehouse code is left out; otherwise it follows the
            ' model name in parentheses.
            If IsUser("JALRAREL MELREMEX") Then
            Else
                F = F & " (" & CodiceMagaz & ")"
            End If

            'Add Line    
            tbl.Rows.Add()
            wdCel = wdCel + 1

            'Print values
            tbl.Cell(wdCel, 1).Range.Text = F
            tbl.Cell(wdCel, 1).BottomPadding = LinR

            w1 = ValToPrint
            w2 = NumUnit
            ' List total is unit price times quantity, and the net total is the list total times
            ' Sconto, rounded by SetDecimals: 1200 × 2 = 2400, and with Sconto 0.75 the net is
            ' SetDecimals(1800).
            h1 = w1 * w2 'Preu de llista total
            h2 = SetDecimals(h1 * Sconto) 'Preu net total arrodonit
            PREZ_TOT_LIST = h1
            PREZ_TOT_NET = h2

            j1 = 1
            For i = 2 To 6 Step 1
                If i = 2 Then F = Format(w1, FMT)
                If i = 3 Then F = Format(w2, "0")
                If i = 4 Then F = Format(h1, FMT)
                ' Sconto is the fraction that is paid, so the printed discount percentage is 100 -
                ' Sconto × 100; 0.75 prints 25.00.
                If i = 5 Then F = Format(100 - Sconto * 100, FMT)
                If i = 6 Then F = Format(h2, FMT)

                FIN_COL = True
                ' The same filter as the heading row: gross only keeps columns 2–4, net only keeps
                ' quantity (3) and net total (6), so values line up with their headings.
                If InOff.StampoPrezNet And InOff.StampoPrezGross Then '- Con Net & Gross
                ElseIf InOff.StampoPrezGross Then
                    If i > 4 Then FIN_COL = False 'Amaguem NET
                ElseIf InOff.StampoPrezNet Then
                    If i = 2 Then FIN_COL = False 'Amaguem Prezi PVP
                    If i = 4 Then FIN_COL = False
                    If i = 5 Then FIN_COL = False
                End If

                If FIN_COL Then
                    ' j1 packs the kept values into consecutive table columns starting at 2.
                    j1 = j1 + 1
                    tbl.Cell(wdCel, j1).Range.Text = F
                End If

            Next i
        End If

        '---------------------------------------------------------------------------------
        '-----ACCESSORIS FRED----------- 

        Dim BBn As Integer = GET_Num_Acc()
        Dim BBz As Boolean
        For CodAcc = 1 To BBn Step 1

            BBz = AccessoriesCalcs.IsAccSelected(CodAcc)

            If BBz Then

                'PRINT ACC CODE
                ValToPrint = AcsrPrice(CodAcc)
                ' Accessory prices are multiplied by FattPrezzo unless IS_MTL(), IS_CCN() or
                ' IS_CCN_ECM() is true.
                If IS_MTL() Then
                ElseIf IS_CCN() Or IS_CCN_ECM() Then
                Else
                    ValToPrint = ValToPrint * FattPrezzo
                End If

                'CORRECCIO IMPORT
                ValToPrint = Set_CHANGE(ValToPrint)
                ValToPrint = SetDecimals(ValToPrint)


                'Add Line    
                tbl.Rows.Add()
                wdCel = wdCel + 1

                tbl.Cell(wdCel, 1).BottomPadding = LinR

                'Print values
                F = accNam(2) 'Accessories model number(s)
                tbl.Cell(wdCel, 1).Range.Text = F


                w1 = ValToPrint
                ' The quantity comes from AccessoriesCalcs for this accessory rather than from
                ' NumUnit.
                w2 = AccessoriesCalcs.Give_Acc_Pieces(CodAcc)
                h1 = w1 * w2 'Preu de llista total
                h2 = SetDecimals(h1 * Sconto) 'Preu net total arrodonit
                PREZ_TOT_LIST = PREZ_TOT_LIST + h1
                PREZ_TOT_NET = PREZ_TOT_NET + h2

                j1 = 1
                For i = 2 To 6 Step 1
                    If i = 2 Then F = Format(w1, FMT)
                    If i = 3 Then F = Format(w2, "0")
                    If i = 4 Then F = Format(h1, FMT)
                    If i = 5 Then F = Format(100 - Sconto * 100, FMT)
                    If i = 6 Then F = Format(h2, FMT)

                    FIN_COL = True
                    If InOff.StampoPrezNet And InOff.StampoPrezGross Then 'Con Net & Gross
                    ElseIf InOff.StampoPrezGross Then
                        If i > 4 Then FIN_COL = False 'Amaguem NET
                    ElseIf InOff.StampoPrezNet Then
                        If i = 2 Then FIN_COL = False 'Amaguem Prezi PVP
                        If i = 4 Then FIN_COL = False
                        If i = 5 Then FIN_COL = False
                    End If
                    If FIN_COL Then
                        j1 = j1 + 1
                        tbl.Cell(wdCel, j1).Range.Text = F
                    End If

                Next i
            End If

        Next CodAcc
        '---------------------------------------------------------------------------------

        'Totals Header
        tbl.Rows.Add()
        wdCel = wdCel + 1
        tbl.Cell(wdCel, 1).Range.Text = FramLin()
        ' The gross total sits in column 4 whenever gross prices print. The net total goes to
        ' column 6 with both flags and to column 3 with net only; with neither flag set, no totals
        ' are written.
        j1 = 4

        If InOff.StampoPrezGross Then
            tbl.Cell(wdCel, j1).Range.Text = Format(PREZ_TOT_LIST, u)
        End If

        If InOff.StampoPrezNet And InOff.StampoPrezGross Then
            j1 = 6
        ElseIf InOff.StampoPrezNet Then 'Nomes Net()
            j1 = 3
        End If
        '------TOTAL VALUE NET---------------------------------------------------------------------
        If InOff.StampoPrezNet Then tbl.Cell(wdCel, j1).Range.Text = Format(PREZ_TOT_NET, u)

        '---------------------------------------------------------------------------------
        tbl.Rows(1).Shading.BackgroundPatternColor = &HC4E4FF    'Ordre Fons Crem

        ' Alternating of lines if it is the case----------------------
        For J = 2 To wdCel
            ' J Mod 2 is nonzero for odd J, so rows 3, 5, … are grey and the heading row 2 stays
            ' unshaded.
            If J Mod 2 Then tbl.Rows(J).Shading.BackgroundPatternColor = &HE0E0E0
            tbl.Rows(J).Alignment = 1
        Next J

        '---------------------------------------------
        'Mergem cel.les de la primera fila
        tbl.Cell(1, 1).merge(tbl.Cell(1, numcols))
        tbl.Cell(1, 1).Range.ParagraphFormat.Alignment = 1 ' Centers the cell
        tbl.Cell(1, 1).Range.Font.Bold = True
        tbl.Rows.Alignment = 1

        ' Leaves the Selection after the table, so later output follows it.
        Selection.EndOf(wdStory, wdMove)
        Selection.Collapse(Direction:=wdImcr)

    End Sub

End Module
