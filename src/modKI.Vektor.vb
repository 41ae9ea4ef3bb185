' Turns bracketed, semicolon-separated text such as "[1;2;3]" into a vector value, and tests
' whether a value holds anything. ParseToVector splits the text into elements and parses each one
' with ParseExpression. The first three results become x, y and z. IstLeer reports True only when
' every field is zero or empty.
Imports System.Windows.Forms.DataVisualization.Charting


Partial Module modKI

    Function ParseToVector(ByVal expression As String) As VektorBerechnung.Zahlenwert
        Dim result As VektorBerechnung.Zahlenwert
        result.einheit = ""
        Dim Text As String = expression.Replace("[", Nothing).Replace("]", Nothing)

        Dim TMPWert(100) As String
        Dim StartIndex, KlammerAuf, KlammerZu As Int64, Text2, Substring As String
        Dim MatrixWert(100) As VektorBerechnung.Zahlenwert, MatrixIndex As Int64
        MatrixIndex = 0
        StartIndex = 0
        ' StartIndex marks where the current element begins. For "1;2;3" the semicolons yield "1"
        ' and "2", and "3" is parsed after the loop.
        For Index As Integer = 1 To Text.Length - 1
            If Text.Substring(Index, 1) = ";" Then
                Text2 = Text.Substring(StartIndex, Index - StartIndex)
                ' After a parenthesised element, the next semicolon gives an empty slice. VB
                ' treats "" as equal to Nothing, so the slice is skipped and StartIndex stays on
                ' that semicolon.
                If Text2 <> Nothing Then
                    Text2 = Text2.Replace(";", Nothing)
                    result = ParseExpression(Text2)
                    MatrixWert(MatrixIndex) = result
                    TMPWert(MatrixIndex) = result.wert
                    StartIndex = Index + 1
                    MatrixIndex = MatrixIndex + 1
                End If
            ElseIf Text.Substring(Index, 1) = "(" Then
                KlammerAuf = 1
                ' The scan begins on the opening parenthesis, which lifts the depth to 2, so the
                ' depth returns to 1 at the matching close. Semicolons inside the parentheses
                ' therefore do not split the element.
                For KlammerZu = Index To Text.Length - 1
                    If Text.Substring(KlammerZu, 1) = "(" Then
                        KlammerAuf = KlammerAuf + 1
                    ElseIf Text.Substring(KlammerZu, 1) = ")" Then
                        KlammerAuf = KlammerAuf - 1
                    End If

                    If KlammerAuf <= 1 Then Exit For
                Next
                Text2 = Text.Substring(StartIndex, KlammerZu + 1 - StartIndex)
                ' This removes the semicolon left over from the skipped empty slice.
                If Text2.Substring(0, 1) = ";" Then
                    Text2 = Text2.Substring(1)
                End If
                result = ParseExpression(Text2)
                MatrixWert(MatrixIndex) = result
                TMPWert(MatrixIndex) = result.wert
                StartIndex = KlammerZu + 1
                Index = KlammerZu
                MatrixIndex = MatrixIndex + 1
            End If
        Next
        ' Substring at the text length returns an empty string.
        If StartIndex <= Text.Length Then
            Substring = Text.Substring(StartIndex)
            Substring = Substring.Replace(";", Nothing)
            result = ParseExpression(Substring)
            MatrixWert(MatrixIndex) = result
            TMPWert(MatrixIndex) = result.wert
        End If
        Dim AnzElemente As Int64 = MatrixIndex + 1
        ' Later elements are parsed but not kept.
        result.Vektor.x = TMPWert(0)
        result.Vektor.y = TMPWert(1)
        result.Vektor.z = TMPWert(2)
        result.isVector = True

        result.wert = 0
        result.einheit = Nothing
        ParseToVector = result
    End Function

    ''' <summary>
    ''' VB compares Nothing equal to "", so a unit or text of Nothing still counts as empty.
    ''' </summary>
    Function IstLeer(ByVal x As VektorBerechnung.Zahlenwert) As Boolean
        Dim Leer As Boolean = True
        If x.wert <> 0 Then
            Leer = False
        End If
        If x.einheit <> "" Then
            Leer = False
        End If
        If x.Zahl.Real <> 0 Then
            Leer = False
        End If
        If x.Zahl.Imaginary <> 0 Then
            Leer = False
        End If
        If x.Vektor.x <> 0 Then
            Leer = False
        End If
        If x.Vektor.y <> 0 Then
            Leer = False
        End If
        If x.Vektor.z <> 0 Then
            Leer = False
        End If
        If x.Zeichen <> "" Then
            Leer = False
        End If
        If x.Text <> "" Then
            Leer = False
        End If
        IstLeer = Leer
    End Function

End Module
