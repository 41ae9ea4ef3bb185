' Evaluates a text function call such as "name(arg;arg;...)" and returns its value as a
' Zahlenwert. The name is the text before the first "(". The rest is split into arguments at
' top-level ";" separators. Each argument goes through ParseExpression, so it may hold nested
' calls. Every parsed value is kept twice: whole in params_num and as its wert text in var.
' Complex-math cases read params_num and the rest read var. Several cases also write lines to
' Form1.ListMetrisch and set the shared Einheitensystem and m_bStop; the date cases go through the
' module's date state (m_Tag, m_Monat, m_Jahr, m_JD). Any exception gives a zero value whose wert
' is KeinWert.
Imports System.Math
Imports GARBEMEX.VektorBerechnung
Imports System.Numerics


Partial Module modKI

    Function CheckForFunction(ByVal expression As String, Optional prevent_stop As Boolean = False) As Zahlenwert

        ' var and params_num are filled at the same index for each argument, and quant counts
        ' them. An index past 100 throws and lands in the Catch. his_para uses only slots 1 to 4
        ' as named geometry or percentage quantities.
        Dim var(100) As String, pos As Long, i As Long, j As Long, q As Long, quant As Long, onlyVar As String, param As String, params_num(100) As Zahlenwert, deg As Double, op As String, his_para() As Double = New Double(10) {}
        ' The defaults are set before the Try so a failure at any point still returns a defined
        ' unit and KeinWert.
        CheckForFunction.einheit = ""
        CheckForFunction.wert = KeinWert
        Try

            ' Without a "(", IndexOf returns -1 and the Substring below throws, so a bare name
            ' ends in the Catch.
            pos = expression.IndexOf("(")
            op = expression.Substring(0, pos)
            onlyVar = expression.Substring(pos + 1)
            If onlyVar.Length > 0 Then
                ' An empty argument between two separators becomes "0", e.g. "a;;b" becomes
                ' "a;0;b".
                onlyVar = onlyVar.Replace(";;", ";0;")
                ' An empty first argument becomes "0" in the same way.
                If onlyVar.Substring(0, 1) = ";" Then onlyVar = "0" & onlyVar
            End If

            If op <> "function" And op <> "funktion" Then

                quant = 0
                pos = 0

                ' The scan starts at index 1, so the first character is never taken as a separator
                ' or a group start.
                For i = 1 To onlyVar.Length - 1

                    ' Only two characters matter here: ";" closes a plain argument, and "(" starts
                    ' a nested group that is consumed as a whole so that its inner ";" do not
                    ' split.
                    Select Case onlyVar.Substring(i, 1)

                        Case ";"


                            ' The slice runs from the start of the current argument up to, but not
                            ' including, the ";".
                            param = onlyVar.Substring(pos, i - pos)
                            ' In Visual Basic a string compared with Nothing counts as "", so this
                            ' tests for a non-empty slice.
                            If param <> Nothing Then
                                param = param.Replace(";", Nothing)
                                ' The function result is used as scratch space for each parsed
                                ' argument; the selection below overwrites its fields.
                                CheckForFunction = ParseExpression(param)
                                params_num(quant) = CheckForFunction
                                ' var keeps the wert as text; later numeric cases convert it back
                                ' implicitly.
                                var(quant) = CheckForFunction.wert
                                pos = i + 1
                                quant += 1
                            Else
                                ' An empty slice is stored as zero so the argument positions stay
                                ' aligned.
                                params_num(quant).wert = 0
                                var(quant) = 0
                                pos = i + 1
                                quant += 1
                            End If

                        Case "("

                            ' j starts at 1 and the first character checked is this "(", which
                            ' raises it to 2; the scan stops when j is back at 1, on the matching
                            ' ")". Example "1;sin(2);3": "1" is cut at index 1, then the group
                            ' from index 5 ends at index 7, giving "sin(2)" (pos 2, length 6).
                            j = 1

                            For q = i To onlyVar.Length - 1

                                If onlyVar.Substring(q, 1) = "(" Then
                                    j += 1
                                ElseIf onlyVar.Substring(q, 1) = ")" Then
                                    j -= 1
                                End If

                                ' If no matching ")" is found, q ends one past the last index and
                                ' the Substring below throws, so an unbalanced group yields the
                                ' Catch result.
                                If j <= 1 Then Exit For

                            Next

                            ' The argument runs from pos through the ")" and so includes any name
                            ' written before the "(", as in "sin(2)".
                            param = onlyVar.Substring(pos, q + 1 - pos)

                            ' If the slice begins with one character followed by ";", those two
                            ' characters are dropped before parsing.
                            If param.Substring(1, 1) = ";" Then param = param.Substring(2)

                            CheckForFunction = ParseExpression(param)
                            params_num(quant) = CheckForFunction
                            var(quant) = CheckForFunction.wert
                            pos = q + 1
                            ' Setting i to the ")" makes the next loop step continue just past the
                            ' group.
                            i = q
                            ' A ";" right after the group ends it and starts no empty argument.
                            If Mid(onlyVar, q + 2, 1) = ";" Then pos = q + 2 : i = q + 1

                            quant += 1
                    End Select

                Next

                ' The text after the last separator is the final argument. The caller passes the
                ' call without its closing ")", so after a closing group no text and no argument
                ' is left.
                If pos < onlyVar.Length Then
                    ' In the "1;sin(2);3" example pos is 9 here, so "3" becomes the third argument
                    ' and quant ends at 3.
                    param = onlyVar.Substring(pos)
                    param = param.Replace(";", Nothing)
                    CheckForFunction = ParseExpression(param)
                    params_num(quant) = CheckForFunction
                    var(quant) = CheckForFunction.wert
                    quant += 1
                End If

            End If

            '## FUNCTION-SELECTION #################################################

            CheckForFunction.wert = Nothing
            ' wert and einheit are cleared so values from the last parsed argument do not carry
            ' over. Zahl is not cleared, and the Case Else branch leaves it as the last argument
            ' set it.
            CheckForFunction.einheit = Nothing
            deg = 0
            ' Matching ignores case, and most functions accept a German and an English name.
            Select Case op.ToLower
