' Handles part of the form's input: closing a checked dropdown list, recording which combo
' selections changed, showing accessory tooltips, and launching the accessories step. The
' accessories button checks that there is exactly one position, then builds a confirmation message
' based on the current ResaMax mode. Only when the user confirms does it set AccesoriesSelection
' and call SetReqNextStep(1, Me). Option Compare Text makes string comparisons in this file
' case-insensitive.
Option Compare Text

Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports SpreadsheetLight


Partial Friend Class AskMobil
    Inherits System.Windows.Forms.Form

#Region "Fields"

#End Region

#Region "Fields User List"
#End Region

#Region "Fields Checked Combobox"
#End Region

#Region "Declaration Checked Combobox"
#End Region

#Region "Declaration idx"

#End Region



#Region "Checked Combobox Handles"

    Private Sub CHECKED_COMBO_LIST_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CKCOMBO_LIST2.Leave
        ' La lista ha perso il focus

        'DA CLICK SUL BOTTONE, PER MOVIMENTO DI LISTA E SVILUPPO LISTA
        CKCOMBO_LIST2.Visible = False

        ' The flag tells whether the list closed because focus moved to its dropdown button rather
        ' than to some other control.
        If Me.ActiveControl Is CHECKED_COMBO_BTN_DROPDOWN Then
            CHECKED_COMBO_LISTLostFocus = True
        Else
            ' per gestire i click esterni alla lista mentre è attiva: esegue la default
            CHECKED_COMBO_LISTLostFocus = False
        End If

    End Sub


    ''' <summary>
    ''' Returns True when the foreground window's handle differs from this form's handle, meaning
    ''' another window has the focus.
    ''' </summary>
    Private Function This_is_not_active_window() As Boolean
        Dim caption As String = Space(255)
        Dim Foregr, Me_Handle As Long

        Foregr = CLng(GetForegroundWindow) ' Restituisce l'handle di chi ha ora il focus.
        Me_Handle = CType(Me.Handle, Long)
        If Foregr <> Me_Handle Then
            Return True ' Si è perso il focus.
        Else
            Return False ' Si è ancora attivi.
        End If

    End Function

    ''' <summary>
    ''' Each list stores its role index in Tag. Only the fan type, ResaMax and speed lists have
    ''' their SelectedIndex recorded, narrowed to Short; other lists are ignored.
    ''' </summary>
    Private Sub ModelsByCoil_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ModelsByCoil.SelectionChangeCommitted
        Dim lista As MyComboBox = DirectCast(sender, MyComboBox)
        Dim idxList As Integer = lista.Tag

        If idxList = idxFanType Then
            Actual_FanType_SelectedIndex = CType(lista.SelectedIndex, Short)
        End If

        If idxList = idxResaMax Then
            Actual_ResaMax_SelectedIndex = CType(lista.SelectedIndex, Short)
        End If


        If idxList = idxSpeed Then
            Actual_Speed_SelectedIndex = CType(lista.SelectedIndex, Short)
        End If


    End Sub


#End Region

#Region "Accessories Tooltip"
    ' ***************************************************************************
    ' PROCEDURE       : MTO_ACCESSORIES_MouseMove
    ' ***************************************************************************
    Private Sub MTO_ACCESSORIES_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MTO_ACCESSORIES.MouseMove

        If IsUser("MELREMEX") Then
            ' IndexFromPoint gives -1 when no item is under the cursor; the Count check also
            ' guards the later lookup.
            Dim i As Integer = MTO_ACCESSORIES.IndexFromPoint(e.Location)
            If i <> -1 AndAlso i < MTO_ACCESSORIES.Items.Count Then
                Dim cod As String
                ' The descriptions are looked up 1-based, so item 0 reads entry 1.
                cod = DescrOfVERSION_MT(i + 1)

                ' The tooltip is reset only when the text changes, so it isn't reassigned on every
                ' mouse move.
                If toolTip.GetToolTip(MTO_ACCESSORIES) <> cod Then
                    toolTip.SetToolTip(MTO_ACCESSORIES, cod)
                End If
            Else
                ' Off any item, the tooltip is hidden and cleared.
                ToolTip1.Hide(MTO_ACCESSORIES)
                toolTip.SetToolTip(MTO_ACCESSORIES, "")
            End If
        End If

    End Sub
