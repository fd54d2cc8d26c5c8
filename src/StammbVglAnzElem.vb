Public Class StammbVglAnzElem
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem Aufruf von InitializeComponent() hinzu

    End Sub

    Public Sub New(ByVal elemente() As Integer, ByVal klartexte() As String, ByVal syntaxele() As String)

        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem Aufruf von InitializeComponent() hinzu

        Dim k As Integer
        For k = 0 To elemente.Length - 1
            ' Only elements with a count above zero are listed; zero or negative counts are left
            ' out. klartexte and syntaxele need at least as many entries as elemente.
            If elemente(k) > 0 Then
                Dim aitem As ListViewItem
                aitem = ListView1.Items.Add(klartexte(k))
                aitem.SubItems.Add(syntaxele(k))
                aitem.SubItems.Add(CStr(elemente(k)))
            End If
        Next

    End Sub

    Public Sub New(ByVal stufung() As String, ByVal klartexte() As String, ByVal syntaxele() As String)
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        Me.Text = "alle berücksichtigten Elemente"

        'Fügen Sie Initialisierungen nach dem Aufruf von InitializeComponent() hinzu
        Klartext.Text = "Stufung"
        Klartext.Width = 50
        SyntaxElem.Text = "Syntax-Element"
        SyntaxElem.Width = 140
        ' The Anzahl column holds the description in this mode.
        Anzahl.Text = "Beschreibung"
        Anzahl.Width = 260
        ' Form width is the column sum plus 40: 50+140+260+40 = 490.
        Me.Width = Klartext.Width + SyntaxElem.Width + Anzahl.Width + 40
        Dim k As Integer
        For k = 0 To stufung.Length - 1
            Dim aitem As ListViewItem
            aitem = ListView1.Items.Add(stufung(k))
            aitem.SubItems.Add(syntaxele(k))
            aitem.SubItems.Add(klartexte(k))
        Next

    End Sub

End Class
