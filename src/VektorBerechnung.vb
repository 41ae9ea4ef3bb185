Module VektorBerechnung


    Structure Vektor3
        ''' <summary>
        ''' 3D Vektor x [cm] Koordinate
        ''' </summary>
        Dim x As Double
        ''' <summary>
        ''' 3D Vektor y [cm] Koordinate
        ''' </summary>
        Dim y As Double
        ''' <summary>
        ''' 3D Vektor z [cm] Koordinate
        ''' </summary>
        Dim z As Double
    End Structure
    ''' <summary>
    ''' Being a Structure, each assignment copies all fields; its string fields start as Nothing.
    ''' </summary>
    Structure Zahlenwert
        ''' <summary>
        ''' reele Zahl
        ''' </summary>
        Dim wert As Double
        ''' <summary>
        ''' für Bruchrechnung
        ''' </summary>
        Dim zähler As Double
        ''' <summary>
        ''' für Bruchrechnung
        ''' </summary>
        Dim nenner As Double
        ''' <summary>
        ''' physikalische Einheit der Zahl
        ''' </summary>
        Dim einheit As String
        ''' <summary>
        ''' komplexe Zahl
        ''' </summary>
        Dim Zahl As Numerics.Complex
        ''' <summary>
        ''' 3D Vektor
        ''' </summary>
        Dim Vektor As Vektor3
        ''' <summary>
        ''' Zeitpunkt
        ''' </summary>
        Dim Zeit As Zeit3
        ''' <summary>
        ''' Werte ist Zeit
        ''' </summary>
        Dim isZeit As Boolean
        ''' <summary>
        ''' Wert ist reeler Vektor
        ''' </summary>
        Dim isVector As Boolean
        ''' <summary>
        ''' Wert ist in Bruchform
        ''' </summary>
        Dim isBruch As Boolean
        Dim Zeichen As String
        Dim Buchstabe As String
        ''' <summary>
        ''' Text in Formelfeld
        ''' </summary>
        Dim Text As String
    End Structure
    ''' <summary>
    ''' No range checks: every field starts at 0, so a default Zeit3 has Tag and Monat 0.
    ''' </summary>
    Structure Zeit3
        Dim Tag As Int64
        Dim Monat As Int64
        Dim Jahr As Int64
        Dim Stunde As Int64
        Dim Minute As Int64
        Dim Sekunde As Int64
    End Structure

    Function Laenge(x As Vektor3) As Double
        '===============================================================================================================================
        'bestimmt die Länge eines Vektors
        '===============================================================================================================================
        ' Squaring each component overflows to Infinity once a component exceeds about 1.3e154,
        ' even when the true length would fit in a Double. Example: (3, 4, 0) gives 5 cm; the zero
        ' vector gives 0.
        Laenge = Math.Sqrt(Math.Pow(x.x, 2.0R) + Math.Pow(x.y, 2.0R) + Math.Pow(x.z, 2.0R))
    End Function
    Function Kreuzprodukt(v1 As Vektor3, v2 As Vektor3) As Vektor3
        '===============================================================================================================================
        'berechnet das Kreuzprodukt zweier 3D-Vektoren
        '===============================================================================================================================
        Dim Result As Vektor3
        ' Operand order matters: swapping v1 and v2 negates the result. Example: (1,0,0) × (0,1,0)
        ' = (0,0,1). Parallel or zero vectors give the zero vector.
        Result.x = v1.y * v2.z - v1.z * v2.y
        Result.y = v1.z * v2.x - v1.x * v2.z
        Result.z = v1.x * v2.y - v1.y * v2.x
        Kreuzprodukt = Result
    End Function

    Function Skalarprodukt(v1 As Vektor3, v2 As Vektor3) As Double
        '===============================================================================================================================
        'berechnet das Skalarprodukt zweier 3D-Vektoren
        '===============================================================================================================================
        ' The result is in cm² and is 0 for perpendicular vectors. Example: (1,2,3)·(4,5,6) = 32.
        Skalarprodukt = v1.x * v2.x + v1.y * v2.y + v1.z * v2.z
    End Function
    Function Addieren(v1 As Vektor3, v2 As Vektor3) As Vektor3
        '===============================================================================================================================
        'addiert zwei 3D-Vektoren
        '===============================================================================================================================
        Dim Result As Vektor3
        Result.x = v1.x + v2.x
        Result.y = v1.y + v2.y
        Result.z = v1.z + v2.z
        Addieren = Result
    End Function
    Function Subtrahieren(v1 As Vektor3, v2 As Vektor3) As Vektor3
        '===============================================================================================================================
        'subtraiert zwei 3D-Vektoren
        '===============================================================================================================================
        Dim Result As Vektor3
        ' Computes v1 minus v2, the vector from v2 to v1; swapping the arguments flips its sign.
        Result.x = v1.x - v2.x
        Result.y = v1.y - v2.y
        Result.z = v1.z - v2.z
        Subtrahieren = Result
    End Function
    ''' <summary>
    ''' Scales every component by a; a = 0 gives the zero vector and a negative a reverses the
    ''' direction. Example: 2 · (1,2,3) = (2,4,6).
    ''' </summary>
    Function Skalar(a As Double, v2 As Vektor3) As Vektor3
        Dim Result As Vektor3
        Result.x = a * v2.x
        Result.y = a * v2.y
        Result.z = a * v2.z
        Skalar = Result
    End Function

End Module
