''' <summary>
''' Decides where each result column sits in the calculation grid and writes the column headings.
''' Set_Columns_Order fills the shared CCols record with a display index for each column, or -1 for
''' a hidden column, and sets LastTxts. Set_Columns_HEADING then uses those indices to put heading
''' text in row 0 of Txts, so it must run after the order is set. Which columns appear, and in what
''' order, depends on the current user and unit type.
''' </summary>
Module CalcGrid_Util
    ''' <summary>
    ''' One Short per column, holding its display index or -1 when the column is hidden.
    ''' </summary>
    Structure CalcGridCols
        Dim Selection As Short
        Dim num As Short
        Dim Modello As Short
        Dim Speed As Short
        Dim Marg As Short
        Dim AcquaTu As Short
        Dim Acquadm3s As Short
        Dim AcquakPa As Short
        Dim Ariam3s As Short
        Dim Ext_Press As Short
        Dim TotaleW As Short
        Dim SensibW As Short
        Dim AirLeavingT As Short
        Dim LpdBA As Short
        Dim LWdBA As Short
        Dim LpdBA_in As Short
        Dim LWdBA_in As Short
        Dim LpdBA_out As Short
        Dim LWdBA_out As Short
        Dim Listino As Short
        Dim mgm3 As Short
        Dim NoiseRating As Short
        Dim NoiseCriteria As Short
        Dim ThrowDistance As Short
        Dim motorW As Short
        Dim DIMENSION As Short
    End Structure
    Public CCols As CalcGridCols
    Public Col_Wid(0 To 24) As Single
    Public TextAtCol(0 To 24) As String
    Public PDF_ColumnWidth(0 To 24) As Single

    ''' <summary>
    ''' Gives each grid column a consecutive index from 0 in display order, and the order differs
    ''' for the MELREMEX user. A column that is not shown gets -1. LastTxts ends as the last index
    ''' used. For example, another user without the MTL/CRS types gets indices 0 to 19, so LastTxts
    ''' is 19.
    ''' </summary>
    Sub Set_Columns_Order()
        Dim I As Integer = 0
        If IsUser("MELREMEX") Then
            ' Selection takes index 0 in both branches, so every other shown column has an index
            ' of at least 1; the > 0 tests in Set_Columns_HEADING rely on this to skip the -1
            ' columns.
            CCols.Selection = I : I = I + 1
            CCols.num = I : I = I + 1
            CCols.Modello = I : I = I + 1
            CCols.Speed = I : I = I + 1
            CCols.Marg = I : I = I + 1
            CCols.TotaleW = I : I = I + 1
            CCols.SensibW = I : I = I + 1
            CCols.LpdBA = I : I = I + 1
            CCols.LWdBA = I : I = I + 1
            ' The four inlet/outlet sound columns share one condition, so either all four get
            ' indices or all four are -1.
            If IS_MTL() Or IS_MTL_ECM() Or IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then
                CCols.LpdBA_out = I : I = I + 1
                CCols.LWdBA_out = I : I = I + 1
                CCols.LpdBA_in = I : I = I + 1
                CCols.LWdBA_in = I : I = I + 1
            Else
                CCols.LpdBA_out = -1
                CCols.LWdBA_out = -1
                CCols.LpdBA_in = -1
                CCols.LWdBA_in = -1
            End If
            CCols.NoiseRating = I : I = I + 1
            CCols.NoiseCriteria = I : I = I + 1
            CCols.Acquadm3s = I : I = I + 1
            CCols.AcquakPa = I : I = I + 1
            CCols.AcquaTu = I : I = I + 1
            CCols.Ariam3s = I : I = I + 1
            ' External pressure is shown only for this user with a CRC unit whose current input,
            ' inp(ActualPos), has ExtPressIdx above 0; the other branch always hides it.
            If IS_CRC() AndAlso inp(ActualPos).ExtPressIdx > 0 Then
                CCols.Ext_Press = I : I = I + 1
            Else
                CCols.Ext_Press = -1
            End If
            CCols.AirLeavingT = I : I = I + 1
            CCols.ThrowDistance = I : I = I + 1
            CCols.motorW = I : I = I + 1
            CCols.Listino = I : I = I + 1
            CCols.mgm3 = I : I = I + 1

        Else
            CCols.Selection = I : I = I + 1
            CCols.num = I : I = I + 1
            CCols.Modello = I : I = I + 1
            CCols.Speed = I : I = I + 1
            CCols.Marg = I : I = I + 1
            CCols.AcquaTu = I : I = I + 1
            CCols.Acquadm3s = I : I = I + 1
            CCols.AcquakPa = I : I = I + 1
            CCols.Ariam3s = I : I = I + 1
            CCols.Ext_Press = -1
            CCols.TotaleW = I : I = I + 1
            CCols.SensibW = I : I = I + 1
            CCols.AirLeavingT = I : I = I + 1
            CCols.LpdBA = I : I = I + 1
            CCols.LWdBA = I : I = I + 1
            If IS_MTL() Or IS_MTL_ECM() Or IS_CRSO() Or IS_CRS_ECM() Or IS_CRSL() Or IS_CRSL_ECM() Then
                CCols.LpdBA_out = I : I = I + 1
                CCols.LWdBA_out = I : I = I + 1
                CCols.LpdBA_in = I : I = I + 1
                CCols.LWdBA_in = I : I = I + 1
            Else
                CCols.LpdBA_out = -1
                CCols.LWdBA_out = -1
                CCols.LpdBA_in = -1
                CCols.LWdBA_in = -1
            End If
            CCols.Listino = I : I = I + 1
            CCols.mgm3 = I : I = I + 1
            CCols.NoiseRating = I : I = I + 1
            CCols.NoiseCriteria = I : I = I + 1
            CCols.ThrowDistance = I : I = I + 1
            CCols.motorW = I : I = I + 1
        End If
        ' DIMENSION is counted after every other column; COLUMN_WIDS shows it for CARRIER only.
        CCols.DIMENSION = I : I = I + 1
        LastTxts = I - 1
    End Sub
    Sub Set_Columns_HEADING()
        Dim Txt As String
        FrameParm(45)
        ' Each heading below takes the result of one FramLin call, made in the order of these
        ' lines after FrameParm(45); moving or removing a call changes which result every later
        ' column receives.
        Txts(CCols.Modello, 0) = FramLin()
        Txts(CCols.Marg, 0) = FramLin()

        Txts(CCols.AcquaTu, 0) = FramLin()
        Txts(CCols.Acquadm3s, 0) = FramLin()
        ' Either flag replaces the water flow heading with fixed text.
        If IsDLL_TEST Then Txts(CCols.Acquadm3s, 0) = "Water l/h"
        If Qw_lh Then Txts(CCols.Acquadm3s, 0) = "Water l/h"
        Txts(CCols.AcquakPa, 0) = FramLin()
        Txts(CCols.Ariam3s, 0) = FramLin()
        ' Skipped when the column is hidden (-1).
        If CCols.Ext_Press > 0 Then Txts(CCols.Ext_Press, 0) = "Ext. Press. Pa"

        Txts(CCols.TotaleW, 0) = FramLin()
        Txts(CCols.SensibW, 0) = FramLin()
        Txts(CCols.AirLeavingT, 0) = FramLin()
        Txts(CCols.LpdBA, 0) = FramLin()
        ' The FramLin call still runs and keeps its place in the call sequence, but the next line
        ' leaves this heading empty.
        Txts(CCols.mgm3, 0) = FramLin() & Str(inp(ActualPos).IAQ.CssReq)
        Txts(CCols.mgm3, 0) = ""

        Txt = FramLin()
        If IsUser("GARREREL MILAZO") Then
            ' For this user the price heading also shows a currency: CURRENCY_CODE 0 adds EUR, and
            ' any other value adds CHF.
            If CURRENCY_CODE = 0 Then
                Txt = Txt & " EUR"
            Else
                Txt = Txt & " CHF"
            End If
        End If

        Txts(CCols.Listino, 0) = Txt

        Txts(CCols.DIMENSION, 0) = "Dimensions LxIxH"

        Txt = FramLin()
        ' For MELREMEX CRC units, the speed heading shows which speed set is in use.
        If IsUser("MELREMEX") Then
            If IS_CRC() Then
                If Is_Melremex_Special_Speed() Then
                    Txt = Txt & " (Upper)"
                Else
                    Txt = Txt & " (Standard)"
                End If
            End If
        End If

        Txts(CCols.Speed, 0) = Txt

        Txts(CCols.LWdBA, 0) = FramLin()
        Txts(CCols.motorW, 0) = "Mot. Watt"


        Txts(CCols.NoiseRating, 0) = "NR"
        Txts(CCols.NoiseCriteria, 0) = "NC"
        Txts(CCols.ThrowDistance, 0) = "Th"


        ' Testing one of the four sound columns covers all four, because Set_Columns_Order assigns
        ' or hides them together.
        If CCols.LWdBA_in > 0 Then
            Txts(CCols.LWdBA_in, 0) = "Lwir"
            Txts(CCols.LWdBA_out, 0) = "Lwod"
            Txts(CCols.LpdBA_in, 0) = "Lpir"
            Txts(CCols.LpdBA_out, 0) = "Lpod"
        End If

        ' The (E) suffix is added after all other heading text is set, so it always comes last, as
        ' in "Mot. Watt (E)".
        Txts(CCols.AcquakPa, 0) = Txts(CCols.AcquakPa, 0) & " (E)"
        Txts(CCols.TotaleW, 0) = Txts(CCols.TotaleW, 0) & " (E)"
        Txts(CCols.SensibW, 0) = Txts(CCols.SensibW, 0) & " (E)"
        Txts(CCols.LWdBA, 0) = Txts(CCols.LWdBA, 0) & " (E)"
        Txts(CCols.motorW, 0) = Txts(CCols.motorW, 0) & " (E)"
    End Sub
    ''' <summary>
    ''' Declared with an upper bound of -1, so it starts as an array with no elements.
    ''' </summary>
    Public PDF2_ColumnWidth(-1) As Double
    Public Tex0tAtCol(0 To 24) As String

End Module
