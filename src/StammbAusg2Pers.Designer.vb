Partial Class StammbAusg2Pers
    Inherits System.Windows.Forms.Form

	'Die Form überschreibt den Löschvorgang der Basisklasse, um Komponenten zu bereinigen.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	Friend WithEvents cbPers1 As System.Windows.Forms.ComboBox
	Friend WithEvents cbPers2 As System.Windows.Forms.ComboBox
	Friend WithEvents tb1 As System.Windows.Forms.TextBox
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents btnEnde As System.Windows.Forms.Button
    Friend WithEvents lblBeschrift As System.Windows.Forms.Label

	'Diese Anzeige (Form) enthält Windows-Steuerelemente (Controls).
	' Der Designer benötigt folgende Deklaration. Dieser erstellt diesen Code.
	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' Spezielle Funktion zur Unterstützung des Windows-Formular-Designers -
	''' Öffnen oder Ändern mit diesem Code-Editor nicht möglich.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(StammbAusg2Pers))
		Me.tb1 = New System.Windows.Forms.TextBox
		Me.cbPers1 = New System.Windows.Forms.ComboBox
		Me.cbPers2 = New System.Windows.Forms.ComboBox
		Me.btnOK = New System.Windows.Forms.Button
		Me.lblBeschrift = New System.Windows.Forms.Label
		Me.btnEnde = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'tb1
		'
		Me.tb1.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.tb1.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.tb1.Location = New System.Drawing.Point(0, 78)
		Me.tb1.Multiline = True
		Me.tb1.Name = "tb1"
		Me.tb1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.tb1.Size = New System.Drawing.Size(376, 208)
		Me.tb1.TabIndex = 3
		Me.tb1.Text = ""
		'
		'cbPers1
		'
		Me.cbPers1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbPers1.Location = New System.Drawing.Point(8, 40)
		Me.cbPers1.Name = "cbPers1"
		Me.cbPers1.Size = New System.Drawing.Size(140, 21)
		Me.cbPers1.Sorted = True
		Me.cbPers1.TabIndex = 0
		'
		'cbPers2
		'
		Me.cbPers2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbPers2.Location = New System.Drawing.Point(160, 40)
		Me.cbPers2.Name = "cbPers2"
		Me.cbPers2.Size = New System.Drawing.Size(140, 21)
		Me.cbPers2.Sorted = True
		Me.cbPers2.TabIndex = 1
		'
		'btnOK
		'
		Me.btnOK.Location = New System.Drawing.Point(304, 40)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(64, 24)
		Me.btnOK.TabIndex = 2
		Me.btnOK.Text = "anzeigen"
		'
		'lblBeschrift
		'
		Me.lblBeschrift.Location = New System.Drawing.Point(8, 8)
		Me.lblBeschrift.Name = "lblBeschrift"
		Me.lblBeschrift.Size = New System.Drawing.Size(288, 56)
		Me.lblBeschrift.TabIndex = 4
		Me.lblBeschrift.Text = "Diese Funktion zeigt das Verwandschaftsverhältnis zwischen zwei auszuwählenden Pe" & _
		"rsonen an."
		'
		'btnEnde
		'
		Me.btnEnde.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnEnde.Location = New System.Drawing.Point(144, 64)
		Me.btnEnde.Name = "btnEnde"
		Me.btnEnde.Size = New System.Drawing.Size(96, 24)
		Me.btnEnde.TabIndex = 5
		Me.btnEnde.TabStop = False
		Me.btnEnde.Text = "Ende - vedeckt"
		'
		'StammbAusg2Pers
		'
		Me.AcceptButton = Me.btnOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.btnEnde
		Me.ClientSize = New System.Drawing.Size(376, 286)
		Me.Controls.Add(Me.tb1)
		Me.Controls.Add(Me.btnEnde)
		Me.Controls.Add(Me.btnOK)
		Me.Controls.Add(Me.cbPers1)
		Me.Controls.Add(Me.cbPers2)
		Me.Controls.Add(Me.lblBeschrift)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "StammbAusg2Pers"
		Me.Text = "Verwandschaft zwischen zwei Personen"
		Me.ResumeLayout(False)

	End Sub

End Class
