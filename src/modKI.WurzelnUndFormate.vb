Imports VB = Microsoft.VisualBasic
Imports System.Numerics
Imports System.Text.RegularExpressions

Partial Module modKI

    ''' <summary>
    ''' Berechnet alle Wurzeln einer Komplexen Zahl als komplexe Zahl.
    ''' </summary>
    ''' <param name="Number">Zahl</param>
    ''' <param name="Root">Wurzelexponent</param>
    ''' <returns>Wurzel als Komplexe Zahl (String)</returns>
    Public Function AllRoots(Number As Complex, Root As Integer) As String
        Dim temp As String = ""
        Dim Winkel As Double
        Dim Betrag As Double
        Dim i As Integer
        Winkel = Number.Phase
        Betrag = Number.Magnitude ^ (1 / Root)
        For i = 0 To Root - 1
            ' Roots are spaced 2π/Root apart from the principal one. For -8 with Root 3 this gives
            ' about 1+1.732i, -2 and 1-1.732i.
            Dim t As Complex = Complex.FromPolarCoordinates(Betrag, (Winkel / Root) + i * 2 * Const_Kreiszahl_Pi / Root)
            ' Imaginary parts within 1e-5 of zero are printed as a real root, so rounding noise
            ' such as 2e-16 does not show.
            If Math.Abs(t.Imaginary) > 0.00001 Then
                If t.Imaginary > 0 Then
                    ' Each root is written as "n.: value;" with n counting from 1, so the result
                    ' always ends in ";".
                    temp += (i + 1).ToString() + ".: " + t.Real.ToString() + "+" + t.Imaginary.ToString() + "i;"
                Else
                    ' A negative imaginary part brings its own minus sign, so no "+" is added
                    ' here.
                    temp += (i + 1).ToString() + ".: " + t.Real.ToString() + t.Imaginary.ToString() + "i;"
                End If
            Else
                temp += (i + 1).ToString() + ".: " + t.Real.ToString() + ";"
            End If
        Next
        Return temp
    End Function


    ''' <summary>
    ''' Calculates the n-the Root of a Value applying monotonic Root Calculation
    ''' </summary>
    ''' <param name="Number">Input Value</param>
    ''' <param name="Root">nth root to be calculated</param>
    Public Function AnyRoot(Number As Double, Root As Double) As Double
        ' Branches that assign nothing return the default 0. This covers Root 0, Number 0 with a
        ' negative Root, and a negative Number with an even positive Root.
        If Root <> 0 Then
            Select Case Math.Sign(Number)
                Case 0
                    Select Case Math.Sign(Root)
                        Case -1
                        Case 1
                            AnyRoot = 0
                    End Select
                Case 1
                    '[0 - InifinityValue]
                    AnyRoot = Math.Exp(Math.Log(Number) * 1 / Root)
                Case -1
                    If Root > 0 Then
                        ' The conversion rounds Root to a whole number before the odd check, so
                        ' only odd roots of negative numbers get a value. For example, -8 with
                        ' Root 3 gives -2.
                        Select Case CType(Math.Abs(Root), Int64) And 1
                            Case 0
                                'No calculation possible but expected by EQS
                            Case 1
                                '[NegativeInifinityValue -0]
                                AnyRoot = -Math.Pow(Math.Abs(Number), 1 / Root)
                        End Select
                    Else
                        '[NegativeInifinityValue -0]
                        AnyRoot = -Math.Pow(Math.Abs(Number), 1 / Root)
                    End If
            End Select
        End If

    End Function

    ''' <summary>Gibt eine Aussage darüber, ob der Eingabestring eine Zahl ist.</summary>
    ''' <param name="input">Zahl als String</param>
    ''' <returns>Boolsche Aussage ob die Zahl im Text dargestellt werden kann</returns>
    Public Function isNumeric(input As String) As Boolean
        ' Dots and commas may appear in any number and position, and an exponent such as "e-7"
        ' may follow. An empty string or a lone "-" also matches.
        Return Regex.IsMatch(input.Trim(), "\A-{0,1}[0-9.,]*([eE]-{0,1}[0-9]+){0,1}\Z")
    End Function
    Public Function HiByte(ByVal wparam As Integer) As Integer
        ' Gibt das 2. Byte / High-Byte eines Integer-Wertes zurück.
        ' Entspricht Höherwertiges Byte eines Words
        Return (wparam >> 8) And &HFF
    End Function

    ''' <summary>Gibt das erste Byte / Low-Byte einer Integer-Zahl zurück.</summary>
    ''' <param name="wparam">Integer-Zahl, von welcher LoByte ausgelesen werden soll</param>
    ''' <returns>LoByte von wparam</returns>
    Public Function LoByte(ByVal wparam As Integer) As Integer
        ' Gibt das 1. Byte / Low-Byte eines Integer-Wertes zurück.
        ' Entspricht Niederwertiges Byte eines Words
        Return (wparam) And &HFF
    End Function

    ''' <summary>Gibt Highword einer Long- und Integer-Zahl zurück.</summary>
    ''' <param name="wparam">Integer-Zahl, von welcher HiWord ausgelesen werden soll</param>
    ''' <returns>HiWord von wparam</returns>
    Public Function HiWord(ByVal wparam As Long) As Long
        ' Gibt das High-Word eines Long-Wertes zurück.
        Return (wparam >> 16) And &HFFFF&
    End Function

    ''' <summary>Gibt Lowword einer Long- und Integer-Zahl zurück.</summary>
    ''' <param name="wparam">Integer-Zahl, von welcher LoWord ausgelesen werden soll</param>
    ''' <returns>LoWord von wparam</returns>
    Public Function LoWord(ByVal wparam As Long) As Long
        ' Gibt das Low-Word eines Long-Wertes zurück.
        Return (wparam) And &HFFFF&
    End Function

    ''' <summary>Wandelt einen Text in eine Zahl um.</summary>
    ''' <param name="Value">Zu interpretierender Text als Kommazahl.</param>
    ''' <returns>Gibt Value als Zahlenwert zurück.</returns>
    Public Function ParseNumber(Value As String) As VektorBerechnung.Zahlenwert
        Dim DasResultat As New VektorBerechnung.Zahlenwert
        Dim einheitenIndex As Long
        ' The text before "##" is the number and the text after it is the unit. For example,
        ' "12##mm" gives 12 and "mm".
        einheitenIndex = Value.IndexOf("##")
        Try
            ' The separator must come after at least one character. Text that starts with "##"
            ' goes to the whole-text conversion and ends in the catch.
            If einheitenIndex > 0 Then
                DasResultat.wert = Convert.ToDouble(Value.Substring(0, CInt(einheitenIndex)))
                DasResultat.einheit = Value.Substring(CInt(einheitenIndex + 2))
            Else
                DasResultat.wert = Convert.ToDouble(Value)
            End If
        Catch ex As Exception
            DasResultat.wert = 0
            DasResultat.einheit = ""
        End Try
        ParseNumber = DasResultat
    End Function

    ''' <summary>Wandelt Dezimalzahlen in römische Zahlenschrift um.</summary>
    ''' <param name="zahl">Umzurechnende Zahl.</param>
    ''' <returns>${zahl} als römische Zahl.</returns>
    Function DecToRoman(zahl As Integer) As String
        ' The upper bound keeps the thousands digit at 3 or below, so only einheit(7) is used
        ' there and anzahl + 1 never goes past the array. Zero skips the loop and returns Nothing.
        If zahl > 3999 Or zahl < 0 Then
            DecToRoman = "---"
        Else
            Dim merker As Integer
            Dim i As Integer
            Dim ergebnis As String
            Dim anzahl As Integer
            merker = zahl
            Dim einheit(7) As Object
            einheit(1) = "I"
            einheit(2) = "V"
            einheit(3) = "X"
            einheit(4) = "L"
            einheit(5) = "C"
            einheit(6) = "D"
            einheit(7) = "M"
            anzahl = 1
            ' Digits are taken from lowest to highest and prepended, and each decade moves two
            ' symbols up. For example, 1994 becomes MCMXCIV.
            Do While merker > 0
                i = merker Mod 10
                merker \= 10
                Select Case i
                    Case 1
                        ergebnis = einheit(anzahl) & ergebnis
                    Case 2
                        ergebnis = einheit(anzahl) & einheit(anzahl) & ergebnis
                    Case 3
                        ergebnis = einheit(anzahl) & einheit(anzahl) & einheit(anzahl) & ergebnis
                    Case 4
                        ergebnis = einheit(anzahl) & einheit(anzahl + 1) & ergebnis
                    Case 5
                        ergebnis = einheit(anzahl + 1) & ergebnis
                    Case 6
                        ergebnis = einheit(anzahl + 1) & einheit(anzahl) & ergebnis
                    Case 7
                        ergebnis = einheit(anzahl + 1) & einheit(anzahl) & einheit(anzahl) & ergebnis
                    Case 8
                        ergebnis = einheit(anzahl + 1) & einheit(anzahl) & einheit(anzahl) & einheit(anzahl) & ergebnis
                    Case 9
                        ergebnis = einheit(anzahl) & einheit(anzahl + 2) & ergebnis
                End Select
                anzahl = anzahl + 2
            Loop
            DecToRoman = ergebnis
        End If

    End Function

    ''' <summary>Formatiert Zeitangaben im Format 00h 00min 00s</summary>
    ''' <param name="sekunden">Zahl, welche formatiert werden soll</param>
    ''' <returns>Zeitformat im Format 00h 00min 00s</returns>
    Function Zeitformat(ByVal sekunden As Double) As String
        Dim temp, prefix As String
        Dim st, mi, se As Double
        ' stunden, minuten, sekunden

        ' Wenn sekunden negativ sind, wird in ein Präfix '-' eingetragen.
        If sekunden < 0 Then
            prefix = "-"
        ElseIf sekunden >= 0 Then
            ' Nothing concatenates as an empty string, so positive values get no prefix.
            prefix = Nothing
        End If

        ' Absolutwert nehmen.
        ' (Stunden, Minuten, Sekunden sind immer positiv.)
        ' Schon mal die Stunden.  
        st = Math.Abs(sekunden / 3600)
        ' Abrunden.
        Dim st1 As Double = Math.Floor(st)
        ' Die Nachkommastellen. Multiplikation mit 60, ergibt
        mi = st - st1
        ' Minuten.
        mi = 60 * mi
        ' Minuten Komma abrunden.
        Dim mi1 As Double = Math.Floor(mi)
        ' Dieses Reststück ist der Restteil; von sekunden 
        ' *60, damit sekunden.
        se = Math.Round((mi - mi1) * 60, 2)
        ' Wenn Sekunden >= 60 sind, dann eine Minute addieren und umgekehrt. 
        ' Bsp.: 146 sec. watscht auf 2 min und 26 sec.
        If se >= 60 Then mi1 = mi1 + 1 : se = se - 60
        If mi1 >= 60 Then st1 = st1 + 1 : mi1 = mi1 - 60
        ' Days are split off only above 24 hours, so exactly 24 hours prints as "24h". For
        ' example, 90061 s prints "1d 1h 1min 1 s".
        If st1 > 24 Then
            Dim tage = Math.Floor(st1 / 24)
            st1 = st1 - tage * 24
            temp = prefix + CStr(tage) + "d " + CStr(st1) + "h " + CStr(mi1) + "min " + CStr(se) + " s"
        Else
            temp = prefix + CStr(st1) + "h " + CStr(mi1) + "min " + CStr(se) + " s"
        End If

        Return temp
    End Function

    ''' <summary>Formatiert Winkelangaben in das Format 00° 00' 00''</summary>
    ''' <param name="Winkel">Winkel in Gradmaß</param>
    ''' <returns>Winkel in String</returns>
    Function Winkelformat(ByVal Winkel As Double) As String
        Dim temp, prefix As String
        Dim gr, mi, se As Double
        ' gr, mi, se (Grad, Minuten, Sekunden) f. Winkelformatierung.

        If Winkel < 0 Then
            prefix = "-"
        ElseIf Winkel >= 0 Then
            prefix = Nothing
        End If

        ' Zuerst Winkel auf positiv, also absolut setzen.
        Winkel = Math.Abs(Winkel)


        ' Grad
        gr = Math.Floor(Winkel)
        ' Sekunden und Minuten abrunden. 
        mi = Winkel - gr
        ' Noch zu minuten machen.
        mi = 60 * mi
        ' Die Minuten Auf Ganzzahligkeit abrunden.
        Dim mi1 As Double = Math.Floor(mi)
        ' Der Rest in Sekunden.
        se = Math.Round((mi - mi1) * 60, 2)
        ' Wenn Sekunden >= 60 sind, dann eine Minute addieren und umgekehrt.


        If se >= 60 Then mi1 = mi1 + 1 : se = se - 60
        ' The same carry as for times applies here. For example, 10.99999999 rounds to 11°0'0''.
        If mi1 >= 60 Then gr = gr + 1 : mi1 = mi1 - 60

        ' CStr formats the seconds using the current culture. For example, 12.5 gives 12°30'0''.
        temp = prefix + CStr(gr) + "°" + CStr(mi1) + "'" + CStr(se) + "''"
        Winkelformat = temp
    End Function

End Module
