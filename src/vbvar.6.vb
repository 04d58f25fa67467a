' Builds one technical-data table at the end of the Word document through the Word object model,
' with one label column followed by one column per saved speed. The labels come in a fixed order
' from the FramLin sequence opened by FrameParm, and the values come from module-level state such
' as H_SPEED_NAME, H_MotorW, ValToPrint and DBA_VALS. Rows are appended one at a time, with Lin1
' tracking the current row. Shading and cell merges are applied only after every row exists.
' Option Compare Text makes string comparisons here case-insensitive, including the empty-name
' check on MyTableStyleName.
Option Compare Text

Partial Module vbvar


    ''' <summary>
    ''' Fills the table column by column with the shared loop variable SpeedIdx, so any helper
    ''' called inside a loop runs while SpeedIdx points at the speed being printed.
    ''' </summary>
    Private Sub WORD_PrintDatiTec()

        Const ColNum As Integer = 1
        Dim Lin1 As Integer = 1
        ' One label column plus one column per speed; with three speeds the table has four
        ' columns.
        Dim NumSpeedsToPrint As Short = NumOfSpeeds + 1
        Dim wdCollapseEnd As Integer
        Dim LastCol As Short
        Dim Borders As Object
        Dim Lin2 As String
        Dim Lin3 As String
        Dim Indice As Short
        Dim PageWidth As Single
        Dim SectionLeftMargin As Single
        Dim SectionRightMargin As Single
        Dim SectionWidth As Single
        Dim MaxWidth As Single
        Dim PreferredWidthPercent As Single
        Dim WidthPercent() As Single
        Dim CoilToPrint As String
        Dim CoilBToPrint As String
        Dim StrToPrint As String
        Dim StrToPrint1 As String
        Dim StrToPrint3 As String
        Dim RowIdxForConnections As Integer
        Dim MotorWatt As Single
        Dim Briga As Single
        Dim LastRow As Short

        '--- Send a <ENTER> in order to avoid some strange behaviour in Showing Margins ---
        Selection.EndOf(wdStory, wdMove)
        ' Set explicitly before the Collapse calls, because Word's collapse-to-end constant is 0;
        ' the same value is reused at the very end of the method.
        wdCollapseEnd = 0
        Selection.Collapse(Direction:=wdCollapseEnd)
        Selection.TypeParagraph()
        Selection.TypeText(" ")
        ' The table is anchored at the collapsed end of the whole document content, after the
        ' paragraph typed just above.
        rng = ThisDocument.Content
        rng.Collapse(wdCollapseEnd)
        tbl = Selection.Tables.Add(rng, 1, NumSpeedsToPrint) : tbl.Rows(1).HeadingFormat = True : tbl.Rows.AllowBreakAcrossPages = False


        ' MyTableStyleName is module state, so the table style is added to the document only on
        ' the first call; later calls reuse it by name.
        If MyTableStyleName = "" Then
            MyTableStyleName = "MyTableStyle"
            MyTableStyle = ThisDocument.Styles.Add(Name:=MyTableStyleName, Type:=3)      'wdStyleTypeTable

            Dim wdStyleElementFirstRow As Integer
            wdStyleElementFirstRow = 4
            ' Both style conditions keep their paragraphs with the next one, so header rows are
            ' not left alone at the bottom of a page.
            With MyTableStyle.Table.Condition(wdStyleElementFirstRow)
                .ParagraphFormat.KeepWithNext = True
            End With
            Dim wdStyleElementHEADING As Integer
            wdStyleElementHEADING = 0
            With MyTableStyle.Table.Condition(wdStyleElementHEADING)
                .ParagraphFormat.KeepWithNext = True
            End With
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


        Indice = 34                                 'Simbolo   Copyright

        ' FrameParm opens a sequence of lines and each FramLin call returns the next one, so the
        ' order of these calls decides which text lands in which row; the first line becomes the
        ' header after backslashes and exclamation marks are removed.
        Call FrameParm(Indice)
        StrToPrint = FramLin()
        StrToPrint = StrToPrint.Replace("\", "")
        StrToPrint = StrToPrint.Replace("!", "")
        tbl.Cell(Lin1, ColNum).Range.Text = StrToPrint

        Lin2 = FramLin()
        ' Drops the last character of the second line before it is used as the speed-name row
        ' label.
        Lin2 = Left(Lin2, Len(Lin2) - 1)
        StrToPrint1 = FramLin()
        Lin3 = FramLin()
        StrToPrint1 = StrToPrint1.Replace("\", "")

        PageWidth = ThisDocument.PageSetup.PageWidth            'SectionPageSize.Width
        SectionLeftMargin = ThisDocument.PageSetup.LeftMargin   'SectionMarginLeft
        SectionRightMargin = ThisDocument.PageSetup.RightMargin
        ' Printable width between the margins; every column width below is a percentage of this
        ' value.
        SectionWidth = PageWidth - SectionLeftMargin - SectionRightMargin
        MaxWidth = SectionWidth

        tbl.Spacing = 0
        tbl.Cell(Lin1, ColNum).Range.ParagraphFormat.Alignment = 0          'wdAlignParagraphLeft
        For LastCol = 2 To NumSpeedsToPrint
            tbl.Cell(Lin1, LastCol).Range.ParagraphFormat.Alignment = 1     'wdAlignParagraphCenter
        Next  'LastCol

        ' Type 2 makes PreferredWidth a percentage, chosen to equal the sum of the column
        ' percentages in each branch below.
        tbl.PreferredWidthType = 2

        ' Branch for the full or five-speed range: 45% for the label column plus six columns of 9%
        ' gives the 99% preferred width. WidthPercent is indexed by LastCol - 1, so this layout
        ' allows at most seven columns.
        If (Selected_Speed_Range = InpPosSpeed_ALL Or Selected_Speed_Range = InpPosSpeed_5Standard) And Not SCELTA() Then

            PreferredWidthPercent = 99
            ReDim WidthPercent(6)
            WidthPercent(0) = 45
            WidthPercent(1) = 9
            WidthPercent(2) = 9
            WidthPercent(3) = 9
            WidthPercent(4) = 9
            WidthPercent(5) = 9
            WidthPercent(6) = 9

            For LastCol = 1 To NumSpeedsToPrint
                ' For example, a 450-point section gives 202.5 points to the label column and 40.5
                ' points to each speed column.
                tbl.Columns(LastCol).Width = MaxWidth * WidthPercent((LastCol - 1)) / 100
            Next 'LastCol
            tbl.PreferredWidth = PreferredWidthPercent
            'print just SPEED_SAVED
            COLUMN_SELECTED = SELECTED_COLUMN
            ' Column 1 holds labels, so speed n sits in column n + 1; the header cell is bolded
            ' only when the selection falls inside the saved range.
            If COLUMN_SELECTED > 0 And COLUMN_SELECTED <= LAST_POS_OF_SPEEDS_SAVED Then
                tbl.Cell(1, (COLUMN_SELECTED + 1)).Range.Font.Bold = True
            End If

            tbl.Rows.Add()
            Lin1 = Lin1 + 1
            tbl.Cell(Lin1, ColNum).Range.Text = Trim(Lin2)

            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                ' Maps speeds to columns from 2 onward; with FIRST_POS_OF_SPEEDS_SAVED = 1, speed
                ' 1 goes to column 2 and speed 3 to column 4.
                tbl.Cell(Lin1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = H_SPEED_NAME(SpeedIdx)
            Next 'SpeedIdx

            If IS_CRS_ECM() Then
                tbl.Rows.Add()
                Lin1 = Lin1 + 1
                tbl.Cell(Lin1, ColNum).Range.Text = Lin3

                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    ' Adds a second row of speed values, formatted to one decimal through DecP.
                    tbl.Cell(Lin1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(DecP(H_SPEED_NAME(SpeedIdx)), "0.0")
                Next 'SpeedIdx
            End If

        ElseIf (Selected_Speed_Range = InpPosSpeed_3Standard And Not SCELTA()) Or (inp(ActualPos).ResaMax = -3) Then
            PreferredWidthPercent = 72
            ReDim WidthPercent(3)
            WidthPercent(0) = 45
            WidthPercent(1) = 9
            WidthPercent(2) = 9
            WidthPercent(3) = 9

            For LastCol = 1 To NumSpeedsToPrint
                tbl.Columns(LastCol).Width = MaxWidth * WidthPercent((LastCol - 1)) / 100
            Next 'LastCol
            tbl.PreferredWidth = PreferredWidthPercent

            tbl.Rows.Add()
            Lin1 = Lin1 + 1
            tbl.Cell(Lin1, ColNum).Range.Text = Trim(Lin2)

            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(Lin1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = H_SPEED_NAME(SpeedIdx)
            Next 'SpeedIdx

            If IS_CRS_ECM() Then
                tbl.Rows.Add()
                Lin1 = Lin1 + 1
                tbl.Cell(Lin1, ColNum).Range.Text = Lin3

                For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                    tbl.Cell(Lin1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(DecP(H_SPEED_NAME(SpeedIdx)), "0.0")
                Next 'SpeedIdx
            End If
        Else
            ' Single-speed layout: 40% + 14% = 54%. Only two columns fit WidthPercent here, and
            ' the one value cell gets the speed range name instead of per-speed names.
            PreferredWidthPercent = 54
            ReDim WidthPercent(1)
            WidthPercent(0) = 40
            WidthPercent(1) = 14

            For LastCol = 1 To NumSpeedsToPrint
                tbl.Columns(LastCol).Width = MaxWidth * WidthPercent((LastCol - 1)) / 100
            Next 'LastCol
            tbl.PreferredWidth = PreferredWidthPercent

            tbl.Rows.Add()
            Lin1 = Lin1 + 1
            tbl.Cell(Lin1, ColNum).Range.Text = Trim(Lin2)
            tbl.Cell(Lin1, (ColNum + 1)).Range.Text = Speed_Range_Names_in_input_2(True)
        End If

        ' This FramLin result labels the airflow row; every row below takes its label from the
        ' next FramLin line.
        StrToPrint1 = FramLin()
        tbl.Rows.Add() : Lin1 = Lin1 + 1
        tbl.Cell(Lin1, ColNum).Range.Text = StrToPrint1


        '============================ <Airflow> ============================
        For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
            ' The cell is filled from ValToPrint after GiveAirFlow runs for the current SpeedIdx,
            ' so GiveAirFlow must run before each cell is written.
            GiveAirFlow()
            tbl.Cell(Lin1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(ValToPrint, "0")    'H_AIRFLOW
        Next 'SpeedIdx
        '============================ <Airflow/> ============================

        StrToPrint1 = FramLin()
        tbl.Rows.Add() : Lin1 = Lin1 + 1
        tbl.Cell(Lin1, ColNum).Range.Text = StrToPrint1

        '============================ <MOTOR_W> ============================
        For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
            ' With one speed, the single-speed wattage is printed instead of the per-speed array.
            If NumOfSpeeds = 1 Then
                ValToPrint = MotorW_1speed
            Else
                ValToPrint = H_MotorW(SpeedIdx)
            End If
            tbl.Cell(Lin1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(ValToPrint, "0")
        Next 'SpeedIdx
        '============================ <MOTOR_W/> ============================

        StrToPrint1 = FramLin()
        '============================ <MotorCurrent> ============================
        If (IsUser("MELREMEX") And (IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Or IS_MTL() Or IS_MTL_ECM())) Then
            tbl.Rows.Add() : Lin1 = Lin1 + 1
            tbl.Cell(Lin1, ColNum).Range.Text = StrToPrint1

            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                If NumOfSpeeds = 1 Then
                    MotorWatt = MotorW_1speed
                Else
                    MotorWatt = H_MotorW(SpeedIdx)
                End If
                If IS_CRSO() Or IS_CRSL() Or IS_MTL() Then
                    ' Divides the watt value by 230 and by a model-dependent factor. For 230 W
                    ' this gives 230/230/0.96 ≈ 1.04, or 1.85 with the 0.54 factor, and the result
                    ' is printed with two decimals.
                    Briga = MotorWatt / 230 / 0.96F
                Else
                    Briga = MotorWatt / 230 / 0.54F
                End If

                ValToPrint = Briga
                tbl.Cell(Lin1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(ValToPrint, "0.00")

            Next 'SpeedIdx
        End If
        '============================ <MotorCurrent/> ============================

        '------------------------------------------------------------------------------------------------------------------------
        'PRINTING SOUND POWER
        DEFINE_DBA_OUT()
        ' DEFINE_DBA_OUT sets the two flags and fills DBA_TEXT and DBA_VALS. Rows for first index
        ' 2 are printed before those for index 1, and within each group the second index is
        ' printed in the order 1, 3, 2.
        If DBA_LINE_RQRD Then '             Print also Sound Power
            tbl.Rows.Add() : Lin1 = Lin1 + 1
            tbl.Cell(Lin1, ColNum).Range.Text = DBA_TEXT(2, 1)
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(Lin1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(DBA_VALS(2, 1, SpeedIdx), "0")
            Next 'SpeedIdx
        End If
        '------------------------------------------------------------------------------------------------------------------------
        'PRINTING SOUND PRESSURE AT INPUT SIDE
        If DBA_InOut_LINES_RQRD Then
            tbl.Rows.Add() : Lin1 = Lin1 + 1
            tbl.Cell(Lin1, ColNum).Range.Text = DBA_TEXT(2, 3)
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(Lin1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(DBA_VALS(2, 3, SpeedIdx), "0")
            Next 'SpeedIdx
        End If
        '------------------------------------------------------------------------------------------------------------------------
        'PRINTING SOUND PRESSURE AT OUTPUT SIDE
        If DBA_InOut_LINES_RQRD Then
            tbl.Rows.Add() : Lin1 = Lin1 + 1
            tbl.Cell(Lin1, ColNum).Range.Text = DBA_TEXT(2, 2)
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(Lin1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(DBA_VALS(2, 2, SpeedIdx), "0")
            Next 'SpeedIdx
        End If


        '------------------------------------------------------------------------------------------------------------------------
        'PRINTING SOUND POWER
        If DBA_LINE_RQRD Then '             Print also Sound Power
            tbl.Rows.Add() : Lin1 = Lin1 + 1
            tbl.Cell(Lin1, ColNum).Range.Text = DBA_TEXT(1, 1)
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(Lin1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(DBA_VALS(1, 1, SpeedIdx), "0")
            Next 'SpeedIdx
        End If
        '------------------------------------------------------------------------------------------------------------------------
        'PRINTING SOUND PRESSURE AT INPUT SIDE
        If DBA_InOut_LINES_RQRD Then
            tbl.Rows.Add() : Lin1 = Lin1 + 1
            tbl.Cell(Lin1, ColNum).Range.Text = DBA_TEXT(1, 3)
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(Lin1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(DBA_VALS(1, 3, SpeedIdx), "0")
            Next 'SpeedIdx
        End If
        '------------------------------------------------------------------------------------------------------------------------
        'PRINTING SOUND PRESSURE AT OUTPUT SIDE
        If DBA_InOut_LINES_RQRD Then
            tbl.Rows.Add() : Lin1 = Lin1 + 1
            tbl.Cell(Lin1, ColNum).Range.Text = DBA_TEXT(1, 2)
            For SpeedIdx = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                tbl.Cell(Lin1, (SpeedIdx - FIRST_POS_OF_SPEEDS_SAVED) + 2).Range.Text = Format(DBA_VALS(1, 2, SpeedIdx), "0")
            Next 'SpeedIdx
        End If


        RowIdxForConnections = 0
        StrToPrint3 = ""
        CoilBToPrint = ""
        ' Give_Dimensions fills the three strings by reference; a coil row is added only when
        ' CoilToPrint comes back non-empty.
        Call Give_Dimensions(CoilBToPrint, CoilToPrint, StrToPrint3)
        If CoilToPrint <> "" Then '  Print Coil & Battery specified in the Working Envelope
            StrToPrint1 = CoilBToPrint
            If StrToPrint3 <> "" Then
                ' vbCr starts a new paragraph inside the same label cell, so both texts stack in
                ' one row.
                StrToPrint1 = StrToPrint1 + vbCr + StrToPrint3
            End If
            tbl.Rows.Add() : Lin1 = Lin1 + 1

            tbl.Cell(Lin1, ColNum).Range.Text = StrToPrint1
            tbl.Cell(Lin1, (ColNum + 1)).Range.Text = CoilToPrint
            ' Remembers this row so its value cell can be merged across the speed columns at the
            ' end.
            RowIdxForConnections = Lin1
        End If

        Dim Rowx As Integer
        Dim RowxB As Integer
        'PRINTING Coil id connections -------------------------------------------------------------------------------------------------------------------------------------------------------------
        Rowx = 0
        RowxB = 0
        If IsUser("OEM") Then
            Dim Coil1Text As String = ""
            Dim Coil2Text As String = ""
            Dim Coil1Text_Letter As String = ""
            Dim Coil2Text_Letter As String = ""

            ' Fills the letters and texts for both coils, but the second row is written only when
            ' there are two coils. Rowx and RowxB record these rows for the merges below.
            Call Give_Connections(Coil1Text_Letter, Coil1Text, Coil2Text_Letter, Coil2Text)
            tbl.Rows.Add() : Lin1 = Lin1 + 1
            tbl.Cell(Lin1, ColNum).Range.Text = Coil1Text_Letter
            tbl.Cell(Lin1, (ColNum + 1)).Range.Text = Coil1Text
            Rowx = Lin1

            If NumOfCoils = 2 Then
                tbl.Rows.Add() : Lin1 = Lin1 + 1
                tbl.Cell(Lin1, ColNum).Range.Text = Coil2Text_Letter
                tbl.Cell(Lin1, (ColNum + 1)).Range.Text = Coil2Text
                RowxB = Lin1
            End If

        End If
        '----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
        'STAMPO linee di separazione
        StrToPrint1 = FramLin()
        ' A closing row whose single cell is later merged across the full width.
        tbl.Rows.Add()
        Lin1 = Lin1 + 1
        tbl.Cell(Lin1, ColNum).Range.Text = StrToPrint1
        tbl.Rows(1).Shading.BackgroundPatternColor = 12903679
        ' Starting at row 2, only odd rows (3, 5, 7...) get the alternate shading, and every row
        ' from 2 on gets the same row alignment.
        For LastRow = 2 To Lin1 'Number of Rows
            If LastRow Mod 2 <> 0 Then
                tbl.Rows(LastRow).Shading.BackgroundPatternColor = 14737632
            End If
            tbl.Rows(LastRow).Alignment = 1
        Next 'LastRow

        'Merge the cells of the Header row
        tbl.Cell(1, 1).merge(tbl.Cell(1, NumSpeedsToPrint))
        ' With only two columns there is nothing to merge after column 2, so the value-cell merges
        ' run only for wider tables; a zero row index means that row was never added.
        If NumSpeedsToPrint > 2 Then
            If RowIdxForConnections > 0 Then
                tbl.Cell(RowIdxForConnections, 2).merge(tbl.Cell(RowIdxForConnections, NumSpeedsToPrint))
            End If
            If Rowx > 0 Then
                tbl.Cell(Rowx, 2).merge(tbl.Cell(Rowx, NumSpeedsToPrint))
            End If
            If RowxB > 0 Then
                tbl.Cell(RowxB, 2).merge(tbl.Cell(RowxB, NumSpeedsToPrint))
            End If
        End If
        tbl.Cell(Lin1, ColNum).merge(tbl.Cell(Lin1, NumSpeedsToPrint))
        tbl.Cell(1, 1).Range.ParagraphFormat.Alignment = 1      'wdAlignParagraphCenter
        tbl.Cell(1, 1).Range.Font.Bold = True
        tbl.Rows.Alignment = 1
        ' Leaves the selection collapsed at the document end so later output follows the table.
        Selection.EndOf(wdStory, wdMove)
        Selection.Collapse(Direction:=wdCollapseEnd)
    End Sub
End Module
