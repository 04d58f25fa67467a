''' <summary>
''' THE COMBO OF THE INPUT SCREEN. THE FORM MEASURES EACH ITEM (LST_MEASUREITEM) AND KEEPS ITS
''' HEIGHT HERE, BY ITEM INDEX: LST(INDEX) = HEIGHT.
''' </summary>
Public Class MyComboBox
    Inherits ComboBox

    Private ReadOnly ItemHeights As New Dictionary(Of Integer, Integer)

    Default Public Property ItemHeightOf(ByVal Index As Integer) As Integer
        Get
            Dim h As Integer
            If ItemHeights.TryGetValue(Index, h) Then Return h
            Return ItemHeight
        End Get
        Set(ByVal value As Integer)
            ItemHeights(Index) = value
        End Set
    End Property

    ' MONO SIZES THE OPEN LIST BEFORE THE DROPDOWN EVENT; ONRESIZE SIZES IT AGAIN FOR THE ITEM HEIGHT THE HANDLERS SET.
    Protected Overrides Sub OnDropDown(ByVal e As EventArgs)
        MyBase.OnDropDown(e)
        OnResize(e)
    End Sub
End Class
