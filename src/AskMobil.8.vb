' Lets the user fill in one position's inputs through a form whose labels, combo boxes and group
' boxes are built at run time by New2 and laid out by SizeOnTexts. Each control's Tag holds its
' input index, and the change handlers pass that index to AtChange. CLICKSTOP is set while
' AskMobil_Load fills the lists, so those changes do not reach AtChange. On close, the chosen
' names, defaults and coil options are written into inp(ActualPos), unless the user confirms
' leaving with the window's close box. Parm.PressedKey decides which path closing takes: Load sets
' it to 31111 and the Enter key sets it to 4.
Option Compare Text
Partial Class AskMobil
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' Commits the form's choices into inp(ActualPos) when it closes. The only exception is a user
	''' close while PressedKey is still 31111: answering No cancels the close, answering Yes leaves
	''' without storing anything.
	''' </summary>
	Private Sub AskMobil_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		Dim i As Integer
		' This uses And rather than AndAlso, so both conditions are always evaluated.
		If e.CloseReason = CloseReason.UserClosing And Parm.PressedKey = 31111 Then
			If MsgBox("EXIT?", MsgBoxStyle.Critical Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
				
			Else
				e.Cancel = True
			End If
			Exit Sub
		End If
		
		
		i = idxFanType
		' Reads the fan type name from the selected item, so the fan type list must have a
		' selection when the form closes.
		SelectedFanTypeName = lst(i).Items(lst(i).SelectedIndex)
		Give_SelectedEsecuzName()
		Give_Selected_NumOfCoils_Name()
		Give_SelectedMotorTypeName()
		' FirstTime2T and FirstTime4T are cleared after their first use, so the Risc TE/ITU
		' defaults are seeded only once for each coil count. After that, values the user entered
		' are kept.
		If inp(ActualPos).NumOfCoils = 1 Then
			If FirstTime2T Then
				inp(ActualPos).Risc.TE = DefaultRiscTE2T
				inp(ActualPos).Risc.ITU = DefaultRiscTU2T
				FirstTime2T = False
			End If
		Else
			If FirstTime4T Then
				inp(ActualPos).Risc.TE = DefaultRiscTE4T
				inp(ActualPos).Risc.ITU = DefaultRiscTU4T
				FirstTime4T = False
			End If
		End If
		
		
		
		' WAS_ATLAS remembers that the previous close was one of these two series. The ATLAS
		' defaults are therefore applied only on entering the series. Leaving the series resets
		' the flag, so coming back reapplies them. Because this block runs after the coil
		' defaults, it overrides them.
		If IS_ATLAS Or IS_ATLAS_ECM Then
			If WAS_ATLAS = True Then
			Else
				inp(ActualPos).Risc.TE = DefaultRiscTE_ATLAS
				inp(ActualPos).Risc.ITU = DefaultRiscTU_ATLAS
				inp(ActualPos).Risc.TS = DefaultRiscTS_ATLAS
				WAS_ATLAS = True
			End If
		Else
			WAS_ATLAS = False
		End If
		
		' Keeps ITU below TE. For example, TE 45 with ITU 50 becomes ITU 35. Values where ITU is
		' equal to or less than TE are left untouched.
		If inp(ActualPos).Risc.ITU > inp(ActualPos).Risc.TE Then
			inp(ActualPos).Risc.ITU = inp(ActualPos).Risc.TE - 10.0!
		End If
		
		
		' When DatAzzer is 1, every Raff and Risc quantity listed here is zeroed, along with UR1
		' and TH. This runs after the defaults above, so it also wipes them. AskMobil_Load sets
		' DatAzzer to 2 before LoadData.
		If DatAzzer = 1 Then
			inp(ActualPos).Raff.PRI = 0
			inp(ActualPos).Raff.PSI = 0
			inp(ActualPos).Raff.TS = 0
			
			inp(ActualPos).UR1 = 0
			inp(ActualPos).TH = 0
			
			inp(ActualPos).Raff.TE = 0
			
			inp(ActualPos).Raff.ITU = 0
			inp(ActualPos).Raff.IQWI = 0
			inp(ActualPos).Raff.IDPWI = 0
			
			inp(ActualPos).Risc.PSI = 0
			inp(ActualPos).Risc.TS = 0
			inp(ActualPos).Risc.TE = 0
			inp(ActualPos).Risc.ITU = 0
			inp(ActualPos).Risc.IQWI = 0
			inp(ActualPos).Risc.IDPWI = 0
			
			inp(ActualPos).Raff.PR = 0
			inp(ActualPos).Raff.PS = 0
			inp(ActualPos).Raff.IQW = 0
			inp(ActualPos).Raff.IDPW = 0
			
			inp(ActualPos).Risc.PS = 0
			inp(ActualPos).Risc.IQW = 0
			inp(ActualPos).Risc.IDPW = 0
			
		End If
		
		' Accessory pieces are copied only when the current position is the last one
		' (NumOfPositions) and is not position 1. The request flag is cleared in every case.
		If IsNewPosRequested Then
			If ActualPos <> InOff.NumOfPositions Then
				
			Else
				If Not ActualPos = 1 Then
					Call Set_Accessory_Pieces_for_New_Position()
				End If
			End If
			IsNewPosRequested = False
		End If
		
		' CoilOption starts at 0 and is taken from the coil option list only under the conditions
		' below. A ResaMax of -3 forces at least 1, so SelectedIndex 0 is stored as 1.
		inp(ActualPos).CoilOption = 0
		If idxCoilOption > 0 Then
			If DPW_CHART Then
				inp(ActualPos).CoilOption = lst(idxCoilOption).SelectedIndex
			End If
			If inp(ActualPos).ResaMax = -1 Then
				inp(ActualPos).CoilOption = lst(idxCoilOption).SelectedIndex
			End If
			If inp(ActualPos).ResaMax = -3 Then
				inp(ActualPos).CoilOption = lst(idxCoilOption).SelectedIndex
				If inp(ActualPos).CoilOption = 0 Then
					inp(ActualPos).CoilOption = 1
				End If
			End If
		Else
			' Without a coil option list, the value comes from ModelsByCoil, but only while it is
			' visible and ResaMax is -1.
			If ModelsByCoil.Visible Then
				If inp(ActualPos).ResaMax = -1 Then
					inp(ActualPos).CoilOption = ModelsByCoil.SelectedIndex
				End If
			End If
		End If
		
		' These series always store ExtPressIdx as 0, which also skips the noise level check
		' below.
		If IS_CVP Or IS_CVP_ECM Or IS_CRR_ECM Or IS_CRR Or IS_CFR Or IS_CFF_ECM Or IS_CCN Or IS_CCN_ECM Or IS_SK Or IS_SKECM Or IS_SKJECM Then
			inp(ActualPos).ExtPressIdx = 0
		End If
		
		' An external pressure choice and a maximum noise level cannot both be kept. The noise
		' value is cleared, its list is reset to the first entry if enabled, and the user is told
		' why.
		If inp(ActualPos).ExtPressIdx > 0 Then
			If idxMaxNoiseLevel > 0 Then
				
				If inp(ActualPos).dBa_Dat = 0 Then
				Else
					If lst(idxMaxNoiseLevel).Enabled Then
						lst(idxMaxNoiseLevel).SelectedIndex = 0
					End If
					inp(ActualPos).dBa_Dat = 0
					MsgBox(lbl(idxMaxNoiseLevel).Text & vbCr & "not available with" & vbCr & lbl(idxExtPress).Text)
				End If
			End If
		End If
		
		If IS_SK Or IS_SKECM Or IS_SKJECM Then
			SAVE_SK_VERSION()
		End If
	End Sub
#End Region 
#Region "Upgrade Support "
	''' <summary>
	''' Text0 to Text2 report their own index, 0 to 2, to AtChange, just as the combo boxes report
	''' their Tag.
	''' </summary>
	Private Sub text0_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text0.TextChanged
		AtChange(0)
	End Sub
	
	Private Sub text1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.TextChanged
		AtChange(1)
	End Sub
	
	Private Sub text2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text2.TextChanged
		AtChange(2)
	End Sub
	
	''' <summary>
	''' Selecting all the text on entry means typing replaces the old value instead of appending to
	''' it.
	''' </summary>
	Private Sub text0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text0.Enter
		Text0.SelectAll()
	End Sub
	
	Private Sub text1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.Enter
		Text1.SelectAll()
	End Sub
	
	Private Sub text2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text2.Enter
		Text2.SelectAll()
	End Sub
#End Region 
	''' <summary>
	''' The fan type list's item height is 36 while dropped down and returns to 20 once closed. The
	''' other lists are left unchanged.
	''' </summary>
	Private Sub LST_DropDownClosed(ByVal eventSender As System.Object, ByVal e As System.EventArgs)
		Dim cmb As MyComboBox = eventSender
		Dim Index As Integer = cmb.Tag
		If Index = idxFanType Then
			cmb.ItemHeight = 20
		End If
	End Sub
	
	Private Sub LST_DropDown(ByVal eventSender As System.Object, ByVal e As System.EventArgs)
		Dim cmb As MyComboBox = eventSender
		Dim Index As Integer = cmb.Tag
		If Index = idxFanType Then
			cmb.ItemHeight = 36
		End If
	End Sub
	
	''' <summary>
	''' The Tag is the input index. For the coil count, the current Esecuz description is saved
	''' before AtChange runs. It stays "" if there is no Esecuz list, it is empty, or nothing is
	''' selected. The remembered indices are updated even while CLICKSTOP is set; only the call to
	''' AtChange is suppressed.
	''' </summary>
	Private Sub LST_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal e As System.EventArgs)
		Dim cmb As MyComboBox = eventSender
		Dim Index As Integer = cmb.Tag
		If Index = idxNumOfCoils Then
			Previous_ESECUZ_Descr = ""
			If idxEsecuz > 0 Then
				If lst(idxEsecuz).Items.Count > 0 Then
					If lst(idxEsecuz).SelectedIndex < 0 Then
					Else
						Previous_ESECUZ_Descr = lst(idxEsecuz).Items(lst(idxEsecuz).SelectedIndex).ToString
					End If
				End If
			End If
		End If
		If Index = idxFanType Then
			Actual_FanType_SelectedIndex = cmb.SelectedIndex
		End If
		If Index = idxResaMax Then
			Actual_ResaMax_SelectedIndex = cmb.SelectedIndex
		End If
		If Index = idxSpeed Then
			Actual_Speed_SelectedIndex = cmb.SelectedIndex
		End If
		If CLICKSTOP Then Exit Sub
		AtChange(Index)
	End Sub
	
	''' <summary>
	''' Enter sets PressedKey to 4 before closing, so FormClosing skips the exit prompt and commits
	''' the inputs.
	''' </summary>
	Private Sub AskMobil_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If KeyCode = System.Windows.Forms.Keys.Enter Then
			eventArgs.Handled = True
			
			Parm.PressedKey = 4
			
			
			Me.Close()
		Else
			
		End If
		
	End Sub
	
	''' <summary>
	''' Builds the control arrays: Frame1 uses indices 1 to 4, and lbl and lst use 0 to
	''' NumberOfInputs. Each control's Tag is its index, which the shared handlers rely on, and
	''' every click goes to lbl_Click. tx1 maps slots 0 to 2 to the text boxes and slot 3 to
	''' ExtPressVal, so only indices 0 to 3 can be used with tx1.
	''' </summary>
	Private Sub New2()
		
		Dim idx As Short
		
		For idx = 1 To 4
			Frame1(idx) = New System.Windows.Forms.GroupBox
			Me.Controls.Add(Frame1(idx))
			Frame1(idx).BackColor = System.Drawing.SystemColors.Control
			Frame1(idx).ForeColor = System.Drawing.SystemColors.ControlText
			Frame1(idx).Name = "Frame1" & CStr(idx)
			Frame1(idx).Tag = idx
			Frame1(idx).Padding = New System.Windows.Forms.Padding(0)
			Frame1(idx).TabStop = False
			AddHandler Frame1(idx).Click, New System.EventHandler(AddressOf lbl_Click)
		Next idx
		
		For idx = 0 To NumberOfInputs
			lbl(idx) = New System.Windows.Forms.Label
			Me.Controls.Add(lbl(idx))
			lbl(idx).Font = New System.Drawing.Font("Microsoft Sans Serif", 15!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
			lbl(idx).ForeColor = System.Drawing.SystemColors.ControlText
			lbl(idx).Size = New System.Drawing.Size(321, 24)
			lbl(idx).Name = "Label" & CStr(idx)
			lbl(idx).Tag = idx
			AddHandler lbl(idx).Click, New System.EventHandler(AddressOf lbl_Click)
		Next idx
		For idx = 0 To NumberOfInputs
			lst(idx) = New MyComboBox
			lst(idx).BackColor = System.Drawing.Color.White
			lst(idx).ForeColor = System.Drawing.Color.Black
			lst(idx).DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
			lst(idx).Font = New System.Drawing.Font("Microsoft Sans Serif", 15!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
			lst(idx).Name = "lst" & CStr(idx)
			lst(idx).Size = New System.Drawing.Size(combo_width, 24)
			lst(idx).Tag = idx
			lst(idx).IntegralHeight = False
			Me.Controls.Add(lst(idx))
			AddHandler lst(idx).SelectedIndexChanged, New System.EventHandler(AddressOf LST_SelectedIndexChanged)
			AddHandler lst(idx).MeasureItem, New System.Windows.Forms.MeasureItemEventHandler(AddressOf LST_MeasureItem)
			AddHandler lst(idx).DrawItem, New System.Windows.Forms.DrawItemEventHandler(AddressOf LST_DrawItem)
			AddHandler lst(idx).DropDownClosed, New System.EventHandler(AddressOf LST_DropDownClosed)
			AddHandler lst(idx).DropDown, New System.EventHandler(AddressOf LST_DropDown)
			AddHandler lst(idx).Click, New System.EventHandler(AddressOf lbl_Click)
		Next idx
		
		tx1(0) = Text0
		tx1(1) = Text1
		tx1(2) = Text2
		tx1(3) = ExtPressVal
		
		For idx = 0 To 3
			tx1(idx).BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
		Next idx
		
	End Sub
	''' <summary>
	''' Mirrors the check box into the Qw_lh flag, which AskMobil_Load resets to False.
	''' </summary>
	Private Sub Chk_Qw_lh_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_Qw_lh.CheckedChanged
		If Chk_Qw_lh.Checked Then
			Qw_lh = True
		Else
			Qw_lh = False
		End If
	End Sub
	''' <summary>
	''' Mirrors the check box into No_Certif_Data, which AskMobil_Load also resets to False.
	''' </summary>
	Private Sub Chk_No_Certif_Data_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Chk_No_Certif_Data.CheckedChanged
		If Chk_No_Certif_Data.Checked Then
			No_Certif_Data = True
		Else
			No_Certif_Data = False
		End If
	End Sub
#Region "LOAD"
	
	''' <summary>
	''' Load first hides and clears lists 1 to NumberOfInputs (index 0 is kept), then fills them
	''' through LoadData and FixData_atLoad_or_atChangPos. During this, CLICKSTOP is -1 (True), so
	''' the resulting selection changes do not call AtChange. Setting PressedKey to 31111 makes a
	''' later window close ask for confirmation.
	''' </summary>
	Private Sub AskMobil_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		Dim idx As Short
		Dim pt As System.Drawing.Point
		
		
		Try
			
			Qw_lh = False
			No_Certif_Data = False
			AccesoriesSelection = False
			Parm.PressedKey = 31111
			Me.SuspendLayout()
			
			CLICKSTOP = -1
			For idx = 0 To 3
				tx1(idx).Visible = False
			Next
			For idx = 1 To NumberOfInputs
				lst(idx).Visible = False
				lst(idx).Items.Clear()
			Next
			For idx = 1 To NumberOfInputs
				lbl(idx).Visible = False
			Next
			
			DatAzzer = 2
			LoadData()
			
			CLICKSTOP = -1
			FixData_atLoad_or_atChangPos()
			CLICKSTOP = -1
			
			Call SetFormIcon(Me)
			
			
			' Only Top is set. It centres the form vertically on the working area of the screen
			' containing point (100,100).
			pt.X = 100
			pt.Y = 100
			Me.Top = (Screen.GetWorkingArea(pt).Height - Me.Height) / 2
			CLICKSTOP = 0
			
			Me.ResumeLayout()
			' Focus returns to the last modified input: its combo if enabled and visible,
			' otherwise its text box, but only for indices 1 and 2. With LastModified at 0 or
			' below, focus goes to CmdNext.
			If LastModified > 0 Then
				If lst(LastModified).Enabled And lst(LastModified).Visible Then
					lst(LastModified).Select()
				Else
					If LastModified > 2 Then
					Else
						If tx1(LastModified).Enabled And tx1(LastModified).Visible Then
							tx1(LastModified).Select()
						End If
					End If
				End If
			Else
				CmdNext.Select()
			End If
			
			If IS_SKECM Or IS_SKJECM Then
				lst(idxEsecuz).Enabled = True
			End If
			
		Catch e As Exception
			' Any failure during load records error code 54 and shows the exception text.
			FANCOIL_SELECTION_ERROR_CODE = 54
			Call DoMsgBox(CStr(e.ToString), 30000)
			
		End Try
	End Sub
	Private Sub CKCOMBO_LIST2_Height_Set()
		' Sizes the list to show every item without scrolling: item count × height of item 0 + 4.
		' For example, 5 items of 17 pixels give 89.
		CKCOMBO_LIST2.Height = CKCOMBO_LIST2.Items.Count * CKCOMBO_LIST2.GetItemHeight(0) + 4
	End Sub
	''' <summary>
	''' Places each input's combo or text box to the right of its label and hands out tab indices in
	''' input order, then stacks the four frames and sizes the form around them.
	''' </summary>
	Private Sub SizeOnTexts()
		
		Dim idx As Short
		Dim Width_H As Single
		Dim TabIndex As Short
		
		TabIndex = 0
		For idx = 0 To LastInput
			' The noise level combo is narrower, and its label grows by the difference so the
			' right edges line up. For example, combo_width 200 and combo_width2 120 widen the
			' label by 80.
			If idx = idxMaxNoiseLevel Then
				lbl(idx).Width = lbl(idx - 1).Width + combo_width - combo_width2
				lst(idx).Width = combo_width2
				lst(idx).DropDownWidth = combo_width2
				
			Else
				If idx >= idxNumOfCoils Then
					lst(idx).DropDownWidth = lst(idx).Width
				End If
			End If
			
			' idxPowerDat0 is neither positioned nor given a tab index. Position name and unit
			' count use tx1(idx), so those indices must fall within 0 to 3.
			If idx = idxPowerDat0 Then
				
			ElseIf idx = idxPosizNam Or idx = idxNumUnit Then 
				
				tx1(idx).Left = lbl(idx).Left + lbl(idx).Width
				tx1(idx).TabIndex = TabIndex
				TabIndex = TabIndex + 1
				
			Else
				lst(idx).Left = lbl(idx).Left + lbl(idx).Width
				lst(idx).TabIndex = TabIndex
				TabIndex = TabIndex + 1
				
			End If
			
			If idx = idxExtPress Then
				ExtPressVal.Left = lbl(idx).Left + lbl(idx).Width
				ExtPressVal.TabIndex = TabIndex
				TabIndex = TabIndex + 1
			End If
			
			
			' The checked-combo controls that sit over the Esecuz input take the tab stops right
			' after it.
			If idx = idxEsecuz Then
				CHECKED_COMBO_BTN_DROPDOWN.TabIndex = TabIndex
				TabIndex = TabIndex + 1
				CHECKED_COMBO_LABEL.TabIndex = TabIndex
				TabIndex = TabIndex + 1
				CHECKED_COMBO_PICT.TabIndex = TabIndex
				TabIndex = TabIndex + 1
				CKCOMBO_LIST2.TabIndex = TabIndex
				TabIndex = TabIndex + 1
				MTO_ACCESSORIES.TabIndex = TabIndex
				TabIndex = TabIndex + 1
			End If
			
		Next idx
		
		CmdNext.TabIndex = TabIndex
		TabIndex = TabIndex + 1
		
		Cmd_EXIT.TabIndex = TabIndex
		TabIndex = TabIndex + 1
		
		CmdBack.TabIndex = TabIndex
		TabIndex = TabIndex + 1
		
		CmdAccessories.TabIndex = TabIndex
		TabIndex = TabIndex + 1
		
		If IsDLL_TEST Then
			CmdAccessories.Visible = False
		Else
			If IsUser("MELREMEX") Then
				CmdAccessories.Visible = True
			Else
				CmdAccessories.Visible = False
			End If
		End If
		
		
		
		' ExtPressVal takes the parent, position and size of its combo, so it covers that combo in
		' the same spot.
		If idxExtPress > 0 Then
			With ExtPressVal
				idx = idxExtPress
				.Parent = lst(idx).Parent
				.Left = lst(idx).Left
				.Top = lst(idx).Top
				.Height = lst(idx).Height
				.Width = lst(idx).Width
				
			End With
		End If
		
		' Every frame's width comes from input 3's label plus combo, with a gap on each side.
		Width_H = (lbl(3).Width + lst(3).Width) + 2 * H_gap
		For idx = 1 To 4
			Frame1(idx).Left = H_gap
			Frame1(idx).Width = Width_H
		Next
		
		
		If IsDLL_TEST Then
			Frame1(1).Visible = False
			Frame1(1).Top = V_gap
			Frame1(1).Height = 0
			
		Else
			' For the listed users or the ATLAS program version, the position list and unit count
			' are hidden, and frame 1 ends at the position name instead of the unit count.
			If IsUser("HITACHI CARRIER HOVAL CLIMAVEN RHOSS KAMPMANN AIRWELL HIDRIA LENNOX GARRINIX MTA") OrElse ATLAS_PROGRAM_VERSION Then
				
				lbl(idxPosizsList).Visible = False
				lst(idxPosizsList).Visible = False
				lbl(idxNumUnit).Visible = False
				tx1(idxNumUnit).Visible = False
				tx1(idxPosizNam).MaxLength = 40
				
				
				Frame1(1).Top = V_gap
				Frame1(1).Height = lbl(idxPosizNam).Top + lbl(idxPosizNam).Height + 2 * V_gap
				
			Else
				Frame1(1).Top = V_gap
				Frame1(1).Height = lbl(idxNumUnit).Top + lbl(idxNumUnit).Height + 2 * V_gap
				
			End If
		End If
		Frame1(2).Top = Frame1(1).Top + Frame1(1).Height
		If idxCoilOption > 0 Then
			idx = idxCoilOption
		Else
			idx = idxResaMaxModel
		End If
		' Frame 2 ends at the coil option row, or at the ResaMaxModel row when there is no coil
		' option input.
		Frame1(2).Height = lbl(idx).Top + lbl(idx).Height + 2 * V_gap
		Frame1(3).Top = Frame1(2).Top + Frame1(2).Height
		Frame1(3).Height = lbl(LastInput).Top + lbl(LastInput).Height + 2 * V_gap
		Frame1(4).Top = Frame1(3).Top + Frame1(3).Height
		Frame1(4).Height = CmdNext.Height + V_gap * 4
		
		If idxEsecuz >= 0 Then
			With CHECKED_COMBO_PICT
				idx = idxEsecuz
				.Parent = lst(idx).Parent
				.Left = lst(idx).Left
				.Top = lst(idx).Top
				.Height = lst(idx).Height
				.Width = lst(idx).Width
				
			End With
			
			With CKCOMBO_LIST2
				
				' CKCOMBO_LIST2 is placed in its container's coordinates by adding the picture
				' box's parent offset, so it opens just below the picture box. It is 20 pixels
				' narrower than the picture box.
				.Left = CHECKED_COMBO_PICT.Left + CHECKED_COMBO_PICT.Parent.Left
				.Width = CHECKED_COMBO_PICT.Width - 20
				.Top = CHECKED_COMBO_PICT.Top + CHECKED_COMBO_PICT.Height + CHECKED_COMBO_PICT.Parent.Top
				
				CKCOMBO_LIST2_Height_Set()
				
				.ScrollAlwaysVisible = False
			End With
			
			With MTO_ACCESSORIES
				idx = idxEsecuz
				.Parent = lst(idx).Parent
				.Left = lst(idx).Left
				.Top = lst(idx).Top
				.Height = lst(idx).Height
				.Width = lst(idx).Width
				
			End With
			
		End If
		
		' The form's size adds the non-client border (window size minus client size) to the frame
		' layout.
		Me.Width = Width_H + (Me.Width - Me.ClientRectangle.Width) + 2 * H_gap
		Me.Height = Frame1(4).Top + Frame1(4).Height + (Me.Height - Me.ClientRectangle.Height) + V_gap
		
		
		CmdNext.Parent = Frame1(4)
		CmdAccessories.Parent = Frame1(4)
		CmdBack.Parent = Frame1(4)
		Cmd_EXIT.Parent = Frame1(4)
		
		CmdNext.Top = 2.5 * V_gap
		Cmd_EXIT.Top = CmdNext.Top
		CmdBack.Top = CmdNext.Top
		CmdAccessories.Top = CmdNext.Top
		
		' The buttons sit in frame 4, right-aligned and placed right to left: Next, Back, Exit,
		' then Accessories.
		CmdNext.Left = Width_H - H_gap - CmdNext.Width
		CmdBack.Left = CmdNext.Left - CmdBack.Width - H_gap
		Cmd_EXIT.Left = CmdBack.Left - Cmd_EXIT.Width - H_gap
		CmdAccessories.Left = Cmd_EXIT.Left - CmdAccessories.Width - H_gap
		
	End Sub
#End Region 
#Region "extPressVisible"
	''' <summary>
	''' The maximum allowed pressure depends on the series flags, and later checks win. If no flag
	''' matches, the maximum stays 0, so any value above 0.1 is cut back to 0. For example, with
	''' IS_MTL_ECM, typing 150 shows a message and sets the text to "120". That raises this handler
	''' again, so AtChange runs for the corrected value and again for the outer call.
	''' </summary>
	Private Sub ExtPressVal_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExtPressVal.TextChanged
		Dim TmpExtPress As Single
		Dim VentStaticPress As Single
		If CLICKSTOP Then Exit Sub
		
		If IS_MTL Then
			VentStaticPress = 400
		End If
		If IS_MTL_ECM Then
			VentStaticPress = 120
		End If
		If IS_CRSL_ECM Then
			VentStaticPress = 80
		End If
		
		If IsUser("MELREMEX") Then
			If IS_CRC Or IS_CRC_ECM Then
				VentStaticPress = 50
			End If
		End If
		
		TmpExtPress = DecP(ExtPressVal.Text)
		If TmpExtPress > (VentStaticPress + 0.1) Then
			MsgBox(lbl(idxExtPress).Text & ":  MAX = " & VentStaticPress & " !")
			ExtPressVal.Text = Format(VentStaticPress, "0")
		ElseIf TmpExtPress < 0 Then 
			MsgBox(lbl(idxExtPress).Text & " < 0 !")
			ExtPressVal.Text = "0"
		End If
		AtChange(idxExtPress)
	End Sub
#End Region 
	''' <summary>
	''' Each item is measured with a " - " prefix. If it is wider than the client width minus 4, the
	''' item gets a taller height of V_gap × 4, which leaves room for it to wrap.
	''' </summary>
	Private Sub LST_MeasureItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs)
		Dim idx As Integer
		If sender.Tag = idxFanType Then
			idx = Actual_FanType_SelectedIndex
		End If
		If sender.Tag = idxResaMax Then
			idx = Actual_ResaMax_SelectedIndex
		End If
		If sender.Tag = idxSpeed Then
			idx = Actual_Speed_SelectedIndex
		End If
		
		Dim lst As MyComboBox = sender
		Dim s As String  = sender.Items(e.Index)
		Dim ss As SizeF : ss.Height = 1
		Dim w As Integer = lst.ClientRectangle.Width
		s = " - " & s
		ss = e.Graphics.MeasureString(s, lst.Font)
		If ss.Width > (lst.ClientRectangle.Width - 4) Then
			
			e.ItemHeight = V_gap * 4
		Else
			e.ItemHeight = NumberOfInputs
		End If
		lst(e.Index) = e.ItemHeight
	End Sub
	''' <summary>
	''' Index -1 means there is no item to draw. The closed box and the edit part draw a single line
	''' cut off with an ellipsis. Dropped-down items get a black border and vertically centred text,
	''' inset 6 pixels on each side. DrawString wraps that text inside the rectangle, using the
	''' height set in LST_MeasureItem.
	''' </summary>
	Private Sub LST_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
		Dim lst As MyComboBox = sender
		If e.Index < 0 Then
			Exit Sub
		End If
		Dim s As String = lst.Items(e.Index)
		e.DrawBackground()
		If lst.DroppedDown = False Or e.State = System.Windows.Forms.DrawItemState.ComboBoxEdit Then
			
			Dim tf As System.Windows.Forms.TextFormatFlags = (System.Windows.Forms.TextFormatFlags.EndEllipsis)
			System.Windows.Forms.TextRenderer.DrawText(e.Graphics, s, e.Font, e.Bounds, e.ForeColor, tf)
		Else
			Using pn As New System.Drawing.Pen(Color.Black, 1), br As New Drawing.SolidBrush(e.ForeColor), sf As New Drawing.StringFormat()
				e.Graphics.DrawRectangle(pn, e.Bounds)
				
				sf.LineAlignment = Drawing.StringAlignment.Center
				sf.Alignment = Drawing.StringAlignment.Near
				e.Graphics.DrawString(s, e.Font, br, Rectangle.Inflate(e.Bounds, -6, 0), sf)
			End Using
			
		End If
		
	End Sub
End Class
