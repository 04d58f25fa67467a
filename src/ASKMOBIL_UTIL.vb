' Loads labels and option texts from numbered frame sections into the module-level structures
' s_2_4 and s36, then builds from them the ordered selection lists and position variables used
' elsewhere. ReadFrameSection_2_4 and ReadSection36 take each value purely by the order of their
' FramLin calls after a FrameParm call. Give_All_FanTypes_Codes and the GiveDescrOfVersions
' routines read s_2_4, so they only produce filled lists after ReadFrameSection_2_4 has run. The
' version routines record the 1-based position of each version in a list, or -1 when it is not
' listed, and SAVE_SK_VERSION turns the chosen position back into two flags. Option Compare Text
' makes every string comparison in the module, such as the "N.A." test, case-insensitive.
Option Compare Text

Imports System.Runtime.InteropServices

Module ASKMOBIL_UTIL


    ''' <summary>
    ''' Holds the raw texts of frame sections 2 and 4. Its array fields have no bounds until
    ''' Initialize runs, since structure members cannot be declared with an initial array size.
    ''' </summary>
    Public Structure FrameSection_2_4
        Dim ExitNam As String
        Dim lblPosizNam As String
        Dim idxPosizsList As String
        Dim lblNumUnit As String
        Dim idxEsecuz As String
        Dim NumOfMobilInput As String
        Dim DescrOfVERSIONS() As String
        Dim SKVERSION_BASE As String
        Dim SKVERSION_ElecRes As String
        Dim SKVERSION_MB As String
        Dim SKVERSION_MB_ElecRes As String

        Dim SK_ECMVERSION_BASE As String
        Dim SK_ECMVERSION_MB As String

        Dim idxFanType As String
        Dim All_Names_of_Series() As String
        Dim FAIR_ISEA As String
        Dim FAIR_ISEA_ECM As String
        Dim lbl_idxMotorType As String
        Dim lst_idxMotorType_1 As String
        Dim lst_idxMotorType_2 As String

        Dim lbl_idxNumOfCoils As String
        Dim lst_idxNumOfCoils_1 As String
        Dim lst_idxNumOfCoils_2 As String
        Dim lst_idxNumOfCoils_3 As String

        Dim lbl_idxQualiFun As String
        Dim QualifunNams() As String
        Dim FiltroG3 As String
        Dim FiltroF6 As String
        Dim Plenum As String
        Dim FilterMesg1 As String
        Dim FilterMesg2 As String
        Dim ElectricHeater As String
        Dim remoteControl As String
        Dim MBelectronicBoard As String
        Dim TwoWayValve As String
        Dim ThreeWayValve As String
        Dim DescrOfVERSIONS_CFR_CFRECM() As String
        Dim DescrOfVERSIONS_CFF() As String             ' "Serie Ventilconvettori"
        Dim lbl_idxFilter As String
        Dim lbl_idxHeight As String
        Dim lbl_idxSpeedRange As String
        Dim lst_idxFilter_1 As String
        Dim lst_idxHeight_1 As String
        Dim lst_idxSpeedRange_1 As String
        Dim lst_idxFilter_2 As String
        Dim lst_idxHeight_2 As String
        Dim lst_idxSpeedRange_2 As String

        Dim lst_CONNECTION As String
        Dim lst_CONNECTION_1 As String
        Dim lst_CONNECTION_2 As String
        Dim DescrOfVERSION_CRS As String

        Dim lbl_CRC_MELREMEX_RETURN_AIR_SIDE As String
        Dim lst_CRC_MELREMEX_Return_Front As String
        Dim lst_CRC_MELREMEX_Return_Bottom As String
        Dim lst_CRC_MELREMEX_Uncased As String


        Dim lbl_CRC_MELREMEX_SPEED As String
        Dim lst_CRC_MELREMEX_Standard_Speed As String
        Dim lst_CRC_MELREMEX_Special_Speed As String

        Dim lbl_CRC_MELREMEX_FILTER As String
        Dim lst_CRC_MELREMEX_Without_Filter As String
        Dim lst_CRC_MELREMEX_Standard_filter As String
        Dim lst_CRC_MELREMEX_G3_filter As String

        Dim lbl_CRC_MELREMEX_CONNECTIONS As String
        Dim lst_CRC_MELREMEX_LeftSide As String
        Dim lst_CRC_MELREMEX_RightSide As String

        Dim lst_CCN_FAIR_standard As String
        Dim lst_CCN_FAIR_Electric_Heater As String


        Dim lst_CRS_MELREMEX_LeftSide_StandardFilter As String
        Dim lst_CRS_MELREMEX_RightSide_StandardFilter As String

        Dim lst_CRS_MELREMEX_LeftSide_G3Filter As String
        Dim lst_CRS_MELREMEX_RightSide_G3Filter As String


        ''' <summary>
        ''' Sizes the arrays to the upper bounds the reader fills. ReDim without Preserve drops any
        ''' earlier contents, so each new read starts from empty arrays.
        ''' </summary>
        Public Sub Initialize()
            ReDim DescrOfVERSIONS(6)
            ReDim DescrOfVERSIONS_CFR_CFRECM(3)
            ReDim DescrOfVERSIONS_CFF(5)
            ReDim All_Names_of_Series(25)
            ReDim QualifunNams(6)
        End Sub

    End Structure


    ''' <summary>
    ''' Shared copy of the section texts, read by Give_All_FanTypes_Codes and by every
    ''' GiveDescrOfVersions routine.
    ''' </summary>
    Public s_2_4 As FrameSection_2_4

    ''' <summary>
    ''' Fills s_2_4 strictly by position: each FramLin result goes to the next field in call order,
    ''' so adding, removing or moving one call shifts every later field by one.
    ''' </summary>
    Sub ReadFrameSection_2_4()
        s_2_4.Initialize()
        Dim ss As String
        Dim i As Int32
        ' Selects section 2 before any FramLin call, so all reads up to the second FrameParm call
        ' come from it.
        FrameParm(2)
        s_2_4.ExitNam = FramLin()
        ' These three values are read only to step past them, keeping the following fields
        ' aligned.
        ss = FramLin()
        ss = FramLin()
        ss = FramLin()
        s_2_4.lblPosizNam = FramLin()
        s_2_4.idxPosizsList = FramLin()
        s_2_4.lblNumUnit = FramLin()
        s_2_4.idxEsecuz = FramLin()
        s_2_4.NumOfMobilInput = FramLin()

        ' Only indexes 1 to 6 are filled and trimmed, so index 0 of the array sized by Initialize
        ' stays empty.
        For i = 1 To 6
            s_2_4.DescrOfVERSIONS(i) = Trim(FramLin())
        Next

        ss = FramLin()
        s_2_4.SKVERSION_BASE = FramLin()
        s_2_4.SKVERSION_ElecRes = FramLin()
        s_2_4.SKVERSION_MB = FramLin()
        s_2_4.SKVERSION_MB_ElecRes = FramLin()

        ss = FramLin()
        s_2_4.SK_ECMVERSION_BASE = FramLin()
        s_2_4.SK_ECMVERSION_MB = FramLin()

        s_2_4.idxFanType = FramLin()
        ' Names are stored by position 1 to 25, and Give_All_FanTypes_Codes pairs position i with
        ' the i-th code in its own fixed list, so this order and that list must match.
        For i = 1 To 25
            s_2_4.All_Names_of_Series(i) = FramLin()
        Next
        s_2_4.FAIR_ISEA = FramLin()
        s_2_4.FAIR_ISEA_ECM = FramLin()
        s_2_4.lbl_idxMotorType = FramLin()
        s_2_4.lst_idxMotorType_1 = FramLin()
        s_2_4.lst_idxMotorType_2 = FramLin()

        s_2_4.lbl_idxNumOfCoils = FramLin()
        s_2_4.lst_idxNumOfCoils_1 = FramLin()
        s_2_4.lst_idxNumOfCoils_2 = FramLin()
        s_2_4.lst_idxNumOfCoils_3 = FramLin()

        s_2_4.lbl_idxQualiFun = FramLin()

        ' Four more values are skipped between the quality label and the six names, again only to
        ' keep the positions aligned.
        ss = FramLin()
        ss = FramLin()
        ss = FramLin()
        ss = FramLin()

        For i = 1 To 6
            s_2_4.QualifunNams(i) = FramLin()
        Next

        s_2_4.FiltroG3 = FramLin()
        s_2_4.FiltroF6 = FramLin()
        s_2_4.Plenum = FramLin()
        s_2_4.FilterMesg1 = FramLin()
        s_2_4.FilterMesg2 = FramLin()
        s_2_4.ElectricHeater = FramLin()
        s_2_4.remoteControl = FramLin()
        s_2_4.MBelectronicBoard = FramLin()
        s_2_4.TwoWayValve = FramLin()
        s_2_4.ThreeWayValve = FramLin()

        For i = 1 To 3
            s_2_4.DescrOfVERSIONS_CFR_CFRECM(i) = Trim(FramLin())
        Next

        ss = FramLin()

        ' Unlike the other description arrays, this one is filled from index 0, using all six
        ' slots of the array sized 5.
        For i = 0 To 5
            s_2_4.DescrOfVERSIONS_CFF(i) = Trim(FramLin())
        Next
        ' From here on the reads come from section 4, so these fields depend on that section's
        ' layout, not section 2's.
        FrameParm(4)

        ' Read order is height, filter, speed, which differs from the order the fields are
        ' declared in; only this call order decides which text lands in which field.
        s_2_4.lbl_idxHeight = FramLin()
        s_2_4.lbl_idxFilter = FramLin()
        s_2_4.lbl_idxSpeedRange = FramLin()

        s_2_4.lst_idxHeight_1 = FramLin()
        s_2_4.lst_idxHeight_2 = FramLin()
        s_2_4.lst_idxFilter_1 = FramLin()
        s_2_4.lst_idxFilter_2 = FramLin()
        s_2_4.lst_idxSpeedRange_1 = FramLin()
        s_2_4.lst_idxSpeedRange_2 = FramLin()

        s_2_4.lst_CONNECTION = FramLin()
        s_2_4.lst_CONNECTION_1 = FramLin()
        s_2_4.lst_CONNECTION_2 = FramLin()
        ss = FramLin()

        s_2_4.DescrOfVERSION_CRS = FramLin()
        ss = FramLin()

        s_2_4.lbl_CRC_MELREMEX_RETURN_AIR_SIDE = FramLin()
        s_2_4.lst_CRC_MELREMEX_Return_Front = FramLin()
        s_2_4.lst_CRC_MELREMEX_Return_Bottom = FramLin()
        s_2_4.lst_CRC_MELREMEX_Uncased = FramLin()


        s_2_4.lbl_CRC_MELREMEX_SPEED = FramLin()
        s_2_4.lst_CRC_MELREMEX_Standard_Speed = FramLin()
        s_2_4.lst_CRC_MELREMEX_Special_Speed = FramLin()

        s_2_4.lbl_CRC_MELREMEX_FILTER = FramLin()
        s_2_4.lst_CRC_MELREMEX_Without_Filter = FramLin()
        s_2_4.lst_CRC_MELREMEX_Standard_filter = FramLin()
        s_2_4.lst_CRC_MELREMEX_G3_filter = FramLin()

        s_2_4.lbl_CRC_MELREMEX_CONNECTIONS = FramLin()
        s_2_4.lst_CRC_MELREMEX_LeftSide = FramLin()
        s_2_4.lst_CRC_MELREMEX_RightSide = FramLin()

        s_2_4.lst_CCN_FAIR_standard = FramLin()
        s_2_4.lst_CCN_FAIR_Electric_Heater = FramLin()

        s_2_4.lst_CRS_MELREMEX_LeftSide_StandardFilter = s_2_4.lst_CCN_FAIR_Electric_Heater
        s_2_4.lst_CRS_MELREMEX_RightSide_StandardFilter = FramLin()

        s_2_4.lst_CRS_MELREMEX_LeftSide_G3Filter = FramLin()
        s_2_4.lst_CRS_MELREMEX_RightSide_G3Filter = FramLin()

    End Sub

    ''' <summary>
    ''' Holds the labels of section 36, filled only by ReadSection36.
    ''' </summary>
    Public Structure Section36
        Dim TIPO_CALCOLO As String
        Dim Scelta As String
        Dim Verifica As String
        Dim Verifica_PANORAMICA As String
        Dim VELOCITA As String
        Dim GRANDEZZA As String
        Dim CoilOption As String
        Dim AllCoilsOption As String
        Dim DATI_DI_INPUT As String
        Dim POTENZA As String
        Dim totale As String
        Dim sensibile As String
        Dim ACQUA As String
        Dim Portata As String
        Dim Temperat As String
        Dim DeltaP As String
        Dim Glycol As String
        Dim ExtPress As String
        Dim ARIA As String
        Dim Umidit As String
        Dim Bulbo_umido As String
        Dim INPUT As String
        Dim Azzerare As String
        Dim Conservare As String
        Dim massima As String
        Dim media As String
        Dim minima As String
        Dim ALL As String
        Dim Shortmassima As String
        Dim Shortmedia As String
        Dim Shortminima As String
        Dim dBA As String
        Dim dBA_yes As String
        Dim dBA_no As String
    End Structure

    Public s36 As Section36

    ''' <summary>
    ''' Reads section 36 by call order like the section 2 reader and also fills the shared
    ''' speed-name arrays from the values it reads.
    ''' </summary>
    Sub ReadSection36()
        Dim s As String
        FrameParm(36)
        s36.TIPO_CALCOLO = FramLin()
        s36.Scelta = FramLin()
        s36.Verifica = FramLin()
        s36.Verifica_PANORAMICA = FramLin()
        s36.VELOCITA = FramLin()
        ' Three values between the speed label and the size label are skipped so that GRANDEZZA
        ' receives the right entry.
        s = FramLin()
        s = FramLin()
        s = FramLin()
        s36.GRANDEZZA = FramLin()
        s36.CoilOption = FramLin()
        s36.AllCoilsOption = FramLin()

        s36.DATI_DI_INPUT = FramLin()
        s36.POTENZA = FramLin()
        s36.totale = FramLin()
        s36.sensibile = FramLin()

        s36.ACQUA = FramLin()
        s36.Portata = FramLin()
        s36.Temperat = FramLin()
        s36.DeltaP = FramLin()
        s36.Glycol = FramLin()
        s36.ExtPress = FramLin()


        s36.ARIA = FramLin()
        s36.Umidit = FramLin()
        s36.Bulbo_umido = FramLin()

        s36.INPUT = FramLin()
        s36.Azzerare = FramLin()
        s36.Conservare = FramLin()

        s36.massima = FramLin()
        s36.media = FramLin()
        s36.minima = FramLin()
        s36.ALL = FramLin()


        s36.Shortmassima = FramLin()
        s36.Shortmedia = FramLin()
        s36.Shortminima = FramLin()

        ' Long speed names go to slots 1 to 4 with ALL in slot 4; this needs the maximum, medium,
        ' minimum and ALL reads above to have completed.
        VelocNam(1) = s36.massima
        VelocNam(2) = s36.media
        VelocNam(3) = s36.minima
        VelocNam(4) = s36.ALL

        s36.dBA = FramLin()                                 '"dB(A)"
        s36.dBA_yes = FramLin()                             '"Sì"
        s36.dBA_no = FramLin()                              '"No"

        ' Only three short names exist, so ShortVelocNam has no entry matching the ALL slot 4 of
        ' VelocNam.
        ShortVelocNam(1) = s36.Shortmassima
        ShortVelocNam(2) = s36.Shortmedia
        ShortVelocNam(3) = s36.Shortminima

    End Sub


    ''' <summary>
    ''' Filled by Get_Glycol_Names with 19 entries, indexes 0 to 18.
    ''' </summary>
    Public Glycol_Names() As String
    Public Glycols_Count As Integer
    Public Glycol_Index_For_Factors As Integer


    ''' <summary>
    ''' Builds the visible series list: NamesOfSeries and Shown_FanTypes_Codes are filled side by
    ''' side from 1, and Nun_Of_Shown_FanTypes ends as their count.
    ''' </summary>
    Public Sub Give_All_FanTypes_Codes()
        ' Position in this array sets display order; the value at a position is the series code
        ' tested against PermittedFantypes.
        Dim PermittedfantypesForOutput(25) As Integer
        Dim k, i As Integer

        k = 0
        ' The 25 assignments hold each code from 1 to 25 exactly once, so every code is checked
        ' once, in this order rather than numeric order.
        k = k + 1 : PermittedfantypesForOutput(k) = 1   'Minifan
        k = k + 1 : PermittedfantypesForOutput(k) = 10   'econofan 
        k = k + 1 : PermittedfantypesForOutput(k) = 2   'Grandfan (Fancoil)
        k = k + 1 : PermittedfantypesForOutput(k) = 8   'Grandfan (Chiller)
        k = k + 1 : PermittedfantypesForOutput(k) = 3   'cassetes
        k = k + 1 : PermittedfantypesForOutput(k) = 21   'flow
        k = k + 1 : PermittedfantypesForOutput(k) = 19   'stratos
        k = k + 1 : PermittedfantypesForOutput(k) = 20   'ecling
        k = k + 1 : PermittedfantypesForOutput(k) = 4   'tower fresh
        k = k + 1 : PermittedfantypesForOutput(k) = 9   'tower
        k = k + 1 : PermittedfantypesForOutput(k) = 23   'performer
        k = k + 1 : PermittedfantypesForOutput(k) = 24   'cygnus
        k = k + 1 : PermittedfantypesForOutput(k) = 5   'cabinet
        k = k + 1 : PermittedfantypesForOutput(k) = 13   'fcc
        k = k + 1 : PermittedfantypesForOutput(k) = 22   'stratos
        k = k + 1 : PermittedfantypesForOutput(k) = 6   'cruise
        k = k + 1 : PermittedfantypesForOutput(k) = 11   'neco
        k = k + 1 : PermittedfantypesForOutput(k) = 12   'neco
        k = k + 1 : PermittedfantypesForOutput(k) = 25   'ECM cruise
        k = k + 1 : PermittedfantypesForOutput(k) = 7   'commerciale
        k = k + 1 : PermittedfantypesForOutput(k) = 14   'orizzontale
        k = k + 1 : PermittedfantypesForOutput(k) = 15   'orizzontale
        k = k + 1 : PermittedfantypesForOutput(k) = 16   'verticale
        k = k + 1 : PermittedfantypesForOutput(k) = 17   'verticale
        k = k + 1 : PermittedfantypesForOutput(k) = 18   'verticale


        ' Reset before the loop so that repeated calls rebuild the list from slot 1 instead of
        ' appending.
        Nun_Of_Shown_FanTypes = 0

        ' A series is shown only when its code is permitted and its trimmed name is not "N.A.";
        ' because of Option Compare Text, "n.a." is also excluded. Example: i = 2 checks code 10
        ' against the name at position 2.
        For i = 1 To 25
            If PermittedFantypes(PermittedfantypesForOutput(i)) _
            AndAlso Trim(s_2_4.All_Names_of_Series(i)) <> "N.A." Then
                Nun_Of_Shown_FanTypes = Nun_Of_Shown_FanTypes + 1
                NamesOfSeries(Nun_Of_Shown_FanTypes) = Trim(s_2_4.All_Names_of_Series(i))
                Shown_FanTypes_Codes(Nun_Of_Shown_FanTypes) = PermittedfantypesForOutput(i)
                ' For the user matched here, code 13 is followed at once by two extra entries with
                ' codes 105 and 113, so the count can exceed 25 and the entries after them move
                ' down two slots.
                If IsUser("FAIR") Then
                    If Shown_FanTypes_Codes(Nun_Of_Shown_FanTypes) = 13 Then
                        Nun_Of_Shown_FanTypes = Nun_Of_Shown_FanTypes + 1
                        NamesOfSeries(Nun_Of_Shown_FanTypes) = Trim(s_2_4.FAIR_ISEA)
                        Shown_FanTypes_Codes(Nun_Of_Shown_FanTypes) = 105
                        Nun_Of_Shown_FanTypes = Nun_Of_Shown_FanTypes + 1
                        NamesOfSeries(Nun_Of_Shown_FanTypes) = Trim(s_2_4.FAIR_ISEA_ECM)
                        Shown_FanTypes_Codes(Nun_Of_Shown_FanTypes) = 113
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds the fluid list: index 0 is plain water, indexes 1 to 9 are ethylene glycol from 10%
    ''' to 50% in 5% steps, and 10 to 18 are propylene glycol in the same steps. For example, index
    ''' 12 is 20% propylene glycol.
    ''' </summary>
    Public Sub Get_Glycol_Names()
        Dim nam() As String
        nam = {"Water",
        "10% Etylene glycol by vol.",
        "15% Etylene glycol by vol.",
        "20% Etylene glycol by vol.",
        "25% Etylene glycol by vol.",
        "30% Etylene glycol by vol.",
        "35% Etylene glycol by vol.",
        "40% Etylene glycol by vol.",
        "45% Etylene glycol by vol.",
        "50% Etylene glycol by vol.",
        "10% Propylene glycol by vol.",
        "15% Propylene glycol by vol.",
        "20% Propylene glycol by vol.",
        "25% Propylene glycol by vol.",
        "30% Propylene glycol by vol.",
        "35% Propylene glycol by vol.",
         "40% Propylene glycol by vol.",
        "45% Propylene glycol by vol.",
        "50% Propylene glycol by vol."
        }
        ' Outside the DLL test mode the first entry reads "0%" instead of "Water"; the other 18
        ' texts do not change.
        If Not IsDLL_TEST Then
            nam(0) = "0%"
        End If
        ' Glycol_Names refers to the array built in this call, so a later call replaces the whole
        ' list.
        Glycol_Names = nam

    End Sub

    ''' <summary>
    ''' Builds two compact 1-based version lists whose length depends on the current position's coil
    ''' count, and records where each version landed.
    ''' </summary>
    Public Sub GiveDescrOfVersions_SK_MELREMEX()
        Dim i As Integer
        ' -1 marks a version as absent; a list position counted from 1 never equals it, so
        ' SAVE_SK_VERSION cannot match an absent version.
        SKVERSION_BASE = -1
        SKVERSION_ElecRes = -1
        SKVERSION_MB = -1
        SKVERSION_MB_ElecRes = -1
        i = 1
        SkDescrOfVERSIONS(i) = s_2_4.SKVERSION_BASE
        SKVERSION_BASE = i
        ' Example: with one coil the list is base 1, electric heater 2, MB 3, MB with heater 4,
        ' count 4. With any other coil count it is base 1, MB 2, count 2, and both heater
        ' positions stay -1.
        If inp(ActualPos).NumOfCoils = 1 Then
            i = i + 1
            SkDescrOfVERSIONS(i) = s_2_4.SKVERSION_ElecRes
            SKVERSION_ElecRes = i
        End If
        i = i + 1
        SkDescrOfVERSIONS(i) = s_2_4.SKVERSION_MB
        SKVERSION_MB = i
        If inp(ActualPos).NumOfCoils = 1 Then

            i = i + 1
            SkDescrOfVERSIONS(i) = s_2_4.SKVERSION_MB_ElecRes
            SKVERSION_MB_ElecRes = i
        End If
        ' The count is simply the last position filled.
        NumOfMobilInputSK = i

        '*************************************************************************************************

        SK_ECM_VERSION_BASE = -1
        SK_ECM_VERSION_ElecRes = -1
        SK_ECM_VERSION_MB = -1
        SK_ECM_VERSION_MB_ElecRes = -1
        i = 1
        ' Same layout as the list above; the two heater entries take their text from the non-ECM
        ' fields, since s_2_4 holds only base and MB texts for ECM.
        Sk_ECM_DescrOfVERSIONS(i) = s_2_4.SK_ECMVERSION_BASE
        SK_ECM_VERSION_BASE = i
        If inp(ActualPos).NumOfCoils = 1 Then
            i = i + 1
            Sk_ECM_DescrOfVERSIONS(i) = s_2_4.SKVERSION_ElecRes
            SK_ECM_VERSION_ElecRes = i
        End If
        i = i + 1
        Sk_ECM_DescrOfVERSIONS(i) = s_2_4.SK_ECMVERSION_MB
        SK_ECM_VERSION_MB = i
        If inp(ActualPos).NumOfCoils = 1 Then

            i = i + 1
            Sk_ECM_DescrOfVERSIONS(i) = s_2_4.SKVERSION_MB_ElecRes
            SK_ECM_VERSION_MB_ElecRes = i
        End If
        NumOfMobilInputSK_ECM = i

    End Sub


    ''' <summary>
    ''' Copies the general version texts, then builds the SK, SK ECM and SKJ ECM lists and position
    ''' variables according to the current user and coil count, with a final override for one user.
    ''' </summary>
    Public Sub GiveDescrOfVersions()
        Dim i As Integer
        For i = 1 To 6
            DescrOfVERSIONS(i) = s_2_4.DescrOfVERSIONS(i)
        Next

        ' The two-entry list takes general versions 1 and 3, so it needs the copy loop above to
        ' run first.
        DescrOfVERSIONS_CRRECM(1) = DescrOfVERSIONS(1)
        DescrOfVERSIONS_CRRECM(2) = DescrOfVERSIONS(3)


        For i = 1 To 3
            DescrOfVERSIONS_CFR_CFRECM(i) = s_2_4.DescrOfVERSIONS_CFR_CFRECM(i)
        Next

        ' All four positions are reset so that versions left out by the branch below stay -1
        ' rather than keeping values from an earlier call.
        SKVERSION_BASE = -1
        SKVERSION_ElecRes = -1
        SKVERSION_MB = -1
        SKVERSION_MB_ElecRes = -1

        ' The first matched user gets only base and MB (count 2), the second only base and
        ' electric heater (count 2). Any other user gets all four versions (count 4) whatever the
        ' coil count.
        If IsUser("CYRODOR DRAVIRIA") Then
            i = 1
            SkDescrOfVERSIONS(i) = s_2_4.SKVERSION_BASE
            SKVERSION_BASE = i

            i = i + 1
            SkDescrOfVERSIONS(i) = s_2_4.SKVERSION_MB
            SKVERSION_MB = i

        ElseIf IsUser("ZENROBEX") Then
            i = 1
            SkDescrOfVERSIONS(i) = s_2_4.SKVERSION_BASE
            SKVERSION_BASE = i

            i = i + 1
            SkDescrOfVERSIONS(i) = s_2_4.SKVERSION_ElecRes
            SKVERSION_ElecRes = i

        Else
            i = 1
            SkDescrOfVERSIONS(i) = s_2_4.SKVERSION_BASE
            SKVERSION_BASE = i

            i = i + 1
            SkDescrOfVERSIONS(i) = s_2_4.SKVERSION_ElecRes
            SKVERSION_ElecRes = i

            i = i + 1
            SkDescrOfVERSIONS(i) = s_2_4.SKVERSION_MB
            SKVERSION_MB = i

            i = i + 1
            SkDescrOfVERSIONS(i) = s_2_4.SKVERSION_MB_ElecRes
            SKVERSION_MB_ElecRes = i

        End If


        ' i is the last position written by the branch taken, so the count is 2 or 4.
        NumOfMobilInputSK = i
        ' *************************************************************************************
        SK_ECM_VERSION_BASE = -1
        SK_ECM_VERSION_MB = -1

        ' The ECM list is chosen by user too: base and MB (count 2), base only (count 1), or the
        ' coil-dependent list used in GiveDescrOfVersions_SK_MELREMEX (count 2 or 4).
        If IsUser("CYRODOR") Then
            i = 1
            Sk_ECM_DescrOfVERSIONS(i) = s_2_4.SK_ECMVERSION_BASE
            SK_ECM_VERSION_BASE = i

            i = i + 1
            Sk_ECM_DescrOfVERSIONS(i) = s_2_4.SK_ECMVERSION_MB
            SK_ECM_VERSION_MB = i
        ElseIf IsUser("ZENROBEX") Then
            i = 1
            Sk_ECM_DescrOfVERSIONS(i) = s_2_4.SK_ECMVERSION_BASE
            SK_ECM_VERSION_BASE = i
        Else
            SK_ECM_VERSION_BASE = -1
            SK_ECM_VERSION_ElecRes = -1
            SK_ECM_VERSION_MB = -1
            SK_ECM_VERSION_MB_ElecRes = -1

            i = 1
            Sk_ECM_DescrOfVERSIONS(i) = s_2_4.SK_ECMVERSION_BASE
            SK_ECM_VERSION_BASE = i
            If inp(ActualPos).NumOfCoils = 1 Then
                i = i + 1
                Sk_ECM_DescrOfVERSIONS(i) = s_2_4.SKVERSION_ElecRes
                SK_ECM_VERSION_ElecRes = i
            End If
            i = i + 1
            Sk_ECM_DescrOfVERSIONS(i) = s_2_4.SK_ECMVERSION_MB
            SK_ECM_VERSION_MB = i
            If inp(ActualPos).NumOfCoils = 1 Then
                i = i + 1
                Sk_ECM_DescrOfVERSIONS(i) = s_2_4.SKVERSION_MB_ElecRes
                SK_ECM_VERSION_MB_ElecRes = i
            End If
            NumOfMobilInputSK_ECM = i
        End If


        ' Sets the ECM count after every branch, so the first two branches also get their count of
        ' 2 or 1.
        NumOfMobilInputSK_ECM = i
        '***************************************************************************************

        SKJ_ECM_VERSION_BASE = -1
        SKJ_ECM_VERSION_ElecRes = -1
        SKJ_ECM_VERSION_MB = -1
        SKJ_ECM_VERSION_MB_ElecRes = -1
        ' The SKJ ECM list does not depend on the user: one coil gives four entries, any other
        ' count gives base 1 and MB 2.
        i = 1
        SKJ_ECM_DescrOfVERSIONS(i) = s_2_4.SK_ECMVERSION_BASE
        SKJ_ECM_VERSION_BASE = i
        If inp(ActualPos).NumOfCoils = 1 Then
            i = i + 1
            SKJ_ECM_DescrOfVERSIONS(i) = s_2_4.SKVERSION_ElecRes
            SKJ_ECM_VERSION_ElecRes = i
        End If
        i = i + 1
        SKJ_ECM_DescrOfVERSIONS(i) = s_2_4.SK_ECMVERSION_MB
        SKJ_ECM_VERSION_MB = i
        If inp(ActualPos).NumOfCoils = 1 Then

            i = i + 1
            SKJ_ECM_DescrOfVERSIONS(i) = s_2_4.SKVERSION_MB_ElecRes
            SKJ_ECM_VERSION_MB_ElecRes = i
        End If
        NumOfMobilInputSKJ_ECM = i

        ' For this user the SK list is fixed at three texts whatever was built above, and every SK
        ' position and the base and MB ECM positions become -1.
        If IsUser("FAIR") Then
            SKVERSION_BASE = -1
            SKVERSION_ElecRes = -1
            SKVERSION_MB = -1
            SKVERSION_MB_ElecRes = -1

            NumOfMobilInputSK = 3

            NumOfMobilInputSK_ECM = 3

            i = 1
            SkDescrOfVERSIONS(i) = s_2_4.SKVERSION_BASE

            i = 2
            SkDescrOfVERSIONS(i) = s_2_4.SKVERSION_ElecRes

            i = 3
            SkDescrOfVERSIONS(i) = s_2_4.SKVERSION_MB

            SK_ECM_VERSION_BASE = -1
            SK_ECM_VERSION_MB = -1

            ' The ECM list reuses the same three texts as the SK list, so both show identical
            ' choices for this user.
            For i = 1 To 3
                Sk_ECM_DescrOfVERSIONS(i) = SkDescrOfVERSIONS(i)
            Next
        End If


    End Sub

    ''' <summary>
    ''' Turns the chosen version position (Esecuz) of the current position into the MB and
    ''' electric-heater flags by matching it against the position variables set by the
    ''' GiveDescrOfVersions routines, so one of those must have run first.
    ''' </summary>
    Sub SAVE_SK_VERSION()
        Dim Version_MB As Integer
        Dim Version_Eectric_Res As Integer
        Dim SX_Version As Integer

        ' Or and And evaluate all three calls. For this user, SK and SK ECM units exit early and
        ' only the MB flag is written, so the -1 positions set for that user are never compared
        ' here.
        If (IS_SK() Or IS_SKECM()) And (IsUser("FAIR")) Then
            inp(ActualPos).SK_Version_MB = 0 ' not applicable
            Exit Sub
        End If

        ' Example: with the four-entry SK list, Esecuz 3 equals SKVERSION_MB and gives MB 1,
        ' heater 0. In a two-entry ECM list, Esecuz 2 equals SK_ECM_VERSION_MB and gives the same
        ' flags.
        SX_Version = inp(ActualPos).Esecuz
        ' SK is tested first, then SKJ ECM; every other unit falls to the SK ECM positions.
        If IS_SK() Then
            If SX_Version = SKVERSION_BASE Then
                Version_MB = 0 : Version_Eectric_Res = 0
            End If
            If SX_Version = SKVERSION_ElecRes Then
                Version_MB = 0 : Version_Eectric_Res = 1
            End If

            If SX_Version = SKVERSION_MB Then
                Version_MB = 1 : Version_Eectric_Res = 0
            End If
            If SX_Version = SKVERSION_MB_ElecRes Then
                Version_MB = 1 : Version_Eectric_Res = 1
            End If

        ElseIf IS_SKJECM() Then
            If SX_Version = SKJ_ECM_VERSION_BASE Then
                Version_MB = 0 : Version_Eectric_Res = 0
            End If
            If SX_Version = SKJ_ECM_VERSION_ElecRes Then
                Version_MB = 0 : Version_Eectric_Res = 1
            End If

            If SX_Version = SKJ_ECM_VERSION_MB Then
                Version_MB = 1 : Version_Eectric_Res = 0
            End If
            If SX_Version = SKJ_ECM_VERSION_MB_ElecRes Then
                Version_MB = 1 : Version_Eectric_Res = 1
            End If

        Else

            If SX_Version = SK_ECM_VERSION_BASE Then
                Version_MB = 0 : Version_Eectric_Res = 0
            End If
            If SX_Version = SK_ECM_VERSION_ElecRes Then
                Version_MB = 0 : Version_Eectric_Res = 1
            End If

            If SX_Version = SK_ECM_VERSION_MB Then
                Version_MB = 1 : Version_Eectric_Res = 0
            End If
            If SX_Version = SK_ECM_VERSION_MB_ElecRes Then
                Version_MB = 1 : Version_Eectric_Res = 1
            End If

        End If
        ' Both locals start at 0, so a position that matches no listed version is saved as no MB
        ' and no heater.
        inp(ActualPos).SK_Version_MB = Version_MB
        inp(ActualPos).SK_Version_Eectric_Res = Version_Eectric_Res

    End Sub
End Module
