' Declares the designer-side half of a Windows Forms dialog. It holds the form's text boxes,
' buttons, combo and checked lists, common dialogs and tooltip, and disposes the designer's
' component container. It also declares form-level state: code and version arrays, paired current
' and previous selection indices, layout gaps and water data strings, none of which is used by the
' code here.
Imports System.Math
Imports System.Runtime.InteropServices
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AskMobil
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	''' <summary>
	''' Components are released only on an explicit dispose (Disposing True), but MyBase.Dispose
	''' runs in both cases so the base Form always cleans up its own resources.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			' The components field stays Nothing when the designer created no container-owned
			' components, so this check avoids calling Dispose on Nothing.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Text2 As System.Windows.Forms.TextBox
	Public WithEvents Text1 As System.Windows.Forms.TextBox
	Public WithEvents CmdBack As System.Windows.Forms.Button
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
	Public CommonDialog1Font As System.Windows.Forms.FontDialog
	Public CommonDialog1Color As System.Windows.Forms.ColorDialog
	Public CommonDialog1Print As System.Windows.Forms.PrintDialog
	Public WithEvents Cmd_EXIT As System.Windows.Forms.Button
	Public WithEvents CmdNext As System.Windows.Forms.Button
	Public WithEvents Text0 As System.Windows.Forms.TextBox
	Friend WithEvents ModelsByCoil As System.Windows.Forms.ComboBox
	Friend WithEvents MTO_ACCESSORIES As System.Windows.Forms.CheckedListBox
	Friend WithEvents CKCOMBO_LIST2 As PELNEDOR.MyCheckedListBox
	Friend WithEvents Chk_No_Certif_Data As System.Windows.Forms.CheckBox
	Friend WithEvents Chk_Qw_lh As System.Windows.Forms.CheckBox
#End Region

	''' <summary>
	''' The Win32 call returns the handle of the current foreground window, typed here as a 32-bit
	''' integer.
	''' </summary>
	Private Declare Function GetForegroundWindow Lib "user32" () As Int32


	Dim x_CHK_COMBO_INPUT As Int32

	'------------------- CODICI MELREMEX ----------------------------

	Dim GROUP() As Int32
	''' <summary>
	''' GROUP is Int32 while CODE and the DISABLE_Request_from arrays are Int16, so only GROUP can
	''' hold values above 32767.
	''' </summary>
	Dim CODE() As Int16
	Dim VERSIONS() As String
	Dim DISABLE_Request_from() As Int16
	Dim DISABLE_Request_from2() As Int16
	Dim DISABLE_Request_from3() As Int16
	Dim DISABLE_Request_from4() As Int16


	'------------------------------------------------------------

	'------------------- CODICI CCN ----------------------------

	'------------------------------------------------------------
	'FANS TYPE
	Dim Actual_FanType_SelectedIndex As Int16
	Dim Prec_FanType_SelectedIndex As Int16

	'Residual Head
	Dim Actual_ResaMax_SelectedIndex As Int16
	Dim Prec_ResaMax_SelectedIndex As Int16

	'SPEEDS
	Dim Actual_Speed_SelectedIndex As Int16
	Dim Prec_Speed_SelectedIndex As Int16

	Dim CHECKED_COMBO_LISTLostFocus As Boolean

	Const NumberOfInputs As Int32 = 22 ' Number of input fields!!!

	Dim V_gap As Single	 'Vertical gap
	Dim H_gap As Single	 'Orizontal gap
	Dim NumOfMobilInput As Int16


	Dim lblPosizNam As String
	Dim lblNumUnit As String

	Dim WaterDat1 As String
	Dim WaterDat2 As String
	Dim WaterDat3 As String

	Dim LastModified As Int16
	Dim NumOfVERSIONS As Int16
	Dim Previous_ESECUZ_Descr As String


	'Tool Tips

End Class
