<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalcGrid_DPW_Chart
#Region "Codice generato da Progettazione Windows Form "
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents Cmd_Screen_To_PDF As System.Windows.Forms.Button
    Public WithEvents CmdNext As System.Windows.Forms.Button
    Friend WithEvents CHRT_DPW As System.Windows.Forms.DataVisualization.Charting.Chart
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CalcGrid_DPW_Chart))
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.Cmd_Screen_To_PDF = New System.Windows.Forms.Button()
        Me.CmdNext = New System.Windows.Forms.Button()
        Me.CHRT_DPW = New System.Windows.Forms.DataVisualization.Charting.Chart()
        CType(Me.CHRT_DPW, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Cmd_Screen_To_PDF
        '
        Me.Cmd_Screen_To_PDF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cmd_Screen_To_PDF.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Cmd_Screen_To_PDF.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_Screen_To_PDF.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Cmd_Screen_To_PDF.ForeColor = System.Drawing.Color.Black
        Me.Cmd_Screen_To_PDF.Image = My.Resources.Resources.lc_exportdirecttopdf
        Me.Cmd_Screen_To_PDF.Location = New System.Drawing.Point(896, 669)
        Me.Cmd_Screen_To_PDF.Name = "Cmd_Screen_To_PDF"
        Me.Cmd_Screen_To_PDF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_Screen_To_PDF.Size = New System.Drawing.Size(51, 35)
        Me.Cmd_Screen_To_PDF.TabIndex = 81
        Me.Cmd_Screen_To_PDF.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Cmd_Screen_To_PDF.UseVisualStyleBackColor = False
        '
        'CmdNext
        '
        Me.CmdNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmdNext.BackColor = System.Drawing.SystemColors.Control
        Me.CmdNext.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdNext.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdNext.Image = CType(resources.GetObject("CmdNext.Image"), System.Drawing.Image)
        Me.CmdNext.Location = New System.Drawing.Point(953, 669)
        Me.CmdNext.Name = "CmdNext"
        Me.CmdNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdNext.Size = New System.Drawing.Size(51, 35)
        Me.CmdNext.TabIndex = 82
        Me.CmdNext.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CmdNext.UseVisualStyleBackColor = False
        '
        'CHRT_DPW
        '
        ChartArea1.Name = "ChartArea1"
        Me.CHRT_DPW.ChartAreas.Add(ChartArea1)
        Me.CHRT_DPW.Dock = System.Windows.Forms.DockStyle.Fill
        Legend1.Name = "Legend1"
        Me.CHRT_DPW.Legends.Add(Legend1)
        Me.CHRT_DPW.Location = New System.Drawing.Point(0, 0)
        Me.CHRT_DPW.Name = "CHRT_DPW"
        Series1.ChartArea = "ChartArea1"
        Series1.Legend = "Legend1"
        Series1.Name = "Series1"
        Me.CHRT_DPW.Series.Add(Series1)
        Me.CHRT_DPW.Size = New System.Drawing.Size(1006, 703)
        Me.CHRT_DPW.TabIndex = 84
        Me.CHRT_DPW.Text = "Chart1"
        '
        'CalcGrid_DPW_Chart
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(1006, 703)
        Me.Controls.Add(Me.CmdNext)
        Me.Controls.Add(Me.Cmd_Screen_To_PDF)
        Me.Controls.Add(Me.CHRT_DPW)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CalcGrid_DPW_Chart"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Calc_Grid_Chart"
        CType(Me.CHRT_DPW, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
