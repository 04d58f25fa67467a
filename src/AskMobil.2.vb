Partial Friend Class AskMobil
    Inherits System.Windows.Forms.Form

#Region "   vars "
    ''' <summary>
    ''' A VB array bound is the last index, so each of these four arrays holds CRC_Melremex_NumOf +
    ''' 1 entries, indexed from 0.
    ''' </summary>
    Dim GROUP_VERSION_CRC_Melremex(PUBLIC_DEFS.CRC_Melremex_NumOf) As Integer
    Dim CRC_Melremex_CodeOf(PUBLIC_DEFS.CRC_Melremex_NumOf) As Short
    Dim CRC_Melremex_DISABLES(PUBLIC_DEFS.CRC_Melremex_NumOf) As Short
    Dim CRC_Melremex_DISABLES2(PUBLIC_DEFS.CRC_Melremex_NumOf) As Short

    ''' <summary>
    ''' Bound 4 gives each of these two arrays five entries, indices 0 to 4.
    ''' </summary>
    Dim CVP_DISABLES(4) As Short
    Dim CVP_DISABLES2(4) As Short

    ''' <summary>
    ''' Bound 5 gives each of the four CFF arrays six entries, indices 0 to 5.
    ''' </summary>
    Dim CFF_DISABLES(5) As Short
    Dim CFF_DISABLES2(5) As Short
    Dim CFF_DISABLES3(5) As Short
    Dim CFF_DISABLES4(5) As Short

    ''' <summary>
    ''' These four arrays share a bound of 11, so each holds 12 entries, indices 0 to 11.
    ''' </summary>
    Dim GROUP_VERSION_CCN_Melremex(11) As Integer
    Dim CCN_Melremex_CodeOf(11) As Short
    Dim CCN_Melremex_DISABLES(11) As Short
    Dim CCN_Melremex_DISABLES2(11) As Short
    Dim combo_width As Integer = 500
    Dim combo_width2 As Integer = 250

    ''' <summary>
    ''' lst and lbl share the bound 22, so each has 23 slots and index 22 is valid.
    ''' </summary>
    Dim lst(22) As MyComboBox
    Dim lbl(22) As Label
    ''' <summary>
    ''' Each slot of Frame1 (five slots) and tx1 (four slots) holds Nothing until a control is
    ''' assigned to it.
    ''' </summary>
    Dim Frame1(4) As System.Windows.Forms.GroupBox
    Dim tx1(3) As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Seven strings, indices 0 to 6, each Nothing until it is set.
    ''' </summary>
    Dim QualifunNams(6) As String
    ''' <summary>
    ''' Unlike ToolTip1, this tooltip is created without the components container.
    ''' </summary>
    Dim toolTip As ToolTip = New ToolTip()
    Dim CLICKSTOP As Integer = -1
#End Region

