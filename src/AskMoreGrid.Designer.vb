<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AskMoreGrid
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Public WithEvents LblTitle As System.Windows.Forms.Label
    Public WithEvents LblPositions As System.Windows.Forms.Label
    Public WithEvents CmdNewPos As System.Windows.Forms.Button
    Public WithEvents CmdOffer As System.Windows.Forms.Button
    Public WithEvents CmdBack As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.LblTitle = New System.Windows.Forms.Label
        Me.LblPositions = New System.Windows.Forms.Label
        Me.CmdNewPos = New System.Windows.Forms.Button
        Me.CmdOffer = New System.Windows.Forms.Button
        Me.CmdBack = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LblTitle
        '
        Me.LblTitle.BackColor = System.Drawing.Color.Transparent
        Me.LblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel)
        Me.LblTitle.Location = New System.Drawing.Point(20, 16)
        Me.LblTitle.Name = "LblTitle"
        Me.LblTitle.Size = New System.Drawing.Size(400, 28)
        Me.LblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblPositions
        '
        Me.LblPositions.BackColor = System.Drawing.Color.Transparent
        Me.LblPositions.Location = New System.Drawing.Point(20, 50)
        Me.LblPositions.Name = "LblPositions"
        Me.LblPositions.Size = New System.Drawing.Size(400, 24)
        Me.LblPositions.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CmdNewPos
        '
        Me.CmdNewPos.Location = New System.Drawing.Point(100, 84)
        Me.CmdNewPos.Name = "CmdNewPos"
        Me.CmdNewPos.Size = New System.Drawing.Size(240, 36)
        Me.CmdNewPos.TabIndex = 0
        '
        'CmdOffer
        '
        Me.CmdOffer.Location = New System.Drawing.Point(100, 128)
        Me.CmdOffer.Name = "CmdOffer"
        Me.CmdOffer.Size = New System.Drawing.Size(240, 36)
        Me.CmdOffer.TabIndex = 1
        '
        'CmdBack
        '
        Me.CmdBack.Location = New System.Drawing.Point(100, 180)
        Me.CmdBack.Name = "CmdBack"
        Me.CmdBack.Size = New System.Drawing.Size(240, 32)
        Me.CmdBack.TabIndex = 2
        '
        'AskMoreGrid
        '
        Me.AcceptButton = Me.CmdOffer
        Me.ClientSize = New System.Drawing.Size(440, 228)
        Me.Controls.Add(Me.LblTitle)
        Me.Controls.Add(Me.LblPositions)
        Me.Controls.Add(Me.CmdNewPos)
        Me.Controls.Add(Me.CmdOffer)
        Me.Controls.Add(Me.CmdBack)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "AskMoreGrid"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
    End Sub
End Class
