' Shared helpers for a Windows Forms program. They show, poll and hide a progress window, and open
' the project archive on file number 1 with an extension chosen by the save-mode flags. They also
' read a saved .vco project into InOff, inp and Values_For_Proj_Saving, upgrading records written
' by older format versions, and handle titles, fading, rounded painting, number text and file
' locks. OpenArchDat and ReadCalcData share file number 1, ArchivRecordLength and ProjArchiv. Both
' signal failure or cancel by setting Parm.PressedKey to 10. Option Compare Text makes every
' string comparison here case-insensitive, including the "FCS" checks.
Option Compare Text
Imports System.IO
Imports System.Drawing.Drawing2D
Module NotDLL

	''' <summary>
	''' Created when the module first loads; ReadCalcData reads the archive folder from it and the
	''' Excel accessors read their values from it.
	''' </summary>
	Public My_Settings As My_Settings_BASE = New My_Settings_BASE()

	'****************************************************************

	Public Sub Load_PROGRESS_OF_CALC(Optional ByVal ShowButtons As Boolean = True)

		PROGRESS_OF_CALC.ShowButtons = ShowButtons
		PROGRESS_OF_CALC.Show()
		PROGRESS_OF_CALC.BringToFront()
		' Lets pending window messages run so the progress form paints before the caller starts
		' its long calculation.
		Application.DoEvents()

	End Sub

	''' <summary>
	''' Returns True only once per user interrupt, because InterptReq is cleared here, so
	''' calculation loops should stop at the first True. An empty a leaves the label unchanged.
	''' </summary>
	Public Function Update_PROGRESS_OF_CALC(ByRef a As String) As Boolean

		Update_PROGRESS_OF_CALC = False

		If a <> "" Then
			PROGRESS_OF_CALC.LabelNumCalcs.Text = a
		End If

		If PROGRESS_OF_CALC.InterptReq Then
			PROGRESS_OF_CALC.InterptReq = False
			PROGRESS_OF_CALC.Close()
			Update_PROGRESS_OF_CALC = True
			FANCOIL_SELECTION_ERROR_MESSAGE = "Interrupted by user"
		End If

	End Function

	Public Sub Unload_PROGRESS_OF_CALC()
		' Hides rather than closes, so the same form instance is shown again by
		' Load_PROGRESS_OF_CALC.
		PROGRESS_OF_CALC.Hide()
	End Sub

	''' <summary>
	''' Everything from the first dot of the file name is replaced by the extension for the current
	''' save mode; dots in folder names are kept. A dot at the very start of the name raises an
	''' error.
	''' </summary>
	Public Function OpenArchDat() As String

		Dim PROJ_ARCH As String = ProjArchiv

		' name_pos is the first character after the last slash or backslash, or 1 when there is
		' none. For "C:\a.b\proj.old.vco", name_pos is 8, the dot found next is at 12, and the
		' name is cut to "C:\a.b\proj".
		Dim name_pos As Short = InStrRev(Replace(PROJ_ARCH, "/", "\"), "\") + 1
		Dim str_pos As Short = InStr(name_pos, PROJ_ARCH, ".", CompareMethod.Text)

		If str_pos > name_pos Then PROJ_ARCH = Left(PROJ_ARCH, str_pos - 1)

		' The second search finds a dot only when the first dot was the name's first character,
		' because any later dot was cut away above.
		str_pos = InStr(name_pos, PROJ_ARCH, ".", CompareMethod.Text)

		If File_Is_for_Save_PDF Then
			PROJ_ARCH = PROJ_ARCH & ".pdf"
		ElseIf File_Is_for_Save_TEXTS Then
			PROJ_ARCH = PROJ_ARCH & ".TXT"
		Else
			PROJ_ARCH = PROJ_ARCH & ".vco"
		End If

		On Error GoTo P01

		If str_pos > 0 Then Err.Raise(13, "OpenArchDat", "File name with invalid point character(s)")

		' Releases file number 1 if it is still open, so the FileOpen below can reuse it.
		FileClose(1)

		If File_Is_for_Save_TEXTS Or File_Is_for_Save_PDF Then
			FileOpen(1, PROJ_ARCH, OpenMode.Output)
		Else
			' Uses the current ArchivRecordLength, which ReadCalcData may change after reading the
			' header.
			FileOpen(1, PROJ_ARCH, OpenMode.Random, OpenAccess.ReadWrite, , ArchivRecordLength)
		End If


P02:	OpenArchDat = PROJ_ARCH

		Exit Function

' Any failure from the raise or FileOpen lands here. PressedKey 10 tells callers to stop, and
' Resume P02 still returns the composed name.
P01:	FrameParm(53)

		MsgBox(FramLin() & ": " & ProjArchiv)

		Parm.PressedKey = 10

		Resume P02

	End Function

	''' <summary>
	''' Converts one speed record from the layout of format versions below 289. Fields the old
	''' layout lacks are reset so no values from an earlier position carry over in the reused array.
	''' </summary>
	Private Sub TRASFER_VALUES(ByRef From_OneSpeedVals_288 As SavDatEachSpeed_288, ByRef To_OneSpeedVals As SavDatEachSpeed)

		With To_OneSpeedVals

			.RiscSpeed = From_OneSpeedVals_288.RiscSpeed
			.RiscRows = From_OneSpeedVals_288.RiscRows
			.Riscqw = From_OneSpeedVals_288.Riscqw
			.RiscTU = From_OneSpeedVals_288.RiscTU
			.Riscdpw = From_OneSpeedVals_288.Riscdpw
			.RiscPower = From_OneSpeedVals_288.RiscPower
			.RiscPSE = From_OneSpeedVals_288.RiscPSE

			.RaffSpeed = From_OneSpeedVals_288.RaffSpeed
			.RaffRows = From_OneSpeedVals_288.RaffRows
			.Raffqw = From_OneSpeedVals_288.Raffqw
			.RaffTU = From_OneSpeedVals_288.RaffTU
			.Raffdpw = From_OneSpeedVals_288.Raffdpw
			.RaffPower = From_OneSpeedVals_288.RaffPower
			.RaffPSE = From_OneSpeedVals_288.RaffPSE

			.RiscLAT = From_OneSpeedVals_288.RiscLAT
			.RaffLAT = From_OneSpeedVals_288.RaffLAT

			.MotorW = From_OneSpeedVals_288.MotorW
			.md = From_OneSpeedVals_288.md
			.VOLT = From_OneSpeedVals_288.VOLT
			.ActualModelName = From_OneSpeedVals_288.ActualModelName
			.SPEED_NAME = From_OneSpeedVals_288.SPEED_NAME
			.PREZ = From_OneSpeedVals_288.PREZ
			.AirFlowM3h = From_OneSpeedVals_288.AirFlowM3h
			.CodiceMagaz = From_OneSpeedVals_288.CodiceMagaz
			.DIMENSION = From_OneSpeedVals_288.DIMENSION

			.RaffDBAp = From_OneSpeedVals_288.RaffDBAp
			.RaffDBAp_in = From_OneSpeedVals_288.RaffDBAp_in
			.RaffDBAp_out = From_OneSpeedVals_288.RaffDBAp_out
			.RaffDBAW = From_OneSpeedVals_288.RaffDBAW
			.RaffDBAW_in = From_OneSpeedVals_288.RaffDBAW_in
			.RaffDBAW_out = From_OneSpeedVals_288.RaffDBAW_out
			.RaffNoiseR = From_OneSpeedVals_288.RaffNoiseR
			.RaffNoiseCriteria = From_OneSpeedVals_288.RaffNoiseCriteria
			.RaffThrowDistance = From_OneSpeedVals_288.RaffThrowDistance

			.RiscDBAp = From_OneSpeedVals_288.RiscDBAp
			.RiscDBAp_in = From_OneSpeedVals_288.RiscDBAp_in
			.RiscDBAp_out = From_OneSpeedVals_288.RiscDBAp_out
			.RiscDBAW = From_OneSpeedVals_288.RiscDBAW
			.RiscDBAW_in = From_OneSpeedVals_288.RiscDBAW_in
			.RiscDBAW_out = From_OneSpeedVals_288.RiscDBAW_out
			.RiscNoiseR = From_OneSpeedVals_288.RiscNoiseR
			.RiscNoiseCriteria = From_OneSpeedVals_288.RiscNoiseCriteria
			.RiscThrowDistance = From_OneSpeedVals_288.RiscThrowDistance

			.ActualModelName_GARREREL = From_OneSpeedVals_288.ActualModelName_GARREREL
			.Condensed_water = From_OneSpeedVals_288.Condensed_water
			.MODEL_DESCR_BY_EXECUTION = ""
			.VAL0 = 0
			.VAL1 = 0
			.VAL2 = 0
			.VAL3 = 0
			.VAL4 = 0
			.VAL5 = 0
			.VAL6 = 0
			.VAL7 = 0
			.VAL8 = 0
			.VAL9 = 0

			.STR0 = ""
			.STR1 = ""
			.STR2 = ""
			.STR3 = ""
			.STR4 = ""
			.STR5 = ""
			.STR6 = ""
			.STR7 = ""
			.STR8 = ""
			.STR9 = ""

			.INT0 = 0
			.INT1 = 0
			.INT2 = 0
			.INT3 = 0
			.INT4 = 0
			.INT5 = 0
			.INT6 = 0
			.INT7 = 0
			.INT8 = 0
			.INT9 = 0

		End With

	End Sub

	''' <summary>
	''' Records in the archive are laid out as record 1 for the offer header, record 2n for position
	''' n's input and record 2n+1 for its speed values.
	''' </summary>
	Public Sub ReadCalcData(ByRef C As OpenFileDialog)

		Dim Msg As Boolean = False

		Dim SavDatAp_EACH_UNIT As InpDatEachUnit

		' Index 0 of both arrays goes unused, because the copy loop below starts at 1.
		Dim Accum_Values As SavDatEachSpeed() = New SavDatEachSpeed(Values_For_Proj_Saving.GetUpperBound(1)) {}

		Dim Accum_Values_288 As SavDatEachSpeed_288() = New SavDatEachSpeed_288(Values_For_Proj_Saving.GetUpperBound(1)) {}

		Dim I As Short

		Dim PROJECT_FORMAT_VERSION As Short

		ForSave = 0
		C.CheckFileExists = True
		C.Filter = "(*.vco)|*.vco"
		C.RestoreDirectory = True
		C.InitialDirectory = My_Settings.PercorsoArchiviazioneProgetti & "\"

		Dim Res = C.ShowDialog()

		If Res <> System.Windows.Forms.DialogResult.OK Then
			Parm.PressedKey = 10
			MsgBox("OPERATION CANCELLED BY THE USER!")
			Exit Sub
		End If

		ProjArchiv = C.FileName

		' Clearing both flags makes OpenArchDat keep the .vco extension and open in random-access
		' mode.
		File_Is_for_Save_PDF = False
		File_Is_for_Save_TEXTS = False

		Dim InpOf2 As InpDatOffer
		Dim Nun As Short
		Dim ArchOfs3 As Integer

		Dim PROJ_ARCH As String = OpenArchDat()
		If Parm.PressedKey = 10 Then Exit Sub

		InpOf2 = InOff
		' Reads into a copy, so InOff is overwritten only after ProgramName passes the check.
		FileGet(1, InpOf2, 1)

		If InpOf2.ProgramName <> "FCS" Then
			ErrMsg1()
			FileClose(1)
			Exit Sub
		End If

		InOff = InpOf2

		' Val returns 0 for non-numeric text, so such a header falls into every older-version
		' branch below.
		PROJECT_FORMAT_VERSION = Val(InOff.ProgramVersion)

		' The file was opened with whatever record length was current. It is reopened here because
		' older files use 4000-byte records.
		If PROJECT_FORMAT_VERSION < 276 Then
			ArchivRecordLength = 4000
			FileClose(1)
			FileOpen(1, PROJ_ARCH, OpenMode.Random, OpenAccess.ReadWrite, , ArchivRecordLength)
		Else
			ArchivRecordLength = 8000
		End If

		SetProgVersion()

		'*********************************************************

		InOff.Dat = Mid(DateString, 4, 3) + Left(DateString, 3) + Mid(DateString, 7)

		With InOff

			For Nun = 1 To .NumOfPositions

				' Stops if the file is shorter than Nun record lengths. For example, position 2 at
				' 8000 bytes needs at least 16000 bytes.
				ArchOfs3 = Nun * ArchivRecordLength
				Dim PROJ_ARCH_LENGTH As Long = LOF(1)

				If ArchOfs3 > PROJ_ARCH_LENGTH Then
					ErrMsg1()
					FileClose(1)
					Exit Sub
				End If

				FileGet(1, SavDatAp_EACH_UNIT, 2 * Nun)

				If PROJECT_FORMAT_VERSION < 289 Then
					FileGet(1, Accum_Values_288, 2 * Nun + 1)
				Else
					FileGet(1, Accum_Values, 2 * Nun + 1)
				End If

				For I = 1 To Values_For_Proj_Saving.GetUpperBound(1)

					If PROJECT_FORMAT_VERSION < 289 Then TRASFER_VALUES(Accum_Values_288(I), Accum_Values(I))

					Values_For_Proj_Saving(Nun, I) = Accum_Values(I)

				Next I

				' Replaces out-of-range values with 0: CoilOption outside 0 to 4 and m3h outside 0
				' to 10000.
				If SavDatAp_EACH_UNIT.CoilOption < 0 Or SavDatAp_EACH_UNIT.CoilOption > 4 Then SavDatAp_EACH_UNIT.CoilOption = 0
				If SavDatAp_EACH_UNIT.m3h < 0 Or SavDatAp_EACH_UNIT.m3h > 10000 Then SavDatAp_EACH_UNIT.m3h = 0

				SET_LENGTH_AccSelected(SavDatAp_EACH_UNIT)

				If PROJECT_FORMAT_VERSION < 3 Then
					SavDatAp_EACH_UNIT.GlycolConcIdx = 0
				End If

				' Leaves the loop before this position is stored in inp, so positions from such
				' files are not loaded.
				If PROJECT_FORMAT_VERSION < 8 Then

					MsgBox("CHECK ALL INPUT DATA: DATA WERE RECORDED WITH OUT-OF-DATE VERSION OF PROGRAM")

					Exit For

				End If

				If PROJECT_FORMAT_VERSION < 9 Then Initialize_AccSelected2(SavDatAp_EACH_UNIT)

				If PROJECT_FORMAT_VERSION < 10 Then
					' Shifts codes above 2 up by two; for example, 3 becomes 5.
					If SavDatAp_EACH_UNIT.QualiFun > 2 Then SavDatAp_EACH_UNIT.QualiFun += 2
				End If

				If SavDatAp_EACH_UNIT.ProgramName <> "FCS" Then

					ErrMsg1()
					FileClose(1)
					Exit Sub

				End If

				inp(Nun) = SavDatAp_EACH_UNIT

				If IsUser("MELREMEX") Then
					If inp(Nun).FanType = 7 Or inp(Nun).FanType = 7 + 7 Then
						' Only marks that a message is needed for fan types 7 and 14. It is shown
						' once after the loop.
						If PROJECT_FORMAT_VERSION < 12 Then Msg = True
					End If
					If PROJECT_FORMAT_VERSION < 11 Then
						Initialize_AccSelected3(inp(Nun))
						If Nun = 1 Then MsgBox("CHECK ALL INPUT DATA:" & vbCr & "DATA WERE SAVED WITH AN OUT-OF-DATE VERSION OF PROGRAM")
					End If
				End If

				If PROJECT_FORMAT_VERSION < 286 Then
					If inp(Nun).FanType = 6 + 7 Then
						If inp(Nun).Esecuz = 2 Then
							If IsUser("GARREREL") Then
								inp(Nun).Esecuz = 3
							End If
						End If
					End If
				End If
			Next

		End With

		FileClose(1)

		If Msg Then MsgBox("CHECK ACCESSORIES INPUT DATA for WFS-WFE units:" & vbCr & "DATA WERE SAVED WITH AN OUT-OF-DATE VERSION OF PROGRAM")

		' Runs after the file is closed, because it reads only the positions already loaded into
		' inp.
		If PROJECT_FORMAT_VERSION < 276 Then CHECK_SPEED_RANGE_1_to_10()

	End Sub

	''' <summary>
	''' Lists positions whose speed range is the 1 to 10 V setting, joined as "2- 5".
	''' </summary>
	Private Sub CHECK_SPEED_RANGE_1_to_10()

		Dim WARNING_STRING As String = ""

		Dim SEPARATOR As String

		For ActualPos = 1 To InOff.NumOfPositions
			Def_Params_Of_Speed_Input()
			Selected_Speed_Range = inp(ActualPos).speed
			If Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
				If WARNING_STRING = "" Then
					SEPARATOR = ""
				Else
					SEPARATOR = "- "
				End If
				WARNING_STRING = WARNING_STRING & SEPARATOR & CStr(ActualPos)
			End If
		Next

		If WARNING_STRING <> "" Then

			MsgBox("WARNING: in positions " & WARNING_STRING & " selected speed range is 1-2...10 Volt." & vbNewLine & "It is necessary to go through the input and calculation phases for these positions and then save the project again.")

		End If

		' The For loop leaves ActualPos at NumOfPositions + 1, so it is set back to the first
		' position.
		ActualPos = 1

	End Sub

	''' <summary>
	''' Shows framed message 54 with the archive path and flags failure through PressedKey 10, which
	''' ends the read.
	''' </summary>
	Private Sub ErrMsg1()
		FrameParm(54)
		MsgBox(FramLin() & ": " & ProjArchiv)
		Parm.PressedKey = 10
	End Sub

	Public Sub ExitProgImmediate()

		ExitProg()

	End Sub

	Public Sub SetFormIcon(ByVal F As Form)

		F.Icon = App_Icon
		F.Text = AppTitle()

	End Sub

	''' <summary>
	''' Only the GARRINIX branch reaches the composed title, "name (version)" plus " - ATLAS"; every
	''' other user returns early.
	''' </summary>
	Public Function AppTitle() As String

		If IsUser("QUAVEVEL") Then

			Return PROGRAM_VERSION_TO_PRINTER

		Else

			Dim STR_Title As String

			Dim MARCH_NAME As String

			If IsUser("GARRINIX") Then
				MARCH_NAME = "Obrevel"
			ElseIf IsUser("GARREREL") Then
				' GARREREL gets its own ATLAS title built here instead of the composed one.
				If ATLAS_PROGRAM_VERSION Then
					Return "ATLAS Garrerel – " & ShownProgramVersion
				End If
				Return PROGRAM_VERSION_TO_PRINTER
			Else
				Return PROGRAM_VERSION_TO_PRINTER
			End If

			STR_Title = MARCH_NAME & " (" & ShownProgramVersion & ")"

			If ATLAS_PROGRAM_VERSION Then
				STR_Title = STR_Title & " - ATLAS"
			End If

			Return STR_Title

		End If

	End Function

	''' <summary>
	''' d is the corner diameter, and each arc sits in a d by d box. For r = (0,0,100,40) and d =
	''' 10, the top edge runs from x 5 to 95 and the top-right arc box starts at x 90.
	''' </summary>
	Public Sub FillRoundedRectangle(ByVal g As Graphics, ByVal r As Rectangle, ByVal d As Integer, ByVal b As Brush)
		g.SmoothingMode = SmoothingMode.HighQuality

		'Draw the rounded corners, starting top left and rotating clockwise.
		Dim gp = New GraphicsPath()
		gp.AddArc(r.X, r.Y, d, d, 180, 90)
		gp.AddLine(CInt((r.X + d / 2)), r.Y, CInt((r.X + r.Width - d / 2)), r.Y)
		gp.AddArc(CInt((r.X + r.Width - d)), r.Y, d, d, 270, 90)
		gp.AddLine(CInt((r.X + r.Width)), CInt((r.Y + d / 2)), CInt((r.X + r.Width)), CInt((r.Y + r.Height - d / 2)))
		gp.AddArc(CInt((r.X + r.Width - d)), CInt((r.Y + r.Height - d)), d, d, 0, 90)
		gp.AddLine(CInt((r.X + d / 2)), CInt((r.Y + r.Height)), CInt((r.X + r.Width - d / 2)), CInt((r.Y + r.Height)))
		gp.AddArc(r.X, CInt((r.Y + r.Height - d)), d, d, 90, 90)
		gp.AddLine(r.X, CInt((r.Y + d / 2)), r.X, CInt((r.Y + r.Height - d / 2)))
		g.FillPath(b, gp)
	End Sub

	Public Function REFORMAT(ByVal C As String) As String

		' Longer runs are replaced first, so trailing zeros and runs of spaces shrink in a single
		' pass. For example, "2,500 kW" becomes "2,5 kW" and then "2.5 kW".
		C = Replace(C, "000 ", " ")
		C = Replace(C, "00 ", " ")
		C = Replace(C, "0 ", " ")

		C = Replace(C, "    ", " ")
		C = Replace(C, "   ", " ")
		C = Replace(C, "  ", " ")

		C = Replace(C, ", ", " ")
		C = Replace(C, ",", ".")

		Return C

	End Function

	Public Function My_Settings_ExcelLanguage() As String
		Return My_Settings.ExcelLanguage
	End Function

	Public Function ExcelDecimalSeparator() As String
		Return My_Settings.ExcelDecimalSeparator
	End Function

	Public Sub FadeAtShown(ByRef TheForm As Form)
		Dim msFade As Single = 250.0F
		' Fade In the form
		Dim sw As New Stopwatch()
		sw.Start()
		TheForm.Refresh()
		' Busy-waits on the UI thread for 250 ms, with opacity rising in proportion to time; at
		' 125 ms it is 0.5.
		While (sw.ElapsedMilliseconds < msFade)
			TheForm.Opacity = sw.ElapsedMilliseconds / msFade
		End While
		sw.Stop()
		' The loop ends just below full opacity, so the form is set to exactly 1 here.
		TheForm.Opacity = 1
	End Sub

	Public Sub FadeSetAtLoad(ByRef TheForm As Form)
		' Starts the form invisible so that FadeAtShown can raise its opacity from 0.
		TheForm.Opacity = 0
	End Sub

	Function FileInUse(ByVal File_Name As String) As Boolean
		If File.Exists(File_Name) Then
			Try
				' Opening with FileShare.None fails if any other handle holds the file. Any
				' exception, including denied access, is reported as in use, while a missing file
				' counts as not in use.
				Using s As System.IO.FileStream = New System.IO.FileStream(File_Name, System.IO.FileMode.Open, System.IO.FileAccess.ReadWrite, System.IO.FileShare.None)
				End Using
				Return False
			Catch
				Return True
			End Try
		End If
		Return False
	End Function

End Module
