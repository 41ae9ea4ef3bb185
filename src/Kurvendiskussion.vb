Imports System.Numerics

''' <summary>
''' Kurvendiskussion einer ganzrationalen Funktion in x. Diskussion liest den Text ein und setzt alle
''' Ergebnisse neu. Die Felder der Stellen sind 1-basiert, so wie Form1 sie liest.
''' </summary>
Module Kurvendiskussion

    Public Funktionsgleichungen(3) As String    ' f, f', f'', f''' als Text
    Public grad As Integer

    ' lineare Funktion: Anstieg und y-Achsenabschnitt
    Public m As Double
    Public n As Double

    ' quadratische Funktion
    Public Scheitelpunktsform As String
    Public Scheitelpunkt As String
    Public Dis As Double

    Public c_NS As Integer
    Public Nullstellen() As Complex
    Public c_MA As Integer
    Public Maxima() As Double
    Public c_MI As Integer
    Public Minima() As Double
    Public c_WS As Integer
    Public Wendestellen() As Double
    Public Wendestellen_c() As Integer      ' Vielfachheit als Nullstelle von f''
    Public c_SS As Integer
    Public Sattelstellen() As Double

    ' Koeffizienten von f, f', f'' und f''' aufsteigend: Koeffizienten(k)(i) gehört zu x^i
    Private Koeffizienten(3)() As Double

    Public Sub Diskussion(ByVal Text As String)
        Dim i As Integer
        Dim k As Integer

        grad = 0 : m = 0 : n = 0 : Dis = 0
        Scheitelpunktsform = "" : Scheitelpunkt = ""
        c_MA = 0 : c_MI = 0 : c_WS = 0 : c_SS = 0
        ReDim Maxima(0), Minima(0), Wendestellen(0), Wendestellen_c(0), Sattelstellen(0)

        ' Was sich nicht als Polynom lesen lässt, bleibt f(x) = 0.
        Try
            Koeffizienten(0) = Einlesen(Text)
        Catch ex As Exception
            Koeffizienten(0) = {0.0}
        End Try

        For k = 1 To 3
            Koeffizienten(k) = Ableiten(Koeffizienten(k - 1))
        Next
        For k = 0 To 3
            Funktionsgleichungen(k) = AlsText(Koeffizienten(k))
        Next

        grad = Koeffizienten(0).GetUpperBound(0)
        Dim a() As Double = Koeffizienten(0)

        If grad = 1 Then
            m = a(1)
            n = a(0)
        End If

        If grad = 2 Then
            ' f(x) = a(x-d)^2+e mit d = -b/2a und e = c-b²/4a; "+ 0.0" macht aus -0 eine 0
            Dim d As Double = -a(1) / (2 * a(2)) + 0.0
            Dim e As Double = a(0) - a(1) ^ 2 / (4 * a(2)) + 0.0
            Select Case a(2)
                Case 1 : Scheitelpunktsform = ""
                Case -1 : Scheitelpunktsform = "-"
                Case Else : Scheitelpunktsform = a(2).ToString
            End Select
            Scheitelpunktsform = Scheitelpunktsform & "(x" & MitVorzeichen(-d) & ")^2" & MitVorzeichen(e)
            Scheitelpunkt = "S(" & d.ToString & "|" & e.ToString & ")"
            Dis = a(1) ^ 2 - 4 * a(2) * a(0)
        End If

        ' Nullstellen von f, komplexe eingeschlossen
        Dim Vielfachheit As List(Of Integer) = Nothing
        Dim Stellen As List(Of Complex) = Wurzeln(Koeffizienten(0), Vielfachheit)
        c_NS = Stellen.Count
        ReDim Nullstellen(c_NS)
        For i = 1 To c_NS
            Nullstellen(i) = Stellen(i - 1)
        Next

        ' Reelle Nullstellen von f': einfache sind Extrema (Vorzeichen von f''), gerade vielfache
        ' Sattelstellen, denn f' wechselt dort das Vorzeichen nicht.
        Stellen = Wurzeln(Koeffizienten(1), Vielfachheit)
        For i = 0 To Stellen.Count - 1
            If Stellen(i).Imaginary <> 0 Then Continue For
            If Vielfachheit(i) Mod 2 = 0 Then
                Anhängen(Sattelstellen, c_SS, Stellen(i).Real)
            ElseIf Vielfachheit(i) = 1 Then
                Dim f2 As Double = Y_Wert(Stellen(i).Real, Koeffizienten(2))
                If f2 < 0 Then Anhängen(Maxima, c_MA, Stellen(i).Real)
                If f2 > 0 Then Anhängen(Minima, c_MI, Stellen(i).Real)
            End If
        Next

        ' Wendestellen: reelle Nullstellen von f'' mit ungerader Vielfachheit (Vorzeichenwechsel)
        Stellen = Wurzeln(Koeffizienten(2), Vielfachheit)
        For i = 0 To Stellen.Count - 1
            If Stellen(i).Imaginary = 0 And Vielfachheit(i) Mod 2 = 1 Then
                Anhängen(Wendestellen, c_WS, Stellen(i).Real)
                ReDim Preserve Wendestellen_c(c_WS)
                Wendestellen_c(c_WS) = Vielfachheit(i)
            End If
        Next

    End Sub

    ''' <summary>
    ''' f(x) nach dem Horner-Schema; ohne Koeffizienten die zuletzt diskutierte Funktion.
    ''' </summary>
    Public Function Y_Wert(ByVal x As Double, Optional ByVal a() As Double = Nothing) As Double
        If a Is Nothing Then a = Koeffizienten(0)
        Dim y As Double = 0
        For i As Integer = a.GetUpperBound(0) To 0 Step -1
            y = y * x + a(i)
        Next
        Return y
    End Function

    ''' <summary>
    ''' Liest Summanden wie "-0,5x^2", "3x", "x" oder "4" (Zahlen in der aktuellen Kultur). Die
    ''' Funktion steht hinter einem "=", z.B. "f(x)=x^2-1".
    ''' </summary>
    Private Function Einlesen(ByVal Text As String) As Double()
        Dim a(0) As Double
        Dim Start As Integer = 0
        Dim Summand As String
        Dim p As Integer
        Dim Faktor As Double
        Dim Exponent As Integer

        If Text.Contains("=") Then Text = Text.Substring(Text.IndexOf("=") + 1)
        Text = Text.Replace(" ", "").Replace("*", "").ToLower

        For i As Integer = 1 To Text.Length
            ' ein + oder - trennt Summanden, außer direkt nach "^"
            If i < Text.Length AndAlso Not ((Text(i) = "+"c Or Text(i) = "-"c) And Text(i - 1) <> "^"c) Then Continue For

            Summand = Text.Substring(Start, i - Start)
            Start = i
            p = Summand.IndexOf("x")
            If p = -1 Then
                Faktor = CDbl(Summand)
                Exponent = 0
            Else
                Select Case Summand.Substring(0, p)
                    Case "", "+" : Faktor = 1
                    Case "-" : Faktor = -1
                    Case Else : Faktor = CDbl(Summand.Substring(0, p))
                End Select
                If p = Summand.Length - 1 Then
                    Exponent = 1
                Else
                    Exponent = CInt(Summand.Substring(p + 1).Replace("^", ""))
                End If
            End If
            If Exponent > a.GetUpperBound(0) Then ReDim Preserve a(Exponent)
            a(Exponent) += Faktor
        Next

        Return Kürzen(a)
    End Function

    ' entfernt führende Nullkoeffizienten, so dass die obere Grenze der Grad ist
    Private Function Kürzen(ByVal a() As Double) As Double()
        Dim h As Integer = a.GetUpperBound(0)
        Do While h > 0 AndAlso a(h) = 0
            h -= 1
        Loop
        ReDim Preserve a(h)
        Return a
    End Function

    Private Function Ableiten(ByVal a() As Double) As Double()
        If a.GetUpperBound(0) = 0 Then Return {0.0}
        Dim b(a.GetUpperBound(0) - 1) As Double
        For i As Integer = 1 To a.GetUpperBound(0)
            b(i - 1) = a(i) * i
        Next
        Return b
    End Function

    ' Schreibweise wie "3x^2-3", "2x", "0"
    Private Function AlsText(ByVal a() As Double) As String
        Dim s As String = ""
        Dim Faktor As String
        For p As Integer = a.GetUpperBound(0) To 0 Step -1
            If a(p) = 0 Then Continue For
            Faktor = Math.Abs(a(p)).ToString
            If p > 0 And Math.Abs(a(p)) = 1 Then Faktor = ""
            If a(p) < 0 Then
                s = s & "-"
            ElseIf s <> "" Then
                s = s & "+"
            End If
            s = s & Faktor
            If p = 1 Then s = s & "x"
            If p > 1 Then s = s & "x^" & p.ToString
        Next
        If s = "" Then s = "0"
        Return s
    End Function

    Private Function MitVorzeichen(ByVal Wert As Double) As String
        If Wert > 0 Then Return "+" & Wert.ToString
        If Wert < 0 Then Return Wert.ToString
        Return ""
    End Function

    Private Sub Anhängen(ByRef Feld() As Double, ByRef Anzahl As Integer, ByVal Wert As Double)
        Anzahl += 1
        ReDim Preserve Feld(Anzahl)
        Feld(Anzahl) = Wert
    End Sub

    ''' <summary>
    ''' Verschiedene Nullstellen eines Polynoms, nach Realteil geordnet, mit ihrer Vielfachheit.
    ''' Der Faktor x^k wird exakt abgespalten, der Rest geht an MathNet (Begleitmatrix).
    ''' </summary>
    Private Function Wurzeln(ByVal a() As Double, ByRef Vielfachheit As List(Of Integer)) As List(Of Complex)
        Dim roh As New List(Of Complex)
        Dim k As Integer = 0
        Do While k < a.GetUpperBound(0) AndAlso a(k) = 0
            roh.Add(Complex.Zero)
            k += 1
        Loop
        If a.GetUpperBound(0) - k >= 1 Then
            roh.AddRange(MathNet.Numerics.FindRoots.Polynomial(a.Skip(k).ToArray))
        End If

        ' Eine k-fache Nullstelle kommt als k dicht beieinander liegende Werte zurück; ihr Mittelwert
        ' ist genauer als jeder einzelne.
        Dim Stellen As New List(Of Complex)
        Vielfachheit = New List(Of Integer)
        Dim benutzt(roh.Count) As Boolean
        For i As Integer = 0 To roh.Count - 1
            If benutzt(i) Then Continue For
            Dim Summe As Complex = Complex.Zero
            Dim Anzahl As Integer = 0
            For j As Integer = i To roh.Count - 1
                If Not benutzt(j) AndAlso Complex.Abs(roh(j) - roh(i)) < 0.001 * Math.Max(1, Complex.Abs(roh(i))) Then
                    benutzt(j) = True
                    Summe += roh(j)
                    Anzahl += 1
                End If
            Next
            Summe /= Anzahl
            If Math.Abs(Summe.Imaginary) < 0.000001 Then Summe = New Complex(Summe.Real + 0.0, 0)
            Dim Stelle As Integer = 0
            Do While Stelle < Stellen.Count AndAlso Stellen(Stelle).Real <= Summe.Real
                Stelle += 1
            Loop
            Stellen.Insert(Stelle, Summe)
            Vielfachheit.Insert(Stelle, Anzahl)
        Next
        Return Stellen
    End Function

End Module
