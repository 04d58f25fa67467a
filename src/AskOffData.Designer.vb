<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AskOffData
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Public WithEvents LblTitle As System.Windows.Forms.Label
    ' CUSTOMER, AGENT, JOB, OFFER NUMBER, DATE, DISCOUNT %
    Public Lbl(5) As System.Windows.Forms.Label
    Public Txt(5) As System.Windows.Forms.TextBox
    ' PRINT: HEADING, GROSS PRICES, NET PRICES, TECHNICAL DATA, DESCRIPTION, SALES CONDITIONS, DRAWINGS
    Public Chk(6) As System.Windows.Forms.CheckBox
    Public WithEvents CmdBack As System.Windows.Forms.Button
    Public WithEvents CmdNext As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim i As Integer
        Me.LblTitle = New System.Windows.Forms.Label
        Me.CmdBack = New System.Windows.Forms.Button
        Me.CmdNext = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'LblTitle
        '
        Me.LblTitle.BackColor = System.Drawing.Color.Transparent
        Me.LblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel)
        Me.LblTitle.Location = New System.Drawing.Point(12, 10)
        Me.LblTitle.Size = New System.Drawing.Size(496, 28)
        Me.LblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Controls.Add(Me.LblTitle)
        '
        'Lbl, Txt
        '
        For i = 0 To 5
            Me.Lbl(i) = New System.Windows.Forms.Label With {.Location = New System.Drawing.Point(12, 52 + 30 * i), .Size = New System.Drawing.Size(150, 22), .TextAlign = System.Drawing.ContentAlignment.MiddleLeft, .BackColor = System.Drawing.Color.Transparent}
            Me.Txt(i) = New System.Windows.Forms.TextBox With {.Location = New System.Drawing.Point(170, 52 + 30 * i), .Size = New System.Drawing.Size(338, 22), .TabIndex = i}
            Me.Controls.Add(Me.Lbl(i))
            Me.Controls.Add(Me.Txt(i))
        Next
        '
        'Chk
        '
        For i = 0 To 6
            Me.Chk(i) = New System.Windows.Forms.CheckBox With {.Location = New System.Drawing.Point(12 + 250 * (i Mod 2), 236 + 26 * (i \ 2)), .Size = New System.Drawing.Size(240, 22), .TabIndex = 6 + i, .BackColor = System.Drawing.Color.Transparent}
            Me.Controls.Add(Me.Chk(i))
        Next
        '
        'CmdBack
        '
        Me.CmdBack.Location = New System.Drawing.Point(12, 352)
        Me.CmdBack.Name = "CmdBack"
        Me.CmdBack.Size = New System.Drawing.Size(150, 32)
        Me.CmdBack.TabIndex = 14
        '
        'CmdNext
        '
        Me.CmdNext.Location = New System.Drawing.Point(358, 352)
        Me.CmdNext.Name = "CmdNext"
        Me.CmdNext.Size = New System.Drawing.Size(150, 32)
        Me.CmdNext.TabIndex = 13
        '
        'AskOffData
        '
        Me.AcceptButton = Me.CmdNext
        Me.ClientSize = New System.Drawing.Size(520, 396)
        Me.Controls.Add(Me.CmdBack)
        Me.Controls.Add(Me.CmdNext)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "AskOffData"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
    End Sub
End Class
