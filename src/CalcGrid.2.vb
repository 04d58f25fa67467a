' Builds the header, logo and footer of an Excel report and sets up the on-screen results grid:
' its column widths, styling and row colours. A per-user logo is picked from the embedded
' resources, written to disk, shrunk, and inserted into the worksheet as a PNG. Text goes into the
' sheet through the shared TXT field and the running XlsRow counter, which
' Excel_DOCX_Logo_Parameters must set before any lines are printed. COLUMN_WIDS fills Col_Wid with
' relative weights that FORMAT_GRID then turns into pixel widths, so COLUMN_WIDS must run first.
' With Option Compare Text, the = and <> string tests here ignore case, but String.Contains does
' not.
Option Compare Text
Imports System.IO
Imports SpreadsheetLight
Imports DocumentFormat.OpenXml.Packaging
Imports System.Data.OleDb
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports SpreadsheetLight.Drawing
Imports SpreadsheetLight.SLDocument
Imports DocumentFormat.OpenXml
Imports System.Reflection
Imports System.Windows.Forms.DataVisualization
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Linq

Partial Class CalcGrid
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared text buffer: callers set TXT and then call a print routine. An empty TXT still uses
    ''' up a row but writes nothing.
    ''' </summary>
    Private TXT As String

    ''' <summary>
    ''' For one user, three text lines are written in columns 10 to 18. XlsRow is set to 1 and each
    ''' print adds 1 first, so they land on rows 2, 3 and 4. Excel_DOCX_Logo_Parameters then resets
    ''' XlsRow, so these lines don't move where the data begins.
    ''' </summary>
    Private Sub XLSX_InsertLogo()

        If IsUser("CARRIER") Then               'no logo...
            XlsRow = 1
            TXT = "Date: " & Date.Today.ToShortDateString
            XLSX_PrintLine0(10, 18)
            TXT = "Software " & ProgramVersionEUROVENT
            XLSX_PrintLine0(10, 18)
            TXT = EUROVENT_CERTIFIED
            XLSX_PrintLine0(10, 18)
        End If

        Dim File_Path As String = ""
        Dim Scale_Factor As Single = 1.0F
        Excel_DOCX_Logo_Parameters(File_Path, Scale_Factor)
        ' An empty path means the user has no logo, or the resource could not be extracted, so
        ' nothing is inserted.
        If File_Path = "" Then Exit Sub
        ' A path that still has the resource prefix was never written to disk, so the
        ' disk-existence check is skipped for it.
        If File_Path.Contains("PELNEDOR.") Then
            'OK
        Else
            ' Dir returns an empty string when no file matches the path.
            If Dir(File_Path) = "" Then  'se non è stato creato quando scarico la bitmap dal file delle Resource
                MsgBox("MISSING file for LOGO")
                Exit Sub
            End If
        End If

        ' The real shrink divisor is the factor divided by 1.4. For example, a factor of 5 gives
        ' about 3.571, so a 700×350 image becomes 196×98 pixels.
        Scale_Factor /= 1.4
        Dim original As Bitmap = New Bitmap(File_Path)
        Dim My_Bitmap0 As Bitmap = New Bitmap(CInt(original.Width / Scale_Factor), CInt(original.Height / Scale_Factor))
        Dim g As Graphics = Graphics.FromImage(DirectCast(My_Bitmap0, Image))
        ' The target rectangle is one pixel wider and taller than the bitmap, so the scaled image
        ' reaches the right and bottom edges.
        g.DrawImage(DirectCast(original, Image), 0, 0, My_Bitmap0.Width + 1, My_Bitmap0.Height + 1)
        g.Dispose()
        original.Dispose()
        Dim SL_Pict As SLPicture

        Dim XBuffer As Byte()
        ' The image is encoded as PNG in memory. MemoryStream.ToArray still returns the bytes
        ' after Close, so the buffer is read after closing.
        Using mstream As New MemoryStream()
            My_Bitmap0.Save(mstream, System.Drawing.Imaging.ImageFormat.Png)
            mstream.Close()
            XBuffer = mstream.ToArray()
        End Using

        My_Bitmap0.Dispose()
        ' The picture takes the byte array, not a file, so the temporary bitmap can be disposed
        ' before this line.
        SL_Pict = New SLPicture(XBuffer, ImagePartType.Png)

        SL_Pict.SetPosition(1, 1)

        XLSX_Document.InsertPicture(SL_Pict)

    End Sub

    ''' <summary>
    ''' XlsRow is advanced before the empty-text check, so every call uses exactly one row. The text
    ''' goes into the first cell of a merged range from Col to col_end, which defaults to columns 2
    ''' to 16.
    ''' </summary>
    Private Sub XLSX_PrintLine0(Optional Col As Integer = 2, Optional col_end As Integer = 16)
        XlsRow += 1
        If TXT = "" Then Exit Sub
        XLSX_Document.MergeWorksheetCells(XlsRow, Col, XlsRow, col_end)
        XLSX_Document.SetCellValue(XlsRow, Col, TXT)
        ' The two Lucida Console styles are created once, on first use, and reused after that.
        ' XSL_Bold picks which one the cell gets.
        If OPT_DATS_STYLE Is Nothing Then
            OPT_DATS_STYLE = XLSX_Document.CreateStyle
            OPT_DATS_STYLE.SetFont("Lucida Console", 12)

            OPT_DATS_STYLE_BOLD = XLSX_Document.CreateStyle
            OPT_DATS_STYLE_BOLD.SetFont("Lucida Console", 12)
            OPT_DATS_STYLE_BOLD.Font.Bold = True
        End If
        If XSL_Bold Then
            XLSX_Document.SetCellStyle(XlsRow, Col, OPT_DATS_STYLE_BOLD)
        Else
            XLSX_Document.SetCellStyle(XlsRow, Col, OPT_DATS_STYLE)
        End If
    End Sub

    Private Sub XLSX_FOOT_NOTE()
        XlsRow += 1
        TXT = EUROVENT_CERTIFIED & " - Software " & ProgramVersionEUROVENT
        PrintOneLin0()
        TXT = Certif_Message_EUROVENT
        PrintOneLin0()
        TXT = "http://" & Certif_Link_EUROVENT
        PrintOneLin0()
    End Sub


    ''' <summary>
    ''' File_Path comes in as a manifest resource name and goes out as the path of the extracted
    ''' file. If the resource is not found, it goes out as an empty string. Every logo is re-encoded
    ''' as JPEG into the same LOGO.jpg in the user's application-data folder, so each call
    ''' overwrites the last one.
    ''' </summary>
    Private Sub Save_Bitmap(ByRef File_Path As String)

        Dim stream As Stream
        stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(File_Path)
        If stream Is Nothing Then
            File_Path = ""
            Exit Sub
        End If


        Dim ven As Bitmap = New Bitmap(stream)
        File_Path = Path.Combine(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData, "LOGO.jpg")

        ven.Save(File_Path, System.Drawing.Imaging.ImageFormat.Jpeg)
        ven.Dispose()
        stream.Dispose()

    End Sub

    ''' <summary>
    ''' Data starts at XlsFirstRow: row 4 plus extra rows for each customer logo. For example,
    ''' SYTANIX gives 4 + 6 = 10. A customer not listed keeps an empty path, gets no logo, and data
    ''' starts at row 4.
    ''' </summary>
    Private Sub Excel_DOCX_Logo_Parameters(ByRef File_Path As String, ByRef Scale_Factor As Single)

        ' Defaults for a user not listed: no logo path and data from row 4. Each branch below
        ' replaces the path, sets the scale divisor used by XLSX_InsertLogo, and adds header rows
        ' to fit the logo's height.
        File_Path = ""
        XlsFirstRow = 4
        If IsUser("ZENVORO") Then
            File_Path = "PELNEDOR.logo_medio.jpg"
            ' When OutType is 9 nothing is extracted, and File_Path keeps the resource name with
            ' its PELNEDOR. prefix.
            If OutType <> 9 Then
                ' Save_Bitmap replaces the resource name with the path on disk, or with an empty
                ' string if the resource is missing.
                Save_Bitmap(File_Path)
            End If
            Scale_Factor = 5.0F

            XlsFirstRow += 4
        ElseIf IsUser("QUAVEVEL") Then
            File_Path = "PELNEDOR.logo.bmp"
            If OutType <> 9 Then
                Save_Bitmap(File_Path)
            End If
            Scale_Factor = 4.0F

            XlsFirstRow += 2
        ElseIf IsUser("MILAZO") Then
            File_Path = "PELNEDOR.HO_Logo_4c_rot.jpg"
            If OutType <> 9 Then
                Save_Bitmap(File_Path)
            End If
            Scale_Factor = 2.0F

            XlsFirstRow += 2
        ElseIf IsUser("WELNOTIA") Then
            File_Path = "PELNEDOR.Logo_Welnotia_nr_4.jpg"
            If OutType <> 9 Then
                Save_Bitmap(File_Path)
            End If
            Scale_Factor = 4.0F

            XlsFirstRow += 2
        ElseIf IsUser("SYTANIX") Then
            File_Path = "PELNEDOR.MARCHIO_SYTANIX.jpg"
            If OutType <> 9 Then
                Save_Bitmap(File_Path)
            End If
            Scale_Factor = 12.5F

            XlsFirstRow += 6
        ElseIf IsUser("MTA") Then           'OEM
            File_Path = "PELNEDOR.MTA_logo.jpg"
            If OutType <> 9 Then
                Save_Bitmap(File_Path)
            End If
            Scale_Factor = 10.0F

            XlsFirstRow += 2
        ElseIf IsUser("ZENROBEX") Then
            File_Path = "PELNEDOR.Logo_Zenrobex.jpg"
            If OutType <> 9 Then
                Save_Bitmap(File_Path)
            End If
            Scale_Factor = 4.0F
            XlsFirstRow += 2
        ElseIf IsUser("RENSALIO") Then
            File_Path = "PELNEDOR.Logo Rensalio Yatay.jpg"
            If OutType <> 9 Then
                Save_Bitmap(File_Path)
            End If
            Scale_Factor = 4.0F
            XlsFirstRow += 3
        ElseIf IsUser("CARRIER") Then
            File_Path = "PELNEDOR.Carrier_Standard_CMYK.jpg"
            If OutType <> 9 Then
                Save_Bitmap(File_Path)
            End If
            Scale_Factor = 6.0F
            XlsFirstRow += 3
        ElseIf IsUser("CYBETEC") Then
            File_Path = "PELNEDOR.Logo_CYBETEC.jpg"
            If OutType <> 9 Then
                Save_Bitmap(File_Path)
            End If
            Scale_Factor = 5.0F
            XlsFirstRow += 2
        ElseIf IsUser("GARREREL") Then
            File_Path = "PELNEDOR.LOGO_CATALOGO.JPG"
            If OutType <> 9 Then
                Save_Bitmap(File_Path)
            End If
            Scale_Factor = 4.0F
            XlsFirstRow += 2
        ElseIf IsUser("SYROTOR") Then
            File_Path = "PELNEDOR.Syrotor.jpg"
            If OutType <> 9 Then
                Save_Bitmap(File_Path)
            End If
            Scale_Factor = 4.0F
            XlsFirstRow += 2
        ElseIf IsUser("MELREMEX") Then
            File_Path = "PELNEDOR.LOGO_MELREMEX.jpg"
            If OutType <> 9 Then
                Save_Bitmap(File_Path)
            End If
            Scale_Factor = 4.0F
            XlsFirstRow += 2
        ElseIf IsUser("GARRINIX") Then
            File_Path = "PELNEDOR.Logo_Obrevel.jpg"
            If OutType <> 9 Then
                Save_Bitmap(File_Path)
            End If
            Scale_Factor = 3.0F
            XlsFirstRow += 2
        ElseIf IsUser("JALRAREL") Then
            ' When the secondary user value matches (ignoring case), a different logo resource is
            ' used. The scale and extra rows stay the same.
            If PROG_USER2 = "DRAVIRIA" Then
                File_Path = "PELNEDOR.logo DRAVIRIA.jpg"
            Else
                File_Path = "PELNEDOR.MarchioJALRAREL-1.jpg"
            End If
            If OutType <> 9 Then
                Save_Bitmap(File_Path)
            End If
            Scale_Factor = 9.090909F
            XlsFirstRow += 4
        ElseIf IsUser("DRAVIRIA") Then
            File_Path = "PELNEDOR.logo DRAVIRIA.jpg"
            If OutType <> 9 Then
                Save_Bitmap(File_Path)
            End If
            Scale_Factor = 9.090909F
            XlsFirstRow += 4

        End If
        ' One is taken off because every print routine adds to XlsRow before writing. With no
        ' logo, XlsFirstRow is 4, XlsRow becomes 3, and the first printed line goes to row 4.
        XlsRow = XlsFirstRow - 1
    End Sub

    Private Sub PDF_RESET_ORIENTATION()
    End Sub

    ''' <summary>
    ''' QualiFun values 1 to 6 choose a pair of text colours. Values 1 and 2 set only the first
    ''' colour. Any other value leaves both colours as the default empty Color, so the rows keep
    ''' their inherited colour.
    ''' </summary>
    Private Sub SetColorsByFunction()
        Dim Colore_1 As Color = Color.Blue
        Dim Colore_2 As Color = Color.Red
        Dim Colore1 As Color
        Dim Colore2 As Color
        If inp(ActualPos).QualiFun = 1 Then
            Colore1 = Color.Red
        End If
        If inp(ActualPos).QualiFun = 2 Then
            Colore1 = Colore_1
        End If
        If inp(ActualPos).QualiFun = 3 Then
            Colore1 = Colore_1
            Colore2 = Color.Red
        End If
        If inp(ActualPos).QualiFun = 4 Then
            Colore1 = Colore_2
            Colore2 = Color.Blue
        End If
        If inp(ActualPos).QualiFun = 5 Then
            Colore1 = Colore_1
            Colore2 = Color.Red
        End If
        If inp(ActualPos).QualiFun = 6 Then
            Colore1 = Colore_2
            Colore2 = Color.Blue
        End If
        ' Paired mode moves i forward inside the loop as well as at Next, so rows are coloured two
        ' at a time. With NumOfRows = 5, rows 0 and 1 are done, then rows 2 and 3, then only row
        ' 4, because the i < NumOfRows guard stops it from touching row 5.
        If ByCouples Then
            For i = 1 To NumOfRows  'colora le righe accoppiate
                grd.Rows(i - 1).DefaultCellStyle.ForeColor = Colore1
                If i < NumOfRows Then _
                    grd.Rows(i).DefaultCellStyle.ForeColor = Colore2
                i += 1
            Next
        Else                                            'colora le righe DIVERSAMENTE per funnzione
            Dim ColR As Color
            ' Otherwise the first ymax rows get the first colour and the rest get the second. With
            ' ymax = 3 and five rows, rows 0 to 2 take Colore1 and rows 3 and 4 take Colore2.
            For i = 1 To grd.RowCount
                If i <= ymax Then
                    ColR = Colore1
                Else
                    ColR = Colore2
                End If
                grd.Rows(i - 1).DefaultCellStyle.ForeColor = ColR
            Next
        End If

    End Sub

    ''' <summary>
    ''' The widths here are relative weights, which FORMAT_GRID rescales to the grid's width. A
    ''' weight of 0 hides the column. Later assignments overwrite earlier ones, so the order of
    ''' these blocks decides the result.
    ''' </summary>
    Private Sub COLUMN_WIDS()
        ' For SYTANIX with ResaMax -2, the Selection column is shown and the num column is hidden.
        If IsUser("SYTANIX") And inp(ActualPos).ResaMax = -2 Then
            Col_Wid(CCols.Selection) = 160
        Else
            Col_Wid(CCols.Selection) = 0
        End If
        Col_Wid(CCols.num) = 400
        ' Under the same condition that shows the Selection column, the num column is hidden.
        If IsUser("SYTANIX") And inp(ActualPos).ResaMax = -2 Then
            Col_Wid(CCols.num) = 0
        End If

        If IsUser("QUAVEVEL") Then
            Col_Wid(CCols.num) = 0
        End If

        Col_Wid(CCols.Modello) = 1200
        If IS_CRSL_ECM() Then
            Col_Wid(CCols.Modello) = 1400
        End If

        If IsUser("MELREMEX") Then
            Col_Wid(CCols.Modello) = 1800
        ElseIf IsUser("SYROTOR MILAZO") Then
            Col_Wid(CCols.Modello) = 1400
            If IS_CVP() Then
                Col_Wid(CCols.Modello) = 1600
            End If
        ElseIf IsUser("WELNOTIA") Then
            If IS_CVP() Then
                Col_Wid(CCols.Modello) = 2700
            ElseIf IS_CVP_ECM() Then
                Col_Wid(CCols.Modello) = 2600
            ElseIf FanType = 5 Or FanType = 13 Or IS_SKJECM() Then
                Col_Wid(CCols.Modello) = 3500
            End If
        ElseIf IsUser("CYBETEC") Then
            If IS_CCN_ECM() Then
                Col_Wid(CCols.Modello) = 1600
            ElseIf IS_CRC_ECM() Then
                Col_Wid(CCols.Modello) = 1400
            ElseIf IS_CRSO() Then
                Col_Wid(CCols.Modello) = 1600
            ElseIf IS_CRS_ECM() Then
                Col_Wid(CCols.Modello) = 1800
            End If
        ElseIf IsUser("RENSALIO OEM MTA") Then
            If FanType = 11 Then
                Col_Wid(CCols.Modello) = 1600
            End If

        ElseIf IsUser("SYTANIX") Then
            If FanType = 10 Then
                Col_Wid(CCols.Modello) = 1600
            End If

        ElseIf IsUser("FAIR") Then

            If FanType = 10 Then
                Col_Wid(CCols.Modello) = 1800
            ElseIf FanType = 5 Or FanType = 13 Or IS_SKJECM() Then
                Col_Wid(CCols.Modello) = 2000
            ElseIf IS_CCN() Then
                Col_Wid(CCols.Modello) = 2200
            ElseIf IS_CCN_ECM() Then
                Col_Wid(CCols.Modello) = 2400
            Else
                Col_Wid(CCols.Modello) = 1600
            End If

        End If

        ' The margin column is shown only when ResaMax is 0 and the speed mode is not the one that
        ' derives volts from performance.
        If inp(ActualPos).ResaMax = 0 Then
            If Selected_Speed_Range = Speed_Functions.InpPosSpeed_VOLTS_From_Performance Then
                Col_Wid(CCols.Marg) = 0
            Else
                Col_Wid(CCols.Marg) = 750
            End If
        Else
            Col_Wid(CCols.Marg) = 0
        End If
        Col_Wid(CCols.AcquaTu) = 690
        Col_Wid(CCols.Acquadm3s) = 750
        Col_Wid(CCols.AcquakPa) = 720
        Col_Wid(CCols.Ariam3s) = 660
        ' These columns are written only when their enumeration value is greater than zero. A
        ' value of zero would otherwise overwrite the weight at index 0.
        If CCols.Ext_Press > 0 Then
            Col_Wid(CCols.Ext_Press) = 500
        End If
        Col_Wid(CCols.TotaleW) = 720
        Col_Wid(CCols.SensibW) = 660
        Col_Wid(CCols.AirLeavingT) = 690
        Col_Wid(CCols.mgm3) = 0
        Col_Wid(CCols.LWdBA) = 540
        Col_Wid(CCols.LpdBA) = 540
        If CCols.LWdBA_in > 0 Then
            Col_Wid(CCols.LWdBA_in) = 440
            Col_Wid(CCols.LpdBA_in) = 440
            Col_Wid(CCols.LWdBA_out) = 440
            Col_Wid(CCols.LpdBA_out) = 440
        End If
        Col_Wid(CCols.Listino) = 690

        ' The price column can be hidden in three ways: with no prices, with the user list below,
        ' or with the secondary user value. The version check further down hides it as well.
        If WITHOUT_PRICES Then Col_Wid(CCols.Listino) = 0
        If IsUser("SYROTOR DRAVIRIA CARRIER TALTAVIO ZENROBEX WELNOTIA ZENVORO SYTANIX ROVER QUAVEVEL FAIR GARRINIX MTA") Then
            Col_Wid(CCols.Listino) = 0
        End If
        If PROG_USER2 = "DRAVIRIA" Then Col_Wid(CCols.Listino) = 0

        Col_Wid(CCols.DIMENSION) = 0
        If IsUser("CARRIER") Then
            If inp(ActualPos).ResaMax = 0 Then
                Col_Wid(CCols.DIMENSION) = 1300
            Else
                Col_Wid(CCols.DIMENSION) = 1200
            End If
        End If
        Col_Wid(CCols.Speed) = 650
        If FanType = 9 Then Col_Wid(CCols.Speed) = 750

        If IsUser("MELREMEX") Then
            If IS_CRC() Then Col_Wid(CCols.Speed) = 900
            Col_Wid(CCols.NoiseCriteria) = 360
            Col_Wid(CCols.NoiseRating) = 360
            Col_Wid(CCols.ThrowDistance) = 360
            If (IS_CRC() Or IS_CRC_ECM()) Then
                Col_Wid(CCols.ThrowDistance) = 0
            End If
        Else
            Col_Wid(CCols.NoiseCriteria) = 0
            Col_Wid(CCols.NoiseRating) = 0
            Col_Wid(CCols.ThrowDistance) = 0
        End If
        ' This comes after the user-specific settings, so in this program version these three
        ' columns are hidden whatever was set above.
        If ATLAS_PROGRAM_VERSION Then
            Col_Wid(CCols.SensibW) = 0
            Col_Wid(CCols.Listino) = 0
            Col_Wid(CCols.DIMENSION) = 0
        End If
        Col_Wid(CCols.motorW) = 0
    End Sub

    ''' <summary>
    ''' Every weight from 0 to LastTxts is turned into its share of 90% of the grid's client width.
    ''' For example, weights of 400, 1200 and 600 (total 2200) with a width of 1100 give 180, 540
    ''' and 270 pixels. Calling this again at the same width leaves the values unchanged, because
    ''' the new sum is exactly 0.9 times the width.
    ''' </summary>
    Private Sub FORMAT_GRID()
        Dim wtot As Single
        For i = 0 To LastTxts
            wtot += Col_Wid(i)
        Next
        Dim w As Single = grd.ClientSize.Width
        For i = 0 To LastTxts
            Col_Wid(i) = w * Col_Wid(i) / wtot * 0.9
        Next
        ' The column count comes from LastTxts, so it matches the Col_Wid entries scaled above.
        ' Every column is made visible first, and the loop at the end hides the ones with zero
        ' width.
        grd.ColumnCount = LastTxts + 1
        For i = 0 To grd.ColumnCount - 1
            grd.Columns(i).Visible = True
        Next
        grd.BackgroundColor = Color.White
        grd.RowsDefaultCellStyle.Font = New Font(Me.grd.RowsDefaultCellStyle.Font, FontStyle.Bold)
        grd.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        With grd.ColumnHeadersDefaultCellStyle
            .BackColor = Color.LightCyan
            .Font = New Font(grd.Font.FontFamily, 15, FontStyle.Bold, GraphicsUnit.Pixel)
            .WrapMode = DataGridViewTriState.True
            .Alignment = DataGridViewContentAlignment.MiddleCenter
        End With
        grd.ColumnHeadersHeight = 32
        ' Users cannot edit cells directly; cell values change only through code.
        grd.EditMode = DataGridViewEditMode.EditProgrammatically
        grd.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        grd.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Raised

        grd.CellBorderStyle = DataGridViewCellBorderStyle.Single
        grd.GridColor = Color.Black
        grd.DefaultCellStyle.BackColor = Color.White
        grd.RowHeadersVisible = False
        grd.SelectionMode = DataGridViewSelectionMode.CellSelect
        grd.MultiSelect = False

        With grd.RowsDefaultCellStyle
            .WrapMode = DataGridViewTriState.True
            .BackColor = Color.White
        End With
        grd.DefaultCellStyle.SelectionBackColor = Color.LightCyan
        grd.DefaultCellStyle.SelectionForeColor = Color.Black
        grd.DefaultCellStyle.WrapMode = DataGridViewTriState.True

        Dim FF As FontFamily = New FontFamily("Arial")
        grd.RowsDefaultCellStyle.Font = New Font(FF, 15, FontStyle.Bold, GraphicsUnit.Pixel)

        Dim Cel As DataGridViewCell
        ' New centred text-cell templates are given to columns 1 onward only. Column 0 keeps its
        ' existing template.
        For i = 1 To grd.ColumnCount - 1
            Cel = New DataGridViewTextBoxCell
            Cel.Style.BackColor = Color.White
            Cel.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            grd.Columns(i).CellTemplate = Cel
        Next
        For i = 0 To grd.ColumnCount - 1
            ' A column's width is never less than its MinimumWidth, so a zero-weight column still
            ' gets a legal width and is then hidden by the check that follows.
            grd.Columns(i).Width = Max(Col_Wid(i), grd.Columns(i).MinimumWidth)
            If Col_Wid(i) < 1 Then
                grd.Columns(i).Visible = False
            End If
            ' Clicking a column header does not sort the grid; any sorting has to be done in code.
            grd.Columns(i).SortMode = DataGridViewColumnSortMode.Programmatic
        Next
    End Sub

    ''' <summary>
    ''' Exposes the x_SHOW_DETAILS_3SPEEDS flag. The getter and setter read and write it directly,
    ''' with no other logic.
    ''' </summary>
    Public Property SHOW_DETAILS_3SPEEDS() As Boolean
        Get
            Return x_SHOW_DETAILS_3SPEEDS
        End Get
        Set(value As Boolean)
            x_SHOW_DETAILS_3SPEEDS = value
        End Set
    End Property
End Class
