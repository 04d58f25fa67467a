''' <summary>
''' The start: the first screen with the workbook's texts, its buttons' keys for
''' MainProg, the language picker and the settings that keep the choice for the next start.
''' </summary>
Public Class StartTests
    ''' <summary>
    ''' xUnit builds a new instance for every test, so the program data is reloaded before each one.
    ''' </summary>
    Public Sub New()
        ProgramData.Load()
    End Sub

    <Fact>
    Public Sub StartShowsWorkbookTextsAndSetsMainProgsKeys()
        Using F As New START
            F.Show()
            Assert.Equal("New selection", F.CmdNew.Text)
            ' Clicking CmdNew hides the form and leaves key 4 in Parm.PressedKey. The second form
            ' checks that Cmd_EXIT leaves -1110.
            F.CmdNew.PerformClick()
            Assert.False(F.Visible)
            Assert.Equal(4, CInt(Parm.PressedKey))
        End Using
        Using F As New START
            F.Show()
            F.Cmd_EXIT.PerformClick()
            Assert.Equal(-1110, CInt(Parm.PressedKey))
        End Using
    End Sub

    <Fact>
    Public Sub LanguagePickerSwitchesTextsAndStoresTheChoice()
        Try
            Using F As New START
                F.Show()
                ' EVERY LANGUAGE OF THE PICKER GIVES CAPTIONS (THOSE WITHOUT A TRANSLATION READ ENGLISH).
                For i = 1 To NumOfLangNames
                    Dim Name = LangNamesShown(i)
                    ' The picker handler is registered before CmdLang is clicked, so the list
                    ' choice and the Cmd11 click happen once the picker appears.
                    ProgramData.WhenShown(Of What_Lang)(Sub(Picker)
                                                            Assert.Equal(NumOfLangNames, Picker.Lst.Items.Count)
                                                            Picker.Lst.SelectedItem = Name
                                                            Picker.Cmd11.PerformClick()
                                                        End Sub)
                    F.CmdLang.PerformClick()
                    ' The stored TextField must equal the text column that Texts_Field gives for
                    ' picker index i.
                    Assert.Equal(CInt(Texts_Field(i)), CInt(NotDLL.My_Settings.TextField))
                    Assert.All({F.LblTitle, F.CmdNew, F.CmdOpen, F.CmdLang, F.Cmd_EXIT}, Sub(c) Assert.NotEqual("", c.Text))
                    ' Only Italian is checked against real strings: a caption and an accessory
                    ' description.
                    If Name = "Italian" Then
                        Assert.Equal("Nuova selezione", F.CmdNew.Text)
                        Assert.Contains("Kit valvola 2 vie con attuatore termoelettrico, 2 tubi", AccLins.Select(Function(a) a.DESCR))
                    End If
                Next
            End Using
        Finally
            ' Restores English and rebuilds the language file, frames and accessory table. Later
            ' tests then read English, whichever language the loop ended or failed on.
            ProgramData.UseLanguage("EN")
            CreateLangFile()
            OpenFrames()
            ReadAccessoryTable()
        End Try
    End Sub

    <Fact>
    Public Sub SettingsSavedInOneRunAreReadInTheNext()
        ' Save writes the user's real config file, so the storage path is kept here and written
        ' back at the end.
        Dim Kept = NotDLL.My_Settings.PercorsoArchiviazioneProgetti
        NotDLL.My_Settings.TextField = 2
        NotDLL.My_Settings.PercorsoArchiviazioneProgetti = "/tmp/garrerel-projects"
        NotDLL.My_Settings.Save()
        ' Load_Defaults before Load makes the asserted values come from the file rather than from
        ' memory.
        NotDLL.My_Settings.Load_Defaults()
        NotDLL.My_Settings.Load()
        Assert.Equal(2, CInt(NotDLL.My_Settings.TextField))
        Assert.Equal("/tmp/garrerel-projects", NotDLL.My_Settings.PercorsoArchiviazioneProgetti)
        ' A number edited by hand into text that does not convert reads as 1, and the settings
        ' after it still load.
        NotDLL.My_Settings.CURRENCY_CODE = 1
        NotDLL.My_Settings.Save()
        Dim Config = FileIO.SpecialDirectories.CurrentUserApplicationData & "/PELNEDOR.exe/CONFIG.XML"
        ' Turns the saved TextField value 2 into the text "two". ${1} keeps the name and value
        ' tags before it.
        IO.File.WriteAllText(Config, Text.RegularExpressions.Regex.Replace(IO.File.ReadAllText(Config), "(<name>TextField</name>\s*<value>)2<", "${1}two<"))
        NotDLL.My_Settings.Load_Defaults()
        NotDLL.My_Settings.Load()
        Assert.Equal(1, CInt(NotDLL.My_Settings.TextField))
        Assert.Equal(1, NotDLL.My_Settings.CURRENCY_CODE)
        ' Writes fixed values and the kept path back, so the test's values do not stay in the
        ' config file.
        NotDLL.My_Settings.CURRENCY_CODE = 0
        NotDLL.My_Settings.TextField = 1
        NotDLL.My_Settings.PercorsoArchiviazioneProgetti = Kept
        NotDLL.My_Settings.Save()
    End Sub
End Class
