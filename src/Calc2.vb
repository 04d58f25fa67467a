' Builds the grid of candidate fan-coil units for inp(ActualPos). It walks model sizes, coil types
' and fan speeds, runs the coil calculation, applies the power-tolerance and noise tests, and
' appends the survivors as rows of Txts and Values_From_Calc. ExeCalc calls Calcolo once, or twice
' for QualiFun 3 to 6, where the second pass is limited to combinations the first pass recorded.
' On OK from OneModelCalc, OneModel_OUT calls the OUT_ writers in an order that matters, because
' later writers read MotorW, PCalc, PSE, dpw and kPaFormatter set by earlier ones. State travels
' through module fields and globals, and Parm.PressedKey = 10, set by ErMesg, stops the run.
Option Compare Text

Module Calc2

    'Menu Chiamante "Bottoni Calcola"
    '________________________________

    Private Enum calc_exit
        ''' <summary>
        ''' Result codes of OneModelCalc. Only OK lets Calcolo and CalcoloByVolts_Simple write a
        ''' row. CalcoloByVolts also reads the other codes so it can stop its voltage search early.
        ''' Under_Toler and Over_Toler mean PRef fell outside the band built from PR, TOL and TO1.
        ''' Too_Many_Grid_Rows means the grid already holds 400 rows. Over_dBA means
        ''' OneModelCalc_dBA rejected the noise level.
        ''' </summary>
        OK
        ControlloDati
        CoilCalc
        PRef_zero
        Under_Toler
        Over_Toler
        Too_Many_Grid_Rows
        Over_dBA
        UnavailableCoilModel
    End Enum

    ''' <summary>
    ''' Filled only in the user-specific noise branches of OneModelCalc_dBA and
    ''' OUT_VALS_FOR_MELREMEX. Both are copied into the saved row, so a family that never sets them
    ''' passes on whatever value the previous candidate left.
    ''' </summary>
    Private NoiseCriteria As Single
    Private ThrowDistance As Single

    Private MotorW As Single
    ''' <summary>
    ''' kPaFormatter is the format string OUT_WATER_DAT picks for the current row's AcquakPa cell.
    ''' OUT_CERTIF_DATA and DPW_RERATED rewrite that cell with the same format, so both must run
    ''' after OUT_WATER_DAT.
    ''' </summary>
    Private SPEED_NAME As String
    Private kPaFormatter As String
    Private AirFlowM3h As Single

    ''' <summary>
    ''' ActualModelName is first built in OneModelCalc from the size tables. OneModel_OUT may
    ''' replace it from user or execution tables before it is written to the Modello column and
    ''' saved with the row.
    ''' </summary>
    Private ActualModelName As String
    Private MODEL_DESCR_BY_EXECUTION As String
    Private ActualModelName_GARREREL As String
    ''' <summary>
    ''' Set during a cooling pass of QualiFun 5 to record whether that row qualified for certified
    ''' data. The later heating pass of a single-coil unit uses it, and it only qualifies if the
    ''' cooling side did.
    ''' </summary>
    Private WasFirstFunctCertif As Boolean

    ''' <summary>
    ''' Noise values of the current candidate. The _in/_out/_global variants come from per-family
    ''' tables for the MTL, CRSO, CRSL and their ECM families. DBAp and DBAw come from the speed
    ''' tables for the other families.
    ''' </summary>
    Private DBAp As Single
    Private DBAp_out As Single
    Private DBAp_global As Single
    Private DBAp_in As Single
    Private DBAw As Single
    Private DBAw_out As Single
    Private DBAw_global As Single
    Private DBAw_in As Single
    Private NoiseR As Single
    ''' <summary>
    ''' True during the first Calcolo call of ExeCalc and False during the second. It decides
    ''' whether the progress window is opened and whether PROGRESS_STRING recomputes its totals or
    ''' offsets the index into the second half.
    ''' </summary>
    Private FirstPass As Boolean
    ''' <summary>
    ''' Progress counters: the Full values are totals per loop level, and the Actual values are the
    ''' current position at each level. They are combined in PROGRESS_STRING.
    ''' </summary>
    Private FullMedial As Short
    Private FullIntern As Short
    Private FullExtern As Short
    Private ActualMedial As Short
    Private ActualIntern As Short
    Private ActualExtern As Short
    ''' <summary>
    ''' Module-level loop variable for the speed position. It is shared with OneModelCalc_dBA,
    ''' ControlloDati, Coil_Checked and OUT_SAVE_DATA_OF_ONE_MODEL, which read it instead of
    ''' receiving it as a parameter, so changing it anywhere during the loop changes what they look
    ''' up.
    ''' </summary>
    Private ActualSpeedIdx_of_Calc2 As Short
    ''' <summary>
    ''' Copy of inp(ActualPos).FanType taken at the start of ExeCalc. The size, speed and noise
    ''' tables are indexed with it, while other lookups use FanType.
    ''' </summary>
    Private FanType2 As Short
    'Corrective Action
    '_________________
    Private Selection_Not_Possible_Message As String
    ''' <summary>
    ''' Both texts are read in ExeCalc from successive FramLin calls after FrameParm(46). They are
    ''' then copied into FANCOIL_SELECTION_ERROR_MESSAGE when no row survives or when ControlloDati
    ''' finds inconsistent temperatures.
    ''' </summary>
    Private Error_In_Temperature_Values_Message As String
    '_______________________________________________________________________________________

    Private CoilTypeIdx As Short
    ''' <summary>
    ''' Row loop counter shared by the trimming loops in ExeCalc. It is a module field, so it keeps
    ''' its last value between calls.
    ''' </summary>
    Private k As Short
    Private Fglycol As Single
    Private PRisc As Single
    Private PTot As Single
    Private PCalc As Single
    ''' <summary>
    ''' The power value compared against PR. It equals PCalc, or PSE when cooling is judged on
    ''' sensible output. CalcoloByVolts reads it after each OneModelCalc to steer its voltage
    ''' search.
    ''' </summary>
    Private PRef As Single
    ''' <summary>
    ''' Percentage by which PRef exceeds PR. It stays 0 when ResaMax is nonzero or PR is not
    ''' positive, and is shown in the Marg column only when PrintPercen is set.
    ''' </summary>
    Private Perc As Single
    Private PREZ As Single
    ''' <summary>
    ''' Margin per grid row, indexed by row number (0 to 400). OUT_SAVE_DATA_OF_ONE_MODEL fills it,
    ''' and ExeCalc reads it to pick a default selected row.
    ''' </summary>
    Private Margin(400) As Single
    Private CodiceMagaz As String
    Private DIMENSION As String
    ''' <summary>
    ''' Coil type found by the first pass, indexed by (coil type position, model size, speed
    ''' position). ExeCalc sets every used cell to -1, so during the second pass Coil_Checked
    ''' accepts only the combinations the first pass actually produced.
    ''' </summary>
    Private CoilTypeTab(10, 10, 20) As Short
    ''' <summary>
    ''' Nonzero enables the margin column. Calcolo_Prelim clears it, and Calcolo_First_Last_Model
    ''' sets it only on the full-range path.
    ''' </summary>
    Private PrintPercen As Short
    ''' <summary>
    ''' Nonzero skips the PR tolerance and 400-row checks in OneModelCalc. Calcolo_Prelim sets it to
    ''' -1, and only the full-range path of Calcolo_First_Last_Model with ResaMax other than -2 sets
    ''' it to 0.
    ''' </summary>
    Private DontChkPower As Short
    ''' <summary>
    ''' Zeroed by Calcolo_Prelim and set to -1 once a candidate has passed OneModelCalc's power
    ''' checks. The over-tolerance rejection therefore applies only after the first accepted
    ''' candidate of a pass.
    ''' </summary>
    Private trov As Short
    Private y1 As Short
    Private y0 As Short
    ''' <summary>
    ''' a, b and v are module-wide scratch values reused by several methods for model-name parts,
    ''' format strings and numbers. Any of them may be overwritten by the next method called.
    ''' </summary>
    Private b As String
    Private a As String
    Private C As String
    ''' <summary>
    ''' First grid row of the current pass. Row numbers shown in the num column are counted from it,
    ''' so the second block restarts at 1.
    ''' </summary>
    Private Y3MIN As Short
    Private v As Single
    '_______________________________________________________________________________________
    Private PrgrsBarIdx As Short
    Private PrgrsBarMax As Short
    ''' <summary>
    ''' Index of the external-pressure option, reloaded from inp(ActualPos).ExtPressIdx in several
    ''' methods before it is used for table lookups.
    ''' </summary>
    Private ExtPress As Short
    Private Coil As Short
    Private FanType As Short
    Private NumCoils As Short
    Private NumOfCoilTypes As Short
    ''' <summary>
    ''' Filled by DBA_PARAMETERS. It is subtracted from the table dBA to give DBAp and then, if
    ''' nonzero, added back to give DBAw.
    ''' </summary>
    Private Diff_dB As Short
    ''' <summary>
    ''' Execution index taken from inp(ActualPos).Esecuz. ExeCalc forces it to 4 for the MTL and CRS
    ''' families, and OneModel_OUT uses it to index the price, code and model tables.
    ''' </summary>
    Private Esec As Short
    ''' <summary>
    ''' Copied from inp(ActualPos).ResaMax. A value of 0 enables margin computation and automatic
    ''' row selection, and -2 keeps the power checks switched off in Calcolo_First_Last_Model.
    ''' </summary>
    Private ResaMax As Short

    ''' <summary>
    ''' Entry point. It prepares columns and tables, runs one or two Calcolo passes according to
    ''' QualiFun, checks that rows survived, trims the first block to the models covered by the
    ''' second, and for ResaMax 0 picks a default selected row when none is set.
    ''' </summary>
    Public Sub ExeCalc()
        Try
            ResaMax = inp(ActualPos).ResaMax
            FanType = inp(ActualPos).FanType
            FanType2 = FanType
            y2min = 0
            y2max = 0
            Set_Columns_Order()
            Set_Columns_HEADING()
            NumCoils = inp(ActualPos).NumOfCoils
            FanType = inp(ActualPos).FanType
            ' Esec is reloaded after the column setup. For the MTL and CRS families it is then
            ' fixed to 4, so their price and model lookups use that execution whatever was
            ' entered.
            Esec = inp(ActualPos).Esecuz
            If (Is_MTL() = True Or Is_MTL_ECM() = True) Or (Is_CRSO() = True Or _
           Is_CRS_ECM() = True Or Is_CRSL() = True Or _
           Is_CRSL_ECM() = True) Then
                Esec = 4
            End If
            'Il Ciclo apparentemente più esterno è attribuito alla Calculation Strategy, interna a Min e Max Model
            'Il Ciclo appar+debolm. + interno deriva dal fatto che un modello ha un combinurazione Multicoil
            'Il Ciclo apparentemente più interno dipende dalla diversità delle velocità dei pochi Motori di E.C.
            Dim i As Integer
            Dim s As Single
            ' FrameParm positions the text source and the two following FramLin calls read
            ' consecutive messages. Reversing the two assignments would swap which message is
            ' shown for which error.
            Dim FramLin_act As Short = 46
            FrameParm(FramLin_act)
            Selection_Not_Possible_Message = FramLin()
            Error_In_Temperature_Values_Message = FramLin()
            ' GCP is set from the glycol index band: 0 gives 1, 1 or 2 the first factor, 3 or 4
            ' the second, and anything higher the third.
            i = inp(ActualPos).GlycolConcIdx
            If i = 0 Then
                GCP = 1#
            ElseIf i <= 2 Then
                GCP = 0.9794319#
            ElseIf i <= 4 Then
                GCP = 0.9596929#
            Else
                GCP = 0.92250925#
            End If
            ' Resets CoilTypeTab to -1 so that no stale coil type from an earlier run can satisfy
            ' Coil_Checked. The coil and speed positions start at 1, matching how Calcolo fills
            ' them.
            For mdIdx = 0 To UBound(CoilTypeTab, 2)
                For CoilTypeIdx = 1 To UBound(CoilTypeTab, 1)
                    For ActualSpeedIdx_of_Calc2 = 1 To UBound(CoilTypeTab, 3)
                        CoilTypeTab(CoilTypeIdx, mdIdx, ActualSpeedIdx_of_Calc2) = -1
                    Next
                Next
            Next
            ' The grid is rebuilt from scratch: rows are numbered from 1, and ymin and Y3MIN mark
            ' the start of the first block.
            NumOfRows = 0
            ymin = NumOfRows + 1
            Y3MIN = ymin
            FirstPass = True
            ' QualiFun 1 and 2 run a single pass (heating for 1, cooling for 2). ymax records the
            ' last row written, and the run stops if ErMesg set PressedKey to 10.
            If inp(ActualPos).QualiFun = 1 Then
                Fun = 1
                Calcolo()
                ymax = NumOfRows
                If Parm.PressedKey = 10 Then Exit Sub
            End If
            If inp(ActualPos).QualiFun = 2 Then
                Fun = 2
                Calcolo()
                ymax = NumOfRows
                If Parm.PressedKey = 10 Then Exit Sub
            End If
            ' QualiFun 3 and 5 run cooling first and heating second. The heating pass reads the
            ' cooling rows through Values_From_Calc and CoilTypeTab, so this order is required.
            If inp(ActualPos).QualiFun = 3 Or inp(ActualPos).QualiFun = 5 Then
                Fun = 2
                Calcolo()
                ymax = NumOfRows
                If Parm.PressedKey = 10 Then Exit Sub
                ' Inserts a blank separator row between the two blocks. With five cooling rows,
                ' ymax is 5, row 6 is blank and the heating block starts at y2min = 7.
                LoadOneLineOfTXTS()
                Fun = 1
                ' The second block is bounded by y2min and y2max. FirstPass = False makes Calcolo
                ' skip reopening the progress window and makes PROGRESS_STRING continue its count.
                y2min = NumOfRows + 1 'n+1
                Y3MIN = y2min
                FirstPass = False
                Calcolo()
                y2max = NumOfRows
                If Parm.PressedKey = 10 Then Exit Sub
            End If
            ' QualiFun 4 and 6 mirror 3 and 5: heating first, then a cooling pass restricted to
            ' what heating produced.
            If inp(ActualPos).QualiFun = 4 Or inp(ActualPos).QualiFun = 6 Then
                Fun = 1
                Calcolo()
                ymax = NumOfRows
                If Parm.PressedKey = 10 Then Exit Sub
                LoadOneLineOfTXTS()
                Fun = 2
                y2min = NumOfRows + 1
                Y3MIN = y2min
                FirstPass = False
                Calcolo()
                y2max = NumOfRows
                If Parm.PressedKey = 10 Then Exit Sub
            End If
            ' An empty first block means no candidate met the requirements. The stored message is
            ' shown and ErMesg leaves PressedKey at 10 for the caller.
            If ymax < ymin Then
                FANCOIL_SELECTION_ERROR_MESSAGE = Selection_Not_Possible_Message
                Unload_PROGRESS_OF_CALC()
                ErMesg()
                Exit Sub
            End If

            If inp(ActualPos).QualiFun <= 2 Then
                If ymax < ymin Then
                    Unload_PROGRESS_OF_CALC()
                    FANCOIL_SELECTION_ERROR_MESSAGE = Selection_Not_Possible_Message
                    ErMesg()
                    Exit Sub
                End If
            Else
                ' Drops leading first-block rows whose model index is below that of the first
                ' second-block row. For example, first-block models 2,3,4,5,6 in rows 1 to 5 and a
                ' second block starting with model 3 move ymin from 1 to 2.
                y0 = ymin
                For k = y0 To ymax  '310107
                    If Values_From_Calc(k).md < Values_From_Calc(y2min).md Then
                        ymin = ymin + 1
                    Else
                        Exit For
                    End If
                Next
                If ymax < ymin Then
                    Unload_PROGRESS_OF_CALC()
                    FANCOIL_SELECTION_ERROR_MESSAGE = Selection_Not_Possible_Message
                    ErMesg()
                    Exit Sub
                End If

                ' Drops trailing first-block rows whose model index exceeds the model of the last
                ' second-block row. With that last model being 5, ymax moves back from row 5 to
                ' row 4, leaving only models both blocks share.
                y1 = ymax 'n+1
                For k = y1 To ymin Step -1  '310107
                    If Values_From_Calc(k).md > Values_From_Calc(y2max).md Then
                        ymax = ymax - 1
                    Else
                        Exit For
                    End If
                Next
                If ymax < ymin Then
                    Unload_PROGRESS_OF_CALC()
                    FANCOIL_SELECTION_ERROR_MESSAGE = Selection_Not_Possible_Message
                    ErMesg()
                    Exit Sub
                End If
            End If
            ' Picks a default row only when none was chosen (Scelto below 0). It starts at ymin
            ' and moves to the first row in range whose margin is above 0 and below s, then stops.
            ' Margins -5, 12, 3 therefore select the second row.
            s = 999
            If ResaMax = 0 Then
                If inp(ActualPos).Scelto < 0 Then
                    inp(ActualPos).Scelto = ymin
                    For k = ymin To ymax
                        If Margin(k) > 0 Then
                            If Margin(k) < s Then
                                inp(ActualPos).Scelto = k
                                s = Margin(k)
                                Exit For
                            End If
                        End If
                    Next k
                    inp(ActualPos).SelectedUnit = inp(ActualPos).Scelto
                End If
            End If
        Catch ex As Exception
            ' Error code 54 marks an unexpected exception. The Finally still closes the progress
            ' window on every exit path, including the early Exit Subs above.
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        Finally
            Unload_PROGRESS_OF_CALC()
        End Try
    End Sub

    ''' <summary>
    ''' Appends one empty row to Txts. ReDim Preserve may only resize the last dimension, which is
    ''' why rows are that dimension; every column of the new row is set to an empty string.
    ''' </summary>
    Private Sub LoadOneLineOfTXTS()
        Dim i As Integer
        Dim dummy As Integer
        NumOfRows = NumOfRows + 1
        dummy = UBound(Txts, 1)
        If UBound(Txts, 2) < NumOfRows Then ReDim Preserve Txts(dummy, NumOfRows)
        For i = 0 To dummy
            Txts(i, NumOfRows) = ""
        Next
    End Sub
    ''' <summary>
    ''' Shows the stored error, sets PressedKey to 10 so OneModelCalc refuses further work and
    ''' ExeCalc exits, and leaves "*" in the message so a later equality test against a specific
    ''' message fails.
    ''' </summary>
    Private Sub ErMesg()
        DoMsgBox(FANCOIL_SELECTION_ERROR_MESSAGE, 30000)
        Parm.PressedKey = 10
        FANCOIL_SELECTION_ERROR_MESSAGE = "*"
    End Sub

    ''' <summary>
    ''' Prepares the water inputs for the next coil calculation and validates the temperature
    ''' ordering. Any failure leaves a non-empty FANCOIL_SELECTION_ERROR_MESSAGE, which OneModelCalc
    ''' turns into a full stop of the run through ErMesg.
    ''' </summary>
    Private Sub ControlloDati()
        Try
            FANCOIL_SELECTION_ERROR_MESSAGE = ""
            ' When AutoWaterFlow is set (second heating pass of QualiFun 5 with one coil), QW is
            ' taken from the first-pass row with the same coil type, model and speed position, so
            ' heating uses the first pass's flow.
            If AutoWaterFlow <> 0 Then
                QW = 0
                Dim y As Integer
                For y = ymin To ymax
                    If CoilTypeTab1(y) = CoilType And mdIdx = Values_From_Calc(y).md And ActualSpeedIdx_of_Calc2 = Values_From_Calc(y).ForTo_Speed_Value Then
                        QW = Values_From_Calc(y).qw
                        Exit For
                    End If
                Next y
                ' TU is set just 0.1 beside TE, below it for heating and above it for cooling, so
                ' the ordering checks further down are met.
                If Fun = 1 Then
                    TU = TE - 0.1
                Else
                    TU = TE + 0.1
                End If
                ' With no matching first-pass row, QW falls back to 300.
                If QW = 0 Then
                    QW = 300
                End If
            ElseIf IsWaterTemp <> 0 Then
                QW = 0
            ElseIf IsWaterDrop Then
            End If

            ' Heating requires TE > TS, and with IsWaterTemp also TE > TU > TS. For example TE 70,
            ' TU 60, TS 20 passes, while TU 75 fails and sets code 6.
            If Fun = 1 Then
                If IsWaterTemp And (TE <= TU Or TU <= TS) Then
                    FANCOIL_SELECTION_ERROR_MESSAGE = Error_In_Temperature_Values_Message
                    FANCOIL_SELECTION_ERROR_CODE = 6
                End If
                If TE <= TS Then
                    FANCOIL_SELECTION_ERROR_MESSAGE = Error_In_Temperature_Values_Message
                    FANCOIL_SELECTION_ERROR_CODE = 6
                End If
            ElseIf Fun = 2 Then
                ' Cooling requires TE < TS, and with IsWaterTemp also TE < TU.
                If IsWaterTemp And (TE >= TU) Then
                    FANCOIL_SELECTION_ERROR_MESSAGE = Error_In_Temperature_Values_Message
                    FANCOIL_SELECTION_ERROR_CODE = 6
                End If
                If TE >= TS Then
                    FANCOIL_SELECTION_ERROR_MESSAGE = Error_In_Temperature_Values_Message
                    FANCOIL_SELECTION_ERROR_CODE = 6
                End If
                ' With IsAirTh, inp(ActualPos).TH must lie above TE and not above TS. Otherwise
                ' the temperature message and code 6 are set.
                If IsAirTh And (inp(ActualPos).TH <= TE Or inp(ActualPos).TH > TS) Then
                    FANCOIL_SELECTION_ERROR_MESSAGE = Error_In_Temperature_Values_Message
                    FANCOIL_SELECTION_ERROR_CODE = 6
                End If
            End If
        Catch ex As Exception
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Sub
    ''' <summary>
    ''' Returns through its ByRef arguments the dBa column index i and the decibel offset Delta_dB
    ''' for the current family. i is 1 for most families and depends on the coil count or CoilType
    ''' for the others. Delta_dB defaults to 9, is 0 for the ATLAS_PROGRAM_VERSION build and the
    ''' plain SK families, and is 12 in one user-specific case.
    ''' </summary>
    Public Sub DBA_PARAMETERS(ByVal NumCoils As Short, ByVal CoilType As Short, _
            ByRef i As Short, ByRef Delta_dB As Short)
        If IS_CRR() Or IS_CRR_ECM() Or IS_CFR() Or IS_CFF_ECM() Then
            i = 1  'one tube
        ElseIf IS_CVP() Or IS_CVP_ECM() Or IS_CRC() Or IS_CRC_ECM() Or (Is_CRSO() = True Or _
               Is_CRS_ECM() = True Or Is_CRSL() = True Or _
               Is_CRSL_ECM() = True) Then
            If NumCoils = 1 Then
                i = 1
            Else 'two tubes
                i = 2
            End If
        ElseIf IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
            i = 1
        ElseIf IS_CCN() Or IS_CCN_ECM() Or IS_CRT() Or IS_CRTECM() Or IS_MTL() Or IS_MTL_ECM() Then
            i = 1
        Else
            'Entra in gioco CoilType
            If CoilType = 1 Then
                ' Fallback mapping by CoilType: 1 gives column 1, 2 gives column 3, and 3 or 4
                ' give column 2. Any other CoilType leaves i at the value the caller passed in.
                i = 1
            ElseIf CoilType = 2 Then
                i = 3
            ElseIf CoilType = 3 Then
                i = 2
            ElseIf CoilType = 4 Then
                i = 2
            End If
        End If
        ' The order matters: later lines override earlier ones, so the user-specific 12 wins over
        ' the 0 set for SK families or the ATLAS_PROGRAM_VERSION build.
        Delta_dB = 9
        If ATLAS_PROGRAM_VERSION Then Delta_dB = 0
        If IS_SK() Or IS_SKECM() Then Delta_dB = 0
        If IsUser("MELREMEX") Then
            If (IS_CRC() OrElse IS_CRC_ECM()) AndAlso Is_Melremex_RETURN_AIR_SIDE = 3 Then
                Delta_dB = 12
            End If
        End If
    End Sub

    ''' <summary>
    ''' Evaluates the current candidate (mdIdx, CoilType, ActualSpeed and the module flags). It
    ''' validates inputs, runs COIL_PERFORMANCE_CALC, takes the resulting power, applies the
    ''' tolerance and row-count limits, builds the model name and finally runs the noise test. The
    ''' first failing step decides the returned calc_exit.
    ''' </summary>
    Private Function OneModelCalc() As Short
        Try
            OneModelCalc = calc_exit.OK
            ActualModelName = "--"
            Dim ftf As Integer
            ftf = inp(ActualPos).QualiFun

            ' Once ErMesg has set PressedKey to 10, every later candidate returns here without any
            ' calculation, which empties the remaining loops.
            If Parm.PressedKey = 10 Then Return calc_exit.ControlloDati
            ' A failed data check is treated as fatal: ErMesg sets PressedKey, so the whole
            ' selection stops, not just this candidate.
            ControlloDati()
            If FANCOIL_SELECTION_ERROR_MESSAGE <> "" Then
                ErMesg()
                Return calc_exit.ControlloDati
            End If

            EcoCoilsTypeoutput = 0
            ' EcoCoilsTypeoutput is reset before each coil calculation. P and PSE are read right
            ' after this call.
            COIL_PERFORMANCE_CALC()

            'Stabilisci se Modello Disponibile e controlla Limiti al Trasporto d'Aria
            '-----------------------------------------------------------------------
            If FANCOIL_SELECTION_ERROR_MESSAGE = MODEL_BY_COIL_NOT_AVAILABLE Then
                Return calc_exit.CoilCalc
            End If

            ' An airflow-range failure skips only this candidate. The message is cleared so the
            ' next ControlloDati sees no error and the run continues.
            If FANCOIL_SELECTION_ERROR_MESSAGE = OUT_OF_AIRFLOW_RANGE_ERROR_MESSAGE Then
                FANCOIL_SELECTION_ERROR_MESSAGE = ""
                Return calc_exit.CoilCalc
            End If
            '-----------------------------------------------------------------------
            If Fun = 1 Then 'heating
                PRisc = P
            Else
                PTot = P
            End If

            ' For MTL sizes up to index 5 in cooling, PSE is scaled by 0.98 before it can become
            ' PRef.
            If Is_MTL() Then
                If mdIdx <= 5 Then
                    If Fun = 2 Then
                        PSE = PSE * 0.98
                    End If
                End If
            End If
            If Fun = 1 Then
                PCalc = PRisc
            Else
                PCalc = PTot
            End If
            '-----------------------------------------------------------------------
            PRef = PCalc

            ' Cooling can be judged on the sensible value PSE instead of the total when the input
            ' asks for it and the total is above 0.1.
            If Fun = 2 And inp(ActualPos).IsSensPower And PTot > 0.1 Then PRef = PSE
            '-----------------------------------------------------------------------

            If PRef <= 0 Then Return calc_exit.PRef_zero
            ' When DontChkPower is set, the jump bypasses both the tolerance band and the 400-row
            ' limit.
            If DontChkPower <> 0 Then GoTo Salta9
            ' Band test: with PR 1000, TOL 1.4 and TO1 2.0, PRef must be at least about 714. Above
            ' 2000 it is rejected only once trov shows a candidate has already passed.
            If PRef < PR / TOL Then Return calc_exit.Under_Toler
            If PRef > PR * TO1 And trov Then Return calc_exit.Over_Toler

            ' Stops at 400 rows, matching the upper bound of Margin.
            If NumOfRows >= 400 Then Return calc_exit.Too_Many_Grid_Rows

            '-----------------------------------------------------------------------
Salta9:

            ' Example: PRef 1150 with PR 1000 gives Perc 15. ResaMax nonzero or PR not positive
            ' leave Perc at 0.
            Perc = 0 'Percental surplus
            If ResaMax <> 0 Then GoTo Salta11
            If PR <= 0 Then GoTo Salta10
            Perc = PRef / PR * 100 - 100
Salta10:

Salta11:
            '-----------------------------------------------------------------------
            trov = -1
            ' Model name parts: a from FC(FanType2).Model and b from the size name for this
            ' CoilType. An empty or "-" size name means this coil type has no model at this size.
            a = FC(FanType2).Model
            b = FC(FanType2).SZ(mdIdx).Nam(CoilType)
            ' Sets PRef to 0 and logs the missing name. The message is left set, but the next
            ' ControlloDati clears it, so only this candidate is dropped.
            If b = "" Or b = "-" Then
                PRef = 0
                FANCOIL_SELECTION_ERROR_MESSAGE = MODEL_BY_COIL_NOT_AVAILABLE
                FANCOIL_SELECTION_ERROR_CODE = 7
                AddTo_LOG_MESSAGES(MODEL_BY_COIL_NOT_AVAILABLE + ": FC().SZ().Nam(CoilType) NULL")
                Return calc_exit.UnavailableCoilModel
            End If
            RefineSizeName(a, b, mdIdx, CoilType)
            ' How the two parts are joined depends on the user and build: with a hyphen, directly,
            ' or with a space. RefineSizeName runs first and may change either part.
            If IsUser("SYTANIX") Then
                If IS_CRC() Or IS_CRC_ECM() Then
                    a = a & "-" & b
                Else
                    a = a + b
                End If
            ElseIf IsUser("WELNOTIA CYRODOR QUAVEVEL GARRINIX") Then
                a = a + b
            ElseIf IsUser("MELREMEX") And (IS_CRC() Or IS_CRC_ECM()) Then
                a = a + b
            ElseIf ATLAS_PROGRAM_VERSION Then
                a = a + b
            Else
                a = a & " " & b
            End If
            ActualModelName = a
            ' The noise test runs last, so a candidate that fails it still has its power, margin
            ' and model name computed in the module fields.
            If OneModelCalc_dBA() = False Then
                FANCOIL_SELECTION_ERROR_CODE = 30
                Return calc_exit.Over_dBA
            End If
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
            OneModelCalc = calc_exit.CoilCalc
        End Try
    End Function
    ''' <summary>
    ''' Computes DBAp, DBAw and, for the MTL and CRS families, their in/out/global components. It
    ''' then checks the relevant value against the input dBA limit. Returns True to keep the
    ''' candidate; an exception shows a message and returns the default False.
    ''' </summary>
    Private Function OneModelCalc_dBA() As Boolean
        Try
            Dim ftf, i, j, dbaIdx As Integer
            Dim delta_db_tro As Single
            ftf = inp(ActualPos).QualiFun
            'Stabilisci DBA
            '-----------------------------------------------------------------------
            Dim delta_db As Single
            ' All component values are zeroed so families without component tables show 0 rather
            ' than the previous candidate's numbers.
            DBAw_out = 0
            DBAw_global = 0
            DBAw_in = 0
            DBAp_out = 0
            DBAp_global = 0
            DBAp_in = 0
            ExtPress = inp(ActualPos).ExtPressIdx
            ' The table column is CInt((pressure + 4.9) / 10): a pressure value of 30 gives
            ' CInt(3.49) = 3, and 35 gives CInt(3.99) = 4. The row is the actual speed derived
            ' from the speed position.
            If IS_CRSO() Then
                'Convert the values position to be inserted in dba array of CRSO
                Dim j_CRSO As Integer = _
                  CInt((FC(FanType).ExtPress(ExtPress) + 4.9) / 10)
                Dim i_CRSO As Integer = _
                  ActualSpeed_From_ActualSpeedIdx(FanType, _
                  ActualSpeedIdx_of_Calc2)

                DBAw_out = dBA_CRSO_out(mdIdx, i_CRSO, j_CRSO)
                DBAw_global = dBA_CRSO_global(mdIdx, i_CRSO, j_CRSO)
                DBAw_in = dBA_CRSO_in(mdIdx, i_CRSO, j_CRSO)
                ' Sound pressure values are the power values minus 9.
                DBAp_out = DBAw_out - 9.0
                DBAp_global = DBAw_global - 9.0
                DBAp_in = DBAw_in - 9.0
            End If
            If Is_CRSL() Then
                'Convert the values position to be inserted in dba array of CRSL
                Dim j_CRSL As Integer = _
                  CInt((FC(FanType).ExtPress(ExtPress) + 4.9) / 10)
                Dim i_CRSL As Integer = _
                  ActualSpeed_From_ActualSpeedIdx(FanType, _
                  ActualSpeedIdx_of_Calc2)
                DBAw_out = dBA_CRSL_out(mdIdx, i_CRSL, j_CRSL)
                DBAw_global = dBA_CRSL_global(mdIdx, i_CRSL, j_CRSL)
                DBAw_in = dBA_CRSL_in(mdIdx, i_CRSL, j_CRSL)
                DBAp_out = DBAw_out - 9.0
                DBAp_global = DBAw_global - 9.0
                DBAp_in = DBAw_in - 9.0
            End If

            If IS_MTL() Then
                'Convert the values position to be inserted in dba array of MTL
                Dim k, ty As Integer
                Dim mx As Short
                Dim dltpres As Single
                k = ExtPress
                ty = UBound(dBA_MTO_out, 3)
                ' Finds j, the first breakpoint in dBA_MTO_EXT_PRESS (searching from 1) that is
                ' not below k. If none qualifies, j ends at the last index. For the MTL family, k
                ' is the pressure option index itself.
                For mx = 1 To ty
                    j = mx
                    If k <= dBA_MTO_EXT_PRESS(mx) Then
                        Exit For
                    End If
                Next
                ' Fraction of the way from breakpoint j-1 to j. With breakpoints 20 at j-1 and 40
                ' at j and k = 30, dltpres is 0.5. Above the last breakpoint it is capped at 1, so
                ' the last column is used unchanged.
                dltpres = (k - dBA_MTO_EXT_PRESS(j - 1)) / _
                   (dBA_MTO_EXT_PRESS(j) - dBA_MTO_EXT_PRESS(j - 1))
                If dltpres > 1 Then dltpres = 1
                i = ActualSpeed_From_ActualSpeedIdx(FanType, _
                    ActualSpeedIdx_of_Calc2)
                ' Linear blend of the two pressure columns. With values 50 at j and 46 at j-1 and
                ' dltpres 0.5, the result is 48.
                DBAw_out = dBA_MTO_out(mdIdx, i, j) * dltpres _
                  + dBA_MTO_out(mdIdx, i, j - 1) * (1 - dltpres)
                DBAw_global = dBA_MTO_global(mdIdx, i, j) * dltpres _
                  + dBA_MTO_global(mdIdx, i, j - 1) * (1 - dltpres)
                DBAw_in = dBA_MTO_in(mdIdx, i, j) * dltpres _
                  + dBA_MTO_in(mdIdx, i, j - 1) * (1 - dltpres)
                DBAp_out = DBAw_out - 9.0
                DBAp_global = DBAw_global - 9.0
                DBAp_in = DBAw_in - 9.0
            End If

            If IS_MTL_ECM() Then
                i = ActualSpeed_From_ActualSpeedIdx(FanType, _
                    ActualSpeedIdx_of_Calc2)
                DBAw_out = dBA_MTL_ECM_out(mdIdx, i, ExtPress)
                DBAw_in = dBA_MTL_ECM_in(mdIdx, i, ExtPress)
                DBAw_global = dBA_MTL_ECM_global(mdIdx, i, ExtPress)
                DBAp_global = DBAw_global - 9.0
                DBAp_out = DBAw_out - 9.0
                DBAp_in = DBAw_in - 9.0
            End If

            If Is_CRS_ECM() Then
                'Convert the values position to be inserted in dba array of CRS ECM
                Dim k, ty As Integer
                Dim mx As Short
                Dim dltpres As Single
                ' Unlike the MTL branch, CRS_ECM interpolates on the pressure value from
                ' FC(FanType).ExtPress, rounded to an integer, rather than on the option index.
                k = CInt(FC(FanType).ExtPress(ExtPress))
                ty = UBound(dBA_CRS_ECM_out, 3)
                For mx = 1 To ty
                    j = mx
                    If k <= dBA_CRS_ECM_EXT_PRESS(mx) Then
                        Exit For
                    End If
                Next
                dltpres = (k - dBA_CRS_ECM_EXT_PRESS(j - 1)) / _
                   (dBA_CRS_ECM_EXT_PRESS(j) - dBA_CRS_ECM_EXT_PRESS(j - 1))
                i = ActualSpeed_From_ActualSpeedIdx(FanType, _
                    ActualSpeedIdx_of_Calc2)
                DBAw_out = dBA_CRS_ECM_out(mdIdx, i, j) * dltpres _
                  + dBA_CRS_ECM_out(mdIdx, i, j - 1) * (1 - dltpres)
                DBAw_in = dBA_CRS_ECM_in(mdIdx, i, j) * dltpres _
                  + dBA_CRS_ECM_in(mdIdx, i, j - 1) * (1 - dltpres)
                DBAw_global = dBA_CRS_ECM_global(mdIdx, i, j) * dltpres _
                  + dBA_CRS_ECM_global(mdIdx, i, j - 1) * (1 - dltpres)
                DBAp_global = DBAw_global - 9.0
                DBAp_out = DBAw_out - 9.0
                DBAp_in = DBAw_in - 9.0
            End If
            If Is_CRSL_ECM() Then
                i = ActualSpeed_From_ActualSpeedIdx(FanType, _
                    ActualSpeedIdx_of_Calc2)
                DBAw_out = dBA_CRSL_ECM_out(mdIdx, i, ExtPress)
                DBAw_in = dBA_CRSL_ECM_in(mdIdx, i, ExtPress)
                DBAw_global = dBA_CRSL_ECM_global(mdIdx, i, ExtPress)
                DBAp_global = DBAw_global - 9.0
                DBAp_out = DBAw_out - 9.0
                DBAp_in = DBAw_in - 9.0
            End If
            '-----------------------------------------------------------------------

            delta_db = -1

            ' For ECM fans on a 0–10 V speed range, the value is interpolated between speed
            ' entries VOLT_INTERPOLATION_INDEX+1 and VOLT_INTERPOLATION_INDEX: result =
            ' entry(idx+1) + (entry(idx) − entry(idx+1)) × factor. With 40 and 46 and factor 0.25,
            ' that gives 41.5.
            If (IS_CRC_ECM() Or IS_CVP_ECM() Or IS_CRR_ECM()) And Selected_Speed_Range >= InpPosSpeed_1_TO_10V And InpPosSpeed_1_TO_10V > 0 Then
                DBA_PARAMETERS(NumCoils, CoilType, dbaIdx, Diff_dB)

                delta_db_tro = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX + 1).dBa(dbaIdx) - Diff_dB
                'interpolazione!
                delta_db = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX).dBa(dbaIdx) - Diff_dB
                DBAp = delta_db_tro + (delta_db - delta_db_tro) * _
                VOLT_INTERPOLATION_FACTOR
            ElseIf Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                DBA_PARAMETERS(NumCoils, CoilType, dbaIdx, Diff_dB)

                Dim gf As Single
                gf = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX + 1).dBa(dbaIdx) - Diff_dB
                'interpolazione!
                delta_db = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX).dBa(dbaIdx) - Diff_dB
                DBAp = gf + (delta_db - gf) * _
                VOLT_INTERPOLATION_FACTOR
            Else
                ' These three ECM families take their noise solely from the component tables
                ' above, so the speed table is not read for them.
                If Is_CRS_ECM() Or Is_CRSL_ECM() Or IS_MTL_ECM() Then

                Else
                    DBA_PARAMETERS(NumCoils, CoilType, dbaIdx, Diff_dB)
                    DBAp = FC(FanType2).SZ(mdIdx).SP(ActualSpeed).dBa(dbaIdx) - Diff_dB
                End If
                ' One user adds 1 dB to CRC units fitted with the G3 filter.
                If IsUser("MELREMEX") Then
                    If IS_CRC() Then
                        If Is_Melremex_G3_Filter() Then
                            DBAp = DBAp + 1
                        End If
                    End If
                End If
            End If
            ' For one user the noise test uses NoiseR instead of DBAw. It is interpolated on volt
            ' ranges, taken from the CRS_ECM tables for that family, and otherwise read from the
            ' speed table, or set to 0 when ActualSpeed is past the table end.
            If IsUser("MELREMEX") Then
                If (IS_CRC_ECM() Or IS_CVP_ECM()) And Selected_Speed_Range >= InpPosSpeed_1_TO_10V And InpPosSpeed_1_TO_10V > 0 Then
                    Dim gf As Single
                    gf = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX + 1).NoiseRating
                    'interpolazione!
                    delta_db = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX).NoiseRating
                    NoiseR = gf + (delta_db - gf) * _
                     VOLT_INTERPOLATION_FACTOR
                ElseIf Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                    Dim gf As Single
                    gf = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX + 1).NoiseRating
                    'interpolazione!
                    delta_db = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX).NoiseRating
                    NoiseR = gf + (delta_db - gf) * _
                     VOLT_INTERPOLATION_FACTOR
                Else
                    If Is_CRS_ECM() Then
                        Dim gf As Short
                        gf = ActualSpeed_From_ActualSpeedIdx(FanType2, _
                             ActualSpeedIdx_of_Calc2)
                        NoiseCriteria = CRS_ECM_NoiseCriteria(mdIdx, gf)
                        NoiseR = CRS_ECM_NoiseRating(mdIdx, gf)
                    Else
                        If ActualSpeed > UBound(FC(FanType2).SZ(mdIdx).SP) Then
                            NoiseR = 0
                        Else
                            NoiseR = FC(FanType2).SZ(mdIdx).SP(ActualSpeed).NoiseRating
                        End If
                    End If
                End If
            End If
            ' DBAw = DBAp + Diff_dB, with 9 used when Diff_dB is 0 and 22 in the
            ' ATLAS_PROGRAM_VERSION build. Example: a table value of 50 with Diff_dB 9 gives DBAp
            ' 41 and DBAw 50; with Diff_dB 0 it gives DBAp 50 and DBAw 59.
            delta_db = Diff_dB
            If Diff_dB = 0 Then delta_db = 9
            If ATLAS_PROGRAM_VERSION Then delta_db = 22
            DBAw = DBAp + delta_db
            ' Families with component tables replace both values with their global figures. The
            ' speed-table result computed for MTL, CRSO and CRSL is discarded here.
            If Is_MTL() Or Is_MTL_ECM() Or Is_CRSO() Or _
                Is_CRS_ECM() Or Is_CRSL() Or Is_CRSL_ECM() Then
                DBAp = DBAp_global
                DBAw = DBAw_global
            End If

            'Scegliendo Criterio Rumore!
            If inp(ActualPos).dBa_Dat > 0 Then
                'Criterio Noise Rating o Criterio dBa Max?
                If IsUser("MELREMEX") Then delta_db = NoiseR Else delta_db = DBAw
                ' A limit is applied only when dBa_Dat is positive, with 0.51 of slack: a 45 limit
                ' passes 45.5 and rejects 45.6. Rejection happens only in the pass of the leading
                ' function (heating for QualiFun 1, 4, 6, cooling for 2, 3, 5), so the follow-up
                ' pass never drops rows for noise.
                If delta_db > inp(ActualPos).dBA + 0.51 Then
                    If Fun = 1 Then
                        If ftf = 1 Or ftf = 4 Or ftf = 6 Then Return False
                    ElseIf Fun = 2 Then
                        If ftf = 2 Or ftf = 3 Or ftf = 5 Then Return False
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Function

    ''' <summary>
    ''' Writes TU, the water flow and the AcquakPa value of the current row. It leaves kPaFormatter
    ''' set for the writers that later overwrite that cell.
    ''' </summary>
    Private Sub OUT_WATER_DAT()
        Try
            Txts(CCols.AcquaTu, NumOfRows) = Format(TU, "###0.0")

            ' In DLL mode or with Qw_lh set, QW is shown with one decimal. Otherwise QW / F3600 is
            ' shown with four decimals. v is computed in the DLL branch because it is stored into
            ' the DLL flow fields below.
            If ISDLL Then
                a = "0.0"
                Txts(CCols.Acquadm3s, NumOfRows) = Format(QW, a)
                v = QW / F3600 'lps
            ElseIf Qw_lh Then
                a = "0.0"
                Txts(CCols.Acquadm3s, NumOfRows) = Format(QW, a)
            Else
                a = "##0.0000"
                ' ___________________________________________________________
                v = QW / F3600 'lps
                ' ___________________________________________________________
                Txts(CCols.Acquadm3s, NumOfRows) = Format(v, a)
            End If

            ' A "<CoilType>" command-line switch replaces the flow cell with the zero-based
            ' FanType2, Fun, mdIdx, CoilType and ActualSpeed values, separated by commas.
            If InStr(Command(), "<CoilType>", CompareMethod.Text) > 0 Then Txts(CCols.Acquadm3s, NumOfRows) = _
                CStr(FanType2 - 1) & "," & CStr(Fun - 1) & "," & CStr(mdIdx) & "," & CStr(CoilType - 1) & "," & CStr(ActualSpeed - 1)

            If ISDLL Then
                If Fun = 2 Then ColdWaterFlow_ls = v Else HotWaterFlow_ls = v
            End If

            ' dpw × F10 is shown with two decimals below 1 and one decimal otherwise. For example,
            ' 0.456 shows as 0.46 and 12.34 as 12.3; DLL mode uses the formats without leading #.
            v = dpw * F10
            If ISDLL Then
                a = "0.00"
                b = "0.0"
            Else
                a = "##0.00"
                b = "###0.0"
            End If

            If v < 1 Then
                kPaFormatter = a
            Else
                kPaFormatter = b
            End If
            Txts(CCols.AcquakPa, NumOfRows) = Format(v, kPaFormatter)
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try

    End Sub
    ''' <summary>
    ''' Determines the air flow of the current candidate from the family-specific source, applies
    ''' external-pressure factors where the family has them, and writes the leaving-air temperature,
    ''' the flow and the pressure column.
    ''' </summary>
    Private Sub OUT_AIR_DAT()
        Try
            ' Default airflow column: 1 for CoilType 1 and 2 for any other. The CRT and SK
            ' branches below override it.
            If CoilType = 1 Then
                Coil = 1
            Else
                Coil = 2
            End If
            ExtPress = inp(ActualPos).ExtPressIdx
            If ATLAS_PROGRAM_VERSION Then

                v = FC(FanType).SZ(mdIdx).SP(ActualSpeed).AirFlow(CoilType)

            ElseIf IS_CRR() Or IS_CFR() Or IS_CFF_ECM() Then

                v = FC(FanType).SZ(mdIdx).SP(ActualSpeed).AirFlow(Coil)

            ElseIf IS_CVP() Then

                v = FC(FanType).SZ(mdIdx).SP(ActualSpeed).AirFlow(Coil)

            ElseIf IS_CVP_ECM() Or IS_CRR_ECM() Then

                If Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                    v = AirFlow_Nominal
                ElseIf Selected_Speed_Range >= InpPosSpeed_1_OF_10V And InpPosSpeed_1_OF_10V > 0 Then
                    v = AirFlow_Nominal
                Else
                    v = FC(FanType).SZ(mdIdx).SP(ActualSpeed).AirFlow(Coil)
                End If

            ElseIf IS_CRC() Then
                If IsUser("MELREMEX") Then
                    v = AirFlow_Nominal
                Else
                    v = FC(FanType).SZ(mdIdx).SP(ActualSpeed).AirFlow(PUBLIC_DEFS.CoilIdxEcoH2o)
                    ' A nonzero pressure option scales the table flow by the CRC pressure factor
                    ' for this speed and size. Checked_For_ExtPress has already skipped candidates
                    ' whose factor is below 0.001.
                    If ExtPress > 0 Then v = v * FattPressEst_CRC_OnMaxM3h(ExtPress, ActualSpeed, mdIdx)
                End If
            ElseIf IS_CRC_ECM() Then

                If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                    v = AirFlow_Nominal
                ElseIf Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                    v = AirFlow_Nominal
                ElseIf Selected_Speed_Range >= InpPosSpeed_1_OF_10V And InpPosSpeed_1_OF_10V > 0 Then
                    v = AirFlow_Nominal
                Else
                    If IsUser("MELREMEX") Then
                        v = AirFlow_Nominal
                    Else
                        v = FC(FanType).SZ(mdIdx).SP(ActualSpeed).AirFlow(Coil_Idx_For_Airflow)
                        If ExtPress > 0 Then v = v * FattPressEst_CRC_ECM_OnMaxM3h(ExtPress, ActualSpeed, mdIdx)
                    End If
                End If

            ElseIf IS_CCN() Or IS_CCN_ECM() Then

                If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                    Dim gf As Single
                    gf = FC(FanType).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX + 1).AirFlow(Coil)
                    v = FC(FanType).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX).AirFlow(Coil)
                    ' Interpolation between the two bracketing speed entries, the same formula
                    ' used for noise.
                    v = gf + (v - gf) * VOLT_INTERPOLATION_FACTOR
                Else
                    v = FC(FanType).SZ(mdIdx).SP(ActualSpeed).AirFlow(Coil)
                End If
                If IsUser("MELREMEX") Then
                    ' For one user, a G3 filter reduces the CCN flow by the factor 0.93.
                    If Is_Melremex_G3_Filter() Then v = v * 0.93
                End If

            ElseIf IS_CRSO() Or IS_CRS_ECM() Or Is_CRSL() Or _
                   Is_CRSL_ECM() Or IS_MTL() Or IS_MTL_ECM() Then
                ' These families take the flow already held in AirFlow rather than a speed-table
                ' value.
                v = AirFlow
            ElseIf IS_CRT() Or IS_CRTECM() Then
                If NumCoils = 1 Then Coil = 1
                If NumCoils = 2 Then Coil = 2
                v = FC(FanType2).SZ(mdIdx).SP(ActualSpeed).AirFlow(Coil)
                If ExtPress > 0 Then v = v * FattPressEst_CRT_OnMaxM3h(ExtPress, ActualSpeed)
            ElseIf IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
                ' SK families pick column 1 for one coil, 2 for cooling with two coils and 3 for
                ' heating with two coils.
                If NumCoils = 1 Then Coil = 1
                If NumCoils = 2 And Fun = 2 Then Coil = 2
                If NumCoils = 2 And Fun = 1 Then Coil = 3

                If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                    Dim gf As Single
                    gf = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX + 1).AirFlow(Coil)
                    v = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX).AirFlow(Coil)
                    v = gf + (v - gf) * _
                 VOLT_INTERPOLATION_FACTOR
                Else
                    v = FC(FanType2).SZ(mdIdx).SP(ActualSpeed).AirFlow(Coil)
                End If
            Else
                v = FC(FanType).SZ(mdIdx).SP(ActualSpeed).AirFlow(Coil)
                If ExtPress > 0 Then v = v * FC(FanType).SZ(mdIdx).FattPressEstM3(ExtPress)
            End If
            'Leaving air temperature too high
            a = ""
            ' For SK and CCN families, a leaving-air temperature above 57.05 is marked with a
            ' trailing "*".
            If IS_SK() Or IS_SKECM() Or IS_SKJECM() Or IS_CCN() Or IS_CCN_ECM() Then
                If LeavingAirTemp > 57.05 Then a = "*"
            End If
            AirFlowM3h = v
            Txts(CCols.AirLeavingT, NumOfRows) = Format(LeavingAirTemp, "0.0") + a
            Txts(CCols.Ariam3s, NumOfRows) = Format(AirFlowM3h, "0")

            ' The pressure column exists only when CCols.Ext_Press is positive. During
            ' calc_with_corrected_ext_press it shows Ext_Press_Input_Modified instead of the
            ' entered option.
            If CCols.Ext_Press > 0 Then
                If Adapt_Ext_Press_With_Air_Flow Then
                    v = Ext_Press_Input_Modified
                Else
                    v = inp(ActualPos).ExtPressIdx
                End If
                Txts(CCols.Ext_Press, NumOfRows) = Format(v, "0")
            End If
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Sub
    ''' <summary>
    ''' Decides whether certified data may replace the calculated row values. If so, it overwrites
    ''' total power, sensible power and water pressure drop with the certified ones, provided they
    ''' lie within 5% of the calculation.
    ''' </summary>
    Private Sub OUT_CERTIF_DATA()
        Try
            Dim thiCERTIF_Data As CERTIF_Data

            Dim FunCertif As Integer = inp(ActualPos).QualiFun

            'Certificazione (If certified...)

            Dim CertifActivate As Boolean = False
            ' Any of the following conditions jumps past CertifActivate = True, leaving it False.
            ' Glycol jumps directly to the second label, which is the same point.
            If inp(ActualPos).GlycolConcIdx > 0 Then GoTo Salta992

            If FunCertif = 1 And NumCoils = 1 Then GoTo Salta991
            If InStr(Command(), "<CoilType>", CompareMethod.Text) > 0 Then GoTo Salta991

            If IsWaterDrop Then GoTo Salta991
            If IsWaterFlow Then GoTo Salta991

            If IS_MTL() Or IS_MTL_ECM() Then GoTo Salta991

            If Is_CRSO() Then GoTo Salta991
            If Is_CRSL() Then GoTo Salta991
            If Is_CRSL_ECM() Then GoTo Salta991

            If IS_SKJECM() Then GoTo Salta991

            If IS_CFR() Or IS_CFF_ECM() Then GoTo Salta991

            If IS_CVP() Or IS_CVP_ECM() Or IS_CRR_ECM() Then GoTo Salta991
            If COILS_ARI41067Mdl_2012.CLIEN("MELREMEX") Then
                If Is_Melremex_G3_Filter() Then GoTo Salta991
            End If

            CertifActivate = True
