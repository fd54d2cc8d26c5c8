' An about dialog. Clicking the link label opens its text, and clicking the form or Label1, or
' pressing any key, closes it.
Imports System.Windows.Forms

Partial Public Class FormInfoUeber
    Inherits System.Windows.Forms.Form

    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub LinkLabel1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LinkLabel1.Click
        ' The shell opens the text with its associated program, such as a browser for a web
        ' address.
        Diagnostics.Process.Start(LinkLabel1.Text)
    End Sub

    Private Sub FormInfoUeber_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        Me.Close()
    End Sub

    Private Sub FormInfoUeber_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        Me.Close()
    End Sub

    Private Sub Label1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.Click
        Me.Close()
    End Sub
End Class
