' STAND-IN FOR THE HOST PROGRAM EXCEL ("Excel.Application", USED LATE-BOUND THROUGH CREATEOBJECT). IT TAKES THE CALLS
' THE PROGRAM MAKES AND KEEPS THE CELL VALUES AND FORMULAS IN MEMORY; SHOWING AND QUITTING DO NOTHING.
Imports System.Runtime.InteropServices

Namespace Excel

    <ProgId("Excel.Application")>
    Public Class Application
        Public Visible, DisplayAlerts, ScreenUpdating As Boolean
        Public ReadOnly Version As String = "16.0"
        Public ReadOnly Workbooks As New Workbooks, LanguageSettings As New LanguageSettings

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        Public Sub Quit()
        End Sub
    End Class

    ' THE STAND-IN'S USER INTERFACE IS ITALIAN, THE EXCEL LANGUAGE GARREREL'S SETTINGS ASSUME.
    Public Class LanguageSettings
        Public ReadOnly Property LanguageId(Id As Integer) As Integer
            Get
                Return 1040
            End Get
        End Property
    End Class

    Public Class Workbooks
        Private ReadOnly List As New List(Of Workbook)

        Public Function Add() As Workbook
            List.Add(New Workbook)
            Return List.Last
        End Function

        Default Public ReadOnly Property Item(Index As Integer) As Workbook
            Get
                Return List(Index - 1)
            End Get
        End Property
    End Class

    Public Class Workbook
        Private ReadOnly List As New List(Of Worksheet) From {New Worksheet}

        Public ReadOnly Property Sheets(Index As Integer) As Worksheet
            Get
                Return List(Index - 1)
            End Get
        End Property
    End Class

    Public Class Worksheet
        Private ReadOnly CellList As New Dictionary(Of String, Range), ColumnList As New Dictionary(Of Integer, Column), RowList As New Dictionary(Of Integer, Row)
        Public ReadOnly Shapes As New Shapes

        Public ReadOnly Property Cells(RowIndex As Integer, ColumnIndex As Integer) As Range
            Get
                Dim Key = RowIndex & "," & ColumnIndex
                If Not CellList.ContainsKey(Key) Then CellList(Key) = New Range
                Return CellList(Key)
            End Get
        End Property

        ' A RANGE OF SEVERAL CELLS KEEPS ITS VALUE IN ITS TOP LEFT CELL.
        Public ReadOnly Property Range(Cell1 As Range, Cell2 As Range) As Range
            Get
                ' UNLIKE EXCEL, SETTING A VALUE HERE FILLS ONLY THE TOP LEFT CELL, AND READING
                ' GIVES THAT ONE VALUE INSTEAD OF AN ARRAY OF ALL THE CELLS.
                Return New Range(Cell1)
            End Get
        End Property

        Public ReadOnly Property Columns(Index As Integer) As Column
            Get
                If Not ColumnList.ContainsKey(Index) Then ColumnList(Index) = New Column
                Return ColumnList(Index)
            End Get
        End Property

        Public ReadOnly Property Rows(Index As Integer) As Row
            Get
                If Not RowList.ContainsKey(Index) Then RowList(Index) = New Row
                Return RowList(Index)
            End Get
        End Property
    End Class

    Public Class Column
        Public ColumnWidth As Double = 8.43
    End Class

    Public Class Row
        Public RowHeight As Double = 15
    End Class

    Public Class Shapes
        Public Function AddPicture(Filename As String, LinkToFile As Object, SaveWithDocument As Object, Left As Single, Top As Single, Width As Single, Height As Single) As Object
            ' NO PICTURE IS KEPT AND NOTHING IS RETURNED, WHERE EXCEL GIVES THE NEW SHAPE.
            Return Nothing
        End Function
    End Class

    Public Class Range
        Private ReadOnly TopLeft As Range
        Private Data As Object
        Public NumberFormat As Object = "General"
        Public HorizontalAlignment, VerticalAlignment As Integer
        Public WrapText As Boolean
        Public ReadOnly Font As New Font, Borders As New Borders, Interior As New Interior

        Friend Sub New(Optional TopLeft As Range = Nothing)
            Me.TopLeft = If(TopLeft, Me)
        End Sub

        ' A FORMULA IS KEPT AS IT IS WRITTEN.
        Public Property Value As Object
            Get
                Return TopLeft.Data
            End Get
            Set(Value As Object)
                TopLeft.Data = Value
            End Set
        End Property

        Public Property FormulaLocal As Object
            Get
                Return Value
            End Get
            Set(Formula As Object)
                Value = Formula
            End Set
        End Property

        Public Sub Clear()
            ' FONT, BORDERS, FILL, ALIGNMENT AND WRAPPING STAY AS THEY WERE, THOUGH EXCEL'S CLEAR
            ' RESETS THE FORMATS AS WELL.
            Value = Nothing : NumberFormat = "General"
        End Sub

        ''' <summary>
        ''' THE CELLS ARE NOT MERGED HERE.
        ''' </summary>
        Public Sub Merge()
        End Sub
    End Class

    Public Class Font
        Public Bold As Boolean
    End Class

    Public Class Borders
        Public Weight As Integer
    End Class

    Public Class Interior
        Public Color As Integer
    End Class

End Namespace
