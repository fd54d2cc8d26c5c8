''' <summary>
''' Opens every help item of both main windows and checks the texts. It also checks the notes that
''' saving adds to Unicode RTF, ASCII RTF and text output, and the mapping file of the compare
''' window. HilfeTexte clicks the items in turn and collects the text of each help window before
''' closing it. The saving test changes format in a fixed order: Unicode first, then ASCII, then
''' Unicode again before switching to text. The mapping test first has a template written, then
''' appends pairs and reads the file again.
''' </summary>
Public Class HilfeTests

    ' Opens each help item of a window and returns the texts of the help windows that came up.
    Private Function HilfeTexte(ByVal punkte() As MenuItem) As List(Of String)
        Dim texte As New List(Of String)
        For Each punkt As MenuItem In punkte
            punkt.PerformClick()
            ' Each help window is closed before the next click, so the last FormHilfe in OpenForms
            ' is the one this click opened.
            Dim hilfe As FormHilfe = Application.OpenForms.OfType(Of FormHilfe)().Last()
            texte.Add(hilfe.rtfHilfe.Text)
            hilfe.Close()
        Next
        Return texte
    End Function

    <Fact>
    Public Sub JederHilfepunktZeigtSeinenText()
        Dim a As New StammbAusg
        a.Show()
        Dim texte As List(Of String) = HilfeTexte({a.mnuHilfeGrund, a.mnuHilfeOberfl, a.mnuHilfeBedien, a.mnuHilfeSeitenw,
            a.mnuHilfeTech, a.mnuHilfeGebListe, a.mnuHilfePListen, a.mnuHilfeVerw, a.mnuHilfeTeilbaum})
        a.Close()
        Dim v As New StammbVergl
        v.Show()
        texte.AddRange(HilfeTexte({v.mnuHilfeVergl, v.mnuHilfeOberfl, v.mnuHilfeBedien, v.mnuHilfeVglGedcom,
            v.mnuHilfeTech, v.mnuHilfeGebListe, v.mnuHilfeTeilbaum}))
        v.Close()
        ' Sixteen items give 13 distinct texts, so three of the texts are shown by items of both
        ' windows.
        Assert.Equal(13, texte.Distinct().Count()) ' the "Beide_" topics are shared
        ' The text is passed as the message, so a short help text shows itself when the check
        ' fails.
        Assert.All(texte, Sub(t) Assert.True(t.Length > 100, t))
        ' Index 1 is mnuHilfeOberfl, the second item of the output window.
        Assert.StartsWith("Oberfläche", texte(1))
    End Sub

    <Fact>
    Public Sub GemeinsamSpeichernMitHinweisen()
        Dim ordner As String = TestHilfe.Ordner()
        Dim f As StammbAusg = Ausgabe(ordner)
        Dim baum As String = Path.Combine(ordner, "Baum.rtf")
        ' Unicode-RTF
        f.btnSpeichern.PerformClick()
        Dim rtf As String = File.ReadAllText(baum)
        Assert.StartsWith("{\rtf1", rtf)
        Assert.Contains("Stammbaum erstellt am " & CStr(Today), rtf)
        Assert.Contains("Verweise wie", rtf)
        Assert.Contains("Thomas", rtf)
        ' ASCII-RTF
        Dialoge(Sub() f.mnuAscii.PerformClick())
        f.btnSpeichern.PerformClick()
        ' ASCII RTF is written in the system code page, so it is read back with Encoding.Default.
        rtf = File.ReadAllText(baum, System.Text.Encoding.Default)
        Assert.StartsWith("{\rtf1{\colortbl;", rtf)
        Assert.Contains("Stammbaum erstellt am " & CStr(Today), rtf)
        Assert.Contains("\b Verweise wie", rtf)
        Assert.Contains("Thomas", rtf)
        ' Text: the menu item offers the extension .txt
        Dialoge(Sub() f.mnuUnicode.PerformClick())
        ' "Yes" answers both message boxes, and the second one renames the output file from .rtf
        ' to .txt.
        Dim titel As List(Of String) = Dialoge(Sub() f.mnuTextformat.PerformClick(), Nothing, Sub(m) Knopf(m, "Yes"))
        Assert.Equal({"Änderung des Ausgabeformates", "Dateierweiterung anpassen"}, titel)
        Assert.Equal(Path.Combine(ordner, "Baum.txt"), f.tbRtfDatei.Text)
        f.btnSpeichern.PerformClick()
        Dim text As String = File.ReadAllText(Path.Combine(ordner, "Baum.txt"))
        Assert.StartsWith("Benutzungshinweise:", text)
        Assert.Contains("Stammbaum erstellt am " & CStr(Today), text)
        Assert.Contains("Verweise wie ▲A2:", text)
        Assert.Contains("Thomas", text)
        Assert.Contains("Jäger", text)
        f.Close()
    End Sub

    <Fact>
    Public Sub ZuordnungsdateiMusterUndZuordnen()
        Dim ordner As String = TestHilfe.Ordner()
        Dim f As StammbVergl = Vergleich(ordner)
        Dim zuord As String = Path.Combine(ordner, "Zuord.txt")
        f.tbFixZuord.Text = zuord
        ' The file does not exist yet; answering "Yes" writes a template whose first line holds
        ' today's date and which contains no pair lines starting with "*".
        Dialoge(Sub() f.btnFixZuord.PerformClick(), Sub(m) Knopf(m, "Yes"))
        Dim muster() As String = File.ReadAllLines(zuord, System.Text.Encoding.Default)
        Assert.Contains(CStr(Today), muster(0))
        Assert.DoesNotContain(muster, Function(z) z.StartsWith("*"))
        ' two pairs that differ in surname and in birth date
        File.AppendAllText(zuord, "*Schmidt*Maria*5 JUL 1884*Schmitt*Maria*5 JUL 1884*" & vbCrLf &
                           "*Becker*Anna*2 FEB 1911*Becker*Anna*2 FEB 1912*" & vbCrLf, System.Text.Encoding.Default)
        ' The file now exists, so the click reads it without any message box to answer.
        Dialoge(Sub() f.btnFixZuord.PerformClick())
        Assert.Equal("2", f.tbAnzZP.Text)
        Assert.Equal(2, f.listeZus.Items.Count)
        ' The first list held nine persons after reading; the two mapped persons leave it, 9 - 2 =
        ' 7.
        Assert.Equal(7, f.liste1.Items.Count)
        f.Close()
    End Sub

End Class
