' Runs one coil calculation and copies the results into flat input and output records. Faco calls
' WfacoFaco under On Error Resume Next. WfacoFaco resets the shared ARI settings, runs the
' preliminary definitions, and loads the input either from a stored record or from the caller's
' fields. It then checks the data and either calculates or reports, ending with OutputConver
' unless an earlier error check exits first. A non-blank first character in ARI.ErMesg marks an
' error, and each stage checks it before the next one starts.
Option Compare Text
Imports System.Math

Module COILS_Module1_2012
    ''' <summary>
    ''' Input record the caller fills for Faco; a FixedCOILGEOM below zero makes InputDataConver
    ''' read a stored record instead of converting these fields.
    ''' </summary>
    Structure CoilInputData
        Dim CROSS As Integer
        Dim LungEquiv As Single
        Dim MissingTubes As Integer
        Dim FixedCOILGEOM As Integer
        Dim TubeMaterial As Integer
        Dim TUBETHICK As Single
        Dim FinMaterial As Integer
        Dim FINTHICK As Single
        Dim FixedFINSPACING As Single
        Dim IA As Integer
        Dim IBI As Integer
        Dim PRI As Single
        Dim QAI As Single
        Dim AirDens As Single
        Dim VAI As Single
        Dim t1 As Single
        Dim t2i As Single
        Dim QWI As Single
        Dim TE As Single
        Dim TU As Single
        Dim NCI As Integer
        Dim ConnDiam As Integer
        Dim NRI As Integer
        Dim FC As Single
        Dim DWI As Single
        Dim CHANGE As Single
        Dim DiscountFactor As Single
        Dim PriceFactorP40 As Single
        Dim FunctionType As Integer
        Dim FluidNum As Integer
        Dim GLYCOLTEMP As Single
        Dim GLYCOLCONC As Single
        Dim KI As Single
        Dim CPI As Single
        Dim VLI As Single
        Dim gl As Single
        Dim UR As Single
        Dim WB As Single
        Dim U2I As Single
        Dim Overall As Integer
        Dim HeaderSizeIdx As Integer
        Dim PosizVap As Integer
        Dim CollMat As Integer
        Dim Flang As Integer
        Dim CFlang As Integer
        Dim ARI410 As Integer
        Dim FrameMat As Integer
        Dim Quality As Integer
        Dim TOLER As Single
        Dim OWNER As String
        Dim NcGas As Integer
        Dim Val1 As Single
        Dim Val2 As Single
        Dim Val3 As Single
        Dim Val4 As Single
        Dim Val5 As Single
        Dim Val6 As Single
        Dim Val7 As Single
        Dim Val8 As Single
        Dim Val9 As Single
        Dim Val10 As Single
        Dim Info1 As String
        Dim Info2 As String
        Dim Info3 As String
        Dim Info4 As String
        Dim Info5 As String
    End Structure

    ''' <summary>
    ''' Result record; er receives the error text, and COILMODEL is also read on input as the folder
    ''' that holds dati.dat.
    ''' </summary>
    Structure CoilOutputData
        Dim er As String
        Dim IA As Integer
        Dim IB As Integer
        Dim AF As Single
        Dim t2 As Single
        Dim QW As Single
        Dim VA As Single
        Dim VW As Single
        Dim w As Single
        Dim DA As Single
        Dim NRT As Single
        Dim NR As Integer
        Dim NC As Integer
        Dim P As Single
        Dim COILMODEL As String
        Dim Price As Single
        Dim currency As String
        Dim ConnDiam As String
        Dim ConnDiamOut As String
        Dim extraprice As Single
        Dim FTA As Single
        Dim FTB As Single
        Dim s As Single
        Dim PESO As Single
        Dim v As Single
        Dim U2 As Single
        Dim RC As Single
        Dim DW As Single
        Dim DT As Single
        Dim Refrig As String
        Dim Superf As Single
        Dim ProgramVersion As String
        Dim FinSpacing As Single
        Dim Val1 As Single
        Dim Val2 As Single
        Dim Val3 As Single
        Dim Val4 As Single
        Dim Val5 As Single
        Dim Val6 As Single
        Dim Val7 As Single
        Dim Val8 As Single
        Dim Val9 As Single
        Dim Val10 As Single
        Dim Info1 As String
        Dim Info2 As String
        Dim Info3 As String
        Dim Info4 As String
        Dim Info5 As String
    End Structure

    Structure ExtraOutDat
        Dim FreonFlowLs As Single
        Dim FreonFlowKgs As Single
        Dim DistibutorDpBar As Single
        Dim CapilDiamIn As Single
        Dim CapilDiamOut As Single
        Dim MinSurfT As Single
    End Structure

    Structure ProtData
        ''' <summary>
        ''' VBFixedString(8) keeps each string at exactly 8 characters when the structure is read or
        ''' written with FileGet/FilePut.
        ''' </summary>
        <VBFixedString(8)> Dim User As String
        <VBFixedString(8)> Dim Cliente As String
    End Structure

    ''' <summary>
    ''' WfacoFaco and InputDataConver have parameters with these same names, so inside them InData
    ''' and OutData mean the caller's records, not these fields.
    ''' </summary>
    Public InData As CoilInputData
    Public OutData As CoilOutputData
    Private ExtraOut As ExtraOutDat
    ''' <summary>
    ''' Reads the module-level ExtraOut and copies each field into the caller's record.
    ''' </summary>
    Sub WFacoFaco2(ByRef OutD As ExtraOutDat)
        OutD.FreonFlowLs = ExtraOut.FreonFlowLs
        OutD.FreonFlowKgs = ExtraOut.FreonFlowKgs
        OutD.DistibutorDpBar = ExtraOut.DistibutorDpBar
        OutD.CapilDiamIn = ExtraOut.CapilDiamIn
        OutD.CapilDiamOut = ExtraOut.CapilDiamOut
        OutD.MinSurfT = ExtraOut.MinSurfT
    End Sub
    Public Sub WfacoFaco(ByRef InData As CoilInputData, ByRef OutData As CoilOutputData)
        ARI.ErMesg = "                   "
        ARI.Faco = "FACO"
        ARI.ISDLLTWINCOIL = False
        ARI.IsCHC410Program = 0
        ARI.CommandArgs = ""
        INIT_SETTINGS()
        PrelimDefs()

        ' A non-blank first character means an earlier stage set an error; the trimmed text goes
        ' to OutData.er and nothing after this runs, OutputConver included.
        If Left(ARI.ErMesg, 1) <> " " Then
            OutData.er = Trim(ARI.ErMesg)
            Exit Sub
        End If

        InputDataConver(InData, OutData)

        If Left(ARI.ErMesg, 1) <> " " Then
            OutData.er = Trim(ARI.ErMesg)
            Exit Sub
        End If

        ' These are zeroed on each call before DecodeCalcMethod, so no value from an earlier call
        ' is left in them.
        ARI.OrifDpkPa = 0
        ARI.OrifDiamMm = 0
        ARI.PressedKey = 0

        DecodeCalcMethod()
        CheckDataCycle()
        ' If CheckDataCycle reported an error, LOCALSMsg runs in place of CalcoloBatterie;
        ' OutputConver runs in both cases.
        If Left(ARI.ErMesg, 1) <> " " Then
            LOCALSMsg()
        Else
            CalcoloBatterie()
        End If
        OutputConver(InData, OutData)
    End Sub

    Public Sub InputDataConver(ByRef InData As CoilInputData, ByRef OutData As CoilOutputData)
        Dim CNUM As Integer
        Dim MaxC As Integer
        Dim FIXEDCOILGEOM As Boolean

        ' A negative value selects a saved calculation: -3, for example, reads record 3 of
        ' dati.dat. Zero or a positive value converts the caller's fields with IndataToDati.
        FIXEDCOILGEOM = InData.FixedCOILGEOM < 0
        If FIXEDCOILGEOM = True Then
            CNUM = System.Math.Abs(InData.FixedCOILGEOM)
            ' Channel 4 is closed first so the open below does not fail if that channel was left
            ' open.
            FileClose(4)
            FileOpen(4, OutData.COILMODEL + "\dati.dat", OpenMode.Random, OpenAccess.Read, OpenShare.Shared, Len(ARI.Dati))
            ' Record count plus one, so valid numbers run from 1 to the count: a file of 10
            ' records gives MaxC = 11, which accepts 1 to 10 and rejects 0 and 11.
            MaxC = LOF(4) / Len(ARI.Dati) + 1
            If CNUM < 1 Or CNUM >= MaxC Then
                ARI.ErMesg = "Wrong calculation number"
                FileClose(4)
                Exit Sub
            End If
            FileGet(4, ARI.Dati, CNUM)
            FileClose(4)
        Else
            IndataToDati(InData)
        End If
    End Sub
    ''' <summary>
    ''' Runs on every WfacoFaco call, so these ARI settings return to the same defaults whatever an
    ''' earlier call left in them.
    ''' </summary>
    Private Sub INIT_SETTINGS()
        ARI.ErMesg = "                              "
        ARI.Faco = "FACO"
        ARI.CicloSelezione = -1
        ARI.CicloStampa = 0
        ARI.ConPrezzi = 0
        ARI.RDT = 0
        CoilsXLSOpenFile()
        ARI.UNITS = 1
        ARI.SIUnits = -1
        ARI.ExtFrame = 0
    End Sub
    Public Sub Faco(ByRef InData As CoilInputData, ByRef OutData As CoilOutputData)
        Err.Clear()
        ' This handler also catches errors raised inside WfacoFaco and the routines it calls that
        ' have no handler of their own; control then resumes at the If below.
        On Error Resume Next
        WfacoFaco(InData, OutData)
        If Err.Number <> 0 Then
            Err.Clear()
            ' The generic message is used only when no stage has already put its own text in er.
            If Trim(OutData.er) = "" Then OutData.er = "Unable to calculate coil with these input data"
        End If

    End Sub
    ''' <summary>
    ''' The parameter hides the module-level ExtraOut, and WFacoFaco2 copies from the module field
    ''' into this caller's record.
    ''' </summary>
    Sub Faco2(ByRef ExtraOut As ExtraOutDat)
        On Error Resume Next
        WFacoFaco2(ExtraOut)
    End Sub
    Public Sub PrintInfoLine()
    End Sub
    Public Sub ReSetGauge()
    End Sub
    Public Sub SetGauge()
    End Sub
    Public Sub DrawingData()
    End Sub
    Public Sub CATALOGO4106()
    End Sub
    Public Sub PrintErMsg()
    End Sub
    Public Sub InpPrezStamp()
    End Sub
    Public Sub LOCALSMsg()
        If ARI.TwinCoil <> 0 Then Exit Sub

        If ARI.ISDLL <> 0 Then
        End If
    End Sub
    Public Sub OpenInputArchDat()
    End Sub

    Public Sub ReadDatiCalc()
    End Sub
    Public Sub STAMPC()
    End Sub
    Public Sub CoilsXLSOpenFile()
    End Sub
End Module
