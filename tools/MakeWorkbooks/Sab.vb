''' <summary>
''' THE EMBEDDED WORKBOOK SAB.xlsx, SHEET BY SHEET IN THE ORDER OF READ_WORKBOOK'S LIST
''' (Wtabelle2.vb:247). ROW INDEXES BELOW ARE THE LOADERS' TABLE INDEXES: ROW K OF A TABLE THAT
''' A LOADER (WTAB_*2.vb, Wtabelle2.vb) READS IS SHEET ROW BASEROW + K. BRAND GARREREL: GENERALE
''' COLUMN 3, TEXTS COLUMNS 1 (ENGLISH) AND 2 (ITALIAN), 3 TO 10 THE ENGLISH AGAIN. REAL DATA FOR
''' CRC (FAN TYPE 1) AND CRSL ECM (FAN TYPE 24) ONLY.
''' </summary>
Module Sab
    ' SERIES NAMES BY FAN TYPE 1..25
    ReadOnly SerNam() As String = {"", "CRC", "CRT", "CRR", "CRS", "SK", "CCN", "CVP", "CRT ECM", "CRS ECM",
        "CRC ECM", "CCN ECM", "MTL", "SK ECM", "CVP ECM", "ATLAS", "ATLAS ECM", "EXPORT", "EXPORT ECM",
        "CFR", "CFF ECM", "CRR ECM", "SKJ ECM", "CRSL", "CRSL ECM", "MTL ECM"}
    ' COIL TYPES 1..5: NAME SUFFIX AND PRICE ADDER
    ReadOnly CoilSfx() As String = {"", "2T", "2T-4R", "4T", "4T-2R", "4T-4R"}
    ReadOnly CoilAdd() As Integer = {0, 0, 40, 75, 105, 115}
    ' EXECUTIONS 1..6 (WTAB_LISTINO2 STDCODE) AND THEIR PRICE ADDER
    ReadOnly ExecCod() As String = {"", "MV", "MO", "IV", "IO", "MVB", "MVBG"}
    ReadOnly ExecAdd() As Integer = {0, 0, 10, -60, -60, 45, 70}
    ' CRC SPEEDS 1 (HIGH) .. 6: SHARE OF THE MAXIMUM AIR FLOW
    ReadOnly SpRatio() As Double = {0, 1, 0.88, 0.76, 0.64, 0.52, 0.4}
    ' CRSL ECM SIZES (NOMINAL 1, 2, 4, 7 = ModelSizes_CRSL_ECM) AND THE VOLT STEPS OF CRSL_ECM_VOLT
    ReadOnly EcmNom() As Integer = {0, 1, 2, 4, 7}
    ReadOnly Volt() As Double = {0, 1, 1.5, 2, 2.5, 3, 3.5, 4, 4.5, 5, 5.5, 6, 6.5, 7, 7.5, 8, 8.5, 9, 9.5, 10}

    Public ListGen As New SortedDictionary(Of String, Integer)   ' PART CODE -> PRICE (LISTGEN21)

    Function R0(x As Double) As Double
        Return Math.Round(x)
    End Function

    ' ---------- CRC (FAN TYPE 1), SIZES 1..9 ----------
    Function CrcLen(s As Integer) As Integer
        Return 330 + 120 * (s - 1)
    End Function
    Function CrcAir(s As Integer, sp As Integer) As Double     ' NOMINAL M3/H
        Return 10 * R0(CrcLen(s) * 0.1368 * SpRatio(sp))
    End Function
    Function CrcLw(s As Integer, sp As Integer) As Double      ' SOUND POWER DB(A)
        Return R0(49 + 2 * s + 50 * Math.Log10(SpRatio(sp)))
    End Function
    Function CrcCirc(s As Integer, rows As Integer) As Integer
        Dim t = If(s <= 3, 0, If(s <= 6, 1, 2))
        Select Case rows
            Case 1 : Return If(s <= 5, 2, 4)
            Case 2 : Return If(s <= 5, 2, 4)
            Case 3 : Return {2, 3, 4}(t)
            Case Else : Return {2, 4, 4}(t)
        End Select
    End Function

    ' ---------- CRSL ECM (FAN TYPE 24), SIZES 1..4 ----------
    ReadOnly EcmQ0() As Double = {0, 600, 900, 1400, 2100}     ' M3/H AT 0 PA, 10 V
    ReadOnly EcmPa() As Double = {0, 90, 100, 110, 120}        ' PA AT NO FLOW, 10 V
    ReadOnly EcmW() As Double = {0, 60, 95, 150, 230}          ' W AT 10 V, FREE DELIVERY
    ReadOnly EcmLw() As Double = {0, 58, 61, 64, 67}           ' DB(A) AT 10 V, 0 PA
    ReadOnly EcmLen() As Integer = {0, 600, 800, 1100, 1500}
    Function Fv(v As Double) As Double                         ' FAN SPEED SHARE AT CONTROL VOLTAGE V
        Return 0.2 + 0.08 * v
    End Function
    Function EcmAirAt(k As Integer, v As Double, p As Double) As Double
        Dim pm = EcmPa(k) * Fv(v) ^ 2
        Return If(p >= pm, 0, R0(EcmQ0(k) * Fv(v) * Math.Sqrt(1 - p / pm)))
    End Function

    ''' <summary>THE 24 SHEETS IN THE ORDER OF READ_WORKBOOK'S LIST; RANGES AS THE LOADERS NEED THEM.</summary>
    Function Build() As List(Of Sheet)
        Dim ecm As New Sheet("CRSL_ECM", 2), ecm2 As New Sheet("CRSL_ECM2"), txt As New Sheet("TEXTS"), idx As New Sheet("TxtIndex")
        CrslEcm(ecm, ecm2)
        Texts(txt, idx)
        Dim l As New List(Of Sheet) From {Accessories(), Blank("CERTIF", "B1", "I", 1), Blank("CRS_ECM", "B1", "F", 180),
            Blank("CRS-ECM-DBA", "A1", "AJ", 68), Blank("CRSL", "B1", "A", 77), Blank("CRSL2", "A1", "AA", 36), ecm, ecm2,
            Blank("CRSO", "B1", "W", 105), Blank("CRSO2", "A1", "AA", 21), DatiTec(), Generale(), Blank("GEOM_DAT", "S1", "A", 1),
            Listino(), Blank("MTO", "B1", "W", 186), Blank("MTO2", "A1", "BB", 37),
            Blank("MTL_ECM", "B1", "A", 40 * 19 + 42), Blank("MTL_ECM2", "A1", "AZ", 89),
            txt, idx, FunNames(), Blank("LISTINO_SAB_FR", "B1", "B", 1, 2), Blank("FAIR_SK", "B1", "A", 2)}
        Dim lg As New Sheet("ListGen21", 2), i = 0
        lg.PutAbs(1, 0, "PART CODE")
        For Each kv In ListGen
            lg.Put(i, 0, kv.Key, kv.Value) : i += 1
        Next
        lg.Range("B1", "B", i)
        l.Add(lg)
        Return l
    End Function

    ''' <summary>A SHEET THAT HOLDS ONLY ITS RANGE CELL (SERIES WITHOUT DATA HERE).</summary>
    Function Blank(n As String, cellRef As String, lastCol As String, nRows As Integer, Optional firstRow As Integer = 1) As Sheet
        Dim s As New Sheet(n, firstRow)
        s.Range(cellRef, lastCol, nRows)
        Return s
    End Function

    Function Generale() As Sheet
        Dim g As New Sheet("Generale")
        Dim cur() As String = {"EUR", "EUR", "EUR", "GBP", "USD", "EUR", "CHF", "EUR"}
        Dim fac() As Double = {1, 1, 1, 0.86, 1.08, 1, 0.95, 1}
        g.Put(0, 1, "CURRENCY", "PRICE FACTOR", "")
        For i = 0 To 7
            g.Put(1 + i, 1, cur(i), fac(i))
        Next
        g.Put(15, 0, "DATABASE VERSION", "2024.1")
        Const M = 20                ' MARKER ROW
        g.Put(M, 0, "/* PERMISSIONS, SERIES AND MODEL NAMES")
        g.Put(M + 1, 0, "ROW", "", "SIZE", "GARREREL")
        For f = 1 To 25
            g.Put(M + 1 + f, 0, "FAMILY " & f, SerNam(f), "", If(f = 1 Or f = 24, "Y", "N"))
            g.Put(M + 27 + f, 0, "SERIES " & f, "", "", SerNam(f))
        Next
        g.Put(M + 27, 0, "LANGUAGES", "", "", "Y")
        ' NAME BLOCKS: (FIRST ROW, GROUPS, FIRST SIZE, LAST SIZE, FAN TYPE). COLUMN 2 HOLDS THE SIZE
        ' THE LOADER CHECKS; ONLY CRC AND CRSL ECM GET NAMES.
        Dim blocks(,) As Integer = {{55, 4, 1, 7, 2}, {84, 3, 0, 6, 5}, {105, 2, 1, 5, 13}, {147, 5, 1, 9, 1},
            {192, 5, 1, 4, 4}, {212, 5, 1, 3, 6}, {227, 4, 1, 7, 8}, {255, 5, 1, 9, 10}, {301, 6, 1, 7, 12},
            {343, 1, 1, 4, 7}, {347, 1, 1, 5, 19}, {352, 1, 1, 4, 21}, {357, 2, 1, 2, 22}, {361, 5, 1, 7, 23},
            {397, 5, 1, 4, 24}, {417, 6, 1, 5, 25}}
        For b = 0 To blocks.GetUpperBound(0)
            Dim r = M + blocks(b, 0)
            For grp = 1 To blocks(b, 1)
                For s = blocks(b, 2) To blocks(b, 3)
                    Dim nam = ""
                    If blocks(b, 4) = 1 Then nam = s * 10 & " " & CoilSfx(grp)
                    If blocks(b, 4) = 24 Then nam = EcmNom(s) * 10 & " " & CoilSfx(grp)
                    g.Put(r, 0, SerNam(blocks(b, 4)), grp, s, nam)
                    r += 1
                Next
            Next
        Next
        g.Range("A1", "X", M + 447)
        Return g
    End Function

    ''' <summary>
    ''' DATITEC: COIL GEOMETRY, AIR FLOWS, SOUND, MOTOR POWER, NR/NC, EXTERNAL-PRESSURE TABLE AND
    ''' STANDARD SPEEDS OF CRC; COIL GEOMETRY OF CRSL ECM; THE SIZE CHECK CELLS OF CVP AND ATLAS.
    ''' </summary>
    Function DatiTec() As Sheet
        Dim d As New Sheet("DatiTec")
        ' COIL INDEX 1..6 OF CRC: ROWS, HEATING ROWS (4-PIPE) AND AIR FLOW SHARE THROUGH THE COIL
        Dim cRows() As Integer = {0, 3, 3, 1, 4, 3, 2}
        Dim cAir() As Double = {0, 1, 0.91, 0.91, 0.93, 0.86, 0.86}
        For s = 1 To 9
            Dim n = "CRC " & s * 10
            For Each c In {1, 4}                                  ' 2-PIPE COILS, ROWS 111.. AND 141..
                Dim r = If(c = 1, 111, 141) + s - 1
                d.Put(r, 0, n)
                d.Put(r, 2, 8, cRows(c), CrcLen(s), CrcCirc(s, cRows(c)), 0, 1, 1.2, 1, 1.2, 2.1, 5)
                For sp = 1 To 6
                    d.Put(r, 14 + sp, R0(CrcAir(s, sp) * cAir(c)))
                    d.Put(r, 20 + sp, CrcAir(s, sp))
                Next
            Next
            For Each c In {2, 5}                                  ' 4-PIPE PAIRS 2/3 AND 5/6, ROWS 126.. AND 156..
                Dim r = If(c = 2, 126, 156) + s - 1
                d.Put(r, 0, n)
                d.Put(r, 2, cRows(c), CrcLen(s), CrcCirc(s, cRows(c)), 0, 1, 1.2, 2.1, 8,
                      cRows(c + 1), CrcLen(s), CrcCirc(s, cRows(c + 1)), 0, 1, 0.8, 2.1, 8)
                d.Put(r, 19, 5)
                For sp = 1 To 6
                    d.Put(r, 21 + sp, R0(CrcAir(s, sp) * cAir(c)))
                    d.Put(r, 27 + sp, CrcAir(s, sp))
                Next
            Next
            For c = 1 To 2                                        ' SOUND POWER AND MOTOR W, 2-PIPE THEN 4-PIPE
                Dim r = 168 + (c - 1) * 9 + s - 1
                d.Put(r, 0, n)
                For sp = 1 To 6
                    d.Put(r, 8 - sp, CrcLw(s, sp) + c - 1)
                    d.Put(r, 14 - sp, R0((30 + 16 * s) * (0.45 + 0.55 * SpRatio(sp))))
                Next
            Next
            For sp = 1 To 6                                       ' NC THEN NR
                d.Put(188 + 2 * (s - 1), 8 - sp, CrcLw(s, sp) - 14)
                d.Put(189 + 2 * (s - 1), 8 - sp, CrcLw(s, sp) - 12)
            Next
            d.Put(188 + 2 * (s - 1), 0, n & " NC") : d.Put(189 + 2 * (s - 1), 0, n & " NR")
            For sp = 1 To 6                                       ' AIR FLOW AT 0, 10 .. 50 PA
                Dim r = 211 + 9 * (s - 1) + sp - 1
                Dim pm = (50 + 6 * s) * SpRatio(sp) ^ 2
                d.Put(r, 0, n & " speed " & sp)
                For i = 0 To 5
                    d.Put(r, 2 + i, If(10 * i >= pm, 0, R0(CrcAir(s, sp) * Math.Sqrt(1 - 10 * i / pm))))
                Next
            Next
            d.Put(291 + s, 0, n, "", s, 5, 3, 1)                 ' SIZE CHECK, STANDARD SPEEDS LOW/MED/HIGH
        Next
        For i = 1 To 4
            d.Put(886 + i, 2, i)                                  ' CVP STANDARD-SPEED SIZE CHECK
        Next
        For i = 0 To 29
            d.Put(901 + i, 13, i Mod 10 + 1)                      ' ATLAS SIZE CHECK
            If i < 18 Then d.Put(967 + i, 13, i Mod 6 + 1)       ' ATLAS ECM SIZE CHECK
        Next
        ' CRSL ECM: TUBES 10, 3-ROW MAIN COIL, 4-ROW ALTERNATIVE, HEATING 1 OR 2 ROWS; GEOMETRY 8
        Dim eCirc() As Integer = {0, 2, 3, 4, 5}
        Dim hCirc() As Integer = {0, 2, 2, 3, 3}, h2Circ() As Integer = {0, 2, 4, 4, 5}
        For k = 1 To 4
            Dim n = "CRSL ECM " & EcmNom(k) * 10
            d.Put(1432 + k, 0, n) : d.Put(1437 + k, 0, n) : d.Put(1445 + k, 0, n) : d.Put(1450 + k, 0, n)
            d.Put(1432 + k, 2, 10, 3, EcmLen(k), eCirc(k), 0, 1, 1.5, 1, 1.5, 1.8, 8, "", 1.8)
            d.Put(1437 + k, 2, 10, 4, EcmLen(k), eCirc(k) + 1, 0, 1, 1.5, 1, 1.5, 1.8, 8, "", 1.8)
            d.Put(1445 + k, 2, 3, EcmLen(k), eCirc(k), 0, 1, 1.5, 1.8, 10, 1, EcmLen(k), hCirc(k), 0, 1, 1, 1.8, 10, "", 8)
            d.Put(1450 + k, 2, 3, EcmLen(k), eCirc(k), 0, 1, 1.5, 1.8, 10, 2, EcmLen(k), h2Circ(k), 0, 1, 1, 1.8, 10, "", 8)
        Next
        d.Range("B1", "AJ", 1511)
        Return d
    End Function

    ''' <summary>
    ''' LISTINO: ONE ROW PER EXECUTION, SIZE AND COIL TYPE IN WTAB_LISTINO2'S ORDER. COLUMNS: 0 MODEL,
    ''' 1 LIST PRICE, 5 PART CODE, 6 MODEL_GARREREL, 15 DIMENSIONS. EVERY PART CODE GOES TO LISTGEN21
    ''' WITH THE SAME PRICE.
    ''' </summary>
    Function Listino() As Sheet
        Dim t As New Sheet("LISTINO")
        t.Put(0, 0, "MODEL", "", "PRICE FAIR", "PRICE 2", "PRICE 3", "PART CODE", "MODEL GARREREL")
        t.Put(1, 0, "", "LIST PRICE")
        t.Put(1, 15, "DIMENSIONS LxHxD")
        Dim r = 2
        For Each e In {1, 2, 3, 5}                 ' CRC: EXECUTION 4 IS COPIED FROM 3 BY THE LOADER
            For Each grp In New Integer()() {({1, 2}), ({3, 4, 5})}
                For s = 1 To 9
                    For Each c In grp
                        Dim m = "CRC " & s * 10 & " " & ExecCod(e) & " " & CoilSfx(c)
                        Dim p = 380 + 70 * (s - 1) + CoilAdd(c) + ExecAdd(e)
                        Dim L = CrcLen(s) + If(e = 3, 230, 370)
                        Dim dimS = If(e = 2, L & "x220x560", If(e = 3, L & "x530x200", L & "x560x220"))
                        PriceRow(t, r, m, p, "CRC" & s * 10 & ExecCod(e) & c, dimS)
                        r += 1
                    Next
                Next
            Next
        Next
        r = 771                                     ' CRSL ECM: EXECUTION 4 ONLY
        For Each grp In New Integer()() {({1, 2}), ({3, 5, 4})}
            For k = 1 To 4
                For Each c In grp
                    PriceRow(t, r, "CRSL ECM " & EcmNom(k) * 10 & " " & CoilSfx(c), 820 + 160 * (k - 1) + CoilAdd(c) * 13 \ 10,
                             "CRSLE" & EcmNom(k) * 10 & "-" & c, EcmLen(k) + 260 & "x270x" & 560 + 40 * k)
                    r += 1
                Next
            Next
        Next
        t.Range("B1", "P", 883)
        Return t
    End Function

    Sub PriceRow(t As Sheet, r As Integer, model As String, price As Integer, code As String, dimS As String)
        t.Put(r, 0, model, price)
        t.Put(r, 5, code, model)
        t.Put(r, 15, dimS)
        ListGen(code) = price
    End Sub

    ''' <summary>
    ''' ACCESSORYES (RANGE CELL C1; ROWS FROM INDEX 2). COLUMNS: 0 INTERNAL CODE, 1 SERIES, 2 CODE,
    ''' 4 PART CODE, 5 VERSIONS, 9/12 SIZES 2-PIPE/4-PIPE (CRC), 13/14 SIZE RANGE, 25 FLAGS, 26 PRICE,
    ''' 33 PARTNER FLAG, 35 ORDER, 36 ENGLISH, 37 ITALIAN, 38-42 59 60 51 THE OTHER LANGUAGES. THE LAST
    ''' FIELD OF EACH LINE BELOW SAYS WHETHER LISTGEN21 PRICES THE PART. ROWS 10-16 ARE CAUGHT BY A RULE
    ''' OF ACCESSORIESFILLDATA.
    ''' </summary>
    Function Accessories() As Sheet
        Dim a As New Sheet("ACCESSORYES")
        Dim all = "1 2 3 4 5 6 7 8 9"
        Dim rows()() As Object = {
            ({"CRC CRCECM", "VK2", "A-VK2", "-", all, "", 0, 0, "S", 68, "", "2-way valve kit with thermoelectric actuator, 2-pipe", "Kit valvola 2 vie con attuatore termoelettrico, 2 tubi", True}),
            ({"CRC CRCECM", "VK3", "A-VK3", "-", all, "", 0, 0, "S", 74, "", "3-way valve kit with thermoelectric actuator, 2-pipe", "Kit valvola 3 vie con attuatore termoelettrico, 2 tubi", True}),
            ({"CRC CRCECM", "VK4", "A-VK4", "-", "", all, 0, 0, "S", 139, "", "Two 3-way valve kits, 4-pipe", "Due kit valvola 3 vie, 4 tubi", True}),
            ({"CRC CRCECM", "TW3", "A-TW3", "-", "", "", 0, 0, "S", 45, "", "Wall thermostat with 3-speed switch", "Termostato a parete con commutatore 3 velocità", True}),
            ({"CRC", "RP", "A-RP", "MV-MO-MVB-MVBG-", "", "", 0, 0, "S", 38, "", "Rear panel for cabinet units", "Pannello posteriore per unità con mobile", True}),
            ({"CRC", "ZB", "A-ZB", "MV-MVB-", "", "", 0, 0, "S", 42, "", "Pair of feet with front grille", "Coppia di piedini con griglia frontale", True}),
            ({"CRC", "GF1", "A-GF1", "-", "", "", 1, 5, "S", 22, "", "Spare filter, sizes 10 to 50", "Filtro di ricambio, grandezze da 10 a 50", True}),
            ({"CRC", "GF2", "A-GF2", "-", "", "", 6, 9, "S", 29, "", "Spare filter, sizes 60 to 90", "Filtro di ricambio, grandezze da 60 a 90", True}),
            ({"CRC", "PA", "A-PA", "IV-IO-", "", "", 0, 0, "S", 96, "", "Intake plenum with spigots, concealed units", "Plenum di aspirazione con bocchelli, unità da incasso", True}),
            ({"CRC", "EH1", "A-EH1", "-", "", "", 0, 0, "F", 110, "", "Electric heater 1 kW", "Resistenza elettrica 1 kW", True}),
            ({"CRC", "CP", "A-CP", "-", "", "", 0, 0, "S", 160, "", "Condensate pump", "Pompa di scarico condensa", False}),
            ({"CRT", "SB", "A-SB", "-", "", "", 0, 0, "S", 31, "", "Wall mounting brackets", "Staffe per montaggio a parete", True}),
            ({"CRC", "GH", "A-GH", "-", "", "", 0, 0, "S", 27, "T", "G3 filter", "Filtro G3", True}),
            ({"CRC", "DP", "-", "-", "", "", 0, 0, "S", 18, "", "Auxiliary drain pan", "Bacinella ausiliaria", False}),
            ({"CRC", "AD", "A-AD", "-", "", "", 0, 0, "", 55, "", "Air diffuser", "Diffusore d'aria", True}),
            ({"CRC", "MVK", "A-MVK", "MVB-", "", "", 0, 0, "S", 64, "", "Base with grille for MVB units", "Zoccolo con griglia per unità MVB", True}),
            ({"CRSLECM", "PMI", "A-PMI", "-", "", "", 0, 0, "S", 95, "", "Inlet plenum with circular spigots", "Plenum di aspirazione con bocchelli circolari", True}),
            ({"CRSLECM", "TEC", "A-TEC", "-", "", "", 0, 0, "S", 135, "", "Room control for EC motor, 0-10 V", "Comando ambiente per motore EC, 0-10 V", True})}
        a.Put(0, 0, "INTERNAL CODE", "SERIES")
        a.Put(1, 0, "", "", "CODE", "", "PART", "VERSIONS")
        a.Put(1, 9, "SIZES 2T", "", "", "SIZES 4T", "SIZE1", "SIZE2")
        a.Put(1, 25, "FLAGS", "PRICE") : a.Put(1, 35, "ORDER", "ENGLISH", "ITALIAN")
        For i = 0 To rows.Length - 1
            Dim v = rows(i), r = i + 2
            a.Put(r, 0, r + 1, v(0), v(1), "", v(2), v(3))     ' INTERNAL CODE = INDEX + 1, SO SLOT = INDEX - 1
            a.Put(r, 9, v(4), "", "", v(5), v(6), v(7))
            a.Put(r, 25, v(8), v(9))
            a.Put(r, 33, v(10), "", 10 * (i + 1), v(11), v(12))
            For Each c In {38, 39, 40, 41, 42, 59, 60, 51}     ' LANGUAGES 3 .. 10: NOT TRANSLATED, SO THEY READ THE ENGLISH
                a.Put(r, c, v(11))
            Next
            If CBool(v(13)) Then ListGen(CStr(v(2))) = CInt(v(9))
        Next
        a.Range("C1", "CD", rows.Length + 2)
        Return a
    End Function

    ''' <summary>
    ''' CRSL_ECM: PER SIZE AN AIR FLOW ROW (12 SAMPLES), THEN ONE EXTERNAL STATIC PRESSURE ROW AND ONE
    ''' MOTOR WATT ROW FOR EACH VOLT STEP CRSL_ECM_VOLT(1..19). CRSL_ECM2: PER SIZE AND VOLT STEP THE
    ''' SOUND POWER (INLET, OUTLET, GLOBAL) AND THE AIR FLOW AT 0, 10 .. 80 PA.
    ''' </summary>
    Sub CrslEcm(e As Sheet, e2 As Sheet)
        Dim S = Volt.Length - 1          ' = UBOUND(CRSL_ECM_VOLT)
        For k = 1 To 4
            Dim top = (k - 1) * (2 * S + 1)
            For j = 0 To 11
                Dim q = EcmQ0(k) * (j + 1) / 12
                e.Put(top, j, q)
                For i = 1 To S
                    Dim f = Fv(Volt(i)), qm = EcmQ0(k) * f
                    e.Put(top + i, j, If(q >= qm, 0, Math.Round(EcmPa(k) * f * f * (1 - (q / qm) ^ 2), 1)))
                    e.Put(top + S + i, j, Math.Round(EcmW(k) * f ^ 3 * (0.7 + 0.3 * Math.Min(q / qm, 1)), 1))
                Next
            Next
            For i = 1 To S
                Dim r = 1 + (k - 1) * (S + 1) + i - 1
                For p = 0 To 8
                    Dim q = EcmAirAt(k, Volt(i), 10 * p)
                    Dim lw = If(q = 0, 0, R0(EcmLw(k) + 50 * Math.Log10(Fv(Volt(i))) + 0.05 * 10 * p))
                    e2.Put(r, p, If(lw = 0, 0, lw - 4))
                    e2.Put(r, 9 + p, If(lw = 0, 0, lw - 2))
                    e2.Put(r, 18 + p, lw)
                    e2.Put(r, 27 + p, q)
                Next
            Next
        Next
        e.Range("B1", "L", 4 * (2 * S + 1))
        e2.Range("A1", "AJ", 1 + 4 * (S + 1))
    End Sub

    ''' <summary>
    ''' TEXTS AND TXTINDEX FROM texts.txt: "=N" STARTS FRAME N, EVERY OTHER LINE IS "ENGLISH|ITALIAN".
    ''' TXTINDEX ROW N+1, COLUMN 2 HOLDS THE FIRST TEXTS ROW OF FRAME N; A FRAME WITHOUT LINES STARTS
    ''' WHERE THE NEXT ONE DOES.
    ''' </summary>
    Sub Texts(t As Sheet, x As Sheet)
        Dim frames As New SortedDictionary(Of Integer, List(Of String())), about As New Dictionary(Of Integer, String)
        Dim cur As List(Of String()) = Nothing
        For Each ln In IO.File.ReadAllLines(IO.Path.Combine(AppContext.BaseDirectory, "texts.txt"))
            If ln.StartsWith("=") Then
                Dim n = CInt(ln.Substring(1).Split(" "c)(0))
                cur = New List(Of String())
                frames(n) = cur
                about(n) = ln.Substring(ln.IndexOf(" "c) + 1)
            ElseIf ln <> "" AndAlso Not ln.StartsWith("#") Then
                cur.Add(ln.Split("|"c))
            End If
        Next
        t.Put(1, 0, "FRAME", "English", "Italian", "German", "French", "Spanish", "Portuguese", "Polish", "Serbian", "Czech", "Russian")
        x.Put(0, 0, "FRAME") : x.Put(0, 3, "FIRST TEXT ROW IN COLUMN C")
        Dim r = 2, last = frames.Keys.Max + 1
        For f = 0 To last
            x.Put(f + 1, 0, f, If(about.ContainsKey(f), about(f), ""), r)
            If frames.ContainsKey(f) Then
                For Each p In frames(f)
                    t.Put(r, 0, f, p(0), p(1))
                    For c = 3 To 10     ' GERMAN .. RUSSIAN: NOT TRANSLATED, SO THEY READ THE ENGLISH
                        t.Put(r, c, p(0))
                    Next
                    r += 1
                Next
            End If
        Next
        t.Range("B1", "BU", r)
        x.Range("B1", "C", last + 2)
    End Sub

    Function FunNames() As Sheet
        Dim s As New Sheet("XLS_FUN_NAMES")
        ' ROW K = INDEX K OF XLS_STARTEXCEL (1 DUTCH .. 8 PORTUGUESE); ROW 0, WHICH READEXCELLANGUAGES SKIPS, IS THE
        ' HEADER (ITS CELL B1 HOLDS THE RANGE), SO INDEX 0 (ENGLISH) HAS NO ROW.
        Dim v() As String = {"Dutch", "AFRONDEN", "SOM", "German", "RUNDEN", "SUMME", "French", "ARRONDI", "SOMME",
            "Spanish", "REDONDEAR", "SUMA", "Finnish", "PYÖRISTÄ", "SUMMA", "Italian", "ARROTONDA", "SOMMA",
            "Swedish", "AVRUNDA", "SUMMA", "Portuguese", "ARRED", "SOMA"}
        s.Put(0, 0, "LANGUAGE")
        s.Put(0, 2, "ROUND / SUM")
        For i = 0 To v.Length \ 3 - 1
            s.Put(i + 1, 0, v(3 * i), v(3 * i + 1), v(3 * i + 2))
        Next
        s.Range("B1", "C", v.Length \ 3 + 1)
        Return s
    End Function
End Module
