' Runs the main calculator window. Each edit of txtFormel goes one of three ways: to an equation
' solver, to a curve discussion of a function of x with a chart, or to ParseExpression. When it
' goes to ParseExpression, the unit string is simplified by a chain of text rules before Ausgabe
' lists the conversions. Ausgabe picks its rows from the shared Einheitensystem value and then
' appends regional unit tables to ListAnglo. The last result is kept in Ausgabe_Ergebnis, so a
' language switch can redraw it without parsing again. A geometry mode drives one shared clsKreis
' from six text fields, and both lists are owner-drawn so that items containing "##" become
' section headers.
Imports System.Xml
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Collections.ObjectModel

Public Class Form1

#Region "init"

    ''' <summary>
    ''' Only a file name; LoadSettings joins it to Application.StartupPath, so the file is looked up
    ''' next to the executable and not in the working directory.
    ''' </summary>
    Public XML_INI_File As String = "settings.xml"      'speichert Programmeinstellungen

    ''' <summary>
    ''' One flag per regional unit table plus a language index; LoadDefaultSettings sets every flag
    ''' to True and the index to 0.
    ''' </summary>
    Public Structure SettingsXML
        Dim s_Sprache As Integer

        Dim s_US As Boolean
        Dim s_China As Boolean
        Dim s_Russland As Boolean
        Dim s_Sachsen As Boolean
        Dim s_Rom As Boolean

    End Structure

    Public AppSettings As SettingsXML
    Public SystemCulture As Globalization.CultureInfo

#End Region


#Region "Start"

    ''' <summary>
    ''' Filled in Form1_Load with Text_Sprache(1) to Text_Sprache(50), including entries that come
    ''' back as Nothing, which the function menu skips.
    ''' </summary>
    Dim IntelliSense As New Collection(Of String)
    Dim Schrift24 = New Font("Segoe UI", 36)
    ''' <summary>
    ''' Set by ListMetrischOnly and read by Form1_SizeChanged, so a resize keeps whichever layout
    ''' (one list or two side by side) the last result asked for.
    ''' </summary>
    Private NurListeMetrisch As Boolean

    ''' <summary>
    ''' Chooses the drawing in GeoZeichnen and the output in GeoAusgabe; every geometry KeyUp
    ''' handler sets it to "Kreis".
    ''' </summary>
    Dim Geo_Form As String
    ''' <summary>
    ''' Decides the case in GeoAusgabe_Kreis: "m" prints plain values with the unit, "mm" scales by
    ''' 1000 (area by 10^6), and anything else, including "cm" and "km", falls to the branch without
    ''' units.
    ''' </summary>
    Dim Geo_Einheit As String
    ''' <summary>
    ''' Letter of the field the user is typing in ("a" to "f"), so GeoAusgabe_Kreis rewrites every
    ''' field except that one and does not overwrite text under the caret.
    ''' </summary>
    Dim Geo_gesperrt As String

    ''' <summary>
    ''' One circle object shared by all geometry fields; each handler sets a single property and
    ''' calls the matching BerechneVon method, and then GeoAusgabe_Kreis reads all the properties
    ''' back.
    ''' </summary>
    Dim Geo_Kreis As New clsKreis

#End Region

    ''' <summary>
    ''' Re-evaluates the whole input on every keystroke. Both lists are cleared first, then the text
    ''' is classified as an equation, a function of x, or an expression, and only the expression
    ''' path reaches Ausgabe at the end. Every branch is wrapped in Try blocks that swallow errors,
    ''' so a half-typed formula leaves whatever lines were added before the failure.
    ''' </summary>
    Private Sub txtFormel_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFormel.TextChanged
        Dim Stelle As Integer
        Dim Zeichen As String
        Dim Zahlenwert As VektorBerechnung.Zahlenwert


        ' Reset before anything runs, so that a stop raised during this evaluation (checked after
        ' parsing) is not left over from an earlier keystroke.
        m_bStop = False

        ' Groups are cleared together with the items so no empty group headers are left from the
        ' previous result.
        ListAnglo.Items.Clear()
        ListAnglo.Groups.Clear()
        ListMetrisch.Items.Clear()
        ListMetrisch.Groups.Clear()

        ' wenn eine Ziffer mit "0x" steht, dann kann es sich um eine HEX-Zahl handeln
        Dim hex_bool As Boolean
        hex_bool = False

        lblFormel.Text = ""

        Try

            ' Only the first "0x" in the text is examined. It counts as a hex prefix when it
            ' starts the text, when one of + - * / stands right before it, or when a hex digit
            ' follows it. "10x^2" and "10x+1" have "0x" at index 1, after a digit and before no
            ' hex digit, so they stay functions of x. "3+0xFF" counts as hex.
            If txtFormel.Text.Contains("0x") Then
                Stelle = txtFormel.Text.IndexOf("0x")

                If Stelle = 0 Then hex_bool = True
                Try
                    ' Stelle - 1 is -1 when "0x" starts the text, so Substring throws and the
                    ' empty Catch skips the check; that case was already set by the line above.
                    Zeichen = txtFormel.Text.Substring(Stelle - 1, 1)
                    If ("+-*/".IndexOf(Zeichen) <> -1) Then
                        hex_bool = True
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' Throws when "0x" is the last thing in the text; the Catch then leaves
                    ' hex_bool as it was.
                    Zeichen = txtFormel.Text.Substring(Stelle + 2, 1)
                    If Zeichen Like "[0-9A-Fa-f]" Then
                        hex_bool = True
                    End If
                Catch ex As Exception
                End Try
            End If

            ' An "=" marks an equation. With ":" the text is split at the colon and the first two
            ' parts go to SolveExpression, whose single result is the whole output. Without ":"
            ' the text goes to KI_SetEingabe, and evaluation only continues below when
            ' KI_Calculation_OK is False.
            If txtFormel.Text.Contains("=") Then
                ' Für geometrische Berechnungen verwende ":" anstelle von "="
                If txtFormel.Text.Contains(":") Then
                    Dim str() As String = txtFormel.Text.Split(":"c)
                    ListMetrisch.Items.Add(SolveExpression(str(0), str(1)))
                    Exit Sub
                Else : KI_SetEingabe(txtFormel.Text)
                    If KI_Calculation_OK Then Exit Sub
                End If
            End If


            ' Any x or X makes the input a function of x, except inside "exp" or "unix", with a
            ' "[", or when the hex test above matched. For example "2x^2-8" is analysed as a
            ' function, while "0xFF" and "exp(2)" go on to ParseExpression.
            If txtFormel.Text.ToLower.Contains("x") And Not txtFormel.Text.ToLower.Contains("exp") And Not txtFormel.Text.ToLower.Contains("unix") And Not txtFormel.Text.Contains("[") And Not hex_bool Then

                ' The chart takes the right half of the window, so the list is switched to half
                ' width and ListAnglo is hidden to make room.
                ListMetrischOnly(False)
                ListAnglo.Visible = False
                ListMetrisch.Items.Clear()
                ListMetrisch.Groups.Clear()
                Chart1.Visible = True

                ' Diskussion fills the Kurvendiskussion results that the blocks below read. Each
                ' block has its own Try, so a missing derivative or extremum only drops that
                ' section.
                Kurvendiskussion.Diskussion(txtFormel.Text)

                Try
                    ' Items containing "##" are drawn as section headers by DrawItemOnListView,
                    ' which strips the marker.
                    ListMetrisch.Items.Add("##Ableitungen")
                    ListMetrisch.Items.Add("f(x) = " & Kurvendiskussion.Funktionsgleichungen(0))
                    ListMetrisch.Items.Add("f'(x) = " & Kurvendiskussion.Funktionsgleichungen(1))
                    ListMetrisch.Items.Add("f''(x) = " & Kurvendiskussion.Funktionsgleichungen(2))
                    ListMetrisch.Items.Add("f'''(x) = " & Kurvendiskussion.Funktionsgleichungen(3))

                Catch ex As Exception
                End Try

                Try
                    If Kurvendiskussion.grad = 1 Then
                        ListMetrisch.Items.Add("##lineare Funktion")
                        ListMetrisch.Items.Add("Anstieg: " & Kurvendiskussion.m.ToString)
                        ' Converts the slope into an angle in degrees: m = 1 gives Atan(1) = π/4,
                        ' times 180/π, which is 45.0°.
                        ListMetrisch.Items.Add("Anstieg: " & Math.Round(Math.Atan(Kurvendiskussion.m) * 180 / Math.PI, 1).ToString & "°")
                        ListMetrisch.Items.Add("y-Achsenabschnitt: " & Kurvendiskussion.n.ToString)
                    End If

                    If Kurvendiskussion.grad = 2 Then
                        ListMetrisch.Items.Add("##quadratische Funktion")
                        ListMetrisch.Items.Add("Scheitelpunktsform: " & Kurvendiskussion.Scheitelpunktsform)
                        ListMetrisch.Items.Add("Scheitelpunkt: " & Kurvendiskussion.Scheitelpunkt)
                        ListMetrisch.Items.Add("Diskriminante: " & Kurvendiskussion.Dis.ToString)
                    End If

                Catch ex As Exception
                End Try


                Try
                    ' The result arrays are read from index 1 up to the count, so the count lines
                    ' here are also the loop limits.
                    ListMetrisch.Items.Add("##Nullstellen: " & Kurvendiskussion.c_NS.ToString)
                    If Kurvendiskussion.c_NS > 0 Then
                        For Stelle = 1 To Kurvendiskussion.c_NS
                            ListMetrisch.Items.Add(Stelle.ToString & ": " & FormatComplex(Kurvendiskussion.Nullstellen(Stelle)))
                        Next
                    End If

                    ' Extrema, inflection points and saddle points are listed only above degree 1,
                    ' because a straight line has none of them.
                    If Kurvendiskussion.grad > 1 Then
                        ListMetrisch.Items.Add("##Maxima: " & Kurvendiskussion.c_MA.ToString)
                        If Kurvendiskussion.c_MA > 0 Then
                            For Stelle = 1 To Kurvendiskussion.c_MA
                                ListMetrisch.Items.Add(Stelle.ToString & ": " & FormatComplex(Kurvendiskussion.Maxima(Stelle)))
                            Next
                        End If

                        ListMetrisch.Items.Add("##Minima: " & Kurvendiskussion.c_MI.ToString)
                        If Kurvendiskussion.c_MI > 0 Then
                            For Stelle = 1 To Kurvendiskussion.c_MI
                                ListMetrisch.Items.Add(Stelle.ToString & ": " & FormatComplex(Kurvendiskussion.Minima(Stelle)))
                            Next
                        End If

                        ListMetrisch.Items.Add("##Wendestellen: " & Kurvendiskussion.c_WS.ToString)
                        If Kurvendiskussion.c_WS > 0 Then
                            For Stelle = 1 To Kurvendiskussion.c_WS
                                ' A multiplicity above 1 is shown as a suffix, e.g. "1: 0 (3
                                ' fach)" for a point counted three times.
                                If Kurvendiskussion.Wendestellen_c(Stelle) > 1 Then
                                    ListMetrisch.Items.Add(Stelle.ToString & ": " & FormatComplex(Kurvendiskussion.Wendestellen(Stelle)) & " (" & Kurvendiskussion.Wendestellen_c(Stelle).ToString & " fach)")
                                Else
                                    ListMetrisch.Items.Add(Stelle.ToString & ": " & FormatComplex(Kurvendiskussion.Wendestellen(Stelle)))
                                End If

                            Next
                        End If

                        ListMetrisch.Items.Add("##Sattelpunkte: " & Kurvendiskussion.c_SS.ToString)
                        If Kurvendiskussion.c_SS > 0 Then
                            For Stelle = 1 To Kurvendiskussion.c_SS
                                ListMetrisch.Items.Add(Stelle.ToString & ": " & FormatComplex(Kurvendiskussion.Sattelstellen(Stelle)))
                            Next
                        End If
                    End If

                Catch ex As Exception
                End Try

                Try
                    ' Sample table for the chart: the 21 integer x values from -10 to 10, each
                    ' with the y value from Kurvendiskussion.Y_Wert.
                    Dim myDataTable As DataTable = New DataTable()

                    myDataTable.Columns.Add("x", GetType(Double))
                    myDataTable.Columns.Add("y", GetType(Double))


                    For Stelle = -10 To 10
                        myDataTable.Rows.Add(CDbl(Stelle), Kurvendiskussion.Y_Wert(Stelle))
                    Next

                    ' The table is bound before the chart areas and series exist; the series
                    ' created below picks up the x and y columns through XValueMember and
                    ' YValueMembers.
                    Chart1.DataSource = myDataTable

                    With Chart1
                        ' Removes the area, title, series and legend of the previous function so
                        ' that each keystroke draws one curve only.
                        .ChartAreas.Clear()
                        .Titles.Clear()
                        .Series.Clear()
                        .Legends.Clear()
                    End With

                    Dim SerieName As String = "MeineDecimalSerie"
                    Dim AreaName As String = "MeineArea"

                    With Chart1

                        .ChartAreas.Add(AreaName)

                        With .ChartAreas(AreaName).AxisY
                            .ArrowStyle = DataVisualization.Charting.AxisArrowStyle.Triangle
                            .Title = "y, f(x)"
                            .MajorGrid.Enabled = True
                            .MinorGrid.Enabled = False
                        End With


                        With .ChartAreas(AreaName).AxisX
                            .ArrowStyle = DataVisualization.Charting.AxisArrowStyle.Triangle
                            .Title = "x"
                            .MajorGrid.Enabled = True
                            .MinorGrid.Enabled = False
                        End With

                        .Series.Add(SerieName)
                        With .Series(SerieName)
                            .ChartArea = AreaName
                            ' With indexed x values the 21 points are spaced evenly by position;
                            ' the x column still supplies the axis labels.
                            .IsXValueIndexed = True
                            .XValueMember = "x"
                            .YValueMembers = "y"
                            .ChartType = DataVisualization.Charting.SeriesChartType.Line
                            .MarkerStyle = DataVisualization.Charting.MarkerStyle.Square
                            .MarkerSize = 5
                        End With
                    End With
                Catch ex As Exception
                End Try

                ' Leaves before ParseExpression and Ausgabe, so Ausgabe_Ergebnis keeps the
                ' previous expression result for a later language switch.
                Exit Sub

            End If

            ' All spaces are removed first, so "3 + 4 m" reaches the parser as "3+4m".
            Zahlenwert = ParseExpression(Replace(txtFormel.Text, " ", Nothing))

            lblFormel.Text = txtFormel.Text & " ="

            Chart1.Visible = False

            ' From here on hex_bool no longer means hex; it marks that the unit string was changed
            ' and the number must be parsed again after the unit rules.
            hex_bool = False

            ' A result with unit "jd" is treated as a Julian day and shown as a calendar date by
            ' Ausgabe.
            If Zahlenwert.einheit = "jd" Then
                Einheitensystem = Einheiten.datum
            End If

            ' Any nonzero imaginary part switches to complex output, which overrides the unit
            ' system the parser chose.
            If Zahlenwert.Zahl.Imaginary <> 0 Then
                Einheitensystem = Einheiten.Komplex
            End If

            If Zahlenwert.isVector Then Einheitensystem = Einheiten.Vektor      ' das erzeugt sonst falsche Einheiten

            ' The fraction line is added before Ausgabe runs, so it appears at the top of
            ' ListMetrisch above the unit rows.
            If Zahlenwert.isBruch Then
                ListMetrisch.Items.Add(Zahlenwert.zähler.ToString & " / " & Zahlenwert.nenner.ToString)
            End If

            ' Checked only after parsing, so a stop request made during ParseExpression ends the
            ' handler before anything is shown.
            If m_bStop Then Exit Sub

            ' Text results leave without calling Ausgabe; Ausgabe_Ergebnis is not updated, so a
            ' language switch redraws the previous numeric result.
            If Einheitensystem = Einheiten.text Then Exit Sub


