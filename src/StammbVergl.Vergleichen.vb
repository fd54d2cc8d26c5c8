' Pairs the records of two loaded family-tree files and prints their differences to output file 1.
' Places are paired by identical name, persons by configurable name and birth-date rules, and
' families by whether their partners are already paired, so person pairs must be in zuordP before
' ZuordnenFamilien runs. Each pairing sets zugeord on both records, appends the two indices to
' zuordO, zuordP or zuordF with the counts anzZuordO, anzZuordP and anzZuordF, and sets identisch
' from the SindGleich helpers. ZugeordPerson and ZugeordPersonUmk translate person numbers through
' zuordP in either direction, and entry 0 of each record array is skipped by matching but used as
' a placeholder in comparisons. The Ausg routines lay out side-by-side text columns: a
' 17-character label column and two 40-character value columns that wrap longer values.
Option Strict Off
Option Explicit On 
Partial Public Class StammbVergl
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Width in characters of each value column in AusgEinzUntersch; longer values continue in
    ''' further pieces of this width on following lines.
    ''' </summary>
    Private Const ausbreit As Integer = 40
    ''' <summary>
    ''' Width of the label column in AusgEinzUntersch and AusgKinderB; PadRight never truncates, so
    ''' a longer label pushes the value columns to the right.
    ''' </summary>
    Private Const besbreit As Integer = 17

    'Vergleich der Ortsnamen
    ' - wird vor dem Start des Programms aufgerufen
    '   (soll vorab sicher zugeordnete Ortsnamenpaare ermitteln)
    Public Sub ZuordnenOrte()
        Dim i1Ort1, i1Ort2 As Integer
        Dim anzOrte1 As Integer
        Dim anzOrte2 As Integer
        Dim ort1, ort2 As locat

        ' The wait cursor plus DoEvents lets the form repaint before the double loop blocks the UI
        ' thread.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()

        'Puffer:
        anzOrte1 = locaten1.Length - 1
        anzOrte2 = locaten2.Length - 1
        ' Each pair uses up one place from each list, so at most the smaller count of rows is
        ' filled. ReDim also discards pairs from an earlier run, while zugeord flags already set
        ' on places are kept and keep those places out of matching.
        ReDim zuordO(anzOrte1 + anzOrte2, 1)
        anzZuordO = 0

        'vergleichen:
        For i1Ort1 = 1 To locaten1.Length - 1
            For i1Ort2 = 1 To locaten2.Length - 1
                ' Once the current place is assigned, either earlier or in this inner loop, the
                ' rest of file 2 is skipped, so a name that occurs twice in file 2 is paired only
                ' at its first unassigned occurrence.
                If locaten1(i1Ort1).zugeord = True Then Exit For
                If locaten1(i1Ort1).name = locaten2(i1Ort2).name Then
                    If Not locaten2(i1Ort2).zugeord = True Then
                        'zuordnen:
                        locaten1(i1Ort1).zugeord = True
                        locaten2(i1Ort2).zugeord = True
                        zuordO(anzZuordO, 0) = i1Ort1
                        zuordO(anzZuordO, 1) = i1Ort2
                        anzZuordO = anzZuordO + 1
                    End If
                End If
            Next i1Ort2
        Next i1Ort1

        ' The second pass sets identisch for each recorded pair, with i1Ort2 serving only as a
        ' temporary index. Example: notes {"a","b"} against {"a","b"} give True, and {"a"} against
        ' {"a",""} give False because the lengths differ.
        For i1Ort1 = 0 To anzZuordO - 1
            i1Ort2 = zuordO(i1Ort1, 0)
            ort1 = locaten1(i1Ort2)
            i1Ort2 = zuordO(i1Ort1, 1)
            ort2 = locaten2(i1Ort2)
            'identisch eintragen:
            ' locat is a Structure, so the copies are written back into both arrays.
            ort1.identisch = SindGleichNo(ort1.notizen, ort2.notizen)
            ort2.identisch = ort1.identisch
            locaten1(zuordO(i1Ort1, 0)) = ort1
            locaten2(i1Ort2) = ort2
        Next i1Ort1

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    'Vergleich mit erweiterten Kriterien
    ' - kann nach der Indizierung laufen
    '   (soll Vergleich beliebig oft wiederholen)
    Public Sub ZuordnenErweit(ByVal form As StammbVglAbw)
        ' Pairs still unassigned persons under the options on form. Surnames must agree after
        ' PersNamenGleich, first names after Abstrahieren (optionally allowing a missing name
        ' part), and birth dates either exactly or within the chosen tolerance. New pairs are
        ' appended to zuordP after the existing anzZuordP rows, so earlier pairs survive and the
        ' sub can be rerun with other options. zuordP is not resized here and must already have
        ' room for the added rows.
        Dim datum1 As Integer
        Dim i1Pers1, i1Pers2 As Integer
        Dim tn1 As String
        Dim tn2 As String
        Dim identisch As Boolean
        Dim teildat1() As Integer
        Dim teildat2() As Integer
        Dim aend As Integer
        Dim gleichnamensteil As Boolean
        Dim toleranzdiff As Boolean
        Dim fLetztes As Integer
        Dim eingepasst As Boolean

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        System.Windows.Forms.Application.DoEvents()

        'vergleichen Pers:
        aend = anzZuordP
        ' fLetztes counts the unassigned file-1 persons reached so far. Selecting that index in
        ' liste1 before each person moves the list selection forward as progress, and the
        ' Items.Count guard keeps it from running past the end.
        fLetztes = 0
        For i1Pers1 = 1 To personen1.Length - 1
            If fLetztes < liste1.Items.Count Then liste1.SelectedIndex = fLetztes
            System.Windows.Forms.Application.DoEvents()
            If Not personen1(i1Pers1).zugeord Then
                fLetztes = fLetztes + 1
            End If
            For i1Pers2 = 1 To personen2.Length - 1
                ' A person1 that is already assigned, or was just paired in this inner loop,
                ' leaves the loop, so the first acceptable person2 in file order wins.
                If personen1(i1Pers1).zugeord = True Then Exit For
                If Not personen2(i1Pers2).zugeord = True Then
                    ' eingepasst starts True and each of the three tests below can only clear it,
                    ' so a pair is taken only when surname, first name and birth date all pass.
                    eingepasst = True
                    'teile zuordnen:
                    tn1 = personen1(i1Pers1).persname
                    tn2 = personen2(i1Pers2).persname
                    'modifizieren:
                    tn1 = PersNamenGleich(tn1, form)
                    tn2 = PersNamenGleich(tn2, form)
                    'zugeordnet?
                    If tn1 <> tn2 Then eingepasst = False

                    tn1 = personen1(i1Pers1).vorname
                    tn2 = personen2(i1Pers2).vorname
                    ' Both first names go through the same normalization, so removals,
                    ' upper-casing and word sorting apply to both sides alike.
                    tn1 = Abstrahieren(tn1, form)
                    tn2 = Abstrahieren(tn2, form)
                    gleichnamensteil = False
                    ' With chkNamensteil a differing first name still passes when NamensteilFehlt
                    ' finds every word of the shorter name, in order, in the longer one. For
                    ' example "ANNA MARIA" against "MARIA" passes.
                    If form.chkNamensteil.Checked = True Then
                        gleichnamensteil = NamensteilFehlt(tn1, tn2)
                        If tn1 <> tn2 And gleichnamensteil = False Then
                            eingepasst = False
                        End If
                    Else
                        If tn1 <> tn2 Then
                            eingepasst = False
                        End If
                    End If

                    'datum prüfen:
                    tn1 = personen1(i1Pers1).gebdaten.datum
                    tn2 = personen2(i1Pers2).gebdaten.datum
                    ' DatumZerlegen gives {day, month, year} with 0 for each missing part. The raw
                    ' strings in tn1 and tn2 are kept for the exact comparison further down.
                    teildat1 = DatumZerlegen(tn1)
                    teildat2 = DatumZerlegen(tn2)
                    ' toleranzdiff marks a date difference that the options allow; it only matters
                    ' when the raw date strings differ.
                    toleranzdiff = False
                    'unvollständige Daten in Datei 1
                    If form.chkOhnedatum.Checked = True Then
                        'muss ganzes Datum in Datei 1 fehlen:
                        If teildat1(0) + teildat1(1) + teildat1(2) = 0 Or teildat2(0) + teildat2(1) + teildat2(2) = 0 Then
                            ' With chkOhnedatum a pair passes the date test when either side has
                            ' all three parts parsed as 0, for example an empty date string.
                            toleranzdiff = True
                        End If
                    End If
                    ' datum1 counts the differing parts. "12 MAR 1850" against "12 MAR 1851" gives
                    ' {12,3,1850} against {12,3,1851}: one difference, so the dates pass. "MAR
                    ' 1850" against "12 MAR 1850" also differs only in the day (0 against 12).
                    If form.chkDiffdatum.Checked = True Then
                        'maximal 1 Unterschied je Seite
                        datum1 = 0
                        'TT ungleich:
                        If teildat1(0) <> teildat2(0) Then datum1 = datum1 + 1
                        'MM ungleich:
                        If teildat1(1) <> teildat2(1) Then datum1 = datum1 + 1
                        'JJJJ ungleich:
                        If teildat1(2) <> teildat2(2) Then datum1 = datum1 + 1

                        'toleranzdiff. muss dann auch unvollständige Daten berücksichtigen!
                        'maximal 1 Unterschied:
                        If datum1 <= 1 Then toleranzdiff = True
                    End If
                    'Datumsvgl. mit Toleranz:
                    If tn1 <> tn2 And toleranzdiff = False Then
                        ' Equal raw strings always pass, so the tolerances can only widen
                        ' matching.
                        eingepasst = False
                    End If

                    ' Both persons are flagged zugeord, which removes person2 from later
                    ' candidates and ends the inner loop for person1 on its next pass. identisch
                    ' comes from SindGleichP on the unnormalized data, so a tolerated match can
                    ' still be marked not identical.
                    If eingepasst = True Then
                        'Person1-Satz temporär auf "zugeordnet" stellen zwecks Vgl.
                        personen1(i1Pers1).zugeord = True
                        'evt. sicher vugeordnete Personen kennzeichnen:
                        personen2(i1Pers2).zugeord = True
                        'identisch:
                        identisch = SindGleichP(personen1(i1Pers1), personen2(i1Pers2))
                        personen1(i1Pers1).identisch = identisch
                        personen2(i1Pers2).identisch = identisch
                        'vermerken:
                        zuordP(aend, 0) = i1Pers1
                        zuordP(aend, 1) = i1Pers2
                        aend = aend + 1
                    End If
                End If
            Next i1Pers2
        Next i1Pers1
        Me.Cursor = System.Windows.Forms.Cursors.Default
        btnFamZuord.Focus()
        ' The new count is stored once after the loop, making the appended rows visible to
        ' ZugeordPerson and ZuordnenFamilien.
        anzZuordP = aend

    End Sub

    'Ziffern und Schrägstriche entfernen
    Public Function Abstrahieren(ByVal zeichen As String, ByVal form As StammbVglAbw) As String
        ' Normalizes a first name for comparison. It optionally upper-cases the name, removes each
        ' non-empty entry of tbTeil1 to tbTeil11 wherever it occurs, and optionally sorts the
        ' remaining words. Entries are removed in order 1 to 11, so each one acts on the text left
        ' by the entries before it.
        Dim i As Integer
        Dim teil() As String
        Dim z1 As String
        Dim trenner(0) As Char
        Dim t1 As String

        z1 = zeichen

        'Grosskleinschreibung
        If form.chkKleinGross.Checked = True Then
            ' String.Replace is case-sensitive and the removal entries are used as typed, so with
            ' this option only entries written in upper case still match.
            z1 = z1.ToUpper()
        End If

        'Aufzählungsteile löschen
        t1 = form.tbTeil1.Text.Trim()
        If t1.Length > 0 Then
            ' Replace matches anywhere in the text, including inside words, not only whole words.
            z1 = z1.Replace(t1, "")
        End If

        t1 = form.tbTeil2.Text.Trim()
        If t1.Length > 0 Then
            z1 = z1.Replace(t1, "")
        End If

        t1 = form.tbTeil3.Text.Trim()
        If t1.Length > 0 Then
            z1 = z1.Replace(t1, "")
        End If

        t1 = form.tbTeil4.Text.Trim()
        If t1.Length > 0 Then
            z1 = z1.Replace(t1, "")
        End If

        t1 = form.tbTeil5.Text.Trim()
        If t1.Length > 0 Then
            z1 = z1.Replace(t1, "")
        End If

        t1 = form.tbTeil6.Text.Trim()
        If t1.Length > 0 Then
            z1 = z1.Replace(t1, "")
        End If

        t1 = form.tbTeil7.Text.Trim()
        If t1.Length > 0 Then
            z1 = z1.Replace(t1, "")
        End If

        t1 = form.tbTeil8.Text.Trim()
        If t1.Length > 0 Then
            z1 = z1.Replace(t1, "")
        End If

        t1 = form.tbTeil9.Text.Trim()
        If t1.Length > 0 Then
            z1 = z1.Replace(t1, "")
        End If

        t1 = form.tbTeil10.Text.Trim()
        If t1.Length > 0 Then
            z1 = z1.Replace(t1, "")
        End If

        t1 = form.tbTeil11.Text.Trim()
        If t1.Length > 0 Then
            z1 = z1.Replace(t1, "")
        End If
        'single words may have been destroyed,
        '  so have to be restored:
        If form.chkFolge.Checked = True Or form.chkNamensteil.Checked = True Then
            ' Splitting on single spaces, sorting, and rejoining only the non-empty words makes
            ' word order irrelevant and closes the gaps that removals leave. For example "Maria
            ' Anna" becomes "Anna Maria". With chkNamensteil this sorted order is also the order
            ' NamensteilFehlt walks through.
            trenner(0) = " "c
            teil = z1.Split(trenner)
            Array.Sort(teil)
            z1 = ""
            For i = 0 To teil.Length - 1
                teil(i) = teil(i).Trim()
                If teil(i).Length > 0 Then
                    z1 = z1 & teil(i) & " "
                End If
            Next i
            ' Trim drops the space added after the last word; if every word was removed, the
            ' result is an empty string.
            z1 = z1.Trim()
        End If

        Return z1

    End Function

    'Namenselemente vereinheitlichen ("Aufzählung")
    ' - in: zeichen = eine Quelle (Name aus Datei 1 bzw. 2) ungeprüft
    ' - out: String ohne gleichwertige Namensteile
    Public Function PersNamenGleich(ByVal zeichen As String, ByVal form As StammbVglAbw) As String
        ' Maps a surname to a common form. It optionally upper-cases the name, then applies up to
        ' three substitutions in order: tbGleich11 to tbGleich12, tbGleich21 to tbGleich22,
        ' tbGleich31 to tbGleich32, each acting on the output of the ones before. A pair with an
        ' empty source is skipped, and an empty target deletes the source text. Example: with pair
        ' 1 set to "MEIER" and "MEYER" and upper-casing on, both "Meier" and "Meyer" become
        ' "MEYER".
        Dim z1 As String

        z1 = zeichen

        'Grosskleinschreibung
        If form.chkKleinGross.Checked = True Then
            z1 = z1.ToUpper()
        End If

        'Namensteile aufzaehlen:
        Dim t1 As String = form.tbGleich11.Text.Trim()
        Dim v1 As String = form.tbGleich12.Text.Trim()
        If t1.Length > 0 Then
            z1 = z1.Replace(t1, v1)
        End If

        t1 = form.tbGleich21.Text.Trim()
        v1 = form.tbGleich22.Text.Trim()
        If t1.Length > 0 Then
            z1 = z1.Replace(t1, v1)
        End If

        t1 = form.tbGleich31.Text.Trim()
        v1 = form.tbGleich32.Text.Trim()
        If t1.Length > 0 Then
            z1 = z1.Replace(t1, v1)
        End If

        ' Trim removes spaces left at either end when a substitution deletes a leading or trailing
        ' part.
        z1 = z1.Trim()

        Return z1

    End Function

    'prüfen, ob es sich um Namesteile handelt
    'unvollständige Angabe in einemdurch Leerzeichen getrennten Feld
    ' - in: zwei Feldinhalte
    ' - out: True = Namensteil fehlt in einer vom anderen abweichenden Quelle
    Public Function NamensteilFehlt(ByVal teil1 As String, ByVal teil2 As String) As Boolean
        ' Returns True when the words of the shorter field occur, in the same order, among the
        ' words of the longer field. Fields with equal word counts give False even when they
        ' differ. This includes an empty field against a one-word field, because Split returns one
        ' empty entry for an empty string.
        Dim teilliste1() As String
        Dim teilliste2() As String
        Dim trenner(0) As Char
        Dim i1, i2 As Integer
        Dim zaehler As Integer

        'splitten:
        trenner(0) = " "c
        teilliste1 = teil1.Split(trenner)
        teilliste2 = teil2.Split(trenner)
        zaehler = 0
        'extremer Wortunterschied?
        If teilliste2.Length > 0 And teilliste2.Length < teilliste1.Length Then
            'vgleichen:
            i1 = 0
            ' The longer list1 is walked once while i2 advances only on a match.
            ' {"ANNA","LUISE","MARIA"} against {"ANNA","MARIA"} ends with i2 = 2 and succeeds; a
            ' word missing from list1, or out of order, leaves i2 short.
            i2 = 0
            'ALLE Teile aus min. Liste gefunden?
            Do Until i1 >= teilliste1.Length Or i2 >= teilliste2.Length
                If teilliste1(i1) = teilliste2(i2) Then
                    i2 = i2 + 1
                End If
                i1 = i1 + 1
            Loop
            If i2 = teilliste2.Length Then zaehler = -1
        End If
        If teilliste1.Length > 0 And teilliste1.Length < teilliste2.Length Then
            'vgleichen:
            i1 = 0
            ' Mirror case with list1 as the shorter list: i1 advances only on a match while i2
            ' walks the longer list.
            i2 = 0
            'ALLE Teile aus min. Liste gefunden?
            Do Until i1 >= teilliste1.Length Or i2 >= teilliste2.Length
                If teilliste1(i1) = teilliste2(i2) Then
                    i1 = i1 + 1
                End If
                i2 = i2 + 1
            Loop
            If i1 = teilliste1.Length Then zaehler = -1
        End If

        'ergebnis:
        If zaehler <> 0 Then
            Return True
        End If
        Return False

    End Function

    'die Teil-Integers des Datums lösen
    ' - in: Datumsstring (irgendein Format)
    ' - out: Integer-Array (3 Eintraege)
    Public Shared Function DatumZerlegen(ByVal zeichen As String) As Integer()
        ' Parses a GEDCOM-style date into {day, month, year}. The date may start with an optional
        ' qualifier, followed by "YYYY", "MON YYYY" or "DD MON YYYY" with upper-case English month
        ' abbreviations. Any part that is missing, non-numeric or unrecognized is 0. The function
        ' is Shared and reads no instance state.
        Dim lfd As Integer
        Dim mlfd As Integer = 0
        Dim v As Integer = 0
        Dim m As Integer
        Dim j As Integer = 0
        Dim jstr As String
        Dim datteil() As String
        Dim trenner(0) As Char
        Dim gesdat(2) As Integer
        Dim vdat As String

        For lfd = 0 To 2
            gesdat(lfd) = 0
        Next lfd
        ' In Visual Basic, comparing a String with Nothing is also True for an empty string, so
        ' empty and missing dates both return zeros.
        If zeichen = Nothing Then
            Return gesdat
        End If

        ' Each prefix test reads the original zeichen, so only one qualifier is stripped. For
        ' example "ABT 3 JAN 1850" becomes "3 JAN 1850".
        vdat = zeichen

        'Präfixe entfernen:
        If zeichen.StartsWith("ABT ") = True Then
            vdat = zeichen.Substring(4)
        End If
        If zeichen.StartsWith("AFT ") = True Then
            vdat = zeichen.Substring(4)
        End If
        If zeichen.StartsWith("BEF ") = True Then
            vdat = zeichen.Substring(4)
        End If
        If zeichen.StartsWith("EST ") = True Then
            vdat = zeichen.Substring(4)
        End If
        If zeichen.StartsWith("FROM ") = True Then
            vdat = zeichen.Substring(5)
        End If
        If zeichen.StartsWith("BET ") = True Then
            ' For "BET x AND y" only the first date is kept. In "BET 1850 AND 1860", "AND " is
            ' found at 9, and characters 4 to 8, trimmed, give "1850". Without "AND " the result
            ' is zeros.
            v = zeichen.IndexOf("AND ")
            If v < 0 Then
                Return gesdat
            End If
            vdat = zeichen.Substring(4, v - 4).Trim()
        End If

        trenner(0) = " "c
        ' The split is on single spaces, so a double space yields an empty token that counts
        ' toward the limit of three; more than three tokens give zeros.
        datteil = vdat.Split(trenner)
        If datteil.Length > 3 Then
            Return gesdat
        End If
        If datteil.Length < 1 Then
            Return gesdat
        End If

        jstr = ""
        j = 0

        ' One token is read as the year, two as month and year, three as day, month and year.
        ' IsNumeric guards each Integer.Parse, so a non-numeric day or year stays 0.
        If datteil.Length = 1 Then
            If IsNumeric(datteil(0)) Then
                j = Integer.Parse(datteil(0))
            End If
        End If

        If datteil.Length = 2 Then
            jstr = datteil(0)
            If IsNumeric(datteil(1)) Then
                j = Integer.Parse(datteil(1))
            End If
        End If

        If datteil.Length = 3 Then
            If IsNumeric(datteil(0)) Then
                mlfd = Integer.Parse(datteil(0))
            End If
            jstr = datteil(1)
            If IsNumeric(datteil(2)) Then
                j = Integer.Parse(datteil(2))
            End If
        End If

        ' m stays 0 when jstr is empty, as for one-token dates, or is not one of these twelve
        ' case-sensitive abbreviations. Example: "3 JAN 1850" yields {3,1,1850}.
        If (jstr = "JAN") Then
            m = 1
        End If
        If (jstr = "FEB") Then
            m = 2
        End If
        If (jstr = "MAR") Then
            m = 3
        End If
        If (jstr = "APR") Then
            m = 4
        End If
        If (jstr = "MAY") Then
            m = 5
        End If
        If (jstr = "JUN") Then
            m = 6
        End If
        If (jstr = "JUL") Then
            m = 7
        End If
        If (jstr = "AUG") Then
            m = 8
        End If
        If (jstr = "SEP") Then
            m = 9
        End If
        If (jstr = "OCT") Then
            m = 10
        End If
        If (jstr = "NOV") Then
            m = 11
        End If
        If (jstr = "DEC") Then
            m = 12
        End If

        'Datum eintragen:
        gesdat(0) = mlfd
        gesdat(1) = m
        gesdat(2) = j

        Return gesdat

    End Function

    'Familien zuordnen:
    Public Sub ZuordnenFamilien()
        ' Pairs unassigned file-1 families with file-2 families whose partners map to each other
        ' through zuordP. Each family1's partners are translated with ZugeordPerson, which gives 0
        ' when unpaired. The scan of familien2 stops at the first unassigned family that fits, and
        ' that family is flagged, scored with SindGleichF and recorded in zuordF.
        Dim fami1 As Integer
        Dim identisch As Boolean
        Dim p1, p2 As Integer
        Dim i2 As Integer
        Dim p1z, p2z As Integer

        'Durchlauf über Familien 1:
        For fami1 = 1 To familien1.Length - 1

            ' Families assigned in an earlier run are skipped, and index 0 of both family arrays
            ' is never matched.
            If Not familien1(fami1).zugeord Then
                p1 = familien1(fami1).part1
                p2 = familien1(fami1).part2

                'Ehepartner zugeordnet?
                p1z = ZugeordPerson(p1)
                p2z = ZugeordPerson(p2)

                'Durchlauf über Familien 2:
                For i2 = 1 To familien2.Length - 1

                    '2 Einzelpersonen:
                    If p1z = 0 And p2z = 0 Then
                        ' Setting i2 to familien2.Length makes the test after the loop read as not
                        ' found. A For loop that runs to its end also leaves i2 at or above
                        ' familien2.Length.
                        i2 = familien2.Length
                        Exit For
                    End If

                    'VOLLSTAENDIGE Partner:
                    If Not p1z = 0 And Not p2z = 0 Then
                        ' When both partners are paired, the family2 must have exactly those two
                        ' numbers in the same positions. A family whose two partners exist but
                        ' only one is paired fits none of these branches and stays unassigned.
                        If familien2(i2).part1 = p1z And familien2(i2).part2 = p2z Then
                            If Not familien2(i2).zugeord Then
                                Exit For
                            End If
                        End If
                    End If

                    'HALBE Partner (vornehmlich bei modifizierter Option "Mutter unbekannt" die Vaterkopie):

                    'Ehepartner 2 fehlt:
                    If p2 = 0 Then
                        ' A family1 without partner 2 fits a family2 that also lacks partner 2 and
                        ' holds the mapped partner 1; here p2z is ZugeordPerson(0).
                        If (familien2(i2).part1 = p1z And familien2(i2).part2 = 0) Then
                            If Not familien2(i2).zugeord Then
                                Exit For
                            End If
                        End If
                    End If

                    'Ehepartner 1 fehlt:
                    If p1 = 0 Then
                        ' Mirror case: a family1 without partner 1 fits a family2 with part1 = 0
                        ' and the mapped partner 2.
                        If (familien2(i2).part1 = 0 And familien2(i2).part2 = p2z) Then
                            If Not familien2(i2).zugeord Then
                                Exit For
                            End If
                        End If
                    End If

                Next i2

                'zugeordnet?
                If i2 < familien2.Length Then
                    'untermauern:
                    'Familien1-Satz temporär auf "zugeordnet" stellen zwecks Kdn-Vgl.
                    familien1(fami1).zugeord = True

                    'evt. sicher vugeordnete Familien kennzeichnen:
                    familien2(i2).zugeord = True
                    ' SindGleichF compares the children through ZugeordPerson, so identisch also
                    ' depends on the person pairs. zuordF is not resized here and must already
                    ' have room at row anzZuordF.
                    identisch = SindGleichF(familien1(fami1), familien2(i2))
                    familien1(fami1).identisch = identisch
                    familien2(i2).identisch = identisch
                    'vermerken:
                    zuordF(anzZuordF, 0) = fami1
                    zuordF(anzZuordF, 1) = i2
                    anzZuordF = anzZuordF + 1
                End If
            End If
        Next fami1
        btnSpeichern.Focus()
    End Sub

    'Hilfsroutine des Familienvergleichs:
    ' - sucht zu einzelner Person der Datei 1 die dazu zugeordnete
    '   Person im Datei 2 auf
    ' - in: Personendatensatznummer
    ' - return: zugeordnete Personendatensatznummer in Datei 2
    Public Function ZugeordPerson(ByVal persnr As Integer) As Integer
        ' Linear search over the first anzZuordP rows of zuordP; the first row whose file-1 column
        ' equals persnr wins. p2 starts at 0, so 0 is returned when no row matches, and persnr 0
        ' yields 0 unless a row holds 0 in column 0.
        Dim i1, p2 As Integer

        ZugeordPerson = 0

        For i1 = 0 To anzZuordP - 1
            If zuordP(i1, 0) = persnr Then
                p2 = zuordP(i1, 1)
                Exit For
            End If
        Next i1

        ZugeordPerson = p2

    End Function

    'Hilfsroutine des Familienvergleichs:
    ' - sucht zu einzelner Person der Datei 2 die dazu zugeordnete
    '   Person im Datei 1 auf
    ' - in: Personendatensatznummer
    ' - return: zugeordnete Personendatensatznummer in Datei 1
    Public Function ZugeordPersonUmk(ByVal persnr As Integer) As Integer
        ' Reverse lookup: matches column 1 and returns column 0, or 0 when the person is unpaired.
        ' AusgKinderB uses it for children seen from file 2.
        Dim i1, p1 As Integer

        ZugeordPersonUmk = 0

        For i1 = 0 To anzZuordP - 1
            If zuordP(i1, 1) = persnr Then
                p1 = zuordP(i1, 0)
                Exit For
            End If
        Next i1

        ZugeordPersonUmk = p1

    End Function

    'Bildschirmausgabe: Synopse zweier Personen
    ' - Unterdrückung, falls identische Daten
    ' - Ausgabe Personen-Kopfdaten
    Public Sub AusgUSchiedP(ByVal p1 As person, ByVal p2 As person)
        ' Prints nothing when SindGleichP finds both equal. Otherwise it prints a blank line, the
        ' name header and one block per differing field.
        Dim tds1 As datStru
        Dim tds2 As datStru
        Dim unt() As String
        Dim i1 As Integer

        ' datStru gets an empty familie. Unterschiede returns a flat array of (label, value 1,
        ' value 2) triples, which the loop below steps through by 3.
        tds1 = New datStru(p1, New familie())
        tds2 = New datStru(p2, New familie())

        If SindGleichP(p1, p2) Then
            'keine Unterschiede:
            Exit Sub
        End If

        'Unterschiede finden:
        PrintLine(1)
        AusgName(p1, p2)
        unt = tds1.Unterschiede(tds2)

        ' The header printed by AusgName already shows both gebdaten.datum strings.
        For i1 = 0 To unt.Length - 1 Step 3
            'Zahlenreste beim Gebdatum unterdrücken:
            If unt(i1) <> "Geb-Datum" Then
                AusgEinzUntersch(unt(i1), unt(i1 + 1), unt(i1 + 2))
            End If
        Next i1
    End Sub

    'Bildschirmausgabe: Synopse zweier Feldinhalte
    ' - Zeilenumbruch, falls Inhalt Gesaamtausgabebreite überschreiten
    Public Sub AusgEinzUntersch(ByVal beschrift As String, ByVal feld1 As String, ByVal feld2 As String)
        ' Prints one labelled difference as columns on file 1: label in columns 0 to 16, value 1
        ' from 17, a blank at 57, value 2 from 58. A 95-character value 1 with a 10-character
        ' value 2 prints three lines holding 40+10, 40+0 and 15+0 characters, with the label only
        ' on the first. Two empty values print nothing.
        Dim ausgz As String
        Dim f1 As String
        Dim f2 As String
        Dim laef1 As Integer
        Dim laef2 As Integer
        Dim ausgf1 As String
        Dim ausgf2 As String

        ausgf1 = feld1
        ausgf2 = feld2
        ' The Nothing test is also True for an empty string; both cases become "" so Length can be
        ' read safely.
        If ausgf1 = Nothing Then ausgf1 = ""
        If ausgf2 = Nothing Then ausgf2 = ""
        f1 = ausgf1
        f2 = ausgf2
        f1 = ZeilenwechselSubst(f1)
        f2 = ZeilenwechselSubst(f2)
        laef1 = f1.Length
        laef2 = f2.Length

        'Beschriftung:
        ausgz = "     " & beschrift & ":"
        ausgz = ausgz.PadRight(besbreit)

        'evt. mehrzeilig:
        Do Until laef1 <= 0 And laef2 <= 0

            If laef1 > ausbreit Then
                ausgz = ausgz & f1.Substring(0, ausbreit)
                f1 = f1.Substring(ausbreit)
            Else
                ausgz = ausgz & f1
                f1 = ""
            End If

            'Blindspalte:
            ausgz = ausgz.PadRight(57)
            ' 57 is besbreit plus ausbreit, so value 2 starts at column 58 as long as the label
            ' and the first piece fit.
            ausgz = ausgz & " "
            'weiter 2.Feld:
            If laef2 > ausbreit Then
                ausgz = ausgz & f2.Substring(0, ausbreit)
                f2 = f2.Substring(ausbreit)
            Else
                ausgz = ausgz & f2
                f2 = ""
            End If

            ' Padding to 98, which is 58 plus ausbreit, gives every printed line the same width.
            ausgz = ausgz.PadRight(98)
            PrintLine(1, ausgz)

            laef1 = f1.Length
            laef2 = f2.Length

            'Beschriftung unterdrücken:
            ausgz = "     ".PadRight(besbreit)

        Loop

    End Sub

    'Hilfsroutines des Vergleichs: Personen und Google
    ' - vergleicht Name, Vorname und GebDat von Personen
    ' - prüft dann KopfGoogle
    Public Function SindGleichP(ByVal p1 As person, ByVal p2 As person) As Boolean
        ' Compares surname and first name exactly as stored, without the normalization used for
        ' matching, before handing the full records to datStru.SindGleich. familien1(0) and
        ' familien2(0) fill the family argument of datStru.
        Dim tds1 As datStru
        Dim tds2 As datStru

        'Name und Vorname:
        If p1.persname <> p2.persname Then
            Return False
        End If
        If p1.vorname <> p2.vorname Then
            Return False
        End If

        tds1 = New datStru(p1, familien1(0))
        tds2 = New datStru(p2, familien2(0))

        SindGleichP = tds1.SindGleich(tds2)
    End Function

    'Hilfsroutines des Vergleichs: Familien und Google
    ' - prüft FamKopfGoogle
    Public Function SindGleichF(ByVal f1 As familie, ByVal f2 As familie) As Boolean
        Dim tds1 As datStru
        Dim tds2 As datStru

        ' Partners and children are positions in each file's own person list. As in AusgUSchiedF,
        ' the children are compared through the person pairs, and datStru gets neither.
        If Not SindGleichKi(f1.kinder, f1.mrel, f1.frel, f2.kinder, f2.mrel, f2.frel) Then Return False
        f1.kinder = New Integer(-1) {}
        f2.kinder = New Integer(-1) {}
        f1.part1 = 0
        f1.part2 = 0
        f2.part1 = 0
        f2.part2 = 0
        ' personen1(0) and personen2(0) fill the person argument of datStru.
        tds1 = New datStru(personen1(0), f1)
        tds2 = New datStru(personen2(0), f2)

        SindGleichF = tds1.SindGleich(tds2)
    End Function

    'Hilfsroutines des Vergleichs: Kinder und Google
    ' - vergleicht Kinder mit Bezeichnungen MREL und FREL
    ' - in: Kinderdaten-Array aus Quelle 1 und Kinderdaten-Array aus Quelle 2
    Public Function SindGleichKi(ByVal ki1() As Integer, ByVal mrel1() As String, ByVal frel1() As String, ByVal ki2() As Integer, ByVal mrel2() As String, ByVal frel2() As String) As Boolean
        ' Two child lists are equal when they have the same count up to their first 0 entry, and
        ' each child of list 1 maps through ZugeordPerson to a child of list 2 with the same MREL
        ' and FREL at that child's position. mrel and frel are parallel to kinder. Example: ki1
        ' {5,7,0} and ki2 {9,3}, with 5 paired to 3 and 7 to 9, give a count of 2 on both sides
        ' and compare mrel1(0) with mrel2(1) and mrel1(1) with mrel2(0). The Object loop variables
        ' rely on late binding under Option Strict Off.
        Dim ki1max, ki2max As Object
        Dim j As Integer
        Dim ki1akt, ki2akt As Object
        Dim i1 As Integer
        Dim gleich As Boolean

        'ersten und letzten Kind-Index suchen:
        For ki1max = 0 To ki1.Length - 1
            'vgl. auf Kind 0 sollte erfolglos verlaufen:
            If ki1(ki1max) = 0 Then
                Exit For
            End If
        Next ki1max
        ' ki2max, like ki1max, ends at the index of the first 0, or at the array length when no 0
        ' occurs.
        For ki2max = 0 To ki2.Length - 1
            If ki2(ki2max) = 0 Then
                Exit For
            End If
        Next ki2max

        'Kinderzahl gleich?
        If Not ki1max = ki2max Then
            SindGleichKi = False
            Exit Function
        End If

        '(nun effektiv zu prüfende Kinderzahl als i1, um Notation zu verkürzen:)
        i1 = ki1max
        gleich = True
        ' gleich is checked at the top, so the loop stops after the first child that is missing or
        ' whose relations differ; with no children gleich stays True.
        For ki1akt = 0 To i1 - 1
            If gleich = False Then
                Exit For
            End If
            gleich = False

            'Gesuchtes Kind aus Quelle 1:
            j = ki1(ki1akt)
            'Zugeordnete Kindnr. aus Quelle 2:
            j = ZugeordPerson(j)

            ' An unpaired child maps to 0, which cannot appear among the first i1 entries, so
            ' gleich stays False.
            For ki2akt = 0 To i1 - 1
                'gesuchtes Kind in Quelle 2 gefunden:
                If ki2(ki2akt) = j Then
                    gleich = True
                    'pruefen, ob MREL gleich:
                    If mrel2(ki2akt) <> mrel1(ki1akt) Then
                        gleich = False
                    End If
                    'pruefen, ob FREL gleich:
                    If frel2(ki2akt) <> frel1(ki1akt) Then
                        gleich = False
                    End If
                    Exit For
                End If
            Next ki2akt
        Next ki1akt
        Return gleich
    End Function

    'Hilfsroutines des Vergleichs: Notizen
    ' - vergleicht Notizen wie Feld
    Public Function SindGleichNo(ByVal not1() As String, ByVal not2() As String) As Boolean
        ' Equal when both note arrays have the same length and every position matches. Visual
        ' Basic string comparison treats Nothing and an empty string as equal, so an empty note on
        ' one side equals a missing one on the other.
        Dim lfd As Integer
        Dim i1, i2 As Integer

        i1 = not1.Length
        i2 = not2.Length

        If i1 <> i2 Then
            Return False
        End If

        For lfd = 0 To i1 - 1
            'x<>"" = y<>"" --> ungleich:
            If not1(lfd) <> Nothing And not2(lfd) = Nothing Then
                Return False
            End If
            If not1(lfd) = Nothing And not2(lfd) <> Nothing Then
                Return False
            End If

            'Inhalte vergleichen:
            If not1(lfd) <> not2(lfd) Then
                Return False
            End If
        Next lfd

        Return True

    End Function

    'Platzsparende Namensausgabe im vergleich der Personen
    Public Sub AusgName(ByVal pers1 As person, ByVal pers2 As person, Optional ByVal praef1 As String = "", Optional ByVal praef2 As String = "")
        ' Builds one fixed-width text per person: surname padded to laepers, first name to
        ' laepers+laevor, birth date to laepers+laevor+laegeb. A person whose persname is Nothing
        ' or empty gives an empty text and is left out even if a first name is present.
        Dim name1 As String
        Dim name2 As String

        name1 = ""
        name2 = ""
        If pers1.persname <> Nothing Then
            name1 = name1 & pers1.persname
            name1 = name1.PadRight(laepers)
            name1 = name1 & pers1.vorname
            name1 = name1.PadRight(laepers + laevor)
            name1 = name1 & pers1.gebdaten.datum
            name1 = name1.PadRight(laepers + laevor + laegeb)
        End If

        If pers2.persname <> Nothing Then
            name2 = name2 & pers2.persname
            name2 = name2.PadRight(laepers)
            name2 = name2 & pers2.vorname
            name2 = name2.PadRight(laepers + laevor)
            name2 = name2 & pers2.gebdaten.datum
            name2 = name2.PadRight(laepers + laevor + laegeb)
        End If
        ' If both texts are empty, a placeholder is printed with praef1. If exactly one is empty,
        ' only the other is printed. If both are present, the second is printed only when its text
        ' differs, so equal persons appear once.
        If name1.Length = 0 And name2.Length = 0 Then
            PrintLine(1, praef1 & "(keine Personen angegeben)")
        Else
            If name2.Length = 0 Then
                PrintLine(1, praef1 & name1)
            End If
            If name1.Length = 0 Then
                PrintLine(1, praef2 & name2)
            End If
            If name1.Length > 0 And name2.Length > 0 Then
                PrintLine(1, praef1 & name1)
                If name1 <> name2 Then
                    PrintLine(1, praef2 & name2)
                End If
            End If
        End If

    End Sub

    'Ausgabe der Untershiede
    ' - Zeilenumbruch, falls Inhalt Gesaamtausgabebreite überschreiten
    Public Sub AusgUSchiedF(ByVal f1 As familie, ByVal f2 As familie)
        ' Prints the differences of a family pair. Children are compared by SindGleichKi, and the
        ' remaining family data through datStru, using buffers whose children and partner numbers
        ' are cleared. Nothing is printed when both parts agree; otherwise it prints the partner
        ' header, the child differences if the children differ, and each differing field from the
        ' (label, value 1, value 2) triples.
        Dim tds1 As datStru
        Dim tds2 As datStru
        Dim puf1 As familie
        Dim puf2 As familie
        Dim unt() As String
        Dim i1 As Integer
        Dim kinderGleich As Boolean

        'Zusatzdaten löschen, falls zu vergleichen nur ein Standesamt:
        If PruefEheHzt(f1, f2) Then
            ' When PruefEheHzt holds, both families get fresh Details(True) values for ehedaten
            ' and hztdaten, so these fields carry the same value on both sides before any
            ' comparison or output.
            f1.ehedaten = New Details(True)
            f1.hztdaten = New Details(True)
            f2.ehedaten = New Details(True)
            f2.hztdaten = New Details(True)
        End If

        '--------------------------------------------------------
        'Kinder vergleichen und merken:
        kinderGleich = SindGleichKi(f1.kinder, f1.mrel, f1.frel, f2.kinder, f2.mrel, f2.frel)
        'Kinder in den Puffer-Familiensätzen löschen, weil eigene Behandlung:
        puf1 = f1
        puf2 = f2
        puf1.kinder = New Integer(-1) {}
        puf2.kinder = New Integer(-1) {}
        'Hilfspersonenssätze löschen:
        puf1.part1 = 0
        puf1.part2 = 0
        puf2.part1 = 0
        puf2.part2 = 0
        '--------------------------------------------------------

        'Vergleich mit Puffer durchführen:
        tds1 = New datStru(New person(), puf1)
        tds2 = New datStru(New person(), puf2)

        ' The sub returns early only when both the buffered family data and the children agree.
        If tds1.SindGleich(tds2) And kinderGleich = True Then
            Exit Sub
        End If

        'Unterschiede finden und ausgeben:
        Call AusgFami(f1, f2)
        If kinderGleich = False Then
            Call AusgKinderB(f1, f2)
        End If
        unt = tds1.Unterschiede(tds2)
        For i1 = 0 To unt.Length - 1 Step 3
            AusgEinzUntersch(unt(i1), unt(i1 + 1), unt(i1 + 2))
        Next i1

    End Sub

    'Ausgabe der Familienkopfdaten (Ehepartner)
    ' - erzeugt keine Namensausgabe, wenn beide 0 sind
    Public Sub AusgFami(ByVal fam1 As familie, ByVal fam2 As familie)
        ' Prints a blank line and the partner names through AusgName, "oo " marking file 1 and "
        ' =" marking a differing file-2 line. A partner number 0 indexes entry 0 of its person
        ' array, and a side is skipped only when both families have 0 there. When only one family
        ' has a kinder array, only that family's two partners are printed and GoTo skips the
        ' side-by-side part.
        Dim fp1 As Integer
        Dim fp2 As Integer
        Dim fpp1 As Integer
        Dim fpp2 As Integer

        PrintLine(1)
        fp1 = fam1.part1
        fp2 = fam1.part2
        fpp1 = fam2.part1
        fpp2 = fam2.part2

        '1 Fam-Satz ohne Ki (Referenz):
        If Not (fam1.kinder Is Nothing) And fam2.kinder Is Nothing Then
            AusgName(personen1(fp1), personen1(fp2), "oo ", "oo ")
            GoTo endefami
        End If
        If Not (fam2.kinder Is Nothing) And fam1.kinder Is Nothing Then
            AusgName(personen2(fpp1), personen2(fpp2), "oo ", "oo ")
            GoTo endefami
        End If

        'Namen ausgeben:
        'linke Seite:
        If fp1 > 0 Or fpp1 > 0 Then
            AusgName(personen1(fp1), personen2(fpp1), "oo ", "  =")
        End If

        'rechte Seite:
        If fp2 > 0 Or fpp2 > 0 Then
            AusgName(personen1(fp2), personen2(fpp2), "oo ", "  =")
        End If

