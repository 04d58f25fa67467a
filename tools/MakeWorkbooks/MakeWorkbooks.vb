Imports System.Globalization
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

''' <summary>
''' ONE SHEET IN MEMORY. CELLS ARE ADDRESSED BY TABLE INDEX (SHEET ROW = BASEROW + INDEX) AND
''' 0-BASED COLUMN, AS THE PROGRAM'S LOADERS SEE THEM.
''' </summary>
Class Sheet
    Public Name As String
    Public BaseRow As Integer = 1
    Public Cells As New SortedDictionary(Of Integer, SortedDictionary(Of Integer, Object))

    Sub New(n As String, Optional firstRow As Integer = 1)
        Name = n : BaseRow = firstRow
    End Sub

    ''' <summary>PUTS V AT SHEET ROW R (1-BASED) AND COLUMN C (0-BASED). NOTHING AND "" ARE SKIPPED.</summary>
    Sub PutAbs(r As Integer, c As Integer, v As Object)
        If v Is Nothing OrElse (TypeOf v Is String AndAlso CStr(v) = "") Then Exit Sub
        If Not Cells.ContainsKey(r) Then Cells(r) = New SortedDictionary(Of Integer, Object)
        Cells(r)(c) = v
    End Sub

    ''' <summary>PUTS VALUES FROM COLUMN C ON AT TABLE INDEX IDX.</summary>
    Sub Put(idx As Integer, c As Integer, ParamArray v() As Object)
        For k = 0 To v.Length - 1
            PutAbs(BaseRow + idx, c + k, v(k))
        Next
    End Sub

    ''' <summary>WRITES THE RANGE CELL "FIRSTCOL|LASTCOL|FIRSTROW|LASTROW" OF A TABLE OF NROWS ROWS.</summary>
    Sub Range(cellRef As String, lastCol As String, nRows As Integer)
        Dim c = 0
        For Each ch In cellRef.TakeWhile(Function(x) Char.IsLetter(x))
            c = c * 26 + AscW(ch) - 64
        Next
        PutAbs(CInt(cellRef.Substring(cellRef.IndexOfAny("0123456789".ToCharArray))), c - 1,
               "A|" & lastCol & "|" & BaseRow & "|" & (BaseRow + nRows - 1))
    End Sub
End Class

Module MakeWorkbooks

    Function ColName(c As Integer) As String
        ColName = ""
        c += 1
        Do While c > 0
            ColName = ChrW(65 + (c - 1) Mod 26) & ColName
            c = (c - 1) \ 26
        Loop
    End Function

    ''' <summary>
    ''' SAVES THE SHEETS AS A WORKBOOK WITH ITS OWN SHARED STRING TABLE: TEXT CELLS ARE SHARED
    ''' STRINGS, NUMBERS ARE PLAIN VALUES, EVERY CELL HAS ITS REFERENCE.
    ''' </summary>
    Sub Save(path As String, sheets As IEnumerable(Of Sheet))
        Dim ssIdx As New Dictionary(Of String, Integer)
        Dim sst As New SharedStringTable
        Using doc = SpreadsheetDocument.Create(path, SpreadsheetDocumentType.Workbook)
            Dim wb = doc.AddNewPart(Of WorkbookPart)("application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml", "rId1")
            wb.Workbook = New Workbook(New Sheets)
            Dim id As UInteger = 1
            For Each sh In sheets
                Dim sd As New SheetData
                For Each r In sh.Cells
                    Dim row As New Row With {.RowIndex = CUInt(r.Key)}
                    For Each c In r.Value
                        Dim cell As New Cell With {.CellReference = ColName(c.Key) & r.Key}
                        If TypeOf c.Value Is String Then
                            Dim s = CStr(c.Value)
                            If Not ssIdx.ContainsKey(s) Then
                                ssIdx(s) = ssIdx.Count
                                sst.AppendChild(New SharedStringItem(New Text(s) With {.Space = SpaceProcessingModeValues.Preserve}))
                            End If
                            cell.DataType = CellValues.SharedString
                            cell.CellValue = New CellValue(ssIdx(s).ToString)
                        Else
                            cell.CellValue = New CellValue(Convert.ToDouble(c.Value).ToString("R", CultureInfo.InvariantCulture))
                        End If
                        row.AppendChild(cell)
                    Next
                    sd.AppendChild(row)
                Next
                Dim ws = wb.AddNewPart(Of WorksheetPart)("rId" & id)
                ws.Worksheet = New Worksheet(sd)
                wb.Workbook.Sheets.AppendChild(New DocumentFormat.OpenXml.Spreadsheet.Sheet With {
                    .Name = sh.Name, .SheetId = id, .Id = wb.GetIdOfPart(ws)})
                id += 1UI
            Next
            sst.Count = CUInt(ssIdx.Count) : sst.UniqueCount = CUInt(ssIdx.Count)
            wb.AddNewPart(Of SharedStringTablePart)("rIdS").SharedStringTable = sst
            wb.Workbook.Save()
        End Using
        ' FIXED ENTRY DATES, SO THAT THE SAME DATA GIVES THE SAME FILE.
        Using z = IO.Compression.ZipFile.Open(path, IO.Compression.ZipArchiveMode.Update)
            For Each en In z.Entries
                en.LastWriteTime = New DateTimeOffset(2024, 1, 1, 0, 0, 0, TimeSpan.Zero)
            Next
        End Using
    End Sub

    Sub Main()
        Dim dir = IO.Path.GetFullPath(IO.Path.Combine(AppContext.BaseDirectory, "../../../../../src"))
        If Not IO.Directory.Exists(dir) Then dir = IO.Path.GetFullPath("../../src")
        ' ELLELIA FIRST: ITS PART CODES GO INTO SAB'S LISTGEN21.
        Dim acc = Ellelia.Build()
        Save(IO.Path.Combine(dir, "SAB.xlsx"), Sab.Build())
        Save(IO.Path.Combine(dir, "ellelia.xlsx"), acc)
        Console.WriteLine("written to " & dir)
    End Sub
End Module
