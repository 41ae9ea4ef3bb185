' Holds the program's language and number-format settings and turns numeric text keys into German
' or English display strings. DetectSprache sets the shared SystemSprache from the current
' culture. Text_Sprache reads SystemSprache on every call to choose which of its two key tables to
' use. DoubleZuZahl formats a Double and swaps the current culture's decimal separator for the one
' in the shared SystemCulture. Until DetectSprache runs, SystemSprache keeps its default value
' Deutsch. SystemCulture is never assigned in this module, so DoubleZuZahl only changes separators
' once some caller has set it.
Option Explicit On
Module modSprache

    ''' <summary>
    ''' Shared language switch read by Text_Sprache. Its default is Deutsch, the enum's zero member,
    ''' so German text is returned until DetectSprache or other code changes it.
    ''' </summary>
    Public SystemSprache As Sprache
    ''' <summary>
    ''' Target culture for DoubleZuZahl, which uses only its decimal separator. While it is Nothing,
    ''' the separator swap in DoubleZuZahl throws inside its Try, and the number keeps the current
    ''' culture's separator.
    ''' </summary>
    Public SystemCulture As Globalization.CultureInfo

    ''' <summary>
    ''' Matches only the two-letter language code, so every German region (de-DE, de-AT, de-CH)
    ''' gives Deutsch and every other culture gives English. Each call overwrites whatever value
    ''' SystemSprache held before.
    ''' </summary>
    Public Sub DetectSprache()
        ' ToLower makes the comparison with "de" independent of the code's case.
        If Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName.ToLower() = "de" Then
            SystemSprache = Sprache.Deutsch
        Else
            SystemSprache = Sprache.English
        End If
    End Sub

    ''' <summary>
    ''' Deutsch is 0 and English is 1. Text_Sprache tests only for Deutsch, so any other value,
    ''' including an out-of-range cast, selects the English table.
    ''' </summary>
    Enum Sprache
        Deutsch
        English
    End Enum

    ''' <summary>
    ''' The values match the Text_Sprache keys 6000 to 6004, so a member converted to Long gives its
    ''' display name. For example, Sachsen is 6002, which gives "sächsisches Einheitensystem". Start
    ''' and Angloamerikanisch share 6000, so a stored value of 6000 cannot tell these two names
    ''' apart.
    ''' </summary>
    Enum EinheitensystemAusgabe
        Start = 6000
        Angloamerikanisch = 6000
        Chinesisch = 6001
        Sachsen = 6002
        Russland = 6003
        Rom = 6004

    End Enum

    ''' <summary>
    ''' Name is ignored, and the result is True for every input, including Nothing.
    ''' </summary>
    Public Function EinheitenAusgabeJaNein(ByVal Name As String) As Boolean
        Return True
    End Function

    '''<summary>
    '''Unter der Nummer wird der Text in der gewünschten Sprache zurück gegeben
    '''</summary>
    Public Function Text_Sprache(ByVal Index As Long) As String

        ' The table is chosen again on every call, so a change to SystemSprache takes effect for
        ' the very next lookup, with no caching. Both tables use the same keys, and a key missing
        ' from one table returns an empty string in that language only.
        If SystemSprache = Sprache.Deutsch Then
            Select Case Index
                ' Months use 8000 plus the month number, so January is 8001 and December is 8012.
                ' A caller can pass 8000 + Month directly.
                Case 8001
                    Return "Januar"
                Case 8002
                    Return "Februar"
                Case 8003
                    Return "März"
                Case 8004
                    Return "April"
                Case 8005
                    Return "Mai"
                Case 8006
                    Return "Juni"
                Case 8007
                    Return "Juli"
                Case 8008
                    Return "August"
                Case 8009
                    Return "September"
                Case 8010
                    Return "Oktober"
                Case 8011
                    Return "November"
                Case 8012
                    Return "Dezember"

                ' Weekdays start with Monday at 8050 and end with Sunday at 8056. .NET's DayOfWeek
                ' counts Sunday as 0, so adding it straight to 8050 would turn Sunday into Monday;
                ' a caller using it must shift Sunday to 6 first.
                Case 8050
                    Return "Montag"
                Case 8051
                    Return "Dienstag"
                Case 8052
                    Return "Mittwoch"
                Case 8053
                    Return "Donnerstag"
                Case 8054
                    Return "Freitag"
                Case 8055
                    Return "Samstag"
                Case 8056
                    Return "Sonntag"

                ' Seasons run in calendar order from spring at 8060 to winter at 8063.
                Case 8060
                    Return "Frühling"
                Case 8061
                    Return "Sommer"
                Case 8062
                    Return "Herbst"
                Case 8063
                    Return "Winter"

                ' The twelve zodiac signs run in order from Aries at 8070 to Pisces at 8081, so
                ' sign n (counting from 0) is key 8070 + n.
                Case 8070
                    Return "Widder"
                Case 8071
                    Return "Stier"
                Case 8072
                    Return "Zwillinge"
                Case 8073
                    Return "Krebs"
                Case 8074
                    Return "Löwe"
                Case 8075
                    Return "Jungfrau"
                Case 8076
                    Return "Waage"
                Case 8077
                    Return "Skorpion"
                Case 8078
                    Return "Schütze"
                Case 8079
                    Return "Steinbock"
                Case 8080
                    Return "Wassermann"
                Case 8081
                    Return "Fische"

                ' Keys 5000 to 5023 are labels and sentence fragments that callers join with
                ' values. Labels end in ": " so a value can follow directly. The leap-year
                ' fragments 5011 to 5014 begin with a space so they can follow a year number. They
                ' cover past and present, each with and without a leap year.
                Case 5000
                    Return "Grundwert: "
                Case 5001
                    Return "Prozentwert: "
                Case 5002
                    Return "Prozentsatz: "
                Case 5003
                    Return "Rot: "
                Case 5004
                    Return "Grün: "
                Case 5005
                    Return "Blau: "
                Case 5006
                    Return "Farbwert: "
                Case 5007
                    Return "Flächeninhalt: "
                Case 5008
                    Return "Umfang: "
                Case 5009
                    Return "Durchmesser: "
                Case 5010
                    Return "Radius: "
                Case 5011
                    Return " war ein Schaltjahr."
                Case 5012
                    Return " ist ein Schaltjahr."
                Case 5013
                    Return " war kein Schaltjahr."
                Case 5014
                    Return " ist kein Schaltjahr."
                ' This starts with ". " so it can follow a root degree, giving text such as "3.
                ' Wurzel: ".
                Case 5015
                    Return ". Wurzel: "
                Case 5016
                    Return "Tag im Jahr: "
                Case 5017
                    Return "Woche im Jahr: "
                Case 5018
                    Return "Jahreszeit: "
                Case 5019
                    Return "Sternzeichen: "
                Case 5020
                    Return "Mondphase: "
                Case 5021
                    Return " (julianisch)"
                Case 5022
                    Return "zunehmend"
                Case 5023
                    Return "abnehmend"
                ' Keys 5024 and 5025 return the same texts as 6000 and 6001, so the two key ranges
                ' must be edited together to stay consistent.
                Case 5024
                    Return "angloamerikanisches Einheitensystem"
                Case 5025
                    Return "chinesisches Einheitensystem"

                ' This block is keyed by the EinheitensystemAusgabe values. A new unit system
                ' needs a new enum member and a matching case in both language tables.
                Case 6000
                    Return "angloamerikanisches Einheitensystem"
                Case 6001
                    Return "chinesisches Einheitensystem"
                Case 6002
                    Return "sächsisches Einheitensystem"
                Case 6003
                    Return "altrussisches Einheitensystem"
                Case 6004
                    Return "altrömisches Einheitensystem"

                ' Keys 1 to 50 are the help lines for the calculator functions, each giving the
                ' call syntax and then a description. The leading zeros are plain integer literals
                ' for 1 to 9. Keys 20 and 21 have no case, so they fall through to the empty
                ' string.
                Case 01
                    Return "Prozentrechnung(Grundwert;Prozentsatz;Prozentwert) Berechnungen mit Prozenten, zwei von drei Werten müssen angegeben werden"
                Case 02
                    Return "Quersumme(x) Berechnet die Quersumme einer Zahl"
                Case 03
                    Return "sin(x) berechnet den Sinus eines Winkels; x in Bogenmaß oder mit x° im Gradmaß"
                Case 04
                    Return "cos(x) berechnet den Cosinus eines Winkels; x in Bogenmaß oder mit x° im Gradmaß"
                Case 05
                    Return "tan(x) berechnet den Tangens eines Winkels; x in Bogenmaß oder mit x° im Gradmaß"
                Case 06
                    Return "arctan(x) berechnet den Arkustangens von x im Bogenmaß"
                Case 07
                    Return "arcsin(x) berechnet den Arkussinus von x im Bogenmaß"
                Case 08
                    Return "arccos(x) berechnet den Arkuscosinus von x im Bogenmaß"
                Case 09
                    Return "abs(x) berechnet den Absolutwert von x"
                Case 10
                    Return "mod(x;y) berechnet x Modulo y"
                Case 11
                    Return "sqrt(x[;1]) berechnet die Quadratwurzel von x(1=alle Wurzeln)"
                Case 12
                    Return "ln(x) berechnet den natürlichen Logarithmus von x"
                Case 13
                    Return "log(x;y) berechnet den Logarithmus von x zur Basis y"
                Case 14
                    Return "lg(x) berechnet den dekadischen Logarithmus von x"
                Case 15
                    Return "ld(x) berechnet den binären Logarithmus von x"
                Case 16
                    Return "exp(x) berechnet die Exponentialfunktion zu x"
                Case 17
                    Return "root3(x[;1]) berechnet die dritte Wurzel von x(1=alle Wurzeln)"
                Case 18
                    Return "root(x;y[;1]) berechnet die y. Wurzel von x(1=alle Wurzeln)"
                Case 19
                    Return "pow(x;y) berechnet die y. Potenz von x"
                Case 22
                    Return "pow2(x) berechnet das Quadrat von x"
                Case 23
                    Return "sinh(x) berechnet den Sinus Hyperbolicus eines Winkels; x in Bogenmaß oder mit x° im Gradmaß"
                Case 24
                    Return "cosh(x) berechnet den Cosinus Hyperbolicus eines Winkels; x in Bogenmaß oder mit x° im Gradmaß"
                Case 25
                    Return "tanh(x) berechnet den Tangens Hyperbolicus eines Winkels; x in Bogenmaß oder mit x° im Gradmaß"
                Case 26
                    Return "cot(x) berechnet den Cotangens eines Winkels; x in Bogenmaß oder mit x° im Gradmaß"
                Case 27
                    Return "coth(x) berechnet den Cotangens Hyperbolicus eines Winkels; x in Bogenmaß oder mit x° im Gradmaß"
                Case 28
                    Return "arcsinh(x) berechnet den Arkussinus Hyperbolicus von x im Bogenmaß"
                Case 29
                    Return "arccosh(x) berechnet den Arkuscosinus Hyperbolicus von x im Bogenmaß"
                Case 30
                    Return "arctanh(x) berechnet den Arkustangens Hyperbolicus von x im Bogenmaß"
                Case 31
                    Return "arccoth(x) berechnet den Arkuscotangens Hyperbolicus von x im Bogenmaß"
                Case 32
                    Return "round(x;y) rundet x auf y Nachkommastellen"
                Case 33
                    Return "frac(x) wandelt x in einen Bruch um"
                Case 34
                    Return "mean(x1;x2;...;xn) Mittelwert von x1 bis xn (maximal x99)"
                Case 35
                    Return "UnixToUTC(x;[y]) Unixtime in UTC umwandeln, y=1 erweitertes Format"
                Case 36
                    Return "UnixToLocal(x;[y]) Unixtime in Lokalzeit umwandeln, y=1 erweitertes Format"
                Case 37
                    Return "ShiftLeft(Zahl; Anzahl) Bitshift nach links, nur ganze Zahlen"
                Case 38
                    Return "ShiftRight(Zahl; Anzahl) Bitshift nach rechts, nur ganze Zahlen"
                Case 39
                    Return "Heute() gibt das heutige Datum an"
                Case 40
                    Return "Ostern(Jahr) gibt das Datum des Ostersonntags für ein bestimmtes Jahr an"
                Case 41
                    Return "Schaltjahr(Jahr) gibt Ja/Nein zurück ob Jahr ein Schaltjahr ist"
                Case 42
                    Return "Mondphase([Datum]) - Mondphase vom Datum oder ohne Datum von Heute"
                Case 43
                    Return "Kreis([r];[d];[A];[u] berechnet alle Größen eines Kreises, eine von r, d, A oder u muß angegeben werden"
                Case 44
                    Return "Quadrat([a];[A];[u] berechnet alle Größen eines Quadrates, eine von a, A oder u muß angegeben werden"
                Case 45
                    Return "Dreieck([a];[b];[c];[hc];[q];[p];[alpha];[beta];[gamma]) berechnet alle Größen eines Dreiecks, drei Werte müssen angegeben werden"
                Case 46
                    Return "Notendurchschnitt([x1];[x2];[x3];[x4];[x5];[x6]) berechnet den Notendurchschnitt x1..x6 Anzahl der Noten 1..6"
                Case 47
                    Return "BMI(Masse; Größe) berechnet den Body-Mass-Index"
                Case 48
                    Return "GGT(Zahl1;Zahl2) größter gemeinsamer Teiler"
                Case 49
                    Return "KGV(Zahl1;Zahl2) kleinstes gemeinsames Vielfaches"
                Case 50
                    Return "Zufallszahl() Zufallszahl im Bereich 0..1"

                ' These two keys sit outside every numbered range: 9999 is the language label and
                ' 10000 is the line-count caption.
                Case 9999
                    Return "Sprache: "
                Case 10000
                    Return "Programmzeilen"

                ' Unknown keys give an empty string rather than Nothing or an exception, so
                ' callers can concatenate the result without a null check.
                Case Else
                    Return ""
            End Select
        Else
            ' The English table mirrors the German keys one for one. For a given key, only the
            ' wording differs between languages, and the syntax in function help lines can differ
            ' as well.
            Select Case Index
                Case 8001
                    Return "January"
                Case 8002
                    Return "February"
                Case 8003
                    Return "March"
                Case 8004
                    Return "April"
                Case 8005
                    Return "May"
                Case 8006
                    Return "June"
                Case 8007
                    Return "July"
                Case 8008
                    Return "August"
                Case 8009
                    Return "September"
                Case 8010
                    Return "October"
                Case 8011
                    Return "November"
                Case 8012
                    Return "December"

                Case 8050
                    Return "Monday"
                Case 8051
                    Return "Tuesday"
                Case 8052
                    Return "Wednesday"
                Case 8053
                    Return "Thursday"
                Case 8054
                    Return "Friday"
                Case 8055
                    Return "Saturday"
                Case 8056
                    Return "Sunday"

                Case 8060
                    Return "spring"
                Case 8061
                    Return "summer"
                Case 8062
                    Return "autumn"
                Case 8063
                    Return "winter"

                Case 8070
                    Return "Aries"
                Case 8071
                    Return "Taurus"
                Case 8072
                    Return "Gemini"
                Case 8073
                    Return "Cancer"
                Case 8074
                    Return "Leo"
                Case 8075
                    Return "Virgo"
                Case 8076
                    Return "Libra"
                Case 8077
                    Return "Scorpio"
                Case 8078
                    Return "Sagittarius"
                Case 8079
                    Return "Capricorn"
                Case 8080
                    Return "Aquarius"
                Case 8081
                    Return "Pisces"

                ' As in German, these labels end with spaces so a value can be appended straight
                ' after them.
                Case 5000
                    Return "Total Value:  "
                Case 5001
                    Return "Value:  "
                Case 5002
                    Return "Percentage:  "
                Case 5003
                    Return "Red: "
                Case 5004
                    Return "Green: "
                Case 5005
                    Return "Blue: "
                Case 5006
                    Return "Colorvalue: "
                Case 5007
                    Return "Area: "
                Case 5008
                    Return "Circumference: "
                Case 5009
                    Return "Diameter: "
                Case 5010
                    Return "Radius: "
                Case 5011
                    Return " was a leapyear."
                Case 5012
                    Return " is a leapyer."
                Case 5013
                    Return " was not a leapyear."
                Case 5014
                    Return " is not a leapyer."
                Case 5015
                    Return ". root: "
                Case 5016
                    Return "day of the year: "
                Case 5017
                    Return "week of the year: "
                Case 5018
                    Return "season: "
                Case 5019
                    Return "Zodiac: "
                Case 5020
                    Return "moon phase: "
                Case 5021
                    Return " (Julian)"
                Case 5022
                    Return "increasing"
                Case 5023
                    Return "decreasing"
                Case 5024
                    Return "Imperial and US customary measurement system"
                Case 5025
                    Return "Chinese units of measurement"

                Case 6000
                    Return "Imperial and US customary measurement system"
                Case 6001
                    Return "Chinese units of measurement"
                Case 6002
                    Return "Saxon units of measurement"
                Case 6003
                    Return "Ancient Russia units of measurement"
                Case 6004
                    Return "Ancient Roman units of measurement"

                ' The English help lines sometimes use other function names than the German ones,
                ' such as digitsum instead of Quersumme, or GCD instead of GGT. The key number is
                ' the only link between the two texts.
                Case 01
                    Return "Percentage(base value, percentage, percentage value) Calculations with Percentage two or three values have to be given"
                Case 02
                    Return "digitsum(x) calculates the digit sum of the number"
                Case 03
                    Return "sin(x) calculates the sine of an angle, x in radian or in degree (x°)"
                Case 04
                    Return "cos(x) calculates the cosine of an angle, x in radian or in degree (x°)"
                Case 05
                    Return "tang(x) calculates the tangent of an angle, x in radian or in degree (x°)"
                Case 06
                    Return "arctan(x) calculates the arc tangent of x in radian and degree"
                Case 07
                    Return "arcsin(x) calculates the arc sine of x in radian and degree"
                Case 08
                    Return "arccos(x) calculates the arc cosine of x in radian and degree"
                Case 09
                    Return "abs(x) calculates the absolute value of x"
                Case 10
                    Return "mod(x;y) calculates x Modulo y"
                Case 11
                    Return "sqrt(x[;all=1]) calculates the square root of x (1=all roots)"
                Case 12
                    Return "ln(x) calculates the natural logarithm x"
                Case 13
                    Return "log(x;y) calculates the logarithm of x to the base y"
                Case 14
                    Return "lg(x) calculates the logarithm to the base 10 of x"
                Case 15
                    Return "ld(x) calculates the binary logarithm ofx"
                Case 16
                    Return "exp(x) calculates the exponential function of x"
                Case 17
                    Return "root3(x[;all=1]) calcutates the third root of x (1=all roots)"
                Case 18
                    Return "root(x;y[;all=1]) calculates the root y of x (1=all roots)"
                Case 19
                    Return "pow(x;y) calculates the y. power of x"
                Case 22
                    Return "pow2(x) calculates the square of x"
                Case 23
                    Return "sinh(x) calculates the hyperbolic sine of an angle, x in radian or in degree (x°)"
                Case 24
                    Return "cosh(x) calculates the hyperbolic cosine of an angle, x in radian or in degree (x°)"
                Case 25
                    Return "tanh(x) calculates the hyperbolic tangent of an angle, x in radian or in degree (x°)"
                Case 26
                    Return "cot(x) calculates the cotangent of an angle, x in radian or in degree (x°)"
                Case 27
                    Return "coth(x) calculates the hyperbolic cotangent of an angle, x in radian or in degree (x°)"
                Case 28
                    Return "arcsinh(x) calculates the hyperbolic arc sine of x in radian and degree"
                Case 29
                    Return "arccosh(x) calculates the hyperbolic arc cosine of x in radian and degree"
                Case 30
                    Return "arctanh(x) calculates the hyperbolic arc tangent of x in radian and degree"
                Case 31
                    Return "arccoth(x) calculates the hyperbolic arc cotangent of x in radian and degree"
                Case 32
                    Return "round(x;y) rounds x with y decimal places"
                Case 33
                    Return "frac(x) convert x into a fraction"
                Case 34
                    Return "mean(x1;x2;...;xn) is the mean of x1 to xn (maximum x99)"
                Case 35
                    Return "UnixToUTC(x;[y]) converts Unixtime in UTC, y=1 extended format"
                Case 36
                    Return "UnixToLocal(x;[y]) converts Unixtime in local time, y=1 extended format"
                Case 37
                    Return "ShiftLeft(number;count) Bitshift to the left, only integral numbers"
                Case 38
                    Return "ShiftRight(Number;count) Bitshift to the right, only integral numbers"
                Case 39
                    Return "Today() return today´s date"
                Case 40
                    Return "Easter(year) return the date of Easter Sunday for a given year"
                Case 41
                    Return "Leapyear(year) return Yes/No if it is a leap year"
                Case 42
                    Return "Moonphase([date]) return the phase of the moon of a given date or without a date of today"
                Case 43
                    Return "Circle([r];[d];[A];[U]) calculates all sizes of a circle, one of r, d, A or U has to be given"
                Case 44
                    Return "Square([a];[A];[U]) calculates all sizes of a square, one of a, A oder U has to be given"
                Case 45
                    Return "Triangle([a];[b];[c];[hc];[q];[p];[alpha];[beta];[gamma]) calculates all sizes of a triangle, three values have to be given"
                Case 46
                    Return "gradepointaverage([x1];[x2];[x3];[x4];[x5];[x6]) calculates the grade point average"
                Case 47
                    Return "BMI(mass; height) Body-Mass-Index"
                Case 48
                    Return "GCD(Val1;Val2) greatest common divisor"
                Case 49
                    Return "LCM(Val1;Val2)  least common multiple"
                Case 50
                    Return "Random() random number in the range 0..1"

                Case 9999
                    Return "Language: "
                Case 10000
                    Return "Codelines"

                ' Same fallback as the German table: any key without a case returns an empty
                ' string.
                Case Else
                    Return ""
            End Select
        End If

    End Function

    ''' <summary>
    ''' Stellen = -1 means no rounding. Other values go to Math.Round, which takes only 0 to 15
    ''' digits, so any value outside that range other than -1 throws there. Math.Round uses
    ''' round-half-to-even by default, so 2.5 with Stellen 0 gives "2" and 3.5 gives "4".
    ''' </summary>
    Public Function DoubleZuZahl(ByVal Wert As Double, Optional ByVal Stellen As Integer = -1) As String
        ' The text is built with the current culture's default format first, and only its decimal
        ' separator is adjusted afterwards.
        Dim s As String
        If Stellen = -1 Then
            ' Without rounding, the full default representation is used, so very small or very
            ' large values can come out in exponent form.
            s = Wert.ToString
        Else
            ' A value that would round to zero keeps its unrounded text, so tiny non-zero numbers
            ' do not show as 0. For example, 0.0004 with Stellen 2 rounds to 0, so "0.0004" (or
            ' "0,0004" in a German culture) is returned instead.
            If Math.Round(Wert, Stellen) <> 0 Then
                ' Math.Round is called twice, once for the test and once for the output; both
                ' calls give the same result for the same input.
                s = Math.Round(Wert, Stellen).ToString
            Else
                s = Wert.ToString
            End If
        End If
        ' This swaps the current culture's decimal separator for SystemCulture's. For example,
        ' with a German current culture and an en-US SystemCulture, "3,14" becomes "3.14". The
        ' default double format writes no group separators, so only the decimal sign is affected.
        Try
            ' If SystemCulture is Nothing, this line throws, the exception is swallowed, and s
            ' keeps the current culture's separator.
            s = s.Replace(Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator, SystemCulture.NumberFormat.NumberDecimalSeparator)
        Catch ex As Exception

        End Try

        ' The result is always a non-empty string. It is either the rounded value or the unrounded
        ' value as a fallback, with the separator swapped when SystemCulture is set.
        Return s
    End Function
End Module
