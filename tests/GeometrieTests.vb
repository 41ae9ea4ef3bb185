Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Kreis in der Geometrie-Ansicht (ComboBox1 = "Geometrie").
''' </summary>
Public Class GeometrieTests

    ''' <summary>
    ''' Setting Text is followed by a KeyUp with key D0, so the field reacts as it would after a
    ''' typed digit.
    ''' </summary>
    Private Sub Tippen(Feld As TextBox, Text As String)
        Feld.Text = Text
        TasteLoslassen(Feld, Keys.D0)
    End Sub

    <Fact>
    Sub Radius_Winkel_und_Umfang_fuellen_die_anderen_Felder()
        Dim f = Fenster
        ' All tests share the one Form1 instance from Fenster, so the Finally block must switch
        ' back to "Standard" for later tests to find txtFormel visible.
        f.ComboBox1.SelectedItem = "Geometrie"
        Try
            Assert.True(f.BoxGeometrie.Visible)
            Assert.False(f.txtFormel.Visible)

            ' Radius 5 gives 2·5 = 10, π·5² ≈ 78.54 and 2π·5 ≈ 31.42, written with decimal commas.
            Tippen(f.txtGeo_a, "5")
            Assert.Equal("10", f.txtGeo_b.Text)
            Assert.StartsWith("78,539816", f.txtGeo_c.Text)
            Assert.StartsWith("31,415926", f.txtGeo_d.Text)

            ' 90° of a circle with circumference 31.4159 is 7.854; with a length of 15.708 the
            ' angle is 180°.
            Tippen(f.txtGeo_e, "90")
            Assert.StartsWith("7,853981", f.txtGeo_f.Text)

            Tippen(f.txtGeo_f, "15,707963267949")
            Assert.StartsWith("180", f.txtGeo_e.Text)

            Tippen(f.txtGeo_d, "6,28318530717959")
            Assert.StartsWith("1", f.txtGeo_a.Text)
            Assert.Equal("2", f.txtGeo_b.Text)

            ' ein leeres Feld ergibt den Kreis mit Radius 0
            Tippen(f.txtGeo_a, "")
            Assert.Equal("0", f.txtGeo_d.Text)
        Finally
            f.ComboBox1.SelectedItem = "Standard"
        End Try
        Assert.True(f.txtFormel.Visible)
    End Sub

End Class
