' Starts a Word automation session with one formatted blank document, then places tab stops on the
' current selection. WORD_START_DOC reuses any existing Application or creates one. It adds a
' document with fixed margins, 10-point justified single-spaced text and a page border, and keeps
' the document, range and selection in shared module state. SetTabStops_WORD reads that same
' document and Selection, so it needs WORD_START_DOC to have run first. Option Compare Text makes
' string tests case-insensitive, so "L" and "l" both count as left alignment.
Option Compare Text

Partial Module vbvar

    Private l As Int16

Private Sub WORD_START_DOC()
    If IsNothing(Application) Then
        Application = CreateObject("Word.Application")
    End If
    MessageFilter.Register()
    If OutType = OUT_TYPE.MS_WORD_VISIB Then
        Application.Visible = False
        Application.ScreenUpdating = False
        ' Zero turns off Word's alert prompts, so automation is not blocked by a dialog.
        Application.DisplayAlerts = 0
    Else
        Application.Visible = False
        Application.ScreenUpdating = False
        Application.DisplayAlerts = 0
    End If

    ThisDocument = Application.Documents.Add
    With ThisDocument.PageSetup
        .LeftMargin = 36
        .RightMargin = 36
        .TopMargin = 80
        .BottomMargin = 72
        .FooterDistance = 30
        .HeaderDistance = 30
        .DifferentFirstPageHeaderFooter = True
    End With

    ' Collapsing to position 0 and selecting it makes the Selection formatting below apply from
    ' the start of the document.
    WdRng = ThisDocument.Range(0, 0)
    WdRng.Select()
    'overtype off
    Application.Options.Overtype = False

    Selection = Application.Selection
    With Selection
        .Font.Size = 10
    End With
    With Selection.ParagraphFormat
        ' In Word's constants, 3 is justified alignment and a LineSpacingRule of 0 is single
        ' spacing.
        .Alignment = 3
        .Space1()

        .LineSpacingRule = 0
        .CloseUp()

        .SpaceAfterAuto = False
        .SpaceBeforeAuto = False
        .SpaceBefore = 0
        .SpaceAfter = 0
    End With

    'border
    With ThisDocument.Sections(1)
        With .Borders
            .Enable = True
            .DistanceFrom = 1
            .DistanceFromBottom = 24
            .DistanceFromTop = 24
            .DistanceFromLeft = 24
            .DistanceFromRight = 24
        End With

        ' The negative indexes pick the top, bottom, left and right borders, and each gets the
        ' same style and width.
        .Borders(-1).LineStyle = 1
        .Borders(-1).LineWidth = 4

        .Borders(-3).LineStyle = 1
        .Borders(-3).LineWidth = 4

        .Borders(-2).LineStyle = 1
        .Borders(-2).LineWidth = 4

        .Borders(-4).LineStyle = 1
        .Borders(-4).LineWidth = 4
    End With
End Sub

Private Sub SetTabStops_WORD(t2 As Integer, p2 As String, Optional t3 As Integer = 100, Optional p3 As String = "l", Optional t4 As Integer = 100, Optional p4 As String = "l", Optional t5 As Integer = 100, Optional p5 As String = "l", Optional t6 As Integer = 100, Optional p6 As String = "l", Optional t7 As Integer = 100, Optional p7 As String = "l", Optional t8 As Integer = 100, Optional p8 As String = "l", Optional t9 As Integer = 100, Optional p9 As String = "l")
    Dim myTabStops As Object, myTabStop As Object
    Dim PageWidth As Single, MarginLeft As Single, MarginRight As Single
    Dim UsablePageWidth As Single
    Dim ThisTabStop As Single
    Dim LeftTabStop As Integer
    Dim ThisAlignment As String = "l"
    Dim TabPosn As Integer

    myTabStops = Selection.ParagraphFormat.TabStops
    ' Clearing first stops tab stops from an earlier call from piling up on the paragraph.
    myTabStops.ClearAll()

    PageWidth = ThisDocument.PageSetup.PageWidth
    MarginLeft = ThisDocument.PageSetup.LeftMargin
    MarginRight = ThisDocument.PageSetup.RightMargin

    UsablePageWidth = PageWidth - MarginLeft - MarginRight
    ' Positions are percentages of the usable width; on a 612 pt page, 612 - 36 - 36 = 540, so one
    ' unit is 5.4 pt and t2 = 50 gives 270 pt.
    ThisTabStop = UsablePageWidth / 100

    For TabPosn = 2 To 9
        If TabPosn = 2 Then
            LeftTabStop = t2
            ThisAlignment = p2
        End If
        If TabPosn = 3 Then
            LeftTabStop = t3
            ThisAlignment = p3
        End If
        If TabPosn = 4 Then
            LeftTabStop = t4
            ThisAlignment = p4
        End If
        If TabPosn = 5 Then
            LeftTabStop = t5
            ThisAlignment = p5
        End If
        If TabPosn = 6 Then
            LeftTabStop = t6
            ThisAlignment = p6
        End If
        If TabPosn = 7 Then
            LeftTabStop = t7
            ThisAlignment = p7
        End If
        If TabPosn = 8 Then
            LeftTabStop = t8
            ThisAlignment = p8
        End If
        If TabPosn = 9 Then
            LeftTabStop = t9
            ThisAlignment = p9
        End If

        ' Unused optional stops default to 100, the right margin; an Add that fails is swallowed,
        ' which skips only that stop.
        Try
            myTabStop = myTabStops.Add(ThisTabStop * LeftTabStop)
            ' Codes other than l, r or c leave the alignment Word gave the new stop.
            If ThisAlignment = "l" Then myTabStop.Alignment = 0
            If ThisAlignment = "r" Then myTabStop.Alignment = 2
            If ThisAlignment = "c" Then myTabStop.Alignment = 1
        Catch ex As Exception

        End Try
    Next
End Sub

End Module
