' Turns one input token into a Zahlenwert and reduces it to a base unit such as m, kg, s, J, Pa or
' rad, or to a fraction, a Julian date or a complex value. The recognisers run in a fixed order:
' radix prefixes, complex numbers, calendar dates, underscore fractions, degree notation, time
' notation and colon ratios. Only after all of them does the text get split into a number and a
' unit suffix. That suffix loses any SI prefix and is then looked up in a unit table, or failing
' that in the Konstanten list. The quantity's category is reported through the shared
' Einheitensystem, and the date branches read and write the modDatum globals.
Imports System.Math
Imports GARBEMEX.VektorBerechnung
Imports GARBEMEX.modDatum
Imports System.Numerics
Partial Module modKI
    ''' <summary>
    ''' Earlier stages win: a token taken by one recogniser never reaches the later ones, so a new
    ''' notation must be placed carefully in this sequence. Fractions also fill zähler, nenner and
    ''' isBruch, and dates fill isZeit and Zeit.
    ''' </summary>
    Public Function ConvertNumber(ByVal Value As String) As VektorBerechnung.Zahlenwert

        Dim zw As New VektorBerechnung.Zahlenwert
        Try
            zw.wert = 0
            zw.einheit = ""
            ' Sentinel meaning "no number split off yet"; if it survives the suffix scan, the
            ' whole text is converted as a plain number further down.
            Dim dWert As Double = -1.0E+300
            Dim Einheit As String = ""
            ' SI prefix multiplier found on the unit suffix; 1.0 means no prefix. Each unit case
            ' decides whether it applies Basis, Basis squared, Basis cubed or ignores it.
            Dim Basis As Double = 1.0
            ' Default category for plain numbers; every recognised unit overwrites it, and callers
            ' read it to learn what kind of quantity came back.
            Einheitensystem = Einheiten.Zahlensystem

            Dim AktWert As String = Value
            'Ist es eine binäre Zahl (kann auch ein integer sein)
            If AktWert.Length > 2 Then
                Select Case AktWert.Substring(0, 2).ToLower
                    Case "0x"
                        AktWert = AktWert.Substring(2)
                        AktWert = BaseConvert(AktWert, 16, 10)
                    Case "0b"
                        AktWert = AktWert.Substring(2)
                        AktWert = BaseConvert(AktWert, 2, 10)
                    Case "0o"
                        AktWert = AktWert.Substring(2)
                        AktWert = BaseConvert(AktWert, 8, 10)
                End Select
            End If

            'Ist sie im Hexadezimalsystem?
            If AktWert.Length > 1 And Not AktWert.Contains("heute") Then
                Select Case AktWert.Substring(0, 1).ToLower
                    Case "h"
                        AktWert = AktWert.Substring(1)
                        AktWert = BaseConvert(AktWert, 16, 10)
                    Case "%"
                        AktWert = AktWert.Substring(1)
                        AktWert = BaseConvert(AktWert, 2, 10)
                    Case "b"
                        AktWert = AktWert.Substring(1)
                        AktWert = BaseConvert(AktWert, 2, 10)
                    Case "@"
                        AktWert = AktWert.Substring(1)
                        AktWert = BaseConvert(AktWert, 8, 10)
                    Case "'"
                        AktWert = AktWert.Substring(1)
                        AktWert = BaseConvert(AktWert, 8, 10)
                    Case "0"
                        ' A leading zero means octal, as in "017", unless it is followed by a
                        ' comma or dot, so "0,5" and "0.5" stay decimal. Substring(1, 1) is in
                        ' range because the length is at least 2 here.
                        If AktWert.Substring(1, 1) <> "," And AktWert.Substring(1, 1) <> "." Then

                            AktWert = AktWert.Substring(1)
                            AktWert = BaseConvert(AktWert, 8, 10)
                        End If
                End Select
            End If

            ' Only a nonzero imaginary part ends the function here. For real input this result is
            ' discarded, because zw is replaced by the date check on the next test.
            zw = IstKomplex(AktWert)
            If zw.Zahl.Imaginary <> 0 Then
                zw.einheit = ""
                ConvertNumber = zw
                Einheitensystem = Einheiten.Komplex
                Exit Function
            End If
            ' IstEinDatum replaces zw entirely, so from here on zw starts from whatever that call
            ' returned.
            zw = IstEinDatum(AktWert)

            If zw.isZeit Then
                Einheitensystem = Einheiten.datum
                ' JD_Berechnen works on the modDatum day, month and year globals, so they must be
                ' filled before the call. Its m_JD result becomes the value, in unit "jd".
                modDatum.m_Tag = zw.Zeit.Tag
                modDatum.m_Monat = zw.Zeit.Monat
                modDatum.m_Jahr = zw.Zeit.Jahr
                JD_Berechnen()
                zw.isZeit = True
                zw.wert = m_JD
                zw.Zahl = New Complex(zw.wert, 0)
                zw.einheit = "jd"
                ConvertNumber = zw
                Exit Function
            End If
            ' Underscore fractions. "3_4" gives 0.75 with zähler 3 and nenner 4. "1_1_2" is a
            ' mixed number: wert 1 + 1/2 = 1.5, nenner 2, zähler 1*2+1 = 3. Unlike the colon ratio
            ' below, the fraction is not reduced.
            If AktWert.IndexOf("_") <> -1 Then
                Dim teil() As String
                teil = AktWert.Split("_")
                If teil.GetUpperBound(0) = 1 Then
                    zw.wert = CDbl(teil(0)) / CDbl(teil(1))
                    zw.zähler = CDbl(teil(0))
                    zw.nenner = CDbl(teil(1))

                End If
                If teil.GetUpperBound(0) = 2 Then
                    zw.wert = CDbl(teil(0)) + CDbl(teil(1)) / CDbl(teil(2))


                    zw.nenner = CDbl(teil(2))
                    zw.zähler = CDbl(teil(0)) * CDbl(teil(2)) + CDbl(teil(1))
                End If
                Einheitensystem = Einheiten.Zahlensystem
                zw.einheit = ""
                zw.Zahl = New Complex(zw.wert, 0)
                zw.isBruch = True
                ConvertNumber = zw

                Exit Function
            End If

            'Ist es vielleicht in grad?
            AktWert = AktWert.Replace(".", "")
            Dim anz As Integer = AktWert.Length
            ' Leaving here returns the function's unassigned return value, not zw, because
            ' ConvertNumber has not been set yet.
            If anz = 0 Then Exit Function
            Dim ZeichenVorneNumber As String = AktWert.Substring(0, 1)
            ' A token starting with neither a digit nor a minus sign gets an implicit count of 1.
            ' For example, "km" becomes "1km" and "ostern" becomes "1ostern", so the suffix scan
            ' always finds a number.
            If AscW(ZeichenVorneNumber) < 48 Or AscW(ZeichenVorneNumber) > 57 Then
                If AscW(ZeichenVorneNumber) <> 45 Then
                    AktWert = "1" & AktWert
                    anz = AktWert.Length
                End If
            End If
            ' Celsius temperatures are kept away from the degree parser, which would otherwise
            ' read their ° sign as an angle. GradInGradKommaUmwandeln returns "---" when the text
            ' is not degree notation; any other result is taken as radians.
            If AktWert.IndexOf("°C") = -1 Then
                Dim tmp As String = GradInGradKommaUmwandeln(AktWert)
                If tmp <> "---" Then
                    Einheitensystem = Einheiten.Winkel
                    zw.wert = Convert.ToDouble(tmp)
                    zw.Zahl = New Complex(zw.wert, 0)
                    zw.einheit = "rad"
                    ConvertNumber = zw
                    Exit Function
                End If
            End If

            ' Text containing these letter groups skips the time parser, so units such as "sm" and
            ' "ha" reach the unit table instead of being read as times. A "---" result means the
            ' text is not a time.
            If AktWert.IndexOf("sm") = -1 And AktWert.IndexOf("ha") = -1 And AktWert.IndexOf("sqr") = -1 Then
                Dim tmp As String = ZeitInSekundenUmwandeln(AktWert)
                If tmp <> "---" Then
                    Einheitensystem = Einheiten.zeit
                    zw.wert = Convert.ToDouble(tmp)
                    zw.Zahl = New Complex(zw.wert, 0)
                    zw.einheit = "s"
                    ConvertNumber = zw
                    Exit Function
                Else
                    ' A colon that is not a time is read as a ratio: "3:4" sets zähler 3 and
                    ' nenner 4, and BruchKürzen reduces the pair.
                    If AktWert.IndexOf(":") <> -1 Then

                        Dim Teil() As String
                        Teil = AktWert.Split(":")
                        Einheitensystem = Einheiten.Zahlensystem
                        zw.zähler = CDbl(Teil(0))
                        zw.nenner = CDbl(Teil(1))
                        zw = BruchKürzen(zw)
                        zw.einheit = ""
                        ConvertNumber = zw
                        Exit Function
                    End If
                End If
            End If

            Dim wert As String = ""
            ' These suffixes end in the digit 0, so the digit scan below would cut them at that 0.
            ' They are split off as two characters instead: "2c0" gives number 2 and unit "c0". At
            ' least three characters are needed to leave a number in front.
            If anz >= 3 Then
                wert = AktWert.Substring(anz - 2)
            End If
            If wert = "c0" Or wert = "e0" Or wert = "T0" Then
                Einheit = wert
                dWert = Convert.ToDouble(AktWert.Substring(0, anz - 2))
            Else
                ' Scans from the right for the last ASCII digit. Everything after it is the unit
                ' and everything up to it is the number: "12,5km" splits into "12,5" and "km".
                ' Superscripts such as ² are not ASCII digits, so "5m²" keeps "m²" as its unit.
                Dim i As Integer = anz
                While (i >= 1)
                    wert = AktWert.Substring(i - 1, 1)
                    If AscW(wert) > 47 And AscW(wert) < 58 Then
                        Einheit = AktWert.Substring(i).Trim
                        If i > 0 Then
                            dWert = Convert.ToDouble(AktWert.Substring(0, i))
                        End If
                        Exit While
                    End If
                    i -= 1
                End While

            End If
            ' Still the sentinel only when no digit was found, for example "-km"; converting that
            ' whole text then throws and ends in the catch block.
            If dWert = -1.0E+300 Then
                dWert = Convert.ToDouble(AktWert)
            End If

            ' One-character units never lose a prefix, which keeps "m", "g", "d", "a" and similar
            ' from being read as SI prefixes.
            If Einheit.Length > 1 Then

                ' Names listed in testeinheiten or testeinheit2 are taken as whole units. Any
                ' other name has its first letter tried as an SI prefix, so a case label such as
                ' "min", "MiB" or "psi" is reached only if it appears in one of the lists. The
                ' search wraps the name in commas, and an index below 1 counts as absent.
                If testeinheiten.IndexOf("," & Einheit & ",") < 1 And testeinheit2.IndexOf("," & Einheit & ",") < 1 Then
                    Select Case Einheit.Substring(0, 1)
                        Case "y"
                            Basis = 1.0E-24
                        Case "z"
                            Basis = 1.0E-21
                        Case "a"
                            Basis = 1.0E-18
                        Case "f"
                            Basis = 1.0E-15
                        Case "p"
                            Basis = 1.0E-12
                        Case "n"
                            Basis = 1.0E-09
                        Case "µ"
                            Basis = 0.000001
                        Case "m"
                            Basis = 0.001
                        Case "d"
                            Basis = 0.1
                        Case "c"
                            Basis = 0.01
                        Case "k"
                            Basis = 1000.0
                        Case "M"
                            Basis = 1000000.0
                        Case "G"
                            Basis = 1000000000.0
                        Case "T"
                            Basis = 1.0E+12
                        Case "P"
                            Basis = 1.0E+15
                        Case "E"
                            Basis = 1.0E+18
                        Case "Z"
                            Basis = 1.0E+21
                        Case "Y"
                            Basis = 1.0E+24

                        Case Else
                            Basis = 1.0

                    End Select

                    ' Strip the prefix letter only when it matched, so "km" becomes "m" with Basis
                    ' 1000, while "Ohm" stays whole.
                    If Basis <> 1.0 Then
                        Einheit = Einheit.Substring(1)
                    End If

                End If

            End If
            Select Case Einheit
                Case "jd"
                    Einheitensystem = Einheiten.datum
                    zw.wert = dWert
                    Einheit = "jd"
                Case "ostern", "easter"
                    ' SetzeAufHeute fills the modDatum globals with today's date before the Easter
                    ' calculation uses them. The resulting day, month, year and Julian day are
                    ' then copied into zw.
                    SetzeAufHeute()
                    Berechne_Ostersonntag()
                    zw.wert = m_JD
                    zw.Zeit.Tag = m_Tag
                    zw.Zeit.Monat = m_Monat
                    zw.Zeit.Jahr = m_Jahr
                    zw.isZeit = True
                    Einheit = "jd"
                    Einheitensystem = Einheiten.datum
                Case "heute", "today"
                    SetzeAufHeute()
                    zw.wert = m_JD
                    zw.Zeit.Tag = m_Tag
                    zw.Zeit.Monat = m_Monat
                    zw.Zeit.Jahr = m_Jahr
                    zw.isZeit = True
                    Einheit = "jd"
                    Einheitensystem = Einheiten.datum
                ' Percent is stored as a share of one under unit "$": "25%" gives 0.25.
                Case "%"
                    Einheitensystem = Einheiten.Prozent
                    zw.wert = dWert / 100.0
                    Einheit = "$"
                Case "$" 'Anteil an Eins
                    Einheitensystem = Einheiten.Prozent
                    zw.wert = dWert
                    Einheit = "$"
                ' A trailing square or cube sign raises the plain number itself: "3²" gives 9 and
                ' "2³" gives 8, both without a unit.
                Case "²"
                    Einheitensystem = Einheiten.Zahlensystem
                    zw.wert = dWert * dWert
                    Einheit = ""
                Case "³"
                    Einheitensystem = Einheiten.Zahlensystem
                    zw.wert = dWert * dWert * dWert
                    Einheit = ""
                Case "Ohm"
                    Einheitensystem = Einheiten.Widerstand
                    zw.wert = dWert * Basis
                    Einheit = "Ohm"
                Case "A"
                    Einheitensystem = Einheiten.Stromstärke
                    zw.wert = dWert * Basis
                    Einheit = "A"
                Case "V"
                    Einheitensystem = Einheiten.Spannung
                    zw.wert = dWert * Basis
                    Einheit = "V"
                Case "C"
                    Einheitensystem = Einheiten.Ladung
                    zw.wert = dWert * Basis
                    Einheit = "C"
                ' Ampere-hours become coulombs through 3600 s per hour; with a milli prefix,
                ' "2000mAh" gives 2000*3600*0.001 = 7200 C.
                Case "Ah"
                    Einheitensystem = Einheiten.Ladung
                    zw.wert = dWert * 3600 * Basis
                    Einheit = "C"

                Case "m/s²"
                    Einheitensystem = Einheiten.Beschleunigung
                    zw.wert = dWert * Basis
                    Einheit = "m/s²"
                Case "ft/s²"
                    Einheitensystem = Einheiten.Beschleunigung
                    zw.wert = dWert * 0.3048
                    Einheit = "m/s²"
                Case "Gal"
                    Einheitensystem = Einheiten.Beschleunigung
                    zw.wert = dWert / 100 * Basis
                    Einheit = "m/s²"
                Case "gn" ' Normfallbeschleunigung
                    Einheitensystem = Einheiten.Beschleunigung
                    zw.wert = dWert * Const_Normfallbeschleunigung_gn
                    Einheit = "m/s²"

                Case "Zoll"
                    Einheitensystem = Einheiten.laenge
                    zw.wert = dWert * 0.0254
                    Einheit = "m"
                Case "AE", "AU"
                    Einheitensystem = Einheiten.laenge
                    zw.wert = dWert * 149597870691.0 * Basis
                    Einheit = "m"
                Case "ly", "Lj", "lj", "lyr"
                    Einheitensystem = Einheiten.laenge
                    zw.wert = dWert * 9.4607304725808E+15 * Basis
                    Einheit = "m"
                Case "pc"
                    Einheitensystem = Einheiten.laenge
                    zw.wert = dWert * 3.0856776E+16 * Basis
                    Einheit = "m"
                Case "in", "inch"
                    Einheitensystem = Einheiten.laenge
                    zw.wert = dWert * 0.0254 * Basis
                    Einheit = "m"
                Case "ft"
                    Einheitensystem = Einheiten.laenge
                    zw.wert = dWert * 0.3048 * Basis
                    Einheit = "m"
                Case "yd"
                    Einheitensystem = Einheiten.laenge
                    zw.wert = dWert * 0.9144 * Basis
                    Einheit = "m"
                Case "mi"
                    Einheitensystem = Einheiten.laenge
                    zw.wert = dWert * 1609.344 * Basis
                    Einheit = "m"
                Case "sm"
                    Einheitensystem = Einheiten.laenge
                    zw.wert = dWert * 1852.0 * Basis
                    Einheit = "m"
                Case "''"
                    Einheitensystem = Einheiten.laenge
                    zw.wert = dWert * 0.0254 * Basis
                    Einheit = "m"
                Case "m"
                    Einheitensystem = Einheiten.laenge
                    zw.wert = dWert * Basis
                    Einheit = "m"

                ' Area and volume apply the prefix squared or cubed: "5km²" gives 5*1000^2 = 5e6
                ' m², and "2dm³" gives 2*0.1^3 = 0.002 m³.
                Case "m²"
                    Einheitensystem = Einheiten.Flaeche
                    zw.wert = dWert * Basis ^ 2
                    Einheit = "m²"
                Case "ha"
                    Einheitensystem = Einheiten.Flaeche
                    zw.wert = dWert * 10000 * Basis ^ 2
                    Einheit = "m²"


                Case "m³"
                    Einheitensystem = Einheiten.Volumen
                    zw.wert = dWert * Basis ^ 3
                    Einheit = "m³"
                ' Litres apply the prefix linearly and then divide by 1000: "250ml" gives
                ' 250*0.001/1000 = 2.5e-4 m³.
                Case "l"
                    Einheitensystem = Einheiten.Volumen
                    zw.wert = dWert * Basis / 1000
                    Einheit = "m³"

                ' Several units here ignore Basis, such as Pfund, Zentner and the pressure units
                ' without it, so any prefix on them is dropped after being stripped.
                Case "Pfund", "pf"
                    Einheitensystem = Einheiten.Masse
                    zw.wert = dWert * 0.5
                    Einheit = "kg"
                Case "Zentner"
                    Einheitensystem = Einheiten.Masse
                    zw.wert = dWert * 50
                    Einheit = "kg"
                Case "lb", "pd"
                    Einheitensystem = Einheiten.Masse
                    zw.wert = dWert * 0.45359237 * Basis
                    Einheit = "kg"
                Case "dr"
                    Einheitensystem = Einheiten.Masse
                    zw.wert = dWert * 1.7718451953125 / 1000 * Basis
                    Einheit = "kg"
                Case "oz"
                    Einheitensystem = Einheiten.Masse
                    zw.wert = dWert * 28.349523125 / 1000 * Basis
                    Einheit = "kg"
                Case "kt", "Kt", "ct"
                    Einheitensystem = Einheiten.Masse
                    zw.wert = dWert * 0.0002 * Basis
                    Einheit = "kg"
                Case "t"
                    Einheitensystem = Einheiten.Masse
                    zw.wert = dWert * 1000 * Basis
                    Einheit = "kg"
                Case "g"
                    Einheitensystem = Einheiten.Masse
                    zw.wert = dWert / 1000 * Basis
                    Einheit = "kg"
                Case "k"
                    Einheitensystem = Einheiten.Masse
                    zw.wert = dWert * 0.0002
                    Einheit = "kg"

                'Druck
                Case "mmHg"
                    Einheitensystem = Einheiten.Druck
                    zw.wert = dWert * 133.32
                    Einheit = "Pa"
                Case "Torr"
                    Einheitensystem = Einheiten.Druck
                    zw.wert = dWert * 133.32
                    Einheit = "Pa"
                Case "bar"
                    Einheitensystem = Einheiten.Druck
                    zw.wert = dWert * Basis * 100000.0
                    Einheit = "Pa"
                Case "mWS"
                    Einheitensystem = Einheiten.Druck
                    zw.wert = dWert * Const_Normfallbeschleunigung_gn * 1000.0
                    Einheit = "Pa"
                Case "atm"
                    Einheitensystem = Einheiten.Druck
                    zw.wert = dWert * 101330.0
                    Einheit = "Pa"
                Case "psi"
                    Einheitensystem = Einheiten.Druck
                    zw.wert = dWert * 6894.8
                    Einheit = "Pa"
                Case "at"
                    Einheitensystem = Einheiten.Druck
                    zw.wert = dWert * Const_Normfallbeschleunigung_gn * 10000.0
                    Einheit = "Pa"
                Case "Pa"
                    Einheitensystem = Einheiten.Druck
                    zw.wert = dWert * Basis
                    Einheit = "Pa"

                Case "gTNT"
                    Einheitensystem = Einheiten.Energie
                    zw.wert = dWert * Basis * 4184
                    Einheit = "J"
                Case "tTNT"
                    Einheitensystem = Einheiten.Energie
                    zw.wert = dWert * Basis * 4184 * 1000 * 1000
                    Einheit = "J"
                Case "SKE"
                    Einheitensystem = Einheiten.Energie
                    zw.wert = dWert * 29300000.0
                    Einheit = "J"
                Case "cal" 'cal. bei 15°C
                    Einheitensystem = Einheiten.Energie
                    zw.wert = dWert * 4.19 * Basis
                    Einheit = "J"
                Case "Wh"
                    Einheitensystem = Einheiten.Energie
                    zw.wert = dWert * Basis * 3600
                    Einheit = "J"
                Case "RÖE"
                    Einheitensystem = Einheiten.Energie
                    zw.wert = dWert * 41868000.0
                    Einheit = "J"
                Case "Nm"
                    Einheitensystem = Einheiten.Energie
                    zw.wert = dWert * Basis
                    Einheit = "J"
                Case "Ws"
                    Einheitensystem = Einheiten.Energie
                    zw.wert = dWert * Basis
                    Einheit = "J"
                Case "eV"
                    Einheitensystem = Einheiten.Energie
                    zw.wert = dWert * Basis * 1.602E-19
                    Einheit = "J"
                Case "ÖE", "oe"
                    Einheitensystem = Einheiten.Energie
                    zw.wert = dWert * 41868000.0
                    Einheit = "J"
                Case "J"
                    Einheitensystem = Einheiten.Energie
                    zw.wert = dWert * Basis
                Case "g/cm³"
                    Einheitensystem = Einheiten.Dichte
                    zw.wert = dWert * 1000 * Basis
                    Einheit = "kg/m³"
                Case "g/m³"
                    Einheitensystem = Einheiten.Dichte
                    zw.wert = dWert / 1000 * Basis
                    Einheit = "kg/m³"
                Case "g/l"
                    Einheitensystem = Einheiten.Dichte
                    zw.wert = dWert * Basis
                    Einheit = "kg/m³"

                Case "mi/h"
                    Einheitensystem = Einheiten.Geschwindigkeit
                    zw.wert = dWert * 0.4474
                    Einheit = "m/s"
                Case "mi/s"
                    Einheitensystem = Einheiten.Geschwindigkeit
                    zw.wert = dWert * 0.4474 * 3600
                    Einheit = "m/s"
                Case "m/s"
                    Einheitensystem = Einheiten.Geschwindigkeit
                    zw.wert = dWert * Basis
                    Einheit = "m/s"
                Case "m/h"
                    Einheitensystem = Einheiten.Geschwindigkeit
                    zw.wert = dWert / 3600 * Basis
                    Einheit = "m/s"
                ' Beaufort force to wind speed through 0.836·B^1.5: 4 Bft gives 0.836*8 = 6.688
                ' m/s.
                Case "Bft"
                    Einheitensystem = Einheiten.Geschwindigkeit
                    zw.wert = 0.836 * dWert ^ (1.5)
                    Einheit = "m/s"
                Case "bft"
                    Einheitensystem = Einheiten.Geschwindigkeit
                    zw.wert = 0.836 * dWert ^ (1.5)
                    Einheit = "m/s"
                Case "mph"
                    Einheitensystem = Einheiten.Geschwindigkeit
                    zw.wert = dWert * 0.4474
                    Einheit = "m/s"
                Case "mps"
                    Einheitensystem = Einheiten.Geschwindigkeit
                    zw.wert = dWert * 0.4474 * 3600
                    Einheit = "m/s"
                ' Knots use 1.852 km/h per knot divided by 3.6 to reach m/s; 10 kn gives about
                ' 5.14 m/s.
                Case "kn"
                    Einheitensystem = Einheiten.Geschwindigkeit
                    zw.wert = dWert * 1.852 / 3.6
                    Einheit = "m/s"
                Case "min"
                    Einheitensystem = Einheiten.zeit
                    zw.wert = dWert * 60
                    Einheit = "s"
                Case "Ma"
                    Einheitensystem = Einheiten.zeit
                    zw.wert = dWert * 86400 * 365250000.0
                    Einheit = "s"
                Case "Ga"
                    Einheitensystem = Einheiten.zeit
                    zw.wert = dWert * 86400 * 365250000000.0
                    Einheit = "s"
                Case "s"
                    Einheitensystem = Einheiten.zeit
                    zw.wert = dWert
                    Einheit = "s"
                Case "h"
                    Einheitensystem = Einheiten.zeit
                    zw.wert = dWert * 3600
                    Einheit = "s"
                Case "d"
                    Einheitensystem = Einheiten.zeit
                    zw.wert = dWert * 86400
                    Einheit = "s"
                Case "a"
                    Einheitensystem = Einheiten.zeit
                    zw.wert = dWert * 86400 * 365.25
                    Einheit = "s"
                ' Information units end in bytes; binary prefixes use powers of 1024, so "2MiB"
                ' gives 2*1024^2 = 2097152 B.
                Case "B"
                    zw.wert = dWert * Basis
                    Einheitensystem = Einheiten.Informatik_Byte
                Case "KiB"
                    zw.wert = dWert * 1024.0
                    Einheitensystem = Einheiten.Informatik_Byte
                    Einheit = "B"
                Case "MiB"
                    zw.wert = dWert * 1024.0 ^ 2
                    Einheitensystem = Einheiten.Informatik_Byte
                    Einheit = "B"
                Case "GiB"
                    zw.wert = dWert * 1024.0 ^ 3
                    Einheitensystem = Einheiten.Informatik_Byte
                    Einheit = "B"
                Case "TiB"
                    zw.wert = dWert * 1024.0 ^ 4
                    Einheitensystem = Einheiten.Informatik_Byte
                    Einheit = "B"
                Case "PiB"
                    zw.wert = dWert * 1024.0 ^ 5
                    Einheitensystem = Einheiten.Informatik_Byte
                    Einheit = "B"
                Case "nit"
                    zw.wert = dWert * 0.180336880111121
                    Einheitensystem = Einheiten.Informatik_Byte
                    Einheit = "B"
                Case "nat"
                    zw.wert = dWert * 0.180336880111121
                    Einheitensystem = Einheiten.Informatik_Byte
                    Einheit = "B"

                Case "nib"
                    zw.wert = dWert * 0.5
                    Einheitensystem = Einheiten.Informatik_Byte
                    Einheit = "B"
                Case "trit"
                    zw.wert = dWert * 0.198120312590145
                    Einheitensystem = Einheiten.Informatik_Byte
                    Einheit = "B"
                Case "rad"
                    Einheitensystem = Einheiten.Winkel
                    zw.wert = dWert
                    Einheit = "rad"
                Case "gon", "grad"
                    Einheitensystem = Einheiten.Winkel
                    zw.wert = dWert * Const_Kreiszahl_Pi / 200
                    Einheit = "rad"
                ' Degrees become radians through pi/180: "180°" gives pi.
                Case "°"
                    zw.wert = dWert * Const_Kreiszahl_Pi / 180
                    Einheit = "rad"
                Case "°C"
                    zw.wert = dWert
                    Einheitensystem = Einheiten.Temperatur
                Case "°F"
                    zw.wert = (dWert - 32) * 5 / 9
                    Einheitensystem = Einheiten.Temperatur
                    Einheit = "°C"
                Case "K"
                    zw.wert = dWert + Const_Nullpunkt_T0
                    Einheitensystem = Einheiten.Temperatur
                    Einheit = "°C"
                Case "PS"
                    Einheitensystem = Einheiten.Leistung
                    zw.wert = dWert * 736
                    Einheit = "W"
                Case "W"
                    Einheitensystem = Einheiten.Leistung
                    zw.wert = dWert * Basis
                    Einheit = "W"
                Case "kp"
                    Einheitensystem = Einheiten.Kraft
                    zw.wert = dWert * 9.81
                    Einheit = "N"
                Case "N"
                    Einheitensystem = Einheiten.Kraft
                    zw.wert = dWert * Basis
                    Einheit = "N"
                Case "lx", "Lux", "lux"
                    Einheitensystem = Einheiten.Lux
                    zw.wert = dWert * Basis
                    Einheit = "lx"
                Case "ph"
                    Einheitensystem = Einheiten.Lux
                    zw.wert = dWert * 10000
                    Einheit = "lx"
                Case "cd"
                    Einheitensystem = Einheiten.Lichtstärke
                    zw.wert = dWert
                Case "lm"
                    Einheitensystem = Einheiten.Lichtstärke
                    zw.wert = dWert
                Case "Hz"
                    Einheitensystem = Einheiten.Frequenz
                    zw.wert = dWert
                ' The number is handed to Factorial and the result carries no unit.
                Case "!"
                    Einheitensystem = Einheiten.Zahlensystem
                    zw.wert = Factorial(dWert)
                    Einheit = ""
                Case Else

                    Einheitensystem = Einheiten.Zahlensystem
                    ' Unknown suffixes are looked up by symbol in Konstanten from index 0 through
                    ' Konstanten_Anzahl inclusive. A hit multiplies Basis by the constant's value
                    ' and takes over its unit, so "3c0" gives 3 times the value stored under "c0".
                    ' An entry whose value is 0 stops the search without being applied, and an
                    ' unmatched suffix stays as the unit text with the value dWert*Basis.
                    For i = 0 To Konstanten_Anzahl
                        If Einheit = Konstanten(i).Symbol Then
                            If Konstanten(i).Value = 0 Then Exit For
                            Basis *= Konstanten(i).Value
                            Einheit = Konstanten(i).Einheit
                            Exit For

                        End If
                    Next
                    If Basis = 0 Then Basis = 1
                    zw.wert = dWert * Basis

            End Select
            ' Cases that do not reassign Einheit, such as "B", "J", "°C", "cd", "lm" and "Hz",
            ' keep the suffix exactly as typed.
            zw.einheit = Einheit

        Catch ex As Exception
            zw.wert = 0
            zw.einheit = ""
        End Try
        ' Every path that reaches the end, including failures, rebuilds Zahl from wert with a zero
        ' imaginary part.
        zw.Zahl = New Complex(zw.wert, 0)
        ConvertNumber = zw
    End Function

End Module
