' Holds the program's user, designer, export and program settings as public properties with
' built-in defaults, and moves them between memory and disk. Load_Defaults overwrites this
' instance's properties with a preset chosen by the first IsUser check that succeeds. Save and
' Load instead work on the object My_Settings through reflection: Save writes each of its
' properties as a name, value and type triple into CONFIG.XML under the per-user application data
' folder, and Load reads that file back. When CONFIG.XML is absent, Load falls back to
' Load_from_StrongName, which reads the newer of the .NET per-user local and roaming configuration
' files. Both loaders hand each entry to SetValue through three shared private fields, so those
' fields must be set together just before each call.
Option Compare Text
Imports System.Xml

''' <summary>
''' Save enumerates the public properties of My_Settings' runtime type by reflection, so every
''' public property declared here is also written to disk as a setting.
''' </summary>
Public Class My_Settings_BASE

#Region "COSTRUTTORE"
    ''' <summary>
    ''' The property initializers below run as part of construction, so a new instance already holds
    ''' the defaults; Societa alone has no initializer and stays Nothing until something assigns it.
    ''' </summary>
    Public Sub New()
    End Sub
#End Region


#Region "DATI UTENTE (UTENTE che USA IL PROGRAMMA)"
    Public Property Societa As String

    Public Property Indirizzo As String = "Indirizzo"

    Public Property CAP As String = "CAP"

    Public Property Citta As String = "Citta"

    Public Property Provincia As String = "Provincia"

    Public Property Stato As String = "Stato"

    Public Property Telefono As String = "Telefono"

    Public Property Fax As String = "Fax"

    Public Property Email As String = "Email"

#End Region


