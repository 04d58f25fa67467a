<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Loads the program's data once per test run, as FCS_GARREREL and MainProg.Main do before the
''' first screen: the brand, the settings' defaults, the language (English) and
''' InitializeProgramData (the workbook and every table); then, before every test, the default unit.
''' </summary>
Public Module ProgramData
    Private Loaded As Boolean

    Public Sub Load()
        If Not Loaded Then LoadOnce()
        ' EVERY TEST STARTS FROM THE PROGRAM'S DEFAULT UNIT AT POSITION 1, AS THE START LEAVES IT.
        ActualPos = 1
        InOff.NumOfPositions = 1
        ReadTable()
        Set_Default_Input()
        Initialize_AccSelected()
        Parm.PressedKey = 99
        FANCOIL_SELECTION_ERROR_CODE = 0
        FANCOIL_SELECTION_ERROR_MESSAGE = ""
    End Sub

    Private Sub LoadOnce()
        PROG_USER = "GARREREL"
        ' THE EUROVENT FOOTER AS FCS_GARREREL_LOAD AND MAINPROG.MAIN SET IT (BOTH RUN THE WHOLE PROGRAM).
        EUROVENT_CERTIFIED = "(E) = Eurovent certified"
        ProgramVersionEUROVENT = "GARREREL FCS 2.90"
        Certif_Message_EUROVENT = "Check ongoing validity of certificate:"
        Certif_Link_EUROVENT = "www.eurovent-certification.com"
        NotDLL.My_Settings.Load_Defaults()
        ArchivRecordLength = 8000
        TOLERANCE_INDEX = NotDLL.My_Settings.TOLERANCE_INDEX
        CalcGrid_LandScape = True
        GiveLangNames()
        UseLanguage("EN")
        InitializeProgramData()
        Loaded = True
    End Sub

    ''' <summary>
    ''' Selects a language by its code as MainProg's <LANG= switch does.
    ''' </summary>
    Public Sub UseLanguage(ByVal Code As String)
        For i As Short = 1 To NumOfLangNames
            If LangNamesCode(i) = Code Then
                Lang = i
                Actual_Texts_Field = Texts_Field(i)
                ALT_Texts_Field = Texts_Field_ALT(i)
                Lang_Name_Code = Code
            End If
        Next
    End Sub

    ''' <summary>
    ''' Acts on the next form of type T that the program opens (e.g. inside a ShowDialog that the
    ''' test then calls): a timer on the test's thread waits for it, then runs the action once.
    ''' </summary>
    Public Sub WhenShown(Of T As Form)(ByVal Act As Action(Of T))
        Dim Tmr As New Timer With {.Interval = 50}
        AddHandler Tmr.Tick, Sub()
                                 Dim F = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                 If F Is Nothing OrElse Not F.Visible Then Return
                                 Tmr.Dispose()
                                 Act(F)
                             End Sub
        Tmr.Start()
    End Sub
End Module
