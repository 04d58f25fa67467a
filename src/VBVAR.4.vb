' Appends a Word table of operating data to the end of the active document, with one label column
' and one column per saved speed. A merged title row comes first. Each data row then takes its
' label (F) and number format (u) from Wtabelle2.FramLin, reread before every row and passed
' through Split_Text, and writes one formatted value per speed. Some rows appear only for certain
' values of Fun, IsAirRh, IsAirTh, ExtPressIdx, GlycolConcIdx or IS_CRS_ECM. The FramLin reads and
' Split_Text calls between rows run whether or not the row is added. The table style is created
' once, and its name is kept in MyTableStyleName for later calls.
Option Compare Text

Partial Module vbvar

    Private Sub WORD_PrtOpDat3Speed()

        Dim Row As Integer
        Dim CollapseDirection As Integer
        Dim FramLin As String

        Dim WIDTH2 As Single
        Dim MaxColCount As Short
        Dim Borders As Object

        Const wdStyleTypeTable As Integer = 3

        Try

            Row = 1
            ' Each speed loop writes to columns 2 through LAST_POS_OF_SPEEDS_SAVED -
            ' FIRST_POS_OF_SPEEDS_SAVED + 2, and that range must fit within this column count.
            MaxColCount = NumOfSpeeds + 1


            ' find end of text and insert a table
            Selection.EndOf(wdStory, wdMove)
            ' In Word, collapse direction 0 moves to the end of a range, so both the selection and
            ' rng below end up after the last character.
            CollapseDirection = 0
            Selection.Collapse(Direction:=CollapseDirection)
            Selection.TypeParagraph()
            Selection.TypeText(" ")
            ' The table is anchored at the end of the whole document content, not at the
            ' selection, so it lands after the paragraph and space just typed.
            rng = ThisDocument.Content
            rng.Collapse(CollapseDirection)

            tbl = Selection.Tables.Add(rng, 1, MaxColCount)
            tbl.Rows(1).HeadingFormat = True     'So the heading row will be automatically repeated at the top of new pages
            ' No row may be split over a page break, so each row's label and values stay on one
            ' page.
            tbl.Rows.AllowBreakAcrossPages = False


            Dim wdTableStyleConditionHeadingRows As Integer
            Dim wdTableStyleConditionFirstRow As Integer

            ' MyTableStyleName is shared state, so the style is added to the document only on the
            ' first call, and later calls reuse it by name.
            If MyTableStyleName = "" Then
                MyTableStyleName = "MyTableStyle"
                MyTableStyle = ThisDocument.Styles.Add(Name:=MyTableStyleName,
                                                 Type:=wdStyleTypeTable)

                wdTableStyleConditionHeadingRows = 4
                ' Keep-with-next on the heading and first-row conditions holds the title row on
                ' the same page as the row after it.
                MyTableStyle.Table.Condition(wdTableStyleConditionHeadingRows).ParagraphFormat.KeepWithNext = True
                wdTableStyleConditionFirstRow = 0
                MyTableStyle.Table.Condition(wdTableStyleConditionFirstRow).ParagraphFormat.KeepWithNext = True
            End If

            tbl.Style = MyTableStyleName

            tbl.LeftPadding = 4
            tbl.RightPadding = 4
            tbl.BottomPadding = 1
            tbl.TopPadding = 1

            Borders = tbl.Borders
            With Borders
                .Enable = 1
                .InsideLineStyle = 1
                .OutsideLineStyle = 7
            End With

            Dim PageWidth, MarginWidth, leftmargin, rightmargin As Single
            PageWidth = CSng(ThisDocument.PageSetup.PageWidth)
            leftmargin = CSng(ThisDocument.PageSetup.LeftMargin)
            rightmargin = CSng(ThisDocument.PageSetup.RightMargin)

            ' MarginWidth is the usable width between the margins in points, and the column widths
            ' below are percentages of it.
            MarginWidth = PageWidth - leftmargin - rightmargin

            WIDTH2 = MarginWidth

            tbl.Spacing = 0

            tbl.Cell(Row, 1).Range.ParagraphFormat.Alignment = 0
            For i = 2 To MaxColCount
                tbl.Cell(Row, i).Range.ParagraphFormat.Alignment = 1
            Next i
            tbl.PreferredWidthType = 2

            Dim TABWIDTH As Single
            TABWIDTH = 72.0!
            Dim NUM_COL_WID(3) As Single
            ' These are the column widths in percent: 45 for the label column and 9 for each speed
            ' column, with four entries in all. For example, with a page width of 595 and margins
            ' of 70 each, MarginWidth is 455, so the label column is 204.75 points and each speed
            ' column is 40.95.
            NUM_COL_WID(0) = 45.0! : NUM_COL_WID(1) = 9 : NUM_COL_WID(2) = 9 : NUM_COL_WID(3) = 9
            ' Column i takes entry i - 1, so with NumOfSpeeds = 3 the loop reads entries 0 to 3.
            For i = 1 To MaxColCount
                tbl.Columns(i).Width = WIDTH2 * (NUM_COL_WID(i - 1)) / 100
            Next i

            tbl.PreferredWidth = TABWIDTH

            ' FrameParm(84) runs before the first FramLin read, and all the rows below take their
            ' text from FramLin after this call.
            Wtabelle2.FrameParm(84)
            TabCharPitch = 6

            FramLin = Wtabelle2.FramLin

            FramLin = FramLin.Replace("\", "")

            ' The title cell gets the FramLin text with backslashes removed and spaces trimmed,
            ' followed by the function name for the current Fun.
            tbl.Cell(Row, 1).Range.Text = Trim(FramLin) & " " & FunzNam(Fun)

            u = Wtabelle2.FramLin
            ' The speed-name row label keeps only the text before the first colon. For "Speed:
            ' rpm" the label becomes "Speed". If there is no colon (-1), or the colon is the first
            ' character (0), the whole text is kept.
            i = CShort(u.IndexOf(":"))
            If i > 0 Then u = u.Substring(0, i)
            u = u.Replace("\", "")


            tbl.Rows.Add()
            Row = Row + 1
            tbl.Cell(Row, 1).Range.Text = u
            ' Saved speed positions map to table columns from 2 upward. For example, with
            ' FIRST_POS_OF_SPEEDS_SAVED = 1, speed 1 goes to column 2 and speed 3 goes to column
            ' 4.
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(Row, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = H_SPEED_NAME(SpeedIdx)
            Next
            F = Wtabelle2.FramLin
            F = F.Replace("\", "")

            If IS_CRS_ECM() Then
                tbl.Rows.Add()
                Row = Row + 1
                tbl.Cell(Row, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    ' This row shows each speed name passed through DecP and written with one
                    ' decimal place.
                    tbl.Cell(Row, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(DecP(H_SPEED_NAME(SpeedIdx)), "0.0")
                Next
            End If

            u = Wtabelle2.FramLin

            ' The rows below write F as the label and format their values with u, using both as
            ' they stand after Split_Text.
            Split_Text()

            If ExtPressIdx > 0 Then
                v = EXT_PRESS_VAL()
                tbl.Rows.Add()
                Row = Row + 1
                tbl.Cell(Row, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    ' EXT_PRESS_VAL is read once before the loop, so every speed column shows the
                    ' same value.
                    Dim CellText As String = Format(v, u)
                    ' When the current input's ResaMax is -3, only speed position 2 shows the
                    ' value, and every other column shows a dash.
                    If (inp(ActualPos).ResaMax = -3) AndAlso (SpeedIdx <> 2) Then CellText = "-"
                    tbl.Cell(Row, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = CellText
                Next
            End If
            u = Wtabelle2.FramLin
            Split_Text()

            tbl.Rows.Add()
            Row = Row + 1
            tbl.Cell(Row, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(Row, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(TS, u)
            Next
            u = Wtabelle2.FramLin
            Split_Text()

            If (Fun = 2) And IsAirRh Then
                tbl.Rows.Add()
                Row = Row + 1
                tbl.Cell(Row, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(Row, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(inp(ActualPos).UR1, u)
                Next
            End If
            u = Wtabelle2.FramLin
            Split_Text()

            If (Fun = 2) And IsAirTh Then
                tbl.Rows.Add()
                Row = Row + 1
                tbl.Cell(Row, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(Row, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(inp(ActualPos).TH, u)
                Next
            End If
            u = Wtabelle2.FramLin()
            Split_Text()

            tbl.Rows.Add()
            Row = Row + 1
            tbl.Cell(Row, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(Row, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(TE, u)
            Next
            u = Wtabelle2.FramLin
            Split_Text()

            tbl.Rows.Add()
            Row = Row + 1
            tbl.Cell(Row, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(Row, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(H_TU(SpeedIdx), u)
            Next
            u = Wtabelle2.FramLin
            Split_Text()

            tbl.Rows.Add()
            Row = Row + 1
            tbl.Cell(Row, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(Row, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(H_qw(SpeedIdx), u)
            Next
            u = Wtabelle2.FramLin
            Split_Text()

            ' With Fun = 2, power and PSE rows come here. Otherwise the power row comes after the
            ' next FramLin read instead, so power appears once in either case.
            If Fun = 2 Then
                tbl.Rows.Add()
                Row = Row + 1
                tbl.Cell(Row, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(Row, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(H_Power(SpeedIdx), u)
                Next
            End If
            u = Wtabelle2.FramLin
            Split_Text()

            If Fun = 2 Then
                tbl.Rows.Add()
                Row = Row + 1
                tbl.Cell(Row, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(Row, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(H_PSE(SpeedIdx), u)
                Next
            End If
            u = Wtabelle2.FramLin
            Split_Text()

            If Fun <> 2 Then
                tbl.Rows.Add()
                Row = Row + 1
                tbl.Cell(Row, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(Row, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(H_Power(SpeedIdx), u)
                Next
            End If
            u = Wtabelle2.FramLin
            Split_Text()

            tbl.Rows.Add()
            Row = Row + 1
            tbl.Cell(Row, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(Row, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(H_dpw(SpeedIdx), u)
            Next
            ' Two FramLin reads are taken here, one into u and one into F, before Split_Text runs.
            u = Wtabelle2.FramLin
            F = Wtabelle2.FramLin
            ' add a row to make GlycolConc
            v = GlycolConc_from_Index(GlycolConcIdx)
            ' For glycol indexes above 9, the format comes from the second read (F) instead of the
            ' first (u).
            If GlycolConcIdx > 9 Then u = F
            ' An index of 0 or below adds no glycol row and skips this Split_Text call.
            If GlycolConcIdx > 0 Then
                Split_Text()
                tbl.Rows.Add()
                Row = Row + 1
                tbl.Cell(Row, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(Row, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(v, u)
                Next
            End If
            u = Wtabelle2.FramLin
            Split_Text()

            tbl.Rows.Add()
            Row = Row + 1
            tbl.Cell(Row, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(Row, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(H_LAT(SpeedIdx), u)
            Next

            ' Row 1 gets its own shading. In the loop below, only odd rows from 3 upward are
            ' shaded, so data rows alternate in colour.
            tbl.Rows(1).Shading.BackgroundPatternColor = 12903679

            Dim r As Short
            For r = 2 To Row
                If (r Mod 2) <> 0 Then
                    tbl.Rows(r).Shading.BackgroundPatternColor = 14737632
                End If
            Next r

            ' The title row is merged across all columns, then centred and set in bold.
            ' Rows.Alignment = 1 centres the whole table on the page.
            tbl.Cell(1, 1).merge(tbl.Cell(1, MaxColCount))
            tbl.Cell(1, 1).Range.ParagraphFormat.Alignment = 1
            tbl.Cell(1, 1).Range.Font.Bold = True
            tbl.Rows.Alignment = 1

            ' find end of text and insert move cursor for text to follow
            Selection.EndOf(wdStory, wdMove)
            Selection.Collapse(Direction:=CollapseDirection)

        Catch ex As Exception
            ' Any failure shows the message, the full exception text and its source, then the
            ' procedure ends, leaving whatever rows were already added in the document.
            MsgBox(ex.Message + vbCr + ex.ToString + vbCr + ex.Source)
        End Try

    End Sub

End Module
