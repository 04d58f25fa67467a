''' <summary>
''' THE CHECK LIST OF THE INPUT SCREEN'S CHECKED COMBO. EACH ROW HAS A TYPE: ACTIVE ROWS CAN BE
''' CHECKED, DISABLED AND COMMENT ROWS CANNOT (THE FORM'S ITEMCHECK HANDLER CANCELS THEM).
''' CKCOMBO_LIST2(I) READS OR SETS THE TYPE OF ROW I; A ROW NEVER SET IS ACTIVE.
''' </summary>
Public Class MyCheckedListBox
    Inherits CheckedListBox

    Public Enum MyItemTypeEnum
        Active
        Disabled
        Comment
    End Enum

    Private ReadOnly ItemTypes As New Dictionary(Of Integer, MyItemTypeEnum)

    Default Public Shadows Property Item(ByVal Index As Integer) As MyItemTypeEnum
        Get
            Dim t As MyItemTypeEnum
            If ItemTypes.TryGetValue(Index, t) Then Return t
            Return MyItemTypeEnum.Active
        End Get
        Set(ByVal value As MyItemTypeEnum)
            ItemTypes(Index) = value
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        ' DISABLED ROWS ARE GREYED, SO THE USER SEES WHAT CANNOT BE CHECKED.
        If e.Index >= 0 AndAlso Item(e.Index) = MyItemTypeEnum.Disabled Then
            e = New DrawItemEventArgs(e.Graphics, e.Font, e.Bounds, e.Index, e.State, SystemColors.GrayText, e.BackColor)
        End If
        MyBase.OnDrawItem(e)
    End Sub
End Class
