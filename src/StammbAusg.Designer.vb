Option Strict On
Option Explicit On 

Imports System.Drawing.Printing

Partial Public Class StammbAusg : Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Be sure your added changes are not in the initialization code
    'Any changes you add in this section will be changed back!
    'Do not change the initialization code.

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.tbGedDatei = New System.Windows.Forms.TextBox
        Me.btnStart = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.rtfVorschau = New System.Windows.Forms.RichTextBox
        Me.btnEinlesen = New System.Windows.Forms.Button
        Me.cbStartpers = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnSpeichern = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbRtfDatei = New System.Windows.Forms.TextBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.rdEinfach = New System.Windows.Forms.RadioButton
        Me.rdKomfort = New System.Windows.Forms.RadioButton
        Me.TrackBar1 = New System.Windows.Forms.TrackBar
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.UpDown1 = New System.Windows.Forms.NumericUpDown
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuDatei = New System.Windows.Forms.MenuItem
        Me.mnuDateiGedcom = New System.Windows.Forms.MenuItem
        Me.mnuDateiRtf = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuVergl = New System.Windows.Forms.MenuItem
        Me.mnuEnde = New System.Windows.Forms.MenuItem
        Me.MenuHilfe = New System.Windows.Forms.MenuItem
        Me.mnuHilfeGrund = New System.Windows.Forms.MenuItem
        Me.mnuHilfeOberfl = New System.Windows.Forms.MenuItem
        Me.mnuHilfeBedien = New System.Windows.Forms.MenuItem
        Me.mnuHilfeSeitenw = New System.Windows.Forms.MenuItem
        Me.mnuHilfeVerw = New System.Windows.Forms.MenuItem
        Me.mnuHilfeGebListe = New System.Windows.Forms.MenuItem
        Me.mnuHilfeTech = New System.Windows.Forms.MenuItem
        Me.mnuInfoUeber = New System.Windows.Forms.MenuItem
        Me.MenuSonderfkt = New System.Windows.Forms.MenuItem
        Me.mnuGebListe = New System.Windows.Forms.MenuItem
        Me.mnuGebDatum = New System.Windows.Forms.MenuItem
        Me.mnuTodDatum = New System.Windows.Forms.MenuItem
        Me.mnuVerarbPers = New System.Windows.Forms.MenuItem
        Me.mnuVerw2Pers = New System.Windows.Forms.MenuItem
        Me.mnuVerw2Weg = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mnuTextformat = New System.Windows.Forms.MenuItem
        Me.mnuUnicode = New System.Windows.Forms.MenuItem
        Me.mnuAscii = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.mnuBegrenz = New System.Windows.Forms.MenuItem
        Me.rdGemeinsam = New System.Windows.Forms.RadioButton
        Me.rdSeitweise = New System.Windows.Forms.RadioButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btnEnde = New System.Windows.Forms.Button
        Me.LabelFortschr = New System.Windows.Forms.Label
        Me.pgrFortschritt = New System.Windows.Forms.ProgressBar
        Me.mnuHilfePListen = New System.Windows.Forms.MenuItem
        Me.mnuHilfeTeilbaum = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'tbGedDatei
        '
        Me.tbGedDatei.Location = New System.Drawing.Point(8, 16)
        Me.tbGedDatei.Name = "tbGedDatei"
        Me.tbGedDatei.Size = New System.Drawing.Size(168, 20)
        Me.tbGedDatei.TabIndex = 9
        Me.tbGedDatei.Text = ".\Beispiel1.ged"
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(568, 16)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(72, 24)
        Me.btnStart.TabIndex = 2
        Me.btnStart.Text = "Verarbeiten"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 16)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Gedcom-Datei:"
        '
        'rtfVorschau
        '
        Me.rtfVorschau.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtfVorschau.Location = New System.Drawing.Point(8, 96)
        Me.rtfVorschau.Name = "rtfVorschau"
        Me.rtfVorschau.Size = New System.Drawing.Size(632, 320)
        Me.rtfVorschau.TabIndex = 8
        Me.rtfVorschau.Text = ""
        Me.rtfVorschau.WordWrap = False
        '
        'btnEinlesen
        '
        Me.btnEinlesen.Location = New System.Drawing.Point(312, 16)
        Me.btnEinlesen.Name = "btnEinlesen"
        Me.btnEinlesen.Size = New System.Drawing.Size(72, 24)
        Me.btnEinlesen.TabIndex = 0
        Me.btnEinlesen.Text = "Einlesen"
        '
        'cbStartpers
        '
        Me.cbStartpers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbStartpers.Location = New System.Drawing.Point(392, 16)
        Me.cbStartpers.Name = "cbStartpers"
        Me.cbStartpers.Size = New System.Drawing.Size(168, 21)
        Me.cbStartpers.Sorted = True
        Me.cbStartpers.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(392, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 16)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Startperson:"
        '
        'btnSpeichern
        '
        Me.btnSpeichern.Location = New System.Drawing.Point(568, 56)
        Me.btnSpeichern.Name = "btnSpeichern"
        Me.btnSpeichern.Size = New System.Drawing.Size(72, 24)
        Me.btnSpeichern.TabIndex = 7
        Me.btnSpeichern.Text = "speichern"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(288, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 16)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "RTF-Datei:"
        '
        'tbRtfDatei
        '
        Me.tbRtfDatei.Location = New System.Drawing.Point(288, 56)
        Me.tbRtfDatei.Name = "tbRtfDatei"
        Me.tbRtfDatei.Size = New System.Drawing.Size(168, 20)
        Me.tbRtfDatei.TabIndex = 5
        Me.tbRtfDatei.Text = ".\Beispiel.rtf"
        '
        'rdEinfach
        '
        Me.rdEinfach.Location = New System.Drawing.Point(4, 8)
        Me.rdEinfach.Name = "rdEinfach"
        Me.rdEinfach.Size = New System.Drawing.Size(124, 16)
        Me.rdEinfach.TabIndex = 0
        Me.rdEinfach.Text = "vereinfachte Ansicht"
        '
        'rdKomfort
        '
        Me.rdKomfort.Location = New System.Drawing.Point(4, 24)
        Me.rdKomfort.Name = "rdKomfort"
        Me.rdKomfort.Size = New System.Drawing.Size(124, 16)
        Me.rdKomfort.TabIndex = 1
        Me.rdKomfort.Text = "Komfort-Ansicht"
        '
        'TrackBar1
        '
        Me.TrackBar1.AutoSize = False
        Me.TrackBar1.LargeChange = 1
        Me.TrackBar1.Location = New System.Drawing.Point(152, 48)
        Me.TrackBar1.Minimum = 5
        Me.TrackBar1.Name = "TrackBar1"
        Me.TrackBar1.Size = New System.Drawing.Size(120, 16)
        Me.TrackBar1.TabIndex = 4
        Me.TrackBar1.Value = 10
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(152, 64)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 16)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "0.5          Zoom          1.0"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Location = New System.Drawing.Point(184, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(73, 16)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Anzahl Bytes:"
        '
        'UpDown1
        '
        Me.UpDown1.Location = New System.Drawing.Point(264, 16)
        Me.UpDown1.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.UpDown1.Minimum = New Decimal(New Integer() {9, 0, 0, 0})
        Me.UpDown1.Name = "UpDown1"
        Me.UpDown1.ReadOnly = True
        Me.UpDown1.Size = New System.Drawing.Size(40, 20)
        Me.UpDown1.TabIndex = 10
        Me.UpDown1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.UpDown1.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuDatei, Me.MenuHilfe, Me.MenuSonderfkt})
        '
        'MenuDatei
        '
        Me.MenuDatei.Index = 0
        Me.MenuDatei.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDateiGedcom, Me.mnuDateiRtf, Me.MenuItem3, Me.mnuVergl, Me.mnuEnde})
        Me.MenuDatei.Text = "Datei"
        '
        'mnuDateiGedcom
        '
        Me.mnuDateiGedcom.Index = 0
        Me.mnuDateiGedcom.Text = "zu lesende Datei wählen (Gedcom)"
        '
        'mnuDateiRtf
        '
        Me.mnuDateiRtf.Index = 1
        Me.mnuDateiRtf.Text = "Ergebnis-Datei wählen (Rtf)"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.Text = "-"
        '
        'mnuVergl
        '
        Me.mnuVergl.Index = 3
        Me.mnuVergl.Text = "Wechsel zu Stammbaum-Vergleich"
        '
        'mnuEnde
        '
        Me.mnuEnde.Index = 4
        Me.mnuEnde.Text = "Beenden"
        '
        'MenuHilfe
        '
        Me.MenuHilfe.Index = 1
        Me.MenuHilfe.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHilfeGrund, Me.mnuHilfeOberfl, Me.mnuHilfeBedien, Me.mnuHilfeSeitenw, Me.mnuHilfeTech, Me.MenuItem1, Me.mnuHilfeGebListe, Me.mnuHilfePListen, Me.mnuHilfeVerw, Me.mnuHilfeTeilbaum, Me.MenuItem5, Me.mnuInfoUeber})
        Me.MenuHilfe.Text = "Hilfe"
        '
        'mnuHilfeGrund
        '
        Me.mnuHilfeGrund.Index = 0
        Me.mnuHilfeGrund.Text = "Grundfunktion"
        '
        'mnuHilfeOberfl
        '
        Me.mnuHilfeOberfl.Index = 1
        Me.mnuHilfeOberfl.Text = "Oberfläche"
        '
        'mnuHilfeBedien
        '
        Me.mnuHilfeBedien.Index = 2
        Me.mnuHilfeBedien.Text = "Bedienhinweise"
        '
        'mnuHilfeSeitenw
        '
        Me.mnuHilfeSeitenw.Index = 3
        Me.mnuHilfeSeitenw.Text = "seitenweise Ausgabe"
        '
        'mnuHilfeVerw
        '
        Me.mnuHilfeVerw.Index = 8
        Me.mnuHilfeVerw.Text = "Verwandtschaft"
        '
        'mnuHilfeGebListe
        '
        Me.mnuHilfeGebListe.Index = 6
        Me.mnuHilfeGebListe.Text = "Geburtstagsliste"
        '
        'mnuHilfeTech
        '
        Me.mnuHilfeTech.Index = 4
        Me.mnuHilfeTech.Text = "technische Hinweise"
        '
        'mnuInfoUeber
        '
        Me.mnuInfoUeber.Index = 11
        Me.mnuInfoUeber.Text = "Info über"
        '
        'MenuSonderfkt
        '
        Me.MenuSonderfkt.Index = 2
        Me.MenuSonderfkt.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuGebListe, Me.mnuGebDatum, Me.mnuTodDatum, Me.mnuVerarbPers, Me.mnuVerw2Pers, Me.mnuVerw2Weg, Me.MenuItem2, Me.mnuTextformat, Me.mnuUnicode, Me.mnuAscii, Me.MenuItem4, Me.mnuBegrenz})
        Me.MenuSonderfkt.Text = "Sonderfunktionen"
        '
        'mnuGebListe
        '
        Me.mnuGebListe.Index = 0
        Me.mnuGebListe.Text = "Geburtstagsliste"
        '
        'mnuGebDatum
        '
        Me.mnuGebDatum.Index = 1
        Me.mnuGebDatum.Text = "Personen nach Geburtsdatum"
        '
        'mnuTodDatum
        '
        Me.mnuTodDatum.Index = 2
        Me.mnuTodDatum.Text = "Personen nach Todesdatum"
        '
        'mnuVerarbPers
        '
        Me.mnuVerarbPers.Index = 3
        Me.mnuVerarbPers.Text = "verarbeitete Personen"
        '
        'mnuVerw2Pers
        '
        Me.mnuVerw2Pers.Index = 4
        Me.mnuVerw2Pers.Text = "Verwandtschaft zwischen 2 Personen"
        '
        'mnuVerw2Weg
        '
        Me.mnuVerw2Weg.Index = 5
        Me.mnuVerw2Weg.Text = "2-Wege-Verwandtschaften"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 6
        Me.MenuItem2.Text = "-"
        '
        'mnuTextformat
        '
        Me.mnuTextformat.Index = 7
        Me.mnuTextformat.Text = "Ausgabe im Text- statt Rft-Format"
        '
        'mnuUnicode
        '
        Me.mnuUnicode.Checked = True
        Me.mnuUnicode.Index = 8
        Me.mnuUnicode.RadioCheck = True
        Me.mnuUnicode.Text = "Ausgabe im Unicode"
        '
        'mnuAscii
        '
        Me.mnuAscii.Index = 9
        Me.mnuAscii.RadioCheck = True
        Me.mnuAscii.Text = "Ausgabe im ASCII-Code"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 10
        Me.MenuItem4.Text = "-"
        '
        'mnuBegrenz
        '
        Me.mnuBegrenz.Index = 11
        Me.mnuBegrenz.Text = "Begrenzung für Teilbaum"
        '
        'rdGemeinsam
        '
        Me.rdGemeinsam.Checked = True
        Me.rdGemeinsam.Location = New System.Drawing.Point(4, 8)
        Me.rdGemeinsam.Name = "rdGemeinsam"
        Me.rdGemeinsam.Size = New System.Drawing.Size(88, 16)
        Me.rdGemeinsam.TabIndex = 0
        Me.rdGemeinsam.TabStop = True
        Me.rdGemeinsam.Text = "gemeinsam"
        '
        'rdSeitweise
        '
        Me.rdSeitweise.Location = New System.Drawing.Point(4, 24)
        Me.rdSeitweise.Name = "rdSeitweise"
        Me.rdSeitweise.Size = New System.Drawing.Size(88, 16)
        Me.rdSeitweise.TabIndex = 1
        Me.rdSeitweise.Text = "seitenweise"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdKomfort)
        Me.GroupBox1.Controls.Add(Me.rdEinfach)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 40)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(132, 44)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rdSeitweise)
        Me.GroupBox2.Controls.Add(Me.rdGemeinsam)
        Me.GroupBox2.Location = New System.Drawing.Point(464, 40)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(96, 44)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        '
        'btnEnde
        '
        Me.btnEnde.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnEnde.Location = New System.Drawing.Point(264, 80)
        Me.btnEnde.Name = "btnEnde"
        Me.btnEnde.Size = New System.Drawing.Size(104, 24)
        Me.btnEnde.TabIndex = 16
        Me.btnEnde.TabStop = False
        Me.btnEnde.Text = "Ende - verdeckt"
        '
        'LabelFortschr
        '
        Me.LabelFortschr.BackColor = System.Drawing.Color.LightYellow
        Me.LabelFortschr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelFortschr.Font = New System.Drawing.Font("Arial", 20.0!)
        Me.LabelFortschr.Location = New System.Drawing.Point(74, 200)
        Me.LabelFortschr.Name = "LabelFortschr"
        Me.LabelFortschr.Size = New System.Drawing.Size(500, 80)
        Me.LabelFortschr.TabIndex = 18
        Me.LabelFortschr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelFortschr.Visible = False
        '
        'pgrFortschritt
        '
        Me.pgrFortschritt.Location = New System.Drawing.Point(74, 176)
        Me.pgrFortschritt.Name = "pgrFortschritt"
        Me.pgrFortschritt.Size = New System.Drawing.Size(500, 24)
        Me.pgrFortschritt.TabIndex = 17
        Me.pgrFortschritt.Visible = False
        '
        'mnuHilfePListen
        '
        Me.mnuHilfePListen.Index = 7
        Me.mnuHilfePListen.Text = "Personenauflistungen"
        '
        'mnuHilfeTeilbaum
        '
        Me.mnuHilfeTeilbaum.Index = 9
        Me.mnuHilfeTeilbaum.Text = "Teilbaum"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 5
        Me.MenuItem1.Text = "-"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 10
        Me.MenuItem5.Text = "-"
        '
        'StammbAusg
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnEnde
        Me.ClientSize = New System.Drawing.Size(648, 425)
        Me.Controls.Add(Me.pgrFortschritt)
        Me.Controls.Add(Me.LabelFortschr)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.UpDown1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.TrackBar1)
        Me.Controls.Add(Me.tbRtfDatei)
        Me.Controls.Add(Me.tbGedDatei)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbStartpers)
        Me.Controls.Add(Me.rtfVorschau)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnEnde)
        Me.Controls.Add(Me.btnSpeichern)
        Me.Controls.Add(Me.btnStart)
        Me.Controls.Add(Me.btnEinlesen)
        Me.HelpButton = True
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "StammbAusg"
        Me.Text = "Stammbaum-Ausgabe"
        CType(Me.TrackBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    Private Sub StammbAusg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        fortsetzen = False
        ' An empty array with zero elements, not Nothing.
        ReDim AuswahlPersonen(-1)

        ' Moves the Cancel button 100 pixels down, under the preview box, which was added to
        ' Controls earlier and so lies on top. It stays the form's CancelButton, so Esc still
        ' triggers it.
        btnEnde.Location = New Point(btnEnde.Location.X, btnEnde.Location.Y + 100)

        'Abstaende zu Sticheln berechnen:
        Dim links As Int32 = (CInt(abstandP / 2) - 1)
        ' CInt rounds halves to even, so an abstandP of 5 gives links 1, and 7 gives links 3.
        Dim rechts As Int32 = abstandP - links - 2
        ' The width is links + 2 + rechts, always abstandP. For example, abstandP 6 gives "  oo
        ' ".
        part1Str = New String(" "c, links) + "oo" + New String(" "c, rechts)
        ' The bar sits under the second "o". The line is 2*links+2 wide, which is 6 for abstandP
        ' 6.
        part2Str = New String(" "c, links + 1) + "│" + New String(" "c, links)

        verarbeitet = False
        beispielDarstellen()

        rdEinfach.Enabled = True
        rdKomfort.Enabled = True
        cbStartpers.Enabled = True
        btnStart.Enabled = True

        ' This matches the trackbar's start value 10, the 1.0 end of its 5 to 10 range.
        zoomFakt = 1

        ' The sample is not a processed tree (verarbeitet is False), so the output choices start
        ' disabled.
        rdGemeinsam.Enabled = False
        rdSeitweise.Enabled = False
        btnSpeichern.Enabled = False

        rdKomfort.Checked = True

        mnuVerarbPers.Enabled = False
        mnuVerw2Pers.Enabled = False
        mnuVerw2Weg.Enabled = False

        'Ressource-Manager aufrufen:
        Dim assm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        ' The base name must match the embedded resource name, or GetObject throws
        ' MissingManifestResourceException.
        rm = New System.Resources.ResourceManager("StammbZubeh.Hilfe", assm)
        Me.Icon = CType(rm.GetObject("StammbZubeh"), System.Drawing.Icon)
    End Sub

    ''' <summary>
    ''' Replaces familien, ausschluesse and prs with a fixed five-person sample family and draws it.
    ''' </summary>
    Public Sub beispielDarstellen()
        'Feld familien, dias alle verarbeiteten Personen enthaelt:     [bei Instanz]
        ReDim familien(0, 4)
        ' An empty array with zero elements, not Nothing.
        ReDim ausschluesse(-1)

        'Zuerst Vater, dann Kinder:
        ReDim prs(5)
        Dim i As Int32
        ' Row 0 receives 1, 2, 3, 4, 5: father, mother, then the three sons in birth order.
        For i = 0 To 4
            familien(0, i) = i + 1
        Next i
        prs(1) = New Person("Hartmann", "Wilhelm", "05 DEC 1906", "22 JAN 1996", "1906-1996", True)
        prs(2) = New Person("Brandt", "Gertrud", "19 FEB 1919", "24 MAR 1991", "1919-1991", False)
        prs(3) = New Person("Hartmann", "Stefan", "20 FEB 1948", "", "1948-", True)
        prs(4) = New Person("Hartmann", "Michael", "16 APR 1949", "", "1949-", True)
        prs(5) = New Person("Hartmann", "Peter", "06 AUG 1952", "", "1952-", True)
        ' Only these two have a death date.
        prs(1).lebt = False : prs(2).lebt = False

        ' Runs only after all prs entries exist.
        NamenLaengeAnpassen()
        FamilieDarstellen(0)
    End Sub
End Class