Salta991:
Salta992:
            ' The No_Certif_Data flag overrides all earlier gates.
            If No_Certif_Data Then CertifActivate = False

            ' Reference values against which the entered temperatures must match for
            ' certification. All comparisons below use a 0.09 tolerance, except TH, which uses
            ' 0.02.
            Dim TH_Cooling As Single = 19
            Dim TS_Cooling As Single = 27
            Dim SingleSpeed As Single = 20
            Dim TH5_TD_6C As Single = 7
            Dim TU30_TD_6C As Single = 12

            Dim TU_1_Cooling As Single = 50
            Dim TU_2_Cooling As Single = 70
            Dim TU_2_Heating As Single = 60
            Dim m4 As Single = 0
            ' CRS_ECM qualifies only when its pressure value is 50 (within 0.1). Every other
            ' family qualifies only with pressure option 0.
            If Is_CRS_ECM() Then
                m4 = 50
                If Math.Abs(FC(FanType).ExtPress(ExtPress) - m4) > 0.1 Then
                    CertifActivate = False
                End If
            Else
                If ExtPress > 0 Then CertifActivate = False
            End If

            If CertifActivate Then
                ' Heating: QualiFun 1 and 3 never qualify. QualiFun 5 with one coil needs a
                ' certified cooling pass plus matching TE and TS. QualiFun 5 and 6 with two coils
                ' need TE, TU and TS to match. QualiFun 6 with one coil never qualifies.
                If Fun = 1 Then
                    If FunCertif = 1 Then
                        If NumCoils = 1 Then CertifActivate = False
                        If NumCoils = 2 Then CertifActivate = False
                    End If
                    If FunCertif = 3 Then CertifActivate = False
                    If FunCertif = 5 Then
                        If NumCoils = 1 Then
                            If WasFirstFunctCertif = False Then
                                CertifActivate = False
                            Else
                                If Math.Abs(TE - TU_1_Cooling) > 0.09 Then CertifActivate = False
                                If Math.Abs(TS - SingleSpeed) > 0.09 Then CertifActivate = False
                            End If
                        End If
                        If NumCoils = 2 Then
                            If Math.Abs(TE - TU_2_Cooling) > 0.09 Then CertifActivate = False
                            If Math.Abs(TU - TU_2_Heating) > 0.09 Then CertifActivate = False
                            If Math.Abs(TS - SingleSpeed) > 0.09 Then CertifActivate = False
                        End If
                    End If
                    If FunCertif = 3 Then CertifActivate = False
                    If FunCertif = 6 Then
                        If NumCoils = 1 Then CertifActivate = False
                        If NumCoils = 2 Then
                            If Math.Abs(TE - TU_2_Cooling) > 0.09 Then CertifActivate = False
                            If Math.Abs(TU - TU_2_Heating) > 0.09 Then CertifActivate = False
                            If Math.Abs(TS - SingleSpeed) > 0.09 Then CertifActivate = False
                        End If
                    End If
                ElseIf Fun = 2 Then
                    ' Cooling needs all four temperatures at their reference values. For QualiFun
                    ' 5 the outcome is stored for the heating pass that follows.
                    If Math.Abs(TE - TH5_TD_6C) > 0.09 Then CertifActivate = False
                    If Math.Abs(TU - TU30_TD_6C) > 0.09 Then CertifActivate = False
                    If Math.Abs(TS - TS_Cooling) > 0.09 Then CertifActivate = False
                    If Math.Abs(inp(ActualPos).TH - TH_Cooling) > 0.02 Then CertifActivate = False
                    If FunCertif = 5 Then WasFirstFunctCertif = CertifActivate
                End If
            End If

            ' No certified data is used on the volt-based speed ranges.
            If Speed_Functions.Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
            ElseIf Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
            ElseIf Selected_Speed_Range >= InpPosSpeed_1_OF_10V And InpPosSpeed_1_OF_10V > 0 Then
            Else
                If CertifActivate Then
                    Dim kvi, i1 As Integer
                    kvi = FanType
                    ' kvi is the fan-type index for the table, fixed to 12 for SKECM. i1 is the
                    ' zero-based speed.
                    If IS_SKECM() Then kvi = 12
                    i1 = ActualSpeed - 1

                    ' CRC_ECM maps actual speeds 8, 6, 5, 3, 1 to table positions 4, 3, 2, 1, 0.
                    ' Any other speed becomes 98, which the next test turns into kWTot = -1,
                    ' meaning no certified data.
                    If IS_CRC_ECM() Then
                        i1 = 99
                        If ActualSpeed = 8 Then i1 = 5
                        If ActualSpeed = 6 Then i1 = 4
                        If ActualSpeed = 5 Then i1 = 3
                        If ActualSpeed = 3 Then i1 = 2
                        If ActualSpeed = 1 Then i1 = 1
                        i1 = i1 - 1
                    End If
                    Dim corr As String = ""
                    If i1 > 90 Then
                        thiCERTIF_Data.kWTot = -1
                    Else
                        thiCERTIF_Data = CERTIF_VALS(NumCoils - 1, kvi - 1, Fun - 1, mdIdx, CoilType - 1, i1)
                    End If
                    ' For cooling, MotorW is removed from the certified figure first. The override
                    ' happens only if |certified − PCalc/F860| / certified ≤ 5%: certified 2080
                    ' against calculated 2000 gives 3.8%, so 2080 is shown and PCalc becomes 2080
                    ' × F860.
                    If thiCERTIF_Data.kWTot > 0 Then
                        If Fun = 2 Then thiCERTIF_Data.kWTot = thiCERTIF_Data.kWTot - MotorW
                        If (Math.Abs(thiCERTIF_Data.kWTot - PCalc / F860) / thiCERTIF_Data.kWTot * 100) > 5 Then
                        Else
                            Txts(CCols.TotaleW, NumOfRows) = Format(thiCERTIF_Data.kWTot, "######0") + corr
                            PCalc = thiCERTIF_Data.kWTot * F860
                            If Fun = 2 Then
                                thiCERTIF_Data.kWSens = thiCERTIF_Data.kWSens - MotorW
                                Txts(CCols.SensibW, NumOfRows) = Format(thiCERTIF_Data.kWSens, "######0")
                                PSE = thiCERTIF_Data.kWSens * F860
                            End If

                            ' The certified pressure drop reuses kPaFormatter, and dpw is set back
                            ' from it so the saved row matches the grid.
                            Txts(CCols.AcquakPa, NumOfRows) = Format(thiCERTIF_Data.kPa, kPaFormatter)
                            dpw = thiCERTIF_Data.kPa / F10
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Sub
    'Special values for one customer
    Private Sub OUT_VALS_FOR_MELREMEX()
        ' Noise criteria, noise rating and throw distance columns for one user only. They stay
        ' blank, with the values zeroed, for MTL_ECM units or any external pressure option.
        Try
            If IsUser("MELREMEX") Then
                If IS_MTL_ECM() Then
                    Txts(CCols.NoiseCriteria, NumOfRows) = ""
                    Txts(CCols.NoiseRating, NumOfRows) = ""
                    Txts(CCols.ThrowDistance, NumOfRows) = ""
                    ThrowDistance = 0
                    NoiseCriteria = 0
                    Exit Sub
                End If

                If inp(ActualPos).ExtPressIdx > 0 Then
                    Txts(CCols.NoiseCriteria, NumOfRows) = ""
                    Txts(CCols.NoiseRating, NumOfRows) = ""
                    Txts(CCols.ThrowDistance, NumOfRows) = ""
                    ThrowDistance = 0
                    NoiseCriteria = 0
                    Exit Sub
                End If

                ' Because And binds tighter than Or, this branch runs for the
                ' volts-from-performance range, or for CRC_ECM/CVP_ECM on a 0–10 V range. Both use
                ' the same two-entry interpolation as the noise rating.
                If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Or _
       (IS_CRC_ECM() Or IS_CVP_ECM()) And Selected_Speed_Range >= InpPosSpeed_1_TO_10V And InpPosSpeed_1_TO_10V > 0 Then
                    Txts(CCols.NoiseRating, NumOfRows) = Format(NoiseR, "0")
                    Dim gf As Single
                    gf = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX + 1).NoiseCriteria
                    v = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX).NoiseCriteria
                    NoiseCriteria = gf + (v - gf) * _
                 VOLT_INTERPOLATION_FACTOR
                    Txts(CCols.NoiseCriteria, NumOfRows) = Format(NoiseCriteria, "0")
                    If Fun = 2 Then
                        gf = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX + 1).ThrowDistanceCooling
                        v = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX).ThrowDistanceCooling
                        ThrowDistance = gf + (v - gf) * _
                         VOLT_INTERPOLATION_FACTOR
                        Txts(CCols.ThrowDistance, NumOfRows) = Format(ThrowDistance, "0.0")
                    Else
                        gf = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX + 1).ThrowDistanceHeating
                        v = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX).ThrowDistanceHeating
                        ThrowDistance = gf + (v - gf) * _
                         VOLT_INTERPOLATION_FACTOR
                        Txts(CCols.ThrowDistance, NumOfRows) = Format(ThrowDistance, "0.0")
                    End If
                Else
                    ' CRS_ECM reads criteria from its own table. CRSL and CRSL_ECM write nothing.
                    ' The others read from the speed table, and throw distance is skipped for CRSO
                    ' and MTL.
                    If Is_CRS_ECM() Then
                        Dim ej As Short
                        ej = ActualSpeed_From_ActualSpeedIdx(FanType2, ActualSpeedIdx_of_Calc2)
                        NoiseCriteria = CRS_ECM_NoiseCriteria(mdIdx, ej)
                        Txts(CCols.NoiseCriteria, NumOfRows) = Format(NoiseCriteria, "0")
                        Txts(CCols.NoiseRating, NumOfRows) = Format(NoiseR, "0")
                    Else
                        If Is_CRSL() Then
                        ElseIf Is_CRSL_ECM() Then
                        Else
                            Txts(CCols.NoiseRating, NumOfRows) = Format(NoiseR, "0")
                            NoiseCriteria = FC(FanType2).SZ(mdIdx).SP(ActualSpeed).NoiseCriteria
                            Txts(CCols.NoiseCriteria, NumOfRows) = Format(NoiseCriteria, "0")
                            If Is_CRSO() Or Is_CRS_ECM() Or Is_CRSL() _
                               Or Is_CRSL_ECM() _
                               Or Is_MTL() Then
                            ElseIf Fun = 2 Then
                                ThrowDistance = FC(FanType2).SZ(mdIdx).SP(ActualSpeed).ThrowDistanceCooling
                                Txts(CCols.ThrowDistance, NumOfRows) = Format(ThrowDistance, "0.0")
                            Else
                                ThrowDistance = FC(FanType2).SZ(mdIdx).SP(ActualSpeed).ThrowDistanceHeating
                                Txts(CCols.ThrowDistance, NumOfRows) = Format(ThrowDistance, "0.0")
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Sub
    ''' <summary>
    ''' Writes the noise columns: component and global values for the table-based families, and
    ''' DBAp/DBAw for the rest.
    ''' </summary>
    Private Sub OUT_dBA()
        If Is_MTL() Or Is_MTL_ECM() Or Is_CRSO() Or _
              Is_CRS_ECM() Or Is_CRSL() Or Is_CRSL_ECM() Then
            Txts(CCols.LpdBA_in, NumOfRows) = Format(DBAp_in, "0")
            Txts(CCols.LpdBA_out, NumOfRows) = Format(DBAp_out, "0")
            Txts(CCols.LWdBA_in, NumOfRows) = Format(DBAw_in, "0")
            Txts(CCols.LWdBA_out, NumOfRows) = Format(DBAw_out, "0")
        End If
        If Is_CRSO() Or IS_MTL() Or _
                IS_MTL_ECM() Or Is_CRS_ECM() Or Is_CRSL() Or Is_CRSL_ECM() Then
            Txts(CCols.LpdBA, NumOfRows) = Format(DBAp_global, "0")
            Txts(CCols.LWdBA, NumOfRows) = Format(DBAw_global, "0")
        Else
            Txts(CCols.LpdBA, NumOfRows) = Format(DBAp, "0")
            Txts(CCols.LWdBA, NumOfRows) = Format(DBAw, "0")
        End If
    End Sub
    ''' <summary>
    ''' Appends and fills one grid row for the candidate OneModelCalc accepted. The performance
    ''' writers must run in this order: water data sets kPaFormatter and dpw, motor power is then
    ''' subtracted, and certification compares against the net values. After that come price, part
    ''' code, dimension and model name, then the row number, and the row is saved.
    ''' </summary>
    Private Sub OneModel_OUT()
        Try
            'infili qui tutto quel che vuoi che esca sulla tabella
            LoadOneLineOfTXTS()

            SPEED_NAME = GiveSpeedNameToCalcGrid(FanType, ActualSpeedIdx_of_Calc2)
            Txts(CCols.Speed, NumOfRows) = SPEED_NAME
            If PrintPercen Then
                Txts(CCols.Marg, NumOfRows) = Format(Perc, "###0.0")
            End If

            OUT_WATER_DAT()
            OUT_AIR_DAT()
            OUT_MotorW()
            ' In cooling, motor power is subtracted from total and sensible output. For example,
            ' PCalc/F860 of 3000 with MotorW 60 shows 2940. This must follow OUT_MotorW, which
            ' sets MotorW.
            If Fun = 2 Then PCalc = PCalc - F860 * MotorW
            Txts(CCols.TotaleW, NumOfRows) = Format(PCalc / F860, "######0")
            If Fun = 2 Then PSE = PSE - F860 * MotorW
            If Fun = 2 Then Txts(CCols.SensibW, NumOfRows) = Format(PSE / F860, "######0")
            ' Rerating must come after OUT_WATER_DAT (for kPaFormatter) and before
            ' OUT_CERTIF_DATA, which may overwrite the same cell with certified data.
            DPW_RERATED()
            OUT_CERTIF_DATA()
            OUT_dBA()
            OUT_VALS_FOR_MELREMEX()
            Txts(CCols.mgm3, NumOfRows) = ""

            ' SK families index price and model tables by 1 for one coil, 2 when CoilType is 3 and
            ' 3 otherwise, instead of by CoilType.
            Dim CoilTypeTmp As Integer = CoilType

            If IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
                If NumCoils = 1 Then
                    CoilTypeTmp = 1
                ElseIf CoilType = 3 Then
                    CoilTypeTmp = 2
                Else
                    CoilTypeTmp = 3
                End If
            End If

            Dim usr_in As Integer = CInt(UserIdx())

            ' Price lookup: the first matching user-and-family branch sets PREZ from that user's
            ' table, with size and coil indices shifted to zero-based as each table requires.
            ' Unmatched cases fall to the CVP, CFF or generic execution tables.
            If IsUser("FAIR") And (IS_SK() Or IS_SKECM()) Then

                Dim xf As Integer
                Dim i1, gks, huas As Integer
                i1 = IIf(IS_SK(), 0, 1)
                huas = inp(ActualPos).Esecuz - 1
                gks = 1 - inp(ActualPos).SK_Version_ELVIRA
                xf = FAIR_SK_PIPE_E()

                PREZ = Trim(FAIR_SK_PRICES(xf, mdIdx, CoilType - 1, i1, huas, gks))
            ElseIf IsUser("MELREMEX") And (IS_CRSO() Or IS_CRS_ECM()) Then

                Dim i1, mge As Integer
                mge = inp(ActualPos).Filter
                If IS_CRSO() Then i1 = 0 Else i1 = 1

                PREZ = MELREMEX_CRS_PRICES(i1, mdIdx - 1, CoilType - 1, mge)

            ElseIf IsUser("MELREMEX") And (Is_CRSL() Or Is_CRSL_ECM()) Then

                Dim i1, mge As Integer
                mge = inp(ActualPos).Filter
                If Is_CRSL() Then i1 = 0 Else i1 = 1

                PREZ = MELREMEX_CRSL_PRICES(i1, mdIdx - 1, CoilType - 1, mge)

            ElseIf IsUser("MELREMEX") And (IS_CVP() Or IS_CVP_ECM()) Then
                Dim corr_enrem, i1, i2, ele, civp_typ As Integer
                'i1 = 0 standard ; i1 = 1 high
                i1 = IIf(IS_CVP(), 0, 1)
                ele = inp(ActualPos).Esecuz

                corr_enrem = 0
                ' The execution code is a bit set. Later tests override earlier ones, so with both
                ' bits set the MB board (2) wins over remote control (1), and the three-way valve
                ' (2) over the two-way valve (1).
                If (ele And CVP_CodeOf(CVP_indexof_RemoteControl)) <> 0 Then
                    corr_enrem = 1
                End If
                If (ele And CVP_CodeOf(CVP_indexof_MBelectronicBoard)) <> 0 Then
                    corr_enrem = 2
                End If

                i2 = CInt(IIf((ele And CVP_CodeOf(CVP_indexof_ElectricHeater)) <> 0, 1, 0))

                civp_typ = 0
                If (ele And CVP_CodeOf(CVP_indexof_TwoWayValve)) <> 0 Then
                    civp_typ = 1
                End If
                If (ele And CVP_CodeOf(CVP_indexof_ThreeWayValve)) <> 0 Then
                    civp_typ = 2
                End If

                PREZ = MELREMEX_CVP_PRICES(i1, mdIdx - 1, civp_typ, corr_enrem, i2)
            ElseIf IsUser("MELREMEX") And (IS_CCN() Or IS_CCN_ECM()) Then

                Dim i1, mge, hei, coo, i3 As Integer

                mge = inp(ActualPos).Filter
                i3 = inp(ActualPos).Connection_Side
                If IS_CCN() Then i1 = 0 Else i1 = 1
                hei = inp(ActualPos).Height
                coo = inp(ActualPos).SpeedRange

                PREZ = MELREMEX_CCN_PRICES(i1, mdIdx - 1, CoilType - 1, mge, hei, coo)
            ElseIf IsUser("MELREMEX") And (IS_SK() Or IS_SKECM()) Then
                Dim i1, gy, ha As Integer
                i1 = IIf(IS_SK(), 0, 1)
                gy = inp(ActualPos).SK_Version_MB
                ha = inp(ActualPos).SK_Version_Eectric_Res
                PREZ = MELREMEX_SK_PRICES(mdIdx, CoilType - 1, i1, gy, ha)
            ElseIf IsUser("MELREMEX") And (Is_SKJECM()) Then
                Dim gys, has As Integer
                gys = inp(ActualPos).SK_Version_MB
                has = inp(ActualPos).SK_Version_Eectric_Res
                PREZ = MELREMEX_SKJ_PRICES(mdIdx - 1, CoilType - 1, gys, has)

            ElseIf IsUser("MELREMEX") And IS_MTL() Then

                PREZ = MELREMEX_MT_PRICES(mdIdx - 1, CoilType - 1)
            ElseIf IsUser("MELREMEX") And IS_MTL_ECM() Then

                PREZ = MELREMEX_MTLECM_PRICES(mdIdx - 1, CoilType - 1)

            ElseIf IsUser("MELREMEX") And (IS_CRC() Or IS_CRC_ECM()) Then
                Dim huy, kuy, val, huy3 As Integer
                huy = inp(ActualPos).Esecuz - 1

                kuy = inp(ActualPos).Filter - 2
                val = inp(ActualPos).Connection_Side
                huy3 = inp(ActualPos).SpeedRange
                If IS_CRC() Then PREZ = MELREMEX_CRC_PRICES(huy, mdIdx - 1, CoilType - 1, kuy, huy3)
                If IS_CRC_ECM() Then PREZ = MELREMEX_CRC_ECM_PRICES(huy, mdIdx - 1, CoilType - 1, kuy)
            ElseIf IsUser("JALRAREL") And (IS_CRC() Or IS_CRC_ECM()) Then
                Dim huy As Integer
                huy = inp(ActualPos).Esecuz - 1
                If IS_CRC() Then PREZ = JALRAREL_CRC_PRICES(huy, mdIdx - 1, CoilType - 1)
                If IS_CRC_ECM() Then PREZ = JALRAREL_CRC_ECM_PRICES(huy, mdIdx - 1, CoilType - 1)
            ElseIf IsUser("JALRAREL") And IS_CCN() Then
                PREZ = JALRAREL_CCN_PRICES(mdIdx - 1, CoilType - 1)
            ElseIf IsUser("JALRAREL") And IS_CCN_ECM() Then
                PREZ = JALRAREL_CCN_ECM_PRICES(mdIdx - 1, CoilType - 1)
            ElseIf IsUser("JALRAREL") And (IS_SK() Or IS_SKECM()) Then
                PREZ = JALRAREL_SK_PRICES(mdIdx, CoilType - 1, inp(ActualPos).Esecuz - 1, IIf(IS_SK(), 0, 1))
            ElseIf IsUser("JALRAREL") And IS_SKJECM() Then
                PREZ = JALRAREL_SKJ_PRICES(mdIdx - 1, CoilType - 1, inp(ActualPos).Esecuz - 1)
            ElseIf IsUser("JALRAREL") And (Is_CRSL() Or Is_CRSL_ECM()) Then
                PREZ = JALRAREL_CRSL_PRICES(IIf(Is_CRSL(), 0, 1), mdIdx - 1, CoilType - 1)
            ElseIf IsUser("JALRAREL") And (IS_MTL() Or IS_MTL_ECM()) Then
                PREZ = JALRAREL_MT_PRICES(IIf(IS_MTL(), 0, 1), mdIdx - 1, CoilType - 1)
            ElseIf IsUser("JALRAREL") And (Is_CVP() Or Is_CVP_ECM()) Then
                Dim corr_enrem, i1, i2, ele, civp_typ As Integer
                'i1 = 0 standard ; i1 = 1 high
                i1 = IIf(Is_CVP(), 0, 1)
                ele = inp(ActualPos).Esecuz

                corr_enrem = 0
                If (ele And CVP_CodeOf(CVP_indexof_RemoteControl)) Then
                    corr_enrem = 1
                End If
                If (ele And CVP_CodeOf(CVP_indexof_MBelectronicBoard)) Then
                    corr_enrem = 2
                End If

                i2 = CInt(IIf((ele And CVP_CodeOf(CVP_indexof_ElectricHeater)) <> 0, 1, 0))

                civp_typ = 0
                If (ele And CVP_CodeOf(CVP_indexof_TwoWayValve)) <> 0 Then
                    civp_typ = 1
                End If
                If (ele And CVP_CodeOf(CVP_indexof_ThreeWayValve)) <> 0 Then
                    civp_typ = 2
                End If
                PREZ = JALRAREL_CVP_PRICES(i1, mdIdx - 1, civp_typ, corr_enrem, i2)
            ElseIf (Is_CVP() Or Is_CVP_ECM()) Then
                Dim kyy As Short = 0

                If IS_CVP_ECM() Then kyy = 1

                PREZ = CVP_Price(kyy, mdIdx, Esec, 0)

                If IsUser("SYROTOR") Then
                    If CURRENCY_CODE = 1 Then PREZ = CVP_Price(kyy, mdIdx, Esec, 1)
                End If

                CodiceMagaz = CVP_CodiceMagaz(kyy, mdIdx, Esec)
                DIMENSION = CVP_DIMENSION(kyy, mdIdx, Esec)

                a = CVP_MODEL_DESCR_BY_EXECUTION(kyy, Esec)
                Dim s_MODEL_DESCR_BY_EXECUTION As String = ""
                ' With VB string comparison, a = Nothing is also True for an empty string, so both
                ' leave the description empty. A "|" separates two descriptions: the first is used
                ' for "RU", the second otherwise.
                If a = Nothing Then
                ElseIf a.Contains("|") Then
                    Dim CVP_MODEL_DESCR_RU_ENGL() As String = a.Split(CChar("|"))

                    If Lang_Name_Code = "RU" Then
                        s_MODEL_DESCR_BY_EXECUTION = CVP_MODEL_DESCR_RU_ENGL(0)
                    Else
                        s_MODEL_DESCR_BY_EXECUTION = CVP_MODEL_DESCR_RU_ENGL(1)
                    End If

                Else
                    s_MODEL_DESCR_BY_EXECUTION = a
                End If

                MODEL_DESCR_BY_EXECUTION = s_MODEL_DESCR_BY_EXECUTION
            ElseIf (IS_CFF_ECM()) Then
                PREZ = CFF_Price(mdIdx, Esec)
                CodiceMagaz = CFF_CodiceMagaz(mdIdx, Esec)
                DIMENSION = ""
            Else
                If ATLAS_PROGRAM_VERSION Then
                    PREZ = 0
                    CodiceMagaz = ""
                    DIMENSION = ""
                Else
                    ' The SKJECM and SKECM families pick the execution from GET_SK_VERSION for
                    ' this size instead of Esec.
                    Dim kyy As Integer = Esec
                    If IS_SKJECM() Or IS_SKECM() Then
                        kyy = GET_SK_VERSION(mdIdx)
                    End If
                    PREZ = Exec(kyy).Price(CoilTypeTmp, mdIdx, FanType, usr_in)
                    CodiceMagaz = Exec(kyy).CodiceMagaz(CoilTypeTmp, mdIdx, FanType)
                    DIMENSION = Exec(kyy).DIMENSION_OEM(CoilTypeTmp, mdIdx, FanType)
                    MODEL_DESCR_BY_EXECUTION = GET_MODEL_DESCR_BY_EXECUTION(kyy, CoilTypeTmp, FanType)
                End If
            End If

            ' Model names and part codes are then overridden per user. They replace the name built
            ' in OneModelCalc, so the grid shows the user's designation.
            If IsUser("SYROTOR MILAZO CARRIER") Then

                If (Is_CVP() Or Is_CVP_ECM()) Then
                    Dim kyy As Short
                    kyy = 0
                    If IS_CVP_ECM() Then kyy = 1
                    ActualModelName = CVP_MODEL(kyy, mdIdx, Esec)
                Else
                    ActualModelName = Exec(Esec).MODEL(CoilTypeTmp, mdIdx, FanType)
                End If

            ElseIf IsUser("TALTAVIO") Then

                If IS_CVP_ECM() Then
                    ActualModelName = CVP_MODEL(1, mdIdx, Esec)
                Else
                    Dim asi As Short = Esec
                    If IS_SKECM() Or IS_SKJECM() Then
                        ' For SKECM and SKJECM with MB version 2 and execution 2, the model table
                        ' of execution 3 is used.
                        If SK_ECM_VERSION_MB = 2 And Esec = 2 Then asi = 3
                    End If
                    Dim qu As Integer = inp(ActualPos).NumOfCoils

                    ActualModelName = Exec(asi).MODEL(qu, mdIdx, FanType)
                End If

            ElseIf IsUser("FAIR") And (IS_SK() Or IS_SKECM()) Then
                Dim xf As Integer
                Dim i1, gks, huas As Integer
                i1 = IIf(IS_SK(), 0, 1)
                huas = inp(ActualPos).Esecuz - 1
                gks = 1 - inp(ActualPos).SK_Version_ELVIRA
                xf = FAIR_SK_PIPE_E()

                ActualModelName = Trim(FAIR_SK_MODELS(xf, mdIdx, CoilType - 1, i1, huas, gks))
                CodiceMagaz = Trim(FAIR_SK_PART_CODES(xf, mdIdx, CoilType - 1, i1, huas, gks))
            ElseIf IsUser("MELREMEX") Then
                If IS_CRSO() Or IS_CRS_ECM() Then
                    Dim i1, mge, gls As Integer
                    mge = inp(ActualPos).Filter
                    gls = inp(ActualPos).Connection_Side
                    If IS_CRSO() Then i1 = 0 Else i1 = 1

                    ActualModelName = MELREMEX_CRS_MODELS(i1, mdIdx - 1, CoilType - 1, mge, gls)
                    CodiceMagaz = MELREMEX_CRS_PART_CODES(i1, mdIdx - 1, CoilType - 1, mge, gls)
                End If

                If Is_CRSL() Or Is_CRSL_ECM() Then
                    Dim i1, mge, gls As Integer
                    mge = inp(ActualPos).Filter
                    gls = inp(ActualPos).Connection_Side
                    If Is_CRSL() Then i1 = 0 Else i1 = 1

                    ActualModelName = MELREMEX_CRSL_MODELS(i1, mdIdx - 1, CoilType - 1, mge, gls)
                    CodiceMagaz = MELREMEX_CRSL_PART_CODES(i1, mdIdx - 1, CoilType - 1, mge, gls)
                End If
                If IS_CVP() Or IS_CVP_ECM() Then
                    Dim corr_enrem, i1, i2, ele, civp_typ As Integer
                    'i1 = 0 standard ; i1 = 1 high
                    i1 = IIf(IS_CVP(), 0, 1)
                    ele = inp(ActualPos).Esecuz

                    corr_enrem = 0
                    If (ele And CVP_CodeOf(CVP_indexof_RemoteControl)) <> 0 Then
                        corr_enrem = 1
                    End If
                    If (ele And CVP_CodeOf(CVP_indexof_MBelectronicBoard)) <> 0 Then
                        corr_enrem = 2
                    End If

                    i2 = CInt(IIf((ele And CVP_CodeOf(CVP_indexof_ElectricHeater)) <> 0, 1, 0))

                    civp_typ = 0
                    If (ele And CVP_CodeOf(CVP_indexof_TwoWayValve)) <> 0 Then
                        civp_typ = 1
                    End If
                    If (ele And CVP_CodeOf(CVP_indexof_ThreeWayValve)) <> 0 Then
                        civp_typ = 2
                    End If

                    ActualModelName = MELREMEX_CVP_MODELS(i1, mdIdx - 1, civp_typ, corr_enrem, i2)
                    CodiceMagaz = MELREMEX_CVP_PART_CODES(i1, mdIdx - 1, civp_typ, corr_enrem, i2)
                End If
                If IS_CCN() Or IS_CCN_ECM() Then
                    Dim i1, mge, hei, coo, i3 As Integer
                    mge = inp(ActualPos).Filter
                    i3 = inp(ActualPos).Connection_Side
                    If IS_CCN() Then i1 = 0 Else i1 = 1
                    hei = inp(ActualPos).Height
                    coo = inp(ActualPos).SpeedRange

                    ActualModelName = MELREMEX_CCN_MODELS(i1, mdIdx - 1, CoilType - 1, mge, hei, coo, i3)
                    CodiceMagaz = MELREMEX_CCN_PART_CODES(i1, mdIdx - 1, CoilType - 1, mge, hei, coo, i3)
                    DIMENSION = MELREMEX_CCN_DIMENSIONS(hei, mdIdx - 1)
                End If
                If Is_SK() Or Is_SKECM() Then
                    Dim i1, gy, ha As Integer
                    i1 = IIf(IS_SK(), 0, 1)
                    gy = inp(ActualPos).SK_Version_MB
                    ha = inp(ActualPos).SK_Version_Eectric_Res
                    ActualModelName = MELREMEX_SK_MODELS(mdIdx, CoilType - 1, i1, gy, ha)
                    CodiceMagaz = MELREMEX_SK_PART_CODES(mdIdx, CoilType - 1, i1, gy, ha)
                    DIMENSION = MELREMEX_SK_DIMENSIONS(mdIdx)
                End If
                If Is_SKJECM() Then
                    Dim gys, has As Integer
                    gys = inp(ActualPos).SK_Version_MB
                    has = inp(ActualPos).SK_Version_Eectric_Res
                    ActualModelName = MELREMEX_SKJ_MODELS(mdIdx - 1, CoilType - 1, gys, has)
                    CodiceMagaz = MELREMEX_SKJ_PART_CODES(mdIdx - 1, CoilType - 1, gys, has)
                End If
                If Is_MTL() Then
                    Dim mmk As Integer
                    mmk = inp(ActualPos).Connection_Side
                    ActualModelName = MELREMEX_MT_MODELS(mdIdx - 1, CoilType - 1, mmk)
                    CodiceMagaz = MELREMEX_MT_PART_CODES(mdIdx - 1, CoilType - 1, mmk)
                End If
                If Is_MTL_ECM() Then
                    Dim mmk As Integer
                    mmk = inp(ActualPos).Connection_Side
                    ActualModelName = MELREMEX_MTLECM_MODELS(mdIdx - 1, CoilType - 1, mmk)
                    CodiceMagaz = MELREMEX_MTLECM_PART_CODES(mdIdx - 1, CoilType - 1, mmk)
                End If
                If IS_CRC() Or Is_CRC_ECM() Then
                    Dim huy, kuy, val, huy3 As Integer
                    huy = inp(ActualPos).Esecuz - 1

                    kuy = inp(ActualPos).Filter - 2

                    val = inp(ActualPos).Connection_Side
                    huy3 = inp(ActualPos).SpeedRange

                    If IS_CRC() Then
                        ActualModelName = MELREMEX_CRC_MODELS(huy, mdIdx - 1, CoilType - 1, kuy, val, huy3)
                        CodiceMagaz = MELREMEX_CRC_PART_CODES(huy, mdIdx - 1, CoilType - 1, kuy, val, huy3)
                    End If

                    If IS_CRC_ECM() Then
                        ActualModelName = MELREMEX_CRC_ECM_MODELS(huy, mdIdx - 1, CoilType - 1, kuy, val)
                        CodiceMagaz = MELREMEX_CRC_ECM_PART_CODES(huy, mdIdx - 1, CoilType - 1, kuy, val)
                    End If
                    DIMENSION = MELREMEX_CRC_DIMENSIONS(huy, mdIdx - 1)
                End If

            ElseIf IsUser("JALRAREL") Then
                Dim huy As Integer
                huy = inp(ActualPos).Esecuz - 1
                If IS_CRC() Then
                    ActualModelName = JALRAREL_CRC_MODELS(huy, mdIdx - 1, CoilType - 1)
                    CodiceMagaz = JALRAREL_CRC_PART_CODES(huy, mdIdx - 1, CoilType - 1)
                End If
                If IS_CRC_ECM() Then
                    ActualModelName = JALRAREL_CRC_ECM_MODELS(huy, mdIdx - 1, CoilType - 1)
                    CodiceMagaz = JALRAREL_CRC_ECM_PART_CODES(huy, mdIdx - 1, CoilType - 1)
                End If
                If IS_CCN() Then
                    ActualModelName = JALRAREL_CCN_MODELS(mdIdx - 1, CoilType - 1)
                    CodiceMagaz = JALRAREL_CCN_PART_CODES(mdIdx - 1, CoilType - 1)
                End If
                If IS_CCN_ECM() Then
                    ActualModelName = JALRAREL_CCN_ECM_MODELS(mdIdx - 1, CoilType - 1)
                    CodiceMagaz = JALRAREL_CCN_ECM_PART_CODES(mdIdx - 1, CoilType - 1)
                End If
                If IS_SK() Or IS_SKECM() Then
                    ActualModelName = JALRAREL_SK_MODELS(mdIdx, CoilType - 1, huy, IIf(IS_SK(), 0, 1))
                    CodiceMagaz = JALRAREL_SK_PART_CODES(mdIdx, CoilType - 1, huy, IIf(IS_SK(), 0, 1))
                End If
                If IS_SKJECM() Then
                    ActualModelName = JALRAREL_SKJ_MODELS(mdIdx - 1, CoilType - 1, huy)
                    CodiceMagaz = JALRAREL_SKJ_PART_CODES(mdIdx - 1, CoilType - 1, huy)
                End If
                If Is_CRSL() Or _
                   Is_CRSL_ECM() Then
                    ActualModelName = JALRAREL_CRSL_MODELS(IIf(Is_CRSL(), 0, 1), mdIdx - 1, CoilType - 1)
                    CodiceMagaz = JALRAREL_CRSL_PART_CODES(IIf(Is_CRSL(), 0, 1), mdIdx - 1, CoilType - 1)
                End If
                If IS_MTL() Or IS_MTL_ECM() Then
                    ActualModelName = JALRAREL_MT_MODELS(IIf(IS_MTL(), 0, 1), mdIdx - 1, CoilType - 1)
                    CodiceMagaz = JALRAREL_MT_PART_CODES(IIf(IS_MTL(), 0, 1), mdIdx - 1, CoilType - 1)
                End If
                If Is_CVP() Or Is_CVP_ECM() Then
                    Dim corr_enrem, i1, i2, ele, civp_typ As Integer
                    'i1 = 0 standard ; i1 = 1 high
                    i1 = IIf(Is_CVP(), 0, 1)
                    ele = inp(ActualPos).Esecuz

                    corr_enrem = 0
                    If (ele And CVP_CodeOf(CVP_indexof_RemoteControl)) Then
                        corr_enrem = 1
                    End If
                    If (ele And CVP_CodeOf(CVP_indexof_MBelectronicBoard)) Then
                        corr_enrem = 2
                    End If

                    i2 = CInt(IIf((ele And CVP_CodeOf(CVP_indexof_ElectricHeater)) <> 0, 1, 0))

                    civp_typ = 0
                    If (ele And CVP_CodeOf(CVP_indexof_TwoWayValve)) <> 0 Then
                        civp_typ = 1
                    End If
                    If (ele And CVP_CodeOf(CVP_indexof_ThreeWayValve)) <> 0 Then
                        civp_typ = 2
                    End If
                    ActualModelName = JALRAREL_CVP_MODELS(i1, mdIdx - 1, civp_typ, corr_enrem, i2)
                    CodiceMagaz = JALRAREL_CVP_PART_CODES(i1, mdIdx - 1, civp_typ, corr_enrem, i2)
                End If
            End If

            ' A second model name for the ActualModelName_GARREREL field is looked up for every
            ' row, independent of the user. It is empty in the ATLAS_PROGRAM_VERSION build.
            If Is_CVP() Or Is_CVP_ECM() Then
                Dim kyy As Short = 0

                If IS_CVP_ECM() Then kyy = 1

                ActualModelName_GARREREL = CVP_MODEL_GARREREL(kyy, mdIdx, Esec)
            ElseIf IS_CFF_ECM() Then
                ActualModelName_GARREREL = CFF_MODEL_GARREREL(mdIdx, Esec)
            Else
                If ATLAS_PROGRAM_VERSION Then
                    ActualModelName_GARREREL = ""
                Else
                    Dim kyy As Integer = Esec
                    If IS_SKJECM() Then
                        kyy = CInt(GET_SK_VERSION(mdIdx))
                    End If

                    ActualModelName_GARREREL = Exec(kyy).MODEL_GARREREL(CoilTypeTmp, mdIdx, FanType)
                End If
            End If

            ' MTL sizes from index 5 up get "**" appended to the displayed model. The jump avoids
            ' the plain assignment overwriting it.
            If IS_MTL() Then
                If mdIdx >= 5 Then
                    Txts(CCols.Modello, NumOfRows) = ActualModelName & "**"
                    GoTo Post_Mount_Unit
                End If
            End If
            Txts(CCols.Modello, NumOfRows) = ActualModelName

