''' <summary>
''' Loads a spreadsheet price list into the per-execution arrays of `Exec` and into the `CVP_`
''' arrays. `ReadPriceTable` first sets each execution slot's display codes according to the current
''' user. It then walks the sheet with one shared row cursor, `XLS_RowPos`, which only moves
''' forward. Each `OneLin` call consumes exactly one row and stores it under the module-level
''' `SerIdx`, `modelIdx`, `Coil` and `ExecIdx` as they stand at that moment. `OneGrup` repeats
''' `OneLin` over two coil ranges, while `CopyPrecGrup` fills a slot from another slot without
''' reading rows. The order of calls must therefore match the sheet's row layout exactly, or every
''' later row lands in the wrong slot.
''' </summary>
Module WTAB_LISTINO1
	Dim FanTyp As Short
	Dim SizeIdx As Short
	Dim CoilIdx As Short
	Dim SerIdx As Short
	Dim XLS_tb As DataTable
	Dim XLS_RowPos As Short
	Dim a As String
	Dim Coil, Coil1, Coil2, Coil3, Coil4, Sizes As Short
	Dim TakeData As Boolean
	Dim ExecIdx As Short	' -------------------------------------- INDEX for Exec
	Dim modelIdx As Short	' -------------------------------------- INDEX for model
	Dim UserIdx As Short	' -------------------------------------- INDEX for User
	Dim J, k, i As Short
	Dim v As Single


	Public Sub ReadPriceTable()
		TakeData = True
		' Standard codes are set before the per-user branch so that the default branch can copy
		' them into `Code`; one user branch then overrides them.
		Exec(1).STDCode = "MV" : Exec(2).STDCode = "MO" : Exec(3).STDCode = "IV" : Exec(4).STDCode = "IO" : Exec(5).STDCode = "MVB" : Exec(6).STDCode = "MVBG"
		If Not IsUser("RENSALIO OEM") Then
			If IsUser("MILAZO") Then
				Exec(1).Code = "GV" :		Exec(2).Code = "GH" :		Exec(3).Code = "EV" :		Exec(4).Code = "EH"
			ElseIf IsUser("CYRODOR") Then
				Exec(1).Code = "M" :		Exec(2).Code = "M" :		Exec(3).Code = "E" :		Exec(4).Code = "C"
				Exec(1).Code2 = " V" :		Exec(2).Code2 = " H" :		Exec(3).Code2 = "" :		Exec(4).Code2 = ""
				Exec(1).STDCode = "MV" :	Exec(2).STDCode = "MO" :	Exec(3).STDCode = "IV" :	Exec(4).STDCode = "MVB"
			ElseIf IsUser("GARRINIX") Then
				Exec(1).Code = "B" : Exec(2).Code = "B" : Exec(3).Code = "C" : Exec(4).Code = "C" : Exec(5).Code = "F"
			ElseIf IsUser("SYTANIX") Then
				Exec(1).Code = "V" : Exec(2).Code = "H" : Exec(3).Code = "N" : Exec(4).Code = "N" : Exec(5).Code = "B" ' 1=MV 2=MH 3=IV 4=IO 5=MVB
			ElseIf IsUser("QUAVEVEL") Then
				Exec(1).Code = "F" :		Exec(2).Code = "F" :		Exec(3).Code = "T" :		Exec(4).Code = "A"
				Exec(5).Code = "A" :		Exec(6).Code = "M"
				Exec(1).STDCode = "MV" :	Exec(2).STDCode = "MV" :	Exec(3).STDCode = "MO" :	Exec(4).STDCode = "IV"
				Exec(5).STDCode = "IO" :	Exec(6).STDCode = "MVB"
			ElseIf IsUser("FAIR") Then
				Exec(1).Code = "Allège" :	Exec(2).Code = "Plafond" :	Exec(3).Code = "NC" :		Exec(4).Code = "NC"
				Exec(5).Code = "Sol" :		Exec(6).Code = "...."
			ElseIf IsUser("JALRAREL") Then
				Exec(1).Code = "VC" :		Exec(2).Code = "HC" :		Exec(3).Code = "CD" :		Exec(4).Code = "CD"
				Exec(5).Code = ".." :		Exec(6).Code = "...."
			Else
				For ExecIdx = 1 To 6
					Exec(ExecIdx).Code = Exec(ExecIdx).STDCode
				Next
			End If
		End If

		' These suffix codes are set for every user and only then overridden below for two
		' specific users.
		Exec(1).SKCode = "" : Exec(2).SKCode = "E" : Exec(3).SKCode = "" : Exec(4).SKCode = "E"
		Exec(1).SK_ECMCode = "" :	Exec(2).SK_ECMCode = ""

		Exec(1).SKCode0 = "" :			Exec(2).SKCode0 = "" :			Exec(3).SKCode0 = "MB" :			Exec(4).SKCode0 = "MB"
		Exec(1).SK_ECMCode0 = "" :		Exec(2).SK_ECMCode0 = "MB"

		Exec(1).SKCode0JALRAREL = "" :		Exec(2).SKCode0JALRAREL = "" :		Exec(3).SKCode0JALRAREL = "MP" :		Exec(4).SKCode0JALRAREL = "MP"
		Exec(1).SK_ECMCode0JALRAREL = "" :	Exec(2).SK_ECMCode0JALRAREL = "MP"

		Exec(1).SKCode0SYVIVIA = "" :		Exec(2).SKCode0SYVIVIA = "" :	Exec(3).SKCode0SYVIVIA = "MB" :		Exec(4).SKCode0SYVIVIA = "MB"
		Exec(1).SK_ECMCode0SYVIVIA = "" :	Exec(2).SK_ECMCode0SYVIVIA = "MB"

		Exec(1).SKCode0FAIR = "Deco SR" :		Exec(2).SKCode0FAIR = "Deco SR-E"
		Exec(3).SKCode0FAIR = "Deco IR" :		Exec(4).SKCode0FAIR = "Deco IR-E"
		Exec(1).SK_ECMCode0FAIR = "Deco SR" :	Exec(2).SK_ECMCode0FAIR = "Deco IR"

		If IsUser("CYRODOR") Then
			Exec(1).SKCode = ""  :		Exec(2).SKCode = "T"
			Exec(1).SKCode0 = "" :		Exec(2).SKCode0 = "T"
			Exec(1).SK_ECMCode = ""  :	Exec(2).SK_ECMCode = "T"
			Exec(1).SK_ECMCode0 = "" :	Exec(2).SK_ECMCode0 = "T"
		End If
		If IsUser("ZENROBEX") Then
			Exec(1).SKCode0 = "" : Exec(2).SKCode0 = "RE" : Exec(1).SK_ECMCode0 = ""
		End If

		' For one user the whole sheet is skipped, so only the code tables above are filled.
		If Not IsUser("CYRODOR") Then
		XLS_tb = XLS_CreateTable("LISTINO", "", "")
		' The cursor starts at row 1, leaving row 0 unread.
		XLS_RowPos = 0 : XLS_RowPos += 1 '	one empty Row at start

		Sizes = 9
		SerIdx = 1
	 '     Coils       1       2       3       5 
	 '     Coils       1       1       3       3 
		 Coil1 = 1 : Coil2 = 2 : Coil3 = 3 : Coil4 = 5
		' With `Sizes` = 9, each `OneGrup` reads 9×2 rows for coils 1–2 and 9×3 rows for coils
		' 3–5, which is 45 rows in all.
		ExecIdx = 1 : OneGrup()
		ExecIdx = 2 : OneGrup() ' --------------------------------------------------------------------- RCV  
		ExecIdx = 3 : OneGrup()
		' This reads no rows and copies every value of slot 3 into slot 4, so the next sheet row
		' belongs to slot 5.
		ExecIdx = 4 : CopyPrecGrup()		' da IV 
		' -----------------------------------------   MCV  cu Altop alluminiu bicromatat --------------
		ExecIdx = 5  	' MCV VERNICIAT RAL
			OneGrup()
		' This narrows the coil ranges to 1–1 and 3–3, so each following `OneGrup` reads `Sizes`×2
		' rows.
		Coil1 = 1 : Coil2 = 1 : Coil3 = 3 : Coil4 = 3

		SerIdx = 2 '   MCVB
			Sizes = NumModel(SerIdx)
		ExecIdx = 1
		    OneGrup()
		ExecIdx = 2
		    OneGrup()
		' Slot 5 is copied from slot 2 rather than from the previous slot, and it uses the coil
		' ranges and `Sizes` currently set.
		ExecIdx = 5 : CopyPrecGrup(2)
		ExecIdx = 3 : OneGrup()
		ExecIdx = 4 : CopyPrecGrup()

		SerIdx = 3 '   RCV-COMBICONDEN
			Sizes = 4
		ExecIdx = 1
		Coil = 1
		For modelIdx = 1 To Sizes
		    OneLin()
		Next

		SerIdx = 4 '   RCV-COMBICONDEN FC 
			Sizes = 4
		Coil1 = 1 : Coil2 = 2 : Coil3 = 3 : Coil4 = 5
			ExecIdx = 4
		    OneGrup()


		SerIdx = 5
			Sizes = 6
			ExecIdx = 1
			' The loop runs for `ExecIdx` 1 and then 3. Each pass reads 7 coil-1 rows for models
			' 0–6, then 7×2 rows for coils 2–3, which is 42 rows over both passes.
			Do
			    Coil = 1
			    For modelIdx = 0 To Sizes
			        OneLin()
			    Next
			    For modelIdx = 0 To Sizes
			        For Coil = 2 To 3
			            OneLin()
			        Next
			    Next
			    ExecIdx += 2
			Loop While ExecIdx <= 3

		SerIdx = 12
			ExecIdx = 4
			' This reads 5 models × 6 coils = 30 rows. Within each model the coils come in the
			' order 1, 2, 3, 5, 4, 6, matching the sheet.
			For modelIdx = 1 To 5
				Coil = 1 : OneLin()
				Coil = 2 : OneLin()
				Coil = 3 : OneLin()
				Coil = 5 : OneLin()
				Coil = 4 : OneLin()
				Coil = 6 : OneLin()
			Next

		SerIdx = 5
			Sizes = 6
			ExecIdx = 2
			' The loop runs for `ExecIdx` 2 and 4 and reads only the coil-1 rows for models 0–6,
			' which is 14 rows.
			Do
			    Coil = 1
			    For modelIdx = 0 To Sizes
			        OneLin()
			    Next
			    ExecIdx += 2
			Loop While ExecIdx <= 4

		SerIdx = 13
			Sizes = 5
			ExecIdx = 1
			Coil = 1
				' Series 13 reads execution 1 and then 2, each with coil 1 and then coil 2 for
				' models 1–5, giving 20 rows.
				For modelIdx = 1 To Sizes
				    OneLin()
				Next
			Coil = 2
				For modelIdx = 1 To Sizes
				    OneLin()
				Next
			ExecIdx = 2
			Coil = 1
				For modelIdx = 1 To Sizes
				    OneLin()
				Next
			Coil = 2
				For modelIdx = 1 To Sizes
				    OneLin()
				Next

		'-------------------------------------------- RCV *FILTERS* No code needs *************************
		SerIdx = 6 ' RCV FILTERS 
		    Sizes = NumModel(SerIdx)	' common to all SerIdx ***************************
		        Coil1 = 1 : Coil2 = 2 : Coil3 = 3 : Coil4 = 5
		        ExecIdx = 4  		' = -- DUMMY --
		    OneGrup()
		SerIdx = 11 ' RCV  FILTERS NO ECU 
		    Sizes = NumModel(SerIdx)	' common to all SerIdx ***************************
		        Coil1 = 1 : Coil2 = 2 : Coil3 = 3 : Coil4 = 5
		        ExecIdx = 4  		' = -- DUMMY --
		    OneGrup()

		'--------- FANs 
		'     Coils       1       2       3       5 
		'     Coils       1       1       3       3 
		 Coil1 = 1 : Coil2 = 1 : Coil3 = 3 : Coil4 = 3

		SerIdx = 8 '   FANs 
			Sizes = NumModel(SerIdx)	' common to all SerIdx ***************************
		ExecIdx = 1
		    OneGrup()
		ExecIdx = 2
		    OneGrup()
		ExecIdx = 5 : CopyPrecGrup(2)
		ExecIdx = 3 : OneGrup()
		ExecIdx = 4 : CopyPrecGrup()

		'----------  FANCOIL ACQUA
		SerIdx = 10

		' Index 0 of both arrays is never read, since the loops start at 1. Executions run in the
		' order 3, 2, 1, 5 and coils in the order 1, 3, 4, 2, 5.
		Dim ExecSort As Integer() = New Integer() {0, 3, 2, 1, 5}
		Dim CoilSort As Integer() = New Integer() {0, 1, 3, 4, 2, 5}

		    For modelIdx = 2 To 9 Step 1	' <---------------------- saltato a 9
		        ' Only models 2, 4, 6, 7 and 9 are read, each with 5 coils × 4 executions, so 100
		        ' rows in all.
		        If Not (modelIdx = 3 Or modelIdx = 5 Or modelIdx = 8) Then
		            For x1 As Short = 1 To 5 Step 1
		                Coil = CoilSort(x1)
		                For x2 As Short = 1 To 4 Step 1
		                    ExecIdx = ExecSort(x2)
		                    OneLin()
		                Next x2
		            Next x1
		        End If
		    Next modelIdx

		ExecIdx = 4
		Sizes = NumModel(SerIdx)
		Coil1 = 1 : Coil2 = 2 : Coil3 = 3 : Coil4 = 5
		' Slot 4 of series 10 is copied from slot 3 over all `NumModel(10)` models and coils 1–5.
		CopyPrecGrup(3)

		' IO special three speed
		ExecIdx = 4
		SerIdx = 9
		' This reads 3 models × coils 1–5, which is 15 rows.
		For modelIdx = 1 To 3
			For Coil = 1 To 5
				OneLin()
			Next
		Next modelIdx

		SerIdx = 12		' sort replace w/ No Ecu
		ExecIdx = 4
		For modelIdx = 6 To 7
			Coil = 1 : OneLin()
			Coil = 2 : OneLin()
			Coil = 3 : OneLin()
			Coil = 5 : OneLin()
		Next modelIdx

		' The cursor skips one row between the last price row and the first CVP row.
		XLS_RowPos += 1 '	one empty Row at END
		' End Of XLS Reading  -- Compiles CVP_Price for: Air Cooler Versions ( magazino come) -----
		Set_Base_Values_For_CVP_Version()
		' `UserIdx` picks the sheet column that holds the price for each CVP row read below.
		If IsUser("JALRAREL") Then
			UserIdx = 4
		ElseIf IsUser("RENSANEX") Then
			UserIdx = 3
		ElseIf IsUser("FAIR") Then
			UserIdx = 2
		ElseIf IsUser("SYROTOR") Then
			UserIdx = 9
		ElseIf IsUser("MILAZO") Then
			UserIdx = 10
		ElseIf IsUser("MELREMEX") Then
			UserIdx = 13
		Else
			UserIdx = 1
		End If
		' This reads 2 × 18 × 4 = 144 rows. Every pass of `i` rewrites the same `SerIdx`/`SizeIdx`
		' cells, so entries differ only through the flag key `J`.
		For SerIdx = 0 To 1
			For i = 1 To 18
				For SizeIdx = 1 To 4
					a = StringFromField(0)	' READ - XLS Field Tp
					J = 0
					' `InStr` returns a position, and any non-zero position counts as found. Each
					' tag found in the column-0 text ORs its option code into `J`, and the
					' combined value becomes the third array index.
					If InStr(a, "-T", CompareMethod.Text) Then J = J Or CVP_CodeOf(CVP_indexof_RemoteControl)
					If InStr(a, "-MB", CompareMethod.Text) Then J = J Or CVP_CodeOf(CVP_indexof_MBelectronicBoard)
					' `GoTo` sits inside the single-line `If`, so only electric-heater rows under
					' that user skip the stores. The cursor still advances at `NEXT_LINE`.
					If InStr(a, "-E-", CompareMethod.Text) > 0 Or InStr(a, "-E ", CompareMethod.Text) > 0 Then J = J Or CVP_CodeOf(CVP_indexof_ElectricHeater) : If IsUser("JALRAREL") Then GoTo NEXT_LINE
					If InStr(a, "-2V", CompareMethod.Text) Then J = J Or CVP_CodeOf(CVP_indexof_TwoWayValve)
					If InStr(a, "-3V", CompareMethod.Text) Then J = J Or CVP_CodeOf(CVP_indexof_ThreeWayValve)
					CVP_Price(SerIdx, SizeIdx, J) = ValFromField(UserIdx)	' READ - XLS Field Price
					CVP_MODEL_GARREREL(SerIdx, SizeIdx, J) = Trim(StringFromField(6))
					CVP_DIMENSION(SerIdx, SizeIdx, J) = Trim(StringFromField(15))

					' Two users take the model text and stock code from their own columns. All
					' other users take the stock code from column 5 and leave `CVP_MODEL`
					' untouched.
					If IsUser("SYROTOR MILAZO") Then
						If IsUser("SYROTOR") Then
							a = Trim(StringFromField(8))
						Else
							a = Trim(StringFromField(12))
						End If

						CVP_MODEL(SerIdx, SizeIdx, J) = a
						If IsUser("SYROTOR") Then
							CVP_CodiceMagaz(SerIdx, SizeIdx, J) = StringFromField(7)
						Else
							CVP_CodiceMagaz(SerIdx, SizeIdx, J) = StringFromField(11)
						End If
					Else
						CVP_CodiceMagaz(SerIdx, SizeIdx, J) = StringFromField(5)
					End If
