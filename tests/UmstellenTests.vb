Imports Xunit

''' <summary>
''' Formeln umstellen ("links=rechts:Variable") und Formeln nach Stoffgebiet (KI).
''' </summary>
Public Class UmstellenTests

    ''' <summary>
    ''' The variable after the colon is the one solved for, and the result is expected in the last
    ''' returned line; for example, y=x+3-z solved for x gives y-3+z.
    ''' </summary>
    <Theory>
    <InlineData("y=x+3-z:x", "y-3+z")>
    <InlineData("F=m*a:a", "(F)/m")>
    <InlineData("r=sqrt(A/Pi):A", "(((r))^2)*Pi")>
    <InlineData("y=root3(x):x", "((y))^3")>
    <InlineData("y=x*2^(a):x", "(y)/2^(a)")>
    Sub Umstellen_nach_Variable(Formel As String, Ergebnis As String)
        Dim z = Eingabe(Formel)
        Assert.Contains(Ergebnis, z.Last)
    End Sub

    <Fact>
    Sub Rechteck_und_Elektrizitaet()
        ' Given values and the "?" unknown are separated by semicolons. From a=3 and b=4 come u =
        ' 2·(3+4) = 14, d = √(9+16) = 5 and A = 12.
        Dim z = Eingabe("a=3;b=4;A=?")
        Assert.Contains("##Stoffgebiet Rechteck: ", z)
        Assert.Contains("Umfang: u = 14 m", z)
        Assert.Contains("Diagonale: d = 5 m", z)
        Assert.Contains("Flächeninhalt: A = 12 m²", z)
        z = Eingabe("U=230;I=2;P=?")
        Assert.Contains("Leistung: P = 460 W", z)
        Assert.Contains("Widerstand: R = 115 Ohm", z)
        Assert.Contains("Seite: a = 1,73205080756888 m (umgestellt)", Eingabe("e=3;a=?"))
    End Sub

    <Fact>
    Sub Kreis_aus_Radius_ueber_umgestellte_Formeln()
        Dim z = Eingabe("r=2;A=?")
        ' For r = 2, π·2² and 2π·2 are both 12,566.
        Assert.Contains("Flächeninhalt: A = 12,5663706143592 m² (umgestellt)", z)
        Assert.Contains("Umfang: u = 12,5663706143592 m (umgestellt)", z)
    End Sub

    <Fact>
    Sub Bewegung_mit_Vorgaben()
        Dim z = Eingabe("s=100;t=20;v=?")
        Assert.Contains("Geschwindigkeit: v = 5 m/s", z)
        ' From s = 100 and t = 20 come v = s/t = 5, a = 2s/t² = 0,5, and a second velocity line
        ' a·t = 10.
        Assert.Contains("Beschleunigung: a = 0,5 m/s² (umgestellt)", z)
        Assert.Contains("Geschwindigkeit: v = 10 m/s", z)
    End Sub

    <Fact>
    Sub Teil_ohne_Gleichheitszeichen_geht_an_den_Formelweg()
        Dim z = Eingabe("a=3;b")
        ' With a part lacking "=", no Stoffgebiet heading appears, only a "## = " line.
        Assert.DoesNotContain(z, Function(s) s.StartsWith("##Stoffgebiet"))
        Assert.Contains("## = ", z)
    End Sub

End Class
