Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Startet Form1 einmal so, wie My.Application es tut (Standardinstanz, Form1_Load läuft beim
''' Anzeigen), und gibt die Zeilen der Ergebnislisten zurück.
''' </summary>
Module Programm

    Public ReadOnly Property Fenster As GARBEMEX.Form1
        Get
            Dim f As GARBEMEX.Form1 = GARBEMEX.My.MyProject.Forms.Form1
            If Not f.Visible Then f.Show()
            Return f
        End Get
    End Property

    ''' <summary>Tippt den Text in das Formelfeld und liefert die linke Liste.</summary>
    Public Function Eingabe(Text As String) As List(Of String)
        Fenster.txtFormel.Text = Text
        Return Zeilen(Fenster.ListMetrisch)
    End Function

    Public Function Zeilen(Liste As ListView) As List(Of String)
        Return Liste.Items.Cast(Of ListViewItem).Select(Function(z) z.Text).ToList
    End Function

    ''' <summary>Löst KeyUp aus, wie ein losgelassener Tastendruck.</summary>
    Public Sub TasteLoslassen(Feld As Control, Taste As Keys)
        GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Feld, {New KeyEventArgs(Taste)})
    End Sub

End Module
