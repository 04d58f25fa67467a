Option Compare Text
''' <summary>
''' Every member of a Module is shared, so there is one copy of each table and setting per process,
''' reached from every caller. Option Compare Text makes =, &lt;&gt;, Like and the default InStr and
''' StrComp comparisons in this file case-insensitive. String methods such as Contains and Replace
''' are not affected.
''' </summary>
Module PUBLIC_DEFS

    ''' <summary>
    ''' Declared without bounds, so it stays Nothing until a ReDim. Indexing it before then throws
    ''' NullReferenceException.
    ''' </summary>
    Public DescrOfVERSIONS_CCN_Melremex() As String
    Public PROGRAM_SUBTYPE As String

    ''' <summary>
    ''' Arrays sized with this constant have 401 entries, 0..400.
    ''' </summary>
    Public Const max_rows As Int16 = 400

    ''' <summary>
    ''' Indices run 0..max_rows (401 entries). One_Of_values holds no arrays, so an element copy is
    ''' independent of the table.
    ''' </summary>
    Public Values_From_Calc(max_rows) As One_Of_values ' Values from calc. Usually 1 for each speed.

    Public ActualVolt As Single

    Public Nun_Of_Shown_FanTypes As Integer ' 2=CRS,CRC,3=CRS,CRC,CRSO,4=CRS,CRC,CRSO,CRR,5=full
    ''' <summary>
    ''' When True, flows are in litres per hour. 1 m^3/h = 1000 l/h, so 0.5 m^3/h shows as 500.
    ''' </summary>
    Public Qw_lh As Boolean ' If True Qw = l/h, otherwise Qw = m^3/h
    Public No_Certif_Data As Boolean
    Public AccesoriesSelection As Boolean
    Public AccesoriesSelection_Size As Int16
    Public Actual_Texts_Field As Int16
    Public ALT_Texts_Field As Int16
    Public Lang_Name_Code As String
    Public ACC_DESCR_Field_ALT As Int16
    Public NumOfLangNames As Int16
    Public At_prog_start As Boolean
    Public DatAzzer As Int16
    Public IsNewPosRequested As Boolean
    Public CoilOption_Items_Count As Int16

    Public MELREMEX_G3_Filter_Price_CRS As Single
    Public CVP_indexof_ElectricHeater As Int16
    Public CVP_indexof_RemoteControl As Int16
    Public CVP_indexof_MBelectronicBoard As Int16
    Public CVP_indexof_TwoWayValve As Int16
    Public CVP_indexof_ThreeWayValve As Int16
    Public CFF_indexof_MV As Int16
    Public CFF_indexof_IV As Int16
    Public CFF_indexof_TwoWayValve As Int16
    Public CFF_indexof_ThreeWayValve As Int16
    Public CFF_indexof_Command_ECO As Int16
    Public CFF_indexof_Command_TOUCH As Int16
    Public Is_SERIES_UNDER_DEVELOPEMENT As Boolean
    ''' <summary>
    ''' This has the same value as srs.MAX. Arrays declared (NumOfSeries) have 26 slots, 0..25.
    ''' Arrays declared (NumOfSeries - 1) have only 0..24.
    ''' </summary>
    Public Const NumOfSeries As Int16 = 25

    Public AirFlowAtSelectionPoint As Single
    Public Adapt_Ext_Press_With_Air_Flow As Boolean
    Public Ext_Press_Input_Modified As Single

    Public SKVERSION_BASE As Int16
    Public SKVERSION_ElecRes As Int16
    Public SKVERSION_MB As Int16
    Public SKVERSION_MB_ElecRes As Int16

    Public SK_ECM_VERSION_BASE As Int16
    Public SK_ECM_VERSION_ElecRes As Int16
    Public SK_ECM_VERSION_MB As Int16
    Public SK_ECM_VERSION_MB_ElecRes As Int16

    Public SKJ_ECM_VERSION_BASE As Int16
    Public SKJ_ECM_VERSION_ElecRes As Int16
    Public SKJ_ECM_VERSION_MB As Int16
    Public SKJ_ECM_VERSION_MB_ElecRes As Int16

    Public CVP_NumOf As Int16
    Public CFF_NumOf As Int16

    Public DescrOfVERSION_CRS As String

    Public Pass_Word As String = "CS10"
    Public Break_On_All_Errors As Boolean

    Public DataBaseVersion As String

    Public ShownProgramVersion As String ' Era  "11" = ENGLISH, ecc..
    Public ProgramVersionEUROVENT As String '  Era (1) per Norme Eurovent 95, (2) per Norme Eurovent 100
    Public EUROVENT_CERTIFIED As String
    Public Certif_Message_EUROVENT As String
    Public Certif_Link_EUROVENT As String
    Public out_of_scope_of_Certif As String


    Public Const NumEsec As Int16 = 6

    Public NETUSER As String ' Vale "_GARREREL" o "_USER" in base alla scelta nel file di sorgente StdParm.vb
    Public FontScreenNam As String
    Public StampaNam As String
    Public AdvsPFontNam As String
    Public NumOfShownForms2 As Int16
    Public AnnullaNam As String
    Public OkNam As String
    Public StartOfNextTextGrup As Int16
    Public TextsActualPos As Int16
    Public AcsryNumOfRec As Int16
    Public AcsryRecNum As Int16

    Public DefaultRiscTS As Single
    Public DefaultRiscTE2T As Single
    Public DefaultRiscTE_ATLAS As Single
    Public DefaultRiscTS_ATLAS As Single
    Public DefaultRiscTU_ATLAS As Single
    Public DefaultRiscTE4T As Single
    Public DefaultRiscTU2T As Single
    Public DefaultRiscTU4T As Single
    Public WAS_ATLAS As Boolean

    Public FirstTime4T As Boolean
    Public FirstTime2T As Boolean

    Public ActualFramNum As Integer


    Public XCEL_LANGS() As String   ' Contiene (1)english,(2)dutch,(3)german,(4)french,(5)spanish,(6)finnish,(7)italian,(8)swedish,(9)portugese
    Public XCEL_LocalRound() As String  ' Usato x mettere in output le formule xcel. Contiene le traduzioni della funzione Round.
    Public XCEL_LocalSum() As String  ' Usato x mettere in output le formule xcel. Contiene le traduzioni della funzione Sum.
    Public XCEL_LANG_NUM As Int16 ' Usato x mettere in output le formule xcel.
    Public CURRENCY_CODE As Int16 ' Usato per visualizzare EURO se 0, CHF se 1,....Viene caricato da STARTUP.MDB
    Public TYPE2_EXCEL_EXPORT As Boolean
    Public RATIO_EUR_CHF As Double

    Public TOLERANCE_INDEX As Int16


    Public CRS_ECM_AirFlow() As Single
    Public CRS_ECM_Motor_W() As Single
    Public CRSL_ECM_AirFlow() As Single
    Public CRSL_ECM_Motor_W() As Single
    Public MTL_ECM_AirFlow() As Single
    Public MTL_ECM_Motor_W() As Single
    Public MT_ECM_Motor_W() As Single

    Public CRSL_ECM_MaxNumOfSpeeds As Int16 '7 ' Se va cambiato occorre cambiare anche NetSK.mdb creandone uno nuovo a partire da StartupSK.mdb  ed in ARC.ini
    Public CRSL_ECM_FullNumOfSpeeds As Int16 '7 ' Se va cambiato occorre cambiare anche NetSK.mdb creandone uno nuovo a partire da StartupSK.mdb  ed in ARC.ini
    Public MTL_ECM_MaxNumOfSpeeds As Int16
    Public MTL_ECM_FullNumOfSpeeds As Int16

    ' STANDARD SPEEDS, VOLT STEPS AND SOUND TABLES FILLED BY WTAB_DATITEC2 (INDEXES AS THE LOADERS WRITE THEM).
    ' THE ECM VOLT LISTS HOLD THE CONTROL VOLTAGES OF THE SPEED TABLES, FROM INDEX 1; EVERY STANDARD
    ' SPEED VOLTAGE THE LOADERS LOOK UP WITH ARRAY.INDEXOF MUST BE IN THEM.
    Public CRSL_ECM_VOLT() As Single = {0, 1, 1.5, 2, 2.5, 3, 3.5, 4, 4.5, 5, 5.5, 6, 6.5, 7, 7.5, 8, 8.5, 9, 9.5, 10}
    Public MTL_ECM_VOLT() As Single = {0, 1, 1.5, 2, 2.5, 3, 3.5, 4, 4.5, 5, 5.5, 6, 6.5, 7, 7.5, 8, 9, 10} '17 STEPS, AS THE MTL_ECM2 TABLES
    Public CRSL_ECM_VOLTS_3_SPEEDS(,) As Single = {{4, 6, 8}, {4.5, 6.5, 8.5}, {5, 7, 9}, {5.5, 7.5, 10}}
    Public CRSL_ECM_standard_speed5(5), CRSL_ECM_standard_speed10(10), CRSL_ECM_standard_speed3(4, 3) As Short
    Public MTL_ECM_standard_speed5(5), MTL_ECM_standard_speed10(10), MTL_ECM_standard_speed3(5, 3) As Short
    Public CRS_ECM_VOLT() As Single
    Public CRS_ECM_standard_speed5(5), CRS_ECM_standard_speed3(3, 3) As Short
    Public CRC_STD_speed(9, 3), CVP_standard_speed(4, 3) As Single
    Public CRT_standard_speed(3), CRS_standard_speed(4, 3) As Short
    Public CCN_standard_speed(3, 3, 6), CCN_special_speed(3, 3, 6) As Single 'SPEED, SIZE, COIL
    Public SK_ECM_3SPEEDS_VOLTS(3), CCN_ECM_5SPEEDS_VOLTS(5) As Single
    Public CRS_ECM_NoiseRating(3, 19), CRS_ECM_NoiseCriteria(3, 19) As Single
    Public dBA_MTO_EXT_PRESS(17), dBA_CRS_ECM_EXT_PRESS(11) As Short
    Public dBA_MTO_out(7, 5, 17), dBA_MTO_in(7, 5, 17), dBA_MTO_global(7, 5, 17) As Short
    Public dBA_CRSO_out(4, 5, 8), dBA_CRSO_in(4, 5, 8), dBA_CRSO_global(4, 5, 8) As Short
    Public dBA_CRS_ECM_out(3, 19, 11), dBA_CRS_ECM_in(3, 19, 11), dBA_CRS_ECM_global(3, 19, 11) As Single
    Public dBA_CRSL_out(7, 5, 8), dBA_CRSL_in(7, 5, 8), dBA_CRSL_global(7, 5, 8) As Single
    Public dBA_CRSL_ECM_out(,,), dBA_CRSL_ECM_in(,,), dBA_CRSL_ECM_global(,,), m3h_CRSL_ECM(,,) As Single
    Public dBA_MTL_ECM_out(5, 17, 12), dBA_MTL_ECM_in(5, 17, 12), dBA_MTL_ECM_global(5, 17, 12), m3h_MTL_ECM(5, 17, 12) As Single

    Public NumOfMobilInputSK As Int16
    Public NumOfMobilInputSKJ_ECM As Int16
    Private x_NumOfMobilInputSK_ECM As Int16
    Public Property NumOfMobilInputSK_ECM() As Int16
        Set(ByVal Value As Int16)
            x_NumOfMobilInputSK_ECM = Value
        End Set
        Get
            Return x_NumOfMobilInputSK_ECM
        End Get
    End Property

    Public CRS_ECM_MaxNumOfSpeeds As Int16 '17 ' Se va cambiato occorre cambiare anche NetSK.mdb creandone uno nuovo a partire da StartupSK.mdb  ed in ARC.ini
    Public CRS_ECM_FullNumOfSpeeds As Int16 '19 ' Se va cambiato occorre cambiare anche NetSK.mdb creandone uno nuovo a partire da StartupSK.mdb  ed in ARC.ini
    ''' <summary>
    ''' These tables are unsized until a ReDim, and indexing them before then throws
    ''' NullReferenceException.
    ''' </summary>
    Public CRS_ECM_n3(,,) As Single   ' Attenzione ! Questi non sono i veri n3 visto che corrispondono agli esponenti della potenza ventilatore ed essi valgono 2.8 e 3
    Public CRS_ECM_n2(,,) As Single   ' Attenzione ! Questi non sono i veri n2 visto che corrispondono agli esponenti della potenza ventilatore ed essi valgono 2.8 e 3
    Public CRS_ECM_n(,,) As Single
    Public CRS_ECM_C(,,) As Single
    Public CRS_ECM_Pa(,,) As Single


    Public Valuta As String   ' = "Lit." x ITALIANO

    Public HLPfile As String
    Public ExitNam As String

    Public SE As Single
    Public SelectedFanTypeName As String
    Public SelectedEsecuzName As String
    Public Selected_NumOfCoils_Name As String
    Public SelectedModelName As String
    Public SelectedMotorTypeName As String

    Public BKCOL As Int16
    Public ForSave As Int16  ' mARKS IF FILE CALC DATA (TAB1) HAS ALTERED TO BE SAVED
    Public File_Is_for_Save_TEXTS As Int16
    Public File_Is_for_Save_PDF As Int16
    Public File_Is_for_Save_PDF2 As Int16


    Public RevisioCalc As Int16

    Public ProjArchiv As String

    Public SySinf As SySinfData

    ''' <summary>
    ''' This is 9 x 6 x 5 = 270 entries. Elements start at 0, so the neutral factor 1 described in
    ''' the note has to be written explicitly.
    ''' </summary>
    Public FattPressEst_CRS_OnMaxM3h(8, 5, 4) As Single ' = Maggiorazione della pressione stimata sulla base della Aeraulica Massima del mobile. Vale 1 se non si conosce la Aeraulica richiesta.
    Public FattPressEst_CRSL_OnMaxM3h(8, 5, 7) As Single ' = Maggiorazione della pressione stimata sulla base della Aeraulica Massima del mobile. Vale 1 se non si conosce la Aeraulica richiesta.
    ''' <summary>
    ''' This is 12 x 4 x 6 x 7 = 2,016 entries, starting at 0 like the other FattPressEst tables.
    ''' </summary>
    Public FattPressEstM3OnMaxM3hMT(11, 3, 5, 6) As Single ' = Maggiorazione della pressione stimata sulla base della Aeraulica Massima del mobile. Vale 1 se non si conosce la Aeraulica richiesta.
    Public FattPressEst_CRC_OnMaxM3h(6, 6, 9) As Single ' = Maggiorazione della pressione stimata sulla base della Aeraulica Massima del mobile. Vale 1 se non si conosce la Aeraulica richiesta.
    ''' <summary>
    ''' This is 11 x 9 x 10 = 990 entries, all 0 until loaded.
    ''' </summary>
    Public FattPressEst_CRC_ECM_OnMaxM3h(10, 8, 9) As Single ' = Maggiorazione della pressione stimata sulla base della Aeraulica Massima del mobile. Vale 1 se non si conosce la Aeraulica richiesta.
    Public FattPressEst_CRT_OnMaxM3h(3, 6) As Single ' = Maggiorazione della pressione stimata sulla base della Aeraulica Massima del mobile. Vale 1 se non si conosce la Aeraulica richiesta.
    Public FattPressEst_CRT_ECM_OnMaxM3h(3, 3) As Single ' = Maggiorazione della pressione stimata sulla base della Aeraulica Massima del mobile. Vale 1 se non si conosce la Aeraulica richiesta.


    ''' <summary>
    ''' A new InpDatOffer has every flag at 0 and every string as Nothing. The flags hold 1 or 0 as
    ''' Int16, not as Boolean.
    ''' </summary>
    Public Structure InpDatOffer
        '--- Data inerent entire offer quotation
        ' Arranged in grid offer quotation the variables having in name "j"
        Public NumOfPositions As Int16  ' NumOfPositions viene solamente scritto per memorizzare il numero di posizioni, ma, durante la contrwazione dell'archivio, esso è contato all'atto della scrittura dell'archivio. Può valere 0 quando l'archivio è ottenuto da VENTCALC : Consente di usarlo per stampe ed elaborazionI.
        Public StampoPrezGross As Int16  ' 1, 0
        Public StampoPrezNet As Int16  ' 1, 0
        Public PrintDatiTec As Int16  ' 1, 0
        Public StampoCondiz As Int16  ' 1, 0
        Public Dat As String
        Public Customer As String
        Public Agente As String
        Public Job As String
        Public NumOff As String
        Public ScontoInp As String
        Public StampoDescr As Int16  ' 1, 0
        Public StampoIntestaz As Int16  ' 1, 0
        Public ProgramName As String
        Public ProgramVersion As String
        Public StampoDISE As Int16


        Public OrderNum As String
    End Structure

    ''' <summary>
    ''' inp and Values_For_Proj_Saving are sized from this constant, giving 201 rows, 0..200.
    ''' </summary>
    Public Const Max_Positions As Int32 = 200
    Public InOff As InpDatOffer

    Public Const FileAcsry As Int16 = 177

    Public ArchivRecordLength As Int32



    Public NumAcc As Int16 ' = NumOfAccRecords
    Public Const MaxNumAcc As Int16 = 1000


    ''' <summary>
    ''' Prices and sizes are held as text. CSng or CDbl on an empty field throws
    ''' InvalidCastException, so empty values need handling before any arithmetic. The structure
    ''' holds no arrays, so an assignment copies the whole line.
    ''' </summary>
    Public Structure AccessorLine
        ' Un accessore può essere dato da una o due o piò righe descritte ed accorpate..
        Public RowPos As Int16
        Public INTERNAL_CODE As Int16
        Public GARREREL As String   ' -> Occhio serve anche per creare il rtf dati tecnici
        Public sytanix As String   ' -> Occhio serve anche per creare il rtf dati tecnici
        Public rensanex As String   ' -> Occhio serve anche per creare il rtf dati tecnici
        Public DESCR As String
        Public SERIE As String
        Public SIGLA As String
        Public PARTE As String
        Public VERS As String
        Public Sizes2T_CRT As String 'New in CVP ; CVP SET
        Public Sizes2T_CRR As String  'New in CVP ; CVP SET
        Public Sizes2T_SLIM As String 'New in CVP ; CVP SET
        Public Sizes2T_CRC As String  'New in CVP ; CVP SET ; New 2pipes in CRT,CRR,CRC,CRR
        Public Sizes4T_CRT As String 'New in CVP ; CVP SET ; New add 4pipes in CRT,CRR,CRC,CRR
        Public Sizes4T_SLIM As String 'New in CVP ; CVP SET ; New add 4pipes in CRT,CRR,CRC,CRR
        Public Sizes4T_CRC As String 'New in CVP ; CVP SET ; New add 4pipes in CRT,CRR,CRC,CRR
        Public SIZE1 As String
        Public SIZE2 As String
        Public SIZE1CRR As String   'CRS SET
        Public SIZE2CRR As String   'CRS SET
        Public SIZE1FSL As String   'CFR SET
        Public SIZE2FSL As String   'CFR SET
        Public SIZE1SK As String   'SK SET
        Public SIZE2SK As String   'SK SET
        Public SIZE1MT As String   'MTO SET
        Public SIZE2MT As String   'MTO SET
        Public SIZE1CCN As String   'CCN SET
        Public SIZE2CCN As String   'CCN SET
        Public APPLAYTO As String
        Public Prezzo As String
        Public prezzo2 As String ' ( = %1 )
        Public prezzo3 As String ' ( = %2 )
        Public PriceJalrarel As String
        Public PriceCMLSpanish As String
        Public IsForMelremex As String
        Public SIGLA_USER As String
        Public ORDINAM As String  '(Non utilizzato in Sablist.vb)
        Public Price_SYROTOR_D As String  '(Non utilizzato in Sablist.vb ma utilizzato per fare l'Import di AccLins())
    End Structure

    Public AccLin As AccessorLine
    Public AccLin_MELREMEX() As String
    Public AccLin_NEW() As String
    ''' <summary>
    ''' Declared without bounds, so it stays Nothing until a ReDim. ReDim without Preserve discards
    ''' any lines already loaded.
    ''' </summary>
    Public AccLins() As AccessorLine

    Public MainFontName As String
    Public MainFontSize As Int16
    Public MainFontBold As Int16
    Public MainFontItalic As Int16


    Public PermittedLingua As Boolean


    Private xPROG_USER As String
    Public Property PROG_USER() As String
        Set(ByVal Value As String)
            xPROG_USER = Value
        End Set
        Get
            Return xPROG_USER
        End Get
    End Property

    Public User_Internal As Boolean
    Public User_Internal_MELREMEX As Boolean = False

    Public GCP As Single '== Portata Personalizzata Gruppo Continuo

    Public ProgressShown As Boolean


    ''' <summary>
    ''' Indices run 0..17 only, so ERROR_CODES values above 17 cannot index these arrays directly.
    ''' </summary>
    Public ErrProvdMessage(17) As String
    Public ErrProvd2Message(17) As String

    Private x_FANCOIL_SELECTION_ERROR_CODE As Int32 = 0
    ''' <summary>
    ''' It starts at 0, which is ERROR_CODES.NO_ERROR. It is Int32, the underlying type of
    ''' ERROR_CODES, so enum values store without conversion.
    ''' </summary>
    Public Property FANCOIL_SELECTION_ERROR_CODE() As Int32
        Set(ByVal Value As Int32)
            x_FANCOIL_SELECTION_ERROR_CODE = Value
        End Set
        Get
            Return x_FANCOIL_SELECTION_ERROR_CODE
        End Get
    End Property

    ''' <summary>
    ''' These are Public fields, not Const, so their text can be reassigned at run time.
    ''' </summary>
    Public MODEL_BY_COIL_NOT_AVAILABLE As String = "MODEL BY COIL NOT AVAILABLE"
    Public OUT_OF_AIRFLOW_RANGE_ERROR_MESSAGE As String = "OUT OF AIRFLOW RANGE"
    ''' <summary>
    ''' Replaces every occurrence of each jalrarel entry with the hita entry at the same index. It
    ''' works through the table in index order, on text already changed by earlier entries. The loop
    ''' runs to jalrarel's upper bound and reads hita at the same index, so both tables must stay the
    ''' same length and aligned. Contains and Replace are case-sensitive ordinal calls that ignore
    ''' Option Compare Text, which is why upper-case and mixed-case spellings appear as separate
    ''' entries. The result is always a String, even though the function is typed As Object. With
    ''' the current table, a Nothing argument throws NullReferenceException at Contains.
    ''' </summary>
    Public Function SUBST(ByVal S As String) As Object
        Dim I As Int16
        For I = 0 To jalrarel.GetUpperBound(0)
            If S.Contains(jalrarel(I)) Then S = S.Replace(jalrarel(I), hita(I))
        Next
        Return S
    End Function
    ''' <summary>
    ''' The order matters, and a call is not idempotent. "RFH" becomes "HRFH", and a second pass
    ''' over that output gives "HHRFH". Pass each source string through once.
    ''' </summary>
    Public jalrarel() As String = {"YFC", "YHK", "RFH", "YHP", "Jalrarel", "Y O R K", "JALRAREL"}
    Public hita() As String = {"HFC", "HKK", "HRFH", "HHP", "Draviria", "H I T A C H I", "DRAVIRIA"}
    Public CoilIdxEcoH2o As Int16 '== Variabile che contiene l'identificativo UNICO della batteria eco. applicata (correntemente dalla 36 in poi.

    Public CalcH2OOttim As Int16 '==Set Qw tale da avere il RH=0
    Public EcoCoilsTypeoutput As Int16 '== Variabile destinata a contenere il tipo di output delle batt. eco. in funz. del tipo di pannello richiesto.
    Public yPrimFun As Int16 '== Variabile contenente la coordinate di riga del primo funzionamento
    Public ySecFun As Int16 '== Variabile contenente la coordinate di riga del Secondo funzionamento
    Public ISDLL As Boolean  ' false=>.exe, true=>.dll

    Public IsDLL_TEST As Boolean

    Private xERROR_MESSAGE As String
    Public Property ERROR_MESSAGE() As String
        Set(ByVal Value As String)
            ' The <> test follows Option Compare Text, so a value that differs only in letter case
            ' is not logged. Nothing compares equal to "", so clearing an unset message is not
            ' logged either. And does not short-circuit, but both operands are plain Booleans. The
            ' field is stored whatever happens to the logging.
            If ISDLL And DO_LOG_MESSAGES_OUTPUT Then
                If Value <> xERROR_MESSAGE Then Utils.AddTo_LOG_MESSAGES("ERROR MESSAGE = " & Value)
            End If
            xERROR_MESSAGE = Value
        End Set
        Get
            Return xERROR_MESSAGE
        End Get
    End Property

    Private x_er As String
    Public Property FANCOIL_SELECTION_ERROR_MESSAGE() As String
        Set(ByVal Value As String)
            ' Same rules as ERROR_MESSAGE. It logs only in DLL mode with DO_LOG_MESSAGES_OUTPUT
            ' on, only when the value changes by more than letter case, and with the prefix "er =
            ' ".
            If ISDLL And DO_LOG_MESSAGES_OUTPUT Then
                If Value <> x_er Then Utils.AddTo_LOG_MESSAGES("er = " & Value)
            End If
            x_er = Value
        End Set
        Get
            Return x_er
        End Get
    End Property

    Public WordUnavailableMsg As String
    Public ExcelUnavailableMsg As String
    Public Const Unavailable_NOT_TESTED As String = "NOT_TESTED"


    Public ActualPos As Int16
    Public LastTxts As Int32

    Public NumOfRows As Short
    Public ModulePath As String

    Public ThisSizeNumberOfModels As Int16
    Public MainCoilClass As Int16
    Public AdditionalCoilClass As Int16


    Public Static_Press_From_Dll_Input As Single
    Public ResamaxModel_From_Dll_Input As Integer
    Public Path_Of_Database_from_DLL As String
    Public LOG_MESSAGES As String
    Public DO_LOG_MESSAGES_OUTPUT As Boolean
    Public ColdWaterFlow_ls As Single
    Public HotWaterFlow_ls As Single


    Public CalcGrid_LandScape As Boolean
    Public LeavingAirTemp As Single
    Public Condensed_water As Single


    Public idxRaffText As Int16
    Public idxRAFFREDD As Int16
    Public idxRaffPR As Int16
    Public idxRaffPS As Int16
    Public idxRaffM3h As Int16
    Public idxRaffDbA As Int16
    Public idxRaffTS As Int16
    Public idxUR1 As Int16
    Public idxTH As Int16
    Public idxRaffTE As Int16
    Public idxRaffITU As Int16
    Public idxRaffIQW As Int16
    Public idxRaffIDPW As Int16

    Public idxRISCALD As Int16
    Public idxRiscPS As Int16
    Public idxRiscM3h As Int16
    Public idxRiscDbA As Int16
    Public idxRiscTS As Int16
    Public idxRiscTE As Int16
    Public idxRiscITU As Int16
    Public idxRiscIQW As Int16
    Public idxRiscIDPW As Int16

    Public NumberOfExternalPressures As Int16

    Private x_Melremex_G3_Filter As Boolean
    Public Property Melremex_G3_Filter() As Boolean
        Set(ByVal Value As Boolean)
            x_Melremex_G3_Filter = Value
        End Set
        Get
            Return x_Melremex_G3_Filter
        End Get
    End Property

    Private x_Melremex_Special_Speed As Boolean
    Public Property Melremex_Special_Speed() As Boolean
        Set(ByVal Value As Boolean)
            x_Melremex_Special_Speed = Value
        End Set
        Get
            Return x_Melremex_Special_Speed
        End Get
    End Property

    Private x_Melremex_Special_Height As Boolean
    Public Property Melremex_Special_Height() As Boolean
        Set(ByVal Value As Boolean)
            x_Melremex_Special_Height = Value
        End Set
        Get
            Return x_Melremex_Special_Height
        End Get
    End Property

    Private x_Melremex_RETURN_AIR_SIDE As Integer
    Public Property Melremex_RETURN_AIR_SIDE() As Integer
        Set(ByVal Value As Integer)
            x_Melremex_RETURN_AIR_SIDE = Value
        End Set
        Get
            Return x_Melremex_RETURN_AIR_SIDE
        End Get
    End Property

    Private x_Melremex_Without_Filter As Boolean
    Public Property Melremex_Without_Filter() As Boolean
        Set(ByVal Value As Boolean)
            x_Melremex_Without_Filter = Value
        End Set
        Get
            Return x_Melremex_Without_Filter
        End Get
    End Property

    ''' <summary>
    ''' This is the highest index, not a count. The idx_CRC_MELREMEX_ values below are distinct and
    ''' cover 0..12 exactly. Return_Bottom is 1 and Return_Front is 2, which is not the order they
    ''' are listed in.
    ''' </summary>
    Public CRC_Melremex_NumOf As Integer = 12
    Public idx_CRC_MELREMEX_RETURN_AIR_SIDE As Integer = 0
    Public idx_CRC_MELREMEX_Return_Front As Integer = 2
    Public idx_CRC_MELREMEX_Return_Bottom As Integer = 1
    Public idx_CRC_MELREMEX_Uncased As Integer = 3
    Public idx_CRC_MELREMEX_SPEED As Integer = 4
    Public idx_CRC_MELREMEX_Standard_Speed As Integer = 5
    Public idx_CRC_MELREMEX_Special_Speed As Integer = 6
    Public idx_CRC_MELREMEX_FILTER As Integer = 7
    Public idx_CRC_MELREMEX_Standard_filter As Integer = 8
    Public idx_CRC_MELREMEX_G3_filter As Integer = 9
    Public idx_CRC_MELREMEX_CONNECTION As Integer = 10
    Public idx_CRC_MELREMEX_LeftSide As Integer = 11
    Public idx_CRC_MELREMEX_RightSide As Integer = 12
    ''' <summary>
    ''' This is sized from CRC_Melremex_NumOf after that field is set to 12, because field
    ''' initialisers run in declaration order. It gets 13 slots, 0..12, one per idx_CRC_MELREMEX_
    ''' value. Changing CRC_Melremex_NumOf later does not resize it.
    ''' </summary>
    Public DescrOfVERSIONS_CRC_Melremex(CRC_Melremex_NumOf) As String

    Public CCN_Melremex_idxFilter As Integer = 0
    Public CCN_Melremex_idxFilter_1 As Integer = 1
    Public CCN_Melremex_idxFilter_2 As Integer = 2
    Public CCN_Melremex_idxHeight As Integer = 3
    Public CCN_Melremex_idxHeight_1 As Integer = 4
    Public CCN_Melremex_idxHeight_2 As Integer = 5
    Public CCN_Melremex_idxSpeedRange As Integer = 6
    Public CCN_Melremex_idxSpeedRange_1 As Integer = 7
    Public CCN_Melremex_idxSpeedRange_2 As Integer = 8
    Public CCN_Melremex_idxCONNECTION As Integer = 9
    Public CCN_Melremex_idxLeftSide As Integer = 10
    Public CCN_Melremex_idxRightSide As Integer = 11
    ''' <summary>
    ''' This equals the highest index (idxRightSide = 11), not the number of entries. ReDim
    ''' DescrOfVERSIONS_CCN_Melremex(CCN_Melremex_NumOf) gives the 12 slots, 0..11, that these
    ''' indices need.
    ''' </summary>
    Public CCN_Melremex_NumOf As Integer = 11

    Public ATLAS_PROGRAM_VERSION As Boolean = False
    Public DPW_CHART As Boolean = False

    ''' <summary>
    ''' Only SECTION has an explicit value. Every other member is its predecessor plus one:
    ''' ENGLISH_SAB = 1, ITALIAN_SAB = 2, up to ENGLISH_DRAVIRIA = 71. Inserting or removing a
    ''' member shifts every member after it.
    ''' </summary>
    Public Enum Texts_Fields
        SECTION = 0 ' True=Section, False=Row text
        ENGLISH_SAB
        ITALIAN_SAB
        GERMAN_SAB
        FRENCH_SAB
        SPANISH_SAB
        PORTUG_SAB
        POLISH_SAB
        SERB_SAB
        CZECH_SAB
        RUSSIAN_SAB
        ROCAENGL_DBF
        ROCAFRNC_DBF
        JALRAREL_ITAL
        JALRAREL_ENGL
        JALRAREL_RUSS
        Jalrarel_French
        Jalrarel_Spanish
        Jalrarel_German
        ROVER_DBF
        ENGLISH_OEM
        ITALIAN_OEM
        SPANISH_OEM
        GERMAN_OEM
        FRENCH_OEM
        PORTUG_OEM
        RUSSIAN_OEM
        FAIR_FRENCH
        FAIR_ENGL
        PORTUG_FAIR
        FLK_ENGLISH
        ENGLISH_TRN
        ITALIAN_TRN
        GERMAN_TRN
        FRENCH_TRN
        SPANISH_TRN
        POLISH_TRN
        PORTUGUESE_TRN
        RUSSIAN_TRN
        ENGLISH_SYTANIX
        ITALIAN_SYTANIX
        FRENCH_SYTANIX
        SPANISH_SYTANIX
        GERMAN_SYTANIX
        DUTCH_SYTANIX
        OBREVEL_ENGL
        OBREVEL_RUSSIAN
        ENGLISH_MTA
        ITALIAN_MTA
        GERMAN_MTA
        FRENCH_MTA
        ENGLISH_WELNOTIA
        GERMAN_WELNOTIA
        ENGLISH_CYBETEC
        ENGLISH_ZENVORO
        FRENCH_ZENVORO
        GERMAN_ZENVORO
        ENGLISH_ZENROBEX
        ITALIAN_ZENROBEX
        GERMAN_ZENROBEX
        FRENCH_ZENROBEX
        ENGLISH_MILAZO
        ITALIAN_MILAZO
        GERMAN_MILAZO
        FRENCH_MILAZO
        GERMAN_SYROTOR
        ENGLISH_CARRIER
        ITALIAN_CARRIER
        GERMAN_CARRIER
        FRENCH_CARRIER
        SPANISH_CARRIER
        ENGLISH_DRAVIRIA
    End Enum
    Public Enum PriceFactorCodes
        SAB = 0
        FAIR = 1
        rensanex = 2
        JalrarelItal = 3
        JalrarelEng = 4
        SabFrench = 5
        CMLSpanish = 6
        JalrarelRussian = 7
    End Enum
    ''' <summary>
    ''' Explicit values 0..6 line up by position with PriceFactorCodes 0..6, from SAB to CMLSpanish.
    ''' There is no counterpart to JalrarelRussian = 7.
    ''' </summary>
    Public Enum PriceIndex
        PREZZO_SAB = 0
        PREZZO_FAIR = 1
        PREZZO_rensanex = 2
        PREZZO_Jalrarel = 3
        PREZZO_JalrarelEng_ANNULLATO = 4
        PREZZO_SabFrench_ANNULLATO = 5
        PREZZO_CMLSpanish = 6
    End Enum

#Region "DEFINIZIONE_VARI"

    ''' <summary>
    ''' The array fields are Nothing until Initialize runs, so call it before indexing. Initialize
    ''' uses ReDim without Preserve, so calling it again replaces the arrays with fresh zero-filled
    ''' ones. Copying the structure copies only the array references, so the copy and the original
    ''' share the same arrays.
    ''' </summary>
    Public Structure OneSpeedData
        ' Realmente visualizzata in Calc2 e contenente i risultati del calcolo.
        Public Sub Initialize()
            ' Each array gets indices 0..6, which is seven entries.
            ReDim AirFlow(6)
            ReDim AirFlowReal(6)
            ReDim AirFlowRealHeating(6)
            ReDim dBa(6)
            ReDim TotalP(6)
            ReDim SensP(6)
            ReDim RiscP(6)

        End Sub
        Public AirFlow() As Single  ' Realmente visualizzata in Calc2 e contenente i risultati del calcolo.
        Public AirFlowReal() As Single  ' Realmente visualizzata in Calc2 e contenente i risultati del calcolo.
        Public AirFlowRealHeating() As Single  ' Realmente visualizzata in Calc2 e contenente i risultati del calcolo.
        Public MotorW As Single
        Public NoiseRating As Single
        Public NoiseCriteria As Single
        Public ThrowDistanceHeating As Single
        Public ThrowDistanceCooling As Single
        Public dBa() As Single
        Public FiltEff As Single
        Public TotalP() As Single
        Public SensP() As Single
        Public RiscP() As Single
    End Structure



    ''' <summary>
    ''' Initialize allocates SP as nine OneSpeedData values whose own arrays are still Nothing, so
    ''' each SP(i).Initialize() must also run. DIMENSION is set to "" rather than left as Nothing.
    ''' </summary>
    Public Structure OneSizeData
        '(i)

        Public Sub Initialize()
            ReDim Nam(6)
            ReDim LungOfMob(6)
            ReDim ProfOfMob(6)
            ReDim SP(8)
            ReDim FattPressEstKw(3)
            ReDim FattPressEstM3(3)
            FattPressEstM3 = New Single() {1, 1, 1, 1}
            DIMENSION = ""

        End Sub

        Public ModelIndex As Short
        ''' <summary>
        ''' VBFixedArray only declares the bound used by VB file I/O and does not allocate anything.
        ''' These bounds must match the ReDim bounds in Initialize: 6, 6, 6, 8, 3 and 3.
        ''' </summary>
        <VBFixedArray(6)> Public Nam() As String
        <VBFixedArray(6)> Public LungOfMob() As Short
        <VBFixedArray(6)> Public ProfOfMob() As Short
        <VBFixedArray(8)> Public SP() As OneSpeedData
        Public MinQw As Single  '=(Min Capacity - Riscaldamento (Qw Min). Unita di misura = "Liters/hr".
        Public MaxQw As Single  '=(Max Capacity - Riscaldamento (Qw Max). Unita di misura = "Liters/hr".
        <VBFixedArray(3)> Public FattPressEstKw() As Single  ' = Maggiorazione della pressione stimata sulla base della Potenza assorbita dal Ventilatore. Vale 0 se non si conosce la Potenza Richiesta. Vale 4 se l'unità si muove in velocità cuscinetto.
        <VBFixedArray(3)> Public FattPressEstM3() As Single  ' = Maggiorazione della pressione stimata sulla base della Aeraulica Massima del mobile. Vale 1 se non si conosce la Aeraulica richiesta. In Gamma Misura la aeraulica massima è 1700 m3/h. 
        Public DIMENSION As String        'Contiene le misure principali del mobile (Lunghezza,profondità, Altezza).
    End Structure

    ''' <summary>
    ''' Initialize gives SZ 13 entries (0..12), each of which still needs its own Initialize. It
    ''' gives AltOfMob 7 entries and ExtPress 26. A full set-up runs FCDatTab.Initialize, then
    ''' OneSizeData.Initialize on each SZ entry, then OneSpeedData.Initialize on each SP entry. That
    ''' is 13 x 9 = 117 speed records per series.
    ''' </summary>
    Public Structure FCDatTab

        '== Struttura contenente la matrice principale di tutti i dati del mobile.
        Public Sub Initialize()
            ReDim SZ(12)
            ReDim AltOfMob(6)
            ReDim ExtPress(25)

        End Sub


        Public Model As String '== Contiene il nome del mobile.
        Public SZ() As OneSizeData  ' = 2 ipotetiche e più potrebbero essere le altezze considerate..
        Public AltOfMob() As Short '== Quanti tipi di altezza vanno previsti, meno quella per altezze inferiori e variabile, un minimo di 1 con un Max di 3.
        Public ExtPress() As Single  ' Contiene le Pressioni Esterne Standard ammesse per il mobile
    End Structure

    ''' <summary>
    ''' Indices run 0..7, one per PriceFactorCodes value, and the same holds for CurrencyNames.
    ''' </summary>
    Public PriceFactorVals(7) As Single
    Public CurrencyNames(7) As String

    ''' <summary>
    ''' There is one entry per index 0..NumOfSeries (26 entries), so every srs value from 1 to 25
    ''' indexes it directly. Index 0 matches no srs member. The arrays inside each entry stay
    ''' Nothing until FC(i).Initialize() runs.
    ''' </summary>
    Public FC(NumOfSeries) As FCDatTab
    Public Shown_FanTypes_Codes(NumOfSeries) As Int16
    '== Contiene il tipo di struttura fancoil scelto dall'utente.
    'QUALI FUN: (Risc=1, Raff=2, RaffRisc=3, RiscRaff=4, RaffRisc_dm3h=5, RiscRaff_dm3h=6) x QualiFun

    Public Texts_Field(20) As Int16
    Public Texts_Field_2(20) As Int16
    Public Texts_Field_ALT(20) As Int16
    Public LangNamesShown(20) As String
    Public LangNamesCode(20) As String
    Public CoilOption_Items(8) As String

    Public WITHOUT_PRICES As Boolean = False

    Public PROG_USER2 As String = ""

    Public NamesOfSeries(NumOfSeries) As String
    ''' <summary>
    ''' The CVP tables share the bounds (1, 4, 21), and CVP_Price adds a fourth index of 0..1.
    ''' DescrOfVERSIONS_CVP, CVP_CodeOf and GROUP_VERSION_CVP have 5 slots, 0..4, matching the
    ''' second CVP bound.
    ''' </summary>
    Public CVP_Price(1, 4, 21, 1) As Double
    Public CVP_MODEL(1, 4, 21) As String
    Public CVP_MODEL_GARREREL(1, 4, 21) As String
    Public CVP_CodiceMagaz(1, 4, 21) As String
    Public CVP_MODEL_DESCR_BY_EXECUTION(1, 21) As String
    Public CVP_DIMENSION(1, 4, 21) As String
    ''' <summary>
    ''' Each table is 6 x 64. The first bound, 0..5, matches DescrOfVERSIONS_CFF, CFF_CodeOf and
    ''' GROUP_VERSION_CFF.
    ''' </summary>
    Public CFF_Price(5, 63) As Double
    Public CFF_MODEL_GARREREL(5, 63) As String
    Public CFF_CodiceMagaz(5, 63) As String

    Public NumModel(NumOfSeries) As Int16
    ''' <summary>
    ''' This is 2 x 12 x 2 x 10 x 6 x 12 = 34,560 CERTIF_Data records of three Singles each. That is
    ''' about 415 KB, allocated when the module initialises and all zero until filled.
    ''' </summary>
    Public CERTIF_VALS(1, 11, 1, 9, 5, 11) As CERTIF_Data

    Public DescrOfVERSIONS_CFR_CFRECM(3) As String

    Public DescrOfVERSIONS_CRRECM(2) As String
    Public DescrOfVERSIONS(6) As String
    Public DescrOfVERSIONS_CVP(4) As String

    Public CVP_CodeOf(4) As Int16 ' 1=101, 2=102, ecc...
    Public DescrOfVERSIONS_CFF(5) As String
    Public CFF_CodeOf(5) As Int16 ' 1=101, 2=102, ecc...
    Public GROUP_VERSION_CFF(5) As Int32 ' 1=101, 2=102, ecc...
    Public GROUP_VERSION_CVP(4) As Int32 ' 1=101, 2=102, ecc...

    Public DescrOfVERSION_MT(4) As String

    Public SkDescrOfVERSIONS(4) As String ' Non le descrizioni delle versioni di SK ma serve piuttosto per controllare cosa comprare e cosa non comprare. Nella versione attuale non si può comprare assemblato in quanto questo è incompatibile con la richiesta del mobile senza valvole. CHF and Euro.
    Public Sk_ECM_DescrOfVERSIONS(4) As String ' Non le descrizioni delle versioni di SK ma serve piuttosto per controllare cosa comprare e cosa non comprare. Nella versione attuale non si può comprare assemblato in quanto questo è incompatibile con la richiesta del mobile senza valvole. CHF and Euro.
    Public SKJ_ECM_DescrOfVERSIONS(4) As String ' Non le descrizioni delle versioni di SK ma serve piuttosto per controllare cosa comprare e cosa non comprare. Nella versione attuale non si può comprare assemblato in quanto questo è incompatibile con la richiesta del mobile senza valvole. CHF and Euro.
    Public DescrOfVERSIONS_CCN_FAIR(2) As String ' Non le descrizioni delle versioni di SK ma serve piuttosto per controllare cosa comprare e cosa non comprare. Nella versione attuale non si può comprare assemblato in quanto questo è incompatibile con la richiesta del mobile senza valvole. CHF and Euro.
    Public DescrOfVERSIONS_CRS_MELREMEX(3) As String ' Non le descrizioni delle versioni di SK ma serve piuttosto per controllare cosa comprare e cosa non comprare. Nella versione attuale non si può comprare assemblato in quanto questo è incompatibile con la richiesta del mobile senza valvole. CHF and Euro.

    Public ModelSizes_CRSL_ECM(10) As Short
    Public ModelSizes(10) As Short
    Public ModelNames(10) As String
    Public ModelNamesPlus(10) As String
    ''' <summary>
    ''' This is 11 x 7. The second bound matches OneSizeData.Nam (0..6), as ThisSizeModels does.
    ''' </summary>
    Public Full_ModelNames(10, 6) As String
    Public ModelNums(10) As String

    Public VelocNam_CRC_ECM(20) As String
    Public VelocNam_CVP_ECM(20) As String
    Public VelocNam_CRC_CCN(5) As String
    Public VelocNam_CRS(5) As String
    Public VelocNam_CRS_ECM(20) As String
    Public VelocNam_CRS_ECM_19(20) As String
    Public VelocNam_CRSL_ECM_15(15) As String
    Public VelocNam_MTL_ECM_17(17) As String
    Public VelocNam_CRS_ECM_ResaMax(20) As String
    Public VelocNam_MTO(5) As String
    Public VelocNam_ATLAS(2) As String
    Public VelocNam_EXPORT(2) As String
    Public VelocNam_ATLAS_ECM(7) As String
    Public VelocNam_CRS_ECM_Scelta(6) As String
    Public VelocNam_EXPORT_ECM(7) As String
    Public Shown_Speeds(24) As String
    Public VelocNam(4) As String
    Public ShortVelocNam(3) As String


    '= Contine L'elenco non delle versioni effettivamente acquistabili, solo alcune sono acquistabili.
    Public ExecNam(6) As String
    Public ExecNamSK_4_options(4) As String ' = {"SK2f", "SK2v", "SK4f", "SK4v"}
    Public ExecNamSK_2_options(2) As String ' = {"SK2ff", "SK2vv"}
    ''' <summary>
    ''' There are nine entries (0..8), and each needs Initialize. Each entry then holds 7 x 10 x 26
    ''' x 7 = 12,740 prices.
    ''' </summary>
    Public Exec(8) As Execution

    ''' <summary>
    ''' Indices run 0..Max_Positions (201 entries). InpDatEachUnit holds only scalars, strings and
    ''' nested structures, so Dim u = inp(i) makes a full copy. Changes to u do not reach inp(i)
    ''' until u is assigned back.
    ''' </summary>
    Public inp(Max_Positions) As InpDatEachUnit

    Public PermittedFantypes(NumOfSeries) As Boolean 'Era chiamato DispFantyp().
    Public PermittedFantypesDLL(NumOfSeries) As Boolean 'Era chiamato DispFantyp().


    ''' <summary>
    ''' This is 26 x 13 x 7 = 2,366 CoilData records. The bounds 12 and 6 are the same as
    ''' FCDatTab.SZ (0..12) and OneSizeData.Nam (0..6).
    ''' </summary>
    Public batter(NumOfSeries, 12, 6) As CoilData


    '#################################################################################
    ' Coil Class Definitions
    ' --------------------------------
    '  - 1-Standard Power Coil
    '  - 2-High Power Coil
    '  - 3-Additional Standard Power Coil
    '  - 4-Additional High Power Coil
    Public Enum Coil_Class As Int16
        Standard = 1
        HighPower = 2
    End Enum
    ''' <summary>
    ''' StandardPower and HighPower equal Coil_Class.Standard and Coil_Class.HighPower (1 and 2).
    ''' NotPresent = 0 is also what a fresh Int16 array holds.
    ''' </summary>
    Public Enum XLS_SINGLE_CoilClass As Int16
        NotPresent = 0
        StandardPower = 1
        HighPower = 2
        AdditionalStandardPower = 3
        AdditionalHighPower = 4
    End Enum
    ''' <summary>
    ''' This is 26 x 7 entries. A fresh array reads as XLS_SINGLE_CoilClass.NotPresent everywhere.
    ''' </summary>
    Public CoilClassInXLS(NumOfSeries, 6) As Int16
    '#################################################################################


    Public ThisSizeModels(6) As String ' Contiene un codice di 4 caratteri tipo FS6B oppure di 5/6 tipo FS20a, FS18.
    Public ThisSizeCoilTypes(6) As Int16 ' = DatiStd
    ''' <summary>
    ''' Indices run 0..12, the same range as FCDatTab.SZ.
    ''' </summary>
    Public EachSizeAllModelsName(12) As String ' -- Tutti i nomi di una standard
    Public ThisSizeMainCoilClasses(6) As Int16 '.Main
    Public ThisSizeAdditionalCoilClasses(6) As Int16 '.Additional


    ' < -- Righe di descrizione del programma :
    Public l1Txt(NumOfSeries - 1) As String
    Public l2Txt(NumOfSeries - 1) As String
    Public l3Txt(NumOfSeries - 1) As String
    Public L1Msg(NumOfSeries - 1) As String