Post_Mount_Unit:
            ' FattPrezzo scales every price except MTL, MTL_ECM, CVP, CVP_ECM, CCN and CCN_ECM.
            If Is_MTL() Or Is_MTL_ECM() Or Is_CVP() Or _
                    Is_CVP_ECM() Then
            ElseIf IS_CCN() Or IS_CCN_ECM() Then 'CCN HEIGHT AFFECTS PRICE!
            Else
                PREZ = PREZ * FattPrezzo
            End If
            ' Users listed here get prices with two decimals, others whole numbers.
            If IsUser("MELREMEX JALRAREL DRAVIRIA SYROTOR MILAZO") Then
                a = "#####0.00"
            Else
                a = "########0"
            End If

            Dim PriceValue As Single
            PriceValue = PREZ

            ' With CURRENCY_CODE 1, the price for this user is converted by RATIO_EUR_CHF and
            ' shown with decimals.
            If IsUser("GARREREL") Then
                If CURRENCY_CODE = 1 Then
                    PriceValue = PriceValue * RATIO_EUR_CHF
                    a = "#####0.00"
                End If
            End If

            b = Format(PriceValue, a)
            ' For the same user, the price cell finally shows the entry of SorteList_PRICES for
            ' the part code, or stays blank when the code is missing, replacing the formatted
            ' price.
            If IsUser("GARREREL") Then
                Dim ufc As String = ""
                If SorteList_PRICES.ContainsKey(CodiceMagaz) Then
                    ufc = SorteList_PRICES(CodiceMagaz)
                End If
                b = ufc

            End If
            Txts(CCols.Listino, NumOfRows) = b
            Txts(CCols.DIMENSION, NumOfRows) = DIMENSION

            Dim RowNum As Integer
            RowNum = NumOfRows
            ' The row number is counted from the start of the current block: with Y3MIN 7 and the
            ' row at 9, Str gives " 3" (Str adds a leading space for non-negative numbers).
            Txts(CCols.num, NumOfRows) = Str(RowNum - Y3MIN + 1)
            Txts(CCols.Selection, NumOfRows) = "-"

            OUT_SAVE_DATA_OF_ONE_MODEL(RowNum)
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try

    End Sub

    ''' <summary>
    ''' Copies the current candidate's module and global values into Values_From_Calc at RowNumber,
    ''' and records the coil type in CoilTypeTab1, CoilTypeTab and the margin in Margin. Rows past
    ''' the upper bound of Values_From_Calc are silently not saved.
    ''' </summary>
    Private Sub OUT_SAVE_DATA_OF_ONE_MODEL(ByVal RowNumber As Integer)
        Try
            If RowNumber > UBound(Values_From_Calc) Then Exit Sub
            Values_From_Calc(RowNumber).ActualModelName = ActualModelName
            Values_From_Calc(RowNumber).ActualModelName_GARREREL = ActualModelName_GARREREL
            Values_From_Calc(RowNumber).SPEED_NAME = SPEED_NAME

            Values_From_Calc(RowNumber).PREZ = PREZ
            Values_From_Calc(RowNumber).CodiceMagaz = CodiceMagaz
            Values_From_Calc(RowNumber).MODEL_DESCR_BY_EXECUTION = MODEL_DESCR_BY_EXECUTION
            Values_From_Calc(RowNumber).DIMENSION = DIMENSION

            Values_From_Calc(RowNumber).AirFlowM3h = AirFlowM3h
            Values_From_Calc(RowNumber).AirFlowReal = AirFlow

            ' Families with component tables save their global dBA figures, the others DBAp and
            ' DBAw, matching what OUT_dBA displayed.
            If Is_CRSO() Or IS_MTL() Or _
                IS_MTL_ECM() Or Is_CRS_ECM() Or Is_CRSL() Or Is_CRSL_ECM() Then
                Values_From_Calc(RowNumber).DBAp = DBAp_global
                Values_From_Calc(RowNumber).DBAW = DBAw_global
            Else
                Values_From_Calc(RowNumber).DBAp = DBAp
                Values_From_Calc(RowNumber).DBAW = DBAw
            End If
            Values_From_Calc(RowNumber).DBAp_in = DBAp_in
            Values_From_Calc(RowNumber).DBAp_out = DBAp_out
            Values_From_Calc(RowNumber).DBAW_in = DBAw_in
            Values_From_Calc(RowNumber).DBAW_out = DBAw_out

            Values_From_Calc(RowNumber).NoiseR = NoiseR
            Values_From_Calc(RowNumber).NoiseCriteria = NoiseCriteria
            Values_From_Calc(RowNumber).ThrowDistance = ThrowDistance
            ' md, ForTo_Speed_Value, VOLT and qw are what ExeCalc, ControlloDati and
            ' CalcoloByVolts later read back to trim blocks and reuse first-pass flows and
            ' voltages.
            Values_From_Calc(RowNumber).md = mdIdx
            Values_From_Calc(RowNumber).ForTo_Speed_Value = ActualSpeedIdx_of_Calc2
            Values_From_Calc(RowNumber).VOLT = ActualVolt
            Values_From_Calc(RowNumber).qw = QW
            Values_From_Calc(RowNumber).Nr = NR
            Values_From_Calc(RowNumber).TU = TU
            Values_From_Calc(RowNumber).dpw = dpw
            Values_From_Calc(RowNumber).LAT = LeavingAirTemp
            Values_From_Calc(RowNumber).Power = PCalc
            Values_From_Calc(RowNumber).PSE = PSE
            Values_From_Calc(RowNumber).MotorW = MotorW
            Values_From_Calc(RowNumber).FirstSpeed = FirstSpeed
            Values_From_Calc(RowNumber).LastSpeed = LastSpeed
            ' Speed position counted from FirstSpeed: FirstSpeed 1 and position 3 give 3, while a
            ' single 1-of-10 V speed at position 4 gives 1.
            Values_From_Calc(RowNumber).Progressive_of_Speed = _
                    (ActualSpeedIdx_of_Calc2 - FirstSpeed) + 1
            Values_From_Calc(RowNumber).ActualSpeedIdx_of_Calc2 = _
                    (ActualSpeedIdx_of_Calc2 - FirstSpeed) + 1
            Values_From_Calc(RowNumber).Condensed_water = Condensed_water
            ' CoilTypeTab1 is indexed by row and CoilTypeTab by loop position. The second pass
            ' reads both: Coil_Checked uses the table and ControlloDati and CalcoloByVolts use the
            ' row array.
            CoilTypeTab1(RowNumber) = CoilType
            Margin(RowNumber) = Perc
            CoilTypeTab(CoilTypeIdx, mdIdx, ActualSpeedIdx_of_Calc2) = CoilType
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try

    End Sub
    ''' <summary>
    ''' Sets MotorW for the current candidate and writes it to the motorW column. OneModel_OUT then
    ''' uses it to reduce cooling output, and OUT_CERTIF_DATA to reduce certified figures.
    ''' </summary>
    Private Sub OUT_MotorW()
        Try
            'Stabilisci W Motore Elettrico.
            '__________________________________________________________________________________________________
            If (IS_CRC_ECM() Or IS_CVP_ECM() Or IS_CRR_ECM()) And Selected_Speed_Range >= InpPosSpeed_1_TO_10V And InpPosSpeed_1_TO_10V > 0 Then
                ' On volt ranges, motor power uses the same two-entry interpolation as noise and
                ' airflow.
                Dim gf As Single
                gf = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX + 1).MotorW
                v = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX).MotorW
                v = gf + (v - gf) * VOLT_INTERPOLATION_FACTOR
                MotorW = v
            ElseIf Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then
                Dim gf As Single
                gf = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX + 1).MotorW
                v = FC(FanType2).SZ(mdIdx).SP(VOLT_INTERPOLATION_INDEX).MotorW
                v = gf + (v - gf) * VOLT_INTERPOLATION_FACTOR
                MotorW = v
            ElseIf Is_CRS_ECM() Then
                MotorW = CRS_ECM_Motor_W(ActualSpeed)
            ElseIf Is_CRSL_ECM() Then
                MotorW = CRSL_ECM_Motor_W(ActualSpeed)
            ElseIf IS_MTL_ECM() Then
                MotorW = MTL_ECM_Motor_W(ActualSpeed)
            ElseIf IS_MTL() Or Is_CRSO() Or Is_CRSL() Then
                MotorW = MotorWatt
            Else
                MotorW = FC(FanType2).SZ(mdIdx).SP(ActualSpeed).MotorW
            End If

            ' SKECM size 1 in cooling takes its motor power from MotorW_SKECM14 by actual speed,
            ' overriding the value above.
            If IS_SKECM() And mdIdx = 1 And Fun = 2 Then
                MotorW = MotorW_SKECM14(ActualSpeed)
            End If
            Txts(CCols.motorW, NumOfRows) = Format(MotorW, "0")
            '__________________________________________________________________________________________________
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when the chosen external pressure is unavailable at this speed and size, that
    ''' is when the pressure factor or the family airflow is below 0.001. Calcolo then sets code 5
    ''' and skips the candidate.
    ''' </summary>
    Private Function Checked_For_ExtPress() As Boolean
        Try
            'check pressioni esterne con disponibilità
            If IS_CRC() And Not IsUser("MELREMEX") Then
                ExtPress = inp(ActualPos).ExtPressIdx
                If ExtPress > 0 Then If FattPressEst_CRC_OnMaxM3h(ExtPress, ActualSpeed, mdIdx) < 0.001 Then Return False
            ElseIf IS_CRC_ECM() And Not IsUser("MELREMEX") Then
                ExtPress = inp(ActualPos).ExtPressIdx
                If ExtPress > 0 Then If FattPressEst_CRC_ECM_OnMaxM3h(ExtPress, ActualSpeed, mdIdx) < 0.001 Then Return False
            ElseIf IS_CRT() Then
                ExtPress = inp(ActualPos).ExtPressIdx
                If ExtPress > 0 Then If FattPressEst_CRT_OnMaxM3h(ExtPress, ActualSpeed) < 0.001 Then Return False
            ElseIf IS_CRTECM() Then
                ExtPress = inp(ActualPos).ExtPressIdx
                If ExtPress > 0 Then If FattPressEst_CRT_ECM_OnMaxM3h(ExtPress, ActualSpeed) < 0.001 Then Return False
            ElseIf IS_CRS_ECM() Then
                If CRS_ECM_AirFlow(ActualSpeed) < 0.001 Then Return False
            ElseIf IS_CRSL_ECM() Then
                If CRSL_ECM_AirFlow(ActualSpeed) < 0.001 Then Return False
            ElseIf IS_MTL_ECM() Then
                If MTL_ECM_AirFlow(ActualSpeed) < 0.001 Then Return False
            End If

            Return True
        Catch ex As Exception
            ' An exception returns True but sets code 15. Calcolo tests that code right after the
            ' call and leaves the whole calculation.
            FANCOIL_SELECTION_ERROR_CODE = 15
            Return True
        End Try
    End Function
    ''' <summary>
    ''' Decides whether the current CoilType may be tried. In a second pass only the combinations
    ''' stored by the first pass in CoilTypeTab are allowed. Otherwise the size must offer the coil,
    ''' and a positive CoilOption restricts it to that one position of ThisSizeCoilTypes.
    ''' </summary>
    Private Function Coil_Checked() As Boolean
        Try
            If (inp(ActualPos).QualiFun = 3 Or inp(ActualPos).QualiFun = 5) And Fun = 1 Then
                If CoilType <> CoilTypeTab(CoilTypeIdx, mdIdx, _
                        ActualSpeedIdx_of_Calc2) Then Return False
            ElseIf (inp(ActualPos).QualiFun = 4 Or inp(ActualPos).QualiFun = 6) And Fun = 2 Then
                If CoilType <> CoilTypeTab(CoilTypeIdx, mdIdx, _
                        ActualSpeedIdx_of_Calc2) Then Return False
            Else
                If ThereIsModelByCoil(CoilType) = False Then Return False
                If inp(ActualPos).CoilOption > 0 Then
                    Dim xi As Integer = inp(ActualPos).CoilOption
                    ' An out-of-range CoilOption is reported as an unavailable model, with code 7,
                    ' instead of raising an index error.
                    If xi < 0 Or xi > UBound(ThisSizeCoilTypes) Then
                        FANCOIL_SELECTION_ERROR_CODE = 7
                        FANCOIL_SELECTION_ERROR_MESSAGE = MODEL_BY_COIL_NOT_AVAILABLE
                        Return False
                    End If
                    If CoilType <> ThisSizeCoilTypes(xi) Then Return False
                End If
            End If
            Return True
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Checks that the XLS coil class of the current CoilType matches the requested class: the main
    ''' class for one coil, or for cooling with two coils, and the additional class for heating with
    ''' two coils. SK families pass with one coil. For two-coil MTL families, CoilType 3 and 5 are
    ''' refused for additional class 2, and 4 and 6 for class 1.
    ''' </summary>
    Private Function verif_Strict_Coil_Checked() As Boolean
        Try
            'se è multicoil cioè 2 serpentine è accettabile, su una accettiamo SOLO std headercoil
            'se è monoserpentine è accettabile solo OneCoil
            'se è sk è accettabile solo onecoil

            Dim CTIdx As Short
            CTIdx = CoilType

            ' The CoilType is first converted to the XLS coil index for this fan type and
            ' function, and the class is read with FanType2.
            CTIdx = GiveXLS_COIL_IDX(FanType, Fun, CTIdx)
            Dim ActualXLS_CoilClass As XLS_SINGLE_CoilClass = _
              CoilClassInXLS(FanType2, CTIdx)
            If NumCoils = 1 Then
                If IS_SK() Or IS_SKECM() Or IS_SKJECM() Then
                ElseIf MainCoilClass = 1 Then
                    'Verify if is coil standard in head!
                    If ActualXLS_CoilClass = XLS_SINGLE_CoilClass.StandardPower Then
                    Else
                        Return False
                    End If
                ElseIf MainCoilClass = 2 Then
                    If ActualXLS_CoilClass = XLS_SINGLE_CoilClass.HighPower Then
                    Else
                        Return False
                    End If
                End If
            ElseIf NumCoils = 2 Then
                'deve verificare se std o HighPower in testa

                If Fun = 2 Then

                    If MainCoilClass = 1 Then
                        If ActualXLS_CoilClass = XLS_SINGLE_CoilClass.StandardPower Then
                        Else
                            Return False
                        End If
                    End If
                    If MainCoilClass = 2 Then
                        If ActualXLS_CoilClass = XLS_SINGLE_CoilClass.HighPower Then
                        Else
                            Return False
                        End If
                    End If

                ElseIf Fun = 1 Then

                    If AdditionalCoilClass = 1 Then
                        If ActualXLS_CoilClass = XLS_SINGLE_CoilClass.AdditionalStandardPower Then
                        Else
                            Return False
                        End If
                    End If
                    If AdditionalCoilClass = 2 Then
                        If ActualXLS_CoilClass = XLS_SINGLE_CoilClass.AdditionalHighPower Then
                        Else
                            Return False
                        End If
                    End If

                End If
                If IS_MTL() Or IS_MTL_ECM() Then
                    If AdditionalCoilClass = 2 Then
                        If CoilType = 3 Or CoilType = 5 Then Return False
                    End If
                    If AdditionalCoilClass = 1 Then
                        If CoilType = 4 Or CoilType = 6 Then Return False
                    End If
                End If

            End If

            Return True
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)

            Return False
        End Try
    End Function

    ''' <summary>
    ''' Resets the per-pass state before a Calcolo pass. It loads heating or cooling variables, sets
    ''' SE to 1 or -1, fills in the missing member of TH and UR1 from TS, and switches off power
    ''' checks, auto water flow and the margin column until Calcolo_First_Last_Model decides
    ''' otherwise.
    ''' </summary>
    Private Sub Calcolo_Prelim()
        trov = 0

        If Fun = 1 Then
            SetRiscVar()

            SE = 1
        Else
            SetRaffVar()

            SE = -1
            ' With IsAirTh the relative humidity is derived from TS and TH; otherwise TH is
            ' derived from TS and UR1. Both are written back into inp(ActualPos).
            If IsAirTh Then
                inp(ActualPos).UR1 = RelUmFromWB(TS, inp(ActualPos).TH)
            Else
                inp(ActualPos).TH = ThFromRelUm(TS, inp(ActualPos).UR1)
            End If
        End If

        t1 = TS
        DontChkPower = -1

        AutoWaterFlow = 0

        PrintPercen = 0
    End Sub

    ''' <summary>
    ''' Sets FirstMd and LastMd for the pass, and for some modes turns on AutoWaterFlow or the power
    ''' checks. A single fixed size gives a range of one model.
    ''' </summary>
    Private Sub Calcolo_First_Last_Model()
        Try
            'stabilisci Prima Mdl, Ultima Mdl

            If OnlyOneSize() Then
                FirstMd = inp(ActualPos).ResaMaxModel
                LastMd = inp(ActualPos).ResaMaxModel

                If inp(ActualPos).QualiFun = 5 And Fun = 1 Then
                    ' AutoWaterFlow is set even on the fixed-size path, so a single-size QualiFun
                    ' 5 heating pass reuses the cooling flows.
                    If NumCoils = 1 Then AutoWaterFlow = True
                End If

                Exit Sub
            End If

            Dim tyu As Integer
            If (inp(ActualPos).QualiFun = 3 Or _
                    inp(ActualPos).QualiFun = 5) And Fun = 1 Then
                'HEATING!!!

                FirstMd = Values_From_Calc(1).md

                ' The second heating pass starts at the first-pass model of row 1, but not below
                ' GiveFirstMod, and ends at the model of row ymax. If the first block is empty,
                ' LastMd becomes 0, which leaves an empty model loop.
                tyu = GiveFirstMod()
                If FirstMd < tyu Then FirstMd = tyu

                If ymax > ymin Then
                    LastMd = Values_From_Calc(ymax).md
                ElseIf ymax = ymin Then
                    LastMd = FirstMd
                Else
                    LastMd = 0
                End If

                If inp(ActualPos).QualiFun = 5 Then
                    If NumCoils = 1 Then AutoWaterFlow = True
                End If

            ElseIf (inp(ActualPos).QualiFun = 4 Or _
                    inp(ActualPos).QualiFun = 6) And Fun = 2 Then

                ' QualiFun 4 and 6 cooling passes are bounded the same way by the heating rows.
                FirstMd = Values_From_Calc(1).md
                tyu = GiveFirstMod()
                If FirstMd < tyu Then FirstMd = tyu
                LastMd = Values_From_Calc(ymax).md

            Else
                ' Single passes and first passes search all sizes from GiveFirstMod to
                ' NumModel(FanType2). Only here can the power checks and margin column be enabled,
                ' and ResaMax -2 keeps them off.
                FirstMd = GiveFirstMod()

                LastMd = NumModel(FanType2)
                '-----------------------------------------------------------------------------------
                If ResaMax = -2 Then
                    GoTo Salta5
                End If

                'PrintPercen
                '----------
                PrintPercen = -1
                DontChkPower = 0
Salta5:
            End If
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the tolerance factors: a candidate passes if PRef ≥ PR/TOL and, after the first hit,
    ''' PRef ≤ PR × TO1. The base is 1 + rate × 20 and 1 + rate × 50, with the rate set per family,
    ''' then raised to a power chosen by TOLERANCE_INDEX.
    ''' </summary>
    Private Sub Calcolo_Define_Toler()
        Try
            DownToler = 20
            UpToler = 50

            ' Rate 0.02 here gives TOL 1.4 and TO1 2.0. CRC families use 0.01 (1.2 and 1.5) and
            ' all others 0.006 (1.12 and 1.3).
            If _
             IS_CVP() Or IS_CVP_ECM() Or IS_CRR_ECM() Or IS_CRT() Or _
             IS_CRTECM() Or _
             IS_CRR() Or IS_CFR() Or _
             IS_CFF_ECM() _
             Or _
             IS_MTL() Or IS_MTL_ECM() Then
                TOL = 1 + 0.02 * DownToler 'toler
                TO1 = 1 + 0.02 * UpToler
            ElseIf IS_CCN() Or IS_CCN_ECM() Or _
             (Is_CRSO() = True Or Is_CRS_ECM() = True Or _
                         Is_CRSL() = True Or Is_CRSL_ECM() = True) Or _
                   (IS_SK() Or IS_SKECM() Or IS_SKJECM()) Or ATLAS_PROGRAM_VERSION Then
                TOL = 1 + 0.02 * DownToler 'toler
                TO1 = 1 + 0.02 * UpToler
            ElseIf IS_CRC() Or IS_CRC_ECM() Then
                TOL = 1 + 0.01 * DownToler 'toler
                TO1 = 1 + 0.01 * UpToler
            Else
                TOL = 1 + 0.006 * DownToler 'toler
                TO1 = 1 + 0.006 * UpToler
            End If

            ' The exponent narrows or widens the band. Index 1 gives 0.5: 1.4 becomes about 1.183
            ' and 2.0 about 1.414. Unlisted indices keep 1.0.
            Dim RangeSeed As Single = 1.0
            If TOLERANCE_INDEX = 2 Then
                RangeSeed = 0.7
            ElseIf TOLERANCE_INDEX = 1 Then
                RangeSeed = 0.5
            ElseIf TOLERANCE_INDEX = 0 Then
                RangeSeed = 0.3
            ElseIf TOLERANCE_INDEX = 3 Then
                RangeSeed = 1.0
            ElseIf TOLERANCE_INDEX = 4 Then
                RangeSeed = 1.3
            End If

            TOL = TOL ^ RangeSeed
            TO1 = TO1 ^ RangeSeed

            ' Automatic selection across all speeds takes a further square root, so TOL 1.4 with
            ' index 3 becomes about 1.183.
            If ResaMax = 0 And Speed_Functions.Selected_Speed_Range = _
                    InpPosSpeed_ALL Then
                RangeSeed = 0.5
                TOL = TOL ^ RangeSeed
                TO1 = TO1 ^ RangeSeed
            End If
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the "n/total Heating|Cooling" progress text from the loop positions. Totals are
    ''' computed on the first pass only and doubled for paired QualiFun modes, and the second pass
    ''' is offset by FullExtern.
    ''' </summary>
    Private Function PROGRESS_STRING() As String
        If FirstPass Then
            FullIntern = (LastSpeed - FirstSpeed) + 1
            FullMedial = FullIntern * NumOfCoilTypes
            FullExtern = FullMedial * ((LastMd - FirstMd) + 1)
            PrgrsBarMax = FullExtern
            If inp(ActualPos).QualiFun = 3 Or _
               inp(ActualPos).QualiFun = 4 Or _
               inp(ActualPos).QualiFun = 5 Or _
               inp(ActualPos).QualiFun = 6 Then
                PrgrsBarMax = PrgrsBarMax * 2
            End If
        End If

        ActualIntern = (ActualSpeedIdx_of_Calc2 - FirstSpeed) + 1
        ActualMedial = CoilTypeIdx
        ActualExtern = (mdIdx - FirstMd) + 1
        ' Example: speeds 1–3 (FullIntern 3), 2 coil types (FullMedial 6), models 2–5 (FullExtern
        ' 24, doubled to 48). Speed 2, coil 2, model 3 gives 2 + 3 + 6 = 11, or 35 in the second
        ' pass, shown as "35/48 Cooling".
        PrgrsBarIdx = ActualIntern + FullIntern * _
                (ActualMedial - 1) + FullMedial * (ActualExtern - 1)
        If FirstPass = False Then PrgrsBarIdx = PrgrsBarIdx + FullExtern
        a = Format(PrgrsBarIdx, "") + "/" + Format(PrgrsBarMax, "")
        If Fun = 1 Then
            a = a + " Heating"
        Else
            a = a + " Cooling"
        End If

        Return a

    End Function
    ''' <summary>
    ''' Sets FirstSpeed and LastSpeed from the selected speed range. Later assignments override
    ''' earlier ones, so the ECM 0–10 V and volts-from-performance cases win over the plain
    ''' position.
    ''' </summary>
    Private Sub Calcolo_First_Last_Speed()
        Try
            ' IS_ATLAS or IS_EXPORT fix the range to speeds 1–2 regardless of the selection.
            If (IS_ATLAS() Or IS_EXPORT()) Then
                FirstSpeed = 1 : LastSpeed = 2
                Exit Sub
            End If

            If Speed_Functions.Selected_Speed_Range = Speed_Functions.InpPosSpeed_ALL Then
                FirstSpeed = 1
                LastSpeed = CShort(Last_Speed_ALL())
                Exit Sub
            End If

            ' By default the range is the single position Selected_Speed_Range. The 3- and 5-speed
            ' standard choices widen it to 1–3 and 1–5.
            FirstSpeed = Speed_Functions.Selected_Speed_Range
            LastSpeed = Speed_Functions.Selected_Speed_Range
            If Speed_Functions.Selected_Speed_Range = Speed_Functions.InpPosSpeed_3Standard Then
                FirstSpeed = 1
                LastSpeed = 3
            End If
            If Speed_Functions.Selected_Speed_Range = Speed_Functions.InpPosSpeed_5Standard Then
                FirstSpeed = 1
                LastSpeed = 5
            End If

            If IS_CRS_ECM() Or Is_CRSL_ECM() Or IS_MTL_ECM() Or IS_CRC_ECM() Or IS_CVP_ECM() Or IS_CRR_ECM() Then
                If Speed_Functions.Selected_Speed_Range = Speed_Functions.InpPosSpeed_1_TO_10V Then
                    FirstSpeed = 1
                    LastSpeed = 10
                ElseIf Speed_Functions.Selected_Speed_Range >= Speed_Functions.InpPosSpeed_1_OF_10V And Speed_Functions.InpPosSpeed_1_OF_10V > 0 Then
                    ' For a single 1-of-10 V step, the speed is its offset from
                    ' InpPosSpeed_1_OF_10V plus 1, so three positions above it gives speed 4.
                    FirstSpeed = CShort(Speed_Functions.Selected_Speed_Range - Speed_Functions.InpPosSpeed_1_OF_10V + 1)
                    LastSpeed = FirstSpeed
                End If

            End If

            If Speed_Functions.Selected_Speed_Range = Speed_Functions.InpPosSpeed_VOLTS_From_Performance Then
                FirstSpeed = 1
                LastSpeed = 1
            End If
        Catch ex As Exception
            FANCOIL_SELECTION_ERROR_CODE = 54
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Sub
    ''' <summary>
    ''' Runs one pass: it prepares variables, model range, tolerance and coil-type count, then loops
    ''' over candidates and sends each to OneModelCalc, and on OK to OneModel_OUT. The
    ''' ATLAS_PROGRAM_VERSION build loops speed→model→coil; the other path loops model→coil→speed
    ''' and recomputes the speed range per model.
    ''' </summary>
    Private Sub Calcolo()
        Try
            ' The order is required: Calcolo_Prelim resets DontChkPower and AutoWaterFlow, which
            ' Calcolo_First_Last_Model may then set, and the tolerance step needs ResaMax and the
            ' speed range.
            Calcolo_Prelim()

            Calcolo_First_Last_Model()

            Calcolo_Define_Toler()

            NumOfCoilTypes = GiveNumOfCoilTypes()

            ' The progress window is opened only on the first pass and stays open until ExeCalc's
            ' Finally closes it.
            If FirstPass Then
                'Msg Progress Calc
                '---------------
                Load_PROGRESS_OF_CALC(False)

                Dim msg_unit As String
                msg_unit = "....."
                Update_PROGRESS_OF_CALC(msg_unit)

                Application.DoEvents()
            End If

            If ATLAS_PROGRAM_VERSION Then
                Calcolo_First_Last_Speed()

                Dim st_as, st_af As Short
                st_as = FirstSpeed
                st_af = LastSpeed

                For ActualSpeedIdx_of_Calc2 = st_as To st_af

                    Dim md_as, md_af As Short
                    md_as = FirstMd
                    md_af = LastMd

                    For mdIdx = md_as To md_af
                        GiveThisSizeModels(mdIdx)

                        For CoilTypeIdx = 1 To NumOfCoilTypes
                            CoilType = CoilTypeIdx
                            ActualSpeed = ActualSpeed_From_ActualSpeedIdx( _
                               FanType, ActualSpeedIdx_of_Calc2)
                            ' A negative actual speed means the position does not exist for this
                            ' fan type, and the candidate is skipped.
                            If ActualSpeed < 0 Then Continue For

                            If Coil_Checked() = False Then Continue For

                            If OneModelCalc() = calc_exit.OK Then OneModel_OUT()
                        Next

                    Next
                Next
            Else
                Dim md_as, md_af As Short
                md_as = FirstMd
                md_af = LastMd

                For mdIdx = md_as To md_af

                    Calcolo_First_Last_Speed()

                    GiveThisSizeModels(mdIdx)
                    For CoilTypeIdx = 1 To NumOfCoilTypes
                        CoilType = CoilTypeIdx

                        ' For the ECM families, airflows are prepared per coil type before the
                        ' speed loop, since their air data does not come from the speed table.
                        If Is_CRS_ECM() Then AirFlows_SLIM_ECM()
                        If Is_CRSL_ECM() Then AirFlows_CRSL_ECM()
                        If IS_MTL_ECM() Then AirFlows_MTL_ECM()

                        ' On the volts-from-performance range each size and coil type gets a
                        ' single voltage search instead of a speed loop.
                        If Selected_Speed_Range = InpPosSpeed_VOLTS_From_Performance Then

                            If Coil_Checked() Then CalcoloByVolts()
                        Else
                            Dim sm As Integer = 0, Un_1Sm_Num As Integer = 0
                            ' With DPW_CHART, each speed is evaluated seven times with IDPW =
                            ' value / 9.81 (4 gives about 0.408). Without it the loop runs once
                            ' and IDPW is untouched.
                            Dim pt_indW() As Single = {1, 2, 4, 8, 16, 32, 64}
                            If DPW_CHART Then
                                Un_1Sm_Num = UBound(pt_indW)
                            End If
                            For i32 As Short = sm To Un_1Sm_Num

                                If DPW_CHART Then
                                    IDPW = CSng(pt_indW(i32) / 9.81)
                                End If

                                For ActualSpeedIdx_of_Calc2 = FirstSpeed To _
                                      LastSpeed

                                    If Coil_Checked() = False Then Continue For

                                    If IS_CRC_ECM() Or IS_CVP_ECM() Or IS_CRR_ECM() Then
                                        If Speed_Functions.Selected_Speed_Range = InpPosSpeed_1_TO_10V Then
                                            ' On 0–10 V ranges the speed position is turned into a
                                            ' voltage, 11 − position: position 1 gives 10 and
                                            ' position 10 gives 1. The candidate is then evaluated
                                            ' at that voltage, skipping the pressure check.
                                            ActualVolt = 11 - ActualSpeedIdx_of_Calc2
                                            ActualSpeed = ActualSpeedIdx_of_Calc2
                                            CalcoloByVolts_Simple()
                                            Continue For
                                        End If
                                        If Speed_Functions.Selected_Speed_Range >= InpPosSpeed_1_OF_10V And InpPosSpeed_1_OF_10V > 0 Then
                                            ActualVolt = 11 - ActualSpeedIdx_of_Calc2
                                            ActualSpeed = ActualSpeedIdx_of_Calc2
                                            CalcoloByVolts_Simple()
                                            Continue For
                                        End If
                                    End If

                                    ActualSpeed = ActualSpeed_From_ActualSpeedIdx( _
                                      FanType, ActualSpeedIdx_of_Calc2)

                                    If ActualSpeed < 0 Then
                                        Continue For
                                    End If

                                    '-----------------------------------------
                                    If Checked_For_ExtPress() = False Then
                                        ' An unavailable pressure only records code 5 and moves on
                                        ' to the next speed.
                                        FANCOIL_SELECTION_ERROR_CODE = _
                                          5 'not available ExtPress for this Model
                                    Else
                                        ' Code 15 comes from an exception inside
                                        ' Checked_For_ExtPress and ends the pass.
                                        If FANCOIL_SELECTION_ERROR_CODE = 15 Then Exit Sub

                                        '==================================CALCOLO ONE MODEL =============================================

                                        If OneModelCalc() = calc_exit.OK Then OneModel_OUT()

                                    End If

                                Next
                            Next
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            DoMsgBox(ex.ToString(), 30000)
        End Try
    End Sub
    ''' <summary>
    ''' Finds the voltage at which the current size and coil type just reach PR. A second pass
    ''' instead reuses the first pass's voltage for the same size and coil type. The search checks
    ''' minimum and maximum voltage, then narrows the range in three levels of five steps before
    ''' writing one row.
    ''' </summary>
    Private Sub CalcoloByVolts()
        ' Both ends are tested with 1% slack: the model is dropped if it already exceeds PR × 1.01
        ' at minimum voltage or stays below PR / 1.01 at maximum.
        Dim tole_prestaz As Single = 1.01
        Dim WorkVolt1, WorkVolt0, aRange As Single
        Dim Idx1, Idx0 As Integer
        Idx0 = 3
        Idx1 = 5
        ActualSpeedIdx_of_Calc2 = 1
        SetVoltToAirflowParms()

        Dim Exit_Code As calc_exit

        Dim eseg_a_perf_based = False

        If (inp(ActualPos).QualiFun = 3 Or _
            inp(ActualPos).QualiFun = 5) And Fun = 1 Then
            eseg_a_perf_based = True
        ElseIf (inp(ActualPos).QualiFun = 4 Or _
                inp(ActualPos).QualiFun = 6) And Fun = 2 Then
            eseg_a_perf_based = True
        End If
        Dim i As Integer
        ' The second pass takes VOLT from the first first-block row with the same coil type and
        ' size, and writes a row with that voltage.
        If eseg_a_perf_based Then
            For i = ymin To ymax
                If CoilTypeTab1(i) = CoilType And mdIdx = Values_From_Calc(i).md Then
                    ActualVolt = Values_From_Calc(i).VOLT
                    Exit For
                End If
            Next
            Exit_Code = OneModelCalc()
            OneModel_OUT()
        Else

            WorkVolt1 = MaxVoltage
            WorkVolt0 = MinVoltage

            Dim aMax As Integer
            Dim sps_av As Integer
            Dim aStep, aNum As Integer '3 notch
            sps_av = 1
            ' With an external pressure option, the minimum voltage is evaluated again while
            ' min_avail_speed rises after each OneModelCalc. For CRC_ECM, WorkVolt0 is raised to
            ' CRC_ECM_8SPEEDS_VOLTS(aMax − sps_av + 1); for example, aMax 8 and sps_av 3 use entry
            ' 6. If sps_av passes aMax, no row is written.
            Do
                ActualVolt = WorkVolt0
                Exit_Code = OneModelCalc()

                If inp(ActualPos).ExtPressIdx <= 0 Then Exit Do
                If min_avail_speed <= sps_av Then Exit Do

                sps_av = min_avail_speed
                aMax = NumOfSpeeds_for_Speed_Range_ALL(inp(ActualPos).FanType, -11)

                If sps_av > aMax Then Exit Sub

                If IS_CRC_ECM() Then WorkVolt0 = CRC_ECM_8SPEEDS_VOLTS(aMax - sps_av + 1)

            Loop While True

            If Exit_Code = calc_exit.CoilCalc Then
                'coil non dispon.
                Exit Sub
            End If
            If Exit_Code = calc_exit.ControlloDati Then Exit Sub
            If Exit_Code = calc_exit.PRef_zero Then Exit Sub
            If Exit_Code = calc_exit.Too_Many_Grid_Rows Then Exit Sub
            If Exit_Code = calc_exit.UnavailableCoilModel Then
                Exit Sub
            End If

            If PRef > PR * tole_prestaz Then
                Exit Sub
            End If

            ActualVolt = WorkVolt1
            Exit_Code = OneModelCalc()

            If Exit_Code = calc_exit.CoilCalc Then
                Exit Sub
            End If
            If Exit_Code = calc_exit.ControlloDati Then Exit Sub
            If Exit_Code = calc_exit.PRef_zero Then
                Exit Sub
            End If
            If Exit_Code = calc_exit.Too_Many_Grid_Rows Then Exit Sub
            If Exit_Code = calc_exit.UnavailableCoilModel Then
                Exit Sub
            End If

            If PRef < PR / tole_prestaz Then
                Exit Sub
            End If

            ' Refinement: with range 2–10 the first level steps 1.6 through 3.6, 5.2, 6.8…; on the
            ' first step whose PRef exceeds PR/1.003 it stops and backs off one step. The next
            ' levels repeat with 0.32 and 0.064.
            aRange = WorkVolt1 - WorkVolt0
            ActualVolt = WorkVolt0
            For aStep = 1 To Idx0 '3 notch
                aRange = aRange / Idx1
                For aNum = 1 To Idx1 '5 Step
                    ActualVolt = ActualVolt + aRange
                    PRef = 0
                    Exit_Code = OneModelCalc()

                    If Exit_Code = calc_exit.CoilCalc Then
                        Exit Sub
                    End If
                    If Exit_Code = calc_exit.ControlloDati Then Exit Sub
                    If Exit_Code = calc_exit.PRef_zero Then
                        Exit Sub
                    End If
                    If Exit_Code = calc_exit.Too_Many_Grid_Rows Then Exit Sub
                    If Exit_Code = calc_exit.UnavailableCoilModel Then
                        Exit Sub
                    End If

                    If PRef > PR / 1.003 Then
                        Exit For
                    End If
                Next
                ActualVolt = ActualVolt - aRange
            Next
            ' Adds back the last back-off, so ActualVolt ends at the finest step that reached the
            ' target, matching the last values OneModelCalc left in the module fields.
            ActualVolt = ActualVolt + aRange

            ' A candidate that failed only the noise test is not written.
            If Exit_Code = calc_exit.Over_dBA Then
                Exit Sub
            End If
            OneModel_OUT()

        End If
        '-----------------
    End Sub
    ''' <summary>
    ''' Evaluates the candidate at the ActualVolt already set by Calcolo, after
    ''' SetVoltToAirflowParms, and writes a row only on OK.
    ''' </summary>
    Private Sub CalcoloByVolts_Simple()
        SetVoltToAirflowParms()
        Dim Exit_Code As calc_exit

        Exit_Code = OneModelCalc()

        If Exit_Code = calc_exit.OK Then OneModel_OUT()

    End Sub
    ''' <summary>
    ''' Reruns the whole selection for the unit in row 1 with its air flow as the target and
    ''' external pressure adapted to that flow. It saves the current selection and the inputs it
    ''' alters, forces a single model, coil and 3 standard speeds, calls ExeCalc, and restores
    ''' everything in Finally even if ExeCalc throws.
    ''' </summary>
    Public Sub calc_with_corrected_ext_press()
        ' SelectedUnit is forced to 1, so the row used below is the first grid row.
        inp(ActualPos).SelectedUnit = 1
        Dim yPrimFun_Tmp As Integer
        Dim CoilType_Tmp As Integer
        Dim inp_CoilType_Tmp As Integer
        Dim mdIdx_Tmp As Integer
        Dim inp_mdIdx_Tmp As Integer
        Dim ResaMax_Tmp As Integer
        Dim inp_ResaMaxModel_Tmp As Integer
        Dim inp_speed_Tmp As Integer
        Dim Speed_Functions_Selected_Speed_Range_Tmp As Integer
        Dim inp_CoilOption_Tmp As Integer
        Dim inp_ExtPressIdx_Tmp As Integer

        Dim useless As Integer = 0
        SaveSele.SaveSelection(useless)

        Try

            yPrimFun_Tmp = yPrimFun
            CoilType_Tmp = CoilType
            inp_CoilType_Tmp = inp(ActualPos).CoilType
            mdIdx_Tmp = mdIdx
            inp_mdIdx_Tmp = inp(ActualPos).mdIdx
            ResaMax_Tmp = inp(ActualPos).ResaMax
            inp_ResaMaxModel_Tmp = inp(ActualPos).ResaMaxModel
            inp_speed_Tmp = inp(ActualPos).speed
            Speed_Functions_Selected_Speed_Range_Tmp = Speed_Functions.Selected_Speed_Range
            inp_CoilOption_Tmp = inp(ActualPos).CoilOption
            inp_ExtPressIdx_Tmp = inp(ActualPos).ExtPressIdx

            yPrimFun = inp(ActualPos).SelectedUnit
            CoilType = CoilTypeTab1(yPrimFun)

            ' The air flow at the selection point is taken from the saved row; the AirFlowReal
            ' value is the one kept.
            AirFlowAtSelectionPoint = Values_From_Calc(yPrimFun).AirFlowM3h
            AirFlowAtSelectionPoint = Values_From_Calc(yPrimFun).AirFlowReal

            ' While this flag is True, OUT_AIR_DAT shows Ext_Press_Input_Modified in the pressure
            ' column. Finally clears it.
            Adapt_Ext_Press_With_Air_Flow = True

            inp(ActualPos).CoilType = CoilType
            mdIdx = Values_From_Calc(yPrimFun).md
            inp(ActualPos).mdIdx = mdIdx
            ' ResaMax -1 and ResaMaxModel = mdIdx restrict the rerun to the selected size, and 3
            ' standard speeds are applied to both inp and the speed functions.
            inp(ActualPos).ResaMax = -1
            inp(ActualPos).ResaMaxModel = mdIdx
            inp(ActualPos).speed = InpPosSpeed_3Standard
            Speed_Functions.Selected_Speed_Range = inp(ActualPos).speed

            ' The coil option is the 1-based position of the coil type in ThisSizeCoilTypes. If it
            ' matches none of positions 1–3, the previous CoilOption is kept.
            If CoilType = ThisSizeCoilTypes(1) Then
                inp(ActualPos).CoilOption = 1
            ElseIf CoilType = ThisSizeCoilTypes(2) Then
                inp(ActualPos).CoilOption = 2
            ElseIf CoilType = ThisSizeCoilTypes(3) Then
                inp(ActualPos).CoilOption = 3
            End If

            ExeCalc()

        Catch ex As Exception
            DoMsgBox(ex.ToString(), 30000)
        Finally
            'must restore old values!
            yPrimFun = yPrimFun_Tmp
            ' Restores every altered input, including ExtPressIdx, which this method does not
            ' change itself, so later runs see the user's own entries.
            CoilType = CoilType_Tmp
            inp(ActualPos).CoilType = inp_CoilType_Tmp
            mdIdx = mdIdx_Tmp
            inp(ActualPos).mdIdx = inp_mdIdx_Tmp
            inp(ActualPos).ResaMax = ResaMax_Tmp
            inp(ActualPos).ResaMaxModel = inp_ResaMaxModel_Tmp
            inp(ActualPos).speed = inp_speed_Tmp
            Speed_Functions.Selected_Speed_Range = Speed_Functions_Selected_Speed_Range_Tmp
            inp(ActualPos).CoilOption = inp_CoilOption_Tmp
            inp(ActualPos).ExtPressIdx = inp_ExtPressIdx_Tmp
            Adapt_Ext_Press_With_Air_Flow = False
        End Try
    End Sub

    ''' <summary>
    ''' Multiplies dpw by a fixed factor for certain family, size, coil-count, class and function
    ''' combinations, and rewrites the AcquakPa cell with the format chosen in OUT_WATER_DAT. For
    ''' example, a factor of 1.32 turns a shown 10.0 into 13.2.
    ''' </summary>
    Private Sub DPW_RERATED()
        Dim pw As Short
        Dim rt As Single
        rt = 0
        ' The coil class is found the same way as in verif_Strict_Coil_Checked, converting
        ' CoilType to the XLS index first.
        pw = GiveXLS_COIL_IDX(FanType, Fun, CoilType)
        Dim ActualXLS_CoilClass As XLS_SINGLE_CoilClass = _
          CoilClassInXLS(FanType2, pw)
        If IS_CRC() And mdIdx = 8 And NumCoils = 1 And ActualXLS_CoilClass = XLS_SINGLE_CoilClass.HighPower Then
            If Fun = 2 Then rt = 1.774
            If Fun = 1 Then rt = 2.112
        End If

        If IS_SK() And mdIdx = 2 And NumCoils = 1 And ActualXLS_CoilClass = XLS_SINGLE_CoilClass.StandardPower Then
            If Fun = 2 Then rt = 1.713
        End If
        If IS_SK() And mdIdx = 3 And NumCoils = 2 Then
            If Fun = 1 And ActualXLS_CoilClass = XLS_SINGLE_CoilClass.AdditionalStandardPower Then rt = 2.547
        End If
        If IS_SK() And (mdIdx = 5 Or mdIdx = 6) And NumCoils = 2 Then
            If Fun = 1 And ActualXLS_CoilClass = XLS_SINGLE_CoilClass.AdditionalStandardPower Then rt = 1.32
        End If
        If IS_CRSO() And mdIdx = 2 And NumCoils = 1 And ActualXLS_CoilClass = XLS_SINGLE_CoilClass.StandardPower Then
            If Fun = 2 Then rt = 1.27
            If Fun = 1 Then rt = 1.53
        End If

        If IS_CCN() And mdIdx = 1 And NumCoils = 2 Then
            If ActualXLS_CoilClass = XLS_SINGLE_CoilClass.StandardPower And Fun = 2 Then _
             rt = 1.532
        End If
        If IS_CCN() And mdIdx = 2 And NumCoils = 1 Then
            If ActualXLS_CoilClass = XLS_SINGLE_CoilClass.StandardPower And Fun = 2 Then _
             rt = 1.358
        End If

        ' A factor of 0 means no combination matched, and dpw and the cell are left as they are.
        If rt <> 0 Then
            dpw = dpw * rt
            Txts(CCols.AcquakPa, NumOfRows) = Format(dpw * F10, kPaFormatter)
        End If

    End Sub

End Module
