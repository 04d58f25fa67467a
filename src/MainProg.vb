' Starts the program and drives its selection workflow as a numbered sequence of phases. Main
' copies settings into PUBLIC_DEFS, picks the language and archive folder, then loops. In each
' phase it shows a modal form or runs a calculation, and the form reports where to go next by
' setting PUBLIC_DEFS.Parm.PressedKey, often through SetReqNextStep. Parm.Fase holds the current
' phase and Parm.PrecPag the direction of travel, and both are shared with the forms. Option
' Compare Text makes the = comparisons of strings in this module, such as the folder and password
' checks, ignore case.
Option Compare Text

Module MainProg

    Dim SelectedUnit As Short
    Public App_Icon As Icon
    Public PROGRAM_VERSION_TO_PRINTER As String


    Sub Main()
        ' Both settings calls run before any setting is read below, so every value copied into
        ' PUBLIC_DEFS comes from the loaded settings.
        Call NotDLL.My_Settings.Load_Defaults()
        Call NotDLL.My_Settings.Load()

        PUBLIC_DEFS.ArchivRecordLength = 8000  'AUTOMATIC ARCHIVE RECORDS LENGTH
        PUBLIC_DEFS.EUROVENT_CERTIFIED = "(E) = Eurovent certified"
        PUBLIC_DEFS.Is_SERIES_UNDER_DEVELOPEMENT = False
        PUBLIC_DEFS.IsDLL_TEST = False
        PUBLIC_DEFS.ISDLL = False
        PUBLIC_DEFS.TOLERANCE_INDEX = NotDLL.My_Settings.TOLERANCE_INDEX
        PUBLIC_DEFS.TYPE2_EXCEL_EXPORT = NotDLL.My_Settings.TYPE2_EXCEL_EXPORT
        PUBLIC_DEFS.RATIO_EUR_CHF = NotDLL.My_Settings.RATIO_EUR_CHF2
        PUBLIC_DEFS.CURRENCY_CODE = NotDLL.My_Settings.CURRENCY_CODE
        ' The user branches below override the currency values and also write them back into
        ' My_Settings, so a later Save keeps the forced values. Here the code is forced to 1 and
        ' the ratio to 1.2.
        If IsUser("MILAZO") Then     'RATIO BETWEEN CURRENCY
            '----------------------------------------------------
            'AS 1.20 CHF = 1 E
            '----------------------------------------------------
            PUBLIC_DEFS.CURRENCY_CODE = 1
            PUBLIC_DEFS.RATIO_EUR_CHF = 1.2F
            NotDLL.My_Settings.CURRENCY_CODE = PUBLIC_DEFS.CURRENCY_CODE
            NotDLL.My_Settings.RATIO_EUR_CHF2 = PUBLIC_DEFS.RATIO_EUR_CHF
        End If
        If IsUser("SYROTOR") Then     'RATIO BETWEEN CURRENCY
            PUBLIC_DEFS.CURRENCY_CODE = 0
            NotDLL.My_Settings.CURRENCY_CODE = PUBLIC_DEFS.CURRENCY_CODE
        End If

        ' Only these two users get their own header and background colours. Every other user keeps
        ' whatever top_c1, top_c2, back_c1 and back_c2 already hold.
        If IsUser("GARRINIX") Then
            PUBLIC_NO_DLL.top_c1 = Color.FromArgb(29, 84, 177)
            PUBLIC_NO_DLL.top_c2 = Color.FromArgb(50, 146, 223)

            PUBLIC_NO_DLL.back_c1 = Color.FromArgb(15, 77, 136)
            PUBLIC_NO_DLL.back_c2 = Color.FromArgb(2, 87, 151)
        ElseIf IsUser("MTA") Then
            PUBLIC_NO_DLL.top_c1 = Color.SlateBlue
            PUBLIC_NO_DLL.top_c2 = Color.DarkSlateBlue
            PUBLIC_NO_DLL.back_c2 = Color.SlateBlue
            PUBLIC_NO_DLL.back_c1 = Color.DarkSlateBlue
        End If


        PUBLIC_DEFS.FirstTime4T = True
        PUBLIC_DEFS.FirstTime2T = True

        PUBLIC_DEFS.CalcGrid_LandScape = True

        PUBLIC_DEFS.Actual_Texts_Field = NotDLL.My_Settings.TextField

        '-------------------------------------------------
        'GIVE NAMES TO LANGUAGES, ARE MODIFIED TO DIFFERENCE REGULAR VERSIONS FROM E VERSIONS
        'EX FRANCAIS ES TRANSLATED TO FRANCAIS E
        '-------------------------------------------------
        Call GiveLangNames()

        '-------------------------------------------------
        ' WE PROVIDES TO SET PROPER LANGUAGE AS IT WAS SET LATEST (ON SELECTION)
        '-------------------------------------------------
        Dim i As Integer
        Dim NotFound As Boolean
        Dim Temp As String
        Dim Pos As Integer
        Dim fgf As Short
        Dim ijkji As Short
        i = 1
        NotFound = False
        ' Looks up the saved text field among the language names. A match sets the language index
        ' and its alternate field and code, and stops at the first hit.
        For i = 1 To PUBLIC_DEFS.NumOfLangNames
            If (PUBLIC_DEFS.Actual_Texts_Field = PUBLIC_DEFS.Texts_Field(i)) Then
                PUBLIC_DEFS.Lang = i
                PUBLIC_DEFS.ALT_Texts_Field = PUBLIC_DEFS.Texts_Field_ALT(i)
                PUBLIC_DEFS.Lang_Name_Code = PUBLIC_DEFS.LangNamesCode(i)
                NotFound = True
                Exit For
            End If
        Next
        ' If the saved field matches no language, the first language is used and written back to
        ' settings, so the next start finds a valid value.
        If Not NotFound Then
            PUBLIC_DEFS.Lang = 1
            PUBLIC_DEFS.Actual_Texts_Field = PUBLIC_DEFS.Texts_Field(1)
            PUBLIC_DEFS.ALT_Texts_Field = PUBLIC_DEFS.Texts_Field_ALT(1)
            PUBLIC_DEFS.Lang_Name_Code = PUBLIC_DEFS.LangNamesCode(1)
            NotDLL.My_Settings.TextField = PUBLIC_DEFS.Actual_Texts_Field
        End If

        Temp = "??"
        ' A command line such as "<LANG=xx" overrides the saved language. Pos + 6 skips the six
        ' characters of the tag and takes the two-letter code. If the tag is absent, Temp keeps
        ' "??" and the code is compared with that.
        Pos = InStr(Command(), "<LANG=", CompareMethod.Text)
        If Pos > 0 Then
            Temp = Mid(Command(), Pos + 6, 2)
        End If
        ' There is no Exit For here, so if several codes were equal to Temp the last one would
        ' win. The choice is also saved as the new default field.
        For i = 1 To PUBLIC_DEFS.NumOfLangNames
            If (PUBLIC_DEFS.LangNamesCode(i) = Temp) Then
                PUBLIC_DEFS.Lang = i
                PUBLIC_DEFS.Actual_Texts_Field = PUBLIC_DEFS.Texts_Field(i)
                PUBLIC_DEFS.ALT_Texts_Field = PUBLIC_DEFS.Texts_Field_ALT(i)
                PUBLIC_DEFS.Lang_Name_Code = PUBLIC_DEFS.LangNamesCode(i)
                NotDLL.My_Settings.TextField = PUBLIC_DEFS.Actual_Texts_Field
            End If
        Next
        ' "NOT_TESTED" is the marker that Word_VerifyVersion checks, so that Word is probed only
        ' on the first call of the run.
        PUBLIC_DEFS.ExcelUnavailableMsg = "NOT_TESTED"
        PUBLIC_DEFS.WordUnavailableMsg = "NOT_TESTED"

        '=========================================================
        '06_08_2013 CHECKING POSSIBLE INITIAL ERROR OF COMPUTER PROG. FOLDER
        'THIS IS NECESSARY TO VERIFY CHECK ERROR ABOUT NO WRITING ON DISK PROGRAMS
        If NotDLL.My_Settings.PercorsoArchiviazioneProgetti = Nothing Then

            'DEFAULT AT PROGRAM STARTING
            If IsUser("JALRAREL") Then
                If PUBLIC_DEFS.PROG_USER2 = "DRAVIRIA" Then     'DRAVIRIA SUPPLIES PARAM TO LOAD ANOTHER FOLDER
                    NotDLL.My_Settings.PercorsoArchiviazioneProgetti = "c:\software_fc\DRAVIRIA"
                Else
                    NotDLL.My_Settings.PercorsoArchiviazioneProgetti = "c:\software_fc\jalrarel"
                End If
            Else
                NotDLL.My_Settings.PercorsoArchiviazioneProgetti = "c:\software_fc\garrerel"
            End If
            NotDLL.My_Settings.Save()
        End If

        ' AN JALRAREL INSTALL STILL POINTING AT A GARREREL FOLDER IS MOVED TO ITS OWN BRAND FOLDER.
        ' TEMP KEEPS THE OLD PATH, SO THE TEST BELOW LOOKS AT THE PATH AS IT WAS BEFORE THIS MOVE.
        If IsUser("JALRAREL") Then
            Temp = NotDLL.My_Settings.PercorsoArchiviazioneProgetti
            ' InStr returns a position, and any non-zero position counts as True, so this branch
            ' runs whenever the old path contains the text anywhere.
            If InStr(LCase(Temp), "garrerel", CompareMethod.Text) Then
                If PUBLIC_DEFS.PROG_USER2 = "DRAVIRIA" Then     'DRAVIRIA SUPPLIES PARAM TO LOAD ANOTHER FOLDER
                    NotDLL.My_Settings.PercorsoArchiviazioneProgetti = "c:\software_fc\DRAVIRIA"
                Else
                    NotDLL.My_Settings.PercorsoArchiviazioneProgetti = "c:\software_fc\jalrarel"
                End If
                NotDLL.My_Settings.Save()

            End If
            ' This branch runs even when the garrerel move above was skipped. Save is called here
            ' whether or not the path changed.
            If PUBLIC_DEFS.PROG_USER2 = "DRAVIRIA" Then     'DRAVIRIA SUPPLIES PARAM TO LOAD ANOTHER FOLDER
                If InStr(LCase(Temp), "jalrarel", CompareMethod.Text) Then
                    NotDLL.My_Settings.PercorsoArchiviazioneProgetti = "c:\software_fc\DRAVIRIA"
                End If
                NotDLL.My_Settings.Save()

            End If

        End If


        PUBLIC_DEFS.User_Internal = False

        ' An internal user is one whose stored user code equals Pass_Word. Because of Option
        ' Compare Text, the two are compared without regard to case.
        If NotDLL.My_Settings.CodiceUtente = PUBLIC_DEFS.Pass_Word Then
            PUBLIC_DEFS.User_Internal = True
        End If

        If IsUser("MELREMEX") Then
            ' String.CompareTo does not follow Option Compare Text. It is a culture-aware
            ' comparison that is case-sensitive, so only the exact string "TR" sets the flag.
            If NotDLL.My_Settings.CodiceUtente.CompareTo("TR") = 0 Then

                PUBLIC_DEFS.User_Internal_MELREMEX = True
            Else
                PUBLIC_DEFS.User_Internal_MELREMEX = False
            End If

        End If
        PUBLIC_DEFS.IsNewPosRequested = False
        FCS_GARREREL.Visible = False
        PUBLIC_DEFS.InOff.Agente = NotDLL.My_Settings.AgenziaGarrerel
        Call InitializeProgramData()
        ' ijkji is the exclusive upper bound on Fase. With 66, stepping forward from 65 gives 66,
        ' which fails the range test and wraps to 1, so the phases 75, 77, 85 and 90 are never
        ' reached by stepping.
        ijkji = 111
        If IsUser("TALTAVIO ZENROBEX WELNOTIA SYTANIX MTA ZENVORO CYBETEC") Then
            ijkji = 66
        End If
        If PUBLIC_DEFS.ATLAS_PROGRAM_VERSION Then
            ijkji = 66
        End If
        '--------------------------------------------
        While True
            ' PressedKey -1110 or 31111 ends Main and with it the program. SetReqNextStep index 4
            ' produces 31111.
            If PUBLIC_DEFS.Parm.PressedKey = -1110 Then
                Return
            End If
            If PUBLIC_DEFS.Parm.PressedKey = 31111 Then
                Return
            End If
            ' The outer loop turns the key left by the last form into a new position. -10 sets
            ' Fase to 0, so the next step reaches 1 (START). -11 sets 7, so the next step reaches
            ' 8. 10 makes PrecPag -1 and steps backward. Any other key, such as 4, steps forward
            ' from the current Fase.
            PUBLIC_DEFS.Parm.PrecPag = 0
            If PUBLIC_DEFS.Parm.PressedKey = -10 Then
                PUBLIC_DEFS.Parm.Fase = 0
            ElseIf PUBLIC_DEFS.Parm.PressedKey = -11 Then
                PUBLIC_DEFS.Parm.Fase = 7
            ElseIf PUBLIC_DEFS.Parm.PressedKey = 10 Then

                '  THIS MEANS WE CAME BACK FROM SOME FORM WHERE WE WANT TO CALC THE CORECT DIMENSION
                PUBLIC_DEFS.Parm.PrecPag = -1

                ' When going back from phase 1, Fase is set to 0, which decrements to -1 and fails
                ' the range test. The workflow then restarts at 1 moving forward.
                If PUBLIC_DEFS.Parm.Fase = 1 Then
                    PUBLIC_DEFS.Parm.Fase = 0
                End If
            End If


            While True
                ' Each pass moves Fase one step in the current direction. A phase with no case
                ' below sets fgf to 0, so the loop keeps moving until it reaches a handled phase.
                ' For example, going back from 64 passes through 63, 62 and 61 and stops at 60.
                If PUBLIC_DEFS.Parm.PrecPag <> 0 Then
                    PUBLIC_DEFS.Parm.Fase = PUBLIC_DEFS.Parm.Fase - 1
                Else
                    PUBLIC_DEFS.Parm.Fase = PUBLIC_DEFS.Parm.Fase + 1
                End If
                If PUBLIC_DEFS.Parm.Fase < 1 Or PUBLIC_DEFS.Parm.Fase >= ijkji Then
                    PUBLIC_DEFS.Parm.Fase = 1

                    PUBLIC_DEFS.Parm.PrecPag = 0
                End If
                ' A form that closes without setting PressedKey leaves 99 here, and the inner loop
                ' then simply steps on in the same direction.
                PUBLIC_DEFS.Parm.PressedKey = 99 'DEFAULT, STA PER USCIRE SE SI CLICKA SU EXIT
                fgf = -1
                If PUBLIC_DEFS.Parm.Fase = 1 Then
                    Dim oStart As New START
                    oStart.ShowDialog()
                    oStart.Dispose()
                    oStart = Nothing
                ElseIf PUBLIC_DEFS.Parm.Fase = 8 Then
                    Dim oSwitchSysUnitSystem As New AskMobil
                    oSwitchSysUnitSystem.ShowDialog()
                    oSwitchSysUnitSystem.Dispose()
                    oSwitchSysUnitSystem = Nothing
                    PUBLIC_DEFS.At_prog_start = False
                    PUBLIC_NO_DLL.SelectedOpt = 2
                    ' Carries the speed of the current position, inp(ActualPos), into
                    ' Selected_Speed_Range after the unit-system form closes.
                    Selected_Speed_Range = PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).speed
                ElseIf PUBLIC_DEFS.Parm.Fase = 60 Then
                    ' When AccesoriesSelection is set, phases 60, 64, 65 and 77 do nothing.
                    ' PressedKey stays 99 and the loop steps past them.
                    If PUBLIC_DEFS.AccesoriesSelection = True Then
                    Else
                        AskOperData2.ShowDialog()
                        ' Unless RevisioCalc is set, Scelto of the current position is reset to -1
                        ' each time this form closes.
                        If Not PUBLIC_DEFS.RevisioCalc Then
                            PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).Scelto = -1
                        End If
                    End If
                ElseIf PUBLIC_DEFS.Parm.Fase = 64 Then
                    If PUBLIC_DEFS.AccesoriesSelection = True Then
                    Else
                        ' PrecPag holds only 0 or -1, and Not is bitwise on a Short. Not 0 is -1,
                        ' which is True, and Not -1 is 0, which is False, so the calculation runs
                        ' only when moving forward into phase 64.
                        If Not PUBLIC_DEFS.Parm.PrecPag Then
                            Call ExeCalc()
                            ' A selection error message sets PressedKey to 10. The outer loop then
                            ' steps backward, through the unhandled phases, to the input form at
                            ' phase 60.
                            If Not (PUBLIC_DEFS.FANCOIL_SELECTION_ERROR_MESSAGE = "") Then
                                PUBLIC_DEFS.Parm.PressedKey = 10
                            Else
                                ' A ResaMax of -3 on the current position triggers a second
                                ' calculation through calc_with_corrected_ext_press.
                                If (PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).ResaMax = -3) Then
                                    Call calc_with_corrected_ext_press()
                                End If
                            End If

                        End If
                    End If
                ElseIf PUBLIC_DEFS.Parm.Fase = 65 Then

                    If PUBLIC_DEFS.AccesoriesSelection = True Then
                    Else
                        CalcGrid.ShowDialog()
                    End If
                ElseIf PUBLIC_DEFS.Parm.Fase = 75 Then
                    Call ASKACSORIES()
                ElseIf PUBLIC_DEFS.Parm.Fase = 77 Then
                    If PUBLIC_DEFS.AccesoriesSelection = True Then
                    Else
                        Call ASK_MORE_GRID()
                    End If
                ElseIf PUBLIC_DEFS.Parm.Fase = 85 Then
                    Selected_Speed_Range = PUBLIC_DEFS.inp(PUBLIC_DEFS.ActualPos).speed
                    AskOffData.ShowDialog()

                ElseIf PUBLIC_DEFS.Parm.Fase = 90 Then
                    OfferShow.ShowDialog()
                Else  'DEFAULT, TI CONDUCE PER SEMPLICITÀ ALLA FORM START
                    fgf = 0
                End If
                If PUBLIC_DEFS.Parm.PressedKey = 99 Then 'STA PER USCIRE SE SI CLICKA SU EXIT nella prima form
                    fgf = 0
                End If
                ' The inner loop is left only when a handled phase changed PressedKey from 99. The
                ' outer loop then interprets that key.
                If fgf <> 0 Then
                    Exit While
                End If
            End While
        End While


    End Sub

    ''' <summary>
    ''' Probes Word through late-bound COM. On success oWord is left running and hidden for the
    ''' caller, and WordUnavailableMsg is "". On failure, or below version 12, Word is quit, oWord
    ''' is Nothing and the message is set. Calls after the first return at once and leave oWord
    ''' untouched.
    ''' </summary>
    Public Sub Word_VerifyVersion(ByRef oWord As Object)
        Dim WordVersion As Integer
        If PUBLIC_DEFS.WordUnavailableMsg <> "NOT_TESTED" Then
            Exit Sub
        End If
        PUBLIC_DEFS.WordUnavailableMsg = ""
        Try
            oWord = CreateObject("Word.Application")
            Application.DoEvents()

            oWord.Visible = False

            ' Val reads the leading number of the version string, so "12.0" gives 12.
            WordVersion = Val(oWord.Version)

        Catch ex As Exception
            'Not Found 
            If (Not IsNothing(oWord)) Then
                oWord.Application.Quit(0)
                Application.DoEvents()

                oWord = Nothing
            End If
            PUBLIC_DEFS.WordUnavailableMsg = "Program requires office word version 12 (2007) for this feature"

        End Try

        If (Not IsNothing(oWord)) Then
            If WordVersion < 12 Then
                PUBLIC_DEFS.WordUnavailableMsg = "Program requires office word version 12 (2007) for this feature"
                oWord.Application.Quit(0)
                oWord = Nothing
            End If

        End If

    End Sub
    ''' <summary>
    ''' For one user this phase shows nothing, and PressedKey stays 99, so the main loop steps past
    ''' it.
    ''' </summary>
    Private Sub ASK_MORE_GRID()
        If IsUser("GARRINIX") Then
            Exit Sub
        Else
            AskMoreGrid.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' The branches are tested in order and the first match wins, so the user checks take
    ''' precedence over the series tests such as IS_CRSL. The Using blocks dispose each grid form
    ''' after its dialog closes.
    ''' </summary>
    Private Sub ASKACSORIES()
        If IsUser("QUAVEVEL") Then
            'VUOLE SELEZIONE IMMEDIATAMENTE LE 4 OPZIONI DI DEFAULT
            Initialize_AccSelected()

        ElseIf IsUser("GARRINIX") Then
            Call Initialize_AccSelected()
            If IS_NEW_ACC() Then
                Call OPENXML_FillData_NEW()
            Else
                Call AccessoriesFillData()
            End If

        ElseIf IsUser("MELREMEX") Then
            Using accgridtrane1 As New AccGrid_MELREMEX

                accgridtrane1.ShowDialog()
            End Using
        ElseIf IsUser("JALRAREL") Then

            Using accgridyork1 As New AccGrid_JALRAREL
                accgridyork1.ShowDialog()
            End Using
        ElseIf (IS_SK() Or IS_SKECM()) And IsUser("FAIR") Then
            Using oAccessoriesCRSL As New AccGrid_NEW()
                oAccessoriesCRSL.ShowDialog()
            End Using
        ElseIf IS_CRSL() Or IS_CRSL_ECM() Or IS_MTL_ECM() Then
            Using oAccessoriesCRSL As New AccGrid_NEW()
                oAccessoriesCRSL.ShowDialog()
            End Using
        ElseIf IS_CFR() Or IS_CFF_ECM() Or IS_SKJECM() Then
            Using oAccessoriesCFR As New AccGrid_NEW()
                oAccessoriesCFR.ShowDialog()
            End Using
        Else
            AccGrid.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Closes the first open form up to four times, with DoEvents between each close so that the
    ''' closing is processed. It then calls Application.Exit and ends the process with exit code 1.
    ''' Any exception still leads to Application.Exit and Environment.Exit(1).
    ''' </summary>
    Public Sub ExitProg()
        Try

            System.GC.Collect()
            My.Application.DoEvents()

            If My.Application.OpenForms.Count > 0 Then
                My.Application.OpenForms.Item(0).Close()
            End If
            My.Application.DoEvents()
            If My.Application.OpenForms.Count > 0 Then
                My.Application.OpenForms.Item(0).Close()
            End If
            My.Application.DoEvents()
            If My.Application.OpenForms.Count > 0 Then
                My.Application.OpenForms.Item(0).Close()
            End If
            My.Application.DoEvents()
            If My.Application.OpenForms.Count > 0 Then
                My.Application.OpenForms.Item(0).Close()
            End If
            My.Application.DoEvents()
            Application.Exit()
            My.Application.DoEvents()
            Environment.Exit(1)
            My.Application.DoEvents()


        Catch ex As Exception
            Dim sMessage As String

            sMessage = ex.ToString
            Application.Exit()
            Environment.Exit(1)
        End Try
    End Sub


    ''' <summary>
    ''' Records the next workflow step for Main and closes the calling form. Index 1 gives key 4, a
    ''' forward step. Index 2 gives 10, a backward step. Index 3 gives -10, a restart at phase 1.
    ''' Index 4 gives 31111, which ends Main. Any other index changes nothing and leaves the form
    ''' open.
    ''' </summary>
    Public Sub SetReqNextStep(ByRef Index As Short, ByRef theform As System.Windows.Forms.Form)
        If Index = 1 Then
            '  SOLO PER RITORNARE A REGOLARE CALCOLO, PRECEDENTEMENTE ALTERATO DA AUMENTO FORZATO TEMPERATURA DI USCITA
            PUBLIC_DEFS.Parm.PressedKey = 4
            theform.Close()

        ElseIf Index = 2 Then
            PUBLIC_DEFS.Parm.PressedKey = 10
            theform.Close()
        ElseIf Index = 3 Then
            '   THIS DOES NOTHING POSSIBLY BEGAN ANOTHER SELECTION CYCLE
            '  USCITA CONTINUA DA CALCGRID SOLITA VISTA (PER CC) STATIC OR INCORPORATED UTA VERSIONS
            PUBLIC_DEFS.Parm.PressedKey = -10
            theform.Close()
        ElseIf Index = 4 Then
            '  USCITA CONTINUA DA CALCGRID SOLITA VISTA (PER CC) STATIC OR INCORPORATED UTA VERSIONS
            PUBLIC_DEFS.Parm.PressedKey = 31111
            theform.Close()
        End If
    End Sub

End Module
