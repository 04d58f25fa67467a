''' <summary>
''' PHASE 77: AFTER A UNIT IS DONE, ANOTHER POSITION OR ON TO THE OFFER. A NEW POSITION STARTS AS A COPY OF
''' THE LAST ONE AND GOES BACK TO THE UNIT INPUT (PRESSEDKEY -11), WHICH THEN SETS ITS ACCESSORY PIECES
''' (ISNEWPOSREQUESTED). THE OFFER GIVES 4 (FORWARD, ALSO AFTER A BACK); BACK GIVES 10.
''' </summary>
Partial Class AskMoreGrid
    Inherits System.Windows.Forms.Form

    Private Sub AskMoreGrid_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        SetFormIcon(Me)
        ' FRAME 100: TITLE, NEW POSITION, OFFER, BACK, POSITIONS IN THE OFFER.
        FrameParm(100)
        LblTitle.Text = FramLin()
        CmdNewPos.Text = FramLin()
        CmdOffer.Text = FramLin()
        CmdBack.Text = FramLin()
        LblPositions.Text = FramLin() & " " & InOff.NumOfPositions
    End Sub

    Private Sub AskMoreGrid_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MyBase.Paint
        BackGradient(e, ClientSize.Height, ClientSize.Width)
    End Sub

    Private Sub CmdNewPos_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdNewPos.Click
        InOff.NumOfPositions += 1S
        inp(InOff.NumOfPositions) = inp(InOff.NumOfPositions - 1)
        ActualPos = InOff.NumOfPositions
        IsNewPosRequested = True
        Parm.PressedKey = -11
        Close()
    End Sub

    Private Sub CmdOffer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdOffer.Click
        SetReqNextStep(1, Me)
    End Sub

    Private Sub CmdBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdBack.Click
        SetReqNextStep(2, Me)
    End Sub
End Class
