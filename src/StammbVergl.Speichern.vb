' Writes out the results of comparing two GEDCOM genealogy files and handles the form's pairing
' controls and report menus. Speichern writes a nine-part text report of persons, families and
' places that are found in only one file or that differ between matched pairs. btnSpeiGed_Click
' lets the user choose which differences to export and hands them to SpeiGed, which collects the
' persons, families and notes involved and copies only those records, renumbered, from the chosen
' source file. btnZuord_Click pairs the persons selected in the two unassigned lists, stores the
' pair in zuordP and sets the zugeord and identisch flags that both export paths later read.
' Person, family and place arrays leave slot 0 unused, while the pair tables zuordP, zuordF and
' zuordO fill rows 0 up to their counts, and both output routines write through file number 1.
Option Explicit On 

Imports System.IO
Imports System.Math
Imports System.Text

Partial Public Class StammbVergl
    Inherits System.Windows.Forms.Form

    'Fenster Änderungen abspeichern
    Private Sub btnSpeiGed_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSpeiGed.Click
        'diese Funktion speichert 
        'in die Ausgabe-Gedcom-Datei
        Dim rueck As DialogResult
        ' fam, per and zus receive the dialog's family, person and additional-record choices for
        ' whichever file is exported.
        Dim fam, per, zus As Boolean
        Dim dlg As New StammbVglUmf
        dlg.tbDateiGed.Text = tbDiffGed.Text
        Dim gleich As Boolean = True
        Dim j, erster As Integer
        ' Only the first-file family of each pair is checked; one differing pair enables the
        ' family choices, and with no pairs at all gleich stays True, so the family choices are
        ' disabled.
        For j = 0 To anzZuordF - 1
            erster = zuordF(j, 0)
            gleich = familien1(erster).identisch
            If Not gleich Then Exit For
        Next
        If gleich Then
            dlg.radErsteFam.Enabled = False
            dlg.radZweitFam.Enabled = False
        Else
            dlg.radErsteFam.Checked = True
            dlg.radZweitFam.Checked = True
        End If
        gleich = True
        ' Same test for persons: the person choices stay enabled only if at least one matched pair
        ' is not identisch.
        For j = 0 To anzZuordP - 1
            erster = zuordP(j, 0)
            gleich = personen1(erster).identisch
            If Not gleich Then Exit For
        Next
        If gleich Then
            dlg.radErstePer.Enabled = False
            dlg.radZweitPer.Enabled = False
        Else
            dlg.radErstePer.Checked = True
            dlg.radZweitPer.Checked = True
        End If

        ' Additional records are offered for a file only while its list of unassigned persons
        ' still has entries.
        If liste1.Items.Count > 0 Then dlg.radErsteZus.Checked = True Else _
        dlg.radErsteZus.Enabled = False
        If liste2.Items.Count > 0 Then dlg.radZweitZus.Checked = True Else _
        dlg.radZweitZus.Enabled = False

        rueck = dlg.ShowDialog
        ' Anything but OK, such as closing the dialog, writes nothing.
        If rueck <> DialogResult.OK Then Exit Sub

        '  .* Wenn die 1. Datei als Ausgabe gewählt ist,
        '    wird deren Inhalt in einer Vorbereitungs-Datei 
        '    gespeichert.
        If dlg.radErste.Checked Then
            zus = dlg.radErsteZus.Checked
            per = dlg.radErstePer.Checked
            fam = dlg.radErsteFam.Checked
            ' The first file's arrays and path are passed, so record selection, renumbering and
            ' copying all use that file's record numbers.
            SpeiGed(personen1, familien1, tbGedDatei1.Text, zus, per, fam)
        End If

        '  .* Wenn die 2. Datei als Ausgabe gewählt ist,
        '    wird deren Inhalt in einer Vorbereitungs-Datei 
        '    gespeichert.
        If dlg.radZweit.Checked Then
            zus = dlg.radZweitZus.Checked
            per = dlg.radZweitPer.Checked
            fam = dlg.radZweitFam.Checked
            SpeiGed(personen2, familien2, tbGedDatei2.Text, zus, per, fam)
        End If


    End Sub 'btnSpeicherGedcomKlick

    'Die Funktion speichert die Differenzen in eine Textdatei
    Public Sub Speichern()
        ' OpenMode.Output replaces any existing report file; every PrintLine below and in the Ausg
        ' routines called here targets file number 1.
        FileOpen(1, tbDiffDatei.Text, OpenMode.Output, OpenAccess.Write)

        ' ------   --------------------------------------
        ' .* Datei-Kopfzeilen 
        ' ------   --------------------------------------
        PrintLine(1, "Differenzen zwischen den Dateien " & tbGedDatei1.Text _
            & " und " & tbGedDatei2.Text)
        PrintLine(1, "erzeugt am " & Today())
        PrintLine(1)

        ' ------   --------------------------------------
        ' .* Personen, die nur in Datei 1 enthalten sind
        ' ------   --------------------------------------
        PrintLine(1, "1. Teil: Personen, die nur in " & tbGedDatei1.Text _
            & " enthalten sind:")
        Dim j, erster, zweit As Integer
        ' Loops over person, family and place arrays start at 1 because slot 0 is not used; any
        ' person whose zugeord flag was never set by a pairing counts as existing only in this
        ' file.
        For j = 1 To personen1.Length - 1
            ' The file-1 person goes in the first argument and Nothing in the second; part 2 swaps
            ' these.
            If Not personen1(j).zugeord Then AusgName(personen1(j), Nothing, "", "")
        Next
        PrintLine(1)

        ' ------   --------------------------------------
        ' .* Personen, die nur in Datei 2 enthalten sind
        ' ------   --------------------------------------
        PrintLine(1, "2. Teil: Personen, die nur in " & tbGedDatei2.Text _
            & " enthalten sind:")
        For j = 1 To personen2.Length - 1
            If Not personen2(j).zugeord Then AusgName(Nothing, personen2(j), "", "")
        Next
        PrintLine(1)

        ' ------   --------------------------------------
        ' .* Personen, die in beiden Dateien unterschiedlich sind
        ' ------   --------------------------------------
        PrintLine(1, "3. Teil: Personen, die in beiden Dateien unterschiedlich sind")
        ' Every matched pair goes to AusgUSchiedP, including pairs marked identisch; unlike part
        ' 9, no filter is applied here.
        For j = 0 To anzZuordP - 1
            erster = zuordP(j, 0)
            zweit = zuordP(j, 1)
            AusgUSchiedP(personen1(erster), personen2(zweit))
        Next
        PrintLine(1)

        ' ------   --------------------------------------
        ' .* Familien, die nur in Datei 1 enthalten sind
        ' ------   --------------------------------------
        PrintLine(1, "4. Teil: Familien, die nur in " & tbGedDatei1.Text _
            & " enthalten sind:")
        For j = 1 To familien1.Length - 1
            ' For an unmatched family the family line is written first, then its children, looked
            ' up in the same file's person array.
            If Not familien1(j).zugeord Then AusgFami(familien1(j), Nothing)
            If Not familien1(j).zugeord Then AusgKinderE(familien1(j), personen1)
        Next
        PrintLine(1)

        ' ------   --------------------------------------
        ' .* Familien, die nur in Datei 2 enthalten sind
        ' ------   --------------------------------------
        PrintLine(1, "5. Teil: Familien, die nur in " & tbGedDatei2.Text _
            & " enthalten sind:")
        For j = 1 To familien2.Length - 1
            If Not familien2(j).zugeord Then AusgFami(Nothing, familien2(j))
            If Not familien2(j).zugeord Then AusgKinderE(familien2(j), personen2)
        Next
        PrintLine(1)

        ' ------   --------------------------------------
        ' .* Familien, die beide Dateien unterschiedlich sind
        ' ------   --------------------------------------
        PrintLine(1, "6. Teil: Familien, die in beiden Dateien unterschiedlich sind")
        ' zuordF rows hold the family indices of a matched pair, column 0 for file 1 and column 1
        ' for file 2.
        For j = 0 To anzZuordF - 1
            erster = zuordF(j, 0)
            zweit = zuordF(j, 1)
            AusgUSchiedF(familien1(erster), familien2(zweit))
        Next

        ' ------   --------------------------------------
        ' .* Orte, die nicht abgespeichert werden,
        ' .* falls in keiner der beiden Dateien vorhanden
        ' ------   --------------------------------------
        If (locaten1.Length = 1) And (locaten2.Length = 1) Then GoTo Ende

        ' ------   --------------------------------------
        ' .* Orte, die nur in Datei 1 enthalten sind
        ' ------   --------------------------------------
        PrintLine(1)
        PrintLine(1, "7. Teil: Orte, die nur in " & tbGedDatei1.Text _
            & " enthalten sind")
        For j = 1 To locaten1.Length - 1
            If Not locaten1(j).zugeord Then AusgLoca(locaten1(j))
        Next

        ' ------   --------------------------------------
        ' .* Orte, die nur in Datei 2 enthalten sind
        ' ------   --------------------------------------
        PrintLine(1)
        PrintLine(1, "8. Teil: Orte, die nur in " & tbGedDatei2.Text _
            & " enthalten sind")
        For j = 1 To locaten2.Length - 1
            If Not locaten2(j).zugeord Then AusgLoca(locaten2(j))
        Next

        ' ------   --------------------------------------
        ' .* Orte, die in beiden Dateien unterschiedlich sind
        ' ------   --------------------------------------
        PrintLine(1)
        PrintLine(1, "9. Teil: Orte, die in beiden Dateien unterschiedlich sind")
        ' Only pairs whose first-file place is not identisch are written.
        For j = 0 To anzZuordO - 1
            erster = zuordO(j, 0)
            zweit = zuordO(j, 1)
            If Not locaten1(erster).identisch Then _
            AusgUSchiedO(locaten1(erster), locaten2(zweit))
        Next

        ' ------   --------------------------------------
        ' .* Typische Ende-Notationen
        ' ------   --------------------------------------
