Imports System.Data
Imports Xunit

''' <summary>
''' Funktionen von x: Ableitungen, besondere Stellen und das Schaubild.
''' </summary>
Public Class KurvendiskussionTests

    <Fact>
    Sub Kubische_Funktion_mit_Extrema_Wendestelle_und_Schaubild()
        ' For x³−3x, f'(x) = 3x²−3 and f''(x) = 6x, so the zeros are −√3, 0 and √3, the extrema
        ' are at ±1 and the inflection point is at 0.
        Dim z = Eingabe("x^3-3x")
        Assert.Contains("f'(x) = 3x^2-3", z)
        Assert.Contains("f''(x) = 6x", z)
        ' The three numbered lines that follow the heading "##Nullstellen: 3" hold the zeros.
        Assert.Equal({"1: -1,73205080756888", "2: 0", "3: 1,73205080756888"}, z.SkipWhile(Function(s) s <> "##Nullstellen: 3").Skip(1).Take(3))
        ' The maximum lies at −1 because f''(−1) = −6 < 0, and the list must end with
        ' "##Sattelpunkte: 0".
        Assert.Equal({"##Maxima: 1", "1: -1", "##Minima: 1", "1: 1", "##Wendestellen: 1", "1: 0", "##Sattelpunkte: 0"}, z.SkipWhile(Function(s) s <> "##Maxima: 1"))
        Assert.True(Fenster.Chart1.Visible)
        Dim Tabelle = CType(Fenster.Chart1.DataSource, DataTable)
        Assert.Equal(21, Tabelle.Rows.Count)
        ' The first row holds f(−10) = −1000 + 30 = −970.
        Assert.Equal(-970.0, Tabelle.Rows(0)("y"))
    End Sub

    <Fact>
    Sub Lineare_und_quadratische_Funktion()
        Dim z = Eingabe("2x+1")
        Assert.Contains("Anstieg: 2", z)
        ' An angle of atan(2) ≈ 63.4° belongs to slope 2.
        Assert.Contains("Anstieg: 63,4°", z)
        Assert.Contains("y-Achsenabschnitt: 1", z)
        Assert.Contains("1: -0,5", z)
        Assert.Contains("f(x) = 10x+1", Eingabe("10x+1"))
        z = Eingabe("x^2-4")
        ' For x²−4 the discriminant is 0² − 4·1·(−4) = 16.
        Assert.Contains("Scheitelpunkt: S(0|-4)", z)
        Assert.Contains("Diskriminante: 16", z)
        z = Eingabe("-0,5x^2+2x")
        Assert.Contains("Scheitelpunktsform: -0,5(x-2)^2+2", z)
        Assert.Contains("##Maxima: 1", z)
    End Sub

    <Fact>
    Sub Funktion_hinter_Gleichheitszeichen_nach_KI()
        Dim z = Eingabe("f(x)=x^2-1")
        Assert.Contains("f(x) = x^2-1", z)
        Assert.Contains("1: -1", z)
    End Sub

    <Fact>
    Sub Komplexe_Nullstellen()
        ' These tests call Diskussion directly and read its shared result fields; x²+1 has the
        ' conjugate zeros ±i.
        GARBEMEX.Kurvendiskussion.Diskussion("x^2+1")
        Assert.Equal(2, GARBEMEX.Kurvendiskussion.c_NS)
        Assert.Equal(0.0, GARBEMEX.Kurvendiskussion.Nullstellen(1).Real, 9)
        Assert.Equal(1.0, Math.Abs(GARBEMEX.Kurvendiskussion.Nullstellen(1).Imaginary), 9)
        Assert.Equal(-GARBEMEX.Kurvendiskussion.Nullstellen(1).Imaginary, GARBEMEX.Kurvendiskussion.Nullstellen(2).Imaginary, 9)
    End Sub

    <Fact>
    Sub Mehrfache_Wendestelle_und_Sattelpunkt()
        ' For x^5, f''(x) = 20x³ has a triple zero at 0, and f'(x) = 5x⁴ does not change sign
        ' there, so 0 is a saddle point rather than an extremum.
        GARBEMEX.Kurvendiskussion.Diskussion("x^5")
        Assert.Equal(1, GARBEMEX.Kurvendiskussion.c_WS)
        Assert.Equal(3, GARBEMEX.Kurvendiskussion.Wendestellen_c(1))
        Assert.Equal(1, GARBEMEX.Kurvendiskussion.c_SS)
        Assert.Equal(0, GARBEMEX.Kurvendiskussion.c_MA + GARBEMEX.Kurvendiskussion.c_MI)

        ' (x-1)^3+1: Sattelpunkt bei 1, abseits von 0
        GARBEMEX.Kurvendiskussion.Diskussion("x^3-3x^2+3x")
        Assert.Equal(1, GARBEMEX.Kurvendiskussion.c_SS)
        Assert.Equal(1.0, GARBEMEX.Kurvendiskussion.Sattelstellen(1), 9)
        Assert.Equal(0, GARBEMEX.Kurvendiskussion.c_MA + GARBEMEX.Kurvendiskussion.c_MI)
    End Sub

End Class
