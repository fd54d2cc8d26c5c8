Partial Public Class EheHochz
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents radKeine As System.Windows.Forms.RadioButton
    Friend WithEvents radEhe As System.Windows.Forms.RadioButton
    Friend WithEvents radHochz As System.Windows.Forms.RadioButton
    Friend WithEvents radBeide As System.Windows.Forms.RadioButton
    Friend WithEvents tbAnzahl As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(EheHochz))
        Me.radKeine = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.radEhe = New System.Windows.Forms.RadioButton()
        Me.radHochz = New System.Windows.Forms.RadioButton()
        Me.radBeide = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tbAnzahl = New System.Windows.Forms.TextBox()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'radKeine
        '
        Me.radKeine.Location = New System.Drawing.Point(8, 40)
        Me.radKeine.Name = "radKeine"
        Me.radKeine.Size = New System.Drawing.Size(56, 16)
        Me.radKeine.TabIndex = 0
        Me.radKeine.Text = "keine"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(288, 32)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Auflistung der Familien nach dem Kriterium, ob Angaben zur Eheschließung oder zur" & _
            " Hochzeit vorhanden sind"
        '
        'radEhe
        '
        Me.radEhe.Location = New System.Drawing.Point(8, 64)
        Me.radEhe.Name = "radEhe"
        Me.radEhe.Size = New System.Drawing.Size(64, 16)
        Me.radEhe.TabIndex = 1
        Me.radEhe.Text = "zu Ehe"
        '
        'radHochz
        '
        Me.radHochz.Location = New System.Drawing.Point(88, 40)
        Me.radHochz.Name = "radHochz"
        Me.radHochz.Size = New System.Drawing.Size(88, 16)
        Me.radHochz.TabIndex = 2
        Me.radHochz.Text = "zu Hochzeit"
        '
        'radBeide
        '
        Me.radBeide.Location = New System.Drawing.Point(88, 64)
        Me.radBeide.Name = "radBeide"
        Me.radBeide.Size = New System.Drawing.Size(72, 16)
        Me.radBeide.TabIndex = 3
        Me.radBeide.Text = "zu beiden"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(216, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 16)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Anzahl:"
        '
        'tbAnzahl
        '
        Me.tbAnzahl.Location = New System.Drawing.Point(216, 56)
        Me.tbAnzahl.Name = "tbAnzahl"
        Me.tbAnzahl.ReadOnly = True
        Me.tbAnzahl.Size = New System.Drawing.Size(64, 20)
        Me.tbAnzahl.TabIndex = 5
        Me.tbAnzahl.TabStop = False
        Me.tbAnzahl.Text = "TextBox1"
        '
        'ListBox1
        '
        Me.ListBox1.HorizontalScrollbar = True
        Me.ListBox1.Location = New System.Drawing.Point(8, 120)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(280, 134)
        Me.ListBox1.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(288, 24)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "dargestellt sind die Familien-Nr, die Personen-Nrn und die Namen der beiden Partn" & _
            "er"
        '
        'Timer1
        '
        Me.Timer1.Interval = 5000
        '
        'EheHochz
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(296, 266)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.tbAnzahl)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.radBeide)
        Me.Controls.Add(Me.radHochz)
        Me.Controls.Add(Me.radEhe)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.radKeine)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "EheHochz"
        Me.ShowInTaskbar = False
        Me.Text = "Ehe- / Hochzeitsangaben"
        Me.ResumeLayout(False)

    End Sub

End Class
