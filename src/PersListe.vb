' Shows a person list in a text box; each Zufuegen call appends one line with the id, trimmed
' family and first names, and birth date.
Partial Public Class PersListe

    Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        Me.Text = "Personenliste"
    End Sub

    Public Sub Zufuegen(ByVal persid As Integer, ByVal pers As Person)
        With TextBox1
            ' Appends to the existing text, so entries keep call order; for example, id 7 with
            ' family name "Muster " and first name "Anna" gives "7 - Muster, Anna, " followed by
            ' the birth date.
            .Text = .Text & persid.ToString & " - " & _
                pers.famname.Trim & ", " & _
                pers.vorname.Trim & ", " & _
                pers.gebdatum & vbCrLf
        End With
    End Sub


End Class