Ende:
        PrintLine(1)
        PrintLine(1, "Ende des Vergleiches")
        ' Closing file number 1 frees it for SpeiGed or another report.
        FileClose(1)

    End Sub

    'Die Funktion speichert ein Änderungs-Gedcom in eine Datei
    Public Sub SpeiGed(ByVal personen() As person, ByVal familien() As familie,
    ByVal dateiname As String, ByVal zusaetzl As Boolean,
    ByVal per As Boolean, ByVal fam As Boolean)
        ' indis collects GEDCOM person numbers (indi), fams collects family array indices and
        ' notes collects note numbers; all three start empty (upper bound -1) and grow one slot at
        ' a time by ReDim Preserve.
        Dim i, j, ausgangsZahl, spei As Integer
        Dim eins, zwei As Integer
        Dim indis(-1), fams(-1), notes(-1) As Integer
        Const anfang1 As Integer = 1

        ' ------   --------------------------------------
        ' .* Ermittlung in Schleife
        ' ------   --------------------------------------
        Dim einPers As person
        Dim einFam As familie
        Dim zeile As String
        Dim identis, identis2 As Boolean
        ' A person is selected when zusaetzl is set and it is unmatched, or when per is set and it
        ' is matched but not identisch; both tests may apply and the person is still added only
        ' once.
        For i = 1 To personen.Length - 1
            einPers = personen(i)

            '#### .* Bestimmung, ob Person-Satz auszugeben ist
            identis = False
            '----       ##  in einer dieser Dateien nicht vorhanden
            If zusaetzl And Not einPers.zugeord Then identis = True
            '----       ##  in beiden Dateien mit unterschiedli- 
            '                chen Angaben
            If per And einPers.zugeord And Not einPers.identisch Then _
            identis = True

            '#### .* Speichern zum Ausgeben
            If identis Then
                ausgangsZahl = indis.Length
                ReDim Preserve indis(ausgangsZahl)
                indis(ausgangsZahl) = einPers.indi
            End If
        Next

        '  ------   --------------------------------------
        '  .* Ermittlung alle Familien, soweit anzugeben
        '  ------   --------------------------------------
        For i = anfang1 To familien.Length - 1
            ' A family is selected for differing data only when fam is set and its matched pair is
            ' not identisch.
            einFam = familien(i)
            identis = False

            '#### .* Bestimmung, ob Fam-Satz auszugeben ist
            '----       ##  in beiden Dateien mit unterschiedli- 
            '                chen Angaben
            If fam And einFam.zugeord And Not einFam.identisch Then identis = True

            '#### .* Speichern zum Ausgeben
            If identis Then
                ' Both partners of a selected family are added to indis unless their indi is
                ' already present, so the family's HUSB and WIFE references pass the filter below;
                ' a part value of 0 means no partner.
                spei = einFam.part1
                If spei > 0 Then
                    identis2 = False
                    j = personen(spei).indi
                    For Each zwei In indis
                        If zwei = j Then identis2 = True
                    Next
                    If Not identis2 Then
                        j = indis.Length
                        ReDim Preserve indis(j)
                        indis(j) = personen(spei).indi
                    End If
                End If
                spei = einFam.part2
                If spei > 0 Then
                    identis2 = False
                    j = personen(spei).indi
                    For Each zwei In indis
                        If zwei = j Then identis2 = True
                    Next
                    If Not identis2 Then
                        j = indis.Length
                        ReDim Preserve indis(j)
                        indis(j) = personen(spei).indi
                    End If
                End If
            End If

            '#### .* Bestimmung, ob Familie ergänzt werden muss,  
            '       weil ein Angehöriger zu ergänzen ist,  
            '       der dort nicht als Mitglied aufgeführt ist

            If zusaetzl And Not identis Then
                spei = einFam.part1
                If spei > 0 Then _
                If Not personen(spei).zugeord Then identis = True
                spei = einFam.part2
                If spei > 0 Then _
                If Not personen(spei).zugeord Then identis = True
            End If

            If identis Then
                '  ----       ##  Notizen der Familie selbst  
                j = fams.Length
                ReDim Preserve fams(j)
                ' fams stores the array index i, and family headers are later matched by comparing
                ' their xref number with these values, so a family is copied only if its xref
                ' number equals its index here.
                fams(j) = i
                ' The family's own notes and those of ehedaten, hztdaten and divdaten are
                ' collected so that their NOTE records are copied too.
                For Each eins In einFam.notiznr
                    SpeichernNoti(notes, eins)
                Next
                For Each eins In einFam.ehedaten.notnr
                    SpeichernNoti(notes, eins)
                Next
                For Each eins In einFam.hztdaten.notnr
                    SpeichernNoti(notes, eins)
                Next
                For Each eins In einFam.divdaten.notnr
                    SpeichernNoti(notes, eins)
                Next
            End If
        Next

        '  .* Ermittlung der Notizen der auszugebenden Personen
        For i = 0 To indis.Length - 1
            ' Each selected person is found by a linear search on indi; its notes come from the
            ' person itself, from the Details arrays berufe to ereigns through the array overload
            ' of SpeichernNoti, and from each event's notnr.
            For j = 1 To personen.Length - 1
                einPers = personen(j)
                If einPers.indi = indis(i) Then Exit For
            Next

            For Each eins In einPers.notiznr
                SpeichernNoti(notes, eins)
            Next
            SpeichernNoti(notes, einPers.berufe)
            SpeichernNoti(notes, einPers.wohngen)
            SpeichernNoti(notes, einPers.relign)
            SpeichernNoti(notes, einPers.besitz)
            SpeichernNoti(notes, einPers.ereigns)
            For Each eins In einPers.gebdaten.notnr
                SpeichernNoti(notes, eins)
            Next
            For Each eins In einPers.toddaten.notnr
                SpeichernNoti(notes, eins)
            Next
            For Each eins In einPers.taucdaten.notnr
                SpeichernNoti(notes, eins)
            Next
            For Each eins In einPers.tauadaten.notnr
                SpeichernNoti(notes, eins)
            Next
            For Each eins In einPers.beerdaten.notnr
                SpeichernNoti(notes, eins)
            Next
            For Each eins In einPers.confdaten.notnr
                SpeichernNoti(notes, eins)
            Next
            For Each eins In einPers.emigdaten.notnr
                SpeichernNoti(notes, eins)
            Next
        Next

        ' .* Schlussbearbeitung erst das Sortieren
        Array.Sort(indis)
        ' Sorting sets the new numbering: a record's new number is its position in the sorted
        ' array plus one, so indis {3, 7, 12} turns I3 into I1, I7 into I2 and I12 into I3.
        Array.Sort(fams)
        Array.Sort(notes)

        ' Datei zum Kopieren öffnen
        Dim sr1 As StreamReader

        Try
            ' If the source can't be opened, a message box reports it and nothing is written,
            ' because the output file is opened only after this.
            sr1 = New StreamReader(dateiname, System.Text.Encoding.Default)
        Catch ex As Exception
            MsgBox("Öffnen Gedcom-Datei '" + dateiname + "'", , _
            "Fehler ")
            Exit Sub
        End Try

        ' Datei zum Schreiben öffnen
        FileOpen(1, tbDiffGed.Text, OpenMode.Output, OpenAccess.Write)

        ' The four flags track which kind of level-0 record the current line belongs to; all are
        ' cleared at each line starting with "0 ", so the header and any record that isn't
        ' selected leave every flag False.
        Dim indiopen, familieopen, noteopen, sourceopen As Boolean
        indiopen = False
        familieopen = False
        noteopen = False
        sourceopen = False
        Dim nr As Integer
        Dim line, text1 As String
        text1 = sr1.ReadLine
        ' Reading stops only at the end of the file; an empty line is copied like any other line.
        Do Until text1 Is Nothing
            ' The trimmed copy is used for matching and renumbering; a line that isn't rewritten
            ' is written as read.
            line = text1.TrimEnd
            j = line.Length

            '#### .* bei allen neuen Sätzen wird die Flagge neu gesetzt 
            If line.StartsWith("0 ") Then
                indiopen = False
                familieopen = False
                noteopen = False
                sourceopen = False
            End If
            If line.StartsWith("0 @I") And line.EndsWith("@ INDI") Then
                ' The xref number sits between "0 @I" (4 characters) and "@ INDI" (6 characters):
                ' for "0 @I12@ INDI", length 12, Substring(4, 2) gives "12".
                zeile = line.Substring(4, j - 10)
                nr = Nummer(zeile)
                ' If the number is not in indis, i ends at indis.Length and indiopen stays False,
                ' so the rewritten header is not written.
                For i = 0 To indis.Length - 1
                    If indis(i) = nr Then Exit For
                Next
                If i < indis.Length Then indiopen = True
                i += 1  '  .* neue Personen-Nummer umkodieren
                text1 = "0 @I" & i.ToString & "@ INDI"
            End If
            If line.StartsWith("0 @F") And line.EndsWith("@ FAM") Then
                ' "@ FAM" is 5 characters, hence j - 9 here instead of j - 10.
                zeile = line.Substring(4, j - 9)
                nr = Nummer(zeile)
                For i = 0 To fams.Length - 1
                    If fams(i) = nr Then Exit For
                Next
                If i < fams.Length Then familieopen = True
                i += 1  '  .* neue Familien-Nummer umkodieren
                text1 = "0 @F" & i.ToString & "@ FAM"
            End If
            If line.StartsWith("0 @N") And line.EndsWith("@ NOTE") Then
                zeile = line.Substring(4, j - 10)
                If zeile.StartsWith("I") Then zeile = zeile.Substring(1)
                nr = Nummer(zeile)
                For i = 0 To notes.Length - 1
                    If notes(i) = nr Then Exit For
                Next
                If i < notes.Length Then noteopen = True
                i += 1  '  .* neue Notiz-Nummer umkodieren
                text1 = "0 @N" & i.ToString & "@ NOTE"
            End If
            ' Source records get their own flag and are copied unchanged in full at wei, whatever
            ' the user selected.
            If line.StartsWith("0 @S") And line.EndsWith("@ SOUR") Then _
            sourceopen = True

            ' .* wenn eine Satz-Art vorliegt
            If Not (indiopen Or familieopen Or noteopen) Then GoTo wei

            ' .* übrige Zeilen, die auf die bearbeiteten Sätze verweisen 
            identis = True

            ' .* umzukodierende Familien-Nummern 
            If line.StartsWith("1 FAMS @F") Or line.StartsWith("1 FAMC @F") Then
                If line.EndsWith("@") Then
                    ' "1 FAMS @F" and "1 FAMC @F" are 9 characters and the closing @ is one more,
                    ' hence Substring(9, j - 10).
                    zeile = line.Substring(9, j - 10)
                    nr = Nummer(zeile)
                    For i = 0 To fams.Length - 1
                        If fams(i) = nr Then Exit For
                    Next
                    If i = fams.Length Then identis = False
                    i += 1  '  .* neue Familien-Nummer umkodieren
                    ' The rewritten line keeps level and tag and takes the family's new number,
                    ' its sorted position plus one.
                    text1 = line.Substring(0, 9) & i.ToString & "@"
                End If
            End If

            ' Person references in family records are renumbered and filtered the same way against
            ' indis.
            If line.StartsWith("1 HUSB @I") Or line.StartsWith("1 WIFE @I") _
            Or line.StartsWith("1 CHIL @I") Then
                If line.EndsWith("@") Then
                    zeile = line.Substring(9, j - 10)
                    nr = Nummer(zeile)
                    For i = 0 To indis.Length - 1
                        If indis(i) = nr Then Exit For
                    Next
                    If i = indis.Length Then identis = False
                    i += 1  '  .* neue Personen-Nummer umkodieren
                    text1 = line.Substring(0, 9) & i.ToString & "@"
                End If
            End If

            ' .* umzukodierende Notiz-Nummern 
            If line.Length > 9 And line.EndsWith("@") Then
                If line.Substring(1, 8) = " NOTE @N" Then
                    zeile = line.Substring(9, j - 10)
                    If zeile.StartsWith("I") Then zeile = zeile.Substring(1)
                    nr = Nummer(zeile)
                    For i = 0 To notes.Length - 1
                        If notes(i) = nr Then Exit For
                    Next
                    If i = notes.Length Then identis = False
                    i += 1  '  .* neue Notiz-Nummer umkodieren
                    text1 = line.Substring(0, 9) & i.ToString & "@"
                End If
            End If

            ' Within a selected record every line is written unless identis was cleared by an
            ' unexported reference.
            If identis Then PrintLine(1, text1)

            ' .* übrige Sätze, die in allen Fällen übernehmen sind
            '    insbesondere die Quellen-Angaben,