#Region "Einheiten Automat"
            ' The rules only run for unit systems that carry physical units; text, colour, yes/no,
            ' date, complex and vector results keep their unit string unchanged.
            Try
                ' kg * m/s² --> N

                If Einheitensystem <> Einheiten.text _
                    And Einheitensystem <> Einheiten.Text_Dreieck _
                    And Einheitensystem <> Einheiten.Farbe _
                    And Einheitensystem <> Einheiten.YesNo _
                    And Einheitensystem <> Einheiten.datum _
                    And Einheitensystem <> Einheiten.Komplex _
                    And Einheitensystem <> Einheiten.Vektor Then

                    ' The rules run one after another, each on the result of the one before, so
                    ' their order decides the outcome. For example "kg*m/s²*m" becomes "N*m" at
                    ' the kg*m/s² rule and then "J" at the N*m rule. Every rule also sets
                    ' hex_bool, so whenever this block runs the number is parsed again below.
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("m/s*s", "m") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("s*m/s", "m") : hex_bool = True

                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("kg*m/s²", "N") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("m/s²*kg", "N") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("kg/s²*m", "N") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("m*kg/s²", "N") : hex_bool = True

                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("N*s²/m", "kg") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("N/m*s²", "kg") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("s²*N/m", "kg") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("s²/m*N", "kg") : hex_bool = True

                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("N/kg", "m/s²") : hex_bool = True

                    ' Higher powers are cancelled before lower ones so "m³/m²" becomes "m" instead
                    ' of leaving "m³/m" for the next rule.
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("m³/m²", "m") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("m²/m", "m") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("m³/m", "m²") : hex_bool = True

                    ' Equal units divided by each other cancel to an empty string, e.g. "m/m"
                    ' becomes "", and the value is left without a unit.
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("m/m", Nothing) : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("kg/kg", Nothing) : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("g/g", Nothing) : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("s/s", Nothing) : hex_bool = True


                    ' The three-factor forms come before "m*m", otherwise "m*m*m" would first
                    ' become "m²*m".
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("m²*m", "m³") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("m*m²", "m³") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("m*m*m", "m³") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("m*m", "m²") : hex_bool = True

                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("N/m²", "Pa") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("Pa*m²", "N") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("m²*Pa", "N") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("N/Pa", "m²") : hex_bool = True

                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("N*m", "J") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("m*N", "J") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("J/m", "N") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("J/N", "m") : hex_bool = True

                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("W*s", "J") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("s*W", "J") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("J/s", "W") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("J/W", "s") : hex_bool = True

                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("A*s", "C") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("s*A", "C") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("C/s", "A") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("C/A", "s") : hex_bool = True

                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("V*A", "W") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("A*V", "W") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("W/A", "V") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("W/V", "A") : hex_bool = True

#Region "weitere abgeleitete Einheiten"
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("kg*m²/s²", "J") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("m²*kg/s²", "J") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("kg/s²*m²", "J") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("m²/s²*kg", "J") : hex_bool = True

                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("kg*m²/J", "s²") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("m²*kg/J", "s²") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("kg/J*m²", "s²") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("m²/J*kg", "s²") : hex_bool = True

                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("J*s²/m²", "kg") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("s²/m²*J", "kg") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("J/m²*s²", "kg") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("s²*J/m²", "kg") : hex_bool = True


                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("kg*m²/s³", "W") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("m²/s³*kg", "W") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("m²*kg/s³", "W") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("kg/s³*m²", "W") : hex_bool = True

                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("W*s³/m²", "kg") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("s³/m²*W", "kg") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("W/m²*s³", "kg") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("s³*W/m²", "kg") : hex_bool = True

                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("V/A", "Ohm") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("V/Ohm", "A") : hex_bool = True

                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("Ohm*A", "V") : hex_bool = True
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("A*Ohm", "V") : hex_bool = True

                    ' Runs last, so an inverse second left over by any earlier rule is shown as
                    ' hertz.
                    Zahlenwert.einheit = Zahlenwert.einheit.Replace("1/s", "Hz") : hex_bool = True


