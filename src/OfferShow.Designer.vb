<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OfferShow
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
    Public WithEvents Rich_Text As System.Windows.Forms.RichTextBox
    Public WithEvents CmdPDF As System.Windows.Forms.Button
    Public WithEvents CmdDOCX As System.Windows.Forms.Button
    Public WithEvents CmdWord As System.Windows.Forms.Button
    Public WithEvents CmdPrint As System.Windows.Forms.Button
    Public WithEvents CmdXLSX As System.Windows.Forms.Button
    Public WithEvents CmdExcel As System.Windows.Forms.Button
    Public WithEvents CmdSave As System.Windows.Forms.Button
    Public WithEvents CmdBack As System.Windows.Forms.Button
    Public WithEvents Cmd_EXIT As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim i As Integer
        Me.Rich_Text = New System.Windows.Forms.RichTextBox
        Me.CmdPDF = New System.Windows.Forms.Button
        Me.CmdDOCX = New System.Windows.Forms.Button
        Me.CmdWord = New System.Windows.Forms.Button
        Me.CmdPrint = New System.Windows.Forms.Button
        Me.CmdXLSX = New System.Windows.Forms.Button
        Me.CmdExcel = New System.Windows.Forms.Button
        Me.CmdSave = New System.Windows.Forms.Button
        Me.CmdBack = New System.Windows.Forms.Button
        Me.Cmd_EXIT = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Rich_Text
        '
        Me.Rich_Text.Location = New System.Drawing.Point(8, 8)
        Me.Rich_Text.Name = "Rich_Text"
        Me.Rich_Text.ReadOnly = True
        Me.Rich_Text.Size = New System.Drawing.Size(640, 560)
        Me.Rich_Text.TabIndex = 9
        Me.Rich_Text.WordWrap = True
        '
        'THE BUTTONS, ONE UNDER THE OTHER: PDF, DOCX, WORD, PRINT, XLSX, EXCEL, SAVE PROJECT, BACK, EXIT
        '
        For Each b As System.Windows.Forms.Button In {Me.CmdPDF, Me.CmdDOCX, Me.CmdWord, Me.CmdPrint, Me.CmdXLSX, Me.CmdExcel, Me.CmdSave, Me.CmdBack, Me.Cmd_EXIT}
            b.Location = New System.Drawing.Point(660, 8 + 44 * i + If(i >= 7, 120, 0))
            b.Size = New System.Drawing.Size(180, 36)
            b.TabIndex = i
            Me.Controls.Add(b)
            i += 1
        Next
        Me.Cmd_EXIT.Image = My.Resources.Resources.application_exit
        Me.Cmd_EXIT.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'OfferShow
        '
        Me.ClientSize = New System.Drawing.Size(850, 576)
        Me.Controls.Add(Me.Rich_Text)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "OfferShow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
    End Sub
End Class
