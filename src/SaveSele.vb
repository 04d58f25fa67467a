' Copies the calculated rows for the unit the user selected into row ActualPos of
' Values_For_Proj_Saving, one column per motor speed. SaveSelection clears that row and stores on
' inp(ActualPos) the coil type, the md index and the range of filled speeds. It then sends control
' to Do1Speed, which saves only the selected speed, or to DoManySpeeds, which saves every speed.
' Both end in DoSav, which chooses by QualiFun which of SaveRisc and SaveRaff to call and in what
' order. The module-level speed, speed_Dest and Cancel2, and the outer yPrimFun, ySecFun, yRisc
' and yRaff, carry state between these calls, so each must be set before DoSav runs.
Option Explicit On
Module SaveSele
    ''' <summary>
    ''' Holds the caller's Cancel flag while the private subs run, so Do1Speed can raise it without
    ''' taking a parameter.
    ''' </summary>
    Dim Cancel2 As Short
#Region "Save sele"

    'creates Values_For_Proj_Saving
    Dim msg1 As String
    ''' <summary>
    ''' Current speed value; GiveYPrimFun and GiveYSecFun match rows against it, and ClearValues and
    ''' DoManySpeeds also use it as their loop counter.
    ''' </summary>
    Dim speed As Short
    ''' <summary>
    ''' Column of Values_For_Proj_Saving that SaveRisc and SaveRaff write into.
    ''' </summary>
    Dim speed_Dest As Short
    ''' <summary>
    ''' Fills row ActualPos of Values_For_Proj_Saving from the selected unit and sets Cancel to True
    ''' when a needed secondary row can't be found.
    ''' </summary>
    Sub SaveSelection(ByRef Cancel As Short)
        ' Cancel is copied back at the end of the sub. No path exits early, so every call returns
        ' Cancel2 through Cancel.
        Cancel2 = Cancel
        ClearValues()
        Dim ctr As Short
        FrameParm(41)
        ' msg1 is read before any lookup and is used only by Do1Speed, as the text shown when no
        ' secondary row matches.
        msg1 = FramLin()


        '---------------------
        yPrimFun = inp(ActualPos).SelectedUnit
        CoilType = CoilTypeTab1(yPrimFun)
        inp(ActualPos).CoilType = CoilType
        mdIdx = Values_From_Calc(yPrimFun).md
        inp(ActualPos).mdIdx = mdIdx
        inp(ActualPos).SelectSpeedValue = Values_From_Calc(yPrimFun).ForTo_Speed_Value
        ' Sentinels 999 and -1 are set so that the first matching row replaces both. If no row in
        ' ymin..ymax matches, they stay 999 and -1.
        inp(ActualPos).FirstSpeed_FILLED = 999
        inp(ActualPos).LastSpeed_FILLED = -1
        inp(ActualPos).FirstSpeed = Values_From_Calc(yPrimFun).FirstSpeed
        inp(ActualPos).LastSpeed = Values_From_Calc(yPrimFun).LastSpeed
        ' Only rows with the same md and coil type as the selection count toward the filled-speed
        ' range.
        For ctr = ymin To ymax
            If Values_From_Calc(ctr).md <> mdIdx Then Continue For
            If CoilType <> CoilTypeTab1(ctr) Then Continue For
            If Values_From_Calc(ctr).ActualSpeedIdx_of_Calc2 < inp(ActualPos).FirstSpeed_FILLED Then inp(ActualPos).FirstSpeed_FILLED = Values_From_Calc(ctr).ActualSpeedIdx_of_Calc2
            If Values_From_Calc(ctr).ActualSpeedIdx_of_Calc2 > inp(ActualPos).LastSpeed_FILLED Then inp(ActualPos).LastSpeed_FILLED = Values_From_Calc(ctr).ActualSpeedIdx_of_Calc2
        Next ctr
        ' Column of the chosen speed counted from the first filled speed rather than the first
        ' catalogue speed. For example, Progressive_of_Speed 3, FirstSpeed 1 and FirstSpeed_FILLED
        ' 2 give column 3 - (2 - 1) = 2.
        inp(ActualPos).SELECTED_SPEED_COLUMN = Values_From_Calc(yPrimFun).Progressive_of_Speed - (inp(ActualPos).FirstSpeed_FILLED - inp(ActualPos).FirstSpeed)

        ' These speed ranges, and ResaMax -3, save every speed column rather than only the
        ' selected one.
        If (Selected_Speed_Range = InpPosSpeed_3Standard Or Selected_Speed_Range = InpPosSpeed_5Standard _
           Or inp(ActualPos).ResaMax = -3 Or Selected_Speed_Range = InpPosSpeed_ALL) Then
            DoManySpeeds()
        ElseIf (Selected_Speed_Range = InpPosSpeed_1_TO_10V) Then
            DoManySpeeds()
        Else
            ' Any other range saves only the selected speed.
            Do1Speed()
        End If

        Cancel = Cancel2
    End Sub
    ''' <summary>
    ''' Saves only the selected unit's speed. For dual QualiFun values it cancels when no matching
    ''' secondary row exists.
    ''' </summary>
    Private Sub Do1Speed()
        'speed rotations V is the same on all motor steps
        'ALSO THE DOUBLE SPEED FUNCTION
        speed = Values_From_Calc(yPrimFun).ForTo_Speed_Value

        ' The column equals the speed value itself and is not shifted by FirstSpeed_FILLED as it
        ' is in DoManySpeeds. For example, speed value 3 is written to column 3.
        speed_Dest = speed

        ySecFun = 0
        ' QualiFun 3 to 6 need a second row from the y2min..y2max range as well.
        If inp(ActualPos).QualiFun = 3 Or inp(ActualPos).QualiFun = 4 Or inp(ActualPos).QualiFun = 5 Or inp(ActualPos).QualiFun = 6 Then
            ySecFun = GiveYSecFun()
            If ySecFun = 0 Then
                DoMsgBox(msg1, 0)
                ' True stored in a Short gives -1. Exiting here skips DoSav, so the row keeps the
                ' values ClearValues wrote.
                Cancel2 = True
                Exit Sub
            End If
        End If

        DoSav()

    End Sub
    ''' <summary>
    ''' Saves one column per speed, with columns shifted so that FirstSpeed_FILLED lands in column
    ''' 1.
    ''' </summary>
    Private Sub DoManySpeeds()
        'speed rotations V depends by the motor steps
        'other motor steps on other speed
        Dim max_Index As Short
        ' Upper bound of the speed dimension, the same bound ClearValues clears up to.
        max_Index = UBound(Values_For_Proj_Saving, 2)

        For speed = 1 To max_Index
            ' For example, FirstSpeed_FILLED 2 gives speed 1 → 0 (skipped), speed 2 → column 1 and
            ' speed 3 → column 2.
            speed_Dest = speed - inp(ActualPos).FirstSpeed_FILLED + 1
            If speed_Dest <= 0 Then Continue For
            ySecFun = 0
            ' GiveYPrimFun returns 0 when no row has this speed, and DoSav still runs with that
            ' index.
            yPrimFun = GiveYPrimFun()
            If inp(ActualPos).QualiFun = 3 Or inp(ActualPos).QualiFun = 4 Or inp(ActualPos).QualiFun = 5 Or inp(ActualPos).QualiFun = 6 Then
                ' Unlike in Do1Speed, a missing secondary match does not cancel: ySecFun stays 0
                ' and saving goes on.
                ySecFun = GiveYSecFun()
            End If
            DoSav()
        Next speed
        ' The loop left yPrimFun, speed and ySecFun on the last speed. These lines set them back
        ' to the selected unit for code that runs after SaveSelection.
        yPrimFun = inp(ActualPos).SelectedUnit
        speed = Values_From_Calc(yPrimFun).ForTo_Speed_Value
        ySecFun = GiveYSecFun()
    End Sub
    ''' <summary>
    ''' Returns the first row in ymin..ymax with the selection's md, coil type and the current speed
    ''' value, or 0 if none matches.
    ''' </summary>
    Private Function GiveYPrimFun() As Short
        Dim ctr As Short
        GiveYPrimFun = 0
        For ctr = ymin To ymax
            If Values_From_Calc(ctr).md <> mdIdx Then Continue For
            If CoilType <> CoilTypeTab1(ctr) Then Continue For
            If speed <> Values_From_Calc(ctr).ForTo_Speed_Value Then Continue For
            GiveYPrimFun = ctr
            Exit For
        Next
    End Function
    ''' <summary>
    ''' Same three tests as GiveYPrimFun, but over y2min..y2max, where the secondary rows are looked
    ''' up. The first match wins and 0 means none.
    ''' </summary>
    Private Function GiveYSecFun()
        Dim ctr As Short
        GiveYSecFun = 0
        For ctr = y2min To y2max
            If Values_From_Calc(ctr).md <> mdIdx Then Continue For
            If CoilType <> CoilTypeTab1(ctr) Then Continue For
            If speed <> Values_From_Calc(ctr).ForTo_Speed_Value Then Continue For
            GiveYSecFun = ctr
            Exit For
        Next
    End Function
    ''' <summary>
    ''' Resets every field that SaveRisc and SaveRaff write, for row ActualPos only, so columns no
    ''' speed fills stay zero or empty.
    ''' </summary>
    Private Sub ClearValues()
        Dim last_Index As Short
        'This procedure clears the items

        last_Index = Values_For_Proj_Saving.GetUpperBound(1)

        ' The module-level speed is the loop counter, so it ends at last_Index + 1. Do1Speed and
        ' DoManySpeeds set it again before using it.
        For speed = 1 To last_Index
            Values_For_Proj_Saving(ActualPos, speed).Raffdpw = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffLAT = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffPower = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffPSE = 0
            Values_For_Proj_Saving(ActualPos, speed).Raffqw = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffRows = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffSpeed = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffTU = 0

            Values_For_Proj_Saving(ActualPos, speed).RaffDBAp = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffDBAp_in = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffDBAp_out = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffDBAW = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffDBAW_in = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffDBAW_out = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffNoiseCriteria = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffNoiseR = 0
            Values_For_Proj_Saving(ActualPos, speed).RaffThrowDistance = 0

            Values_For_Proj_Saving(ActualPos, speed).Riscdpw = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscLAT = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscPower = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscPSE = 0
            Values_For_Proj_Saving(ActualPos, speed).Riscqw = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscRows = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscSpeed = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscTU = 0

            Values_For_Proj_Saving(ActualPos, speed).RiscDBAp = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscDBAp_in = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscDBAp_out = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscDBAW = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscDBAW_in = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscDBAW_out = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscNoiseCriteria = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscNoiseR = 0
            Values_For_Proj_Saving(ActualPos, speed).RiscThrowDistance = 0

            Values_For_Proj_Saving(ActualPos, speed).MotorW = 0
            Values_For_Proj_Saving(ActualPos, speed).VOLT = 0
            Values_For_Proj_Saving(ActualPos, speed).AirFlowM3h = 0
            Values_For_Proj_Saving(ActualPos, speed).md = 0
            Values_For_Proj_Saving(ActualPos, speed).PREZ = 0
            Values_For_Proj_Saving(ActualPos, speed).CodiceMagaz = ""
            Values_For_Proj_Saving(ActualPos, speed).MODEL_DESCR_BY_EXECUTION = ""
            Values_For_Proj_Saving(ActualPos, speed).DIMENSION = ""
            Values_For_Proj_Saving(ActualPos, speed).SPEED_NAME = ""
            Values_For_Proj_Saving(ActualPos, speed).ActualModelName = ""
            Values_For_Proj_Saving(ActualPos, speed).ActualModelName_GARREREL = ""
            Values_For_Proj_Saving(ActualPos, speed).Condensed_water = 0
        Next
    End Sub
    ''' <summary>
    ''' The fields common to both sides (MotorW, SPEED_NAME, VOLT, model names, AirFlowM3h, md,
    ''' PREZ, CodiceMagaz, description, DIMENSION) are overwritten by whichever save runs last. A
    ''' QualiFun outside 1 to 6 writes nothing.
    ''' </summary>
    Private Sub DoSav()
        'QualiFun = 1 per riscal
        'QualiFun = 2 per raff
        'QualiFun = 3 per double: Raff/Risc
        'QualiFun = 5 per double, Raff/Risc with different speed for Raff/Risc
        'QualiFun = 4 per double Risc/Raff
        'QualiFun = 6 per double Risc/Raff with different speed for Risc/Raff

        If inp(ActualPos).QualiFun = 1 Then
            yRisc = yPrimFun
            SaveRisc()
        End If

        If inp(ActualPos).QualiFun = 2 Then
            yRaff = yPrimFun
            SaveRaff()
        End If


        ' SaveRisc runs second here, so the common fields come from the secondary row ySecFun.
        If inp(ActualPos).QualiFun = 3 Or inp(ActualPos).QualiFun = 5 Then
            yRaff = yPrimFun
            SaveRaff()
            yRisc = ySecFun
            SaveRisc()
        End If

        ' SaveRaff runs second here, so the common fields come from the secondary row ySecFun.
        If inp(ActualPos).QualiFun = 4 Or inp(ActualPos).QualiFun = 6 Then
            yRisc = yPrimFun
            SaveRisc()
            yRaff = ySecFun
            SaveRaff()
        End If

    End Sub
    ''' <summary>
    ''' Copies the yRisc row into column speed_Dest. It never writes Condensed_water, so that field
    ''' keeps what ClearValues or an earlier SaveRaff left.
    ''' </summary>
    Private Sub SaveRisc()
        Values_For_Proj_Saving(ActualPos, speed_Dest).Riscdpw = Values_From_Calc(yRisc).dpw
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscLAT = Values_From_Calc(yRisc).LAT
        Values_For_Proj_Saving(ActualPos, speed_Dest).MotorW = Values_From_Calc(yRisc).MotorW
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscPower = Values_From_Calc(yRisc).Power
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscPSE = Values_From_Calc(yRisc).PSE
        Values_For_Proj_Saving(ActualPos, speed_Dest).Riscqw = Values_From_Calc(yRisc).qw
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscRows = Values_From_Calc(yRisc).Nr
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscSpeed = Values_From_Calc(yRisc).ForTo_Speed_Value
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscTU = Values_From_Calc(yRisc).TU

        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscDBAp = Values_From_Calc(yRisc).DBAp
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscDBAp_in = Values_From_Calc(yRisc).DBAp_in
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscDBAp_out = Values_From_Calc(yRisc).DBAp_out
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscDBAW = Values_From_Calc(yRisc).DBAW
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscDBAW_in = Values_From_Calc(yRisc).DBAW_in
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscDBAW_out = Values_From_Calc(yRisc).DBAW_out
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscNoiseCriteria = Values_From_Calc(yRisc).NoiseCriteria
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscNoiseR = Values_From_Calc(yRisc).NoiseR
        Values_For_Proj_Saving(ActualPos, speed_Dest).RiscThrowDistance = Values_From_Calc(yRisc).ThrowDistance
        Values_For_Proj_Saving(ActualPos, speed_Dest).SPEED_NAME = Values_From_Calc(yRisc).SPEED_NAME
        Values_For_Proj_Saving(ActualPos, speed_Dest).VOLT = Values_From_Calc(yRisc).VOLT
        Values_For_Proj_Saving(ActualPos, speed_Dest).ActualModelName = Values_From_Calc(yRisc).ActualModelName
        Values_For_Proj_Saving(ActualPos, speed_Dest).ActualModelName_GARREREL = Values_From_Calc(yRisc).ActualModelName_GARREREL
        Values_For_Proj_Saving(ActualPos, speed_Dest).AirFlowM3h = Values_From_Calc(yRisc).AirFlowM3h
        Values_For_Proj_Saving(ActualPos, speed_Dest).md = Values_From_Calc(yRisc).md
        Values_For_Proj_Saving(ActualPos, speed_Dest).PREZ = Values_From_Calc(yRisc).PREZ
        Values_For_Proj_Saving(ActualPos, speed_Dest).CodiceMagaz = Values_From_Calc(yRisc).CodiceMagaz
        Values_For_Proj_Saving(ActualPos, speed_Dest).MODEL_DESCR_BY_EXECUTION = Values_From_Calc(yRisc).MODEL_DESCR_BY_EXECUTION
        Values_For_Proj_Saving(ActualPos, speed_Dest).DIMENSION = Values_From_Calc(yRisc).DIMENSION
    End Sub
    ''' <summary>
    ''' Copies the yRaff row into column speed_Dest, including the common fields that SaveRisc also
    ''' writes.
    ''' </summary>
    Private Sub SaveRaff()
        Values_For_Proj_Saving(ActualPos, speed_Dest).Raffdpw = Values_From_Calc(yRaff).dpw
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffLAT = Values_From_Calc(yRaff).LAT
        Values_For_Proj_Saving(ActualPos, speed_Dest).MotorW = Values_From_Calc(yRaff).MotorW
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffPower = Values_From_Calc(yRaff).Power
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffPSE = Values_From_Calc(yRaff).PSE
        Values_For_Proj_Saving(ActualPos, speed_Dest).Raffqw = Values_From_Calc(yRaff).qw
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffRows = Values_From_Calc(yRaff).Nr
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffSpeed = Values_From_Calc(yRaff).ForTo_Speed_Value
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffTU = Values_From_Calc(yRaff).TU

        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffDBAp = Values_From_Calc(yRaff).DBAp
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffDBAp_in = Values_From_Calc(yRaff).DBAp_in
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffDBAp_out = Values_From_Calc(yRaff).DBAp_out
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffDBAW = Values_From_Calc(yRaff).DBAW
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffDBAW_in = Values_From_Calc(yRaff).DBAW_in
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffDBAW_out = Values_From_Calc(yRaff).DBAW_out
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffNoiseCriteria = Values_From_Calc(yRaff).NoiseCriteria
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffNoiseR = Values_From_Calc(yRaff).NoiseR
        Values_For_Proj_Saving(ActualPos, speed_Dest).RaffThrowDistance = Values_From_Calc(yRaff).ThrowDistance
        Values_For_Proj_Saving(ActualPos, speed_Dest).SPEED_NAME = Values_From_Calc(yRaff).SPEED_NAME
        Values_For_Proj_Saving(ActualPos, speed_Dest).VOLT = Values_From_Calc(yRaff).VOLT
        Values_For_Proj_Saving(ActualPos, speed_Dest).ActualModelName = Values_From_Calc(yRaff).ActualModelName
        Values_For_Proj_Saving(ActualPos, speed_Dest).ActualModelName_GARREREL = Values_From_Calc(yRaff).ActualModelName_GARREREL
        Values_For_Proj_Saving(ActualPos, speed_Dest).AirFlowM3h = Values_From_Calc(yRaff).AirFlowM3h
        Values_For_Proj_Saving(ActualPos, speed_Dest).md = Values_From_Calc(yRaff).md
        Values_For_Proj_Saving(ActualPos, speed_Dest).PREZ = Values_From_Calc(yRaff).PREZ
        Values_For_Proj_Saving(ActualPos, speed_Dest).CodiceMagaz = Values_From_Calc(yRaff).CodiceMagaz
        Values_For_Proj_Saving(ActualPos, speed_Dest).MODEL_DESCR_BY_EXECUTION = Values_From_Calc(yRaff).MODEL_DESCR_BY_EXECUTION
        Values_For_Proj_Saving(ActualPos, speed_Dest).DIMENSION = Values_From_Calc(yRaff).DIMENSION

        ' The only place Condensed_water is filled, so it stays 0 when QualiFun is 1.
        Values_For_Proj_Saving(ActualPos, speed_Dest).Condensed_water = Values_From_Calc(yRaff).Condensed_water
    End Sub
#End Region


End Module