#End Region

                End If

                ' Checks whether the leftover unit has any character with code 65 or above:
                ' letters, and also symbols such as ² or Ω. If none is found, the "unit" is only
                ' digits and operators left over from the number.
                If Zahlenwert.einheit.Length > 0 Then
                    Dim buchstabe As Boolean
                    buchstabe = False
                    ' erstetzen von einer Zahl offenkundig plus Einheit
                    For Stelle = 0 To Zahlenwert.einheit.Length - 1
                        Zeichen = Zahlenwert.einheit.Substring(Stelle, 1)
                        If AscW(Zeichen) >= 65 Then
                            buchstabe = True
                            Exit For
                        End If
                    Next

                    ' Operator characters are removed from such a leftover and the real part is
                    ' joined with what remains and parsed again. The imaginary part is dropped by
                    ' this step.
                    If Not buchstabe Then

                        Zahlenwert.einheit = Zahlenwert.einheit.Replace("*", Nothing)
                        Zahlenwert.einheit = Zahlenwert.einheit.Replace("/", Nothing)
                        Zahlenwert.einheit = Zahlenwert.einheit.Replace("+", Nothing)
                        Zahlenwert.einheit = Zahlenwert.einheit.Replace("-", Nothing)
                        Zahlenwert.einheit = Zahlenwert.einheit.Replace("\", Nothing)
                        Zahlenwert.einheit = Zahlenwert.einheit.Replace("^", Nothing)

                        Zahlenwert = ConvertNumber(Zahlenwert.Zahl.Real.ToString & Zahlenwert.einheit)
                        hex_bool = True
                    End If


                    If Zahlenwert.einheit.Length > 0 Then


                        ' After the unit rules a single trailing operator can be left, e.g. "m*"
                        ' once a cancelled factor has vanished; one such character is cut off.
                        Zeichen = Zahlenwert.einheit.Substring(Zahlenwert.einheit.Length - 1)
                        If Zeichen = "*" _
                            Or Zeichen = "\" _
                            Or Zeichen = "/" _
                            Or Zeichen = "+" _
                            Or Zeichen = "-" _
                            Or Zeichen = "^" Then


                            Zahlenwert.einheit = Zahlenwert.einheit.Substring(0, Zahlenwert.einheit.Length - 1)
                            hex_bool = True
                        End If
                    End If

                    If Zahlenwert.einheit.Length > 0 Then

                        ' Same for one leading operator, e.g. "/s" becomes "s". Only one character
                        ' is removed at each end.
                        Zeichen = Zahlenwert.einheit.Substring(0, 1)
                        If Zeichen = "*" _
                            Or Zeichen = "\" _
                            Or Zeichen = "/" _
                            Or Zeichen = "+" _
                            Or Zeichen = "-" _
                                Or Zeichen = "^" Then

                            Zahlenwert.einheit = Zahlenwert.einheit.Substring(1)
                            hex_bool = True
                        End If
                    End If

                End If

                ' Parses the real part plus the rewritten unit again, so that the new unit (for
                ' example "N") sets the unit system that Ausgabe uses.
                If hex_bool Then
                    ' Vorsicht! die HEX-Abfrage stammt aus dem Einheiten-Automat
                    ' darum erst NACH dem Einheiten-Automaten
                    Zahlenwert = ConvertNumber(Zahlenwert.Zahl.Real.ToString & Zahlenwert.einheit)

                End If

            Catch ex As Exception
            End Try
#End Region

        Catch ex As Exception
        End Try

        ' Stored so that a language change in cmdSprache or mnuSprache can run Ausgabe again
        ' without parsing the input again.
        Ausgabe_Ergebnis = Zahlenwert

        Ausgabe(Zahlenwert)

    End Sub


    ''' <summary>
    ''' Fills ListMetrisch with the value in every unit of the current Einheitensystem, and chooses
    ''' one-list or two-list layout per case. Then it passes the same value to the five regional
    ''' tables, which append to ListAnglo in a fixed order: US, China, Russia, Rome, Saxony. Only
    ''' the real part is used, except in the complex case.
    ''' </summary>
    Private Sub Ausgabe(zwischen As VektorBerechnung.Zahlenwert)

        ' Werte ausgeben
        Dim Einh_Wert As Double = zwischen.Zahl.Real
        Dim bit As String
        Dim länge As Integer

        ' Einheitensystem is not passed in; it is the value left by the last parse. A language
        ' switch therefore redraws Ausgabe_Ergebnis under the same unit system.
        Select Case Einheitensystem
            Case Einheiten.Vektor

#Region "Vektor"
                ' Only the vector lines are shown, so the full-width single list is used; the
                ' magnitude comes from VektorBerechnung.Laenge.
                ListMetrischOnly(True)

                ListMetrisch.Items.Add("Vektor: [" & zwischen.Vektor.x.ToString & ";" & zwischen.Vektor.y.ToString & ";" & zwischen.Vektor.z.ToString & "]")
                ListMetrisch.Items.Add("Betrag: " & VektorBerechnung.Laenge(zwischen.Vektor).ToString)


#End Region

            Case Einheiten.Prozent

#Region "Prozent"
                ListMetrischOnly(True)

                ListMetrisch.Items.Add(Math.Round(Einh_Wert, 3).ToString)

                ' The same number is shown as a fraction, as a percentage and as per mille, e.g.
                ' 0.125 gives 12.5 % and 125 ‰.
                ListMetrisch.Items.Add(Math.Round(Einh_Wert * 100, 2).ToString & " %")
                ListMetrisch.Items.Add(Math.Round(Einh_Wert * 1000, 2).ToString & " ‰")
#End Region

            Case Einheiten.Beschleunigung

#Region "Beschleunigung m/s²"
                ListMetrischOnly(False)

                ListMetrisch.Items.Add(Einh_Wert.ToString & " m/s²")

                ' Divides by standard gravity to give multiples of g; Gal is centimetres per
                ' second squared, hence the factor 100.
                ListMetrisch.Items.Add((Einh_Wert / Const_Normfallbeschleunigung_gn).ToString & " g")

                ListMetrisch.Items.Add((Einh_Wert * 100).ToString & " Gal")
                ListAnglo.Items.Add((Einh_Wert / 0.3048).ToString & " ft./s²")


#End Region

            Case Einheiten.Frequenz

#Region "Frequenz"
                ListMetrischOnly(True)

                ListMetrisch.Items.Add(Einh_Wert.ToString & " Hz")
                ListMetrisch.Items.Add(Einh_Wert.ToString & " 1/s")

#End Region

            Case Einheiten.Lichtstrom

#Region "Lichtstrom lumen"
                ListMetrischOnly(True)

                ListMetrisch.Items.Add(Einh_Wert.ToString & " lm")         ' [def] Lichtstrom = Lichtstärke * Raumwinkel
                ListMetrisch.Items.Add(Einh_Wert.ToString & " sr*cd")      ' [def] Lichtstrom = Lichtstärke * Raumwinkel

#End Region

            Case Einheiten.Widerstand

#Region "Widerstand Ohm"
                ListMetrischOnly(True)
                ' Als meßtechnische Größe ist der elektrische Widerstand eine physikalische Eigenschaft eines Messobjektes, die den Strom beeinflusst.
                ListMetrisch.Items.Add(Einh_Wert.ToString & " Ω")
                For n = 1 To 10
                    ' The first loop adds one row for each prefix factor from index 1 to 10 that
                    ' is larger than the magnitude, scaled by the factor one index lower. The
                    ' second loop adds a row for each factor from index 11 to 18 that the
                    ' magnitude exceeds. The same scheme is used for A and V below.
                    If Math.Abs(Einh_Wert) < Vorsatz_Faktor(n) Then ListMetrisch.Items.Add((Einh_Wert / Vorsatz_Faktor(n - 1)).ToString & " " & Vorsatz_Buchstabe(n - 1) & "Ω")
                Next
                For n = 11 To 18
                    If Math.Abs(Einh_Wert) > Vorsatz_Faktor(n) Then ListMetrisch.Items.Add((Einh_Wert / Vorsatz_Faktor(n)).ToString & " " & Vorsatz_Buchstabe(n) & "Ω")
                Next
#End Region

            Case Einheiten.Stromstärke

#Region "Stromstärke Ampere"
                ListMetrischOnly(True)

                ListMetrisch.Items.Add(Einh_Wert.ToString & " A")
                For n = 1 To 10
                    If Math.Abs(Einh_Wert) < Vorsatz_Faktor(n) Then ListMetrisch.Items.Add((Einh_Wert / Vorsatz_Faktor(n - 1)).ToString & " " & Vorsatz_Buchstabe(n - 1) & "A")
                Next
                For n = 11 To 18
                    If Math.Abs(Einh_Wert) > Vorsatz_Faktor(n) Then ListMetrisch.Items.Add((Einh_Wert / Vorsatz_Faktor(n)).ToString & " " & Vorsatz_Buchstabe(n) & "A")
                Next

#End Region

            Case Einheiten.Spannung

#Region "Spannung Volt"
                ListMetrischOnly(True)

                ListMetrisch.Items.Add(Einh_Wert.ToString & " V")
                For n = 1 To 10
                    If Math.Abs(Einh_Wert) < Vorsatz_Faktor(n) Then ListMetrisch.Items.Add((Einh_Wert / Vorsatz_Faktor(n - 1)).ToString & " " & Vorsatz_Buchstabe(n - 1) & "V")
                Next
                For n = 11 To 18
                    If Math.Abs(Einh_Wert) > Vorsatz_Faktor(n) Then ListMetrisch.Items.Add((Einh_Wert / Vorsatz_Faktor(n)).ToString & " " & Vorsatz_Buchstabe(n) & "V")
                Next
#End Region

            Case Einheiten.Ladung

#Region "elektrische Ladung Coulomb"
                ListMetrischOnly(True)

                ListMetrisch.Items.Add(Einh_Wert.ToString & " C")
                ' One milliampere-hour is 3.6 coulomb, so 36 C shows as 10 mAh.
                ListMetrisch.Items.Add((Einh_Wert / 3.6).ToString & " mAh")
                ListMetrisch.Items.Add((Einh_Wert / Const_Elementarladung_e).ToString & " e0")
#End Region

            Case Einheiten.Lux

#Region "Beleuchtungsstaerke Lux"
                ListMetrischOnly(True)

                ListMetrisch.Items.Add(Einh_Wert.ToString & " lx")

                ListMetrisch.Items.Add(Einh_Wert.ToString & " lm/m²")
                ListMetrisch.Items.Add(Einh_Wert.ToString & " sr*cd/m²")
                ListMetrisch.Items.Add((Einh_Wert / 10000).ToString & " Phot")
#End Region

            Case Einheiten.Lichtstärke

#Region "Lichtstaerke Candela"
                ListMetrischOnly(True)

                ListMetrisch.Items.Add(Einh_Wert.ToString & " cd")
                ListMetrisch.Items.Add(Einh_Wert.ToString & " lm/sr")

#End Region

            Case Einheiten.zeit

#Region "Zeit = Sekunde"
                ListMetrischOnly(False)

                ListMetrisch.Items.Add(Einh_Wert.ToString & " s")
                ListMetrisch.Items.Add((Einh_Wert / 60).ToString & " min")
                ListMetrisch.Items.Add((Einh_Wert / 3600).ToString & " h")
                ' Divides by seconds per day, and then by 365.25 days per year for the "a" row;
                ' Zeitformat adds one more row.
                ListMetrisch.Items.Add((Einh_Wert / (60 * 60 * 24)).ToString & " d")

                ListMetrisch.Items.Add((Einh_Wert / (60 * 60 * 24) / 365.25).ToString & " a")
                ListMetrisch.Items.Add(Zeitformat(Einh_Wert))

#End Region

            Case Einheiten.Kraft

#Region "Kraft Newton"
                ListMetrischOnly(True)

                ListMetrisch.Items.Add(Einh_Wert.ToString & " N")
                ListMetrisch.Items.Add((Einh_Wert / 9.81).ToString & " kp")

#End Region

            Case Einheiten.Dichte

#Region "Dichte kgm-3"
                ListMetrischOnly(False)

                ' The stored value is kg/m³; 1000 kg/m³ equals 1 g/cm³ and also 1000 g/l.
                ListMetrisch.Items.Add((Einh_Wert / 1000).ToString & " g/cm³")
                ListMetrisch.Items.Add((Einh_Wert).ToString & " kg/m³")
                ListMetrisch.Items.Add((Einh_Wert).ToString & " g/l")

#End Region

            Case Einheiten.Leistung

#Region "Leistung Watt"
                ListMetrischOnly(True)

                ListMetrisch.Items.Add(Einh_Wert.ToString & " W")
                ListMetrisch.Items.Add((Einh_Wert / 736).ToString & " PS")

#End Region

            Case Einheiten.Energie

#Region "Energie Joule"
                ListMetrischOnly(False)

                ListMetrisch.Items.Add(Einh_Wert.ToString & " J")      ' das ist die Größen-Einheit
                ListMetrisch.Items.Add(Einh_Wert.ToString & " Nm")     ' das ist ein Einheiten-Wert

                ListMetrisch.Items.Add(Einh_Wert.ToString & " Ws")

                ' 3 600 000 J make one kWh, so 7.2 MJ shows as 2 kWh.
                ListMetrisch.Items.Add((Einh_Wert / 3600000).ToString & " kWh")
                ListMetrisch.Items.Add((Einh_Wert / 4.19).ToString & " cal")
                ListMetrisch.Items.Add((Einh_Wert / 4190).ToString & " kcal")
                ListMetrisch.Items.Add((Einh_Wert / (1.602 * 10 ^ -19)).ToString & " eV")


                ListMetrisch.Items.Add((Einh_Wert / 29300000).ToString & " SKE")
                ListMetrisch.Items.Add((Einh_Wert / 41868000).ToString & " ÖE")
                ListMetrisch.Items.Add((Einh_Wert / 41868000).ToString & " oe")

                ListMetrisch.Items.Add((Einh_Wert / 4184000).ToString & " kg TNT")


#End Region

            Case Einheiten.Druck

#Region "Druck Pascal"
                ListMetrischOnly(True)

                ListMetrisch.Items.Add(Einh_Wert.ToString & " Pa")

                ' Each row divides pascals by the size of the target unit in pascals, e.g. 10^5 Pa
                ' for one bar.
                ListMetrisch.Items.Add((Einh_Wert / 10 ^ 5).ToString & " bar")
                ListMetrisch.Items.Add((Einh_Wert / 98066.5).ToString & " at")
                ListMetrisch.Items.Add((Einh_Wert / 101330).ToString & " atm")
                ListMetrisch.Items.Add((Einh_Wert / 133.32).ToString & " Torr")
                ListMetrisch.Items.Add((Einh_Wert / 133.32).ToString & " mmHg")        ' Temperatureinfluss
                ListMetrisch.Items.Add((Einh_Wert / 9806.65).ToString & " mWS")        ' Wassersäule
                ListMetrisch.Items.Add((Einh_Wert / 6894.8).ToString & " psi")

#End Region

            Case Einheiten.Masse

#Region "Masse Gramm g/kg"
                ListMetrischOnly(False)

                ListMetrisch.Items.Add((Einh_Wert / (1.66054 * 10 ^ -27)).ToString & " u")      ' "atomic mass unit"
                ListMetrisch.Items.Add((Einh_Wert / (2 * 10 ^ -4)).ToString & " ct")      ' Carat


                ' The value is in kilograms, so grams are ×10^3 and milligrams ×10^6.
                ListMetrisch.Items.Add((Einh_Wert * 10 ^ 6).ToString & " mg")

                ListMetrisch.Items.Add((Einh_Wert * 10 ^ 3).ToString & " g")

                ListMetrisch.Items.Add((Einh_Wert * 2).ToString & " Pfund")

                ListMetrisch.Items.Add(Einh_Wert.ToString & " kg")  ' das muss unten stehen, denn .NET rechnet in kg als SI-Einheiiten

                ListMetrisch.Items.Add((Einh_Wert / 50).ToString & " Zentner")

                ListMetrisch.Items.Add((Einh_Wert / 1000).ToString & " t")


#End Region

            Case Einheiten.Geschwindigkeit
#Region "Geschwindigkeit m/s"
                ListMetrischOnly(False)

                ListMetrisch.Items.Add((Einh_Wert).ToString & " m/s")

                ' m/s times 3.6 gives km/h. The Beaufort row inverts v = 0.836·B^1.5, so 10 m/s
                ' gives (10/0.836)^(2/3) ≈ 5.2 Bft, and the TORRO row uses half of that Beaufort
                ' value minus 4.
                ListMetrisch.Items.Add((Einh_Wert * 3.6).ToString & " km/h")
                ListMetrisch.Items.Add((Einh_Wert / Const_Lichtgeschwindigkeit_c).ToString & " c")
                ListMetrisch.Items.Add(Math.Round(((Einh_Wert / 0.836) ^ (2 / 3)), 1).ToString & " Bft")
                ListMetrisch.Items.Add("Tornado F" & Math.Truncate(((Einh_Wert / 6.3) ^ (2 / 3)) - 2).ToString & " (Fujita-Skala)")
                ListMetrisch.Items.Add("Tornado T" & Math.Truncate(((Einh_Wert / 0.836) ^ (2 / 3)) / 2 - 4).ToString & " (TORRO-Skala)")

                ListMetrisch.Items.Add("Mach " & Math.Round(Einh_Wert / 343.056, 1).ToString & " (Luft 20°C)")

#End Region

            Case Einheiten.Winkel

#Region "Winkel"
                ListMetrischOnly(True)

                ' The value is in radians. Degrees are ×180/π and gon ×200/π, and the π row gives
                ' the value divided by π as a fraction, e.g. 1.5708 rad gives 90 °, 100 Grad and
                ' 1/2π.
                ListMetrisch.Items.Add((Einh_Wert * 180 / Math.PI).ToString & " °")
                ListMetrisch.Items.Add(Einh_Wert.ToString & " rad")
                ListMetrisch.Items.Add(Dec2Frac(Einh_Wert / Math.PI).ToString & "π")

                ListMetrisch.Items.Add((Einh_Wert * 200 / Math.PI).ToString & " Grad") ' Neugrad oder Gon

                ListMetrisch.Items.Add(Winkelformat(Einh_Wert * 180 / Math.PI))

#End Region

            Case Einheiten.Temperatur

#Region "Temperatur"
                ListMetrischOnly(True)


                ListMetrisch.Items.Add(Einh_Wert.ToString & " °C")
                ' The value is taken as degrees Celsius, e.g. 100 gives 212 °F, 80 °Ré and 0 °De.
                ListMetrisch.Items.Add((Einh_Wert * 1.8 + 32).ToString & " °F")
                ListMetrisch.Items.Add((Einh_Wert - Const_Nullpunkt_T0).ToString & " K")


                ListMetrisch.Items.Add((Einh_Wert * 0.8).ToString & " °Ré")             ' Réaumur
                ListMetrisch.Items.Add((Einh_Wert * 1.8 + 491.67).ToString & " °Ra")  ' Rankine

                ListMetrisch.Items.Add((Einh_Wert * 21 / 40 + 7.5).ToString & " °Ro")    ' Rømer
                ListMetrisch.Items.Add(((100 - Einh_Wert) * 1.5).ToString & " °De")       ' Delisle
                ListMetrisch.Items.Add((Einh_Wert * 0.33).ToString & " °N")             ' Newtonskale


#End Region

            Case Einheiten.Informatik_Byte

#Region "Informatik_Byte byte"
                ListMetrischOnly(False)


                ListMetrisch.Items.Add(Einh_Wert.ToString & " Byte")

                ' The left list uses powers of 1024 and ListAnglo shows the same amount in powers
                ' of 1000, which is why both lists are made visible above.
                ListMetrisch.Items.Add((Einh_Wert / (1024 ^ 1)).ToString & " KiB")
                ListMetrisch.Items.Add((Einh_Wert / (1024 ^ 2)).ToString & " MiB")
                ListMetrisch.Items.Add((Einh_Wert / (1024 ^ 3)).ToString & " GiB")
                ListMetrisch.Items.Add((Einh_Wert / (1024 ^ 4)).ToString & " TiB")
                ListMetrisch.Items.Add((Einh_Wert / (1024 ^ 5)).ToString & " PiB")

                ListMetrisch.Items.Add("")


                ListMetrisch.Items.Add((Einh_Wert / 0.180336880111121).ToString & " nit")
                ListMetrisch.Items.Add((Einh_Wert / 0.198120312590145).ToString & " trit")
                ListMetrisch.Items.Add((Einh_Wert / 0.180336880111121).ToString & " nat")
                ListMetrisch.Items.Add((Einh_Wert / 0.5).ToString & " nib")

                ListAnglo.Items.Add((Einh_Wert / 1000).ToString & " kB")
                ListAnglo.Items.Add((Einh_Wert / (1000 ^ 2)).ToString & " MB")
                ListAnglo.Items.Add((Einh_Wert / (1000 ^ 3)).ToString & " GB")
                ListAnglo.Items.Add((Einh_Wert / (1000 ^ 4)).ToString & " TB")
                ListAnglo.Items.Add((Einh_Wert / (1000 ^ 5)).ToString & " PB")

#End Region

            Case Einheiten.laenge

#Region "Länge Meter m"
                ListMetrischOnly(False)

                ' astronomische Einheiten
                If Einh_Wert > 10 ^ 6 Then
                    ListMetrisch.Items.Add((Einh_Wert / 149597870691).ToString & " AE")
                    ListMetrisch.Items.Add((Einh_Wert / 9460730472580800).ToString & " ly")
                    ListMetrisch.Items.Add((Einh_Wert / (3.0856776 * 10 ^ 16)).ToString & " pc")
                End If

                ' Seemeile
                ListMetrisch.Items.Add((Einh_Wert / 1852).ToString & " sm")

                ' One row for each of the 18 prefix factors, reusing the prefix tables of the
                ' electrical cases.
                For n = 1 To 18
                    ListMetrisch.Items.Add((Einh_Wert / Vorsatz_Faktor(n)).ToString & " " & Vorsatz_Buchstabe(n) & "m")
                Next
#End Region

            Case Einheiten.Flaeche

#Region "Flaeche Meter²"
                ListMetrischOnly(False)

                ' The value is in m², so each smaller unit multiplies by a power of ten (mm²
                ' ×10^6) and each larger one divides (ha ÷10^4).
                ListMetrisch.Items.Add((Einh_Wert * 10 ^ 6).ToString & " mm²")
                ListMetrisch.Items.Add((Einh_Wert * 10 ^ 4).ToString & " cm²")
                ListMetrisch.Items.Add((Einh_Wert * 10 ^ 2).ToString & " dm²")

                ListMetrisch.Items.Add(Einh_Wert.ToString & " m²")

                ListMetrisch.Items.Add((Einh_Wert / 100).ToString & " a")
                ListMetrisch.Items.Add((Einh_Wert / 10000).ToString & " ha")

                ListMetrisch.Items.Add((Einh_Wert / (10 ^ 6)).ToString & " km²")

#End Region

            Case Einheiten.Volumen

#Region "Volumengröße m³"
                ListMetrischOnly(False)

                ListMetrisch.Items.Add((Einh_Wert * 10 ^ 9).ToString & " mm³")
                ListMetrisch.Items.Add((Einh_Wert * 10 ^ 6).ToString & " cm³")
                ListMetrisch.Items.Add(Einh_Wert.ToString & " m³")
                ListMetrisch.Items.Add((Einh_Wert / 10 ^ 9).ToString & " km³")

                ListMetrisch.Items.Add((Einh_Wert * (10 ^ 6)).ToString & " ml")
                ListMetrisch.Items.Add((Einh_Wert * 1000).ToString & " l")

#End Region


            Case Einheiten.datum

#Region "Datum Julianischer Tag"
                ListMetrischOnly(True)

                Try
                    ' m_JD is set before ConvertJD, and the rows below are read only after that
                    ' call. Any exception in the conversion or the formatting turns into the
                    ' single error row.
                    m_JD = Einh_Wert
                    ConvertJD()

                    ListMetrisch.Items.Add(Datum_ToString())
                    ListMetrisch.Items.Add("JD: " & m_JD.ToString)
                    ListMetrisch.Items.Add("Tag im Jahr: " & TagesZahl.ToString)
                    ListMetrisch.Items.Add("Woche im Jahr: " & Woche.ToString)

                    If Schaltjahr(m_Jahr) Then
                        ListMetrisch.Items.Add("Schaltjahr: Ja")
                    Else
                        ListMetrisch.Items.Add("Schaltjahr: Nein")
                    End If

                    ListMetrisch.Items.Add("Jahreszeit: " & Jahreszeit)
                    ListMetrisch.Items.Add("Sternzeichen: " & Sternzeichen)

                Catch ex As Exception
                    ListMetrisch.Items.Add("Fehler bei Datumsberechnung...")


                End Try

#End Region

            Case Einheiten.text
#Region "Ausgabe Text"
                ListMetrischOnly(True)

                ListMetrisch.Items.Add("")

#End Region

            Case Einheiten.Komplex

#Region "Komplexe Zahl"
                ListMetrischOnly(True)

                If zwischen.Zahl.Imaginary > 0 Then
                    ListMetrisch.Items.Add(zwischen.Zahl.Real.ToString & "+" & zwischen.Zahl.Imaginary.ToString & "i")
                Else
                    ListMetrisch.Items.Add(zwischen.Zahl.Real.ToString & zwischen.Zahl.Imaginary.ToString & "i")

                End If

                ListMetrisch.Items.Add("Φ: " & zwischen.Zahl.Phase.ToString)
                ListMetrisch.Items.Add("Φ: " & (zwischen.Zahl.Phase * 180 / Math.PI).ToString & "°")

                ListMetrisch.Items.Add("|z|: " & zwischen.Zahl.Magnitude.ToString)
#End Region

            Case Else

#Region "ohne Einheiten"
                ListMetrischOnly(True)

                ' Values with a fractional part get only the plain line; whole numbers also get
                ' hex, octal, binary and Roman forms.
                If zwischen.Zahl.Real <> Math.Floor(zwischen.Zahl.Real) Then
                    ListMetrisch.Items.Add(zwischen.Zahl.Real.ToString & " " & zwischen.einheit)
                Else

                    Try

                        ListMetrisch.Items.Add("## = ")
                        ListMetrisch.Items.Add(zwischen.Zahl.Real.ToString & " " & zwischen.einheit)

                        ListMetrisch.Items.Add("##")
                        ' Hex goes through a conversion to Long, so the fractional case above must
                        ' be excluded; the digits are grouped in fours by FormatZahl.
                        ListMetrisch.Items.Add("Hex: " & FormatZahl(Hex(CType(zwischen.Zahl.Real, Long)), 4))
                        ' 255 shows as " 00FF" in hex and " 377" in octal.
                        ListMetrisch.Items.Add("Oct: " & FormatZahl(Convert.ToString(Convert.ToInt64(zwischen.Zahl.Real), 8), 3))

                        ' The binary string is padded to whole bytes and grouped in eights. Each
                        ' group adds nine characters including its space, so Length \ 8 gives the
                        ' byte count: 256 gives " 00000001 00000000", 18 characters, which is 2
                        ' Byte.
                        bit = BaseConvert(zwischen.Zahl.Real.ToString, 10, 2)
                        bit = FormatZahl(bit, 8)

                        länge = bit.Length \ 8

                        ' Leerzeichen in 8er Gruppen einfügen
                        ListMetrisch.Items.Add("Bin: " & bit)
                        ListMetrisch.Items.Add((länge * 8).ToString & " Bit, " & länge.ToString & " Byte")

                        ' Roman numerals are only built for 1 to 3999.
                        If Einh_Wert > 0 And Einh_Wert < 4000 Then
                            ListMetrisch.Items.Add("römisch: " & DecToRoman(CInt(Einh_Wert)))
                        End If


                    Catch ex As Exception
                    End Try

                End If

#End Region

        End Select

        ' Each regional method checks its own switch and appends its block to ListAnglo, so the
        ' order of these calls is the order of the blocks on screen.
        AusgabeUS(zwischen)
        AusgabeChina(zwischen)
        AusgabeRussland(zwischen)
        AusgabeRom(zwischen)
        AusgabeSachsen(zwischen)

    End Sub
    ''' <summary>
    ''' Adds ancient Roman equivalents for length, area, volume and mass when the Rome output is
    ''' switched on. The value is divided by the size of each unit in SI units.
    ''' </summary>
    Private Sub AusgabeRom(zwischen As VektorBerechnung.Zahlenwert)
        Dim Wert As Double = zwischen.Zahl.Real

        ' The blank separator line at the end is added whenever this switch is on, even when the
        ' unit system has no Roman table.
        If EinheitenAusgabeJaNein(Text_Sprache(EinheitensystemAusgabe.Rom)) Then

            Select Case Einheitensystem
                Case Einheiten.laenge
                    ListAnglo.Items.Add("##" & Text_Sprache(EinheitensystemAusgabe.Rom)) ' Antikes Rom
                    ' All length factors are multiples of the digitus (0.018522 m): palmus 4, pes
                    ' 16, cubitus 24, gradus 40, passus 80, pertica 160, actus 1920, stadium 10
                    ' 000, mille passus 80 000, leuga 120 000.
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.018521999999999997, 3) & " Fingerbreit, " & "digitus")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.07408799999999999, 3) & " Handbreit, " & "palmus")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.29635199999999995, 3) & " Fuß, " & "pes")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.4445279999999999, 3) & " Elle, " & "cubitus")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.7408799999999999, 3) & " Einzelschritt, " & "gradus")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 1.4817599999999997, 3) & " Doppelschritt, " & "passus")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 2.9635199999999995, 3) & " Rute, " & "pertica")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 35.562239999999996, 3) & " Arpent, " & "actus")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 185.21999999999997, 3) & " Stadion, " & "stadium")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 1481.7599999999998, 3) & " Meile, " & "mille passus")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 2222.6399999999994, 3) & " Leuge, " & "leuga")

                Case Einheiten.Flaeche
                    ListAnglo.Items.Add("##" & Text_Sprache(EinheitensystemAusgabe.Rom)) ' Antikes Rom
                    ' Area factors are in square metres per unit; for example 1262 m² shows as 1
                    ' actus quadratus and 2523 m² as roughly 1 iugerum.
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.08762, 3) & " Quadratfuß, " & "pes quadratus")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 8.762, 3) & " Quadratrute, " & "scripulum")

                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 10.51, 3) & " " & "acnua")

                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 42.06, 3) & " Ulne Furchen, " & "actus minimus")

                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 315.4, 3) & " Stückchen, " & "clima")

                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 1262, 3) & " Acker, " & "actus quadratus")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 2523, 3) & " Joch, " & "iugerum")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 5047, 3) & " Morgen, " & "heredium")


                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 504800, 3) & " Großhufe, " & "centuria")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 2019200, 3) & " Quadruplex, " & "saltus")

                Case Einheiten.Volumen
                    ListAnglo.Items.Add("##" & Text_Sprache(EinheitensystemAusgabe.Rom)) ' Antikes Rom
                    ' The value is in cubic metres, so each factor is the unit's volume in m³,
                    ' e.g. 0.00054 m³ (0.54 l) for one sextarius.
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.0000112, 3) & " Löffelvoll, " & "ligula")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.000044999999999999996, 3) & " Dose, " & "cyathus")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.0000675, 3) & " " & "acetabulum")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.00008999999999999999, 3) & " Sechstelsester, " & "sextans")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.00017999999999999998, 3) & " Drittelsester, " & "triens")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.00027, 3) & " Hemine, " & "hemina")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.00035999999999999997, 3) & " Cheonix, " & "cheonix")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.00054, 3) & " Sester, " & "sextarius")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.0032400000000000003, 3) & " Kanne, " & "congius")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.013, 3) & " Urne, " & "urna")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.0259, 3) & " Amphore, " & "amphora")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.518, 3) & " Schlauch, " & "culleus")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.0000674, 3) & " Schöpflöffel, " & "acetabulum")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.000135, 3) & " Viertelsester, " & "quartarius")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.00027, 3) & " Hemine, " & "hemina")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.00054, 3) & " Sester, " & "sextarius")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.00432, 3) & " Gallone, " & "semodius")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.00863, 3) & " Metze, " & "modius")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.0259, 3) & " Scheffel, " & "quadrantal")
                Case Einheiten.Masse
                    ListAnglo.Items.Add("##" & Text_Sprache(EinheitensystemAusgabe.Rom)) ' Antikes Rom
                    ' The value is in kilograms and each factor is the unit's mass in kg, e.g.
                    ' 0.325 kg for one libra.
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.000047, 3) & " Gran, " & "granum")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.0000705, 3) & " Chalkus, " & "chalcus")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.000188, 3) & " Siliqua, " & "siliqua")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.000564, 3) & " Obolus, " & "obolus")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.00113, 3) & " Skrupel, " & "scrupulum")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.0033799999999999998, 3) & " Drachme, " & "drachma")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.00677, 3) & " Schekel, " & "sicilicus")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.027100000000000003, 3) & " Unze, " & "uncia")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.325, 3) & " Pfund, " & "libra")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.433, 3) & " Mine, " & "mina")

            End Select
            ListAnglo.Items.Add("")

        End If

    End Sub

    ''' <summary>
    ''' Adds Russian units for length, area, volume and mass when that output is switched on; the
    ''' rows are built like the Roman ones.
    ''' </summary>
    Private Sub AusgabeRussland(zwischen As VektorBerechnung.Zahlenwert)
        Dim Wert As Double = zwischen.Zahl.Real

        If EinheitenAusgabeJaNein(Text_Sprache(EinheitensystemAusgabe.Russland)) Then

            Select Case Einheitensystem
                Case Einheiten.laenge
                    ListAnglo.Items.Add("##" & Text_Sprache(EinheitensystemAusgabe.Russland)) ' Russland
                    ' Lengths are built on the inch (0.0254 m): tochka 1/100 and liniya 1/10 inch,
                    ' fut 12, arshin 28, sazhen 3 arshin (2.1336 m), versta 500 sazhen (1066.8 m),
                    ' milja 7 versta.
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.000254, 6) & " Totschka, " & "точка")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.00254, 5) & " Linija, " & "линия")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.0254, 4) & " Djuim, " & "дюйм")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.04445, 5) & " Werschok, " & "вершок")

                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.1778, 4) & " Tschetwert, Pjad " & "четверть, пядь")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.3048, 4) & " Fut, " & "фут")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.3556, 4) & " Stopa, " & "стопа")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.7112, 4) & " Arschin, " & "аршин")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 2.1336, 4) & " Saschen, " & "сажень")

                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 1066.8, 1) & " Werst, " & "верста")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 7467.6, 1) & " Milja, " & "миля")


                Case Einheiten.Flaeche
                    ListAnglo.Items.Add("##" & Text_Sprache(EinheitensystemAusgabe.Russland)) ' Russland
                    ' The area factors are the squares of the length factors, e.g. 0.0254² =
                    ' 0.00064516 and 2.1336² = 4.55224896. The dessjatina is 2400 square sazhen.
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.00064516, 4) & " Djuim, " & "дюйм")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.09290303999999999, 4) & " Fut, " & "фут")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.50580544, 4) & " Arschin, " & "аршин")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 4.55224896, 4) & " Saschen, " & "сажень")

                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 10925.3975, 4) & " Dessjatine, " & "десятина")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 1138062.24, 2) & " Werst, " & "верста")
                Case Einheiten.Volumen
                    ListAnglo.Items.Add("##" & Text_Sprache(EinheitensystemAusgabe.Russland)) ' Russland
                    ' Each factor is the size of one unit in m³, so 0.0123 m³ shows as roughly one
                    ' wedro.
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.00328, 3) & " Garnetz, " & "гарнец")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.006559000000000001, 3) & " Tschetwerka, " & "четверка")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.026238, 3) & " Tschetwerik, " & "четверик")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.052476, 3) & " Pajak, " & "паяк")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.10495099999999999, 3) & " Osmin, " & "осьмин")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.290902, 3) & " Tschetwerk, " & "четверть")

                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 3.3584319999999996, 3) & " Last, " & "ласт")       ' Häufigste Last
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.000061, 3) & " Schkalik, " & "шкалик")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.000123, 3) & " Tscharka, " & "чарка")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.00123, 2) & " Kruschka, " & "кружка")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.01229941, 3) & " Wedro, " & "ведро")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.036898, 3) & " Anker, " & "анкер")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.491976, 3) & " Botschka, " & "бочка")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.000615, 3) & " Butilka, " & "бутылка")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.00123, 2) & " Schtof, " & "штоф")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.0030748000000000004, 3) & " Tschetwert, " & "четверть")

                Case Einheiten.Masse
                    ListAnglo.Items.Add("##" & Text_Sprache(EinheitensystemAusgabe.Russland)) ' Russland
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.0000444349, 3) & " Dolja, " & "доля")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.0042667504, 3) & " Solotnik, " & "золотник")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.0127972512, 3) & " Lot, " & "лот")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.0341260032, 3) & " Lana, " & "лана")
                    ' The funt is 0.4095120384 kg, and the pud is 40 funt; berkowetz and packen
                    ' are 10 and 30 pud.
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.4095120384, 3) & " Funt, " & "фунт")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 16.380481536, 3) & " Pud, " & "пуд")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 98.282889216, 3) & " Korsez ")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 163.80481536, 3) & " Berkowetz, " & "берковец")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 491.41444608, 3) & " Packen, " & "паккен")
            End Select
            ListAnglo.Items.Add("")

        End If

    End Sub

    ''' <summary>
    ''' Adds Saxon length units only; no other unit system has a Saxon table, and the blank line
    ''' still follows when the switch is on.
    ''' </summary>
    Private Sub AusgabeSachsen(zwischen As VektorBerechnung.Zahlenwert)
        Dim Wert As Double

        Wert = zwischen.Zahl.Real


        If EinheitenAusgabeJaNein(Text_Sprache(EinheitensystemAusgabe.Sachsen)) Then

            Select Case Einheitensystem
                Case Einheiten.laenge
                    ListAnglo.Items.Add("##" & Text_Sprache(EinheitensystemAusgabe.Sachsen)) ' Sachsen
                    ' Most factors are multiples of the Saxon foot (0.28319 m): Elle 2, Stab 4,
                    ' Klafter 6, Camburger rod 10, Ackerrute 12, Straßenrute 16; the Postmeile is
                    ' 2000 Straßenruten (9062.08 m).
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 9062.08, 2) & " sächsische Postmeilen")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 7500, -1) & " deutsche Postmeilen")

                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 4.53104, 5) & " Straßenruten")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 4.295, 3) & " sächsische Feldmessrute")

                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 3.39828, 5) & " Ackerruten")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 2.8319, 4) & " Camburger Ackerruten")

                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 1.69914, 5) & " Klafter")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 1.98233, 5) & " Lachter")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 2, -1) & " Lachter (ab 1830)")

                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 1.13276, 5) & " Stab")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.56638, 5) & " Elle")

                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.28319, 5) & " Fuß")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.0236, 4) & " Zoll")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.00197, 5) & " Linien")

            End Select
            ListAnglo.Items.Add("")

        End If

    End Sub


    ''' <summary>
    ''' Adds imperial and US equivalents for length, area, volume, acceleration, energy, mass,
    ''' density and speed. The empty Case arms add nothing, so those systems get only the blank
    ''' line.
    ''' </summary>
    Private Sub AusgabeUS(zwischen As VektorBerechnung.Zahlenwert)
        Dim Wert As Double
        Wert = zwischen.Zahl.Real

        If EinheitenAusgabeJaNein(Text_Sprache(EinheitensystemAusgabe.Angloamerikanisch)) Then

            Select Case Einheitensystem
                Case Einheiten.laenge
                    ListAnglo.Items.Add("##" & Text_Sprache(EinheitensystemAusgabe.Angloamerikanisch))     ' usa
                    ' Length factors are metres per unit, e.g. 0.3048 m per foot, so 1 m shows as
                    ' about 3.28 ft.
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.0254, -1) & " in.")  ' inch (in.)
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.3048, -1) & " ft.")  ' foot (ft.)
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.9144, -1) & " yd.")   ' yard (yd)
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 1609.3444, -1) & " mi.")    ' mile (mi.)

                Case Einheiten.Flaeche
                    ListAnglo.Items.Add("##" & Text_Sprache(EinheitensystemAusgabe.Angloamerikanisch))     ' usa
                    ' Area and volume factors are the squares and cubes of the length factors,
                    ' e.g. 0.0254³ = 0.000016387064 m³ per cubic inch.
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.00064516, -1) & " sq.in.")  ' square inch (sq.in.)
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.09290304, -1) & " sq.ft.")   ' square foot (sq.ft.)
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.83612736, -1) & " sq.yd.")  ' square yard (sq.yd.)
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 2589988.110336, -1) & " sq.mi.")   ' square mile (sq.mi.)
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 4046.872609874, -1) & " ac.")   ' acre (ac.)

                Case Einheiten.Volumen
                    ListAnglo.Items.Add("##" & Text_Sprache(EinheitensystemAusgabe.Angloamerikanisch))     ' usa
                    ' Volumeneinheiten
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.000016387064, -1) & " cu.in.")  ' cubic inch (cu.in.)
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.028316846592000004, -1) & " cu.ft.")   ' cubic foot (cu.ft.)
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.764554857984, -1) & " cu.yd.")  ' cubic yard (cu.yd.)
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 4168184933.427084, -1) & " cu.mi.")  ' cubic mile (cu.mi)

                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.1636593, -1) & " bl. (Imp.)")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.1591132, -1) & " bbl. (Imp.)")

                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.1192405, -1) & " bl. (U.S.)")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.1589873, -1) & " bbl. (U.S.)")

                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.00454609, -1) & " Imp.gal")      ' imperial gallon (British)
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.003785411784, -1) & " US.liq.gal")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.00440488377086, -1) & " US.dry.gal")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.004, -1) & " metric gallon")

                Case Einheiten.Beschleunigung
                    ListAnglo.Items.Add("##" & Text_Sprache(EinheitensystemAusgabe.Angloamerikanisch))     ' usa
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.3048, -1) & " ft./s²")
                Case Einheiten.Energie
                    ListAnglo.Items.Add("##" & Text_Sprache(EinheitensystemAusgabe.Angloamerikanisch))     ' usa
                    ' These three multiply instead of divide: 1 J is about 9.4782·10^-4 BTU,
                    ' 0.7376 ft.lb and 23.7 ft.pdl.
                    ListAnglo.Items.Add(DoubleZuZahl(Wert * (9.4782 * 10 ^ -4), -1) & " BTU")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert * 0.7376, -1) & " ft.lb")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert * 23.7, -1) & " ft.pdl")
                Case Einheiten.Masse
                    ListAnglo.Items.Add("##" & Text_Sprache(EinheitensystemAusgabe.Angloamerikanisch))     ' usa
                    ' The value is in kilograms while the dram and ounce factors are in grams,
                    ' hence the ×1000; 1 kg gives about 35.27 oz.
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 1.7718451953125 * 1000, -1) & " dr.")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 28.349523125 * 1000, -1) & " oz.")     ' ounce
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.45359237, -1).ToString & " lb.")      ' "averdupois pound"
                Case Einheiten.Dichte
                    ListAnglo.Items.Add("##" & Text_Sprache(EinheitensystemAusgabe.Angloamerikanisch))     ' usa
                    ' One ounce per cubic inch is about 1729.99 kg/m³, so the value is divided by
                    ' the gram-scale factor and by 1000.
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 1.7299940443877 / 1000, -1) & " oz./cu.in.")     ' ounce
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 27.6799047102031 / 1000, -1) & " lb./cu.in.")      ' "averdupois pound"

                Case Einheiten.Geschwindigkeit
                    ' Meile/Stunde
                    ListAnglo.Items.Add("##" & Text_Sprache(EinheitensystemAusgabe.Angloamerikanisch))     ' usa
                    ' The speed is in m/s; the knot row converts to km/h (×3.6) and divides by
                    ' 1.852 km/h per knot, so 10 m/s gives about 19.4 kn.
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.4474, -1) & " mph")
                    ' Knoten
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 1.852 * 3.6, -1) & " kn")
                Case Einheiten.Winkel

                Case Einheiten.Druck

                Case Einheiten.Leistung


                Case Einheiten.Kraft


                Case Einheiten.zeit

                Case Einheiten.datum

            End Select
            ListAnglo.Items.Add("")

        End If

    End Sub


    ''' <summary>
    ''' Adds Chinese market units for length, volume, area, time and mass when that output is
    ''' switched on.
    ''' </summary>
    Private Sub AusgabeChina(zwischen As VektorBerechnung.Zahlenwert)
        Dim Wert As Double = zwischen.Zahl.Real

        If EinheitenAusgabeJaNein(Text_Sprache(EinheitensystemAusgabe.Chinesisch)) Then

            Select Case Einheitensystem
                Case Einheiten.laenge
                    ListAnglo.Items.Add("##" & Text_Sprache(EinheitensystemAusgabe.Chinesisch))     ' China

                    ' Lengths are built on the chi of 1/3 m, with steps of ten from hu up to
                    ' zhang, except that one bu is 5 chi. One yin is 10 zhang, and one li is 1500
                    ' chi, or 500 m.
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 3.333333333333333E-07, -1) & " hu, 忽")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 3.3333333333333337E-06, -1) & " si, 絲 / 丝")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.000033333333333333335, -1) & " hao, 毫")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.0003333333333333333, -1) & " li, 市釐 / 市厘")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.0033333333333333335, -1) & " fen, 市分")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.03333333333333333, -1) & " cun, 市寸")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 0.3333333333333333, -1) & " chi, 市尺")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 1.6666666666666667, -1) & " bu, 步")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 3.3333333333333335, -1) & " zhang, 市丈")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 33.333333333333336, -1) & " yin, 引")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 500, -1) & " li, 市里")

                Case Einheiten.Volumen
                    ListAnglo.Items.Add("##" & Text_Sprache(EinheitensystemAusgabe.Chinesisch))     ' China

                    ' The value is in m³ and one sheng is one litre, so ×10^3 gives sheng and
                    ' every step of ten in the factor moves one unit.
                    ListAnglo.Items.Add(DoubleZuZahl(Wert * 10 ^ 6, -1) & " cuo, 撮")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert * 10 ^ 5, -1) & " shao, 勺")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert * 10 ^ 4, -1) & " ge, 合")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert * 10 ^ 3, -1) & " sheng, 市升")     ' 1 dou, 市斗 = 10 sheng, 市升
                    ListAnglo.Items.Add(DoubleZuZahl(Wert * 10 ^ 2, -1) & " dou, 市斗")    ' 1 dan, 市石 = 10 dou, 市斗
                    ListAnglo.Items.Add(DoubleZuZahl(Wert * 10, -1) & " dan, 市石")

                Case Einheiten.Flaeche
                    ListAnglo.Items.Add("##" & Text_Sprache(EinheitensystemAusgabe.Chinesisch))     ' China

                    ' One square chi is 1/9 m², so m² ×9 gives chi². One mu is 6000 chi², about
                    ' 666.7 m², which is the factor 15/10000.
                    ListAnglo.Items.Add(DoubleZuZahl(Wert * 900, -1) & " cun², 方寸")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert * 9, -1) & " chi², 方尺")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert * 9 / 100, -1) & " zhang², 方丈")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert * 3 / 20, -1) & " li, 市釐 / 市厘")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert * 3 / 200, -1) & " fen, 市分")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert * 15 / 10000, -1) & " mu, 市畝 / 市亩")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert * 3 / 20000, -1) & " shi, 市石")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert * 15 / 10 ^ 6, -1) & " qing, 市頃 / 市顷")

                Case Einheiten.zeit
                    ListAnglo.Items.Add("##" & Text_Sprache(EinheitensystemAusgabe.Chinesisch))     ' China

                    ' One shichen is two hours (7200 s); ke uses 900 s, and the older ke row uses
                    ' 1800 s.
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / (60 * 60 * 2), -1) & " shichen, 時辰 / 时辰")        ' 1 Tag = 12 shichen
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / (60 * 60 / 4), -1) & " ke, 刻")
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / (60 * 60 / 2), -1) & " ke (alt), 刻")

                Case Einheiten.Masse
                    ListAnglo.Items.Add("##" & Text_Sprache(EinheitensystemAusgabe.Chinesisch))     ' China

                    ' The value is in kilograms and the factors are in grams, hence ×1000. One jin
                    ' is 500 g and each smaller unit is a tenth of the next, while dan (50 kg) is
                    ' divided directly.
                    ListAnglo.Items.Add(DoubleZuZahl((Wert / (5 * 10 ^ -5)) * 1000, -1) & " hu, 忽")

                    ListAnglo.Items.Add(DoubleZuZahl((Wert / 0.0005) * 1000, -1) & " sī, 絲 / 丝")
                    ListAnglo.Items.Add(DoubleZuZahl((Wert / 0.005) * 1000, -1) & " háo, 毫")      ' 10 sī, 絲 / 丝 = 1 háo, 毫

                    ListAnglo.Items.Add(DoubleZuZahl((Wert / 0.05) * 1000, -1) & " lí, 市釐 / 市厘")


                    ListAnglo.Items.Add(DoubleZuZahl((Wert / 0.5) * 1000, -1) & " fēn, 市分")         ' 1 fēn, 市分 = 10 lí, 市釐 / 市厘
                    ListAnglo.Items.Add(DoubleZuZahl((Wert / 5.0) * 1000, -1) & " qián, 市錢 / 市钱")  ' 1 qián, 市錢 / 市钱 = 10 fēn, 市分
                    ListAnglo.Items.Add(DoubleZuZahl((Wert / 50.0) * 1000, -1) & " liǎng, 市兩 / 市两")

                    ListAnglo.Items.Add(DoubleZuZahl((Wert / 500.0) * 1000, -1) & " jīn, 市斤")         ' 1 jīn, 市斤 = 10 liǎng, 市兩 / 市两
                    ListAnglo.Items.Add(DoubleZuZahl(Wert / 50.0, -1) & " dàn, 市擔 / 市担")

                Case Einheiten.Winkel

                Case Einheiten.Geschwindigkeit

            End Select

            ListAnglo.Items.Add("")

        End If

    End Sub

    ''' <summary>
    ''' Returns the string left-padded with zeros to a whole number of groups, with a space before
    ''' each group. i is the group count rounded up, e.g. 9 binary digits in groups of 8 give i = 2
    ''' and 16 padded digits. An empty input gives an empty result, and a group size of 0 throws
    ''' inside the Try and returns the input unchanged.
    ''' </summary>
    Private Function FormatZahl(Wert As String, schritte As Integer) As String
        ' formatiert Zahlestring Wert in "schritte"-er Schritte
        ' Ausgabe in BLöcken
        Dim Temp As String
        Dim i As Integer
        Dim n As Integer

        Temp = Wert
        FormatZahl = ""

        Try
            ' davor nullen auffülllen
            i = (Temp.Length + schritte - 1) \ schritte

            ' Padding fills up the last group only: "FF" with 4 becomes "00FF", and "ABCD" with 4
            ' stays "ABCD".
            Temp = Temp.PadLeft(i * schritte, "0"c)


            For n = 0 To Temp.Length - schritte Step schritte
                FormatZahl = FormatZahl & " " & Temp.Substring(n, schritte)

            Next

        Catch ex As Exception
            FormatZahl = Temp
        End Try

    End Function


    ''' <summary>
    ''' Switches between one full-width result list (True) and a half-and-half split with ListAnglo
    ''' on the right (False). The choice is stored so that Form1_SizeChanged can redo the same
    ''' layout.
    ''' </summary>
    Private Sub ListMetrischOnly(what As Boolean)
        NurListeMetrisch = what

        If what = True Then

            ListAnglo.Visible = False
            ListMetrisch.Width = Me.ClientRectangle.Width

            ' The single column is kept 10 pixels narrower than the list so no horizontal scroll
            ' bar appears.
            ListMetrisch.Columns(0).Width = ListMetrisch.Width - 10
        Else

            Dim Anglo_Left As Integer = CInt(Me.ClientRectangle.Width / 2)

            ListMetrisch.Width = Anglo_Left
            ListMetrisch.Columns(0).Width = ListMetrisch.Width - 10

            ListAnglo.Left = Anglo_Left
            ListAnglo.Width = Anglo_Left
            ListAnglo.Columns(0).Width = ListAnglo.Width - 10
            ListAnglo.Visible = True
        End If


    End Sub

