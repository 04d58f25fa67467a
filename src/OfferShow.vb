''' <summary>
''' PHASE 90: THE OFFER ON SCREEN (FAITESTOSTAMPA INTO RICH_TEXT) AND ITS OUTPUTS: PDF, DOCX, WORD (SHOWN OR
''' PRINTED), THE PRICE SHEET AS XLSX OR IN EXCEL, AND SAVING THE PROJECT. BACK GIVES 10, EXIT -1110.
''' </summary>
Partial Class OfferShow
    Inherits System.Windows.Forms.Form

    Private Sub OfferShow_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        SetFormIcon(Me)
        ' FRAME 102: TITLE, PDF, DOCX, WORD, PRINT, XLSX, EXCEL, SAVE PROJECT, BACK, EXIT.
        FrameParm(102)
        Text = Text & " - " & FramLin()
        For Each b As Button In {CmdPDF, CmdDOCX, CmdWord, CmdPrint, CmdXLSX, CmdExcel, CmdSave, CmdBack, Cmd_EXIT}
            b.Text = FramLin()
        Next
        Rich_Text.Clear()
        FaiTestoStampa(vbvar.OUT_TYPE.rtf_BOX)
        Rich_Text.SelectionStart = 0
    End Sub

    Private Sub OfferShow_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MyBase.Paint
        BackGradient(e, ClientSize.Height, ClientSize.Width)
    End Sub

    Private Sub CmdPDF_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdPDF.Click
        PDF2_START()
        FaiTestoStampa(vbvar.OUT_TYPE.PDF2)
    End Sub

    Private Sub CmdDOCX_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdDOCX.Click
        FaiTestoStampa(vbvar.OUT_TYPE.DOCX)
    End Sub

    Private Sub CmdWord_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdWord.Click
        FaiTestoStampa(vbvar.OUT_TYPE.MS_WORD_VISIB)
    End Sub

    Private Sub CmdPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdPrint.Click
        FaiTestoStampa(vbvar.OUT_TYPE.MS_WORD_INVISIB)
    End Sub

    Private Sub CmdXLSX_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdXLSX.Click
        XLSX_EXPORT()
    End Sub

    Private Sub CmdExcel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdExcel.Click
        XLS_EXPORT()
    End Sub

    Private Sub CmdSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdSave.Click
        Using Dlg As New SaveFileDialog
            WriteCalcData(Dlg)
        End Using
        Parm.PressedKey = 99
    End Sub

    Private Sub CmdBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdBack.Click
        SetReqNextStep(2, Me)
    End Sub

    Private Sub Cmd_EXIT_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cmd_EXIT.Click
        Parm.PressedKey = -1110
        Close()
    End Sub
End Class
