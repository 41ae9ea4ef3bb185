' Defines dt_Formeln_2, the serializable record for one formula that KI_Init stores in Formeln_2.
' It holds the formula text with #-delimited symbols, its Gebiet, the result unit, the symbol
' count and optional preset values. It also carries the WurdeBenutzt and umgestellt flags, which
' SuchePassendeFormel resets and FormelVerwenden sets.
Partial Module modKI
        <Serializable()>
        Public Structure dt_Formeln_2
            Public Gebiet As String
            Public Formelname As String
            Public Formel As String
            Public Einheit_Ergebnis As String
            Public AnzahlVariablen As Integer
            Public WurdeBenutzt As Boolean
            Public VariablenVorgabe As String
            Public umgestellt As Boolean
            Sub New(inGebiet As String, inFormelname As String, inFormel As String, inEinheit_Ergebnis As String, inAnzahlVariablen As Integer, inVariablenVorgabe As String)
                Gebiet = inGebiet
                Formelname = inFormelname
                Formel = inFormel
                Einheit_Ergebnis = inEinheit_Ergebnis
                AnzahlVariablen = inAnzahlVariablen
                WurdeBenutzt = WurdeBenutzt
                VariablenVorgabe = inVariablenVorgabe
            End Sub
        End Structure


    End Module
