' Dialog that lists the available languages and switches the active text fields to the one picked.
' Load fills the list and preselects the current language while cstop is set, so the selection
' handler ignores that change; after that, each pick by the user updates Lang and the shared
' text-field and language-code globals.
Partial Friend Class What_Lang
  Inherits System.Windows.Forms.Form

  Dim cstop As Boolean

  Private Sub Cmd11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Cmd11.Click

    Close()

  End Sub

  Private Sub What_Lang_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

    Dim i As Short

    cstop = True
    SetFormIcon(Me)
    Lst.Items.Clear()
    For i = 1 To NumOfLangNames
      Lst.Items.Add(LangNamesShown(i))
    Next i
    If NumOfLangNames = 0 Then
      MsgBox("SELECTION NOT AVAILABLE")
      Close()
      Exit Sub
    End If

    ' Finds the 1-based index whose Texts_Field matches the active one; with no match, Lang keeps
    ' its earlier value and is clamped below.
    For i = 1 To NumOfLangNames
      If (Actual_Texts_Field = Texts_Field(i)) Then
        Lang = i : Exit For
      End If
    Next i

    If Lang < 1 Then Lang = 1
    If Lang > NumOfLangNames Then Lang = NumOfLangNames

    ' List positions start at 0 while Lang starts at 1.
    Lst.SelectedIndex = Lang - 1
    cstop = False

  End Sub


  Private Sub lst_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Lst.SelectedIndexChanged

    If cstop Then Exit Sub

    Lang = CShort(Lst.SelectedIndex + 1)
    Actual_Texts_Field = Texts_Field(Lang)
    ALT_Texts_Field = Texts_Field_ALT(Lang)
    Lang_Name_Code = LangNamesCode(Lang)

  End Sub

End Class
