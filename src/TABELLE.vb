' Loads the program's data from an Excel workbook over a Jet OLE DB connection. XLSOpenFile must
' run first, because it creates the shared connection, command and dataset that XLS_CreateTable
' uses to turn a sheet, or one column of it, into a DataTable. CreateLangFile loads the current
' language's text column. FrameParm points a cursor at a text group listed in TXTINDEX, and each
' FramLin call then returns the group's next line. Field readers go through the module's XLS_tb
' and RowPos, which callers set first.
Option Compare Text
Option Explicit On

Imports System
Imports System.IO
Imports System.Data
Imports System.Data.OleDb
Imports System.Math
Imports VB = Microsoft.VisualBasic

Module TABELLE


    Private Fld(36) As String

    Private SpeedIdx As Short
    Private FanTyp As Short
    Private SizeIdx As Short
    Private CoilIdx As Short
    Private CoilTypeIdx As Short

    Private SerIdx As Short
    ''' <summary>
    ''' Every loaded table is also added to XLS_DataSet by name, and adding a second table under a
    ''' name already present throws.
    ''' </summary>
    Public XLS_Connection As OleDbConnection
    Public XLS_Command As OleDbCommand
    Public XLS_DataSet As DataSet
    Public XLS_connstring As String
    Private TEXTSINDEX As DataTable
    ''' <summary>
    ''' TEXTS and TEXTS_ALT are two columns of the same TEXTS sheet, so their rows match by index.
    ''' </summary>
    Private TEXTS As DataTable
    Private TEXTS_ALT As DataTable
    Private XLS_tb As DataTable
    Private RowPos As Short
    Private TmpStr As String
    Private Coil As Short
    Private Coil1 As Short
    Private Coil2 As Short
    Private Coil3 As Short
    Private Coil4 As Short

    Private Sizes As Short

    Private TakeData As Boolean
    Dim ExecIdx As Short
    Dim modelIdx As Short
    Dim CodAcc As Short


    Dim UserIdx As Short


    Private J As Short
    Private k As Short
    Private i As Short
    Private v As Single
    Private FLDShift As Short


    Private Function StringFromField(ByVal FieldIndex As Short) As String

        Dim tmp As String
        Dim dr As DataRow


        tmp = ""
        dr = XLS_tb.Rows(RowPos)
        If Not dr.IsNull(FieldIndex) Then tmp = dr(FieldIndex)

        Return tmp

    End Function

    ''' <summary>
    ''' Fills three parallel arrays from EXCEL_NAMES, one entry per row, and sets XCEL_LANG_NUM to
    ''' the row naming the configured Excel language. The match ignores case under Option Compare
    ''' Text, and with no match the index keeps its earlier value. An empty sheet gives a bound of
    ''' -1 and zero-length arrays.
    ''' </summary>
    Public Sub ReadExcelLanguages()

        Dim nL As Integer
        XLS_tb = XLS_CreateTable("EXCEL_NAMES")

        nL = XLS_tb.Rows.Count - 1


        ReDim XCEL_LANGS(nL)
        ReDim XCEL_LocalRound(nL)
        ReDim XCEL_LocalSum(nL)
        For RowPos = 0 To CShort(nL)


            XCEL_LANGS(RowPos) = StringFromField(0)
            If XCEL_LANGS(RowPos) = My_Settings_ExcelLanguage() Then XCEL_LANG_NUM = RowPos
            XCEL_LocalRound(RowPos) = StringFromField(1)
            XCEL_LocalSum(RowPos) = StringFromField(2)

        Next

    End Sub
    ''' <summary>
    ''' A missing file sets error code 51 and returns with no connection. A failure while opening
    ''' sets the same code and calls ExitProgImmediate. The message is skipped only when running as
    ''' a DLL under one user profile.
    ''' </summary>
    Public Sub XLSOpenFile()


        Dim MDBNam As String
        Dim exc As Exception

        MDBNam = "ELLELIA"


        If ModulePath = "" Then
            MDBNam = MDBNam & ".dat"
        Else
            ' "C:\App" and "C:\App\" both give "C:\App\ELLELIA.dat".
            If Mid(ModulePath, Len(ModulePath), 1) = "\" Then
                MDBNam = ModulePath & MDBNam & ".dat"
            Else
                MDBNam = ModulePath & "\" & MDBNam & ".dat"
            End If
        End If

        Database_is_found = True
        If Dir(MDBNam) = "" Then

            Database_is_found = False
            ERROR_MESSAGE = "File <" & MDBNam & "> NOT FOUND"
            FANCOIL_SELECTION_ERROR_CODE = 51
            If Not (ISDLL And IsUser("QUAVEVEL")) Then
                DoMsgBox(ERROR_MESSAGE, 30000)
            End If
            Exit Sub

        End If

        ' HDR=YES takes column names from the first row, and IMEX=1 reads mixed-type columns as
        ' text.
        XLS_connstring = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & MDBNam & ";Extended Properties=""Excel 8.0;HDR=YES;IMEX=1"""
        Try

            XLS_Command = New OleDbCommand
            XLS_Connection = New OleDbConnection

            XLS_Connection.ConnectionString = XLS_connstring

            XLS_Connection.Open()
            XLS_DataSet = New DataSet

            TEXTSINDEX = XLS_CreateTable("TXTINDEX")
            RowPos = 0

        Catch exc
            Database_is_found = False
            ERROR_MESSAGE = exc.Message & Chr(13) & exc.Source
            FANCOIL_SELECTION_ERROR_CODE = 51
            If Not (ISDLL And IsUser("QUAVEVEL")) Then
                MessageBox.Show(ERROR_MESSAGE)
            End If
            ExitProgImmediate()


        End Try
    End Sub

    ''' <summary>
    ''' Tries the load up to four times. If every attempt fails, the last exception text becomes
    ''' ERROR_MESSAGE with code 51, and the alternative column is not loaded.
    ''' </summary>
    Public Sub CreateLangFile()

        Dim iL As Short
        Dim myerr As Boolean
        Dim _ErrorMessage As String
        Dim e As Exception

        Try
            ' The name must be free before the reload adds TEXTS again; errors here are ignored.
            Dispose_table("TEXTS")
        Catch e
        End Try


        _ErrorMessage = ""

        For iL = 1 To 4

            Try
                myerr = False
                _ErrorMessage = ""
                TEXTS = XLS_CreateTable("TEXTS", "F" & Actual_Texts_Field)
                RowPos = 0
            Catch e
                myerr = True
                _ErrorMessage = e.ToString
            End Try

            If Not myerr Then Exit For


        Next


        If myerr Then
            ERROR_MESSAGE = _ErrorMessage
            FANCOIL_SELECTION_ERROR_CODE = 51
            Exit Sub
        End If


        If ALT_Texts_Field > 0 Then
            Try
                Dispose_table("TEXTS2")
            Catch e
            End Try
            ' Stored as TEXTS2 so it does not clash with TEXTS in the dataset.
            TEXTS_ALT = XLS_CreateTable("TEXTS", "F" & ALT_Texts_Field, "TEXTS2")
            RowPos = 0
        End If


    End Sub

    ''' <summary>
    ''' Selects all columns, or only FieldNam, from sheet SourceName into a new table named
    ''' TableName, or SourceName when that is blank. For example, ("TEXTS", "F3", "TEXTS2") reads
    ''' column F3 into table TEXTS2.
    ''' </summary>
    Public Function XLS_CreateTable(ByVal SourceName As String, Optional ByVal FieldNam As String = "", Optional ByVal TableName As String = "") As DataTable
        If TableName = "" Then TableName = SourceName


        If FieldNam = "" Then
            XLS_Command.CommandText = "Select * from [" & SourceName & "]"
        Else
            XLS_Command.CommandText = "Select [" & FieldNam & "] from [" & SourceName & "]"
        End If

        XLS_Command.Connection = XLS_Connection

        Using reader As OleDbDataReader = XLS_Command.ExecuteReader()


            Dim dt As New DataTable
            dt.Load(reader)
            dt.TableName = TableName
            XLS_DataSet.Tables.Add(dt)

            XLS_CreateTable = dt


        End Using
    End Function


    Public Sub OpenFrames()
        Dim Lin As String
        Dim ActX As Short
        Dim J As Short

        IsLangItalian = False

        Select Case Actual_Texts_Field
            Case 2
                IsLangItalian = True
            Case 20
                IsLangItalian = True
            Case 12
                IsLangItalian = True
        End Select

        ' Index 0 picks the default price factor and currency. The profile checks below may change
        ' it, and the last match wins.
        ActX = 0


        If IsUser("GARREREL") AndAlso Actual_Texts_Field = 4 Then ActX = 5
        If IsUser("JALRAREL") AndAlso Actual_Texts_Field = 12 Then ActX = 3
        If IsUser("JALRAREL") AndAlso Actual_Texts_Field = 13 Then ActX = 4
        If IsUser("JALRAREL") AndAlso Actual_Texts_Field = 14 Then ActX = 7

        If IsUser("FAIR") Then ActX = 1

        FattPrezzo = PriceFactorVals(ActX)

        Valuta = CurrencyNames(ActX)


        Call FrameParm(37)
        ' è la riga in cui indico da dove devo
        'leggere il nome dell'eseguito Piccolo

        For ActX = 1 To 6
            Lin = FramLin
            J = InStr(Lin, "=") + 1


            ' With no "=" InStr gives 0, so J is forced to 6 and the line is kept from its sixth
            ' character on, e.g. "Name Small" gives "Small".
            If J <= 1 Then J = 6
            ExecNam(ActX) = RTrim(Mid$(Lin, J))

        Next

        ' Group 1 layout: a skipped line, four ExecNamSK names, another skipped line, then two
        ' ExecNamSK_ECM names.
        Call FrameParm(1)
        Lin = FramLin 'salta una riga

        For ActX = 1 To 4
            ExecNamSK(ActX) = FramLin


        Next
        Lin = FramLin 'salta una riga
        For ActX = 1 To 2
            ExecNamSK_ECM(ActX) = FramLin


        Next




    End Sub


    ''' <summary>
    ''' Column 2 of TXTINDEX holds a one-based line number. A value of 10 sets TextsActualPos to 9,
    ''' and 25 in the next row sets StartOfNextTextGrup to 23. Unless Break_On_All_Errors is set,
    ''' errors such as a missing next row are passed over.
    ''' </summary>
    Public Sub FrameParm(ByRef FramCode As Short)
        Dim tmp As Short
        Dim dr As DataRow
        ActualFramNum = FramCode
        If Break_On_All_Errors = False Then 'DISPONIBILE NEL DEBUG STANDARD
            On Error Resume Next
        End If


        dr = TEXTSINDEX.Rows(FramCode)
        If Not dr.IsNull(2) Then
            tmp = dr(2) - 1
        End If

        TextsActualPos = tmp

        dr = TEXTSINDEX.Rows(FramCode + 1)

        If Not dr.IsNull(2) Then StartOfNextTextGrup = dr(2) - 2


    End Sub


    ''' <summary>
    ''' A null cell falls back to the same row of TEXTS_ALT when an alternative column is set, and
    ''' otherwise gives "". Past the last row it returns "eof" without moving the cursor.
    ''' </summary>
    Public Function FramLin() As String
        Dim tmp As String
        Dim dc As Short
        Dim dr As DataRow


        dc = 0

        If TextsActualPos > TEXTS.Rows.Count - 1 Then
            tmp = "eof"
        Else


            dr = TEXTS.Rows(TextsActualPos)
            If dr.IsNull(dc) Then
                tmp = ""
                If ALT_Texts_Field > 0 Then
                    dr = TEXTS_ALT.Rows(TextsActualPos)
                    If dr.IsNull(dc) Then
                        tmp = ""
                    Else
                        tmp = dr(dc)
                    End If
                End If
            Else
                tmp = dr(dc)
            End If
            TextsActualPos = TextsActualPos + 1
        End If

        Return tmp

    End Function


    ''' <summary>
    ''' One user profile gets the special speed when Is_Melremex_Special_Speed is true. The
    ''' parameters hide the module fields of the same names.
    ''' </summary>
    Public Function CCN_STD_SPEED(ByVal SpeedIdx As Short, ByVal mdIdx As Short, ByVal CoilType As Short) As Short

        Dim CoilIdx As Short
        CoilIdx = GiveXLS_COIL_IDX(6, 2, CoilType)

        CCN_STD_SPEED = CCN_standard_speed(SpeedIdx, mdIdx, CoilIdx)
        If IsUser("MELREMEX") Then
            If Is_Melremex_Special_Speed() Then

                CCN_STD_SPEED = CCN_special_speed(SpeedIdx, mdIdx, CoilIdx)
            End If
        End If

    End Function
End Module
