' Reads a GEDCOM file into the shared arrays prs (one Person per INDI record, index 0 unused) and
' familien (one row per FAM record: column 0 husband, column 1 wife, children from column 2). It
' also builds and saves the family-tree text and opens the list and search dialogs. Lesen must
' first run with verarb False, which counts records and sizes both arrays, then with verarb True,
' which fills them. LeerFamilienWeg drops rows without partners, and pruefen checks the data and
' turns the file's person numbers in familien into prs indexes. The CheckedChanged handlers
' rebuild rtfVorschau from verwSchaft, and btnSpeichern_Click writes it out in one of four
' formats.
Imports System.IO
Imports System.Text

Partial Public Class StammbAusg
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Lays out every Sippe in the simple style, one after another, using EinfachDarstellen. It
    ''' then forces the whole-document output mode and locks the page-wise choice, so this layout is
    ''' always saved as one piece.
    ''' </summary>
    Private Sub rdEinfach_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdEinfach.CheckedChanged

        Dim perx As Integer
        Dim verwZeil As Integer
        ' Keine Verwandtschaften: alle Sippen untereinander darstellen

        If rdEinfach.Enabled = False Then Exit Sub
        ' CheckedChanged also fires on the radio button being unchecked, so only the newly checked
        ' one goes on to render.
        If rdEinfach.Checked = False Then Exit Sub               ' doppelter / unnoetiger Aufruf
        If verarbeitet = False Then Exit Sub                     ' Dateien nie gelesen

        ' The third dimension of verwSchaft gives the number of Sippen, so it sets both the row
        ' count of sippZeilen and the progress bar range.
        verwZeil = verwSchaft.GetLength(2)
        ReDim sippZeilen(verwZeil - 1, 1)
        ' ReDim to -1 leaves zero-length arrays, so the rendering routines start collecting output
        ' from nothing.
        ReDim ausgZeilen(-1)
        ReDim ausgUStri(-1)
        ReDim ausgFarbe(-1)

        LabelFortschr.Text = "Sippen werden dargestellt"
        LabelFortschr.Visible = True
        Me.Cursor = Cursors.WaitCursor
        ' Lets the label and wait cursor repaint before the long loop blocks the UI thread.
        Application.DoEvents()
        pgrFortschritt.Value = 0
        ' The loop sets values 1 to verwZeil, which fits this maximum; with no Sippen the maximum
        ' is 0 and the loop body never runs.
        pgrFortschritt.Maximum = verwZeil
        pgrFortschritt.Visible = True

        rtfVorschau.Text = ""

        For perx = 0 To verwZeil - 1
            pgrFortschritt.Value = perx + 1
            EinfachDarstellen(perx)
        Next perx

        LabelFortschr.Visible = False
        pgrFortschritt.Visible = False
        Me.Cursor = Cursors.Default

        ' The Enabled flags are cleared before Checked is set, so rdGemeinsam is selected while
        ' page-wise output stays unavailable.
        rdGemeinsam.Enabled = False
        rdSeitweise.Enabled = False

        rdGemeinsam.Checked = True
        ' The stored zoom is applied again after the text has been rebuilt, so the preview keeps
        ' the trackbar setting.
        rtfVorschau.ZoomFactor = zoomFakt

    End Sub

    ''' <summary>
    ''' Same flow as the simple layout, but with KomfortDarstellen. verweiseAufbereiten runs before
    ''' the loop and unversipptePartner after it, and both output modes stay selectable afterwards.
    ''' </summary>
    Private Sub rdKomfort_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdKomfort.CheckedChanged

        Dim perx As Integer
        Dim verwZeil As Integer

        If rdKomfort.Enabled = False Then Exit Sub
        If rdKomfort.Checked = False Then Exit Sub               ' doppelter / unnoetiger Aufruf
        If verarbeitet = False Then Exit Sub                     ' Dateien nie gelesen

        verwZeil = verwSchaft.GetLength(2)
        ReDim sippZeilen(verwZeil - 1, 1)
        ReDim ausgZeilen(-1)
        ReDim ausgUStri(-1)
        ReDim ausgFarbe(-1)

        LabelFortschr.Text = "Sippen werden dargestellt"
        LabelFortschr.Visible = True
        Me.Cursor = Cursors.WaitCursor
        Application.DoEvents()
        pgrFortschritt.Value = 0
        pgrFortschritt.Maximum = verwZeil
        pgrFortschritt.Visible = True

        ' Must run before the loop, because it prepares data the per-Sippe rendering step uses.
        verweiseAufbereiten()

        rtfVorschau.Text = ""

        For perx = 0 To verwZeil - 1
            pgrFortschritt.Value = perx + 1
            KomfortDarstellen(perx)
        Next perx

        ' Runs after all Sippen are drawn, so it can append the partners that no Sippe has shown.
        unversipptePartner()

        LabelFortschr.Visible = False
        pgrFortschritt.Visible = False
        Me.Cursor = Cursors.Default

        rdGemeinsam.Enabled = True
        rdSeitweise.Enabled = True

        rtfVorschau.ZoomFactor = zoomFakt

    End Sub

    ''' <summary>
    ''' Saves the preview. In whole-document mode the menu flags choose between plain text, Unicode
    ''' RTF and ASCII RTF. Otherwise the page settings from SeitenEinstell are handed to
    ''' AusgabeSeitenweise.
    ''' </summary>
    Private Sub btnSpeichern_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSpeichern.Click

        Dim perx As Integer
        Dim anz As Integer

        If rdGemeinsam.Checked = True Then
            LabelFortschr.Text = "Daten werden gespeichert"
            LabelFortschr.Visible = True
            Me.Cursor = Cursors.WaitCursor
            Application.DoEvents()

            ' mnuTextformat takes precedence: when it is checked, the Unicode flag is not
            ' consulted.
            If (mnuTextformat.Checked = False) Then
                If (mnuUnicode.Checked) Then
                    AusgabeGesamt()
                Else
                    AusgabeGesamtRtfAscii()
                End If

            Else
                AusgabeGesamtText()
            End If

            Me.Cursor = Cursors.Default
            LabelFortschr.Visible = False
            btnSpeichern.Focus()

        Else

            ' Counts the persons whose dargestellt flag is False and passes that number to the
            ' page dialog as anzPartSchaft.
            For perx = 0 To partSchaft.GetLength(0) - 1
                If dargestellt(perx) = False Then anz += 1
            Next perx

            ' The simple layout counts none of these persons.
            If rdEinfach.Checked = True Then anz = 0
            Dim seiteneinst As New SeitenEinstell()
            seiteneinst.upRandVert.Value = 6
            seiteneinst.upRandHori.Value = 6
            seiteneinst.upSchrift.Value = CDec(rtfVorschau.Font.Size)
            ' The fractional part of the font size times 100 goes into upDezim, for example 9.75
            ' gives 0.75 * 100 = 75.
            seiteneinst.upDezim.Value = CDec((rtfVorschau.Font.Size Mod 1) * 100)
            seiteneinst.anzPartSchaft = anz
            seiteneinst.sippZeilen = sippZeilen

            ' The dialog is shown only for rdSeitweise. In the other case its default control
            ' values are used without showing it.
            If rdSeitweise.Checked = True Then
                seiteneinst.ShowDialog()
                ' Cancelling the dialog leaves without writing anything.
                If seiteneinst.DialogResult <> DialogResult.OK Then Exit Sub
            End If

            Dim zeilenLaenge As Integer = Convert.ToInt32(seiteneinst.upZLaenge.Value)
            Dim sippenLaenge As Integer = Convert.ToInt32(seiteneinst.upSLaenge.Value)
            seitTeil = seiteneinst.seitTeil

            LabelFortschr.Text = "Daten werden gespeichert"
            LabelFortschr.Visible = True
            Application.DoEvents()

            AusgabeSeitenweise(zeilenLaenge, sippenLaenge)

            LabelFortschr.Visible = False
            btnSpeichern.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Fills a PersListe with the persons whose indexes are listed in AuswahlPersonen, in that
    ''' order, and shows it modally.
    ''' </summary>
    Private Sub mnuVerarbPers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVerarbPers.Click

        Dim persListe As PersListe = New PersListe()
        Dim ipers As Integer
        Dim n As Integer

        While n < AuswahlPersonen.Length
            ipers = AuswahlPersonen(n)
            persListe.Zufuegen(ipers, prs(ipers))
            n += 1
        End While

        persListe.ShowDialog()

    End Sub

    ''' <summary>
    ''' Copies the start-person combo items into an object array for the two-person dialog. With no
    ''' items, ReDim to -1 gives an empty array.
    ''' </summary>
    Private Sub mnuVerw2Pers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVerw2Pers.Click
        Dim objektsammlung() As Object
        Dim anzahl As Integer

        anzahl = cbStartpers.Items.Count
        ReDim objektsammlung(anzahl - 1)
        cbStartpers.Items.CopyTo(objektsammlung, 0)
        Dim pers2 As StammbAusg2Pers = New StammbAusg2Pers(objektsammlung, prs, koord, doppPers, verwSchaft, partSchaft)

        ' partKetten goes in before the modal dialog and is read back afterwards, so changes made
        ' there carry over to the next opening.
        pers2.partKetten = partKetten
        pers2.ShowDialog()
        partKetten = pers2.partKetten

    End Sub

    ''' <summary>
    ''' Opens the same two-person dialog with Nothing in place of the start-person list, and
    ''' exchanges partKetten the same way.
    ''' </summary>
    Private Sub mnuVerw2Weg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuVerw2Weg.Click
        Dim pers2 As StammbAusg2Pers = New StammbAusg2Pers(Nothing, prs, koord, doppPers, verwSchaft, partSchaft)

        pers2.partKetten = partKetten
        pers2.ShowDialog()
        partKetten = pers2.partKetten
    End Sub

    ''' <summary>
    ''' Builds a birthday list of persons marked lebt, with trimmed names and the full birth date
    ''' text, then sorts and shows it.
    ''' </summary>
    Private Sub mnuGebListe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGebListe.Click
        Dim geblist As GebListe = New GebListe()
        Dim pnr As Integer
        Dim pers As Person

        ' Starts at 1 because prs(0) is never filled by Lesen.
        For pnr = 1 To prs.Length - 1
            pers = prs(pnr)
            If pers.lebt Then geblist.Zufuegen(pers.famname.Trim, pers.vorname.Trim, pers.gebdatum)
        Next pnr

        geblist.Sortieren()

        geblist.ShowDialog()
    End Sub

    ''' <summary>
    ''' mnuGebDatum passes True and mnuTodDatum passes False as the second argument of the same
    ''' StammbAusgDatum dialog.
    ''' </summary>
    Private Sub mnuGebDatum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGebDatum.Click
        Dim ausgdatum As StammbAusgDatum = New StammbAusgDatum(prs, True)

        ausgdatum.ShowDialog()
    End Sub

    Private Sub mnuTodDatum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTodDatum.Click
        Dim ausgdatum As StammbAusgDatum = New StammbAusgDatum(prs, False)

        ausgdatum.ShowDialog()
    End Sub

    ''' <summary>
    ''' Only an OK result replaces ausschluesse. The menu check mark then shows whether any
    ''' exclusions remain.
    ''' </summary>
    Private Sub mnuBegrenz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBegrenz.Click
        Dim begrenz As StammbAusgBegrenz
        Dim ergebnis As DialogResult

        begrenz = New StammbAusgBegrenz(familien, prs, ausschluesse)

        ergebnis = begrenz.ShowDialog()
        If ergebnis <> DialogResult.OK Then Exit Sub

        ausschluesse = begrenz.ausschluesse
        If ausschluesse.Length > 0 Then
            mnuBegrenz.Checked = True
        Else
            mnuBegrenz.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' The trackbar holds ten times the zoom, for example 15 gives 1.5. zoomFakt keeps the value so
    ''' the render handlers can apply it again.
    ''' </summary>
    Private Sub TrackBar1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrackBar1.ValueChanged

        zoomFakt = TrackBar1.Value / 10
        rtfVorschau.ZoomFactor = zoomFakt

    End Sub

    ''' <summary>
    ''' Scans the file line by line with flags marking the current record. A level-0 line closes the
    ''' previous person or family. With verarb False it only counts persons, families and the widest
    ''' family, then sizes prs and familien. With verarb True it stores names, sex, dates and family
    ''' members. Returns True when the file cannot be opened or a person reference cannot be read;
    ''' fehlertext then holds the reason or the offending line.
    ''' </summary>
    Public Function Lesen(ByVal verarb As Boolean) As Boolean

        ' -----------------------------------------------------------------
        '    Lesen der Gedcom-Datei  (mit und ohne Verarbeitung)
        ' -----------------------------------------------------------------

        Dim gedFile As StreamReader
        Dim zeile As String

        Dim gebjahr As String
        Dim todjahr As String
        Dim zeilStart As String
        Dim zeilEnde As String

        Dim famZeig As Boolean   ' true: innerhalb eines Familien-Datensatzes
        Dim indiZeig As Boolean  ' true: innerhalb eines Personen-Datensatzes
        Dim gebdZeig As Boolean  ' true: Geburtsdatum erwarten
        Dim toddZeig As Boolean  ' true: Todesdatum erwarten
        Dim namenOkay As Boolean
        Dim zaehl As Integer
        Dim index As Integer
        Dim indi As Integer
        Dim persNr As Integer
        Dim absFam As Integer
        Dim zeilenlaenge As Integer
        Dim indiStr As String
        Dim vnameIndex As Integer
        Dim vname As String
        Dim fname As String
        Dim indiLuecke As Boolean
        Dim meldung As String
        Dim maxAnzKinder As Integer
        Dim merkIndiZeile As Boolean
        Dim teilIndiZeile As String

        Try
            ' Encoding.Default reads the file with the system's ANSI code page.
            gedFile = New StreamReader(tbGedDatei.Text, Encoding.Default)
        Catch synex As Exception
            fehlertext = "Öffnen Gedcom-Datei"
            ' True signals failure, and fehlertext tells the caller which step failed.
            Return True
        End Try

        indiZeig = False
        famZeig = False
        gebdZeig = False
        toddZeig = False

        indi = 0
        absFam = 0
        indiLuecke = False
        merkIndiZeile = False
        zeilStart = ""
        zeilEnde = ""

        zeile = gedFile.ReadLine

        While zeile IsNot Nothing
            zeile = zeile.Trim
            zeilenlaenge = zeile.Length

            ' A level-0 line ends the record before it, so the data gathered for that record is
            ' written out here and all record flags are reset.
            If zeile.StartsWith("0 ") Then
                ' zaehl starts at 2 and counts each CHIL line, so it equals the columns the family
                ' needs. For example, three children give 5 columns, indexes 0 to 4.
                If famZeig And zaehl > maxAnzKinder Then
                    maxAnzKinder = zaehl
                End If
                ' The family row index only advances when its record ends, so every line of a FAM
                ' record writes to the same row. A following level-0 line, such as the trailer,
                ' closes the last family.
                If famZeig Then absFam += 1

                If indiZeig And verarb Then
                    ' Years are joined with a dash, for example "1850-1921", or "1850-" when no
                    ' death year was read. A missing death year also sets lebt.
                    prs(indi).lebdaten = gebjahr & "-" & todjahr
                    prs(indi).gebdatum = zeilStart
                    prs(indi).toddatum = zeilEnde
                    If todjahr.Length() = 0 Then prs(indi).lebt = True
                End If

                indiZeig = False
                famZeig = False
                gebdZeig = False
                toddZeig = False
                zeilStart = ""
                zeilEnde = ""
            End If

            ' The number sits between "0 @I" and "@ INDI". For example, "0 @I12@ INDI" has length
            ' 12, so Substring(4, 2) yields "12".
            If zeile.StartsWith("0 @I") And zeile.EndsWith("@ INDI") Then
                indiStr = zeile.Substring(4, zeilenlaenge - 9 - 1)
                persNr = PersNummer(indiStr)
                ' PersNummer returns 0 for text it cannot read, and such a number makes the whole
                ' read fail.
                If persNr < 1 Then indiLuecke = True
                ' Any person whose number differs from its position in the file only triggers the
                ' warning at the end of the counting pass.
                If persNr <> indi + 1 Then merkIndiZeile = True

                ' indi is the 1-based position in the file and serves as the prs index. The file's
                ' own number is kept in prs(indi).indi, and pruefen uses it later to map numbers
                ' to indexes.
                indi += 1
                indiZeig = True
                gebdZeig = False
                toddZeig = False
                gebjahr = ""
                todjahr = ""
                namenOkay = False

                If verarb Then prs(indi).indi = persNr
            End If

            ' Columns 0 and 1 hold the partners, so children are written from column 2 onward.
            If zeile.StartsWith("0 @F") And zeile.EndsWith("@ FAM") Then
                zaehl = 2
                famZeig = True
            End If

            If famZeig Then
                If zeile.StartsWith("1 HUSB @I") And zeile.EndsWith("@") Then
                    ' The number sits between "1 HUSB @I" and the closing "@". For example, "1
                    ' HUSB @I7@" has length 11, and Substring(9, 1) yields "7".
                    indiStr = zeile.Substring(9, zeilenlaenge - 10)
                    persNr = PersNummer(indiStr)
                    If persNr < 1 Then indiLuecke = True
                    ' familien holds the file's person numbers at this point; pruefen replaces
                    ' them with prs indexes.
                    If verarb Then familien(absFam, 0) = persNr
                End If
                If zeile.StartsWith("1 WIFE @I") And zeile.EndsWith("@") Then
                    indiStr = zeile.Substring(9, zeilenlaenge - 10)
                    persNr = PersNummer(indiStr)
                    If persNr < 1 Then indiLuecke = True
                    If verarb Then familien(absFam, 1) = persNr
                End If
                If zeile.StartsWith("1 CHIL @I") And zeile.EndsWith("@") Then
                    indiStr = zeile.Substring(9, zeilenlaenge - 10)
                    persNr = PersNummer(indiStr)
                    If persNr < 1 Then indiLuecke = True
                    If verarb Then familien(absFam, zaehl) = persNr
                    zaehl += 1
                End If
            End If

            ' Any level-1 line ends a BIRT or DEAT block, so a later "2 DATE" line is not taken as
            ' a birth or death date.
            If indiZeig And verarb Then
                If zeile.StartsWith("1 ") Then
                    gebdZeig = False
                End If
                If zeile.StartsWith("1 ") Then toddZeig = False
                If zeile.StartsWith("1 BIRT") Then gebdZeig = True
                If zeile.StartsWith("1 DEAT") Then toddZeig = True

                ' Only the first NAME line of a person is used. For "1 NAME Johann /Müller/", the
                ' text before the first slash becomes the given name and the rest, with slashes
                ' removed, becomes the family name "Müller".
                If zeile.StartsWith("1 NAME ") And (namenOkay = False) Then
                    namenOkay = True
                    teilIndiZeile = zeile.Substring(7)

                    vnameIndex = teilIndiZeile.IndexOf("/")
                    ' Without a slash, the whole text is the given name and the family name
                    ' becomes empty.
                    If vnameIndex < 0 Then vnameIndex = teilIndiZeile.Length
                    vname = teilIndiZeile.Substring(0, vnameIndex)
                    teilIndiZeile = teilIndiZeile.Substring(vnameIndex)
                    fname = teilIndiZeile.Replace("/", "").Trim

                    ' When the given name has two underscores, only the text between them is kept,
                    ' for example "Johann _Georg_ Adam" gives "Georg".
                    vnameIndex = vname.IndexOf("_")
                    If vnameIndex >= 0 Then
                        index = vname.IndexOf("_", vnameIndex + 1)
                        If index > vnameIndex Then
                            vname = vname.Substring(vnameIndex + 1, index - vnameIndex - 1)
                        End If
                    End If
                    vname = vname.Trim
                    ' Empty names become one blank, so pruefen does not take a person with an
                    ' empty NAME line for one whose name is missing.
                    If vname.Length = 0 Then vname = " "
                    prs(indi).vorname = vname
                    If fname.Length = 0 Then fname = " "
                    prs(indi).famname = fname
                End If

                If zeile.StartsWith("1 SEX M") And verarb Then prs(indi).geschlt = True
            End If

            ' Keeps the full date text and its last four characters as the year, for example "12
            ' MAR 1850" gives "1850". A date shorter than four characters gives no year.
            If gebdZeig And zeile.StartsWith("2 DATE ") Then
                zeilStart = zeile.Substring(7)
                gebjahr = zeilStart
                zeilenlaenge = gebjahr.Length
                If zeilenlaenge > 4 Then gebjahr = gebjahr.Substring(zeilenlaenge - 4)
                If zeilenlaenge < 4 Then gebjahr = ""
            End If

            If toddZeig And zeile.StartsWith("2 DATE ") Then
                zeilEnde = zeile.Substring(7)
                todjahr = zeilEnde
                zeilenlaenge = todjahr.Length
                If zeilenlaenge > 4 Then todjahr = todjahr.Substring(zeilenlaenge - 4)
                If zeilenlaenge < 4 Then todjahr = ""
            End If

            ' fehlertext is only set while it is still empty, so it keeps the first line on which
            ' an unreadable person number was found.
            If indiLuecke And fehlertext.Length = 0 Then fehlertext = zeile
            zeile = gedFile.ReadLine()

        End While
        gedFile.Close()

        ' Sizing happens only on the counting pass and only when all numbers were readable. For
        ' example, 3 persons give prs(0 To 3), and the families give absFam rows of maxAnzKinder
        ' columns.
        If verarb = False And indiLuecke = False Then
            ReDim prs(indi)
            ReDim familien(absFam - 1, maxAnzKinder - 1)
        End If

        ' Shown only on the counting pass, so the warning appears once per file.
        If merkIndiZeile And verarb = False Then
            meldung = "Die Personen sind nicht aufsteigend lückenlos nummeriert. "
            meldung &= "Trotz dieses Mangels an der vorliegenden Gedcom-Datei "
            meldung &= "werden die Daten verarbeitet."

            MsgBox(meldung, MsgBoxStyle.Exclamation, "Warnung")
        End If

        Return indiLuecke
    End Function


    ''' <summary>
    ''' Removes every family row whose husband and wife columns are both 0, after telling the user
    ''' how many there are. The other rows keep their order and column count.
    ''' </summary>
    Public Sub LeerFamilienWeg()

        ' ---------------------------------------------------------------------
        '   Familien-Liste "familien" von "leeren" Konstellationen entlasten
        ' ---------------------------------------------------------------------
        Dim famZeil As Integer       ' Anzahl Zeilen;  = Anzahl Familien
        Dim famSpalt As Integer      ' Anzahl Spalten; Anzahl (Elt + Kinder)
        Dim anzLeerFam As Integer
        Dim dateitext As String
        Dim famx, kind As Integer
        Dim neuFamilien(,) As Integer
        Dim neuAbsFamx As Integer

        famZeil = familien.GetLength(0)
        famSpalt = familien.GetLength(1)
        anzLeerFam = 0

        For famx = 0 To famZeil - 1
            ' A row with children but no partner also counts as empty.
            If (familien(famx, 0) = 0) And (familien(famx, 1) = 0) Then
                anzLeerFam += 1
            End If
        Next famx

        If anzLeerFam = 0 Then Exit Sub

        ' Builds the message in singular or plural, for example "Es gibt 2 Familien ohne Partner.
        ' Diese werden ignoriert."
        dateitext = "Es gibt " & anzLeerFam
        If anzLeerFam = 1 Then dateitext = dateitext & " Familie"
        If anzLeerFam > 1 Then dateitext = dateitext & " Familien"
        dateitext = dateitext & " ohne Partner. Diese "

        If anzLeerFam = 1 Then dateitext = dateitext & "wird"
        If anzLeerFam > 1 Then dateitext = dateitext & "werden"
        dateitext = dateitext & " ignoriert."
        MsgBox(dateitext)

        ReDim neuFamilien(famZeil - 1, famSpalt - 1)
        ' Array.Copy treats both rank-2 arrays as one run of elements in row order. Because the
        ' shapes are equal, each value lands in the same cell.
        Array.Copy(familien, neuFamilien, famZeil * famSpalt)      ' sichern
        ' ReDim without Preserve clears familien, which is why the backup copy is made first.
        ReDim familien(famZeil - anzLeerFam - 1, famSpalt - 1)

        neuAbsFamx = 0
        For famx = 0 To famZeil - 1
            If (neuFamilien(famx, 0) > 0) Or (neuFamilien(famx, 1) > 0) Then
                For kind = 0 To famSpalt - 1
                    familien(neuAbsFamx, kind) = neuFamilien(famx, kind)
                Next
                neuAbsFamx += 1
            End If
        Next famx

    End Sub

    ''' <summary>
    ''' Sets the result to True first, so each Exit Function reports an error, and fehlertext is set
    ''' before each test, so it describes the failed one. The first pass replaces file numbers in
    ''' familien with prs indexes, so this function must run only once per read. A second run would
    ''' treat the indexes as file numbers.
    ''' </summary>
    Public Function pruefen() As Boolean

        ' ------------------------------------------------------------
        '   Ändert evtl. familien() und liefert True bei einem Fehler
        ' ------------------------------------------------------------
        Dim pers1 As Integer
        Dim pers2 As Integer
        Dim kind As Integer
        Dim kind1 As Integer
        Dim famx1 As Integer
        Dim famx2 As Integer
        Dim anzPers As Integer
        Dim anzFam As Integer
        Dim anzKind As Integer
        Dim famx As Integer
        Dim indi As Integer
        Dim persNr As Integer
        Dim gefunden As Boolean
        Dim pnr As Integer

        pruefen = True
        anzPers = prs.Length - 1
        anzFam = familien.GetLength(0) - 1
        anzKind = familien.GetLength(1) - 1

        ' Compares every pair of persons once; n persons need n*(n-1)/2 comparisons.
        For pers1 = 0 To anzPers
            For pers2 = pers1 + 1 To anzPers
                If prs(pers1).indi = prs(pers2).indi Then
                    persNr = prs(pers1).indi
                    fehlertext = "Person-Nr " & persNr & " ist doppelt definiert"
                    Exit Function
                End If
            Next pers2
        Next pers1

        ' ------------------------------------------------------------------
        '   1. Prüfung:   Personen-Nummern in den Familien sind identisch mit  
        '                 den Personen-Nummern der Personen
        '   ggf. korrekte Nummer ermitteln und Fehlertext zusammenstellen
        ' ------------------------------------------------------------------
        For famx = 0 To anzFam
            For kind = 0 To anzKind
                persNr = familien(famx, kind)
                If persNr <> 0 Then
                    fehlertext = "falsche Person-Nr " & persNr & " kommt in einer Familie vor"

                    gefunden = False
                    ' Linear search. After Exit For, pnr holds the index of the matching person.
                    For pnr = 0 To anzPers
                        If prs(pnr).indi = persNr Then
                            gefunden = True
                            Exit For
                        End If
                    Next pnr
                    If gefunden = False Then
                        Exit Function
                    End If

                    fehlertext = "Name der Person " & persNr & " ist unvollständig"
                    ' In Visual Basic a string compared with = Nothing is also equal when empty,
                    ' so an empty name fails here too.
                    If prs(pnr).famname = Nothing Then Exit Function
                    If prs(pnr).vorname = Nothing Then Exit Function

                    ' For example, file number 12 stored at prs(3) becomes 3 in the family row.
                    familien(famx, kind) = pnr
                End If
            Next kind

            ' Looks for the same person twice in one row, whether as a partner or as a child; zero
            ' cells are skipped.
            For kind = 0 To anzKind
                pers1 = familien(famx, kind)
                persNr = prs(pers1).indi
                fehlertext = "Person " & persNr & " kommt doppelt in einer Familie vor"

                If pers1 <> 0 Then
                    For kind1 = kind + 1 To anzKind
                        If pers1 = familien(famx, kind1) Then
                            Exit Function
                        End If
                    Next kind1
                End If
            Next kind
        Next famx

        ' A person in no family is not checked above. Without a NAME line it gets blanks, as an
        ' empty NAME line does, so that the layout and the lists can read its name.
        For pnr = 1 To anzPers
            If prs(pnr).famname Is Nothing Then prs(pnr).famname = " "
            If prs(pnr).vorname Is Nothing Then prs(pnr).vorname = " "
        Next pnr

        ' ------------------------------------------------------------------
        '   2. Prüfung:   widersprüchliche od. doppelte Partnerschaften
        ' ------------------------------------------------------------------

        For famx1 = 0 To anzFam
            ' Rejects a person who is wife (column 1) in one family and husband (column 0) in
            ' another, or the reverse.
            For famx2 = 0 To anzFam
                pers1 = familien(famx1, 1)
                persNr = prs(pers1).indi
                fehlertext = "widersprüchliche Partnerschaften bei Person " & persNr
                If (pers1 <> 0) And (pers1 = familien(famx2, 0)) Then
                    Exit Function
                End If

                pers1 = familien(famx1, 0)
                persNr = prs(pers1).indi
                fehlertext = "widersprüchliche Partnerschaften bei Person " & persNr
                If (pers1 <> 0) And (pers1 = familien(famx2, 1)) Then
                    Exit Function
                End If

            Next famx2
        Next famx1

        ' ------------------------------------------------------------------
        '   3. Prüfung:   eine Person in mehreren Familien als "Kind" 
        ' ------------------------------------------------------------------

        For famx1 = 0 To anzFam
            ' Compares every child cell with the child cells of all later rows, so each pair of
            ' families is checked once.
            For kind = 2 To anzKind
                pers1 = familien(famx1, kind)
                persNr = prs(pers1).indi
                fehlertext = "Person " & persNr & " kommt als Kind in mehreren Familien vor"

                For famx2 = famx1 + 1 To anzFam
                    ' A zero cell has nothing to compare, so the search for this cell ends.
                    If (pers1 = 0) Then Exit For
                    For kind1 = 2 To anzKind
                        If pers1 = familien(famx2, kind1) Then
                            Exit Function
                        End If
                    Next kind1
                Next famx2
            Next kind
        Next famx1

        ' ------------------------------------------------------------------
        '   4. Prüfung:   zwei identische Partnerschaften
        ' ------------------------------------------------------------------

        For famx1 = 0 To anzFam
            ' Two rows with the same husband and the same wife are an error only when both are
            ' present. Two single-parent families with the same parent are allowed.
            For famx2 = 0 To anzFam
                If famx2 <> famx1 Then
                    If familien(famx1, 0) = familien(famx2, 0) Then
                        If familien(famx1, 1) = familien(famx2, 1) Then
                            If (familien(famx1, 0) > 0) And (familien(famx1, 1) > 0) Then
                                indi = familien(famx2, 0)
                                persNr = prs(indi).indi
                                fehlertext = "identische Partnerschaft, Pers. " & persNr
                                indi = familien(famx2, 1)
                                persNr = prs(indi).indi
                                fehlertext = fehlertext & " / " & persNr
                                Exit Function
                            End If
                        End If
                    End If
                End If
            Next famx2
        Next famx1

        ' ------------------------------------------------------------------
        '   keine Fehler gefunden
        ' ------------------------------------------------------------------
        pruefen = False

    End Function

    ''' <summary>
    ''' Builds seven text rows for one family: partner names, given names and life data; a connector
    ''' line; and the children's family names, given names and life data. It appends them with three
    ''' blank lines to rtfVorschau. Widths are measured on famname only, with abstandP between
    ''' partners and abstandG between children. The rows therefore line up only when the other
    ''' strings and separators have matching lengths.
    ''' </summary>
    Public Sub FamilieDarstellen(ByVal famNr As Integer)

        ' --------------------------------------------------------------------
        '   es wird der Text für eine Familie gebildet, der später in
        '   die RichTextBox übertragen wird
        '
        ' --------------------------------------------------------------------
        Dim verbindg(7) As String

        Dim eltern1 As Person
        Dim eltern2 As Person
        Dim partner As Person
        Dim giebelText As String

        Dim rest As Integer
        Dim partner1 As Integer
        Dim partner2 As Integer
        Dim pers As Integer
        Dim paar As Integer
        Dim kind As Integer
        Dim persIndex As Integer
        Dim zaehl As Integer
        Dim eltLaenge As Integer       ' Breite der Partner-Zeilen
        Dim eheMitte As Integer        ' Position des Anschlusses unter den Partnern
        Dim kindmitteMin As Integer
        Dim kindmitteMax As Integer
        Dim kindMitte As Integer
        Dim vorzLaenge As Integer
        Dim nachzLaenge As Integer
        Dim vorzText1 As String
        Dim nachzText1 As String
        Dim vorzText3 As String
        Dim nachzText3 As String
        Dim laenge As Integer

        partner1 = familien(famNr, 0)
        eltern1 = prs(partner1)
        partner2 = familien(famNr, 1)
        eltern2 = prs(partner2)
        kindmitteMin = 0
        kindmitteMax = 0
        kindMitte = 0

        ' Sums the children's name widths plus gaps into kindmitteMin and records the centres of
        ' the first and last child. For example, widths 6 and 8 with abstandG 2 give a total of
        ' 16, a first centre of 3 and a last centre of 8 + 4 = 12.
        For kind = 2 To familien.GetLength(1) - 1
            pers = familien(famNr, kind)
            ' Children are packed from column 2, so the first 0 ends the list.
            If pers = 0 Then Exit For
            partner = prs(pers)
            If (kind > 2) Then kindmitteMin += abstandG
            kindMitte = kindmitteMin + int(partner.famname.Length / 2)
            kindmitteMin += partner.famname.Length
            If kind = 2 Then kindmitteMax = int(partner.famname.Length / 2)
        Next

        ' The loop stops on the first empty column or after the last column; either way kind minus
        ' 2 is the number of children.
        paar = kind - 2   ' Anzahl der insgesamt vorhandenen Kinder

        ' For example, names of width 7 and 9 with abstandP 4 give eltLaenge 20 and eheMitte 7 + 2
        ' = 9.
        If (partner1 > 0) And (partner2 > 0) Then
            eltLaenge = eltern1.famname.Length + eltern2.famname.Length + abstandP
            eheMitte = eltern1.famname.Length + int(abstandP / 2)
        Else
            If partner1 > 0 Then eltLaenge = eltern1.famname.Length
            If partner2 > 0 Then eltLaenge = eltern2.famname.Length
            If partner1 > 0 Then eheMitte = int(eltern1.famname.Length / 2)
            If partner2 > 0 Then eheMitte = int(eltern2.famname.Length / 2)
        End If

        vorzText1 = ""
        nachzText1 = ""
        vorzText3 = ""
        nachzText3 = ""

        ' The narrower block gets blanks on both sides, with the smaller half on the left. For
        ' example, children 16 wide and parents 10 wide give 3 blanks before and 3 after the
        ' parents.
        If kindmitteMin > eltLaenge Then   ' Kinder breiter als Eltern
            vorzLaenge = int((kindmitteMin - eltLaenge) / 2)
            nachzLaenge = kindmitteMin - eltLaenge - vorzLaenge
            vorzText1 = New String(" "c, vorzLaenge)
            nachzText1 = New String(" "c, nachzLaenge)
            eheMitte += vorzLaenge
        End If

        If eltLaenge > kindmitteMin Then     ' Eltern breiter als Kinder
            vorzLaenge = int((eltLaenge - kindmitteMin) / 2)
            nachzLaenge = eltLaenge - kindmitteMin - vorzLaenge
            vorzText3 = New String(" "c, vorzLaenge)
            nachzText3 = New String(" "c, nachzLaenge)
            kindmitteMax += vorzLaenge
            kindMitte += vorzLaenge
        End If

        ' rest is how far the midpoint between the first and last child's centres lies right of
        ' the marriage point; a negative value means it lies to the left.
        rest = int((kindmitteMax + kindMitte) / 2) - eheMitte   ' noch auszugleichende Verschiebung
        If paar = 0 Then rest = 0
        ' The children's left padding is used first, moving them left; the blanks move to their
        ' right end, so the row width is unchanged.
        If (rest > 0) And (vorzText3.Length > 0) Then
            vorzLaenge = vorzText3.Length
            zaehl = System.Math.Min(rest, vorzLaenge)
            vorzText3 = vorzText3.Substring(0, vorzLaenge - zaehl)        ' Laenge verkuerzen
            nachzText3 &= New String(" "c, zaehl)                         ' weitere Blanks
            rest -= zaehl
        End If
        ' Likewise, the parents move left by using up their left padding, and eheMitte follows
        ' them.
        If (rest < 0) And (vorzText1.Length > 0) Then
            vorzLaenge = vorzText1.Length
            zaehl = System.Math.Min(-rest, vorzLaenge)
            vorzText1 = vorzText1.Substring(0, vorzLaenge - zaehl)        ' Laenge verkuerzen
            nachzText1 &= New String(" "c, zaehl)                         ' weitere Blanks
            rest += zaehl
            eheMitte -= zaehl
        End If

        ' Any rest that is left shifts the parents right, or in the next step the children right.
        ' The other block gets the same blanks at its end, so both keep the same width.
        If rest > 0 Then
            vorzText1 &= New String(" "c, rest)     ' nach rechts
            nachzText3 &= New String(" "c, rest)
            eheMitte += rest
        End If
        If rest < 0 Then
            vorzText3 &= New String(" "c, -rest)    ' nach links
            nachzText1 &= New String(" "c, -rest)
        End If

        ' Removes trailing blanks present in both blocks one pair at a time, so both shrink
        ' equally and stay the same width.
        Do
            laenge = nachzText1.Length
            vorzLaenge = nachzText3.Length
            If laenge = 0 Then Exit Do   ' aus der Schleife
            If vorzLaenge = 0 Then Exit Do
            If nachzText1.Substring(laenge - 1) <> " " Then Exit Do
            If nachzText3.Substring(vorzLaenge - 1) <> " " Then Exit Do

            nachzText1 = nachzText1.Substring(0, laenge - 1)
            nachzText3 = nachzText3.Substring(0, vorzLaenge - 1)
        Loop

        ' The life-data row uses part2Str between the partners when there are children, and
        ' abstPtStr otherwise.
        If (partner1 > 0) And (partner2 > 0) Then      ' Ehe-Partner drucken
            verbindg(0) = vorzText1 & eltern1.famname & _
                            abstPtStr & eltern2.famname & nachzText1
            verbindg(1) = vorzText1 & eltern1.vorname & _
                            part1Str & eltern2.vorname & nachzText1
            If paar > 0 Then
                verbindg(2) = vorzText1 & eltern1.lebdaten & _
                                part2Str & eltern2.lebdaten & nachzText1
            Else
                verbindg(2) = vorzText1 & eltern1.lebdaten & _
                                abstPtStr & eltern2.lebdaten & nachzText1
            End If
        Else
            If partner1 > 0 Then verbindg(0) = vorzText1 & eltern1.famname & nachzText1
            If partner1 > 0 Then verbindg(1) = vorzText1 & eltern1.vorname & nachzText1
            If partner1 > 0 Then verbindg(2) = vorzText1 & eltern1.lebdaten & nachzText1
            If partner2 > 0 Then verbindg(0) = vorzText1 & eltern2.famname & nachzText1
            If partner2 > 0 Then verbindg(1) = vorzText1 & eltern2.vorname & nachzText1
            If partner2 > 0 Then verbindg(2) = vorzText1 & eltern2.lebdaten & nachzText1
        End If

        verbindg(3) = vorzText3
        ' A single child gets one vertical bar at its centre. For example, width 8 gives 4 blanks,
        ' the bar and 3 blanks, 8 characters in all.
        If paar = 1 Then
            vorzLaenge = int(kindmitteMin / 2)
            nachzLaenge = kindmitteMin - vorzLaenge - 1
            verbindg(3) &= New String(" "c, vorzLaenge) & "│" & New String(" "c, nachzLaenge)
        End If

        ' With several children the connector runs from a corner at the first child's centre
        ' through a tee at each middle child to a corner at the last. Each segment covers the
        ' child's width plus abstandG, matching the children row.
        For persIndex = 0 To paar - 1
            If paar = 1 Then Exit For
            pers = familien(famNr, persIndex + 2)
            partner = prs(pers)
            laenge = partner.famname.Length
            vorzLaenge = int(laenge / 2)
            nachzLaenge = laenge - vorzLaenge - 1

            If persIndex = 0 Then        ' Name des ersten Kindes
                verbindg(3) &= New String(" "c, vorzLaenge) & "┌"
                verbindg(3) &= New String("─"c, nachzLaenge + abstandG)

            ElseIf persIndex = paar - 1 Then
                verbindg(3) &= New String("─"c, vorzLaenge) & "┐"
                verbindg(3) &= New String(" "c, nachzLaenge)

            Else
                verbindg(3) &= New String("─"c, vorzLaenge) & "┬"
                verbindg(3) &= New String("─"c, nachzLaenge + abstandG)
            End If
        Next persIndex

        ' The character under the marriage point becomes a joint that also points upward: a dash
        ' becomes ┴ and a tee becomes ┼. Any other character is kept.
        If paar > 1 Then   ' Anschluss nach oben zu den Eltern
            giebelText = verbindg(3).Substring(eheMitte, 1)
            If giebelText = "─" Then giebelText = "┴"
            If giebelText = "┬" Then giebelText = "┼"
            verbindg(3) = verbindg(3).Substring(0, eheMitte) & giebelText & verbindg(3).Substring(eheMitte + 1)
        End If


        verbindg(3) &= nachzText3

        verbindg(4) = vorzText3
        verbindg(5) = vorzText3
        verbindg(6) = vorzText3

        For kind = 2 To familien.GetLength(1) - 1
            pers = familien(famNr, kind)
            If pers = 0 Then Exit For
            partner = prs(pers)

            If kind > 2 Then
                verbindg(4) &= abstGwStr
                verbindg(5) &= abstGwStr
                verbindg(6) &= abstGwStr
            End If

            verbindg(4) &= partner.famname
            verbindg(5) &= partner.vorname
            verbindg(6) &= partner.lebdaten
        Next kind

        verbindg(4) &= nachzText3
        verbindg(5) &= nachzText3
        verbindg(6) &= nachzText3

        ' -------------------------------------------------------------
        '   von "verbindg" nach "rtfVorschau.lines" kopieren
        ' -------------------------------------------------------------
        Dim textZeil() As String
        Dim laengeDa As Integer

        ' Lines is copied, extended by ten entries and assigned back. Each call therefore rewrites
        ' the whole preview text.
        textZeil = rtfVorschau.Lines
        laengeDa = textZeil.Length
        ReDim Preserve textZeil(laengeDa + 9)

        textZeil(laengeDa) = verbindg(0)
        textZeil(laengeDa + 1) = verbindg(1)
        textZeil(laengeDa + 2) = verbindg(2)
        textZeil(laengeDa + 3) = verbindg(3)
        textZeil(laengeDa + 4) = verbindg(4)
        textZeil(laengeDa + 5) = verbindg(5)
        textZeil(laengeDa + 6) = verbindg(6)
        textZeil(laengeDa + 7) = ""
        textZeil(laengeDa + 8) = ""
        textZeil(laengeDa + 9) = ""

        rtfVorschau.Lines = textZeil

    End Sub

    Public Function PersNummer(ByVal indi As String) As Integer

        ' ---------------------------------------------
        '   wandelt Text "indi" in die Personen-Nr
        '   Rückgabe 0 bedeutet Fehler
        ' ---------------------------------------------
        Dim fehler As Boolean
        Dim GibtZurueck As Integer

        ' More than five characters, or text that is no number, gives 0. Otherwise Val reads the
        ' number: "12" gives 12.
        If Len(indi) > 5 Then fehler = True
        If Not IsNumerisch(indi) Then fehler = True
        ' Five characters at most keep the value below 100000, well within Integer. Text such as
        ' "-5" passes and gives -5, which Lesen treats as unreadable because it is below 1.
        If Not fehler Then GibtZurueck = CInt(Val(indi))
        PersNummer = GibtZurueck
    End Function

    ''' <summary>
    ''' Pads with blanks up to laenge characters, for example "Abc" with 6 gives "Abc   ". Longer
    ''' text is returned unchanged, not cut.
    ''' </summary>
    Public Function StrFuell(ByVal uebStr As String, ByVal laenge As Integer) As String

        ' ---------------------------------------------------
        '    der (uebergebene) Text wird um Blanks aufgefuellt
        '    damit er "laenge" Zeichen enthaelt
        ' ---------------------------------------------------
        Dim StrLen As Integer
        Dim neuStr As String

        neuStr = uebStr
        StrLen = laenge - neuStr.Length    ' aufzufuellende Lücke berechnen
        If StrLen > 0 Then neuStr &= New String(" "c, StrLen)

        StrFuell = neuStr
    End Function


    Public Function int(ByVal wert As Double) As Integer

        ' Floor before CInt always rounds down, so int(7 / 2) = 3 and int(-2.5) = -3. CInt alone
        ' would round 2.5 to the even number 2.
        int = CInt(System.Math.Floor(wert))
    End Function

    Public Function IsNumerisch(ByVal UebText As String) As Boolean

        ' ----------------------------------------------------------
        '    Eigenschaft:    Ist numerisch
        '    Ausdruck:       IsNumerisch(UebText)
        ' ----------------------------------------------------------
        Dim laeng As Integer

        ' The result stays True unless CInt throws. Text like "3.5" is therefore accepted, because
        ' CInt rounds it instead of failing.
        IsNumerisch = True
        ' CInt throws for text that is no number, such as "12a", and for values beyond the
        ' Integer range.
        Try
            laeng = CInt(UebText)
        Catch synex As Exception
            IsNumerisch = False
        End Try

    End Function

    ''' <summary>
    ''' Copies only the cells both arrays have, for example 3 x 4 into 5 x 2 copies 3 x 2 cells.
    ''' Other cells of array2 keep their values. Arrays are reference types, so the caller sees the
    ''' writes even though array2 is passed ByVal.
    ''' </summary>
    Public Sub ArrayKopieren(ByVal array1(,) As Integer, ByVal array2(,) As Integer)

        ' ----------------------------------------------------------------
        '   multidimensionale Arrays Kopieren
        ' ----------------------------------------------------------------
        Dim x, y, minx, miny As Integer

        minx = System.Math.Min(array1.GetLength(0), array2.GetLength(0))
        miny = System.Math.Min(array1.GetLength(1), array2.GetLength(1))

        For x = 0 To minx - 1
            For y = 0 To miny - 1
                array2(x, y) = array1(x, y)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Same overlap rule for three dimensions: each index runs up to the smaller of the two
    ''' lengths.
    ''' </summary>
    Public Sub ArrayKopieren(ByVal array1(,,) As Integer, ByVal array2(,,) As Integer)

        ' ----------------------------------------------------------------
        '   multidimensionale Arrays Kopieren
        ' ----------------------------------------------------------------
        Dim x, y, z, minx, miny, minz As Integer

        minx = System.Math.Min(array1.GetLength(0), array2.GetLength(0))
        miny = System.Math.Min(array1.GetLength(1), array2.GetLength(1))
        minz = System.Math.Min(array1.GetLength(2), array2.GetLength(2))

        For x = 0 To minx - 1
            For y = 0 To miny - 1
                For z = 0 To minz - 1
                    array2(x, y, z) = array1(x, y, z)
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Boolean version of the two-dimensional copy, with the same overlap rule.
    ''' </summary>
    Public Sub ArrayKopieren(ByVal array1(,) As Boolean, ByVal array2(,) As Boolean)

        ' ----------------------------------------------------------------
        '   multidimensionale Arrays Kopieren
        ' ----------------------------------------------------------------
        Dim x, y, minx, miny As Integer

        minx = System.Math.Min(array1.GetLength(0), array2.GetLength(0))
        miny = System.Math.Min(array1.GetLength(1), array2.GetLength(1))

        For x = 0 To minx - 1
            For y = 0 To miny - 1
                array2(x, y) = array1(x, y)
            Next
        Next
    End Sub

End Class
