Option Compare Text

Module PrintUsing
    Private V As Object
    Private n, k, i, j, Posz, fin, inz, Lun As Int16
    Private f, a, b, msk As String

    Public Function USING_(ByVal FormString As String, Optional ByVal V1 As Object = Nothing,
                           Optional ByVal v2 As Object = Nothing,
                           Optional ByVal v3 As Object = Nothing,
                           Optional ByVal v4 As Object = Nothing,
                           Optional ByVal v5 As Object = Nothing,
                           Optional ByVal v6 As Object = Nothing,
                           Optional ByVal v7 As Object = Nothing,
                           Optional ByVal V8 As Object = Nothing,
                           Optional ByVal V9 As Object = Nothing,
                           Optional ByVal v10 As Object = Nothing,
                           Optional ByVal V11 As Object = Nothing,
                           Optional ByVal V12 As Object = Nothing,
                           Optional ByVal V13 As Object = Nothing,
                           Optional ByVal V14 As Object = Nothing,
                           Optional ByVal V15 As Object = Nothing,
                           Optional ByVal V16 As Object = Nothing,
                           Optional ByVal V17 As Object = Nothing,
                           Optional ByVal V18 As Object = Nothing,
                           Optional ByVal v19 As Object = Nothing) As String

        'Determine number of variables to process (1 to 19), define in variable n
        n = 19
        ' The checks run from v19 down, so n ends one below the first omitted argument from v2 on,
        ' and values after a gap are ignored: V1, v2 and v4 given gives n = 2.
        If IsNothing(v19) Then n = 18
        If IsNothing(V18) Then n = 17
        If IsNothing(V17) Then n = 16
        If IsNothing(V16) Then n = 15
        If IsNothing(V15) Then n = 14
        If IsNothing(V14) Then n = 13
        If IsNothing(V13) Then n = 12
        If IsNothing(V12) Then n = 11
        If IsNothing(V11) Then n = 10
        If IsNothing(v10) Then n = 9
        If IsNothing(V9) Then n = 8
        If IsNothing(V8) Then n = 7
        If IsNothing(v7) Then n = 6
        If IsNothing(v6) Then n = 5
        If IsNothing(v5) Then n = 4
        If IsNothing(v4) Then n = 3
        If IsNothing(v3) Then n = 2
        If IsNothing(v2) Then n = 1
        f = FormString                              'String to modify
        msk = FormString                            'Same line with inserted text blanked, used for searches
        ' Strings fill the leftmost text field and other values the leftmost numeric field, so
        ' each kind keeps its own order. Filling overwrites the field's markers, which lets the
        ' next search find the following field.
        For i = 1 To n                              'To process all variables by sorting of type numeric or string
            If i = 1 Then V = V1
            If i = 2 Then V = v2
            If i = 3 Then V = v3
            If i = 4 Then V = v4
            If i = 5 Then V = v5
            If i = 6 Then V = v6
            If i = 7 Then V = v7
            If i = 8 Then V = V8
            If i = 9 Then V = V9
            If i = 10 Then V = v10
            If i = 11 Then V = V11
            If i = 12 Then V = V12
            If i = 13 Then V = V13
            If i = 14 Then V = V14
            If i = 15 Then V = V15
            If i = 16 Then V = V16
            If i = 17 Then V = V17
            If i = 18 Then V = V18
            If i = 19 Then V = v19

            'If information type its a string 
            If VarType(V) = VariantType.String Then

                inz = InStr(msk, "\")               'Find duplicator
                fin = InStr(msk, "!")               'Find end constant field
                If inz < 1 And fin < 1 Then Continue For    'Can't find, continue
                'Let's see what comes before
                If fin > 0 And fin < inz Then       'First Find end
                    inz = fin
                ElseIf inz = 0 Then                 'There is no duplicator
                    inz = fin
                Else
                    fin = InStr(inz + 1, msk, "\")  'Find end field
                    If fin < 1 Then fin = inz
                End If
                ' With "\" at 3 and the closing "\" at 7, Lun is 5, markers included.
                Lun = (fin - inz) + 1               'Calculate length of field to modify
                ' "\*" is free-length: the field becomes the trimmed text, so the line length
                ' changes.
                If Mid(msk, inz, 2) = "\*" Then f = Left(f, inz - 1) & RTrim(V) & Mid(f, fin + 1) : msk = Left(msk, inz - 1) & Space(Len(RTrim(V))) & Mid(msk, fin + 1) : Continue For
                a = Space(Lun)
                ' Pads with spaces or cuts to exactly Lun characters, keeping the line length.
                a = LSet(V, Len(a))                 'Left justify
                Mid(f, inz) = a                     'Overwrite text
                Mid(msk, inz) = Space(Lun)

                'If information type its numeric 
            Else
                'Data of non-string type
                inz = InStr(msk, "#")               'Find initial field for replacement
                If inz < 1 Then Continue For        'Can't find, continue
                If inz > 1 Then
                    Posz = inz - 1
                    If Mid(msk, Posz, 1) = "+" Then inz = Posz     'Take in account the + and - sign
                End If
                fin = inz                           'If assigned the final point to the Initial
                'Look for last character 
                For Posz = inz + 1 To Len(msk)
                    a = Mid(msk, Posz, 1)
                    If Not (a = "#" Or a = "." Or a = "0" Or a = ",") Then Exit For
                    fin = Posz
                Next

                'IF THERE IS A DECIMAL NUMBER , ..._+<.##> 
                If Mid(msk, fin, 1) = "," Then fin = fin - 1
                Lun = (fin - inz) + 1
                b = Mid(f, inz, Lun)

                'Find decimal point (dot), if any
                k = InStr(b, ".")
                ' Placeholders from the digit before the point onward become "0", so "##.##" turns
                ' into "#0.00" and 0.5 prints as "0.50".
                If k > 1 Then
                    For j = k - 1 To Lun
                        If Mid(b, j, 1) = "#" Then Mid(b, j) = "0"
                    Next
                End If
                Posz = InStr(b, "+")
                ' A positive value prints the literal "+"; for a negative one it becomes a digit
                ' slot, so only the minus sign from Format shows.
                If Posz > 0 Then If V < 0 Then Mid(b, Posz) = "#"
                a = Space(Lun)
                ' Right-justified; a result longer than Lun keeps its leftmost Lun characters.
                a = RSet(Format(V, b), Len(a))
                Mid(f, inz) = a                     'Overwrite text
                Mid(msk, inz) = Space(Lun)

            End If


        Next i
        'Clear the underscore in the string
        Do
            i = InStr(msk, "_")
            If i > 0 Then f = Left(f, i - 1) & Mid(f, i + 1) : msk = Left(msk, i - 1) & Mid(msk, i + 1) Else Exit Do
        Loop
        Return f
    End Function


End Module
