' STAND-IN FOR THE DOCX (NOVACODE) LIBRARY, WRITTEN FROM THE PROGRAM'S CALLS ONLY.
' THE BODY IS KEPT AS OPENXML ELEMENTS AND SAVE WRITES THE .DOCX THROUGH DOCUMENTFORMAT.OPENXML.
Imports System.IO
Imports System.Text.RegularExpressions
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports W = DocumentFormat.OpenXml.Wordprocessing

Namespace Novacode

    ''' <summary>
    ''' BUILDS A WORDPROCESSING BODY IN MEMORY. INSERTPARAGRAPH AND INSERTTABLE APPEND ELEMENTS TO
    ''' IT, PARAGRAPH, TABLE AND CELL WRAP THOSE ELEMENTS AND EDIT THEM IN PLACE, AND APPENDPICTURE
    ''' QUEUES THE IMAGE BYTES ON THE DOCUMENT WITH A DRAWING THAT NAMES THEM BY THEIR QUEUE
    ''' POSITION. SAVE ADDS THE QUEUED IMAGES AS PARTS UNDER THOSE SAME NAMES AND WRITES A COPY OF
    ''' THE BODY WITH PAGE SETTINGS, SO THE IN-MEMORY BODY NEVER COLLECTS SECTION PROPERTIES FROM
    ''' REPEATED SAVES.
    ''' </summary>
    Public Enum Alignment
        left
        center
        right
    End Enum

    ' COLUMNWIDTH: SETWIDTHS GIVES POINTS. WINDOW: THE TABLE FILLS THE PAGE WIDTH AND SETWIDTHS GIVES PROPORTIONS
    Public Enum AutoFit
        ColumnWidth
        Window
    End Enum

    Public Enum TableDesign
        TableGrid
        None
    End Enum

    Public Class Formatting
        Public Bold As Boolean
        Public Size As Double
        Public FontColor As System.Drawing.Color
        Public FontName As String = ""
    End Class

    Public Class DocX
        Friend Body As New W.Body
        Friend Images As New List(Of Byte())
        Private FileName As String
        Public Landscape As Boolean

        Public Shared Function Create(filename As String) As DocX
            Return New DocX With {.FileName = filename}
        End Function
        Public Function InsertParagraph(Optional text As String = "") As Paragraph
            Return New Paragraph(Me, Body.AppendChild(New W.Paragraph)).Append(text)
        End Function
        Public Function InsertTable(rowCount As Integer, columnCount As Integer) As Table
            Return New Table(Me, Body.AppendChild(Table.Make(rowCount, columnCount)))
        End Function

        ' A4 WITH 2 CM MARGINS; PICTURES GO IN AS IMAGE PARTS OF THEIR OWN TYPE
        Public Sub Save()
            Using doc As WordprocessingDocument = WordprocessingDocument.Create(FileName, WordprocessingDocumentType.Document)
                Dim main As MainDocumentPart = doc.AddMainDocumentPart()
                For i As Integer = 0 To Images.Count - 1
                    Dim t As ImagePartType = ImagePartType.Png
                    Select Case Images(i)(0)
                        Case &HFF : t = ImagePartType.Jpeg
                        Case &H42 : t = ImagePartType.Bmp
                        Case &H47 : t = ImagePartType.Gif
                    End Select
                    main.AddImagePart(t, "img" & i).FeedData(New MemoryStream(Images(i)))
                Next
                Dim b As W.Body = Body.CloneNode(True)
                b.Append(New W.SectionProperties(New W.PageSize With {.Width = If(Landscape, 16838UI, 11906UI), .Height = If(Landscape, 11906UI, 16838UI),
                    .Orient = If(Landscape, W.PageOrientationValues.Landscape, W.PageOrientationValues.Portrait)},
                    New W.PageMargin With {.Top = 1134, .Bottom = 1134, .Left = 1134UI, .Right = 1134UI, .Header = 567UI, .Footer = 567UI, .Gutter = 0UI}))
                main.Document = New W.Document(b)
            End Using
        End Sub
    End Class

    ' BOLD, FONTSIZE, FONT AND COLOR ACT ON THE TEXT OF THE LAST APPEND
    Public Class Paragraph
        Private ReadOnly Doc As DocX
        Friend ReadOnly P As W.Paragraph
        Private Last As W.RunProperties
        Private Al As Alignment

        Friend Sub New(d As DocX, p As W.Paragraph)
            Doc = d : Me.P = p
        End Sub

        Public Property Alignment As Alignment
            Get
                Return Al
            End Get
            Set(value As Alignment)
                Al = value
                If P.ParagraphProperties Is Nothing Then P.ParagraphProperties = New W.ParagraphProperties
                P.ParagraphProperties.Justification = New W.Justification With {.Val = {W.JustificationValues.Left, W.JustificationValues.Center, W.JustificationValues.Right}(value)}
            End Set
        End Property

        ' A TAB BECOMES A TAB, A LINE END A LINE BREAK
        Public Function Append(text As String, Optional format As Formatting = Nothing) As Paragraph
            Last = New W.RunProperties
            Dim r As New W.Run(Last)
            For Each s As String In Regex.Split(text, "(\t|\r\n|\n|\r)")
                Select Case s
                    Case ""
                    Case vbTab : r.Append(New W.TabChar)
                    Case vbCrLf, vbLf, vbCr : r.Append(New W.Break)
                    Case Else : r.Append(New W.Text(s) With {.Space = SpaceProcessingModeValues.Preserve})
                End Select
            Next
            P.Append(r)
            If format Is Nothing Then Return Me
            If format.Bold Then Bold()
            If format.Size > 0 Then FontSize(format.Size)
            If format.FontName <> "" Then Font(format.FontName)
            If Not format.FontColor.IsEmpty Then Color(format.FontColor)
            Return Me
        End Function
        Public Function Bold() As Paragraph
            Last.Bold = New W.Bold
            Return Me
        End Function
        Public Function FontSize(size As Double) As Paragraph
            Last.FontSize = New W.FontSize With {.Val = CInt(size * 2).ToString}
            Return Me
        End Function
        Public Function Font(name As String) As Paragraph
            Last.RunFonts = New W.RunFonts With {.Ascii = name, .HighAnsi = name, .ComplexScript = name}
            Return Me
        End Function
        Public Function Color(c As System.Drawing.Color) As Paragraph
            Last.Color = New W.Color With {.Val = (c.ToArgb And &HFFFFFF).ToString("X6")}
            Return Me
        End Function

        ' WIDTH AND HEIGHT IN PIXELS AT 96 DPI
        Public Function AppendPicture(filename As String, width As Integer, height As Integer) As Paragraph
            Return AppendPicture(File.ReadAllBytes(filename), width, height)
        End Function
        Public Function AppendPicture(stream As Stream, width As Integer, height As Integer) As Paragraph
            Dim ms As New MemoryStream
            stream.CopyTo(ms)
            Return AppendPicture(ms.ToArray, width, height)
        End Function
        Private Function AppendPicture(data As Byte(), width As Integer, height As Integer) As Paragraph
            Doc.Images.Add(data)
            Dim n As Integer = Doc.Images.Count
            P.Append(New W.Run(New W.Drawing(String.Format("<w:drawing xmlns:w=""http://schemas.openxmlformats.org/wordprocessingml/2006/main"" xmlns:wp=""http://schemas.openxmlformats.org/drawingml/2006/wordprocessingDrawing"" " &
                "xmlns:a=""http://schemas.openxmlformats.org/drawingml/2006/main"" xmlns:pic=""http://schemas.openxmlformats.org/drawingml/2006/picture"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships"">" &
                "<wp:inline distT=""0"" distB=""0"" distL=""0"" distR=""0""><wp:extent cx=""{0}"" cy=""{1}""/><wp:docPr id=""{2}"" name=""Picture {2}""/><a:graphic><a:graphicData uri=""http://schemas.openxmlformats.org/drawingml/2006/picture"">" &
                "<pic:pic><pic:nvPicPr><pic:cNvPr id=""{2}"" name=""Picture {2}""/><pic:cNvPicPr/></pic:nvPicPr><pic:blipFill><a:blip r:embed=""img{3}""/><a:stretch><a:fillRect/></a:stretch></pic:blipFill>" &
                "<pic:spPr><a:xfrm><a:off x=""0"" y=""0""/><a:ext cx=""{0}"" cy=""{1}""/></a:xfrm><a:prstGeom prst=""rect""><a:avLst/></a:prstGeom></pic:spPr></pic:pic></a:graphicData></a:graphic></wp:inline></w:drawing>",
                width * 9525L, height * 9525L, n, n - 1))))
            Return Me
        End Function

        Public Sub InsertPageBreakAfterSelf()
            P.InsertAfterSelf(New W.Paragraph(New W.Run(New W.Break With {.Type = W.BreakValues.Page})))
        End Sub
        Public Function InsertTableAfterSelf(rowCount As Integer, columnCount As Integer) As Table
            Return New Table(Doc, P.InsertAfterSelf(Table.Make(rowCount, columnCount)))
        End Function
    End Class

    Public Class Table
        Private ReadOnly Doc As DocX
        Friend ReadOnly T As W.Table
        Private Widths As Single()
        Private Fit As AutoFit
        Private Dsg As TableDesign

        Friend Sub New(d As DocX, t As W.Table)
            Doc = d : Me.T = t : Design = TableDesign.TableGrid
        End Sub
        Friend Shared Function Make(rowCount As Integer, columnCount As Integer) As W.Table
            Dim t As New W.Table(New W.TableProperties, New W.TableGrid(Enumerable.Range(0, columnCount).Select(Function(i) New W.GridColumn With {.Width = (9638 \ columnCount).ToString})))
            For r As Integer = 1 To rowCount
                t.Append(NewRow(columnCount))
            Next
            Return t
        End Function
        Private Shared Function NewRow(columnCount As Integer) As W.TableRow
            Return New W.TableRow(Enumerable.Range(0, columnCount).Select(Function(i) New W.TableCell(New W.Paragraph)))
        End Function

        Public Property Design As TableDesign
            Get
                Return Dsg
            End Get
            Set(value As TableDesign)
                Dsg = value
                Dim bs As W.BorderType() = {New W.TopBorder, New W.LeftBorder, New W.BottomBorder, New W.RightBorder, New W.InsideHorizontalBorder, New W.InsideVerticalBorder}
                For Each b As W.BorderType In bs
                    b.Val = If(value = TableDesign.None, W.BorderValues.None, W.BorderValues.Single) : b.Size = 4UI
                Next
                T.GetFirstChild(Of W.TableProperties).TableBorders = New W.TableBorders(bs)
            End Set
        End Property
        Public Property AutoFit As AutoFit
            Get
                Return Fit
            End Get
            Set(value As AutoFit)
                Fit = value : Apply()
            End Set
        End Property
        Public Sub SetWidths(widths As Single())
            Me.Widths = widths : Apply()
        End Sub
        Private Sub Apply()
            T.GetFirstChild(Of W.TableProperties).TableWidth = If(Fit = AutoFit.Window, New W.TableWidth With {.Type = W.TableWidthUnitValues.Pct, .Width = "5000"}, Nothing)
            If Widths Is Nothing Then Exit Sub
            Dim f As Double = If(Fit = AutoFit.Window, 9638 / Widths.Sum, 20)
            Dim cols = T.GetFirstChild(Of W.TableGrid).Elements(Of W.GridColumn).ToList
            For i As Integer = 0 To System.Math.Min(cols.Count, Widths.Length) - 1
                cols(i).Width = CInt(Widths(i) * f).ToString
                For Each row As W.TableRow In T.Elements(Of W.TableRow)
                    row.Elements(Of W.TableCell).ElementAt(i).TableCellProperties = New W.TableCellProperties(New W.TableCellWidth With {.Type = W.TableWidthUnitValues.Dxa, .Width = cols(i).Width.Value})
                Next
            Next
        End Sub

        Public ReadOnly Property RowCount As Integer
            Get
                Return T.Elements(Of W.TableRow).Count
            End Get
        End Property
        Public Sub InsertRow()
            T.Append(NewRow(T.GetFirstChild(Of W.TableGrid).Elements(Of W.GridColumn).Count))
            Apply()
        End Sub
        ' ROW AND COLUMN FROM 0
        Public Function Cell(row As Integer, column As Integer) As Novacode.Cell
            Return New Novacode.Cell(Doc, T.Elements(Of W.TableRow).ElementAt(row).Elements(Of W.TableCell).ElementAt(column))
        End Function
        Public Function InsertParagraphAfterSelf(text As String) As Paragraph
            Return New Paragraph(Doc, T.InsertAfterSelf(New W.Paragraph)).Append(text)
        End Function
    End Class

    Public Class Cell
        Private ReadOnly Doc As DocX
        Private ReadOnly C As W.TableCell
        Friend Sub New(d As DocX, c As W.TableCell)
            Doc = d : Me.C = c
        End Sub
        Public ReadOnly Property Paragraphs As List(Of Paragraph)
            Get
                Return C.Elements(Of W.Paragraph).Select(Function(p) New Paragraph(Doc, p)).ToList
            End Get
        End Property
    End Class

End Namespace
