' Keeps one current date in module fields, as day, month and year and as a whole day number in
' m_JD. It converts between the two forms using the Julian calendar up to 4 Oct 1582 and the
' Gregorian calendar from 15 Oct 1582 on. JD_Berechnen goes from the fields to m_JD and ConvertJD
' goes back, and nothing else keeps the two in step. TagesZahl and Woche briefly set the fields to
' 1 January and restore them, while Berechne_Ostersonntag overwrites them with Easter Sunday.
' Jahreszeiten_Berechnen derives four season starts from m_Jahr alone, and Jahreszeit compares
' them with m_JD. Month and weekday names come from Text_Sprache at numeric offsets.
Imports System.Math

Module modDatum
    ''' <summary>
    ''' m_JD holds day numbers at noon; as a Double it also keeps the fraction of a day.
    ''' </summary>
    Public m_JD As Double
    ''' <summary>
    ''' m_Tag, m_Monat and m_Jahr are read by JD_Berechnen and written by ConvertJD; after changing
    ''' either side, run the matching conversion before calling routines such as Datum_ToString or
    ''' TagesZahl that read both forms.
    ''' </summary>
    Public m_Tag As Long
    Public m_Monat As Long
    Public m_Jahr As Long
    ''' <summary>
    ''' Written only by Berechne_Ostersonntag, as the day number of Easter Sunday for the m_Jahr in
    ''' effect at that call.
    ''' </summary>
    Public JD_Ostern As Long
    Private m_JD_Sommerzeit As Long
    Private m_JD_Winterzeit As Long
    ''' <summary>
    ''' The four season starts are fractional day numbers written by Jahreszeiten_Berechnen and read
    ''' by Jahreszeit; they stay at the old year's values until Jahreszeiten_Berechnen runs again.
    ''' </summary>
    Private m_JD_Fruehling As Double
    Private m_JD_Sommer As Double
    Private m_JD_Herbst As Double
    Private m_JD_Winter As Double
    ''' <summary>
    ''' The values run from 0 for years to 6 for seconds and pick the factor DatumsDifferenz applies
    ''' to a day difference.
    ''' </summary>
    Public Enum DateDiff_Format
        ddfYEARS
        ddfMONTHS
        ddfWEEKS
        ddfDAYS
        ddfHOURS
        ddfMINUTS
        ddfSECONDS
    End Enum
    ''' <summary>
    ''' Takes the local system date without its time of day, then recomputes m_JD so both forms
    ''' agree.
    ''' </summary>
    Public Sub SetzeAufHeute()
        m_Tag = DateTime.Today.Day
        m_Monat = DateTime.Today.Month
        m_Jahr = DateTime.Today.Year
        JD_Berechnen()
    End Sub
    ''' <summary>
    ''' The fields are not range checked, and the day enters the sum linearly, so 32 January yields
    ''' the same number as 1 February.
    ''' </summary>
    Public Sub JD_Berechnen()
        Dim d(3) As Single

        ' The date is compared as one yyyymmdd number: 4 Oct 1582 gives 15821004 and takes the
        ' Julian branch, while 5 Oct 1582 gives 15821005 and already goes through the Gregorian
        ' one.
        If (m_Jahr * 10000 + m_Monat * 100 + m_Tag) <= 15821004 Then
            ' Julianischer Kalender (Datum <= 04.10.1582)
            d(1) = Convert.ToSingle(m_Jahr)
            d(0) = Convert.ToSingle(m_Monat)
            ' January and February count as months 13 and 14 of the previous year, so the leap day
            ' falls at the end of the counted year and the 30.6001 month term stays regular.
            If (d(0) <= 2) Then
                d(1) = d(1) - 1
                d(0) = d(0) + 12
            End If
            ' 365,25 ist die Schaltjahr Periode in Tagen
            m_JD = Floor(365.25 * (d(1) + 4716)) + Floor(30.6001 * (d(0) + 1)) + m_Tag - 1524.5 + 0.5
        Else
            ' Gregorianischer Kalender (Datum >= 15.10.1582)
            d(1) = Convert.ToSingle(m_Jahr)
            d(0) = Convert.ToSingle(m_Monat)
            If (d(0) <= 2) Then
                d(1) = d(1) - 1
                d(0) = d(0) + 12
            End If
            d(2) = Floor(d(1) / 100) ' Hilfsvariable
            ' 2 - A + Floor(A/4) = korrigierte Schaltjahreinfuegung
            d(3) = 2 - d(2) + Floor(d(2) / 4)
            ' 365,25 ist die Schaltjahr Periode in Tagen
            m_JD = Floor(365.25 * (d(1) + 4716)) + Floor(30.6001 * (d(0) + 1)) + m_Tag + d(3) - 1524.5 + 0.5
        End If
    End Sub
    ''' <summary>
    ''' Inverse of JD_Berechnen: it splits m_JD back into m_Tag, m_Monat and m_Jahr, and assigning
    ''' m_JD into the Long elements rounds it to a whole day.
    ''' </summary>
    Public Sub ConvertJD()
        Dim A(10) As Long

        ' 2299161 is what JD_Berechnen yields for 15 Oct 1582, and its Julian branch yields
        ' 2299160 for 4 Oct 1582, so the two calendars join with no gap.
        If m_JD >= 2299161 Then
            ' Gregorianischer Kalender (Datum > 15. Oktober 1582)
            ' ----------------------------------------------------------
            A(1) = m_JD + 32044
            A(2) = Floor(A(1) / 146097)
            A(3) = A(1) Mod 146097
            A(4) = Floor(A(3) / 36524)
            ' The last day of a 400-year cycle would give a fifth century; clamping it to 3 keeps
            ' that day in the fourth century, which holds the extra leap day.
            If A(4) > 3 Then A(4) = 3
            A(5) = A(3) - 36524 * A(4)
            A(6) = Floor(A(5) / 1461)
            A(7) = A(5) Mod 1461
            A(8) = Floor(A(7) / 365)

            ' The same clamp applies inside a 4-year cycle, keeping its final leap day in the
            ' fourth year.
            If A(8) > 3 Then A(8) = 3
            A(9) = A(7) - 365 * A(8)
            ' A(10) counts months from March, 0 for March through 11 for February, taken from the
            ' day within the shifted year in A(9).
            A(10) = Floor((111 * A(9) + 41) / 3395)
            ' Example for JD 2451545: A(2)=16, A(4)=3, A(6)=24, A(8)=3, A(9)=306 and A(10)=10, so
            ' m_Tag = 306-300+1-6 = 1.
            m_Tag = A(9) - 30 * A(10) + 1 - Floor(7 * (A(10) + 1) / 12)

            Dim Monat As Long = A(10) + 3
            Dim Jahr As Long = 400 * A(2) + 100 * A(4) + 4 * A(6) + A(8) - 4800
            ' Months 13 and 14 fold to 1 and 2, and Floor(Monat/13) moves them into the next year:
            ' the example gives Monat 13 and Jahr 1999, hence 1 Jan 2000.
            m_Monat = (Monat + 11) Mod 12 + 1
            m_Jahr = Jahr + Floor(Monat / 13)
        Else
            ' Julianischer Kalender (Datum <= 4. Oktober 1582)
            ' -------------------------------------------------------
            A(1) = m_JD + 1524
            A(2) = Floor((A(1) - 122.1) / 365.25)
            A(3) = Floor(365.25 * A(2))
            A(4) = Floor((A(1) - A(3)) / 30.6001)
            m_Tag = A(1) - A(3) - Floor(30.6001 * A(4))

            ' A(4) is the month plus one, with January and February appearing as 14 and 15; those
            ' two months belong to the following counted year, hence 4715 instead of 4716.
            If A(4) < 14 Then
                m_Monat = A(4) - 1
            Else
                m_Monat = A(4) - 13
            End If
            If m_Monat > 2 Then
                m_Jahr = A(2) - 4716
            Else
                m_Jahr = A(2) - 4715
            End If
        End If
    End Sub
    ''' <summary>
    ''' Every enum value has a case here; any other value leaves D at 0. Passing m_JD converts it
    ''' from Double to Long.
    ''' </summary>
    Public Function DatumsDifferenz(jd1 As Long, jd2 As Long, Optional ByVal Format As DateDiff_Format = DateDiff_Format.ddfDAYS, Optional ByVal Runden As Boolean = False) As Double
        Dim D, D_Korrektur As Double
        ' A negative result means jd2 lies before jd1. Years and months use the mean 365.25-day
        ' year rather than calendar months, so 31 days give about 1.02 months.
        Select Case Format
            Case DateDiff_Format.ddfYEARS
                D = (jd2 - jd1) / 365.25
            Case DateDiff_Format.ddfMONTHS
                D = ((jd2 - jd1) * 12) / 365.25
            Case DateDiff_Format.ddfWEEKS
                D = (jd2 - jd1) / 7
            Case DateDiff_Format.ddfDAYS
                D = jd2 - jd1
            Case DateDiff_Format.ddfHOURS
                D = (jd2 - jd1) * 24
            Case DateDiff_Format.ddfMINUTS
                D = (jd2 - jd1) * 1440
            Case DateDiff_Format.ddfSECONDS
                D = (jd2 - jd1) * 86400
        End Select
        ' CLng rounds to nearest with ties to even, so 2.5 becomes 2 and 3.5 becomes 4; 10 days in
        ' weeks give 1.43, which becomes 1.
        If Runden = True Then
            D_Korrektur = CLng(D)
        Else
            D_Korrektur = D
        End If
        DatumsDifferenz = D_Korrektur
    End Function
    ''' <summary>
    ''' Returns the day of the year, 1 for 1 January. It needs m_JD to match the fields, because the
    ''' year start is rebuilt from the fields and compared with m_JD: 1 February gives a difference
    ''' of 31, so 32.
    ''' </summary>
    Public Function TagesZahl() As Long
        Dim JTemp As Double
        Dim MTemp, TTemp As Long
        JTemp = m_JD
        MTemp = m_Monat
        TTemp = m_Tag
        ' The fields are set to 1 January of m_Jahr; m_Jahr itself is left unchanged and so is not
        ' saved.
        m_Tag = 1
        m_Monat = 1
        JD_Berechnen()
        TagesZahl = DatumsDifferenz(m_JD, JTemp, DateDiff_Format.ddfDAYS, True) + 1
        ' Restoring m_JD, month and day leaves the module state as the call found it.
        m_JD = JTemp
        m_Monat = MTemp
        m_Tag = TTemp
    End Function
    ''' <summary>
    ''' Week number counted from 1 January, independent of weekdays: the day difference divided by 7
    ''' is rounded to nearest, so 3 days give 0 (week 1), 4 and 10 days give 1 (week 2), and 11 days
    ''' give 2 (week 3).
    ''' </summary>
    Public Function Woche() As Long
        Dim JTemp As Double
        Dim MTemp, TTemp As Long
        JTemp = m_JD
        MTemp = m_Monat
        TTemp = m_Tag
        m_Tag = 1
        m_Monat = 1
        JD_Berechnen()
        Woche = DatumsDifferenz(m_JD, JTemp, DateDiff_Format.ddfWEEKS, True) + 1
        m_JD = JTemp
        m_Monat = MTemp
        m_Tag = TTemp
    End Function
    ''' <summary>
    ''' Finds Easter Sunday of m_Jahr and leaves it in m_Monat, m_Tag and m_JD without restoring
    ''' them. Example for 2000: b=20, D=24, F=-13, A=5, c=29, h=1, G=49, I=5, k=5, e=54, which is 23
    ''' April.
    ''' </summary>
    Public Sub Berechne_Ostersonntag()
        Dim A, b, c, D, e, F, G, h, I, k As Long

        ' After 1582, D and F carry century corrections derived from b; 1582 and earlier years use
        ' the fixed D=15 and F=0.
        If m_Jahr > 1582 Then
            b = Floor(m_Jahr / 100)
            D = 15 + Floor((3 * b + 3) / 4) - Floor((8 * b + 13) / 25)
            F = 2 - Floor((3 * b + 3) / 4)
            A = m_Jahr Mod 19
        Else
            ' korrektur vorherige schaltregel
            b = Floor(m_Jahr / 100)
            D = 15
            F = 0
            A = m_Jahr Mod 19
        End If

        c = (19 * A + D) Mod 30
        ' h is 1 only when c is 29, or when c is 28 and A is 11 or more; it pulls G back by one
        ' day.
        h = Floor((c + A / 11) / 29)
        ' G and e count days from 1 March, so 32 means 1 April. Since G-I is positive, Mod gives 0
        ' to 6, k runs 1 to 7, and e always lands strictly after G.
        G = 21 + c - h
        I = 7 - (m_Jahr + Floor(m_Jahr / 4) + F) Mod 7
        k = 7 - ((G - I) Mod 7)
        e = G + k

        If e < 32 Then
            m_Monat = 3
            m_Tag = e
        Else
            ' A computed 26 April is moved back to 19 April before the day number is formed.
            m_Monat = 4
            m_Tag = e - 31
            ' 26. Ausnahme
            If m_Tag = 26 Then m_Tag = 19
        End If
        JD_Berechnen()
        ' m_JD is whole here, so storing it in the Long JD_Ostern loses nothing.
        JD_Ostern = m_JD
    End Sub
    Public Function MonatsName(ByVal Index As Long) As String
        ' Index is passed on without the wrapping that MonatsTage applies.
        MonatsName = Text_Sprache(8000 + Index)
    End Function
    ''' <summary>
    ''' Days in a month of m_Jahr. Index wraps only at the edges: 0 and any negative value read as
    ''' December, and 13 or more read as January.
    ''' </summary>
    Public Function MonatsTage(ByVal Index As Long) As Long
        Dim Temp_Index As Long
        Temp_Index = Index
        If Temp_Index < 1 Then Temp_Index = 12
        If Temp_Index > 12 Then Temp_Index = 1
        Select Case Temp_Index - 1
            Case 0
                MonatsTage = 31
            Case 1
                ' Years up to 8 are settled before Schaltjahr is called, so from here IsLeapYear
                ' never sees a year of 0 or below; such years get 29 days in February and 30 in
                ' August.
                If m_Jahr <= 8 Then
                    MonatsTage = 29
                ElseIf Schaltjahr(m_Jahr) Then
                    MonatsTage = 29
                Else
                    MonatsTage = 28
                End If
            Case 2
                MonatsTage = 31
            Case 3
                MonatsTage = 30
            Case 4
                MonatsTage = 31
            Case 5
                MonatsTage = 30
            Case 6
                MonatsTage = 31
            Case 7
                If m_Jahr <= 8 Then
                    MonatsTage = 30
                Else
                    MonatsTage = 31
                End If
            Case 8
                MonatsTage = 30
            Case 9
                MonatsTage = 31
            Case 10
                MonatsTage = 30
            Case 11
                MonatsTage = 31
        End Select
    End Function
    ''' <summary>
    ''' The weekday comes from m_JD and the rest of the text from the fields, so both must describe
    ''' the same date.
    ''' </summary>
    Public Function Datum_ToString() As String
        Dim W As Long
        ' m_JD Mod 7 is 0 for Monday: 1 Jan 2000, a Saturday, is 2451545, which gives 5. A
        ' negative day number yields a negative remainder, which the next step brings into 0 to 6.
        W = m_JD Mod 7
        If W < 0 Then W = 7 + W
        Datum_ToString = GetWochentagName(W) + ", " + m_Tag.ToString + ". " + MonatsName(m_Monat) + " " + m_Jahr.ToString
    End Function
    ''' <summary>
    ''' Applies the Gregorian rule to every year. DateTime.IsLeapYear throws
    ''' ArgumentOutOfRangeException outside 1 to 9999, and Convert.ToInt32 throws OverflowException
    ''' for values beyond Int32.
    ''' </summary>
    Public Function Schaltjahr(ByVal Jahr As Long) As Boolean
        Schaltjahr = DateTime.IsLeapYear(Convert.ToInt32(Jahr))
    End Function
    Private Function GetWochentagName(ByVal Index As Long) As String
        GetWochentagName = Text_Sprache(8050 + Index)
    End Function
    ''' <summary>
    ''' Computes the four season starts of m_Jahr and stores them in the season fields; m_JD, m_Tag
    ''' and m_Monat are not read. Each start begins as a polynomial estimate in T and is then
    ''' shifted by a sum of cosine terms.
    ''' </summary>
    Public Function Jahreszeiten_Berechnen() As Double
        Dim DegToRad As Double
        Dim T, JDA, JDB, JDC, JDD As Double
        Dim TA, TB, TC, TD As Double
        Dim MA, MB, MC, MD As Double
        Dim LA, LB, LC, LD, AstroA, AstroB, AstroC, AstroD As Double
        Dim KorrA, KorrB, KorrC, KorrD As Double
        Dim AstroGradA, AstroGradB As Double

        DegToRad = Math.PI / 180
        ' T is measured in millennia from 2000; for 2000, T is 0 and JDA is exactly 2451623.80984.
        T = (m_Jahr - 2000) / 1000
        JDA = 2451623.80984 + 365242.37404 * T + 0.05169 * (T ^ 2) - 0.00411 * (T ^ 3) - 0.00057 * (T ^ 4)
        JDB = 2451716.56767 + 365241.62603 * T + 0.00325 * T * T + 0.00888 * (T ^ 3) - 0.0003 * (T ^ 4)
        JDC = 2451810.21715 + 365242.01767 * T - 0.11575 * (T ^ 2) + 0.00337 * (T ^ 3) + 0.00078 * (T ^ 4)
        JDD = 2451900.05952 + 365242.74049 * T - 0.06223 * (T ^ 2) - 0.00823 * (T ^ 3) + 0.00032 * (T ^ 4)
        ' TA to TD are centuries since day number 2451545 at each estimate; MA to MD are angles in
        ' degrees, converted with DegToRad before Cos.
        TA = (JDA - 2451545.0) / 36525
        MA = 35999.373 * TA - 2.47
        TB = (JDB - 2451545.0) / 36525
        MB = 35999.373 * TB - 2.47
        TC = (JDC - 2451545.0) / 36525
        MC = 35999.373 * TC - 2.47
        TD = (JDD - 2451545.0) / 36525
        MD = 35999.373 * TD - 2.47
        ' LA to LD stay within about 3.5 percent of 1 and divide the corrections further on.
        LA = 1 + 0.0334 * Cos(MA * DegToRad) + 0.0007 * Cos(2 * MA * DegToRad)
        LB = 1 + 0.0334 * Cos(MB * DegToRad) + 0.0007 * Cos(2 * MB * DegToRad)
        LC = 1 + 0.0334 * Cos(MC * DegToRad) + 0.0007 * Cos(2 * MC * DegToRad)
        LD = 1 + 0.0334 * Cos(MD * DegToRad) + 0.0007 * Cos(2 * MD * DegToRad)
        ' The same 24 amplitude, phase and rate triples are evaluated once each for TA, TB, TC and
        ' TD, as two sums of 12 added together, so any change to a term must be made in all four
        ' blocks.
        AstroGradA = 485 * Cos((324.96 + 1934.136 * TA) * DegToRad) + _
                     203 * Cos((337.23 + 32964.467 * TA) * DegToRad) + _
                     199 * Cos((342.08 + 20.186 * TA) * DegToRad) + _
                     182 * Cos((27.85 + 445267.112 * TA) * DegToRad) + _
                     156 * Cos((73.14 + 45036.886 * TA) * DegToRad) + _
                     136 * Cos((171.52 + 22518.443 * TA) * DegToRad) + _
                     77 * Cos((222.54 + 65928.934 * TA) * DegToRad) + _
                     74 * Cos((296.72 + 3034.906 * TA) * DegToRad) + _
                     70 * Cos((243.58 + 9037.513 * TA) * DegToRad) + _
                     58 * Cos((119.81 + 33718.147 * TA) * DegToRad) + _
                     52 * Cos((297.17 + 150.678 * TA) * DegToRad) + _
                     50 * Cos((21.02 + 2281.226 * TA) * DegToRad)
        AstroGradB = 45 * Cos((247.54 + 29929.562 * TA) * DegToRad) + _
                     44 * Cos((325.15 + 31555.956 * TA) * DegToRad) + _
                     29 * Cos((60.93 + 4443.417 * TA) * DegToRad) + _
                     18 * Cos((155.12 + 67555.328 * TA) * DegToRad) + _
                     17 * Cos((288.79 + 4562.452 * TA) * DegToRad) + _
                     16 * Cos((198.04 + 62894.029 * TA) * DegToRad) + _
                     14 * Cos((199.76 + 31436.921 * TA) * DegToRad) + _
                     12 * Cos((95.39 + 14577.848 * TA) * DegToRad) + _
                     12 * Cos((287.11 + 31931.756 * TA) * DegToRad) + _
                     12 * Cos((320.81 + 34777.259 * TA) * DegToRad) + _
                     9 * Cos((227.73 + 1222.114 * TA) * DegToRad) + _
                     8 * Cos((15.45 + 16859.074 * TA) * DegToRad)
        AstroA = AstroGradA + AstroGradB
        AstroGradA = 485 * Cos((324.96 + 1934.136 * TB) * DegToRad) + _
                     203 * Cos((337.23 + 32964.467 * TB) * DegToRad) + _
                     199 * Cos((342.08 + 20.186 * TB) * DegToRad) + _
                     182 * Cos((27.85 + 445267.112 * TB) * DegToRad) + _
                     156 * Cos((73.14 + 45036.886 * TB) * DegToRad) + _
                     136 * Cos((171.52 + 22518.443 * TB) * DegToRad) + _
                     77 * Cos((222.54 + 65928.934 * TB) * DegToRad) + _
                     74 * Cos((296.72 + 3034.906 * TB) * DegToRad) + _
                     70 * Cos((243.58 + 9037.513 * TB) * DegToRad) + _
                     58 * Cos((119.81 + 33718.147 * TB) * DegToRad) + _
                     52 * Cos((297.17 + 150.678 * TB) * DegToRad) + _
                     50 * Cos((21.02 + 2281.226 * TB) * DegToRad)
        AstroGradB = 45 * Cos((247.54 + 29929.562 * TB) * DegToRad) + _
                     44 * Cos((325.15 + 31555.956 * TB) * DegToRad) + _
                     29 * Cos((60.93 + 4443.417 * TB) * DegToRad) + _
                     18 * Cos((155.12 + 67555.328 * TB) * DegToRad) + _
                     17 * Cos((288.79 + 4562.452 * TB) * DegToRad) + _
                     16 * Cos((198.04 + 62894.029 * TB) * DegToRad) + _
                     14 * Cos((199.76 + 31436.921 * TB) * DegToRad) + _
                     12 * Cos((95.39 + 14577.848 * TB) * DegToRad) + _
                     12 * Cos((287.11 + 31931.756 * TB) * DegToRad) + _
                     12 * Cos((320.81 + 34777.259 * TB) * DegToRad) + _
                     9 * Cos((227.73 + 1222.114 * TB) * DegToRad) + _
                     8 * Cos((15.45 + 16859.074 * TB) * DegToRad)
        AstroB = AstroGradA + AstroGradB
        AstroGradA = 485 * Cos((324.96 + 1934.136 * TC) * DegToRad) + _
                     203 * Cos((337.23 + 32964.467 * TC) * DegToRad) + _
                     199 * Cos((342.08 + 20.186 * TC) * DegToRad) + _
                     182 * Cos((27.85 + 445267.112 * TC) * DegToRad) + _
                     156 * Cos((73.14 + 45036.886 * TC) * DegToRad) + _
                     136 * Cos((171.52 + 22518.443 * TC) * DegToRad) + _
                     77 * Cos((222.54 + 65928.934 * TC) * DegToRad) + _
                     74 * Cos((296.72 + 3034.906 * TC) * DegToRad) + _
                     70 * Cos((243.58 + 9037.513 * TC) * DegToRad) + _
                     58 * Cos((119.81 + 33718.147 * TC) * DegToRad) + _
                     52 * Cos((297.17 + 150.678 * TC) * DegToRad) + _
                     50 * Cos((21.02 + 2281.226 * TC) * DegToRad)
        AstroGradB = 45 * Cos((247.54 + 29929.562 * TC) * DegToRad) + _
                     44 * Cos((325.15 + 31555.956 * TC) * DegToRad) + _
                     29 * Cos((60.93 + 4443.417 * TC) * DegToRad) + _
                     18 * Cos((155.12 + 67555.328 * TC) * DegToRad) + _
                     17 * Cos((288.79 + 4562.452 * TC) * DegToRad) + _
                     16 * Cos((198.04 + 62894.029 * TC) * DegToRad) + _
                     14 * Cos((199.76 + 31436.921 * TC) * DegToRad) + _
                     12 * Cos((95.39 + 14577.848 * TC) * DegToRad) + _
                     12 * Cos((287.11 + 31931.756 * TC) * DegToRad) + _
                     12 * Cos((320.81 + 34777.259 * TC) * DegToRad) + _
                     9 * Cos((227.73 + 1222.114 * TC) * DegToRad) + _
                     8 * Cos((15.45 + 16859.074 * TC) * DegToRad)
        AstroC = AstroGradA + AstroGradB
        AstroGradA = 485 * Cos((324.96 + 1934.136 * TD) * DegToRad) + _
                     203 * Cos((337.23 + 32964.467 * TD) * DegToRad) + _
                     199 * Cos((342.08 + 20.186 * TD) * DegToRad) + _
                     182 * Cos((27.85 + 445267.112 * TD) * DegToRad) + _
                     156 * Cos((73.14 + 45036.886 * TD) * DegToRad) + _
                     136 * Cos((171.52 + 22518.443 * TD) * DegToRad) + _
                     77 * Cos((222.54 + 65928.934 * TD) * DegToRad) + _
                     74 * Cos((296.72 + 3034.906 * TD) * DegToRad) + _
                     70 * Cos((243.58 + 9037.513 * TD) * DegToRad) + _
                     58 * Cos((119.81 + 33718.147 * TD) * DegToRad) + _
                     52 * Cos((297.17 + 150.678 * TD) * DegToRad) + _
                     50 * Cos((21.02 + 2281.226 * TD) * DegToRad)
        AstroGradB = 45 * Cos((247.54 + 29929.562 * TD) * DegToRad) + _
                     44 * Cos((325.15 + 31555.956 * TD) * DegToRad) + _
                     29 * Cos((60.93 + 4443.417 * TD) * DegToRad) + _
                     18 * Cos((155.12 + 67555.328 * TD) * DegToRad) + _
                     17 * Cos((288.79 + 4562.452 * TD) * DegToRad) + _
                     16 * Cos((198.04 + 62894.029 * TD) * DegToRad) + _
                     14 * Cos((199.76 + 31436.921 * TD) * DegToRad) + _
                     12 * Cos((95.39 + 14577.848 * TD) * DegToRad) + _
                     12 * Cos((287.11 + 31931.756 * TD) * DegToRad) + _
                     12 * Cos((320.81 + 34777.259 * TD) * DegToRad) + _
                     9 * Cos((227.73 + 1222.114 * TD) * DegToRad) + _
                     8 * Cos((15.45 + 16859.074 * TD) * DegToRad)
        AstroD = AstroGradA + AstroGradB
        ' The amplitudes add up to 1978, so each correction stays below about 0.0205 day, roughly
        ' half an hour.
        KorrA = 1.0E-05 * AstroA / LA
        KorrB = 1.0E-05 * AstroB / LB
        KorrC = 1.0E-05 * AstroC / LC
        KorrD = 1.0E-05 * AstroD / LD
        ' 1 / 6 / 24 is 1/144 of a day, so each start is moved ten minutes earlier.
        m_JD_Fruehling = JDA + KorrA - 1 / 6 / 24
        m_JD_Sommer = JDB + KorrB - 1 / 6 / 24
        m_JD_Herbst = JDC + KorrC - 1 / 6 / 24
        m_JD_Winter = JDD + KorrD - 1 / 6 / 24
    End Function
    ''' <summary>
    ''' The season starts are computed first for m_Jahr, as ConvertJD left it.
    ''' Winter also covers the dates before spring and those from the winter start on. Because m_JD
    ''' is a noon value, a start day counts toward the new season only when the start falls before
    ''' noon.
    ''' </summary>
    Public Function Jahreszeit() As String
        Jahreszeiten_Berechnen()
        Jahreszeit = "Winter"
        If m_JD >= m_JD_Fruehling And m_JD < m_JD_Sommer Then Jahreszeit = "Frühling"
        If m_JD >= m_JD_Sommer And m_JD < m_JD_Herbst Then Jahreszeit = "Sommer"
        If m_JD >= m_JD_Herbst And m_JD < m_JD_Winter Then Jahreszeit = "Herbst"
    End Function
    ''' <summary>
    ''' Uses only m_Tag and m_Monat, with fixed cutoffs that are the same for every year. A zero day
    ''' or month returns Nothing, and so does a month outside 1 to 12, since it matches no Case.
    ''' Days are not checked, so 31 February gives Fische.
    ''' </summary>
    Public Function Sternzeichen() As String
        If m_Tag = 0 Or m_Monat = 0 Then
            Sternzeichen = Nothing
        Else
            Select Case m_Monat
                Case 1
                    ' Each cutoff is the last day of the earlier sign: 20 January is still
                    ' Steinbock and 21 January is Wassermann.
                    If m_Tag <= 20 Then
                        Sternzeichen = "Steinbock"
                    Else
                        Sternzeichen = "Wassermann"
                    End If
                Case 2
                    If m_Tag <= 19 Then
                        Sternzeichen = "Wassermann"
                    Else
                        Sternzeichen = "Fische"
                    End If
                Case 3
                    If m_Tag <= 20 Then
                        Sternzeichen = "Fische"
                    Else
                        Sternzeichen = "Widder"
                    End If
                Case 4
                    If m_Tag <= 20 Then
                        Sternzeichen = "Widder"
                    Else
                        Sternzeichen = "Stier"
                    End If
                Case 5
                    If m_Tag <= 20 Then
                        Sternzeichen = "Stier"
                    Else
                        Sternzeichen = "Zwillinge"
                    End If
                Case 6
                    If m_Tag <= 21 Then
                        Sternzeichen = "Zwillinge"
                    Else
                        Sternzeichen = "Krebs"
                    End If
                Case 7
                    If m_Tag <= 22 Then
                        Sternzeichen = "Krebs"
                    Else
                        Sternzeichen = "Löwe"
                    End If
                Case 8
                    If m_Tag <= 23 Then
                        Sternzeichen = "Löwe"
                    Else
                        Sternzeichen = "Jungfrau"
                    End If
                Case 9
                    If m_Tag <= 23 Then
                        Sternzeichen = "Jungfrau"
                    Else
                        Sternzeichen = "Waage"
                    End If
                Case 10
                    If m_Tag <= 23 Then
                        Sternzeichen = "Waage"
                    Else
                        Sternzeichen = "Skorpion"
                    End If
                Case 11
                    If m_Tag <= 22 Then
                        Sternzeichen = "Skorpion"
                    Else
                        Sternzeichen = "Schütze"
                    End If
                Case 12
                    If m_Tag <= 21 Then
                        Sternzeichen = "Schütze"
                    Else
                        Sternzeichen = "Steinbock"
                    End If
            End Select
        End If
    End Function
End Module
