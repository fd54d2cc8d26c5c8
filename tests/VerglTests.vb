''' <summary>
''' End-to-end tests of the comparison window StammbVergl. Each test copies the sample GEDCOM files
''' into a fresh folder with Ordner and opens the window with both files already read in through
''' Vergleich. It then presses buttons and menu items and checks the lists, the counters, and the
''' difference text and GEDCOM files that are written. Modal dialogs opened by a click are filled in
''' by Dialoge callbacks, handed out in the order the windows appear. Steps depend on each other:
''' person pairing comes before family pairing, and saving comes before reading the output files.
''' </summary>
Public Class VerglTests

    ' Personen zuordnen (exact pairs), the pairs dialog of StammbVglAbw on the second click
    Private Sub MitToleranzenZuordnen(ByVal f As StammbVergl)
        ' The first window that opens during the click goes to the callback, and Dialoge closes it
        ' afterwards if the OK click left it open.
        Dialoge(Sub() f.btnPersZuord.PerformClick(),
            Sub(d)
                Dim abw As StammbVglAbw = CType(d, StammbVglAbw)
                abw.chkDiffdatum.Checked = True
                ' With these two text boxes and chkDiffdatum set, the pair count rises from 7 to 9
                ' in PersonenZuordnenExaktDannMitToleranzen.
                abw.tbGleich11.Text = "dt"
                abw.tbGleich12.Text = "tt"
                abw.btnOK.PerformClick()
            End Sub)
    End Sub

    Private Sub Doppelklick(ByVal liste As ListBox)
        ' ListBox offers no public way to raise DoubleClick, so the protected OnDoubleClick is
        ' invoked by reflection. The window's DoubleClick handlers run just as for a real double
        ' click on the current selection.
        GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(liste, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub PersonenZuordnenExaktDannMitToleranzen()
        Dim f As StammbVergl = Vergleich(Ordner())
        f.btnPersZuord.PerformClick()
        ' Exact pairing of Beispiel1 and Beispiel2 yields 7 pairs and leaves the two persons below
        ' unpaired in list 1.
        Assert.Equal("7", f.tbAnzZP.Text)
        Assert.Equal({"Becker, Anna / 2 FEB 1911", "Schmidt, Maria / 5 JUL 1884"}, f.liste1.Items.Cast(Of String)().ToArray())
        MitToleranzenZuordnen(f)
        Assert.Equal("9", f.tbAnzZP.Text)
        Assert.Empty(f.liste1.Items)
        Assert.Equal({"Becker, Sabine / 28 FEB 1968"}, f.liste2.Items.Cast(Of String)().ToArray())
        f.Close()
    End Sub

    <Fact>
    Public Sub FamilienUndHandZuordnen()
        Dim f As StammbVergl = Vergleich(Ordner())
        f.btnPersZuord.PerformClick()
        f.btnFamZuord.PerformClick()
        Assert.Equal("2", f.tbAnzZF.Text) ' Maria is not paired, so her family is not
        ' Two manual pairs follow, one by the button and one by double-clicking list 2. Together
        ' they raise the pair count from 7 to 9, and the repeated family pairing then finds 3
        ' families instead of 2.
        f.liste1.SelectedItem = "Schmidt, Maria / 5 JUL 1884"
        f.liste2.SelectedItem = "Schmitt, Maria / 5 JUL 1884"
        f.btnZuord.PerformClick()
        f.liste1.SelectedItem = "Becker, Anna / 2 FEB 1911"
        f.liste2.SelectedItem = "Becker, Anna / 2 FEB 1912"
        Doppelklick(f.liste2)
        Assert.Equal("9", f.tbAnzZP.Text)
        Assert.Equal({"Becker, Sabine / 28 FEB 1968"}, f.liste2.Items.Cast(Of String)().ToArray())
        f.btnFamZuord.PerformClick()
        Assert.Equal("3", f.tbAnzZF.Text)
        ' a pair that differs only in the spelling of the name is named in part 3
        f.btnSpeichern.PerformClick()
        ' The difference file is read with the platform's default encoding, matching how these
        ' tests read every output file.
        Dim text As String = File.ReadAllText(f.tbDiffDatei.Text, System.Text.Encoding.Default)
        Dim teil3 As String = Teil(text, "3. Teil", "4. Teil")
        Assert.Contains("Schmidt Maria", teil3)
        Assert.Contains("Schmitt Maria", teil3)
        ' only F3, with the added child Sabine, differs: in part 6 and in the GEDCOM of file 1
        Dim teil6 As String = Teil(text, "6. Teil", "Ende des Vergleiches")
        Assert.Contains("Sabine", teil6)
        Assert.DoesNotContain("Johann", teil6)
        ' The scope dialog opens first; choosing radErsteFam produces a GEDCOM with exactly one
        ' family record.
        Dialoge(Sub() f.btnSpeiGed.PerformClick(),
            Sub(d)
                CType(d, StammbVglUmf).radErsteFam.Checked = True
                CType(d, StammbVglUmf).btnOK.PerformClick()
            End Sub)
        Dim ged As String = File.ReadAllText(f.tbDiffGed.Text, System.Text.Encoding.Default)
        Assert.Single(System.Text.RegularExpressions.Regex.Matches(ged, "@ FAM"))
        Assert.Contains("1 NAME Hans /Becker/", ged)
        Assert.DoesNotContain("Johann", ged)
        f.Close()
    End Sub

    <Fact>
    Public Sub UnterschiedeAlsText()
        Dim f As StammbVergl = Vergleich(Ordner())
        f.btnPersZuord.PerformClick()
        f.liste1.SelectedItem = "Becker, Anna / 2 FEB 1911"
        f.liste2.SelectedItem = "Becker, Anna / 2 FEB 1912"
        f.btnZuord.PerformClick()
        f.btnFamZuord.PerformClick()
        f.btnSpeichern.PerformClick()
        Dim text As String = File.ReadAllText(f.tbDiffDatei.Text, System.Text.Encoding.Default)
        ' The file is split into parts by their headings, and each Teil call cuts the text between
        ' two consecutive headings.
        Dim teil1 As String = Teil(text, "1. Teil", "2. Teil")
        Dim teil2 As String = Teil(text, "2. Teil", "3. Teil")
        Dim teil3 As String = Teil(text, "3. Teil", "4. Teil")
        ' The fixed column spacing in the expected strings is part of the check, so changing the
        ' layout of the difference file breaks these asserts.
        Assert.Contains("Schmidt Maria     5 JUL 1884", teil1)
        Assert.DoesNotContain("Anna", teil1)
        Assert.Contains("Schmitt Maria     5 JUL 1884", teil2)
        Assert.Contains("Becker  Sabine    28 FEB 1968", teil2)
        Assert.Contains("Becker  Anna      2 FEB 1911", teil3)
        ' the birth date stands once, in the header of the pair, not again as "Geb-Datum"
        Assert.Single(teil3.Split({vbCrLf}, StringSplitOptions.None), Function(z) z.Contains("2 FEB 1912"))
        f.Close()
    End Sub

    ''' <summary>
    ''' Returns the text from the first occurrence of von up to the first occurrence of bis. For
    ''' example, with von at 40 and bis at 300, it returns 260 characters starting at von. A missing
    ''' marker, or bis before von, makes Substring throw, which fails the test.
    ''' </summary>
    Private Function Teil(ByVal text As String, ByVal von As String, ByVal bis As String) As String
        Dim a As Integer = text.IndexOf(von)
        Return text.Substring(a, text.IndexOf(bis) - a)
    End Function

    <Fact>
    Public Sub UnterschiedeAlsGedcom()
        Dim f As StammbVergl = Vergleich(Ordner())
        f.btnPersZuord.PerformClick()
        Dialoge(Sub() f.btnSpeiGed.PerformClick(),
            Sub(d)
                Dim umf As StammbVglUmf = CType(d, StammbVglUmf)
                ' radZweit together with radZweitZus writes persons of the second file, so Sabine
                ' and Schmitt appear and Thomas does not.
                umf.radZweit.Checked = True
                umf.radZweitZus.Checked = True
                umf.btnOK.PerformClick()
            End Sub)
        Dim ged As String = File.ReadAllText(f.tbDiffGed.Text, System.Text.Encoding.Default)
        Assert.Contains("1 NAME Sabine /Becker/", ged)
        Assert.Contains("1 NAME Maria /Schmitt/", ged)
        Assert.DoesNotContain("Thomas", ged)
        ' The written GEDCOM ends with the trailer record and a final line break.
        Assert.EndsWith("0 TRLR" & vbCrLf, ged)
        f.Close()
        ' a blank line in the file does not end the copy
        f = Vergleich(Ordner(), "Lesen1.ged", "Lesen2.ged")
        f.btnPersZuord.PerformClick()
        Dialoge(Sub() f.btnSpeiGed.PerformClick(),
            Sub(d)
                Dim umf As StammbVglUmf = CType(d, StammbVglUmf)
                umf.radErste.Checked = True
                umf.radErstePer.Checked = True
                umf.btnOK.PerformClick()
            End Sub)
        Assert.Contains("0 @N1@ NOTE", File.ReadAllText(f.tbDiffGed.Text, System.Text.Encoding.Default))
        f.Close()
    End Sub

    <Fact>
    Public Sub KindschaftsangabenDesRichtigenKindes()
        Dim f As StammbVergl = Vergleich(Ordner(), "Rel1.ged", "Rel2.ged")
        ' Right after reading, before any pairing, list 1 holds five entries.
        Assert.Equal(5, f.liste1.Items.Count)
        f.btnPersZuord.PerformClick()
        f.btnFamZuord.PerformClick()
        f.btnSpeichern.PerformClick()
        Dim zeilen() As String = File.ReadAllLines(f.tbDiffDatei.Text, System.Text.Encoding.Default)
        ' FindIndex returns -1 when no line matches, and zeilen(-1) would then throw. The FREL
        ' line is expected directly after the matching child line.
        Dim k As Integer = Array.FindIndex(zeilen, Function(z) z.StartsWith("  Kind u-schied:"))
        Assert.Contains("Emma", zeilen(k))
        Assert.Matches("^ +FREL: Natural +Adopted", zeilen(k + 1))
        Assert.Single(zeilen, Function(z) z.StartsWith("  Kind u-schied:"))
        f.Close()
    End Sub

    <Fact>
    Public Sub EhedatumPruefen()
        Dim f As StammbVergl = Vergleich(Ordner())
        ' Both arrays are filled inside the callback, which runs while the menu click is being
        ' handled, so they are set before the asserts.
        Dim keine, hochzeit As String()
        Dialoge(Sub() f.mnuEhedatum.PerformClick(),
            Sub(d)
                Dim e As EheHochz = CType(d, EheHochz)
                e.radKeine.PerformClick()
                keine = e.ListBox1.Items.Cast(Of String)().ToArray()
                e.radHochz.PerformClick()
                hochzeit = e.ListBox1.Items.Cast(Of String)().ToArray()
            End Sub)
        Assert.Equal(2, keine.Length)
        ' The wedding filter leaves exactly one entry, while the no-filter option showed two.
        Assert.Equal({"1 = 4 + 9 / Becker, Johann oo Schmidt, Maria"}, hochzeit)
        f.Close()
    End Sub

    <Fact>
    Public Sub GleichnamigePersonen()
        Dim f As StammbVergl = Vergleich(Ordner(), "Doppelt.ged", "Rel1.ged")
        Assert.Contains("Roth, Hans (a) / 1 JAN 1900", f.liste1.Items.Cast(Of String)())
        Dim text As String = Nothing
        ' The window is a message box, so its text is read through Meldungstext rather than from a
        ' control.
        Dialoge(Sub() f.mnuGleichnam.PerformClick(), Sub(m) text = Meldungstext(m))
        Assert.Contains("Roth, Hans", Teil(text, "a) aus erster Datei", "b) aus zweiter Datei"))
        Assert.EndsWith("b) aus zweiter Datei: (keine)", text)
        f.Close()
    End Sub

    <Fact>
    Public Sub AnzahlUndBeruecksichtigteElemente()
        Dim f As StammbVergl = Vergleich(Ordner())
        Dim anzahl, elemente As String()
        ' Each entry joins the element path and its count as "path=count" from sub-items 1 and 2.
        Dialoge(Sub() f.mnuAnzElem.PerformClick(),
            Sub(d) anzahl = CType(d, StammbVglAnzElem).ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text & "=" & i.SubItems(2).Text).ToArray())
        Dialoge(Sub() f.mnuDefElem.PerformClick(),
            Sub(d) elemente = CType(d, StammbVglAnzElem).ListView1.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text).ToArray())
        Assert.Contains("INDI-BIRT-DATE=9", anzahl)
        Assert.Contains("FAM-CHIL=5", anzahl)
        Assert.Contains("FAM-MARR-DATE=1", anzahl)
        ' Assert.DoesNotContain on the array would compare whole entries, so the entries are
        ' joined to check for the path as a substring, whatever its count.
        Assert.DoesNotContain("INDI-BURI-DATE", String.Join(" ", anzahl))
        Assert.Contains("@I...@ INDI", elemente)
        Assert.Contains("-- -- _FREL", elemente)
        f.Close()
    End Sub

    <Fact>
    Public Sub TeilstammbaumAlsListeUndGedcom()
        Dim ordner As String = TestHilfe.Ordner()
        ' The file is read in without processing, so the limit can be set before Start runs.
        Dim a As StammbAusg = Ausgabe(ordner, "Vettern.ged", verarbeiten:=False)
        Begrenzen(a, "Roth, Peter oo Kurz, Inge")
        Dialoge(Sub() a.btnStart.PerformClick())
        a.Close()
        Dim f As StammbVergl = Vergleich(ordner, "Vettern.ged", "Vettern.ged")
        ' Answering Yes writes the list to the difference text file, and it is read before the
        ' second call. Answering No writes the GEDCOM.
        Dialoge(Sub() f.mnuTeilbaum.PerformClick(), Sub(m) Knopf(m, "Yes"))
        Dim liste As String = File.ReadAllText(f.tbDiffDatei.Text, System.Text.Encoding.Default)
        Dialoge(Sub() f.mnuTeilbaum.PerformClick(), Sub(m) Knopf(m, "No"))
        Dim ged As String = File.ReadAllText(f.tbDiffGed.Text, System.Text.Encoding.Default)
        Assert.Contains("Anzahl Personen: 9", liste)
        Assert.Contains("Anzahl Familien: 4", liste)
        Assert.Matches("Roth +Jan +5 DEC 1978", liste)
        Assert.DoesNotContain("Otto", liste)
        Assert.Contains("0 @I9@ INDI" & vbCrLf & "1 NAME Jan /Roth/", ged)
        Assert.DoesNotContain("Otto", ged)
        Assert.DoesNotContain("@F5@", ged)
        f.Close()
        ' a blank line in the file does not end the copy
        a = Ausgabe(ordner, "Lesen1.ged")
        a.Close()
        f = Vergleich(ordner, "Lesen1.ged", "Lesen1.ged")
        Dialoge(Sub() f.mnuTeilbaum.PerformClick(), Sub(m) Knopf(m, "No"))
        Assert.Contains("1 NAME Ida /Roth/", File.ReadAllText(f.tbDiffGed.Text, System.Text.Encoding.Default))
        f.Close()
    End Sub

End Class
