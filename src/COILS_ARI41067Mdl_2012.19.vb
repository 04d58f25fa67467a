' Declares private value types that hold data only and have no methods, so what their fields mean
' comes entirely from the code that fills and reads them. Most group named Int32 option fields,
' such as TTipoFlange, TMatTubi and TFunz. TPrezzo holds three Double amounts, and TInCostiEx
' collects a long set of Int32 and Single inputs in one record. Because they are Private in a
' Partial Module, they are reachable only from code inside COILS_ARI41067Mdl_2012, including its
' other partial declarations. Each is a Structure, so assigning one copies every field, and a new
' variable starts with every field at zero.
Imports System.Data.OleDb
Imports System.Math

Partial Module COILS_ARI41067Mdl_2012

    ''' <summary>
    ''' Until code assigns them, spFlaNO, spFlaUNI and spFlaANSI all read 0, so a comparison against
    ''' any of them cannot tell the options apart.
    ''' </summary>
    Private Structure TTipoFlange
        Dim spFlaNO As Int32
        Dim spFlaUNI As Int32
        Dim spFlaANSI As Int32
    End Structure
    Private Structure TMatFlange
        Dim spFlaFe As Int32
        Dim spFlaA304 As Int32
    End Structure

    ''' <summary>
    ''' The fields hold only what code stores in them, so two options can end up with the same value
    ''' if they are given one.
    ''' </summary>
    Private Structure TTipoSald
        Dim spSaldAuto As Int32
        Dim spSaldBrasata As Int32
        Dim spSaldata As Int32
    End Structure

    ''' <summary>
    ''' The eight Int32 fields give this record the largest option set among the brazing-related
    ''' types.
    ''' </summary>
    Private Structure TLegaBras
        Dim spLegaAuto As Int32
        Dim spCuF As Int32
        Dim spCuF10 As Int32
        Dim spOt As Int32
        Dim spAg20 As Int32
        Dim spAg40 As Int32
        Dim spAg50 As Int32
        Dim spAg70 As Int32

    End Structure

    Private Structure TThermoGuard
        Dim spTGNo As Int32
        Dim spTGApplica As Int32
    End Structure

    Private Structure TSuIsole
        Dim spSuIsoleNo As Int32
        Dim spSuIsoleSi As Int32
        Dim spSuIsoleAuto As Int32
    End Structure

    Private Structure TTipoTubi
        Dim spTubiAuto As Int32
        Dim spTubiDritti As Int32
        Dim spTubiForcelle As Int32
        Dim spTubiManici As Int32
    End Structure

    ''' <summary>
    ''' The ten tube fields are separate from the TMatAlette fields, so a value in one record says
    ''' nothing about the other.
    ''' </summary>
    Private Structure TMatTubi
        Dim sptCu As Int32
        Dim sptCuSn As Int32
        Dim sptCuNi10 As Int32
        Dim sptCuNi30 As Int32
        Dim sptCuRig As Int32
        Dim sptFe As Int32
        Dim sptFeZn As Int32
        Dim sptA304 As Int32
        Dim sptA316 As Int32
        Dim sptAl As Int32
    End Structure

    Private Structure TMatAlette
        Dim spaAl As Int32
        Dim spaAluver As Int32
        Dim spaAlmg25 As Int32
        Dim spacu As Int32
        Dim spaCuSn As Int32
        Dim spaFe As Int32
        Dim spaFeZn As Int32
        Dim spaA304 As Int32
        Dim spaA316 As Int32
    End Structure

    ''' <summary>
    ''' Each field is declared as its own Int32 rather than as a bit in one shared value, so setting
    ''' one field never changes another.
    ''' </summary>
    Private Structure TFunz
        Dim spAC As Int32
        Dim spAR As Int32
        Dim spED As Int32
        Dim spCO As Int32
        Dim spAS As Int32
        Dim spVA As Int32 ' VASCA SPECIALE 
        Dim spOD As Int32 ' OSSIDAZIONE DEROGA
        Dim spAM As Int32 ' Alloggiamento motore
        Dim spRC As Int32
        Dim spRF As Int32
        Dim spEL As Int32
        Dim spFS As Int32
        Dim spPO As Int32
        Dim spV6 As Int32 ' Vasca in Lamiera da 600

        Dim spV1 As Int32 ' Vasca in Lamiera da 1000
        Dim spV3 As Int32 ' Vasca in Lamiera da 3000

        ''' <summary>
        ''' spTG is a separate field from the TThermoGuard record, so the two are not linked unless
        ''' code copies one value into the other.
        ''' </summary>
        Dim spTG As Int32
    End Structure

    Private Structure TTipoDist
        Dim spDistNO As Int32
        Dim spDistAuto As Int32
        Dim spDistGasCal As Int32
        Dim spDistOttone As Int32
        Dim spDistNormOt As Int32
        Dim spDistNormFe As Int32
        Dim spDistNorm304 As Int32
        Dim spDistNorm316 As Int32
        Dim spDistNormAl As Int32
    End Structure

    ''' <summary>
    ''' spTelMatAuto sits beside the material fields, so any automatic choice is just one more Int32
    ''' value here.
    ''' </summary>
    Private Structure TMatTelaio
        Dim spTelMatAuto As Int32
        Dim spTelFe As Int32
        Dim spTelFeZn As Int32
        Dim spTelA304 As Int32
        Dim spTelA316 As Int32
        Dim spTelCu As Int32
        Dim spTelAl As Int32
    End Structure

    Private Structure TTipoTelaio
        Dim spTelTipoAuto As Int32
        Dim spTelStd As Int32
    End Structure

    Private Structure TTipoBoc
        Dim spAttAuto As Int32
        Dim spAttFiletto As Int32
        Dim spAttLiscio As Int32
        Dim spAttFlangia As Int32
        Dim spAttCartella As Int32
        Dim spAttVictaulic As Int32
    End Structure

    Private Structure TMatCol
        Dim spColAuto As Int32
        Dim spColCu As Int32
        Dim spColCuNi10 As Int32
        Dim spColFe As Int32
        Dim spColASTM As Int32
        Dim spColA304 As Int32
        Dim spColA316 As Int32
        Dim spColAl As Int32
    End Structure

    Private Structure TVerniciatura
        Dim spVernNo As Int32
        Dim spVernSi As Int32
        Dim spVernAuto As Int32
    End Structure

    ''' <summary>
    ''' TPrezzo is the only record here built from Double fields; the three amounts are independent,
    ''' and nothing in the structure converts one into another.
    ''' </summary>
    Private Structure TPrezzo
        Dim Lire As Double
        Dim Euro As Double
        Dim Valuta As Double
    End Structure

    Private Structure TGeometria
        Dim spP4016 As Int32
        Dim spP3012 As Int32
        Dim spP6016 As Int32
        Dim spP6021 As Int32
        Dim spP3016 As Int32
    End Structure

    ''' <summary>
    ''' Most fields are Int32, so a value taken from one of the option records above can be stored
    ''' here without conversion.
    ''' </summary>
    Private Structure TInCostiEx
        Dim GEO As Int32
        Dim ranghi As Int32
        Dim tubi As Int32
        Dim circuiti As Int32
        Dim lungPacco As Int32
        ''' <summary>
        ''' PASSO, tubiSpe, AletteSpe, the diameters and the thicknesses are Single, which keeps
        ''' about seven significant digits.
        ''' </summary>
        Dim PASSO As Single
        Dim nSezioni As Int32
        Dim funz As Int32
        Dim MezzoRango As Int32
        Dim thermoGuard As Int32
        Dim suIsole As Int32

        Dim tubiMat As Int32
        Dim tubiSpe As Single
        Dim tubiTipo As Int32

        Dim AletteMat As Int32
        Dim AletteSpe As Single

        Dim distTipo As Int32
        Dim capDia As Single
        Dim colMat As Int32
        Dim colDia As Single
        Dim colSpe As Single
        Dim pettine As Int32
        Dim bocTipo As Int32
        Dim flaTipo As Int32
        Dim flaMat As Int32
        Dim controFla As Int32
        Dim saldTipo As Int32
        Dim legaTubo As Int32

        Dim legaCol As Int32
        Dim telMat As Int32
        Dim telTipo As Int32
        Dim telLarg As Int32
        Dim telSpaSpe As Single
        Dim telSpaBordo As Int32
        Dim telPiaSpe As Single
        Dim telPiaBordo As Int32
        Dim telCentNum As Int32
        Dim telCentSpe As Single
        Dim telCentBordo As Int32

        Dim vernApplica As Int32
        Dim attNumIn As Int32
        Dim attNumOut As Int32

        ''' <summary>
        ''' long1 to long4 and single1 to single4 are spare numbered slots with no fixed meaning in
        ''' this record.
        ''' </summary>
        Dim long1 As Int32
        Dim long2 As Int32
        Dim long3 As Int32
        Dim long4 As Int32

        Dim single1 As Single
        Dim single2 As Single
        Dim single3 As Single
        Dim single4 As Single
    End Structure

End Module
