Public Class SeitenTests

    <Fact>
    Public Sub SeitenweiseSpeichernMitSeitenumbruechen()
        Dim ordner As String = TestHilfe.Ordner()
        Dim f As StammbAusg = Ausgabe(ordner)
        f.rdSeitweise.Checked = True
        Dim zeilen, zeichen As Decimal
        Dim blaetter As Integer
        Dim titel As List(Of String) = Dialoge(Sub() f.btnSpeichern.PerformClick(),
            Sub(d)
                Dim s As SeitenEinstell = CType(d, SeitenEinstell)
                zeilen = s.upSLaenge.Value
                zeichen = s.upZLaenge.Value
                ' pages of 15 lines, so the tree needs several
                Dim vorher(,) As Integer = s.seitTeil
                s.upSLaenge.Value = 15
                ' and lines of 20 characters, so each page is cut into slices
                s.upZLaenge.Value = 20
                ' the sheet preview, painted anew, divides the tree into pages
                For i As Integer = 1 To 100
                    Application.DoEvents()
                    If s.seitTeil IsNot Nothing AndAlso s.seitTeil IsNot vorher Then Exit For
                    Threading.Thread.Sleep(50)
                Next
                For a As Integer = 0 To s.seitTeil.GetLength(0) - 1
                    blaetter += s.seitTeil(a, 1)
                Next
                s.btnOK.PerformClick()
            End Sub)
        Assert.Equal({"Seiten-Einstellungen"}, titel)
        ' a page of 627 x 969 hundredths of an inch less the margins, in Courier New of the preview's size
        Assert.InRange(zeilen, 40, 90)
        Assert.InRange(zeichen, 50, 120)
        Dim rtf As String = File.ReadAllText(Path.Combine(ordner, "Baum.rtf"), System.Text.Encoding.Default)
        Assert.StartsWith("{\rtf1\ansi", rtf)
        Assert.True(rtf.Split({"\page"}, StringSplitOptions.None).Length > 2)
        ' a page break after every slice, the last one before the notes
        Dim baum As String = rtf.Substring(0, rtf.IndexOf("Stammbaum erstellt am"))
        Assert.Equal(blaetter, baum.Split({"\page"}, StringSplitOptions.None).Length - 1)
        Assert.Contains("Thomas", rtf)
        Assert.Contains("Stammbaum erstellt am " & CStr(Today), rtf)
        f.Close()
    End Sub

End Class
