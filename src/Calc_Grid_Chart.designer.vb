<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Calc_Grid_Chart
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Calc_Grid_Chart))
        Dim ChartArea2 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend2 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim ChartArea3 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend3 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series3 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim ChartArea4 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend4 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series4 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim ChartArea5 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend5 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series5 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim ChartArea6 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend6 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series6 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim ChartArea7 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend7 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series7 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.CHRT_Cooling_W = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Cmd_Screen_To_PDF = New System.Windows.Forms.Button()
        Me.CmdNext = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.Page_Cooling_W = New System.Windows.Forms.TabPage()
        Me.Page_Sensible_W = New System.Windows.Forms.TabPage()
        Me.CHRT_Sensible_W = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Page_Heating_W = New System.Windows.Forms.TabPage()
        Me.CHRT_Heating_W = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Page_Air_m3h = New System.Windows.Forms.TabPage()
        Me.CHRT_Air_M3h = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Page_Motor_W = New System.Windows.Forms.TabPage()
        Me.CHRT_Motor_W = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Page_Noise_Rating = New System.Windows.Forms.TabPage()
        Me.CHRT_Noise_Rating = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Page_Lp_dBA = New System.Windows.Forms.TabPage()
        Me.CHRT_Lp_dBa = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Page_Notes = New System.Windows.Forms.TabPage()
        Me.lbl_NOTES = New System.Windows.Forms.Label()
        CType(Me.CHRT_Cooling_W, System.ComponentModel.ISupportInitialize).BeginInit()
        TabControl1.SuspendLayout()
        Page_Cooling_W.SuspendLayout()
        Page_Sensible_W.SuspendLayout()
        CType(Me.CHRT_Sensible_W, System.ComponentModel.ISupportInitialize).BeginInit()
        Page_Heating_W.SuspendLayout()
        CType(Me.CHRT_Heating_W, System.ComponentModel.ISupportInitialize).BeginInit()
        Page_Air_m3h.SuspendLayout()
        CType(Me.CHRT_Air_M3h, System.ComponentModel.ISupportInitialize).BeginInit()
        Page_Motor_W.SuspendLayout()
        CType(Me.CHRT_Motor_W, System.ComponentModel.ISupportInitialize).BeginInit()
        Page_Noise_Rating.SuspendLayout()
        CType(Me.CHRT_Noise_Rating, System.ComponentModel.ISupportInitialize).BeginInit()
        Page_Lp_dBA.SuspendLayout()
        CType(Me.CHRT_Lp_dBa, System.ComponentModel.ISupportInitialize).BeginInit()
        Page_Notes.SuspendLayout()
        Me.SuspendLayout()
        '
        'CHRT_Cooling_W
        '
        ChartArea1.Name = "ChartArea1"
        Me.CHRT_Cooling_W.ChartAreas.Add(ChartArea1)
        Me.CHRT_Cooling_W.Dock = System.Windows.Forms.DockStyle.Fill
        Legend1.Name = "Legend1"
        Me.CHRT_Cooling_W.Legends.Add(Legend1)
        Me.CHRT_Cooling_W.Location = New System.Drawing.Point(3, 3)
        Me.CHRT_Cooling_W.Name = "CHRT_Cooling_W"
        Series1.ChartArea = "ChartArea1"
        Series1.Legend = "Legend1"
        Series1.Name = "Series1"
        Me.CHRT_Cooling_W.Series.Add(Series1)
        Me.CHRT_Cooling_W.Size = New System.Drawing.Size(992, 657)
        Me.CHRT_Cooling_W.TabIndex = 0
        Me.CHRT_Cooling_W.Text = "Chart1"
        '
        'Cmd_Screen_To_PDF
        '
        Me.Cmd_Screen_To_PDF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cmd_Screen_To_PDF.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Cmd_Screen_To_PDF.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_Screen_To_PDF.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Cmd_Screen_To_PDF.ForeColor = System.Drawing.Color.Black
        Me.Cmd_Screen_To_PDF.Image = Global.PELNEDOR.My.Resources.Resources.lc_exportdirecttopdf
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
        'TabControl1
        '
        TabControl1.Alignment = System.Windows.Forms.TabAlignment.Bottom
        TabControl1.Controls.Add(Me.Page_Cooling_W)
        TabControl1.Controls.Add(Me.Page_Sensible_W)
        TabControl1.Controls.Add(Me.Page_Heating_W)
        TabControl1.Controls.Add(Me.Page_Air_m3h)
        TabControl1.Controls.Add(Me.Page_Motor_W)
        TabControl1.Controls.Add(Me.Page_Noise_Rating)
        TabControl1.Controls.Add(Me.Page_Lp_dBA)
        TabControl1.Controls.Add(Me.Page_Notes)
        TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        TabControl1.ItemSize = New System.Drawing.Size(95, 32)
        TabControl1.Location = New System.Drawing.Point(0, 0)
        TabControl1.Name = "TabControl1"
        TabControl1.SelectedIndex = 0
        TabControl1.Size = New System.Drawing.Size(1006, 703)
        TabControl1.TabIndex = 83
        '
        'Page_Cooling_W
        '
        Page_Cooling_W.Controls.Add(Me.CHRT_Cooling_W)
        Page_Cooling_W.Location = New System.Drawing.Point(4, 4)
        Page_Cooling_W.Name = "Page_Cooling_W"
        Page_Cooling_W.Padding = New System.Windows.Forms.Padding(3)
        Page_Cooling_W.Size = New System.Drawing.Size(998, 663)
        Page_Cooling_W.TabIndex = 0
        Page_Cooling_W.Text = "Cooling W"
        Page_Cooling_W.UseVisualStyleBackColor = True
        '
        'Page_Sensible_W
        '
        Page_Sensible_W.Controls.Add(Me.CHRT_Sensible_W)
        Page_Sensible_W.Location = New System.Drawing.Point(4, 4)
        Page_Sensible_W.Name = "Page_Sensible_W"
        Page_Sensible_W.Size = New System.Drawing.Size(998, 663)
        Page_Sensible_W.TabIndex = 6
        Page_Sensible_W.Text = "Sensible W"
        Page_Sensible_W.UseVisualStyleBackColor = True
        '
        'CHRT_Sensible_W
        '
        ChartArea2.Name = "ChartArea1"
        Me.CHRT_Sensible_W.ChartAreas.Add(ChartArea2)
        Me.CHRT_Sensible_W.Dock = System.Windows.Forms.DockStyle.Fill
        Legend2.Name = "Legend1"
        Me.CHRT_Sensible_W.Legends.Add(Legend2)
        Me.CHRT_Sensible_W.Location = New System.Drawing.Point(0, 0)
        Me.CHRT_Sensible_W.Name = "CHRT_Sensible_W"
        Series2.ChartArea = "ChartArea1"
        Series2.Legend = "Legend1"
        Series2.Name = "Series1"
        Me.CHRT_Sensible_W.Series.Add(Series2)
        Me.CHRT_Sensible_W.Size = New System.Drawing.Size(998, 663)
        Me.CHRT_Sensible_W.TabIndex = 1
        Me.CHRT_Sensible_W.Text = "Chart1"
        '
        'Page_Heating_W
        '
        Page_Heating_W.Controls.Add(Me.CHRT_Heating_W)
        Page_Heating_W.Location = New System.Drawing.Point(4, 4)
        Page_Heating_W.Name = "Page_Heating_W"
        Page_Heating_W.Size = New System.Drawing.Size(998, 663)
        Page_Heating_W.TabIndex = 5
        Page_Heating_W.Text = "Heating W"
        Page_Heating_W.UseVisualStyleBackColor = True
        '
        'CHRT_Heating_W
        '
        ChartArea3.Name = "ChartArea1"
        Me.CHRT_Heating_W.ChartAreas.Add(ChartArea3)
        Me.CHRT_Heating_W.Dock = System.Windows.Forms.DockStyle.Fill
        Legend3.Name = "Legend1"
        Me.CHRT_Heating_W.Legends.Add(Legend3)
        Me.CHRT_Heating_W.Location = New System.Drawing.Point(0, 0)
        Me.CHRT_Heating_W.Name = "CHRT_Heating_W"
        Series3.ChartArea = "ChartArea1"
        Series3.Legend = "Legend1"
        Series3.Name = "Series1"
        Me.CHRT_Heating_W.Series.Add(Series3)
        Me.CHRT_Heating_W.Size = New System.Drawing.Size(998, 663)
        Me.CHRT_Heating_W.TabIndex = 1
        Me.CHRT_Heating_W.Text = "Chart1"
        '
        'Page_Air_m3h
        '
        Page_Air_m3h.Controls.Add(Me.CHRT_Air_M3h)
        Page_Air_m3h.Location = New System.Drawing.Point(4, 4)
        Page_Air_m3h.Name = "Page_Air_m3h"
        Page_Air_m3h.Padding = New System.Windows.Forms.Padding(3)
        Page_Air_m3h.Size = New System.Drawing.Size(998, 663)
        Page_Air_m3h.TabIndex = 1
        Page_Air_m3h.Text = "Air m3/h"
        Page_Air_m3h.UseVisualStyleBackColor = True
        '
        'CHRT_Air_M3h
        '
        ChartArea4.Name = "ChartArea1"
        Me.CHRT_Air_M3h.ChartAreas.Add(ChartArea4)
        Me.CHRT_Air_M3h.Dock = System.Windows.Forms.DockStyle.Fill
        Legend4.Name = "Legend1"
        Me.CHRT_Air_M3h.Legends.Add(Legend4)
        Me.CHRT_Air_M3h.Location = New System.Drawing.Point(3, 3)
        Me.CHRT_Air_M3h.Name = "CHRT_Air_M3h"
        Series4.ChartArea = "ChartArea1"
        Series4.Legend = "Legend1"
        Series4.Name = "Series1"
        Me.CHRT_Air_M3h.Series.Add(Series4)
        Me.CHRT_Air_M3h.Size = New System.Drawing.Size(992, 657)
        Me.CHRT_Air_M3h.TabIndex = 84
        Me.CHRT_Air_M3h.Text = "Chart2"
        '
        'Page_Motor_W
        '
        Page_Motor_W.Controls.Add(Me.CHRT_Motor_W)
        Page_Motor_W.Location = New System.Drawing.Point(4, 4)
        Page_Motor_W.Name = "Page_Motor_W"
        Page_Motor_W.Size = New System.Drawing.Size(998, 663)
        Page_Motor_W.TabIndex = 2
        Page_Motor_W.Text = "Motor W"
        Page_Motor_W.UseVisualStyleBackColor = True
        '
        'CHRT_Motor_W
        '
        ChartArea5.Name = "ChartArea1"
        Me.CHRT_Motor_W.ChartAreas.Add(ChartArea5)
        Me.CHRT_Motor_W.Dock = System.Windows.Forms.DockStyle.Fill
        Legend5.Name = "Legend1"
        Me.CHRT_Motor_W.Legends.Add(Legend5)
        Me.CHRT_Motor_W.Location = New System.Drawing.Point(0, 0)
        Me.CHRT_Motor_W.Name = "CHRT_Motor_W"
        Series5.ChartArea = "ChartArea1"
        Series5.Legend = "Legend1"
        Series5.Name = "Series1"
        Me.CHRT_Motor_W.Series.Add(Series5)
        Me.CHRT_Motor_W.Size = New System.Drawing.Size(998, 663)
        Me.CHRT_Motor_W.TabIndex = 85
        Me.CHRT_Motor_W.Text = "Chart3"
        '
        'Page_Noise_Rating
        '
        Page_Noise_Rating.Controls.Add(Me.CHRT_Noise_Rating)
        Page_Noise_Rating.Location = New System.Drawing.Point(4, 4)
        Page_Noise_Rating.Name = "Page_Noise_Rating"
        Page_Noise_Rating.Size = New System.Drawing.Size(998, 663)
        Page_Noise_Rating.TabIndex = 3
        Page_Noise_Rating.Text = "Noise Rating"
        Page_Noise_Rating.UseVisualStyleBackColor = True
        '
        'CHRT_Noise_Rating
        '
        ChartArea6.Name = "ChartArea1"
        Me.CHRT_Noise_Rating.ChartAreas.Add(ChartArea6)
        Me.CHRT_Noise_Rating.Dock = System.Windows.Forms.DockStyle.Fill
        Legend6.Name = "Legend1"
        Me.CHRT_Noise_Rating.Legends.Add(Legend6)
        Me.CHRT_Noise_Rating.Location = New System.Drawing.Point(0, 0)
        Me.CHRT_Noise_Rating.Name = "CHRT_Noise_Rating"
        Series6.ChartArea = "ChartArea1"
        Series6.Legend = "Legend1"
        Series6.Name = "Series1"
        Me.CHRT_Noise_Rating.Series.Add(Series6)
        Me.CHRT_Noise_Rating.Size = New System.Drawing.Size(998, 663)
        Me.CHRT_Noise_Rating.TabIndex = 1
        Me.CHRT_Noise_Rating.Text = "Chart1"
        '
        'Page_Lp_dBA
        '
        Page_Lp_dBA.Controls.Add(Me.CHRT_Lp_dBa)
        Page_Lp_dBA.Location = New System.Drawing.Point(4, 4)
        Page_Lp_dBA.Name = "Page_Lp_dBA"
        Page_Lp_dBA.Size = New System.Drawing.Size(998, 663)
        Page_Lp_dBA.TabIndex = 4
        Page_Lp_dBA.Text = "Lp dB(A)"
        Page_Lp_dBA.UseVisualStyleBackColor = True
        '
        'CHRT_Lp_dBa
        '
        ChartArea7.Name = "ChartArea1"
        Me.CHRT_Lp_dBa.ChartAreas.Add(ChartArea7)
        Me.CHRT_Lp_dBa.Dock = System.Windows.Forms.DockStyle.Fill
        Legend7.Name = "Legend1"
        Me.CHRT_Lp_dBa.Legends.Add(Legend7)
        Me.CHRT_Lp_dBa.Location = New System.Drawing.Point(0, 0)
        Me.CHRT_Lp_dBa.Name = "CHRT_Lp_dBa"
        Series7.ChartArea = "ChartArea1"
        Series7.Legend = "Legend1"
        Series7.Name = "Series1"
        Me.CHRT_Lp_dBa.Series.Add(Series7)
        Me.CHRT_Lp_dBa.Size = New System.Drawing.Size(998, 663)
        Me.CHRT_Lp_dBa.TabIndex = 1
        Me.CHRT_Lp_dBa.Text = "Chart1"
        '
        'Page_Notes
        '
        Page_Notes.Controls.Add(Me.lbl_NOTES)
        Page_Notes.Location = New System.Drawing.Point(4, 4)
        Page_Notes.Name = "Page_Notes"
        Page_Notes.Size = New System.Drawing.Size(998, 663)
        Page_Notes.TabIndex = 7
        Page_Notes.Text = "Note"
        Page_Notes.UseVisualStyleBackColor = True
        '
        'lbl_NOTES
        '
        Me.lbl_NOTES.AutoSize = True
        Me.lbl_NOTES.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbl_NOTES.Location = New System.Drawing.Point(0, 0)
        Me.lbl_NOTES.Name = "lbl_NOTES"
        Me.lbl_NOTES.Size = New System.Drawing.Size(101, 20)
        Me.lbl_NOTES.TabIndex = 0
        Me.lbl_NOTES.Text = "lbl_NOTES"
        '
        'Calc_Grid_Chart
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(1006, 703)
        Me.Controls.Add(Me.CmdNext)
        Me.Controls.Add(Me.Cmd_Screen_To_PDF)
        Me.Controls.Add(TabControl1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 17.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Calc_Grid_Chart"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Calc_Grid_Chart"
        CType(Me.CHRT_Cooling_W, System.ComponentModel.ISupportInitialize).EndInit()
        TabControl1.ResumeLayout(False)
        Page_Cooling_W.ResumeLayout(False)
        Page_Sensible_W.ResumeLayout(False)
        CType(Me.CHRT_Sensible_W, System.ComponentModel.ISupportInitialize).EndInit()
        Page_Heating_W.ResumeLayout(False)
        CType(Me.CHRT_Heating_W, System.ComponentModel.ISupportInitialize).EndInit()
        Page_Air_m3h.ResumeLayout(False)
        CType(Me.CHRT_Air_M3h, System.ComponentModel.ISupportInitialize).EndInit()
        Page_Motor_W.ResumeLayout(False)
        CType(Me.CHRT_Motor_W, System.ComponentModel.ISupportInitialize).EndInit()
        Page_Noise_Rating.ResumeLayout(False)
        CType(Me.CHRT_Noise_Rating, System.ComponentModel.ISupportInitialize).EndInit()
        Page_Lp_dBA.ResumeLayout(False)
        CType(Me.CHRT_Lp_dBa, System.ComponentModel.ISupportInitialize).EndInit()
        Page_Notes.ResumeLayout(False)
        Page_Notes.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CHRT_Cooling_W As System.Windows.Forms.DataVisualization.Charting.Chart
    Public WithEvents Cmd_Screen_To_PDF As System.Windows.Forms.Button
    Public WithEvents CmdNext As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Page_Cooling_W As System.Windows.Forms.TabPage
    Friend WithEvents Page_Air_m3h As System.Windows.Forms.TabPage
    Friend WithEvents CHRT_Air_M3h As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents Page_Motor_W As System.Windows.Forms.TabPage
    Friend WithEvents CHRT_Motor_W As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents Page_Noise_Rating As System.Windows.Forms.TabPage
    Friend WithEvents CHRT_Noise_Rating As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents Page_Lp_dBA As System.Windows.Forms.TabPage
    Friend WithEvents CHRT_Lp_dBa As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents Page_Sensible_W As System.Windows.Forms.TabPage
    Friend WithEvents Page_Heating_W As System.Windows.Forms.TabPage
    Friend WithEvents CHRT_Sensible_W As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents CHRT_Heating_W As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents Page_Notes As System.Windows.Forms.TabPage
    Friend WithEvents lbl_NOTES As System.Windows.Forms.Label
End Class
