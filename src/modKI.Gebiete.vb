' Declares dt_Gebiete_2, one subject area: its comma-framed symbol list, the names and units of
' its symbols, the inputs it matched and its accumulated result text.
Partial Module modKI
    <Serializable()>
    Public Structure dt_Gebiete_2
        Public Gebiet As String
        Public Symbole As String
        Public Symbole_Ex() As dt_Variablen
        Public gefunden As Boolean
        Public Ergebnisse As String
        Public Variablen() As dt_Variablen
        Public SymboleErgebnis() As String
        Public EinheitErgebnis() As String
    End Structure
End Module
