Imports System
Imports System.Windows.Forms
Imports System.Drawing

Partial Public Class StammbVergl : Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(StammbVergl))
        Me.tbGedDatei1 = New System.Windows.Forms.TextBox
        Me.btnPersZuord = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnEinlesen = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.btnSpeichern = New System.Windows.Forms.Button
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbDiffDatei = New System.Windows.Forms.TextBox
        Me.tbGedDatei2 = New System.Windows.Forms.TextBox
        Me.listeZus = New System.Windows.Forms.ListView
        Me.person1 = New System.Windows.Forms.ColumnHeader
        Me.person2 = New System.Windows.Forms.ColumnHeader
        Me.liste1 = New System.Windows.Forms.ListBox
        Me.liste2 = New System.Windows.Forms.ListBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.tbAnzZP = New System.Windows.Forms.TextBox
        Me.tbAnzP1 = New System.Windows.Forms.TextBox
        Me.tbAnzP2 = New System.Windows.Forms.TextBox
        Me.btnEnde = New System.Windows.Forms.Button
        Me.btnZuord = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.tbAnzF1 = New System.Windows.Forms.TextBox
        Me.tbAnzF2 = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.tbAnzZF = New System.Windows.Forms.TextBox
        Me.tbFixZuord = New System.Windows.Forms.TextBox
        Me.btnFixZuord = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.btnFamZuord = New System.Windows.Forms.Button
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.mnuDatei1 = New System.Windows.Forms.MenuItem
        Me.mnuDatei2 = New System.Windows.Forms.MenuItem
        Me.mnuDateiFix = New System.Windows.Forms.MenuItem
        Me.mnuDateiErg = New System.Windows.Forms.MenuItem
        Me.mnuDateiDiffGed = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mnuAusgabe = New System.Windows.Forms.MenuItem
        Me.mnuEnde = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.mnuHilfeVergl = New System.Windows.Forms.MenuItem
        Me.mnuHilfeOberfl = New System.Windows.Forms.MenuItem
        Me.mnuHilfeBedien = New System.Windows.Forms.MenuItem
        Me.mnuHilfeVglGedcom = New System.Windows.Forms.MenuItem
        Me.mnuHilfeTech = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.mnuHilfeGebListe = New System.Windows.Forms.MenuItem
        Me.mnuHilfeTeilbaum = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.mnuInfoUeber = New System.Windows.Forms.MenuItem
        Me.mnuSonderfkt = New System.Windows.Forms.MenuItem
        Me.mnuGebListe = New System.Windows.Forms.MenuItem
        Me.mnuEhedatum = New System.Windows.Forms.MenuItem
        Me.mnuGleichnam = New System.Windows.Forms.MenuItem
        Me.mnuAnzElem = New System.Windows.Forms.MenuItem
        Me.mnuDefElem = New System.Windows.Forms.MenuItem
        Me.mnuTeilbaum = New System.Windows.Forms.MenuItem
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.LabelFortschr = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.tbDiffGed = New System.Windows.Forms.TextBox
        Me.btnSpeiGed = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'tbGedDatei1
        '
        Me.tbGedDatei1.Location = New System.Drawing.Point(64, 16)
        Me.tbGedDatei1.Name = "tbGedDatei1"
        Me.tbGedDatei1.Size = New System.Drawing.Size(232, 20)
        Me.tbGedDatei1.TabIndex = 0
        Me.tbGedDatei1.Text = ".\Beispiel1.ged"
        '
        'btnPersZuord
        '
        Me.btnPersZuord.Location = New System.Drawing.Point(320, 48)
        Me.btnPersZuord.Name = "btnPersZuord"
        Me.btnPersZuord.Size = New System.Drawing.Size(128, 24)
        Me.btnPersZuord.TabIndex = 5
        Me.btnPersZuord.Text = "Personen zuordnen"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 16)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "1. Datei:"
        '
        'btnEinlesen
        '
        Me.btnEinlesen.Location = New System.Drawing.Point(576, 16)
        Me.btnEinlesen.Name = "btnEinlesen"
        Me.btnEinlesen.Size = New System.Drawing.Size(64, 24)
        Me.btnEinlesen.TabIndex = 2
        Me.btnEinlesen.Text = "Einlesen"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(312, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 16)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "2. Datei:"
        '
        'btnSpeichern
        '
        Me.btnSpeichern.Location = New System.Drawing.Point(544, 80)
        Me.btnSpeichern.Name = "btnSpeichern"
        Me.btnSpeichern.Size = New System.Drawing.Size(64, 24)
        Me.btnSpeichern.TabIndex = 8
        Me.btnSpeichern.Text = "speichern"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(248, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(128, 16)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "Unterschiede (Text):"
        '
        'tbDiffDatei
        '
        Me.tbDiffDatei.Location = New System.Drawing.Point(376, 80)
        Me.tbDiffDatei.Name = "tbDiffDatei"
        Me.tbDiffDatei.Size = New System.Drawing.Size(160, 20)
        Me.tbDiffDatei.TabIndex = 7
        Me.tbDiffDatei.Text = ".\Unterschiede.txt"
        '
        'tbGedDatei2
        '
        Me.tbGedDatei2.Location = New System.Drawing.Point(360, 16)
        Me.tbGedDatei2.Name = "tbGedDatei2"
        Me.tbGedDatei2.Size = New System.Drawing.Size(208, 20)
        Me.tbGedDatei2.TabIndex = 1
        Me.tbGedDatei2.Text = ".\Beispiel2.ged"
        '
        'listeZus
        '
        Me.listeZus.AutoArrange = False
        Me.listeZus.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.person1, Me.person2})
        Me.listeZus.FullRowSelect = True
        Me.listeZus.GridLines = True
        Me.listeZus.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.listeZus.Location = New System.Drawing.Point(16, 136)
        Me.listeZus.Name = "listeZus"
        Me.listeZus.Size = New System.Drawing.Size(624, 144)
        Me.listeZus.TabIndex = 11
        Me.listeZus.View = System.Windows.Forms.View.Details
        '
        'person1
        '
        Me.person1.Text = "Person aus Datei 1"
        Me.person1.Width = 300
        '
        'person2
        '
        Me.person2.Text = "Person aus Datei 2"
        Me.person2.Width = 300
        '
        'liste1
        '
        Me.liste1.Location = New System.Drawing.Point(16, 288)
        Me.liste1.Name = "liste1"
        Me.liste1.Size = New System.Drawing.Size(300, 121)
        Me.liste1.TabIndex = 12
        '
        'liste2
        '
        Me.liste2.Location = New System.Drawing.Point(320, 288)
        Me.liste2.Name = "liste2"
        Me.liste2.Size = New System.Drawing.Size(300, 121)
        Me.liste2.TabIndex = 13
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(16, 80)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(163, 16)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "Anzahl zugeordneter Personen:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(384, 416)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(94, 16)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "Anzahl Personen:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(72, 416)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(94, 16)
        Me.Label6.TabIndex = 25
        Me.Label6.Text = "Anzahl Personen:"
        '
        'tbAnzZP
        '
        Me.tbAnzZP.Location = New System.Drawing.Point(192, 80)
        Me.tbAnzZP.Name = "tbAnzZP"
        Me.tbAnzZP.ReadOnly = True
        Me.tbAnzZP.Size = New System.Drawing.Size(40, 20)
        Me.tbAnzZP.TabIndex = 19
        Me.tbAnzZP.TabStop = False
        Me.tbAnzZP.Text = "0"
        '
        'tbAnzP1
        '
        Me.tbAnzP1.Location = New System.Drawing.Point(176, 416)
        Me.tbAnzP1.Name = "tbAnzP1"
        Me.tbAnzP1.ReadOnly = True
        Me.tbAnzP1.Size = New System.Drawing.Size(40, 20)
        Me.tbAnzP1.TabIndex = 26
        Me.tbAnzP1.TabStop = False
        Me.tbAnzP1.Text = "0"
        '
        'tbAnzP2
        '
        Me.tbAnzP2.Location = New System.Drawing.Point(480, 416)
        Me.tbAnzP2.Name = "tbAnzP2"
        Me.tbAnzP2.ReadOnly = True
        Me.tbAnzP2.Size = New System.Drawing.Size(40, 20)
        Me.tbAnzP2.TabIndex = 28
        Me.tbAnzP2.TabStop = False
        Me.tbAnzP2.Text = "0"
        '
        'btnEnde
        '
        Me.btnEnde.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnEnde.Location = New System.Drawing.Point(272, 0)
        Me.btnEnde.Name = "btnEnde"
        Me.btnEnde.Size = New System.Drawing.Size(112, 24)
        Me.btnEnde.TabIndex = 16
        Me.btnEnde.Text = "Ende - verdeckt"
        '
        'btnZuord
        '
        Me.btnZuord.Location = New System.Drawing.Point(288, 416)
        Me.btnZuord.Name = "btnZuord"
        Me.btnZuord.Size = New System.Drawing.Size(72, 24)
        Me.btnZuord.TabIndex = 14
        Me.btnZuord.Text = "zuordnen"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(72, 440)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 16)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "Anzahl Familien:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(384, 440)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 16)
        Me.Label8.TabIndex = 31
        Me.Label8.Text = "Anzahl Familien:"
        '
        'tbAnzF1
        '
        Me.tbAnzF1.Location = New System.Drawing.Point(176, 440)
        Me.tbAnzF1.Name = "tbAnzF1"
        Me.tbAnzF1.ReadOnly = True
        Me.tbAnzF1.Size = New System.Drawing.Size(40, 20)
        Me.tbAnzF1.TabIndex = 30
        Me.tbAnzF1.TabStop = False
        Me.tbAnzF1.Text = "0"
        '
        'tbAnzF2
        '
        Me.tbAnzF2.Location = New System.Drawing.Point(480, 440)
        Me.tbAnzF2.Name = "tbAnzF2"
        Me.tbAnzF2.ReadOnly = True
        Me.tbAnzF2.Size = New System.Drawing.Size(40, 20)
        Me.tbAnzF2.TabIndex = 32
        Me.tbAnzF2.TabStop = False
        Me.tbAnzF2.Text = "0"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(16, 108)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(158, 16)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "Anzahl zugeordneter Familien:"
        '
        'tbAnzZF
        '
        Me.tbAnzZF.Location = New System.Drawing.Point(192, 108)
        Me.tbAnzZF.Name = "tbAnzZF"
        Me.tbAnzZF.ReadOnly = True
        Me.tbAnzZF.Size = New System.Drawing.Size(40, 20)
        Me.tbAnzZF.TabIndex = 22
        Me.tbAnzZF.TabStop = False
        Me.tbAnzZF.Text = "0"
        '
        'tbFixZuord
        '
        Me.tbFixZuord.Location = New System.Drawing.Point(16, 48)
        Me.tbFixZuord.Name = "tbFixZuord"
        Me.tbFixZuord.Size = New System.Drawing.Size(184, 20)
        Me.tbFixZuord.TabIndex = 3
        Me.tbFixZuord.Text = ".\Zuord.txt"
        '
        'btnFixZuord
        '
        Me.btnFixZuord.Location = New System.Drawing.Point(208, 48)
        Me.btnFixZuord.Name = "btnFixZuord"
        Me.btnFixZuord.Size = New System.Drawing.Size(104, 24)
        Me.btnFixZuord.TabIndex = 4
        Me.btnFixZuord.Text = "lt. Datei zuordnen"
        '
        'btnFamZuord
        '
        Me.btnFamZuord.Location = New System.Drawing.Point(456, 48)
        Me.btnFamZuord.Name = "btnFamZuord"
        Me.btnFamZuord.Size = New System.Drawing.Size(112, 24)
        Me.btnFamZuord.TabIndex = 6
        Me.btnFamZuord.Text = "Familien zuordnen"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem4, Me.mnuSonderfkt})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuDatei1, Me.mnuDatei2, Me.mnuDateiFix, Me.mnuDateiErg, Me.mnuDateiDiffGed, Me.MenuItem3, Me.mnuAusgabe, Me.mnuEnde})
        Me.MenuItem1.Text = "Datei"
        '
        'mnuDatei1
        '
        Me.mnuDatei1.Index = 0
        Me.mnuDatei1.Text = "erste Datei wählen (Gedcom)"
        '
        'mnuDatei2
        '
        Me.mnuDatei2.Index = 1
        Me.mnuDatei2.Text = "zweite Datei wählen (Gedcom)"
        '
        'mnuDateiFix
        '
        Me.mnuDateiFix.Index = 2
        Me.mnuDateiFix.Text = "Datei für feste Zuordnungen wählen (Text)"
        '
        'mnuDateiErg
        '
        Me.mnuDateiErg.Index = 3
        Me.mnuDateiErg.Text = "Datei für Ergebnis (=Unterschiede) wählen (Text)"
        '
        'mnuDateiDiffGed
        '
        Me.mnuDateiDiffGed.Index = 4
        Me.mnuDateiDiffGed.Text = "Datei für Unterschiede im Gedcom-Format wählen"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 5
        Me.MenuItem3.Text = "-"
        '
        'mnuAusgabe
        '
        Me.mnuAusgabe.Index = 6
        Me.mnuAusgabe.Text = "Wechsel zu Stammbaum-Ausgabe"
        '
        'mnuEnde
        '
        Me.mnuEnde.Index = 7
        Me.mnuEnde.Text = "Beenden"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 1
        Me.MenuItem4.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuHilfeVergl, Me.mnuHilfeOberfl, Me.mnuHilfeBedien, Me.mnuHilfeVglGedcom, Me.mnuHilfeTech, Me.MenuItem2, Me.mnuHilfeGebListe, Me.mnuHilfeTeilbaum, Me.MenuItem6, Me.mnuInfoUeber})
        Me.MenuItem4.Text = "Hilfe"
        '
        'mnuHilfeVergl
        '
        Me.mnuHilfeVergl.Index = 0
        Me.mnuHilfeVergl.Text = "Grundfunktion"
        '
        'mnuHilfeOberfl
        '
        Me.mnuHilfeOberfl.Index = 1
        Me.mnuHilfeOberfl.Text = "Oberfläche"
        '
        'mnuHilfeBedien
        '
        Me.mnuHilfeBedien.Index = 2
        Me.mnuHilfeBedien.Text = "Bedienung"
        '
        'mnuHilfeVglGedcom
        '
        Me.mnuHilfeVglGedcom.Index = 3
        Me.mnuHilfeVglGedcom.Text = "Unterschiede/Gedcom"
        '
        'mnuHilfeTech
        '
        Me.mnuHilfeTech.Index = 4
        Me.mnuHilfeTech.Text = "technische Details"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 5
        Me.MenuItem2.Text = "-"
        '
        'mnuHilfeGebListe
        '
        Me.mnuHilfeGebListe.Index = 6
        Me.mnuHilfeGebListe.Text = "Geburtstagsliste"
        '
        'mnuHilfeTeilbaum
        '
        Me.mnuHilfeTeilbaum.Index = 7
        Me.mnuHilfeTeilbaum.Text = "Teilstammbaum"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 8
        Me.MenuItem6.Text = "-"
        '
        'mnuInfoUeber
        '
        Me.mnuInfoUeber.Index = 9
        Me.mnuInfoUeber.Text = "Info über"
        '
        'mnuSonderfkt
        '
        Me.mnuSonderfkt.Index = 2
        Me.mnuSonderfkt.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuGebListe, Me.mnuEhedatum, Me.mnuGleichnam, Me.mnuAnzElem, Me.mnuDefElem, Me.mnuTeilbaum})
        Me.mnuSonderfkt.Text = "Sonderfunktionen"
        '
        'mnuGebListe
        '
        Me.mnuGebListe.Index = 0
        Me.mnuGebListe.Text = "Geburtstagsliste"
        '
        'mnuEhedatum
        '
        Me.mnuEhedatum.Index = 1
        Me.mnuEhedatum.Text = "Ehedatum prüfen"
        '
        'mnuGleichnam
        '
        Me.mnuGleichnam.Index = 2
        Me.mnuGleichnam.Text = "gleichnamige Personen"
        '
        'mnuAnzElem
        '
        Me.mnuAnzElem.Index = 3
        Me.mnuAnzElem.Text = "Anzahl Datenelemente"
        '
        'mnuDefElem
        '
        Me.mnuDefElem.Index = 4
        Me.mnuDefElem.Text = "berücksichtigte Elemente"
        '
        'mnuTeilbaum
        '
        Me.mnuTeilbaum.Index = 5
        Me.mnuTeilbaum.Text = "Teilstammbaum"
        '
        'LabelFortschr
        '
        Me.LabelFortschr.BackColor = System.Drawing.Color.LightYellow
        Me.LabelFortschr.Font = New System.Drawing.Font("Arial", 20.0!)
        Me.LabelFortschr.Location = New System.Drawing.Point(80, 216)
        Me.LabelFortschr.Name = "LabelFortschr"
        Me.LabelFortschr.Size = New System.Drawing.Size(500, 80)
        Me.LabelFortschr.TabIndex = 24
        Me.LabelFortschr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LabelFortschr.Visible = False
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(248, 108)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(128, 16)
        Me.Label10.TabIndex = 23
        Me.Label10.Text = "Unterschiede (Gedcom):"
        '
        'tbDiffGed
        '
        Me.tbDiffGed.Location = New System.Drawing.Point(376, 108)
        Me.tbDiffGed.Name = "tbDiffGed"
        Me.tbDiffGed.Size = New System.Drawing.Size(160, 20)
        Me.tbDiffGed.TabIndex = 9
        Me.tbDiffGed.Text = ".\Unterschiede.ged"
        '
        'btnSpeiGed
        '
        Me.btnSpeiGed.Location = New System.Drawing.Point(544, 108)
        Me.btnSpeiGed.Name = "btnSpeiGed"
        Me.btnSpeiGed.Size = New System.Drawing.Size(64, 24)
        Me.btnSpeiGed.TabIndex = 10
        Me.btnSpeiGed.Text = "speichern"
        '
        'StammbVergl
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnEnde
        Me.ClientSize = New System.Drawing.Size(648, 462)
        Me.Controls.Add(Me.btnSpeiGed)
        Me.Controls.Add(Me.tbDiffGed)
        Me.Controls.Add(Me.tbFixZuord)
        Me.Controls.Add(Me.tbAnzZF)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.tbAnzF2)
        Me.Controls.Add(Me.tbAnzF1)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.tbAnzP2)
        Me.Controls.Add(Me.tbAnzP1)
        Me.Controls.Add(Me.tbAnzZP)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbGedDatei2)
        Me.Controls.Add(Me.tbDiffDatei)
        Me.Controls.Add(Me.tbGedDatei1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.LabelFortschr)
        Me.Controls.Add(Me.btnFamZuord)
        Me.Controls.Add(Me.btnFixZuord)
        Me.Controls.Add(Me.btnZuord)
        Me.Controls.Add(Me.btnEnde)
        Me.Controls.Add(Me.liste2)
        Me.Controls.Add(Me.liste1)
        Me.Controls.Add(Me.listeZus)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnSpeichern)
        Me.Controls.Add(Me.btnEinlesen)
        Me.Controls.Add(Me.btnPersZuord)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Menu = Me.MainMenu1
        Me.Name = "StammbVergl"
        Me.Text = "Vergleich zweier Stammbäume"
        Me.ResumeLayout(False)

    End Sub

End Class
