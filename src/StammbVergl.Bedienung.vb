' Event handlers of the family-tree comparison form drive a stepwise workflow: picking two GEDCOM
' files and the output files through shared open and save dialogs, reading and checking both
' files, assigning persons and families, and finally writing the differences. The shared field
' schritt records progress: 0 after load, 1 after both files are read, 2 after person assignment,
' and the TextChanged handlers consult it to enable the fix-assignment and save buttons. Each
' GEDCOM file passes through Lesen twice, first with Nothing arrays to fill the counts in anz and
' then with arrays sized from those counts. Help menu items fetch RTF text through the resource
' manager rm, which Load must create first, and show it in a non-modal FormHilfe window.
Imports System.Text

Partial Public Class StammbVergl
    Inherits System.Windows.Forms.Form

    Private Sub StammbVergl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' fortsetzen starts False here, so closing through mnuEnde or the window frame leaves it
        ' False; only btnEnde and mnuAusgabe set it True before closing.
        fortsetzen = False

        ' Position des Abbruch-Button anpassen

        btnEnde.Location = New Point(btnEnde.Location.X, btnEnde.Location.Y - 100)
        ' schritt immer auf 0 wenn neuee Datei einlsesen
        schritt = 0
        ' nicht zutreffende Buttons disablen

        Me.btnFixZuord.Enabled = False
        ' Everything that needs loaded data stays disabled until btnEinlesen_Click finishes
        ' reading both files and enables it step by step.
        Me.btnPersZuord.Enabled = False
        Me.btnFamZuord.Enabled = False
        Me.btnSpeichern.Enabled = False
        Me.btnSpeiGed.Enabled = False

        Me.btnZuord.Enabled = False
        Me.liste1.Enabled = False
        Me.liste2.Enabled = False
        Me.listeZus.Enabled = False
        Me.mnuSonderfkt.Enabled = False
        Me.mnuTeilbaum.Enabled = False

        ' Text für Button Zuordnen übernehmen

        textPersZuord = btnPersZuord.Text

        ' Ressource-Manager holen

        Dim a As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        ' rm must exist before any help handler runs, because every help handler calls
        ' rm.GetString without checking it.
        rm = New Resources.ResourceManager("StammbZubeh.Hilfe", a)

    End Sub

    ''' <summary>
    ''' Same effect as mnuAusgabe: marks the exit with fortsetzen = True, unlike mnuEnde, which
    ''' closes with the False value set in Load.
    ''' </summary>
    Private Sub btnEnde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEnde.Click
        fortsetzen = True
        Close()
    End Sub

    Private Sub mnuAusgabe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAusgabe.Click
        fortsetzen = True
        Close()
    End Sub

    Private Sub mnuEnde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEnde.Click
        Close()
    End Sub


    ''' <summary>
    ''' One OpenFileDialog1 instance serves several fields, so every property is set again on each
    ''' call rather than relying on an earlier setup. The current text pre-fills the dialog only if
    ''' IstPfadGueltig accepts it; otherwise the file name starts empty.
    ''' </summary>
    Private Sub mnuDatei1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDatei1.Click
        OpenFileDialog1.AddExtension = True
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.CheckPathExists = True
        OpenFileDialog1.DefaultExt = "ged"
        Dim pfad As String = tbGedDatei1.Text
        If IstPfadGueltig(pfad) Then OpenFileDialog1.FileName = pfad Else OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "Gedcom-Dateien|*.ged"
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.Title = "Auswahl der 1. zu vergleichenden Datei"
        Dim r As DialogResult = OpenFileDialog1.ShowDialog
        ' Only OK changes the text box, and Cancel keeps the old path. The assignment raises
        ' tbGedDatei1_TextChanged, which may enable btnEinlesen.
        If r = DialogResult.OK Then tbGedDatei1.Text = OpenFileDialog1.FileName
    End Sub

    Private Sub mnuDatei2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDatei2.Click
        OpenFileDialog1.AddExtension = True
        OpenFileDialog1.CheckFileExists = True
        OpenFileDialog1.CheckPathExists = True
        OpenFileDialog1.DefaultExt = "ged"
        Dim pfad As String = tbGedDatei2.Text
        If IstPfadGueltig(pfad) Then OpenFileDialog1.FileName = pfad Else OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "Gedcom-Dateien|*.ged"
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.Title = "Auswahl der 2. zu vergleichenden Datei"
        Dim r As DialogResult = OpenFileDialog1.ShowDialog
        If r = DialogResult.OK Then tbGedDatei2.Text = OpenFileDialog1.FileName
    End Sub

    ''' <summary>
    ''' Works like the GEDCOM pickers but for a text file of fixed person assignments.
    ''' </summary>
    Private Sub mnuDateiFix_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDateiFix.Click
        OpenFileDialog1.AddExtension = True
        ' A file that does not exist yet may be chosen, because btnFixZuord_Click creates it when
        ' it is missing.
        OpenFileDialog1.CheckFileExists = False 'wird angelegt zur Nachbearbeitung
        OpenFileDialog1.CheckPathExists = True
        OpenFileDialog1.DefaultExt = "txt"
        Dim pfad As String = tbFixZuord.Text
        If IstPfadGueltig(pfad) Then OpenFileDialog1.FileName = pfad Else OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "Textdateien|*.txt"
        OpenFileDialog1.RestoreDirectory = True
        OpenFileDialog1.Title = "Auswahl der Datei mit Personen-Zuordnungen"
        Dim r As DialogResult = OpenFileDialog1.ShowDialog
        If r = DialogResult.OK Then tbFixZuord.Text = OpenFileDialog1.FileName
    End Sub

    ''' <summary>
    ''' Uses the save dialog, so the chosen difference file need not exist. Setting tbDiffDatei
    ''' raises its TextChanged, which enables btnSpeichern only from step 2 on.
    ''' </summary>
    Private Sub mnuDateiErg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDateiErg.Click
        SaveFileDialog1.AddExtension = True
        SaveFileDialog1.CheckFileExists = False
        SaveFileDialog1.CheckPathExists = True
        SaveFileDialog1.DefaultExt = "txt"
        Dim pfad As String = tbDiffDatei.Text
        If IstPfadGueltig(pfad) Then SaveFileDialog1.FileName = pfad Else SaveFileDialog1.FileName = ""
        SaveFileDialog1.Filter = "Textdateien|*.txt"
        SaveFileDialog1.RestoreDirectory = True
        SaveFileDialog1.Title = "Auswahl der Datei, in die die Unterschiede ausgegeben werden sollen"
        Dim r As DialogResult = SaveFileDialog1.ShowDialog()
        If r = DialogResult.OK Then tbDiffDatei.Text = SaveFileDialog1.FileName
    End Sub


    ''' <summary>
    ''' Same pattern as mnuDateiErg_Click, but for the GEDCOM-format difference output. Its
    ''' TextChanged handler gates btnSpeiGed.
    ''' </summary>
    Private Sub mnuDateiDiffGed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDateiDiffGed.Click
        SaveFileDialog1.AddExtension = True
        SaveFileDialog1.CheckFileExists = False
        SaveFileDialog1.CheckPathExists = True
        SaveFileDialog1.DefaultExt = "ged"
        Dim pfad As String = tbDiffGed.Text
        If IstPfadGueltig(pfad) Then SaveFileDialog1.FileName = pfad Else SaveFileDialog1.FileName = ""
        SaveFileDialog1.Filter = "Gedcom-Dateien|*.ged"
        SaveFileDialog1.RestoreDirectory = True
        SaveFileDialog1.Title = "Auswahl der Datei für die Unterschiede im Gedcom-Format"
        Dim r As DialogResult = SaveFileDialog1.ShowDialog()
        If r = DialogResult.OK Then tbDiffGed.Text = SaveFileDialog1.FileName
    End Sub

    ''' <summary>
    ''' F2 opens the dialog that belongs to the focused path box. For any other focus, including
    ''' tbGedDatei1 itself, it falls back to the first GEDCOM file.
    ''' </summary>
    Private Sub StammbVergl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F2 Then
            If tbGedDatei2.Focused Then
                mnuDatei2_Click(Nothing, Nothing)
            ElseIf tbFixZuord.Focused Then
                mnuDateiFix_Click(Nothing, Nothing)
            ElseIf tbDiffDatei.Focused Then
                mnuDateiErg_Click(Nothing, Nothing)
            ElseIf tbDiffGed.Focused Then
                mnuDateiDiffGed_Click(Nothing, Nothing)
            Else
                mnuDatei1_Click(Nothing, Nothing)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The character tested here opens the file dialog instead of being typed. Setting Handled =
    ''' True keeps it out of the text box.
    ''' </summary>
    Private Sub tbGedDatei1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbGedDatei1.KeyPress
        Select Case e.KeyChar
            Case Microsoft.VisualBasic.ChrW(63)
                e.Handled = True
                mnuDatei1_Click(sender, Nothing)
        End Select
    End Sub

    ''' <summary>
    ''' Same shortcut as in tbGedDatei1_KeyPress, for the second GEDCOM file.
    ''' </summary>
    Private Sub tbGedDatei2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbGedDatei2.KeyPress
        Select Case e.KeyChar
            Case Microsoft.VisualBasic.ChrW(63)
                e.Handled = True
                mnuDatei2_Click(sender, Nothing)
        End Select
    End Sub

    ''' <summary>
    ''' Same shortcut, opening the dialog for the fix-assignment file.
    ''' </summary>
    Private Sub tbFixZuord_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbFixZuord.KeyPress
        Select Case e.KeyChar
            Case Microsoft.VisualBasic.ChrW(63)
                e.Handled = True
                mnuDateiFix_Click(sender, Nothing)
        End Select
    End Sub

    ''' <summary>
    ''' Same shortcut, opening the save dialog for the difference text file.
    ''' </summary>
    Private Sub tbDiffDatei_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbDiffDatei.KeyPress
        Select Case e.KeyChar
            Case Microsoft.VisualBasic.ChrW(63)
                e.Handled = True
                mnuDateiErg_Click(sender, Nothing)
        End Select
    End Sub

    ''' <summary>
    ''' Same shortcut, opening the save dialog for the GEDCOM difference file.
    ''' </summary>
    Private Sub tbDiffGed_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbDiffGed.KeyPress
        Select Case e.KeyChar
            Case Microsoft.VisualBasic.ChrW(63)
                e.Handled = True
                mnuDateiDiffGed_Click(sender, Nothing)
        End Select
    End Sub

    ''' <summary>
    ''' Shared by both GEDCOM path boxes: reading is possible only when both trimmed names are
    ''' non-empty. For example, a name of only blanks in the second box keeps btnEinlesen disabled.
    ''' </summary>
    Private Sub tbGedDatei1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbGedDatei1.TextChanged
        ' falls beide Dateien angegeben, kann eingelsen werden
        Dim btn As Boolean = False
        Dim tb As String
        tb = tbGedDatei1.Text.Trim
        If tb.Length > 0 Then
            tb = tbGedDatei2.Text.Trim
            If tb.Length > 0 Then btn = True
        End If
        Me.btnEinlesen.Enabled = btn
    End Sub

    Private Sub tbGedDatei2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbGedDatei2.TextChanged
        ' Delegates to the first box's handler so that both boxes apply one rule.
        tbGedDatei1_TextChanged(Nothing, Nothing)
    End Sub

    Private Sub tbFixZuord_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbFixZuord.TextChanged
        ' falls Dateiname angebeben kann eingelsen werden
        Dim btn As Boolean = False
        Dim tb As String
        tb = tbFixZuord.Text.Trim
        ' Requires schritt > 0, so the fix-assignment button stays off until both files have been
        ' read, even if a name is present. btnEinlesen_Click calls this handler again after
        ' reading to apply the rule.
        If schritt > 0 And tb.Length > 0 Then btn = True
        Me.btnFixZuord.Enabled = btn
    End Sub

    Private Sub tbDiffDatei_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbDiffDatei.TextChanged
        ' falls Dateiname angebeben kann gespeichert werden
        Dim btn As Boolean = False
        Dim tb As String
        tb = tbDiffDatei.Text.Trim
        ' Saving needs schritt >= 2, meaning person assignment has run at least once.
        ' btnPersZuord_Click re-runs this check after raising schritt.
        If schritt >= 2 And tb.Length > 0 Then btn = True
        Me.btnSpeichern.Enabled = btn
    End Sub

    Private Sub tbDiffGed_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbDiffGed.TextChanged
        ' falls Dateiname angebeben kann gespeichert werden
        Dim btn As Boolean = False
        Dim tb As String
        tb = tbDiffGed.Text.Trim
        ' Same step-2 rule as the text difference file, applied to btnSpeiGed.
        If schritt >= 2 And tb.Length > 0 Then btn = True
        Me.btnSpeiGed.Enabled = btn
    End Sub

