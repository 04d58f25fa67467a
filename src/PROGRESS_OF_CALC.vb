''' <summary>
''' THE PROGRESS WINDOW OF THE SELECTION (NOTDLL LOAD/UPDATE/UNLOAD_PROGRESS_OF_CALC). THE INTERRUPT
''' BUTTON, SHOWN WHEN SHOWBUTTONS IS SET, RAISES INTERPTREQ, WHICH UPDATE_PROGRESS_OF_CALC READS.
''' </summary>
Public Class PROGRESS_OF_CALC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ONLY THE INTERRUPT CLICK SETS THIS FLAG AND NOTHING IN THIS CLASS CLEARS IT, SO ONE CLICK
    ''' STAYS RAISED WHILE THE FORM LIVES.
    ''' </summary>
    Public InterptReq As Boolean
    Public WithEvents LabelNumCalcs As New Label
    Public WithEvents CmdInterrupt As New Button

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedDialog
        ' WITHOUT THE CONTROL BOX THE TITLE BAR OFFERS NO CLOSE BUTTON.
        ControlBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(360, 110)
        LabelNumCalcs.SetBounds(10, 15, 340, 30)
        LabelNumCalcs.TextAlign = ContentAlignment.MiddleCenter
        ' CENTRED IN THE 360 PX CLIENT: (360 - 140) / 2 = 110.
        CmdInterrupt.SetBounds(110, 60, 140, 32)
        Controls.Add(LabelNumCalcs)
        Controls.Add(CmdInterrupt)
    End Sub

    Public Property ShowButtons() As Boolean
        Get
            ' THE BUTTON'S VISIBILITY IS THE ONLY STATE OF SHOWBUTTONS.
            Return CmdInterrupt.Visible
        End Get
        Set(ByVal value As Boolean)
            CmdInterrupt.Visible = value
        End Set
    End Property

    Private Sub PROGRESS_OF_CALC_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' FRAME 103: TITLE, INTERRUPT.
        FrameParm(103)
        Text = FramLin()
        CmdInterrupt.Text = FramLin()
    End Sub

    Private Sub CmdInterrupt_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdInterrupt.Click
        InterptReq = True
    End Sub
End Class
