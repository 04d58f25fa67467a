''' <summary>
''' THE EMBEDDED ACCESSORY WORKBOOK ellelia.xlsx (A_NEW_ACC.vb). EACH SHEET: A1 = LAST TABLE ROW,
''' B1 = FIRST TABLE ROW, ROW 2 HEADINGS. COLUMNS: A CODE, B PART CODE, C PRICE, D MOTOR (S = AC ONLY,
''' E = EC ONLY, COMMENT = HEADING ROW), E/F SIZE RANGE (NOMINAL SIZES 1, 2, 4, 7; 0 = ALL), G NUMBER,
''' H VERSION, J PIPES (2p/4p), K..T DESCRIPTIONS EN IT GE FR ES PO PL SE CZ RU.
''' </summary>
Module Ellelia
    Function Build() As List(Of Sheet)
        ' CODE, PART, PRICE, MOTOR, SIZE1, SIZE2, PIPES, ENGLISH, ITALIAN, PRICED IN LISTGEN21.
        ' OPENXML_FILLDATA_NEW TAKES ROWS 4, 5, 6, 8 AND ONE OF 10/11 FOR A CRSL ECM SIZE 10; IT
        ' LEAVES OUT 9 (AC MOTOR), 12 (NO PRICE), 13 (SIZE), 14 (NO PART CODE).
        Dim rows()() As Object = {
            ({"", "", 0, "COMMENT", 0, 0, "", "PLENUMS", "PLENUM", False}),
            ({"PMI1", "E-PMI1", 95, "", 1, 2, "", "Inlet plenum with circular spigots, sizes 10-20", "Plenum di aspirazione con bocchelli circolari, grandezze 10-20", True}),
            ({"PMI2", "E-PMI2", 140, "", 4, 7, "", "Inlet plenum with circular spigots, sizes 40-70", "Plenum di aspirazione con bocchelli circolari, grandezze 40-70", True}),
            ({"PMO", "E-PMO", 120, "", 0, 0, "", "Outlet plenum with circular spigots", "Plenum di mandata con bocchelli circolari", True}),
            ({"", "", 0, "COMMENT", 0, 0, "", "CONTROLS AND VALVES", "COMANDI E VALVOLE", False}),
            ({"TEC", "E-TEC", 135, "E", 0, 0, "", "Room control for EC motor, 0-10 V", "Comando ambiente per motore EC, 0-10 V", True}),
            ({"SW3", "E-SW3", 48, "S", 0, 0, "", "3-speed switch for AC motor", "Commutatore 3 velocità per motore AC", True}),
            ({"VK2", "E-VK2", 75, "", 0, 0, "2p", "2-way valve kit, 2-pipe", "Kit valvola 2 vie, 2 tubi", True}),
            ({"VK4", "E-VK4", 130, "", 0, 0, "4p", "Two 2-way valve kits, 4-pipe", "Due kit valvola 2 vie, 4 tubi", True}),
            ({"CPD", "E-CPD", 160, "", 0, 0, "", "Condensate pump", "Pompa di scarico condensa", False}),
            ({"FG4", "E-FG4", 35, "", 1, 2, "", "G4 filter, sizes 10-20", "Filtro G4, grandezze 10-20", True}),
            ({"DMP", "-", 60, "", 0, 0, "", "Motorised air damper", "Serranda motorizzata", False})}
        Dim acc As New Sheet("ACC CRSL CRSL-ECM")
        Head(acc, 3 + rows.Length - 1)
        For i = 0 To rows.Length - 1
            Dim v = rows(i), r = 3 + i
            acc.PutAbs(r, 0, v(0)) : acc.PutAbs(r, 1, v(1)) : acc.PutAbs(r, 3, v(3))
            If CStr(v(3)) <> "COMMENT" Then
                acc.PutAbs(r, 2, v(2)) : acc.PutAbs(r, 4, v(4)) : acc.PutAbs(r, 5, v(5))
                acc.PutAbs(r, 6, i + 1) : acc.PutAbs(r, 7, "ALL-") : acc.PutAbs(r, 9, v(6))
            End If
            acc.PutAbs(r, 10, v(7)) : acc.PutAbs(r, 11, v(8))
            For c = 12 To 19    ' GE .. RU: NOT TRANSLATED, SO THEY READ THE ENGLISH
                acc.PutAbs(r, c, v(7))
            Next
            If CBool(v(9)) Then Sab.ListGen(CStr(v(1))) = CInt(v(2))
        Next
        Dim l As New List(Of Sheet) From {acc}
        ' THE OTHER SHEETS A_NEW_ACC NAMES: ONE HEADING ROW EACH (MOTOR COLUMN D, OR I ON THE -ARB SHEET).
        For Each n In {"ACC MTL-ECM", "ACC CFF", "ACC SKJ", "ACC_SKJ_ARB", "ACC CRSL CRSL-ECM-ARB", "FAIR_SK_ACC"}
            Dim s As New Sheet(n)
            Head(s, 3)
            s.PutAbs(3, If(n.EndsWith("-ARB"), 8, 3), "COMMENT")
            s.PutAbs(3, If(n = "FAIR_SK_ACC", 3, 10), "NO ACCESSORIES")
            l.Add(s)
        Next
        Return l
    End Function

    Sub Head(s As Sheet, lastRow As Integer)
        s.PutAbs(1, 0, lastRow) : s.PutAbs(1, 1, 3)
        Dim h() As String = {"CODE", "PART CODE", "PRICE", "MOTOR", "SIZE1", "SIZE2", "NUMBER", "VERSION", "", "PIPES",
            "EN", "IT", "GE", "FR", "ES", "PO", "PL", "SE", "CZ", "RU"}
        For c = 0 To h.Length - 1
            s.PutAbs(2, c, h(c))
        Next
    End Sub
End Module