#Region "Intelli-Sense"

    ''' <summary>
    ''' Every key release hides and empties the suggestion list first. Escape clears the formula,
    ''' which raises TextChanged again and empties the results. Return moves the caret past a
    ''' selected run of text and removes the selection.
    ''' </summary>
    Private Sub txtFormel_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFormel.KeyUp

        lstIntelliSense.Items.Clear()
        lstIntelliSense.Visible = False

        Select Case e.KeyCode
            Case Keys.Escape
                txtFormel.Text = Nothing

            Case Keys.Return
                If txtFormel.SelectionLength > 0 Then
                    txtFormel.SelectionStart = txtFormel.SelectionStart + txtFormel.SelectionLength
                    txtFormel.SelectionLength = 0
                    txtFormel.Focus()
                End If

            Case Keys.Left

        End Select

    End Sub

#End Region

    ''' <summary>
    ''' Defaults are applied first, so AppSettings has values even when the file is missing or
    ''' cannot be read.
    ''' </summary>
    Private Sub LoadSettings()
        LoadDefaultSettings()

        Dim FileName As String = Application.StartupPath & "\" & XML_INI_File
        If System.IO.File.Exists(FileName) = False Then Exit Sub

        Dim EinstellungenXML As New XmlDocument
        ' With no resolver, external resources such as DTDs referenced by the settings file are
        ' not fetched while it loads.
        EinstellungenXML.XmlResolver = Nothing
        EinstellungenXML.Load(FileName)

    End Sub

    Private Sub LoadDefaultSettings()
        With AppSettings
            .s_Sprache = 0 ' System

            .s_China = True
            .s_Rom = True
            .s_Russland = True
            .s_Sachsen = True
            .s_US = True

        End With

    End Sub

    Private Sub SaveSettings()

    End Sub


    ''' <summary>
    ''' Startup order matters: settings load first, then DetectSprache before Init, so that the
    ''' Text_Sprache calls used for the menus return texts in the detected language.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Funktion As String
        Dim n As Long
        Dim k As Integer


        LoadSettings()

        Left = 0

        Text = "DH Calculator ICAC"

        ComboBox1.Text = "Standard"

        DetectSprache()
        Init()

        ' Intelli-sense
        For n = 1 To 50
            ' Text_Sprache with numbers 1 to 50 supplies the function names that feed both the
            ' suggestions and the functions menu below.
            IntelliSense.Add(Text_Sprache(n))

        Next

        KI_Init()

        ' Menü füllen
        For n = 1 To 50
            Funktion = Text_Sprache(n)

            If Funktion <> Nothing Then
                mnuFunctions.DropDownItems.Add(Funktion)
            End If

        Next

        ' Konstanten
        For n = 0 To Konstanten_Anzahl
            ' Konstanten is read from index 0 to Konstanten_Anzahl inclusive; entries without a
            ' name are skipped. The menu text "Symbol: Name (value unit)" is what
            ' mnuConstants_DropDownItemClicked later cuts at the colon.
            If Konstanten(n).Name <> Nothing Then

                mnuConstants.DropDownItems.Add(Konstanten(n).Symbol & ": " & Konstanten(n).Name & " (" & Konstanten(n).Value.ToString & " " & Konstanten(n).Einheit & ")")

            End If
        Next

        ' A string of one-character prefix letters; every constant whose symbol starts with one of
        ' them is added to the comma-separated testeinheit2 list below.
        testeinheiten = "yzafpnµmdckMGTPEZY"
        testeinheit2 = ",,,m/s²,ft,mi,pc,yd,ha,dr,kt,sm,ct,mmHg,Torr,mWS,atm,psi,at,Pa,cal,mi/h,mi/s,m/s,mps,kn,min,Ma,Ga,KiB,MiB,GiB,TiB,PiB,PS,kp,pi,Pi,Zoll,m²,m³,ph,cd,nit,nat,nib,Gal,Pfund,pf,Zentner,heute,"

        testeinheit2 = testeinheit2 & "m/s²,ft/s²,mph,gon,Grad,"

        For k = 0 To Konstanten_Anzahl
            If testeinheiten.IndexOf(Konstanten(k).Symbol.Substring(0, 1)) <> -1 Then
                testeinheit2 = testeinheit2 & Konstanten(k).Symbol & ","
            End If
        Next

        mnuSprache.DropDownItems.Add("Auto")
        mnuSprache.DropDownItems.Add("Deutsch")
        mnuSprache.DropDownItems.Add("English")
        ' Key 9999 supplies the caption of the language menu; mnuSprache_DropDownItemClicked reads
        ' it again after a switch so the caption follows the new language.
        mnuSprache.Text = Text_Sprache(9999)

        ListAnglo.Visible = True
        Chart1.Visible = False


        txtFormel.Focus()

    End Sub

    ''' <summary>
    ''' Both result lists start 90 pixels down. In split mode ListMetrisch takes the left half and
    ''' ListAnglo the right. In single mode ListMetrisch fills the width and keeps its current Top.
    ''' The chart always gets the right half, where it covers ListAnglo during curve analysis.
    ''' </summary>
    Private Sub Form1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged


        Dim Anglo_Top As Integer = 90
        Dim Anglo_Left As Integer
        Dim Anglo_Height As Integer

        Anglo_Height = Me.ClientRectangle.Height
        Anglo_Left = CInt(Me.ClientRectangle.Width / 2)

        If NurListeMetrisch = True Then
            ListAnglo.Visible = False
            ListMetrisch.Width = Me.ClientRectangle.Width
            ListMetrisch.Height = Anglo_Height - ListMetrisch.Top

            ListMetrisch.Columns(0).Width = ListMetrisch.Width - 10
        Else

            Anglo_Left = CInt(Me.ClientRectangle.Width / 2)

            ListMetrisch.Top = Anglo_Top
            ListMetrisch.Left = 0

            ListMetrisch.Width = Anglo_Left
            ListMetrisch.Height = Anglo_Height - ListMetrisch.Top
            ListMetrisch.Columns(0).Width = ListMetrisch.Width - 10

            ListAnglo.Left = Anglo_Left
            ListAnglo.Top = Anglo_Top
            ListAnglo.Width = Anglo_Left
            ListAnglo.Height = Anglo_Height - ListAnglo.Top
            ListAnglo.Columns(0).Width = ListAnglo.Width - 10

        End If

        Chart1.Left = Anglo_Left
        Chart1.Width = Anglo_Left
        Chart1.Top = Anglo_Top
        Chart1.Height = Anglo_Height - Chart1.Top

        txtFormel.Width = Me.ClientRectangle.Width - txtFormel.Left - 5

    End Sub

    ''' <summary>
    ''' Sets the language, or detects it again for "Auto", then clears both lists and shows the
    ''' stored last result again.
    ''' </summary>
    Private Sub cmdSprache_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSprache.SelectedIndexChanged
        If cmdSprache.SelectedItem.ToString.Contains("Deutsch") Then
            SystemSprache = Sprache.Deutsch
        End If
        If cmdSprache.SelectedItem.ToString.Contains("Eng") Then
            SystemSprache = Sprache.English
        End If

        If cmdSprache.SelectedItem.ToString.Contains("Auto") Then
            DetectSprache()
        End If

        ListAnglo.Items.Clear()
        ListAnglo.Groups.Clear()
        ListMetrisch.Items.Clear()
        ListMetrisch.Groups.Clear()

        ' Uses the stored result and the current Einheitensystem, so the same conversions reappear
        ' with texts in the new language and without parsing again.
        Ausgabe(Ausgabe_Ergebnis)

    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        frmInfo.Show()
    End Sub


    Private Sub txtGeo_a_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGeo_a.TextChanged


    End Sub

    Private Sub txtFormel_RegionChanged(sender As Object, e As System.EventArgs) Handles txtFormel.RegionChanged

    End Sub

    Private Sub txtGeo_b_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGeo_b.TextChanged

    End Sub

    Private Sub txtGeo_a_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtGeo_a.KeyDown

    End Sub

    Private Sub txtGeo_c_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGeo_c.TextChanged

    End Sub

    ''' <summary>
    ''' Radius entry: the parsed number becomes the radius and every other circle field is
    ''' recomputed from it.
    ''' </summary>
    Private Sub txtGeo_a_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtGeo_a.KeyUp
        Dim Eingabe As VektorBerechnung.Zahlenwert

        Geo_gesperrt = "a"
        Geo_Form = "Kreis"

        Eingabe = ConvertNumber(txtGeo_a.Text)

        Geo_Einheit = Eingabe.einheit

        ' The checks run in this order on purpose: "cm", "mm" and "km" all contain "m", so the
        ' first line sets "m" and a later, more specific match replaces it.
        If cmbGeoEinheiten.Text.Contains("m") Then Geo_Einheit = "m"
        If cmbGeoEinheiten.Text.Contains("cm") Then Geo_Einheit = "cm"
        If cmbGeoEinheiten.Text.Contains("mm") Then Geo_Einheit = "mm"
        If cmbGeoEinheiten.Text.Contains("km") Then Geo_Einheit = "km"

        With Geo_Kreis
            .Radius = Eingabe.wert
            .BerechneVonRadius()
            GeoAusgabe_Kreis()
        End With

    End Sub

    Private Sub txtGeo_d_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGeo_d.TextChanged

    End Sub


    Private Sub GeoAusgabe()
        Select Case Geo_Form
            Case "Kreis"

                GeoAusgabe_Kreis()
        End Select
    End Sub

    ''' <summary>
    ''' Writes every circle value into its field except the one the user is editing, then repaints
    ''' the drawing. Only the fallback branch also fills the angle and arc-length fields.
    ''' </summary>
    Private Sub GeoAusgabe_Kreis()

        Select Case Geo_Einheit

            Case "m"


                With Geo_Kreis
                    If Geo_gesperrt <> "a" Then txtGeo_a.Text = .Radius.ToString & " " & Geo_Einheit
                    If Geo_gesperrt <> "b" Then txtGeo_b.Text = .Durchmesser.ToString & " " & Geo_Einheit
                    If Geo_gesperrt <> "c" Then txtGeo_c.Text = .Fläche.ToString & " " & Geo_Einheit & "²"
                    If Geo_gesperrt <> "d" Then txtGeo_d.Text = .Umfang.ToString & " " & Geo_Einheit

                End With

            Case "mm"
                With Geo_Kreis
                    If Geo_gesperrt <> "a" Then txtGeo_a.Text = (.Radius * 1000).ToString & " " & Geo_Einheit
                    If Geo_gesperrt <> "b" Then txtGeo_b.Text = (.Durchmesser * 1000).ToString & " " & Geo_Einheit
                    ' Area scales with the square of the length unit, so metres to millimetres
                    ' multiply the area by 10^6 and lengths by 1000.
                    If Geo_gesperrt <> "c" Then txtGeo_c.Text = (.Fläche * 10 ^ 6).ToString & " " & Geo_Einheit & "²"
                    If Geo_gesperrt <> "d" Then txtGeo_d.Text = (.Umfang * 1000).ToString & " " & Geo_Einheit

                End With

            Case Else
                With Geo_Kreis
                    If Geo_gesperrt <> "a" Then txtGeo_a.Text = .Radius.ToString
                    If Geo_gesperrt <> "b" Then txtGeo_b.Text = .Durchmesser.ToString
                    If Geo_gesperrt <> "c" Then txtGeo_c.Text = .Fläche.ToString
                    If Geo_gesperrt <> "d" Then txtGeo_d.Text = .Umfang.ToString

                    If Geo_gesperrt <> "e" Then txtGeo_e.Text = .alpha.ToString
                    If Geo_gesperrt <> "f" Then txtGeo_f.Text = .L_Kreisbogen.ToString

                End With

        End Select

        ' Refresh raises picGeo.Paint, which redraws the circle through GeoZeichnen with the new
        ' angle.
        picGeo.Refresh()

    End Sub

    ''' <summary>
    ''' Draws the circle centred in picGeo with a diameter of 3/4 of half the box height. It adds a
    ''' radius line to the right, two pie outlines (full size and half size) sweeping alpha degrees
    ''' clockwise from the positive x axis, and the label "r".
    ''' </summary>
    Private Sub GeoZeichnen(e As System.Windows.Forms.PaintEventArgs)

        Dim Zeichnung As Graphics = e.Graphics

        Dim Zehner As New Font("Segoe UI", 10)

        Dim x1 As Single
        Dim y1 As Single
        Dim groesser As Single

        ' erster Punkt des Kreises
        x1 = CSng(picGeo.Width / 2)
        y1 = CSng(picGeo.Height / 2)

        Select Case Geo_Form

            Case "Kreis"


                ' groesser is the diameter; moving the corner back by half of it puts the circle's
                ' centre at the middle of the box.
                groesser = CSng(y1 * 0.75)
                x1 = x1 - groesser / 2
                y1 = y1 - groesser / 2

                Zeichnung.DrawEllipse(Pens.Black, x1, y1, groesser, groesser)

                Zeichnung.DrawLine(Pens.Black, x1 + groesser / 2, y1 + groesser / 2, x1 + groesser, y1 + groesser / 2)

                ' alpha is rounded to whole degrees for drawing; the outer and inner pies share
                ' the same start and sweep angles.
                Zeichnung.DrawPie(Pens.LimeGreen, x1, y1, groesser, groesser, 0, CInt(Geo_Kreis.alpha))
                Zeichnung.DrawPie(Pens.LimeGreen, x1 + groesser / 4, y1 + groesser / 4, groesser / 2, groesser / 2, 0, CInt(Geo_Kreis.alpha))

                Zeichnung.DrawString("r", Zehner, Brushes.Black, CSng(x1 + groesser * 0.75), CSng(y1 + groesser / 2 - 20.0))

        End Select

        ' The font is created on every paint and disposed here; the pens and brushes are shared
        ' system objects and are not disposed.
        Zehner.Dispose()

    End Sub

    Private Sub txtGeo_f_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtGeo_f.TextChanged

    End Sub

    ''' <summary>
    ''' Diameter entry; it sets the "b" lock and recomputes the circle from the diameter.
    ''' </summary>
    Private Sub txtGeo_b_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtGeo_b.KeyUp
        Dim Eingabe As VektorBerechnung.Zahlenwert

        Geo_gesperrt = "b"
        Geo_Form = "Kreis"

        Eingabe = ConvertNumber(txtGeo_b.Text)

        Geo_Einheit = Eingabe.einheit

        If cmbGeoEinheiten.Text.Contains("m") Then Geo_Einheit = "m"
        If cmbGeoEinheiten.Text.Contains("cm") Then Geo_Einheit = "cm"
        If cmbGeoEinheiten.Text.Contains("mm") Then Geo_Einheit = "mm"
        If cmbGeoEinheiten.Text.Contains("km") Then Geo_Einheit = "km"

        With Geo_Kreis
            .Durchmesser = Eingabe.wert
            .BerechneVonDurchmesser()
            GeoAusgabe_Kreis()
        End With


    End Sub

    ''' <summary>
    ''' Area entry; it sets the "c" lock and recomputes the circle from the area.
    ''' </summary>
    Private Sub txtGeo_c_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtGeo_c.KeyUp
        Dim Eingabe As VektorBerechnung.Zahlenwert

        Geo_gesperrt = "c"
        Geo_Form = "Kreis"

        Eingabe = ConvertNumber(txtGeo_c.Text)

        Geo_Einheit = Eingabe.einheit

        If cmbGeoEinheiten.Text.Contains("m") Then Geo_Einheit = "m"
        If cmbGeoEinheiten.Text.Contains("cm") Then Geo_Einheit = "cm"
        If cmbGeoEinheiten.Text.Contains("mm") Then Geo_Einheit = "mm"
        If cmbGeoEinheiten.Text.Contains("km") Then Geo_Einheit = "km"

        With Geo_Kreis
            .Fläche = Eingabe.wert
            .BerechneVonFläche()
            GeoAusgabe_Kreis()
        End With

    End Sub

    ''' <summary>
    ''' "Standard" shows the formula input and result list, and "Geometrie" shows the circle panel
    ''' and drawing. Both modes hide ListAnglo and the chart until the next result decides the
    ''' layout again.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged

        Select Case ComboBox1.Text

            Case "Standard"
                picGeo.Visible = False
                BoxGeometrie.Visible = False
                ListMetrisch.Visible = True
                txtFormel.Visible = True
                ListAnglo.Visible = False
                Chart1.Visible = False
            Case "Geometrie"
                picGeo.Visible = True
                BoxGeometrie.Visible = True
                ListMetrisch.Visible = False
                txtFormel.Visible = False
                ListAnglo.Visible = False
                Chart1.Visible = False
        End Select


    End Sub

    ''' <summary>
    ''' Circumference entry; it sets the "d" lock and recomputes the circle from the circumference.
    ''' </summary>
    Private Sub txtGeo_d_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtGeo_d.KeyUp
        Dim Eingabe As VektorBerechnung.Zahlenwert

        Geo_gesperrt = "d"
        Geo_Form = "Kreis"

        Eingabe = ConvertNumber(txtGeo_d.Text)

        Geo_Einheit = Eingabe.einheit


        If cmbGeoEinheiten.Text.Contains("m") Then Geo_Einheit = "m"
        If cmbGeoEinheiten.Text.Contains("cm") Then Geo_Einheit = "cm"
        If cmbGeoEinheiten.Text.Contains("mm") Then Geo_Einheit = "mm"
        If cmbGeoEinheiten.Text.Contains("km") Then Geo_Einheit = "km"

        With Geo_Kreis
            .Umfang = Eingabe.wert
            .BerechneVonUmfang()
            GeoAusgabe_Kreis()
        End With


    End Sub

    ''' <summary>
    ''' Angle entry in degrees; with unit "rad" the value is converted, e.g. 1.5708 rad becomes 90°.
    ''' The radius and arc are only recomputed when a radius has been typed. Geo_Einheit keeps its
    ''' previous value because this handler does not set it.
    ''' </summary>
    Private Sub txtGeo_e_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtGeo_e.KeyUp
        ' alpha
        Dim Eingabe As VektorBerechnung.Zahlenwert

        Geo_gesperrt = "e"
        Geo_Form = "Kreis"

        Eingabe = ConvertNumber(txtGeo_e.Text)

        With Geo_Kreis

            .alpha = Eingabe.wert

            If Eingabe.einheit = "rad" Then .alpha = .alpha * 180 / Math.PI
            If txtGeo_a.Text <> "" Then
                .BerechneVonRadius()
                .BerechneKreisbogen()


            End If
        End With
        GeoAusgabe_Kreis()


    End Sub

    ''' <summary>
    ''' Arc-length entry: the angle is only recomputed from it when the radius field has text.
    ''' </summary>
    Private Sub txtGeo_f_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles txtGeo_f.KeyUp
        ' ℓ kreisbogen
        Dim Eingabe As VektorBerechnung.Zahlenwert

        Geo_gesperrt = "f"
        Geo_Form = "Kreis"

        Eingabe = ConvertNumber(txtGeo_f.Text)

        Geo_Einheit = Eingabe.einheit

        If cmbGeoEinheiten.Text.Contains("m") Then Geo_Einheit = "m"
        If cmbGeoEinheiten.Text.Contains("cm") Then Geo_Einheit = "cm"
        If cmbGeoEinheiten.Text.Contains("mm") Then Geo_Einheit = "mm"
        If cmbGeoEinheiten.Text.Contains("km") Then Geo_Einheit = "km"
        With Geo_Kreis

            .L_Kreisbogen = Eingabe.wert

            If txtGeo_a.Text <> "" Then
                .BerechneVonRadius()
                .BerechneAlpha()
            End If
        End With
        GeoAusgabe_Kreis()


    End Sub

    Private Sub cmdSettings_Click(sender As System.Object, e As System.EventArgs) Handles cmdSettings.Click

    End Sub

    Private Sub picGeo_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles picGeo.Paint
        GeoZeichnen(e)
    End Sub

    Private Sub mnuContext_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles mnuContext.Opening

    End Sub

    ''' <summary>
    ''' The geometry panel sits at the left edge with a 5-pixel margin, and the drawing fills the
    ''' remaining width and height below the top 40 pixels.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As System.EventArgs) Handles MyBase.Resize

        With BoxGeometrie
            .Left = 5
            .Top = 40
            .Height = ClientSize.Height - .Top - 5
        End With

        With picGeo
            .Left = BoxGeometrie.Left + BoxGeometrie.Width + 5
            .Top = 40
            .Height = ClientSize.Height - .Top - 5
            .Width = ClientSize.Width - .Left - 5
        End With

    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

    End Sub

    Private Sub cmdSettings_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles cmdSettings.MouseClick
        ' Opens the settings menu at the mouse position, converted to coordinates relative to the
        ' button.
        mnuContext.Show(cmdSettings, cmdSettings.PointToClient(Control.MousePosition))
    End Sub

    Private Sub mnuFunctions_Click(sender As System.Object, e As System.EventArgs) Handles mnuFunctions.Click

    End Sub

    ''' <summary>
    ''' Same as the language combo box, and also updates the menu caption from key 9999 before the
    ''' last result is shown again.
    ''' </summary>
    Private Sub mnuSprache_DropDownItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuSprache.DropDownItemClicked
        Dim s As String = e.ClickedItem.Text

        If s.Contains("Deutsch") Then SystemSprache = Sprache.Deutsch
        If s.Contains("Eng") Then SystemSprache = Sprache.English


        If s.Contains("Auto") Then DetectSprache()

        ListAnglo.Items.Clear()
        ListAnglo.Groups.Clear()
        ListMetrisch.Items.Clear()
        ListMetrisch.Groups.Clear()

        mnuSprache.Text = Text_Sprache(9999)

        Ausgabe(Ausgabe_Ergebnis)

    End Sub

    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        txtFormel.Text = Nothing
    End Sub

    Private Sub mnuFunktion_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles mnuFunktion.Opening

    End Sub

    Private Sub mnuConstants_Click(sender As System.Object, e As System.EventArgs) Handles mnuConstants.Click

    End Sub

    Private Sub Button1_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Button1.MouseClick
        mnuFunktion.Show(Button1, Button1.PointToClient(Control.MousePosition))

    End Sub

    Private Sub mnuSprache_Click(sender As System.Object, e As System.EventArgs) Handles mnuSprache.Click

    End Sub


    ''' <summary>
    ''' Inserts the function name up to any "(" plus an opening parenthesis, e.g. "sin(x)" appends "
    ''' sin(", and puts the caret at the end so typing goes on inside the call.
    ''' </summary>
    Private Sub mnuFunctions_DropDownItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuFunctions.DropDownItemClicked
        Dim s As String = e.ClickedItem.Text
        Dim p As Integer

        p = s.IndexOf("(")
        If p = -1 Then
            txtFormel.Text = txtFormel.Text & " " & s & "("
        Else : txtFormel.Text = txtFormel.Text & " " & s.Substring(0, p) & "("
        End If

        txtFormel.Focus()
        txtFormel.SelectionStart = txtFormel.TextLength

    End Sub

    ''' <summary>
    ''' Inserts only the text before the colon of the menu entry, i.e. the symbol of the constant.
    ''' Appending the text raises TextChanged, which evaluates the formula again.
    ''' </summary>
    Private Sub mnuConstants_DropDownItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuConstants.DropDownItemClicked
        Dim s As String = e.ClickedItem.Text
        Dim p As Integer

        p = s.IndexOf(":")
        If p = -1 Then
            txtFormel.Text = txtFormel.Text & " " & s
        Else : txtFormel.Text = txtFormel.Text & " " & s.Substring(0, p)
        End If

        txtFormel.Focus()
        txtFormel.SelectionStart = txtFormel.TextLength

    End Sub

    Private Sub ListMetrisch_DrawSubItem(sender As Object, e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles ListMetrisch.DrawSubItem
        DrawItemOnListView(e)
    End Sub

    Private Sub ListAnglo_DrawSubItem(sender As Object, e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles ListAnglo.DrawSubItem
        DrawItemOnListView(e)
    End Sub

    ''' <summary>
    ''' Shared owner-draw routine for both lists. Items containing "##" get a light gray background
    ''' and a gold line starting after the text width, and are drawn without the marker. Other items
    ''' draw their text in their own colour, with a focus rectangle when selected.
    ''' </summary>
    Private Sub DrawItemOnListView(e As System.Windows.Forms.DrawListViewSubItemEventArgs)

        If e.Item.Text.Contains("##") Then
            Dim Linienbereich As Rectangle = e.Bounds
            Dim Textgroesse As SizeF = e.Graphics.MeasureString(e.Item.Text, e.Item.Font)

            ' The width is measured on the text that still contains "##", so the line starts a
            ' little right of the visible header text; it is drawn a quarter of the row height
            ' below the top.
            Linienbereich.X = CInt(Linienbereich.X + Textgroesse.Width)
            Linienbereich.Y = CInt(Linienbereich.Y + Linienbereich.Height / 4)
            Linienbereich.Height = CInt(Linienbereich.Height / 2)
            e.Graphics.FillRectangle(Brushes.LightGray, e.Bounds)
            Using Linie As New Pen(Color.Gold, 2)
                e.Graphics.DrawLine(Linie, Linienbereich.X, Linienbereich.Y, e.Bounds.Width, Linienbereich.Y)
            End Using
            e.Graphics.DrawString(e.Item.Text.Replace("##", ""), e.Item.Font, Brushes.DarkSlateGray, e.Bounds.Left, e.Bounds.Top)

        Else
            If e.Item.Selected Then
                e.DrawFocusRectangle(e.Bounds)
            End If

            Using Schrift As New SolidBrush(e.Item.ForeColor)
                e.Graphics.DrawString(e.Item.Text, e.Item.Font, Schrift, e.Bounds.Left, e.Bounds.Top)
            End Using

        End If

    End Sub

End Class
