<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class START
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Public WithEvents PicTop As System.Windows.Forms.PictureBox
    Public WithEvents LblTitle As System.Windows.Forms.Label
    Public WithEvents CmdNew As System.Windows.Forms.Button
    Public WithEvents CmdOpen As System.Windows.Forms.Button
    Public WithEvents CmdLang As System.Windows.Forms.Button
    Public WithEvents Cmd_EXIT As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.PicTop = New System.Windows.Forms.PictureBox
        Me.LblTitle = New System.Windows.Forms.Label
        Me.CmdNew = New System.Windows.Forms.Button
        Me.CmdOpen = New System.Windows.Forms.Button
        Me.CmdLang = New System.Windows.Forms.Button
        Me.Cmd_EXIT = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'PicTop
        '
        Me.PicTop.Location = New System.Drawing.Point(0, 0)
        Me.PicTop.Name = "PicTop"
        Me.PicTop.Size = New System.Drawing.Size(480, 40)
        '
        'LblTitle
        '
        Me.LblTitle.BackColor = System.Drawing.Color.Transparent
        Me.LblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel)
        Me.LblTitle.Location = New System.Drawing.Point(40, 56)
        Me.LblTitle.Name = "LblTitle"
        Me.LblTitle.Size = New System.Drawing.Size(400, 28)
        Me.LblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CmdNew
        '
        Me.CmdNew.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel)
        Me.CmdNew.Location = New System.Drawing.Point(120, 100)
        Me.CmdNew.Name = "CmdNew"
        Me.CmdNew.Size = New System.Drawing.Size(240, 40)
        Me.CmdNew.TabIndex = 0
        '
        'CmdOpen
        '
        Me.CmdOpen.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel)
        Me.CmdOpen.Location = New System.Drawing.Point(120, 150)
        Me.CmdOpen.Name = "CmdOpen"
        Me.CmdOpen.Size = New System.Drawing.Size(240, 40)
        Me.CmdOpen.TabIndex = 1
        '
        'CmdLang
        '
        Me.CmdLang.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel)
        Me.CmdLang.Location = New System.Drawing.Point(120, 200)
        Me.CmdLang.Name = "CmdLang"
        Me.CmdLang.Size = New System.Drawing.Size(240, 40)
        Me.CmdLang.TabIndex = 2
        '
        'Cmd_EXIT
        '
        Me.Cmd_EXIT.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel)
        Me.Cmd_EXIT.Image = My.Resources.Resources.application_exit
        Me.Cmd_EXIT.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Cmd_EXIT.Location = New System.Drawing.Point(120, 270)
        Me.Cmd_EXIT.Name = "Cmd_EXIT"
        Me.Cmd_EXIT.Size = New System.Drawing.Size(240, 40)
        Me.Cmd_EXIT.TabIndex = 3
        '
        'START
        '
        Me.AcceptButton = Me.CmdNew
        Me.ClientSize = New System.Drawing.Size(480, 330)
        Me.Controls.Add(Me.LblTitle)
        Me.Controls.Add(Me.CmdNew)
        Me.Controls.Add(Me.CmdOpen)
        Me.Controls.Add(Me.CmdLang)
        Me.Controls.Add(Me.Cmd_EXIT)
        Me.Controls.Add(Me.PicTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "START"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
    End Sub
End Class
