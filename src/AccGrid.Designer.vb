<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AccGrid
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
        Me.g = New System.Windows.Forms.DataGridView()
        Me.Code = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Descr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Price = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Pieces = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Back = New System.Windows.Forms.Button()
        Me.NextStep = New System.Windows.Forms.Button()
        Me.WhyNot = New System.Windows.Forms.Button()
        CType(Me.g, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'g
        '
        Me.g.AllowUserToAddRows = False
        Me.g.AllowUserToDeleteRows = False
        Me.g.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.g.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Code, Me.Descr, Me.Price, Me.Pieces})
        Me.g.Location = New System.Drawing.Point(0, 0)
        Me.g.Name = "g"
        Me.g.RowHeadersVisible = False
        Me.g.Size = New System.Drawing.Size(900, 520)
        Me.g.TabIndex = 0
        '
        'Code
        '
        Me.Code.FillWeight = 20.0!
        Me.Code.Name = "Code"
        Me.Code.ReadOnly = True
        '
        'Descr
        '
        Me.Descr.FillWeight = 60.0!
        Me.Descr.Name = "Descr"
        Me.Descr.ReadOnly = True
        '
        'Price
        '
        Me.Price.DefaultCellStyle.Format = "0.00"
        Me.Price.FillWeight = 10.0!
        Me.Price.Name = "Price"
        Me.Price.ReadOnly = True
        '
        'Pieces
        '
        Me.Pieces.FillWeight = 10.0!
        Me.Pieces.MaxInputLength = 4
        Me.Pieces.Name = "Pieces"
        '
        'Back
        '
        Me.Back.Location = New System.Drawing.Point(8, 530)
        Me.Back.Name = "Back"
        Me.Back.Size = New System.Drawing.Size(150, 32)
        Me.Back.TabIndex = 1
        '
        'NextStep
        '
        Me.NextStep.Location = New System.Drawing.Point(742, 530)
        Me.NextStep.Name = "NextStep"
        Me.NextStep.Size = New System.Drawing.Size(150, 32)
        Me.NextStep.TabIndex = 2
        '
        'WhyNot
        '
        Me.WhyNot.Location = New System.Drawing.Point(375, 530)
        Me.WhyNot.Name = "WhyNot"
        Me.WhyNot.Size = New System.Drawing.Size(150, 32)
        Me.WhyNot.TabIndex = 3
        '
        'AccGrid
        '
        Me.ClientSize = New System.Drawing.Size(900, 570)
        Me.Controls.Add(Me.g)
        Me.Controls.Add(Me.Back)
        Me.Controls.Add(Me.NextStep)
        Me.Controls.Add(Me.WhyNot)
        Me.Name = "AccGrid"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.g, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents g As System.Windows.Forms.DataGridView
    Friend WithEvents Code As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Descr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Price As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Pieces As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Back As System.Windows.Forms.Button
    Friend WithEvents NextStep As System.Windows.Forms.Button
    Friend WithEvents WhyNot As System.Windows.Forms.Button
End Class
