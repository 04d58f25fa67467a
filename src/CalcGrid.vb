' Declares the designer-generated half of a Windows Form that shows a DataGridView and buttons for
' printing and for exporting to Excel, Word and PDF. Besides the controls, it holds form-level
' state for building output: Novacode DocX objects and formats, PdfFileWriter document, page, font
' and layout values, SpreadsheetLight document and styles, and late-bound Object fields. Dispose
' releases the designer's component container before the base form cleans up.
Imports Novacode
Imports DocumentFormat.OpenXml
Imports SpreadsheetLight
Imports PdfFileWriter
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class CalcGrid
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets this form's other code attach handlers to these controls with Handles
    ''' clauses; the designer assigns the instances.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents CommonDialog1Font As System.Windows.Forms.FontDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Frame2 As System.Windows.Forms.GroupBox
    Friend WithEvents CmdExcel As System.Windows.Forms.Button
    Friend WithEvents Cmd_BACK As System.Windows.Forms.Button
    Friend WithEvents Cmd_NEXT As System.Windows.Forms.Button
    Friend WithEvents Cmd_EXIT As System.Windows.Forms.Button
    Friend WithEvents CmdExport As System.Windows.Forms.Button
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    Friend WithEvents grd As System.Windows.Forms.DataGridView
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents CMD_print As System.Windows.Forms.Button
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents Cmd_PDF As System.Windows.Forms.Button
    Friend WithEvents CMD_PDF_VIEW As System.Windows.Forms.Button
    Friend WithEvents Cmd_WORD_EXPORT_INVISIB As System.Windows.Forms.Button
    Friend WithEvents Cmd_WORD_EXPORT_VISIB As System.Windows.Forms.Button
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Quant As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Code As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Descr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LblChecked As System.Windows.Forms.Label
    Friend WithEvents LblUnchecked As System.Windows.Forms.Label
    Friend WithEvents CmdClearAll As System.Windows.Forms.Button
    Friend WithEvents CmdSelectAll As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GrupLinesByModel As System.Windows.Forms.RadioButton
    Friend WithEvents GrupLinesByFunction As System.Windows.Forms.RadioButton
    Friend WithEvents LblSort As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ORIEN_LANDSCAPE As System.Windows.Forms.RadioButton
    Friend WithEvents ORIEN_PORTRAIT As System.Windows.Forms.RadioButton
    Friend WithEvents Cmd_Melremex_View_3Speeds As System.Windows.Forms.Button
    Friend WithEvents Cmd_Diagram As System.Windows.Forms.Button

	'****************************
	'*** Variabili locali    ****
	'****************************

	Dim Format_f As Formatting
	''' <summary>
	''' Class-level Dim declares Private instance fields, so this document and the formats below
	''' persist between method calls on the same form.
	''' </summary>
	Dim documentDocX As DocX 'DOCX file to create         

	Dim Paragraph1 As Paragraph
	Dim data_table As Table
	Dim Format_red As Formatting
	Dim Format_blue As Formatting
	Dim Format_black As Formatting
	Dim FULL_DOC_CELL As Cell
	Dim Previous_Is_Header As Boolean
	''' <summary>
	''' These Boolean fields start as False on each new form instance.
	''' </summary>
	Dim PDF2_USE_TABS As Boolean

	Dim Document As PdfDocument
	Dim Contents As PdfContents
	Dim Page As PdfPage
	Dim ArialNormal As PdfFont
	Dim ArialBold As PdfFont
	Dim A4_PageHeight As Double
	Dim A4_PageWidth As Double
	Dim PDF2_PageHeight As Double
	Dim PDF2_PageWidth As Double
	Dim PDF2_Landscape As Boolean
	''' <summary>
	''' WithEvents lets PdfTable events be handled here with Handles, unlike the other PDF fields.
	''' </summary>
	Friend WithEvents PDF2_Table As PdfTable
	''' <summary>
	''' The array is Nothing until it is given bounds, so indexing it first throws.
	''' </summary>
	Dim box() As PdfFileWriter.TextBox
	Dim PDF_PREC_X As Single
	Dim PDF_PREC_Y As Single
	Dim PDF_Page_Num As Short
	''' <summary>
	''' Nothing until given bounds; being Short, the count beside it cannot exceed 32767.
	''' </summary>
	Dim PDF_Horizlin_Ypos() As Single
	Dim PDF_Horizlin_Num As Short
	Dim PDF_FONT_SIZE_BOLD As Single
	Dim PDF_FONT_SIZE As Single
	Dim PDF_FONT_SIZE_NORMAL As Single
	Dim CHAR_HORIZ_SCALE_PERC As Short
	Dim CHAR_SPACING As Single
	Dim PDF_Y As Single
	Dim PDF_X As Single
	Dim Table_Closed As Boolean

	''' <summary>
	''' Declared As Object, so member calls on these fields bind late at run time and a misspelled
	''' member fails only when called.
	''' </summary>
	Dim Application As Object
	Dim ThisDocument As Object
	Dim WdSln As Object
	Dim WdRng As Object
	Dim Wdtbl As Object
	''' <summary>
	''' Integer rather than Short, so this row counter is not limited to 32767.
	''' </summary>
	Dim Wd_Tbl_row As Integer

	Dim XLSX_Document As SLDocument
	Dim STYLE_HEADER As SLStyle
	Dim OPT_DATS_STYLE As SLStyle
	Dim OPT_DATS_STYLE_BOLD As SLStyle
	Dim LABEL_OF_DIAGRAMS As System.Windows.Forms.Label
	Dim out_of_scope_of_Eurovent As Boolean
	Dim out_of_scope_text As String

	Dim x_SHOW_DETAILS_3SPEEDS As Boolean

	Dim des As Short
	Dim asc As Short
	Dim selecteds() As Byte

	Dim AllowSelectionOfRows As Boolean
	Dim PREC_PDF_OUTLINE As Boolean
	Dim PDFVIEW As Utils.PDF_VIEW

	Dim EXPORT_VISIB As Boolean

	Dim fncts() As Integer

	Dim LastTxtsPrint As Short
	Dim ClosingBy As Integer

	Dim documentContents As String

	Dim PrinterFont As System.Drawing.Font
	Dim stringToPrint As String

	''' <summary>
	''' Loop variables held as fields keep their values between calls, so nested use of the same
	''' field from two methods shares one counter.
	''' </summary>
	Dim i As Short
	Dim fldLen As Short
	Dim a As String

	Dim j As Short
	Dim r As Short

	Dim QFun As Short
	Dim Fun As Short

	Dim IsAirRh As Short
	Dim IsAirTh As Short
	Dim GlycolConcIdx As Short
	Dim ExtPressIdx As Short

	Dim FunzNam() As String

	Dim OutType As Short

	Dim CLICKSTOP As Short

	'Gestione del GRD
	Dim gRows As Short
	''' <summary>
	''' Short grid and sheet row fields overflow past 32767 rows.
	''' </summary>
	Dim GRow As Short
	Dim pRow As Short
	Dim XlsRow As Short
	Dim XlsFirstRow As Short
	Dim XlsFirstRowTable As Short
	Dim XSL_Bold As Boolean
	Dim XlsLastRow As Short

	Dim w As Single
	Dim H As Single
	Dim FanType As Short

	'Stampe
	Dim LeftPrintPos As Single
	Dim ByCouples As Boolean
	Dim LineIndex As Integer

	''' <summary>
	''' Shared fields hold one value for every instance of this form, so a second open form sees and
	''' changes the same sort state.
	''' </summary>
	Private Shared oldColumn As Integer
	Private Shared direction As Integer
	Private Shared nCol As Integer
	Private Shared grd_SortOrder As Integer
	Private Shared FieldType As Integer

	Dim Pos1() As Integer

	Dim CodS() As String
	Dim CodF() As Single

	''' <summary>
	''' A Color structure, so it defaults to Color.Empty until set.
	''' </summary>
	Dim ColorSorted As System.Drawing.Color

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally runs MyBase.Dispose even if releasing the components throws, so the form's own
        ' handle is still freed.
        Try
            ' disposing is False on the finalizer path, where other managed objects must not be
            ' touched; components stays Nothing when no designer component was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
