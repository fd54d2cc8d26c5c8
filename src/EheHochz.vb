' Fills ListBox1 from one of four public string arrays and shows that array's count in tbAnzahl.
' The caller must fill famkei, famehe, famhzt and famdop. Each radio button's Click handler clears
' the list and loads its own array. On load, the form also lays a yellow notice label over its
' controls, and Timer1 removes that label on its first tick.
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms

Partial Public Class EheHochz
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Each handler reads .Length directly, so the array it uses must be assigned before its radio
    ''' button is clicked.
    ''' </summary>
    Public famkei(), famehe(), famhzt(), famdop() As String
    Private Sub radKeine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radKeine.Click
        ListBox1.Items.Clear()
        ListBox1.Items.AddRange(famkei)
        tbAnzahl.Text = CStr(famkei.Length)
    End Sub

    Private Sub radEhe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radEhe.Click
        ListBox1.Items.Clear()
        ListBox1.Items.AddRange(famehe)
        tbAnzahl.Text = CStr(famehe.Length)
    End Sub

    Private Sub radHochz_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radHochz.Click
        ListBox1.Items.Clear()
        ListBox1.Items.AddRange(famhzt)
        tbAnzahl.Text = CStr(famhzt.Length)
    End Sub

    Private Sub radBeide_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles radBeide.Click
        ListBox1.Items.Clear()
        ListBox1.Items.AddRange(famdop)
        tbAnzahl.Text = CStr(famdop.Length)
    End Sub

    Private Sub EheHochz_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        radKeine.Checked = True

        ' Hinweis
        Dim lab As Label = New Label()
        ' The notice says this function was meant for one-time use, to bring marriage dates in a
        ' file into one uniform format.
        Dim hinweis As String = "Diese Funktion diente nur zur einmaligen "
        hinweis &= "Verwendung, um in einer Datei die "
        hinweis &= "Eheschließungsdaten einheitlich darzustellen"
        lab.Text = hinweis
        lab.BackColor = Color.LightYellow
        lab.BorderStyle = BorderStyle.FixedSingle
        lab.Font = New Font("Arial", 16)
        lab.Location = New Point(20, 20)
        lab.Size = New Size(250, 200)
        lab.TextAlign = ContentAlignment.MiddleCenter
        Me.Controls.Add(lab)
        ' Index 0 puts the label at the top of the z-order, so it covers the other controls.
        Me.Controls.SetChildIndex(lab, 0)
        lab.Show()
        ' Lets the label paint before the load handler goes on.
        Application.DoEvents()

        ' Kept so that the Tick handler can find and remove it.
        LabelHinweis = lab

        Timer1.Start()
    End Sub

    Private LabelHinweis As Label
    ''' <summary>
    ''' Stopping the timer makes the removal run only once.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.Controls.Remove(LabelHinweis)
        Timer1.Stop()
    End Sub
End Class
