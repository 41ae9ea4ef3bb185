' Inverts the outermost function of an expression while solving an equation for it. The function
' name and argument text are split at the first "(", and empty arguments are filled with 0. Each
' top-level argument is then parsed with ParseExpression into vektorZ and its value into vektor.
' The lowercased name then selects a case: sqrt/wurzel/sqr, root3 and pow2 build the inverse
' applied to links and strip the name from expression through ByRef. Other names evaluate into the
' local Z and may set the shared Einheitensystem, and the return value stays empty.
Imports System.Math
Imports System.Numerics

Partial Module modKI
    ''' <summary>
    ''' Callers get back the rewritten opposite side, or an empty string when the name has no
    ''' inversion here; expression is changed only in the three inverting cases.
    ''' </summary>
    Public Function CheckForFunctionForSolve(ByRef expression As String, links As String, Optional prevent_stop As Boolean = False) As String
        Dim Functionstring, Rest As String
        Dim pos As Long
        Dim vektor(100) As String
        Dim Z As VektorBerechnung.Zahlenwert
        Dim vektorZ(100) As VektorBerechnung.Zahlenwert
        Dim wert(10) As Double
        Dim vektorcount As Long
        Dim p1, u As Long
        Dim argumentstring As String
        Dim tmpstr As String
        Dim functiontoCheck As String = ""

        Try
            ' Without any "(", IndexOf gives -1 and Substring(0, -1) throws, so the Catch runs,
            ' expression stays unchanged and an empty string is returned.
            pos = expression.IndexOf("(")
            Functionstring = expression.Substring(0, pos)
            ' Removes only the leading function name: "sqrt(x+1)" gives "(x+1)", and
            ' "sqrt(sqrt(x))" gives "(sqrt(x))".
            Dim ErsteFunktion = expression.Substring(pos)
            ' Rest keeps the call's closing bracket: "sqrt(x+1)" gives "x+1)".
            Rest = expression.Substring(pos + 1)
            If Rest.Length > 0 Then
                ' Empty arguments become 0: "round(x;;2)" gives Rest "x;0;2)", and "pow(;2)" gives
                ' ";2)" and then "0;2)".
                Rest = Rest.Replace(";;", ";0;")
                If Rest.Substring(0, 1) = ";" Then
                    Rest = "0" + Rest
                End If
            End If

            ' This first Select compares case-sensitively, while the second one lowercases the
            ' name.
            Select Case Functionstring
                Case "function", "funktion"
                    Exit Select
                Case Else
                    vektorcount = 0
                    pos = 0
                    ' The scan starts at index 1, so index 0 is never a separator or group opener;
                    ' the "0" prepended above is what lets ";2)" still split into the two
                    ' arguments "0" and "2)".
                    For i As Integer = 1 To Rest.Length - 1
                        tmpstr = Rest.Substring(i, 1)
                        If tmpstr = ";" Then
                            argumentstring = Rest.Substring(pos, i - pos)
                            ' In Visual Basic, comparing a string with Nothing treats "" as equal,
                            ' so an empty segment takes the Else branch, which stores 0 and still
                            ' uses up an argument slot.
                            If argumentstring <> Nothing Then
                                argumentstring = argumentstring.Replace(";", Nothing)
                                Z = ParseExpression(argumentstring)
                                vektorZ(vektorcount) = Z
                                vektor(vektorcount) = Z.wert
                                pos = i + 1
                                vektorcount += 1
                            Else
                                vektorZ(vektorcount).wert = 0
                                vektor(vektorcount) = 0
                                pos = i + 1
                                vektorcount += 1
                            End If
                        ElseIf tmpstr = "(" Then
                            ' Depth starts at 1 and the "(" at index i raises it to 2, so the
                            ' inner loop stops at the ")" that brings it back to 1, which is the
                            ' matching bracket.
                            p1 = 1
                            For u = i To Rest.Length - 1
                                If Rest.Substring(u, 1) = "(" Then
                                    p1 = p1 + 1
                                ElseIf Rest.Substring(u, 1) = ")" Then
                                    p1 = p1 - 1
                                End If
                                If p1 <= 1 Then Exit For
                            Next
                            ' With unbalanced brackets the inner loop ends with u equal to
                            ' Rest.Length, this Substring throws, and the Catch returns an empty
                            ' string.
                            argumentstring = Rest.Substring(pos, u + 1 - pos)
                            If argumentstring.Substring(1, 1) = ";" Then argumentstring = argumentstring.Substring(2)
                            Z = ParseExpression(argumentstring)
                            vektorZ(vektorcount) = Z
                            vektor(vektorcount) = Z.wert
                            pos = u + 1
                            ' Setting i to u makes Next resume just after the closing bracket.
                            i = CInt(u)

                            vektorcount += 1
                        End If
                    Next
                    ' Whatever follows the last separator, including the call's trailing ")",
                    ' becomes the final argument after its ";" characters are removed.
                    If pos <= Rest.Length Then
                        argumentstring = Rest.Substring(pos)
                        argumentstring = argumentstring.Replace(";", Nothing)
                        Z = ParseExpression(argumentstring)
                        vektorZ(vektorcount) = Z
                        vektor(vektorcount) = Z.wert
                    End If
                    vektorcount += 1
            End Select


            Z.wert = 0
            Z.einheit = Nothing
            Dim ergebnis As Double = 0


            Select Case Functionstring.ToLower
                Case "sqrt", "wurzel", "sqr"
                    ' Solving "sqrt(x+1)" against links "9" returns "(9)^2" and leaves expression
                    ' as "(x+1)", so the caller continues with the bracketed argument.
                    functiontoCheck = "(" + links + ")^2"
                    expression = ErsteFunktion
                ' These names, like "root", change nothing here, not even Einheitensystem, whereas
                ' Case Else resets it.
                Case "ln", "log", "lg", "ld", "exp"
                Case "root3"
                    functiontoCheck = "(" + links + ")^3"
                    expression = ErsteFunktion
                Case "root"
                    Exit Select
                Case "pow"
                    Z.Zahl = Complex.Pow(vektorZ(0).Zahl, vektorZ(1).Zahl)
                Case "deg"
                    ' Degrees are obtained by multiplying the first argument by 180 and dividing
                    ' by Const_Kreiszahl_Pi; "rad" does the reverse.
                    ergebnis = 180 * Convert.ToDouble(vektor(0)) / Const_Kreiszahl_Pi
                    Z.Zahl = New Complex(ergebnis, 0)
                Case "rad"
                    ergebnis = Const_Kreiszahl_Pi * Convert.ToDouble(vektor(0)) / 180
                    Z.Zahl = New Complex(ergebnis, 0)
                Case "pow2"
                    ' Solving "pow2(x)" against "16" returns "sqrt(16)".
                    functiontoCheck = "sqrt(" + links + ")"
                    expression = ErsteFunktion
                Case "sec" 'Sekante
                    Z.Zahl = 1 / Complex.Cos(vektorZ(0).Zahl)
                    ' Einheitensystem is module-level state, so these cases change the unit system
                    ' seen by later code, not only this call.
                    Einheitensystem = Einheiten.Zahlensystem
                Case "csc" 'Kosekante
                    Z.Zahl = 1 / Complex.Sin(vektorZ(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem
                Case "cot" 'Kotangens
                    Z.Zahl = 1 / Complex.Tan(vektorZ(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem
                Case "asec", "arcsec" 'Arcussekante
                    ' 2 * Atan(1) is pi/2; Math.Sign gives 0 for a zero real part, so a purely
                    ' imaginary argument makes the inner Atan term 0.
                    Z.Zahl = 2 * Complex.Atan(1) - Complex.Atan(Math.Sign(vektorZ(0).Zahl.Real) / Complex.Sqrt(Complex.Pow(vektorZ(0).Zahl, 2) - 1))
                    Einheitensystem = Einheiten.Zahlensystem
                Case "acsc", "arccsc" 'Arcuskosekante
                    Z.Zahl = Complex.Atan(Math.Sign(vektorZ(0).Zahl.Real) / Complex.Sqrt(Complex.Pow(vektorZ(0).Zahl, 2) - 1))
                    Einheitensystem = Einheiten.Zahlensystem
                Case "acot", "arccot" 'Arcuskotangens
                    Z.Zahl = 2 * Complex.Atan(1) - Complex.Atan(vektorZ(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem
                Case "sech" 'Sekansh
                    Z.Zahl = 2 / (Complex.Exp(vektorZ(0).Zahl) + Complex.Exp(-vektorZ(0).Zahl))
                    Einheitensystem = Einheiten.Zahlensystem
                Case "csch" 'Kosekansh
                    Z.Zahl = 2 / (Complex.Exp(vektorZ(0).Zahl) - Complex.Exp(-vektorZ(0).Zahl))
                    Einheitensystem = Einheiten.Zahlensystem
                Case "coth" 'Kotangensh
                    Z.Zahl = (Complex.Exp(vektorZ(0).Zahl) + Complex.Exp(-vektorZ(0).Zahl)) / (Complex.Exp(vektorZ(0).Zahl) - Complex.Exp(-vektorZ(0).Zahl))
                    Einheitensystem = Einheiten.Zahlensystem
                Case "asinh", "arcsinh"
                    Z.Zahl = Complex.Log(vektorZ(0).Zahl + Complex.Sqrt(Complex.Pow(vektorZ(0).Zahl, 2) + 1))
                    Einheitensystem = Einheiten.Zahlensystem
                Case "acosh", "arccosh"
                    Z.Zahl = Complex.Log(vektorZ(0).Zahl + Complex.Sqrt(Complex.Pow(vektorZ(0).Zahl, 2) - 1))
                    Einheitensystem = Einheiten.Zahlensystem
                Case "atanh", "arctanh"
                    Z.Zahl = Complex.Log(((1 + vektorZ(0).Zahl) / (1 - vektorZ(0).Zahl))) / 2
                    Einheitensystem = Einheiten.Zahlensystem
                Case "asech", "arcsech"
                    Z.Zahl = Complex.Log((Complex.Sqrt(-1 * Complex.Pow(vektorZ(0).Zahl, 2) + 1) + 1) / vektorZ(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem
                Case "acsch", "arccsch"
                    Z.Zahl = Complex.Log((Math.Sign(vektorZ(0).Zahl.Real) * Complex.Sqrt(Complex.Pow(vektorZ(0).Zahl, 2) + 1) + 1) / vektorZ(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem
                Case "acoth", "arccoth"
                    Z.Zahl = Complex.Log((vektorZ(0).Zahl + 1) / (vektorZ(0).Zahl - 1)) / 2
                    Einheitensystem = Einheiten.Zahlensystem
                Case "round", "runden"
                    ' With a single argument vektor(1) is still Nothing, which Convert.ToInt32
                    ' turns into 0 digits; Math.Round's default rounds halves to even, so 2.5
                    ' gives 2.
                    ergebnis = Math.Round(Convert.ToDouble(vektor(0)), Convert.ToInt32(vektor(1)))
                    Z.Zahl = New Complex(ergebnis, 0)
                Case "asin", "arcsin"
                    ' A real argument uses Math.Asin, which gives NaN outside [-1, 1] instead of a
                    ' complex result; only a nonzero imaginary part selects Complex.Asin.
                    If vektorZ(0).Zahl.Imaginary = 0 Then
                        Z.Zahl = New Complex(Math.Asin(vektorZ(0).Zahl.Real), 0)
                    Else
                        Z.Zahl = Complex.Asin(vektorZ(0).Zahl)
                    End If
                    ' The inverse trigonometric cases tag the result "rad" and switch
                    ' Einheitensystem to angles instead of plain numbers.
                    Z.einheit = "rad"
                    Einheitensystem = Einheiten.Winkel
                Case "acos", "arccos"
                    If vektorZ(0).Zahl.Imaginary = 0 Then
                        Z.Zahl = New Complex(Math.Acos(vektorZ(0).Zahl.Real), 0)
                    Else
                        Z.Zahl = Complex.Acos(vektorZ(0).Zahl)
                    End If
                    Z.einheit = "rad"
                    Einheitensystem = Einheiten.Winkel
                Case "atan", "arctan"
                    If vektorZ(0).Zahl.Imaginary = 0 Then
                        Z.Zahl = New Complex(Math.Atan(vektorZ(0).Zahl.Real), 0)
                    Else
                        Z.Zahl = Complex.Atan(vektorZ(0).Zahl)
                    End If
                    Z.einheit = "rad"
                    Einheitensystem = Einheiten.Winkel
                Case "sin"
                    Z.Zahl = Complex.Sin(vektorZ(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem
                Case "cos"
                    Z.Zahl = Complex.Cos(vektorZ(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem
                Case "tan"
                    Z.Zahl = Complex.Tan(vektorZ(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem
                Case "sinh"
                    Z.Zahl = Complex.Sinh(vektorZ(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem
                Case "cosh"
                    Z.Zahl = Complex.Cosh(vektorZ(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem
                Case "tanh"
                    Z.Zahl = Complex.Tanh(vektorZ(0).Zahl)
                    Einheitensystem = Einheiten.Zahlensystem
                ' "function" and "funktion" also end up here, because no case of this Select names
                ' them.
                Case Else
                    ergebnis = 0
                    Einheitensystem = Einheiten.Zahlensystem
            End Select

        Catch ex As Exception
            ' Every exception ends here, so the returned functiontoCheck is whatever was set
            ' before the failure, which is empty when the argument parsing fails.
            Z.Zahl = New Complex(0, 0)
            Z.wert = KeinWert
        End Try
        ' Both flags are cleared on the normal path and on the error path.
        Z.isBruch = False
        Z.isVector = False

        Return functiontoCheck
    End Function


End Module
