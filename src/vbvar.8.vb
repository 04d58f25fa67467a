' Appends a table of operating data to the end of the Word document, with a merged bold header row
' followed by label and value rows. After FrameParm(27), each line of row text comes from
' successive FramLin() calls. The AT lambda splits each line into the label F and the number
' format u, which the next row block writes into its row. Every block reads its line even when its
' row is skipped, so the order of the reads must stay as it is. The table style is created on the
' first call and reused afterwards through MyTableStyleName.
Option Compare Text

Imports PELNEDOR.COMMANDS

Partial Module vbvar

    Private Sub WORD_PrtOpDat1Speed()

        Dim J As Short
        Dim r As Integer
        Dim CondIdx As Integer
        Dim CollapseDir As Integer
        Dim EndOfSpeedCell As Integer
        Dim EndOfCell As Short


        'Declarations
        Dim W As Single
        Dim WW As Object
        Dim Total As Single
        Dim haut As Single
        Dim SpedTitle$
        Dim OpDatTitle$ 'riga con i Titoli cioe Press -Temp - etc
        Dim GlycolFmt As String


        ' Splits u at its first "#": the text before it becomes label F and the text from "#" up
        ' to the next space becomes format u, with each "#" turned to a space and trimmed. For
        ' example "Temp: \ °C #0.0 x" gives F = "Temp °C" and u = "0.0". With no "#" the whole
        ' line is the label and u is empty. With "#" first, F is empty and u is not cut at a
        ' space.
        Dim AT As LAMBDA_GOSUB = Sub()
                                     Dim pos As Integer = u.IndexOf("#")
                                     If pos < 0 Then
                                         F = u
                                         u = ""
                                     Else
                                         If pos = 0 Then
                                             F = ""
                                         Else
                                             F = u.Substring(0, pos)
                                             u = u.Substring(pos)
                                             pos = u.IndexOf(" ")
                                             If pos > 0 Then u = u.Substring(0, pos)
                                         End If
                                         u = Trim(u.Replace("#", " "))
                                         F = F.Replace(":", " ")
                                         F = F.Replace("\", " ")
                                         ' Ten passes each replace double spaces with single ones,
                                         ' so runs of up to about a thousand spaces shrink to one.
                                         For pos = 1 To 10
                                             F = F.Replace("  ", " ")
                                         Next
                                         F = Trim(F)
                                     End If

                                 End Sub

        EndOfSpeedCell = 1
        ' The table has one column more than NumOfSpeeds, and this value is also the last header
        ' cell that gets merged later.
        EndOfCell = NumOfSpeeds + 1


        Selection.EndOf(wdStory, wdMove)
        CollapseDir = 0 'disable extending selection
        ' In Word, Collapse with 0 collapses to the end, so the table is inserted after the
        ' existing text rather than replacing it.
        Selection.Collapse(Direction:=CollapseDir)
        Selection.TypeParagraph()
        Selection.TypeText(" ")
        RNG = ThisDocument.Content
        RNG.Collapse(CollapseDir)
        tbl = Selection.Tables.Add(RNG, 1, EndOfCell)
        tbl.Rows(1).HeadingFormat = True   'My heading will repeat across pages.
        tbl.Rows.AllowBreakAcrossPages = False


        ' The style is built only once. On later calls the name is no longer empty, and the
        ' existing style is reused.
        If MyTableStyleName = "" Then
            MyTableStyleName = "MyTableStyle"
            MyTableStyle = ThisDocument.Styles.Add(Name:=MyTableStyleName, Type:=3)

            CondIdx = 4
            MyTableStyle.Table.Condition(CondIdx).ParagraphFormat.KeepWithNext = True

            r = 0
            MyTableStyle.Table.Condition(r).ParagraphFormat.KeepWithNext = True
        End If

        tbl.Style = MyTableStyleName  'My table style.
        tbl.LeftPadding = 4
        tbl.RightPadding = 4
        tbl.BottomPadding = 1
        tbl.TopPadding = 1

        WW = tbl.Borders
        With WW
            .Enable = 1
            .InsideLineStyle = 1
            .OutsideLineStyle = 7
        End With

        Dim x As Single = ThisDocument.PageSetup.PageWidth
        Dim y As Single = ThisDocument.PageSetup.LeftMargin
        Dim z As Single = ThisDocument.PageSetup.RightMargin
        ' The usable text width is the page width less both margins. The column widths below are
        ' percentages of this width.
        Total = x - y - z
        W = Total

        tbl.Spacing = 0

        tbl.Cell(EndOfSpeedCell, 1).Range.ParagraphFormat.Alignment = 0
        For I = 2 To EndOfCell
            tbl.Cell(EndOfSpeedCell, I).Range.ParagraphFormat.Alignment = 1
        Next I


        tbl.PreferredWidthType = 2

        Call SetVarOneSpeed()

        ' This must come before the FramLin reads. The first line read is put into F and then
        ' overwritten unused, so it only moves the read position forward.
        Call FrameParm(27)
        F = FramLin()
        SpedTitle = FramLin() & " " & FunzNam(Fun) '
        OpDatTitle = FramLin() & " " & Speed_Range_Names_in_input_2(True)

        tbl.Cell(EndOfSpeedCell, 1).Range.Text = Trim(SpedTitle) & " " & Trim(OpDatTitle)
        ' This line is also read only to consume it, keeping later reads aligned with their rows.
        F = FramLin()

        haut = 54  'eg. 43 cm minimum Size is needed

        ' There are only two percentages, so the loop below needs EndOfCell to be at most 2. On a
        ' 451 pt text width the columns are 171.4 pt and 72.2 pt.
        Dim ColumnSpeedArr() As Single = {38, 16} ' width %

        For I = 1 To EndOfCell
            tbl.Columns(I).Width = W / 100 * ColumnSpeedArr(I - 1)
        Next I

        ' This is applied after the column widths, using the preferred width type set earlier.
        tbl.PreferredWidth = haut

        u = FramLin()
        '*************************************************************************************************
        ' Print Om and Fan together
        '*************************************************************************************************
        AT.Invoke()
        ' The external pressure row is added only when ExtPressIdx is positive, but its line was
        ' already read and parsed either way.
        If ExtPressIdx > 0 Then
            ValToPrint = EXT_PRESS_VAL()
            tbl.Rows.Add()
            EndOfSpeedCell += 1
            tbl.Cell(EndOfSpeedCell, 1).Range.Text = F
            tbl.Cell(EndOfSpeedCell, 2).Range.Text = Format(ValToPrint, u)
        End If


        u = FramLin()
        AT.Invoke()
        tbl.Rows.Add()
        EndOfSpeedCell += 1
        tbl.Cell(EndOfSpeedCell, 1).Range.Text = F
        tbl.Cell(EndOfSpeedCell, 2).Range.Text = Format(TS, u)

        u = FramLin()
        AT.Invoke()
        ' The humidity and TH rows appear only for function FN2 with the matching air flag set.
        If Fun = eFn.FN2 And IsAirRh Then
            ValToPrint = inp(ActualPos).UR1
            tbl.Rows.Add()
            EndOfSpeedCell += 1
            tbl.Cell(EndOfSpeedCell, 1).Range.Text = F
            tbl.Cell(EndOfSpeedCell, 2).Range.Text = Format(ValToPrint, u)
        End If

        u = FramLin()
        AT.Invoke()
        If Fun = eFn.FN2 And IsAirTh Then
            ValToPrint = inp(ActualPos).TH
            tbl.Rows.Add()
            EndOfSpeedCell += 1
            tbl.Cell(EndOfSpeedCell, 1).Range.Text = F
            tbl.Cell(EndOfSpeedCell, 2).Range.Text = Format(ValToPrint, u)
        End If

        u = FramLin()
        AT.Invoke()
        'Total Evaporators Temperature IN
        tbl.Rows.Add()
        EndOfSpeedCell += 1
        tbl.Cell(EndOfSpeedCell, 1).Range.Text = F
        tbl.Cell(EndOfSpeedCell, 2).Range.Text = Format(TE, u)

        u = FramLin()
        AT.Invoke()
        'Total Evaporators Temperature OUT
        tbl.Rows.Add()
        EndOfSpeedCell += 1
        tbl.Cell(EndOfSpeedCell, 1).Range.Text = F
        tbl.Cell(EndOfSpeedCell, 2).Range.Text = Format(TU, u)


        u = FramLin()
        AT.Invoke()
        ValToPrint = QW / F3600  '
        tbl.Rows.Add()
        EndOfSpeedCell += 1
        tbl.Cell(EndOfSpeedCell, 1).Range.Text = F
        tbl.Cell(EndOfSpeedCell, 2).Range.Text = Format(ValToPrint, u)


        u = FramLin()
        AT.Invoke()
        ' For FN2 the Power and PSE rows are printed, otherwise only the Power row at the next
        ' block. Each block still consumes its own line.
        If Fun = eFn.FN2 Then
            ValToPrint = Power / F860 '
            tbl.Rows.Add()
            EndOfSpeedCell += 1
            tbl.Cell(EndOfSpeedCell, 1).Range.Text = F
            tbl.Cell(EndOfSpeedCell, 2).Range.Text = Format(ValToPrint, u)
        End If

        u = FramLin()
        AT.Invoke()
        If Fun = eFn.FN2 Then
            ValToPrint = PSE / F860 '
            tbl.Rows.Add()
            EndOfSpeedCell += 1
            tbl.Cell(EndOfSpeedCell, 1).Range.Text = F
            tbl.Cell(EndOfSpeedCell, 2).Range.Text = Format(ValToPrint, u)
        End If

        u = FramLin()
        AT.Invoke()
        If Fun <> eFn.FN2 Then
            ValToPrint = Power / F860 '
            tbl.Rows.Add()
            EndOfSpeedCell += 1
            tbl.Cell(EndOfSpeedCell, 1).Range.Text = F
            tbl.Cell(EndOfSpeedCell, 2).Range.Text = Format(ValToPrint, u)
        End If

        u = FramLin()
        AT.Invoke()
        ValToPrint = dpw * F10          '
        tbl.Rows.Add()
        EndOfSpeedCell += 1
        tbl.Cell(EndOfSpeedCell, 1).Range.Text = F
        tbl.Cell(EndOfSpeedCell, 2).Range.Text = Format(ValToPrint, u)

        u = FramLin()
        ' Two lines are read here. The second one replaces the format only when GlycolConcIdx is
        ' above 9, and the row appears only when the index is positive.
        GlycolFmt = FramLin()
        If GlycolConcIdx > 9 Then u = GlycolFmt
        AT.Invoke()
        If GlycolConcIdx > 0 Then
            ValToPrint = GlycolConc_from_Index(GlycolConcIdx)
            tbl.Rows.Add()
            EndOfSpeedCell += 1
            tbl.Cell(EndOfSpeedCell, 1).Range.Text = F
            tbl.Cell(EndOfSpeedCell, 2).Range.Text = Format(ValToPrint, u)
        End If

        u = FramLin()
        AT.Invoke()
        ValToPrint = L_A_T
        tbl.Rows.Add()
        EndOfSpeedCell += 1
        tbl.Cell(EndOfSpeedCell, 1).Range.Text = F
        tbl.Cell(EndOfSpeedCell, 2).Range.Text = Format(ValToPrint, u)

        tbl.Rows(1).Shading.BackgroundPatternColor = 12903679
        ' Starting at row 2, odd-numbered rows (3, 5, …) get gray shading because J Mod 2 is
        ' nonzero there, while even rows keep the style's fill.
        For J = 2 To EndOfSpeedCell
            If J Mod 2 Then
                tbl.Rows(J).Shading.BackgroundPatternColor = 14737632  'Light gray.
            End If
            tbl.Rows(J).Alignment = 1
        Next J

        'Merges the cells of the first row of the table.
        tbl.Cell(1, 1).merge(tbl.Cell(1, EndOfCell))
        tbl.Cell(1, 1).Range.ParagraphFormat.Alignment = 1

        tbl.Cell(1, 1).Range.Font.Bold = True

        tbl.Rows.Alignment = 1

        ' The selection is moved back to the end of the document, so whatever is written next
        ' follows the table.
        Selection.EndOf(wdStory, wdMove)
        Selection.Collapse(Direction:=CollapseDir)


    End Sub

End Module