#End Region

#Region "DEFINIZIONE_RECORD_E_TYPES"

    ''' <summary>
    ''' Explicit values 1..6 match the list noted above Shown_FanTypes_Codes. 0, the default of a
    ''' new InpDatEachUnit.QualiFun, matches no member.
    ''' </summary>
    Public Enum QualiFun
        Risc = 1
        Raff = 2
        RaffRisc = 3
        RiscRaff = 4
        RaffRisc_dm3h = 5
        RiscRaff_dm3h = 6
    End Enum
    ''' <summary>
    ''' Risc and Raff share the values 1 and 2 with QualiFun.Risc and QualiFun.Raff.
    ''' </summary>
    Public Enum Funct
        Risc = 1
        Raff = 2
    End Enum

    Public Structure DatiFunz
        ' Accoglie i dati delle prestazioni ottenute.
        Public PRI As Single
        Public PR As Single
        Public PSI As Single
        Public PS As Single
        Public TS As Single
        Public TE As Single
        Public ITU As Single
        Public IQWI As Single
        Public IQW As Single
        Public IDPWI As Single
        Public IDPW As Single
        Public Safety As Single
    End Structure

    Public Structure IAQdata
        '(AND DETAILS AND REMINDER)
        '- frequence code :"f"
        '- Summer work during year percentage:"FR"
        '- Operating hours per year: "n"
        '- Qfresh air: "q"
        '- People: "P"
        '- SmokPerc: SMOKING PERCENTAGE 
        '- Air required Cx 
        '- Clean air Cres q/P
        '- Clean air Ccss CssReq
        '- Clean air CssReq
        '- f.cres.promx CssReq
        '- f.css.promx CssReq
        '- Ev ventilation volume
        '- tps 
        '- Temperature Ambiance: TiAMB: ambiance air inlet temperature 


        Public a As Single
        Public b As Single
        Public Cx As Single
        Public Css As Single
        Public CssReq As Single
        Public Ev As Single
        Public f As Single
        Public n As Single
        Public NGo As Single
        Public P As Single
        Public Q As Single
        Public Qi As Single
        Public Qv As Single
        Public QvDivQ As Single
        Public SigH As Single
        Public SmokP As Single
        Public FR As Single
        Public TipAmb As Single


    End Structure


    Public Structure InpDatEachUnit
        ' Accoglie i dati di input relativi alla singola offerta (sia il mobile, sia il mobile
        ' potrebbe riproporsi).

        Public NumUnit As Int16
        Public Esecuz As Int16
        Public FanType As Int16
        Public QualiFun As Int16
        Public NumOfCoils As Int16   '==Number Of Installed coils     (Numero di Batterie montate)
        Public IsSensPower As Int16  '0=Full Power, 1=Sensible Power
        Public MotorType As Int16 ' Codice della velocitˆ
        Public ResaMax As Int16 ' Codice della Resa Massima
        Public ResaMaxModel As Int16 ' Codice della Resa Massima
        Public speed As Int16 ' Codice della velocitˆ
        Public PowerDat As Int16
        Public WaterDat As Int16
        Public AirDat As Int16
        Public AccSelected As String '== A 6 Postions character variable to put elementwise the selected (1) or not selected (0) accessor.
        Public Posiz As String
        Public SelectedUnit As Int16

        Public Scelto As Int16  ' non era inizializzata e rappresentava indice selez fanc
        Public UR1 As Single
        Public TH As Single
        Public IAQ As IAQdata '== Dato di Input di salvezza corrisp.
        Public free1 As String
        Public Risc As DatiFunz
        Public Raff As DatiFunz

        Public ProgramName As String
        Public ProgramVersion As String
        Public CoilType As Int16      '== Coil Type
        Public mdIdx As Short       '--Index of interested EacpSpedValues record.

        Public GlycolConcIdx As Int16 ' From 0 (0%) to 20 (50%)
        Public ExtPressIdx As Int16 ' ExtPressIdx From 0 (0 Pa) to 22 ( 200 Pa) with +10 Pa steps.

        ' Added on 22 - 09 - 2010
        Public GrigliaSK As Short
        Public SelectSpeedValue As Short
        Public m3h As Single
        Public CoilOption As Short
        Public dBA As Single
        Public dBa_Dat As Short
        Public Filter As Short
        Public Height As Short
        Public SpeedRange As Short
        Public Plenum As Short

        Public AccSelected2 As String

        ' ----- Fine --------------------------------------------
        Public SELECTED_SPEED_COLUMN As Short
        Public Connection_Side As Short
        Public FirstSpeed_FILLED As Short
        Public LastSpeed_FILLED As Short
        Public FirstSpeed As Short
        Public LastSpeed As Short
        Public ActualSpeedIdx_of_Calc2 As Short


        Public SK_Version_MB As Short
        Public SK_Version_Eectric_Res As Short
        Public SK_Version_ELVIRA As Short

    End Structure

    Public Structure SavDatEachSpeed
        'Serve in Difetti.mdb
        Public RiscSpeed As Int16  '== Velocità corrispondente alla batteria di riscaldamento.
        Public RiscRows As Single
        Public Riscqw As Single
        Public RiscTU As Single
        Public Riscdpw As Single
        Public RiscPower As Single
        Public RiscPSE As Single
        Public RaffSpeed As Int16  '== Velocità corrispondente alla batteria di Raffrescamento.
        Public RaffRows As Single
        Public Raffqw As Single
        Public RaffTU As Single
        Public Raffdpw As Single
        Public RaffPower As Single
        Public RaffPSE As Single

        Public RiscLAT As Single
        Public RaffLAT As Single

        Public MotorW As Single 'Potenza assorbita dalla coppia di ventilatori.
        Public md As Single
        Public VOLT As Single
        Public ActualModelName As String ' Era short e indicava l'indice del modello attualmente analizzato e visualizzato nella tabella se variabile = 1 --> tabella per modelli singoli come CRS. >1 se tabella a tecnologia diversa tipo dual fan.
        Public SPEED_NAME As String
        Public PREZ As Single '== Valore visualizzato stampato o mandato in output Excel.
        Public AirFlowM3h As Single '== Portata dichiarata in m3h che può includere un fattore altitudine.
        Public CodiceMagaz As String '== Codice da inserire in sede di archiviazione del singolo mobile visualizzato

        Public DIMENSION As String

        Public RaffDBAp As Single
        Public RaffDBAp_in As Single
        Public RaffDBAp_out As Single

        Public RaffDBAW As Single
        Public RaffDBAW_in As Single
        Public RaffDBAW_out As Single

        Public RaffNoiseR As Single 'Noise Rating
        Public RaffNoiseCriteria As Single 'Noise Criteria
        Public RaffThrowDistance As Single 'Noise Criteria

        Public RiscDBAp As Single
        Public RiscDBAp_in As Single
        Public RiscDBAp_out As Single

        Public RiscDBAW As Single
        Public RiscDBAW_in As Single
        Public RiscDBAW_out As Single

        Public RiscNoiseR As Single 'Noise Rating
        Public RiscNoiseCriteria As Single 'Noise Criteria
        Public RiscThrowDistance As Single 'Noise Criteria

        Public ActualModelName_GARREREL As String
        Public Condensed_water As Single
        Public MODEL_DESCR_BY_EXECUTION As String


        ' ------------- This stay like they were. You can use
        Public VAL0 As Single
        Public VAL1 As Single
        Public VAL2 As Single
        Public VAL3 As Single
        Public VAL4 As Single
        Public VAL5 As Single
        Public VAL6 As Single
        Public VAL7 As Single
        Public VAL8 As Single
        Public VAL9 As Single
        ' ------------- This stay like they were. You can use
        Public STR0 As String
        Public STR1 As String
        Public STR2 As String
        Public STR3 As String
        Public STR4 As String
        Public STR5 As String
        Public STR6 As String
        Public STR7 As String
        Public STR8 As String
        Public STR9 As String
        ' ------------- This stay like they were. You can use
        Public INT0 As Int32
        Public INT1 As Int32
        Public INT2 As Int32
        Public INT3 As Int32
        Public INT4 As Int32
        Public INT5 As Int32
        Public INT6 As Int32
        Public INT7 As Int32
        Public INT8 As Int32
        Public INT9 As Int32


    End Structure

    ''' <summary>
    ''' Same fields, in the same order, as the leading part of SavDatEachSpeed, but without
    ''' MODEL_DESCR_BY_EXECUTION and the VAL, STR and INT fields. A change to a shared field needs
    ''' mirroring in both structures.
    ''' </summary>
    Public Structure SavDatEachSpeed_288


        'Serve in Difetti.mdb
        Public RiscSpeed As Int16  '== Velocità corrispondente alla batteria di riscaldamento.
        Public RiscRows As Single
        Public Riscqw As Single
        Public RiscTU As Single
        Public Riscdpw As Single
        Public RiscPower As Single
        Public RiscPSE As Single
        Public RaffSpeed As Int16  '== Velocità corrispondente alla batteria di Raffrescamento.
        Public RaffRows As Single
        Public Raffqw As Single
        Public RaffTU As Single
        Public Raffdpw As Single
        Public RaffPower As Single
        Public RaffPSE As Single

        Public RiscLAT As Single
        Public RaffLAT As Single

        Public MotorW As Single 'Potenza assorbita dalla coppia di ventilatori.
        Public md As Single
        Public VOLT As Single
        Public ActualModelName As String ' Era short e indicava l'indice del modello attualmente analizzato e visualizzato nella tabella se variabile = 1 --> tabella per modelli singoli come CRS. >1 se tabella a tecnologia diversa tipo dual fan.
        Public SPEED_NAME As String
        Public PREZ As Single '== Valore visualizzato stampato o mandato in output Excel.
        Public AirFlowM3h As Single '== Portata dichiarata in m3h che può includere un fattore altitudine.
        Public CodiceMagaz As String '== Codice da inserire in sede di archiviazione del singolo mobile visualizzato
        Public DIMENSION As String
        Public RaffDBAp As Single
        Public RaffDBAp_in As Single
        Public RaffDBAp_out As Single

        Public RaffDBAW As Single
        Public RaffDBAW_in As Single
        Public RaffDBAW_out As Single

        Public RaffNoiseR As Single 'Noise Rating
        Public RaffNoiseCriteria As Single 'Noise Criteria
        Public RaffThrowDistance As Single 'Noise Criteria

        Public RiscDBAp As Single
        Public RiscDBAp_in As Single
        Public RiscDBAp_out As Single

        Public RiscDBAW As Single
        Public RiscDBAW_in As Single
        Public RiscDBAW_out As Single

        Public RiscNoiseR As Single 'Noise Rating
        Public RiscNoiseCriteria As Single 'Noise Criteria
        Public RiscThrowDistance As Single 'Noise Criteria

        Public ActualModelName_GARREREL As String
        Public Condensed_water As Single

    End Structure

    ''' <summary>
    ''' This is 201 x 21 = 4,221 records, one row per position 0..Max_Positions. SavDatEachSpeed
    ''' holds no arrays, so assigning a record copies it completely.
    ''' </summary>
    Public Values_For_Proj_Saving(Max_Positions, 20) As SavDatEachSpeed

    ''' <summary>
    ''' This is 25 x 13 entries, with the first index running 0..24 as in l1Txt.
    ''' </summary>
    Public Txts(NumOfSeries - 1, 12) As String	' = +1 di tutte le altre + una camere x i nomi delle colonne
    ''' <summary>
    ''' Same 0..400 range as Values_From_Calc.
    ''' </summary>
    Public CoilTypeTab1(max_rows) As Int16 ' = Indica il numero di versioni sotto la quale il mobile ha batt. 2 o 4 tubi_1R=0 - 1C=1


    ''' <summary>
    ''' The arrays are Nothing until Initialize runs, and copies of an Execution share them. Price
    ''' shares its first three bounds with CodiceMagaz, MODEL, MODEL_GARREREL and DIMENSION_OEM, and
    ''' adds a fourth index of 0..6. PriceIndex values 0..6 fall inside that fourth range. A change
    ''' to one bound in Initialize needs the matching change in the others.
    ''' </summary>
    Public Structure Execution
        Public Code As String
        Public Code2 As String
        Public STDCode As String
        Public CFR_Code As String
        Public CRR_Code As String
        Public SKCode As String
        Public SKCode0 As String
        Public SKCode0JALRAREL As String
        Public SKCode0SYVIVIA As String
        Public SKCode0FAIR As String
        Public SK_ECMCode As String
        Public SK_ECMCode0 As String
        Public SK_ECMCode0JALRAREL As String
        Public SK_ECMCode0SYVIVIA As String
        Public SK_ECMCode0FAIR As String
        Public VideoNam As String
        Public Nam As String
        Public Price(,,,) As Double
        Public CodiceMagaz(,,) As String
        Public MODEL(,,) As String
        Public MODEL_GARREREL(,,) As String
        Public DIMENSION_OEM(,,) As String
        Public MODEL_DESCR_BY_EXECUTION_RUSS(,) As String
        Public MODEL_DESCR_BY_EXECUTION_ENGL(,) As String
        Public Sub Initialize()
            ReDim Price(6, 9, 25, 6)
            ReDim CodiceMagaz(6, 9, 25)
            ReDim MODEL(6, 9, 25)
            ReDim MODEL_GARREREL(6, 9, 25)
            ReDim DIMENSION_OEM(6, 9, 25)
            ReDim MODEL_DESCR_BY_EXECUTION_RUSS(6, 25)
            ReDim MODEL_DESCR_BY_EXECUTION_ENGL(6, 25)

        End Sub
    End Structure


    ' Vale FATALI per TUTTI i mobili, ossia non dipendono dal particolare mobile:
    '*********************************************************************************************************************
    ' Enumerazione per la lista dei messaggi di errore associata a VERSIONI --->   KPA_PAOUT
    ' Vanno a cascata.
    ' ------------------------------------------------------------------------------------------------------------------
    Public Enum ERROR_CODES
        NO_ERROR = 0
        OUT_OF_AIRFLOW_RANGE = 5
        INPUT_OF_TEMPERATURE_VALUES = 6
        MODEL_BY_COIL_NOT_AVAILABLE = 7
        FANCOIL_RANGE = 9

        MOTOR_SPEED = 10
        PIPING_4PIPES_2PIPES = 11
        CALCULATION_MODE = 12
        CONSTRUCTION_VERSION = 14
        EXTERNAL_PRESSURE = 15

        HUMIDITY_DEFINITION_CODE = 16
        WATER_INPUT_DEFINITION_CODE = 17
        FANCOIL_SIZE = 18
        INPUT_OF_COOLING_SENSIB_POWER = 19

        INPUT_OF_COOLING_TOTAL_POWER = 20
        INPUT_OF_HEATING_POWER = 21
        INPUT_OF_AIR_FLOW = 22
        INPUT_OF_MAX_NOISE_RATING = 23
        INPUT_OF_COLD_WATER_TEMP = 24
        INPUT_OF_HOT_WATER_TEMP = 25

        INPUT_OF_AIR_HUMIDITY = 27
        INPUT_OF_COLD_AIR_INLET_TEMP = 26
        OPERATION_TYPE = 28
        INPUT_OF_WARM_AIR_INLET_TEMP = 29

        OUT_OF_NOISE_RATING_LIMIT = 30

        WATER_GLYCOL_CONCENTRATION_INDEX = 31

        SHOW_ACCESSORY_LIST_ERROR = 53
        PDF_EXPORT_ERROR = 52
        DATABASE_ERROR = 51
        LIST_PRICE_NOT_FOUND = 64

        INTERNAL_PROGRAM_ERROR = 54

        SOLUTION_NUMBER = 63

        UNKNOWN = 58

    End Enum


    ' Vale per  TUTTI GLI ACCESSORI DI TUTTI I MOBILI
    Public Structure ProgParm
        Public FontName As String
        Public FontSize As Int16
        Public FontBold As Int16
        Public FontItalic As Int16
        Public FontStrikeThru As Int16
        Public FontUnderLine As Int16

        Public ScreenFontName As String
        Public ScreenFontSize As Int16
        Public ScreenFontBold As Int16
        Public ScreenFontItalic As Int16
        Public ScreenFontStrikeThru As Int16
        Public ScreenFontUnderLine As Int16

        Public PressedKey As Int16
        Public Fase As Int16
        Public PrecPag As Int16
        Public NumOfFrames As Int16     ' Number of frames in screen (Number of visible columns in screen)
        Public GoBackSteps As Boolean
    End Structure

    Public Structure SySinfData
        Public WorkAreaLeft As Single
        Public WorkAreaWidth As Single
        Public WorkAreaTop As Single
        Public WorkAreaHeight As Single
    End Structure

    Private xCoilType As Short
    ''' <summary>
    ''' This module-wide value is separate from InpDatEachUnit.CoilType, and setting either one
    ''' leaves the other unchanged.
    ''' </summary>
    Public Property CoilType() As Short
        Set(ByVal Value As Short)
            xCoilType = Value
        End Set
        Get
            Return xCoilType
        End Get
    End Property

    Public NR As Single              ' Number of Rows
    '== Numero di "File di Tubi".

    Public CalcH2OApplicazione As Int16
    Public CalcH2O_Batt_ec As Int16

    Public FirstMd As Int16 ' Estremo superiore degli indici delle velocità
    Public LastMd As Int16 ' Estremo superiore degli indici delle velocità

    Public DatiStd As Int16 '== Condiz.= 0 - Questo deriva dalla coincidenza di un N.U. in Tab1.All1(NU).=Str(Sz) e di un Ns in Tab1.All(NU).Serie="SZs" e di un Mdl.CoilType.= 4 tubi

    Public MinQwR As Int16 ' Indirizzi minimi e MAX delle strutt. Tab2
    Public MinQwW As Int16  ' Indirizzi minimi e MAX delle strutt. Tab2

    ' DatiStd = 0 - Condiz.
    ' Per le serie con (NumOfMdls= 2 per Tab2 e questo deriva dalla coincidenza di un N.U. in Tab1.All1(NU).=Str(Sz) e di un Ns in Tab2(Ns).SZ(Sz).Mdl e di un Mdl.CoilType.= 4 tubi
    ' Per le serie che invece hanno LungVar=0, LEF rimane non = 0
    ' ma Tab2 non contiene alcun record.
    'LEF = 1 - Condiz.
    Public LEF As Int16

    Public TopMarg1 As Int16
    Public TopMarg2 As Int16
    Public LeftMarg As Int16
    Public RightMarg As Int16
    Public BottomMarg As Int16
    Public NLM As Int16
    Public NT As Int16
    Public TubiSaltati As Int16
    Public FattSicu As Single
    Public LungEquiv As Single
    Public PassoAlette As Single
    Public AirFlow As Single
    Public AirFlow_Nominal As Single
    Public min_avail_speed As Integer
    Public MotorWatt As Single

    ''' <summary>
    ''' Implicit values run 0..20, ending at TALTAVIO = 20. Inserting a member shifts every later
    ''' value.
    ''' </summary>
    Public Enum VERSIONI
        GARREREL = 0
        ROVER
        JALRAREL
        rensanex
        CML
        QUAVEVEL
        FAIR
        MELREMEX
        SYTANIX
        GARRINIX
        MTA
        WELNOTIA
        CYBETEC
        ZENVORO
        ZENROBEX
        MILAZO
        SYROTOR
        RENSALIO
        CARRIER
        DRAVIRIA
        TALTAVIO
    End Enum

    ''' <summary>
    ''' Implicit values run from 0 (INTERNAL_CODE) to 81 (Price_SYROTOR_CH), and inserting a member
    ''' shifts the rest. The member order differs from the field order of AccessorLine, so an enum
    ''' value is not a position in that structure.
    ''' </summary>
    Public Enum AcsrFields
        INTERNAL_CODE
        SERIE
        SIGLA
        SIGLA_OBREVEL
        PARTE
        VERS
        Sizes2T_FST
        Sizes2T_FSR
        Sizes2T_FSL
        Sizes2T_CRC
        Sizes4T_FST
        Sizes4T_FSL
        Sizes4T_CRC
        SIZE1
        SIZE2
        SIZE1FSR
        SIZE2FSR
        SIZE1FSL
        SIZE2FSL
        SIZE1SK
        SIZE2SK
        SIZE1MT
        SIZE2MT
        SIZE1CCN
        SIZE2CCN
        APPLAYTO
        Prezzo
        prezzo2  ' ( = %1 )
        prezzo3  ' ( = %2 )
        PriceJalrarel
        PriceCMLSpanish
        SIGLA_OEM
        SIGLA_JALRAREL
        IsForMelremex
        SIGLA_QUAVEVEL
        ORDINAMENT
        ENGLISH
        Italian
        GERMAN
        FRENCH
        SPANISH
        PORTOGHESE
        POLACCO
        ENGLISH_RENSANEX
        FRENCH_RENSANEX
        Rover_English
        ENGLISH_OEM
        Italian_OEM
        Spanish_OEM
        GERMAN_OEM
        FRENCH_OEM
        RUSSIAN_OEM
        FAIR_FRENCH
        FAIR_ENGLISH
        MELREMEX_ENGLISH
        MELREMEX_RUSSIAN
        MELREMEX_ITALIAN
        MELREMEX_GERMAN
        MELREMEX_FRENCH
        SERBIAN
        CZECH
        JALRAREL_RUSSO
        Jalrarel_Italian
        Jalrarel_English
        Jalrarel_French
        Jalrarel_Spanish
        Jalrarel_German
        FLK_ENGLISH
        GARRINIX_ENGL
        GARRINIX_RUSSIAN
        GERMAN_SYROTOR
        PARTE_SYROTOR
        SIGLA_SYROTOR
        Price_SYROTOR_D
        GERMAN_MILAZO
        PARTE_MILAZO
        PARTE_SAB_MILAZO
        Price_MILAZO_CH
        Price_MELREMEX
        Sigla_MELREMEX
        PARTE_MELREMEX
        Price_SYROTOR_CH
    End Enum

    ''' <summary>
    ''' Implicit values run 0..27. SIGLA is 2 here as in AcsrFields, but PARTE is 3 here and 4
    ''' there, so the two enums are not interchangeable past SIGLA.
    ''' </summary>
    Public Enum AcsrGARRINIX
        INTERNAL_CODE
        SERIE
        SIGLA
        PARTE
        ENGLISH
        ENGLISH_SHORT
        SIGLA_SAB
        SIGLA_SAB2
        INTERNAL_CODE_SAB
        PARTE_SAB
        VERS
        Sizes2T_FST
        Sizes2T_FSR
        Sizes2T_FSL
        Sizes2T_CRC
        Sizes4T_FST
        Sizes4T_FSL
        Sizes4T_CRC
        SIZE1
        SIZE2
        SIZE1FSR
        SIZE2FSR
        SIZE1FSL
        SIZE2FSL
        SIZE1SK
        SIZE2SK
        SIZE1MT
        SIZE2MT
    End Enum

    ''' <summary>
    ''' Implicit values run 0..23. PREZZO_SAB is 1 here but 0 in PriceIndex, so values from the two
    ''' enums must not be mixed.
    ''' </summary>
    Public Enum PricesFields
        MODELLO
        PREZZO_SAB
        PREZZO_FAIR
        PREZZO_rensanex
        PREZZO_Jalrarel
        CODICE_SAB
        MODELLO_GARREREL
        CODICE_SYROTOR
        MODELLO_SYROTOR
        PREZZO_SYROTOR_D
        PREZZO_GARREREL_MILAZO_CH
        CODICE_MILAZO
        MODELLO_MILAZO
        PREZZO_MELREMEX
        CODICE_OEM
        DIMENSIONS_OEM
        PREZZO_SYROTOR_CH
        MODELLO_CARRIER
        MELREMEX1
        MELREMEX2
        MELREMEX3
        MODELLO_TALTAVIO
        MODEL_DESCR_BY_EXECUTION_RUSS
        MODEL_DESCR_BY_EXECUTION_ENGL
    End Enum

    Public PSE As Single ' Surriscaldamento
    Public t1 As Single

    Public P As Single
    Public TS As Single
    Public TE As Single
    Public TU As Single
    Public QW As Single
    Public dpw As Single
    Public L_A_T As Single
    Public PR As Single
    Public IDPW As Single
    Public Sconto As Single
    Public TOL As Single
    Public TO1 As Single
    Public F860 As Single = 0.86 ' fattore di correzione x Celsius
    Public F10 As Single = 9.81 'fattore di correzione x altitudini
    Public F3600 As Single = 3600 ' fattore di correzione x portate
    Public FattPrezzo As Single ' messa in evidenza del fattore p prezzo
    Public FattPrezz1 As Single
    Public FattPrezz2 As Single
    Public FattCap2R As Single

    Public LRec As Int16
    Public Pez As Int16
    Public Fun As Int16
    Public UniMis As Int16
    Public IsTotPower As Int16
    Public IsAirRh As Int16
    Public IsAirTh As Int16
    Public IsWaterTemp As Int16
    Public IsWaterFlow As Int16
    Public IsWaterDrop As Int16

    Public NC As Int16 '== Alias of Number of Coils == Number of installed Coils in the fancoil == Numero di batterie montate.
    Public Lpacco As Int16
    Public LinLen As Int16
    Public PG As Int16

#End Region

#Region "DEFINIZIONE ACCESSORI"


    Public Structure CoilData
        ' Contiene i valori delle righe delle coppie <Coeffciente,lunghezza equiv.,l'altezza e la lunghezza più adatta delle batterie di riscaldamento e raffrescamento della velocità corrispondente.
        Public Tubes As Int16 '== Number of Tubes == Numero di Tubi
        Public Rows As Single ' Rows == Rows
        Public Circuits As Int16 '== Numero di colonne di tubi per fila ( = numero di circuiti )
        Public FinLen As Int16 '== Column Height
        Public TubiSaltati As Int16 '== Numero di Tubi non collegati alla adduzione e svuotamento.
        Public PassoAlette As Single '== Pitch of fins. la dimensione della lunghezza della batteria
        Public PassoAlette2 As Single '== Pitch of fins (continuation to handle right number of alatted presences x high power coil)
        Public CoeffFreddo As Single '== Overall heat transfer coefficient of tubes connected to inlet and outlet water.
        Public CoeffCaldo As Single  '== Overall heat transfer coefficient of "START-NO FED" tubes.
        Public LungEquivFreddo As Single  '== Equivalent translated length of the "NO FED" TUBES.
        Public LungEquivCaldo As Single  '== Equivalent translated length of the "START-NO FED" TUBES.
        Public Geometria As Int16        ' 3  4 5 6 7 16 20 Circuiti normali invece 52 per Visilux.
    End Structure

    'To set oper. duration
    Public SicPerc As Single ' Percentuale di potenza minima erogata (in genere 40% delle lucci stagionali)

    ' Array costruito in CalcbatEst da prendere in C1CAL
    Public Perc() As Single

    ''' <summary>
    ''' The values are explicit and not sequential: scelta is 0 and the others run from -1 to -4. A
    ''' new member needs an unused value.
    ''' </summary>
    Public Enum ResaMaxCode
        panoram = -2
        scelta = 0
        verif = -1
        verif_with_corrected_ext_press = -3
        verif_Strict = -4
    End Enum

    ' Parametri costanti
    '== Output Grid quotation data
    Public yRisc As Int16
    Public yRaff As Int16

    Public Indent As Int16 ' Quanto va rientrata la prima riga
    Public Paragraf As Int16  ' "Interlinea" ( Distanza fra le righe in punti da 1/72 di pollice )

    ' Massima differenza accettabile fra la portata ideale e tabellare
    Public DownToler As Int16
    Public UpToler As Int16

    Public AutoWaterFlow As Int16 ' 1 = La portata d'acqua è automaticamente ridotta se ciò è richiesto
    '                              0 = Non riduce mai

    Public Lang As Int16
    Public HPLaserJet As Int16 ' 1 = Stamp. Laser 0= stamp a colori

    ' Variabili di compatibilitˆ con parte non GRAFICA
    Public FirstColor As Int16
    Public SecondColor As Int16
    Public Video As Int16
    Public TextVer As Int16
    Public ymin As Int16
    Public y2min As Int16
    Public ymax As Int16
    Public y2max As Int16
    Public KcalPermit As Int16 ' = 0 i risultati di potenza non vengono portati alle Kcal
    Public DeltaAltCrystal As Int16
    ''' <summary>
    ''' This module-wide value is separate from InpDatEachUnit.mdIdx, and setting either one leaves
    ''' the other unchanged.
    ''' </summary>
    Public mdIdx As Int16

#End Region

#Region "SALVAMENTO_EVENTUALI_DATI_IN_ALTRE_GRANDEZZE_KEY value"
    Public Structure One_Of_values
        '== Value of a Key defined in variable "VAL" X Global Keys of Difetti
        Public ActualModelName As String
        Public ActualModelName_GARREREL As String
        Public SPEED_NAME As String
        Public PREZ As Single
        Public AirFlowM3h As Single
        Public AirFlowReal As Single
        Public DBAp As Single
        Public DBAp_in As Single
        Public DBAp_out As Single

        Public DBAW As Single
        Public DBAW_in As Single
        Public DBAW_out As Single

        Public NoiseR As Single 'Noise Rating
        Public NoiseCriteria As Single 'Noise Criteria
        Public ThrowDistance As Single 'Noise Criteria
        Public md As Single
        Public ForTo_Speed_Value As Single
        Public VOLT As Single
        Public qw As Single
        Public Nr As Single
        Public TU As Single
        Public dpw As Single
        Public LAT As Single
        Public Power As Single
        Public PSE As Single
        Public MotorW As Single

        Public CodiceMagaz As String
        Public MODEL_DESCR_BY_EXECUTION As String

        Public Progressive_of_Speed As Single ' Multiplied by 100 to give the indication of current speed.. example 1.2=Speed 1 of 2
        Public DIMENSION As String
        Public FirstSpeed As Short
        Public LastSpeed As Short
        Public ActualSpeedIdx_of_Calc2 As Short
        Public Condensed_water As Single


    End Structure

    Public Structure PotCorrect
        Public Perc As Int16 '== Percentuale di limitazione della potenza.
    End Structure

    Public CorrPot As PotCorrect
    Public Parm As ProgParm

    Public VelocNam_By_VOLTS As String

    Public VOLT_INTERPOLATION_INDEX As Int16
    Public VOLT_INTERPOLATION_FACTOR As Single

    Public RaffText As String

    Public isCDROM As Int16
    Public WORKINGDISK As String
    Public IsLangItalian As Boolean

#End Region

#Region "CERTIF_VALS"
    ' Serve x certificare i valori minimi ed i prezzi
    Public Structure CERTIF_Data
        Public kPa As Single   ' I valori espressi in tabella SONO SEMPRE TUTTI IN Kilo pascal
        Public kWTot As Single  '                        SEMPRE IN KILO WATT.
        Public kWSens As Single
    End Structure
#End Region

    ''' <summary>
    ''' Values 1..25 are explicit. MAX is an alias of MTL_ECM (both 25), so converting 25 back to a
    ''' name may give either one. Keep MAX and NumOfSeries equal when adding a series, so arrays
    ''' sized by NumOfSeries keep a slot for each value.
    ''' </summary>
    Public Enum srs
        CRC = 1
        CRT = 2
        CRR = 3
        CRSO = 4
        SK = 5
        CCN = 6
        CVP = 7
        CRTECM = 8
        CRS_ECM = 9
        CRC_ECM = 10
        CCN_ECM = 11
        MTL = 12
        SKECM = 13
        CVP_ECM = 14
        ATLAS = 15
        ATLAS_ECM = 16
        EXPORT = 17
        EXPORT_ECM = 18
        CFR = 19
        CFF_ECM = 20
        CRR_ECM = 21
        SKJ_ECM = 22
        CRSL = 23
        CRSL_ECM = 24
        MTL_ECM = 25
        MAX = 25
    End Enum
    ''' <summary>
    ''' Implicit values run 0..8, in the same order as the language list in the XCEL_LANGS note.
    ''' That list counts from 1, so Italian = 6 here is entry (7) there.
    ''' </summary>
    Public Enum XCEL_FORMULA_LANG
        English = 0
        Dutch
        German
        French
        Spanish
        Finnish
        Italian
        Swedish
        Portugese
    End Enum

End Module
