' Checks the family-tree layout data, lays out one Sippe as text, and builds partner reference
' labels, all through arrays shared on the form. verwSchaft holds person numbers by row, column
' and Sippe, with 0 for an empty cell, and partSchaft holds partner pairs in columns 0 and 1 and a
' Sippe number in column 2. kontrollZaehl cross-counts koord, verwSchaft, doppPers and partSchaft
' against prs and raises a MsgBox for each failed check. EinfachDarstellen writes the name and
' connector lines of one Sippe both into rtfVorschau and into the parallel arrays ausgZeilen,
' ausgUStri and ausgFarbe. verweiseAufbereiten derives letter labels per partnership, abstandP and
' the partner connector strings.
Partial Public Class StammbAusg
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs three consistency checks in sequence, sharing zDopp between them so that a person
    ''' marked in one step can be detected again in a later one.
    ''' </summary>
    Sub kontrollZaehl()
        Dim i, j, k, n, n2, n3, pers, dp As Integer
        Dim kontrOK, gefunden As Boolean

        ' zDopp is indexed by person number and zPts by doppPers row, and each marks what has
        ' already been counted.
        Dim zDopp(koord.GetLength(0) - 1) As Boolean
        Dim zPts(doppPers.GetLength(0) - 1) As Boolean
        Dim anzDopp, anzVerw, anzPt, anzPerson As Integer
        anzDopp = 0
        anzVerw = 0
        anzPt = 0
        anzPerson = 0
        kontrOK = True

        'Prüfen, ob KO alle bearbeitet wurden
        For i = 1 To koord.GetLength(0) - 1
            ' A value of -2 counts the person as a duplicate up front, while any value of -1 or
            ' higher requires the person number to appear in bearbPers. Index 0 is skipped.
            k = koord(i, 2)
            If k = -2 Then
                zDopp(i) = True
                anzDopp = anzDopp + 1
            End If
            If k >= -1 Then
                gefunden = False
                For j = 0 To bearbPers.Length - 1
                    If bearbPers(j) = i Then
                        gefunden = True
                        Exit For
                    End If
                Next
                If Not gefunden Then kontrOK = False
            End If
        Next
        If Not kontrOK Then MsgBox("Fehler 1: Bearbeitung ist nicht vollständig erfolgt")

        'Prüfen, ob in ausgabeSchaft keine Doppelnennungen
        kontrOK = True
        i = verwSchaft.GetLength(0) - 1
        j = verwSchaft.GetLength(1) - 1
        k = verwSchaft.GetLength(2) - 1
        For n = 0 To i
            For n2 = 0 To j
                For n3 = 0 To k
                    pers = verwSchaft(n, n2, n3)
                    If pers > 0 Then
                        ' A hit in doppPers at exactly this cell is counted per doppPers row, so
                        ' the same person may appear at several listed cells. Any other appearance
                        ' is counted once per person.
                        dp = pruefDoppelt(pers, n, n2, n3)
                        If dp >= 0 Then
                            If zPts(dp) Then kontrOK = False
                            zPts(dp) = True
                            anzPt = anzPt + 1
                        Else
                            ' zDopp is already true for koord -2 persons, so such a person found
                            ' at a cell not listed in doppPers also raises Fehler 2.
                            If zDopp(pers) Then kontrOK = False
                            zDopp(pers) = True
                            anzVerw = anzVerw + 1
                        End If
                    End If
                Next
            Next
        Next
        If Not kontrOK Then MsgBox("Fehler 2: doppelte Person(en) in 'verwSchaft'")

        'Zählen, ob in partSchaft keine Doppelnennungen
        Dim weitere(-1) As Integer
        i = partSchaft.GetLength(0) - 1
        For n = 0 To i
            j = partSchaft(n, 0)
            k = partSchaft(n, 1)
            ' A partner whose koord(.,2) is 0 or higher is dropped, so only partners with -1 are
            ' collected.
            If koord(j, 2) >= 0 Then j = 0
            If koord(k, 2) >= 0 Then k = 0
            ' This loop deduplicates partners across all pairs, so a partner shared by two pairs
            ' adds one entry.
            For n2 = 0 To weitere.Length - 1
                If weitere(n2) = j Then j = 0
                If weitere(n2) = k Then k = 0
            Next
            If j > 0 Then
                n2 = weitere.Length
                ReDim Preserve weitere(n2)
                weitere(n2) = j
            End If
            If k > 0 Then
                n2 = weitere.Length
                ReDim Preserve weitere(n2)
                weitere(n2) = k
            End If
        Next
        anzPerson = weitere.Length

        'Prüfen, ob alle Personen enthalten
        For n = 1 To koord.GetLength(0) - 1
            gefunden = False
            If zDopp(n) Then gefunden = True
            For n2 = 0 To weitere.Length - 1
                If weitere(n2) = n Then gefunden = True
            Next
            If Not gefunden Then gefunden = False
        Next

        n = prs.Length - 1
        ' Each prs entry from index 1 should be counted once: placed in verwSchaft, a partner
        ' outside the layout, or a -2 duplicate. doppPers hits (anzPt) are not part of the sum.
        If anzVerw + anzPerson + anzDopp <> n Then MsgBox("Fehler 3: Satzzahl stimmt nicht")

    End Sub

    ''' <summary>
    ''' Returns the first doppPers row whose person and three indices all match, or -1. The person
    ''' is compared before the indices.
    ''' </summary>
    Function pruefDoppelt(ByVal person As Integer, ByVal dim1 As Integer, ByVal dim2 As Integer, ByVal dim3 As Integer) As Integer
        Dim i As Integer
        For i = 0 To doppPers.GetLength(0) - 1
            If doppPers(i, 0) = person Then
                If doppPers(i, 1) = dim1 And doppPers(i, 2) = dim2 And doppPers(i, 3) = dim3 Then Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Writes the Sippe into every partSchaft row linking the two people in either column order. A
    ''' zero on either side leaves the rows unchanged.
    ''' </summary>
    Sub partSchaftSippeZu(ByVal bezug As Integer, ByVal pers As Integer, ByVal sippe As Integer)
        Dim i As Integer
        If bezug = 0 Or pers = 0 Then Exit Sub
        For i = 0 To partSchaft.GetLength(0) - 1
            If partSchaft(i, 0) = bezug And partSchaft(i, 1) = pers Then partSchaft(i, 2) = sippe
            If partSchaft(i, 1) = bezug And partSchaft(i, 0) = pers Then partSchaft(i, 2) = sippe
        Next
    End Sub
    ''' <summary>
    ''' Lays out the rows 0 to n of one Sippe as three text lines per row (family name, first name,
    ''' life dates), each followed by a box-drawing connector line, except after the last row.
    ''' </summary>
    Sub EinfachDarstellen(ByVal sippe As Integer)
        Dim lin1Str, lin2_1Str, lin2_2Str, lin3Str As String
        Dim leerStr As String = StrDup(abstandG, "─")
        Dim farbe As Color
        Dim story, abstAlt As String
        Dim abst As Integer
        Dim breite As Integer
        Dim m, n, i, j, k, spalte, bereitsM, pNr, pn2, pn3 As Integer
        Dim zeileBelegt As Boolean
        Dim colMaxW() As Integer

        farbe = Color.FromArgb(0, 0, 0)
        rtfVorschau.SelectedText = vbCrLf

        Dim hervorhebFont As New Font(rtfVorschau.Font, FontStyle.Underline)
        rtfVorschau.SelectionColor = farbe
        rtfVorschau.SelectionFont = hervorhebFont
        rtfVorschau.SelectedText = "Sippe " & CStr(sippe + 1) & vbCrLf & vbCrLf

        ' m is the next free index in the three parallel output arrays, which grow together on
        ' each ReDim Preserve.
        m = ausgZeilen.Length
        ReDim Preserve ausgZeilen(m + 2), ausgUStri(m + 2), ausgFarbe(m + 2)
        ausgZeilen(m) = ""
        ausgZeilen(m + 1) = "Sippe " & sippe + 1
        ausgZeilen(m + 2) = ""
        ' Only the heading is flagged. Later lines keep the default False.
        ausgUStri(m + 1) = True
        m = m + 3


        'Breiten der darzustellenden Spalte(n) ermitteln
        i = verwSchaft.GetLength(0) - 1
        k = verwSchaft.GetLength(1) - 1
        ReDim colMaxW(k)
        breite = 0
        ' The width of each column is its longest family name in this Sippe. For widths 6 and 8
        ' with abstandG 2, breite is 6+2+8 = 16.
        For j = 0 To k
            pn2 = 0
            For pNr = 0 To i
                pn3 = verwSchaft(pNr, j, sippe)
                If pn3 > 0 Then
                    If prs(pn3).famname.Length > pn2 Then pn2 = prs(pn3).famname.Length
                End If
            Next
            colMaxW(j) = pn2
            breite = breite + pn2
            If j > 0 Then breite = breite + abstandG
        Next

        'größten Index ohne Personen ermitteln
        For n = i To 0 Step -1
            For j = 0 To k
                If verwSchaft(n, j, sippe) > 0 Then Exit For
            Next
            ' When no row holds a person, the outer loop ends with n = -1 and the row loop below
            ' writes nothing.
            If j <= k Then Exit For
        Next

        sippZeilen(sippe, 0) = -1
        sippZeilen(sippe, 1) = breite

        zeileBelegt = False

        For i = 0 To n
            For j = 0 To k
                ' zeileBelegt is never reset, so once the first occupied row is reached, every
                ' later row up to n is written, empty ones as blank padding.
                If verwSchaft(i, j, sippe) > 0 Then zeileBelegt = True
            Next
            ' This records the number of rows from the first occupied row to the last one. With
            ' the first at 1 and n = 4, that is 4.
            If zeileBelegt And (sippZeilen(sippe, 0) = -1) Then sippZeilen(sippe, 0) = n - i + 1

            'Zeilen schreiben
            If zeileBelegt Then
                lin1Str = ""
                lin2_1Str = ""
                lin2_2Str = ""
                For j = 0 To k
                    pn2 = verwSchaft(i, j, sippe)
                    ' Each name cell is passed to StrFuell with the column width plus abstandG,
                    ' matching the breite computed above.
                    abst = colMaxW(j) + abstandG
                    If pn2 = 0 Then
                        lin1Str = lin1Str & StrFuell("", abst)
                        lin2_1Str = lin2_1Str & StrFuell("", abst)
                        lin2_2Str = lin2_2Str & StrFuell("", abst)
                    Else
                        lin1Str = lin1Str & StrFuell(prs(pn2).famname.Trim, abst)
                        lin2_1Str = lin2_1Str & StrFuell(prs(pn2).vorname.Trim, abst)
                        lin2_2Str = lin2_2Str & StrFuell(prs(pn2).lebdaten.Trim, abst)
                    End If
                Next
                ' Red falls and blue rises with the row index. With farbDiff 40, row 2 gives
                ' (175,0,80). Color.FromArgb throws if farbDiff*i exceeds 255.
                farbe = Color.FromArgb(255 - farbDiff * i, 0, farbDiff * i)
                rtfVorschau.SelectionColor = farbe
                rtfVorschau.SelectedText = lin1Str & vbCrLf
                rtfVorschau.SelectionColor = farbe
                rtfVorschau.SelectedText = lin2_1Str & vbCrLf
                rtfVorschau.SelectionColor = farbe
                rtfVorschau.SelectedText = lin2_2Str & vbCrLf
                ReDim Preserve ausgZeilen(m + 2), ausgUStri(m + 2), ausgFarbe(m + 2)
                ausgZeilen(m) = lin1Str
                ausgZeilen(m + 1) = lin2_1Str
                ausgZeilen(m + 2) = lin2_2Str
                ' ausgFarbe stores the one-based row number rather than a Color.
                ausgFarbe(m) = i + 1
                ausgFarbe(m + 1) = i + 1
                ausgFarbe(m + 2) = i + 1
                m = m + 3

                ' No connector line is drawn after the last occupied row.
                If i = n Then Exit For
                'Unterteilstrich
                lin3Str = "" : bereitsM = 0
                ' bereitsM counts children in row i+1 still to be reached on the current line.
                ' Example: a person at column 0, children at columns 0 and 2, and the next person
                ' at column 3 gives "├" at 0, dashes through 1, and "┐" at 2, where the count
                ' reaches 0.
                For j = 0 To k                            'Unterteilstrich-Zeile
                    pn2 = verwSchaft(i, j, sippe)
                    abst = colMaxW(j)
                    ' A minimum of 3 keeps abst-3 non-negative for New String, which throws on a
                    ' negative count.
                    If abst < 3 Then abst = 3
                    If pn2 = 0 And bereitsM = 0 Then
                        lin3Str = lin3Str & StrFuell("", abst)
                    End If
                    If pn2 = 0 And bereitsM > 0 Then
                        ' lin2_1Str and lin2_2Str are already written, so they are reused here as
                        ' scratch cells for this empty column.
                        lin2_2Str = New String("─", abst)
                        story = New String("─", 2) & "┐"
                        story = story & New String(" ", abst - 3)
                        lin2_1Str = New String("─", 2) & "┬"
                        lin2_1Str = lin2_1Str & New String("─", abst - 3)
                        If verwSchaft(i + 1, j, sippe) = 0 Then
                            lin3Str = lin3Str & lin2_2Str
                        ElseIf bereitsM = 1 Then
                            lin3Str = lin3Str & story
                        Else
                            lin3Str = lin3Str & lin2_1Str
                        End If
                    End If
                    If pn2 > 0 Then
                        ' pn3 ends at the next occupied column of row i, or at k+1. The children
                        ' counted for this person are those in row i+1 from column j up to pn3-1.
                        For pn3 = j + 1 To k
                            If verwSchaft(i, pn3, sippe) > 0 Then Exit For
                        Next
                        bereitsM = 0
                        For spalte = j To pn3 - 1
                            If verwSchaft(i + 1, spalte, sippe) > 0 Then bereitsM = bereitsM + 1
                        Next
                    End If
                    abst = colMaxW(j)
                    If abst < 3 Then abst = 3
                    abstAlt = New String(" ", 2) & "│"
                    abstAlt = abstAlt & New String(" ", abst - 3)
                    story = New String(" ", 2) & "├"
                    story = story & New String("─", abst - 3)
                    If pn2 > 0 And bereitsM = 0 Then lin3Str = lin3Str & StrFuell("", abst)
                    If pn2 > 0 And bereitsM > 0 Then
                        If bereitsM = 1 Then
                            lin3Str = lin3Str & abstAlt
                        Else
                            lin3Str = lin3Str & story
                        End If
                    End If
                    ' Passing a child's column uses up one pending child. The separator stays a
                    ' dashed leerStr (abstandG characters) while any remain.
                    If verwSchaft(i + 1, j, sippe) > 0 Then bereitsM = bereitsM - 1
                    If bereitsM = 0 Then lin3Str = lin3Str & abstGwStr Else lin3Str = lin3Str & leerStr
                Next
                rtfVorschau.SelectionColor = farbe
                rtfVorschau.SelectedText = lin3Str & vbCrLf
                ReDim Preserve ausgZeilen(m), ausgUStri(m), ausgFarbe(m)
                ausgZeilen(m) = lin3Str
                ' The connector line reuses the color index of the name lines above it.
                ausgFarbe(m) = ausgFarbe(m - 1)
                m = m + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Groups partnerships that share a person, then labels each row. Grouped rows get lowercase
    ''' letters plus "-" and the group size, and ungrouped rows whose partners both have koord(.,2)
    ''' of 0 or higher get uppercase letters. It then sizes abstandP and the partner strings.
    ''' </summary>
    Sub verweiseAufbereiten()
        Dim i, n, k, n2, bezug, pers, mZaehl, doppZaehl, zZaehl, zChar, stelleR As Integer
        Dim persStr As String

        ReDim verweise(partSchaft.GetLength(0) - 1)
        Dim bezZaehl(partSchaft.GetLength(0) - 1) As Integer
        ReDim dargestellt(partSchaft.GetLength(0) - 1)

        mZaehl = 0
        For i = 0 To partSchaft.GetLength(0) - 1
            bezug = partSchaft(i, 0)
            pers = partSchaft(i, 1)
            For k = i + 1 To partSchaft.GetLength(0) - 1
                ' A row already given a group skips the search. Setting k past the end makes the
                ' test below fail.
                If bezZaehl(i) <> 0 Then k = partSchaft.GetLength(0) : Exit For
                If partSchaft(k, 0) = bezug Or partSchaft(k, 1) = bezug Then Exit For
                If partSchaft(k, 0) = pers Or partSchaft(k, 1) = pers Then Exit For
            Next
            ' k stays in range only when a later row shares either partner of row i.
            If k <= partSchaft.GetLength(0) - 1 Then
                mZaehl = mZaehl + 1
                bezZaehl(i) = mZaehl
                Dim personen() As Integer                  'alle Personen, die in der neuen Sippe sind, müssen
                ReDim personen(1)                         'auf die gleiche Zahl gesetzt werden
                personen(0) = bezug
                personen(1) = pers
                n = 0
                ' This is a breadth-first walk: each person in the queue pulls in every later row
                ' naming them, and each new partner is appended until the queue is exhausted.
                While n < personen.Length
                    bezug = personen(n)
                    For k = i + 1 To partSchaft.GetLength(0) - 1
                        If partSchaft(k, 0) = bezug Or partSchaft(k, 1) = bezug Then
                            ' A row already owned by another group means two walks reached it.
                            If bezZaehl(k) <> 0 And bezZaehl(k) <> mZaehl Then MsgBox("Fehler Mehrfachpartner-Verweis-Aufbau")
                            bezZaehl(k) = mZaehl
                            If partSchaft(k, 0) = bezug Then pers = partSchaft(k, 1)
                            If partSchaft(k, 1) = bezug Then pers = partSchaft(k, 0)
                            Dim bereitsE As Boolean = False
                            For n2 = 0 To personen.Length - 1
                                If personen(n2) = pers Then bereitsE = True
                            Next
                            If Not bereitsE Then
                                n2 = personen.Length
                                ReDim Preserve personen(n2)
                                personen(n2) = pers
                            End If
                        End If
                    Next
                    n = n + 1
                End While
            End If
        Next

        'Mindestbreite berechnen
        doppZaehl = 0
        ' This gives the number of base-26 digits for the group count. For 30 groups, 30→1→0 gives
        ' 2.
        While mZaehl >= 1
            doppZaehl = doppZaehl + 1
            mZaehl = Int(mZaehl / 26)
        End While

        mZaehl = 0
        For i = 0 To partSchaft.GetLength(0) - 1
            bezug = partSchaft(i, 0)
            pers = partSchaft(i, 1)
            persStr = prs(bezug).vorname & " " & prs(bezug).famname & prs(pers).vorname & " " & prs(pers).famname
            ' Only ungrouped rows whose partners both have koord(.,2) of 0 or higher get uppercase
            ' labels, and these are counted for zZaehl.
            If koord(bezug, 2) >= 0 And koord(pers, 2) >= 0 Then
                If bezZaehl(i) = 0 Then mZaehl = mZaehl + 1
            End If
        Next
        zZaehl = 0
        While mZaehl >= 1
            zZaehl = zZaehl + 1
            mZaehl = Int(mZaehl / 26)
        End While

        'Verweise berechnen
        mZaehl = 0 : stelleR = 0
        For i = 0 To partSchaft.GetLength(0) - 1
            bezug = partSchaft(i, 0)
            pers = partSchaft(i, 1)
            k = 0
            If koord(bezug, 2) >= 0 And koord(pers, 2) >= 0 Then
                n2 = mZaehl
                k = zZaehl
            End If
            ' Group membership overrides the uppercase case even when both partners qualify for
            ' it.
            If bezZaehl(i) > 0 Then
                n2 = bezZaehl(i) - 1
                k = doppZaehl
            End If
            If k > 0 Then
                verweise(i) = ""
                ' Digits are prepended at a fixed width k. With n2 = 27 and k = 2, 27 mod 26 = 1
                ' gives "B", then 1 gives "B", so the label is "BB", while 0 gives "AA".
                While k >= 1
                    n = n2 Mod 26
                    If bezZaehl(i) = 0 Then zChar = 65 + n
                    If bezZaehl(i) > 0 Then zChar = 97 + n
                    verweise(i) = New String(Chr(zChar), 1) & verweise(i)
                    n2 = Int(n2 / 26)
                    k = k - 1
                End While
                If bezZaehl(i) > 0 Then
                    n2 = 0
                    For n = 0 To partSchaft.GetLength(0) - 1
                        If bezZaehl(n) = bezZaehl(i) Then n2 = n2 + 1
                    Next
                    If n2 > stelleR Then stelleR = n2
                    ' The suffix is the number of rows in the group, and stelleR keeps the
                    ' largest.
                    verweise(i) = verweise(i) & "-" & n2
                Else
                    ' The uppercase counter advances only for rows labelled in uppercase, matching
                    ' the count taken for zZaehl.
                    mZaehl = mZaehl + 1
                End If
            End If
        Next

        'abstand berechnen als max(abstTxt, abstZeilen)
        i = doppZaehl + 5
        If stelleR > 9 Then i = i + 1
        n = zZaehl + 4
        ' Each extra decimal digit of the Sippe count widens n by one. For 12 Sippen, n =
        ' zZaehl+5.
        mZaehl = verwSchaft.GetLength(2)
        While mZaehl >= 10
            n = n + 1
            mZaehl = Int(mZaehl / 10)
        End While
        ' abstandP is at least 5, since i starts at doppZaehl+5.
        abstandP = Math.Max(i, n)


        'Initialisierung der string-Variablen, aus denen dann die Verbindungslinie zwischen 
        'zwei Ehepartnern sichtbar wird.
        i = Int(abstandP / 2) - 1
        ' Both strings have length abstandP, with "│" under the second "o". For abstandP 7, i = 2
        ' and n = 3, giving "  oo   " and "   │   ".
        n = abstandP - i - 2
        part1Str = New String(" ", i) & "oo" & New String(" ", n)
        part2Str = New String(" ", i + 1) & "│" & New String(" ", n)                       '"  │  "
        abstPtStr = New String(" ", abstandP)                                                 '"     "
    End Sub
End Class