#Region "DATI PROGETTISTA"
    ''' <summary>
    ''' These three defaults equal the values the first Load_Defaults branch assigns.
    ''' </summary>
    Public Property AgenziaGarrerel As String = "AgenziaGarrerel"
    Public Property PercorsoArchiviazioneProgetti As String = "c:\software_fc\garrerel"
    Public Property CodiceUtente As String = "ABCD"
#End Region


#Region "definizioni x STAMPA o altra roba"

    ' importazioni 23 novembre 2012
    Public Property TextField As Integer = 1


#End Region

#Region "DATI SOGGETTI"

    Public Property Nome As String = "Nome"
    Public Property Cognome As String = "Cognome"

#End Region

#Region "LANGUAGE"

    ''' <summary>
    ''' Default "Italian"; only the first Load_Defaults branch keeps it, every other branch sets
    ''' "English" except one, which sets it empty.
    ''' </summary>
    Public Property ExcelLanguage As String = "Italian"

#End Region

#Region "DEFINIZIONE STAMPE/ESPORTAZIONI"
    ''' <summary>
    ''' Every Load_Defaults branch sets this to False, the same as its initializer.
    ''' </summary>
    Public Property PrintUserData As Boolean = False
    ''' <summary>
    ''' Default ","; two Load_Defaults branches switch it to "." instead.
    ''' </summary>
    Public Property ExcelDecimalSeparator As String = ","

#End Region

#Region "IMPOSTAZIONI PROGRAMMA"

    ''' <summary>
    ''' Every Load_Defaults branch assigns the same values as these two initializers, 2 and False.
    ''' </summary>
    Public Property TOLERANCE_INDEX As Integer = 2
    Public Property TYPE2_EXCEL_EXPORT As Boolean = False
    ''' <summary>
    ''' Default 0; two Load_Defaults branches set 1, and one branch does not assign it at all.
    ''' </summary>
    Public Property CURRENCY_CODE As Integer = 0
    ''' <summary>
    ''' Of the properties declared here this is the only Double, so on loading it is the one
    ''' SetValue passes through DecP.
    ''' </summary>
    Public Property RATIO_EUR_CHF2 As Double = 1.4

#End Region

    ''' <summary>
    ''' Only the first branch whose IsUser check returns True runs; when none does, every property
    ''' keeps its current value. Branches assign the properties of this instance, while Save and
    ''' Load read and write My_Settings, so the chosen preset reaches CONFIG.XML only through
    ''' whatever links the two objects.
    ''' </summary>
    Sub Load_Defaults()
        If IsUser("GARREREL") Then

            ' Repeats the property initializers, except that Societa receives a value here while
            ' its declaration leaves it Nothing.
            AgenziaGarrerel = "AgenziaGarrerel"
            CAP = "CAP"
            Citta = "Citta"
            CodiceUtente = "ABCD"
            Cognome = "Cognome"
            CURRENCY_CODE = 0
            Email = "Email"
            ExcelDecimalSeparator = ","
            ExcelLanguage = "Italian"
            Fax = "Fax"
            Indirizzo = "Indirizzo"
            Nome = "Nome"
            PercorsoArchiviazioneProgetti = "c:\software_fc\garrerel"
            PrintUserData = False
            Provincia = "Provincia"
            RATIO_EUR_CHF2 = 1.4#
            Societa = "Societa"
            Stato = "Stato"
            Telefono = "Telefono"
            TextField = 1
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False

        ElseIf IsUser("MELREMEX") Then
            AgenziaGarrerel = ""
            CAP = ""
            Citta = ""
            CodiceUtente = "TR"
            Cognome = "c"
            CURRENCY_CODE = 0
            Email = "e"
            ' Most branches use ","; this one and one other use "." for exports.
            ExcelDecimalSeparator = "." ' ATTENZIONE !!!
            ExcelLanguage = "English"
            Fax = ""
            Indirizzo = ""
            Nome = "n"
            PercorsoArchiviazioneProgetti = "c:\software_fc\MELREMEX"
            PrintUserData = False
            Provincia = ""
            RATIO_EUR_CHF2 = 1.2#
            Societa = "-"
            Stato = ""
            Telefono = "t"
            TextField = 31
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False

        ElseIf IsUser("JALRAREL") Then
            AgenziaGarrerel = ""
            CAP = ""
            Citta = ""
            CodiceUtente = ""
            Cognome = "c"
            CURRENCY_CODE = 0
            Email = "e"
            ExcelDecimalSeparator = ","
            ExcelLanguage = "English"
            Fax = ""
            Indirizzo = ""
            Nome = "n"
            PercorsoArchiviazioneProgetti = "c:\software_fc\jalrarel"
            PrintUserData = False
            Provincia = ""
            RATIO_EUR_CHF2 = 1.4#
            Societa = "-"
            Stato = ""
            Telefono = "t"
            TextField = 13 ' I need also to select the subcases
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            ' PROG_USER2 is compared under Option Compare Text, so the match ignores case; when it
            ' matches, the archive path set above is replaced, so this check must stay after that
            ' assignment.
            If PROG_USER2 = "DRAVIRIA" Then
                PercorsoArchiviazioneProgetti = "c:\software_fc\DRAVIRIA" ' 18/05/2021 draviria
            End If

        ElseIf IsUser("GARRINIX") Then
            Societa = "-"
            Indirizzo = ""
            CAP = ""
            Citta = ""
            Provincia = ""
            Stato = ""
            Telefono = "t"
            Fax = ""
            Email = "e"
            AgenziaGarrerel = "-Agency-"
            PercorsoArchiviazioneProgetti = "c:\software_fc"
            CodiceUtente = ""
            TextField = 44
            Nome = "n"
            Cognome = "c"
            ExcelLanguage = "English"
            PrintUserData = False
            ExcelDecimalSeparator = ","
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            CURRENCY_CODE = 0
            RATIO_EUR_CHF2 = 1.4#

        ElseIf IsUser("RENSALIO") Then
            Societa = "-"
            Indirizzo = ""
            CAP = ""
            Citta = ""
            Provincia = ""
            Stato = ""
            Telefono = "t"
            Fax = ""
            Email = "e"
            AgenziaGarrerel = ""
            PercorsoArchiviazioneProgetti = "c:\software_fc"
            CodiceUtente = ""
            TextField = 19
            Nome = "n"
            Cognome = "c"
            ExcelLanguage = "English"
            PrintUserData = False
            ExcelDecimalSeparator = ","
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            CURRENCY_CODE = 0
            RATIO_EUR_CHF2 = 1.4#

        '***** 13 gennaio 2004 *******************************

        ElseIf IsUser("FAIR") Then
            Societa = "-"
            Indirizzo = ""
            CAP = ""
            Citta = ""
            Provincia = ""
            Stato = ""
            Telefono = "t"
            Fax = ""
            Email = "e"
            AgenziaGarrerel = ""
            PercorsoArchiviazioneProgetti = "c:\software_fc"
            CodiceUtente = ""
            TextField = 25
            Nome = "n"
            Cognome = "c"
            ExcelLanguage = "English"
            PrintUserData = False
            ExcelDecimalSeparator = ","
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            CURRENCY_CODE = 0
            RATIO_EUR_CHF2 = 1.0#

        ElseIf IsUser("SYROTOR") Then
            Societa = "*"
            Indirizzo = ""
            CAP = ""
            Citta = ""
            Provincia = ""
            Stato = ""
            Telefono = "*"
            Fax = ""
            Email = "*"
            AgenziaGarrerel = ""
            PercorsoArchiviazioneProgetti = "c:\PELNEDOR_SYROTOR"
            CodiceUtente = ""
            TextField = 63
            Nome = "*"
            Cognome = "*"
            ExcelLanguage = "English"
            PrintUserData = False
            ExcelDecimalSeparator = "."
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            RATIO_EUR_CHF2 = 1.2 ' 1 marzo 2017
            CURRENCY_CODE = 1  ' 1 marzo 2017

        ElseIf IsUser("CYBETEC") Then
            Societa = "-"
            Indirizzo = ""
            CAP = ""
            Citta = ""
            Provincia = ""
            Stato = ""
            Telefono = "t"
            Fax = ""
            Email = "e"
            AgenziaGarrerel = ""
            PercorsoArchiviazioneProgetti = "c:\software_fc\PRIVOZA"
            CodiceUtente = "" ' this is used for generate the Job ID number which identifies the project
            TextField = 52
            Nome = "n"
            Cognome = "c"
            ExcelLanguage = "English"
            PrintUserData = False
            ExcelDecimalSeparator = ","
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            CURRENCY_CODE = 0
            RATIO_EUR_CHF2 = 1.4

        ElseIf IsUser("OEM") Then
            Societa = "-"
            Indirizzo = ""
            CAP = ""
            Citta = ""
            Provincia = ""
            Stato = ""
            Telefono = "t"
            Fax = ""
            Email = "e"
            AgenziaGarrerel = ""
            PercorsoArchiviazioneProgetti = "c:\software_fc"
            CodiceUtente = "" ' this is used for generate the Job ID number which identifies the project
            TextField = 19
            Nome = "n"
            Cognome = "c"
            ExcelLanguage = "English"
            PrintUserData = False
            ExcelDecimalSeparator = ","
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            CURRENCY_CODE = 0
            RATIO_EUR_CHF2 = 1.4

        ' 30 NOVEMBRE 2006
        ElseIf IsUser("CARRIER") Then
            ' This branch does not assign CURRENCY_CODE, so that property keeps whatever value it
            ' held before the call.
            Societa = "*"
            Indirizzo = ""
            CAP = ""
            Citta = ""
            Provincia = ""
            Stato = ""
            Telefono = "*"
            Fax = ""
            Email = "*"
            AgenziaGarrerel = ""
            PercorsoArchiviazioneProgetti = "c:\PELNEDOR_CARRIER"
            CodiceUtente = "" ' this is used for generate the Job ID number which identifies the project
            TextField = 64
            Nome = "*"
            Cognome = "*"
            ExcelLanguage = "English"
            PrintUserData = False
            ExcelDecimalSeparator = ","
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            RATIO_EUR_CHF2 = 1.2#

        ElseIf IsUser("TALTAVIO") Then
            Societa = "*"
            Indirizzo = ""
            CAP = ""
            Citta = ""
            Provincia = ""
            Stato = ""
            Telefono = "*"
            Fax = ""
            Email = "*"
            AgenziaGarrerel = ""
            PercorsoArchiviazioneProgetti = "c:\PELNEDOR_TALTAVIO"
            CodiceUtente = "" ' this is used for generate the Job ID number which identifies the project
            TextField = 1
            Nome = "*"
            Cognome = "*"
            ExcelLanguage = "English"
            PrintUserData = False
            ExcelDecimalSeparator = ","
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            RATIO_EUR_CHF2 = 1.2#
            CURRENCY_CODE = 0

        ElseIf IsUser("DRAVIRIA") Then
            Societa = "*"
            Indirizzo = ""
            CAP = ""
            Citta = ""
            Provincia = ""
            Stato = ""
            Telefono = "*"
            Fax = ""
            Email = "*"
            AgenziaGarrerel = ""
            PercorsoArchiviazioneProgetti = "c:\PELNEDOR_DRAVIRIA"
            CodiceUtente = "" ' this is used for generate the Job ID number which identifies the project
            TextField = 70
            Nome = "*"
            Cognome = "*"
            ' The only branch that leaves ExcelLanguage empty rather than naming a language.
            ExcelLanguage = ""
            PrintUserData = False
            ExcelDecimalSeparator = ","
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            RATIO_EUR_CHF2 = 1.2#
            CURRENCY_CODE = 0

        ElseIf IsUser("CYRODOR") Then

            Societa = "-"
            Indirizzo = ""
            CAP = ""
            Citta = ""
            Provincia = ""
            Stato = ""
            Telefono = "t"
            Fax = ""
            Email = "e"
            AgenziaGarrerel = ""
            PercorsoArchiviazioneProgetti = "c:\software_fc\CYRODOR"
            CodiceUtente = "" ' this is used for generate the Job ID number which identifies the project
            TextField = 45
            Nome = "n"
            Cognome = "c"
            ExcelLanguage = "English"
            PrintUserData = False
            ExcelDecimalSeparator = ","
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            CURRENCY_CODE = 0
            RATIO_EUR_CHF2 = 1.4

        ElseIf IsUser("WELNOTIA") Then

            Societa = "-"
            Indirizzo = ""
            CAP = ""
            Citta = ""
            Provincia = ""
            Stato = ""
            Telefono = "t"
            Fax = ""
            Email = "e"
            AgenziaGarrerel = ""
            PercorsoArchiviazioneProgetti = "c:\software_fc\WELNOTIA"
            CodiceUtente = "" ' this is used for generate the Job ID number which identifies the project
            TextField = 49
            Nome = "n"
            Cognome = "c"
            ExcelLanguage = "English"
            PrintUserData = False
            ExcelDecimalSeparator = ","
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            CURRENCY_CODE = 0
            RATIO_EUR_CHF2 = 1.4

        ElseIf IsUser("SYTANIX") Then
            Societa = "-"
            Indirizzo = ""
            CAP = ""
            Citta = ""
            Provincia = ""
            Stato = ""
            Telefono = "t"
            Fax = ""
            Email = "e"
            AgenziaGarrerel = ""
            PercorsoArchiviazioneProgetti = "c:\software_fc\SYTANIX"
            CodiceUtente = "" ' this is used for generate the Job ID number which identifies the project
            TextField = 1
            Nome = "n"
            Cognome = "c"
            ExcelLanguage = "English"
            PrintUserData = False
            ExcelDecimalSeparator = ","
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            CURRENCY_CODE = 0
            RATIO_EUR_CHF2 = 1.4#

        ElseIf IsUser("ZENROBEX") Then

            Societa = "-"
            Indirizzo = ""
            CAP = ""
            Citta = ""
            Provincia = ""
            Stato = ""
            Telefono = "t"
            Fax = ""
            Email = "e"
            AgenziaGarrerel = "Agenzia Zenrobex"
            PercorsoArchiviazioneProgetti = "c:\software_fc\Zenrobex"
            CodiceUtente = "" ' this is used for generate the Job ID number which identifies the project
            TextField = 1
            Nome = "n"
            Cognome = "c"
            ExcelLanguage = "English"
            PrintUserData = False
            ExcelDecimalSeparator = ","
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            RATIO_EUR_CHF2 = 1.4#
            CURRENCY_CODE = 0

        ElseIf IsUser("MILAZO") Then

            Societa = "-"
            Indirizzo = ""
            CAP = ""
            Citta = ""
            Provincia = ""
            Stato = ""
            Telefono = "t"
            Fax = ""
            Email = "e"
            AgenziaGarrerel = "Agenzia"
            PercorsoArchiviazioneProgetti = "c:\software_fc\MILAZO"
            CodiceUtente = "" ' this is used for generate the Job ID number which identifies the project
            TextField = 3
            Nome = "n"
            Cognome = "c"
            ExcelLanguage = "English"
            PrintUserData = False
            ExcelDecimalSeparator = ","
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            RATIO_EUR_CHF2 = 1.2#
            CURRENCY_CODE = 1

        ElseIf IsUser("QUAVEVEL") Then

            Societa = "-"
            Indirizzo = ""
            CAP = ""
            Citta = ""
            Provincia = ""
            Stato = ""
            Telefono = "t"
            Fax = ""
            Email = "e"
            AgenziaGarrerel = ""
            PercorsoArchiviazioneProgetti = "c:\software_fc\QUAVEVEL"
            CodiceUtente = "" ' this is used for generate the Job ID number which identifies the project
            TextField = 1
            Nome = "n"
            Cognome = "c"
            ExcelLanguage = "English"
            PrintUserData = False
            ExcelDecimalSeparator = ","
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            CURRENCY_CODE = 0
            RATIO_EUR_CHF2 = 1.4

        ElseIf IsUser("ZENVORO") Then
            Societa = "Societa"
            Indirizzo = "Indirizzo"
            CAP = "CAP"
            Citta = "Citta"
            Provincia = "Provincia"
            Stato = "Stato"
            Telefono = "Telefono"
            Fax = "Fax"
            Email = "Email"
            AgenziaGarrerel = "AgenziaGarrerel"
            PercorsoArchiviazioneProgetti = "C:\projects"
            CodiceUtente = ""
            TextField = 1
            Nome = "Nome"
            Cognome = "Cognome"
            ExcelLanguage = "English"
            PrintUserData = False
            ExcelDecimalSeparator = ","
            TOLERANCE_INDEX = 2
            TYPE2_EXCEL_EXPORT = False
            CURRENCY_CODE = 0
            RATIO_EUR_CHF2 = 1.0
        End If

    End Sub

#Region "IO SU DISCO"

    ''' <summary>
    ''' XmlWriter.Create overwrites any existing CONFIG.XML, so each save replaces the whole file;
    ''' the Using block flushes and closes it even when writing throws. Nothing here catches
    ''' exceptions, so a failure reaches the caller.
    ''' </summary>
    Sub Save()

        Dim XMLSettings As New XmlWriterSettings()
        XMLSettings.Indent = True

        ' The folder is named after the executable's file name plus ".exe"; for example an
        ' assembly at C:\app\Tool.exe gives ...\Tool.exe\CONFIG.XML under the per-user application
        ' data folder.
        Dim AppName As String = System.IO.Path.GetFileNameWithoutExtension(Reflection.Assembly.GetExecutingAssembly.Location)
        Dim AppPath As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData + "\" + AppName + ".exe\"

        ' CREATE DIRECTORY IF IT DOES NOT EXIST
        If Not System.IO.Directory.Exists(AppPath) Then
            ' CreateDirectory also builds any missing parent folders, so the first save for a new
            ' user succeeds.
            System.IO.Directory.CreateDirectory(AppPath)
        End If

        Dim MySettingsFile As String = AppPath & "CONFIG.XML"
        Using xmlwrite As Xml.XmlWriter = Xml.XmlWriter.Create(MySettingsFile, XMLSettings)

            xmlwrite.WriteStartDocument()
            ' This root name is the same element Load_from_StrongName looks for in user.config
            ' files; Load itself searches only for setting elements and does not check it.
            xmlwrite.WriteStartElement("PELNEDOR.My.MySettings")

            ' Load matches entries by name, so the order in which GetProperties returns the
            ' properties does not matter.
            For Each settingProperty As System.Reflection.PropertyInfo In My_Settings.GetType().GetProperties()
                xmlwrite.WriteStartElement("setting")
                Dim propertyName As String = settingProperty.Name
                xmlwrite.WriteElementString("name", propertyName)
                ' propertyValue is an Object and is turned into text by Visual Basic's late
                ' conversion to String when written; for example True becomes "True", which
                ' SetValue reads back as True.
                Dim propertyValue = settingProperty.GetValue(My_Settings, Nothing)
                xmlwrite.WriteElementString("value", propertyValue)
                Dim propertyType As String = settingProperty.PropertyType.ToString
                ' Stripping the 7-character "System." prefix turns "System.Int32" into "Int32" and
                ' "System.Boolean" into "Boolean", the short names SetValue tests for; types
                ' outside the System namespace keep their full name and reach SetValue's
                ' plain-text branch.
                If (propertyType.StartsWith("System.")) Then
                    propertyType = propertyType.Substring(7)
                End If
                xmlwrite.WriteElementString("type", propertyType)
                xmlwrite.WriteEndElement()
            Next
            xmlwrite.WriteEndElement()
            xmlwrite.WriteEndDocument()

        End Using
    End Sub

    ''' <summary>
    ''' Applies each entry of CONFIG.XML that names an existing property of My_Settings; properties
    ''' with no entry keep their current values. Any exception, such as a malformed file or a
    ''' setting element lacking name, type or value (SelectSingleNode then returns Nothing), ends
    ''' the loop silently and leaves the entries already applied in place.
    ''' </summary>
    Sub Load()
        Try

            '=================  load from XML ===============
            Dim _appName As String = System.IO.Path.GetFileNameWithoutExtension(Reflection.Assembly.GetExecutingAssembly.Location)
            ' Replaces the value from the line above, so the path now rests on the assembly name,
            ' while Save uses the executable's file name; both point at the same folder only while
            ' the two names match.
            _appName = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
            Dim _filePath As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData + "\" + _appName + ".exe\CONFIG.XML" ' 9 sett 2012

            If IO.File.Exists(_filePath) = False Then
                ' Exit Sub keeps the missing file from being opened; a later Save writes
                ' CONFIG.XML, after which this fallback is no longer taken.
                Load_from_StrongName() ' it checks if a File under AppData\Roaming exists and can link a differnt name because the name is composed by Assembly/Culture/StrongName
                Exit Sub
            End If

            Dim mysettingfile As String = _filePath

            Dim xmldoc As New XmlDocument()
            ' With no resolver, the document does not fetch external DTDs or entities that the
            ' file refers to.
            xmldoc.XmlResolver = Nothing

            xmldoc.Load(mysettingfile)
            Dim Settings_list As XmlNodeList

            ' GetElementsByTagName matches setting elements at any depth beneath the root.
            Settings_list = xmldoc.GetElementsByTagName("setting")

            For Each _node As XmlNode In Settings_list
                ' SetValue takes its input only from these three shared fields, so all of them
                ' must be set before it runs.
                Setting_name = _node.SelectSingleNode("name").InnerText
                Setting_Type = _node.SelectSingleNode("type").InnerText
                Setting_value = _node.SelectSingleNode("value").InnerText

                ' Skipping names that no longer match a property keeps entries from a file written
                ' with a different set of properties from failing inside SetValue.
                If My_Settings.GetType().GetProperty(Setting_name) Is Nothing Then
                Else
                    SetValue()
                End If
            Next

        Catch ex As Exception
            ' Error occured ... add message box to display it if you want, this will usually happen when settings were changed in newer version of the program
        End Try

    End Sub
    Private Setting_name As String
    Private Setting_Type As String
    Private Setting_value As String

    ''' <summary>
    ''' Converts Setting_value according to Setting_Type and assigns it to the property of
    ''' My_Settings named by Setting_name. Callers must first make sure that property exists, since
    ''' a missing one makes both this assignment and the one in the Catch throw.
    ''' </summary>
    Private Sub SetValue()
        Dim _set As System.Reflection.PropertyInfo
        _set = My_Settings.GetType().GetProperty(Setting_name)

        Try
            ' Option Compare Text makes these = tests ignore case, so "string" or "BOOLEAN" also
            ' match, while StartsWith below is a .NET call and stays case-sensitive.
            If Setting_Type = "String" Then
                _set.SetValue(My_Settings, Setting_value, Nothing)
            ElseIf Setting_Type = "Boolean" Then
                ' Only the text "False", in any case, gives False; every other value, including
                ' "", "0" or "no", gives True.
                If Setting_value = "False" Then
                    _set.SetValue(My_Settings, False, Nothing)
                Else
                    _set.SetValue(My_Settings, True, Nothing)
                End If
            ElseIf Setting_Type.StartsWith("Int") Then
                ' Any type name starting with "Int" takes this branch; CInt parses the text, so
                ' "2" gives 2, while text such as "abc" throws into the Catch below.
                _set.SetValue(My_Settings, CInt(Setting_value), Nothing)
            ElseIf Setting_Type = "Double" Then
                _set.SetValue(My_Settings, DecP(Setting_value), Nothing)
            Else
                ' Other types receive the raw text; when the property's type cannot hold a String,
                ' the assignment throws and the Catch below takes over.
                _set.SetValue(My_Settings, Setting_value, Nothing)
            End If
        Catch ex As Exception
            ' After a failed conversion, the property is given "1" converted to its own type. If that
            ' assignment also fails, the exception is not caught here and reaches the caller's Catch.
            _set.SetValue(My_Settings, Convert.ChangeType("1", _set.PropertyType), Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Load calls this when CONFIG.XML is missing: it picks one of the per-user configuration files
    ''' for this executable and copies each setting listed there into My_Settings through SetValue.
    ''' The empty Catch means that any failure leaves My_Settings with only the entries applied
    ''' before it.
    ''' </summary>
    Sub Load_from_StrongName() ' Load setting from New Path in AppData/Roaming 

        Try
            ' These calls return configuration objects whether or not the files exist; HasFile
            ' below tells which ones are actually on disk.
            Dim localconfig = System.Configuration.ConfigurationManager.OpenExeConfiguration(Configuration.ConfigurationUserLevel.PerUserRoamingAndLocal)
            Dim roamingconfig = System.Configuration.ConfigurationManager.OpenExeConfiguration(Configuration.ConfigurationUserLevel.PerUserRoaming)

            Dim localfilepath As String = ""
            Dim roamingfilepath As String = ""
            Dim local_date As Date
            Dim roaming_date As Date

            If localconfig.HasFile Then
                localfilepath = localconfig.FilePath
                local_date = IO.File.GetLastWriteTime(localfilepath)
            End If

            If roamingconfig.HasFile Then
                roamingfilepath = roamingconfig.FilePath
                roaming_date = IO.File.GetLastWriteTime(roamingfilepath)
            End If

            Dim Config_File_loc As String
            If localconfig.HasFile And roamingconfig.HasFile Then
                ' DateDiff counts seconds from the roaming write time to the local one, so a
                ' positive delta means the local file is newer: local at 10:00:05 and roaming at
                ' 10:00:00 give 5 and choose local, while a tie chooses roaming.
                Dim _delta As Int64 = DateDiff(DateInterval.Second, roaming_date, local_date)
                If _delta > 0 Then
                    Config_File_loc = localfilepath
                Else
                    Config_File_loc = roamingfilepath
                End If
            ElseIf localconfig.HasFile Then  ' chiamato dopo
                Config_File_loc = localfilepath
            ElseIf roamingconfig.HasFile Then
                Config_File_loc = roamingfilepath
            Else
                ' With neither file present there is nothing to read, so the method returns before
                ' touching My_Settings.
                Config_File_loc = ""
                Exit Sub
            End If

            Dim xmldoc As New XmlDocument()
            xmldoc.XmlResolver = Nothing
            xmldoc.Load(Config_File_loc)

            Dim Settings_Node As XmlNode
            ' Item(0) is Nothing when the file lacks this element, and the HasChildNodes call then
            ' throws into the empty Catch, so nothing is loaded.
            Settings_Node = xmldoc.GetElementsByTagName("PELNEDOR.My.MySettings").Item(0)

            If Settings_Node.HasChildNodes Then
                Dim i As Integer = 0
                For i = 0 To Settings_Node.ChildNodes.Count - 1
                    ' Each child is expected in user.config form, a setting element with a name
                    ' attribute and a nested value element; a child without a name attribute makes
                    ' Attributes("name") Nothing, and the exception ends the loop through the
                    ' Catch.
                    Dim tp As XmlNode = Settings_Node.ChildNodes(i)
                    '' split in 3 variables
                    Setting_name = tp.Attributes("name").Value
                    ''  new 23 DIC 2020
                    Dim _set As System.Reflection.PropertyInfo
                    _set = My_Settings.GetType().GetProperty(Setting_name)
                    ' Names with no matching property are skipped, so a setting that no longer
                    ' exists never reaches SetValue.
                    If _set Is Nothing Then Continue For
                    ' These files carry no type element, so the type is taken from the property
                    ' itself and shortened the same way Save does, for example from
                    ' "System.Double" to "Double".
                    Setting_Type = _set.PropertyType.ToString
                    If (Setting_Type.StartsWith("System.")) Then
                        Setting_Type = Setting_Type.Substring(7)
                    End If
                    ' SelectSingleNode finds only a direct child named value; if there is none,
                    ' reading InnerText throws and the Catch ends the loop.
                    Setting_value = tp.SelectSingleNode("value").InnerText

                    If My_Settings.GetType().GetProperty(Setting_name) Is Nothing Then
                    Else
                        SetValue()
                    End If
                Next
            End If
        Catch ex As Exception
        End Try

    End Sub

#End Region

    Sub VALORI_DA_My_Settings_VS()

    End Sub

End Class '' OF My_Settings_Base
