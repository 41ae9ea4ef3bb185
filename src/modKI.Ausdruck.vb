' Evaluates an infix expression string into a Zahlenwert that can hold a complex number, a
' fraction, a vector, a date or a unit text. ParseExpression first cuts the string into operand
' and operator tokens, handing bracket groups back to itself, square-bracket groups to
' ParseToVector and name-plus-bracket groups to CheckForFunction. It then folds the tokens in
' three left-to-right passes: power, shift and bit operators first, then multiplication, division
' and cross product, then addition and subtraction. Each pass copies the operators it does not
' handle, with their folded operands, into the next pass's array. ZeitAddieren and
' ZeitSubtrahieren do the date arithmetic for the last pass, which then turns the result into a
' Julian day through the module fields m_Tag, m_Monat, m_Jahr and m_JD.
Imports System.Math
Imports GARBEMEX.VektorBerechnung

Partial Module modKI

    ''' <summary>
    ''' Returns a default Zahlenwert for an empty string. Parse errors are caught and swallowed
    ''' rather than raised, and any failure in the folding passes yields the value 0.
    ''' </summary>
    Function ParseExpression(Expression As String) As Zahlenwert
        Dim a As New Zahlenwert
        Dim indicator As Double
        Dim Zwischenergebnis As Zahlenwert
        ' Tokens start at index 1 and alternate operand, operator, operand, so operators sit at
        ' even indices; each pass stops at the first two empty slots in a row and reads one slot
        ' past the current index, up to 500.
        Dim ListeTokenZahl(500) As Zahlenwert
        Dim zaehler&
        ' Holds the output of the first pass: the folded operands plus the "+", "-", "*", "/", "\"
        ' and "x" operator tokens, in the same alternating layout.
        Dim term_stack(500) As Zahlenwert
        ' Holds the output of the second pass: the folded operands plus the "+" and "-" tokens
        ' only.
        Dim operator_stack(500) As Zahlenwert
        Dim item_counter&, startPos&, LevelCounter&, indexEnde&
        Dim j&, zaehler2&, i&
        Dim my_op As String, result_char As String
        Dim sub_term As String, before_op$, rest$
        Dim Term As Zahlenwert
        Dim EinheitString$
        ' Characters that count as operators, both for stripping a trailing operator and for
        ' finding where the operand after a "*" or "/" ends.
        Dim Einheitsstrings$ = "+-*/<>(\&|^", Zahlenstring$
        EinheitString = ""
        Zahlenstring = Expression

        ' Wenn es sich um eine komplexe Zahl handelt, dann zunächst diese einlesen
        ' und ggf. bereit stellen.
        Dim komplexe_Zahl As Zahlenwert
        ' A value with a nonzero imaginary part returns at once with its unit text cleared, after
        ' switching the shared Einheitensystem to complex mode; every other input is parsed below.
        komplexe_Zahl = IstKomplex(Zahlenstring)
        If komplexe_Zahl.Zahl.Imaginary <> 0 Then
            komplexe_Zahl.einheit = ""    ' Einheitenstring löschen
            a = komplexe_Zahl
            Einheitensystem = Einheiten.Komplex
            Return a
        End If

        Dim exprLength% = Zahlenstring.Length
        If exprLength = 0 Then Return a

        ' Wenn am Ende ein Operator steht, dann diesen löschen
        Dim lastChar$
        ' Only one trailing character is removed, so "5+" becomes "5", while "5**" keeps one "*".
        lastChar = Zahlenstring.Substring(exprLength - 1, 1)
        If Einheitsstrings.Contains(lastChar) Then
            ' Zeichen am Ende löschen
            Zahlenstring = Zahlenstring.Substring(0, exprLength - 1)
            exprLength = Zahlenstring.Length
        End If

        zaehler = 1
        startPos = 0

        ClearListeToken()

        ' Term in Zahlen und Operatoren zerteilen und gleichzeitig Einheit auslesen
        Try
            ' The body moves item_counter forward itself to skip the second "<" or ">" of a shift
            ' and whole bracket groups; Next then steps past the skipped position.
            For item_counter = 0 To exprLength - 1
                result_char = Zahlenstring.Substring(CInt(item_counter), 1)
                Select Case result_char
                    Case "+", "-", "*", "/", "\", "^", "&", "|", "x"
                        ' A character at index 0 never splits, so a leading sign stays with the
                        ' first number: in "-5*2" the first operand is "-5". Expressions of two
                        ' characters or fewer are never split on these operators.
                        If item_counter > 0 And exprLength > 2 Then
                            ' dann checken ob es sich um Exponential-Zahl handelt
                            Dim checkstring$
                            checkstring = Zahlenstring.Substring(CInt(item_counter - 1), 2)
                            ' These pairs are kept inside one operand. "1E-5" stays a number (only
                            ' upper-case E), the "-" in "3*-2" becomes the sign of the next
                            ' number, and an "x" after "0" or "e" is not read as a cross product.
                            If checkstring <> "E+" And checkstring <> "E-" And
                               checkstring <> "*-" And checkstring <> "/-" And checkstring <> "^-" And
                               checkstring <> "0x" And checkstring <> "ex" Then

                                If result_char = "/" Or result_char = "*" Then

                                    ' Finds the next operator character after the "*" or "/"; if
                                    ' there is none, indexEnde ends at exprLength, so the right
                                    ' part reaches the end of the string.
                                    For indexEnde = item_counter + 1 To exprLength - 1
                                        If Einheitsstrings.Contains(Zahlenstring.Substring(CInt(indexEnde), 1)) Then Exit For
                                    Next
                                    ' Character codes are kept as strings and compared with
                                    ' numbers below; above 57 means past "9", for example a
                                    ' letter.
                                    before_op = CStr(AscW(Zahlenstring.Substring(CInt(item_counter - 1), 1)))
                                    rest = CStr(AscW(Zahlenstring.Substring(CInt(item_counter + 1), 1)))

                                    ' Sonderfall: Term wie z.B. "2r/5" würde durchrutschen
                                    ' Wenn es sich nicht um Konstanten handelt, dann keinen Operator einführen
                                    If before_op <> 93 And ' =  "]"
                                       rest <> 91 And      ' = "["
                                       before_op > 57 And  ' = "9"
                                       rest > 57 And       ' = "9"
                                       Not Const_Konstanten_Text.Contains(","c & Zahlenstring.Substring(CInt(startPos), CInt(item_counter - startPos)) & ","c) And
                                       Not Const_Konstanten_Text.Contains(","c & Zahlenstring.Substring(CInt(item_counter + 1), CInt(indexEnde - item_counter - 1)) & ","c) Then Continue For

                                    sub_term = Zahlenstring.Substring(CInt(startPos), CInt(item_counter - startPos))

                                    ' After a bracket group, startPos points at the closing
                                    ' bracket, so the text before the operator is just ")" or "]"
                                    ' and its value is already stored as a token.
                                    If sub_term <> ")" And sub_term <> "]" Then
                                        ' Zahlen einfügen (sofern es sich nicht um Konstanten handelt
                                        Term = ConvertNumber(sub_term)
                                        ListeTokenZahl(zaehler) = Term
                                        zaehler += 1
                                    End If

                                    ' Operatoren einfügen
                                    ListeTokenZahl(zaehler).Zeichen = result_char
                                    zaehler += 1

                                    ' The next operand starts just after the operator.
                                    startPos = item_counter + 1

                                    ' sub_term ist jetzt immer eine Zahl
                                Else

                                    ' Same handling as for "*" and "/", but without the name
                                    ' check, so "+", "-", "\", "^", "&", "|" and "x" always split
                                    ' here.
                                    sub_term = Zahlenstring.Substring(CInt(startPos), CInt(item_counter - startPos))

                                    If sub_term <> ")" And sub_term <> "]" Then
                                        ' Zahlen einfügen (sofern es sich nicht um Konstanten handelt
                                        Term = ConvertNumber(sub_term)
                                        ListeTokenZahl(zaehler) = Term
                                        zaehler += 1
                                    End If

                                    ' Operatoren einfügen
                                    ListeTokenZahl(zaehler).Zeichen = result_char
                                    zaehler += 1

                                    startPos = item_counter + 1

                                End If
                            End If
                        End If
                    Case "<"
                        ' A single "<" is not an operator and stays part of the operand text; "<<"
                        ' is stored as one token, and both its characters are consumed.
                        If Zahlenstring.Substring(CInt(item_counter + 1), 1) = "<" Then
                            sub_term = Zahlenstring.Substring(CInt(startPos), CInt(item_counter - startPos))
                            Term = ConvertNumber(sub_term)
                            ListeTokenZahl(zaehler) = Term
                            zaehler += 1

                            ' Operatoren einfügen
                            ListeTokenZahl(zaehler).Zeichen = "<<"
                            zaehler += 1

                            startPos = item_counter + 2
                            item_counter += 1
                        End If
                    Case ">"
                        ' Mirrors the "<<" case for a right shift.
                        If Zahlenstring.Substring(CInt(item_counter + 1), 1) = ">" Then
                            sub_term = Zahlenstring.Substring(CInt(startPos), CInt(item_counter - startPos))
                            Term = ConvertNumber(sub_term)
                            ListeTokenZahl(zaehler) = Term
                            zaehler += 1

                            ' Operatoren einfügen
                            ListeTokenZahl(zaehler).Zeichen = ">>"
                            zaehler += 1

                            startPos = item_counter + 2
                            item_counter += 1
                        End If
                    Case "("
                        ' Finds the matching ")" by counting depth; without a match, indexEnde
                        ' ends at exprLength and the group runs to the end of the string.
                        LevelCounter = 1
                        For indexEnde = item_counter + 1 To exprLength - 1
                            If Zahlenstring.Substring(CInt(indexEnde), 1) = "(" Then LevelCounter += 1
                            If Zahlenstring.Substring(CInt(indexEnde), 1) = ")" Then LevelCounter -= 1
                            If LevelCounter = 0 Then Exit For 'bis Ende schließender Klammer suchen: i
                        Next
                        ' A "(" at index 0 or 1 is always treated as a plain group; from index 2
                        ' on, the preceding character decides.
                        If item_counter > 1 Then ' dann nach Funktion suchen, z.B.: cos(34)
                            ' vorher geht ein Term voraus
                            before_op = Zahlenstring.Substring(CInt(item_counter - 1), 1)
                            ' A preceding character that is not an arithmetic operator marks a
                            ' function call such as "cos(34)".
                            If before_op <> "+" And
                               before_op <> "-" And
                               before_op <> "*" And
                               before_op <> "/" And
                               before_op <> "\" And
                               before_op <> "^" Then
                                ' new - Lieber als anderer Term auswerten, Mai 2020
                                ' ist vielleicht optimaler, so weiß auch die Funktion, dass es sich um einen direkten "Funktionsaufruf" handelt
                                If startPos = 0 And exprLength - indexEnde <= 1 Then
                                    ' dann handelt es sich um der einzige Summand, bzw, den Funktionsaufruf, z.B. "cos(PI)"
                                    ' ergibt nur so sinn, da der rest des Terms nur "" ist.
                                    Term = CheckForFunction(Zahlenstring.Substring(CInt(startPos), CInt(indexEnde - startPos)), True)
                                Else
                                    ' The text passed runs from the operand start up to, but not
                                    ' including, the closing bracket. For "cos(PI)", "(" is at 3
                                    ' and ")" at 6, so "cos(PI" is passed. True is passed only
                                    ' when that bracket is the last character and nothing stands
                                    ' before the name.
                                    Term = CheckForFunction(Zahlenstring.Substring(CInt(startPos), CInt(indexEnde - startPos)), False)
                                End If
                                ListeTokenZahl(zaehler) = Term
                                zaehler += 1
                            Else
                                ' Term in Klammern einsetzen
                                Term = ParseExpression(Zahlenstring.Substring(CInt(item_counter + 1), CInt(indexEnde - item_counter - 1)))
                                ListeTokenZahl(zaehler) = Term
                                zaehler += 1
                            End If
                        Else

                            ' Term in Klammern einsetzen
                            Term = ParseExpression(Zahlenstring.Substring(CInt(item_counter + 1), CInt(indexEnde - item_counter - 1)))
                            ListeTokenZahl(zaehler) = Term
                            zaehler += 1
                        End If
                        ' Leaving startPos on the closing bracket is what makes the ")" and "]"
                        ' checks above skip it. Setting item_counter there lets Next continue
                        ' after the group.
                        startPos = indexEnde
                        item_counter = indexEnde
                    Case "["
                        ' Same depth search as for round brackets; the text inside the square
                        ' brackets is parsed as a vector into one operand token.
                        LevelCounter = 1
                        For indexEnde = item_counter + 1 To exprLength - 1
                            If Zahlenstring.Substring(CInt(indexEnde), 1) = "[" Then LevelCounter += 1
                            If Zahlenstring.Substring(CInt(indexEnde), 1) = "]" Then LevelCounter -= 1
                            If LevelCounter = 0 Then Exit For 'bis Ende schließende eckiger Klammer suchen: i
                        Next
                        Term = ParseToVector(Zahlenstring.Substring(CInt(item_counter + 1), CInt(indexEnde - item_counter - 1)))
                        ListeTokenZahl(zaehler) = Term
                        zaehler += 1
                        startPos = indexEnde
                        item_counter = indexEnde
                End Select
            Next item_counter
        Catch ex As Exception
        End Try

        ' Letzte Zahl einfügen
        Try
            ' Any exception during tokenizing stopped that loop but kept the tokens stored so far;
            ' this step adds the text from the last operand start to the end as the final operand.
            sub_term = Zahlenstring.Substring(CInt(startPos), CInt(exprLength - startPos))
            ' Zahlen einfügen
            Term = ConvertNumber(sub_term)
            ListeTokenZahl(zaehler) = Term
            zaehler += 1
        Catch ex As Exception
        End Try

        Try

            '###########################################
            ' ^ << >> & | aufloesen und Zwischenergebnis erstellen und speichern.
            j = 1
            ' First pass: power, shifts and bit operators are folded left to right into
            ' Zwischenergebnis. The unit text is taken from the first operand only and is not
            ' reset when a new operand starts.
            Term = ListeTokenZahl(1)
            Zwischenergebnis = Term
            EinheitString = Term.einheit

            For i = 2 To 499
                ' Two empty slots in a row mean the token list has ended, so the operand still
                ' being folded is pushed as the last entry.
                If IstLeer(ListeTokenZahl(i)) And IstLeer(ListeTokenZahl(i + 1)) Then
                    ' Alle Produkte sind gefunden und aufgelöst, alle Zahlen versorgt
                    term_stack(j) = Term
                    j += 1
                    Exit For ' for Schleife vorzeitig beenden, da kein weiterer Term folgt
                End If
                my_op = ListeTokenZahl(i).Zeichen
                Select Case my_op
                    ' Folding is left to right, so "2^3^2" gives (2^3)^2 = 64.
                    Case "^" ' Hoch rechnen
                        Term = ListeTokenZahl(i + 1)
                        If Term.isBruch = False And Zwischenergebnis.isBruch = True Then
                            ' A fraction raised to a plain number powers numerator and denominator
                            ' separately: (1/2)^2 gives 1/4 before reduction.
                            Zwischenergebnis.zähler = Zwischenergebnis.zähler ^ Term.Zahl.Real
                            Zwischenergebnis.nenner = Zwischenergebnis.nenner ^ Term.Zahl.Real
                            Zwischenergebnis = BruchKürzen(Zwischenergebnis)
                            ' Einheit wurde oben schon abgefragt
                        ElseIf Term.isBruch = True And Zwischenergebnis.isBruch = False Then
                            ' A plain base with a fractional exponent uses wert here, not Zahl.
                            Zwischenergebnis.wert = Zwischenergebnis.wert ^ (Term.zähler / Term.nenner)
                            Zwischenergebnis.Zahl = New Numerics.Complex(Zwischenergebnis.wert, 0)
                        Else
                            Zwischenergebnis.Zahl = Numerics.Complex.Pow(Zwischenergebnis.Zahl, Term.Zahl)
                            ' Prüfen, ob komplexer Relationsteil keinen großen Wert hat und wenn, ignorieren
                            If Abs(Zwischenergebnis.Zahl.Imaginary) < 0.00000001 Then
                                Zwischenergebnis.Zahl = New Numerics.Complex(Zwischenergebnis.Zahl.Real, 0)
                            End If

                            ' Einheit hinzufügen
                            If EinheitString <> "" Then
                                ' Only the exponents 2 and 3 add a suffix, for example "m" becomes
                                ' "m²"; any other exponent leaves the unit text as it was.
                                Select Case Term.wert
                                    Case 2 ' anhängen
                                        EinheitString = EinheitString & "²"
                                    Case 3 ' anhängen
                                        EinheitString = EinheitString & "³"
                                End Select
                                Zwischenergebnis.einheit = EinheitString
                            End If
                        End If
                        Term = Zwischenergebnis
                    Case "<<"
                        Term = ListeTokenZahl(i + 1)
                        ' Convert.ToInt32 rounds to the nearest integer, ties to even. "1<<3"
                        ' gives 8, and the shift count comes from the right operand's wert.
                        indicator = Convert.ToInt32(Zwischenergebnis.Zahl.Real) << Convert.ToInt32(Term.wert)
                        Zwischenergebnis.Zahl = New Numerics.Complex(indicator, 0)
                        Term = Zwischenergebnis
                    Case ">>"
                        Term = ListeTokenZahl(i + 1)
                        indicator = Convert.ToInt32(Zwischenergebnis.Zahl.Real) >> Convert.ToInt32(Term.wert)
                        Zwischenergebnis.Zahl = New Numerics.Complex(indicator, 0)
                        Term = Zwischenergebnis
                    Case "&"
                        Term = ListeTokenZahl(i + 1)
                        ' CLng also rounds; "6&3" gives 2 and "6|3" gives 7. The other fields of
                        ' the left operand, its unit among them, are kept.
                        indicator = CLng(Zwischenergebnis.Zahl.Real) And CLng(Term.wert)
                        Zwischenergebnis.Zahl = New Numerics.Complex(indicator, 0)
                        Term = Zwischenergebnis
                    Case "|"
                        Term = ListeTokenZahl(i + 1)
                        indicator = CLng(Zwischenergebnis.Zahl.Real) Or CLng(Term.wert)
                        Zwischenergebnis.Zahl = New Numerics.Complex(indicator, 0)
                        Term = Zwischenergebnis
                    ' Lower-priority operators end the current operand: it goes to term_stack with
                    ' the operator, and folding restarts from the next token.
                    Case "+", "-", "*", "/", "\", "x"
                        ' term_stack füllen
                        term_stack(j) = Term
                        j += 1
                        ' den op dazu packen
                        term_stack(j) = ListeTokenZahl(i)
                        j += 1

                        ' Hier vorgreiffen...um was für ein Term es sich handelt
                        Term = ListeTokenZahl(i + 1)
                        Zwischenergebnis = Term
                End Select
            Next i


            ' -------------------------------------------------------------------
            ' Zwischenspeicher (term_stack) auswerten und neuspeichern (operator_stack)
            ' * / \ aufgelöst...
            '###########################################
            ' Multiplikation auflösen
            ' Divisionen aufloesen und Zwischenergebnis erstellen und speichern.

            zaehler2 = 1
            ' Second pass: the same walk over term_stack folds "x", "*", "/" and "\" and passes
            ' "+" and "-" on to operator_stack.
            Term = term_stack(1)
            Zwischenergebnis = Term
            EinheitString = Term.einheit
            For i = 2 To 499
                If IstLeer(term_stack(i)) And IstLeer(term_stack(i + 1)) Then
                    operator_stack(zaehler2) = Term
                    zaehler2 += 1
                    Exit For
                End If
                my_op = term_stack(i).Zeichen
                Select Case my_op

                    ' The cross product is taken only when both sides are vectors; otherwise the
                    ' left operand passes on unchanged and the right one is dropped.
                    Case "x" ' Kreuzprodukt
                        Term = term_stack(i + 1)
                        If Term.isVector And Zwischenergebnis.isVector Then
                            Zwischenergebnis.Vektor = Kreuzprodukt(Zwischenergebnis.Vektor, Term.Vektor)
                            Zwischenergebnis.isVector = True
                            ' Einheit wurde oben schon abgefragt
                        End If
                        Term = Zwischenergebnis
                    Case "*" ' Multiplizieren (Skalar und Vektor beachten)

                        Term = term_stack(i + 1)
                        ' Vector cases are tested before fraction cases. Two vectors give their
                        ' scalar product as a plain number, and a number with a vector scales the
                        ' vector by the number's real part.
                        If Term.isVector And Zwischenergebnis.isVector Then
                            Zwischenergebnis.wert = Skalarprodukt(Zwischenergebnis.Vektor, Term.Vektor)
                            Zwischenergebnis.Zahl = New Numerics.Complex(Zwischenergebnis.wert, 0)
                            Zwischenergebnis.isVector = False
                            ' Einheit wurde oben schon abgefragt
                        ElseIf Term.isVector And Not Zwischenergebnis.isVector Then ' Skalar * Vektor
                            Zwischenergebnis.Vektor = Skalar(Zwischenergebnis.Zahl.Real, Term.Vektor)
                            Zwischenergebnis.isVector = True
                            ' Einheit wurde oben schon abgefragt
                        ElseIf Not Term.isVector And Zwischenergebnis.isVector Then ' Skalar * Vektor
                            Zwischenergebnis.Vektor = Skalar(Term.Zahl.Real, Zwischenergebnis.Vektor)
                            Zwischenergebnis.isVector = True
                            ' Einheit wurde oben schon abgefragt
                        ElseIf Term.isBruch And Zwischenergebnis.isBruch Then
                            ' 1/2 * 2/3 gives 2/6, which BruchKürzen then reduces.
                            Zwischenergebnis.zähler = Term.zähler * Zwischenergebnis.zähler
                            Zwischenergebnis.nenner = Term.nenner * Zwischenergebnis.nenner
                            Zwischenergebnis = BruchKürzen(Zwischenergebnis)
                            Zwischenergebnis.isBruch = True
                        ElseIf Term.isBruch And Not Zwischenergebnis.isBruch Then
                            ' A plain number times a fraction folds the number into the numerator:
                            ' 3 * 1/4 gives 3/4.
                            Zwischenergebnis.zähler = Term.zähler * Zwischenergebnis.Zahl.Real
                            Zwischenergebnis.nenner = Term.nenner
                            Zwischenergebnis = BruchKürzen(Zwischenergebnis)
                            Zwischenergebnis.isBruch = True
                        ElseIf Not Term.isBruch And Zwischenergebnis.isBruch Then
                            Zwischenergebnis.zähler = Term.Zahl.Real * Zwischenergebnis.zähler
                            Zwischenergebnis.nenner = Zwischenergebnis.nenner
                            Zwischenergebnis = BruchKürzen(Zwischenergebnis)
                            Zwischenergebnis.isBruch = True
                        Else
                            Zwischenergebnis.Zahl = Zwischenergebnis.Zahl * Term.Zahl
                        End If
                        ' Prüfen, ob komplexer Relationsteil keinen großen Wert hat und wenn, ignorieren
                        If Abs(Zwischenergebnis.Zahl.Imaginary) < 0.00000001 Then
                            Zwischenergebnis.Zahl = New Numerics.Complex(Zwischenergebnis.Zahl.Real, 0)
                        End If
                        ' Einheit hinzufügen
                        If EinheitString <> "" And Term.einheit <> "" Then
                            EinheitString = EinheitString & "*" & Term.einheit
                            Zwischenergebnis.einheit = EinheitString
                        End If
                        Term = Zwischenergebnis
                    Case "/" ' Dividieren
                        Term = term_stack(i + 1)
                        If Term.isBruch And Zwischenergebnis.isBruch Then
                            ' Division by a fraction multiplies crosswise: (1/2)/(3/4) gives 4/6.
                            Zwischenergebnis.zähler = Zwischenergebnis.zähler * Term.nenner
                            Zwischenergebnis.nenner = Zwischenergebnis.nenner * Term.zähler
                            Zwischenergebnis = BruchKürzen(Zwischenergebnis)
                            Zwischenergebnis.isBruch = True
                        ElseIf Term.isBruch And Not Zwischenergebnis.isBruch Then
                            ' A plain number divided by a fraction: 3/(1/4) gives 12/1.
                            Zwischenergebnis.zähler = Term.nenner * Zwischenergebnis.Zahl.Real
                            Zwischenergebnis.nenner = Term.zähler
                            Zwischenergebnis = BruchKürzen(Zwischenergebnis)
                            Zwischenergebnis.isBruch = True
                        ElseIf Not Term.isBruch And Zwischenergebnis.isBruch Then
                            Zwischenergebnis.zähler = Zwischenergebnis.zähler
                            ' A fraction divided by a plain number multiplies only the
                            ' denominator.
                            Zwischenergebnis.nenner = Zwischenergebnis.nenner * Term.Zahl.Real
                            Zwischenergebnis = BruchKürzen(Zwischenergebnis)
                            Zwischenergebnis.isBruch = True
                        Else
                            Zwischenergebnis.Zahl = Zwischenergebnis.Zahl / Term.Zahl
                        End If
                        ' Prüfen, ob komplexer Relationsteil keinen großen Wert hat und wenn, ignorieren
                        If Abs(Zwischenergebnis.Zahl.Imaginary) < 0.00000001 Then
                            Zwischenergebnis.Zahl = New Numerics.Complex(Zwischenergebnis.Zahl.Real, 0)
                        End If
                        ' Einheit hinzufügen
                        If EinheitString <> "" And Term.einheit <> "" Then
                            EinheitString = EinheitString & "/" & Term.einheit
                            Zwischenergebnis.einheit = EinheitString
                        End If
                        Term = Zwischenergebnis
                    Case "\" ' Division mit Rest
                        Term = term_stack(i + 1)
                        ' Both sides are rounded by CLng before integer division: 7.6 \ 2 gives 8
                        ' \ 2 = 4. A divisor that rounds to 0 throws, and the outer Catch turns
                        ' the whole result into 0.
                        Zwischenergebnis.Zahl = New Numerics.Complex(CLng(Zwischenergebnis.Zahl.Real) \ CLng(Term.Zahl.Real), 0)
                        ' Einheit hinzufügen
                        If EinheitString <> "" And Term.einheit <> "" Then
                            EinheitString = EinheitString & "/" & Term.einheit
                            Zwischenergebnis.einheit = EinheitString
                        End If
                        Term = Zwischenergebnis
                    ' "+" and "-" end the product chain, so its folded value is moved to
                    ' operator_stack together with the sign.
                    Case "+", "-" ' Addieren / Subtrahieren Zwischenergebnisse
                        ' operator_stack füllen
                        operator_stack(zaehler2) = Term
                        zaehler2 += 1
                        ' den op dazu packen
                        operator_stack(zaehler2) = term_stack(i)
                        zaehler2 += 1

                        ' Hier vorgreiffen...um was für ein Term es sich handelt
                        Term = term_stack(i + 1)
                        Zwischenergebnis = Term
                End Select
            Next i

            ' -------------------------------------------------------------------
            ' Zwischenspeicher (operator_stack) auswerten und addieren
            ' + und - ergibt letztes Ergebnis
            '###########################################

            ' Plus und Minuszeichen aufloesen und schließlich zusammenfügen
            Term = operator_stack(1)
            ' Third pass: the sums are folded left to right into the final value.
            Zwischenergebnis = Term
            For i = 2 To 499
                If IstLeer(operator_stack(i)) And IstLeer(operator_stack(i + 1)) Then Exit For
                my_op = operator_stack(i).Zeichen
                Select Case my_op
                    Case "+" ' addieren
                        Term = operator_stack(i + 1)
                        If Term.isVector And Zwischenergebnis.isVector Then
                            Zwischenergebnis.Vektor = Addieren(Zwischenergebnis.Vektor, Term.Vektor)
                            Zwischenergebnis.isVector = True
                        ElseIf Term.isBruch And Zwischenergebnis.isBruch Then
                            ' 1/2 + 1/3 gives a numerator of 1*2 + 1*3 = 5 over 6.
                            Zwischenergebnis.zähler = Term.zähler * Zwischenergebnis.nenner + Zwischenergebnis.zähler * Term.nenner
                            Zwischenergebnis.nenner = Term.nenner * Zwischenergebnis.nenner
                            Zwischenergebnis = BruchKürzen(Zwischenergebnis)
                            Zwischenergebnis.isBruch = True
                        ElseIf Term.isBruch And Not Zwischenergebnis.isBruch Then
                            ' A plain number plus a fraction: 2 + 1/4 gives 1 + 4*2 = 9 over 4.
                            Zwischenergebnis.zähler = Term.zähler + Term.nenner * Zwischenergebnis.Zahl.Real
                            Zwischenergebnis.nenner = Term.nenner
                            Zwischenergebnis = BruchKürzen(Zwischenergebnis)
                            Zwischenergebnis.isBruch = True
                        ElseIf Not Term.isBruch And Zwischenergebnis.isBruch Then
                            Zwischenergebnis.zähler = Zwischenergebnis.zähler + Zwischenergebnis.nenner * Term.Zahl.Real
                            Zwischenergebnis.nenner = Zwischenergebnis.nenner
                            Zwischenergebnis = BruchKürzen(Zwischenergebnis)
                            Zwischenergebnis.isBruch = True
                        End If

                        ' ici on vérifie si on a deux fois des dates jour/mois/année et si oui on addie
                        ' z.B. "3.5.2008+3.3.2003"
                        If Term.isZeit And Zwischenergebnis.isZeit Then
                            ' Two dates are added field by field. JD_Berechnen reads only the
                            ' module fields, so they must be set before the call, and its m_JD
                            ' becomes the value, with the unit forced to "jd".
                            Zwischenergebnis = ZeitAddieren(Zwischenergebnis, Term)
                            m_Tag = Zwischenergebnis.Zeit.Tag
                            m_Monat = Zwischenergebnis.Zeit.Monat
                            m_Jahr = Zwischenergebnis.Zeit.Jahr
                            JD_Berechnen()
                            Zwischenergebnis.wert = m_JD
                            Zwischenergebnis.Zahl = New System.Numerics.Complex(Zwischenergebnis.wert, 0)
                            Zwischenergebnis.einheit = "jd"
                            EinheitString = "jd"
                        Else
                            ' Runs for every "+" but a date plus a date, after any vector or
                            ' fraction branch above.
                            Zwischenergebnis.Zahl = Zwischenergebnis.Zahl + Term.Zahl
                        End If
                        ' Prüfen, ob komplexer Relationsteil keinen großen Wert hat und wenn, ignorieren
                        If Abs(Zwischenergebnis.Zahl.Imaginary) < 0.00000001 Then
                            Zwischenergebnis.Zahl = New Numerics.Complex(Zwischenergebnis.Zahl.Real, 0)
                        End If

                    Case "-" ' subtrahieren
                        Term = operator_stack(i + 1)
                        If Term.isVector And Zwischenergebnis.isVector Then
                            Zwischenergebnis.Vektor = Subtrahieren(Zwischenergebnis.Vektor, Term.Vektor)
                            Zwischenergebnis.isVector = True
                            'Einheit wurde oben schon abgefragt
                        ElseIf Term.isBruch And Zwischenergebnis.isBruch Then
                            ' 3/4 - 1/2 gives 3*2 - 1*4 = 2 over 8, which is then reduced.
                            Zwischenergebnis.zähler = Zwischenergebnis.zähler * Term.nenner - Term.zähler * Zwischenergebnis.nenner
                            Zwischenergebnis.nenner = Term.nenner * Zwischenergebnis.nenner
                            Zwischenergebnis = BruchKürzen(Zwischenergebnis)
                            Zwischenergebnis.isBruch = True
                        ElseIf Term.isBruch And Not Zwischenergebnis.isBruch Then
                            ' A plain number minus a fraction: 1 - 1/4 gives 4*1 - 1 = 3 over 4.
                            Zwischenergebnis.zähler = Term.nenner * Zwischenergebnis.Zahl.Real - Term.zähler
                            Zwischenergebnis.nenner = Term.nenner
                            Zwischenergebnis = BruchKürzen(Zwischenergebnis)
                            Zwischenergebnis.isBruch = True
                        ElseIf Not Term.isBruch And Zwischenergebnis.isBruch Then
                            Zwischenergebnis.zähler = Zwischenergebnis.zähler - Zwischenergebnis.nenner * Term.Zahl.Real
                            Zwischenergebnis.nenner = Zwischenergebnis.nenner
                            Zwischenergebnis = BruchKürzen(Zwischenergebnis)
                            Zwischenergebnis.isBruch = True
                        End If

                        ' ici on vérifie si on a deux fois des dates jour/mois/année et si oui on soustrait la 2ème
                        ' z.B. "3.5.2008-3.3.2003"
                        If Term.isZeit And Zwischenergebnis.isZeit Then
                            ' Date minus date follows the same order as the addition: fields
                            ' first, then JD_Berechnen, then m_JD and the "jd" unit.
                            Zwischenergebnis = ZeitSubtrahieren(Zwischenergebnis, Term)
                            m_Tag = Zwischenergebnis.Zeit.Tag
                            m_Monat = Zwischenergebnis.Zeit.Monat
                            m_Jahr = Zwischenergebnis.Zeit.Jahr
                            JD_Berechnen()
                            Zwischenergebnis.wert = m_JD
                            Zwischenergebnis.Zahl = New System.Numerics.Complex(Zwischenergebnis.wert, 0)
                            Zwischenergebnis.einheit = "jd"
                            EinheitString = "jd"
                        Else
                            Zwischenergebnis.Zahl = Zwischenergebnis.Zahl - Term.Zahl
                        End If
                        ' Prüfen, ob komplexer Relationsteil keinen großen Wert hat und wenn, ignorieren
                        If Abs(Zwischenergebnis.Zahl.Imaginary) < 0.00000001 Then
                            Zwischenergebnis.Zahl = New Numerics.Complex(Zwischenergebnis.Zahl.Real, 0)
                        End If

                        ' Unlike the "+" case, Term is set to the running result here; the next
                        ' step reads Term afresh from operator_stack either way.
                        Term = Zwischenergebnis

                End Select
            Next i

            ' -------------------------------------------------------------------

        Catch ex As Exception
            ' Only the number is reset; the unit returned below comes from EinheitString, which
            ' this Catch does not clear.
            Zwischenergebnis.Zahl = New Numerics.Complex(0, 0)
            Zwischenergebnis.einheit = ""
        End Try

        ' Reduces once more, because the last step may not have gone through BruchKürzen.
        If Zwischenergebnis.isBruch = True Then Zwischenergebnis = BruchKürzen(Zwischenergebnis)

        Term = Zwischenergebnis
        ' The passes compute Zahl only; wert, which argument lists and vectors read, follows it.
        Term.wert = Term.Zahl.Real
        ' The unit comes from the running EinheitString, not from the folded operand's own unit
        ' field.
        Term.einheit = EinheitString
        a = Term
        Return a

    End Function

    ' ##############################################################################
    Function ZeitAddieren(z1 As Zahlenwert, z2 As Zahlenwert) As Zahlenwert
        ' Adds two dates field by field, without calendar rules beyond the carries below.
        Dim zres As Zahlenwert

        zres = z1
        zres.Zeit.Jahr = z1.Zeit.Jahr + z2.Zeit.Jahr
        zres.Zeit.Monat = z1.Zeit.Monat + z2.Zeit.Monat
        zres.Zeit.Tag = z1.Zeit.Tag + z2.Zeit.Tag

        ' The day carries at most once, measured against MonatsTage of the first date's month.
        ' With 20.11 + 15.2 and MonatsTage(11) = 30, the day becomes 5 and the month 14.
        If zres.Zeit.Tag > MonatsTage(z1.Zeit.Monat) Then
            zres.Zeit.Monat += 1
            zres.Zeit.Tag = zres.Zeit.Tag - MonatsTage(z1.Zeit.Monat)
        End If

        ' Carries whole years out of the month: month 14 becomes month 2 of the next year.
        Do Until zres.Zeit.Monat <= 12
            zres.Zeit.Jahr += 1
            zres.Zeit.Monat = zres.Zeit.Monat - 12
        Loop

        Return zres
    End Function

    ' ##############################################################################
    Public Function ZeitSubtrahieren(z1 As Zahlenwert, z2 As Zahlenwert) As Zahlenwert
        ' Subtracts two dates field by field. "3.5.2008 - 3.3.2003" gives day 0, month 2, year 5.
        Dim zres As Zahlenwert

        zres = z1
        zres.Zeit.Jahr = z1.Zeit.Jahr - z2.Zeit.Jahr
        zres.Zeit.Monat = z1.Zeit.Monat - z2.Zeit.Monat
        zres.Zeit.Tag = z1.Zeit.Tag - z2.Zeit.Tag

        ' Only a negative day borrows, so day 0 is kept. The borrow adds MonatsTage of the first
        ' date's month, not of the month before it.
        If zres.Zeit.Tag < 0 Then
            zres.Zeit.Monat -= 1
            zres.Zeit.Tag = zres.Zeit.Tag + MonatsTage(z1.Zeit.Monat)
        End If

        ' Month 0 or below borrows whole years: month 0 becomes 12 with one year less.
        Do Until zres.Zeit.Monat > 0
            zres.Zeit.Jahr -= 1
            zres.Zeit.Monat = zres.Zeit.Monat + 12
        Loop

        Return zres
    End Function

End Module
