' Builds the rows of an input form at load time and keeps the current position's record in step
' when fan type, execution or motor type change. LoadData gives each input field the next free row
' number, or -1 when the user or the program flags leave the field out. It then stacks the labels
' and combo boxes into three frames by those numbers and fills them with texts read from two
' sections. AtChange_FanType writes the chosen fan type into inp(ActualPos), locks or frees the
' dependent rows, and rebuilds versions, parameters, models, speeds and pressure. AtChange_Esecuz
' and AtChange_MotorType store their selection and rerun the dependent refreshes, all addressing
' rows through the index fields LoadData sets.
Imports System.Math
Imports System.Collections.Generic


Partial Friend Class AskMobil
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Text box laid on the external pressure row by LoadData and left hidden there, limited to
    ''' three characters.
    ''' </summary>
    Public WithEvents ExtPressVal As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The checked-combo panel, button and label are hidden by AtChange_FanType whenever there is
    ''' no execution row or the fan type is MTL.
    ''' </summary>
    Public WithEvents CHECKED_COMBO_PICT As System.Windows.Forms.Panel
    Public WithEvents CHECKED_COMBO_BTN_DROPDOWN As System.Windows.Forms.Button
    Public WithEvents CHECKED_COMBO_LABEL As System.Windows.Forms.Label

    ''' <summary>
    ''' Each idx field holds the row number shared by lbl, lst and, for the first rows, tx1, or -1
    ''' when that field has no row; LastInput is the highest row used.
    ''' </summary>
    Dim idxPosizsList As Short, idxPosizNam As Short, idxNumUnit As Short, idxEsecuz As Short, _
    idxFanType As Short, idxMotorType As Short, idxNumOfCoils As Short, idxQualiFun As Short, idxResaMax As Short, _
    idxSpeed As Short, idxResaMaxModel As Short, idxCoilOption As Short, idxPowerDat0 As Short, idxStartThirdFrame As Short, idxPowerDat As Short, idxWaterDat As Short, idxMaxNoiseLevel As Short, _
    idxGlycolDat As Short, idxExtPress As Short, idxAirDat As Short, idxDatAzzer As Short, LastInput As Short
    ''' <summary>
    ''' Numbers the rows, lays them out, then fills them with texts; because of On Error Resume
    ''' Next, any statement that fails before the On Error GoTo 0 below is skipped without a
    ''' message.
    ''' </summary>
    Private Sub LoadData()
        Me.KeyPreview = True
        ' V_gap and H_gap are the pixel spacings the layout loop uses: 4 between rows and 8 from
        ' the left edge.
        V_gap = 4 : H_gap = 8 : CLICKSTOP = -1
      
        ' Form properties
        On Error Resume Next


        ' Frame Sections 2 & 4
        ' --------------------------
        ' --------------------------
        Dim step_i As Int32 = 0, i As Int32
        ' step_i is the next free row; each field that exists takes it and increments it, so rows
        ' run 0, 1, 2, ... without gaps, with position list 0, name 1, unit 2 and fan type 3.
        idxPosizsList = step_i : step_i = step_i + 1 'position list
        idxPosizNam = step_i : step_i = step_i + 1 ' position name
        idxNumUnit = step_i : step_i = step_i + 1 ' num Unit

        idxFanType = step_i : step_i = step_i + 1   ' fan type

        ReadFrameSection_2_4()

        Give_All_FanTypes_Codes()

        ' MELREMEX and FAIR codes are turned into their shown form before the permission check, and
        ' turned back from it after the check. These two blocks must stay paired around the check.
        If IsUser("MELREMEX") Then
            inp(ActualPos).FanType = MELREMEX_Give_Fantype_NO_Motor()
        End If
      
        If IsUser("FAIR") Then
            inp(ActualPos).FanType = FAIR_Give_Fantype_To_Show()
        End If

        ' Codes above 100 are FAIR shown codes and skip the permission check; any other
        ' unpermitted code is replaced by the first permitted code from 1 to 25, and stays
        ' unchanged if none of them is permitted.
        If inp(ActualPos).FanType > 100 Then

        ElseIf Not PermittedFantypes(inp(ActualPos).FanType) Then

            For i = 1 To 25
                If PermittedFantypes(i) Then
                    inp(ActualPos).FanType = i
                    Exit For
                End If
            Next

        End If

        If IsUser("MELREMEX") Then
            inp(ActualPos).FanType = MELREMEX_Give_Fantype_from_Motor()
        End If
        If IsUser("FAIR") Then
            inp(ActualPos).FanType = Me.FAIR_Give_Fantype_from_Show()
        End If

        ' -1 means no motor type row. Only MELREMEX gets one.
        idxMotorType = -1
        If IsUser("MELREMEX") Then
            idxMotorType = step_i : step_i = step_i + 1  ' motor type
        End If

        ' Execution
        '-------------------
        If IsUser("KAMPMANN AIRWELL") Then
            ' KAMPMANN AIRWELL gets no execution row and keeps its stored value, while the Atlas
            ' build also drops the row but forces execution 1.
            idxEsecuz = -1
        ElseIf ATLAS_PROGRAM_VERSION Then
            idxEsecuz = -1 : inp(ActualPos).Esecuz = 1
        Else
            idxEsecuz = step_i : step_i = step_i + 1
            lst(idxEsecuz).Enabled = True : lst(idxEsecuz).Visible = True
        End If
        ' 2nd Section
        ' ------------------------------

        ' Number of coils
        '-------------------
        If ATLAS_PROGRAM_VERSION Then
            idxNumOfCoils = -1
        Else
            idxNumOfCoils = step_i : step_i = step_i + 1
        End If

        ' Qualification of Functioning
        '-------------------
        idxQualiFun = step_i : step_i = step_i + 1

        ' Tipo di Calcolo
        '-------------------
        If IsDLL_TEST Then
            idxResaMax = -1
        Else
            idxResaMax = step_i : step_i = step_i + 1   ' max capacity
        End If

        ' Velocita'
        '-------------------
        idxSpeed = step_i : step_i = step_i + 1

        ' Grandezza
        '-------------------
        idxResaMaxModel = step_i : step_i = step_i + 1

        ' coil option
        '-------------------
        If IsUser("KAMPMANN AIRWELL") Then
            idxCoilOption = -1
        Else
            idxCoilOption = step_i : step_i = step_i + 1
        End If

        ' Potenza
        '-------------------
        idxPowerDat0 = -1 : idxStartThirdFrame = -1
        If ATLAS_PROGRAM_VERSION Then
            idxPowerDat = -1
        ElseIf IsDLL_TEST Then
            idxPowerDat = -1
        Else
            ' The third frame starts at the power row. Without power, it starts at the noise row
            ' (MELREMEX), or else at the water row.
            idxStartThirdFrame = step_i
            ' The power row takes this frame-three start, so with power present neither of the
            ' later start assignments changes it.
            idxPowerDat = step_i : step_i = step_i + 1
        End If

        ' Noise restriction
        '-------------------
        If IsUser("MELREMEX") Then
            If idxStartThirdFrame < 0 Then idxStartThirdFrame = step_i
            idxMaxNoiseLevel = step_i : step_i = step_i + 1   ' max sound level
        Else
            idxMaxNoiseLevel = -1
        End If

        If idxStartThirdFrame < 0 Then idxStartThirdFrame = step_i

        ' Acqua
        '-------------------
        idxWaterDat = step_i : step_i = step_i + 1
        ' Under the DLL test there is no power row, so this forces frame three to begin at water
        ' even when a MELREMEX noise row already claimed the start.
        If IsDLL_TEST Then idxStartThirdFrame = idxWaterDat

        ' Glicole
        '-------------------
        idxGlycolDat = step_i : step_i = step_i + 1


        ' Pressione esterna 
        '-------------------

        If ATLAS_PROGRAM_VERSION Then
            idxExtPress = -1
        ElseIf IsUser("CLIMAVEN RHOSS KAMPMANN AIRWELL") Then
            idxExtPress = -1
        Else
            idxExtPress = step_i : step_i = step_i + 1    ' ext pressure
        End If



        ' Aria
        '-------------------
        idxAirDat = step_i : step_i = step_i + 1
        ' Input
        '-------------------
        If IsDLL_TEST Then
            ' The DLL test stores minus step_i without using up a row, so the field falls outside
            ' LastInput and fails the "> 0" checks further down, leaving its label and items
            ' unset.
            idxDatAzzer = -step_i
        Else
            idxDatAzzer = step_i : step_i = step_i + 1
        End If

        ' Example for a user with none of the flags above and none of the named users: execution
        ' 4, coils 5, qualification 6, capacity 7, speed 8, size 9, coil option 10, power 11
        ' (frame-three start), water 12, glycol 13, pressure 14, air 15, input 16, so LastInput is
        ' 16.
        LastInput = step_i - 1

        ' Main form adjusting every label and combo box
        ' ---------------------------------------------

        ' END Section 4

        ' Adjust position of all labels
        ' -----------------------------
        Dim ComboSection As Short
        ' Stacks the rows: the first row of each frame sits at 3 * V_gap = 12 px, and every other
        ' label sits V_gap below the previous one, e.g. top 12 and height 20 give 36.
        For i = 0 To LastInput

            ' label setting
            ' --------------
            On Error Resume Next
            lbl(i).Visible = True : lbl(i).Left = H_gap
            If i = idxPosizsList Or i = idxFanType Or i = idxStartThirdFrame Then
                lbl(i).Top = 3 * V_gap
            Else : lbl(i).Top = lbl(i - 1).Top + lbl(i - 1).Height + V_gap
            End If
            If IsDLL_TEST Then
            ElseIf (IsUser("HITACHI CARRIER HOVAL CLIMAVEN RHOSS KAMPMANN AIRWELL HIDRIA LENNOX GARRINIX MTA") OrElse ATLAS_PROGRAM_VERSION) And i = idxPosizNam Then
                ' For the listed users and the Atlas build, the position-name label is moved up to
                ' 2 * V_gap = 8 px.
                lbl(i).Top = 2 * V_gap
            End If
            ' combobox setting
            ' ----------------------------------
            ' note: the visibility property of the combo boxes was changed from the Properties Window
            ' while the Top property was set to 0 on the MyComboBox.vb module.
            If i = idxPowerDat0 Then
            ElseIf i = idxPosizNam Or i = idxNumUnit Then
                ' Position name and unit number take typed text rather than a list, capped at 16
                ' and 3 characters.
                tx1(i).Visible = True : tx1(i).Top = lbl(i).Top
                If i = idxPosizNam Then tx1(i).MaxLength = 16
                If i = idxNumUnit Then tx1(i).MaxLength = 3
            Else
                lst(i).Visible = True : lst(i).Top = lbl(i).Top

            End If
            ' frame setting
            ' -------------
            If i < idxFanType Then
                ComboSection = 1
            ElseIf i < idxStartThirdFrame Then
                ComboSection = 2
            Else
                ComboSection = 3
            End If

            lbl(i).Parent = Frame1(ComboSection)
            lst(i).Parent = Frame1(ComboSection)
            ' Only rows 0 to 2 own text boxes that need moving into a frame.
            If i <= 2 Then
                tx1(i).Parent = Frame1(ComboSection)
            End If

            If i = idxExtPress Then

                ExtPressVal.Parent = Frame1(ComboSection)
                ExtPressVal.Visible = False
                ExtPressVal.Top = lbl(i).Top
                ExtPressVal.MaxLength = 3
            End If
        Next
        ' From here on, run-time errors are raised again instead of being skipped.
        On Error GoTo 0

        ' Insert data written in .lng file
        ' --------------------------------
       
        PreSet_ChekList_Data_at_Load()

        ExitNam = s_2_4.ExitNam
        lblPosizNam = s_2_4.lblPosizNam ' position name

        lbl(idxPosizsList).Text = s_2_4.idxPosizsList ' position list
        lblNumUnit = s_2_4.lblNumUnit ' num Unit
        If idxEsecuz >= 0 Then lbl(idxEsecuz).Text = s_2_4.idxEsecuz  ' execution
        ' Val gives 0 when the text does not start with a number.
        NumOfMobilInput = Val(s_2_4.NumOfMobilInput)

        GiveDescrOfVersions()

        If IsUser("MELREMEX") Then
            GiveDescrOfVersions_SK_MELREMEX()
        End If

        ' 2nd Section
        ' ------------------------------

        ' fan type
        ' -------------
        lbl(idxFanType).Text = Trim(s_2_4.idxFanType)

        ' Items are added in shown order, so list index k-1 matches Shown_FanTypes_Codes(k), which
        ' AtChange_FanType relies on when it reads the selection back.
        For i = 1 To Nun_Of_Shown_FanTypes
            lst(idxFanType).Items.Add(NamesOfSeries(i))
        Next i

        lst(idxFanType).IntegralHeight = True
        lst(idxFanType).DropDownHeight = 440
        ' Fixed owner drawing with 20 px items; the later sizing loop leaves this row's draw mode
        ' untouched.
        lst(idxFanType).DrawMode = DrawMode.OwnerDrawFixed
        lst(idxFanType).ItemHeight = 20

        ' motor type
        ' ----------------
        If idxMotorType >= 0 Then
            lbl(idxMotorType).Text = s_2_4.lbl_idxMotorType : lst(idxMotorType).Items.Add(s_2_4.lst_idxMotorType_1)
            lst(idxMotorType).Items.Add(s_2_4.lst_idxMotorType_2)
        End If

        ' number of coils
        ' ----------------
        If idxNumOfCoils >= 0 Then lbl(idxNumOfCoils).Text = s_2_4.lbl_idxNumOfCoils : Set_NumOfCoils()

        ' qualification of functioning
        ' ----------
        If idxQualiFun >= 0 Then lbl(idxQualiFun).Text = s_2_4.lbl_idxQualiFun
        ' The six qualification names are copied into QualifunNams even when no qualification row
        ' exists.
        For i = 1 To 6
            QualifunNams(i) = s_2_4.QualifunNams(i)
            If idxQualiFun >= 0 Then lst(idxQualiFun).Items.Add(QualifunNams(i))
        Next i

        Read_VelocNam()
        Set_ChekList_Data_at_Load()
      
      
        ' 3rd Section
        ' -----------
        'CRS fan versions
        DescrOfVERSION_CRS = s_2_4.DescrOfVERSION_CRS

        'CCN versions
        DescrOfVERSIONS_CCN_FAIR(1) = s_2_4.lst_CCN_FAIR_standard  'VERSION 1: STANDARD
        DescrOfVERSIONS_CCN_FAIR(2) = s_2_4.lst_CCN_FAIR_Electric_Heater  'VERSION 2 electric heater water side

        'CRSF fan version
        DescrOfVERSIONS_CRS_MELREMEX(0) = s_2_4.lst_CRS_MELREMEX_LeftSide_StandardFilter
        DescrOfVERSIONS_CRS_MELREMEX(1) = s_2_4.lst_CRS_MELREMEX_RightSide_StandardFilter
        DescrOfVERSIONS_CRS_MELREMEX(2) = s_2_4.lst_CRS_MELREMEX_LeftSide_G3Filter
        DescrOfVERSIONS_CRS_MELREMEX(3) = s_2_4.lst_CRS_MELREMEX_RightSide_G3Filter


        ReadSection36()

        ' max capacity
        ' ------------
        If idxResaMax >= 0 Then lbl(idxResaMax).Text = s36.TIPO_CALCOLO

        Insert_ResaMax_Items()


        ' speed
        ' -----
        lbl(idxSpeed).Text = s36.VELOCITA

        ' size
        ' ----
        lbl(idxResaMaxModel).Text = s36.GRANDEZZA


        ' coil option
        ' -------------
        If idxCoilOption > 0 Then lbl(idxCoilOption).Text = s36.CoilOption

        ' power
        ' -----------
        If idxPowerDat >= 0 Then
            lbl(idxPowerDat).Text = s36.POTENZA
            lst(idxPowerDat).Items.Add(s36.totale) : lst(idxPowerDat).Items.Add(s36.sensibile)
        End If

        ' max noise level
        ' ----------------
        If idxMaxNoiseLevel > 0 Then
            lbl(idxMaxNoiseLevel).Text = s36.dBA
            lst(idxMaxNoiseLevel).Items.Add(s36.dBA_no)
            lst(idxMaxNoiseLevel).Items.Add(s36.dBA_yes)
        End If
        ' water 
        ' -----
        lbl(idxWaterDat).Text = s36.ACQUA
        WaterDat1 = s36.Portata : WaterDat2 = s36.Temperat : WaterDat3 = s36.DeltaP
        lst(idxWaterDat).Items.Add(WaterDat1)
        lst(idxWaterDat).Items.Add(WaterDat2)
        lst(idxWaterDat).Items.Add(WaterDat3)

        ' glycol 
        ' -----
        lbl(idxGlycolDat).Text = s36.Glycol
        ' Glycol_Names
        Get_Glycol_Names()
        ' UBound plus one gives the element count of the zero-based array, e.g. UBound 4 gives 5
        ' glycols.
        Glycols_Count = UBound(Glycol_Names) + 1
        lst(idxGlycolDat).Items.AddRange(Glycol_Names)


        ' pressure
        ' --------
        If idxExtPress > 0 Then lbl(idxExtPress).Text = s36.ExtPress

        ' air data
        ' ---------
        If idxAirDat > 0 Then
            lbl(idxAirDat).Text = s36.ARIA
            lst(idxAirDat).Items.Add(s36.Umidit)
            lst(idxAirDat).Items.Add(s36.Bulbo_umido)
        End If

        ' input type
        ' -----------
        If idxDatAzzer > 0 Then
            lbl(idxDatAzzer).Text = s36.INPUT
            lst(idxDatAzzer).Items.Add(s36.Azzerare) : lst(idxDatAzzer).Items.Add(s36.Conservare)
        End If


        '
        ' Dimensions labels and combo boxes of section 2 and 3
        ' ----------------------------------------------------
        Me.SizeOnTexts()

        Text0.Width = combo_width : Text1.Width = combo_width : Text2.Width = combo_width
        For i = 0 To LastInput

            ' Pressure and glycol lists draw normally, the fan type keeps its own drawing, and all
            ' other lists draw variable items with a drop-down 14 px wider than the box.
            If i = idxExtPress Or i = idxGlycolDat Then
                lst(i).DrawMode = DrawMode.Normal
            ElseIf i = idxFanType Then   ' dimensioning of dropdown boxes
            Else
                lst(i).DrawMode = DrawMode.OwnerDrawVariable
                lst(i).DropDownWidth = lst(i).Width + 14
            End If

        Next i

        ' glycol max. items' limit
        lst(idxGlycolDat).MaxDropDownItems = 7

        If idxExtPress > 0 Then
            lst(idxExtPress).MaxDropDownItems = 6
            ' The pressure list and its drop-down are fixed at 25 * 4 = 100 px, regardless of the
            ' width set by the loop above.
            lst(idxExtPress).Width = 25 * 4 : lst(idxExtPress).DropDownWidth = 25 * 4
        End If

    End Sub

    ''' <summary>
    ''' Refills the coil list while keeping the choice: it uses the current selection, or else the
    ''' stored NumOfCoils minus one (2 becomes index 1), and never goes below 0.
    ''' </summary>
    Private Sub Set_NumOfCoils()
        Dim idxNumOfCoilsSelectedIndx As Int32
        idxNumOfCoilsSelectedIndx = lst(idxNumOfCoils).SelectedIndex
        If idxNumOfCoilsSelectedIndx < 0 Then idxNumOfCoilsSelectedIndx = inp(ActualPos).NumOfCoils - 1
        If idxNumOfCoilsSelectedIndx < 0 Then idxNumOfCoilsSelectedIndx = 0
        lst(idxNumOfCoils).Items.Clear()
        ' For FAIR SK, SKECM or a shown code above 100, three entries are offered and the
        ' selection is left to FAIR_NumOfCoils_To_Show rather than to the saved index.
        If IsUser("FAIR") And (IS_SK() Or IS_SKECM() Or inp(ActualPos).FanType > 100) Then
            lst(idxNumOfCoils).Items.Add(s_2_4.lst_idxNumOfCoils_1)
            lst(idxNumOfCoils).Items.Add(s_2_4.lst_idxNumOfCoils_2)
            lst(idxNumOfCoils).Items.Add(s_2_4.lst_idxNumOfCoils_3)
            FAIR_NumOfCoils_To_Show()
        Else
            lst(idxNumOfCoils).Items.Add(s_2_4.lst_idxNumOfCoils_1)
            lst(idxNumOfCoils).Items.Add(s_2_4.lst_idxNumOfCoils_2)
            ' With only two entries, a saved index out of range falls back to the first one: a
            ' stored 3 gives index 2, which is reset to 0 and stored back as 1 coil.
            If idxNumOfCoilsSelectedIndx < 0 Or idxNumOfCoilsSelectedIndx >= lst(idxNumOfCoils).Items.Count Then idxNumOfCoilsSelectedIndx = 0

            lst(idxNumOfCoils).SelectedIndex = idxNumOfCoilsSelectedIndx
            inp(ActualPos).NumOfCoils = lst(idxNumOfCoils).SelectedIndex + 1
        End If
    End Sub
    ''' <summary>
    ''' For SK and SKECM with SK_Version_ELVIRA 0, the shown code is the real code plus 100 (7
    ''' becomes 107); other cases show the real code.
    ''' </summary>
    Private Function FAIR_Give_Fantype_To_Show() As Integer
        If IS_SK() Or IS_SKECM() Then
            If inp(ActualPos).SK_Version_ELVIRA = 0 Then
                Return inp(ActualPos).FanType + 100
            Else
                Return inp(ActualPos).FanType
            End If
        Else ' TRS
            Return inp(ActualPos).FanType
        End If
    End Function
    ''' <summary>
    ''' Reverses the shown code: 107 gives 7 with SK_Version_ELVIRA 0, while a code of 100 or less
    ''' under SK or SKECM sets it to 1, so a shown/back round trip keeps both the code and the flag.
    ''' </summary>
    Private Function FAIR_Give_Fantype_from_Show() As Integer
        If inp(ActualPos).FanType > 100 Then
            inp(ActualPos).SK_Version_ELVIRA = 0
            Return inp(ActualPos).FanType - 100
        Else
            If IS_SK() Or IS_SKECM() Then
                inp(ActualPos).SK_Version_ELVIRA = 1
                Return inp(ActualPos).FanType
            Else ' TRS
                Return inp(ActualPos).FanType
            End If
        End If
    End Function
    Private Sub Insert_ResaMax_Items()
        ' Without a capacity row, the mode is forced to index 1 and no list is built.
        If idxResaMax < 0 Then Actual_ResaMax_SelectedIndex = 1 : Exit Sub
        lst(idxResaMax).Items.Clear()
        lst(idxResaMax).Items.Add(s36.Scelta) : lst(idxResaMax).Items.Add(s36.Verifica)
        lst(idxResaMax).Items.Add(s36.Verifica_PANORAMICA)
        ' The fourth mode exists only for MELREMEX CRC.
        If IsUser("MELREMEX") AndAlso IS_CRC() Then
            lst(idxResaMax).Items.Add("Verify at fan-speed MED, with corrected external pressure at fan-speeds MIN+MAX")
        End If

        ' A previous selection outside the new list falls back to 0, e.g. index 3 after leaving
        ' MELREMEX CRC, where only three entries remain.
        If Actual_ResaMax_SelectedIndex < 0 Or Actual_ResaMax_SelectedIndex > lst(idxResaMax).Items.Count - 1 Then
            Actual_ResaMax_SelectedIndex = 0
        End If
        lst(idxResaMax).SelectedIndex = Actual_ResaMax_SelectedIndex
    End Sub

    Private Sub AtChange_FanType()
        ' SelectedIndex + 1 maps the list position to Shown_FanTypes_Codes, which starts at 1; the
        ' user conversions follow so that the stored code is the real one.
        inp(ActualPos).FanType = Shown_FanTypes_Codes(lst(idxFanType).SelectedIndex + 1)
        If IsUser("MELREMEX") Then
            inp(ActualPos).FanType = MELREMEX_Give_Fantype_from_Motor()
        End If
        If IsUser("FAIR") Then
            inp(ActualPos).FanType = Me.FAIR_Give_Fantype_from_Show()
        End If
        If IsUser("FAIR") Then
            Set_NumOfCoils()
        End If
        If idxQualiFun >= 0 Then lst(idxQualiFun).Enabled = True


        ' BLOCK OF dBa_Dat FOR CVP
        ' -------------------
        If idxMaxNoiseLevel > 0 Then
            If IS_CVP() Or IS_CVP_ECM() Then
                lst(idxMaxNoiseLevel).Enabled = True
                lst(idxMaxNoiseLevel).SelectedIndex = 0
                inp(ActualPos).dBa_Dat = 0
                lst(idxMaxNoiseLevel).Enabled = False
            Else
                lst(idxMaxNoiseLevel).Enabled = True
            End If
        Else
            inp(ActualPos).dBa_Dat = 0
        End If

        ' VERSIONI DI UNA FIAMMA
        ' -----------------------
        If idxEsecuz < 0 Then
            MTO_ACCESSORIES.Visible = False : CHECKED_COMBO_BTN_DROPDOWN.Visible = False : CHECKED_COMBO_LABEL.Visible = False : CHECKED_COMBO_PICT.Visible = False
            CKCOMBO_LIST2.Visible = False
        ElseIf IS_MTL() Or IS_MTL_ECM() Then
            MTO_ACCESSORIES.Visible = True : CHECKED_COMBO_BTN_DROPDOWN.Visible = False : CHECKED_COMBO_LABEL.Visible = False : CHECKED_COMBO_PICT.Visible = False
            CKCOMBO_LIST2.Visible = False
            lst(idxEsecuz).Visible = False
            Set_MTO_Parms_2()
            Set_MTO_ACCESSORIES_State()
        ElseIf IS_CVP() Or IS_CVP_ECM() Then
            inp(ActualPos).Esecuz = 0
            CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CVP()
        ElseIf IS_CFF_ECM() Then
            inp(ActualPos).Esecuz = 1
            CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CFF()

        ElseIf IsUser("MELREMEX") Then
            If IS_CCN() Or IS_CCN_ECM() Then
                CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CCN_Melremex()
            ElseIf IS_CRC() Or IS_CRC_ECM() Then
                CKCOMBO_LIST2_Fill_DescrOfVERSIONS_CRC_Melremex()
            ElseIf (IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM()) And IsUser("MELREMEX") Then
                Me.FillEsecuz()
                setEsecuz_Melremex()
                Me.SetEsecuzVisible()
            Else
                SetEsecuzVisible()
            End If
        Else ' VERSIONI A DUE FIAMME (CKCOMBO_LIST2 INVISIBILE)
            SetEsecuzVisible()
        End If


        ' The capacity list is rebuilt because its fourth entry depends on the fan type being
        ' MELREMEX CRC.
        Insert_ResaMax_Items()

        ' CVP, CFF ECM and the CRR types are locked to one coil; plain CRR also locks execution to
        ' the first entry, stored as 1.
        If IS_CVP() Or IS_CVP_ECM() Or IS_CFF_ECM() Then
            lst(idxNumOfCoils).Enabled = True : lst(idxNumOfCoils).SelectedIndex = 0 : inp(ActualPos).NumOfCoils = 1 : lst(idxNumOfCoils).Enabled = False
            Me.ChkQualiFun()
            If idxEsecuz >= 0 Then lst(idxEsecuz).Enabled = False
            lst(idxGlycolDat).Enabled = True
        ElseIf IS_CRR_ECM() Then
            lst(idxNumOfCoils).Enabled = True
            lst(idxNumOfCoils).SelectedIndex = 0 : inp(ActualPos).NumOfCoils = 1
            lst(idxNumOfCoils).Enabled = False
            Me.ChkQualiFun()
            If idxEsecuz >= 0 Then lst(idxEsecuz).Enabled = True
            lst(idxGlycolDat).Enabled = True
        ElseIf IS_CRR() Then
            lst(idxNumOfCoils).Enabled = True
            lst(idxNumOfCoils).SelectedIndex = 0 : inp(ActualPos).NumOfCoils = 1
            lst(idxNumOfCoils).Enabled = False
            Me.ChkQualiFun()
            If idxEsecuz >= 0 Then lst(idxEsecuz).Enabled = True : lst(idxEsecuz).SelectedIndex = 0 : inp(ActualPos).Esecuz = 1 : lst(idxEsecuz).Enabled = False
            lst(idxGlycolDat).Enabled = True
        Else
            If idxNumOfCoils >= 0 Then lst(idxNumOfCoils).Enabled = True
            If idxEsecuz >= 0 Then lst(idxEsecuz).Enabled = True
            lst(idxGlycolDat).Enabled = True
        End If

        If IsUser("MELREMEX") Then
            Me.SetMotorType()
            ' Passing True stops AtChange_MotorType from calling this handler again, which would
            ' otherwise loop between the two.
            Me.AtChange_MotorType(True)
        End If


        ' rettangolare - circolare
        SetEsecuz()


        ' Find spare voltage frequency couples along with 
        ' currents (CCN nad CRS series) and max speeds. 
        ' --------------------------------------------
        If IS_CCN() Or IS_CCN_ECM() Then SetCCNParms()

        If IS_CRSO() Or IS_CRSL() Then Set_CRS_Parms()
        If IS_CRS_ECM() Or IS_CRSL_ECM() Then Set_CRS_Parms()

        If IS_SK() Then SetSkParms2()  ' SK version parameters
        If IS_SKECM() Then SetSkParms2ECM()  ' SK version parameters
        If IS_SKJECM() Then SetSkParms2ECM()  ' SK version parameters


        If ATLAS_PROGRAM_VERSION Then Set_ATLAS_Parms()

        If IS_MTL() Or IS_MTL_ECM() Then Set_MTO_Parms()

        SetResaMaxModel()

        SetModelsByCoil()

        ' inserts speeds
        ' --------------
        InsSpeeds()

        ' Insert external pressure
        ' ----------------------------
        SetExtPress()

    End Sub
    Private Sub Decode_Esec_CRS_MELREMEX()
        inp(ActualPos).Filter = 0 : inp(ActualPos).Connection_Side = 0

        ' The index is used as it is (0 to 3), unlike the +1 in AtChange_Esecuz. The entries
        ' follow DescrOfVERSIONS_CRS_MELREMEX: left/standard, right/standard, left/G3, right/G3.
        Dim esec As Int32 = lst(idxEsecuz).SelectedIndex
        inp(ActualPos).Esecuz = esec

        ' Example: index 3 gives Filter 1 and Connection_Side 1, while index 2 gives Filter 1 and
        ' side 0.
        If esec = 2 Or esec = 3 Then inp(ActualPos).Filter = 1
        If esec = 1 Or esec = 3 Then inp(ActualPos).Connection_Side = 1


    End Sub
    Private Sub AtChange_Esecuz()
        ' rettangolare - circolare
        If (IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM()) And IsUser("MELREMEX") Then
            ' MELREMEX CRS units decode their execution into filter and side, and skip the SK and
            ' pressure steps below.
            Decode_Esec_CRS_MELREMEX()
            SetResaMaxModel()
            SetModelsByCoil()
            Exit Sub
        End If

        ' compiling struct fields
        ' ----------------------
        Dim i_Esecuz As Short
        ' Execution is stored one-based, so the first entry is saved as 1.
        i_Esecuz = lst(idxEsecuz).SelectedIndex + 1

        inp(ActualPos).Esecuz = i_Esecuz


        ' SK families recompute their parameters and save the version on every execution change.
        If IS_SK() Then
            SetSkParms2() : SAVE_SK_VERSION()
        End If
        If IS_SKECM() Then
            SetSkParms2ECM() : SAVE_SK_VERSION()
        End If
        If IS_SKJECM() Then
            SetSkParms2ECM() : SAVE_SK_VERSION()
        End If

        SetResaMaxModel()

        SetModelsByCoil()

        ' Insert external pressure
        ' ----------------------------
        If IS_CRT() Or IS_CRTECM() Or IS_CRC() Or IS_CRC_ECM() Then SetExtPress()

    End Sub
    ''' <summary>
    ''' Stores the zero-based motor choice, reruns the fan-type handler unless called from it, then
    ''' recomputes the fan type from the motor and resets the speed range.
    ''' </summary>
    Private Sub AtChange_MotorType(Optional ByVal from_AtChange_FanType As Boolean = False)
        If IsUser("MELREMEX") Then
            inp(ActualPos).MotorType = lst(idxMotorType).SelectedIndex

            If Not from_AtChange_FanType Then Me.AtChange_FanType()
            inp(ActualPos).FanType = MELREMEX_Give_Fantype_from_Motor()
            CKCOMBO_LIST2_Set_SpeedRange_Melremex_at_Loasd()
        End If
    End Sub



End Class
