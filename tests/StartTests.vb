Public Class StartTests

    <Fact>
    Public Sub AusgabeZeigtBeispielfamilie()
        Dim f As New StammbAusg
        f.Show()
        Assert.Contains("Hartmann", f.rtfVorschau.Text)
        Assert.Contains("Gertrud", f.rtfVorschau.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub EinlesenUndVerarbeiten()
        Dim f As StammbAusg = Ausgabe(Ordner(), verarbeiten:=False)
        Assert.Equal(9, f.cbStartpers.Items.Count)
        Assert.Equal("Becker, Johann (1)", f.cbStartpers.SelectedItem)
        f.btnStart.PerformClick()
        For Each name As String In {"Johann", "Maria", "Karl", "Elisabeth", "Hans", "Ursula", "Thomas"}
            Assert.Contains(name, f.rtfVorschau.Text)
        Next
        Assert.True(f.btnSpeichern.Enabled)
        f.Close()
    End Sub

    <Fact>
    Public Sub GeburtstagslisteNachMonatUndTag()
        Dim f As StammbAusg = Ausgabe(Ordner(), verarbeiten:=False)
        Dim zeilen() As String = ListenText(Sub() f.mnuGebListe.PerformClick()).Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal({"Becker, Thomas", "Becker, Anna", "Becker, Hans", "Becker, Greta", "Jäger, Ursula"},
                     zeilen.Select(Function(z) z.Substring(16)).ToArray())
        Assert.StartsWith("9 JAN 1965", zeilen(0))
        f.Close()
    End Sub

    <Fact>
    Public Sub DatumslistenNachDatum()
        Dim f As StammbAusg = Ausgabe(Ordner(), verarbeiten:=False)
        Dim geb As String = ListenText(Sub() f.mnuGebDatum.PerformClick())
        Dim tod As String = ListenText(Sub() f.mnuTodDatum.PerformClick())
        Assert.Equal({"Johann", "Maria", "Karl", "Anna", "Elisabeth", "Hans", "Ursula", "Greta", "Thomas"},
                     geb.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(z) z.Split(" "c).Last()).ToArray())
        Assert.Equal({"Johann", "Maria", "Karl", "Elisabeth"},
                     tod.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(z) z.Split(" "c).Last()).ToArray())
        Assert.Contains("3 JAN 1950", tod)
        f.Close()
    End Sub

    <Fact>
    Public Sub VergleichLiestBeideDateien()
        Dim f As StammbVergl = Vergleich(Ordner())
        Assert.Equal(9, f.liste1.Items.Count)
        Assert.Equal(10, f.liste2.Items.Count)
        Assert.True(f.btnPersZuord.Enabled)
        Dim text As String = ListenText(Sub() f.mnuGebListe.PerformClick())
        Assert.StartsWith("9 JAN 1965      Becker, Thomas", text)
        f.Close()
    End Sub

End Class
