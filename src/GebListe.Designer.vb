Partial Public Class GebListe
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
        Me.TextBox1.Font = New System.Drawing.Font("Courier New", 9)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.TabIndex = 0
        '
        'GebListe
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(400, 400)
        Me.Controls.Add(Me.TextBox1)
        Me.Icon = CType(rm.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GebListe"
        Me.ShowInTaskbar = False
        Me.Text = "Liste"

    End Sub

End Class
