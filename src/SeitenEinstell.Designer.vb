Partial Class SeitenEinstell
    Inherits System.Windows.Forms.Form

    'Die Form überschreibt den Löschvorgang der Basisklasse und bereinigt die Komponentenliste.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents upZLaenge As System.Windows.Forms.NumericUpDown
    Public WithEvents upSLaenge As System.Windows.Forms.NumericUpDown
    Friend WithEvents tbZLaenge As System.Windows.Forms.TextBox
    Friend WithEvents tbSLaenge As System.Windows.Forms.TextBox
    Friend WithEvents btnUebern As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Public WithEvents upSchrift As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents upRandVert As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents upRandHori As System.Windows.Forms.NumericUpDown
    Friend WithEvents upDezim As System.Windows.Forms.NumericUpDown
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblSeiten As System.Windows.Forms.Label
    'HINWEIS: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SeitenEinstell))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.upZLaenge = New System.Windows.Forms.NumericUpDown
        Me.upSLaenge = New System.Windows.Forms.NumericUpDown
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.upDezim = New System.Windows.Forms.NumericUpDown
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.upRandHori = New System.Windows.Forms.NumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.upRandVert = New System.Windows.Forms.NumericUpDown
        Me.upSchrift = New System.Windows.Forms.NumericUpDown
        Me.btnUebern = New System.Windows.Forms.Button
        Me.tbSLaenge = New System.Windows.Forms.TextBox
        Me.tbZLaenge = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnOK = New System.Windows.Forms.Button
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblSeiten = New System.Windows.Forms.Label
        CType(Me.upZLaenge, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.upSLaenge, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.upDezim, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.upRandHori, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.upRandVert, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.upSchrift, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(136, 144)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Zeilenlänge:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 144)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 16)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Seitenlänge:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 16)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Schriftgröße:"
        '
        'upZLaenge
        '
        Me.upZLaenge.Location = New System.Drawing.Point(208, 144)
        Me.upZLaenge.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.upZLaenge.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.upZLaenge.Name = "upZLaenge"
        Me.upZLaenge.Size = New System.Drawing.Size(48, 20)
        Me.upZLaenge.TabIndex = 3
        Me.upZLaenge.Value = New Decimal(New Integer() {110, 0, 0, 0})
        '
        'upSLaenge
        '
        Me.upSLaenge.Location = New System.Drawing.Point(80, 144)
        Me.upSLaenge.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.upSLaenge.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.upSLaenge.Name = "upSLaenge"
        Me.upSLaenge.Size = New System.Drawing.Size(48, 20)
        Me.upSLaenge.TabIndex = 1
        Me.upSLaenge.Value = New Decimal(New Integer() {76, 0, 0, 0})
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.upDezim)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.upSchrift)
        Me.GroupBox1.Controls.Add(Me.btnUebern)
        Me.GroupBox1.Controls.Add(Me.tbSLaenge)
        Me.GroupBox1.Controls.Add(Me.tbZLaenge)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.btnCancel)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(456, 120)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Vorschlag für A4-Seite bei Schriftart Courier New"
        '
        'upDezim
        '
        Me.upDezim.Location = New System.Drawing.Point(124, 32)
        Me.upDezim.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.upDezim.Name = "upDezim"
        Me.upDezim.ReadOnly = True
        Me.upDezim.Size = New System.Drawing.Size(20, 20)
        Me.upDezim.TabIndex = 2
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.upRandHori)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.upRandVert)
        Me.GroupBox2.Location = New System.Drawing.Point(168, 16)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(280, 48)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Summe der Ränder (mm)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(144, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 16)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "links + rechts"
        '
        'upRandHori
        '
        Me.upRandHori.Location = New System.Drawing.Point(224, 20)
        Me.upRandHori.Name = "upRandHori"
        Me.upRandHori.ReadOnly = True
        Me.upRandHori.Size = New System.Drawing.Size(48, 20)
        Me.upRandHori.TabIndex = 3
        Me.upRandHori.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 20)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 16)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "oben+unten"
        '
        'upRandVert
        '
        Me.upRandVert.Location = New System.Drawing.Point(80, 20)
        Me.upRandVert.Name = "upRandVert"
        Me.upRandVert.ReadOnly = True
        Me.upRandVert.Size = New System.Drawing.Size(48, 20)
        Me.upRandVert.TabIndex = 1
        Me.upRandVert.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'upSchrift
        '
        Me.upSchrift.DecimalPlaces = 2
        Me.upSchrift.Location = New System.Drawing.Point(80, 32)
        Me.upSchrift.Maximum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.upSchrift.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.upSchrift.Name = "upSchrift"
        Me.upSchrift.ReadOnly = True
        Me.upSchrift.Size = New System.Drawing.Size(48, 20)
        Me.upSchrift.TabIndex = 1
        Me.upSchrift.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'btnUebern
        '
        Me.btnUebern.Location = New System.Drawing.Point(320, 88)
        Me.btnUebern.Name = "btnUebern"
        Me.btnUebern.Size = New System.Drawing.Size(80, 24)
        Me.btnUebern.TabIndex = 8
        Me.btnUebern.Text = "übernehmen"
        '
        'tbSLaenge
        '
        Me.tbSLaenge.Location = New System.Drawing.Point(224, 72)
        Me.tbSLaenge.Name = "tbSLaenge"
        Me.tbSLaenge.ReadOnly = True
        Me.tbSLaenge.Size = New System.Drawing.Size(56, 20)
        Me.tbSLaenge.TabIndex = 5
        Me.tbSLaenge.TabStop = False
        Me.tbSLaenge.Text = "20"
        '
        'tbZLaenge
        '
        Me.tbZLaenge.Location = New System.Drawing.Point(224, 96)
        Me.tbZLaenge.Name = "tbZLaenge"
        Me.tbZLaenge.ReadOnly = True
        Me.tbZLaenge.Size = New System.Drawing.Size(56, 20)
        Me.tbZLaenge.TabIndex = 7
        Me.tbZLaenge.TabStop = False
        Me.tbZLaenge.Text = "20"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 72)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(196, 16)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "vorgeschlagene Seitenlänge in Zeilen:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 96)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(204, 16)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "vorgeschlagene Zeilenlänge in Zeichen:"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(304, -8)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(80, 24)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "abbrechen"
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(8, 176)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(456, 232)
        Me.Panel1.TabIndex = 5
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(352, 144)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(112, 24)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "Rtf-Datei speichern"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(280, 136)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(57, 16)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Seitenzahl"
        '
        'lblSeiten
        '
        Me.lblSeiten.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSeiten.Location = New System.Drawing.Point(288, 152)
        Me.lblSeiten.Name = "lblSeiten"
        Me.lblSeiten.Size = New System.Drawing.Size(40, 16)
        Me.lblSeiten.TabIndex = 8
        Me.lblSeiten.Text = "111"
        Me.lblSeiten.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SeitenEinstell
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(472, 414)
        Me.Controls.Add(Me.lblSeiten)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.upSLaenge)
        Me.Controls.Add(Me.upZLaenge)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SeitenEinstell"
        Me.Text = "Seiten-Einstellungen"
        CType(Me.upZLaenge, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.upSLaenge, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.upDezim, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.upRandHori, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.upRandVert, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.upSchrift, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
