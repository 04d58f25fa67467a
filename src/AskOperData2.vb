Option Compare Text

''' <summary>
''' PHASE 60: THE OPERATING DATA OF THE POSITION FOR THE FUNCTION CHOSEN IN ASKMOBIL (QUALIFUN 1
''' HEATING, 2 COOLING, ELSE BOTH), ONE BOX PER VALUE OF THE KINDS ASKMOBIL CHOSE: TOTAL OR
''' SENSIBLE POWER (W), RELATIVE HUMIDITY OR WET BULB, WATER OUTLET TEMPERATURE, FLOW OR PRESSURE
''' DROP. THE BOXES SHOW INP(ACTUALPOS) (SET_DEFAULT_INPUT AT START) EACH TIME THE FORM IS SHOWN;
''' NEXT STORES THEM WITH THE VALUES SETRAFFVAR/SETRISCVAR HAND ON (KCAL/H, L/H, M OF WATER) AND
''' SETS REVISIOCALC WHEN THE USER CAME BACK FROM THE RESULTS AND CHANGED NOTHING, SO THAT
''' MAINPROG KEEPS THE ROW CHOSEN BEFORE.
''' </summary>
Public Class AskOperData2

    ' D(FUNCT.RISC) AND D(FUNCT.RAFF): THE DATA BEING EDITED; EACH BOX'S TAG STORES ITS VALUE.
    Private D(2) As DatiFunz, Boxes As New List(Of TextBox), Before As String

    Private Sub AskOperData2_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.VisibleChanged
        If Not Visible Then Exit Sub
        Dim t(16) As String, i As Short
        SetFormIcon(Me)
        ' FRAME 99: LINE 1 IS THE SPEED RANGE OF DEF_PARAMS_OF_SPEED_INPUT, THEN TITLE, COOLING,
        ' HEATING, THE VALUE CAPTIONS IN THE ORDER OF T() BELOW, BACK, NEXT, THE AIR FLOW.
        FrameParm(99)
        For i = 0 To 16
            t(i) = FramLin()
        Next
        Text = t(1) : GrpRaff.Text = t(2) : GrpRisc.Text = t(3) : CmdBack.Text = t(14) : CmdNext.Text = t(15)
        Boxes.Clear() : GrpRaff.Controls.Clear() : GrpRisc.Controls.Clear()
        D(Funct.Risc) = inp(ActualPos).Risc : D(Funct.Raff) = inp(ActualPos).Raff
        AddFun(GrpRaff, Funct.Raff, t)
        AddFun(GrpRisc, Funct.Risc, t)
        ' THE M3/H SPEED RANGE RATES THE UNIT AT THE AIR FLOW GIVEN HERE, ONE FOR THE POSITION.
        If Selected_Speed_Range = InpPosSpeed_m3h Then
            AddBox(If(GrpRaff.Visible, GrpRaff, GrpRisc), t(16), inp(ActualPos).m3h, Sub(v) inp(ActualPos).m3h = v)
        End If
        Before = Values()
    End Sub

    Private Sub AddFun(ByVal G As GroupBox, ByVal f As Short, ByVal t() As String)
        Dim Cool As Boolean = (f = Funct.Raff)
        G.Visible = (inp(ActualPos).QualiFun <> 3 - f)
        If Cool And inp(ActualPos).IsSensPower Then
            AddBox(G, t(5), D(f).PSI, Sub(v) D(f).PSI = v)
        ElseIf Cool Then
            AddBox(G, t(4), D(f).PRI, Sub(v) D(f).PRI = v)
        Else
            AddBox(G, t(6), D(f).PSI, Sub(v) D(f).PSI = v)
        End If
        AddBox(G, t(7), D(f).TS, Sub(v) D(f).TS = v)
        If Cool And IsAirTh Then AddBox(G, t(9), inp(ActualPos).TH, Sub(v) inp(ActualPos).TH = v)
        If Cool And Not IsAirTh Then AddBox(G, t(8), inp(ActualPos).UR1, Sub(v) inp(ActualPos).UR1 = v)
        AddBox(G, t(10), D(f).TE, Sub(v) D(f).TE = v)
        If IsWaterFlow And Qw_lh Then
            AddBox(G, Replace(t(12), "l/s", "l/h"), D(f).IQW, Sub(v) D(f).IQW = v)
        ElseIf IsWaterFlow Then
            AddBox(G, t(12), D(f).IQWI, Sub(v) D(f).IQWI = v)
        ElseIf IsWaterDrop Then
            AddBox(G, t(13), D(f).IDPWI, Sub(v) D(f).IDPWI = v)
        Else
            AddBox(G, t(11), D(f).ITU, Sub(v) D(f).ITU = v)
        End If
    End Sub

    Private Sub AddBox(ByVal G As GroupBox, ByVal Caption As String, ByVal Value As Single, ByVal Store As Action(Of Single))
        Dim y As Integer = 22 + 32 * (G.Controls.Count \ 2)
        Dim b As New TextBox With {.Text = Format(Value, "0.###"), .Tag = Store, .TextAlign = HorizontalAlignment.Right, _
            .Location = New Point(292, y), .Size = New Size(80, 20)}
        G.Controls.Add(New Label With {.Text = Caption, .Location = New Point(8, y + 3), .Size = New Size(280, 20)})
        G.Controls.Add(b)
        Boxes.Add(b)
    End Sub

    Private Function Values() As String
        Return String.Join("|", Boxes.Select(Function(b) b.Text))
    End Function

    Private Sub CmdNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdNext.Click
        Dim f As Short
        For Each b As TextBox In Boxes
            CType(b.Tag, Action(Of Single))(DecP(b.Text))
        Next
        For f = Funct.Risc To Funct.Raff
            D(f).PR = D(f).PRI * F860 : D(f).PS = D(f).PSI * F860 : D(f).IDPW = D(f).IDPWI / F10
            If Qw_lh Then D(f).IQWI = D(f).IQW / F3600 Else D(f).IQW = D(f).IQWI * F3600
        Next
        inp(ActualPos).Risc = D(Funct.Risc) : inp(ActualPos).Raff = D(Funct.Raff)
        RevisioCalc = Parm.PrecPag <> 0 AndAlso Before = Values()
        SetReqNextStep(1, Me)
    End Sub

    Private Sub CmdBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdBack.Click
        SetReqNextStep(2, Me)
    End Sub

End Class
