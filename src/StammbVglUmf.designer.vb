<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StammbVglUmf
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tbDateiGed As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents radErste As System.Windows.Forms.RadioButton
    Friend WithEvents radZweit As System.Windows.Forms.RadioButton
    Friend WithEvents radErsteZus As System.Windows.Forms.RadioButton
    Friend WithEvents radZweitZus As System.Windows.Forms.RadioButton
    Friend WithEvents grpErste As System.Windows.Forms.GroupBox
    Friend WithEvents grpZweite As System.Windows.Forms.GroupBox
    Friend WithEvents radErstePer As System.Windows.Forms.RadioButton
    Friend WithEvents radZweitPer As System.Windows.Forms.RadioButton
    Friend WithEvents radErsteFam As System.Windows.Forms.RadioButton
    Friend WithEvents radZweitFam As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(StammbVglUmf))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOK = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.radErste = New System.Windows.Forms.RadioButton
        Me.radZweit = New System.Windows.Forms.RadioButton
        Me.radErsteZus = New System.Windows.Forms.RadioButton
        Me.radErstePer = New System.Windows.Forms.RadioButton
        Me.radZweitPer = New System.Windows.Forms.RadioButton
        Me.radZweitZus = New System.Windows.Forms.RadioButton
        Me.tbDateiGed = New System.Windows.Forms.TextBox
        Me.grpErste = New System.Windows.Forms.GroupBox
        Me.radErsteFam = New System.Windows.Forms.RadioButton
        Me.grpZweite = New System.Windows.Forms.GroupBox
        Me.radZweitFam = New System.Windows.Forms.RadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.grpErste.SuspendLayout()
        Me.grpZweite.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(88, 328)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(64, 24)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Abbruch"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(192, 328)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 24)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "OK"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(320, 32)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Unterschiede zwischen den beiden Dateien werden als neue Gedcom-Datei gespeichert" & _
            ". Die Zieldatei ist:"
        '
        'radErste
        '
        Me.radErste.Location = New System.Drawing.Point(16, 104)
        Me.radErste.Name = "radErste"
        Me.radErste.Size = New System.Drawing.Size(296, 32)
        Me.radErste.TabIndex = 0
        Me.radErste.Text = "Daten der ersten Datei, die gegenüber der zweiten Datei zusätzlich vorhanden oder " & _
            "unterschiedlich sind"
        '
        'radZweit
        '
        Me.radZweit.Location = New System.Drawing.Point(16, 216)
        Me.radZweit.Name = "radZweit"
        Me.radZweit.Size = New System.Drawing.Size(296, 32)
        Me.radZweit.TabIndex = 2
        Me.radZweit.Text = "Daten der zweiten Datei, die gegenüber der ersten Datei zusätzlich vorhanden oder " & _
            "unterschiedlich sind"
        '
        'radErsteZus
        '
        Me.radErsteZus.Checked = True
        Me.radErsteZus.Location = New System.Drawing.Point(8, 8)
        Me.radErsteZus.Name = "radErsteZus"
        Me.radErsteZus.Size = New System.Drawing.Size(296, 16)
        Me.radErsteZus.TabIndex = 0
        Me.radErsteZus.TabStop = True
        Me.radErsteZus.Text = "zusätzliche Personen und zugehörige Familien"
        '
        'radErstePer
        '
        Me.radErstePer.Location = New System.Drawing.Point(8, 24)
        Me.radErstePer.Name = "radErstePer"
        Me.radErstePer.Size = New System.Drawing.Size(296, 16)
        Me.radErstePer.TabIndex = 1
        Me.radErstePer.Text = "Personen mit unterschiedlichen Daten"
        '
        'radZweitPer
        '
        Me.radZweitPer.Location = New System.Drawing.Point(8, 24)
        Me.radZweitPer.Name = "radZweitPer"
        Me.radZweitPer.Size = New System.Drawing.Size(296, 16)
        Me.radZweitPer.TabIndex = 1
        Me.radZweitPer.Text = "Personen mit unterschiedlichen Daten"
        '
        'radZweitZus
        '
        Me.radZweitZus.Checked = True
        Me.radZweitZus.Location = New System.Drawing.Point(8, 8)
        Me.radZweitZus.Name = "radZweitZus"
        Me.radZweitZus.Size = New System.Drawing.Size(296, 16)
        Me.radZweitZus.TabIndex = 0
        Me.radZweitZus.TabStop = True
        Me.radZweitZus.Text = "zusätzliche Personen und zugehörige Familien"
        '
        'tbDateiGed
        '
        Me.tbDateiGed.Location = New System.Drawing.Point(64, 40)
        Me.tbDateiGed.Name = "tbDateiGed"
        Me.tbDateiGed.ReadOnly = True
        Me.tbDateiGed.Size = New System.Drawing.Size(208, 20)
        Me.tbDateiGed.TabIndex = 8
        Me.tbDateiGed.TabStop = False
        Me.tbDateiGed.Text = "TextBox1"
        '
        'grpErste
        '
        Me.grpErste.Controls.Add(Me.radErsteFam)
        Me.grpErste.Controls.Add(Me.radErsteZus)
        Me.grpErste.Controls.Add(Me.radErstePer)
        Me.grpErste.Location = New System.Drawing.Point(32, 136)
        Me.grpErste.Name = "grpErste"
        Me.grpErste.Size = New System.Drawing.Size(312, 64)
        Me.grpErste.TabIndex = 1
        Me.grpErste.TabStop = False
        '
        'radErsteFam
        '
        Me.radErsteFam.Location = New System.Drawing.Point(8, 40)
        Me.radErsteFam.Name = "radErsteFam"
        Me.radErsteFam.Size = New System.Drawing.Size(296, 16)
        Me.radErsteFam.TabIndex = 2
        Me.radErsteFam.Text = "Familien/Partnerschaften mit unterschiedlichen Daten"
        '
        'grpZweite
        '
        Me.grpZweite.Controls.Add(Me.radZweitFam)
        Me.grpZweite.Controls.Add(Me.radZweitPer)
        Me.grpZweite.Controls.Add(Me.radZweitZus)
        Me.grpZweite.Location = New System.Drawing.Point(32, 248)
        Me.grpZweite.Name = "grpZweite"
        Me.grpZweite.Size = New System.Drawing.Size(312, 64)
        Me.grpZweite.TabIndex = 3
        Me.grpZweite.TabStop = False
        '
        'radZweitFam
        '
        Me.radZweitFam.Location = New System.Drawing.Point(8, 40)
        Me.radZweitFam.Name = "radZweitFam"
        Me.radZweitFam.Size = New System.Drawing.Size(296, 16)
        Me.radZweitFam.TabIndex = 2
        Me.radZweitFam.Text = "Familien/Partnerschaften mit unterschiedlichen Daten"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(17, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(320, 32)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Die Herkunftsdatei muss weiterhin in unverändertem Zustand gegenüber dem erstmali" & _
            "gen Einlesen vorhanden sein."
        '
        'StammbVglUmf
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(354, 368)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.grpZweite)
        Me.Controls.Add(Me.grpErste)
        Me.Controls.Add(Me.tbDateiGed)
        Me.Controls.Add(Me.radZweit)
        Me.Controls.Add(Me.radErste)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "StammbVglUmf"
        Me.ShowInTaskbar = False
        Me.Text = "Unterschiede im Gedcom-Format"
        Me.grpErste.ResumeLayout(False)
        Me.grpZweite.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
