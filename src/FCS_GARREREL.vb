''' <summary>
''' THE MAIN FORM OF THE GARREREL PROGRAM. IT IS NEVER SHOWN: ITS LOAD SETS THE BRAND AND THE
''' VERSION GLOBALS, RUNS MAINPROG.MAIN (THE WHOLE FLOW OF SCREENS) AND, WHEN MAIN RETURNS, SAVES
''' THE SETTINGS AND ENDS THE PROGRAM.
''' </summary>
Public Class FCS_GARREREL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' SAVED IN EVERY PROJECT AS INOFF.PROGRAMVERSION AND READ BACK WITH VAL: FROM 289 ON A PROJECT
    ''' IS READ IN THE NEWER LAYOUT (NOTDLL.READCALCDATA).
    ''' </summary>
    Public Const VERSION As String = "290"

    Public Sub New()
        ShowInTaskbar = False
        Opacity = 0
    End Sub

    Private Sub FCS_GARREREL_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' THE BRAND MUST BE SET BEFORE MAIN LOADS THE SETTINGS, WHOSE DEFAULTS DEPEND ON IT.
        PROG_USER = "GARREREL"
        PROG_USER2 = ""
        PROGRAM_SUBTYPE = ""
        ATLAS_PROGRAM_VERSION = False
        ShownProgramVersion = "2.90"
        PROGRAM_VERSION_TO_PRINTER = "GARREREL FCS " & ShownProgramVersion
        ' THE EUROVENT FOOTER OF THE EXPORTS AND THE OFFER ("http://" IS ADDED WHERE THE LINK IS PRINTED).
        ProgramVersionEUROVENT = PROGRAM_VERSION_TO_PRINTER
        Certif_Message_EUROVENT = "Check ongoing validity of certificate:"
        Certif_Link_EUROVENT = "www.eurovent-certification.com"
        App_Icon = My.Resources.LOGO2015

        MainProg.Main()

        NotDLL.My_Settings.Save()
        ExitProg()
    End Sub
End Class
