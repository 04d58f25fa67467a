' STAND-IN FOR THE SPREADSHEETLIGHT LIBRARY, WRITTEN FROM THE PROGRAM'S CALLS ONLY.
' CELLS ARE KEPT AS OPENXML ELEMENTS AND SAVEAS WRITES THE .XLSX THROUGH DOCUMENTFORMAT.OPENXML.
Imports System.Globalization
Imports System.IO
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

Namespace SpreadsheetLight

    Friend Class XSheet
        Public Name As String
        Public Cells As New SortedDictionary(Of Integer, SortedDictionary(Of Integer, Cell))
        Public Widths As New SortedDictionary(Of Integer, Double)
        Public Heights As New Dictionary(Of Integer, Double)
        Public Merges As New List(Of Integer())
        Public Pictures As New List(Of Drawing.SLPicture)
    End Class

    Public Class SLDocument
        Public Const DefaultFirstSheetName As String = "Sheet1"
        Private Tabs As New List(Of XSheet) From {New XSheet With {.Name = DefaultFirstSheetName}}
        Private Cur As Integer
        Private Styles As New List(Of SLStyle)
        Private StyleKeys As New Dictionary(Of String, Integer)

        Private ReadOnly Property Sh As XSheet
            Get
                Return Tabs(Cur)
            End Get
        End Property

        Private Shared Function Ref(r As Integer, c As Integer) As String
            Dim s As String = ""
            Do While c > 0
                s = ChrW(65 + (c - 1) Mod 26) & s
                c = (c - 1) \ 26
            Loop
            Return s & r
        End Function

        Private Function GetCell(r As Integer, c As Integer) As Cell
            If Not Sh.Cells.ContainsKey(r) Then Sh.Cells(r) = New SortedDictionary(Of Integer, Cell)
            If Not Sh.Cells(r).ContainsKey(c) Then Sh.Cells(r)(c) = New Cell With {.CellReference = Ref(r, c)}
            Return Sh.Cells(r)(c)
        End Function

        Public Function CreateStyle() As SLStyle
            Return New SLStyle
        End Function

        ' A STRING STARTING WITH "=" IS A FORMULA, ANY OTHER STRING IS TEXT
        Public Sub SetCellValue(RowIndex As Integer, ColumnIndex As Integer, Data As String)
            Dim c As Cell = GetCell(RowIndex, ColumnIndex)
            c.RemoveAllChildren() : c.DataType = Nothing
            If Data.StartsWith("=") Then
                c.CellFormula = New CellFormula(Data.Substring(1))
            Else
                ' Text is stored as an inline string inside the cell itself, whereas
                ' SpreadsheetLight keeps strings in the workbook's shared string table, so a file
                ' saved from here has no shared strings part.
                c.DataType = CellValues.InlineString
                c.InlineString = New InlineString(New Text(Data) With {.Space = SpaceProcessingModeValues.Preserve})
            End If
        End Sub
        Public Sub SetCellValue(RowIndex As Integer, ColumnIndex As Integer, Data As Integer)
            SetNumber(RowIndex, ColumnIndex, Data.ToString(CultureInfo.InvariantCulture))
        End Sub
        Public Sub SetCellValue(RowIndex As Integer, ColumnIndex As Integer, Data As Single)
            SetNumber(RowIndex, ColumnIndex, Data.ToString("R", CultureInfo.InvariantCulture))
        End Sub
        Private Sub SetNumber(r As Integer, col As Integer, v As String)
            Dim c As Cell = GetCell(r, col)
            c.RemoveAllChildren() : c.DataType = Nothing
            c.CellValue = New CellValue(v)
        End Sub

        ' THE STYLE IS COPIED AS IT IS NOW; LATER CHANGES TO IT DO NOT REACH CELLS ALREADY STYLED
        Public Sub SetCellStyle(RowIndex As Integer, ColumnIndex As Integer, Style As SLStyle)
            SetCellStyle(RowIndex, ColumnIndex, RowIndex, ColumnIndex, Style)
        End Sub
        Public Sub SetCellStyle(StartRowIndex As Integer, StartColumnIndex As Integer, EndRowIndex As Integer, EndColumnIndex As Integer, Style As SLStyle)
            Dim k As String = Style.Key, id As Integer
            If Not StyleKeys.TryGetValue(k, id) Then
                Styles.Add(Style.Clone) : id = Styles.Count : StyleKeys(k) = id
            End If
            For r As Integer = StartRowIndex To EndRowIndex
                For c As Integer = StartColumnIndex To EndColumnIndex
                    GetCell(r, c).StyleIndex = CUInt(id)
                Next
            Next
        End Sub
        Public Sub RemoveCellStyle(RowIndex As Integer, ColumnIndex As Integer)
            GetCell(RowIndex, ColumnIndex).StyleIndex = Nothing
        End Sub

        Public Sub MergeWorksheetCells(StartRowIndex As Integer, StartColumnIndex As Integer, EndRowIndex As Integer, EndColumnIndex As Integer)
            Sh.Merges.Add({StartRowIndex, StartColumnIndex, EndRowIndex, EndColumnIndex})
        End Sub

        Public Function GetRowHeight(RowIndex As Integer) As Double
            Return If(Sh.Heights.ContainsKey(RowIndex), Sh.Heights(RowIndex), 15)
        End Function
        Public Sub SetRowHeight(RowIndex As Integer, RowHeight As Double)
            Sh.Heights(RowIndex) = RowHeight
        End Sub
        Public Function GetColumnWidth(ColumnIndex As Integer) As Double
            Return If(Sh.Widths.ContainsKey(ColumnIndex), Sh.Widths(ColumnIndex), 9.140625)
        End Function
        Public Sub SetColumnWidth(ColumnIndex As Integer, ColumnWidth As Double)
            SetColumnWidth(ColumnIndex, ColumnIndex, ColumnWidth)
        End Sub
        Public Sub SetColumnWidth(StartColumnIndex As Integer, EndColumnIndex As Integer, ColumnWidth As Double)
            For c As Integer = StartColumnIndex To EndColumnIndex
                Sh.Widths(c) = ColumnWidth
            Next
        End Sub

        ' WIDTH FROM THE LONGEST TEXT LINE OF EACH COLUMN, SCALED BY ITS FONT; MERGED CELLS AND FORMULAS ARE SKIPPED
        Public Sub AutoFitColumn(StartColumnIndex As Integer, EndColumnIndex As Integer, Optional MaximumColumnWidth As Double = 255)
            For Each c As Integer In Enumerable.Range(StartColumnIndex, System.Math.Max(0, EndColumnIndex - StartColumnIndex + 1))
                Dim w As Double = 0
                For Each r In Sh.Cells
                    Dim x As Cell = Nothing
                    If Not r.Value.TryGetValue(c, x) OrElse x.CellFormula IsNot Nothing OrElse
                        Sh.Merges.Exists(Function(m) m(1) <> m(3) AndAlso r.Key >= m(0) AndAlso r.Key <= m(2) AndAlso c >= m(1) AndAlso c <= m(3)) Then Continue For
                    Dim f As SLFont = If(x.StyleIndex Is Nothing, New SLFont, Styles(CInt(x.StyleIndex.Value) - 1).Font)
                    For Each s As String In x.InnerText.Split(ChrW(10))
                        ' Width is estimated only from character count, font size and bold flag,
                        ' whereas SpreadsheetLight measures the rendered text with the font. For
                        ' example, 10 characters at 11 pt, not bold, give 10 * 11 / 11 + 1.5 =
                        ' 11.5, whatever the characters are.
                        w = System.Math.Max(w, s.Length * f.FontSize / 11 * If(f.Bold, 1.1, 1) + 1.5)
                    Next
                Next
                If w > 0 Then Sh.Widths(c) = System.Math.Min(w, MaximumColumnWidth)
            Next
        End Sub

        Public Sub InsertPicture(Picture As Drawing.SLPicture)
            Sh.Pictures.Add(Picture)
        End Sub

        ' THE NEW WORKSHEET BECOMES THE SELECTED ONE
        Public Sub AddWorksheet(WorksheetName As String)
            ' A name that already exists, compared without case, is skipped silently and the
            ' selected sheet stays. SpreadsheetLight's AddWorksheet returns False in that case,
            ' while this Sub returns nothing.
            If Find(WorksheetName) >= 0 Then Exit Sub
            Tabs.Add(New XSheet With {.Name = WorksheetName})
            Cur = Tabs.Count - 1
        End Sub
        Public Sub RenameWorksheet(OldWorksheetName As String, NewWorksheetName As String)
            Dim i As Integer = Find(OldWorksheetName)
            If i >= 0 Then Tabs(i).Name = NewWorksheetName
        End Sub
        Public Sub SelectWorksheet(WorksheetName As String)
            Dim i As Integer = Find(WorksheetName)
            If i >= 0 Then Cur = i
        End Sub
        Private Function Find(n As String) As Integer
            Return Tabs.FindIndex(Function(s) String.Equals(s.Name, n, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Sub SaveAs(FileName As String)
            Using doc As SpreadsheetDocument = SpreadsheetDocument.Create(FileName, SpreadsheetDocumentType.Workbook)
                Dim wb As WorkbookPart = doc.AddWorkbookPart()
                wb.AddNewPart(Of WorkbookStylesPart)().Stylesheet = MakeStylesheet()
                Dim list As New Sheets
                For i As Integer = 0 To Tabs.Count - 1
                    Dim wp As WorksheetPart = wb.AddNewPart(Of WorksheetPart)()
                    wp.Worksheet = MakeWorksheet(Tabs(i), wp, i = Cur)
                    list.Append(New Sheet With {.Name = Tabs(i).Name, .SheetId = CUInt(i + 1), .Id = wb.GetIdOfPart(wp)})
                Next
                wb.Workbook = New Workbook(New BookViews(New WorkbookView With {.ActiveTab = CUInt(Cur)}), list,
                                           New CalculationProperties With {.FullCalculationOnLoad = True})
            End Using
        End Sub

        Private Shared Function MakeWorksheet(s As XSheet, wp As WorksheetPart, selected As Boolean) As Worksheet
            Dim w As New Worksheet(New SheetViews(New SheetView With {.TabSelected = selected, .WorkbookViewId = 0UI}))
            If s.Widths.Count > 0 Then w.Append(New Columns(s.Widths.Select(Function(k) New Column With {.Min = CUInt(k.Key), .Max = CUInt(k.Key), .Width = k.Value, .CustomWidth = True})))
            Dim data As New SheetData
            For Each r As Integer In s.Cells.Keys.Union(s.Heights.Keys).OrderBy(Function(k) k)
                Dim row As New Row With {.RowIndex = CUInt(r)}
                If s.Heights.ContainsKey(r) Then row.Height = s.Heights(r) : row.CustomHeight = True
                If s.Cells.ContainsKey(r) Then row.Append(s.Cells(r).Values.Select(Function(c) c.CloneNode(True)))
                data.Append(row)
            Next
            w.Append(data)
            If s.Merges.Count > 0 Then w.Append(New MergeCells(s.Merges.Select(Function(m) New MergeCell With {.Reference = Ref(m(0), m(1)) & ":" & Ref(m(2), m(3))})))
            If s.Pictures.Count = 0 Then Return w
            Dim dp As DrawingsPart = wp.AddNewPart(Of DrawingsPart)()
            Dim x As String = "<xdr:wsDr xmlns:xdr=""http://schemas.openxmlformats.org/drawingml/2006/spreadsheetDrawing"" xmlns:a=""http://schemas.openxmlformats.org/drawingml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships"">"
            For Each p As Drawing.SLPicture In s.Pictures
                Dim ip As ImagePart = dp.AddImagePart(ImagePartType.Png)
                ip.FeedData(New MemoryStream(p.Data))
                x &= String.Format(CultureInfo.InvariantCulture, "<xdr:oneCellAnchor><xdr:from><xdr:col>{0}</xdr:col><xdr:colOff>{1}</xdr:colOff><xdr:row>{2}</xdr:row><xdr:rowOff>{3}</xdr:rowOff></xdr:from><xdr:ext cx=""{4}"" cy=""{5}""/>" &
                    "<xdr:pic><xdr:nvPicPr><xdr:cNvPr id=""{6}"" name=""Picture {6}""/><xdr:cNvPicPr><a:picLocks noChangeAspect=""1""/></xdr:cNvPicPr></xdr:nvPicPr><xdr:blipFill><a:blip r:embed=""{7}""/><a:stretch><a:fillRect/></a:stretch></xdr:blipFill>" &
                    "<xdr:spPr><a:xfrm><a:off x=""0"" y=""0""/><a:ext cx=""{4}"" cy=""{5}""/></a:xfrm><a:prstGeom prst=""rect""><a:avLst/></a:prstGeom></xdr:spPr></xdr:pic><xdr:clientData/></xdr:oneCellAnchor>",
                    System.Math.Floor(p.Left), CLng((p.Left - System.Math.Floor(p.Left)) * 609600), System.Math.Floor(p.Top), CLng((p.Top - System.Math.Floor(p.Top)) * 190500),
                    p.Cx, p.Cy, s.Pictures.IndexOf(p) + 2, dp.GetIdOfPart(ip))
            Next
            dp.FeedData(New MemoryStream(System.Text.Encoding.UTF8.GetBytes(x & "</xdr:wsDr>")))
            w.Append(New Spreadsheet.Drawing With {.Id = wp.GetIdOfPart(dp)})
            Return w
        End Function

        ' FONTS, FILLS, BORDERS AND NUMBER FORMATS ARE SHARED BY EQUAL XML; XF 0 IS THE PLAIN DEFAULT
        Private Function MakeStylesheet() As Stylesheet
            Dim fonts As New List(Of String) From {New SLFont().Make().OuterXml}
            Dim fills As New List(Of String) From {New SLFill().F.OuterXml, New Fill(New PatternFill With {.PatternType = PatternValues.Gray125}).OuterXml}
            Dim borders As New List(Of String) From {New SLBorder().B.OuterXml}
            Dim fmts As New List(Of String)
            Dim xfs As New CellFormats(New CellFormat With {.FontId = 0UI, .FillId = 0UI, .BorderId = 0UI, .NumberFormatId = 0UI})
            For Each st As SLStyle In Styles
                Dim xf As New CellFormat(st.MakeAlignment) With {.FontId = Idx(fonts, st.Font.Make.OuterXml), .FillId = Idx(fills, st.Fill.F.OuterXml),
                    .BorderId = Idx(borders, st.Border.B.OuterXml), .NumberFormatId = 0UI, .ApplyFont = True, .ApplyFill = True, .ApplyBorder = True, .ApplyAlignment = True}
                If st.FormatCode <> "" Then xf.NumberFormatId = 164UI + Idx(fmts, st.FormatCode) : xf.ApplyNumberFormat = True
                xfs.Append(xf)
            Next
            Dim ss As New Stylesheet(New Fonts(fonts.Select(Function(f) New Font(f))), New Fills(fills.Select(Function(f) New Fill(f))),
                                     New Borders(borders.Select(Function(f) New Border(f))), New CellStyleFormats(New CellFormat With {.FontId = 0UI, .FillId = 0UI, .BorderId = 0UI, .NumberFormatId = 0UI}),
                                     xfs, New CellStyles(New CellStyle With {.Name = "Normal", .FormatId = 0UI, .BuiltinId = 0UI}))
            If fmts.Count > 0 Then ss.PrependChild(New NumberingFormats(fmts.Select(Function(f, i) New NumberingFormat With {.NumberFormatId = CUInt(164 + i), .FormatCode = f})))
            Return ss
        End Function
        Private Shared Function Idx(l As List(Of String), s As String) As UInteger
            If Not l.Contains(s) Then l.Add(s)
            Return CUInt(l.IndexOf(s))
        End Function
    End Class

    Public Class SLStyle
        Public Font As New SLFont
        Public Fill As New SLFill
        Public Border As New SLBorder
        Public FormatCode As String = ""
        Private H As HorizontalAlignmentValues?, V As VerticalAlignmentValues?, Wrap As Boolean

        Public Sub SetFont(FontName As String, FontSize As Double)
            Font.FontName = FontName : Font.FontSize = FontSize
        End Sub
        Public Sub SetHorizontalAlignment(HorizontalAlignment As HorizontalAlignmentValues)
            H = HorizontalAlignment
        End Sub
        Public Sub SetVerticalAlignment(VerticalAlignment As VerticalAlignmentValues)
            V = VerticalAlignment
        End Sub
        Public Sub SetWrapText(WrapText As Boolean)
            Wrap = WrapText
        End Sub
        Public Function Clone() As SLStyle
            Dim s As SLStyle = DirectCast(MemberwiseClone(), SLStyle)
            s.Font = Font.Copy : s.Fill = New SLFill With {.F = Fill.F.CloneNode(True)} : s.Border = New SLBorder With {.B = Border.B.CloneNode(True)}
            Return s
        End Function
        Friend Function MakeAlignment() As Alignment
            Dim a As New Alignment
            If H.HasValue Then a.Horizontal = H.Value
            If V.HasValue Then a.Vertical = V.Value
            If Wrap Then a.WrapText = True
            Return a
        End Function
        Friend Function Key() As String
            Return String.Join("|", Font.Make.OuterXml, Fill.F.OuterXml, Border.B.OuterXml, MakeAlignment.OuterXml, FormatCode)
        End Function
        Friend Shared Function Argb(c As System.Drawing.Color) As String
            Return c.ToArgb.ToString("X8")
        End Function
    End Class

    Public Class SLFont
        Public FontName As String = "Calibri"
        Public FontSize As Double = 11
        Public Bold As Boolean
        Friend Function Copy() As SLFont
            Return DirectCast(MemberwiseClone(), SLFont)
        End Function
        Friend Function Make() As Font
            Dim f As New Font
            If Bold Then f.Append(New Spreadsheet.Bold)
            f.Append(New Spreadsheet.FontSize With {.Val = FontSize}, New Spreadsheet.FontName With {.Val = FontName})
            Return f
        End Function
    End Class

    Public Class SLFill
        Friend F As New Fill(New PatternFill With {.PatternType = PatternValues.None})
        Public Sub SetPattern(PatternType As PatternValues, ForegroundColor As System.Drawing.Color, BackgroundColor As System.Drawing.Color)
            F = New Fill(New PatternFill(New Spreadsheet.ForegroundColor With {.Rgb = SLStyle.Argb(ForegroundColor)},
                                         New Spreadsheet.BackgroundColor With {.Rgb = SLStyle.Argb(BackgroundColor)}) With {.PatternType = PatternType})
        End Sub
    End Class

    Public Class SLBorder
        Friend B As New Border(New LeftBorder, New RightBorder, New TopBorder, New BottomBorder, New DiagonalBorder)
        Public Sub SetLeftBorder(BorderStyle As BorderStyleValues, BorderColor As System.Drawing.Color)
            B.LeftBorder = Side(New LeftBorder, BorderStyle, BorderColor)
        End Sub
        Public Sub SetRightBorder(BorderStyle As BorderStyleValues, BorderColor As System.Drawing.Color)
            B.RightBorder = Side(New RightBorder, BorderStyle, BorderColor)
        End Sub
        Public Sub SetTopBorder(BorderStyle As BorderStyleValues, BorderColor As System.Drawing.Color)
            B.TopBorder = Side(New TopBorder, BorderStyle, BorderColor)
        End Sub
        Public Sub SetBottomBorder(BorderStyle As BorderStyleValues, BorderColor As System.Drawing.Color)
            B.BottomBorder = Side(New BottomBorder, BorderStyle, BorderColor)
        End Sub
        Private Shared Function Side(Of T As BorderPropertiesType)(e As T, s As BorderStyleValues, c As System.Drawing.Color) As T
            e.Style = s
            e.Append(New Spreadsheet.Color With {.Rgb = SLStyle.Argb(c)})
            Return e
        End Function
    End Class

End Namespace

Namespace SpreadsheetLight.Drawing

    ' THE BYTES ARE DECODED AND STORED AS PNG WHATEVER TYPE IS DECLARED (THE PROGRAM PASSES BMP BYTES AS PNG)
    Public Class SLPicture
        Friend Data As Byte(), Cx As Long, Cy As Long, Top As Double, Left As Double
        Public Sub New(PictureByteData As Byte(), PictureType As ImagePartType)
            Using src As New MemoryStream(PictureByteData), img As System.Drawing.Image = System.Drawing.Image.FromStream(src), png As New MemoryStream
                img.Save(png, System.Drawing.Imaging.ImageFormat.Png)
                Data = png.ToArray : Cx = img.Width * 9525L : Cy = img.Height * 9525L
            End Using
        End Sub
        ' ZERO-BASED ROW AND COLUMN OF THE TOP LEFT CORNER; A FRACTION IS A PART OF THE ROW OR COLUMN
        Public Sub SetPosition(Top As Double, Left As Double)
            Me.Top = Top : Me.Left = Left
        End Sub
    End Class

End Namespace
