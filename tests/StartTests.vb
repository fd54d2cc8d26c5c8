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
        ' a blank line does not end the reading, and a person without a name line and without a
        ' family, or a name without slashes, is read as well
        Dim daten As String = Ordner()
        f = Ausgabe(daten, "Lesen1.ged")
        Assert.Equal({",  (4)", ", Karl Roth (1)", "Roth, Hans (3)", "Roth, Ida (2)"}, f.cbStartpers.Items.Cast(Of String)().ToArray())
        Assert.Contains("Hans", f.rtfVorschau.Text)
        ' a person number with letters is not taken for a number (after the warning on the numbering)
        File.WriteAllText(Path.Combine(daten, "Buchst.ged"), "0 @I1x@ INDI" & vbCrLf & "0 TRLR")
        f.tbGedDatei.Text = Path.Combine(daten, "Buchst.ged")
        Dim meldung As String = Nothing
        Dialoge(Sub() f.btnEinlesen.PerformClick(), Nothing, Sub(m) meldung = Meldungstext(m))
        Assert.Equal("Fehler 0 @I1x@ INDI", meldung)
        f.Close()
    End Sub

    <Fact>
    Public Sub GeburtstagslisteNachMonatUndTag()
        Dim f As StammbAusg = Ausgabe(Ordner(), verarbeiten:=False)
        Dim zeilen() As String = ListenZeilen(Sub() f.mnuGebListe.PerformClick())
        Assert.Equal({"Becker, Thomas", "Becker, Anna", "Becker, Hans", "Becker, Greta", "Jäger, Ursula"},
                     zeilen.Select(Function(z) z.Substring(16)).ToArray())
        Assert.StartsWith("9 JAN 1965", zeilen(0))
        f.Close()
    End Sub

    <Fact>
    Public Sub DatumslistenNachDatum()
        Dim f As StammbAusg = Ausgabe(Ordner(), verarbeiten:=False)
        Dim geb() As String = ListenZeilen(Sub() f.mnuGebDatum.PerformClick())
        Dim tod() As String = ListenZeilen(Sub() f.mnuTodDatum.PerformClick())
        Assert.Equal({"Johann", "Maria", "Karl", "Anna", "Elisabeth", "Hans", "Ursula", "Greta", "Thomas"},
                     geb.Select(Function(z) z.Split(" "c).Last()).ToArray())
        Assert.Equal({"Johann", "Maria", "Karl", "Elisabeth"},
                     tod.Select(Function(z) z.Split(" "c).Last()).ToArray())
        Assert.Contains(tod, Function(z) z.Contains("3 JAN 1950"))
        f.Close()
        ' a range sorts by its first year, and a long date keeps a space before the name
        f = Ausgabe(Ordner(), "Doppelt.ged", verarbeiten:=False)
        Assert.Equal("BET 1880 AND 1885 Roth, Ida", ListenZeilen(Sub() f.mnuGebDatum.PerformClick())(1))
        f.Close()
    End Sub

    <Fact>
    Public Sub VergleichLiestBeideDateien()
        Dim f As StammbVergl = Vergleich(Ordner())
        Assert.Equal(9, f.liste1.Items.Count)
        Assert.Equal(10, f.liste2.Items.Count)
        Assert.True(f.btnPersZuord.Enabled)
        Assert.StartsWith("9 JAN 1965      Becker, Thomas", ListenZeilen(Sub() f.mnuGebListe.PerformClick())(0))
        f.Close()
        ' a blank line, a name without slashes, a blank note line and the place of a confirmation
        Dim titel As List(Of String) = Nothing
        f = Vergleich(Ordner(), "Lesen1.ged", "Lesen2.ged", titel)
        Assert.Equal({"undef. Ortsangaben in 1. Datei"}, titel)
        Assert.Equal(4, f.liste1.Items.Count)
        Assert.Contains(", Karl Roth / 4 APR 1870", f.liste1.Items.Cast(Of String)())
        f.btnPersZuord.PerformClick()
        f.btnSpeichern.PerformClick()
        Dim text As String = File.ReadAllText(f.tbDiffDatei.Text, System.Text.Encoding.Default)
        Assert.Matches("Pers-Notiz: Zeile eins +Zeile eins", text)
        f.Close()
    End Sub

End Class