#Region " windows and objects handeling "
    ''' <summary>
    ''' InitializeComponent must run first, because it creates the controls New2 uses and sets
    ''' CmdBack.DialogResult to Cancel; the reset to None must come after it or it would be
    ''' overwritten.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' BACK LEAVES ONLY THROUGH ITS CLICK (SETREQNEXTSTEP 2), NOT WITH PRESSEDKEY STILL 31111.
        CmdBack.DialogResult = System.Windows.Forms.DialogResult.None
        ' Layout is suspended around New2, so the controls it adds or resizes cause one layout
        ' pass at ResumeLayout instead of one per change.
        Me.SuspendLayout()
        ' ADD any initialization after the InitializeComponent() call.
        New2()
        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Passes any Integer through x_CHK_COMBO_INPUT unchanged, with no range check.
    ''' </summary>
    Public Property CKCOMBO_INPUT() As Integer
        Get
            Return x_CHK_COMBO_INPUT
        End Get
        Set(ByVal Value As Integer)
            x_CHK_COMBO_INPUT = Value
        End Set
    End Property

#End Region

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AskMobil))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Cmd_EXIT = New System.Windows.Forms.Button()
        Me.CmdNext = New System.Windows.Forms.Button()
        Me.CmdBack = New System.Windows.Forms.Button()
        Me.Text2 = New System.Windows.Forms.TextBox()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
        Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog()
        Me.CommonDialog1Font = New System.Windows.Forms.FontDialog()
        Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog()
        Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog()
        Me.Text0 = New System.Windows.Forms.TextBox()
        Me.ModelsByCoil = New System.Windows.Forms.ComboBox()
        Me.MTO_ACCESSORIES = New System.Windows.Forms.CheckedListBox()
        Me.ExtPressVal = New System.Windows.Forms.TextBox()
        Me.CHECKED_COMBO_PICT = New System.Windows.Forms.Panel()
        Me.CHECKED_COMBO_BTN_DROPDOWN = New System.Windows.Forms.Button()
        Me.CHECKED_COMBO_LABEL = New System.Windows.Forms.Label()
        Me.CmdAccessories = New System.Windows.Forms.Button()
        Me.Chk_No_Certif_Data = New System.Windows.Forms.CheckBox()
        Me.Chk_Qw_lh = New System.Windows.Forms.CheckBox()
        Me.CKCOMBO_LIST2 = New PELNEDOR.MyCheckedListBox()
        Me.CHECKED_COMBO_PICT.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cmd_EXIT
        '
        Me.Cmd_EXIT.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_EXIT.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cmd_EXIT.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Cmd_EXIT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cmd_EXIT.Image = Global.PELNEDOR.My.Resources.Resources.application_exit
        Me.Cmd_EXIT.Location = New System.Drawing.Point(880, 466)
        Me.Cmd_EXIT.Margin = New System.Windows.Forms.Padding(6, 4, 6, 4)
        Me.Cmd_EXIT.Name = "Cmd_EXIT"
        Me.Cmd_EXIT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cmd_EXIT.Size = New System.Drawing.Size(149, 48)
        Me.Cmd_EXIT.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.Cmd_EXIT, "Exit")
        Me.Cmd_EXIT.UseVisualStyleBackColor = False
        '
        'CmdNext
        '
        Me.CmdNext.BackColor = System.Drawing.SystemColors.Control
        Me.CmdNext.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdNext.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.CmdNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdNext.Image = Global.PELNEDOR.My.Resources.Resources.lc06300
        Me.CmdNext.Location = New System.Drawing.Point(694, 466)
        Me.CmdNext.Margin = New System.Windows.Forms.Padding(6, 4, 6, 4)
        Me.CmdNext.Name = "CmdNext"
        Me.CmdNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdNext.Size = New System.Drawing.Size(149, 48)
        Me.CmdNext.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.CmdNext, "Continue")
        Me.CmdNext.UseVisualStyleBackColor = False
        '
        'CmdBack
        '
        Me.CmdBack.BackColor = System.Drawing.SystemColors.Control
        Me.CmdBack.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdBack.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdBack.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.CmdBack.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdBack.Image = Global.PELNEDOR.My.Resources.Resources.back_large
        Me.CmdBack.Location = New System.Drawing.Point(506, 466)
        Me.CmdBack.Margin = New System.Windows.Forms.Padding(6, 4, 6, 4)
        Me.CmdBack.Name = "CmdBack"
        Me.CmdBack.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdBack.Size = New System.Drawing.Size(149, 48)
        Me.CmdBack.TabIndex = 5
        Me.CmdBack.TabStop = False
        Me.ToolTip1.SetToolTip(Me.CmdBack, "Back")
        Me.CmdBack.UseVisualStyleBackColor = False
        '
        'Text2
        '
        Me.Text2.AcceptsReturn = True
        Me.Text2.BackColor = System.Drawing.SystemColors.Window
        Me.Text2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text2.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Text2.ForeColor = System.Drawing.Color.Black
        Me.Text2.Location = New System.Drawing.Point(240, 410)
        Me.Text2.Margin = New System.Windows.Forms.Padding(6, 4, 6, 4)
        Me.Text2.MaxLength = 0
        Me.Text2.Name = "Text2"
        Me.Text2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text2.Size = New System.Drawing.Size(620, 24)
        Me.Text2.TabIndex = 43
        Me.Text2.Text = "Text1"
        Me.Text2.Visible = False
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.SystemColors.Window
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Text1.ForeColor = System.Drawing.Color.Black
        Me.Text1.Location = New System.Drawing.Point(214, 398)
        Me.Text1.Margin = New System.Windows.Forms.Padding(6, 4, 6, 4)
        Me.Text1.MaxLength = 0
        Me.Text1.Name = "Text1"
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(620, 24)
        Me.Text1.TabIndex = 42
        Me.Text1.Text = "Text1"
        Me.Text1.Visible = False
        '
        'Text0
        '
        Me.Text0.AcceptsReturn = True
        Me.Text0.BackColor = System.Drawing.SystemColors.Window
        Me.Text0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text0.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.Text0.ForeColor = System.Drawing.Color.Black
        Me.Text0.Location = New System.Drawing.Point(149, 377)
        Me.Text0.Margin = New System.Windows.Forms.Padding(6, 4, 6, 4)
        Me.Text0.MaxLength = 0
        Me.Text0.Name = "Text0"
        Me.Text0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text0.Size = New System.Drawing.Size(620, 24)
        Me.Text0.TabIndex = 3
        Me.Text0.Text = "Text1"
        Me.Text0.Visible = False
        '
        'ModelsByCoil
        '
        Me.ModelsByCoil.DropDownHeight = 400
        Me.ModelsByCoil.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ModelsByCoil.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.ModelsByCoil.IntegralHeight = False
        Me.ModelsByCoil.ItemHeight = 18
        Me.ModelsByCoil.Items.AddRange(New Object() {"aaaaaaaaaaaa", "bbbbbbbbbbbbbb"})
        Me.ModelsByCoil.Location = New System.Drawing.Point(205, 204)
        Me.ModelsByCoil.Margin = New System.Windows.Forms.Padding(6, 4, 6, 4)
        Me.ModelsByCoil.Name = "ModelsByCoil"
        Me.ModelsByCoil.Size = New System.Drawing.Size(183, 26)
        Me.ModelsByCoil.TabIndex = 44
        Me.ModelsByCoil.Visible = False
        '
        'MTO_ACCESSORIES
        '
        Me.MTO_ACCESSORIES.AllowDrop = True
        Me.MTO_ACCESSORIES.CheckOnClick = True
        Me.MTO_ACCESSORIES.ColumnWidth = 160
        Me.MTO_ACCESSORIES.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.MTO_ACCESSORIES.ForeColor = System.Drawing.Color.Black
        Me.MTO_ACCESSORIES.FormattingEnabled = True
        Me.MTO_ACCESSORIES.IntegralHeight = False
        Me.MTO_ACCESSORIES.Items.AddRange(New Object() {"Filtro G3 ", "Filtro F6 ", "Plenum"})
        Me.MTO_ACCESSORIES.Location = New System.Drawing.Point(205, 255)
        Me.MTO_ACCESSORIES.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.MTO_ACCESSORIES.MultiColumn = True
        Me.MTO_ACCESSORIES.Name = "MTO_ACCESSORIES"
        Me.MTO_ACCESSORIES.Size = New System.Drawing.Size(638, 23)
        Me.MTO_ACCESSORIES.TabIndex = 45
        '
        'ExtPressVal
        '
        Me.ExtPressVal.AcceptsReturn = True
        Me.ExtPressVal.BackColor = System.Drawing.SystemColors.Window
        Me.ExtPressVal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ExtPressVal.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.ExtPressVal.ForeColor = System.Drawing.Color.Black
        Me.ExtPressVal.Location = New System.Drawing.Point(244, 308)
        Me.ExtPressVal.Margin = New System.Windows.Forms.Padding(6, 4, 6, 4)
        Me.ExtPressVal.MaxLength = 0
        Me.ExtPressVal.Name = "ExtPressVal"
        Me.ExtPressVal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExtPressVal.Size = New System.Drawing.Size(625, 24)
        Me.ExtPressVal.TabIndex = 46
        Me.ExtPressVal.Text = "ExtPressVal"
        Me.ExtPressVal.Visible = False
        '
        'CHECKED_COMBO_PICT
        '
        Me.CHECKED_COMBO_PICT.BackColor = System.Drawing.Color.White
        Me.CHECKED_COMBO_PICT.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CHECKED_COMBO_PICT.Controls.Add(Me.CHECKED_COMBO_BTN_DROPDOWN)
        Me.CHECKED_COMBO_PICT.Controls.Add(Me.CHECKED_COMBO_LABEL)
        Me.CHECKED_COMBO_PICT.Cursor = System.Windows.Forms.Cursors.Default
        Me.CHECKED_COMBO_PICT.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.CHECKED_COMBO_PICT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CHECKED_COMBO_PICT.Location = New System.Drawing.Point(766, 37)
        Me.CHECKED_COMBO_PICT.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.CHECKED_COMBO_PICT.Name = "CHECKED_COMBO_PICT"
        Me.CHECKED_COMBO_PICT.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CHECKED_COMBO_PICT.Size = New System.Drawing.Size(295, 28)
        Me.CHECKED_COMBO_PICT.TabIndex = 49
        Me.CHECKED_COMBO_PICT.TabStop = True
        '
        'CHECKED_COMBO_BTN_DROPDOWN
        '
        Me.CHECKED_COMBO_BTN_DROPDOWN.BackColor = System.Drawing.SystemColors.Control
        Me.CHECKED_COMBO_BTN_DROPDOWN.Cursor = System.Windows.Forms.Cursors.Default
        Me.CHECKED_COMBO_BTN_DROPDOWN.Dock = System.Windows.Forms.DockStyle.Right
        Me.CHECKED_COMBO_BTN_DROPDOWN.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CHECKED_COMBO_BTN_DROPDOWN.Image = CType(resources.GetObject("CHECKED_COMBO_BTN_DROPDOWN.Image"), System.Drawing.Image)
        Me.CHECKED_COMBO_BTN_DROPDOWN.Location = New System.Drawing.Point(267, 0)
        Me.CHECKED_COMBO_BTN_DROPDOWN.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.CHECKED_COMBO_BTN_DROPDOWN.Name = "CHECKED_COMBO_BTN_DROPDOWN"
        Me.CHECKED_COMBO_BTN_DROPDOWN.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CHECKED_COMBO_BTN_DROPDOWN.Size = New System.Drawing.Size(24, 24)
        Me.CHECKED_COMBO_BTN_DROPDOWN.TabIndex = 8
        Me.CHECKED_COMBO_BTN_DROPDOWN.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CHECKED_COMBO_BTN_DROPDOWN.UseVisualStyleBackColor = False
        Me.CHECKED_COMBO_BTN_DROPDOWN.Visible = False
        '
        'CHECKED_COMBO_LABEL
        '
        Me.CHECKED_COMBO_LABEL.BackColor = System.Drawing.Color.White
        Me.CHECKED_COMBO_LABEL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.CHECKED_COMBO_LABEL.Cursor = System.Windows.Forms.Cursors.Default
        Me.CHECKED_COMBO_LABEL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CHECKED_COMBO_LABEL.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.CHECKED_COMBO_LABEL.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CHECKED_COMBO_LABEL.Location = New System.Drawing.Point(0, 0)
        Me.CHECKED_COMBO_LABEL.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.CHECKED_COMBO_LABEL.Name = "CHECKED_COMBO_LABEL"
        Me.CHECKED_COMBO_LABEL.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CHECKED_COMBO_LABEL.Size = New System.Drawing.Size(291, 24)
        Me.CHECKED_COMBO_LABEL.TabIndex = 7
        Me.CHECKED_COMBO_LABEL.Visible = False
        '
        'CmdAccessories
        '
        Me.CmdAccessories.BackColor = System.Drawing.SystemColors.Control
        Me.CmdAccessories.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdAccessories.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.CmdAccessories.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdAccessories.Location = New System.Drawing.Point(345, 466)
        Me.CmdAccessories.Margin = New System.Windows.Forms.Padding(6, 4, 6, 4)
        Me.CmdAccessories.Name = "CmdAccessories"
        Me.CmdAccessories.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdAccessories.Size = New System.Drawing.Size(149, 48)
        Me.CmdAccessories.TabIndex = 51
        Me.CmdAccessories.Text = "Accesories selection"
        Me.CmdAccessories.UseVisualStyleBackColor = False
        '
        'Chk_No_Certif_Data
        '
        Me.Chk_No_Certif_Data.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Chk_No_Certif_Data.AutoSize = True
        Me.Chk_No_Certif_Data.Location = New System.Drawing.Point(7, 612)
        Me.Chk_No_Certif_Data.Name = "Chk_No_Certif_Data"
        Me.Chk_No_Certif_Data.Size = New System.Drawing.Size(138, NumberOfInputs)
        Me.Chk_No_Certif_Data.TabIndex = 52
        Me.Chk_No_Certif_Data.Text = "No Certif Data"
        Me.Chk_No_Certif_Data.UseVisualStyleBackColor = True
        Me.Chk_No_Certif_Data.Visible = False
        '
        'Chk_Qw_lh
        '
        Me.Chk_Qw_lh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Chk_Qw_lh.AutoSize = True
        Me.Chk_Qw_lh.Location = New System.Drawing.Point(7, 584)
        Me.Chk_Qw_lh.Name = "Chk_Qw_lh"
        Me.Chk_Qw_lh.Size = New System.Drawing.Size(78, NumberOfInputs)
        Me.Chk_Qw_lh.TabIndex = 53
        Me.Chk_Qw_lh.Text = "Qw l/h"
        Me.Chk_Qw_lh.UseVisualStyleBackColor = True
        Me.Chk_Qw_lh.Visible = False
        '
        'CKCOMBO_LIST2
        '
        Me.CKCOMBO_LIST2.BackColor = System.Drawing.Color.White
        Me.CKCOMBO_LIST2.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.CKCOMBO_LIST2.ForeColor = System.Drawing.Color.Black
        Me.CKCOMBO_LIST2.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "1", "2", "3", "4", "5", "1", "2", "3", "4", "5", "1", "2", "3", "4", "5", "1", "2", "3", "4", "5", "1", "2", "3", "4", "5"})
        Me.CKCOMBO_LIST2.Location = New System.Drawing.Point(766, 66)
        Me.CKCOMBO_LIST2.Margin = New System.Windows.Forms.Padding(4, 2, 4, 2)
        Me.CKCOMBO_LIST2.Name = "CKCOMBO_LIST2"
        Me.CKCOMBO_LIST2.Size = New System.Drawing.Size(293, 42)
        Me.CKCOMBO_LIST2.TabIndex = 50
        Me.CKCOMBO_LIST2.Visible = False
        '
        'AskMobil
        '
        Me.AcceptButton = Me.CmdNext
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.CmdBack
        Me.ClientSize = New System.Drawing.Size(1066, 639)
        Me.Controls.Add(Me.Chk_Qw_lh)
        Me.Controls.Add(Me.Chk_No_Certif_Data)
        Me.Controls.Add(Me.CmdAccessories)
        Me.Controls.Add(Me.CKCOMBO_LIST2)
        Me.Controls.Add(Me.CHECKED_COMBO_PICT)
        Me.Controls.Add(Me.ExtPressVal)
        Me.Controls.Add(Me.MTO_ACCESSORIES)
        Me.Controls.Add(Me.ModelsByCoil)
        Me.Controls.Add(Me.Text2)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.CmdBack)
        Me.Controls.Add(Me.Cmd_EXIT)
        Me.Controls.Add(Me.CmdNext)
        Me.Controls.Add(Me.Text0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(77, 106)
        Me.Margin = New System.Windows.Forms.Padding(6, 4, 6, 4)
        Me.MaximizeBox = False
        Me.Name = "AskMobil"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ASK_MOBIL"
        Me.CHECKED_COMBO_PICT.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' WithEvents lets Handles clauses attach to this button, which InitializeComponent creates and
    ''' places.
    ''' </summary>
    Public WithEvents CmdAccessories As System.Windows.Forms.Button
End Class