#End Region

#Region "Accessories Button"
    Private Sub CmdAccessories_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdAccessories.Click
        Dim FanTypeSelected As String
        Dim s As String
        Dim out_Ret As MsgBoxResult
        Dim btnStyle As MsgBoxStyle

        FanTypeSelected = lst(idxFanType).SelectedItem.ToString

        s = "The accessories will be presented, for the product line: " & vbCr & "     " & FanTypeSelected & vbCr

        ' Offers OK/Cancel with Cancel as the default button.
        btnStyle = MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2

        ' Accessories need exactly one position; otherwise a critical message is shown and nothing
        ' else happens.
        If InOff.NumOfPositions <> 1 Then
            s = lbl(idxPosizsList).Text
            s = "The """ & s & """ " & "list must contain only one position." & vbCr
            s = s & "You have to set up a new calculation with a single position."
            btnStyle = MsgBoxStyle.Critical
            MsgBox(s, btnStyle)
            Exit Sub
        End If

        ' The name is cleared before the Give_ calls refresh the selected execution, coil and
        ' motor names used below.
        SelectedEsecuzName = ""
        Give_SelectedEsecuzName()
        Give_Selected_NumOfCoils_Name()
        Give_SelectedMotorTypeName()

        s = s & "     " & SelectedMotorTypeName & vbCr
        s = s & "     " & Trim(Selected_NumOfCoils_Name) & vbCr
        s = s & "     " & Trim(SelectedEsecuzName) & vbCr

        ' Both option labels are prepared so the message can tell the user which calculation type
        ' to choose.
        Dim RESA_ALL As String = s36.TIPO_CALCOLO & " = " & s36.Verifica
        Dim RESA_ALL_PANORAMICA As String = s36.TIPO_CALCOLO & " = " & s36.Verifica_PANORAMICA

        ' ResaMax -1 means a single size: the chosen model becomes the accessory size.
        If inp(ActualPos).ResaMax = -1 Then
            AccesoriesSelection_Size = inp(ActualPos).ResaMaxModel
            FanTypeSelected = lst(idxResaMaxModel).SelectedItem.ToString
            s = s & "for the following size: " & vbCr & "     " & FanTypeSelected & vbCr

            s = s & "To have the accessories for all sizes, you must select" & vbCr & _
                    "     " & RESA_ALL_PANORAMICA
        ElseIf inp(ActualPos).ResaMax = -2 Then
            ' ResaMax -2 means all sizes: the size is set to -1, and InsModels fills the model
            ' list so that every size can be listed.
            AccesoriesSelection_Size = -1
            InsModels()
            Dim ElencoModelli As String = ""
            For i As Short = 0 To lst(idxResaMaxModel).Items.Count - 1
                ElencoModelli = ElencoModelli & "     " & lst(idxResaMaxModel).Items(i).ToString & vbCr
            Next
            s = s & "for the following sizes: " & vbCr & ElencoModelli

            s = s & "To have the accessories for one single size, you must select" & vbCr & _
                    "     " & RESA_ALL & vbCr & "and choose the desired size."
        Else
            ' Any other ResaMax value blocks the step. The message is rebuilt from scratch,
            ' dropping the product-line header, and only explains both options.
            s = "To have the accessories for all sizes, you must select" & vbCr & _
                    "     " & RESA_ALL_PANORAMICA & vbCr

            s = s & "To have the accessories for one single size, you must select" & vbCr & _
                    "     " & RESA_ALL & vbCr & "and choose the desired size."

            btnStyle = MsgBoxStyle.Critical
            MsgBox(s, btnStyle)
            Exit Sub
        End If


        ' Cancel leaves AccesoriesSelection unchanged and doesn't advance.
        out_Ret = MsgBox(s, btnStyle)
        If out_Ret = MsgBoxResult.Cancel Then Exit Sub

        AccesoriesSelection = True

        SetReqNextStep(1, Me)


    End Sub

#End Region


End Class
