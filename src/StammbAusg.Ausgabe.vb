Imports System.IO

Partial Public Class StammbAusg
    Inherits System.Windows.Forms.Form

#Region " gemeinsam fuer Text und Rtf "

    ''' <summary>
    ''' Aufbereitung des gesamten Outputs und Ausgabe
    ''' </summary>
    ''' <remarks>Ausgegeben werden sollten nur reine
    ''' ASCII-Zeichen, Sonderzeichen werden in
    ''' diesen geprueft und ggfs. ersetzt</remarks>
    Public Sub AusgabeGesamtText()
        Dim i As Integer    ' Laufindex
        Dim ausgstr As String

        ' Datei oeffnen
        Dim sw As StreamWriter
        Dim ascii As Boolean = mnuAscii.Checked
        If ascii Then
            sw = New StreamWriter(tbRtfDatei.Text, False, System.Text.Encoding.Default)
        Else
            ' Unicode
            sw = New StreamWriter(tbRtfDatei.Text, False, _
             System.Text.Encoding.Unicode)
        End If

        ' allerlei Notizen voranstellen
        sw.WriteLine("Benutzungshinweise:")
        If ascii Then
            ausgstr = "- nichtproportionale Schriftart mit " _
        & "Graphikzeichen verwenden wie MS LineDraw / Terminal"
            sw.WriteLine(ausgstr)
        Else
            ausgstr = "- nichtproportionale Schriftart verwenden wie " _
            & "Courier / Courier New"
            sw.WriteLine(ausgstr)
        End If
        ausgstr = "- Zeilenumbruch des Textprogrammes ausschalten"
        sw.WriteLine(ausgstr)
        ausgstr = rm.GetString("AusdruckHinweis")
        ausgstr = ausgstr.Replace("$Today$", Today)
        ' The resource text is full RTF; this strips the header, bold and \par markup for the
        ' plain file.
        ausgstr = RtfZuTxt(ausgstr)
        If ascii Then
            ausgstr = UniZuAscii(ausgstr)
        End If
        sw.Write(ausgstr)
        If rdKomfort.Checked Then
            ausgstr = (rm.GetString("VerweisGross"))
            ' "#" marks where the arrow goes; in ASCII mode UniZuAscii later turns it into &HFE.
            ausgstr = ausgstr.Replace("#", ChrW(&H25B2) & "")
            ausgstr = RtfZuTxt(ausgstr)
            If ascii Then
                ausgstr = UniZuAscii(ausgstr)
            End If
            sw.Write(ausgstr)
            ausgstr = (rm.GetString("VerweisKlein"))
            ausgstr = ausgstr.Replace("#", ChrW(&H25B2) & "")
            ausgstr = RtfZuTxt(ausgstr)
            If ascii Then
                ausgstr = UniZuAscii(ausgstr)
            End If
            sw.Write(ausgstr)
        End If

        pgrFortschritt.Value = 0
        ' Value runs from 0 to Length - 1, so the bar is full on the last line.
        pgrFortschritt.Maximum = ausgZeilen.Length - 1
        pgrFortschritt.Visible = True
        For i = 0 To ausgZeilen.Length - 1
            pgrFortschritt.Value = i
            ' Lets the progress bar repaint during long writes; other window events can also run
            ' while the file is open.
            Application.DoEvents()

            ausgstr = ausgZeilen(i)
            If ascii Then
                ausgstr = UniZuAscii(ausgstr)
            End If
            sw.WriteLine(ausgstr)
        Next
        pgrFortschritt.Visible = False

        ' Close flushes the buffered output to the file.
        sw.Close()
    End Sub

#End Region

