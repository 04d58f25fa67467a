Option Compare Text

''' <summary>
''' The accessory grid of phase 75 (MainProg.ASKACSORIES): the accessories the rules accept for the
''' current position with code, description and price, and the pieces the user sets, kept in
''' inp(ActualPos).AccSelected. AccGrid_NEW, AccGrid_MELREMEX and AccGrid_JALRAREL are this form.
''' </summary>
Public Class AccGrid

    Private Sub AccGrid_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim k As Short
        Dim CodAcc As Short
        Dim AccPrice As Double
        NotDLL.SetFormIcon(Me)
        FrameParm(104)
        Text = FramLin()
        Code.HeaderText = FramLin()
        Descr.HeaderText = FramLin()
        Price.HeaderText = FramLin()
        Pieces.HeaderText = FramLin()
        Back.Text = FramLin()
        NextStep.Text = FramLin()
        WhyNot.Text = FramLin()
        ' The new fill gives every accepted row 1 piece and leaves the others as they were, so the
        ' position starts empty; the other fill clears what it rejects and keeps the pieces set.
        If IS_NEW_ACC() Then
            Initialize_AccSelected()
            OPENXML_FillData_NEW()
        Else
            AccessoriesFillData()
        End If
        ' AccGrgAll lists the reasons of the other fill only.
        WhyNot.Visible = Not IS_NEW_ACC()
        g.Rows.Clear()
        For k = 1 To AccGridNumOfItems
            ' The position of the pieces is the record (row) number the fill listed.
            CodAcc = AcsoryRecno(k)
            AccPrice = AcsrPrice(CodAcc)
            g.Rows(g.Rows.Add(AcsorySIGLA(k), accNam(0), AccPrice, Give_Acc_Pieces(CodAcc))).Tag = CodAcc
        Next
    End Sub

    Private Sub g_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles g.CellEndEdit
        Dim CodAcc As Short = g.Rows(e.RowIndex).Tag
        Set_Accessory_Pieces(CodAcc, Val("" & g.Rows(e.RowIndex).Cells(e.ColumnIndex).Value))
        g.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Give_Acc_Pieces(CodAcc)
    End Sub

    Private Sub Back_Click(sender As Object, e As EventArgs) Handles Back.Click
        SetReqNextStep(2, Me)
    End Sub

    Private Sub NextStep_Click(sender As Object, e As EventArgs) Handles NextStep.Click
        g.EndEdit()
        SetReqNextStep(1, Me)
    End Sub

    Private Sub WhyNot_Click(sender As Object, e As EventArgs) Handles WhyNot.Click
        Using oWhy As New AccGrgAll
            oWhy.ShowDialog()
        End Using
    End Sub
End Class

Public Class AccGrid_NEW : Inherits AccGrid : End Class
Public Class AccGrid_MELREMEX : Inherits AccGrid : End Class
Public Class AccGrid_JALRAREL : Inherits AccGrid : End Class
