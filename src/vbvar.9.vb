' Appends a performance table to the active Word document, with one label column and one column
' per saved speed. Row labels come from successive Wtabelle2.FramLin calls after
' Wtabelle2.FrameParm(94), and most labels are read even when their row is skipped, so the order
' of reads must follow the label sequence. Values come either from per-speed arrays or from a
' single value repeated in every speed column. Whether a row appears depends on Fun, IsAirRh,
' IsAirTh, ExtPressIdx, GlycolConcIdx and IS_CRS_ECM. The table also relies on the module's tbl,
' rng, F, v and table style name.
Option Compare Text
Imports SpreadsheetLight
Imports System
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging

Imports System.Reflection

Partial Module vbvar

    ''' <summary>
    ''' Builds the whole table in one pass, from the merged header row down to the last row; any
    ''' exception shows a message box and leaves in the document the rows added so far.
    ''' </summary>
    Private Sub WORD_PrtOpDat6Speed()

        Dim PrtCol As Short
        Dim PrtRow As Integer
        Dim wl As Object
        Dim mx As Single
        Dim mn As Single
        Dim fl As Single
        Dim cw As Single
        Dim F_YG As String

        '=================================================
        'toglie gli spazi in eccesso
        Dim BLANK_REMOVE As LAMBDA_GOSUB = Sub()
                                                ' Colons and backslashes become spaces first, so
                                                ' they merge with the spaces next to them in the
                                                ' loop below.
                                                F = F.Replace(Chr(58), " ")
                                                F = F.Replace(Chr(92), " ")
                                                ' Each pass halves every run of spaces, so ten
                                                ' passes reduce a run of up to 1024 spaces to one;
                                                ' for example, "Flow:\ rate" becomes "Flow   rate",
                                                ' then one space after two passes.
                                                For i = 1 To 10
                                                    F = F.Replace("  ", " ")
                                                Next i
                                                ' Trim drops the leading and trailing spaces left
                                                ' behind by replaced colons or backslashes.
                                                F = Trim(F)
                                            End Sub
        '=================================================

        Try
            Dim idx As Short

            PrtRow = 1
            ' One label column plus one column per speed, so six speeds give seven columns.
            PrtCol = NumOfSpeeds + 1
            Selection.EndOf(wdStory, wdMove)

            '----------------------------------------------------
            Dim IstartOfInsert As Integer = 0
            Selection.Collapse(Direction:=IstartOfInsert)

            ' An empty paragraph and a space separate the new table from the content before it.
            Selection.TypeParagraph()
            Selection.TypeText(" ")

            '----------------------------------------------------
            rng = ThisDocument.Content
            rng.Collapse(IstartOfInsert)

            ' The table starts with a single row; every later row comes from Rows.Add, and PrtRow
            ' always holds the index of the last row.
            tbl = Selection.Tables.Add(rng, 1, PrtCol) ' Insert new table after current selection
            tbl.Rows(1).HeadingFormat = True
            tbl.Rows.AllowBreakAcrossPages = False

            ' The style is created only while MyTableStyleName is empty; later tables reuse it by
            ' name.
            If MyTableStyleName = "" Then
                MyTableStyleName = "MyTableStyle"
                MyTableStyle = ThisDocument.Styles.Add(Name:=MyTableStyleName, Type:=3)

                Dim cady As Integer = 4
                ' Keep-with-next on these two style conditions ties table paragraphs to the ones
                ' that follow, which works together with AllowBreakAcrossPages = False above.
                MyTableStyle.Table.Condition(cady).ParagraphFormat.KeepWithNext = True
                Dim cadx As Integer = 0
                MyTableStyle.Table.Condition(cadx).ParagraphFormat.KeepWithNext = True
            End If
            tbl.Style = MyTableStyleName
            tbl.LeftPadding = 4
            tbl.RightPadding = 4
            tbl.BottomPadding = 1
            tbl.TopPadding = 1

            wl = tbl.Borders
            With wl
                .Enable = 1
                .InsideLineStyle = 1
                .OutsideLineStyle = 7
            End With

            mx = ThisDocument.PageSetup.PageWidth
            mn = ThisDocument.PageSetup.LeftMargin
            fl = ThisDocument.PageSetup.RightMargin
            ' Usable width between the margins, for example 595 minus 57 minus 57 gives 481
            ' points.
            cw = mx - mn - fl  ' the column widths in the table should add up to this value
            Dim tw As Single = cw

            tbl.Spacing = 0
            ' On row 1 the label column is left-aligned and the speed columns are centered.
            tbl.Cell(PrtRow, 1).Range.ParagraphFormat.Alignment = 0
            For i = 2 To PrtCol
                tbl.Cell(PrtRow, i).Range.ParagraphFormat.Alignment = 1
            Next i

            tbl.PreferredWidthType = 2

            Dim tbwi As Single = 100.0    '%

            ' The weights are percentages that add up to 100: 46 + 6 × 9 for six speeds, or 50 + 5
            ' × 10 for five; column i reads entry i − 1.
            Dim cws As Single() = {46.0, 9.0, 9.0, 9.0, 9.0, 9.0, 9.0}

            If NumOfSpeeds = 5 Then
                cws = New Single() {50.0, 10.0, 10.0, 10.0, 10.0, 10.0}
            End If
            For i = 1 To PrtCol
                ' With 480 usable points and six speeds, the label column gets 220.8 and each
                ' speed column gets 43.2.
                tbl.Columns(i).Width = tw * cws(i - 1) / 100.0F
            Next
            tbl.PreferredWidth = tbwi

            COLUMN_SELECTED = SELECTED_COLUMN
            ' Zero, or an index past the saved speeds, leaves the header cell unbolded.
            If COLUMN_SELECTED > 0 And COLUMN_SELECTED <= LAST_POS_OF_SPEEDS_SAVED Then
                tbl.Cell(1, COLUMN_SELECTED + 1).Range.Font.Bold = True
            End If

            '----------------------------------------------------------------