#Region " Sonderzeichenumsetzung "
    Public Function UniZuAscii(ByVal unitext As String) As String
        Dim asc As String
        asc = unitext
        ' The umlaut and ß codes are their positions in code page 437.
        asc = asc.Replace("ä", Chr(132))
        asc = asc.Replace("ö", Chr(148))
        asc = asc.Replace("ü", Chr(129))
        asc = asc.Replace("Ä", Chr(142))
        asc = asc.Replace("Ö", Chr(153))
        asc = asc.Replace("Ü", Chr(154))
        asc = asc.Replace("ß", Chr(225))
        ' diverse Zeichenersetzungen, die in Terminal und ms linedraw
        ' gleich sind
        asc = asc.Replace(ChrW(&H2500), Chr(&HC4)) ' ─ 
        asc = asc.Replace(ChrW(&H2502), Chr(&HB3)) ' │ 179
        asc = asc.Replace(ChrW(&H2510), Chr(&HBF)) ' ┐
        asc = asc.Replace(ChrW(&H250C), Chr(&HDA)) ' ┌
        asc = asc.Replace(ChrW(&H252C), Chr(&HC2)) ' ┬
        asc = asc.Replace(ChrW(&H2514), Chr(&HC0)) ' └ 192 C0
        asc = asc.Replace(ChrW(&H253C), Chr(&HC5)) ' ┼
        asc = asc.Replace(ChrW(&H2534), Chr(&HC1)) ' ┴
        asc = asc.Replace(ChrW(&H2518), Chr(&HD9)) ' ┘
        asc = asc.Replace(ChrW(&H251C), Chr(&HC3)) ' ├
        asc = asc.Replace(ChrW(&H25B2), Chr(&HFE)) ' ▲ am Ende !
        Return asc
    End Function
#End Region

#Region " Bearbeiten von RTF-Text "
    Public Function RtfZuTxt(ByVal rtfText As String) As String
        Dim txt As String = RtfKennungWeg(rtfText)
        txt = RtfFettschriftWeg(txt)
        txt = RtfZeilenwechselSubst(txt)
        Return txt
    End Function

    ''' <summary>
    ''' Kennungszeilen zu Beginn und am Ende eines RTFs wegnehmen
    ''' </summary>
    ''' <param name="rtfText">den voll-rtf-kodierten Text</param>
    ''' <returns>Text ohne Kennung</returns>
    Public Function RtfKennungWeg(ByVal rtfText As String) As String
        Dim laeng As Integer = rtfText.Length
        ' Strips the 7-character header "{\rtf1 " and the single closing "}", so resource strings
        ' must have exactly this shape; text shorter than 8 characters makes Substring throw.
        Dim rtfstr As String = rtfText.Substring(7, laeng - 8)
        Return rtfstr
    End Function

    Public Function RtfFettschriftWeg(ByVal rtfText As String) As String
        Dim rtfstr As String = rtfText
        ' Versuch, alle Fettemarkierungen loszuwerden
        rtfstr = rtfstr.Replace("\b ", "")
        rtfstr = rtfstr.Replace("\b0 ", "")
        Return rtfstr
    End Function


    ''' <summary>
    ''' Zeilenwechsel substituieren
    ''' </summary>
    ''' <param name="rtfText">voll-rtf-codiert</param>
    ''' <returns>mit durch CRLF ersetzten RTF-Zeilenwechseln</returns>
    ''' <remarks>nicht gedacht fuer Texte, die mehrere Abschnitte
    ''' enthalten</remarks>
    Public Function RtfZeilenwechselSubst(ByVal rtfText As String) As String
        Dim rtfstr As String = rtfText
        rtfstr = rtfstr.Replace("\par ", vbCrLf)
        ' "\par " must be replaced first so the space that ends the control word disappears with
        ' it; the second pass catches "\par" with no following space.
        rtfstr = rtfstr.Replace("\par", vbCrLf)
        Return rtfstr
    End Function

#End Region

