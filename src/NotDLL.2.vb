Option Compare Text
Partial Module NotDLL

	''' <summary>
	''' Saves the project as READCALCDATA reads it: record 1 the offer header, position N in records 2N (its
	''' input) and 2N+1 (its saved speeds), records of 8000 bytes, in the .vco file the user names.
	''' </summary>
	Public Sub WriteCalcData(ByRef C As SaveFileDialog)

		Dim Accum_Values As SavDatEachSpeed() = New SavDatEachSpeed(Values_For_Proj_Saving.GetUpperBound(1)) {}

		Dim I As Short
		Dim Nun As Short

		C.Filter = "(*.vco)|*.vco"
		C.RestoreDirectory = True
		C.InitialDirectory = My_Settings.PercorsoArchiviazioneProgetti & "\"

		If C.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
			Parm.PressedKey = 10
			MsgBox("OPERATION CANCELLED BY THE USER!")
			Exit Sub
		End If

		ProjArchiv = C.FileName

		File_Is_for_Save_PDF = False
		File_Is_for_Save_TEXTS = False

		ArchivRecordLength = 8000
		SetProgVersion()

		Dim PROJ_ARCH As String = OpenArchDat()
		If Parm.PressedKey = 10 Then Exit Sub

		FilePut(1, InOff, 1)

		For Nun = 1 To InOff.NumOfPositions

			inp(Nun).ProgramName = InOff.ProgramName
			inp(Nun).ProgramVersion = InOff.ProgramVersion
			FilePut(1, inp(Nun), 2 * Nun)

			For I = 1 To Values_For_Proj_Saving.GetUpperBound(1)
				Accum_Values(I) = Values_For_Proj_Saving(Nun, I)
			Next I

			FilePut(1, Accum_Values, 2 * Nun + 1)

		Next

		FileClose(1)

	End Sub

End Module