FrameParm:
            ' Every later FramLin call returns the next label in sequence, so adding or removing a
            ' read shifts every label that follows.
            Wtabelle2.FrameParm(94)
            F = Wtabelle2.FramLin()
            BLANK_REMOVE()
            tbl.Cell(PrtRow, 1).Range.Text = Trim(F) & " " & FunzNam(Fun)
            '----------------------------------------------------------------
FrameLin:
            F = Wtabelle2.FramLin()
            BLANK_REMOVE()
            tbl.Rows.Add()
            PrtRow += 1
            tbl.Cell(PrtRow, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                ' With FIRST_POS_OF_SPEEDS_SAVED = 3, speed 3 goes to column 2 and speed 8 to
                ' column 7, so the saved range must fit within NumOfSpeeds columns.
                tbl.Cell(PrtRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = H_SPEED_NAME(SpeedIdx)
            Next SpeedIdx
            '----------------------------------------------------------------

            F = Wtabelle2.FramLin()
            ' This label only loses its backslashes; it skips BLANK_REMOVE, so its colons and
            ' spacing stay.
            F = F.Replace("\", "")

            ' The label is consumed whether or not the row is printed, which keeps later labels
            ' aligned.
            If IS_CRS_ECM() Then
                u = "0.0"
                tbl.Rows.Add()
                PrtRow += 1
                tbl.Cell(PrtRow, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    ' Speed names are converted by DecP and printed with one decimal.
                    tbl.Cell(PrtRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(DecP(H_SPEED_NAME(SpeedIdx)), "0.0")
                Next SpeedIdx
            End If

            ' This is the label for the row below; BLANK_REMOVE cleans it even when ExtPressIdx is
            ' zero.
            F = Wtabelle2.FramLin()

            '----------------------------------------------------------------
FrameLin11:
            BLANK_REMOVE()
            If ExtPressIdx > 0 Then
                ' One value is repeated in every speed column, rounded to a whole number by "0".
                v = EXT_PRESS_VAL()
                tbl.Rows.Add()
                PrtRow += 1
                tbl.Cell(PrtRow, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(PrtRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(v, "0")
                Next SpeedIdx
            End If

            F = Wtabelle2.FramLin()
            BLANK_REMOVE()
            tbl.Rows.Add()
            PrtRow += 1
            tbl.Cell(PrtRow, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                ' TS is a single value, so every speed column shows the same figure.
                tbl.Cell(PrtRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(TS, "0.0")
            Next SpeedIdx

            '----------------------------------------------------------------
FrameLin12:
            F = Wtabelle2.FramLin()
            BLANK_REMOVE()
            ' Printed only when Fun is 2 and IsAirRh is set; otherwise the label is read and
            ' discarded.
            If Fun = 2 And IsAirRh Then
                tbl.Rows.Add()
                PrtRow += 1
                tbl.Cell(PrtRow, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    ' The value comes from inp(ActualPos) and is the same for every speed.
                    tbl.Cell(PrtRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(inp(ActualPos).UR1, "0")
                Next SpeedIdx
            End If

            F = Wtabelle2.FramLin()
            BLANK_REMOVE()
            If Fun = 2 And IsAirTh Then
                tbl.Rows.Add()
                PrtRow += 1
                tbl.Cell(PrtRow, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(PrtRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(inp(ActualPos).TH, "0.0")
                Next SpeedIdx
            End If

            '----------------------------------------------------------------
FrameLin13:
            F = Wtabelle2.FramLin()
            BLANK_REMOVE()
            tbl.Rows.Add()
            PrtRow += 1
            tbl.Cell(PrtRow, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(PrtRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(TE, "0.0")
            Next SpeedIdx

            F = Wtabelle2.FramLin()
            BLANK_REMOVE()
            tbl.Rows.Add()
            PrtRow += 1
            tbl.Cell(PrtRow, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(PrtRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(H_TU(SpeedIdx), "0.0")
            Next SpeedIdx

            '----------------------------------------------------------------
FrameLin15:
            F = Wtabelle2.FramLin()
            BLANK_REMOVE()
            tbl.Rows.Add()
            PrtRow += 1
            tbl.Cell(PrtRow, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(PrtRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(H_qw(SpeedIdx), "0.000")
            Next SpeedIdx

            '----------------------------------------------------------------
FrameLin16:
            F = Wtabelle2.FramLin()
            BLANK_REMOVE()
            ' Fun = 2 prints H_Power here; any other Fun prints it under the label read at
            ' FrameLin18, so exactly one of the two rows appears.
            If Fun = 2 Then
                tbl.Rows.Add()
                PrtRow += 1
                tbl.Cell(PrtRow, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(PrtRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(H_Power(SpeedIdx), "0")
                Next SpeedIdx
            End If

            '----------------------------------------------------------------
FrameLin17:
            F = Wtabelle2.FramLin()
            BLANK_REMOVE()
            If Fun = 2 Then
                tbl.Rows.Add()
                PrtRow += 1
                tbl.Cell(PrtRow, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(PrtRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(H_PSE(SpeedIdx), "0")
                Next SpeedIdx
            End If

            '----------------------------------------------------------------
FrameLin18:
            F = Wtabelle2.FramLin()
            BLANK_REMOVE()
            ' This is the complement of the Fun = 2 power row above.
            If Not (Fun = 2) Then
                tbl.Rows.Add()
                PrtRow += 1
                tbl.Cell(PrtRow, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(PrtRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(H_Power(SpeedIdx), "0")
                Next SpeedIdx
            End If

            '----------------------------------------------------------------
            F = Wtabelle2.FramLin()
            BLANK_REMOVE()
            tbl.Rows.Add()
            PrtRow += 1
            tbl.Cell(PrtRow, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(PrtRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(H_dpw(SpeedIdx), "0.0")
            Next SpeedIdx

            '----------------------------------------------------------------
FrameLin20:
            F = Wtabelle2.FramLin()
            ' Both labels are always read; the second one replaces the first when GlycolConcIdx is
            ' above 9.
            F_YG = Wtabelle2.FramLin()
            v = GlycolConc_from_Index(GlycolConcIdx)
            If GlycolConcIdx > 9 Then
                F = F_YG
            End If

            ' Index zero prints no glycol row, yet both labels have already been consumed.
            If GlycolConcIdx > 0 Then

                BLANK_REMOVE()
                tbl.Rows.Add()
                PrtRow += 1
                tbl.Cell(PrtRow, 1).Range.Text = F
                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(PrtRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(v, "0")
                Next SpeedIdx

            End If

            '----------------------------------------------------------------
FrameLin21:
            F = Wtabelle2.FramLin()
            BLANK_REMOVE()
            tbl.Rows.Add()
            PrtRow += 1
            tbl.Cell(PrtRow, 1).Range.Text = F
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(PrtRow, SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED + 2).Range.Text = Format(H_LAT(SpeedIdx), "0.0")
            Next SpeedIdx

            '---------------------------------------------------------------------
            tbl.Rows(1).Shading.BackgroundPatternColor = 12903679

            ' Row 1 keeps its own color; from row 2 on, odd rows (3, 5, 7, …) turn gray and even
            ' rows stay plain, giving alternating bands.
            For idx = 2 To PrtRow
                If (idx Mod 2) Then
                    tbl.Rows(idx).Shading.BackgroundPatternColor = 14737632  'gray
                End If
            Next idx

            '---------------------------------------------------------------------
            tbl.Cell(1, 1).merge(tbl.Cell(1, PrtCol))
            tbl.Cell(1, 1).Range.ParagraphFormat.Alignment = 1
            tbl.Cell(1, 1).Range.Font.Bold = True
            ' Centers the table between the margins.
            tbl.Rows.Alignment = 1


            ' Moves the selection past the new table, so later output follows it.
            Selection.EndOf(wdStory, wdMove)

            '----------------------------------------------------

            Selection.Collapse(Direction:=IstartOfInsert)

        Catch ex As Exception
            ' Shows the message, the full exception text and the source, separated by carriage
            ' returns; the caller continues normally afterwards.
            MsgBox(ex.Message + Chr(13) + ex.ToString + Chr(13) + ex.Source)
        End Try

    End Sub

End Module
