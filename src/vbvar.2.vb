' Finishes a Word document through late-bound COM objects held in module fields. WORD_END_DOC is
' the last step: it may append a full-page drawing (WORD_Add_Picture), always builds the header
' text, field and logo (WORD_HeaderFooter), then either shows Word or prints, closes and quits.
' Application, ThisDocument and Selection must already point at a live Word session, because
' WORD_END_DOC clears them and calls MessageFilter.Revoke at its end. Option Compare Text makes
' the = string tests here case-insensitive, but it does not affect String.Contains.
Option Compare Text

Partial Module vbvar
    ''' <summary>
    ''' Typed As Object, so every Word call below binds at run time and no Word type library is
    ''' referenced.
    ''' </summary>
    Private Application As Object
    ''' <summary>
    ''' Read only by WORD_END_DOC, where it chooses between leaving Word visible and printing then
    ''' quitting.
    ''' </summary>
    Dim OutType As OUT_TYPE
    Dim Fil_Name As String
    Dim ThisDocument As Object
    Dim Selection As Object
    Dim WdRng As Object
    ''' <summary>
    ''' Passed to Selection.EndOf in WORD_Add_Picture as the unit and the move arguments.
    ''' </summary>
    Dim wdStory As Integer
    Dim wdMove As Integer

#Region "WORD"

    ''' <summary>
    ''' Adds the drawing page unless the user check matches, then always sets up the header before
    ''' choosing how to hand over or close the document.
    ''' </summary>
    Private Sub WORD_END_DOC()
        Dim N As Integer
        Dim i As Integer

        If Not IsUser("MELREMEX") Then
            WORD_Add_Picture()
        End If
        WORD_HeaderFooter()


        ' In the visible case Word stays open, so it is moved with GoTo and its alerts and screen
        ' updating are switched back on for the user.
        If OutType = OUT_TYPE.MS_WORD_VISIB Then
            i = 3
            N = 1
            Selection.GoTo(i, N)

            Application.Visible = True
            Application.ScreenUpdating = True

            Application.DisplayAlerts = -1
        Else
            System.Windows.Forms.Application.DoEvents()
            Application.Application.PrintPreview = False
            i = 0
            N = 0
            Dim M As Integer = 0

            ' Background:=False makes PrintOut return only after printing has been queued, before
            ' the document is closed.
            ThisDocument.PrintOut(Background:=False, Append:=False, Range:=i, Item:=N, Copies:=1, PageType:=M, PrintToFile:=False, ManualDuplexPrint:=False)
            Dim t As Double
            t = DateAndTime.Timer
            ' Waits about one second while still pumping Windows messages, so the form stays
            ' responsive before Close and before Quit.
            Do While DateAndTime.Timer < t + 1
                System.Windows.Forms.Application.DoEvents()
            Loop

            N = 0
            ThisDocument.Close(N)
            t = DateAndTime.Timer
            Do While DateAndTime.Timer < t + 1
                System.Windows.Forms.Application.DoEvents()
            Loop

            i = 0
            Application.Application.Quit(i)
        End If

        ' The references are dropped and Revoke comes last, after the final Word call.
        Application = Nothing
        ThisDocument = Nothing
        Selection = Nothing
        WdRng = Nothing
        MessageFilter.Revoke()

    End Sub

    Private Sub WORD_Add_Picture()

        Dim i As Integer
        Dim N As Integer
        Dim PageWidth As Single
        Dim LMargin As Single
        Dim RMargin As Single
        Dim WidtH As Single
        Dim PageHeight As Single
        Dim TMargin As Single
        Dim BMargin As Single
        Dim HeighT As Single
        Dim Shape As Object

        Dim Fil_Name2 As String

        ' Nothing is inserted for an accessories selection, a zero StampoDISE, an empty drawing
        ' name, or a file path that does not exist.
        If AccesoriesSelection = True Then Exit Sub
        If InOff.StampoDISE = 0 Then Exit Sub
        Fil_Name = Get_Drawing_File_Name()
        If Fil_Name = "" Then Exit Sub

        Fil_Name2 = Fil_Name
        If Fil_Name2.Contains("PELNEDOR.") Then
            Dim img As Image = Nothing
            ' Names containing "PELNEDOR." are embedded resources. Word needs a file path, so the
            ' image is written out as a JPEG first.
            Dim strm As System.IO.Stream = Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(Fil_Name2)
            Dim bmpx As New Bitmap(strm)
            ' The header logo is extracted to the same folder and name, differing only in case, so
            ' each extraction overwrites the last.
            Fil_Name2 = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\DRAWING.jpg"
            bmpx.Save(Fil_Name2, System.Drawing.Imaging.ImageFormat.Jpeg)
            bmpx.Dispose()
            strm.Dispose()
        Else
            If Not System.IO.File.Exists(Fil_Name2) Then Exit Sub
        End If

        ' Goes to the end of the story and collapses there, then adds a paragraph, a type 7 break
        ' and a second paragraph, so the picture starts after any existing text.
        Selection.EndOf(wdStory, wdMove)
        N = 0
        Selection.Collapse(Direction:=N) 'wdCollapseEnd)

        Selection.TypeParagraph()
        Selection.TypeText(" ")

        i = 7
        Selection.InsertBreak(i)

        Selection.TypeParagraph()
        Selection.TypeText(" ")

        ' The picture fills the area inside the margins; for example, a 595 pt page with 56.7 pt
        ' left and right margins gives a width of 481.6 pt.
        PageWidth = ThisDocument.PageSetup.PageWidth
        LMargin = ThisDocument.PageSetup.LeftMargin
        RMargin = ThisDocument.PageSetup.RightMargin
        WidtH = PageWidth - LMargin - RMargin

        PageHeight = ThisDocument.PageSetup.PageHeight
        TMargin = ThisDocument.PageSetup.TopMargin
        BMargin = ThisDocument.PageSetup.BottomMargin
        HeighT = PageHeight - BMargin - TMargin

        Shape = ThisDocument.Shapes
        ' Arguments are LinkToFile False and SaveWithDocument True, so the image is embedded and
        ' the temporary JPEG is no longer needed.
        Shape.AddPicture(Fil_Name2, False, True, 0.0F, 0.0F, WidtH, HeighT)

        ' N is still 0 and i is still 7, so the same collapse and break type are reused; the last
        ' position gets no break after its picture.
        Selection.EndOf(wdStory, wdMove)
        Selection.Collapse(Direction:=N)
        Selection.TypeParagraph()
        If Not ActualPos = InOff.NumOfPositions Then
            Selection.InsertBreak(i)
        End If

    End Sub
    ''' <summary>
    ''' Writes the header text and field, then places a logo chosen per user into header 1 and, when
    ''' its file exists, header 2.
    ''' </summary>
    Private Sub WORD_HeaderFooter()

        Dim HorzSize As Single
        Dim VertSize As Single
        Dim PathFile As String
        Dim FirstPageHeader, MyHeader, FooterRange As Object
        Dim i As Integer

        PathFile = ""
        ' Each branch sets a logo source and its size in points; two users get no logo, and any
        ' other user falls back to logo.bmp in the current directory.
        If IsUser("JALRAREL") Then
            If PROG_USER2 = "DRAVIRIA" Then
                PathFile = "PELNEDOR.logo DRAVIRIA.jpg"
                HorzSize = 117
                VertSize = 43
            Else
                PathFile = "PELNEDOR.MarchioJALRAREL-1.jpg"
                HorzSize = 124
                VertSize = 42
            End If
        ElseIf IsUser("QUAVEVEL") Then
            PathFile = "PELNEDOR.logo.bmp"
            HorzSize = 102
            VertSize = 37.5
        ElseIf IsUser("MELREMEX") Then
            PathFile = "PELNEDOR.LOGO_MELREMEX.jpg"
            HorzSize = 150
            VertSize = 50.25
        ElseIf IsUser("GARRINIX") Then
            PathFile = "PELNEDOR.Logo_Obrevel.jpg"
            HorzSize = 140
            VertSize = 29.2
        ElseIf IsUser("SYROTOR") Then
            PathFile = "PELNEDOR.Syrotor.jpg"
            HorzSize = 75
            VertSize = 21.760798
        ElseIf IsUser("MILAZO") Then
            PathFile = "PELNEDOR.HO_Logo_4c_rot.jpg"
            HorzSize = 80
            VertSize = 28.4
        ElseIf IsUser("GARREREL") Then
            PathFile = "PELNEDOR.LOGO_CATALOGO.JPG"
            HorzSize = 75
            VertSize = 42.5
        ElseIf IsUser("RENSALIO OEM") Then
            PathFile = ""
        ElseIf IsUser("FAIR") Then
            PathFile = ""
        Else
            PathFile = CurDir() & "\logo.bmp"
            HorzSize = 29.25
            VertSize = 48.5
        End If
        Dim Stringa As String
        FrameParm(39)
        Stringa = Space(19) & FramLin()
        Stringa = Stringa & " " & InOff.NumOff & Space(2)
        ' For this user the text becomes an equal number of spaces, so the layout keeps its width
        ' without showing the order number.
        If IsUser("GARRINIX") Then Stringa = Space(Len(Stringa))

        Stringa = Stringa & Space(4) & FramLin() & " "

        i = 1
        ' Setting Text replaces the whole header content, which is right-aligned in 12 pt bold
        ' italic.
        MyHeader = ThisDocument.Sections(1).Headers(i)
        FooterRange = MyHeader.Range

        FooterRange.ParagraphFormat.Alignment = 2   'wdAlignParagraphRight
        FooterRange.Font.Size = 12
        FooterRange.Font.Bold = True
        FooterRange.Font.Italic = True
        FooterRange.Text = Stringa

        ' Collapsing to the end puts the type 33 field after the text; if adding it fails, the
        ' exception is shown and the header is still completed.
        FooterRange.Collapse(0)
        Try
            FooterRange.Fields.Add(FooterRange, 33)
        Catch e As Exception
            MsgBox(e.ToString())
        End Try

        MyHeader.Range.Move(6)
        MyHeader.Range.insertAfter(" -")

        ' A missing logo file only shows a message, while an embedded resource is first written
        ' out as a JPEG so Word has a path.
        If PathFile.Contains("PELNEDOR.") = False And PathFile <> "" And Dir(PathFile) = "" Then
            MsgBox("image file missing")
        ElseIf PathFile <> "" Then
            If PathFile.Contains("PELNEDOR.") Then
                Dim strm As System.IO.Stream = Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(PathFile)
                Dim bmpx As New Bitmap(strm)
                PathFile = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\DRAWING.JPG"
                bmpx.Save(PathFile, System.Drawing.Imaging.ImageFormat.Jpeg)
                bmpx.Dispose()
                strm.Dispose()
            End If

            MyHeader.Shapes.AddPicture(PathFile, False, True, 0, 0, HorzSize, VertSize)
        End If

        FooterRange = Nothing
        i = 2
        FirstPageHeader = ThisDocument.Sections(1).Headers(i)
        FirstPageHeader.Range.ParagraphFormat.Alignment = 2 'wdAlignParagraphRight

        WORD_PRINT_FOOT_NOTE()

        ' WORD_PRINT_FOOT_NOTE has already run, so these exits only skip the second header's logo,
        ' which uses the extracted path when the logo came from a resource.
        If PathFile = "" Then Exit Sub

        If Dir(PathFile) = "" Then Exit Sub

        FirstPageHeader.Shapes.AddPicture(PathFile, False, True, 0, 0, HorzSize, VertSize)

    End Sub

#End Region

End Module
