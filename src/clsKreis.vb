''' <summary>
''' Kreis für die Geometrie-Ansicht. Längen in einer Einheit, die Fläche in ihrem Quadrat, alpha in
''' Grad (DrawPie nimmt Grad).
''' </summary>
Public Class clsKreis
    Public Radius As Double
    Public Durchmesser As Double
    Public Fläche As Double
    Public Umfang As Double
    Public alpha As Double
    Public L_Kreisbogen As Double

    Public Sub BerechneVonRadius()
        Durchmesser = Radius * 2
        Fläche = Const_Kreiszahl_Pi * Radius ^ 2
        Umfang = Const_Kreiszahl_Pi * Radius * 2
    End Sub

    Public Sub BerechneVonDurchmesser()
        Radius = Durchmesser / 2
        BerechneVonRadius()
    End Sub

    Public Sub BerechneVonFläche()
        Radius = Math.Sqrt(Fläche / Const_Kreiszahl_Pi)
        BerechneVonRadius()
    End Sub

    Public Sub BerechneVonUmfang()
        Radius = Umfang / (Const_Kreiszahl_Pi * 2)
        BerechneVonRadius()
    End Sub

    ' Bogenlänge aus Radius und Winkel
    Public Sub BerechneKreisbogen()
        L_Kreisbogen = Radius * alpha * Const_Kreiszahl_Pi / 180
    End Sub

    ' Winkel aus Radius und Bogenlänge
    Public Sub BerechneAlpha()
        alpha = L_Kreisbogen / Radius * 180 / Const_Kreiszahl_Pi
    End Sub

End Class
