<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AskOperData2
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GrpRaff = New System.Windows.Forms.GroupBox()
        Me.GrpRisc = New System.Windows.Forms.GroupBox()
        Me.CmdBack = New System.Windows.Forms.Button()
        Me.CmdNext = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'GrpRaff
        '
        Me.GrpRaff.Location = New System.Drawing.Point(8, 8)
        Me.GrpRaff.Name = "GrpRaff"
        Me.GrpRaff.Size = New System.Drawing.Size(380, 222)
        Me.GrpRaff.TabIndex = 0
        Me.GrpRaff.TabStop = False
        '
        'GrpRisc
        '
        Me.GrpRisc.Location = New System.Drawing.Point(396, 8)
        Me.GrpRisc.Name = "GrpRisc"
        Me.GrpRisc.Size = New System.Drawing.Size(380, 222)
        Me.GrpRisc.TabIndex = 1
        Me.GrpRisc.TabStop = False
        '
        'CmdBack
        '
        Me.CmdBack.Location = New System.Drawing.Point(8, 240)
        Me.CmdBack.Name = "CmdBack"
        Me.CmdBack.Size = New System.Drawing.Size(150, 32)
        Me.CmdBack.TabIndex = 2
        '
        'CmdNext
        '
        Me.CmdNext.Location = New System.Drawing.Point(626, 240)
        Me.CmdNext.Name = "CmdNext"
        Me.CmdNext.Size = New System.Drawing.Size(150, 32)
        Me.CmdNext.TabIndex = 3
        '
        'AskOperData2
        '
        Me.AcceptButton = Me.CmdNext
        Me.ClientSize = New System.Drawing.Size(784, 280)
        Me.Controls.Add(Me.GrpRaff)
        Me.Controls.Add(Me.GrpRisc)
        Me.Controls.Add(Me.CmdBack)
        Me.Controls.Add(Me.CmdNext)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "AskOperData2"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GrpRaff As System.Windows.Forms.GroupBox
    Friend WithEvents GrpRisc As System.Windows.Forms.GroupBox
    Friend WithEvents CmdBack As System.Windows.Forms.Button
    Friend WithEvents CmdNext As System.Windows.Forms.Button
End Class
