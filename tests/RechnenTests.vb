Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Eingaben ins Formelfeld: Einheiten, Zahlen, Daten, Funktionen und Konstanten.
''' </summary>
Public Class RechnenTests

    <Fact>
    Sub Laenge_zeigt_metrisch_und_angloamerikanisch()
        ' Assert.Contains on the returned lines needs one whole line to equal the expected text.
        ' Here 25 km × 1000 gives "25000 m", and numbers use a decimal comma.
        Assert.Contains("25000 m", Eingabe("25km"))
        Dim Anglo = Zeilen(Fenster.ListAnglo)
        Assert.Contains("##angloamerikanisches Einheitensystem", Anglo)
        ' 25000 m divided by 1609,344 m per international mile gives 15,5342759449127.
        Assert.Contains("15,5342759449127 mi.", Anglo)
        Assert.Contains("##altrömisches Einheitensystem", Anglo)
    End Sub

    ''' <summary>
    ''' Worked values: 60000 m / 3600 s ≈ 16,67 m/s; 100 °C × 9/5 + 32 = 212 °F; 100 × 21/40 + 7,5 =
    ''' 60 °Ro; (100 − 100) × 3/2 = 0 °De; 1 kg = 2 Pfund at 500 g each.
    ''' </summary>
    <Theory>
    <InlineData("60km/h", "16,6666666666667 m/s")>
    <InlineData("100°C", "212 °F")>
    <InlineData("2kg*9,81m/s²", "19,62 N")>
    <InlineData("1h30min", "5400 s")>
    <InlineData("45°", "0,785398163397448 rad")>
    <InlineData("1kg", "2 Pfund")>
    <InlineData("100°C", "60 °Ro")>
    <InlineData("100°C", "0 °De")>
    <InlineData("1eV", "1,602E-19 J")>
    <InlineData("5g/l", "5 kg/m³")>
    <InlineData("1nat", "0,180336880111121 Byte")>
    <InlineData("1nat", "1 nat")>
    <InlineData("1KiB", "1024 Byte")>
    Sub Einheiten_werden_umgerechnet(Formel As String, Zeile As String)
        ' One input can produce several matching rows, as "1nat" does: 1 nat = 1/ln 2 ≈ 1,4427
        ' bit, and dividing by 8 gives 0,18034 Byte.
        Assert.Contains(Zeile, Eingabe(Formel))
    End Sub

    ''' <summary>
    ''' These rows are looked up in ListAnglo instead of Eingabe's result; 1 m³ / 0,158987 m³ per
    ''' U.S. barrel ≈ 6,2898.
    ''' </summary>
    <Theory>
    <InlineData("1m³", "6,28981056977507 bbl. (U.S.)")>
    <InlineData("1J", "0,00094782 BTU")>
    Sub Angloamerikanische_Einheiten(Formel As String, Zeile As String)
        Eingabe(Formel)
        Assert.Contains(Zeile, Zeilen(Fenster.ListAnglo))
    End Sub

    <Fact>
    Sub Ganze_Zahl_mit_Hex_Oct_Bin_und_roemisch()
        Dim z = Eingabe("255")
        ' 255 fits in one byte, hence "8 Bit, 1 Byte". Hex is padded to four digits ("00FF") while
        ' octal and binary are not.
        Assert.Contains("Hex:  00FF", z)
        Assert.Contains("Oct:  377", z)
        Assert.Contains("Bin:  11111111", z)
        Assert.Contains("8 Bit, 1 Byte", z)
        Assert.Contains("römisch: CCLV", z)
        ' A plain number comes back as a whole line of the value followed by one space, as "255 ",
        ' "20 " and "120 " show.
        Assert.Contains("255 ", Eingabe("0xFF"))
        Assert.Contains("20 ", Eingabe("(2+3)*4"))
        Assert.Contains("120 ", Eingabe("5!"))
    End Sub

    <Fact>
    Sub Bruch_komplexe_Zahl_und_Vektor()
        ' An underscore writes a fraction: 3_4 / 1_2 = 3/2, and 3_4 − 1_4 = 2/4, which is shown
        ' reduced as 1 / 2.
        Assert.Contains("3 / 4", Eingabe("3_4"))
        Assert.Contains("3 / 2", Eingabe("3_4/1_2"))
        Assert.Contains("1 / 2", Eingabe("3_4-1_4"))
        Assert.Contains("0,0015+2i", Eingabe("1,5e-3+2i"))
        ' |3+4i| = √(9+16) = 5, and [1;2;3] has length √14 ≈ 3,7417. Vector parts may themselves
        ' be expressions such as 2^(2).
        Assert.Contains("|z|: 5", Eingabe("3+4i"))
        Assert.Contains("Betrag: 3,74165738677394", Eingabe("[1;2;3]"))
        Assert.Contains("Vektor: [1;2;4]", Eingabe("[1;(2);2^(2)]"))
        Assert.Contains("Vektor: [1;5;4]", Eingabe("[1;2+3;4]"))
    End Sub

    <Fact>
    Sub Datum_mit_Wochentag_Schaltjahr_und_Jahreszeit()
        Dim z = Eingabe("24.12.2024")
        ' 2024 is a leap year; Easter falls on 20 April in 2025 and on 25 April, its latest
        ' possible date, in 2038.
        Assert.Contains("Dienstag, 24. Dezember 2024", z)
        Assert.Contains("Schaltjahr: Ja", z)
        Assert.Contains("Jahreszeit: Winter", z)
        Assert.Contains("Sternzeichen: Steinbock", z)
        z = Eingabe("ostern(2025)")
        Assert.Contains("Sonntag, 20. April 2025", z)
        Assert.Contains("Jahreszeit: Frühling", z)
        Assert.Contains("Schaltjahr: Nein", z)
        Assert.Contains("Sonntag, 25. April 2038", Eingabe("ostern(2038)"))
        Assert.Contains("Donnerstag, 1. Februar 2024", Eingabe("31.1.2024+1D"))
        ' Only the first line is checked, and only for the current year, so the test holds on any
        ' day it runs.
        Assert.Contains(Date.Today.Year.ToString, Eingabe("heute()")(0))
    End Sub

    <Fact>
    Sub Eingebaute_Funktionen()
        Dim z = Eingabe("kreis(5)")
        Assert.Contains("Durchmesser: 10", z)
        ' The area is 25π ≈ 78,54, and 70 / 1,75² ≈ 22,857 appears rounded to 22,9.
        Assert.Contains("Flächeninhalt: 78,5398163397448", z)
        Assert.Contains("2i", Eingabe("sqrt(-4)")(0))
        Assert.Contains("Body-Mass-Index:  22,9", Eingabe("bmi(70;1,75)"))
        Assert.Contains("Prozentwert: 30", Eingabe("prozentrechnung(200;0,15;0)"))
        Assert.Contains("4 ", Eingabe("mean(2;4;6)"))
        Assert.Contains("6 ", Eingabe("ggt(12;18)"))
        Assert.Contains("1,5 ", Eingabe("mean(2;cos(0))"))
        ' Calls nest inside arguments: mean(2;cos(0)) = (2+1)/2 = 1,5, and sin(1)² ≈ 0,708.
        Assert.Contains("0,708073418273571 ", Eingabe("pow(sin(1);2)"))
        Assert.Contains("0,841470984807897 ", Eingabe("sin(1)"))
    End Sub

    <Fact>
    Sub Konstanten_rechnen_mit_Wert_und_Einheit()
        ' Constants keep their unit: 2 × 299792458 m/s = 599584916 m/s.
        Assert.Contains("599584916 m/s", Eingabe("2c"))
        Assert.Contains("6,28318530717959 ", Eingabe("2*Pi"))
        ' "me" ist die Elektronenmasse, nicht Milli-e
        Assert.Contains("2,73281506833E-30 kg", Eingabe("3me"))
    End Sub

    <Fact>
    Sub Konstantenmenue_listet_jede_Konstante_und_fuegt_Symbol_ein()
        Dim Menue = Fenster.mnuConstants.DropDownItems
        ' The menu holds one item more than Konstanten_Anzahl.
        Assert.Equal(GARBEMEX.Konstanten_Anzahl + 1, Menue.Count)
        Assert.Contains("c: Lichtgeschwindigkeit (299792458 m/s)", Menue.Cast(Of ToolStripItem).Select(Function(i) i.Text))
        Fenster.txtFormel.Text = "2"
        Menue.Cast(Of ToolStripItem).First(Function(i) i.Text.StartsWith("me:")).PerformClick()
        ' As with the function menu, clicking appends a space and the symbol, turning "2" into "2
        ' me".
        Assert.Equal("2 me", Fenster.txtFormel.Text)
    End Sub

End Class