#Region " Gesamtrtf "

    ''' <summary>
    ''' Encoding.Default writes the codes produced by UniZuAscii as single bytes, and the Terminal
    ''' font is declared with \fcharset255 (OEM), so they show as umlauts and box lines.
    ''' </summary>
    Public Sub AusgabeGesamtRtfAscii()
        ' zeilenweise JE ZEILE EINE FARBE ausgeben
        Dim i As Integer    ' Laufindex
        Dim ausgstr As String
        Dim rotwert As Integer
        Dim einfarb As Integer  ' Einzelfarbwert 

        ' Datei oeffnen
        Dim sw As New StreamWriter(tbRtfDatei.Text, False, _
            System.Text.Encoding.Default)

        ' Kopfzeile
        ausgstr = "{\rtf1{\colortbl;"
        ' Farbtabelle
        For einfarb = 0 To 255 Step farbDiff
            ' The empty entry after "\colortbl;" keeps index 0 as the default colour; entries run
            ' from pure red to pure blue. farbDiff 51 gives 6 entries, \cf1 red 255, \cf6 blue
            ' 255. farbDiff must be positive, and ausgFarbe values must not exceed 255 \ farbDiff
            ' + 1.
            rotwert = 255 - einfarb
            ausgstr = ausgstr & "\red" & rotwert & "\green0\blue" & _
                einfarb & ";"
        Next
        ausgstr = ausgstr & "}"
        sw.WriteLine(ausgstr)
        ' Schriftname und -groesse
        sw.WriteLine("{\fonttbl{\f0\fcharset255 Terminal;}}\fs16")
        ' Schrift Terminal = &FF

        ' allerlei Notizen voranstellen
        ausgstr = "Test Umlaute: " & Chr(129) & Chr(132) & Chr(142) _
            & Chr(148) & Chr(153) & Chr(154) & Chr(225)
        ausgstr = "Test Graphikzeichen: " & Chr(&HC3) & Chr(&HC4) _
            & Chr(&HC5) & Chr(&HC4) & Chr(&HB4) & Chr(&HDA) & Chr(&HC2) _
            & Chr(&HBF) & Chr(&HC0) & Chr(&HC1) & Chr(&HD9) & Chr(&HB3)

        sw.WriteLine("Benutzungshinweise:\par ")

        sw.WriteLine("- geeignetes Textprogramm (wie WordPad)" & _
            " verwenden\par")
        ausgstr = "- Zeilenumbruch des Textprogrammes ausschalten (über das "
        ausgstr = ausgstr & "Menü: Ansicht/Optionen)\par"
        ' \cf1 is the first table entry, pure red.
        ausgstr = "\cf1" & ausgstr & "\cf0"
        ausgstr = UniZuAscii(ausgstr)
        sw.WriteLine(ausgstr)
        ausgstr = "- falls die vorgeschlagene Schriftart nicht installiert" _
        & " ist, dann das ganze Dokument\par "
        ausgstr = ausgstr & "  markieren und eine andere Schriftart wählen, die " _
        & "nichtproportional ist und\par "
        ausgstr = ausgstr & "  Liniengraphikzeichen enthält; bekannt sind hierfür " _
        & "'Terminal' und 'MS LineDraw'\par"
        ausgstr = UniZuAscii(ausgstr)
        sw.WriteLine(ausgstr)
        ausgstr = "- Änderungen nur im Überschreib-, nicht im Einfüge-" & _
            "Modus vornehmen\par"
        ausgstr = UniZuAscii(ausgstr)
        sw.WriteLine(ausgstr)
        ausgstr = rm.GetString("AusdruckHinweis")
        ausgstr = ausgstr.Replace("$Today$", Today)

        ' Unlike the text output, \par and bold markup stay because this file is RTF; only the
        ' header and closing brace go.
        ausgstr = UniZuAscii(ausgstr)
        ausgstr = RtfKennungWeg(ausgstr)
        sw.WriteLine(ausgstr)
        If rdKomfort.Checked Then
            ausgstr = (rm.GetString("VerweisGross"))
            ausgstr = ausgstr.Replace("#", ChrW(&H25B2) & "")
            ausgstr = UniZuAscii(ausgstr)
            ausgstr = RtfKennungWeg(ausgstr)
            sw.WriteLine(ausgstr)
            ausgstr = (rm.GetString("VerweisKlein"))
            ausgstr = ausgstr.Replace("#", ChrW(&H25B2) & "")
            ausgstr = UniZuAscii(ausgstr)
            ausgstr = RtfKennungWeg(ausgstr)
            sw.WriteLine(ausgstr)
        End If
        ' Abschnittsweise durcharbeiten
        For i = 0 To ausgZeilen.Length - 1
            ' The trailing space ends the \cf control word, so a line starting with a digit is not
            ' read as part of the colour number.
            ausgstr = "\cf" & ausgFarbe(i) & " "
            ausgstr = ausgstr & ausgZeilen(i)
            If ausgUStri(i) Then ausgstr = "\ul " & ausgstr & "\ulnone"
            ausgstr = ausgstr & "\par"
            ausgstr = UniZuAscii(ausgstr)
            sw.WriteLine(ausgstr)
        Next
        sw.WriteLine("}")
        sw.Close()
    End Sub