endefami:

    End Sub

    'Ausgabe der unverglichenen Kinder
    Public Sub AusgKinderB(ByVal fam1 As familie, ByVal fam2 As familie)
        ' Lists child differences between two paired families. First come the children of either
        ' family whose counterpart is not in the other family, then children found in both whose
        ' MREL or FREL differ. Each kinder list is read up to its first 0. nsk1 collects positions
        ' in fam1.kinder and, from index nsk2 on, positions in fam2.kinder; tk collects triples of
        ' (position in fam1, position in fam2, code).
        Dim i1, i2 As Integer
        Dim ki1nr As Integer
        Dim ki2nr As Integer
        Dim relUntersch As Integer
        Dim kizug As Integer
        Dim besch As String
        Dim p As person
        Dim nsk1() As Integer

        Dim tk() As Integer
        Dim i3 As Integer
        Dim dsz As Integer

        Dim nsk2 As Integer
        Dim unterschCode As Integer

        ReDim nsk1(-1)
        ReDim tk(-1)

        'Kinder bearbeiten:
        For i1 = 0 To fam1.kinder.Length - 1
            ki1nr = fam1.kinder(i1)
            If ki1nr = 0 Then
                Exit For
            End If

            'Zugeordnete Kindnr. aus Quelle 2 holen:
            kizug = ZugeordPerson(ki1nr)
            ' relUntersch is reset for each child so that a previous child's code does not carry
            ' over. It becomes a bit code: 1 for MREL, 2 for FREL, 3 for both.
            relUntersch = 0

            For i2 = 0 To fam2.kinder.Length - 1
                ki2nr = fam2.kinder(i2)
                ' Reaching a 0 entry, or having no mapped number, ends the search as not found.
                If ki2nr = 0 Then kizug = 0
                If kizug = 0 Then
                    Exit For
                End If

                'gesuchtes Kind in Quelle 2 gefunden:
                If ki2nr = kizug Then
                    'pruefen, ob MREL gleich:
                    relUntersch = 0
                    If fam2.mrel(i2) <> fam1.mrel(i1) Then
                        relUntersch = relUntersch + 1
                    End If
                    'pruefen, ob FREL gleich:
                    If fam2.frel(i2) <> fam1.frel(i1) Then
                        relUntersch = relUntersch + 2
                    End If
                    'Gefundenes Kind gleich?
                    Exit For
                End If
            Next i2

            'gesuchtes Kind in Quelle 2 nicht gefunden:
            If i2 = fam2.kinder.Length Then
                ' A For loop that runs to its end leaves i2 equal to fam2.kinder.Length; with an
                ' empty fam2.kinder the loop never runs and i2 = 0 also equals its Length.
                kizug = 0
            End If

            If kizug = 0 Then
                dsz = nsk1.Length
                ReDim Preserve nsk1(dsz)
                nsk1(dsz) = i1
            End If

            If relUntersch > 0 Then
                dsz = tk.Length
                ReDim Preserve tk(dsz + 2)
                tk(dsz + 0) = i1
                tk(dsz + 1) = i2
                tk(dsz + 2) = relUntersch
            End If

        Next i1
        'bis hierhin Kinder aus Datei 1 bearbeitet

        nsk2 = nsk1.Length

        'noch bearbeitungsbedürftige Kinder aus Datei 2 suchen:
        For i2 = 0 To fam2.kinder.Length - 1
            ' nsk2 marks where the file-1 positions end in nsk1. In this pass fam2 children are
            ' looked up in reverse; those paired with a child of fam1 were handled above and are
            ' skipped, and the rest are appended as fam2 positions.
            ki2nr = fam2.kinder(i2)
            If ki2nr = 0 Then
                Exit For
            End If

            'zugeordnete Kindnr. aus Quelle 1 holen:
            kizug = ZugeordPersonUmk(ki2nr)

            For i1 = 0 To fam1.kinder.Length - 1
                ki1nr = fam1.kinder(i1)
                If ki1nr = 0 Then
                    kizug = 0
                End If
                If kizug = 0 Then
                    Exit For
                End If
                If ki1nr = kizug Then
                    Exit For
                End If
            Next i1
            If i1 = fam1.kinder.Length Then
                kizug = 0
            End If

            If kizug = 0 Then
                'nicht zugeordnetes Kind gefunden:
                dsz = nsk1.Length
                ReDim Preserve nsk1(dsz)
                nsk1(dsz) = i2
            End If
        Next i2

        'Kinderausgabe (jeweils 1 Person)
        For i1 = 0 To nsk1.Length - 1

            ' Positions below nsk2 index fam1.kinder and the rest index fam2.kinder, so the same
            ' loop prints children from both files.
            i2 = nsk1(i1)

            'nicht zugeordnetes Kind aus Datei 1 ausgeben:
            If i1 < nsk2 Then
                ki1nr = fam1.kinder(i2)
                p = personen1(ki1nr)
            Else
                'nicht zugeordnetes Kind aus Datei 2 ausgeben:
                ki2nr = fam2.kinder(i2)
                p = personen2(ki2nr)
            End If

            'Besch. und Daten ausgeben:
            If i1 < nsk2 Then
                besch = "  Kind Datei 1:"
            Else
                besch = "  Kind Datei 2:"
            End If
            besch = besch.PadRight(besbreit)
            besch = besch & p.persname.PadRight(laepers)
            besch = besch & p.vorname.PadRight(laevor)
            besch = besch & p.gebdaten.datum.PadRight(laegeb)
            PrintLine(1, besch)

        Next i1

        ' Each tk triple prints the file-1 child, then one line per differing relation through
        ' AusgFaTeilU. Example: {1,2,2} prints only FREL, comparing fam1.frel(1) with
        ' fam2.frel(2).
        For i1 = 0 To tk.Length - 1 Step 3
            i2 = tk(i1 + 0)
            ki1nr = fam1.kinder(i2)
            p = personen1(ki1nr)
            i3 = tk(i1 + 1)
            unterschCode = tk(i1 + 2)
            besch = "  Kind u-schied:".PadRight(besbreit)
            'Kinder ausgeben:
            besch = besch & p.persname.PadRight(laepers)
            besch = besch & p.vorname.PadRight(laevor)
            besch = besch & p.gebdaten.datum.PadRight(laegeb)
            PrintLine(1, besch)
            '2 Teilstösse für MREL und FREL:
            '-------------------------------
            If unterschCode = 1 Or unterschCode = 3 Then
                AusgFaTeilU(fam1, fam2, "      MREL:", fam1.mrel(i2), fam2.mrel(i3))
            End If

            If unterschCode = 2 Or unterschCode = 3 Then
                AusgFaTeilU(fam1, fam2, "      FREL:", fam1.frel(i2), fam2.frel(i3))
            End If

        Next i1

    End Sub

End Class
