' STAND-IN FOR THE HOST PROGRAM WORD ("Word.Application", USED LATE-BOUND THROUGH CREATEOBJECT). IT TAKES THE CALLS
' THE PROGRAM MAKES AND KEEPS THE TYPED TEXT AND THE TABLES IN MEMORY; SHOWING, PRINTING AND QUITTING DO NOTHING.
Imports System.Runtime.InteropServices
Imports System.Text

Namespace Word

    <ProgId("Word.Application")>
    Public Class Application
        Public Visible, ScreenUpdating, PrintPreview As Boolean
        Public DisplayAlerts As Integer
        Public ReadOnly Version As String = "16.0"
        Public ReadOnly Options As New Options
        Public ReadOnly Documents As New Documents
        Public ReadOnly Selection As New Selection(Documents)

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        Public Sub Quit(Optional SaveChanges As Object = Nothing)
        End Sub
    End Class

    Public Class Options
        Public Overtype As Boolean
    End Class

    Public Class Documents
        Friend ReadOnly List As New List(Of Document)

        Public Function Add() As Document
            List.Add(New Document)
            Return List.Last
        End Function

        Default Public ReadOnly Property Item(Index As Integer) As Document
            Get
                Return List(Index - 1)
            End Get
        End Property
    End Class

    Public Class Document
        ' THE STORY IN ORDER: STRINGBUILDERS FOR TYPED TEXT AND THE TABLES ADDED BETWEEN THEM
        Friend ReadOnly Story As New List(Of Object)
        Private ReadOnly Section As New Section
        Public ReadOnly PageSetup As New PageSetup, Shapes As New Shapes, Styles As New Styles

        Public ReadOnly Property Sections(Index As Integer) As Section
            Get
                ' EVERY INDEX GIVES THE SAME SECTION; WORD KEEPS ONE PER SECTION BREAK.
                Return Section
            End Get
        End Property

        Public ReadOnly Property Content As Range
            Get
                ' BUILT AFRESH FROM THE STORY ON EACH CALL, SO CHANGES TO IT DO NOT REACH THE
                ' DOCUMENT.
                Return New Range With {.Text = String.Concat(Story)}
            End Get
        End Property

        Public Function Range(Optional Start As Integer = 0, Optional [End] As Integer = 0) As Range
            ' START AND END ARE IGNORED; THE EMPTY RANGE BELONGS TO NO DOCUMENT.
            Return New Range
        End Function

        Friend Sub Append(Text As String)
            If Not TypeOf Story.LastOrDefault Is StringBuilder Then Story.Add(New StringBuilder)
            CType(Story.Last, StringBuilder).Append(Text)
        End Sub

        Public Sub PrintOut(Optional Background As Object = Nothing, Optional Append As Object = Nothing, Optional Range As Object = Nothing, Optional Item As Object = Nothing, Optional Copies As Object = Nothing, Optional PageType As Object = Nothing, Optional PrintToFile As Object = Nothing, Optional ManualDuplexPrint As Object = Nothing)
        End Sub

        Public Sub Close(Optional SaveChanges As Object = Nothing)
        End Sub
    End Class

    ' SIZES IN POINTS: A4 WITH WORD'S DEFAULT MARGINS
    Public Class PageSetup
        Public PageWidth As Single = 595.3, PageHeight As Single = 841.9
        Public LeftMargin As Single = 72, RightMargin As Single = 72, TopMargin As Single = 72, BottomMargin As Single = 72
        Public HeaderDistance As Single = 35.4, FooterDistance As Single = 35.4
        Public DifferentFirstPageHeaderFooter, Orientation As Integer
    End Class

    Public Class Section
        Public ReadOnly Borders As New Borders
        Private ReadOnly HF() As HeaderFooter = {New HeaderFooter, New HeaderFooter, New HeaderFooter, New HeaderFooter, New HeaderFooter, New HeaderFooter}

        Public ReadOnly Property Headers(Index As Integer) As HeaderFooter
            Get
                Return HF(Index - 1)
            End Get
        End Property

        Public ReadOnly Property Footers(Index As Integer) As HeaderFooter
            Get
                Return HF(Index + 2)
            End Get
        End Property
    End Class

    Public Class Borders
        Public Enable, DistanceFrom, DistanceFromTop, DistanceFromLeft, DistanceFromBottom, DistanceFromRight, InsideLineStyle, OutsideLineStyle As Integer
        Private ReadOnly List As New Dictionary(Of Integer, Border)

        Default Public ReadOnly Property Item(Index As Integer) As Border
            Get
                If Not List.ContainsKey(Index) Then List(Index) = New Border
                Return List(Index)
            End Get
        End Property
    End Class

    Public Class Border
        Public LineStyle, LineWidth As Integer
    End Class

    Public Class HeaderFooter
        Public ReadOnly Range As New Range, Shapes As New Shapes, PageNumbers As New PageNumbers
    End Class

    Public Class PageNumbers
        Public Function Add(Optional PageNumberAlignment As Integer = 1, Optional FirstPage As Object = Nothing) As Object
            ' NO PAGE NUMBER FIELD IS ADDED TO THE HEADER OR FOOTER TEXT.
            Return Nothing
        End Function
    End Class

    Public Class Shapes
        Public Function AddPicture(FileName As String, Optional LinkToFile As Object = Nothing, Optional SaveWithDocument As Object = Nothing, Optional Left As Object = Nothing, Optional Top As Object = Nothing, Optional Width As Object = Nothing, Optional Height As Object = Nothing) As Object
            Return Nothing
        End Function
    End Class

    Public Class Range
        Public Text As String = ""
        Public ReadOnly Font As New Font, ParagraphFormat As New ParagraphFormat, Fields As New Fields

        Public Sub Collapse(Optional Direction As Integer = 1)
        End Sub

        Public Function Move(Optional Unit As Integer = 1, Optional Count As Integer = 1) As Integer
            Return 0
        End Function

        Public Sub InsertAfter(Text As String)
            Me.Text &= Text
        End Sub

        Public Sub [Select]()
        End Sub
    End Class

    Public Class Fields
        Public Function Add(Range As Range, Optional Type As Integer = -1) As Object
            Return Nothing
        End Function
    End Class

    Public Class Font
        Public Name As String = "Calibri"
        Public Size As Single = 11
        Public Bold, Italic As Boolean
    End Class

    Public Class ParagraphFormat
        Public Alignment, LineSpacingRule As Integer
        Public SpaceBefore, SpaceAfter As Single
        Public SpaceBeforeAuto, SpaceAfterAuto, KeepWithNext As Boolean
        Public ReadOnly TabStops As New TabStops

        ''' <summary>
        ''' SPACE1 AND CLOSEUP CHANGE NOTHING HERE, THOUGH IN WORD THEY SET SINGLE LINE SPACING AND
        ''' REMOVE THE SPACE BEFORE.
        ''' </summary>
        Public Sub Space1()
        End Sub

        Public Sub CloseUp()
        End Sub
    End Class

    Public Class TabStops
        Private ReadOnly List As New List(Of TabStop)

        Public Sub ClearAll()
            List.Clear()
        End Sub

        Public Function Add(Position As Single) As TabStop
            List.Add(New TabStop With {.Position = Position})
            Return List.Last
        End Function
    End Class

    Public Class TabStop
        Public Position As Single, Alignment As Integer
    End Class

    Public Class Styles
        Public Function Add(Name As String, Optional Type As Integer = 1) As Style
            Return New Style
        End Function
    End Class

    Public Class Style
        Public ReadOnly Table As New TableStyle
    End Class

    Public Class TableStyle
        Public Function Condition(ConditionCode As Integer) As ConditionalStyle
            ' A NEW CONDITIONAL STYLE ON EACH CALL, SO SETTINGS MADE ON IT ARE NOT KEPT WITH THE
            ' STYLE.
            Return New ConditionalStyle
        End Function
    End Class

    Public Class ConditionalStyle
        Public ReadOnly ParagraphFormat As New ParagraphFormat
    End Class

    ' THE SELECTION IS ALWAYS AT THE END OF THE LAST DOCUMENT ADDED, WHERE THE PROGRAM MOVES IT BEFORE TYPING.
    Public Class Selection
        Private ReadOnly Documents As Documents
        Public ReadOnly Font As New Font, ParagraphFormat As New ParagraphFormat, Tables As New Tables(Me)

        Friend Sub New(Documents As Documents)
            Me.Documents = Documents
        End Sub

        Friend ReadOnly Property Document As Document
            Get
                Return Documents.List.Last
            End Get
        End Property

        Public ReadOnly Property Rows As Rows
            Get
                ' THE ROWS OF THE LAST TABLE IN THE LAST DOCUMENT, WHATEVER WAS TYPED AFTER IT;
                ' WITH NO TABLE THERE, LAST THROWS.
                Return Document.Story.OfType(Of Table).Last.Rows
            End Get
        End Property

        Public Function EndOf(Optional Unit As Integer = 0, Optional Extend As Integer = 0) As Integer
            Return 0
        End Function

        Public Sub Collapse(Optional Direction As Integer = 1)
        End Sub

        Public Function [GoTo](Optional What As Integer = 1, Optional Which As Integer = 1) As Range
            Return New Range
        End Function

        Public Sub TypeText(Text As String)
            Document.Append(Text)
        End Sub

        Public Sub TypeParagraph()
            Document.Append(vbCr)
        End Sub

        Public Sub InsertBreak(Optional Type As Integer = 7)
            ' EVERY BREAK TYPE IS WRITTEN AS A PAGE BREAK; WORD GIVES SECTION, COLUMN OR LINE
            ' BREAKS FOR SOME OF THE OTHER TYPES.
            Document.Append(ChrW(12))
        End Sub

        ' 6 IS THE VERTICAL POSITION ON THE PAGE IN POINTS, COUNTED FROM THE LINES SINCE THE LAST PAGE BREAK.
        Public ReadOnly Property Information(Type As Integer) As Object
            Get
                If Type <> 6 Then Return Nothing
                Dim T = Document.Content.Text, P = Document.PageSetup
                Dim Lines = T.Substring(T.LastIndexOf(ChrW(12)) + 1).Count(Function(C) C = vbCr)
                ' ONLY CRS COUNT, SO WRAPPED LINES AND PARAGRAPH SPACING ARE MISSED AND EACH TABLE
                ' ROW COUNTS AS A LINE; TEN LINES AT 11 POINTS GIVE 72 + 132 = 204.
                Return P.TopMargin + (Lines * Font.Size * 1.2F) Mod (P.PageHeight - P.TopMargin - P.BottomMargin)
            End Get
        End Property
    End Class

    Public Class Tables
        Private ReadOnly Selection As Selection

        Friend Sub New(Selection As Selection)
            Me.Selection = Selection
        End Sub

        Public Function Add(Range As Range, NumRows As Integer, NumColumns As Integer) As Table
            Dim T As New Table(NumRows, NumColumns)
            Selection.Document.Story.Add(T)
            Return T
        End Function
    End Class

    Public Class Table
        Friend ReadOnly Cells As New List(Of List(Of Cell))
        Friend ReadOnly NumColumns As Integer
        Public ReadOnly Rows As Rows, Borders As New Borders
        Public LeftPadding, RightPadding, TopPadding, BottomPadding, Spacing, PreferredWidth As Single
        Public PreferredWidthType As Integer
        Public Style As Object

        Friend Sub New(NumRows As Integer, NumColumns As Integer)
            Me.NumColumns = NumColumns : Rows = New Rows(Me)
            For R = 1 To NumRows
                Rows.Add()
            Next
        End Sub

        Public Function Cell(Row As Integer, Column As Integer) As Cell
            Return Cells(Row - 1)(Column - 1)
        End Function

        Public ReadOnly Property Columns(Index As Integer) As Column
            Get
                ' A NEW COLUMN ON EACH CALL, SO A WIDTH SET ON IT IS NOT KEPT.
                Return New Column
            End Get
        End Property

        ' CELLS SEPARATED BY TABS, ROWS ENDED BY CR, AS THE DOCUMENT'S TEXT SHOWS THE TABLE
        Public Overrides Function ToString() As String
            Return String.Concat(Cells.Select(Function(R) String.Join(vbTab, R.Select(Function(C) C.Range.Text)) & vbCr))
        End Function
    End Class

    Public Class Column
        Public Width As Single
    End Class

    Public Class Rows
        Private ReadOnly Table As Table
        Private ReadOnly List As New List(Of Row)
        Public AllowBreakAcrossPages, HeadingFormat As Boolean
        Public Alignment As Integer

        Friend Sub New(Table As Table)
            Me.Table = Table
        End Sub

        Default Public ReadOnly Property Item(Index As Integer) As Row
            Get
                Return List(Index - 1)
            End Get
        End Property

        Public Function Add() As Row
            Table.Cells.Add(Enumerable.Range(1, Table.NumColumns).Select(Function(I) New Cell(Table)).ToList())
            List.Add(New Row)
            Return List.Last
        End Function
    End Class

    Public Class Row
        Public HeadingFormat As Boolean
        Public Alignment As Integer
        Public ReadOnly Shading As New Shading
    End Class

    Public Class Shading
        Public BackgroundPatternColor As Integer
    End Class

    Public Class Cell
        Private ReadOnly Table As Table
        Public ReadOnly Range As New Range
        Public BottomPadding As Single

        Friend Sub New(Table As Table)
            Me.Table = Table
        End Sub

        ' THE CELLS UP TO MERGETO BECOME THIS ONE, WHICH KEEPS THEIR NON-EMPTY TEXTS ONE PER PARAGRAPH.
        Public Sub Merge(MergeTo As Cell)
            ' ONLY CELLS OF THIS CELL'S OWN ROW CAN BE MERGED; A MERGETO IN ANOTHER ROW THROWS
            ' HERE, WHERE WORD MERGES A BLOCK ACROSS ROWS.
            Dim Row = Table.Cells.First(Function(R) R.Contains(Me))
            Dim First = Row.IndexOf(Me), Count = Row.IndexOf(MergeTo) - First + 1
            Range.Text = String.Join(vbCr, Row.GetRange(First, Count).Select(Function(C) C.Range.Text).Where(Function(T) T <> ""))
            Row.RemoveRange(First + 1, Count - 1)
        End Sub

        Public Sub [Select]()
        End Sub
    End Class

End Namespace
