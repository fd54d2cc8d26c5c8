''' <summary>
''' Drives the tree output window through its controls and menu items on GEDCOM sample files, and
''' checks the preview, dialog texts, messages and saved bytes. Each test gets a window from Ausgabe
''' on a test folder and acts by setting controls or calling PerformClick. Modal windows opened by a
''' click are handled through Dialoge, whose handlers press buttons or read text. Every test closes
''' its window before opening another file or ending. ZweiWege is the common path into the two-way
''' relationship dialog.
''' </summary>
Public Class AusgTests

    <Fact>
    Public Sub AnsichtenZeichnenNeu()
        Dim f As StammbAusg = Ausgabe(Ordner(), "Vettern.ged")
        Dim komfort As String = f.rtfVorschau.Text
        ' Switching to Einfach and back checks that the preview is redrawn on each change, and
        ' that returning to Komfort gives exactly the first text.
        f.rdEinfach.Checked = True
        Dim einfach As String = f.rtfVorschau.Text
        f.rdKomfort.Checked = True
        Assert.Equal(komfort, f.rtfVorschau.Text)
        Assert.Contains("oo", komfort)
        Assert.Contains("▲A1", komfort)
        Assert.Contains("Otto", komfort) ' the partner's parents, in Sippe 2
        Assert.DoesNotContain("oo", einfach)
        Assert.DoesNotContain("▲", einfach)
        Assert.DoesNotContain("Kurt", einfach) ' a partner only
        Assert.Contains("Jan", einfach)
        f.Close()
        ' Karl's second wife, a child of Sippe 1, stands in the last partnership: the reference of
        ' the chain is drawn beside her too
        f = Ausgabe(Ordner(), "Zweitehe.ged")
        ' Counting by Split gives parts minus one: two occurrences of the reference give three
        ' parts, and 3 - 1 = 2.
        Assert.Equal(2, f.rtfVorschau.Text.Split({"▲a-2"}, StringSplitOptions.None).Length - 1)
        f.Close()
    End Sub

    <Fact>
    Public Sub VerarbeitetePersonen()
        Dim f As StammbAusg = Ausgabe(Ordner())
        Dim zeilen() As String = ListenZeilen(Sub() f.mnuVerarbPers.PerformClick())
        Assert.Equal(9, zeilen.Length)
        Assert.Contains("8 - Jäger, Ursula, 11 OCT 1940", zeilen)
        f.Close()
    End Sub

    <Fact>
    Public Sub VerwandtschaftZwischenZweiPersonen()
        Dim f As StammbAusg = Ausgabe(Ordner(), "Vettern.ged")
        Dim text As String = Nothing
        ' The first action opens the dialog; the handler runs while it is shown, so the combo
        ' boxes and the text box are still there to read.
        Dialoge(Sub() f.mnuVerw2Pers.PerformClick(),
            Sub(d)
                Dim z As StammbAusg2Pers = CType(d, StammbAusg2Pers)
                ' The items must match the combo box text exactly, in the form "Surname, Given
                ' (number)".
                z.cbPers1.SelectedItem = "Roth, Jan (9)"
                z.cbPers2.SelectedItem = "Kurz, Inge (5)"
                z.btnOK.PerformClick()
                text = z.tb1.Text
            End Sub)
        ' Each line is one step of the chain: from Jan up through Max and Peter, then across to
        ' Peter's partner Inge; Trim drops the surrounding line breaks.
        Assert.Equal("#  Roth, Jan, 5 DEC 1978" & vbCrLf & " < Roth, Max, 14 JUL 1950" & vbCrLf &
                     " < Roth, Peter, 7 MAY 1925" & vbCrLf & "oo Kurz, Inge, 2 FEB 1926", text.Trim())
        f.Close()
    End Sub

    <Fact>
    Public Sub ZweiWegeVerwandtschaftVonVettern()
        Dim f As StammbAusg = Ausgabe(Ordner(), "Vettern.ged")
        Assert.True(f.mnuVerw2Weg.Enabled)
        Dim text As String = ZweiWege(f)
        Assert.StartsWith("#  Stein, Lisa, 21 SEP 1952" & vbCrLf & "oo Roth, Max, 14 JUL 1950", text)
        Assert.Contains(" < Roth, Georg, 12 JAN 1900" & vbCrLf & " > Roth, Marta, 19 AUG 1927" & vbCrLf & " > Stein, Lisa", text)
        f.Close()
        ' Lena, placed twice in the grid, in the first row of the list: the second way is shown
        f = Ausgabe(Ordner(), "Stieftochter.ged")
        Assert.Equal("#  Vogt, Lena, 1 JAN 1897" & vbCrLf & " < Berg, Anna, 1 JAN 1875" & vbCrLf &
                     "oo Adler, Anton, 1 JAN 1870" & vbCrLf & "oo Vogt, Lena, 1 JAN 1897", ZweiWege(f).Trim())
        f.Close()
    End Sub

    ' Sonderfunktionen "2-Wege-Verwandtschaften": the text the dialog shows after OK
    Private Function ZweiWege(ByVal f As StammbAusg) As String
        Dim text As String = Nothing
        Dialoge(Sub() f.mnuVerw2Weg.PerformClick(),
            Sub(d)
                Dim z As StammbAusg2Pers = CType(d, StammbAusg2Pers)
                z.btnOK.PerformClick()
                text = z.tb1.Text
            End Sub)
        Return text
    End Function

    <Fact>
    Public Sub BegrenzungEndetBeimPartner()
        ' Processing is left to btnStart, so the limit set next applies to the run that the test
        ' then starts.
        Dim f As StammbAusg = Ausgabe(Ordner(), "Vettern.ged", verarbeiten:=False)
        Begrenzen(f, "Roth, Peter oo Kurz, Inge")
        Assert.True(f.mnuBegrenz.Checked)
        Dim meldung As String = Nothing
        Dialoge(Sub() f.btnStart.PerformClick(), Sub(m) meldung = Meldungstext(m))
        ' The limit stops at the partner, so 2 of the 11 persons stay out, among them Otto, the
        ' partner's parent from the first test.
        Assert.Equal("nur 9 von 11 Personen sind bearbeitet worden", meldung)
        Assert.Contains("Inge", f.rtfVorschau.Text)
        Assert.DoesNotContain("Otto", f.rtfVorschau.Text)
        f.Close()
    End Sub

    <Fact>
    Public Sub AsciiTextInCodeseite437()
        Dim ordner As String = TestHilfe.Ordner()
        Dim f As StammbAusg = Ausgabe(ordner)
        Dialoge(Sub() f.mnuAscii.PerformClick())
        ' Answering "No" to the message keeps the file name Baum.rtf, which is read back below.
        Dialoge(Sub() f.mnuTextformat.PerformClick(), Nothing, Sub(m) Knopf(m, "No"))
        f.btnSpeichern.PerformClick()
        Dim bytes() As Byte = File.ReadAllBytes(Path.Combine(ordner, "Baum.rtf"))
        Assert.Contains(CByte(&HC4), bytes) ' ─
        Assert.Contains(CByte(&H84), bytes) ' ä of Jäger
        Assert.DoesNotContain(CByte(&HC3), bytes) ' no UTF-8
        ' The header is plain ASCII, so decoding with Encoding.Default is enough to find it among
        ' the code-page bytes.
        Assert.Contains("Stammbaum erstellt am " & CStr(Today), System.Text.Encoding.Default.GetString(bytes))
        f.Close()
    End Sub

End Class
