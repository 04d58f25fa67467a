Imports System.Reflection

''' <summary>
''' THE UNIT INPUT SCREEN (PHASE 8), SHOWN AS MAINPROG SHOWS IT AFTER START'S NEW SELECTION, AND
''' DRIVEN THROUGH ITS OWN CONTROLS.
''' </summary>
Public Class AskMobilTests
    ''' <summary>
    ''' Holds the first unit the loaded data gives. The test `FanType = 0` on a never-set Shared
    ''' field only works because InpDatEachUnit is a value type; as a class it would be Nothing and
    ''' throw.
    ''' </summary>
    Private Shared NewSelection As InpDatEachUnit

    Public Sub New()
        ProgramData.Load()
        ' The first constructor run captures inp(1). Every later test gets a fresh copy of that
        ' same value, so changes an earlier test made to inp(1) do not carry over.
        If NewSelection.FanType = 0 Then NewSelection = inp(1)
        inp(1) = NewSelection
    End Sub

    Private Shared Function Shown() As AskMobil
        Dim f As New AskMobil
        f.Show()
        ' DoEvents lets the form's pending load and paint messages run before the test reads or
        ' changes its controls.
        Application.DoEvents()
        Return f
    End Function

    ' THE COMBO OF A ROW, BY THE FORM'S OWN ROW INDEX FIELD (E.G. "idxFanType").
    Private Shared Function Lst(ByVal f As AskMobil, ByVal IdxName As String) As ComboBox
        ' The row number comes from a private instance field read by reflection, and the combo is
        ' then found by the name "lst" plus that number. If idxFanType held 3, the combo is
        ' "lst3", so renaming the field or the controls breaks the lookup.
        Dim i = GetType(AskMobil).GetField(IdxName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
        Return CType(f.Controls.Find("lst" & i, True)(0), ComboBox)
    End Function

    <Fact>
    Public Sub DefaultCrcUnit_ChangesAreKept_NextGoesOn()
        Dim f = Shown()
        Dim Fan = Lst(f, "idxFanType"), Esec = Lst(f, "idxEsecuz")
        ' SelectedIndex counts from 0 while Shown_FanTypes_Codes is read from index 1, hence the +
        ' 1.
        Assert.Equal(1S, Shown_FanTypes_Codes(Fan.SelectedIndex + 1))
        Assert.Equal(Trim(s_2_4.idxFanType), f.Controls.Find("Label" & Fan.Tag, True)(0).Text)
        Assert.Equal(DescrOfVERSIONS(1), Esec.SelectedItem)

        ' The reverse of the mapping above: if code 24 sits at array index 5, the combo entry is
        ' SelectedIndex 4.
        Fan.SelectedIndex = Array.IndexOf(Shown_FanTypes_Codes, 24S) - 1
        Assert.Equal(24S, inp(1).FanType)
        Assert.Equal(4S, inp(1).Esecuz)
        Assert.False(Esec.Enabled)
        Assert.Equal(NumberOfExternalPressures + 1, Lst(f, "idxExtPress").Items.Count)

        Lst(f, "idxResaMax").SelectedIndex = 1
        Dim Size = Lst(f, "idxResaMaxModel"), CoilOpt = Lst(f, "idxCoilOption")
        Size.SelectedIndex = 1
        Assert.Equal(-1S, inp(1).ResaMax)
        Assert.Equal(ModelSizes(2), inp(1).ResaMaxModel)
        Assert.Equal(ThisSizeModels(1), CoilOpt.Items(1))

        Lst(f, "idxNumOfCoils").SelectedIndex = 1
        Assert.Equal(2S, inp(1).NumOfCoils)
        Assert.Equal(4, Lst(f, "idxQualiFun").Items.Count)
        Assert.Equal(ThisSizeNumberOfModels + 1, CoilOpt.Items.Count)

        Lst(f, "idxQualiFun").SelectedIndex = 0
        Assert.Equal(1S, inp(1).QualiFun)
        Assert.False(Lst(f, "idxAirDat").Enabled)

        f.CmdNext.PerformClick()
        Assert.Equal(4S, Parm.PressedKey)
        Assert.True(f.IsDisposed)
        Assert.Equal(24S, inp(1).FanType)
    End Sub

    <Fact>
    Public Sub EmptyNameAndNoUnits_BackReturnsToStart()
        Dim f = Shown()
        ' Text is first set to a non-empty value so that setting "" is a real change and raises
        ' TextChanged. Assigning "" to a box that is already empty raises no event.
        f.Text1.Text = "A" : f.Text1.Text = ""
        f.Text2.Text = "0"
        Assert.Equal("", inp(1).Posiz)
        Assert.Equal("1) ", Lst(f, "idxPosizsList").Items(0))
        Assert.Equal(1S, inp(1).NumUnit)

        f.CmdBack.PerformClick()
        Assert.Equal(10S, Parm.PressedKey)
        Assert.True(f.IsDisposed)
    End Sub

    <Fact>
    Public Sub Exit_AsksAndEnds()
        Dim f = Shown()
        Dim Question As String = Nothing
        ' Cmd_EXIT blocks inside a modal question. A WinForms timer still ticks within that
        ' dialog's message loop, so its handler can answer from inside the click.
        Dim Answer As New Timer With {.Interval = 300}
        ' ANSWERS YES TO THE FORM'S CLOSING QUESTION.
        AddHandler Answer.Tick, Sub()
                                    For Each w As Form In Application.OpenForms
                                        Dim Yes = w.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.Text.Replace("&", "") = "Yes")
                                        ' The timer is stopped before clicking, so a later tick
                                        ' cannot press Yes on another form.
                                        If Yes IsNot Nothing Then Question = w.Text : Answer.Stop() : Yes.PerformClick() : Exit For
                                    Next
                                End Sub
        Answer.Start()
        f.Cmd_EXIT.PerformClick()
        ' Also stops the timer when no question appeared. In that case Question stays Nothing and
        ' the next assert fails.
        Answer.Stop()
        Assert.NotNull(Question)
        Assert.Equal(31111S, Parm.PressedKey)
        Assert.True(f.IsDisposed)
    End Sub
End Class
