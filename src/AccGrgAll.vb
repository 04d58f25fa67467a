' Lists every accessory record in a grid with its inclusion status or the reason it is excluded,
' its code, part code and description. On load, FillData sets up the six columns and FillText then
' adds one row per record, hiding rows whose reason contains "not for series". The two buttons
' switch between showing every row and hiding those rows again. CLICKSTOP is shared by load and
' both handlers so that a click arriving mid-update is ignored.
Option Compare Text
Imports VB = Microsoft.VisualBasic

Public Class AccGrgAll

    Const NumCol As Short = 0
    Const OkCol As Short = 1
    Const WhyNotCol As Short = 2
    Const CodCol As Short = 3
    Const CodMagCol As Short = 4
    Const DescrCol As Short = 5
    ''' <summary>
    ''' Holds True or False through a Short: True becomes -1, which If treats as set.
    ''' </summary>
    Dim CLICKSTOP As Short


    Private Sub AccGrgAll_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    Private Sub Form1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' Blocks the button handlers until the grid is fully built.
        CLICKSTOP = True
        OneSeries.Text = "View " & FC(inp(ActualPos).FanType).Model & " only"
        All_Series.Text = "View all series"
        ' The grid starts filtered, so only "View all series" is offered.
        OneSeries.Enabled = False
        All_Series.Enabled = True
        ' KeyPreview lets Escape reach the form's KeyDown even while the grid has focus.
        Me.KeyPreview = True
        Label1.Text = "List can be ordered by clicking on the top of the selected column"
        NotDLL.SetFormIcon(Me)
        ' FillData must come first, because FillText writes into the columns by index.
        FillData()
        FillText()
        CLICKSTOP = False

    End Sub

    Private Sub FillData()

        With g
            g.RowCount = 0
            g.ColumnCount = 6
            g.RowsDefaultCellStyle.Font = New Font(g.RowsDefaultCellStyle.Font, FontStyle.Bold)

            g.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            g.ColumnHeadersDefaultCellStyle.Font = New Font(g.Font, FontStyle.Bold)
            ' Cells change only through code, never by user typing.
            g.EditMode = DataGridViewEditMode.EditProgrammatically
            g.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
            g.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            g.CellBorderStyle = DataGridViewCellBorderStyle.Single
            g.GridColor = Color.Black
            g.RowHeadersVisible = False
            g.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            g.MultiSelect = False
            With .RowsDefaultCellStyle
                .WrapMode = DataGridViewTriState.True
                .BackColor = Color.White
            End With
            ' Automatic sorting on each column gives the header-click ordering described in
            ' Label1.
            For i = 0 To g.ColumnCount - 1
                g.Columns(i).SortMode = DataGridViewColumnSortMode.Automatic
            Next
            g.Columns(NumCol).Width = 70
            g.Columns(OkCol).Width = 40
            g.Columns(WhyNotCol).Width = 140
            g.Columns(CodCol).Width = 120
            g.Columns(CodMagCol).Width = 90
            g.Columns(DescrCol).Width = 450
            g.Columns(NumCol).HeaderText = "N."
            g.Columns(OkCol).HeaderText = "OK"
            g.Columns(WhyNotCol).HeaderText = "X"
            g.Columns(CodCol).HeaderText = "Cod."
            g.Columns(DescrCol).HeaderText = "Descr."
            g.Columns(CodMagCol).HeaderText = "Cod. N."
        End With
    End Sub
    Private Sub FillText()
        Dim j As Short
        Dim s As String
        ' AcsryRecNum is not declared here; AccLin and accNam are read for the row only after
        ' GetFileAcsry runs in the same pass.
        For AcsryRecNum = 1 To AcsryNumOfRec
            s = Why_Not_Included(AcsryRecNum)
            j = g.Rows.Add()
            GetFileAcsry()
            If InStr(s, "not for series", CompareMethod.Text) > 0 Then g.Rows(j).Visible = False
            ' The Tag keeps the full reason even when the cell shows other text, so
            ' OneSeries_Click can filter again later.
            g.Rows(j).Cells(WhyNotCol).Tag = s

            If s = "OK" Then
                g.Rows(j).Cells(OkCol).Value = s
            Else
                ' A RowPos of zero gets fixed text in place of the reason.
                If AccLin.RowPos = 0 Then
                    g.Rows(j).Cells(WhyNotCol).Value = "NUMERO NON UTILIZZATO"
                Else
                    g.Rows(j).Cells(WhyNotCol).Value = s
                End If
            End If

            s = AccLin.SIGLA
            ' The code shown depends on the user; the MELREMEX branch keeps the SIGLA value
            ' assigned above.
            If IsUser("JALRAREL") Then
                s = AccLin.SIGLA_USER
                If Trim(s) = "" Then s = "(" & AccLin.SIGLA & ")"
            ElseIf IsUser("MELREMEX") Then
            ElseIf IsUser("QUAVEVEL") Then
                s = AccLin.SIGLA_USER
            Else
                s = AccLin.SIGLA
            End If

            s = Trim(s)
            If IsUser("RENSALIO OEM FAIR") Then
                ' The Mid statement overwrites the first characters in place without changing the
                ' length, so "HT120" becomes "RS120".
                If VB.Left(s, 2) = "HT" Then Mid(s, 1) = "RS"
            End If
            g.Rows(j).Cells(CodCol).Value = s
            s = accNam(0)
            g.Rows(j).Cells(DescrCol).Value = s

            s = AccLin.PARTE
            g.Rows(j).Cells(CodMagCol).Value = s

            ' Both numbers are shifted by 2 and padded to three digits, so RowPos 5 with record 7
            ' gives "007/009", and text sorting matches numeric order up to 999.
            g.Rows(j).Cells(NumCol).Value = Format(AccLin.RowPos + 2, "000") + "/" + Format(AcsryRecNum + 2, "000")
        Next
    End Sub

    Private Sub All_Series_Click(sender As System.Object, e As System.EventArgs) Handles All_Series.Click
        If CLICKSTOP Then Exit Sub
        CLICKSTOP = True
        ' Both buttons are disabled during the loop; afterwards only OneSeries is re-enabled,
        ' since every row is now visible.
        OneSeries.Enabled = False
        All_Series.Enabled = False
        Dim i As Integer
        For i = 0 To g.Rows.Count - 1
            g.Rows(i).Visible = True
        Next
        OneSeries.Enabled = True
        CLICKSTOP = False
    End Sub

    Private Sub OneSeries_Click(sender As System.Object, e As System.EventArgs) Handles OneSeries.Click
        If CLICKSTOP Then Exit Sub
        CLICKSTOP = True
        OneSeries.Enabled = False
        All_Series.Enabled = False
        Dim i As Integer
        Dim s As String
        For i = 0 To g.Rows.Count - 1
            ' This relies on the same "not for series" text that FillText keeps in the WhyNotCol Tag.
            ' Rows whose reason was "OK" never match, so they stay visible.
            s = g.Rows(i).Cells(WhyNotCol).Tag
            If InStr(s, "not for series", CompareMethod.Text) > 0 Then g.Rows(i).Visible = False
        Next
        ' This restores the same button state that load leaves.
        All_Series.Enabled = True
        CLICKSTOP = False
    End Sub
End Class
