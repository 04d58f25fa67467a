' Maps a short index to a concentration value with two linear formulas that split after index 9.
Imports System
Imports System.Math
Imports System.Windows.Forms.DataVisualization.Charting
Imports SpreadsheetLight
Imports SpreadsheetLight.Drawing

Partial Module vbvar

    Private GlycolConcIdx As Short
    ''' <summary>
    ''' The parameter shadows the module-level GlycolConcIdx field, so the field is neither read nor
    ''' changed here.
    ''' </summary>
    Private Function GlycolConc_from_Index(ByVal GlycolConcIdx As Short) As Single
        ' Indices 0 to 9 give 5 to 50 (9 gives 50), while 10 gives 10 and 11 gives 15.
        If GlycolConcIdx > 9 Then
            GlycolConc_from_Index = (GlycolConcIdx * 5 - 40)
        Else
            GlycolConc_from_Index = (GlycolConcIdx * 5 + 5)
        End If
    End Function


End Module
