''' <summary>
''' Dialog form that collects eleven text parts and three pairs of comparison fields, optionally
''' uppercases them all on OK, then closes with an OK result so the caller can read the entries.
''' </summary>
Public Class StammbVglAbw

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Entries are uppercased only when the checkbox is ticked; otherwise they are returned
        ' exactly as typed.
        If (chkKleinGross.Checked) Then
            tbTeil1.Text = tbTeil1.Text.ToUpper() : tbTeil2.Text = tbTeil2.Text.ToUpper() : tbTeil3.Text = tbTeil3.Text.ToUpper() : tbTeil4.Text = tbTeil4.Text.ToUpper()
            tbTeil5.Text = tbTeil5.Text.ToUpper() : tbTeil6.Text = tbTeil6.Text.ToUpper() : tbTeil7.Text = tbTeil7.Text.ToUpper() : tbTeil8.Text = tbTeil8.Text.ToUpper()
            tbTeil9.Text = tbTeil9.Text.ToUpper() : tbTeil10.Text = tbTeil10.Text.ToUpper() : tbTeil11.Text = tbTeil11.Text.ToUpper()
            tbGleich11.Text = tbGleich11.Text.ToUpper() : tbGleich12.Text = tbGleich12.Text.ToUpper()
            tbGleich21.Text = tbGleich21.Text.ToUpper() : tbGleich22.Text = tbGleich22.Text.ToUpper()
            tbGleich31.Text = tbGleich31.Text.ToUpper() : tbGleich32.Text = tbGleich32.Text.ToUpper()
        End If
        ' Setting DialogResult before closing makes ShowDialog return OK to the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
