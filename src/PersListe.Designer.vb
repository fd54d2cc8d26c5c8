Partial Public Class PersListe
    Inherits System.Windows.Forms.Form

    Public WithEvents TextBox1 As System.Windows.Forms.TextBox
    Private Sub InitializeComponent()
        Dim rm As _
         New Resources.ResourceManager(GetType(StammbVergl))
        Me.TextBox1 = New System.Windows.Forms.TextBox
        '
        'TextBox1
        '
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox1.Location = New System.Drawing.Point(0, 0)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(292, 251)
        Me.TextBox1.TabIndex = 0
        '
        'PersListe
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(292, 254)
        Me.Controls.Add(Me.TextBox1)
        Me.Icon = CType(rm.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Liste"
        Me.ShowInTaskbar = False
        Me.Text = "Liste"

    End Sub

End Class
