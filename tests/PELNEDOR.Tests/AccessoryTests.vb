Imports System.Reflection

''' <summary>
''' THE ACCESSORIES (PHASE 75): THE FILL OF THE WORKBOOK'S ACCESSORIES FOR A CRC UNIT, THE FILL OF
''' ELLELIA.XLSX FOR A CRSL ECM UNIT, THE PRICE RULE WITH ACCGRGALL'S REASON, AND THE GRID AS
''' MAINPROG.ASKACSORIES SHOWS IT, WHOSE PIECES ARE WHAT THE OFFER'S ACCESSORY LOOP READS.
''' </summary>
Public Class AccessoryTests
    Public Sub New()
        ProgramData.Load()
        AccesoriesSelection = False
        inp(1).NumOfCoils = 1 : inp(1).NumUnit = 1
    End Sub

    ' THE UNIT AS THE RESULTS GRID LEAVES IT SELECTED: SERIES AND SIZE INDEX.
    Private Shared Sub Selected(ByVal FanType As Short, ByVal Size As Short)
        inp(1).FanType = FanType : mdIdx = Size
    End Sub

    Private Shared Function Listed() As String()
        Return Enumerable.Range(1, AccGridNumOfItems).Select(Function(k) AcsorySIGLA(k)).ToArray
    End Function

    ' THE DESCRIPTION OF THE SECOND LISTED ITEM IN GERMAN, A LANGUAGE WITHOUT A TRANSLATION: THE
    ' TABLE IS READ AGAIN IN IT, AS AT A START WITH <LANG=GE>, AND THE LIST FILLED AGAIN.
    Private Shared Function InGerman(ByVal Fill As Action) As String
        ProgramData.UseLanguage("GE")
        Try
            ReadAccessoryTable() : Fill()
            GetFileAcsryOf(AcsoryRecno(2))
            Return accNam(0)
        Finally
            ProgramData.UseLanguage("EN") : ReadAccessoryTable()
        End Try
    End Function

    <Fact>
    Public Sub CrcSize30_ListsTheWorkbooksCrcAccessoriesWithPrices()
        Selected(1, 3)
        AccessoriesFillData()
        Assert.Equal({"VK2", "VK3", "TW3", "RP", "ZB", "GF1"}, Listed())
        Assert.Equal(74.0, AcsrPrice(AcsoryRecno(2)))
        Assert.Equal("VK3 3-way valve kit with thermoelectric actuator, 2-pipe", accNam(2))
        Assert.Equal("3-way valve kit with thermoelectric actuator, 2-pipe", InGerman(AddressOf AccessoriesFillData))
    End Sub

    <Fact>
    Public Sub CrslEcmSize40_ListsElleliaAccessoriesWithItsOwnTexts()
        Selected(24, 3)
        Assert.True(IS_NEW_ACC())
        OPENXML_FillData_NEW()
        Assert.Equal({"PMI2", "PMO", "TEC", "VK2"}, Listed())
        Assert.Equal(120.0, AcsrPrice(AcsoryRecno(2)))
        Assert.Equal("Outlet plenum with circular spigots", accNam(0))
        Assert.Equal("E-PMO", Get_AccLin("PARTE"))
        Assert.Equal(1, Give_Acc_Pieces(AcsoryRecno(2)))
        Assert.Equal("Outlet plenum with circular spigots", InGerman(AddressOf OPENXML_FillData_NEW))
    End Sub

    <Fact>
    Public Sub PartWithoutListPrice_IsLeftOut_AccGrgAllSaysWhy()
        Selected(1, 3)
        AccessoriesFillData()
        Assert.DoesNotContain("CP", Listed())
        Using f As New AccGrgAll
            f.Show()
            Dim Row = f.g.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(3).Value = "CP")
            Assert.Equal("CP price=0 for version GARREREL or FR", Row.Cells(2).Value)
            Assert.Equal("A-CP", Row.Cells(4).Value)
        End Using
    End Sub

    <Fact>
    Public Sub Grid_PiecesSetAreWhatTheOfferReads_NextThenBack()
        Selected(1, 3)
        Dim Ask = GetType(MainProg).GetMethod("ASKACSORIES", BindingFlags.NonPublic Or BindingFlags.Static)
        Dim Heads = "", Rows = 0, Shown = ""
        ProgramData.WhenShown(Of AccGrid)(Sub(f)
                                              Heads = f.Text & "|" & String.Join("|", f.g.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText))
                                              Rows = f.g.Rows.Count
                                              Dim Row = f.g.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(0).Value = "TW3")
                                              Shown = Row.Cells(1).Value & "|" & Row.Cells(2).Value
                                              f.g.CurrentCell = Row.Cells(3)
                                              f.g.BeginEdit(True)
                                              f.g.EditingControl.Text = "2"
                                              f.NextStep.PerformClick()
                                          End Sub)
        Ask.Invoke(Nothing, Nothing)
        Assert.Equal("Accessories|Code|Description|Price|Pieces", Heads)
        Assert.Equal(6, Rows)
        Assert.Equal("Wall thermostat with 3-speed switch|45", Shown)
        Assert.Equal(4S, Parm.PressedKey)
        Dim Offer = Enumerable.Range(1, GET_Num_Acc()).Where(Function(c) IsAccSelected(c)).Select(Function(c) AcsrPrice(c) & " " & accNam(2) & " x" & Give_Acc_Pieces(c))
        Assert.Equal({"45 TW3 Wall thermostat with 3-speed switch x2"}, Offer)

        ' SHOWN AGAIN, THE GRID KEEPS THE PIECES; BACK RETURNS TO THE RESULTS GRID.
        ProgramData.WhenShown(Of AccGrid)(Sub(f)
                                              Shown = f.g.Rows.Cast(Of DataGridViewRow).First(Function(r) r.Cells(0).Value = "TW3").Cells(3).Value
                                              f.Back.PerformClick()
                                          End Sub)
        Ask.Invoke(Nothing, Nothing)
        Assert.Equal("2", Shown)
        Assert.Equal(10S, Parm.PressedKey)
    End Sub
End Class
