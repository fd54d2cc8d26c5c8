' Drives the family-tree output form by loading sample or GEDCOM data into the shared prs person
' array and familien family matrix, printing every family to the preview and filling cbStartpers.
' Data enters either through beispielDarstellen2 or through btnEinlesen_Click, which runs two
' Lesen passes, LeerFamilienWeg and pruefen. Both paths then call NamenLaengeAnpassen and
' FamilieDarstellen and add start-person entries ending in "(number)". btnStart_Click must come
' after loading: it parses that number, sizes its work arrays from prs and familien, repeats
' FamilieBearbeiten until it returns False, and finally fills AuswahlPersonen. The remaining
' handlers choose the input and output files, switch the format and encoding menu checks, and open
' help windows built from resource strings.
Partial Public Class StammbAusg
    Inherits System.Windows.Forms.Form

    ' stellt Bsp-Familien dar in ein Array 'familien', Cbox füllen
    Public Sub beispielDarstellen2()

        Dim fa, pnr As Integer
        ' Each row is one family. Columns 0 and 1 hold the two partners and columns 2 to 4 hold
        ' the children, each as a prs index, and 0 marks an empty slot. For example, row 4 is
        ' persons 9 and 10 with child 6.
        ReDim familien(6, 4) ' 7e bis 5 P
        ' ReDim to -1 gives an empty exclusion list, the same reset btnEinlesen_Click uses.
        ReDim ausschluesse(-1)
        '          Pers-Rec au/lebt h/k vorname famname   lebdaten
        ' Indices 1 to 14 are filled. prs(0) stays unused so that 0 can mean "no person" in
        ' familien.
        ReDim prs(14)

        prs(1) = New Person("Lindner", "Wilhelm", _
            "05 DEC 1906", "22 JAN 1996", "1906-1996", True)
        prs(2) = New Person("Falk", "Hildegard", _
            "19 FEB 1919", "24 MAR 1991", "1919-1991", False)
        prs(3) = New Person("Lindner", "Stefan", _
            "20 FEB 1948", "", "1948-", True)
        prs(4) = New Person("Lindner", "Peter", _
            "16 APR 1949", "", "1949-", True)
        prs(5) = New Person("Lindner", "Michael", _
            "06 AUG 1952", "", "1952-", True)
        ' After construction, only the five persons that have a death date (1, 2, 9, 11 and 13)
        ' are marked as no longer living.
        prs(1).lebt = False
        prs(2).lebt = False
        prs(6) = New Person("Brandt", "Sabine", _
            "31 MAR 1957", "", "1957-", False)
        prs(7) = New Person("Köhler", "Heike", _
            "28 OCT 1949", "", "1949-", False)
        prs(8) = New Person("Vogt", "Monika", _
            "05 MAY 1965", "", "1965-", False)
        prs(9) = New Person("Brandt", "Heinrich", _
            "02 JUL 1926", "15 MAR 2005", "1926-2005", True)
        prs(10) = New Person("Kramer", "Ingrid", _
            "16 APR 1935", "", "1935-", False)
        prs(11) = New Person("Köhler", "Walter", _
            "17 AUG 1924", "08 MAY 2003", "1924-2003", True)
        prs(12) = New Person("Seidel", "Gisela", _
            "17 JUL 1929", "", "1929-", False)
        prs(13) = New Person("Vogt", "Friedrich", _
            "08 MAR 1927", "02 MAR 2006", "1927-2006", True)
        prs(14) = New Person("Haase", "Erika", _
            "12 APR 1927", "", "1927-", False)
        prs(9).lebt = False
        prs(11).lebt = False
        prs(13).lebt = False
        ' Row 0 becomes 1 to 5: partners 1 and 2 with their children 3, 4 and 5.
        For fa = 0 To 4
            familien(0, fa) = fa + 1
        Next
        familien(1, 0) = 3 : familien(1, 1) = 6
        familien(2, 0) = 4 : familien(2, 1) = 7
        familien(3, 0) = 5 : familien(3, 1) = 8
        ' Rows 4 to 6 are the parents of the wives in rows 1 to 3. Each wife therefore appears
        ' once as a partner in column 1 and once as a child in column 2.
        familien(4, 0) = 9 : familien(4, 1) = 10
        familien(4, 2) = 6
        familien(5, 0) = 11 : familien(5, 1) = 12
        familien(5, 2) = 7
        familien(6, 0) = 13 : familien(6, 1) = 14
        familien(6, 2) = 8

        ' Must run after prs is complete, because it pads the name and life-date fields before
        ' anything is printed.
        NamenLaengeAnpassen()

        ' 7 Fam, 15 Pers
        Dim zt(1) As String
        zt(0) = "Beispiel: 7 Familien mit 15 Personen"
        zt(1) = ""
        ' Clear followed by assigning Lines replaces the preview with the two header lines, and
        ' the family output is appended after them.
        rtfVorschau.Clear()
        rtfVorschau.Lines = zt
        For fa = 0 To 6
            FamilieDarstellen(fa)
        Next

        'Startpersonen-ComboBox füllen
        Dim st As String
        ' Each entry has the form "famname, vorname (pnr)". btnStart_Click reads the start person
        ' back from the number in the last parentheses, so this format must stay. The names are
        ' trimmed because NamenLaengeAnpassen padded them with spaces.
        For pnr = 1 To prs.Length - 1
            st = prs(pnr).famname.Trim & ", " & prs(pnr).vorname.Trim
            st = st & " (" & pnr.ToString & ")"
            cbStartpers.Items.Add(st)
        Next
        ' The list is unsorted here, so index 0 is person 1.
        cbStartpers.SelectedIndex = 0

    End Sub
    Private Sub btnEnde_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles btnEnde.Click
        ' Setting fortsetzen is the only difference from mnuEnde_Click, which closes with the flag
        ' left as it was.
        fortsetzen = True
        Me.Close()
    End Sub
    Private Sub mnuVergl_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles mnuVergl.Click
        fortsetzen = True
        Me.Close()
    End Sub
    Private Sub mnuEnde_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles mnuEnde.Click
        Me.Close()
    End Sub
    ' GedcomDatei auswählen
    Private Sub mnuDateiGedcom_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles mnuDateiGedcom.Click
        Dim ps As String
        Dim antw As DialogResult

        ' The open dialog requires an existing file. The current text box path is used as a preset
        ' only when IstPfadGueltig accepts it. Cancelling leaves the text box unchanged.
        OpenFileDialog1.AddExtension = True
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.CheckPathExists = True
        OpenFileDialog1.DefaultExt = "ged"
        ps = tbGedDatei.Text ' derzeitiger Inhalt
        If IstPfadGueltig(ps) Then
            OpenFileDialog1.FileName = ps
        Else
            OpenFileDialog1.FileName = ""
        End If
        OpenFileDialog1.Filter = "Gedcom-Datei|*.ged"
        ' RestoreDirectory puts the process's current directory back after the dialog closes.
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.Title = _
            "Auswahl der zu lesenden Gedcom-Datei"
        antw = OpenFileDialog1.ShowDialog
        If antw = DialogResult.OK Then _
            tbGedDatei.Text = OpenFileDialog1.FileName
    End Sub
    ' rtf-Ausgabedatei auswählen
    Private Sub mnuDateiRtf_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles mnuDateiRtf.Click
        Dim ps As String
        Dim antw As DialogResult

        SaveFileDialog1.AddExtension = True
        ' Unlike the Gedcom dialog, this one does not require the file to exist, since it names
        ' the output to be created.
        SaveFileDialog1.CheckFileExists = False
        SaveFileDialog1.CheckPathExists = True
        SaveFileDialog1.DefaultExt = "rtf"
        ps = tbRtfDatei.Text ' derzeitiger Inhalt
        If IstPfadGueltig(ps) Then
            SaveFileDialog1.FileName = ps
        Else
            SaveFileDialog1.FileName = ""
        End If
        SaveFileDialog1.Filter = "Rtf-Datei|*.rtf"
        SaveFileDialog1.RestoreDirectory = True
        SaveFileDialog1.Title = _
            "Auswahl der zu erzeugenden RTF-Datei"
        antw = SaveFileDialog1.ShowDialog
        If antw = DialogResult.OK Then _
            tbRtfDatei.Text = SaveFileDialog1.FileName
    End Sub
    ' Aufruf bei [F1], 
    Private Sub StammbAusg_HelpRequested(ByVal sender As System.Object, _
            ByVal hlpevent As System.Windows.Forms.HelpEventArgs) _
            Handles Me.HelpRequested
        ' Reuses the basic help handler. Setting Handled keeps the help request from being passed
        ' on to parent controls.
        mnuHilfeGrund_Click(sender, hlpevent)
        hlpevent.Handled = True
    End Sub
    ' [F2] entspr. Aufruf des Std.-Dateidialoges
    Private Sub StammbAusg_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F2 opens the save dialog only while the RTF box has focus. From any other control it
        ' opens the Gedcom dialog.
        If e.KeyCode = Keys.F2 Then
            If tbRtfDatei.Focused Then 'SaveFileDialog1
                mnuDateiRtf_Click(Nothing, Nothing)
            Else 'OpenfileDialog1
                mnuDateiGedcom_Click(Nothing, Nothing)
            End If
        End If
    End Sub
    ' '?' bei Gedcom-Textbox ersetzt '...'
    Private Sub tbGedDatei_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbGedDatei.KeyPress
        ' Handled suppresses the typed "?" so it never reaches the path text. A confirmed dialog
        ' result then replaces the whole text.
        If e.KeyChar = "?" Then
            e.Handled() = True ' Ersetzung erfordert NICHT Leerz.!
            mnuDateiGedcom_Click(sender, Nothing)
        End If
    End Sub
    ' '?' bei rtf-Textbox ersetzt '...'
    Private Sub tbRtfDatei_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbRtfDatei.KeyPress
        If e.KeyChar = "?" Then
            e.Handled() = True ' Ersetzung erfordert NICHT Leerz.!
            mnuDateiRtf_Click(sender, Nothing)
        End If
    End Sub
    ' Umschalten auf Textausgabe
    Private Sub mnuTextformat_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles mnuTextformat.Click
        Dim tx, ps As String
        ' The check mark toggles. Switching back to RTF offers to change txt to rtf; switching to
        ' text first explains the effect and then offers rtf to txt. TestEndung does nothing
        ' unless the output path actually ends in the old extension.
        If mnuTextformat.Checked Then
            mnuTextformat.Checked = False
            ' Ausgabedatei auf rtf umschalten?
            TestEndung("txt", "rtf")
        Else
            mnuTextformat.Checked = True
            tx = "Diese Einstellung hat zur Folge, dass die Ausgabe "
            tx = tx & "entgegen dem Normalfall nicht im Rtf-Format, "
            tx = tx & "sondern im Textformat erfolgt. Sie wirkt sich "
            tx = tx & "nur bei Ausgabe einer gemeinsamen Gesamtseite, "
            tx = tx & "nicht jedoch bei seitenweiser Ausgabe aus." & vbCrLf
            tx = tx & "Der Benutzer der Textdatei muss dann selbst eine "
            tx = tx & "nichtproportionale Schriftart auswählen, die "
            tx = tx & "Liniengraphikzeichen und Umlaute im ausgewählten "
            tx = tx & "Code enthält beziehungsweise verwendet."
            ps = "Änderung des Ausgabeformates"
            MsgBox(tx, MsgBoxStyle.OkOnly, ps)
            ' Ausgabedatei auf txt umschalten?
            TestEndung("rtf", "txt")
        End If
    End Sub
    ' Unicode als Text-Kodierung
    Private Sub mnuUnicode_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles mnuUnicode.Click
        ' Unicode and Ascii act as a pair of exclusive options, and clicking the item that is
        ' already checked changes nothing.
        If Not mnuUnicode.Checked Then
            mnuUnicode.Checked = True
            mnuAscii.Checked = False
        End If
    End Sub
    ' Ascii als Text-Kodierung
    Private Sub mnuAscii_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles mnuAscii.Click
        Dim tx, ti As String
        If Not mnuAscii.Checked Then
            mnuAscii.Checked = True
            ' The warning appears only when switching away from Unicode, not when neither option
            ' was checked.
            If mnuUnicode.Checked Then
                tx = "Diese Einstellung ist für ältere Betriebssysteme "
                tx = tx & "vorgesehen, deren Texteditoren "
                tx = tx & "Unicode nicht unterstützen. " & vbCrLf
                tx = tx & "Die Einstellung wirkt sich nur bei Ausgabe einer "
                tx = tx & "gemeinsamen Gesamtseite, nicht jedoch bei "
                tx = tx & "seitenweiser Ausgabe aus. "
                ti = "Änderung des Ausgabeformates"
                MsgBox(tx, MsgBoxStyle.OkOnly, ti)
            End If
            mnuUnicode.Checked = False
        End If
    End Sub
    ' Ändert ggf. die Extension von vorh auf neu
    Public Sub TestEndung(ByVal vorh As String, ByVal neu As String)
        ' Handles only three-letter extensions, and neu must have at least three characters. A
        ' length of at least 5 guarantees one character before ".xxx". The comparison with vorh
        ' ignores case, and the new extension copies the case pattern of the old one. Example:
        ' "Baum.RTF" with vorh "rtf" and neu "txt" gives rtfEndg "RTF" and neuEndg "TXT", while
        ' "Baum.Rtf" would give "Txt".
        Dim uc1, uc2 As Char
        Dim antw As DialogResult
        Dim ln, k As Integer
        Dim rtfPf, rtfEndg, neuEndg As String
        rtfPf = tbRtfDatei.Text.Trim
        ln = rtfPf.Length
        If ln < 5 Then Exit Sub
        If rtfPf.Substring(ln - 4, 1) <> "." Then
            Exit Sub
        Else 'Pkt
            rtfEndg = rtfPf.Substring(ln - 3)
            If rtfEndg.ToUpper <> vorh.ToUpper Then
                Exit Sub
            Else
                ' Grosschreiben nach neuEndg übertragen
                neuEndg = ""
                For k = 0 To 2
                    uc1 = rtfEndg.ToCharArray()(k)
                    uc2 = neu.ToCharArray()(k)
                    If Char.IsUpper(uc1) Then
                        uc2 = Char.ToUpper(uc2)
                    Else
                        uc2 = Char.ToLower(uc2)
                    End If
                    neuEndg = neuEndg & uc2
                Next
                rtfPf = "Soll die Datei-Namenserweiterung der " & _
                    "Ausgabedatei von '" & rtfEndg & "' auf '" & _
                    neuEndg & "' geändert werden?"
                antw = MsgBox(rtfPf, MsgBoxStyle.YesNo + _
                    MsgBoxStyle.Exclamation, "Dateierweiterung anpassen")
                If antw = DialogResult.Yes Then
                    ' The path is read again and only its last three characters are replaced, so
                    ' everything up to and including the dot is kept.
                    rtfPf = tbRtfDatei.Text.Trim
                    ln = rtfPf.Length
                    rtfPf = rtfPf.Substring(0, ln - 3) & neuEndg
                    tbRtfDatei.Text = rtfPf
                End If
            End If
        End If
    End Sub
    Private Sub mnuHilfeGrund_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles mnuHilfeGrund.Click
        Dim abt, kap As String
        ' Grundfunktion
        abt = "Grundfunktion"
        ' Each help handler looks up an RTF text in rm under the prefix "Ausg_" or "Beide_" plus
        ' the section name. It shows the text in a new non-modal FormHilfe and scales the window
        ' for that section. Here the height is halved and the width reduced to 70 percent.
        kap = rm.GetString("Ausg_" & abt)
        Dim hlp As New FormHilfe
        hlp.Text = "Stammbaum-Ausgabe, " & abt
        hlp.Height = hlp.Height * 0.5
        hlp.Width = hlp.Width * 0.7
        hlp.rtfHilfe.Rtf = kap
        hlp.Show()
    End Sub
    Private Sub mnuHilfeOberfl_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles mnuHilfeOberfl.Click
        Dim abt, kap As String
        ' Oberfläche
        abt = "Oberfläche"
        ' The "Beide_" prefix selects a different resource key than the "Ausg_" texts. Only the
        ' height is halved here.
        kap = rm.GetString("Beide_" & abt)
        Dim hlp As New FormHilfe
        hlp.Text = "Stammbaum-Ausgabe, " & abt
        hlp.Height = hlp.Height * 0.5
        hlp.rtfHilfe.Rtf = kap
        hlp.Show()
    End Sub
    Private Sub mnuHilfeBedien_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles mnuHilfeBedien.Click
        Dim abt, kap As String
        ' Bedienung
        abt = "Bedienung"
        kap = rm.GetString("Ausg_" & abt)
        Dim hlp As New FormHilfe
        hlp.Text = "Stammbaum-Ausgabe, " & abt
        ' The height grows by a fifth and the width is kept.
        hlp.Height *= 1.2
        hlp.rtfHilfe.Rtf = kap
        hlp.Show()
    End Sub
    Private Sub mnuHilfeSeitenw_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles mnuHilfeSeitenw.Click
        Dim abt, kap As String
        ' seitenweise
        abt = "seitenweise"
        kap = rm.GetString("Ausg_" & abt)
        Dim hlp As New FormHilfe
        hlp.Text = "Stammbaum-Ausgabe, " & abt
        ' The window keeps the default size of FormHilfe.
        hlp.rtfHilfe.Rtf = kap
        hlp.Show()
    End Sub
    Private Sub mnuHilfeTech_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles mnuHilfeTech.Click
        Dim abt, kap As String
        ' technische Details
        abt = "technische Details"
        kap = rm.GetString("Ausg_" & abt)
        Dim hlp As New FormHilfe
        hlp.Text = "Stammbaum-Ausgabe, " & abt
        hlp.Height = hlp.Height * 1.1
        hlp.rtfHilfe.Rtf = kap
        hlp.Show()
    End Sub
    Private Sub mnuHilfeGebListe_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles mnuHilfeGebListe.Click
        Dim abt, kap As String
        ' Geburtstagsliste
        abt = "Geburtstagsliste"
        kap = rm.GetString("Beide_" & abt)
        Dim hlp As New FormHilfe
        hlp.Text = "Stammbaum-Ausgabe, " & abt
        ' Both dimensions are halved.
        hlp.Height /= 2
        hlp.Width /= 2
        hlp.rtfHilfe.Rtf = kap
        hlp.Show()
    End Sub
    Private Sub mnuHilfePListen_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles mnuHilfePListen.Click
        Dim abt, kap As String
        ' Personenlisten 
        abt = "Personenlisten"
        kap = rm.GetString("Ausg_" & abt)
        Dim hlp As New FormHilfe
        hlp.Text = "Stammbaum-Ausgabe, " & abt
        hlp.Height /= 1.5
        hlp.Width /= 1.5
        hlp.rtfHilfe.Rtf = kap
        hlp.Show()
    End Sub
    Private Sub mnuHilfeVerw_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles mnuHilfeVerw.Click
        Dim abt, kap As String
        ' Verwandtschaft
        abt = "Verwandtschaft"
        kap = rm.GetString("Ausg_" & abt)
        Dim hlp As New FormHilfe
        hlp.Text = "Stammbaum-Ausgabe, " & abt
        hlp.Height = hlp.Height * 2 / 3
        hlp.Width = hlp.Width * 2 / 3
        hlp.rtfHilfe.Rtf = kap
        hlp.Show()
    End Sub
    Private Sub mnuHilfeTeilbaum_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles mnuHilfeTeilbaum.Click
        Dim abt, kap As String
        ' Teilbaum
        abt = "Teilbaum"
        kap = rm.GetString("Beide_" & abt)
        Dim hlp As New FormHilfe
        hlp.Text = "Stammbaum-Ausgabe, " & abt
        hlp.Height /= 1.5
        hlp.Width /= 1.5
        hlp.rtfHilfe.Rtf = kap
        hlp.Show()
    End Sub
    Private Sub mnuInfoUeber_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles mnuInfoUeber.Click

        Dim frmInfoUeber As New FormInfoUeber()
        ' ShowDialog makes the info window modal, unlike the help windows.
        frmInfoUeber.ShowDialog()
    End Sub
    Private Sub btnEinlesen_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles btnEinlesen.Click
        Dim fk As Boolean
        Dim anz, anzSpalten, anzPers As Integer
        Dim pnr, ix, fa As Integer
        Dim st As String
        Dim s(1) As String
        ' Before reading, everything that depends on processed data is disabled and rdGemeinsam is
        ' checked. A failed read therefore leaves no start options from the previous data.
        verarbeitet = False
        cbStartpers.Enabled = False
        rdEinfach.Enabled = False
        rdKomfort.Enabled = False
        rdGemeinsam.Enabled = False
        rdSeitweise.Enabled = False
        rdGemeinsam.Checked = True
        btnStart.Enabled = False
        mnuVerarbPers.Enabled = False
        mnuVerw2Pers.Enabled = False
        mnuVerw2Weg.Enabled = False
        mnuBegrenz.Checked = False
        ReDim ausschluesse(-1)
        LabelFortschr.Text = "Datei wird eingelesen"
        LabelFortschr.Visible = True
        ' DoEvents lets the label repaint before the long read blocks the UI thread.
        Application.DoEvents()
        Cursor = Cursors.WaitCursor
        fehlertext = ""
        ' The first pass uses False. An error returns True and leaves its text in fehlertext,
        ' which was cleared just before.
        fk = Lesen(False)
        If fk Then ' Fehler-Meldung in Lesen()
            Cursor = Cursors.Default
            LabelFortschr.Visible = False
            ' Each error exit restores the cursor, hides the label and moves focus back before
            ' returning.
            MsgBox("Fehler " & fehlertext)
            btnEinlesen.Focus()
            Exit Sub
        End If
        fk = Lesen(True) ' noch mal, diesmal mit Eintrag ins Array !
        LeerFamilienWeg()
        ' 'prs' und 'familien' auf Konsistenz pruefen
        fk = pruefen()
        If fk Then ' Fehler-Meldung in pruefen()
            Cursor = Cursors.Default
            LabelFortschr.Visible = False
            MsgBox("Fehler " & fehlertext)
            btnEinlesen.Focus()
            Exit Sub
        End If
        ' anzPers leaves out prs(0), which never holds a person. Fewer than 3 columns means there
        ' is no column 2, the first child column.
        anz = familien.GetLength(0)
        anzSpalten = familien.GetLength(1)
        anzPers = prs.Length - 1
        If anz < 1 Or anzPers < 1 Then
            Cursor = Cursors.Default
            LabelFortschr.Visible = False
            MsgBox("keine Daten vorhanden")
            tbGedDatei.Focus()
            Exit Sub
        End If
        If anzSpalten < 3 Then ' Index 0 bis 2
            ' Partnerzeilen immer vorhanden
            ' mindestens 1 Kind muss vorhand.
            Cursor = Cursors.Default
            LabelFortschr.Visible = False
            MsgBox("keine Kinder vorhanden")
            tbGedDatei.Focus()
            Exit Sub
        End If
        NamenLaengeAnpassen()
        ' alle Familien als Text ausgeben
        LabelFortschr.Text = "Familien werden dargestellt"
        Application.DoEvents()
        pgrFortschritt.Value = 0
        pgrFortschritt.Maximum = anz
        pgrFortschritt.Visible = True
        ReDim s(1)
        s(0) = "Einzeldarstellung der " + CStr(anz) _
            + " eingelesenen Familien mit " + CStr(anzPers) _
            + " Personen"
        s(1) = ""
        rtfVorschau.Clear()
        rtfVorschau.Lines = s ' erste Textzeile einfügen
        ' Layout is suspended while all families are appended and resumed afterwards. The progress
        ' bar steps once per family.
        rtfVorschau.SuspendLayout() ' fürs Update beschleunigen
        For fa = 0 To anz - 1
            pgrFortschritt.Value = fa + 1
            Application.DoEvents()
            FamilieDarstellen(fa)
        Next
        rtfVorschau.PerformLayout() ' Zeichnen aktivieren
        rtfVorschau.ResumeLayout()
        ' Startpersonen-ComboBox füllen
        cbStartpers.Items.Clear()
        ' Sorting stays off while the items are added and is switched on once at the end, so the
        ' entries are sorted after all are present.
        cbStartpers.Sorted = False
        cbStartpers.SuspendLayout()
        LabelFortschr.Text = "Startpersonen werden aufbereitet"
        Application.DoEvents()
        pgrFortschritt.Value = 0
        pgrFortschritt.Maximum = prs.Length - 1
        For pnr = 1 To prs.Length - 1
            pgrFortschritt.Value = pnr
            Application.DoEvents()
            st = prs(pnr).famname.Trim & ", " & prs(pnr).vorname.Trim
            st = st & " (" & pnr.ToString & ")"
            cbStartpers.Items.Add(st)
        Next
        pgrFortschritt.Visible = False
        LabelFortschr.Text = "Startperson-Combobox wird sortiert"
        Application.DoEvents()
        cbStartpers.Sorted = True
        cbStartpers.ResumeLayout()
        LabelFortschr.Visible = False

        ' After sorting, person 1 is no longer at index 0, so its entry is found by the suffix
        ' "(1)". "(11)" does not match, because its last three characters are "11)". If no entry
        ' matches, nothing is selected.
        For ix = 0 To cbStartpers.Items.Count - 1
            st = cbStartpers.Items.Item(ix)
            If st.EndsWith("(1)") Then
                cbStartpers.SelectedIndex = ix
                Exit For
            End If
        Next
        Cursor = Cursors.Default

        ' Stammbaumverarb nur darstellen.
        rdEinfach.Enabled = True
        rdKomfort.Enabled = True
        cbStartpers.Enabled = True
        ' rdGemeinsam and rdSeitweise stay disabled at this point.
        btnStart.Enabled = True
        btnStart.Focus()
    End Sub
    ' 'familien'-Array aufgebaut, 'prs'-Array eingelesen.
    Public Sub NamenLaengeAnpassen()
        ' Makes the three display lines of each person (family name, first name, life dates)
        ' equally wide by centering them with spaces on the widest. A first name longer than both
        ' UpDown1.Value and the family name is shortened first. Family names and life dates are
        ' never shortened.
        Dim l0, l1, l2, l3 As Integer
        Dim prsLaenge As Integer = prs.Length - 1
        Dim lr As Integer
        Dim prx As Integer
        Dim lu As Integer
        Dim st As String
        Dim p1 As Person
        Dim namenLaenge As Integer
        namenLaenge = UpDown1.Value

        ' Längen, jeweils die größte aufnehmen
        For prx = 1 To prsLaenge
            p1 = prs(prx)
            l1 = p1.famname.Length
            l2 = p1.vorname.Length
            ' Life dates are trimmed before measuring. Names are measured as stored, including any
            ' padding left by an earlier call.
            p1.lebdaten = p1.lebdaten.Trim
            l3 = p1.lebdaten.Length
            ' Example with UpDown1 at 8: "Vogt" (4) and "Friedrich" (9) give l2 = Max(4, 8) = 8,
            ' so the first name becomes "Friedric".
            If l2 > namenLaenge And l2 > l1 Then
                l2 = System.Math.Max(l1, namenLaenge)
                p1.vorname = p1.vorname.Substring(0, l2)
            End If
            l0 = System.Math.Max(l1, l2) ' l0 und l3 bleiben ganz
            l0 = System.Math.Max(l0, l3)
            ' Auf größte Länge 'l0' auffüllen   
            If l0 > l1 Then
                ' An odd surplus puts the extra space on the right. "Vogt" in a width of 9 gets lu
                ' = 2 and lr = 3.
                lu = Math.Truncate((l0 - l1) / 2)
                lr = l0 - l1 - lu
                st = New String(" "c, lu)
                p1.famname = st & p1.famname
                st = New String(" "c, lr)
                p1.famname = p1.famname & st
            End If
            If l0 > l2 Then
                lu = Math.Truncate((l0 - l2) / 2)
                lr = l0 - l2 - lu
                st = New String(" "c, lu)
                p1.vorname = st & p1.vorname
                st = New String(" "c, lr)
                p1.vorname = p1.vorname & st
            End If
            If l0 > l3 Then
                lu = Math.Truncate((l0 - l3) / 2)
                lr = l0 - l3 - lu
                st = New String(" "c, lu)
                p1.lebdaten = st & p1.lebdaten
                st = New String(" "c, lr)
                p1.lebdaten = p1.lebdaten & st
            End If
            ' lokale Person-Var. wieder in prs-Array einsetzen
            prs(prx) = p1
        Next ' prx
    End Sub
    ' Start der Stammbaum-Verarbeitung
    Private Sub btnStart_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles btnStart.Click

        Dim bearb As Boolean
        Dim anzFam, letztPers, p0, ix, x, startPers As Integer
        Dim st As String
        Dim s(1) As String
        ' Arrays initialisieren, startpers aufs Array verw, anzeigen
        ' verwSchaft(f, z, s) enthält den 1. Stammbaum nach zwei familien,
        '   mit zugehörigem Partner. f = Verw.ebene, z = Zeileindex
        '   und s = Spaltenindex
        letztPers = prs.Length - 1 ' Letzter definierter 'prs'-Index
        ' All per-person arrays are sized by the last prs index, so a prs index addresses them
        ' directly. bearbFamilien gets one slot per family row.
        anzFam = familien.GetLength(0) - 1 ' letzter Fam-Index
        ReDim verwSchaft(0, 0, 0)
        ReDim bearbFamilien(anzFam)
        ' Obj.array, wird erweitert, jede Person kommt einmal vor,
        ' entspricht prs()-Array-Index
        ReDim bearbPers(letztPers) ' mit letztem prs-Array-Index
        ReDim bearbPersErled(letztPers)
        ReDim koord(letztPers, 2)
        ' Column 2 of koord starts at -2 for every person, and only the start person is set to 0
        ' below.
        For ix = 0 To letztPers
            koord(ix, 2) = -2
        Next
        ' partSchaft(., 0) entspricht einer Partner-Verw.kette
        ReDim partSchaft(-1, 2)
        '-----------------------------------------------------------------
        ' doppPers() enthält doppelt vorkommende Personen
        ReDim doppPers(-1, 3)
        ReDim partKetten(-1)
        '-----------------------------------------------------------------
        ' Im Verwandtschaft-Array (VWA) verw.Werte eintragen.
        st = CStr(cbStartpers.SelectedItem)
        ' Reverses the combo entry format. "Lindner, Wilhelm (1)" has its last "(" at index 17 and
        ' a length of 20, so Substring(18, 1) yields "1". A "(" inside a name does no harm,
        ' because only the last one is used.
        p0 = st.LastIndexOf("(")
        x = st.Length
        st = st.Substring(p0 + 1, x - p0 - 2)
        startPers = Int32.Parse(st)
        ' The start person becomes level 0, row 0, column 0 and the first entry of bearbPers.
        verwSchaft(0, 0, 0) = startPers
        bearbPers(0) = startPers
        koord(startPers, 0) = 0 ' Verw.ebene
        koord(startPers, 1) = 0 ' Zeileindex
        koord(startPers, 2) = 0 ' Spaltenindex
        ' 'VWA' ist für neue Familien um eine Ebene erweiterbar.
        ' bearbFamilien() wird mit jeder Verw.ebene einen Eintrag
        ' mehr enthalten.
        ' jeweils Index 'Anzahl der bearb. Familien', identisch mit der
        ' Index-Spalte der Familien-Verarbeitung. Anfangswert 0
        'familien(n, m), mit familien(n, 2) Eltern von familien(n, 0),
        ' familien(n, 1) Kind verheiratet mit familien(n, 2), etc.

        ' Familien bearbeiten, verschakteln, vgl. Endfassung ab Frankfurt
        ' VW-Schachtelung, 'partSchaft' erw. um jeweils 'Anzahl der bearb.
        ' Familien' neue Elemente , partSchaft(., 0) identisch mit jeweiliger
        ' Anfangsperson in 'VW-Schachtelung'
        LabelFortschr.Text = "Familien werden bearbeitet"
        LabelFortschr.Visible = True
        Cursor = Cursors.WaitCursor
        Application.DoEvents()
        pgrFortschritt.Value = 0
        pgrFortschritt.Maximum = familien.GetLength(0)
        pgrFortschritt.Visible = True
        bearb = True
        famFortschr = 0
        ' FamilieBearbeiten is called repeatedly until it returns False. famFortschr is reset
        ' above and read for the bar before each call.
        Do While bearb
            pgrFortschritt.Value = famFortschr
            Application.DoEvents()
            bearb = FamilieBearbeiten()
        Loop
        pgrFortschritt.Visible = False
        ' Sorting and the two checks run once, after all families have been processed.
        PartSchaftSortieren()
        kontrollPruef()
        kontrollZaehl()
        LabelFortschr.Visible = False

        ' Zahl der nicht-erledigten Personen ermitteln
        anzFam = bearbPersErled.Length - 1
        For p0 = 0 To anzFam
            If Not bearbPersErled(p0) Then Exit For
        Next
        If p0 < anzFam Then
            st = "nur " & p0 & " von " & letztPers & " Personen sind " _
                & "bearbeitet worden"
            MsgBox(st, MsgBoxStyle.OkOnly, "Warnung")
        End If
        ' Colour step per relationship level: with 5 levels, 255 / 5 = 51.
        farbDiff = 255 / verwSchaft.GetLength(0)  ' Anz. Verw.ebenen !

        verarbeitet = True
        Cursor = Cursors.Default
        ' Re-runs both radio handlers now that verarbeitet is True.
        rdEinfach_CheckedChanged(Nothing, Nothing)
        rdKomfort_CheckedChanged(Nothing, Nothing)
        ' mnuVerw2Weg is enabled only when doppPers has at least one row.
        If Not doppPers.Length = 0 Then _
            mnuVerw2Weg.Enabled = True
        mnuVerarbPers.Enabled = True
        mnuVerw2Pers.Enabled = True
        btnSpeichern.Enabled = True
        btnSpeichern.Focus()
        rtfVorschau.ZoomFactor = zoomFakt
        AuswahlPersBelegen() ' Personenliste für Personenlisten
    End Sub ' btnStart_Click

    ' Personenliste für 'Personenlisten anzeigen...' 
    ' sortieren und füllen
    Public Sub AuswahlPersBelegen()
        Dim ku, li, su As Integer
        Dim ob As String

        Dim akt As Person
        ' arr has one slot per bearbPers entry. A 0 entry ends the filled part, since prs index 0
        ' is never a person, and the slots after it stay Nothing. Each string includes the birth
        ' date, so equal names still sort apart.
        Dim arr(bearbPers.Length - 1) As String
        For ku = 0 To bearbPers.Length - 1
            li = bearbPers(ku)
            If li = 0 Then Exit For ' erste unbesetzte Pos ist Endezeichen
            akt = prs(li)
            arr(ku) = akt.famname.Trim & _
                ", " & akt.vorname.Trim & ", " & akt.gebdatum
        Next ' ku
        ' ku is the number of filled entries, or bearbPers.Length if no 0 was found.
        ReDim AuswahlPersonen(ku - 1) ' mit Index 0
        ' Selection sort: each pass scans arr for the smallest remaining string, copies the
        ' matching bearbPers index and blanks that slot. AuswahlPersonen thus holds prs indices in
        ' name order. Example: "Vogt, Monika, …" and "Brandt, Sabine, …" put Brandt first.
        For li = 0 To AuswahlPersonen.Length - 1
            ob = Nothing
            su = -1
            For ku = 0 To arr.Length - 1
                ' The Nothing checks skip slots already taken or never filled. ob = Nothing makes
                ' each pass start from the first remaining string.
                If arr(ku) <> Nothing Then
                    If ob = Nothing Then
                        ob = arr(ku)
                        su = ku
                    End If
                    If arr(ku) < ob Then
                        ob = arr(ku)
                        su = ku
                    End If
                End If
            Next ' ku
            ' If no string remains, the loop stops early and the later slots stay 0.
            If su = -1 Then Exit For ' SicherheitsVorkehrung
            arr(su) = Nothing ' aus Quellarray entfernen
            AuswahlPersonen(li) = bearbPers(su)
        Next ' li + 1
    End Sub ' AuswahlPersBelegen

End Class
