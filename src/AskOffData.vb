''' <summary>
''' PHASE 85: THE OFFER DATA THAT THE OFFER PRINTS (CUSTOMER, AGENT, JOB, OFFER NUMBER, DATE, DISCOUNT) AND
''' WHAT IT PRINTS. NEXT KEEPS THEM AND GIVES 4 (FORWARD, ALSO AFTER A BACK); BACK GIVES 10.
''' </summary>
Partial Class AskOffData
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub AskOffData_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim i As Integer
        SetFormIcon(Me)
        ' FRAME 101: TITLE, THE SIX FIELD LABELS, THE SEVEN PRINT CHOICES, BACK, NEXT.
        FrameParm(101)
        LblTitle.Text = FramLin()
        For i = 0 To 5
            Lbl(i).Text = FramLin()
        Next
        For i = 0 To 6
            Chk(i).Text = FramLin()
        Next
        CmdBack.Text = FramLin()
        CmdNext.Text = FramLin()
        With InOff
            Txt(0).Text = .Customer : Txt(1).Text = .Agente : Txt(2).Text = .Job
            Txt(3).Text = .NumOff : Txt(4).Text = .Dat : Txt(5).Text = .ScontoInp
            Chk(0).Checked = .StampoIntestaz <> 0 : Chk(1).Checked = .StampoPrezGross <> 0 : Chk(2).Checked = .StampoPrezNet <> 0
            Chk(3).Checked = .PrintDatiTec <> 0 : Chk(4).Checked = .StampoDescr <> 0 : Chk(5).Checked = .StampoCondiz <> 0
            Chk(6).Checked = .StampoDISE <> 0
        End With
    End Sub

    Private Sub AskOffData_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MyBase.Paint
        BackGradient(e, ClientSize.Height, ClientSize.Width)
    End Sub

    ' THE FLAGS ARE -1 WHEN SET, AS SET_DEFAULT_INPUT SETS THEM; SCONTO IS THE NET FACTOR OF THE DISCOUNT.
    Private Sub CmdNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdNext.Click
        With InOff
            .Customer = Txt(0).Text : .Agente = Txt(1).Text : .Job = Txt(2).Text
            .NumOff = Txt(3).Text : .Dat = Txt(4).Text : .ScontoInp = Txt(5).Text
            .StampoIntestaz = Chk(0).Checked : .StampoPrezGross = Chk(1).Checked : .StampoPrezNet = Chk(2).Checked
            .PrintDatiTec = Chk(3).Checked : .StampoDescr = Chk(4).Checked : .StampoCondiz = Chk(5).Checked
            .StampoDISE = Chk(6).Checked
        End With
        Sconto = 1 - Val(InOff.ScontoInp) / 100
        SetReqNextStep(1, Me)
    End Sub

    Private Sub CmdBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdBack.Click
        SetReqNextStep(2, Me)
    End Sub
End Class
