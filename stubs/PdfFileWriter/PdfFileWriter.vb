' STAND-IN FOR THE PDFFILEWRITER LIBRARY: ONLY THE MEMBERS THE PROGRAM CALLS, DRAWN WITH PDFSHARP.
' COORDINATES ARE IN THE DOCUMENT'S UNIT WITH THE ORIGIN AT THE BOTTOM LEFT OF THE PAGE, Y UPWARDS.
Imports System.Drawing
Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PS = PdfSharp.Pdf

Namespace PdfFileWriter

    Public Enum PaperType
        A4
    End Enum
    Public Enum UnitOfMeasure
        Inch
        cm
    End Enum
    Public Enum TextJustify
        Left
        Center
        Right
    End Enum
    Public Enum TextBoxJustify
        Left
        Center
    End Enum
    Public Enum DrawStyle
        Normal
        Underline
    End Enum
    Public Enum PaintOp
        Stroke
    End Enum
    Public Enum DestFit
        Fit
        FitB
    End Enum
    Public Enum LocMarkerScope
        LocalDest
    End Enum
    Public Enum SaveImageAs
        IndexedImage
    End Enum

    Public Class PdfDocument
        Friend ReadOnly Doc As New PS.PdfDocument, Pages As New List(Of PdfPage)
        Friend ReadOnly Landscape As Boolean, Scale As Double, FileName As String

        Public Sub New(Paper As PaperType, Landscape As Boolean, UnitOfMeasure As UnitOfMeasure, FileName As String)
            Me.Landscape = Landscape : Me.FileName = FileName
            Scale = If(UnitOfMeasure = UnitOfMeasure.Inch, 72, 72 / 2.54)
            If Not TypeOf GlobalFontSettings.FontResolver Is FontFiles Then GlobalFontSettings.FontResolver = New FontFiles
        End Sub

        Public Function GetBookmarksRoot() As PdfBookmark
            ' NOTHING IS KEPT ON THE BOOKMARK, SO NO BOOKMARK OUTLINE IS WRITTEN.
            Return New PdfBookmark
        End Function

        Public Sub CreateFile()
            For Each P In Pages
                P.EndGraphics()
            Next
            Doc.Save(FileName)
        End Sub
    End Class

    ' FONT FAMILY AND STYLE ARE LOOKED UP WITH FONTCONFIG, WHICH ALSO PICKS A SUBSTITUTE FOR A MISSING FAMILY.
    Friend Class FontFiles
        Implements IFontResolver

        Public Function ResolveTypeface(familyName As String, bold As Boolean, italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            Dim Si As New ProcessStartInfo("fc-match", "-f %{file} """ & familyName & If(bold, ":bold", "") & If(italic, ":italic", "") & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
            Using P = Process.Start(Si)
                Return New FontResolverInfo(P.StandardOutput.ReadToEnd())
            End Using
        End Function

        Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
            Return File.ReadAllBytes(faceName)
        End Function
    End Class

    Public Class PdfBookmark
    End Class

    ''' <summary>
    ''' HAS NO MEMBERS HERE, UNLIKE THE LIBRARY'S TABLE CLASS, WHICH LAYS OUT AND DRAWS TABLES.
    ''' </summary>
    Public Class PdfTable
    End Class

    Public Class PdfInfo
        Private ReadOnly Info As PS.PdfDocumentInformation

        Private Sub New(Document As PdfDocument)
            Info = Document.Doc.Info
        End Sub

        Public Shared Function CreatePdfInfo(Document As PdfDocument) As PdfInfo
            Return New PdfInfo(Document)
        End Function

        Public Sub Title(Text As String)
            Info.Title = Text
        End Sub

        Public Sub Author(Text As String)
            Info.Author = Text
        End Sub

        Public Sub Subject(Text As String)
            Info.Subject = Text
        End Sub
    End Class

    Public Class PdfRectangle
        Friend Left, Bottom, Right, Top As Double

        Public Sub New(Left As Double, Bottom As Double, Right As Double, Top As Double)
            Me.Left = Left : Me.Bottom = Bottom : Me.Right = Right : Me.Top = Top
        End Sub
    End Class

    Public Class PdfPage
        Friend ReadOnly Document As PdfDocument, Page As PS.PdfPage
        Private Gfx As XGraphics

        Public Sub New(Document As PdfDocument)
            Me.Document = Document
            Page = Document.Doc.AddPage()
            ' EVERY PAGE IS A4, WHATEVER PAPER TYPE THE DOCUMENT WAS GIVEN.
            Page.Size = PdfSharp.PageSize.A4
            If Document.Landscape Then Page.Orientation = PdfSharp.PageOrientation.Landscape
            Document.Pages.Add(Me)
        End Sub

        Public ReadOnly Property PageSize As SizeF
            Get
                Return New SizeF(CSng(Page.Width.Point / Document.Scale), CSng(Page.Height.Point / Document.Scale))
            End Get
        End Property

        ' ONE DRAWING SURFACE PER PAGE, SCALED TO THE DOCUMENT'S UNIT WITH Y UPWARDS; EVERY PDFCONTENTS OF THE PAGE SHARES IT.
        Friend Function Graphics() As XGraphics
            If Gfx Is Nothing Then
                Gfx = XGraphics.FromPdfPage(Page)
                Gfx.TranslateTransform(0, Page.Height.Point)
                Gfx.ScaleTransform(Document.Scale, -Document.Scale)
            End If
            Return Gfx
        End Function

        Friend Sub EndGraphics()
            If Gfx IsNot Nothing Then Gfx.Dispose() : Gfx = Nothing
        End Sub

        Public Sub AddLocationMarker(LocMarkerName As String, Scope As LocMarkerScope, FitArg As DestFit, ParamArray SideArg() As Double)
            Document.Doc.AddNamedDestination(LocMarkerName, Document.Pages.IndexOf(Me) + 1, If(FitArg = DestFit.Fit, PS.Advanced.PdfNamedDestinationParameters.CreateFit(), PS.Advanced.PdfNamedDestinationParameters.CreateFitBoundingBox()))
        End Sub

        Public Sub AddLinkAction(LocMarkerName As String, AnnotRect As PdfRectangle)
            Dim K = Document.Scale
            With AnnotRect
                Page.AddDocumentLink(New PS.PdfRectangle(New XRect(.Left * K, .Bottom * K, (.Right - .Left) * K, (.Top - .Bottom) * K)), LocMarkerName)
            End With
        End Sub
    End Class

    Public Class PdfFont
        Private ReadOnly Scale As Double, Family As String, Style As XFontStyleEx
        Private ReadOnly Fonts As New Dictionary(Of String, XFont)
        Private Shared ReadOnly Measure As XGraphics = XGraphics.CreateMeasureContext(New XSize(1000, 1000), XGraphicsUnit.Point, XPageDirection.Downwards)

        Private Sub New(Document As PdfDocument, FontFamilyName As String, FontStyle As FontStyle)
            Scale = Document.Scale : Family = FontFamilyName
            Style = CType(FontStyle, XFontStyleEx) And XFontStyleEx.BoldItalic
        End Sub

        ''' <summary>
        ''' EMBEDDEDFONT IS IGNORED HERE.
        ''' </summary>
        Public Shared Function CreatePdfFont(Document As PdfDocument, FontFamilyName As String, FontStyle As FontStyle, Optional EmbeddedFont As Boolean = True) As PdfFont
            Return New PdfFont(Document, FontFamilyName, FontStyle)
        End Function

        Friend Function XFont(FontSize As Double, Optional DrawStyle As DrawStyle = DrawStyle.Normal) As XFont
            Dim Key = FontSize & "/" & DrawStyle
            If Not Fonts.ContainsKey(Key) Then Fonts(Key) = New XFont(Family, FontSize, Style Or If(DrawStyle = DrawStyle.Underline, XFontStyleEx.Underline, XFontStyleEx.Regular))
            Return Fonts(Key)
        End Function

        ' METRICS IN FONT UNITS TO THE DOCUMENT'S UNIT
        Private Function Metric(FontSize As Double, Value As Integer) As Double
            Return Math.Abs(Value) * FontSize / XFont(FontSize).Metrics.UnitsPerEm / Scale
        End Function

        Public Function LineSpacing(FontSize As Double) As Double
            Return Metric(FontSize, XFont(FontSize).Metrics.LineSpacing)
        End Function

        Friend Function Ascent(FontSize As Double) As Double
            Return Metric(FontSize, XFont(FontSize).Metrics.Ascent)
        End Function

        Public Function Descent(FontSize As Double) As Double
            Return Metric(FontSize, XFont(FontSize).Metrics.Descent)
        End Function

        Public Function TextWidth(FontSize As Double, Text As String) As Double
            Return Measure.MeasureString(Text, XFont(FontSize)).Width / Scale
        End Function
    End Class

    Public Class PdfImageControl
        Public SaveAs As SaveImageAs
    End Class

    Public Class PdfImage
        Implements IDisposable
        Friend ReadOnly Image As XImage
        Private ReadOnly Data As New MemoryStream

        ''' <summary>
        ''' IMAGECONTROL IS IGNORED: EVERY IMAGE GOES TO PDFSHARP AS PNG, SO SAVEAS HAS NO EFFECT.
        ''' </summary>
        Public Sub New(Document As PdfDocument, Image As Image, Optional ImageControl As PdfImageControl = Nothing)
            Image.Save(Data, Imaging.ImageFormat.Png)
            Data.Position = 0
            Me.Image = XImage.FromStream(Data)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Image.Dispose() : Data.Dispose()
        End Sub
    End Class

    Public Class TextBox
        Friend Class Piece
            Friend Font As PdfFont, Size As Double, Style As DrawStyle, Color As Color, Text As String, Width As Double
        End Class
        Friend Class Line
            Friend Pieces As New List(Of Piece), Width As Double, EndsParagraph As Boolean
        End Class

        Public ReadOnly Property BoxWidth As Double
        Private ReadOnly Texts As New List(Of Piece)

        ''' <summary>
        ''' FIRSTLINEINDENT AND LINEBREAKFACTOR ARE IGNORED, SO THE FIRST LINES OF PARAGRAPHS ARE
        ''' NOT INDENTED.
        ''' </summary>
        Public Sub New(BoxWidth As Double, Optional FirstLineIndent As Double = 0, Optional LineBreakFactor As Double = 0.5)
            Me.BoxWidth = BoxWidth
        End Sub

        Public Sub AddText(Font As PdfFont, FontSize As Double, Text As String)
            AddText(Font, FontSize, DrawStyle.Normal, Color.Black, Text)
        End Sub

        Public Sub AddText(Font As PdfFont, FontSize As Double, DrawStyle As DrawStyle, FontColor As Color, Text As String)
            Texts.Add(New Piece With {.Font = Font, .Size = FontSize, .Style = DrawStyle, .Color = FontColor, .Text = Text})
        End Sub

        Public ReadOnly Property LineCount As Integer
            Get
                Return Lines().Count
            End Get
        End Property

        ' WORDS ARE WRAPPED AT BOXWIDTH; CR, LF OR CRLF ENDS A PARAGRAPH.
        Friend Function Lines() As List(Of Line)
            Dim L As New List(Of Line) From {New Line}
            For Each T In Texts
                For Each W In System.Text.RegularExpressions.Regex.Split(T.Text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf), "(?<=[ \n])")
                    If W = "" Then Continue For
                    Dim P As New Piece With {.Font = T.Font, .Size = T.Size, .Style = T.Style, .Color = T.Color, .Text = W.TrimEnd(ChrW(10))}
                    P.Width = T.Font.TextWidth(T.Size, P.Text)
                    If L.Last.Pieces.Count > 0 AndAlso L.Last.Width + P.Width > BoxWidth Then L.Add(New Line)
                    L.Last.Pieces.Add(P) : L.Last.Width += P.Width
                    If W.EndsWith(vbLf) Then L.Last.EndsParagraph = True : L.Add(New Line)
                Next
            Next
            If L.Last.Pieces.Count = 0 Then L.RemoveAt(L.Count - 1)
            Return L
        End Function
    End Class

    Public Class PdfContents
        Private ReadOnly G As XGraphics, K As Double
        Private Pen As XPen
        Private ReadOnly Saved As New Stack(Of Tuple(Of XGraphicsState, XPen))

        Public Sub New(Page As PdfPage)
            G = Page.Graphics() : K = Page.Document.Scale
            Pen = New XPen(XColors.Black, 1 / K)
        End Sub

        Public Sub SaveGraphicsState()
            Saved.Push(Tuple.Create(G.Save(), Pen.Clone()))
        End Sub

        Public Sub RestoreGraphicsState()
            Dim S = Saved.Pop()
            G.Restore(S.Item1) : Pen = S.Item2
        End Sub

        Public Sub SetLineWidth(Width As Double)
            Pen.Width = Width
        End Sub

        Public Sub SetColorStroking(StrokingColor As Color)
            Pen.Color = XColor.FromArgb(StrokingColor.ToArgb())
        End Sub

        Public Sub TranslateScaleRotate(OrigX As Double, OrigY As Double, ScaleX As Double, ScaleY As Double, Rotate As Double)
            G.TranslateTransform(OrigX, OrigY)
            G.RotateTransform(Rotate * 180 / Math.PI)
            G.ScaleTransform(ScaleX, ScaleY)
        End Sub

        Public Sub DrawLine(X1 As Double, Y1 As Double, X2 As Double, Y2 As Double)
            G.DrawLine(Pen, X1, Y1, X2, Y2)
        End Sub

        Public Sub DrawRectangle(OriginX As Double, OriginY As Double, Width As Double, Height As Double, PP As PaintOp)
            G.DrawRectangle(Pen, OriginX, OriginY, Width, Height)
        End Sub

        ' IMAGES AND TEXT ARE FLIPPED BACK LOCALLY SO THEY STAND UPRIGHT ON THE Y-UP PAGE.
        Public Sub DrawImage(Image As PdfImage, OriginX As Double, OriginY As Double, Width As Double, Height As Double)
            Dim S = G.Save()
            G.TranslateTransform(OriginX, OriginY + Height) : G.ScaleTransform(1, -1)
            G.DrawImage(Image.Image, 0, 0, Width, Height)
            G.Restore(S)
        End Sub

        Public Function DrawText(Font As PdfFont, FontSize As Double, PosX As Double, PosY As Double, Justify As TextJustify, DrawStyle As DrawStyle, TextColor As Color, Text As String) As Double
            Dim Width = Font.TextWidth(FontSize, Text)
            Dim S = G.Save()
            G.TranslateTransform(PosX - Width * Justify / 2, PosY) : G.ScaleTransform(1 / K, -1 / K)
            G.DrawString(Text, Font.XFont(FontSize, DrawStyle), New XSolidBrush(XColor.FromArgb(TextColor.ToArgb())), 0, 0, XStringFormats.BaseLineLeft)
            G.Restore(S)
            Return Width
        End Function

        ' DRAWS THE BOX'S LINES FROM LINENO DOWN FROM POSYTOP WHILE THEY STAY ABOVE POSYBOTTOM; POSYTOP ENDS BELOW THE LAST
        ' LINE DRAWN AND THE NEXT LINE NUMBER IS RETURNED.
        Public Function DrawText(PosX As Double, ByRef PosYTop As Double, PosYBottom As Double, LineNo As Integer, LineExtraSpace As Double, ParagraphExtraSpace As Double, Justify As TextBoxJustify, Box As TextBox, Optional Page As PdfPage = Nothing) As Integer
            Dim Lines = Box.Lines()
            For LineNo = LineNo To Lines.Count - 1
                Dim Ln = Lines(LineNo)
                Dim Height = Ln.Pieces.Max(Function(P) P.Font.LineSpacing(P.Size))
                If PosYTop - Height < PosYBottom Then Return LineNo
                Dim X = PosX + (Box.BoxWidth - Ln.Width) * Justify / 2
                Dim BaseLine = PosYTop - Ln.Pieces.Max(Function(P) P.Font.Ascent(P.Size))
                For Each P In Ln.Pieces
                    DrawText(P.Font, P.Size, X, BaseLine, TextJustify.Left, P.Style, P.Color, P.Text)
                    X += P.Width
                Next
                PosYTop -= Height + LineExtraSpace + If(Ln.EndsParagraph, ParagraphExtraSpace, 0)
            Next
            Return Lines.Count
        End Function
    End Class

End Namespace
