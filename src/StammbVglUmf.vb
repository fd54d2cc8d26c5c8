''' <summary>
''' Sets which of two main options (radErste, radZweit) and their three sub-options each may be
''' chosen, based on the Enabled states the six sub-option buttons have when the form loads. Load
''' saves those states, disables a main option whose three sub-options are all disabled, and blocks
''' OK if neither remains. Otherwise it checks a usable main option and runs both CheckedChanged
''' handlers. Those handlers restore the saved states for the checked group and disable the other
''' group's sub-options.
''' </summary>
Public Class StammbVglUmf

    Private ersteZusEnab As Boolean
    Private erstePerEnab As Boolean
    Private ersteFamEnab As Boolean
    Private zweitZusEnab As Boolean
    Private zweitPerEnab As Boolean
    Private zweitFamEnab As Boolean


    Private Sub StammbVglUmf_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' These must be saved before any handler runs, because the handlers overwrite Enabled and
        ' these fields are then the only record of it.
        ersteZusEnab = radErsteZus.Enabled
        erstePerEnab = radErstePer.Enabled
        ersteFamEnab = radErsteFam.Enabled
        zweitZusEnab = radZweitZus.Enabled
        zweitPerEnab = radZweitPer.Enabled
        zweitFamEnab = radZweitFam.Enabled

        If Not ersteZusEnab And Not erstePerEnab And Not ersteFamEnab Then
            radErste.Enabled = False
        End If
        If Not zweitZusEnab And Not zweitPerEnab And Not zweitFamEnab Then
            radZweit.Enabled = False
        End If
        If Not radErste.Enabled And Not radZweit.Enabled Then
            btnOK.Enabled = False
            MsgBox("Es gibt keine unterschiedlichen Daten")
        Else
            ' When both main options are usable, radErste is chosen.
            If Not radErste.Enabled Then
                radZweit.Checked = True
            Else : radErste.Checked = True
            End If
            ' Both handlers are called directly, so both groups match the selection even if
            ' setting Checked raised no event.
            radErste_CheckedChanged(Nothing, Nothing)
            radZweit_CheckedChanged(Nothing, Nothing)
        End If
    End Sub

    Private Sub radErste_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radErste.CheckedChanged
        If radErste.Checked Then
            ' Example: if only erstePerEnab is True, only radErstePer becomes selectable again.
            radErsteZus.Enabled = ersteZusEnab
            radErstePer.Enabled = erstePerEnab
            radErsteFam.Enabled = ersteFamEnab
        Else
            radErsteZus.Enabled = False
            radErstePer.Enabled = False
            radErsteFam.Enabled = False
        End If
    End Sub

    Private Sub radZweit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radZweit.CheckedChanged
        If radZweit.Checked Then
            radZweitZus.Enabled = zweitZusEnab
            radZweitPer.Enabled = zweitPerEnab
            radZweitFam.Enabled = zweitFamEnab
        Else
            radZweitZus.Enabled = False
            radZweitPer.Enabled = False
            radZweitFam.Enabled = False
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub
End Class
