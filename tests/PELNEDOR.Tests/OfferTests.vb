Imports System.Reflection
Imports DocumentFormat.OpenXml.Packaging

''' <summary>
''' THE OFFER: ANOTHER POSITION, THE OFFER DATA, THE PREVIEW AND EVERY OUTPUT OF OFFERSHOW,
''' AND SAVING THE PROJECT, ON TWO POSITIONS SELECTED AS THE PROGRAM SELECTS THEM: A CRC AND A CRSL ECM
''' UNIT FOR 2.5 KW COOLING, EACH WITH TWO OF THE ACCESSORIES ITS GRID OFFERS.
''' </summary>
Public Class OfferTests
    ''' <summary>
    ''' EACH ARRAY HAS A SLOT FOR POSITIONS 1 AND 2, AND SLOT 0 IS NOT USED. THEY HOLD THE UNIT, ITS
    ''' SAVED ROWS 0 TO 20, ITS MODEL NAME AND ITS TWO ACCESSORY NAMES. THEY ARE SHARED, SO BOTH
    ''' SELECTIONS ARE MADE ONCE PER RUN AND THEN RESTORED FOR EVERY TEST.
    ''' </summary>
    Private Shared Units(2) As InpDatEachUnit, Saved(2, 20) As SavDatEachSpeed, Models(2), Accs(2, 2) As String
    Private Shared ReadOnly Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Static Or BindingFlags.Instance

    Public Sub New()
        ProgramData.Load()
        ' MODELS(1) IS STILL NOTHING ONLY BEFORE THE FIRST TEST HAS BUILT THE POSITIONS.
        If Models(1) Is Nothing Then
            ReadSection36()
            ' POSITION 1 IS FAN TYPE 1 AND POSITION 2 IS FAN TYPE 24. THE ORDER MATTERS BECAUSE
            ' POSITION 2 STARTS AS A COPY OF POSITION 1.
            Position(1, 1) : Position(2, 24)
        End If
        ' THE COUNT IS SET BACK TO 2 BECAUSE A TEST MAY ADD A THIRD POSITION.
        InOff.NumOfPositions = 2 : ActualPos = 1 : Parm.PressedKey = 99
        For p = 1 To 2
            inp(p) = Units(p)
            For k = 0 To 20 : Values_For_Proj_Saving(p, k) = Saved(p, k) : Next
        Next
        InOff.Customer = "ACME Hotels" : InOff.Agente = "J. Agent" : InOff.Job = "Hotel Nord" : InOff.NumOff = "OF-77"
        InOff.StampoIntestaz = -1 : InOff.StampoPrezGross = -1 : InOff.StampoPrezNet = -1
        InOff.PrintDatiTec = -1 : InOff.StampoDescr = -1 : InOff.StampoCondiz = 0 : InOff.StampoDISE = 0
        ' AN OFFER-DATA TEST CHANGES THIS DISCOUNT FACTOR, SO IT IS SET AGAIN BEFORE EVERY TEST.
        Sconto = 0.9
    End Sub

    ' POSITION P: THE SELECTION (EXECALC AND THE CHOSEN ROW SAVED AS CALCGRID'S NEXT SAVES IT) AND TWO
    ' ACCESSORIES OF THOSE THE ACCESSORY GRID LISTS.
    Private Shared Sub Position(ByVal p As Short, ByVal FanType As Short)
        ' THE POSITION COUNT RISES WITH P, SO WHILE POSITION 1 IS BUILT THE OFFER HOLDS ONE
        ' POSITION.
        ActualPos = p : InOff.NumOfPositions = p
        If p > 1 Then inp(p) = inp(1)
        inp(p).FanType = FanType : inp(p).NumOfCoils = 1 : inp(p).ResaMax = 0 : inp(p).Scelto = -1 : inp(p).IsSensPower = 0 : inp(p).QualiFun = 2
        inp(p).Raff.PRI = 2500 : inp(p).Raff.PR = 2500 * F860 : inp(p).Raff.TS = 27 : inp(p).TH = 19
        inp(p).Raff.TE = 7 : inp(p).Raff.ITU = 12 : inp(p).Posiz = "Room " & p : inp(p).NumUnit = p
        IsAirTh = -1 : IsWaterTemp = -1 : IsWaterFlow = 0 : IsWaterDrop = 0
        ' ANY ERROR STATE OR KEY LEFT BY THE PREVIOUS SELECTION IS CLEARED BEFORE EXECALC RUNS.
        Parm.PressedKey = 99 : FANCOIL_SELECTION_ERROR_MESSAGE = "" : FANCOIL_SELECTION_ERROR_CODE = 0
        Def_Params_Of_Speed_Input()
        inp(p).speed = InpPosSpeed_3Standard : Selected_Speed_Range = inp(p).speed
        ExeCalc()
        SaveSelection(0)
        ' THE ACCESSORY GRID IS FILLED BY WHICHEVER OF THE TWO ROUTES IS_NEW_ACC PICKS.
        If IS_NEW_ACC() Then OPENXML_FillData_NEW() Else AccessoriesFillData()
        Initialize_AccSelected()
        For k As Short = 1 To 2
            ' THE FIRST TWO ACCESSORY RECORDS GET PIECES AND A PRICE. ACCNAM(0), AS PRICING LEAVES
            ' IT, IS TAKEN AS THAT ACCESSORY'S NAME.
            Set_Accessory_Pieces(AcsoryRecno(k), k)
            AcsrPrice(AcsoryRecno(k))
            Accs(p, k) = accNam(0)
        Next
        Units(p) = inp(p)
        For k = 0 To 20 : Saved(p, k) = Values_For_Proj_Saving(p, k) : Next
        ' THE MODEL IS NAMED FROM THE FIRST SAVED ROW, AMONG ROWS 1 TO 20, THAT HAS A POSITIVE AIR
        ' FLOW. FIRST THROWS IF NO ROW DOES.
        Models(p) = Trim(Enumerable.Range(1, 20).Select(Function(k) Saved(p, k)).First(Function(v) v.AirFlowM3h > 0).ActualModelName)
    End Sub

    ' THE FORM MAINPROG SHOWS AT PHASE 90: OFFERSHOW'S DEFAULT INSTANCE, WHERE FAITESTOSTAMPA WRITES.
    Private Shared Function Offer() As OfferShow
        ' MY.FORMS IS REACHED THROUGH REFLECTION. THIS RETURNS THE DEFAULT OFFERSHOW INSTANCE THE
        ' PROGRAM FILLS, NOT A NEW FORM THE TEST BUILDS.
        Dim Forms = GetType(OfferShow).Assembly.GetType("PELNEDOR.My.MyProject").GetProperty("Forms", Flags).GetValue(Nothing)
        Dim f As OfferShow = Forms.GetType().GetProperty("OfferShow").GetValue(Forms)
        f.Show() : Application.DoEvents()
        Return f
    End Function

    ''' <summary>
    ''' WHILE ACT RUNS: ANSWERS A FILE DIALOG WITH PATH AND CONFIRMS MESSAGE BOXES; RETURNS THE MESSAGES.
    ''' </summary>
    Private Shared Function Answering(ByVal Path As String, ByVal Act As Action) As List(Of String)
        ' THE TIMER TICKS ON THE TEST'S THREAD WHILE ACT BLOCKS IN A MODAL DIALOG. EACH TICK
        ' ANSWERS AT MOST ONE VISIBLE FORM.
        Dim Msgs As New List(Of String), T As New Timer With {.Interval = 100}
        AddHandler T.Tick, Sub()
                               For Each w As Form In Application.OpenForms
                                   If Not w.Visible Then Continue For
                                   ' A FORM THAT HAS A PRIVATE FIELD NAMED MSGBOX_TEXT IS TAKEN AS
                                   ' THE PROGRAM'S MESSAGE BOX. ITS TEXT IS RECORDED AND THE FORM
                                   ' IS CLOSED.
                                   Dim Txt = w.GetType().GetField("msgbox_text", Flags)
                                   If w.GetType().Name = "DialogForm" Then
                                       Dim Dlg = w.GetType().GetField("owner", Flags).GetValue(w)
                                       ' THE FILE NAME IS TYPED INTO THE DIALOG'S OWN NAME BOX,
                                       ' THEN ITS OPEN/SAVE BUTTON IS CLICKED, AS A USER WOULD.
                                       CType(GetType(FileDialog).GetField("fileNameComboBox", Flags).GetValue(Dlg), ComboBox).Text = Path
                                       CType(GetType(FileDialog).GetField("openSaveButton", Flags).GetValue(Dlg), Button).PerformClick()
                                       Exit For
                                   ElseIf Txt IsNot Nothing Then
                                       Msgs.Add(Txt.GetValue(w)) : w.Close()
                                       Exit For
                                   End If
                               Next
                           End Sub
        T.Start()
        Try
            Act()
        Finally
            ' DISPOSING IN FINALLY STOPS THE TIMER EVEN IF ACT THROWS, SO IT CANNOT ANSWER DIALOGS
            ' IN A LATER TEST.
            T.Dispose()
        End Try
        Return Msgs
    End Function

    ' THE TEXT OF THE PDF'S PAGES (THE STRINGS ITS PAGES DRAW, IN ORDER).
    Private Shared Function PdfText(ByVal Path As String) As String
        Using d = UglyToad.PdfPig.PdfDocument.Open(Path)
            ' THE PAGE TEXTS ARE JOINED WITH NO SEPARATOR, SO ONLY CONTAINMENT CHECKS ON THE
            ' RESULT HOLD.
            Return String.Concat(d.GetPages.Select(Function(p) p.Text))
        End Using
    End Function

    ' THE CUSTOMER, BOTH MODELS AND THEIR ACCESSORIES ARE IN TEXT.
    Private Shared Sub HoldsTheOffer(ByVal Text As String)
        Assert.Contains("ACME Hotels", Text)
        For p = 1 To 2
            Assert.Contains(Models(p), Text)
            Assert.Contains(Accs(p, 1), Text)
            Assert.Contains(Accs(p, 2), Text)
        Next
    End Sub

    <Fact>
    Public Sub AnotherPosition_StartsAsACopy_BackToTheInput()
        ' "ANOTHER POSITION" ADDS POSITION 3 AS A COPY OF THE LAST ONE, SO IT INHERITS FAN TYPE 24
        ' FROM POSITION 2.
        Using f As New AskMoreGrid
            f.Show()
            Assert.Equal("Another position", f.CmdNewPos.Text)
            f.CmdNewPos.PerformClick()
        End Using
        Assert.Equal(3S, InOff.NumOfPositions)
        Assert.Equal(3S, ActualPos)
        Assert.True(IsNewPosRequested)
        Assert.Equal(-11S, Parm.PressedKey)
        Assert.Equal(24S, inp(3).FanType)
        Parm.PressedKey = 99
        Using f As New AskMoreGrid
            f.Show()
            f.CmdOffer.PerformClick()
        End Using
        Assert.Equal(4S, Parm.PressedKey)
        ' THE FLAG IS CLEARED SO THAT LATER TESTS DO NOT SEE A PENDING NEW POSITION. THE
        ' CONSTRUCTOR RESETS THE POSITION COUNT.
        IsNewPosRequested = False
    End Sub

    <Fact>
    Public Sub OfferData_PreviewShowsBothPositionsWithPricesAndCustomer()
        Using f As New AskOffData
            f.Show()
            ' A 20 % DISCOUNT MUST TURN INTO A FACTOR OF 1 - 20 / 100 = 0.8.
            f.Txt(0).Text = "ACME Hotels" : f.Txt(5).Text = "20"
            f.Chk(0).Checked = True : f.Chk(1).Checked = True : f.Chk(2).Checked = True : f.Chk(5).Checked = False
            f.CmdNext.PerformClick()
        End Using
        Assert.Equal(4S, Parm.PressedKey)
        Assert.Equal(-1S, InOff.StampoPrezNet)
        Assert.Equal(0.8F, Sconto, 3)
        Dim Preview = Offer()
        Dim Text = Preview.Rich_Text.Text
        Preview.Close()
        HoldsTheOffer(Text)
        Assert.Contains("Room 2", Text)
        ' EVERY PRICE ROW: AMOUNT = UNIT PRICE X PIECES, NET = AMOUNT LESS 20 %; THE TOTAL ADDS THE ROWS.
        Dim Rows = Text.Split(vbLf).Select(Function(l) l.Split(vbTab)).Where(Function(c) c.Length = 6).ToList
        ' A PRICE ROW HAS A NUMBER IN CELL 1. THERE ARE SIX: A MODEL AND TWO ACCESSORIES FOR EACH
        ' OF THE TWO POSITIONS.
        Dim Prices = Rows.Where(Function(c) IsNumeric(c(1))).Select(Function(c) c.Skip(1).Select(Function(x) CDbl(x)).ToArray).ToList
        Assert.Equal(6, Prices.Count)
        Assert.All(Prices, Sub(v)
                               Assert.Equal(v(0) * v(1), v(2), 2)
                               Assert.Equal(20.0, v(3), 2)
                               ' FOR EXAMPLE, 150 X 2 PIECES GIVES 300, AND NET IS 300 X 0.8 =
                               ' 240, COMPARED TO WHOLE UNITS.
                               Assert.Equal(v(2) * 0.8, v(4), 0)
                           End Sub)
        ' A TOTALS LINE HAS AN EMPTY CELL 1 AND A VALUE IN CELL 3.
        Dim Totals = Rows.Where(Function(c) c(1) = "" And c(3) <> "").Select(Function(c) CDbl(c(3))).ToList
        Assert.Equal(Prices.Sum(Function(v) v(2)), Totals.Sum(), 2)
    End Sub

    <Fact>
    Public Sub NetPricesOnly_KeepNameQuantityAndNetColumns()
        InOff.StampoPrezGross = 0
        Dim Preview = Offer()
        Dim Text = Preview.Rich_Text.Text
        Preview.Close()
        ' THE MODEL ROW STARTS WITH THE MODEL NAME AND " (". WITH GROSS PRICES OFF, IT KEEPS ONLY
        ' THREE CELLS.
        Dim Row = Text.Split(vbLf).First(Function(l) l.StartsWith(Models(1) & " ("))
        Assert.Equal(3, Row.Split(vbTab).Length)
    End Sub

    <Fact>
    Public Sub PdfAndDocx_WriteTheOffer()
        Dim Preview = Offer()
        Preview.CmdPDF.PerformClick()
        ' PROJARCHIV HOLDS THE PATH OF THE FILE JUST WRITTEN. IT IS READ AFTER EACH CLICK, BECAUSE
        ' THE NEXT CLICK REPLACES IT.
        Dim Pdf = ProjArchiv
        Preview.CmdDOCX.PerformClick()
        Dim Docx = ProjArchiv
        Preview.Close()
        StringAssert(Pdf, ".PDF")
        HoldsTheOffer(PdfText(Pdf))
        StringAssert(Docx, ".DOCX")
        Using d = WordprocessingDocument.Open(Docx, False)
            Dim Body = d.MainDocumentPart.Document.Body
            HoldsTheOffer(Body.InnerText)
            Assert.True(Body.Elements(Of DocumentFormat.OpenXml.Wordprocessing.Table).Count >= 9)
        End Using
    End Sub

    Private Shared Sub StringAssert(ByVal Path As String, ByVal Ext As String)
        ' THE EXTENSION IS MATCHED CASE-SENSITIVELY, SO THE PROGRAM MUST WRITE IT IN CAPITALS.
        Assert.EndsWith(Ext, Path)
        Assert.True(IO.File.Exists(Path))
    End Sub

    <Fact>
    Public Sub XlsxPriceSheet_HoldsModelsAccessoriesAndTotals()
        Dim Preview = Offer()
        Preview.CmdXLSX.PerformClick()
        Preview.Close()
        StringAssert(ProjArchiv, ".XLSX")
        Using d = SpreadsheetDocument.Open(ProjArchiv, False)
            Dim Cells = d.WorkbookPart.WorksheetParts.First.Worksheet.Descendants(Of DocumentFormat.OpenXml.Spreadsheet.Cell).ToList
            HoldsTheOffer(String.Join("|", Cells.Select(Function(c) c.InnerText)))
            ' EXACTLY TWO CELLS HOLD A SUM FORMULA.
            Assert.Equal(2, Cells.Where(Function(c) c.CellFormula IsNot Nothing AndAlso c.CellFormula.Text.StartsWith("SUM(")).Count)
        End Using
    End Sub

    <Fact>
    Public Sub WordAndExcel_RunThroughTheirStandIns()
        Dim VB = GetType(OfferShow).Assembly.GetType("PELNEDOR.vbvar")
        Dim Word As New OfficeStandIns.Word.Application, Excel As New OfficeStandIns.Excel.Application
        ' THE PROGRAM'S OWN WORD AND EXCEL, AS ITS VERSION CHECKS LEAVE THEM.
        WordUnavailableMsg = "" : ExcelUnavailableMsg = ""
        VB.GetField("Application", Flags).SetValue(Nothing, Word)
        Dim Preview = Offer()
        Preview.CmdWord.PerformClick()
        VB.GetField("Application", Flags).SetValue(Nothing, Word)
        Preview.CmdPrint.PerformClick()
        VB.GetField("objExcel", Flags).SetValue(Nothing, Excel)
        ' THE LOGO IS AN EMBEDDED IMAGE, WHICH EXCEL GETS AS A FILE.
        Assert.DoesNotContain("MISSING file for LOGO", Answering("", Sub() Preview.CmdExcel.PerformClick()))
        Preview.Close()
        HoldsTheOffer(Word.Documents(1).Content.Text)
        ' PRINT WRITES A SECOND DOCUMENT WITH THE SAME TEXT AS THE WORD OUTPUT.
        Assert.Equal(Word.Documents(1).Content.Text, Word.Documents(2).Content.Text)
        Dim Sheet = Excel.Workbooks(1).Sheets(1)
        ' THE FIRST 40 ROWS BY 16 COLUMNS ARE READ. PREFIXING "" TURNS AN EMPTY CELL'S NOTHING
        ' INTO AN EMPTY STRING.
        Dim Texts = Enumerable.Range(1, 40).SelectMany(Function(r) Enumerable.Range(1, 16).Select(Function(c) "" & Sheet.Cells(r, c).Value))
        HoldsTheOffer(String.Join("|", Texts))
        Assert.True(Excel.Visible)
    End Sub

    <Fact>
    Public Sub SavedProject_OpensAgainWithBothPositions()
        ' A DOT IN THE FOLDER'S NAME IS KEPT.
        Dim File = IO.Path.Combine(IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "offer.test-" & Guid.NewGuid.ToString("N"))).FullName, "offer.vco")
        ' THE DATE AS READCALCDATA SETS IT.
        InOff.Dat = Mid(DateString, 4, 3) + Left(DateString, 3) + Mid(DateString, 7)
        ' THE PREVIEW TEXT FROM BEFORE SAVING IS KEPT TO COMPARE WITH THE REOPENED PROJECT.
        Dim Preview = Offer(), Before = Preview.Rich_Text.Text
        Assert.Empty(Answering(File, Sub() Preview.CmdSave.PerformClick()))
        Preview.Close()
        Assert.True(IO.File.Exists(File))
        For p = 1 To 2
            ' BOTH POSITIONS ARE WIPED, SO ANYTHING SEEN AFTERWARDS MUST HAVE COME FROM THE FILE.
            inp(p) = Nothing
            For k = 0 To 20 : Values_For_Proj_Saving(p, k) = Nothing : Next
        Next
        InOff.NumOfPositions = 0
        Using S As New START
            S.Show()
            ' OPENING GOES THROUGH THE START FORM'S FILE DIALOG, WHICH IS ANSWERED WITH THE SAVED
            ' PATH.
            Answering(File, Sub() S.CmdOpen.PerformClick())
        End Using
        Assert.Equal(-11S, Parm.PressedKey)
        Assert.Equal(2S, InOff.NumOfPositions)
        For p = 1 To 2
            Assert.Equal(Units(p).FanType, inp(p).FanType)
            Assert.Equal(Units(p).AccSelected, inp(p).AccSelected)
            Assert.Equal(Saved(p, 1).ActualModelName, Values_For_Proj_Saving(p, 1).ActualModelName)
            Assert.Equal(Saved(p, 1).RaffPower, Values_For_Proj_Saving(p, 1).RaffPower)
        Next
        Preview = Offer()
        Assert.Equal(Before, Preview.Rich_Text.Text)
        Preview.Close()
    End Sub
End Class