wei:        If sourceopen Then PrintLine(1, text1)

            text1 = sr1.ReadLine
        Loop

        ' .* Schlusszeile der Datei am Ende anfügen
        PrintLine(1, "0 TRLR")

        ' The trailer line written just before ends the output; the source's own 0 TRLR line is
        ' never copied because it clears all flags.
        FileClose(1)
        sr1.Close()

    End Sub

    ''' <summary>
    ''' Appends one note number; 0 means no note and is skipped, and repeats are kept, so adding 0
    ''' to {4} leaves {4} while adding 4 gives {4, 4}. ByRef is needed because ReDim Preserve
    ''' replaces the array.
    ''' </summary>
    Public Sub SpeichernNoti(ByRef speiNoti() As Integer, ByVal notiz As Integer)
        Dim j As Integer

        If notiz = 0 Then Exit Sub
        j = speiNoti.Length
        ReDim Preserve speiNoti(j)
        speiNoti(j) = notiz

    End Sub

    ''' <summary>
    ''' Flattens the note numbers of every Details entry into speiNoti through the single-number
    ''' overload.
    ''' </summary>
    Public Sub SpeichernNoti(ByRef speiNoti() As Integer, ByVal dets() As Details)
        Dim i As Integer

        For Each det As Details In dets
            For Each i In det.notnr
                SpeichernNoti(speiNoti, i)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Any change of selection in either list re-evaluates whether the pairing button may be used.
    ''' </summary>
    Private Sub liste1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles liste1.SelectedIndexChanged

        SchalterZuordAktivieren()

    End Sub

    Private Sub liste2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles liste2.SelectedIndexChanged

        SchalterZuordAktivieren()

    End Sub

    ''' <summary>
    ''' A double click pairs the current selections at once, but only when both lists have a
    ''' selection.
    ''' </summary>
    Private Sub liste1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles liste1.DoubleClick

        SchalterZuordAktivieren()
        If btnZuord.Enabled Then btnZuord_Click(Nothing, Nothing)

    End Sub

    Private Sub liste2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles liste2.DoubleClick

        SchalterZuordAktivieren()
        If btnZuord.Enabled Then btnZuord_Click(Nothing, Nothing)

    End Sub

    Public Sub SchalterZuordAktivieren()
        ' SelectedIndex is -1 when nothing is selected, so pairing needs a selection in both
        ' lists.
        If liste1.SelectedIndex >= 0 And liste2.SelectedIndex >= 0 Then
            btnZuord.Enabled = True
        Else
            btnZuord.Enabled = False
        End If
    End Sub

    Private Sub btnZuord_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnZuord.Click
        Dim eintr1, eintr2, j, k As Integer
        Dim gleich As Boolean

        '  ------   --------------------------------------
        '  .* Ermittlung Personen in den Listen 
        '  ------   --------------------------------------

        eintr1 = 0
        ' The list position is mapped to an array index by counting only unmatched persons in
        ' array order: if person 1 is matched and persons 2 and 3 are not, list position 1 gives j
        ' = 3.
        For j = 1 To personen1.Length - 1
            If Not personen1(j).zugeord Then
                If eintr1 = liste1.SelectedIndex Then Exit For
                eintr1 += 1
            End If
        Next

        eintr2 = 0
        For k = 1 To personen2.Length - 1
            If Not personen2(k).zugeord Then
                If eintr2 = liste2.SelectedIndex Then Exit For
                eintr2 += 1
            End If
        Next

        '  ------   --------------------------------------
        '  .* Zuordnung in beiden Feldern und Weiterschaltung 
        '  ------   --------------------------------------

        personen1(j).zugeord = True
        personen2(k).zugeord = True

        ' SindGleichP decides identisch, which is stored on both persons and later read by
        ' Speichern, btnSpeiGed_Click and SpeiGed.
        gleich = SindGleichP(personen1(j), personen2(k))
        personen1(j).identisch = gleich
        personen2(k).identisch = gleich
        ' The pair goes into row anzZuordP before the count is raised, so rows 0 to anzZuordP - 1
        ' hold the completed pairs.
        zuordP(anzZuordP, 0) = j
        zuordP(anzZuordP, 1) = k
        anzZuordP += 1
        Anzeigen()
        ' The new pair's row is anzZuordP - 1, and listeZus is scrolled to show it.
        listeZus.EnsureVisible(anzZuordP - 1)

        '  .* liste1 aktualisieren
        If liste1.Items.Count > 0 Then
            ' The same list position is selected again; if it now equals the item count it is past
            ' the end, so with 4 items left a former position 4 becomes 3.
            If eintr1 = liste1.Items.Count Then
                eintr1 -= 1
            End If
            liste1.SelectedIndex = eintr1
        End If

        '  .* liste2 aktualisieren
        If liste2.Items.Count > 0 Then
            If eintr2 = liste2.Items.Count Then
                eintr2 -= 1
            End If
            ' Setting SelectedIndex raises SelectedIndexChanged, which updates btnZuord.Enabled
            ' before the focus check below.
            liste2.SelectedIndex = eintr2
        End If

        '  .* Button fokussieren, falls er aktiviert ist
        If btnZuord.Enabled Then btnZuord.Focus()

    End Sub

    'Funktion zur Ausgabe einer Liste der Geburtsjahre
    Private Sub mnuGebListe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGebListe.Click
        Dim dlg As New GebListe
        Dim i As Integer
        Dim leer As Boolean
        For i = 1 To personen1.Length - 1
            With personen1(i)
                leer = True
                ' A file-1 person is listed only if its death date and death place are both
                ' Nothing or empty; the birth date is passed as it stands, empty or not.
                If .toddaten.datum IsNot Nothing Then _
                If .toddaten.datum.Length > 0 Then leer = False
                If .toddaten.ort IsNot Nothing Then _
                If .toddaten.ort.Length > 0 Then leer = False
                If leer Then dlg.Zufuegen(.persname, .vorname, .gebdaten.datum)
            End With
        Next

        ' Entries are sorted after all have been added and before the dialog is shown.
        dlg.Sortieren()
        dlg.ShowDialog()
    End Sub

    Private Sub mnuEhedatum_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEhedatum.Click
        Dim fami As familie
        Dim kei(), ehe(), hzt(), dop(), leer() As String
        ' ReDim Preserve allocates a new array for each bucket, so starting all four from the same
        ' empty array does not link them.
        ReDim leer(-1)
        kei = leer
        ehe = leer
        hzt = leer
        dop = leer
        Dim ausgang, i, nr As Integer
        Dim ausgabe As EheHochz
        Dim einper As person
        Dim zeile As String
        For i = 1 To familien1.Length - 1
            fami = familien1(i)

            ' ------   --------------------------------------
            ' .* Bestimmte Zuordnung der Familie
            ' ------   --------------------------------------
            nr = 0
            ' nr is a bit pattern: 1 for marriage data (ehedaten), 2 for wedding data (hztdaten),
            ' so 0 means neither and 3 means both.
            If Not fami.ehedaten.IstLeer Then nr += 1
            If Not fami.hztdaten.IstLeer Then nr += 2

            ' ------   --------------------------------------
            ' .* Aufbereitung der Info
            ' ------   --------------------------------------
            zeile = i.ToString & " = "
            ' The line has the form "index = part1 + part2 / surname, first name oo surname, first
            ' name"; family 5 with part1 12 and part2 0 gives "5 = 12 +  / " followed by the first
            ' partner's name and " oo ".
            If fami.part1 <> 0 Then zeile &= fami.part1.ToString
            zeile &= " + "
            If fami.part2 <> 0 Then zeile &= fami.part2.ToString
            zeile &= " / "
            If fami.part1 <> 0 Then
                einper = personen1(fami.part1)
                zeile &= einper.persname & ", " & einper.vorname
            End If
            zeile &= " oo "
            If fami.part2 <> 0 Then
                einper = personen1(fami.part2)
                zeile &= einper.persname & ", " & einper.vorname
            End If

            ' ------   --------------------------------------
            ' .* Zuordnung zu der bestimmten Familie
            ' ------   --------------------------------------
            If nr = 0 Then
                ' Each family lands in exactly one of the four buckets, chosen by nr.
                ausgang = kei.Length
                ReDim Preserve kei(ausgang)
                kei(ausgang) = zeile
            End If
            If nr = 1 Then
                ausgang = ehe.Length
                ReDim Preserve ehe(ausgang)
                ehe(ausgang) = zeile
            End If
            If nr = 2 Then
                ausgang = hzt.Length
                ReDim Preserve hzt(ausgang)
                hzt(ausgang) = zeile
            End If
            If nr = 3 Then
                ausgang = dop.Length
                ReDim Preserve dop(ausgang)
                dop(ausgang) = zeile
            End If
        Next

        ' EheHochz receives the four arrays, with empty ones included, before it is shown.
        ausgabe = New EheHochz
        ausgabe.famkei = kei
        ausgabe.famehe = ehe
        ausgabe.famhzt = hzt
        ausgabe.famdop = dop
        ausgabe.ShowDialog()

    End Sub
    Private Sub mnuGleichnam_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGleichnam.Click
        ' The message is built from a fixed explanation followed by both files' lists of duplicate
        ' entries.
        Dim Ausgabe As String = "Folgende Personen kommen innerhalb einer Datei mehrfach mit "
        Ausgabe &= "gleichem Familiennamen, Vornamen und Geburtsdatum "
        Ausgabe &= "vor. Um sie eindeutig unterscheiden zu können, "
        Ausgabe &= "wurden Vornamen mit Erweiterungen in der Form "
        Ausgabe &= "'(a)', '(b)' u.s.w. versehen." & vbNewLine
        Ausgabe &= "(Bei Bedarf kann der Inhalt dieses Meldungsfensters mit "
        Ausgabe &= "Strg-C in die Zwischenablage kopiert werden.)" & vbNewLine & "a) aus erster Datei: "
        Dim zeile As String
        Dim leer As Boolean = True
        ' The loop stops at the first Nothing entry, so trailing unused slots are ignored;
        ' "(keine)" is shown when the first entry is Nothing or the array is empty.
        For Each zeile In gleichnam1
            If zeile Is Nothing Then Exit For
            leer = False
            Ausgabe &= vbNewLine & zeile
        Next
        If leer Then Ausgabe &= "(keine)"
        Ausgabe &= vbNewLine
        leer = True
        Ausgabe &= "b) aus zweiter Datei: "
        For Each zeile In gleichnam2
            If zeile Is Nothing Then Exit For
            leer = False
            Ausgabe &= vbNewLine & zeile
        Next
        If leer Then Ausgabe &= "(keine)"
        ' MsgBox shows the whole text at once; the message itself tells the user that Ctrl-C
        ' copies it.
        MsgBox(Ausgabe)
    End Sub


End Class
