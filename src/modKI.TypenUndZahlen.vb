' Converts between text and numbers for the calculation code: the enum lists unit categories, four
' structures hold formula areas, variables, formulas and symbol assignments, and the functions
' parse strings into VektorBerechnung.Zahlenwert values and format numbers back to text. The
' parsers cover complex numbers, dates, degree-minute-second angles, clock times and numbers in
' any base from 2 to 36. The number helpers do digit sums, factorials, greatest common divisors,
' least common multiples and fraction reduction. BruchKürzen and KGV both rely on GGTeiler, and
' Vorsatz_Faktor and Vorsatz_Buchstabe share one index scheme from 0 to 18. Most parsers catch
' every exception and return a fallback instead of throwing: "---", a zero complex number, "0" or
' the unchanged input.
Imports System.Numerics
Partial Module modKI

    ''' <summary>
    ''' Members have no explicit values, so each value is its position counted from 0: Zahlensystem
    ''' is 0 and Vektor is 31. Inserting or moving a member shifts the value of every member after
    ''' it.
    ''' </summary>
    Public Enum Einheiten As Integer
        'UNBEDINGT die Sortierung erhalten !!!!!!!!!
        Zahlensystem
        Temperatur
        Informatik_Byte
        laenge
        Flaeche
        Volumen
        Winkel
        Geschwindigkeit
        Masse
        Druck
        Energie
        Leistung
        Kraft
        zeit
        datum
        Dichte
        YesNo
        Prozent
        text
        Text_Dreieck
        Farbe
        Lux
        Lichtstärke
        Lichtstrom
        Beschleunigung
        Ladung
        Stromstärke
        Spannung
        Widerstand
        Frequenz
        Komplex
        Vektor

    End Enum
    Public Structure dt_Gebiete
        'enthält Infos und Struktur für ein Gebiet (besteht aus Formeln)
        Public Gebiet As String
        ''' <summary>
        ''' As a Structure field, this array is Nothing until it is ReDim'ed; AnzahlFormeln is a
        ''' separate count and is not derived from the array length.
        ''' </summary>
        Public Formeln() As dt_Formel
        Public AnzahlFormeln As Integer
        Public benutzen As Boolean
        Public Treffer As Integer
        Public tatsächlichVerwendet As Integer
        ''' <summary>
        ''' FormelName and FormelLösung are two separate arrays with no link between them in the
        ''' structure itself.
        ''' </summary>
        Public FormelName() As String
        Public FormelLösung() As String
    End Structure
    Public Structure dt_Variablen
        Public Symbol As String
        Public Name As String
        Public Einheit As String
        Public Wert As VektorBerechnung.Zahlenwert
        Public gefunden As Boolean
        Public Vorgegeben As Boolean 'Variable kommt in der Aufgabe vor
    End Structure
    Public Structure dt_Formel
        Public Tafelwerk As String
        Public AnzahlVariablen As Integer
        Public Name As String
        Public Gebiet As String
        Public EinheitErgebnis As String
        Public Verwendet As Boolean
        Public umgestellt As Boolean
    End Structure
    Public Structure dt_Zuordnungen
        Public Symbole As String
        Public Gebiet As String
        Public benutzen As Boolean
    End Structure

    ''' <summary>
    ''' Recurses down by 1 until x drops below 2, so non-integer inputs also work: 3.5 gives 3.5 *
    ''' 2.5 * 1.5 * 1 = 13.125. Any x below 2, including negatives, returns 1.
    ''' </summary>
    Function Factorial(ByVal x As Double) As Double 'Funktion der Fakultät von x
        Try

            If x < 2 Then
                Factorial = 1
                Exit Function
            Else
                Return x * Factorial(x - 1) 'eigentliche Fakultäts-Funktion
            End If
        Catch ov As OverflowException
            Factorial = 0
        End Try
    End Function
    ''' <summary>
    ''' Parses text of the form a+bi, bi or i into ret.Zahl; any input it cannot parse gives 0+0i.
    ''' </summary>
    Function IstKomplex(wert As String) As VektorBerechnung.Zahlenwert
        'Beispiele :        1.2i         13i       1.3e-10+3.9712e-7i
        '                   i             1.13
        '                   1-2i           -3i
        Dim ret As New VektorBerechnung.Zahlenwert With {.Zahl = New Complex(0, 0)}
        Try
            Select Case wert
                Case ""
                    ret.Zahl = New Complex(0, 0)
                    Return ret
                Case "i", "I"
                    ret.Zahl = New Complex(0, 1)
                    Return ret

            End Select
            ' At most one opening and one closing bracket are stripped, so "(1+2i)" is parsed as
            ' "1+2i".
            If wert.Substring(0, 1) = "(" Then wert = wert.Substring(1) 'eine Klammer am Anfang entfernen
            If wert.Substring(wert.Length - 1, 1) = ")" Then wert = wert.Substring(0, wert.Length - 1) 'eine Klammer am Ende entfernen
            ' Only strings that contain "i" are parsed; a plain real number such as "1.13" falls
            ' through to the zero result further down.
            If wert.Contains("i") Then

                ' Each minus becomes "+-" so that the split on "+" keeps signs on the parts, and
                ' the exponent forms are turned back. For example, "1.3e-10+3.9712e-7i" briefly
                ' becomes "1.3e+-10+3.9712e+-7i", then returns to its original form.
                wert = wert.Replace("-", "+-").Replace("e+-", "e-").Replace("E+-", "E-") 'Vorzeichen übertragen, nicht im Exponenten
                ' A leading minus would otherwise leave an empty first part. For example, "-3i"
                ' becomes "+-3i" and is restored here to "-3i".
                If wert.Substring(0, 2) = "+-" Then wert = "-" & wert.Substring(2) 'Minus am Anafang korrigieren

                Dim temp As String() = wert.Split("+")
                ' One part means a purely imaginary number: "13i" becomes "13", giving 0+13i.
                If temp.Count = 1 Then
                    temp(0) = temp(0).Replace("i", Nothing)
                    If isNumeric(temp(0)) = True Then
                        'einfacher imaginärer wert
                        ret.Zahl = New Complex(0, Convert.ToDouble(temp(0)))
                    Else
                        ret.Zahl = New Complex(0, 0)
                    End If
                ElseIf temp.Count = 2 Then
                    ' Either part may carry the "i". For example, "2i+3" takes this branch and
                    ' gives 3+2i, while "1-2i" takes the next one and gives 1-2i.
                    If temp(0).Contains("i") Then
                        temp(0) = temp(0).Replace("i", Nothing)
                        If isNumeric(temp(0)) = True Then
                            ret.Zahl = New Complex(Convert.ToDouble(temp(1)), Convert.ToDouble(temp(0)))
                        Else
                            ret.Zahl = New Complex(0, 0)
                        End If
                    End If
                    If temp(1).Contains("i") Then
                        temp(1) = temp(1).Replace("i", Nothing)
                        If isNumeric(temp(0)) = True Then
                            ret.Zahl = New Complex(Convert.ToDouble(temp(0)), Convert.ToDouble(temp(1)))
                        Else
                            ret.Zahl = New Complex(0, 0)
                        End If
                    End If
                Else
                    ret.Zahl = New Complex(0, 0)
                End If
            Else
                ret.Zahl = New Complex(0, 0)
            End If
        Catch ex As Exception
            ret.Zahl = New Complex(0, 0)
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Reads two formats into ret.Zeit. The first is day, month and year counts, each followed by
    ''' D, M or Y: "3D2M1Y" gives Tag 3, Monat 2, Jahr 1. The second is a dotted date, "24.12.2020".
    ''' isZeit tells the caller whether either format matched.
    ''' </summary>
    Public Function IstEinDatum(strText As String) As VektorBerechnung.Zahlenwert
        Dim ret As VektorBerechnung.Zahlenwert
        ret.isZeit = False
        Dim datum As String
        Dim gefunden As Boolean = False
        Try
            If strText.Contains("D") Or strText.Contains("M") Or strText.Contains("Y") Then
                'Anzahl Tage seit irgendeinem Datum

                Dim lastPos As Integer = 0
                Dim Tage As Long
                Dim Monate As Long
                Dim Jahre As Long
                ' Each letter takes the digits between the previous letter and itself, so the
                ' order of D, M and Y is free. Any characters after the last letter are ignored.
                For i = 0 To strText.Length - 1
                    datum = strText.Substring(i, 1)
                    Select Case datum
                        Case "D"
                            Tage = CLng(strText.Substring(lastPos, i - lastPos))
                            lastPos = i + 1
                        Case "M"
                            Monate = CLng(strText.Substring(lastPos, i - lastPos))
                            lastPos = i + 1
                        Case "Y"
                            Jahre = CLng(strText.Substring(lastPos, i - lastPos))
                            lastPos = i + 1
                    End Select
                Next

                ret.isZeit = True
                ret.Zeit.Tag = Tage
                ret.Zeit.Monat = Monate
                ret.Zeit.Jahr = Jahre
            End If
            ' The dotted format is checked second, so if both formats are present it overwrites
            ' the values from the letter format.
            If strText.Contains(".") Then
                'tag.monat.jahr
                Dim tempText As String() = strText.Split(".")
                ' The dotted form needs exactly three parts (upper bound 2); "1.5" has two parts
                ' and is left unset.
                If tempText.GetUpperBound(0) = 2 Then
                    ret.isZeit = True
                    ret.Zeit.Tag = CLng(tempText(0))
                    ret.Zeit.Monat = CLng(tempText(1))
                    ret.Zeit.Jahr = CLng(tempText(2))
                End If
            End If
        Catch ex As Exception
            ' A part that CLng cannot convert ends here; any Zeit fields already filled stay set,
            ' but isZeit is False.
            ret.isZeit = False
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' Adds every single character that isNumeric accepts: "1024" gives 1+0+2+4 = 7.
    ''' </summary>
    Function Quersumme(ByVal sZahl As String) As Long
        Dim i As Long
        Dim ret As Long
        For i = 0 To sZahl.Length - 1
            If isNumeric(sZahl.Substring(i, 1)) Then
                ret += CLng(sZahl.Substring(i, 1))
            End If
        Next
        Quersumme = ret
    End Function
    ''' <summary>
    ''' Divides the numerator and denominator by their common divisor, then fills wert, Zahl and
    ''' isBruch so the result can be used as an ordinary number too. For example, 6/8 gives a
    ''' divisor of 2, so the result is 3/4 with wert 0.75.
    ''' </summary>
    Function BruchKürzen(ByVal bruch As VektorBerechnung.Zahlenwert) As VektorBerechnung.Zahlenwert
        Dim faktor As Long
        Dim ret As New VektorBerechnung.Zahlenwert
        faktor = modKI.GGTeiler(CLng(bruch.zähler), CLng(bruch.nenner))
        ret.zähler = bruch.zähler / faktor
        ret.nenner = bruch.nenner / faktor
        ' GGTeiler can return a negative divisor: 3/-6 gets 3 and becomes 1/-2, which this step
        ' turns into -1/2 so that the sign always sits in the numerator.
        If ret.nenner < 0 Then
            '"- vorm bruch übernehmen
            ret.nenner = -1 * ret.nenner
            ret.zähler = -1 * ret.zähler
        End If
        ret.wert = ret.zähler / ret.nenner
        ret.Zahl = New Complex(ret.wert, 0)
        ret.isBruch = True
        Return ret
    End Function

    ''' <summary>
    ''' Euclid's algorithm; the result is the last non-zero remainder.
    ''' </summary>
    Function GGTeiler(ByVal z1 As Long, ByVal z2 As Long) As Long
        Dim Rest As Long

        ' After the swap z1 is the larger value, so the first Mod divides the larger by the
        ' smaller.
        If z1 < z2 Then
            Dim tmp As Long
            tmp = z2
            z2 = z1
            z1 = tmp
        End If

        If z2 <> 0 And z1 <> 0 Then
            Rest = z1 Mod z2
            If Rest = 0 Then
                GGTeiler = z2
            Else
                z1 = z2
                z2 = Rest
                ' Example 48 and 18: the first remainder is 12, then z1=18 and z2=12. The loop
                ' takes remainder 6 (z1=12, z2=6), then 12 Mod 6 is 0, so 6 is returned.
                Do While z1 Mod z2 <> 0
                    Rest = z1 Mod z2
                    z1 = z2
                    z2 = Rest
                Loop
                GGTeiler = Rest
            End If
        Else 'Wenn eine der beiden Zahlen = 0
            ' If one argument is zero, the other one after the swap is returned: (0, 5) gives 5.
            GGTeiler = z1
        End If
    End Function
    ''' <summary>
    ''' Divides before multiplying to keep the intermediate small: 4 and 6 give 4 \ 2 * 6 = 12.
    ''' </summary>
    Function KGV(ByVal z1 As Long, ByVal z2 As Long) As Long
        KGV = (z1 \ GGTeiler(z1, z2)) * z2
    End Function
    ''' <summary>
    ''' Splits the text form of d at the decimal sign and takes the fractional digits as a numerator
    ''' over a power of ten. It then reduces that fraction by the greatest common divisor and puts
    ''' the integer part in front.
    ''' </summary>
    Public Function Dec2Frac(ByVal d As Double) As String
        'berechnet und Formatiert Dezimale Brüche 1.5->1 1/2
        Dim decimalSign As String
        Dim faktor As Integer
        Dim zähler As Integer
        Dim nenner As Integer
        Dim Rest As Integer
        Dim tmp As Integer
        Dim ret As String
        Try


            ' ToString follows the current culture, so both "." and "," are accepted as the
            ' decimal sign; a number with neither, including exponent notation, is returned
            ' unchanged.
            If d.ToString.IndexOf(".") = -1 Then
                If d.ToString.IndexOf(",") = -1 Then
                    'keine zahl mit komma
                    Return d.ToString
                Else
                    decimalSign = ","
                End If
            Else
                decimalSign = "."
            End If


            ' The power of ten has one zero per fractional digit. With more than nine digits it no
            ' longer fits in an Integer, the conversion throws, and the Catch returns d.ToString.
            faktor = 1 * 10 ^ d.ToString.Split(decimalSign)(1).Length
            zähler = CInt(d.ToString.Split(decimalSign)(1))
            nenner = zähler
            Rest = faktor


            ' Euclid again; at the end nenner holds the divisor. For 1.5: zähler 5, faktor 10, and
            ' the divisor is 5, so the result is "1 1/2".
            Do While Rest <> 0
                tmp = Rest
                Rest = nenner Mod Rest
                nenner = tmp
            Loop
            ' The integer part keeps its sign, so -1.5 gives "-1 1/2"; a zero integer part is
            ' dropped, so 0.25 gives "1/4".
            ret = d.ToString.Split(decimalSign)(0) & " "
            If ret = "0 " Then 'führende Nulllen verjagen
                ret = ""
            End If
            Return ret & (zähler / nenner).ToString & "/" & (faktor / nenner).ToString
        Catch ex As Exception
            Return d.ToString
        End Try
    End Function
    Public Function FormatComplex(ByVal Zahl As Complex) As String
        'Zahl -> Text umwandeln
        Dim i As Double = Zahl.Real
        Dim j As Double = Zahl.Imaginary
        ' Parts smaller than 1E-6 are treated as zero, so rounding noise does not produce output
        ' like "2+1E-17i".
        If Math.Abs(i) < 0.000001 Then i = 0
        If Math.Abs(j) < 0.000001 Then j = 0

        ' A negative imaginary part brings its own minus sign: (1, -2) gives "1-2i", and (0, 1)
        ' gives "0+1i".
        If j = 0 Then
            Return i.ToString
        ElseIf Zahl.Imaginary > 0 Then
            Return i.ToString & "+" & j.ToString & "i"
        Else
            Return i.ToString & j.ToString & "i"
        End If
    End Function

    ''' <summary>
    ''' Indexes 0 to 18 give the decimal prefix factors from 1E-24 up to 1E+24. The matching letter
    ''' for the same index comes from Vorsatz_Buchstabe.
    ''' </summary>
    Public Function Vorsatz_Faktor(ByVal Index As Long) As Double
        Select Case Index
            Case 0
                Return 0.000000000000000000000001 '-24
            Case 1
                Return 0.000000000000000000001 '-21
            Case 2
                Return 0.000000000000000001 '-18
            Case 3
                Return 0.000000000000001 '-15
            Case 4
                Return 0.000000000001 '-12
            Case 5
                Return 0.000000001 '-9
            Case 6
                Return 0.000001 '-6
            Case 7
                Return 0.001 '-3
            Case 8
                ' Index 8 is the tenth and index 9 the hundredth, so the factors do not rise
                ' steadily at this point.
                Return 0.1 '-1
            Case 9
                Return 0.01 '-2
            Case 10
                Return 1 '0
            Case 11
                Return 1000 '3
            Case 12
                Return 1000000 '6
            Case 13
                Return 1000000000 '9
            Case 14
                Return 1000000000000 '12
            Case 15
                Return 1000000000000000 '15
            Case 16
                Return 1000000000000000000 '18
            Case 17
                Return 1.0E+21 '21
            Case 18
                Return 1.0E+24 '24
            ' Nothing as a Double is 0, so an index outside 0 to 18 gives the factor 0.
            Case Else
                Return Nothing
        End Select
    End Function
    Public Function Vorsatz_Buchstabe(ByVal Index As Long) As String
        Select Case Index
            Case 0
                Return "y" '-24
            Case 1
                Return "z" '-21
            Case 2
                Return "a" '-18
            Case 3
                Return "f" '-15
            Case 4
                Return "p" '-12
            Case 5
                Return "n" '-9
            Case 6
                Return "µ" '-6
            Case 7
                Return "m" '-3
            Case 8
                Return "d" '-1
            Case 9
                Return "c" '-2
            Case 10
                ' Index 10 stands for the factor 1 and has no prefix letter; an index outside the
                ' range returns Nothing.
                Return "" '0
            Case 11
                Return "k" '3
            Case 12
                Return "M" '6
            Case 13
                Return "G" '9
            Case 14
                Return "T" '12
            Case 15
                Return "P" '15
            Case 16
                Return "E" '18
            Case 17
                Return "Z" '21
            Case 18
                Return "Y" '24
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Despite the name, the result is in radians, returned as text. For example, "30°15'36''"
    ''' gives (30 + 15/60 + 36/3600) * pi / 180. Text without ° or ' gives "---".
    ''' </summary>
    Public Function GradInGradKommaUmwandeln(ByVal text As String) As String
        Dim ZeichenGrad As Long
        Dim ZeichenMin As Long
        Dim ZeichenSek As Long
        Dim std As Double
        Dim min As Double
        Dim sek As Double
        Try
            ZeichenGrad = text.IndexOf("°")
            ZeichenMin = text.IndexOf("'")
            ' The seconds mark is two apostrophes, so IndexOf("'") finds the minutes mark if there
            ' is one. If not, it finds the first apostrophe of the seconds.
            ZeichenSek = text.IndexOf("''")
            If ZeichenGrad = -1 And ZeichenMin = -1 And ZeichenSek = -1 Then Return "---"

            ' Equal positions mean the single apostrophe found above is really the seconds mark,
            ' so there are no minutes.
            If ZeichenSek = ZeichenMin Then ZeichenMin = -1
            ' With no degree sign ZeichenGrad is -1, so the minutes or seconds substring below
            ' starts at position 0.
            If ZeichenGrad <> -1 Then std = Convert.ToDouble(text.Substring(0, ZeichenGrad))
            If ZeichenMin <> -1 Then min = Convert.ToDouble(text.Substring(ZeichenGrad + 1, ZeichenMin - ZeichenGrad - 1))
            If ZeichenSek <> -1 Then
                If ZeichenMin <> -1 Then
                    'Min->SEK
                    sek = Convert.ToDouble(text.Substring(ZeichenMin + 1, ZeichenSek - ZeichenMin - 1))
                Else
                    'GRAD->SEK
                    sek = Convert.ToDouble(text.Substring(ZeichenGrad + 1, ZeichenSek - ZeichenGrad - 1))
                End If
            End If
            Return (((std + min / 60 + sek / 3600) * Const_Kreiszahl_Pi) / 180).ToString
        Catch ex As Exception
            Return "---"
        End Try
    End Function
    ''' <summary>
    ''' Returns the total seconds as text for "hh:mm:ss" or "4h33min44s" style input, or "---" if
    ''' the text is not a time.
    ''' </summary>
    Public Function ZeitInSekundenUmwandeln(ByVal text As String) As String
        Dim sekunden As String = "---"
        text = text.ToLower
        Dim ZeichenStunden As Long
        Dim ZeichenMinuten As Long
        Dim ZeichenSekunden As Long
        Dim std As Double
        Dim min As Double
        Dim sek As Double
        Dim zeitString As String() = text.Split(":")
        ' Text needs two colons or an "h" to go on. "4:30" alone is rejected, but "4:30 uhr"
        ' passes because "uhr" contains an "h".
        If zeitString.Count < 3 Then
            If text.IndexOf("h") = -1 Then
                'kein Zeit String
                Return sekunden
            End If
        End If
        text = text.Replace("uhr", vbNullString)
        ' In mixed input such as "12:30h" the unit letter is removed, so the colon path below is
        ' used.
        If text.IndexOf("h") <> -1 And text.IndexOf(":") <> -1 Then
            'zeit-Kürzel löschen
            text = text.Replace("h", vbNullString)
        End If
        Try
            ZeichenStunden = text.IndexOf("h")
            ZeichenMinuten = text.IndexOf("min")
            ZeichenSekunden = text.IndexOf("s")
            If ZeichenStunden = -1 And ZeichenMinuten = -1 And ZeichenSekunden = -1 Then
                'Version hh:mm:ss
                ZeichenStunden = text.IndexOf(":")
                If ZeichenStunden <> -1 Then
                    zeitString = text.Split(":")
                    Select Case zeitString.Count
                        Case 1
                            std = CDbl(zeitString(0))
                            min = 0
                            sek = 0
                        Case 2
                            std = CDbl(zeitString(0))
                            min = CDbl(zeitString(1))
                            sek = 0
                        Case 3
                            std = CDbl(zeitString(0))
                            min = CDbl(zeitString(1))
                            sek = CDbl(zeitString(2))
                    End Select
                    ' "4:30 uhr" reaches this point as "4:30 " and gives 4 * 3600 + 30 * 60 =
                    ' 16200.
                    sekunden = (sek + min * 60 + std * 3600).ToString
                Else
                    Return "---"
                End If
            Else
                'Version 4h33min44s
                If ZeichenSekunden = ZeichenMinuten Then ZeichenMinuten = -1
                If ZeichenStunden <> -1 Then std = Convert.ToDouble(text.Substring(0, ZeichenStunden))
                ' For "4h33min44s": h is at 1 and "min" at 4, so minutes are "33". The seconds
                ' start 3 characters after the start of "min" and give "44", for a total of 16424.
                If ZeichenMinuten <> -1 Then min = Convert.ToDouble(text.Substring(ZeichenStunden + 1, ZeichenMinuten - ZeichenStunden - 1))
                If ZeichenSekunden <> -1 Then
                    If ZeichenMinuten <> -1 Then
                        'Min->SEK
                        sek = Convert.ToDouble(text.Substring(ZeichenMinuten + 3, ZeichenSekunden - ZeichenMinuten - 3))
                    Else
                        'STUNDEN->SEK
                        sek = Convert.ToDouble(text.Substring(ZeichenStunden + 1, ZeichenSekunden - ZeichenStunden - 1))
                    End If
                End If
                sekunden = (sek + min * 60 + std * 3600).ToString
            End If
        Catch ex As Exception
            Return "---"
        End Try
        Return sekunden
    End Function

    ''' <summary>
    ''' Reads NumIn digit by digit into a Double value a, then writes a in the target base by
    ''' repeated division. Any invalid base, empty input or digit not allowed in BaseIn gives "0".
    ''' </summary>
    Function BaseConvert(ByVal NumIn As String, ByVal BaseIn As Byte, ByVal BaseOut As Byte) As String
        Dim i As Integer
        Dim v As String
        Dim vl As Integer
        Dim w As String
        Dim u As Integer
        Dim s As Double
        Dim a As Double
        Dim r As Double
        Dim nummer As String
        If NumIn = "" Or BaseIn < 2 Or BaseIn > 36 Or BaseOut < 2 Or BaseOut > 36 Then
            BaseConvert = "0"
            Exit Function
        End If
        nummer = ""
        v = NumIn.ToUpper
        Try

            'die Sonderfälle h oder L behandeln (nur solange bei base 2)
            If BaseIn = 2 And v.IndexOf("H") <> -1 Then
                v = v.Replace("H", "1")
                v = v.Replace("L", "0")
            End If
            ' For base 2, H and L are read as 1 and 0. This second check handles strings that
            ' contain L but no H.
            If BaseIn = 2 And v.IndexOf("L") <> -1 Then
                v = v.Replace("L", "0")
            End If
            vl = v.Length
            For i = 0 To v.Length - 1
                vl = vl - 1
                w = v.Substring(i, 1)
                u = 0
                ' A to Z map to 10 to 35 (A is code 65, so 65 - 55 = 10); the input was converted
                ' to upper case, so lower-case letters work the same.
                If AscW(w) > 64 And AscW(w) < 91 Then
                    u = AscW(w) - 55
                End If
                If u = 0 Then
                    If AscW(w) < 48 Or AscW(w) > 57 Then
                        BaseConvert = "0"
                        Exit Function
                    End If
                    ' Only characters that are not letters get here. After the code check they can
                    ' only be 0 to 9, so their digit value is read directly.
                    u = Convert.ToInt32(w)
                End If
                If u < 0 Or u > BaseIn - 1 Then
                    BaseConvert = "0"
                    Exit Function
                End If
                ' vl counts down from the highest position, so "FF" in base 16 gives 15 * 16 + 15
                ' = 255.
                a += u * BaseIn ^ vl
            Next
            ' Runs at least once, so a value of 0 still gives "0". Each pass adds the next lower
            ' digit on the left: 255 in base 16 gives remainder 15 ("F"), then 15 gives "F", so
            ' the result is "FF".
            Do
                r = BaseOut
                s = (a - Math.Floor(a / r) * r)
                a = (a - s) / r
                ' Remainders of 10 or more become letters (10 + 55 is code 65, "A"); smaller ones
                ' become their last decimal digit.
                If s >= 10 Then
                    w = ChrW(s + 55)
                Else
                    w = s.ToString.Substring(s.ToString.Length - 1)
                End If
                nummer = w & nummer
            Loop Until a <= 0
        Catch ex As Exception

        End Try
        Return nummer
    End Function
End Module