#End Region

#Region " Seitenweise Ausgabe "
    Public Sub AusgabeSeitenweise(ByVal zeilenlaenge As Integer, _
        ByVal seitenlaenge As Integer)

        ' Ausgabedatei oeffnen
        FileOpen(1, tbRtfDatei.Text, OpenMode.Output)

        Dim a As Integer  ' a Seitenindex
        Dim abschnit, textLaenge As Integer
        Dim fangende As Integer
        ' sind oeffnende und schliessende Indices zur Teilung der Abschnitte -
        ' hier maximal: der letzte Abschnitt
        Dim ausgstr As String
        Dim rotwert As Integer
        Dim einfarb As Integer  ' Einzelfarbwert 
        ' saubere Zeilenumbruchsschnitte sind erforderlich, da die Trennung
        ' schon nach Words erfolgt sind, hier aber nach Zeichen die Teilung 
        ' geschieht 
        ' d ist der index im einzelnen Abschnitt, bei dem gefangen werden soll
        Dim d, teilAnf, teilLaenge As Integer
        Dim zeilenzahl As Integer

        ' farbige Kopfzeile
        PrintLine(1, "{\rtf1\ansi{\fonttbl{\f0\fnil Courier New;}}\f0\fs17")
        ausgstr = "{\colortbl;"
        ' Same colour table as the one-colour-per-line RTF output.
        For einfarb = 0 To 255 Step farbDiff
            rotwert = 255 - einfarb
            ausgstr = ausgstr & "\red" & rotwert & "\green0\blue" & _
                einfarb & ";"
        Next
        ausgstr = ausgstr & "}"
        PrintLine(1, ausgstr)

        ' seitTeil(a, 0) is the first line of page a and seitTeil(a, 1) its number of slices
        ' across; every slice prints all lines of the page again.
        For a = 0 To seitTeil.GetLength(0) - 1
            ' jewils abschnittsweise durchgehen
            ' die Abschnitte jeweils soweit untersuchen, bis das Materiall
            ' abgearbeitet ist
            For abschnit = 0 To seitTeil(a, 1) - 1
                ' letzter Index: die Anzahl der Abschnitte

                ' Abschnittsindices bestimmen

                If a < seitTeil.GetLength(0) - 1 Then

                    ' A page ends just before the next page's first line.
                    fangende = seitTeil(a + 1, 0) - 1
                Else
                    ' Spezialfall letzte Seite
                    fangende = ausgZeilen.Length - 1
                End If

                ' bestimmen, ab welchem Zeichen eine Teilung vorgenommen
                ' wird
                For d = seitTeil(a, 0) To fangende

                    Print(1, "\cf" & ausgFarbe(d) & " ")
                    ' Anfang ist der Beginn der Seite oder der Beginn des
                    ' letzten Teilstuecks
                    ' bei d zaehlt das zu untersuchende Zeichen vom Anfang
                    ausgstr = ausgZeilen(d)
                    textLaenge = ausgstr.Length
                    ' Each line is cut into slices of zeilenlaenge characters. Example: line
                    ' length 200, zeilenlaenge 80, slice 2 starts at 160 and takes the remaining
                    ' 40 characters.
                    teilAnf = abschnit * zeilenlaenge
                    teilLaenge = zeilenlaenge
                    If textLaenge >= teilAnf Then ' Spezialfall:
                        ' fangende ist erreicht

                        If teilLaenge > textLaenge - teilAnf Then
                            teilLaenge = textLaenge - teilAnf

                        End If
                        ausgstr = ausgstr.Substring(teilAnf, teilLaenge)
                    Else
                        ' A line too short for this slice still gets an empty paragraph, so rows
                        ' stay aligned across slices.
                        ausgstr = ""
                    End If

                    If ausgUStri(d) Then ausgstr = "\ul " & ausgstr & "\ulnone"

                    ' Graphikzeichen ersetzen
                    ' &&#x2550; ' Doppelstriche nicht enthalten
                    ' &&#x2551; ' Doppelstriche nicht enthalten
                    ausgstr = ausgstr.Replace("▲", "\u9650?") ' &25B2
                    ' &&#x2194; ' Pfeil nicht enthalten
                    ausgstr = ausgstr.Replace("─", "\u9472?")
                    ausgstr = ausgstr.Replace("│", "\u9474?")
                    ausgstr = ausgstr.Replace("┐", "\u9488?")
                    ausgstr = ausgstr.Replace("┌", "\u9484?")
                    ausgstr = ausgstr.Replace("┬", "\u9516?")
                    ausgstr = ausgstr.Replace("┴", "\u9524?")
                    ausgstr = ausgstr.Replace("┼", "\u9532?")
                    ausgstr = ausgstr.Replace("└", "\u9492?")
                    ausgstr = ausgstr.Replace("┘", "\u9496?")
                    ausgstr = ausgstr.Replace("├", "\u9500?")

                    ausgstr = ausgstr & "\par"
                    PrintLine(1, ausgstr)
                Next
                If a < seitTeil.GetLength(0) - 1 Or abschnit < seitTeil(a, 1) - 1 Then
                    ' bis auf den letzten Abschnitt der letzten Seite einen Seitenumbruch aktivieren
                    PrintLine(1, "\page")
                End If
            Next
        Next
        ' Aufteilung des Restes der letzten Seite
        fangende = fangende - seitTeil(a - 1, 0)
        ' Zugehoerigkeit zur letzten Seite unterstellt: Seitenindex im Rest
        ' nicht enthalten
        zeilenzahl = 15
        ' angewandt auf die Schnittstelle " " jeder Seite
        If fangende + zeilenzahl > seitenlaenge Then
            ' Achtung, 15 Zeilen drunter weg plus Abstand muss mindestens
            ' durchgeführt werden
            PrintLine(1, "\page")
        Else
            ' Pads with fangende - 20 empty paragraphs, e.g. fangende 30 gives 10.
            Do While (fangende > zeilenzahl + 5)
                ' alle Teile in dieser Seite bearbeiten, solange mehr als
                ' Taillenlaenge Zeilen Platz ist: der aktuelle Abschnitt
                Print(1, "\par")
                fangende = fangende - 1
            Loop
            Print(1, vbCrLf)
        End If
        ' Hinweistext
        ausgstr = rm.GetString("AusdruckHinweis")
        ausgstr = ausgstr.Replace("$Today$", Today)

        ' Removing the header and every "}" lets the resource RTF sit inside the document group
        ' that is still open.
        ausgstr = ausgstr.Replace("{\rtf1 ", "")
        ausgstr = ausgstr.Replace("}", "")
        PrintLine(1, ausgstr)
        ausgstr = rm.GetString("VerweisGross")
        ausgstr = ausgstr.Replace("#", "\u9650?")
        ausgstr = ausgstr.Replace("{\rtf1 ", "")
        ausgstr = ausgstr.Replace("}", "")
        PrintLine(1, ausgstr)
        ausgstr = rm.GetString("VerweisKlein")
        ausgstr = ausgstr.Replace("#", "\u9650?")
        ausgstr = ausgstr.Replace("{\rtf1 ", "")
        ausgstr = ausgstr.Replace("}", "")
        PrintLine(1, ausgstr)

        ' Closes the group opened by "{\rtf1".
        Print(1, "}")

        FileClose(1)
    End Sub
#End Region

End Class
