Partial Class StammbVglAbw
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Public WithEvents tbTeil1 As System.Windows.Forms.TextBox
    Public WithEvents chkKleinGross As System.Windows.Forms.CheckBox
    Public WithEvents tbTeil2 As System.Windows.Forms.TextBox
    Public WithEvents tbTeil3 As System.Windows.Forms.TextBox
    Public WithEvents chkFolge As System.Windows.Forms.CheckBox
    Public WithEvents chkOhnedatum As System.Windows.Forms.CheckBox
    Friend WithEvents tbTeil4 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents tbGleich11 As System.Windows.Forms.TextBox
    Public WithEvents tbGleich12 As System.Windows.Forms.TextBox
    Public WithEvents tbGleich22 As System.Windows.Forms.TextBox
    Public WithEvents tbGleich21 As System.Windows.Forms.TextBox
    Public WithEvents chkNamensteil As System.Windows.Forms.CheckBox
    Public WithEvents chkDiffdatum As System.Windows.Forms.CheckBox
    Public WithEvents tbTeil6 As System.Windows.Forms.TextBox
    Public WithEvents tbTeil5 As System.Windows.Forms.TextBox
    Public WithEvents tbTeil7 As System.Windows.Forms.TextBox
    Public WithEvents tbTeil8 As System.Windows.Forms.TextBox
    Public WithEvents tbTeil9 As System.Windows.Forms.TextBox
    Public WithEvents tbTeil10 As System.Windows.Forms.TextBox
    Public WithEvents tbTeil11 As System.Windows.Forms.TextBox
    Public WithEvents tbGleich32 As System.Windows.Forms.TextBox
    Public WithEvents tbGleich31 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(StammbVglAbw))
        Me.Label1 = New System.Windows.Forms.Label
        Me.tbTeil1 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkKleinGross = New System.Windows.Forms.CheckBox
        Me.tbTeil2 = New System.Windows.Forms.TextBox
        Me.tbTeil6 = New System.Windows.Forms.TextBox
        Me.tbTeil5 = New System.Windows.Forms.TextBox
        Me.tbTeil3 = New System.Windows.Forms.TextBox
        Me.chkFolge = New System.Windows.Forms.CheckBox
        Me.tbTeil7 = New System.Windows.Forms.TextBox
        Me.chkDiffdatum = New System.Windows.Forms.CheckBox
        Me.chkOhnedatum = New System.Windows.Forms.CheckBox
        Me.tbTeil8 = New System.Windows.Forms.TextBox
        Me.chkNamensteil = New System.Windows.Forms.CheckBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.tbTeil4 = New System.Windows.Forms.TextBox
        Me.tbTeil9 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.tbGleich11 = New System.Windows.Forms.TextBox
        Me.tbGleich12 = New System.Windows.Forms.TextBox
        Me.tbGleich22 = New System.Windows.Forms.TextBox
        Me.tbGleich21 = New System.Windows.Forms.TextBox
        Me.tbTeil10 = New System.Windows.Forms.TextBox
        Me.tbTeil11 = New System.Windows.Forms.TextBox
        Me.tbGleich32 = New System.Windows.Forms.TextBox
        Me.tbGleich31 = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(256, 48)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Im folgenden Schritt werden beim Vergleich der Namen und Geburtsdaten kleinere Ab" & _
        "weichungen in Kauf genommen:"
        '
        'tbTeil1
        '
        Me.tbTeil1.Location = New System.Drawing.Point(16, 232)
        Me.tbTeil1.Name = "tbTeil1"
        Me.tbTeil1.Size = New System.Drawing.Size(64, 20)
        Me.tbTeil1.TabIndex = 8
        Me.tbTeil1.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 200)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(248, 28)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "folgende Vornamensteile werden ignoriert: (z.B. Wortteil, Klammer, Punkt, Komma, " & _
        "Unterstrich)"
        '
        'chkKleinGross
        '
        Me.chkKleinGross.Location = New System.Drawing.Point(16, 72)
        Me.chkKleinGross.Name = "chkKleinGross"
        Me.chkKleinGross.Size = New System.Drawing.Size(208, 16)
        Me.chkKleinGross.TabIndex = 2
        Me.chkKleinGross.Text = "Klein-/Großschreibung wird ignoriert"
        '
        'tbTeil2
        '
        Me.tbTeil2.Location = New System.Drawing.Point(88, 232)
        Me.tbTeil2.Name = "tbTeil2"
        Me.tbTeil2.Size = New System.Drawing.Size(64, 20)
        Me.tbTeil2.TabIndex = 9
        Me.tbTeil2.Text = ""
        '
        'tbTeil6
        '
        Me.tbTeil6.Location = New System.Drawing.Point(48, 264)
        Me.tbTeil6.Name = "tbTeil6"
        Me.tbTeil6.Size = New System.Drawing.Size(24, 20)
        Me.tbTeil6.TabIndex = 13
        Me.tbTeil6.Text = ""
        '
        'tbTeil5
        '
        Me.tbTeil5.Location = New System.Drawing.Point(16, 264)
        Me.tbTeil5.Name = "tbTeil5"
        Me.tbTeil5.Size = New System.Drawing.Size(24, 20)
        Me.tbTeil5.TabIndex = 12
        Me.tbTeil5.Text = ""
        '
        'tbTeil3
        '
        Me.tbTeil3.Location = New System.Drawing.Point(160, 232)
        Me.tbTeil3.Name = "tbTeil3"
        Me.tbTeil3.Size = New System.Drawing.Size(40, 20)
        Me.tbTeil3.TabIndex = 10
        Me.tbTeil3.Text = ""
        '
        'chkFolge
        '
        Me.chkFolge.Location = New System.Drawing.Point(16, 96)
        Me.chkFolge.Name = "chkFolge"
        Me.chkFolge.Size = New System.Drawing.Size(208, 16)
        Me.chkFolge.TabIndex = 3
        Me.chkFolge.Text = "Reihenfolge der Vornamen beliebig"
        '
        'tbTeil7
        '
        Me.tbTeil7.Location = New System.Drawing.Point(80, 264)
        Me.tbTeil7.Name = "tbTeil7"
        Me.tbTeil7.Size = New System.Drawing.Size(24, 20)
        Me.tbTeil7.TabIndex = 14
        Me.tbTeil7.Text = ""
        '
        'chkDiffdatum
        '
        Me.chkDiffdatum.Location = New System.Drawing.Point(16, 144)
        Me.chkDiffdatum.Name = "chkDiffdatum"
        Me.chkDiffdatum.Size = New System.Drawing.Size(232, 16)
        Me.chkDiffdatum.TabIndex = 5
        Me.chkDiffdatum.Text = "eine Datumskomponente darf abweichen"
        '
        'chkOhnedatum
        '
        Me.chkOhnedatum.Location = New System.Drawing.Point(16, 168)
        Me.chkOhnedatum.Name = "chkOhnedatum"
        Me.chkOhnedatum.Size = New System.Drawing.Size(208, 16)
        Me.chkOhnedatum.TabIndex = 6
        Me.chkOhnedatum.Text = "Datum darf fehlen"
        '
        'tbTeil8
        '
        Me.tbTeil8.Location = New System.Drawing.Point(112, 264)
        Me.tbTeil8.Name = "tbTeil8"
        Me.tbTeil8.Size = New System.Drawing.Size(24, 20)
        Me.tbTeil8.TabIndex = 15
        Me.tbTeil8.Text = ""
        '
        'chkNamensteil
        '
        Me.chkNamensteil.Location = New System.Drawing.Point(16, 120)
        Me.chkNamensteil.Name = "chkNamensteil"
        Me.chkNamensteil.Size = New System.Drawing.Size(208, 16)
        Me.chkNamensteil.TabIndex = 4
        Me.chkNamensteil.Text = "Vornamensteile dürfen fehlen"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(152, 400)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(80, 24)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(48, 400)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(64, 24)
        Me.btnCancel.TabIndex = 26
        Me.btnCancel.Text = "Abbruch"
        '
        'tbTeil4
        '
        Me.tbTeil4.Location = New System.Drawing.Point(208, 232)
        Me.tbTeil4.Name = "tbTeil4"
        Me.tbTeil4.Size = New System.Drawing.Size(40, 20)
        Me.tbTeil4.TabIndex = 11
        Me.tbTeil4.Text = ""
        '
        'tbTeil9
        '
        Me.tbTeil9.Location = New System.Drawing.Point(144, 264)
        Me.tbTeil9.Name = "tbTeil9"
        Me.tbTeil9.Size = New System.Drawing.Size(24, 20)
        Me.tbTeil9.TabIndex = 16
        Me.tbTeil9.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 296)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(256, 14)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "folgende Wortteile im Familiennamen werden"
        '
        'tbGleich11
        '
        Me.tbGleich11.Location = New System.Drawing.Point(120, 312)
        Me.tbGleich11.Name = "tbGleich11"
        Me.tbGleich11.Size = New System.Drawing.Size(72, 20)
        Me.tbGleich11.TabIndex = 20
        Me.tbGleich11.Text = ""
        '
        'tbGleich12
        '
        Me.tbGleich12.Location = New System.Drawing.Point(192, 312)
        Me.tbGleich12.Name = "tbGleich12"
        Me.tbGleich12.Size = New System.Drawing.Size(72, 20)
        Me.tbGleich12.TabIndex = 21
        Me.tbGleich12.Text = ""
        '
        'tbGleich22
        '
        Me.tbGleich22.Location = New System.Drawing.Point(192, 336)
        Me.tbGleich22.Name = "tbGleich22"
        Me.tbGleich22.Size = New System.Drawing.Size(72, 20)
        Me.tbGleich22.TabIndex = 23
        Me.tbGleich22.Text = ""
        '
        'tbGleich21
        '
        Me.tbGleich21.Location = New System.Drawing.Point(120, 336)
        Me.tbGleich21.Name = "tbGleich21"
        Me.tbGleich21.Size = New System.Drawing.Size(72, 20)
        Me.tbGleich21.TabIndex = 22
        Me.tbGleich21.Text = ""
        '
        'tbTeil10
        '
        Me.tbTeil10.Location = New System.Drawing.Point(176, 264)
        Me.tbTeil10.Name = "tbTeil10"
        Me.tbTeil10.Size = New System.Drawing.Size(24, 20)
        Me.tbTeil10.TabIndex = 17
        Me.tbTeil10.Text = ""
        '
        'tbTeil11
        '
        Me.tbTeil11.Location = New System.Drawing.Point(208, 264)
        Me.tbTeil11.Name = "tbTeil11"
        Me.tbTeil11.Size = New System.Drawing.Size(24, 20)
        Me.tbTeil11.TabIndex = 18
        Me.tbTeil11.Text = ""
        '
        'tbGleich32
        '
        Me.tbGleich32.Location = New System.Drawing.Point(192, 360)
        Me.tbGleich32.Name = "tbGleich32"
        Me.tbGleich32.Size = New System.Drawing.Size(72, 20)
        Me.tbGleich32.TabIndex = 25
        Me.tbGleich32.Text = ""
        '
        'tbGleich31
        '
        Me.tbGleich31.Location = New System.Drawing.Point(120, 360)
        Me.tbGleich31.Name = "tbGleich31"
        Me.tbGleich31.Size = New System.Drawing.Size(72, 20)
        Me.tbGleich31.TabIndex = 24
        Me.tbGleich31.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 310)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(112, 58)
        Me.Label4.TabIndex = 27
        Me.Label4.Text = "gleichgesetzt: (linker Teilstring wird durch rechten ersetzt, z.B. 'Schmidt' - 'S" & _
        "chmitt'"
        '
        'StammbVglAbw
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(274, 438)
        Me.Controls.Add(Me.tbGleich32)
        Me.Controls.Add(Me.tbGleich31)
        Me.Controls.Add(Me.tbTeil11)
        Me.Controls.Add(Me.tbTeil10)
        Me.Controls.Add(Me.tbGleich22)
        Me.Controls.Add(Me.tbGleich21)
        Me.Controls.Add(Me.tbGleich12)
        Me.Controls.Add(Me.tbGleich11)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tbTeil9)
        Me.Controls.Add(Me.tbTeil4)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chkNamensteil)
        Me.Controls.Add(Me.tbTeil8)
        Me.Controls.Add(Me.chkOhnedatum)
        Me.Controls.Add(Me.chkDiffdatum)
        Me.Controls.Add(Me.tbTeil7)
        Me.Controls.Add(Me.chkFolge)
        Me.Controls.Add(Me.tbTeil3)
        Me.Controls.Add(Me.tbTeil5)
        Me.Controls.Add(Me.tbTeil6)
        Me.Controls.Add(Me.tbTeil2)
        Me.Controls.Add(Me.chkKleinGross)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tbTeil1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "StammbVglAbw"
        Me.ShowInTaskbar = False
        Me.Text = "zulässige Abweichungen"
        Me.ResumeLayout(False)

    End Sub

End Class
