' Appends a numbered, two-column table of accessory names to the end of the Word document through
' late-bound Word objects. It moves the selection to the end, adds a one-row table sized to the
' text width and fills its header from frame text. It then adds a row for each selected accessory
' with a non-empty name, shades the rows and turns the header into one merged heading row.
Option Compare Text
Imports System.Math, VB = Microsoft.VisualBasic

Partial Module vbvar
    ''***** subroutine for printing table of accessories 
    Private CodAcc As Short
    Private rng As Object
    Private tbl As Object
    Private Sub WORD_PrintAccessor()
        Dim Portrait, jk As Single, ColWd() As Single
        Dim rr As Integer, uu As Short, Bdrs As Object
        Dim Rws As Integer = 1, PageWidth, LeftMargin, RightMargin As Single
        Dim RowSpace As Short = 2, rw2 As Single, IsSelac As Boolean
        Dim vs As String

        Selection.EndOf(wdStory, wdMove)
        ' Direction 0 is Word's collapse-to-end, and rr is reused for the later collapses.
        rr = 0 : Selection.Collapse(Direction:=rr)
        Selection.TypeParagraph()
        Selection.TypeText(" ")

        rng = ThisDocument.Content
        rng.Collapse(rr)
        ' RowSpace is the column count: one row, two columns.
        tbl = Selection.Tables.Add(rng, 1, RowSpace)

        With tbl
            .Rows.AllowBreakAcrossPages = True
            .LeftPadding = 4
            .RightPadding = 4
            .BottomPadding = 1
            .TopPadding = 1

            Bdrs = .Borders
            With Bdrs
                .Enable = 1
                .InsideLineStyle = 1
                .OutsideLineStyle = 7
            End With

            PageWidth = ThisDocument.PageSetup.PageWidth
            LeftMargin = ThisDocument.PageSetup.LeftMargin
            RightMargin = ThisDocument.PageSetup.RightMargin
            ' Usable width is page width minus both margins, e.g. 612 - 72 - 72 = 468 points,
            ' giving columns of 23.4 and 444.6.
            Portrait = PageWidth - LeftMargin - RightMargin
            rw2 = Portrait
            .Spacing = 0
            .Cell(Rws, 1).Range.ParagraphFormat.Alignment = 1
            .Cell(Rws, 2).Range.ParagraphFormat.Alignment = 0

            ' Type 2 is a percentage width, so 100 spans the full text width.
            .PreferredWidthType = 2
            jk = 100
            ColWd = {5, 95}
            For i = 1 To RowSpace
                .Columns(i).Width = rw2 * ColWd(i - 1) / 100
            Next i
            .PreferredWidth = jk
            FrameParm(38) : F = FramLin() : F = F.Replace("!", "")
            .Cell(Rws, 2).Range.Text = F
            ' These reads advance past six more frame lines after the header line.
            a2 = FramLin() : a3 = FramLin() : a4 = FramLin() : a5 = FramLin() : a6 = FramLin() : a7 = FramLin()
            Dim xAccNum As Integer = GET_Num_Acc()
            For CodAcc = 1 To xAccNum
                IsSelac = IsAccSelected(CodAcc)
                ' For CodAcc 1, the new layout reads record 3; the listed user reads a mapped
                ' record and includes every accessory.
                If IS_NEW_ACC() Then
                    AcsryRecNum = CodAcc + 2
                Else
                    If IsUser("GARRINIX") Then
                        AcsryRecNum = AcsoryRecno(CodAcc)
                        IsSelac = True
                    Else
                        AcsryRecNum = CodAcc
                    End If
                End If
                If IsSelac Then
                    GetFileAcsry()
                    vs = accNam(2)
                    ' Skipping empty names keeps the numbers Rws - 1 contiguous: 1, 2, 3.
                    If vs = "" Then GoTo SkipIt
                    .Rows.Add()
                    Rws += 1
                    With .Cell(Rws, 1)
                        .Range.Text = VB.Format(Rws - 1, "")
                    End With
                    With .Cell(Rws, 2)
                        .Range.Text = vs
                    End With
SkipIt:
                End If
            Next CodAcc
            .Rows(1).Shading.BackgroundPatternColor = &HC4E4FF
            For uu = 2 To Rws
                ' Odd rows from 3 on are grey, and row 1 has its own colour.
                If uu Mod 2 Then
                    .Rows(uu).Shading.BackgroundPatternColor = &HE0E0E0
                End If
            Next uu
            .Cell(1, 1).merge(.Cell(1, RowSpace))
            .Cell(1, 1).Range.ParagraphFormat.Alignment = 1
            .Cell(1, 1).Range.Font.Bold = True
            .Rows.Alignment = 1
            ' The header must be selected because HeadingFormat is set through Selection.
            .Cell(1, 1).Select()
            Selection.Rows.HeadingFormat = True
        End With

        Selection.EndOf(wdStory, wdMove)
        Selection.Collapse(Direction:=rr)
    End Sub
End Module
