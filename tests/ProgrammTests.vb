Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Start, Sprache, Löschen und Info: das Fenster so, wie My.Application es öffnet.
''' </summary>
Public Class ProgrammTests

    <Fact>
    Sub Start_zeigt_Fenster_mit_Formelfeld_Knoepfen_und_Listen()
        ' Fenster is the same instance that My.MyProject.Forms.Form1 returns. Every test therefore
        ' works on one shared window, and text left in txtFormel or in the lists carries over into
        ' the next test.
        Dim f = Fenster
        Assert.Equal("DH Calculator ICAC", f.Text)
        Assert.Same(f, GARBEMEX.My.MyProject.Forms.Form1)
        Assert.True(f.txtFormel.Visible)
        Assert.Equal("C", f.Button4.Text)
        Assert.Equal("+ f(x)", f.Button1.Text)
        Assert.True(f.ListMetrisch.Visible)
        Assert.False(f.Chart1.Visible)
        Assert.Equal("Sprache: ", f.mnuSprache.Text)
    End Sub

    <Fact>
    Sub Funktionsmenue_haengt_Name_mit_Klammer_an()
        ' The menu entry appends to the existing text rather than replacing it: "2+" becomes "2+
        ' Quersumme(", with a space inserted before the name and its opening bracket.
        Fenster.txtFormel.Text = "2+"
        Dim Eintrag = Fenster.mnuFunctions.DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text.StartsWith("Quersumme("))
        Eintrag.PerformClick()
        Assert.Equal("2+ Quersumme(", Fenster.txtFormel.Text)
    End Sub

    <Fact>
    Sub Sprache_Englisch_zeichnet_Listen_neu_und_beschriftet_Menue()
        Eingabe("25km")
        Try
            ' Menu items are addressed by position, with index 2 for English and index 1 for
            ' German, so reordering the language menu breaks this test.
            Fenster.mnuSprache.DropDownItems(2).PerformClick()      ' English
            Assert.Equal("Language: ", Fenster.mnuSprache.Text)
            Assert.Contains("##Imperial and US customary measurement system", Zeilen(Fenster.ListAnglo))
            Assert.Contains("25000 m", Zeilen(Fenster.ListMetrisch))
        Finally
            ' Switching back in Finally keeps the shared window German even when an assertion
            ' fails, because other tests compare German texts such as "##angloamerikanisches
            ' Einheitensystem".
            Fenster.mnuSprache.DropDownItems(1).PerformClick()      ' Deutsch
        End Try
        Assert.Equal("Sprache: ", Fenster.mnuSprache.Text)
        Assert.Contains("##angloamerikanisches Einheitensystem", Zeilen(Fenster.ListAnglo))
    End Sub

    ' Das geleerte Formelfeld läuft wie jede Formel durch txtFormel_TextChanged, hier mit "".
    <Fact>
    Sub Escape_und_C_leeren_das_Formelfeld()
        Eingabe("25km")
        TasteLoslassen(Fenster.txtFormel, Keys.Escape)
        Assert.Equal("", Fenster.txtFormel.Text)
        ' Clearing must also recompute the lists, so the 25000 m line from the previous input has
        ' to disappear.
        Assert.DoesNotContain("25000 m", Zeilen(Fenster.ListMetrisch))

        Eingabe("25km")
        Fenster.Button4.PerformClick()
        Assert.Equal("", Fenster.txtFormel.Text)
        Assert.DoesNotContain("25000 m", Zeilen(Fenster.ListMetrisch))
    End Sub

    <Fact>
    Sub Infoknopf_oeffnet_frmInfo_mit_Name_und_Version()
        Fenster.Button3.PerformClick()
        Dim info = GARBEMEX.My.MyProject.Forms.frmInfo
        Try
            Assert.True(info.Visible)
            Assert.Contains("DH Calculator ICAC", info.lblInfo.Text)
            Assert.Matches("Version \d+\.\d+", info.lblInfo.Text)
        Finally
            ' Closing in Finally keeps a failed assertion from leaving the info form open for
            ' later tests.
            info.Close()
        End Try
    End Sub

End Class
