Partial Public Class GebListe

    ' Jede Zeile beginnt mit ihrem Sortierschlüssel, getrennt durch einen Tabulator
    Dim zeilen As New List(Of String)

    Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        Me.Text = "Geburtstagsliste"
    End Sub

    ''' <summary>
    ''' Sorts by month and day only; an entry without day or month gets "9999" and comes last.
    ''' </summary>
    Public Sub Zufuegen(ByVal famname As String, ByVal vorname As String, ByVal gebdatum As String)
        Dim teile() As Integer = StammbVergl.DatumZerlegen(gebdatum)
        Dim schluessel As String = "9999"
        If teile(0) > 0 And teile(1) > 0 Then schluessel = Format(teile(1), "00") & Format(teile(0), "00")
        ZeileZufuegen(schluessel, gebdatum, famname, vorname)
    End Sub

    Protected Sub ZeileZufuegen(ByVal schluessel As String, ByVal datum As String, ByVal famname As String, ByVal vorname As String)
        zeilen.Add(schluessel & vbTab & (Trim(datum) & " ").PadRight(16) & Trim(famname) & ", " & Trim(vorname))
    End Sub

    Public Sub Sortieren()
        Dim zeile As String
        Dim text As New System.Text.StringBuilder
        ' Ordinal, so equal keys order by date text and name
        zeilen.Sort(StringComparer.Ordinal)
        For Each zeile In zeilen
            text.Append(zeile.Substring(zeile.IndexOf(vbTab) + 1) & vbCrLf)
        Next
        TextBox1.Text = text.ToString
    End Sub

End Class
