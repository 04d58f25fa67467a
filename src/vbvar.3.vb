' Writes into a Word document through late-bound objects. One routine puts the same bold,
' centered, 10-point certification line into the first section's primary and first-page footers.
' The other moves to the end of the text, adds a line and starts a new page if under 2 inches
' remain.
Imports System.Threading

Partial Module vbvar

    Private r As String

    Private Sub WORD_PRINT_FOOT_NOTE()
        Dim sec As Object
        Dim RNG1 As Object
        Dim foot1 As Object
        Dim RNG3 As Object

        ' Footers(1) is the primary footer; setting Text replaces whatever it held.
        sec = ThisDocument.Sections(1).Footers(1)
        sec.PageNumbers.Add(2)
        RNG1 = sec.Range
        With RNG1
            .Font.Bold = True
            .Font.Size = 10
            .Text = EUROVENT_CERTIFIED & " - Software " & ProgramVersionEUROVENT & vbCr & Certif_Message_EUROVENT & " http://" & Certif_Link_EUROVENT
            .ParagraphFormat.Alignment = 1
        End With

        foot1 = ThisDocument.Sections(1).Footers(2)
        RNG3 = foot1.Range
        With RNG3
            .Text = EUROVENT_CERTIFIED & " - Software " & ProgramVersionEUROVENT & vbCr & Certif_Message_EUROVENT & " http://" & Certif_Link_EUROVENT
            .Font.Bold = True
            .Font.Size = 10
            .ParagraphFormat.Alignment = 1
        End With

    End Sub

    Private Sub WORD_CHK_PAGE_BREAK()
        Dim F As Single
        Dim PH, PT As Single
        ' The typed space gives the cursor a position, and DoEvents with the pause lets Word lay
        ' it out before it is measured.
        Selection.EndOf(wdStory, wdMove)

        Selection.TypeParagraph()
        Selection.TypeText(" ")
        System.Windows.Forms.Application.DoEvents()
        Thread.Sleep(100)
        System.Windows.Forms.Application.DoEvents()
        ' Positions are in points (72 per inch). On an 11-inch page with a 1-inch bottom margin, a
        ' cursor at 8.5 inches leaves 1.5, so a page break follows.
        F = Selection.Information(6) / 72.0F
        PH = ThisDocument.PageSetup.PageHeight / 72.0F
        PT = PH - (ThisDocument.PageSetup.BottomMargin / 72.0F) - F

        If PT < 2 Then
            Selection.InsertBreak(7)
        Else
            'OK
        End If

    End Sub

End Module
