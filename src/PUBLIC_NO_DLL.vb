''' <summary>
''' SETTINGS OF THE WINDOWS PROGRAM ONLY (NOT OF THE CALCULATION): THE GRADIENT COLOURS OF THE
''' SCREENS (UTILS_NO_DLL; MAINPROG GIVES SOME BRANDS THEIR OWN) AND THE LAST INPUT SCREEN SHOWN.
''' </summary>
Module PUBLIC_NO_DLL
    Public top_c1 As Color = Color.FromArgb(0, 70, 140)
    Public top_c2 As Color = Color.FromArgb(60, 140, 210)
    Public back_c1 As Color = Color.FromArgb(225, 235, 245)
    Public back_c2 As Color = Color.FromArgb(190, 210, 235)
    Public SelectedOpt As Integer
End Module
