Partial Class StammbAusgBegrenz
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	Private components As System.ComponentModel.IContainer

	Friend WithEvents cbPartSch As System.Windows.Forms.ComboBox
	Friend WithEvents listPartAus As System.Windows.Forms.ListBox
	Friend WithEvents btnEntf As System.Windows.Forms.Button
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents btnZufueg As System.Windows.Forms.Button
	Friend WithEvents btnOK As System.Windows.Forms.Button
	Friend WithEvents btnCancel As System.Windows.Forms.Button

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(StammbAusgBegrenz))
		Me.Label1 = New System.Windows.Forms.Label
		Me.cbPartSch = New System.Windows.Forms.ComboBox
		Me.btnZufueg = New System.Windows.Forms.Button
		Me.listPartAus = New System.Windows.Forms.ListBox
		Me.btnEntf = New System.Windows.Forms.Button
		Me.btnOK = New System.Windows.Forms.Button
		Me.btnCancel = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.Location = New System.Drawing.Point(16, 8)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(488, 28)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "Um einen Teilstammbaum zu erzeugen, können Sie Partnerschaften festlegen, bei de" & _
		"nen die Verarbeitung abgeschnitten werden soll."
		'
		'cbPartSch
		'
		Me.cbPartSch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.cbPartSch.Location = New System.Drawing.Point(24, 48)
		Me.cbPartSch.Name = "cbPartSch"
		Me.cbPartSch.Size = New System.Drawing.Size(400, 21)
		Me.cbPartSch.Sorted = True
		Me.cbPartSch.TabIndex = 1
		'
		'btnZufueg
		'
		Me.btnZufueg.Location = New System.Drawing.Point(432, 48)
		Me.btnZufueg.Name = "btnZufueg"
		Me.btnZufueg.Size = New System.Drawing.Size(72, 24)
		Me.btnZufueg.TabIndex = 2
		Me.btnZufueg.Text = "zufügen"
		'
		'listPartAus
		'
		Me.listPartAus.Location = New System.Drawing.Point(24, 80)
		Me.listPartAus.Name = "listPartAus"
		Me.listPartAus.Size = New System.Drawing.Size(400, 69)
		Me.listPartAus.TabIndex = 3
		'
		'btnEntf
		'
		Me.btnEntf.Location = New System.Drawing.Point(424, 128)
		Me.btnEntf.Name = "btnEntf"
		Me.btnEntf.Size = New System.Drawing.Size(72, 24)
		Me.btnEntf.TabIndex = 5
		Me.btnEntf.Text = "entfernen"
		'
		'btnOK
		'
		Me.btnOK.Location = New System.Drawing.Point(160, 168)
		Me.btnOK.Name = "btnOK"
		Me.btnOK.Size = New System.Drawing.Size(72, 24)
		Me.btnOK.TabIndex = 6
		Me.btnOK.Text = "OK"
		'
		'btnCancel
		'
		Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.btnCancel.Location = New System.Drawing.Point(288, 168)
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Size = New System.Drawing.Size(72, 24)
		Me.btnCancel.TabIndex = 7
		Me.btnCancel.Text = "abbrechen"
		'
		'StammbAusgBegrenz
		'
		Me.AcceptButton = Me.btnOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.btnCancel
		Me.ClientSize = New System.Drawing.Size(504, 206)
		Me.Controls.Add(Me.btnCancel)
		Me.Controls.Add(Me.btnOK)
		Me.Controls.Add(Me.btnEntf)
		Me.Controls.Add(Me.listPartAus)
		Me.Controls.Add(Me.btnZufueg)
		Me.Controls.Add(Me.cbPartSch)
		Me.Controls.Add(Me.Label1)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "StammbAusgBegrenz"
		Me.Text = "Begrenzung für Teilbaum"
		Me.ResumeLayout(False)

	End Sub

#End Region

End Class