#Region "FUNCTIONS"
                Case "digitsum", "quersumme"

                    ' The digit sum takes the argument's text form.
                    deg = Quersumme(var(0))

                    CheckForFunction.Zahl = New Complex(deg, 0)

                Case "prozentrechnung"

                    ' Slot 1 is the base value, slot 2 the rate as a fraction and slot 3 the
                    ' percentage value; a zero argument counts as unknown. The three checks run in
                    ' order and each one that applies overwrites the earlier results. Example
                    ' prozentrechnung(200;0.15;0) gives 30 and lists 15%.
                    If var(0) <> 0 And var(1) <> 0 Then

                        his_para(1) = var(0)
                        his_para(2) = var(1)
                        his_para(3) = his_para(1) * his_para(2)

                    End If
                    If var(1) <> 0 And var(2) <> 0 Then
                        his_para(2) = var(1)
                        his_para(3) = var(2)
                        his_para(1) = his_para(3) / his_para(2)
                    End If

                    If var(0) <> 0 And var(2) <> 0 Then
                        his_para(3) = var(2)
                        his_para(1) = var(0)
                        his_para(2) = his_para(3) / his_para(1)
                    End If

                    ' The three quantities are listed, and the percentage value is returned.
                    Form1.ListMetrisch.Items.Add("Grundwert: " & his_para(1).ToString)
                    Form1.ListMetrisch.Items.Add("Prozentsatz: " & (his_para(2) * 100).ToString & "%")
                    Form1.ListMetrisch.Items.Add("Prozentwert: " & his_para(3).ToString)

                    deg = his_para(3)


                    CheckForFunction.Zahl = New Complex(deg, 0)
                    Einheitensystem = Einheiten.text
                    m_bStop = True


                Case "quadrat", "square"

                    ' The first non-zero argument (side, area, perimeter) decides which quantity
                    ' is given. Example quadrat(0;16): side 4, perimeter 16, diagonal about 5.657,
                    ' and 4 is returned.
                    If var(0) <> 0 Then
                        his_para(1) = var(0)
                        his_para(2) = his_para(1) ^ 2
                        his_para(3) = 4 * his_para(1)
                    ElseIf var(1) <> 0 Then
                        his_para(2) = var(1)
                        his_para(1) = Sqrt(his_para(2))
                        his_para(3) = 4 * his_para(1)
                    ElseIf var(2) <> 0 Then
                        his_para(3) = var(2)
                        his_para(1) = his_para(3) / 4
                        his_para(2) = his_para(1) ^ 2
                    End If

                    Form1.ListMetrisch.Items.Add("Seitenlänge: " & his_para(1).ToString)
                    Form1.ListMetrisch.Items.Add("Umfang: " & his_para(3).ToString)
                    Form1.ListMetrisch.Items.Add("Flächeninhalt: " & his_para(2).ToString)
                    Form1.ListMetrisch.Items.Add("Diagonale: " & (Sqrt(2) * his_para(1)).ToString)

                    deg = his_para(1)

                    CheckForFunction.Zahl = New Complex(deg, 0)
                    Einheitensystem = Einheiten.text
                    m_bStop = True
                Case "kreis", "circle"

                    ' Arguments are radius, diameter, area and circumference; the first non-zero
                    ' one is used. Example kreis(0;10): radius 5, area about 78.54, circumference
                    ' about 31.42, and 5 is returned.
                    If var(0) <> 0 Then
                        his_para(1) = var(0)
                        his_para(2) = 2 * his_para(1)
                        his_para(3) = Const_Kreiszahl_Pi * his_para(1) ^ 2
                        his_para(4) = Const_Kreiszahl_Pi * his_para(2)
                    ElseIf var(1) <> 0 Then
                        his_para(2) = var(1)
                        his_para(1) = his_para(2) / 2
                        his_para(3) = Const_Kreiszahl_Pi * his_para(1) ^ 2
                        his_para(4) = Const_Kreiszahl_Pi * his_para(2)
                    ElseIf var(2) <> 0 Then
                        his_para(3) = var(2)
                        his_para(1) = Sqrt(his_para(3) / Const_Kreiszahl_Pi)
                        his_para(2) = 2 * his_para(1)
                        his_para(4) = Const_Kreiszahl_Pi * his_para(2)
                    ElseIf var(3) <> 0 Then
                        his_para(4) = var(3)
                        his_para(2) = his_para(4) / Const_Kreiszahl_Pi
                        his_para(1) = his_para(2) / 2
                        his_para(3) = Const_Kreiszahl_Pi * his_para(1) ^ 2
                        his_para(4) = Const_Kreiszahl_Pi * his_para(2)
                    End If

                    Form1.ListMetrisch.Items.Add("Radius: " & his_para(1).ToString)
                    Form1.ListMetrisch.Items.Add("Durchmesser: " & his_para(2).ToString)
                    Form1.ListMetrisch.Items.Add("Flächeninhalt: " & his_para(3).ToString)
                    Form1.ListMetrisch.Items.Add("Umfang: " & his_para(4).ToString)

                    deg = his_para(1)

                    CheckForFunction.Zahl = New Complex(deg, 0)
                    Einheitensystem = Einheiten.text
                    m_bStop = True


                Case "easter", "ostern"

                    ' The date state is first set to today, so a call without a year uses the
                    ' current year. A missing argument equals "" in this comparison.
                    SetzeAufHeute()

                    ' The Julian day is recomputed for the new year before the Easter calculation
                    ' reads the date state.
                    If var(0) <> "" Then m_Jahr = Convert.ToInt64(var(0)) : JD_Berechnen()
                    Berechne_Ostersonntag()
                    CheckForFunction.Zeit.Tag = m_Tag
                    CheckForFunction.Zeit.Monat = m_Monat
                    CheckForFunction.Zeit.Jahr = m_Jahr
                    CheckForFunction.isZeit = True

                    ' The date is returned both as day, month and year and as a Julian day number
                    ' with unit "jd".
                    CheckForFunction.Zahl = New Complex(m_JD, 0)
                    CheckForFunction.einheit = "jd"
                    Einheitensystem = Einheiten.datum

                Case "today", "heute"

                    Dim jd As Double

                    ' Reads the current date from the same date state as the Easter case.
                    SetzeAufHeute()

                    jd = m_JD

                    CheckForFunction.Zeit.Tag = m_Tag
                    CheckForFunction.Zeit.Monat = m_Monat
                    CheckForFunction.Zeit.Jahr = m_Jahr
                    CheckForFunction.isZeit = True

                    CheckForFunction.Zahl = New Complex(jd, 0)
                    CheckForFunction.einheit = "jd"
                    Einheitensystem = Einheiten.datum

                Case "random", "zufallszahl"

                    ' The generator is reseeded from the clock on every call; Rnd then gives a
                    ' value from 0 up to, but not including, 1.
                    Randomize(Now.Ticks)
                    deg = Rnd()

                    CheckForFunction.Zahl = New Complex(deg, 0)
                    Einheitensystem = Einheiten.Zahlensystem

                Case "gradepointaverage", "notendurchschnitt"

                    ' noten(k) holds how many times grade k occurs, taken from argument k-1, for
                    ' grades 1 to 6; missing arguments count as zero.
                    Dim noten(7) As Long

                    deg = 0
                    quant = 1
                    Do
                        If var(quant - 1) = Nothing Then
                            noten(quant) = 0
                        Else
                            noten(quant) = var(quant - 1)
                        End If
                        deg += quant * noten(quant) : Form1.ListMetrisch.Items.Add(quant.ToString & ": " & noten(quant).ToString) : quant += 1
                    Loop While quant <= 6

                    ' The weighted sum is divided by the total count. Example
                    ' notendurchschnitt(2;1) gives (1*2 + 2*1) / 3, about 1.333. With all counts
                    ' zero the result is NaN.
                    deg /= noten(1) + noten(2) + noten(3) + noten(4) + noten(5) + noten(6)

                    Form1.ListMetrisch.Items.Add("Durchschnitt: " & deg.ToString)
                    Form1.ListMetrisch.Items.Add("Anzahl Noten: " & (noten(1) + noten(2) + noten(3) + noten(4) + noten(5) + noten(6)).ToString)

                    CheckForFunction.Zahl = New Complex(deg, 0)
                    Einheitensystem = Einheiten.text
                    m_bStop = True
                Case "mittelwert", "mean"

                    deg = 0


                    ' quant still holds the argument count from the parsing step. Example
                    ' mean(2;4;9) gives 15 / 3 = 5; with no arguments the result is 0/0, NaN.
                    For i = 0 To quant - 1

                        deg += var(i)

                    Next

                    deg /= quant

                    CheckForFunction.Zahl = New Complex(deg, 0)

                Case "ggt", "gcd"

                    ' Takes exactly the first two arguments.
                    deg = GGTeiler(var(0), var(1))

                    CheckForFunction.Zahl = New Complex(deg, 0)
                Case "kgv", "lcm"

                    deg = KGV(var(0), var(1))

                    CheckForFunction.Zahl = New Complex(deg, 0)

                Case "bmi"

                    ' The first argument is divided by the square of the second. Example
                    ' bmi(70;1.75) gives about 22.86, listed as "Normalgewicht". The thresholds
                    ' below are checked from the lowest up, so the first bound the value stays
                    ' under picks its label.
                    deg = var(0) / Pow(var(1), 2)
                    CheckForFunction.Zahl = New Complex(deg, 0)
                    Form1.ListMetrisch.Items.Add("Body-Mass-Index:  " & deg.ToString("0.0"))
                    If deg < 16 Then
                        Form1.ListMetrisch.Items.Add("starkes Untergewicht")
                    ElseIf deg < 17 Then
                        Form1.ListMetrisch.Items.Add("mäßiges Untergewicht")
                    ElseIf deg < 18.5 Then
                        Form1.ListMetrisch.Items.Add("leichtes Untergewicht")
                    ElseIf deg < 25 Then
                        Form1.ListMetrisch.Items.Add("Normalgewicht")
                    ElseIf deg < 30 Then
                        Form1.ListMetrisch.Items.Add("Präadipositas")
                    ElseIf deg < 35 Then
                        Form1.ListMetrisch.Items.Add("Adipositas Grad I")
                    ElseIf deg < 40 Then
                        Form1.ListMetrisch.Items.Add("Adipositas Grad II")
                    Else
                        Form1.ListMetrisch.Items.Add("Adipositas Grad III")
                    End If
                    Einheitensystem = Einheiten.text
                    m_bStop = True

                Case "frac"

                    ' The fraction is only shown in the list; the number itself is returned
                    ' unchanged.
                    Form1.ListMetrisch.Items.Add(Dec2Frac(var(0)))
                    Einheitensystem = Einheiten.text
                    CheckForFunction.Zahl = New Complex(var(0), 0)

                Case "shiftleft" 'bit verschiebung links

                    ' Both arguments are parsed as Int32, so text such as "2.5" throws and ends in
                    ' the Catch. Example shiftleft(3;2) gives 12; Visual Basic masks the shift
                    ' count of an Integer to 0 to 31.
                    deg = Convert.ToInt32(var(0)) << Convert.ToInt32(var(1))
                    CheckForFunction.Zahl = New Complex(deg, 0)

                Case "shiftright" 'bit verschiebung rechts

                    deg = Convert.ToInt32(var(0)) >> Convert.ToInt32(var(1))
                    CheckForFunction.Zahl = New Complex(deg, 0)

                Case "not"

                    ' The argument text is converted to an integer before the bitwise complement
                    ' is taken, e.g. not(5) gives -6.
                    deg = Not var(0)
                    CheckForFunction.Zahl = New Complex(deg, 0)

                Case "and"

                    ' Bitwise on the integer forms, e.g. and(12;10) gives 8.
                    deg = var(0) And var(1)
                    CheckForFunction.Zahl = New Complex(deg, 0)

                Case "or"

                    ' Bitwise on the integer forms, e.g. or(12;10) gives 14.
                    deg = var(0) Or var(1)
                    CheckForFunction.Zahl = New Complex(deg, 0)

                Case "lobyte"

                    deg = LoByte(var(0))
                    CheckForFunction.Zahl = New Complex(deg, 0)

                Case "hibyte"

                    deg = HiByte(var(0))
                    CheckForFunction.Zahl = New Complex(deg, 0)

                Case "loword"

                    deg = LoWord(var(0))
                    CheckForFunction.Zahl = New Complex(deg, 0)

                Case "hiword"

                    deg = HiWord(var(0))
                    CheckForFunction.Zahl = New Complex(deg, 0)

                Case "abs"

                    ' Works on the real value of the text form, so any imaginary part is dropped.
                    deg = Math.Abs(Convert.ToDouble(var(0)))
                    CheckForFunction.Zahl = New Complex(deg, 0)

                Case "sqrt", "wurzel", "sqr"

                    ' AllRoots returns the roots as one ";"-separated string. They are listed only
                    ' when the second argument is 1 or the caller sets prevent_stop. The returned
                    ' value is always the principal root, e.g. sqrt(-4) gives 2i.
                    Dim solution() As String = AllRoots(params_num(0).Zahl, 2).Split(";"c)
                    If var(1) = 1 Or prevent_stop Then
                        Form1.ListMetrisch.Items.Add(solution(0))
                        Form1.ListMetrisch.Items.Add(solution(1))
                        Einheitensystem = Einheiten.text
                        m_bStop = True
                    End If
                    CheckForFunction.Zahl = System.Numerics.Complex.Sqrt(params_num(0).Zahl)

                Case "ln"

                    CheckForFunction.Zahl = System.Numerics.Complex.Log(params_num(0).Zahl)

                Case "log"
                    ' Changes the base with ln x / ln b, e.g. log(8;2) gives 3.
                    CheckForFunction.Zahl = System.Numerics.Complex.Log(params_num(0).Zahl) / System.Numerics.Complex.Log(params_num(1).Zahl)

                Case "lg"

                    CheckForFunction.Zahl = Complex.Log10(params_num(0).Zahl)

                Case "ld"

                    ' Logarithm to base 2, divided by ln 2.
                    CheckForFunction.Zahl = System.Numerics.Complex.Log(params_num(0).Zahl) / System.Numerics.Complex.Log(New Complex(2, 0))

                Case "exp"

                    CheckForFunction.Zahl = Complex.Exp(params_num(0).Zahl)

                Case "root3"

                    ' Lists all three roots under the same condition as sqrt. The returned power
                    ' is the principal one, so root3(-8) gives about 1 + 1.732i and not -2.
                    Dim solution() As String = AllRoots(params_num(0).Zahl, 3).Split(";"c)
                    If var(1) = 1 Or prevent_stop Then
                        Form1.ListMetrisch.Items.Add(solution(0))
                        Form1.ListMetrisch.Items.Add(solution(1))
                        Form1.ListMetrisch.Items.Add(solution(2))
                        Einheitensystem = Einheiten.text
                        m_bStop = True
                    End If

                    CheckForFunction.Zahl = Complex.Pow(params_num(0).Zahl, New Complex(1 / 3, 0))

                Case "root"
                    ' A degree of 0 is raised to 1 before the roots are computed and listed.
                    If var(1) = 0 Then var(1) = 1

                    Dim solution() As String = AllRoots(params_num(0).Zahl, Convert.ToInt32(var(1))).Split(";"c)

                    If var(2) = 1 Or prevent_stop Then
                        ' quant is reused as the loop counter, so the argument count is gone from
                        ' here on.
                        For quant = 0 To Convert.ToInt32(var(1)) - 1
                            Form1.ListMetrisch.Items.Add(solution(quant))
                        Next
                        Einheitensystem = Einheiten.text
                        m_bStop = True
                    End If

                    ' The returned value is z to the power 1/n; root(16;4) gives 2.
                    CheckForFunction.Zahl = Complex.Pow(params_num(0).Zahl, 1 / params_num(1).Zahl)

                Case "pow"

                    CheckForFunction.Zahl = Complex.Pow(params_num(0).Zahl, params_num(1).Zahl)

                Case "deg"

                    ' Radians to degrees, with the module's own pi constant.
                    deg = 180 * Convert.ToDouble(var(0)) / Const_Kreiszahl_Pi
                    CheckForFunction.Zahl = New Complex(deg, 0)

                Case "rad"

                    deg = Const_Kreiszahl_Pi * Convert.ToDouble(var(0)) / 180
                    CheckForFunction.Zahl = New Complex(deg, 0)

                Case "pow2"

                    ' Raises 2 to the given real power.
                    deg = 2 ^ Convert.ToDouble(var(0))
                    CheckForFunction.Zahl = New Complex(deg, 0)

                Case "sec"

                    ' Secant, cosecant and cotangent are formed as reciprocals of the complex
                    ' cosine, sine and tangent.
                    CheckForFunction.Zahl = 1 / Complex.Cos(params_num(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem
                Case "csc"

                    CheckForFunction.Zahl = 1 / Complex.Sin(params_num(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem
                Case "cot"

                    CheckForFunction.Zahl = 1 / Complex.Tan(params_num(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem

                Case "asec", "arcsec" ' (PI / 2 - arctan(arg1.sign/sqrt(arg1.pow(2)-1)))
                    ' 2 * Atan(1) equals pi/2; the sign of the real part chooses the branch.
                    CheckForFunction.Zahl = 2 * Complex.Atan(1) - Complex.Atan(Math.Sign(params_num(0).Zahl.Real) / Complex.Sqrt(Complex.Pow(params_num(0).Zahl, 2) - 1))
                    Einheitensystem = Einheiten.Zahlensystem

                Case "acsc", "arccsc"
                    CheckForFunction.Zahl = Complex.Atan(Math.Sign(params_num(0).Zahl.Real) / Complex.Sqrt(Complex.Pow(params_num(0).Zahl, 2) - 1))
                    Einheitensystem = Einheiten.Zahlensystem
                Case "acot", "arccot"
                    ' pi/2 minus the arctangent.
                    CheckForFunction.Zahl = 2 * Complex.Atan(1) - Complex.Atan(params_num(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem
                Case "sech"
                    ' The reciprocal hyperbolic functions are built from exponentials, e.g. sech z
                    ' = 2 / (e^z + e^-z).
                    CheckForFunction.Zahl = 2 / (Complex.Exp(params_num(0).Zahl) + Complex.Exp(-params_num(0).Zahl))
                    Einheitensystem = Einheiten.Zahlensystem
                Case "csch"

                    CheckForFunction.Zahl = 2 / (Complex.Exp(params_num(0).Zahl) - Complex.Exp(-params_num(0).Zahl))
                    Einheitensystem = Einheiten.Zahlensystem
                Case "coth"
                    CheckForFunction.Zahl = (Complex.Exp(params_num(0).Zahl) + Complex.Exp(-params_num(0).Zahl)) / (Complex.Exp(params_num(0).Zahl) - Complex.Exp(-params_num(0).Zahl))
                    Einheitensystem = Einheiten.Zahlensystem
                Case "asinh", "arcsinh" ' --> log((arg1 + sqrt(arg1.pow(2) + 1)))
                    CheckForFunction.Zahl = Complex.Log((params_num(0).Zahl + Complex.Sqrt(Complex.Pow(params_num(0).Zahl, 2) + 1)))
                    Einheitensystem = Einheiten.Zahlensystem

                Case "acosh", "arccosh" ' --> log((arg1 + sqrt(arg1.pow(2) - 1)))
                    CheckForFunction.Zahl = Complex.Log((params_num(0).Zahl + Complex.Sqrt(Complex.Pow(params_num(0).Zahl, 2) - 1)))
                    Einheitensystem = Einheiten.Zahlensystem
                Case "atanh", "arctanh" ' --> (log((1 + arg1) / (1 - arg1))) / 2
                    CheckForFunction.Zahl = Complex.Log((1 + params_num(0).Zahl) / (1 - params_num(0).Zahl)) / 2
                    Einheitensystem = Einheiten.Zahlensystem

                Case "asech", "arcsech" ' --> log(sqrt((-1) * arg1.pow(2) + 1) + 1) / arg1
                    CheckForFunction.Zahl = Complex.Log((Complex.Sqrt(-1 * Complex.Pow(params_num(0).Zahl, 2) + 1) + 1) / params_num(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem
                Case "acsch", "arccsch" ' --> log(arg1.sign * sqrt(arg1.pow(2) + 1) + 1) / arg1
                    CheckForFunction.Zahl = Complex.Log((Math.Sign(params_num(0).Zahl.Real) * Complex.Sqrt(Complex.Pow(params_num(0).Zahl, 2) + 1) + 1) / params_num(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem

                Case "acoth", "arccoth"  ' --> log((arg1 + 1) / (arg1 - 1)) / 2
                    CheckForFunction.Zahl = Complex.Log((params_num(0).Zahl + 1) / (params_num(0).Zahl - 1)) / 2
                    Einheitensystem = Einheiten.Zahlensystem

                Case "round", "runden"   'runden [arg0]. Auf [arg1] Stellen

                    ' The second argument gives the digits and must lie in 0 to 15, otherwise an
                    ' exception ends in the Catch. Math.Round rounds midpoints to even by default,
                    ' so round(2.5;0) gives 2.
                    deg = Math.Round(Convert.ToDouble(var(0)), Convert.ToInt32(var(1)))
                    CheckForFunction.Zahl = New Complex(deg, 0)

                Case "asin", "arcsin"

                    ' A real input goes through Math.Asin, which returns NaN outside -1 to 1
                    ' rather than a complex result. Only an input with an imaginary part goes
                    ' through Complex.Asin.
                    If params_num(0).Zahl.Imaginary = 0 Then
                        CheckForFunction.Zahl = New Complex(System.Math.Asin(params_num(0).Zahl.Real), 0)
                    Else
                        CheckForFunction.Zahl = Complex.Asin(params_num(0).Zahl)
                    End If

                    ' The inverse trigonometric cases mark their result as an angle in radians.
                    CheckForFunction.einheit = "rad"
                    Einheitensystem = Einheiten.Winkel

                Case "acos", "arccos"

                    If params_num(0).Zahl.Imaginary = 0 Then
                        CheckForFunction.Zahl = New Complex(System.Math.Acos(params_num(0).Zahl.Real), 0)
                    Else
                        CheckForFunction.Zahl = Complex.Acos(params_num(0).Zahl)
                    End If
                    CheckForFunction.einheit = "rad"
                    Einheitensystem = Einheiten.Winkel

                Case "atan", "arctan"

                    If params_num(0).Zahl.Imaginary = 0 Then
                        CheckForFunction.Zahl = New Complex(System.Math.Atan(params_num(0).Zahl.Real), 0)
                    Else
                        CheckForFunction.Zahl = Complex.Atan(params_num(0).Zahl)
                    End If

                    CheckForFunction.einheit = "rad"
                    Einheitensystem = Einheiten.Winkel
                Case "sin"
                    ' The argument is taken as radians.
                    CheckForFunction.Zahl = Complex.Sin(params_num(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem
                Case "cos"
                    CheckForFunction.Zahl = Complex.Cos(params_num(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem
                Case "tan"
                    CheckForFunction.Zahl = Complex.Tan(params_num(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem
                Case "sinh"
                    CheckForFunction.Zahl = Complex.Sinh(params_num(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem
                Case "cosh"
                    CheckForFunction.Zahl = Complex.Cosh(params_num(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem
                Case "tanh"
                    CheckForFunction.Zahl = Complex.Tanh(params_num(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem

#End Region
                Case Else
                    ' Unknown names land here, and so do "function" and "funktion", whose
                    ' arguments are never parsed.
                    deg = 0
                    Einheitensystem = Einheiten.Zahlensystem
            End Select


        Catch ex As Exception
            ' Any failure in parsing or computing ends here with a zero value and KeinWert.
            CheckForFunction.Zahl = New Complex(0, 0)
            CheckForFunction.wert = KeinWert
        End Try
        ' Both flags are cleared on every path, the Catch included.
        CheckForFunction.isBruch = False
        CheckForFunction.isVector = False
    End Function
End Module
