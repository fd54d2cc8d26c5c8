Public Class SeitenEinstell

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub

    Public sippZeilen(,) As Integer '2-Dimensional Array enthält Schüleranzahl und Zeichenanzahl nur der Schüler einer Partnerschaft
    Public anzPartSchaft As Integer
    ''' <summary>
    ''' Column 2 holds the index of the first entry printed on the slice.
    ''' </summary>
    Public seitTeil(,) As Integer
    '   2-Dimensional Array enthaelt fuers Drucken eines Blattes die Werte:
    'Anfangsspalte( über Gesamtzahl  hinweg)(wird derzeit nicht weitergegeben)
    'Zeilenzahl

    Private dummy As Boolean


    Private Sub SeitenEinstell_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The button is moved out of view, but it stays the form's CancelButton, so Esc still
        ' closes the dialog with Cancel.
        btnCancel.Location = New Point(0, -30)
        upRandVert_ValueChanged(sender, e)
        ' A suggestion outside the up-down ranges disables the button and is not taken over.
        If btnUebern.Enabled Then btnUebern_Click(sender, e)

    End Sub

    Private Sub btnUebern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUebern.Click
        upSLaenge.Value = Decimal.Parse(tbSLaenge.Text)
        upZLaenge.Value = Decimal.Parse(tbZLaenge.Text)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub upRandHori_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles upRandHori.ValueChanged
        upRandVert_ValueChanged(sender, e)
    End Sub

    Private Sub upRandVert_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles upRandVert.ValueChanged
        Dim anzZeichen, zeichenMass As Decimal
        Dim grafObj As Graphics
        Dim stringSize As SizeF
        Dim seitH, seitW As Integer

        If upSchrift.Value = 0 Then Exit Sub
        ' Without a printer that gives a measurement Graphics (Mono does not implement the call)
        ' the character is measured in the printer's unit, hundredths of an inch, as Bounds is.
        Try
            grafObj = PrintDocument1.PrinterSettings.CreateMeasurementGraphics
        Catch ex As Exception
            grafObj = Graphics.FromImage(New Bitmap(1, 1))
            grafObj.PageUnit = GraphicsUnit.Inch
            grafObj.PageScale = 0.01F
        End Try

        Dim f1 As New System.Drawing.Font("Courier New", upSchrift.Value)
        stringSize = grafObj.MeasureString("T", f1)
        f1.Dispose()
        grafObj.Dispose()

        btnUebern.Enabled = True

        'Seitenlänge:
        seitH = PrintDocument1.DefaultPageSettings.Bounds.Height
        ' Bounds is in hundredths of an inch. 4 per mm approximates 3.94. For example, an A4
        ' height of 1169 minus 4 × 10 leaves 1129, which gives 56 lines at a height of 20.
        seitH = seitH - 4 * upRandVert.Value
        zeichenMass = stringSize.Height
        anzZeichen = CDec(seitH) / zeichenMass
        ' Floor keeps only complete lines.
        seitH = Math.Floor(CDbl(anzZeichen))
        tbSLaenge.Text = seitH.ToString
        ' Assigning a value outside the NumericUpDown range throws, so the button is disabled
        ' instead.
        If CDec(seitH) < upSLaenge.Minimum Then btnUebern.Enabled = False
        If CDec(seitH) > upSLaenge.Maximum Then btnUebern.Enabled = False


        'Zeilenlänge:
        seitW = PrintDocument1.DefaultPageSettings.Bounds.Width
        seitW = seitW - 4 * upRandHori.Value
        zeichenMass = stringSize.Width
        anzZeichen = CDec(seitW) / zeichenMass
        seitW = Math.Floor(CDbl(anzZeichen))
        tbZLaenge.Text = seitW.ToString
        If CDec(seitW) < upZLaenge.Minimum Then btnUebern.Enabled = False
        If CDec(seitW) > upZLaenge.Maximum Then btnUebern.Enabled = False

    End Sub

    Private Sub upSchrift_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles upSchrift.ValueChanged
        upRandVert_ValueChanged(sender, e)
    End Sub

    Private Sub upDezim_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles upDezim.ValueChanged
        Dim stfZwischen As Decimal
        Dim schriZahl, dezimZahl As Integer

        schriZahl = Math.Floor(CDbl(upSchrift.Value))
        dezimZahl = upDezim.Value

        ' This carries the hundredths into the whole part. Stepping 10.99 up gives 100, which
        ' becomes 11.00. Stepping down from 0 gives 99 and the font size drops by 1.
        If dezimZahl = 100 Then
            dezimZahl = 0
            schriZahl += 1
        End If

        If dezimZahl = -1 Then
            dezimZahl = 99
            schriZahl -= 1
        End If

        stfZwischen = schriZahl + dezimZahl / 100
        ' This steps back inside the range of upSchrift.
        If stfZwischen < upSchrift.Minimum Then stfZwischen += 1
        If stfZwischen > upSchrift.Maximum Then stfZwischen -= 1

        ' Setting the value raises upSchrift_ValueChanged, which recalculates the suggestion.
        upSchrift.Value = stfZwischen
        upDezim.Value = dezimZahl

    End Sub

    Private Sub upSLaenge_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles upSLaenge.ValueChanged
        Panel1.Invalidate()

    End Sub

    Private Sub upZLaenge_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles upZLaenge.ValueChanged
        Panel1.Invalidate()

    End Sub

    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        ' The counting pass must come first, because the filling pass writes seitTeil(teil, …) up
        ' to the final slice index.
        Seiteneinteilung(False)
        Seiteneinteilung(True)
        Anzeigen()

    End Sub

    Public Sub Seiteneinteilung(ByVal belegen As Boolean)
        'ermittelt die Anzahl  der notwendigen Seiten, indem die Anzahl der Zeichen aller Schüler angehäuft wird, wobei nur die Zeichen der Schülernamen
        'beruecksichtigt werden.
        'Die Zeilenzahl je Schüler wird bestimmt
        'Außerdem wird für das Drucken eines Blattes die Anfangsspalte (über Gesamtzahl  hinweg) und die Zeilenzahl bestimmt und  je Blatt in den 2-Dimensional
        'Array seitTeil geschrieben
        'Die Größe des 2-Dimensional Array seitTeil wird bestimmt


        Dim seiteZ, seiteS As Integer
        Dim ende As Integer 'die letzte Zeile eines Schülerteils (z.B.  bei Zubehör: Mutter/Vater/Sozius/
        Dim zei As Integer
        Dim partSch As Integer
        Dim teil As Integer
        Dim LZlaufend As Integer
        Dim LZmax As Integer
        Dim AnfangsSp As Integer
        Dim erstes As Boolean

        seiteZ = Convert.ToInt32(upSLaenge.Value)
        seiteS = Convert.ToInt32(upZLaenge.Value)
        LZlaufend = 0
        AnfangsSp = 0
        teil = 0
        LZmax = 0
        erstes = True
        If belegen Then seitTeil(0, 0) = 0
        If belegen Then seitTeil(0, 1) = 1
        If belegen Then seitTeil(0, 2) = 0
        For zei = 0 To sippZeilen.GetLength(0) - 1
            'ermittelt wieviele Zeilen ein Partner braucht
            ende = CInt(1 + Int((sippZeilen(zei, 1) - 1) / seiteS))
            If ende > LZmax Then
                LZmax = ende
            End If
            ' Each person takes 4 lines plus 2 per partnership, so 3 people take 14 lines.
            LZlaufend += sippZeilen(zei, 0) * 4 + 2
            ' The first partnership never opens a new slice, because slice 0 was already preset
            ' above.
            If LZlaufend > seiteZ And Not erstes Then
                'renzausgleich und ev. Anfang einer neuen  Seite bei Stammb:
                teil += 1
                LZmax = ende
                LZlaufend = sippZeilen(zei, 0) * 4 + 2
                If belegen Then seitTeil(teil, 0) = AnfangsSp
                If belegen Then seitTeil(teil, 1) = LZmax
                If belegen Then seitTeil(teil, 2) = zei
            End If
            erstes = False

            ' A partnership taller than a page spills into further slices that share its start
            ' entry. LZlaufend keeps only the remainder on the last slice.
            Do
                If LZlaufend > seiteZ Then
                    ' renzausgleich und ev. Anfang einer neuen  Seite bei Stammb. bei mehr als eine Seite je Partnerschaft
                    If belegen Then seitTeil(teil, 1) = LZmax
                    teil += 1
                    LZlaufend = LZlaufend - seiteZ
                    If belegen Then seitTeil(teil, 0) = AnfangsSp
                    If belegen Then seitTeil(teil, 1) = LZmax
                    If belegen Then seitTeil(teil, 2) = zei
                Else
                    Exit Do
                End If

            Loop
            AnfangsSp = AnfangsSp + sippZeilen(zei, 0) * 4 + 2
            If belegen Then seitTeil(teil, 1) = LZmax

        Next

        erstes = True
        'platziert die Zubehörangaben (Telefon, Kinder, Kontoverbindung, Berufe, Besonderheiten)
        'startet beim exakten Seitenumbruch mit neuer Seite
        For partSch = 0 To anzPartSchaft - 1
            ' Each accessory block takes 4 lines, and the first one takes 2 more. The heights in
            ' Anzeigen must use the same numbers.
            LZlaufend += 4
            If erstes Then LZlaufend += 2
            If LZlaufend > seiteZ Then 'renzausgleich und ev. Anfang einer neuen  Seite bei Stammb:
                teil += 1
                LZmax = 1
                LZlaufend = 4
                If erstes Then LZlaufend += 2
                If belegen Then seitTeil(teil, 0) = AnfangsSp
                If belegen Then seitTeil(teil, 1) = LZmax
                ' After the completed For loop, zei equals sippZeilen.GetLength(0), so accessory
                ' entries are numbered after all partnership entries.
                If belegen Then seitTeil(teil, 2) = zei + partSch
            End If
            AnfangsSp = AnfangsSp + 4
            If erstes Then AnfangsSp = AnfangsSp + 2
            erstes = False
        Next

        ' This pass only counts the slices and sizes the array. ReDim discards its contents, so
        ' the filling pass (belegen = True) must run afterwards with the same input.
        If Not belegen Then ReDim seitTeil(teil, 2)

        If belegen Then
            AnfangsSp = 0
            For zei = 0 To seitTeil.GetLength(0) - 1
                ' Column 1 is the number of sheets side by side for a slice, so the sum is the
                ' total sheet count.
                AnfangsSp += seitTeil(zei, 1)
            Next
            lblSeiten.Text = AnfangsSp.ToString
        End If

    End Sub

    Public Sub Anzeigen()
        'mit der Zeilenzahl je Schueler und der Zeilenzahl je Druckblatt wird eine Grafik erzeugt,
        'indem für resultierende DruckBlattanzahl die einzelnen Partnerschaften je Blatt in eine Zeichenbox
        'eingetragen werden

        Dim seiteK As Integer
        Dim grafObj As Graphics
        Dim spla As Integer
        Dim zeilh As Integer
        Dim h As Integer
        Dim l As Integer
        Dim brush As Brush
        Dim brush2 As Brush
        Dim Pos As Point
        Dim rec As Rectangle
        Dim i As Integer
        Dim k As Integer
        Dim m As Integer
        Dim zeilenk As Integer
        Dim zeilen As Integer
        Dim seitenK As Integer
        Dim rowHeigth As Integer
        Dim rowHeigth2 As Integer

        'Werden die Parameter noch nicht berechnet ?
        If seitTeil Is Nothing Then Exit Sub

        grafObj = Panel1.CreateGraphics()
        Dim font0 As New Font("Courier New", 10.0F)
        Dim penschrittLange As New System.Drawing.Pen(System.Drawing.Color.Red, 1)
        Dim pengroessenLinie As New System.Drawing.Pen(System.Drawing.Color.Green, 1)
        brush2 = New SolidBrush(Color.Black)
        brush = New SolidBrush(Color.LightGreen)

        'umrechnungsfaktor
        seiteK = 1

        seitenK = seitTeil.GetLength(0)
        zeilenk = sippZeilen.GetLength(0)
        zeilh = 0

        For spla = 0 To seitenK - 1
            If seitTeil(spla, 1) > zeilh Then zeilh = seitTeil(spla, 1)
        Next

        'Ausgabefeldgröße
        rowHeigth = zeilh * upZLaenge.Value * seiteK
        rowHeigth2 = seitenK * upSLaenge.Value * seiteK
        Panel1.AutoScroll = True
        Panel1.AutoScrollMinSize = New Size(rowHeigth + 10, rowHeigth2 + 10)

        Pos = Panel1.AutoScrollPosition

        For spla = 0 To seitenK - 1

            zeilh = seitTeil(spla, 2)

            l = CInt(spla * upSLaenge.Value * seiteK)

            ' Consecutive slices that start with the same entry belong to one partnership. It is
            ' drawn once, continuing downward from the first slice's offset.
            Do While spla < seitenK - 1

                If seitTeil(spla, 2) = seitTeil(spla + 1, 2) Then
                    spla += 1
                Else
                    Exit Do
                End If

            Loop

            If spla < seitenK - 1 Then
                zeilenk = seitTeil(spla + 1, 2)
            Else
                ' On the last slice, drawing runs through all person and accessory entries.
                zeilenk = sippZeilen.GetLength(0) + anzPartSchaft
            End If



            For zeilen = zeilh To zeilenk - 1
                'Textmaske

                If zeilen < sippZeilen.GetLength(0) Then
                    h = (sippZeilen(zeilen, 0) * 4 + 2) * seiteK
                    m = sippZeilen(zeilen, 1) * seiteK 'liegt die Zahl zwischen 2 Zeilen, gibt es sporadisch einen Restw.
                Else
                    If zeilen = sippZeilen.GetLength(0) Then
                        ' These are the same line counts as in Seiteneinteilung: 6 for the first
                        ' accessory block and 4 for each later one.
                        h = seiteK * 6
                    Else
                        h = seiteK * 4
                    End If

                    m = seiteK * 30
                End If


                rec = New Rectangle(Pos.X, Pos.Y + l, m, h)

                grafObj.FillRectangle(brush, rec)
                grafObj.DrawRectangle(pengroessenLinie, rec)
                l += h
            Next
        Next

        'Abschnittslinien

        i = Pos.X
        k = Pos.Y
        rowHeigth = CInt(upZLaenge.Value * seiteK)
        rowHeigth2 = CInt(upSLaenge.Value * seiteK)

        For spla = 0 To seitTeil.GetLength(0) - 1

            For zeilh = 0 To seitTeil(spla, 1) - 1

                ' One red rectangle is drawn per printed sheet. Its width is the characters per
                ' line and its height is the lines per page, at one pixel each.
                grafObj.DrawRectangle(penschrittLange, i + rowHeigth * zeilh, k + rowHeigth2 * spla, rowHeigth, rowHeigth2)

            Next
        Next
        brush.Dispose() : brush2.Dispose() : font0.Dispose()
        penschrittLange.Dispose() : pengroessenLinie.Dispose() : grafObj.Dispose()

    End Sub


End Class
