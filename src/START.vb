''' <summary>
''' PHASE 1: THE FIRST SCREEN. A NEW SELECTION GIVES 4 (FORWARD, ALSO AFTER A BACK), SO MAINPROG GOES ON TO THE
''' UNIT INPUT; AN OPENED PROJECT GIVES -11 (STRAIGHT TO ASKMOBIL WITH THE PROJECT'S POSITIONS);
''' EXIT GIVES -1110. THE LANGUAGE PICKER RELOADS THE TEXTS IN THE CHOSEN LANGUAGE.
''' </summary>
Partial Class START
    Inherits System.Windows.Forms.Form

    Private Sub START_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        SetFormIcon(Me)
        ReadTexts()
    End Sub

    ''' <summary>
    ''' FRAME 98: TITLE, NEW SELECTION, OPEN PROJECT, LANGUAGE, EXIT.
    ''' </summary>
    Private Sub ReadTexts()
        FrameParm(98)
        LblTitle.Text = FramLin()
        CmdNew.Text = FramLin()
        CmdOpen.Text = FramLin()
        CmdLang.Text = FramLin()
        Cmd_EXIT.Text = FramLin()
    End Sub

    Private Sub START_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MyBase.Paint
        BackGradient(e, ClientSize.Height, ClientSize.Width)
    End Sub

    Private Sub PicTop_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles PicTop.Paint
        TopGradient(e, PicTop.Height, PicTop.Width, True)
    End Sub

    Private Sub CmdNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdNew.Click
        SetReqNextStep(1, Me)
    End Sub

    Private Sub CmdOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdOpen.Click
        Using Dlg As New OpenFileDialog
            ReadCalcData(Dlg)
        End Using
        ' READCALCDATA SETS 10 WHEN THE USER CANCELS OR THE FILE CANNOT BE READ: START STAYS OPEN.
        If Parm.PressedKey = 10 Then
            Parm.PressedKey = 99
            Exit Sub
        End If
        Parm.PressedKey = -11
        Close()
    End Sub

    Private Sub CmdLang_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdLang.Click
        Using Picker As New What_Lang
            Picker.ShowDialog()
        End Using
        ' THE CHOICE IS STORED AS THE COMMAND LINE'S <LANG= IS (MAINPROG.MAIN), AND THE TEXTS ARE
        ' READ AGAIN IN THE NEW LANGUAGE.
        NotDLL.My_Settings.TextField = Actual_Texts_Field
        CreateLangFile()
        OpenFrames()
        ReadAccessoryTable()
        ReadTexts()
    End Sub

    Private Sub Cmd_EXIT_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cmd_EXIT.Click
        Parm.PressedKey = -1110
        Close()
    End Sub
End Class