#Region " Kontexthilfe "


    ''' <summary>
    ''' F1 anywhere on the form shows the basic-function help. Handled = True stops the request from
    ''' being processed further.
    ''' </summary>
    Private Sub StammbVergl_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        mnuHilfeVergl_Click(sender, hlpevent)
        hlpevent.Handled = True
    End Sub

    ''' <summary>
    ''' The resource key is the prefix "Vergl_" plus the topic, and the same topic string forms the
    ''' window title. Show is non-modal, so several help windows can be open at once.
    ''' </summary>
    Private Sub mnuHilfeVergl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHilfeVergl.Click
        Dim hilfe As String = "Grundfunktion"
        Dim text As String = rm.GetString("Vergl_" & hilfe)
        Dim f As New FormHilfe
        f.Text = "Stammbaum-Vergleich, " & hilfe
        f.rtfHilfe.Rtf = text
        f.Show()
    End Sub

    ''' <summary>
    ''' Uses the "Beide_" key prefix instead of "Vergl_" and halves the window height. CInt rounds
    ''' half to even, so a height of 401 becomes 200.
    ''' </summary>
    Private Sub mnuHilfeOberfl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHilfeOberfl.Click
        Dim hilfe As String = "Oberfläche"
        Dim text As String = rm.GetString("Beide_" & hilfe)
        Dim f As New FormHilfe
        f.Height = CInt(f.Height / 2)
        f.Text = "Stammbaum-Vergleich, " & hilfe
        f.rtfHilfe.Rtf = text
        f.Show()
    End Sub

    Private Sub mnuHilfeBedien_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHilfeBedien.Click
        ' The topic string is used as it stands both for the resource key and for the title. The
        ' window is enlarged to 140 % height and 110 % width.
        Dim hilfe As String = "Bedienhinung"
        Dim text As String = rm.GetString("Vergl_" & hilfe)
        Dim f As New FormHilfe
        f.Height = CInt(f.Height * 1.4)
        f.Width = CInt(f.Width * 1.1)
        f.Text = "Stammbaum-Vergleich, " & hilfe
        f.rtfHilfe.Rtf = text
        f.Show()
    End Sub

    ''' <summary>
    ''' The topic contains a slash, which becomes part of the resource key
    ''' "Vergl_Unterschiede/Gedcom".
    ''' </summary>
    Private Sub mnuHilfeVglGedcom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHilfeVglGedcom.Click
        Dim hilfe As String = "Unterschiede/Gedcom"
        Dim text As String = rm.GetString("Vergl_" & hilfe)
        Dim f As New FormHilfe
        f.Text = "Stammbaum-Vergleich, " & hilfe
        f.rtfHilfe.Rtf = text
        f.Show()
    End Sub

    ''' <summary>
    ''' Standard-size help window for the "technische Details" resource entry.
    ''' </summary>
    Private Sub mnuHilfeTech_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHilfeTech.Click
        Dim hilfe As String = "technische Details"
        Dim text As String = rm.GetString("Vergl_" & hilfe)
        Dim f As New FormHilfe
        f.Text = "Stammbaum-Vergleich, " & hilfe
        f.rtfHilfe.Rtf = text
        f.Show()
    End Sub

    ''' <summary>
    ''' Another "Beide_" entry, shown at half height and half width.
    ''' </summary>
    Private Sub mnuHilfeGebListe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHilfeGebListe.Click
        Dim hilfe As String = "Geburtstagsliste"
        Dim text As String = rm.GetString("Beide_" & hilfe)
        Dim f As New FormHilfe
        f.Text = "Stammbaum-Vergleich, " & hilfe
        f.Height = CInt(f.Height / 2)
        f.Width = CInt(f.Width / 2)
        f.rtfHilfe.Rtf = text
        f.Show()
    End Sub

    ''' <summary>
    ''' "Beide_" entry shown at two thirds of the default size, since dividing by 1.5 then rounding
    ''' with CInt gives that size.
    ''' </summary>
    Private Sub mnuHilfeTeilbaum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHilfeTeilbaum.Click
        Dim hilfe As String = "Teilbaum"
        Dim text As String = rm.GetString("Beide_" & hilfe)
        Dim f As New FormHilfe
        f.Text = "Stammbaum-Vergleich, " & hilfe
        f.Height = CInt(f.Height / 1.5)
        f.Width = CInt(f.Width / 1.5)
        f.rtfHilfe.Rtf = text
        f.Show()
    End Sub

