Option Compare Text
Imports System.Runtime.InteropServices

''' <summary>
''' FUNCTION CODES OF FUN: 1 HEATING, 2 COOLING.
''' </summary>
Public Enum eFn
    FN1 = 1
    FN2 = 2
End Enum

Public Delegate Sub LAMBDA_GOSUB()

''' <summary>
''' RETRIES THE CALLS TO WORD AND EXCEL THAT THE OFFICE PROGRAM REJECTS WHILE BUSY. REGISTER AND REVOKE
''' GO IN PAIRS AROUND ONE AUTOMATION RUN. WITHOUT COM (MONO) THERE IS NOTHING TO REGISTER.
''' </summary>
Public Class MessageFilter
    Implements IOleMessageFilter

    <DllImport("Ole32.dll")>
    Private Shared Function CoRegisterMessageFilter(ByVal newFilter As IOleMessageFilter, ByRef oldFilter As IOleMessageFilter) As Integer
    End Function

    Public Shared Sub Register()
        SetFilter(New MessageFilter)
    End Sub

    Public Shared Sub Revoke()
        SetFilter(Nothing)
    End Sub

    Private Shared Sub SetFilter(ByVal Filter As IOleMessageFilter)
        Dim OldFilter As IOleMessageFilter = Nothing
        Try
            CoRegisterMessageFilter(Filter, OldFilter)
        Catch ex As DllNotFoundException
        End Try
    End Sub

    Private Function HandleInComingCall(ByVal dwCallType As Integer, ByVal hTaskCaller As IntPtr, ByVal dwTickCount As Integer, ByVal lpInterfaceInfo As IntPtr) As Integer Implements IOleMessageFilter.HandleInComingCall
        Return 0
    End Function

    ' 2 IS SERVERCALL_RETRYLATER: TRY AGAIN AT ONCE (99), OTHERWISE CANCEL (-1).
    Private Function RetryRejectedCall(ByVal hTaskCallee As IntPtr, ByVal dwTickCount As Integer, ByVal dwRejectType As Integer) As Integer Implements IOleMessageFilter.RetryRejectedCall
        If dwRejectType = 2 Then Return 99
        Return -1
    End Function

    Private Function MessagePending(ByVal hTaskCallee As IntPtr, ByVal dwTickCount As Integer, ByVal dwPendingType As Integer) As Integer Implements IOleMessageFilter.MessagePending
        Return 2
    End Function

    <ComImport(), Guid("00000016-0000-0000-C000-000000000046"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
    Private Interface IOleMessageFilter
        <PreserveSig> Function HandleInComingCall(ByVal dwCallType As Integer, ByVal hTaskCaller As IntPtr, ByVal dwTickCount As Integer, ByVal lpInterfaceInfo As IntPtr) As Integer
        <PreserveSig> Function RetryRejectedCall(ByVal hTaskCallee As IntPtr, ByVal dwTickCount As Integer, ByVal dwRejectType As Integer) As Integer
        <PreserveSig> Function MessagePending(ByVal hTaskCallee As IntPtr, ByVal dwTickCount As Integer, ByVal dwPendingType As Integer) As Integer
    End Interface
End Class

Partial Module vbvar

    ' THE SPEEDS OF THE POSITION BEING PRINTED: SLOTS FIRST..LAST OF VALUES_FOR_PROJ_SAVING(ACTUALPOS, SLOT), AS
    ' SAVESELECTION FILLED THEM; THE H_ ARRAYS HOLD THEIR VALUES FOR FUN, INDEXED BY SLOT.
    Dim FIRST_POS_OF_SPEEDS_SAVED, LAST_POS_OF_SPEEDS_SAVED As Short
    Dim NumOfSpeeds As Integer
    Dim SLOT_1speed As Short
    Dim H_SPEED_NAME(20) As String
    Dim H_TU(20), H_qw(20), H_Power(20), H_PSE(20), H_dpw(20), H_LAT(20), H_MotorW(20) As Single
    Dim COLUMN_SELECTED, SELECTED_COLUMN As Integer
    Dim ExtPressIdx As Integer
    Dim Power, MotorW_1speed, PREZ_1speed As Single
    Dim ActualModelName_1speed As String
    Dim v As Single

    ' SOUND ROWS: FIRST INDEX FUN (1 HEATING, 2 COOLING), SECOND 1 POWER, 2 PRESSURE AT THE OUTLET, 3 AT THE INLET.
    Dim DBA_LINE_RQRD, DBA_InOut_LINES_RQRD As Boolean
    Dim DBA_TEXT(2, 3) As String
    Dim DBA_VALS(2, 3, 20) As Single

    Dim PREZ_TOT_LIST, PREZ_TOT_NET As Single
    Dim MyTableStyle As Object
    Dim TabCharPitch As Integer

    ''' <summary>
    ''' TRUE WHEN THE UNIT WAS SELECTED FOR THE REQUIRED CONDITIONS (NOT A VERIFICATION OF A CHOSEN MODEL).
    ''' </summary>
    Private Function SCELTA() As Boolean
        Return inp(ActualPos).ResaMax = ResaMaxCode.scelta
    End Function

    ''' <summary>
    ''' THE DATA OF POSITION ACTUALPOS THAT THE PRINTING READS, AND THE SELECTED SPEED'S SAVED RESULTS.
    ''' </summary>
    Private Sub SetDataOfOnePos()
        With inp(ActualPos)
            FanType = .FanType : Esec = .Esecuz : NumOfCoils = .NumOfCoils : QFun = .QualiFun
            GlycolConcIdx = .GlycolConcIdx : ExtPressIdx = .ExtPressIdx : NumUnit = .NumUnit
            SelectedSpeedValue = .SelectSpeedValue : SELECTED_COLUMN = .SELECTED_SPEED_COLUMN
            mdIdx = .mdIdx : CoilType = .CoilType
            GrigliaSK = "HT" & Chr(65 + .GrigliaSK)
            Def_Params_Of_Speed_Input()
            Selected_Speed_Range = .speed
            ' SAVESELECTION PUTS THE SELECTED SPEED IN ITS OWN SLOT WHEN IT SAVES ONE SPEED, OTHERWISE ALL SPEEDS
            ' FROM THE FIRST FILLED ONE IN SLOT 1.
            SLOT_1speed = .SelectSpeedValue
            If MANY_SPEEDS_SAVED() Then SLOT_1speed = .SelectSpeedValue - .FirstSpeed_FILLED + 1
        End With
        If Esec >= 0 And Esec <= Exec.GetUpperBound(0) Then
            ExecCode = Exec(Esec).Code : ExecSTDCode = Exec(Esec).STDCode
        End If
        SAVED_RANGE()
        If SLOT_1speed < 1 Or SLOT_1speed > Values_For_Proj_Saving.GetUpperBound(1) Then SLOT_1speed = FIRST_POS_OF_SPEEDS_SAVED
        With Values_For_Proj_Saving(ActualPos, SLOT_1speed)
            ActualModelName_1speed = .ActualModelName : ActualModelName_1speed_GARREREL = .ActualModelName_GARREREL
            CodiceMagaz = .CodiceMagaz : MODEL_DESCR_BY_EXECUTION = .MODEL_DESCR_BY_EXECUTION
            AirFlowM3h_1speed = .AirFlowM3h : SPEED_NAME_1speed = .SPEED_NAME : MotorW_1speed = .MotorW
            RaffRows_1speed = .RaffRows : RiscRows_1speed = .RiscRows : PREZ_1speed = .PREZ
        End With
    End Sub

    Private Function MANY_SPEEDS_SAVED() As Boolean
        Return Selected_Speed_Range = InpPosSpeed_3Standard Or Selected_Speed_Range = InpPosSpeed_5Standard _
            Or inp(ActualPos).ResaMax = -3 Or Selected_Speed_Range = InpPosSpeed_ALL Or Selected_Speed_Range = InpPosSpeed_1_TO_10V
    End Function

    ''' <summary>
    ''' ONE SPEED, THE SELECTED ONE, IN THE TABLES.
    ''' </summary>
    Private Sub SetDataOfOneSpeed()
        FIRST_POS_OF_SPEEDS_SAVED = SLOT_1speed
        LAST_POS_OF_SPEEDS_SAVED = SLOT_1speed
        SET_H_VALUES()
    End Sub

    ''' <summary>
    ''' EVERY SAVED SPEED IN THE TABLES.
    ''' </summary>
    Private Sub TRASFDATA()
        SAVED_RANGE()
        SET_H_VALUES()
    End Sub

    ' THE SLOTS THAT HOLD A SAVED SPEED.
    Private Sub SAVED_RANGE()
        Dim k As Short
        FIRST_POS_OF_SPEEDS_SAVED = 0
        For k = 1 To Values_For_Proj_Saving.GetUpperBound(1)
            If Values_For_Proj_Saving(ActualPos, k).AirFlowM3h > 0 Then
                If FIRST_POS_OF_SPEEDS_SAVED = 0 Then FIRST_POS_OF_SPEEDS_SAVED = k
                LAST_POS_OF_SPEEDS_SAVED = k
            End If
        Next
    End Sub

    ' THE VALUES OF SLOTS FIRST..LAST FOR FUN, AS THE RESULTS GRID SHOWS THEM (W, L/S, KPA).
    Private Sub SET_H_VALUES()
        Dim k As Short
        NumOfSpeeds = LAST_POS_OF_SPEEDS_SAVED - FIRST_POS_OF_SPEEDS_SAVED + 1
        ReDim H_AirFlowM3h(20)
        With If(Fun = 2, inp(ActualPos).Raff, inp(ActualPos).Risc)
            TS = .TS : TE = .TE
        End With
        For k = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
            With Values_For_Proj_Saving(ActualPos, k)
                H_SPEED_NAME(k) = .SPEED_NAME : H_AirFlowM3h(k) = .AirFlowM3h : H_MotorW(k) = .MotorW
                If Fun = 2 Then
                    H_TU(k) = .RaffTU : H_qw(k) = .Raffqw : H_Power(k) = .RaffPower : H_PSE(k) = .RaffPSE : H_dpw(k) = .Raffdpw : H_LAT(k) = .RaffLAT
                Else
                    H_TU(k) = .RiscTU : H_qw(k) = .Riscqw : H_Power(k) = .RiscPower : H_PSE(k) = .RiscPSE : H_dpw(k) = .Riscdpw : H_LAT(k) = .RiscLAT
                End If
            End With
            H_qw(k) /= F3600 : H_Power(k) /= F860 : H_PSE(k) /= F860 : H_dpw(k) *= F10
        Next
    End Sub

    ''' <summary>
    ''' THE SELECTED SPEED'S VALUES FOR FUN, UNCONVERTED, FOR THE ONE-SPEED TABLE.
    ''' </summary>
    Private Sub SetVarOneSpeed()
        SetDataOfOneSpeed()
        TU = H_TU(SLOT_1speed) : QW = H_qw(SLOT_1speed) * F3600 : Power = H_Power(SLOT_1speed) * F860
        PSE = H_PSE(SLOT_1speed) * F860 : dpw = H_dpw(SLOT_1speed) / F10 : L_A_T = H_LAT(SLOT_1speed)
    End Sub

    ' ONE SPEED OR ALL SAVED SPEEDS, AS XLS_SETDATAOFONEPOS CHOOSES.
    Private Sub SET_SPEEDS()
        If SCELTA() Or Not MANY_SPEEDS_SAVED() Then
            SetDataOfOneSpeed()
        Else
            TRASFDATA()
        End If
    End Sub

    ''' <summary>
    ''' PA OF THE EXTERNAL PRESSURE: TYPED IN PA FOR MTL AND THE MELREMEX CRC, OTHERWISE THE SERIES' STANDARD
    ''' PRESSURE OF INDEX EXTPRESSIDX.
    ''' </summary>
    Private Function EXT_PRESS_VAL() As Single
        If EXT_PRESS_BY_TEXT_BOX() Then Return ExtPressIdx
        Return FC(FanType).ExtPress(ExtPressIdx)
    End Function

    ''' <summary>
    ''' READS THE THREE SOUND LABELS OF THE CURRENT FRAME (POWER, PRESSURE AT THE OUTLET, AT THE INLET) AND
    ''' SETS THE SOUND ROWS OF THE SAVED SPEEDS; A ROW IS REQUIRED WHEN SOME SPEED HAS A VALUE.
    ''' </summary>
    Private Sub DEFINE_DBA_OUT()
        Dim x, k, s As Short, Lbl(3) As String
        For k = 1 To 3
            Lbl(k) = Trim(FramLin().Replace("\", ""))
        Next
        DBA_LINE_RQRD = False : DBA_InOut_LINES_RQRD = False
        For x = 1 To 2
            For k = 1 To 3
                DBA_TEXT(x, k) = Lbl(k) & " " & FunzNam(x)
            Next
            For s = FIRST_POS_OF_SPEEDS_SAVED To LAST_POS_OF_SPEEDS_SAVED
                With Values_For_Proj_Saving(ActualPos, s)
                    DBA_VALS(x, 1, s) = If(x = 2, .RaffDBAW, .RiscDBAW)
                    DBA_VALS(x, 2, s) = If(x = 2, .RaffDBAp_out, .RiscDBAp_out)
                    DBA_VALS(x, 3, s) = If(x = 2, .RaffDBAp_in, .RiscDBAp_in)
                End With
                If DBA_VALS(x, 1, s) > 0 Then DBA_LINE_RQRD = True
                If DBA_VALS(x, 2, s) > 0 Or DBA_VALS(x, 3, s) > 0 Then DBA_InOut_LINES_RQRD = True
            Next
        Next
    End Sub

    ''' <summary>
    ''' THE DIMENSIONS ROW: ITS LABEL (NEXT LINE OF THE CURRENT FRAME) AND THE SAVED DIMENSION OF THE UNIT.
    ''' </summary>
    Private Sub Give_Dimensions(ByRef Label As String, ByRef Value As String, ByRef Line2 As String)
        Label = Trim(FramLin().Replace("\", ""))
        Value = Trim(Values_For_Proj_Saving(ActualPos, SLOT_1speed).DIMENSION)
        Line2 = ""
    End Sub

    ''' <summary>
    ''' THE COIL CONNECTION ROWS: LETTER AND TEXT OF EACH COIL.
    ''' </summary>
    Private Sub Give_Connections(ByRef Letter1 As String, ByRef Text1 As String, ByRef Letter2 As String, ByRef Text2 As String)
        Letter1 = "A" : Letter2 = "B"
        Text1 = FunzNam(If(QFun = 1, 1, 2)) : Text2 = FunzNam(1)
    End Sub

    Private Sub Give_MODEL_DESCR_BY_EXECUTION()
        MODEL_DESCR_BY_EXECUTION = Trim(Values_For_Proj_Saving(ActualPos, SLOT_1speed).MODEL_DESCR_BY_EXECUTION)
    End Sub

    ' THE FOUR CRS VERSIONS ARE LEFT/RIGHT CONNECTIONS WITH THE STANDARD OR THE G3 FILTER.
    Private Function VERSIONS_CRS_MELREMEX() As String
        Return DescrOfVERSIONS_CRS_MELREMEX(If(Is_Melremex_Connection_Side_Right(), 1, 0) + If(Is_Melremex_G3_Filter(), 2, 0))
    End Function

    Private Function MODEL_NAME_TO_PREZ() As String
        Return Trim(ActualModelName_1speed)
    End Function

    ''' <summary>
    ''' UNIT PRICE OF THE POSITION'S MODEL IN VALTOPRINT, AS THE RESULTS GRID SHOWS IT: GARREREL'S PRICE LIST BY
    ''' PART CODE, OTHERWISE THE SAVED PRICE IN THE OFFER'S CURRENCY.
    ''' </summary>
    Private Sub GiveModelPrice()
        Dim s As String = ""
        If IsUser("GARREREL") AndAlso WTAB_DATITEC2.SorteList_PRICES.TryGetValue(Trim(CodiceMagaz), s) Then
            ValToPrint = DecP(s)
        Else
            ValToPrint = SetDecimals(Set_CHANGE(PREZ_1speed))
        End If
    End Sub

    ' THE EURO SIGN OF THE PRICE HEADINGS BECOMES THE OFFER'S CURRENCY (FRANCS WHEN SET_CHANGE CONVERTS THE PRICES).
    Private Function REPLACE_CARRENCY_SYMBOLS(ByVal s As String) As String
        Return Replace(s, "€", If(Set_CHANGE(1) <> 1, "CHF", Valuta))
    End Function

    ''' <summary>
    ''' TESTS EXCEL ONCE PER SESSION AS WORD_VERIFYVERSION TESTS WORD: EXCELUNAVAILABLEMSG IS EMPTY OR THE REASON.
    ''' </summary>
    Private Sub XLS_Verify_Version(ByRef oExcel As Object)
        If ExcelUnavailableMsg <> "NOT_TESTED" Then Exit Sub
        ExcelUnavailableMsg = ""
        Try
            oExcel = CreateObject("Excel.Application")
            If Val(oExcel.Version) >= 12 Then Exit Sub
        Catch ex As Exception
        End Try
        oExcel = Nothing
        ExcelUnavailableMsg = "Program requires office excel version 12 (2007) for this feature"
    End Sub

    ''' <summary>
    ''' THE DESCRIPTION IS COMMON WHEN EVERY POSITION IS OF THE SAME SERIES AND VERSION: IT IS THEN PRINTED
    ''' ONCE, BEFORE THE FIRST MODEL.
    ''' </summary>
    Private Sub FindIfCommonDescr()
        Dim k As Short
        IsCommonDescr = InOff.NumOfPositions > 1
        For k = 2 To InOff.NumOfPositions
            If inp(k).FanType <> inp(1).FanType Or inp(k).Esecuz <> inp(1).Esecuz Or inp(k).GrigliaSK <> inp(1).GrigliaSK Then IsCommonDescr = False
        Next
    End Sub

    ''' <summary>
    ''' A DRAWING IS PRINTED AFTER THE LAST POSITION THAT USES IT.
    ''' </summary>
    Private Sub Find_DRAWING_To_Print()
        Dim Names(InOff.NumOfPositions) As String
        ReDim DRAWING_at_Position(InOff.NumOfPositions)
        For ActualPos = 1 To InOff.NumOfPositions
            SetDataOfOnePos()
            Names(ActualPos) = Get_Drawing_File_Name()
        Next
        For ActualPos = 1 To InOff.NumOfPositions
            DRAWING_at_Position(ActualPos) = InOff.StampoDISE <> 0 And Names(ActualPos) <> "" And Array.IndexOf(Names, Names(ActualPos), ActualPos + 1) < 0
        Next
    End Sub

    ''' <summary>
    ''' THE USER'S LOGO (XLS_DEFINE_LOGO): AN EMBEDDED RESOURCE OR A FILE; NOTHING WHEN THERE IS NONE.
    ''' </summary>
    Private Function LOGO_IMAGE() As Image
        XLS_Define_Logo()
        If LOGO_FILE_PATH = "" Then Return Nothing
        If Not LOGO_FILE_PATH.Contains("PELNEDOR.") Then Return If(IO.File.Exists(LOGO_FILE_PATH), Image.FromFile(LOGO_FILE_PATH), Nothing)
        Return RESOURCE_IMAGE(LOGO_FILE_PATH)
    End Function

    Private Function RESOURCE_IMAGE(ByVal Name As String) As Image
        Dim st As IO.Stream = Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Name)
        Return If(st Is Nothing, Nothing, Image.FromStream(st))
    End Function

    ''' <summary>
    ''' THE EMBEDDED IMAGE NAME AS A FILE FOR THE OFFICE PROGRAMS (THE NAME ITSELF WHEN IT IS NOT EMBEDDED).
    ''' </summary>
    Private Function RESOURCE_TO_FILE(ByVal Name As String) As String
        Dim img As Image = RESOURCE_IMAGE(Name)
        If img Is Nothing Then Return Name
        Name = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData, "LOGO.jpg")
        img.Save(Name, System.Drawing.Imaging.ImageFormat.Jpeg)
        Return Name
    End Function

    ''' <summary>
    ''' THE FIRST FILE PROG_USER_FC_0..9 WITH EXTENSION EXT IN THE TEMPORARY FOLDER THAT NO PROGRAM HOLDS OPEN
    ''' (THE NAMES OF THE XLSX EXPORT); IT BECOMES PROJARCHIV, THE FILE SHOWN AT THE END.
    ''' </summary>
    Public Function OUT_FILE(ByVal Ext As String) As String
        For i As Short = 0 To 9
            ProjArchiv = My.Computer.FileSystem.SpecialDirectories.Temp & "\" & PROG_USER & "_FC_" & i & Ext
            If Not FileInUse(ProjArchiv) Then Exit For
        Next
        Return ProjArchiv
    End Function

End Module
