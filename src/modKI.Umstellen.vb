' Rearranges an equation of the form left=right so that the terms of the right side that do not
' contain the given variable move to the left side with the inverse operator, first for additive
' terms and then for multiplicative factors. SolveExpression splits the right side into tokens in
' the shared liste_Token array, where the Zeichen of slot k is the operator in front of the Text
' of slot k+1, and liste_index counts the used slots. Before each split, KlammerCheck strips one
' outer bracket pair and ClearListeToken empties the slots. Each of the two passes logs
' intermediate strings to Form1.ListMetrisch and lets CheckForFunctionForSolve replace the left
' side.
Imports System.Numerics
Imports GARBEMEX.Form1
Imports GARBEMEX.VektorBerechnung


Partial Module modKI

    ''' <summary>
    ''' Returns the rearranged left side, or Nothing when Expression has no "=", starts with "=", or
    ''' has an empty right side. Example with Variable "x": in "y=2*x+3" the term "+3" moves as
    ''' "-3", giving "y-3". The factor "2" then moves as "/2", giving "(y-3)/2", which
    ''' CheckForFunctionForSolve may still replace.
    ''' </summary>
    Public Function SolveExpression(ByVal Expression As String, ByVal Variable As String) As String
        Dim pos As Long
        Dim exp As String = ""
        Dim result As String = ""
        Dim x As Integer
        Dim stri As String
        Dim inhalt As String
        Dim pos_first As Long
        Dim pos_akt As Long
        Dim klclevel As Long
        Dim teilfunk As String
        Dim unterfunk As String

        ' IndexOf gives -1 when "=" is missing, so pos > 0 excludes both that case and an empty
        ' left side.
        pos = Expression.IndexOf("=")
        If pos > 0 Then
            result = Expression.Substring(0, pos)
            exp = Expression.Substring(pos + 1)

            ' Teile aufsplitten in einzelne Blocks
            ' [Block1] [Oberklammer1] [Block2] [Oberklammer1]

            inhalt = exp

            x = inhalt.Length
            If x = 0 Then
                Exit Function
            End If
            If "+-*/<>(\&|^)".Contains(inhalt.Substring(x - 1, 1)) Then
                inhalt = inhalt.Substring(0, x - 1)
                x = inhalt.Length
            End If
            liste_index = 1
            pos_first = 0

            ' Each pass re-splits the current right side after KlammerCheck, so terms still inside
            ' a bracket after the first pass get a second chance to move.
            For durchlauf As Integer = 1 To 2
                ClearListeToken()
                inhalt = KlammerCheck(exp)
                x = inhalt.Length
                liste_index = 1
                pos_first = 0
                ' Slot 0 has no operator, so the first term (slot 1) is never moved in the
                ' additive step.
                liste_Token(0).Zeichen = ""

                ' suche erstes Trennzeichen bis Klammerebene 1
                Try
                    For pos = 0 To x - 1
                        stri = inhalt.Substring(pos, 1)
                        If stri = "+" Or stri = "-" Then
                            ' pos > 0 keeps a leading sign with the first term, e.g. "-a+b" gives
                            ' "-a", "+", "b"; strings of two characters or fewer are never split.
                            If (pos > 0) And (x > 2) Then
                                teilfunk = inhalt.Substring(pos_first, pos - pos_first)
                                ' After a bracket block pos_first points at its closing ")", so a
                                ' sign right after the block yields the text ")", which is
                                ' dropped: "(a)+b" gives "(a)", "+", "b".
                                If Not (teilfunk = ")") And Not (teilfunk = "]") Then
                                    liste_Token(liste_index).Text = teilfunk
                                    liste_index += 1
                                End If
                                ' The operator gets its own slot after the text, so it belongs to
                                ' the text stored in the next slot.
                                liste_Token(liste_index).Zeichen = stri
                                liste_index += 1
                                pos_first = pos + 1
                            End If
                        ElseIf stri = "(" Then
                            ' Lese kompletten Block 1 Level Klammer innerhalb der Gesamtformel
                            ' Level runterzählen und die übergeorndete Formel unterstesllen
                            klclevel = 1
                            ' Finds the matching ")" by counting depth. If there is none, pos_akt
                            ' ends at x and the next Substring throws. The Try catches this, ends
                            ' the scan, and the rest from pos_first becomes the last piece.
                            For pos_akt = pos + 1 To x - 1
                                If inhalt.Substring(pos_akt, 1) = "(" Then klclevel += 1
                                If inhalt.Substring(pos_akt, 1) = ")" Then klclevel -= 1
                                If klclevel = 0 Then Exit For
                            Next

                            ' If the character before "(" is not "+" or "-", the text before it
                            ' is kept together with the bracket as one token.
                            If pos > 0 Then
                                unterfunk = inhalt.Substring(pos - 1, 1)
                                If Not (unterfunk = "+" Or unterfunk = "-") Then
                                    ' Takes everything from pos_first through the closing bracket,
                                    ' so a prefix stays with its block, e.g. "sin(x)" or "2*(x)"
                                    ' stays one additive token.
                                    teilfunk = inhalt.Substring(pos_first, pos_akt - pos_first + 1)
                                    liste_Token(liste_index).Text = teilfunk
                                    liste_index += 1
                                Else
                                    ' Right after a sign only the bracket content is taken and
                                    ' rewrapped, because the sign is already stored as an
                                    ' operator.
                                    teilfunk = inhalt.Substring(pos + 1, pos_akt - pos - 1)
                                    liste_Token(liste_index).Text = "(" + teilfunk + ")"
                                    liste_index += 1
                                End If
                            Else
                                teilfunk = inhalt.Substring(pos + 1, pos_akt - pos - 1)
                                liste_Token(liste_index).Text = "(" + teilfunk + ")"
                                liste_index += 1
                            End If

                            ' pos_first is set to the ")" itself, not past it, which is why later
                            ' text may start with ")". Setting pos makes the For loop continue
                            ' after the block.
                            pos_first = pos_akt
                            pos = pos_akt
                        End If
                    Next
                Catch ex As Exception

                End Try

                ' Letztes Stueck
                Try
                    ' Contains on the operator list is a substring test, so an empty rest
                    ' (contained in every string), a lone ")" or a lone operator is not stored.
                    teilfunk = inhalt.Substring(pos_first, x - pos_first)
                    If Not "+-*/<>(\&|^)".Contains(teilfunk) Then
                        liste_Token(liste_index).Text = teilfunk
                        liste_index += 1
                    End If
                Catch ex As Exception

                End Try


                ' ziehe Zahlenwerte vor die Klammer
                For pos = 0 To liste_index
                    ' An empty string equals Nothing in VB, so emptied slots are skipped. Only
                    ' texts preceded by "+" or "-" move to result with the opposite sign. Both of
                    ' their slots are emptied so the rebuild leaves them out.
                    If Not liste_Token(pos + 1).Text = Nothing Then
                        ' This is a plain substring test, so any term whose text includes the
                        ' variable name, even inside a longer name, stays on the right side.
                        If Not liste_Token(pos + 1).Text.Contains(Variable) Then
                            Select Case liste_Token(pos).Zeichen
                                Case "+"
                                    result += "-" + liste_Token(pos + 1).Text
                                    liste_Token(pos).Zeichen = ""
                                    liste_Token(pos + 1).Text = ""
                                Case "-"
                                    result += "+" + liste_Token(pos + 1).Text
                                    liste_Token(pos).Zeichen = ""
                                    liste_Token(pos + 1).Text = ""
                                Case Else
                            End Select
                        End If
                    End If
                Next

                ' leeren
                exp = ""
                ' Rebuilds the right side from the remaining slots; an operator is written only
                ' when the next slot still has text, so moved terms leave no dangling sign.
                For pos = 0 To liste_index
                    Try
                        ' Removes the ")" carried over from pos_first after a bracket block; the
                        ' Try swallows the exception that Substring throws on empty text.
                        If liste_Token(pos).Text.Substring(0, 1) = ")" Then
                            liste_Token(pos).Text = liste_Token(pos).Text.Substring(1)
                        End If
                    Catch ex As Exception

                    End Try

                    If (liste_Token(pos).Zeichen <> "") And (liste_Token(pos + 1).Text <> "") Then
                        exp += liste_Token(pos).Zeichen
                    End If
                    If liste_Token(pos).Text <> "" Then exp += liste_Token(pos).Text
                Next

                ClearListeToken()
                inhalt = KlammerCheck(exp)
                x = inhalt.Length
                liste_index = 1
                pos_first = 0
                liste_Token(0).Zeichen = ""

                ' suche erstes Trennzeichen bis Klammerebene 1
                Try
                    ' Same scan as the additive one, but it splits at "*" and "/" outside
                    ' brackets, so a bracketed sum stays one factor.
                    For pos = 0 To x - 1
                        stri = inhalt.Substring(pos, 1)
                        If stri = "*" Or stri = "/" Then
                            If (pos > 0) And (x > 2) Then
                                teilfunk = inhalt.Substring(pos_first, pos - pos_first)
                                If Not (teilfunk = ")") And Not (teilfunk = "]") Then
                                    liste_Token(liste_index).Text = teilfunk
                                    liste_index += 1
                                End If
                                liste_Token(liste_index).Zeichen = stri
                                liste_index += 1
                                pos_first = pos + 1
                            End If
                        ElseIf stri = "(" Then
                            ' Lese kompletten Block 1 Level Klammer innerhalb der Gesamtformel
                            ' Level runterzählen und die übergeorndete Formel unterstesllen
                            klclevel = 1
                            For pos_akt = pos + 1 To x - 1
                                If inhalt.Substring(pos_akt, 1) = "(" Then klclevel += 1
                                If inhalt.Substring(pos_akt, 1) = ")" Then klclevel -= 1
                                If klclevel = 0 Then Exit For
                            Next

                            If pos > 0 Then
                                unterfunk = inhalt.Substring(pos - 1, 1)
                                ' Here a "+" or "-" before "(" also keeps the preceding text with
                                ' the block, e.g. "a+(b)" stays one token.
                                If Not (unterfunk = "*" Or unterfunk = "/") Then
                                    teilfunk = inhalt.Substring(pos_first, pos_akt - pos_first + 1)
                                    liste_Token(liste_index).Text = teilfunk
                                    liste_index += 1
                                Else
                                    teilfunk = inhalt.Substring(pos + 1, pos_akt - pos - 1)
                                    liste_Token(liste_index).Text = "(" + teilfunk + ")"
                                    liste_index += 1
                                End If
                            Else
                                teilfunk = inhalt.Substring(pos + 1, pos_akt - pos - 1)
                                liste_Token(liste_index).Text = "(" + teilfunk + ")"
                                liste_index += 1
                            End If

                            pos_first = pos_akt
                            pos = pos_akt
                        End If
                    Next
                Catch ex As Exception

                End Try

                ' Letztes Stueck
                Try
                    teilfunk = inhalt.Substring(pos_first, x - pos_first)
                    If Not "+-*/<>(\&|^)".Contains(teilfunk) Then
                        liste_Token(liste_index).Text = teilfunk
                        liste_index += 1
                    End If
                Catch ex As Exception

                End Try

                ' ganz vorne als Multiplaktor Sicherheitsmassnahme!
                Try
                    ' Giving slot 0 the operator "*" makes the first factor movable, so it is
                    ' divided out like any other factor without the variable.
                    If liste_Token(0).Zeichen = "" Then liste_Token(0).Zeichen = "*"
                Catch ex As Exception

                End Try


                ' ziehe Zahlenwerte vor die Klammer
                result = "(" + result + ")"

                ' result was wrapped in brackets just before, so each "/" or "*" appended here
                ' applies to the whole left side, e.g. "y-3" with factor "2" becomes "(y-3)/2".
                For pos = 0 To liste_index
                    If Not liste_Token(pos + 1).Text = Nothing Then
                        If Not liste_Token(pos + 1).Text.Contains(Variable) Then
                            Select Case liste_Token(pos).Zeichen
                                Case "*"
                                    result += "/" + liste_Token(pos + 1).Text
                                    liste_Token(pos).Zeichen = ""
                                    liste_Token(pos + 1).Text = ""
                                Case "/"
                                    result += "*" + liste_Token(pos + 1).Text
                                    liste_Token(pos).Zeichen = ""
                                    liste_Token(pos + 1).Text = ""
                                Case Else
                            End Select
                        End If
                    End If
                Next


                exp = ""
                Try
                    ' Clears the helper operator again if the first factor stayed, so the rebuilt
                    ' expression does not begin with "*".
                    If liste_Token(0).Zeichen = "*" Then liste_Token(0).Zeichen = ""
                Catch ex As Exception

                End Try

                For pos = 0 To liste_index
                    If (liste_Token(pos).Zeichen <> "") And (liste_Token(pos + 1).Text <> "") Then
                        exp += liste_Token(pos).Zeichen
                    End If
                    If liste_Token(pos).Text <> "" Then exp += liste_Token(pos).Text
                Next

                Form1.ListMetrisch.Items.Add(result + " # " + exp)

                ' Slot 500, the last one ClearListeToken resets, holds the reply of the function
                ' check. An empty reply keeps result, and the slot is emptied again afterwards.
                liste_Token(500).Text = CheckForFunctionForSolve(exp, result, False)

                Form1.ListMetrisch.Items.Add("rs: " + exp)
                Form1.ListMetrisch.Items.Add(liste_Token(500).Text)

                If liste_Token(500).Text <> "" Then result = liste_Token(500).Text
                liste_Token(500).Text = ""

            Next

            ' Strips one outer bracket pair, such as the one added in the multiplicative step when
            ' no factor was appended.
            result = KlammerCheck(result)
            Form1.ListMetrisch.Items.Add(result + " # " + exp)

            SolveExpression = result
        End If

    End Function

    ''' <summary>
    ''' Strips the first and last characters when they are "(" and ")", checking only those two and
    ''' not whether they match each other. For empty input the Substring exception is caught and the
    ''' input comes back unchanged.
    ''' </summary>
    Private Function KlammerCheck(ByVal Formel As String) As String
        Dim out As String = Formel

        Try
            If Formel.Substring(0, 1) = "(" And Formel.Substring(Formel.Length - 1, 1) = ")" Then
                out = Formel.Substring(1, Formel.Length - 2)
            End If
        Catch ex As Exception

        End Try
        KlammerCheck = out
    End Function

    ''' <summary>
    ''' Resets slots 0 to 500, including scratch slot 500. The move and rebuild loops read one slot
    ''' past liste_index, so stale entries would otherwise reappear in the expression.
    ''' </summary>
    Private Sub ClearListeToken()
        For n As Integer = 0 To 500
            liste_Token(n).Zeichen = ""
            liste_Token(n).Text = ""
            liste_Token(n).wert = 0
            liste_Token(n).Zahl = New Complex(0, 0)
        Next
    End Sub

End Module