#End Region

    ''' <summary>
    ''' ShowDialog is modal, so the form waits until the info box is closed.
    ''' </summary>
    Private Sub mnuInfoUeber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuInfoUeber.Click
        Dim dlg As New FormInfoUeber

        dlg.ShowDialog()
    End Sub

    Private Sub btnEinlesen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEinlesen.Click

        ' anz has indices 0 to 11 and is filled by the counting pass of Lesen. This handler reads
        ' index 0 for persons, 7 for families, 10 for notes and 11 for locations, and the same
        ' array is reused for the second file.
        Dim anz(11) As Integer
        Dim erg As Boolean

        LabelFortschr.Text = "Zählen Datei 1"
        LabelFortschr.Visible = True
        Application.DoEvents()
        ' Counting pass: the Nothing arrays let Lesen only count records into anz. Its Boolean
        ' result alone decides whether reading continues.
        erg = Lesen(tbGedDatei1.Text, anz, Nothing, Nothing, Nothing, Nothing)

        LabelFortschr.Visible = False

        ' Errors and warnings are shown even when erg is True; the handler stops only when Lesen
        ' returned False.
        If lesfehler.Length > 0 Then MsgBox(lesfehler, , "Fehler in 1. Datei")
        If leswarnen.Length > 0 Then MsgBox(leswarnen, , "Warnung für 1. Datei")

        If Not erg Then Exit Sub

        ' undef is reformatted with its counts and labels before display. If the reformatted text
        ' is empty, nothing is shown.
        If undef.Length > 0 Then undef = UndefAufbereiten(undef, undefAnz, undefBez)
        If undef.Length > 0 Then FehlAnzeig(undef, "Schlüssel undefiniert oder in unzulässigem Zusammenhang in 1. Datei")
        If doppel.Length > 0 Then FehlAnzeig(doppel, "doppelte Einträge in 1. Datei")


        ' ReDim takes an upper bound, so anz(0) = 50 gives 51 person slots (0 to 50). Later code
        ' recovers 50 again as Length - 1.
        ReDim personen1(0 + anz(0))
        ReDim familien1(0 + anz(7))
        ReDim notizen1(0 + anz(10))
        ReDim locaten1(0 + anz(11))

        LabelFortschr.Text = "Übernehmen Datei 1"
        LabelFortschr.Visible = True
        Application.DoEvents()
        ' Filling pass into the freshly sized arrays. The result is not checked again because the
        ' counting pass already succeeded.
        Lesen(tbGedDatei1.Text, anz, personen1, familien1, notizen1, locaten1)

        LabelFortschr.Text = "Prüfen Datei 1"
        Application.DoEvents()
        ' The Boolean argument tells LeerFamilienWarn which file is being checked. Family errors
        ' gathered in famfehl abort everything before the second file is read.
        LeerFamilienWarn(familien1, True)
        PruefenFam(personen1, familien1)
        LeerdatenFuellen(personen1, anz)

        LabelFortschr.Visible = False
        If famfehl.Length > 0 Then FehlAnzeig(famfehl, "Fehler in Familien")
        If famfehl.Length > 0 Then Exit Sub

        LabelFortschr.Text = "Zählen Datei 2"
        LabelFortschr.Visible = True
        Application.DoEvents()
        ' anz is overwritten by the second file's counts, so the first file's sizes survive only
        ' in the lengths of the arrays already allocated.
        erg = Lesen(tbGedDatei2.Text, anz, Nothing, Nothing, Nothing, Nothing)

        LabelFortschr.Visible = False

        If lesfehler.Length > 0 Then MsgBox(lesfehler, , "Fehler in 2. Datei")
        If leswarnen.Length > 0 Then MsgBox(leswarnen, , "Warnung für 2. Datei")
        If Not erg Then Exit Sub

        If undef.Length > 0 Then undef = UndefAufbereiten(undef, undefAnz, undefBez)
        If undef.Length > 0 Then FehlAnzeig(undef, "Schlüssel undefiniert oder in unzulässigem Zusammenhang in 2. Datei")
        If doppel.Length > 0 Then FehlAnzeig(doppel, "doppelte Einträge in 2. Datei")

        ' Same sizing rule as for file 1, now from the second file's counts.
        ReDim personen2(0 + anz(0))
        ReDim familien2(0 + anz(7))
        ReDim notizen2(0 + anz(10))
        ReDim locaten2(0 + anz(11))

        LabelFortschr.Text = "Übernehmen Datei 2"
        LabelFortschr.Visible = True
        Application.DoEvents()
        Lesen(tbGedDatei2.Text, anz, personen2, familien2, notizen2, locaten2)

        LabelFortschr.Text = "Prüfen Datei 2"
        Application.DoEvents()
        ' False marks the second file for LeerFamilienWarn. Family errors here also end the
        ' handler before any assignment tables are created.
        LeerFamilienWarn(familien2, False)
        PruefenFam(personen2, familien2)
        LeerdatenFuellen(personen2, anz)

        LabelFortschr.Visible = False
        If famfehl.Length > 0 Then FehlAnzeig(famfehl, "Fehler in Familien")
        If famfehl.Length > 0 Then Exit Sub

        ' Reservieren Tabelle für gefundene Zuordnungen

        Dim anz1, anz2 As Integer, ua As String

        ' A person array of length 1 holds only index 0, which counts as no data. The message
        ' picks the empty side: anz1 = 0 and anz2 = 12 gives the text for file 1.
        anz1 = personen1.Length - 1
        anz2 = personen2.Length - 1
        If anz1 < 1 Or anz2 < 1 Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            If anz1 < 1 And anz2 >= 1 Then ua = "Datei 1 enhält keine Daten"
            If anz2 < 1 And anz1 >= 1 Then ua = "Datei 2 enthält keine Daten"
            If anz2 < 1 And anz1 < 1 Then ua = "Die Dateien enthalten keine Daten"
            MsgBox(ua)
            Exit Sub
        End If
        ' The person assignment table gets one row for each person of both files plus one, each
        ' with two columns. The count of used rows, anzZuordP, restarts at 0.
        ReDim zuordP(anz1 + anz2, 1)
        anzZuordP = 0

        anz1 = familien1.Length - 1
        anz2 = familien2.Length - 1
        ' Families get the same sizing, but no check for empty family arrays is made first.
        ReDim zuordF(anz1 + anz2, 1)
        anzZuordF = 0

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        LabelFortschr.Text = "Sortieren Datei 1"
        LabelFortschr.Visible = True
        Application.DoEvents()
        ' Both files are sorted before notes, locations and duplicate names are substituted.
        Sortieren(personen1, familien1)
        LabelFortschr.Text = "Sortieren Datei 2"
        Application.DoEvents()
        Sortieren(personen2, familien2)
        LabelFortschr.Visible = False

        ' persname undefs substituieren und Notizen ersetzen

        NotizenSubstPe(personen1, notizen1)
        ' notfehl is checked right after each substitution call, so each message names the file
        ' and record kind just processed.
        If notfehl.Length > 0 Then FehlAnzeig(notfehl, "undef. Pers-Notizen in 1. Datei")
        NotizenSubstPe(personen2, notizen2)
        If notfehl.Length > 0 Then FehlAnzeig(notfehl, "undef. Pers-Notizen in 2. Datei")

        NotizenSubstFa(familien1, notizen1)
        If notfehl.Length > 0 Then FehlAnzeig(notfehl, "undef. Fam-Notizen in 1. Datei")
        NotizenSubstFa(familien2, notizen2)
        If notfehl.Length > 0 Then FehlAnzeig(notfehl, "undef. Fam-Notizen in 2. Datei")

        NotizenSubstLo(locaten1, notizen1)
        If notfehl.Length > 0 Then FehlAnzeig(notfehl, "undef. Loca-Notizen in 1. Datei")
        NotizenSubstLo(locaten2, notizen2)
        If notfehl.Length > 0 Then FehlAnzeig(notfehl, "undef. Loca-Notizen in 2. Datei")


        ' Locations are substituted after the notes, and the note array is passed in as well.
        LocatenSubst(personen1, familien1, locaten1, notizen1)
        If locfehl.Length > 0 Then FehlAnzeig(locfehl, "undef. Ortsangaben in 1. Datei")
        LocatenSubst(personen2, familien2, locaten2, notizen2)
        If locfehl.Length > 0 Then FehlAnzeig(locfehl, "undef. Ortsangaben in 2. Datei")

        ' persname gleich ist vorhanden, mehrfach mit unterschiedl kommentar aber falsch

        gleichnam1 = EindeutigMachen(personen1)
        ' The Length of the value returned by EindeutigMachen serves as the number of names made
        ' unique. It is kept in gleichnam1 and gleichnam2.
        anz1 = gleichnam1.Length
        gleichnam2 = EindeutigMachen(personen2)
        anz2 = gleichnam2.Length


        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' One combined message covers both files. With anz1 = 3 and anz2 = 0 it names only file 1,
        ' and no "und" is inserted.
        If anz1 > 0 Or anz2 > 0 Then
            ua = ""
            If anz1 > 0 Then ua &= anz1 & " Namen in Datei 1 "
            If anz1 > 0 And anz2 > 0 Then ua &= "und "
            If anz2 > 0 Then ua &= anz2 & " Namen in Datei 2 "
            ua &= " wurden durch Zusätze in der Form (a), "
            ua &= " (b), ... eindeutig gemacht"
            MsgBox(ua)
        End If
        ' Anzeigen refreshes the display with the data just loaded.
        Anzeigen()

        ' Step 1 means both files are read. The save buttons are disabled explicitly because an
        ' earlier run may have left them enabled at step 2.
        schritt = 1
        btnSpeichern.Enabled = False
        btnSpeiGed.Enabled = False

        ' setzen und disablen Buttons

        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' btnFixZuord geht wenn Fixzuordnung-Datei vorhanden, außerden kann btnPersZuord gehen
        '   geht wenn Fixzuordnung-Datei angegeben 
        tbFixZuord_TextChanged(Nothing, Nothing)
        ' Person and family assignment become possible immediately, and the person button gets
        ' back the caption saved in Load.
        btnPersZuord.Enabled = True
        btnFamZuord.Enabled = True
        btnPersZuord.Text = textPersZuord
        ' Focus goes to the fix-assignment button, whether or not the call above enabled it.
        btnFixZuord.Focus()

        ' und kopieren hin und her
        liste1.Enabled = True
        ' The lists become usable only now that both files are loaded.
        liste2.Enabled = True
        listeZus.Enabled = True

        ' Teilbaumliste
        mnuSonderfkt.Enabled = True

        '' Teilbaumausgabe wenn welche gefunden
        anz1 = StammbAusg.AuswahlPersonen.Length
        ' The partial-tree output is offered only if StammbAusg.AuswahlPersonen is non-empty and
        ' not longer than personen1.
        If anz1 > 0 And anz1 <= personen1.Length Then mnuTeilbaum.Enabled = True


    End Sub

    ''' <summary>
    ''' The FileInfo constructor throws on a malformed path, and the catch turns that into a
    ''' message. A well-formed path whose directory is missing is rejected separately.
    ''' </summary>
    Private Sub btnFixZuord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFixZuord.Click
        Dim f As System.IO.FileInfo
        Try
            f = New System.IO.FileInfo(tbFixZuord.Text)
            If Not f.Directory.Exists Then
                MsgBox("Es handelt sich um keinen gültigen Verzeichnisnamen.")
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox("Es handelt sich um keinen gültiger Datei-/Verzeichnisnamen.")
            Exit Sub
        End Try

        ' A missing file is created through Zuord_DateiErzeugen. An existing file is applied, and
        ' the display is refreshed only when ZuordDateiVornehmen returns True.
        If Not f.Exists Then
            ' Datei noch nicht vorhanden, also neu anlegen
            Zuord_DateiErzeugen(tbFixZuord.Text)
        Else
            If ZuordDateiVornehmen(tbFixZuord.Text) Then Anzeigen()
        End If

        ' Focus auf btnPersZuord verlegen
        btnPersZuord.Focus()
    End Sub


    ''' <summary>
    ''' At step 1 location matching runs before identity matching. The dialog branch is reached only
    ''' when schritt equals 2 at that point, and because schritt is set to 2 afterwards in every
    ''' case, later clicks open StammbVglAbw.
    ''' </summary>
    Private Sub btnPersZuord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPersZuord.Click
        If schritt = 1 Then ZuordnenOrte()
        If schritt = 1 Then ZuordnenIdent()

        If schritt = 2 Then
            'Zuordnungstabelle zu ändernder Personen analysieren
            Dim erg As DialogResult
            Dim f As New StammbVglAbw
            erg = f.ShowDialog
            ' Extended assignment runs only when the dialog ends with OK, and it receives the
            ' dialog instance with its selections.
            If erg = DialogResult.OK Then ZuordnenErweit(f)
        End If

        ' Reaching step 2 lets the two TextChanged calls below enable the save buttons for any
        ' output names already entered.
        schritt = 2
        Anzeigen()
        tbDiffDatei_TextChanged(Nothing, Nothing)
        tbDiffGed_TextChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Family assignment has no step check; the button is enabled once both files have been read.
    ''' </summary>
    Private Sub btnFamZuord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFamZuord.Click
        ZuordnenFamilien()
        Anzeigen()
    End Sub

    Private Sub btnSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSpeichern.Click
        Dim anz1 As Integer
        LabelFortschr.Text = "Unterschiede werden in Datei geschrieben"
        LabelFortschr.Visible = True
        Application.DoEvents()

        ' laepers, laevor and laegeb collect the longest surname, first name and birth date over
        ' both files. Persons whose persname equals Nothing are skipped, and in VB that also
        ' covers an empty string.
        laepers = 0
        laevor = 0
        laegeb = 0
        Dim p1 As person
        For Each p1 In personen1
            If p1.persname <> Nothing Then
                anz1 = p1.persname.Length
                If anz1 > laepers Then laepers = anz1
                anz1 = p1.vorname.Length
                If anz1 > laevor Then laevor = anz1
                If p1.gebdaten.datum <> Nothing Then
                    anz1 = p1.gebdaten.datum.Length
                    If anz1 > laegeb Then laegeb = anz1
                End If
            End If
        Next
        Dim p2 As person
        For Each p2 In personen2
            If p2.persname <> Nothing Then
                anz1 = p2.persname.Length
                If anz1 > laepers Then laepers = anz1
                anz1 = p2.vorname.Length
                If anz1 > laevor Then laevor = anz1
                If p2.gebdaten.datum <> Nothing Then
                    anz1 = p2.gebdaten.datum.Length
                    If anz1 > laegeb Then laegeb = anz1
                End If
            End If
        Next
        ' One column of padding is added to the name widths but not to the date width. For
        ' example, a longest surname of 12 characters gives laepers = 13.
        laepers += 1
        laevor += 1

        'Abweichungen ausgeben
        Try
            ' Any exception from Speichern produces only a generic message. The progress label is
            ' hidden whether saving worked or not.
            Speichern()
        Catch ex As Exception
            MsgBox("Fehler beim Speichern")
        End Try
        LabelFortschr.Visible = False
    End Sub
End Class
