' Refreshes the form's controls from the stored data of the current position, inp(ActualPos), when
' the form loads or the position changes. FixData_atLoad_or_atChangPos drives the refresh. It
' brings out-of-range stored codes back into range, selects the matching list items, and then
' calls helpers that apply family- and user-specific locks for motor type, speeds, SK, ATLAS, CCN,
' CRS and MTL. Stored codes are 1-based while list indexes are 0-based, so most selections use the
' code minus one. A list is often enabled just long enough to set its selection and then disabled,
' which leaves a forced value visible but locked. Option Compare Text makes string comparisons and
' InStr in this file case-insensitive.
Option Compare Text

Partial Friend Class AskMobil
	Inherits System.Windows.Forms.Form

	Private Sub FixData_atLoad_or_atChangPos()

		Dim ValueProva As Short
		Dim OldValofClickStop As Short

		' CLICKSTOP is saved and held at -1 while the controls are set. It is restored after the
		' Try block, so an error caught below still leaves it restored.
		OldValofClickStop = CLICKSTOP
		CLICKSTOP = -1

		Try

			' A negative idxEsecuz means the form has no version list, so that list and the
			' alternative version controls are all hidden.
			If idxEsecuz < 0 Then
				Me.MTO_ACCESSORIES.Visible = False
				Me.CHECKED_COMBO_BTN_DROPDOWN.Visible = False
				Me.CHECKED_COMBO_LABEL.Visible = False
				Me.CHECKED_COMBO_PICT.Visible = False
				Me.CKCOMBO_LIST2.Visible = False
			Else
				' MTL families show the MTO accessories control in place of the version list. CVP,
				' CFF ECM and MELREMEX CCN/CRC fill the checked combo list with their version
				' descriptions, and every other case goes through SetEsecuzVisible.
				If IS_MTL() Or IS_MTL_ECM() Then ' ##############
					Me.MTO_ACCESSORIES.Visible = True
					Me.CHECKED_COMBO_BTN_DROPDOWN.Visible = False
					Me.CHECKED_COMBO_LABEL.Visible = False
					Me.CHECKED_COMBO_PICT.Visible = False
					Me.CKCOMBO_LIST2.Visible = False
					lst(idxEsecuz).Visible = False
					Set_MTO_ACCESSORIES_State()

				ElseIf IS_CVP() Or IS_CVP_ECM() Then ' ############## CVP
					CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CVP()

				ElseIf IS_CFF_ECM() Then ' ############## CFF ECM
					CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CFF()

				ElseIf IsUser("MELREMEX") Then
					If IS_CCN() Or IS_CCN_ECM() Then
						CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CCN_Melremex()
					ElseIf IS_CRC() Or IS_CRC_ECM() Then
						CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CRC_Melremex()
					Else
						SetEsecuzVisible()
					End If
				Else
					SetEsecuzVisible()
				End If
			End If

			If IS_MTL() Or IS_MTL_ECM() Then ' ##############
				Set_MTO_ACCESSORIES_State()
			End If

			If IS_CVP() Or IS_CVP_ECM() Or IS_CFF_ECM() Then ' ###########
				' The checked combo is loaded from the stored Esecuz code, and the code is then
				' rebuilt from that combo state.
				CKCOMBO_LIST2_Set_State_From_Esecuz_Code()
				CKCOMBO_LIST2_Set_Esecuz_Code_From_State()
			End If
			If (IS_CCN() Or IS_CRC() Or IS_CCN_ECM() Or IS_CRC_ECM()) And IsUser("MELREMEX") Then ' ###########
				CKCOMBO_LIST2_Set_State_From_Esecuz_Code()
				CKCOMBO_LIST2_Set_Esecuz_Code_From_State()
			End If

			Dim fuksoyJ As Short


			' These families, and MELREMEX CCN/CRC/CRS, never select Esecuz through its combo
			' here.
			If IS_CVP() Or IS_CVP_ECM() Or IS_CFF_ECM() Or IS_CRR_ECM() Then '######################
			Else


				If (IS_CCN() Or IS_CRC() Or IS_CCN_ECM() Or IS_CRC_ECM()) And IsUser("MELREMEX") Then ' ###########
					' Do NOT Execute nothing
				Else
					If idxEsecuz >= 0 Then

						If (IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM()) And IsUser("MELREMEX") Then
							' Do NOT Execute nothing
						Else
							' Esecuz is a 1-based code, so Esecuz 3 with five items selects index
							' 2. A code larger than the item count is skipped, and a code of 0
							' gives index -1, which clears the selection.
							fuksoyJ = inp(ActualPos).Esecuz
							If fuksoyJ <= lst(idxEsecuz).Items.Count Then ' 18.02.06
								If lst(idxEsecuz).Enabled Then
									lst(idxEsecuz).SelectedIndex = fuksoyJ - 1
								Else
									lst(idxEsecuz).Enabled = True
									lst(idxEsecuz).SelectedIndex = fuksoyJ - 1
									lst(idxEsecuz).Enabled = False
								End If
							End If

							' If nothing ended up selected, the first version is chosen and the
							' stored code is reset to 1 to match it.
							If lst(idxEsecuz).Items.Count > 0 Then ' 18.02.06
								If lst(idxEsecuz).SelectedIndex < 0 Then
									If lst(idxEsecuz).Enabled Then
										lst(idxEsecuz).SelectedIndex = 0
									Else
										lst(idxEsecuz).Enabled = True

										lst(idxEsecuz).SelectedIndex = 0

										lst(idxEsecuz).Enabled = False
									End If

									inp(ActualPos).Esecuz = 1
								End If
							End If
						End If

					End If
				End If


			End If

			tx1(idxPosizNam).Text = RTrim(inp(ActualPos).Posiz)
			tx1(idxNumUnit).Text = inp(ActualPos).NumUnit

			With lst(idxPosizsList)
				.DropDownHeight = .ItemHeight * 20
				.DrawMode = System.Windows.Forms.DrawMode.Normal
				.Items.Clear()

				' Rebuilds the position list as "1) name", "2) name" and so on, for positions 1 to
				' NumOfPositions. A name containing Chr(0) is cleared first, because InStr returns
				' a non-zero position and that counts as True.
				For ValueProva = 1 To InOff.NumOfPositions
					If InStr(inp(ValueProva).Posiz, Chr(0)) Then inp(ValueProva).Posiz = "" ' per blanks !!!!!
					lst(idxPosizsList).Items.Add(Format(ValueProva, "0") & ") " & inp(ValueProva).Posiz)
				Next ValueProva

				' Positions are 1-based, so ActualPos 3 selects index 2. The same number is shown
				' after " N." in the labels, except that the listed users get a name label without
				' it.
				lst(idxPosizsList).SelectedIndex = ActualPos - 1
				lbl(idxNumUnit).Text = lblNumUnit & " N." & Format((lst(idxPosizsList).SelectedIndex + 1), "")

				If IsUser("DRAVIRIA CARRIER MILAZO TALTAVIO ZENROBEX WELNOTIA ZENVORO CYBETEC SYTANIX GARRINIX MTA") Then
					lbl(idxPosizNam).Text = lblPosizNam
				Else
					lbl(idxPosizNam).Text = lblPosizNam & " N." & Format((lst(idxPosizsList).SelectedIndex + 1), "")
				End If

			End With

			' For MELREMEX and FAIR, the stored FanType is first converted to the code shown in
			' the list and is converted back after the selection below.
			If IsUser("MELREMEX") Then : inp(ActualPos).FanType = MELREMEX_Give_Fantype_NO_Motor() : End If
			If IsUser("FAIR") Then : inp(ActualPos).FanType = FAIR_Give_Fantype_To_Show() : End If

			' Codes above 100 are kept as they are, and any other code outside 1 to 25 becomes 1.
			If inp(ActualPos).FanType > 100 Then
			ElseIf inp(ActualPos).FanType < 1 Or inp(ActualPos).FanType > 25 Then : inp(ActualPos).FanType = 1 : End If

			Dim JValue As Short
			Dim ValuesGoodValue, Value_inp_FanType As Short

			' The list index comes from searching Shown_FanTypes_Codes, which is 1-based. The loop
			' never exits early, so the last match wins: codes 3, 5, 8 with FanType 5 give index
			' 1. With no match, the first shown code is stored and index 0 is selected.
			Value_inp_FanType = inp(ActualPos).FanType
			ValuesGoodValue = -1
			For JValue = 1 To lst(idxFanType).Items.Count
				If Shown_FanTypes_Codes(JValue) = Value_inp_FanType Then ValuesGoodValue = JValue - 1
			Next JValue
			If ValuesGoodValue < 0 Then
				Value_inp_FanType = Shown_FanTypes_Codes(1)
				inp(ActualPos).FanType = Value_inp_FanType
				ValuesGoodValue = 0
			End If

			lst(idxFanType).SelectedIndex = ValuesGoodValue


			If IsUser("MELREMEX") Then : inp(ActualPos).FanType = MELREMEX_Give_Fantype_from_Motor() : End If
			If IsUser("FAIR") Then : inp(ActualPos).FanType = FAIR_Give_Fantype_from_Show() : End If

			' The stored MotorType is used directly as the 0-based list index.
			If idxMotorType > 0 Then : lst(idxMotorType).SelectedIndex = inp(ActualPos).MotorType
				MELREMEX_Give_Fantype_from_Motor() : End If

			Dim ValueSign As Short

			' ValueSign is a scratch value, reused below for the power, noise, glycol and air
			' selections. Here one coil selects index 0.
			ValueSign = inp(ActualPos).NumOfCoils - 1 ' LO USO PIU' AVANTI, QUINDI NON LO TOLGO !!! 

			' For FAIR, SK families set the coil list through their own routine instead of this
			' index.
			If (IS_SK() Or IS_SKECM()) And IsUser("FAIR") Then
				FAIR_NumOfCoils_To_Show()
			Else
				If idxNumOfCoils < 0 Then
				ElseIf lst(idxNumOfCoils).Enabled Then
					lst(idxNumOfCoils).SelectedIndex = ValueSign
				Else
					lst(idxNumOfCoils).Enabled = True
					lst(idxNumOfCoils).SelectedIndex = ValueSign
					lst(idxNumOfCoils).Enabled = False
				End If
			End If

			ChkQualiFun()
			' Only 0, -1, -2 and -3 are kept. Any other value becomes -1 under DLL test or for
			' ZENROBEX, and 0 otherwise.
			If inp(ActualPos).ResaMax = 0 Then
			ElseIf inp(ActualPos).ResaMax = -1 Then
			ElseIf inp(ActualPos).ResaMax = -2 Then
			ElseIf inp(ActualPos).ResaMax = -3 Then
			Else
				If IsDLL_TEST Then
					inp(ActualPos).ResaMax = -1
				Else
					If IsUser("ZENROBEX") Then
						inp(ActualPos).ResaMax = -1
					Else
						inp(ActualPos).ResaMax = 0
					End If
				End If
			End If

			If idxResaMax < 0 Then ' 14.01.03
				Actual_ResaMax_SelectedIndex = 1 ' STO SOLO USANDO PER IL REFRESH DI RESA MAX MODELS
			Else
				Dim Value_Idx_Proposto As Integer
				Dim Value_Idx_Min As Integer = 0
				Dim Value_Idx_Max As Integer = lst(idxResaMax).Items.Count - 1

				' ResaMax codes map to list indexes by sign, so 0 gives index 0 and -2 gives index
				' 2. The index is clamped to the list, so -3 with three items becomes index 2.
				Value_Idx_Proposto = -inp(ActualPos).ResaMax
				If Value_Idx_Proposto < Value_Idx_Min Then Value_Idx_Proposto = Value_Idx_Min
				If Value_Idx_Proposto > Value_Idx_Max Then Value_Idx_Proposto = Value_Idx_Max

				lst(idxResaMax).SelectedIndex = Value_Idx_Proposto
			End If

			' The speed list is built and selected before SetResaMaxModel and SetModelsByCoil run,
			' then rebuilt and reselected after them from the same stored speed.
			InsSpeeds() ' 20.12.05
			lst(idxSpeed).SelectedIndex = inp(ActualPos).speed - 1

			SetResaMaxModel()

			SetModelsByCoil() ' 20.12.05
			InsSpeeds()
			lst(idxSpeed).SelectedIndex = inp(ActualPos).speed - 1

			' PowerDat outside 1 to 2 becomes 1, and without a power list it is forced to 1. Code
			' 1 sets the total-power flag and code 2 the sensible-power flag.
			If inp(ActualPos).PowerDat < 1 Or inp(ActualPos).PowerDat > 2 Then : inp(ActualPos).PowerDat = 1 : End If
			ValueSign = inp(ActualPos).PowerDat - 1
			If idxPowerDat < 0 Then : inp(ActualPos).PowerDat = 1 ' 07.04.03
			ElseIf lst(idxPowerDat).Enabled Then : lst(idxPowerDat).SelectedIndex = ValueSign
			Else
				lst(idxPowerDat).Enabled = True : lst(idxPowerDat).SelectedIndex = ValueSign : lst(idxPowerDat).Enabled = False
			End If

			IsTotPower = (inp(ActualPos).PowerDat = 1)
			inp(ActualPos).IsSensPower = (inp(ActualPos).PowerDat = 2)


			' WaterDat codes 1, 2 and 3 set the flow, temperature and drop flags below. The noise
			' list takes dBa_Dat directly as its index, and dBa_Dat is zeroed when there is no
			' such list.
			lst(idxWaterDat).SelectedIndex = inp(ActualPos).WaterDat - 1
			If idxMaxNoiseLevel > 0 Then
				ValueSign = inp(ActualPos).dBa_Dat
				ValueProva = idxMaxNoiseLevel

				If lst(ValueProva).Enabled Then : lst(ValueProva).SelectedIndex = ValueSign
				Else
					lst(ValueProva).Enabled = True : lst(ValueProva).SelectedIndex = ValueSign : lst(ValueProva).Enabled = False
				End If
			Else
				inp(ActualPos).dBa_Dat = 0
			End If
			' GlycolConcIdx is already 0-based, so it is used as the index as it is.
			ValueSign = inp(ActualPos).GlycolConcIdx

			If lst(idxGlycolDat).Enabled Then : lst(idxGlycolDat).SelectedIndex = ValueSign
			Else
				lst(idxGlycolDat).Enabled = True : lst(idxGlycolDat).SelectedIndex = ValueSign : lst(idxGlycolDat).Enabled = False
			End If

			IsWaterFlow = (inp(ActualPos).WaterDat = 1)
			IsWaterTemp = (inp(ActualPos).WaterDat = 2)
			IsWaterDrop = (inp(ActualPos).WaterDat = 3) ' 11.12.05
			' When QualiFun is 1, the air data is left untouched. Otherwise AirDat is kept within
			' 1 to 2, selects the air list and sets the RH or TH flag.
			If inp(ActualPos).QualiFun = 1 Then
			Else ' 09.04.03
				If inp(ActualPos).AirDat < 1 Or inp(ActualPos).AirDat > 2 Then : inp(ActualPos).AirDat = 1 : End If
				ValueSign = inp(ActualPos).AirDat - 1

				If lst(idxAirDat).Enabled Then : lst(idxAirDat).SelectedIndex = ValueSign
				Else
					lst(idxAirDat).Enabled = True : lst(idxAirDat).SelectedIndex = ValueSign : lst(idxAirDat).Enabled = False
				End If

				IsAirRh = (inp(ActualPos).AirDat = 1)
				IsAirTh = (inp(ActualPos).AirDat = 2)
			End If
			' Without a DatAzzer list, DatAzzer defaults to 2.
			If idxDatAzzer > 0 Then : lst(idxDatAzzer).SelectedIndex = DatAzzer - 1
			Else
				DatAzzer = 2
			End If

			SetExtPress()
			SetEsecuz()
			' External pressure is shown either as a number in a text box or as a list index,
			' depending on EXT_PRESS_BY_TEXT_BOX. The list index is set only when the list has
			' items.
			If idxExtPress > 0 Then : If EXT_PRESS_BY_TEXT_BOX() Then
					ExtPressVal.Text = Format(inp(ActualPos).ExtPressIdx, "0")
				Else
					If lst(idxExtPress).Items.Count > 0 Then lst(idxExtPress).SelectedIndex = inp(ActualPos).ExtPressIdx
					lst(idxExtPress).Refresh() : End If
			End If

			SetMotorType()
			' These families force a single coil and lock the coil list, and CRR also locks the
			' version at code 1. For other families both lists are re-enabled here, before the
			' family routines below that may lock them again, so this order has to stay.
			If IS_CVP() Or IS_CVP_ECM() Or IS_CRR_ECM() Or IS_CFR() Or IS_CFF_ECM() Then ' ########################
				lst(idxNumOfCoils).Enabled = True : lst(idxNumOfCoils).SelectedIndex = 0 : inp(ActualPos).NumOfCoils = 1 : lst(idxNumOfCoils).Enabled = False
				ChkQualiFun()
			ElseIf IS_CRR() Then
				lst(idxNumOfCoils).Enabled = True : lst(idxNumOfCoils).SelectedIndex = 0 : inp(ActualPos).NumOfCoils = 1 : lst(idxNumOfCoils).Enabled = False
				ChkQualiFun()
				inp(ActualPos).Esecuz = 1
				lst(idxEsecuz).Enabled = True
				lst(idxEsecuz).SelectedIndex = 0
				lst(idxEsecuz).Enabled = False
			Else
				If idxNumOfCoils >= 0 Then lst(idxNumOfCoils).Enabled = True
				If idxEsecuz >= 0 Then lst(idxEsecuz).Enabled = True
			End If
			' Each family routine runs after the generic settings above and can override them.
			If IS_CCN() Or IS_CCN_ECM() Then : SetCCNParms() : End If
			If IS_CRSO() Or IS_CRSL() Then : Set_CRS_Parms() : End If
			If IS_CRS_ECM() Or IS_CRSL_ECM() Then : Set_CRS_Parms() : End If
			If IS_SK() Then : SetSkParms2() : End If
			If IS_SKECM() Then : SetSkParms2ECM() : End If
			If IS_SKJECM() Then : SetSkParms2ECM() : End If
			If ATLAS_PROGRAM_VERSION Then : Set_ATLAS_Parms() : End If
			If IS_MTL() Or IS_MTL_ECM() Then ' ##############
				Set_MTO_Parms()
			End If
			If IsUser("MELREMEX") Then : setEsecuz_Melremex() : CKCOMBO_LIST2_Set_SpeedRange_Melremex_at_Loasd() : End If

		Catch ex As Exception
			' Any error is reported with code 54 and shown as a message carrying the full
			' exception text. Controls set before the failure keep their values.
			FANCOIL_SELECTION_ERROR_CODE = 54
			Dim MsgErr As String = ex.ToString
			DoMsgBox(MsgErr, 30000)
		End Try
		CLICKSTOP = OldValofClickStop
	End Sub
	Private Sub SetMotorType()
		If idxMotorType > 0 Then
			' The motor is forced per family: MTL gets 0, while MTL ECM and MELREMEX SKJ ECM get
			' 1. The list stays editable only for the other families.
			If IsUser("MELREMEX") And IS_SKJECM() Then ' 22.02.2012
				inp(ActualPos).MotorType = 1
				lst(idxMotorType).Enabled = True : lst(idxMotorType).SelectedIndex = 1 : lst(idxMotorType).Enabled = False
			ElseIf IS_MTL() Then ' ##############
				inp(ActualPos).MotorType = 0
				lst(idxMotorType).Enabled = True : lst(idxMotorType).SelectedIndex = 0 : lst(idxMotorType).Enabled = False

			ElseIf IS_MTL_ECM() Then ' ##############
				inp(ActualPos).MotorType = 1
				lst(idxMotorType).Enabled = True : lst(idxMotorType).SelectedIndex = 1 : lst(idxMotorType).Enabled = False
			Else
				' Other families get an editable list that keeps the selection made by the load
				' routine.
				lst(idxMotorType).Enabled = True
			End If
		End If
	End Sub
	Private Sub InsSpeeds() ' 20.12.05
		Dim prova As Object
		Dim valsel As Object
		Def_Params_Of_Speed_Input()

		' Keeps the current selection across the rebuild. If nothing is selected, the stored speed
		' minus one is used instead. The items come from Shown_Speeds, with the count set by
		' Def_Params_Of_Speed_Input.
		valsel = lst(idxSpeed).SelectedIndex
		If valsel < 0 Then valsel = inp(ActualPos).speed - 1
		lst(idxSpeed).Items.Clear()
		For prova = 1 To NunOfInputSpeeds
			lst(idxSpeed).Items.Add((Shown_Speeds(prova)))
		Next prova

		Dim ResaMax_Old_Value As Integer
		ResaMax_Old_Value = inp(ActualPos).ResaMax
		' MELREMEX CRC with ResaMax 0 or -3 is pinned to index 1 (speed 2), and the list is
		' locked.
		If IsUser("MELREMEX") AndAlso IS_CRC() AndAlso (ResaMax_Old_Value = 0 OrElse ResaMax_Old_Value = -3) Then
			valsel = 1 ' Minima Velocita'
			lst(idxSpeed).SelectedIndex = valsel
			inp(ActualPos).speed = valsel + 1
			lst(idxSpeed).Enabled = False
		Else
			lst(idxSpeed).Enabled = True
			' An index outside the new list falls back to 1, the second speed, or to the last item
			' if there is only one, and the stored speed follows it. Three items with index 5 give
			' index 1 and speed 2, and one item gives index 0 and speed 1.
			If valsel > lst(idxSpeed).Items.Count - 1 Or valsel < 0 Then
				valsel = 1
				If valsel > lst(idxSpeed).Items.Count - 1 Then valsel = lst(idxSpeed).Items.Count - 1
				lst(idxSpeed).SelectedIndex = valsel
				inp(ActualPos).speed = valsel + 1
			End If
			lst(idxSpeed).SelectedIndex = valsel
		End If

	End Sub

	Private Sub SetSkParms2ECM()
		lst(idxEsecuz).Enabled = True : lst(idxNumOfCoils).Enabled = True : lst(idxQualiFun).Enabled = True
		Dim Value_SELEC As Integer
		' Value_SELEC is the selected version as a 1-based code. Electric-heater versions force
		' one coil and QualiFun code 2 (index 1), both locked, while other versions leave both
		' lists editable. SKJ ECM and SK ECM each compare against their own version constants.
		Value_SELEC = lst(idxEsecuz).SelectedIndex + 1

		If IS_SKJECM() Then
			If Value_SELEC = SKJ_ECM_VERSION_ElecRes Or Value_SELEC = SKJ_ECM_VERSION_MB_ElecRes Then

				lst(idxNumOfCoils).Enabled = True
				lst(idxNumOfCoils).SelectedIndex = 0 : inp(ActualPos).NumOfCoils = 1 : lst(idxNumOfCoils).Enabled = False

				lst(idxQualiFun).Enabled = True
				lst(idxQualiFun).SelectedIndex = 1 : inp(ActualPos).QualiFun = 2 : lst(idxQualiFun).Enabled = False
			Else
				lst(idxNumOfCoils).Enabled = True : lst(idxQualiFun).Enabled = True
			End If
		Else
			If Value_SELEC = SK_ECM_VERSION_ElecRes Or Value_SELEC = SK_ECM_VERSION_MB_ElecRes Then

				lst(idxNumOfCoils).Enabled = True
				lst(idxNumOfCoils).SelectedIndex = 0 : inp(ActualPos).NumOfCoils = 1 : lst(idxNumOfCoils).Enabled = False

				lst(idxQualiFun).Enabled = True
				lst(idxQualiFun).SelectedIndex = 1 : inp(ActualPos).QualiFun = 2 : lst(idxQualiFun).Enabled = False
			Else
				lst(idxNumOfCoils).Enabled = True : lst(idxQualiFun).Enabled = True
			End If
		End If
		SetResaMaxModel()
		SetModelsByCoil() ' ****************
		' The version descriptions are rebuilt after the models, with the MELREMEX variant applied
		' last.
		If IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
			GiveDescrOfVersions()
			If IsUser("MELREMEX") Then : GiveDescrOfVersions_SK_MELREMEX() : End If
		End If ' <======= 08.05.07
	End Sub
	Private Sub Set_ATLAS_Parms()
		' Every ATLAS program position is set to one coil. ATLAS families lock QualiFun at code 1
		' and disable the air data list. Other families get both lists enabled, with AirDat
		' defaulting to 1 when nothing is selected.
		inp(ActualPos).NumOfCoils = 1
		If IS_ATLAS() Or IS_ATLAS_ECM() Then
			lst(idxQualiFun).Enabled = True : lst(idxQualiFun).SelectedIndex = 0 : inp(ActualPos).QualiFun = 1
			lst(idxQualiFun).Enabled = False : lst(idxAirDat).Enabled = False
		Else
			lst(idxQualiFun).Enabled = True : lst(idxAirDat).Enabled = True
			If lst(idxAirDat).SelectedIndex < 0 Then : lst(idxAirDat).SelectedIndex = 0 : inp(ActualPos).AirDat = 1 : End If
		End If
	End Sub
	Private Sub SetSkParms2()
		Dim Value_SELEC As Short
		' WELNOTIA always uses the base SK version, whatever the list shows.
		If IsUser("WELNOTIA") Then
			Value_SELEC = SKVERSION_BASE
			inp(ActualPos).Esecuz = Value_SELEC
		Else
			Value_SELEC = lst(idxEsecuz).SelectedIndex + 1
		End If
		' #####################################################################################
		If Value_SELEC = SKVERSION_ElecRes Or Value_SELEC = SKVERSION_MB_ElecRes Then
			' Electric-heater versions lock the coil list at one coil and QualiFun at code 2
			' (index 1). Any other version leaves both lists editable.
			lst(idxNumOfCoils).Enabled = True : lst(idxNumOfCoils).SelectedIndex = 0 : inp(ActualPos).NumOfCoils = 1 : lst(idxNumOfCoils).Enabled = False
			lst(idxQualiFun).Enabled = True : lst(idxQualiFun).SelectedIndex = 1 : inp(ActualPos).QualiFun = 2 : lst(idxQualiFun).Enabled = False
		Else : lst(idxNumOfCoils).Enabled = True : lst(idxQualiFun).Enabled = True : End If
		SetResaMaxModel()
		SetModelsByCoil() ' ****************
	End Sub
	Private Sub Set_MTO_Parms_2()

		' Clears the filter, plenum and connection side choices of the current position to 0.
		inp(ActualPos).Filter = 0
		inp(ActualPos).Plenum = 0
		inp(ActualPos).Connection_Side = 0
	End Sub
	Private Sub Set_MTO_Parms()
		' MTL families are locked to list index 3, so Esecuz is stored as 4.
		lst(idxEsecuz).Enabled = True
		lst(idxEsecuz).SelectedIndex = 3
		inp(ActualPos).Esecuz = lst(idxEsecuz).SelectedIndex + 1
		lst(idxEsecuz).Enabled = False
	End Sub
	Private Sub SetCCNParms()
		' MELREMEX keeps its version. FAIR with one coil may choose index 0 or 1 (codes 1 or 2),
		' and an out-of-range selection resets to code 1, while FAIR with more coils is locked at
		' code 1. Everyone else is locked at index 3, code 4. When idxEsecuz is not above 0, code
		' 4 is stored without touching a list.
		If IsUser("MELREMEX") Then
			' OK. non cancella mono e bi !
		ElseIf IsUser("FAIR") Then
			If inp(ActualPos).NumOfCoils = 1 Then
				lst(idxEsecuz).Enabled = True
				If lst(idxEsecuz).SelectedIndex < 0 Or lst(idxEsecuz).SelectedIndex > 1 Then
					lst(idxEsecuz).SelectedIndex = 0
					inp(ActualPos).Esecuz = lst(idxEsecuz).SelectedIndex + 1
				End If
			Else
				lst(idxEsecuz).Enabled = True
				lst(idxEsecuz).SelectedIndex = 0
				inp(ActualPos).Esecuz = lst(idxEsecuz).SelectedIndex + 1
				lst(idxEsecuz).Enabled = False
			End If
		Else
			If idxEsecuz > 0 Then
				lst(idxEsecuz).Enabled = True : lst(idxEsecuz).SelectedIndex = 3 : inp(ActualPos).Esecuz = lst(idxEsecuz).SelectedIndex + 1 : lst(idxEsecuz).Enabled = False
			Else
				inp(ActualPos).Esecuz = 4
			End If
		End If
	End Sub
	Private Sub Set_CRS_Parms()
		' MELREMEX keeps its chosen version here. Everyone else is locked to Esecuz 4.
		If IsUser("MELREMEX") Then ' 01.06.2006
			' OK. non cancella mono e bi !
		Else
			lst(idxEsecuz).Enabled = True : lst(idxEsecuz).SelectedIndex = 3 : inp(ActualPos).Esecuz = lst(idxEsecuz).SelectedIndex + 1 : lst(idxEsecuz).Enabled = False
		End If
	End Sub

End Class
