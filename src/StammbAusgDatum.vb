''' <summary>
''' Lists the persons of prs that have a birth date (geburt True) or a death date, ordered by
''' year, month and day.
''' </summary>
Public Class StammbAusgDatum
    Inherits GebListe

    Sub New(ByVal prs() As Person, ByVal geburt As Boolean)
        MyBase.New()
        Dim pnr As Integer
        Dim datum As String
        Dim teile() As Integer

        If geburt Then
            Me.Text = "Personen nach Geburtsdatum"
        Else
            Me.Text = "Personen nach Todesdatum"
        End If
        ' prs(0) ist der unbenutzte Platz
        For pnr = 1 To prs.Length - 1
            If geburt Then datum = prs(pnr).gebdatum Else datum = prs(pnr).toddatum
            If Trim(datum).Length > 0 Then
                teile = StammbVergl.DatumZerlegen(datum)
                ZeileZufuegen(Format(teile(2), "0000") & Format(teile(1), "00") & Format(teile(0), "00"), _
                    datum, prs(pnr).famname, prs(pnr).vorname)
            End If
        Next pnr
        Sortieren()
    End Sub

End Class
