' Hilfsmittel der Tests: Arbeitsordner mit den Beispieldateien und das Bedienen modaler Dialoge
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module TestHilfe

    ''' <summary>
    ''' A fresh folder holding copies of the test data files, so that outputs of one test do not
    ''' reach another.
    ''' </summary>
    Public Function Ordner() As String
        Dim quelle As String = AppDomain.CurrentDomain.BaseDirectory
        Dim ziel As String = Path.Combine(Path.GetTempPath(), "StammbTest" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(ziel)
        For Each datei As String In Directory.GetFiles(quelle, "*.ged")
            File.Copy(datei, Path.Combine(ziel, Path.GetFileName(datei)))
        Next
        Return ziel
    End Function

    ''' <summary>
    ''' Runs ausloesen, which opens modal windows. Each window that opens meanwhile is handed in
    ''' turn to the next of bearbeiten (Nothing: only closed) and is closed afterwards if still
    ''' open. Returns the titles of the windows in the order they opened.
    ''' </summary>
    Public Function Dialoge(ByVal ausloesen As Action, ByVal ParamArray bearbeiten() As Action(Of Form)) As List(Of String)
        Dim gesehen As New List(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim titel As New List(Of String)
        Dim uhr As New Timer With {.Interval = 100}
        AddHandler uhr.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If Not gesehen.Contains(f) AndAlso f.Visible Then
                        gesehen.Add(f)
                        titel.Add(f.Text)
                        Dim nr As Integer = titel.Count - 1
                        If nr < bearbeiten.Length AndAlso bearbeiten(nr) IsNot Nothing Then bearbeiten(nr)(f)
                        If Not f.IsDisposed AndAlso f.Visible Then f.Close()
                    End If
                Next
            End Sub
        uhr.Start()
        Try
            ausloesen()
        Finally
            uhr.Stop()
        End Try
        Return titel
    End Function

    ''' <summary>Clicks the button of a window (a message box too) whose text, without "&amp;", is text.</summary>
    Public Sub Knopf(ByVal f As Control, ByVal text As String)
        For Each c As Control In f.Controls
            If TypeOf c Is Button AndAlso c.Text.Replace("&", "") = text Then
                CType(c, Button).PerformClick()
                Return
            End If
            If c.HasChildren Then Knopf(c, text)
        Next
    End Sub

    ''' <summary>The text of a message box (Mono's MessageBoxForm keeps it in msgbox_text).</summary>
    Public Function Meldungstext(ByVal f As Form) As String
        Return CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
    End Function

    ''' <summary>StammbAusg shown, with file read in and (verarbeiten) the tree processed.</summary>
    Public Function Ausgabe(ByVal ordner As String, Optional ByVal datei As String = "Beispiel1.ged",
                            Optional ByVal verarbeiten As Boolean = True) As StammbAusg
        Dim f As New StammbAusg
        f.Show()
        f.tbGedDatei.Text = Path.Combine(ordner, datei)
        f.tbRtfDatei.Text = Path.Combine(ordner, "Baum.rtf")
        Dialoge(Sub() f.btnEinlesen.PerformClick())
        If verarbeiten Then Dialoge(Sub() f.btnStart.PerformClick())
        Return f
    End Function

    ''' <summary>Sonderfunktionen "Begrenzung für Teilbaum": the couple paar is added and confirmed.</summary>
    Public Sub Begrenzen(ByVal f As StammbAusg, ByVal paar As String)
        Dialoge(Sub() f.mnuBegrenz.PerformClick(),
            Sub(d)
                Dim b As StammbAusgBegrenz = CType(d, StammbAusgBegrenz)
                b.cbPartSch.SelectedItem = paar
                b.btnZufueg.PerformClick()
                b.btnOK.PerformClick()
            End Sub)
    End Sub

    ''' <summary>StammbVergl shown, with both files read in; titel: the windows that the reading opened.</summary>
    Public Function Vergleich(ByVal ordner As String, Optional ByVal datei1 As String = "Beispiel1.ged",
                              Optional ByVal datei2 As String = "Beispiel2.ged",
                              Optional ByRef titel As List(Of String) = Nothing) As StammbVergl
        ' Sub Main shows StammbAusg first, which sets its shared AuswahlPersonen
        If StammbAusg.AuswahlPersonen Is Nothing Then
            Dim a As New StammbAusg
            a.Show()
            a.Close()
        End If
        Dim f As New StammbVergl
        f.Show()
        f.tbGedDatei1.Text = Path.Combine(ordner, datei1)
        f.tbGedDatei2.Text = Path.Combine(ordner, datei2)
        f.tbDiffDatei.Text = Path.Combine(ordner, "Unterschiede.txt")
        f.tbDiffGed.Text = Path.Combine(ordner, "Unterschiede.ged")
        f.tbFixZuord.Text = ""
        titel = Dialoge(Sub() f.btnEinlesen.PerformClick())
        Return f
    End Function

    ''' <summary>The lines in the text box of the list window that ausloesen opens.</summary>
    Public Function ListenZeilen(ByVal ausloesen As Action) As String()
        Dim text As String = Nothing
        Dialoge(ausloesen, Sub(f) text = f.Controls.OfType(Of TextBox)().First().Text)
        Return text.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

End Module