NEXT_LINE:
					XLS_RowPos += 1
				Next
			Next
		Next
		' After the loop the cursor sits on the row just past the last CVP row, and this single
		' value is read from there.
		MELREMEX_G3_Filter_Price_CRS = ValFromField(UserIdx)	' READ - XLS Field Price
		End If
	End Sub

	''' <summary>
	''' `OneLin` is called for every model with `Coil` from `Coil1` to `Coil2`, then for every model
	''' again with `Coil3` to `Coil4`. The sheet must therefore list all low-coil rows of a group
	''' before its high-coil rows. An empty range, where the start is above the end, reads nothing.
	''' </summary>
	Private Sub OneGrup()
		For modelIdx = 1 To Sizes
			For Coil = Coil1 To Coil2
				OneLin()
			Next
		Next
		For modelIdx = 1 To Sizes
			For Coil = Coil3 To Coil4
				OneLin()
			Next
		Next
	End Sub
	''' <summary>
	''' Stores one sheet row into slot `ExecIdx`, `Coil`, `modelIdx`, `SerIdx`. Columns 2, 3 and 4
	''' fill price indexes 1, 2 and 3. Index 0 and the stock code come from columns chosen by user.
	''' The cursor advances even when `TakeData` is False, so row alignment is kept.
	''' </summary>
	Private Sub OneLin()
		If TakeData Then
			Dim f As Integer
			Dim ff As Integer
			f = 3 : ff = 2 : Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, ff) = ValFromField(f)
			f = 2 : ff = 1 : Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, ff) = ValFromField(f)
			f = 4 : ff = 3 : Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, ff) = ValFromField(f)
			If IsUser("SYROTOR") Then
				f = 7
			ElseIf IsUser("MILAZO") Then
				f = 11
			ElseIf IsUser("OEM") Then
				f = 14
			Else
				f = 5
			End If
			Dim x As String
			x = StringFromField(f) : Exec(ExecIdx).CodiceMagaz(Coil, modelIdx, SerIdx) = x

			If IsUser("SYROTOR") Then
				f = 9
			ElseIf IsUser("MILAZO") Then
				f = 10
			ElseIf IsUser("MELREMEX") Then
				f = 13
			Else
				f = 1
			End If
			ff = 0 : Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, ff) = ValFromField(f)
			If IsUser("SYROTOR MILAZO") Then	' for Syrotor & Milazo  Listino with price as string
				' The price goes through `Format` with two decimals and then back through `DecP`,
				' for example 12.345 becomes "12.35".
				Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, ff) = DecP(Format(Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, ff), "0.00"))
			End If
			If IsUser("SYROTOR") Then
				f = 8
				Exec(ExecIdx).MODEL(Coil, modelIdx, SerIdx) = Trim$(StringFromField(f))
			End If
			If IsUser("MILAZO") Then
				f = 12
				Exec(ExecIdx).MODEL(Coil, modelIdx, SerIdx) = Trim$(StringFromField(f))
			End If
			f = 6
			Exec(ExecIdx).MODEL_GARREREL(Coil, modelIdx, SerIdx) = Trim$(StringFromField(f))
			f = 15
			Exec(ExecIdx).DIMENSION_OEM(Coil, modelIdx, SerIdx) = Trim$(StringFromField(f))
		End If
		XLS_RowPos += 1	' Next Row in XLS recrod
	End Sub

	''' <summary>
	''' With no argument the source is the previous slot, so `ExecIdx` 4 copies from 3. A positive
	''' `fromExecIdx` names the source instead. The copy uses the current `Sizes` and coil ranges
	''' and reads no sheet rows.
	''' </summary>
	Private Sub CopyPrecGrup(Optional fromExecIdx As Short = 0)
		Dim srcExecIdx As Short

		srcExecIdx = ExecIdx - 1
		If fromExecIdx > 0 Then srcExecIdx = fromExecIdx
		For modelIdx = 1 To Sizes
			For Coil = Coil1 To Coil2
				' The loop reuses the module-level `UserIdx` as its counter, so it leaves that
				' field at 5 when it ends.
				For UserIdx = 0 To 4
					Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, UserIdx) = Exec(srcExecIdx).Price(Coil, modelIdx, SerIdx, UserIdx)
					Exec(ExecIdx).CodiceMagaz(Coil, modelIdx, SerIdx) = Exec(srcExecIdx).CodiceMagaz(Coil, modelIdx, SerIdx)
					If IsUser("SYROTOR MILAZO") Then Exec(ExecIdx).MODEL(Coil, modelIdx, SerIdx) = Exec(srcExecIdx).MODEL(Coil, modelIdx, SerIdx)
					Exec(ExecIdx).MODEL_GARREREL(Coil, modelIdx, SerIdx) = Exec(srcExecIdx).MODEL_GARREREL(Coil, modelIdx, SerIdx)
					Exec(ExecIdx).DIMENSION_OEM(Coil, modelIdx, SerIdx) = Exec(srcExecIdx).DIMENSION_OEM(Coil, modelIdx, SerIdx)
				Next
			Next
		Next
		For modelIdx = 1 To Sizes
			For Coil = Coil3 To Coil4
				For UserIdx = 0 To 4
					Exec(ExecIdx).Price(Coil, modelIdx, SerIdx, UserIdx) = Exec(srcExecIdx).Price(Coil, modelIdx, SerIdx, UserIdx)
					Exec(ExecIdx).CodiceMagaz(Coil, modelIdx, SerIdx) = Exec(srcExecIdx).CodiceMagaz(Coil, modelIdx, SerIdx)
					If IsUser("SYROTOR MILAZO") Then Exec(ExecIdx).MODEL(Coil, modelIdx, SerIdx) = Exec(srcExecIdx).MODEL(Coil, modelIdx, SerIdx)
					Exec(ExecIdx).MODEL_GARREREL(Coil, modelIdx, SerIdx) = Exec(srcExecIdx).MODEL_GARREREL(Coil, modelIdx, SerIdx)
					Exec(ExecIdx).DIMENSION_OEM(Coil, modelIdx, SerIdx) = Exec(srcExecIdx).DIMENSION_OEM(Coil, modelIdx, SerIdx)
				Next
			Next
		Next
	End Sub

	''' <summary>
	''' Reads column `FieldIndex` of the current cursor row and returns an empty string for a null
	''' cell. Any other value is converted to String on assignment.
	''' </summary>
	Private Function StringFromField(ByVal FieldIndex As Short) As String
		StringFromField = ""
		With XLS_tb.Rows(XLS_RowPos)
			If Not .IsNull(FieldIndex) Then StringFromField = .Item(FieldIndex)
		End With
	End Function
	''' <summary>
	''' Returns 0 for a null cell. Otherwise the cell value is converted to Double on assignment,
	''' which fails if the text is not numeric.
	''' </summary>
	Private Function ValFromField(ByVal FieldIndex As Short) As Double
		ValFromField = 0
		With XLS_tb.Rows(XLS_RowPos)
			If Not .IsNull(FieldIndex) Then ValFromField = .Item(FieldIndex)
		End With
	End Function
End Module
