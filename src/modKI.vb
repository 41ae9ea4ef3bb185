' Holds a small formula solver for physics and geometry tasks, plus a table of named constants.
' KI_Init must run first: it builds Gebiete_2 (subject areas with their symbols) and Formeln_2
' (formulas with #symbol# placeholders). KI_SetEingabe parses input such as "s=100m;t=10s;v=?" and
' marks every Gebiet whose symbol list contains all given symbols. It then hands over to
' SuchePassendeFormel, which repeatedly picks formulas with exactly one unknown, evaluates or
' rearranges them through FormelVerwenden, and writes the findings to Form1.ListMetrisch. Init
' separately fills the Konstanten array, and AddFormel feeds the older Gebiete/Formeln tables.
Partial Module modKI
    Public Const Const_Lichtgeschwindigkeit_c As Double = 299792458.0
    Public Const Const_EulerscheZahl_e As Double = 2.71828182845905
    Public Const Const_Elementarladung_e As Double = 1.602176620898E-19
    Public Const Const_Elektronenmasse_me As Double = 9.1093835611E-31
    Public Const Const_Protonenmasse_mp As Double = 1.67262189821E-27
    Public Const Const_Neutronenmasse_mn As Double = 1.67492747121E-27
    Public Const Const_Kreiszahl_Pi As Double = 3.141592653589793
    Public Const Const_Normfallbeschleunigung_gn As Double = 9.80665
    Public Const Const_AtomareMasseeinheit_u As Double = 1.6605390402E-27
    Public Const Const_Nullpunkt_T0 As Double = -273.15
    Public Const Const_Avogadrokonstante_NA As Double = 6.022140857E+23
    Public Const Const_Gravitationskonstante_G As Double = 6.67408E-11
    Public Const Const_Normvolumen_Vm As Double = 22.4141
    Public Const Const_Gaskonstante_R As Double = 8.3144598
    Public Const Const_Faraday_F As Double = 96485.3365
    Public Const Const_Solarkonstante_S As Integer = 1367
    Public Const Const_Erde_Masse_ME As Double = 5.974E+24
    Public Const Const_Erde_Radius_RE As Integer = 6378160
    Public Const Const_Mond_Masse_MMo As Double = 7.349E+22
    Public Const Const_Mond_Radius_RMo As Integer = 1738000
    Public Const Const_Merkur_Masse_MMe As Double = 3.301E+23
    Public Const Const_Merkur_Radius_RMe As Double = 2439700.0
    Public Const Const_Venus_Masse_MV As Double = 4.869E+24
    Public Const Const_Venus_Radius_RV As Double = 6051800.0
    Public Const Const_Mars_Masse_MMa As Double = 6.419E+23
    Public Const Const_Mars_Radius_RMa As Double = 3396200.0
    Public Const Const_Jupiter_Masse_MJ As Double = 1.899E+27
    Public Const Const_Jupiter_Radius_RJ As Double = 71492000.0
    Public Const Const_Saturn_Masse_MS As Double = 5.685E+26
    Public Const Const_Saturn_Radius_RS As Double = 60268000.0
    Public Const Const_Uranus_Masse_MU As Double = 8.683E+25
    Public Const Const_Uranus_Radius_RU As Double = 25559000.0
    Public Const Const_Neptun_Masse_MN As Double = 1.0243E+26
    Public Const Const_Neptun_Radius_RN As Double = 24764000.0
    Public Const Const_Pluto_Masse_MP As Double = 1.303E+22
    Public Const Const_Pluto_Radius_RP As Double = 1185000.0
    Public Const Const_Sonne_Masse_MS As Double = 1.9884E+30
    Public Const Const_Sonne_Radius_RS As Double = 696342000.0
    ''' <summary>
    ''' Lists the symbols of Init's entries in the same order. The leading and trailing commas allow
    ''' whole-symbol tests such as Contains(",e0,") that do not also hit ",e,".
    ''' </summary>
    Public Const Const_Konstanten_Text As String = ",c,e,e0,me,mp,mn,pi,Pi,gn,u,T0,c0,NA,G,Vm,R,F,S,ME,RE,MMo,RMo,"

    ''' <summary>
    ''' Eine Konstante für das Menü "Konstanten" und für ConvertNumber, das ein Symbol als Einheit
    ''' mit Value multipliziert und Einheit übernimmt.
    ''' </summary>
    Public Structure dt_Konstante
        Public Symbol As String
        Public Name As String
        Public Value As Double
        ''' <summary>
        ''' Einheit is empty for dimensionless entries such as e and pi.
        ''' </summary>
        Public Einheit As String
        Sub New(inSymbol As String, inName As String, inValue As Double, inEinheit As String)
            Symbol = inSymbol
            Name = inName
            Value = inValue
            Einheit = inEinheit
        End Sub
    End Structure

    ''' <summary>
    ''' Filled by Init and zero-based: index 0 holds c.
    ''' </summary>
    Public Konstanten() As dt_Konstante
    ''' <summary>
    ''' Init sets this to the upper bound, not the count. With 22 entries it is 21, so loops over
    ''' Konstanten must run 0 To Konstanten_Anzahl.
    ''' </summary>
    Public Konstanten_Anzahl As Integer

    ''' <summary>
    ''' Füllt Konstanten mit einem Eintrag je Symbol aus Const_Konstanten_Text.
    ''' </summary>
    Public Sub Init()
        ' Both "pi"/"Pi" and "c"/"c0" carry the same value, so either spelling is found. "e" is
        ' Euler's number, while the elementary charge uses "e0". S, RE and RMo are Integer
        ' constants widened to Double here.
        Konstanten = {
            New dt_Konstante("c", "Lichtgeschwindigkeit", Const_Lichtgeschwindigkeit_c, "m/s"),
            New dt_Konstante("e", "Eulersche Zahl", Const_EulerscheZahl_e, ""),
            New dt_Konstante("e0", "Elementarladung", Const_Elementarladung_e, "C"),
            New dt_Konstante("me", "Elektronenmasse", Const_Elektronenmasse_me, "kg"),
            New dt_Konstante("mp", "Protonenmasse", Const_Protonenmasse_mp, "kg"),
            New dt_Konstante("mn", "Neutronenmasse", Const_Neutronenmasse_mn, "kg"),
            New dt_Konstante("pi", "Kreiszahl", Const_Kreiszahl_Pi, ""),
            New dt_Konstante("Pi", "Kreiszahl", Const_Kreiszahl_Pi, ""),
            New dt_Konstante("gn", "Normfallbeschleunigung", Const_Normfallbeschleunigung_gn, "m/s²"),
            New dt_Konstante("u", "Atomare Masseeinheit", Const_AtomareMasseeinheit_u, "kg"),
            New dt_Konstante("T0", "Nullpunkt", Const_Nullpunkt_T0, "°C"),
            New dt_Konstante("c0", "Lichtgeschwindigkeit", Const_Lichtgeschwindigkeit_c, "m/s"),
            New dt_Konstante("NA", "Avogadrokonstante", Const_Avogadrokonstante_NA, "1/mol"),
            New dt_Konstante("G", "Gravitationskonstante", Const_Gravitationskonstante_G, "m³/(kg*s²)"),
            New dt_Konstante("Vm", "Normvolumen", Const_Normvolumen_Vm, "l/mol"),
            New dt_Konstante("R", "Gaskonstante", Const_Gaskonstante_R, "J/(mol*K)"),
            New dt_Konstante("F", "Faraday", Const_Faraday_F, "C/mol"),
            New dt_Konstante("S", "Solarkonstante", Const_Solarkonstante_S, "W/m²"),
            New dt_Konstante("ME", "Erdmasse", Const_Erde_Masse_ME, "kg"),
            New dt_Konstante("RE", "Erdradius", Const_Erde_Radius_RE, "m"),
            New dt_Konstante("MMo", "Mondmasse", Const_Mond_Masse_MMo, "kg"),
            New dt_Konstante("RMo", "Mondradius", Const_Mond_Radius_RMo, "m")}
        Konstanten_Anzahl = Konstanten.GetUpperBound(0)
    End Sub

    Public Const KeinWert As Double = -9.1E-100
    Public testeinheiten As String
    Public testeinheit2 As String

    Public Einheitensystem As Einheiten
    Public Ausgabe_Ergebnis As VektorBerechnung.Zahlenwert
    Public m_bStop As Boolean

    Private liste_Token(500) As VektorBerechnung.Zahlenwert
    Private liste_Mul(500) As VektorBerechnung.Zahlenwert
    Private liste_Add(500) As VektorBerechnung.Zahlenwert
    Private liste_index As Long
    ''' <summary>
    ''' Given values parsed by KI_SetEingabe. Index 0 stays empty and entries start at 1, which
    ''' every loop over this array relies on.
    ''' </summary>
    Public Variablen() As dt_Variablen
    ''' <summary>
    ''' Symbols asked for with "=?", also stored from index 1.
    ''' </summary>
    Public Variablen_gesucht() As dt_Variablen
    Public Formeln() As dt_Formel
    Public Anzahl_Formeln As Integer
    Public Zuordnungen() As dt_Zuordnungen
    ''' <summary>
    ''' Gebiete and Anzahl_Gebiete form the older table filled by AddFormel. Anzahl_Gebiete is both
    ''' the count and the upper bound, because index 0 is unused.
    ''' </summary>
    Public Gebiete() As dt_Gebiete
    Public Anzahl_Gebiete As Integer
    Public Gefundene_Stoffgebiete() As String
    Public Gefunden_Count As Integer
    Public Gefundene_StoffgebieteAnzahl() As Integer
    Public Eingabe As String

    ''' <summary>
    ''' Rebuilds the area and formula tables from scratch, so calling it again discards earlier
    ''' entries instead of duplicating them. ReDim to upper bound 1 leaves slots 0 and 1 empty, so
    ''' the first AddGebiet returns 2 and the first formula lands at Formeln_2(2). Slot 1 has no
    ''' Gebiet name or symbol list, so it never matches in KI_SetEingabe or SuchePassendeFormel.
    ''' </summary>
    Public Sub KI_Init()
        ReDim Gebiete_2(1)
        ReDim Formeln_2(1)
        Dim id As Integer
        ' Symbole is the comma-framed list used for matching input. Each symbol also needs an
        ' AddSymbolToGebiet entry, because FormelVerwenden takes the result's name and unit from
        ' there.
        id = AddGebiet(",s,t,v,", "nicht beschleunigte Bewegung")
        AddSymbolToGebiet(id, "s", "Weg", "m")
        AddSymbolToGebiet(id, "v", "Geschwindigkeit", "m/s")
        AddSymbolToGebiet(id, "t", "Zeit", "s")
        id = AddGebiet(",a,v,s,t,v0,s0,", "beschleunigte Bewegung")
        AddSymbolToGebiet(id, "s", "Weg", "m")
        AddSymbolToGebiet(id, "v", "Geschwindigkeit", "m/s")
        AddSymbolToGebiet(id, "t", "Zeit", "s")
        AddSymbolToGebiet(id, "s0", "Anfangsweg", "m")
        AddSymbolToGebiet(id, "v0", "Anfangsgeschwindigkeit", "m/s")
        AddSymbolToGebiet(id, "a", "Beschleunigung", "m/s²")
        id = AddGebiet(",a,b,A,u,d,", "Rechteck")
        AddSymbolToGebiet(id, "a", "Seite", "m")
        AddSymbolToGebiet(id, "b", "Seite", "m")
        AddSymbolToGebiet(id, "A", "Flächeninhalt", "m²")
        AddSymbolToGebiet(id, "u", "Umfang", "m")
        AddSymbolToGebiet(id, "d", "Diagonale", "m")
        id = AddGebiet(",a,u,A,d,ri,ru,", "Quadrat")
        AddSymbolToGebiet(id, "a", "Seite", "m")
        AddSymbolToGebiet(id, "A", "Flächeninhalt", "m²")
        AddSymbolToGebiet(id, "u", "Umfang", "m")
        AddSymbolToGebiet(id, "d", "Diagonale", "m")
        AddSymbolToGebiet(id, "ri", "Inkreisradius", "m")
        AddSymbolToGebiet(id, "ru", "Umkreisradius", "m")
        id = AddGebiet(",a,u,V,Ao,Am,d,e,", "Würfel")
        AddSymbolToGebiet(id, "a", "Seite", "m")
        AddSymbolToGebiet(id, "u", "Umfang", "m")
        AddSymbolToGebiet(id, "d", "Seitendiagonale", "m")
        AddSymbolToGebiet(id, "e", "Raumdiagonale", "m")
        AddSymbolToGebiet(id, "V", "Volumen", "m³")
        AddSymbolToGebiet(id, "Ao", "Oberfläche", "m²")
        AddSymbolToGebiet(id, "Am", "Mantelfläche", "m²")
        id = AddGebiet(",r,d,u,A,b,alpha,", "Kreis")
        AddSymbolToGebiet(id, "r", "Radius", "m")
        AddSymbolToGebiet(id, "u", "Umfang", "m")
        AddSymbolToGebiet(id, "d", "Diagonale", "m")
        AddSymbolToGebiet(id, "A", "Flächeninhalt", "m²")
        AddSymbolToGebiet(id, "b", "Kreisbogen", "m")
        AddSymbolToGebiet(id, "alpha", "Winkel", "m²")
        id = AddGebiet(",P,U,I,R,", "Elektrizitätslehre")
        AddSymbolToGebiet(id, "U", "Spannung", "V")
        AddSymbolToGebiet(id, "I", "Stromstärke", "A")
        AddSymbolToGebiet(id, "P", "Leistung", "W")
        AddSymbolToGebiet(id, "R", "Widerstand", "Ohm")
        ' Each formula names its result as the left-hand #symbol#. The Gebiet argument must equal
        ' the AddGebiet text exactly. The last number counts the distinct #symbols#, including the
        ' result. Pi is written without # marks, so it is neither counted nor substituted as a
        ' variable.
        AddFormel2("#r#=sqrt(#A#/Pi)", "m", "Radius", "Kreis", 2)
        AddFormel2("#d#=#r#*2", "m", "Durchmesser", "Kreis", 2)
        AddFormel2("#r#=#d#/2", "m", "Radius", "Kreis", 2)
        AddFormel2("#r#=#u#/(Pi*2)", "m", "Umfang", "Kreis", 2)
        AddFormel2("#u#=Pi*#r#*2", "m", "Umfang", "Kreis", 2)
        AddFormel2("#A#=Pi*#r#^2", "m²", "Flächeninhalt", "Kreis", 2)
        AddFormel2("#b#=#r#*#alpha#", "m", "Kreisbogen", "Kreis", 3)
        AddFormel2("#u#=#a#*4", "m", "Umfang", "Quadrat", 2)
        AddFormel2("#A#=#a#^2", "m²", "Flächeninhalt", "Quadrat", 2)
        AddFormel2("#d#=#a#*sqrt(2)", "m", "Diagonale", "Quadrat", 2)
        AddFormel2("#ri#=#a#/2", "m", "Inkreisradius", "Quadrat", 2)
        AddFormel2("#ru#=#a#/sqrt(2)", "m", "Umkreisradius", "Quadrat", 2)
        AddFormel2("#u#=2*(#a#+#b#)", "m", "Umfang", "Rechteck", 3)
        AddFormel2("#d#=sqrt(#a#^2+#b#^2)", "m", "Diagonale", "Rechteck", 3)
        AddFormel2("#A#=#a#*#b#", "m²", "Flächeninhalt", "Rechteck", 3)
        AddFormel2("#V#=#a#^3", "m³", "Volumen", "Würfel", 2)
        AddFormel2("#Ao#=(#a#^2)*6", "m²", "Oberflächeninhalt", "Würfel", 2)
        AddFormel2("#Am#=(#a#^2)*4", "m²", "Mantelfläche", "Würfel", 2)
        AddFormel2("#d#=#a#*sqrt(2)", "m", "Seitendiagonale", "Würfel", 2)
        AddFormel2("#e#=#a#*sqrt(3)", "m", "Raumdiagonale", "Würfel", 2)
        ' Worked count: s, a, t, v0 and s0 make 5, because t appears twice but is counted once.
        ' The following variants drop v0 or s0 and supply them as presets such as "v0=0m/s", so
        ' they need one input symbol fewer.
        AddFormel2("#s#=#a#/2*#t#^2+#v0#*#t#+#s0#", "m", "Weg", "beschleunigte Bewegung", 5)
        AddFormel2("#s#=#a#/2*#t#^2+#s0#", "m", "Weg", "beschleunigte Bewegung", 4, "v0=0m/s")
        AddFormel2("#s#=#a#/2*#t#^2+#v0#*#t#", "m", "Weg", "beschleunigte Bewegung", 4, "s0=0m")
        AddFormel2("#s#=#a#/2*#t#^2", "m", "Weg", "beschleunigte Bewegung", 3, "v0=0m/s;s0=0m")
        AddFormel2("#v#=#a#*#t#+#v0#", "m/s", "Geschwindigkeit", "beschleunigte Bewegung", 4)
        AddFormel2("#v#=#a#*#t#", "m/s", "Geschwindigkeit", "beschleunigte Bewegung", 3, "v0=0m/s")
        AddFormel2("#P#=#U#*#I#", "W", "elektrische Leistung", "Elektrizitätslehre", 3)
        AddFormel2("#R#=#U#/#I#", "Ohm", "elektrischer Widerstand", "Elektrizitätslehre", 3)
        AddFormel2("#v#=#s#/#t#", "m/s", "Geschwindigkeit-Zeit-Gesetz", "nicht beschleunigte Bewegung", 3)
    End Sub
    ''' <summary>
    ''' Appends one entry after the current upper bound, so each call adds exactly one index.
    ''' WurdeBenutzt and umgestellt keep their defaults until SuchePassendeFormel resets them.
    ''' </summary>
    Private Sub AddFormel2(Formel As String, Einheit As String, Formelname As String, Gebiet As String, AnzahlVariablen As Integer, Optional VorgabeVariablen As String = "")
        Dim i As Integer
        i = Formeln_2.GetUpperBound(0)
        i += 1
        ReDim Preserve Formeln_2(i)
        With Formeln_2(i)
            .Gebiet = Gebiet
            .Formel = Formel
            .Einheit_Ergebnis = Einheit
            .Formelname = Formelname
            .AnzahlVariablen = AnzahlVariablen
            .VariablenVorgabe = VorgabeVariablen
        End With
    End Sub
    Public Gebiete_2() As dt_Gebiete_2
    Public Formeln_2() As dt_Formeln_2
    Public ZubenutzendesGebiet As String

    ''' <summary>
    ''' Returns the new index so the caller can attach symbols to it. Symbole_Ex starts with an
    ''' empty slot 0, so symbols begin at index 1 and lookups loop from 1.
    ''' </summary>
    Private Function AddGebiet(Symbole As String, Text As String) As Integer
        Dim index As Integer
        index = Gebiete_2.GetUpperBound(0)
        index += 1
        ReDim Preserve Gebiete_2(index)
        With Gebiete_2(index)
            .Gebiet = Text
            .Symbole = Symbole
            ReDim .Symbole_Ex(0)
        End With
        Return index
    End Function
    ''' <summary>
    ''' Appends the name and unit of one symbol to the given Gebiet's Symbole_Ex. GebietIndex must
    ''' be a value returned by AddGebiet.
    ''' </summary>
    Private Function AddSymbolToGebiet(GebietIndex As Integer, Symbol As String, Name As String, Einheit As String)
        Dim index As Integer
        index = Gebiete_2(GebietIndex).Symbole_Ex.GetUpperBound(0)
        index += 1
        ReDim Preserve Gebiete_2(GebietIndex).Symbole_Ex(index)
        With Gebiete_2(GebietIndex).Symbole_Ex(index)
            .Einheit = Einheit
            .Name = Name
            .Symbol = Symbol
        End With
        Return index
    End Function


    Public KI_Calculation_OK As Boolean 'das Objekt sollte auch "fremd" auf false gesetzt werden!
    Public KI_Aktiv As Boolean 'wenn diese true ist, soll also gleich was kommen

    ''' <summary>
    ''' Expects semicolon-separated pairs such as "s=100m;t=10s;v=?": a "?" marks a wanted symbol,
    ''' and any other text is converted by ConvertNumber into a given value. KI_Calculation_OK stays
    ''' false unless FormelVerwenden produces at least one result. Any exception ends processing
    ''' silently, for example a part without "=" (temp(1) then does not exist) or input with no
    ''' given value, where Variablen stays Nothing.
    ''' </summary>
    Public Sub KI_SetEingabe(Text As String)
        Eingabe = Text
        KI_Calculation_OK = False
        KI_Aktiv = True
        ZubenutzendesGebiet = ""
        Try


            Dim parts() As String = Eingabe.Split(";")
            Dim temp() As String
            ' Cleared before parsing so values from the previous call never carry over; the ReDim
            ' Preserve calls below then allocate from scratch.
            Variablen = Nothing
            Variablen_gesucht = Nothing
            Dim anzahlVariablen As Integer = 0
            Dim anzahlVariablen_gesucht As Integer = 0
            For i As Integer = parts.GetLowerBound(0) To parts.GetUpperBound(0)
                temp = parts(i).Split("=")
                If temp(1) = "?" Then
                    anzahlVariablen_gesucht += 1
                    ' The counter is incremented before the ReDim, so index 0 stays empty and the
                    ' first symbol lands at 1.
                    ReDim Preserve Variablen_gesucht(anzahlVariablen_gesucht)
                    With Variablen_gesucht(anzahlVariablen_gesucht)
                        .Symbol = temp(0)
                        .gefunden = False
                    End With
                Else
                    anzahlVariablen += 1
                    ReDim Preserve Variablen(anzahlVariablen)
                    With Variablen(anzahlVariablen)
                        .Symbol = temp(0)
                        .Wert = ConvertNumber(temp(1))
                        .gefunden = False
                    End With
                End If
            Next
            Dim passend As Boolean
            ' A Gebiet matches only when every given symbol occurs in its Symbole list, and an
            ' empty or missing list never matches. The comma framing keeps symbols whole. For
            ' "s=100m;t=10s", both ",s,t,v," and ",a,v,s,t,v0,s0," match, while ",a,b,A,u,d,"
            ' fails on s. A given "v" would not hit ",v0,".
            For i As Integer = 1 To Gebiete_2.GetUpperBound(0)
                With Gebiete_2(i)
                    .gefunden = False
                    ' Ergebnisse starts as ";" so FormelVerwenden can append ";"-terminated
                    ' entries. The display then recognises an area without results by comparing
                    ' against ";".
                    .Ergebnisse = ";"
                    .Variablen = Nothing
                    'übernehmen. Prüfen ob es passt
                    'wenn passt . von Variablen übernehmen
                    passend = True
                    For i2 = 1 To Variablen.GetUpperBound(0)
                        If .Symbole = "" Then
                            passend = False
                        Else
                            If Not .Symbole.Contains("," & Variablen(i2).Symbol & ",") Then passend = False
                        End If
                    Next
                    .gefunden = passend
                    ' Arrays are reference types, so every matching area shares the global
                    ' Variablen array here. This lasts until a ReDim Preserve in
                    ' SuchePassendeFormel or FormelVerwenden gives that area its own copy. Until
                    ' then, gefunden flags set on the shared entries are seen by all of them.
                    If .gefunden Then .Variablen = Variablen
                End With
            Next

            ' Reached only if parsing and matching succeeded; otherwise the Catch skips it and
            ' nothing is listed.
            SuchePassendeFormel()

        Catch ex As Exception

        End Try
        KI_Aktiv = False
    End Sub
    ''' <summary>
    ''' Forward-chains over the matched areas. Each pass tries every unused formula of every matched
    ''' Gebiet, solves those with exactly one unknown, and appends the result as a known variable so
    ''' later formulas and passes can build on it. At most 5 passes run, and the loop stops after a
    ''' pass that computed nothing. Afterwards each matched area that produced results is listed.
    ''' </summary>
    Private Sub SuchePassendeFormel()
        ' Resetting the flags lets every formula be used once per call.
        For i = 1 To Formeln_2.GetUpperBound(0)
            Formeln_2(i).WurdeBenutzt = False
            Formeln_2(i).umgestellt = False
        Next
        Try
            ' An exception anywhere aborts all remaining passes, but results gathered so far are
            ' still listed below.
            For j = 1 To 5
                Dim Variabearbeitet As Boolean
                Variabearbeitet = False
                For i As Integer = 1 To Gebiete_2.GetUpperBound(0)
                    If Gebiete_2(i).gefunden Then
                        For i2 As Integer = 1 To Formeln_2.GetUpperBound(0)
                            ' WurdeBenutzt keeps a formula from running twice, which would
                            ' otherwise append the same result again in each pass.
                            If Formeln_2(i2).Gebiet = Gebiete_2(i).Gebiet And Not Formeln_2(i2).WurdeBenutzt Then
                                Dim count As Integer
                                count = 0
                                Dim formel As String
                                formel = Formeln_2(i2).Formel
                                Dim formelsource As String
                                formelsource = formel
                                ' Resets gefunden per formula, so after this loop it marks exactly
                                ' the known variables that occur in this formula. FormelVerwenden
                                ' relies on these flags when substituting, so it must be called
                                ' right after this loop. Known symbols in formelsource become "~"
                                ' plus the value, so only unknown symbols keep their # marks.
                                For j2 As Integer = 1 To Gebiete_2(i).Variablen.GetUpperBound(0)
                                    Gebiete_2(i).Variablen(j2).gefunden = False
                                    If formel.Contains("#" & Gebiete_2(i).Variablen(j2).Symbol & "#") Then
                                        count += 1
                                        Gebiete_2(i).Variablen(j2).gefunden = True
                                        formelsource = formelsource.Replace("#" & Gebiete_2(i).Variablen(j2).Symbol & "#", "~" & Gebiete_2(i).Variablen(j2).Wert.wert.ToString)
                                    End If
                                Next
                                ' AnzahlVariablen includes the result, so count + 1 matching means
                                ' one symbol is still unknown. Example: "#v#=#s#/#t#" with s=100
                                ' and t=10 gives count 2, and 2 + 1 = 3. Then formelsource becomes
                                ' "#v#=~100/~10", and splitting on "#" yields "", "v",
                                ' "=~100/~10", so parts(1) is the unknown v.
                                If count + 1 = Formeln_2(i2).AnzahlVariablen Then
                                    'alle variablen bekannt!!
                                    Dim parts() As String
                                    parts = formelsource.Split("#")
                                    formelsource = parts(1)
                                    'LOESEN
                                    If formel.Contains("#" & formelsource & "#=") Then

                                        'Formel berechnen
                                        Dim count2 As Integer
                                        count2 = count2 + 1
                                        Dim Ergebnis As VektorBerechnung.Zahlenwert
                                        Ergebnis = FormelVerwenden(i2, count2, j, i)
                                        Variabearbeitet = True
                                        Dim Uebergabe As Integer
                                        Uebergabe = Gebiete_2(i).Variablen.GetUpperBound(0)
                                        Uebergabe += 1
                                        ' Appends the computed value to this area's variables with
                                        ' gefunden set, so later formulas in this and following
                                        ' passes count it as known.
                                        ReDim Preserve Gebiete_2(i).Variablen(Uebergabe)
                                        With Gebiete_2(i).Variablen(Uebergabe)
                                            .Symbol = formelsource
                                            .Wert = Ergebnis
                                            .gefunden = True
                                        End With


                                    Else
                                        'LOESUNG
                                        formel = "#" & formelsource & "#=" & SolveExpression(formel, "#" & formelsource & "#")
                                        'Formel berechnen
                                        Dim count2 As Integer
                                        Dim Ergebnis As VektorBerechnung.Zahlenwert
                                        count2 = count2 + 1
                                        Ergebnis = FormelVerwenden(i2, count2, j, i, formel)
                                        Variabearbeitet = True
                                        Dim Uebergabe As Integer
                                        Uebergabe = Gebiete_2(i).Variablen.GetUpperBound(0)
                                        Uebergabe += 1
                                        ReDim Preserve Gebiete_2(i).Variablen(Uebergabe)
                                        With Gebiete_2(i).Variablen(Uebergabe)
                                            .Symbol = formelsource
                                            .Wert = Ergebnis
                                            .gefunden = True
                                        End With
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
                If Not Variabearbeitet Then Exit For
            Next
        Catch ex As Exception

        End Try
        ' An area is listed only if it matched and at least one result was appended to its
        ' Ergebnisse beyond the initial ";".
        For i As Integer = 1 To Gebiete_2.GetUpperBound(0)
            If Gebiete_2(i).gefunden AndAlso (Gebiete_2(i).Ergebnisse.Trim <> "" And Gebiete_2(i).Ergebnisse <> ";") Then
                Form1.ListMetrisch.Items.Add("##Stoffgebiet " & Gebiete_2(i).Gebiet & ": ")
                Form1.ListMetrisch.Items.Add("gegeben:")
                ' Given values come from the global Variablen, so every listed area shows the same
                ' inputs. Presets added by FormelVerwenden are marked Vorgegeben and listed next.
                For i2 As Integer = Variablen.GetLowerBound(0) + 1 To Variablen.GetUpperBound(0)
                    Form1.ListMetrisch.Items.Add(Variablen(i2).Symbol & " = " & DoubleZuZahl(Variablen(i2).Wert.Zahl.Real, -1) & " " & Variablen(i2).Wert.einheit)
                Next
                For i2 As Integer = Gebiete_2(i).Variablen.GetLowerBound(0) + 1 To Gebiete_2(i).Variablen.GetUpperBound(0)
                    If Gebiete_2(i).Variablen(i2).Vorgegeben Then Form1.ListMetrisch.Items.Add(Gebiete_2(i).Variablen(i2).Symbol & " = " & DoubleZuZahl(Gebiete_2(i).Variablen(i2).Wert.Zahl.Real, -1) & " " & Gebiete_2(i).Variablen(i2).Wert.einheit)
                Next
                Form1.ListMetrisch.Items.Add("berechnet:")

                Dim parts() As String
                ' Each result was stored as one ";"-terminated entry, so splitting yields one line
                ' per result plus empty pieces, which are skipped.
                parts = Gebiete_2(i).Ergebnisse.Split(";")
                For i2 As Integer = parts.GetLowerBound(0) To parts.GetUpperBound(0)
                    If parts(i2).Trim <> "" Then Form1.ListMetrisch.Items.Add(parts(i2))
                Next
                Form1.ListMetrisch.Items.Add(" ")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Evaluates one formula for the area GebieteIndex and records its result line. The text is
    ''' Formeln_2(index).Formel, or the rearranged text when umgestellt is given, in which case the
    ''' formula is also flagged as rearranged. Only variables whose gefunden flag is set get
    ''' substituted, so the caller must set these flags for this formula first.
    ''' </summary>
    Public Function FormelVerwenden(index As Integer, Anzahl As Integer, Schleife As Integer, GebieteIndex As Integer, Optional umgestellt As String = "") As VektorBerechnung.Zahlenwert
        Dim formel As String
        If umgestellt = "" Then
            formel = Formeln_2(index).Formel
        Else
            formel = umgestellt
            Formeln_2(index).umgestellt = True
        End If
        Dim vorgabeVariablen() As String
        'variablen vorgabe aufarbeiten
        If Formeln_2(index).VariablenVorgabe <> "" Then
            vorgabeVariablen = Formeln_2(index).VariablenVorgabe.Split(";")
            Dim vorgabeCount As Integer
            vorgabeCount = Gebiete_2(GebieteIndex).Variablen.GetUpperBound(0)
            For i As Integer = vorgabeVariablen.GetLowerBound(0) To vorgabeVariablen.GetUpperBound(0)
                vorgabeCount += 1
                Dim parts() As String
                parts = vorgabeVariablen(i).Split("=")
                ReDim Preserve Gebiete_2(GebieteIndex).Variablen(vorgabeCount)
                Gebiete_2(GebieteIndex).Variablen(vorgabeCount).Symbol = parts(0)
                Gebiete_2(GebieteIndex).Variablen(vorgabeCount).Wert = ConvertNumber(parts(1))
                Gebiete_2(GebieteIndex).Variablen(vorgabeCount).Vorgegeben = True
            Next
        End If

        ' Replaces each flagged #symbol# with the real part of its value as text, leaving only
        ' numbers and operators in the expression.
        For i As Integer = 1 To Gebiete_2(GebieteIndex).Variablen.GetUpperBound(0)
            If Gebiete_2(GebieteIndex).Variablen(i).gefunden Then
                formel = formel.Replace("#" & Gebiete_2(GebieteIndex).Variablen(i).Symbol & "#", Gebiete_2(GebieteIndex).Variablen(i).Wert.Zahl.Real.ToString)
            End If
        Next
        Dim position As Integer
        ' Everything after the first "=" is the expression to evaluate; the left side holds the
        ' result symbol.
        position = formel.IndexOf("=")
        Dim ergebnis As VektorBerechnung.Zahlenwert
        ergebnis = ParseExpression(formel.Substring(position + 1))
        Try
            For i As Integer = 1 To Gebiete_2(GebieteIndex).Symbole_Ex.GetUpperBound(0)
                With Gebiete_2(GebieteIndex).Symbole_Ex(i)
                    ' Substring(0, position - 1) drops the character just before "=": for
                    ' "#v#=..." position is 3, the substring is "#v", and removing # leaves "v".
                    ' The matching Symbole_Ex entry then fills vorgabeVariablen as a two-element
                    ' (name, unit) array.
                    If .Symbol = formel.Substring(0, position - 1).Replace("#", "") Then
                        ReDim vorgabeVariablen(1)
                        vorgabeVariablen(0) = .Name
                        vorgabeVariablen(1) = .Einheit
                    End If
                End With
            Next
        Catch ex As Exception

        End Try
        ' Appends "Name: symbol = value unit", then " (umgestellt)" after a rearranged formula,
        ' and closes the entry with ";". The result symbol must be registered via
        ' AddSymbolToGebiet for this area. Otherwise, for a formula without presets,
        ' vorgabeVariablen is still unassigned and this line throws into the caller's Catch.
        Gebiete_2(GebieteIndex).Ergebnisse = Gebiete_2(GebieteIndex).Ergebnisse & vorgabeVariablen(0) & ": " & formel.Substring(0, position - 1).Replace("#", "") & " = " & DoubleZuZahl(ergebnis.Zahl.Real, -1) & " " & vorgabeVariablen(1)
        If Formeln_2(index).umgestellt Then
            Gebiete_2(GebieteIndex).Ergebnisse = Gebiete_2(GebieteIndex).Ergebnisse & " (umgestellt)"
        End If
        Gebiete_2(GebieteIndex).Ergebnisse = Gebiete_2(GebieteIndex).Ergebnisse & ";"
        ' Marking the formula as used and setting KI_Calculation_OK happen only after a result
        ' line has been written.
        Formeln_2(index).WurdeBenutzt = True
        KI_Calculation_OK = True
        Return ergebnis
    End Function

    ''' <summary>
    ''' Adds a formula to the older Gebiete table, separate from the Gebiete_2/Formeln_2 tables the
    ''' solver uses. The formula goes into the first Gebiet with that exact name, or a new Gebiet is
    ''' appended when none exists. Gebiete and each Formeln array keep slot 0 empty, so
    ''' Anzahl_Gebiete and AnzahlFormeln serve as both count and upper bound.
    ''' </summary>
    Public Sub AddFormel(Formel As String, Einheit As String, Name As String, Gebiet As String, AnzahlV As Integer)
        Dim bExists As Boolean
        bExists = False
        For i As Integer = 1 To Anzahl_Gebiete
            If Gebiete(i).Gebiet = Gebiet Then
                With Gebiete(i)
                    .AnzahlFormeln += 1
                    ReDim Preserve .Formeln(.AnzahlFormeln)
                    With .Formeln(.AnzahlFormeln)
                        .Gebiet = Gebiet
                        .Name = Name
                        .Tafelwerk = Formel
                        .EinheitErgebnis = Einheit
                        .AnzahlVariablen = AnzahlV
                        bExists = True
                        ' Leaves the search after the first match, so a duplicated Gebiet name
                        ' only ever receives formulas in its first entry.
                        Exit For
                    End With
                End With
            End If
        Next
        If bExists = False Then
            Anzahl_Gebiete += 1
            ReDim Preserve Gebiete(Anzahl_Gebiete)
            With Gebiete(Anzahl_Gebiete)
                ' The freshly appended element starts with AnzahlFormeln 0, so after the increment
                ' the first formula goes to index 1 of a two-slot array.
                ReDim .Formeln(0)
                .AnzahlFormeln += 1
                .benutzen = False
                ReDim Preserve .Formeln(.AnzahlFormeln)
                With .Formeln(.AnzahlFormeln)
                    .Gebiet = Gebiet
                    .Name = Name
                    .Tafelwerk = Formel
                    .EinheitErgebnis = Einheit
                    .AnzahlVariablen = AnzahlV
                End With
            End With
        End If
    End Sub

End Module
