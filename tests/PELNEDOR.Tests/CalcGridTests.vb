Imports DocumentFormat.OpenXml.Packaging
Imports W = DocumentFormat.OpenXml.Wordprocessing

''' <summary>
''' THE RESULTS GRID OF PHASE 65 AS MAINPROG SHOWS IT (THE DEFAULT INSTANCE OF CALCGRID, MODAL)
''' AFTER EXECALC ON THE INPUT THE SCREENS LEAVE: 2.5 KW COOLING (3 KW HEATING) AT 27 C / 19 C WET
''' BULB, 7 TO 12 C WATER.
''' </summary>
Public Class CalcGridTests

    Public Sub New()
        ProgramData.Load()
        ' Scelto starts at -1. After Calc, the first test reads it as the row ExeCalc picked and
        ' expects only that row to be highlighted.
        inp(1).FanType = 1 : inp(1).NumOfCoils = 1 : inp(1).ResaMax = 0 : inp(1).Scelto = -1 : inp(1).IsSensPower = 0
        inp(1).Raff.PRI = 2500 : inp(1).Raff.PR = 2500 * F860 : inp(1).Raff.TS = 27 : inp(1).TH = 19
        inp(1).Raff.TE = 7 : inp(1).Raff.ITU = 12 : inp(1).Risc.PSI = 3000 : inp(1).Risc.PS = 3000 * F860
        IsAirTh = -1 : IsWaterTemp = -1 : IsWaterFlow = 0 : IsWaterDrop = 0
    End Sub

    ' ASKMOBIL'S SPEED NAMES AND RANGE, MAINPROG'S SELECTED_SPEED_RANGE, THEN THE CALCULATION OF PHASE 64.
    Private Shared Sub Calc(ByVal QualiFun As Short, ByVal Range As Func(Of Short))
        inp(1).QualiFun = QualiFun
        ReadSection36() : Def_Params_Of_Speed_Input()
        inp(1).speed = Range() : Selected_Speed_Range = inp(1).speed
        ExeCalc()
        ' An empty message means the selection succeeded. A failed calculation stops the test
        ' here, before any form is shown.
        Assert.Equal("", FANCOIL_SELECTION_ERROR_MESSAGE)
    End Sub

    ''' <summary>
    ''' SHOWS THE GRID AS MAINPROG DOES; EACH TIMER TICK ANSWERS A MESSAGE BOX (COUNTED) OR RUNS THE
    ''' NEXT STEP ON THE TOPMOST FORM UNLESS A STEP IS STILL AT WORK ON IT. EVERY TICK ARMS A NEW TIMER
    ''' FIRST, SO THAT A DIALOG A STEP OPENS IS DRIVEN TOO (MONO FIRES NO TIMER AGAIN BEFORE ITS TICK
    ''' RETURNS). RETURNS THE BOXES.
    ''' </summary>
    Private Shared Function ShowGrid(ByVal ParamArray Steps() As Action(Of Form)) As Integer
        ' State shared by every timer: n counts steps started, Boxes counts OK clicks, Failed
        ' keeps a step's exception, Done silences ticks after ShowDialog returns, and Busy holds
        ' the forms whose step is still running.
        Dim n As Integer = 0, Boxes As Integer = 0, Failed As Exception = Nothing, Done As Boolean, Arm As Action = Nothing, Busy As New List(Of Form)
        ' Arm is declared as Nothing first so that the lambda can refer to itself and re-arm from
        ' inside its own tick.
        Arm = Sub()
                  Dim T As New Timer With {.Interval = 250}
                  AddHandler T.Tick, Sub()
                                         ' Each timer fires once. It stops on its first tick, and
                                         ' the next tick comes from the fresh timer Arm creates.
                                         T.Stop()
                                         If Done Then Return
                                         ' Re-arming before the step runs means a step that opens
                                         ' a modal dialog, and so blocks in Steps below, still
                                         ' leaves a live timer to drive that dialog.
                                         Arm()
                                         ' OpenForms lists forms in the order they opened, so the
                                         ' last visible one is taken as the form on top.
                                         Dim Top = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(w) w.Visible)
                                         ' A form whose step has not returned is left alone, so a
                                         ' second step is never started on it while the first
                                         ' still blocks.
                                         If Top Is Nothing OrElse Busy.Contains(Top) Then Return
                                         Dim Ok = Top.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text = "OK")
                                         ' Any form with an OK button is taken as a message box.
                                         ' It is counted and dismissed without using up a step.
                                         If Ok IsNot Nothing Then Boxes += 1 : Ok.PerformClick() : Return
                                         ' Once every step has run or one has failed, the top form
                                         ' is closed so that ShowDialog can return. This happens
                                         ' only when no step is still running. With 3 steps, the
                                         ' first tick after n reaches 3 closes the remaining form.
                                         If n = Steps.Length Or Failed IsNot Nothing Then
                                             If Busy.Count = 0 Then Top.Close()
                                             Return
                                         End If
                                         ' n rises before the step runs, so the "step n" in the
                                         ' error below is the 1-based number of the step that
                                         ' threw.
                                         n += 1 : Busy.Add(Top)
                                         Try
                                             Steps(n - 1)(Top)
                                         Catch ex As Exception
                                             Failed = ex
                                         End Try
                                         Busy.Remove(Top)
                                     End Sub
                  T.Start()
              End Sub
        Arm()
        ' ShowDialog blocks. All steps run from timer ticks inside its modal loop.
        PELNEDOR.My.MyProject.Forms.CalcGrid.ShowDialog()
        Done = True
        ' A step's exception is rethrown with its number. Otherwise the count must equal
        ' Steps.Length, so a grid that closed before all steps ran fails the test.
        If Failed IsNot Nothing Then Throw New Exception("step " & n, Failed)
        Assert.Equal(Steps.Length, n)
        Return Boxes
    End Function

    Private Shared Sub Click(ByVal g As DataGridView, ByVal Row As Integer)
        ' OnCellClick is protected, so it is invoked by reflection to raise CellClick as a user's
        ' click would. The column is always 2.
        GetType(DataGridView).GetMethod("OnCellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {New DataGridViewCellEventArgs(2, Row)})
    End Sub

    ' THE GRID AS SHOWN: THE HEADINGS, THEN THE VISIBLE ROWS, OF THE VISIBLE COLUMNS.
    Private Shared Function Shown(ByVal f As CalcGrid) As List(Of String())
        Dim Cols = f.grd.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).ToList
        Dim l As New List(Of String()) From {Cols.Select(Function(c) c.HeaderText).ToArray}
        ' Hidden rows and columns are left out, and each value is prefixed with "" so that an
        ' empty (Nothing) cell becomes "" before trimming.
        l.AddRange(From r As DataGridViewRow In f.grd.Rows Where r.Visible Select Cols.Select(Function(c) Trim("" & r.Cells(c.Index).Value)).ToArray)
        Return l
    End Function

    Private Shared Function Flat(ByVal s As String) As String
        ' Removing all whitespace lets rows be compared across the text file and the PDF, whose
        ' spacing between columns differs.
        Return String.Concat(s.Where(Function(c) Not Char.IsWhiteSpace(c)))
    End Function

    <Fact>
    Public Sub CrcCooling_RowsHeadingsAndChosenRow_ClickAndNextSaveTheChoice()
        Calc(2, Function() InpPosSpeed_3Standard)
        Dim Auto As Short = inp(1).Scelto, Grid As List(Of String()) = Nothing, Chosen As New List(Of Short), Diagram As Boolean
        Dim Boxes = ShowGrid(Sub(f)
                                 Dim g = CType(f, CalcGrid)
                                 Grid = Shown(g)
                                 Diagram = g.Cmd_Diagram.Visible
                                 ' Each row's Tag is its result index. The rows whose column 3 is
                                 ' yellow are taken as the chosen rows.
                                 Chosen.AddRange(From r As DataGridViewRow In g.grd.Rows Where r.Cells(3).Style.BackColor = Color.Yellow Select CShort(r.Tag))
                                 ' Clicks the last row before Next. The asserts below expect that
                                 ' row to be result ymax.
                                 Click(g.grd, g.grd.Rows.Count - 1)
                                 g.Cmd_NEXT.PerformClick()
                             End Sub)
        Assert.Equal(0, Boxes)
        ' One heading row plus one row per result from ymin to ymax. For example, ymin 1 and ymax
        ' 5 give 6 entries.
        Assert.Equal(ymax - ymin + 2, Grid.Count)
        Assert.Contains(Txts(CCols.Modello, 0), Grid(0)) : Assert.Contains(Txts(CCols.TotaleW, 0), Grid(0))
        Assert.Equal(Txts(CCols.Modello, ymin), Grid(1)(Array.IndexOf(Grid(0), Txts(CCols.Modello, 0))))
        Assert.Equal({Auto}, Chosen)
        Assert.False(Diagram)
        Assert.Equal(4S, Parm.PressedKey)
        Assert.Equal(ymax, inp(1).SelectedUnit)
        Assert.Equal(CShort(Values_From_Calc(ymax).md), inp(1).mdIdx)
    End Sub

    <Fact>
    Public Sub HeatingAndCooling_ByModelPairsTheUnit_HeatingRowChoosesItsCoolingRow()
        Calc(3, Function() InpPosSpeed_3Standard)
        Dim Tags As List(Of Short) = Nothing
        ShowGrid(Sub(f)
                     Dim g = CType(f, CalcGrid)
                     ' With rows grouped by model, the first visible row is a cooling result (at
                     ' most ymax) and the second is a heating result (at least y2min) of the same
                     ' model and coil. Clicking the heating row must set Scelto to that cooling
                     ' row.
                     g.GrupLinesByModel.Checked = True
                     Tags = (From r As DataGridViewRow In g.grd.Rows Where r.Visible Select CShort(r.Tag)).ToList
                     Click(g.grd, 1)
                     g.Cmd_BACK.PerformClick()
                 End Sub)
        Assert.Equal(Tags(0), inp(1).Scelto)
        Assert.True(Tags(0) <= ymax And Tags(1) >= y2min)
        Assert.Equal(Values_From_Calc(Tags(0)).md, Values_From_Calc(Tags(1)).md)
        Assert.Equal(CoilTypeTab1(Tags(0)), CoilTypeTab1(Tags(1)))
        Assert.Equal(10S, Parm.PressedKey)
    End Sub

    <Fact>
    Public Sub BackThenExit_ShownAgainAndRefilled()
        Calc(2, Function() InpPosSpeed_3Standard)
        ' First is taken after the first calculation. The second Calc changes NumOfRows, so the
        ' grid shown again must hold the new count, which shows it was refilled rather than kept.
        Dim Rows As New List(Of Integer), First As Integer = NumOfRows
        ShowGrid(Sub(f)
                     Rows.Add(CType(f, CalcGrid).grd.Rows.Count)
                     CType(f, CalcGrid).Cmd_BACK.PerformClick()
                 End Sub)
        Assert.Equal(10S, Parm.PressedKey)
        Calc(3, Function() InpPosSpeed_3Standard)
        ShowGrid(Sub(f)
                     Rows.Add(CType(f, CalcGrid).grd.Rows.Count)
                     CType(f, CalcGrid).Cmd_EXIT.PerformClick()
                 End Sub)
        Assert.Equal(31111S, Parm.PressedKey)
        Assert.Equal({First, NumOfRows}, Rows)
    End Sub

    <Fact>
    Public Sub Exports_WriteTheGridAsShown()
        Calc(3, Function() InpPosSpeed_3Standard)
        Dim Grid As List(Of String()) = Nothing, Files As New List(Of String)
        Dim Boxes = ShowGrid(Sub(f)
                                 Dim g = CType(f, CalcGrid)
                                 Grid = Shown(g)
                                 ' After each export button, the status label's text is kept as
                                 ' the path of the file written. The fifth button leaves it empty,
                                 ' as asserted below.
                                 For Each b In {g.CmdExport, g.CmdExcel, g.Cmd_PDF, g.Cmd_WORD_EXPORT_VISIB, g.Cmd_WORD_EXPORT_INVISIB}
                                     b.PerformClick()
                                     Files.Add(g.ToolStripStatusLabel1.Text)
                                 Next
                                 g.Cmd_EXIT.PerformClick()
                             End Sub)
        Assert.Equal(0, Boxes)
        Assert.Equal("", Files(4))
        Dim Lines = IO.File.ReadAllLines(Files(0)).Select(Function(l) Flat(l)).ToList
        Dim Xlsx As List(Of String()), Docx As List(Of String()), Pdf As String
        Using d = SpreadsheetDocument.Open(Files(1), False)
            Xlsx = d.WorkbookPart.WorksheetParts.First.Worksheet.Descendants(Of DocumentFormat.OpenXml.Spreadsheet.Row) _
                .Select(Function(r) r.Elements(Of DocumentFormat.OpenXml.Spreadsheet.Cell).Select(Function(c) c.InnerText).ToArray).ToList
        End Using
        Using d = WordprocessingDocument.Open(Files(3), False)
            Docx = d.MainDocumentPart.Document.Body.Elements(Of W.Table).First.Elements(Of W.TableRow) _
                .Select(Function(r) r.Elements(Of W.TableCell).Select(Function(c) c.InnerText).ToArray).ToList
        End Using
        Using d = UglyToad.PdfPig.PdfDocument.Open(Files(2))
            Pdf = Flat(String.Concat(d.GetPages.Select(Function(p) p.Text)))
        End Using
        ' The workbook may have rows above the grid, so the heading row is found first and the
        ' grid compared from there.
        Dim At = Xlsx.FindIndex(Function(r) r.SequenceEqual(Grid(0)))
        Assert.Equal(Grid, Xlsx.Skip(At).Take(Grid.Count))
        Assert.Equal(Grid, Docx)
        For Each r In Grid
            ' The text file and the PDF are matched on whole rows with whitespace removed, since
            ' their layouts differ.
            Assert.Contains(Flat(String.Concat(r)), Lines)
            Assert.Contains(Flat(String.Concat(r)), Pdf)
        Next
        ' THE EUROVENT FOOTER: THE SOFTWARE VERSION, THEN THE MESSAGE AND THE LINK.
        Assert.Equal({Flat("(E) = Eurovent certified - Software GARREREL FCS 2.90"), Flat("Check ongoing validity of certificate:"),
                      "http://www.eurovent-certification.com"}, Lines.Skip(Lines.Count - 3))
    End Sub

    <Fact>
    Public Sub CrslEcmByVoltage_ChartOfOneCurvePerModel_AndItsPdf()
        ' The series is set after the constructor and before Calc, so the calculation and the grid
        ' are for this series with the 1 to 10 V speed range.
        inp(1).FanType = 24
        Calc(2, Function() InpPosSpeed_1_TO_10V)
        Dim Diagram As Boolean, Curves As Integer, Notes As String = "", Pdf = IO.Path.Combine(CurDir(), "CHART.PDF")
        ' Deleting the file first keeps an older CHART.PDF from satisfying the asserts.
        IO.File.Delete(Pdf)
        ' Three steps. The first, on the grid, opens the chart. The second runs on the chart form,
        ' which is then on top; its Next closes it. The third runs on the grid again and exits.
        ShowGrid(Sub(f)
                     Diagram = CType(f, CalcGrid).Cmd_Diagram.Visible
                     CType(f, CalcGrid).Cmd_Diagram.PerformClick()
                 End Sub,
                 Sub(f)
                     Dim c = CType(f, CalcGrid_Chart)
                     ' Only series with more than one point count as curves. The expected count is
                     ' one per distinct model name among results ymin to ymax.
                     Curves = c.CHRT_Cooling_W.Series.Where(Function(s) s.Points.Count > 1).Count
                     Notes = c.lbl_NOTES.Text
                     c.Cmd_Screen_To_PDF.PerformClick()
                     c.CmdNext.PerformClick()
                 End Sub,
                 Sub(f) CType(f, CalcGrid).Cmd_EXIT.PerformClick())
        Assert.True(Diagram)
        Assert.Equal(Enumerable.Range(ymin, ymax - ymin + 1).Select(Function(k) Values_From_Calc(k).ActualModelName).Distinct.Count, Curves)
        ' The notes carry the 27 C air temperature set in the constructor, written with one
        ' decimal.
        Assert.Contains("27.0", Notes)
        Using d = UglyToad.PdfPig.PdfDocument.Open(Pdf)
            Assert.Contains("OPERATING CONDITIONS", d.GetPage(1).Text)
            Assert.Contains(Flat("Chart of Watt (total) vs motor control voltage"), Flat(d.GetPage(3).Text))
        End Using
    End Sub
End Class
