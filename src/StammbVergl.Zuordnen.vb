' Prepares two loaded genealogy data sets (persons, families, places and notes) for comparison and
' pairs persons across them. Sortieren orders a person array by surname, forename and birth date
' and rewrites family member references from person IDs to the new array positions;
' EindeutigMachen relies on that order to tag adjacent exact duplicates. The Subst routines
' replace "@N…@" and "@L…@" codes by note text and place names and collect unresolved codes in
' notfehl and locfehl. ZuordnenIdent and ZuordDateiVornehmen pair persons of personen1 and
' personen2, setting zugeord and identisch on both and appending index pairs to zuordP with
' anzZuordP as the row count, and Anzeigen redraws the lists and counters from that shared state;
' most loops start at index 1, so real entries are expected from index 1 on.
Imports System.Resources
Imports System.IO
Imports System.Text

Partial Public Class StammbVergl
    Inherits System.Windows.Forms.Form

    ' Personen- und Familiendaten vor Abgleich sortieren
    ' ============================================================================================
    Public Sub Sortieren( _
        ByVal personen() As person, ByVal familien() As familie)
        ' personen() und familien() mit fortlaufendem
        ' Index (auch mit gelöschten oder nicht beachteten) müssen eingehen

        Dim i, j As Integer
        ' Exchange sort: for each position i, every later j is compared and swapped in when it
        ' sorts lower, so after pass i the smallest remaining entry sits at i. Surnames and
        ' forenames are compared upper-cased, so case does not change the order; persname and
        ' vorname must not be Nothing since ToUpper is called on them. Dates are compared as plain
        ' strings, so the order is that of the text, which matches the calendar only if the date
        ' format sorts that way.
        Dim k As StammbVergl.person
        Dim vert As Boolean
        Dim l, m, n, o As Integer

        o = personen.Length - 1

        ' leere Datumsangaben vorbereiten
        For i = 1 To o
            ' Missing birth dates become empty strings so that every later comparison and
            ' concatenation works on a string value.
            If personen(i).gebdaten.datum = Nothing Then
                personen(i).gebdaten.datum = ""
            End If
        Next

        n = personen.Length - 1
        For i = 1 To n

            m = personen.Length - 1
            For j = i + 1 To m
                ' vert is set by at most one of the three tests below, since the second and third
                ' only apply when the earlier keys are equal.
                vert = False

                ' Sortieren nach Name, Vorname, Geb.-Datum
                ' ------------------------------------------ 
                ' nach Namen
                If personen(i).persname.ToUpper > personen(j).persname.ToUpper Then
                    vert = True
                End If

                ' nach Vornamen
                If personen(i).persname.ToUpper = personen(j).persname.ToUpper Then
                    If personen(i).vorname.ToUpper > personen(j).vorname.ToUpper Then
                        vert = True
                    End If
                End If

                ' ------ nach Geb.-Datum
                If personen(i).persname.ToUpper = personen(j).persname.ToUpper Then
                    If personen(i).vorname.ToUpper = personen(j).vorname.ToUpper Then
                        If personen(i).gebdaten.datum > personen(j).gebdaten.datum Then
                            vert = True
                        End If
                    End If
                End If

                ' ------------ Tauschen
                If vert Then
                    ' Swapping whole elements moves all of a person's data, including indi, so IDs
                    ' stay attached to their person and IndexZuID can find them afterwards.
                    k = personen(j)
                    personen(j) = personen(i)
                    personen(i) = k
                End If

            Next j
        Next i

        ' Indizes in Familien angleichen
        l = familien.Length - 1
        For i = 1 To l
            ' part1, part2 and kinder are expected to hold person IDs (indi) on entry; after this
            ' loop they hold positions in the sorted array, and an ID that matches no person
            ' becomes 0, the unused slot. Example: a partner with indi 57 that ended up at
            ' position 3 is stored as 3. Running this loop a second time would treat positions as
            ' IDs again.
            familien(i).part1 = IndexZuID(personen, familien(i).part1)
            familien(i).part2 = IndexZuID(personen, familien(i).part2)
            m = familien(i).kinder.Length - 1
            ' Children start at index 0, unlike the family loop; an empty kinder array gives m =
            ' -1 and the loop does nothing.
            For j = 0 To m
                familien(i).kinder(j) = IndexZuID(personen, familien(i).kinder(j))
            Next j
        Next i

    End Sub

    ' Indizes in Personen und Familiendaten angeleichen
    ' ============================================================================================
    Public Function IndexZuID(ByVal personen() As person, ByVal id As Integer) As Integer

        ' gibt im Integerarray personen() den Index zur vorhandenen ID zurück

        Dim i As Integer
        ' Linear search from index 1, returning the first position whose indi equals id; 0 means
        ' not found and collides with no real entry because slot 0 is never searched. Example:
        ' indi values 10, 57, 23 at positions 1 to 3 with id 23 give 3, while id 99 gives 0.
        Dim k As Integer

        k = personen.Length - 1
        For i = 1 To k
            If personen(i).indi = id Then
                Return i
            End If
        Next i

        Return 0

    End Function

    ' Participants mit mehrfachen Personen in einen eindeutigen Zustand überführen
    ' ============================================================================================
    Public Function EindeutigMachen(ByVal personen() As person) As String()

        ' personen() mit Index muss eingehen
        ' als Ausgabe von Person: Namen, ggf. mehrfache zusammengefasste IDs und deren Anzahl
        ' Kennung (a)... anhängen

        Dim anzahl As Integer = 0
        ' Relies on personen being sorted as by Sortieren, so persons with identical surname,
        ' forename and birth date sit next to each other. Unlike Sortieren, the names are compared
        ' exactly as stored, without ToUpper, and the outer loop starts at index 0.
        Dim i, j, k, l As Integer
        Dim m As Char
        Dim n As String
        Dim s(-1) As String
        Dim z As Integer

        l = personen.Length - 1
        For i = 0 To l
            k = personen.Length - 1
            ' j stops at the first entry that differs from person i; if the run reaches the end of
            ' the array, j ends one past the last index, so j - i is always the length of the run
            ' starting at i.
            For j = i + 1 To k
                If Not personen(j).persname = personen(i).persname Then
                    Exit For
                End If
                If Not personen(j).vorname = personen(i).vorname Then
                    Exit For
                End If
                If Not personen(j).gebdaten.datum = personen(i).gebdaten.datum Then
                    Exit For
                End If
            Next j

            ' A run of at least two equal persons. Example: three entries Maier, Hans, 1850 at
            ' positions 4 to 6 give j = 7; the forenames become Hans (a), Hans (b), Hans (c), s
            ' gets "Maier, Hans, 1850 (3)" and anzahl grows by 3. When i moves on to 5, Hans (b)
            ' and Hans (c) now differ, so the same run is not reported again.
            If j > i + 1 Then

                ' gefunden
                ' ----------------------------------------
                z = s.Length
                ReDim Preserve s(z)
                s(z) = personen(i).persname & ", " & personen(i).vorname
                s(z) = s(z) & ", " & personen(i).gebdaten.datum

                For k = i To j - 1
                    ' Letters count up from a by the offset within the run, so the first member
                    ' gets a, the second b, and so on.
                    m = Chr(Asc("a") + k - i)
                    n = " (" & m.ToString & ")"
                    personen(k).vorname = personen(k).vorname & n
                    ' ------ Leerzeichen am Rand entfernen
                    personen(k).vorname = personen(k).vorname.Trim
                Next

                anzahl = anzahl + j - i

                ' vorläufig Anzahl nachsetzen
                k = s.Length - 1
                ' The count in parentheses is the run length j - i, appended to the entry just
                ' added.
                s(k) = s(k) & " (" & (j - i).ToString & ")"

            End If
        Next i

        ' ------ sichern für Zuordnungsdurchlauf
        ' ----------------------------------------
        Do While anzahl > s.Length
            ' Pads s with Nothing entries until it has at least as many elements as there were
            ' tagged persons in total. Example: one run of three gives one text entry and anzahl
            ' 3, so two empty entries are added and the returned array has length 3; with no
            ' duplicates the array stays empty.
            z = s.Length
            ReDim Preserve s(z)
        Loop

        Return s

    End Function

    ' Notizen von Participants mit Plausibilisierung
    ' ============================================================================================
    Public Sub NotizenSubstPe(ByVal personen() As person, ByVal notizen() As notiz)

        ' personen() und Notizen() mit Index müssen eingehen
        ' Person mit Referenzen auf Notizendeskriptoren und Notizenlisten
        ' Rückgabe von Personen mit aufgelösten Notizinhalten

        Dim i, j As Integer
        ' Each entry of a person's notizen list is expected to be a note code; it is replaced by
        ' the note text via NotizBereitst and its notiznr slot is set from Zahl of the code, so
        ' notiznr must be at least as long as notizen. notfehl is emptied first, and
        ' NotizenSubstFa and NotizenSubstLo empty it too, so it only holds the unresolved codes of
        ' the last of these calls unless read in between.
        Dim s, t As String


        ' ------ Vorbereitungen

        ReDim notfehl(-1)

        ' ------ Schleife über alle Personen (i) --------------------------------------
        ' ----------------------------------------------------------------------
        For i = 1 To personen.Length - 1

            ' ------ Schleife über Notizen von Personen (j) --------------------------
            ' ----------------------------------------------------------------------

            For j = 0 To personen(i).notizen.Length - 1

                s = personen(i).notizen(j)
                t = NotizBereitst(s, notizen)
                ' t is Nothing both when the code is malformed and when no note carries its
                ' number; in that case neither the text nor the number is touched and the code
                ' stays in place.
                If t <> Nothing Then personen(i).notizen(j) = t
                If t <> Nothing Then personen(i).notiznr(j) = Zahl(s)

            Next j


            ' ------ Schleife über Notizen von Daten von Personen
            ' ----------------------------------------------------------------------

            personen(i).gebdaten = NotizenDetailSubst(personen(i).gebdaten, notizen)
            ' Like the birth data above, each date group goes ByVal into NotizenDetailSubst and
            ' the returned Details is written back, so the resolved notes end up in the person's
            ' field.
            personen(i).toddaten = NotizenDetailSubst(personen(i).toddaten, notizen)
            personen(i).taucdaten = NotizenDetailSubst(personen(i).taucdaten, notizen)
            personen(i).tauadaten = NotizenDetailSubst(personen(i).tauadaten, notizen)
            personen(i).beerdaten = NotizenDetailSubst(personen(i).beerdaten, notizen)
            personen(i).confdaten = NotizenDetailSubst(personen(i).confdaten, notizen)
            personen(i).emigdaten = NotizenDetailSubst(personen(i).emigdaten, notizen)

            ' An empty berufe list has Length 0, so the loop does nothing; the same holds for the
            ' residence, religion and event lists below.
            For j = 0 To personen(i).berufe.Length - 1
                personen(i).berufe(j) = NotizenDetailSubst(personen(i).berufe(j), notizen)
            Next j

            For j = 0 To personen(i).wohngen.Length - 1
                personen(i).wohngen(j) = NotizenDetailSubst(personen(i).wohngen(j), notizen)
            Next j

            For j = 0 To personen(i).relign.Length - 1
                personen(i).relign(j) = NotizenDetailSubst(personen(i).relign(j), notizen)
            Next j

            For j = 0 To personen(i).ereigns.Length - 1
                personen(i).ereigns(j) = NotizenDetailSubst(personen(i).ereigns(j), notizen)
            Next j

        Next i

    End Sub

    ' Notizen von Familien mit Plausibilisierung
    ' ============================================================================================
    Public Sub NotizenSubstFa(ByVal familien() As familie, ByVal notizen() As notiz)

        ' familien() mit Index muss eingehen
        ' Familie mit Referenzen auf Notizendeskriptoren und Notizenlisten
        ' Rückgabe von Familie mit aufgelösten Notizinhalten

        Dim i, j As Integer
        ' Same procedure as NotizenSubstPe, applied to a family's own note list and its three date
        ' groups; it empties notfehl again, discarding codes collected by earlier calls.
        Dim s, t As String


        ReDim notfehl(-1)

        For i = 1 To familien.Length - 1

            ' Notizliste aktuelle Familie
            For j = 0 To familien(i).notizen.Length - 1

                s = familien(i).notizen(j)
                t = NotizBereitst(s, notizen)
                If t <> Nothing Then familien(i).notizen(j) = t
                If t <> Nothing Then familien(i).notiznr(j) = Zahl(s)

            Next j

            ' Datumsobjekte bearbeiten
            familien(i).ehedaten = NotizenDetailSubst(familien(i).ehedaten, notizen)
            familien(i).hztdaten = NotizenDetailSubst(familien(i).hztdaten, notizen)
            familien(i).divdaten = NotizenDetailSubst(familien(i).divdaten, notizen)

        Next i
    End Sub

    ' Notizen von Locaten mit Plausibilisierung
    ' ============================================================================================
    Public Sub NotizenSubstLo(ByVal locaten() As locat, ByVal notizen() As notiz)

        ' locaten() mit Index muss eingehen
        ' Locat mit Referenzen auf Notizendeskriptoren und Notizenlisten
        ' Rückgabe von Locaten mit aufgelösten Notizinhalten

        Dim i, j As Integer
        ' Unlike the person and family variants, notiznr is created here with one slot per note
        ' code before the codes are resolved.
        Dim s, t As String


        ReDim notfehl(-1)

        ' Notizliste aktueller Locat
        For i = 1 To locaten.Length - 1

            j = locaten(i).notizen.Length
            ' ReDim without Preserve discards any earlier numbers, so slots of unresolved codes
            ' stay 0; for a place without notes j - 1 is -1, which gives an empty array.
            ReDim locaten(i).notiznr(j - 1)

            For j = 0 To locaten(i).notizen.Length - 1

                s = locaten(i).notizen(j)
                t = NotizBereitst(s, notizen)
                If t <> Nothing Then locaten(i).notizen(j) = t
                If t <> Nothing Then locaten(i).notiznr(j) = Zahl(s)

            Next j

        Next i

    End Sub

    ' Notizen von Details mit Plausibilisierung
    ' ============================================================================================
    Public Function NotizenDetailSubst( _
        ByVal det As Details, ByVal notizen() As notiz) As Details

        ' det mit Referenzen auf Notizendeskriptoren und Notizenlisten
        ' notizen() mit Index muss eingehen
        ' Rückgabe von Details mit aufgelösten Notizinhalten

        Dim i As Integer
        ' Resolves each code in det.notiz to note text and stores Zahl of the code in det.notnr at
        ' the same position, so notnr must be at least as long as notiz; unresolved codes are left
        ' in place. The changed det is returned and the callers assign it back.
        Dim s, t As String

        ' Details mit Notizen
        ' ----------------------------------------------------------------------

        For i = 0 To det.notiz.Length - 1

            s = det.notiz(i)
            t = NotizBereitst(s, notizen)
            If t <> Nothing Then det.notiz(i) = t
            If t <> Nothing Then det.notnr(i) = Zahl(s)

        Next i
        Return det

    End Function

    ' Locaten von Participants, Families, Locats plausibilisieren
    ' ============================================================================================
    Public Sub LocatenSubst( _
        ByVal personen() As person, ByVal familien() As familie, _
        ByVal locaten() As locat, ByVal notizen() As notiz)

        ' Resolves the place code in the loc field of every person and family detail group to a
        ' place name through OrtBereitst and stores Zahl of the code in locnr. Codes that cannot
        ' be resolved stay in loc and are recorded by OrtBereitst in locfehl, which is emptied
        ' first. The fields are written directly in the arrays rather than through a returned
        ' copy.
        Dim i, j As Integer
        Dim s, t As String

        ReDim locfehl(-1)
        ' i läuft durch Person mit Detailgruppen
        For i = 1 To personen.Length - 1
            s = personen(i).gebdaten.loc
            ' The same steps repeat for each of the seven person date groups: read the code,
            ' resolve it, and only when a name came back replace loc and set locnr.
            t = OrtBereitst(s, locaten)
            If t <> Nothing Then personen(i).gebdaten.loc = t
            If t <> Nothing Then personen(i).gebdaten.locnr = Zahl(s)

            s = personen(i).toddaten.loc
            t = OrtBereitst(s, locaten)
            If t <> Nothing Then personen(i).toddaten.loc = t
            If t <> Nothing Then personen(i).toddaten.locnr = Zahl(s)

            s = personen(i).taucdaten.loc
            t = OrtBereitst(s, locaten)
            If t <> Nothing Then personen(i).taucdaten.loc = t
            If t <> Nothing Then personen(i).taucdaten.locnr = Zahl(s)

            s = personen(i).tauadaten.loc
            t = OrtBereitst(s, locaten)
            If t <> Nothing Then personen(i).tauadaten.loc = t
            If t <> Nothing Then personen(i).tauadaten.locnr = Zahl(s)

            s = personen(i).beerdaten.loc
            t = OrtBereitst(s, locaten)
            If t <> Nothing Then personen(i).beerdaten.loc = t
            If t <> Nothing Then personen(i).beerdaten.locnr = Zahl(s)

            s = personen(i).confdaten.loc
            t = OrtBereitst(s, locaten)
            If t <> Nothing Then personen(i).confdaten.loc = t
            If t <> Nothing Then personen(i).confdaten.locnr = Zahl(s)

            s = personen(i).emigdaten.loc
            t = OrtBereitst(s, locaten)
            If t <> Nothing Then personen(i).emigdaten.loc = t
            If t <> Nothing Then personen(i).emigdaten.locnr = Zahl(s)


            ' Occupation, residence, religion and event lists hold one place code per entry and
            ' are handled the same way; empty lists are skipped by the loop bounds.
            For j = 0 To personen(i).berufe.Length - 1
                s = personen(i).berufe(j).loc
                t = OrtBereitst(s, locaten)
                If t <> Nothing Then personen(i).berufe(j).loc = t
                If t <> Nothing Then personen(i).berufe(j).locnr = Zahl(s)
            Next

            For j = 0 To personen(i).wohngen.Length - 1
                s = personen(i).wohngen(j).loc
                t = OrtBereitst(s, locaten)
                If t <> Nothing Then personen(i).wohngen(j).loc = t
                If t <> Nothing Then personen(i).wohngen(j).locnr = Zahl(s)
            Next

            For j = 0 To personen(i).relign.Length - 1
                s = personen(i).relign(j).loc
                t = OrtBereitst(s, locaten)
                If t <> Nothing Then personen(i).relign(j).loc = t
                If t <> Nothing Then personen(i).relign(j).locnr = Zahl(s)
            Next

            For j = 0 To personen(i).ereigns.Length - 1
                s = personen(i).ereigns(j).loc
                t = OrtBereitst(s, locaten)
                If t <> Nothing Then personen(i).ereigns(j).loc = t
                If t <> Nothing Then personen(i).ereigns(j).locnr = Zahl(s)
            Next

        Next

        ' i läuft durch Familie mit Detailgruppen
        For i = 1 To familien.Length - 1
            ' The three family date groups follow the same pattern.
            s = familien(i).ehedaten.loc
            t = OrtBereitst(s, locaten)
            If t <> Nothing Then familien(i).ehedaten.loc = t
            If t <> Nothing Then familien(i).ehedaten.locnr = Zahl(s)

            s = familien(i).hztdaten.loc
            t = OrtBereitst(s, locaten)
            If t <> Nothing Then familien(i).hztdaten.loc = t
            If t <> Nothing Then familien(i).hztdaten.locnr = Zahl(s)

            s = familien(i).divdaten.loc
            t = OrtBereitst(s, locaten)
            If t <> Nothing Then familien(i).divdaten.loc = t
            If t <> Nothing Then familien(i).divdaten.locnr = Zahl(s)

        Next

    End Sub

    ' Orte bereitstellen mit Plausib und Rückgabe in Internform
    ' ============================================================================================
    Public Function OrtBereitst( _
        ByVal code As String, ByVal locaten() As locat) As String

        ' locaten() muss eingehen
        ' code in Locakennung wandeln -> Locanummer
        '   raussuchen von Locadaten mit Nummer -> Ortsname
        '   falls gefunden, Inhalt bereitstellen
        ' sonst Nothing

        Dim i As Integer
        ' Expects a code made of "@L", the place number and a closing "@". Example: "@L12@" has
        ' length 5, Substring(2, 2) gives "12", and Nummer of that is compared with the loci
        ' values.
        Dim s As String
        Dim loc As locat

        ' In Visual Basic this test is also true for an empty string, so empty codes return
        ' Nothing without being recorded as missing.
        If code = Nothing Then Return Nothing

        ' Nummer bilden aus Loca-Kennung
        i = 0
        If code.StartsWith("@L") And code.EndsWith("@") Then
            i = code.Length
            i = Nummer(code.Substring(2, i - 3))
        End If
        ' A wrong prefix or suffix leaves i at 0, as does a Nummer result of 0; both are recorded
        ' and count as unresolved.
        If i = 0 Then
            LocfehlAnfueg(code)
            Return Nothing
        End If


        s = Nothing
        ' The loop has no exit, so if several places share a number the last one wins.
        For Each loc In locaten
            If loc.loci = i Then
                s = loc.name
            End If
        Next

        ' A place that is found but has an empty or missing name is treated the same as no place
        ' found.
        If s = Nothing Then
            LocfehlAnfueg(code)
            Return Nothing
        End If

        Return s

    End Function

    ' Notizen bereitstellen mit Plausib und Rückgabe in Internform
    ' ============================================================================================
    Public Function NotizBereitst( _
        ByVal code As String, ByVal notizen() As notiz) As String

        ' notizen() muss eingehen
        ' code in Notizschlüssel wandeln -> Notiznummer
        '   raussuchen von Notizdaten mit Nummer -> Notiz(en)inhalt
        '   falls gefunden, Inhalt bereitstellen
        ' sonst Nothing

        Dim i As Integer
        ' Works like OrtBereitst with the prefix "@N": "@N7@" gives Substring(2, 1) = "7", and the
        ' text of the note whose noti equals that number is returned, or Nothing after recording
        ' the code with NotfehlAnfueg.
        Dim s As String

        Dim noti As notiz

        If code = Nothing Then Return Nothing

        ' Nummer bilden aus Notiz-Kennung
        i = 0
        If code.StartsWith("@N") And code.EndsWith("@") Then
            i = code.Length
            i = Nummer(code.Substring(2, i - 3))
        End If
        If i = 0 Then
            NotfehlAnfueg(code)
            Return Nothing
        End If

        ' Notiz aufsuchen

        s = Nothing
        ' Scans every note without stopping, so the last note with a matching number wins; an
        ' empty note text counts as not found.
        For Each noti In notizen
            If noti.noti = i Then
                s = noti.inhalt
            End If
        Next

        If s = Nothing Then
            NotfehlAnfueg(code)
            Return Nothing
        End If

        Return s
    End Function

    ' Personen und Zuordnungen anzeigen
    ' ============================================================================================
    Public Sub Anzeigen()

        ' Abzugleichende Personen und Familien mit fortlaufendem
        ' Index muessen eingehen

        Dim i, j, k As Integer
        ' Rebuilds the display from personen1, personen2, familien1, familien2, zuordP and the
        ' counters; it changes no person or family data, so it can be called after any assignment
        ' step.
        Dim s As String
        Dim item As ListViewItem
        Dim p1, p2 As person
        Dim f1, f2 As familie

        ' ------ Anzeigen einfacher Personen und Familien
        liste1.Items.Clear()
        liste2.Items.Clear()
        listeZus.Items.Clear()

        ' Schleife über Liste 1
        k = -1
        ' PersonInListe only lists unassigned persons with a surname. The counter starts at -1 so
        ' that slot 0, which the assignment routines here never mark, is left out of the count of
        ' unassigned persons.
        For Each p1 In personen1
            PersonInListe(p1, liste1)
            If p1.zugeord = False Then
                k = k + 1
            End If
        Next
        tbAnzP1.Text = k

        ' Schleife über Liste 2
        k = -1
        For Each p2 In personen2
            PersonInListe(p2, liste2)
            If p2.zugeord = False Then
                k = k + 1
            End If
        Next
        tbAnzP2.Text = k

        ' ------ Anzeigen bestehender Zuordnungen
        For i = 0 To anzZuordP - 1
            ' Personen
            j = zuordP(i, 0)
            ' Column 0 of zuordP holds the index into personen1 and column 1 the index into
            ' personen2, for rows 0 to anzZuordP - 1.
            s = personen1(j).persname.Trim & ", "
            s = s & personen1(j).vorname.Trim
            s = s & " / " & personen1(j).gebdaten.datum
            ' Item just added
            item = listeZus.Items.Add(s)
            j = zuordP(i, 1)
            s = personen2(j).persname.Trim & ", "
            s = s & personen2(j).vorname.Trim
            s = s & " / " & personen2(j).gebdaten.datum
            ' Sub-Item added to the item
            item.SubItems.Add(s)
        Next
        tbAnzZP.Text = anzZuordP

        ' Schleife über Liste 1
        k = -1
        ' Families are only counted, not listed; the same start at -1 leaves slot 0 out.
        For Each f1 In familien1
            If f1.zugeord = False Then
                k = k + 1
            End If
        Next
        tbAnzF1.Text = k

        ' Schleife über Liste 2
        k = -1
        For Each f2 In familien2
            If f2.zugeord = False Then
                k = k + 1
            End If
        Next
        tbAnzF2.Text = k

        ' Anzahl der Zuordnungen
        tbAnzZF.Text = anzZuordF

    End Sub

    ' Datei für manuell gesteuerte Zuordnung erzeugen
    ' ============================================================================================
    Public Sub Zuord_DateiErzeugen(ByVal dateiname As String)

        ' Vorhandeneinsein der Datei vorher durch aufrufenden Platz prüfen

        Dim dlgResult As DialogResult
        ' Writes a template for the assignment file after the user confirms; the caller must check
        ' beforehand that the file does not exist, because output mode overwrites an existing
        ' file.
        Dim s As String
        Dim t As String


        s = "Die Datei für Zuordnungen existiert noch nicht. Soll eine "
        s = s & "neue, leere Zuordnungsdatei als Muster erstellt werden? "
        s = s & "Sie können die Datei dann anhand der enthaltenen "
        s = s & "Kommentare / Beispieldaten mit einem Editor anpassen."

        dlgResult = MsgBox( _
            s, _
            MsgBoxStyle.YesNo _
            )

        ' Any answer but Yes leaves without creating a file.
        If dlgResult <> MsgBoxResult.Yes Then Exit Sub

        ' -------------- Datei erzeugen und beschreiben
        ' --- öffnen
        Try
            ' File number 2 is fixed, so it must not already be open elsewhere when this runs; the
            ' file is locked for other readers and writers while it is written.
            FileOpen(2, dateiname, _
                OpenMode.Output, _
                OpenAccess.Write, OpenShare.LockReadWrite)
            ' --- Muster schreiben
            s = rm.GetString("fixe Zuordnungen")
            ' The date placeholder is replaced before splitting, so its own dollar signs do not
            ' break lines; every remaining "$" in the resource text becomes a line break in the
            ' written file.
            s = s.Replace("$Today$", Today)

            For Each t In s.Split("$")
                PrintLine(2, t)
            Next
            ' --- schließen
            FileClose(2)
        Catch ex As Exception
            ' The file is closed in the error path too, so that number 2 is free again; the
            ' message gives no detail about the cause.
            FileClose(2)
            MsgBox("Fehler beim Erzeugen der Datei")
        End Try


    End Sub

    ' manuell gesteuerte Zuordnungen in Datei vornehmen
    ' ============================================================================================
    Public Function ZuordDateiVornehmen( _
        ByVal dateiname As String) As Boolean

        ' Reads the assignment file line by line and pairs the persons named in it. A definition
        ' line starts with "*" and holds six fields between seven asterisks: surname, forename and
        ' birth date in list 1, then the same for list 2. Example:
        ' "*Maier*Hans*1850*Meier*Johann*1850*" pairs Maier, Hans, 1850 in personen1 with Meier,
        ' Johann, 1850 in personen2. Text after the seventh asterisk is ignored.
        Dim reader As StreamReader
        Dim z, spI, spP As Integer
        Dim zeile As String
        Dim persI As String
        Dim pers As String
        Dim gebI As String
        Dim geb As String
        Dim gleich As Boolean
        Dim i, j, k As Integer
        Dim voI As String
        Dim vo As String

        ' das Programm sucht in der Datei nach Zuordnungen
        ' --- Pile von Zuordnungen definiert in Datei
        ' das Programm sucht nach passenden Daten in den zwei Listen
        ' --- Pile von zuordenbaren Personen in den beiden Listen
        ' das Programm tätigt die Zuordnung
        ' --- Zuordnungspile und Listen wachsen an

        ' ------------------------------------ Datei durchlesen in Form von streams

        reader = New StreamReader(dateiname, Encoding.Default)
        ' z counts complete definition lines and k the definitions that led to a new pair.
        z = 0
        k = 0

        Do
            zeile = reader.ReadLine
            If zeile Is Nothing Then
                Exit Do
            End If

            ' Lines not starting with an asterisk, such as comment lines, are skipped.
            If Not zeile.StartsWith("*") Then
                Continue Do
            End If

            i = 0
            j = zeile.IndexOf("*", i + 1)
            ' A line with fewer than seven asterisks is dropped at the first missing one and not
            ' counted in z.
            If j < 0 Then
                Continue Do
            End If
            pers = zeile.Substring(i + 1, j - i - 1)

            i = j
            j = zeile.IndexOf("*", i + 1)
            If j < 0 Then
                Continue Do
            End If
            vo = zeile.Substring(i + 1, j - i - 1)

            i = j
            j = zeile.IndexOf("*", i + 1)
            If j < 0 Then
                Continue Do
            End If
            geb = zeile.Substring(i + 1, j - i - 1)

            i = j
            j = zeile.IndexOf("*", i + 1)
            If j < 0 Then
                Continue Do
            End If
            persI = zeile.Substring(i + 1, j - i - 1)

            i = j
            j = zeile.IndexOf("*", i + 1)
            If j < 0 Then
                Continue Do
            End If
            voI = zeile.Substring(i + 1, j - i - 1)

            i = j
            j = zeile.IndexOf("*", i + 1)
            If j < 0 Then
                Continue Do
            End If
            gebI = zeile.Substring(i + 1, j - i - 1)

            z = z + 1

            ' ------- lesen
            pers = pers.Trim
            vo = vo.Trim
            geb = geb.Trim
            persI = persI.Trim
            voI = voI.Trim
            gebI = gebI.Trim

            ' ------- finden in Listen

            ' in Liste 1 suchen
            spP = 0
            ' Only persons not yet assigned are candidates. The surname and birth date must match
            ' exactly and the forename after Trim; a forename tagged by EindeutigMachen, such as
            ' "Hans (a)", must be written with its tag. The loop does not stop, so with several
            ' matches the last one is used.
            For i = 1 To personen1.Length - 1
                If personen1(i).zugeord Then Continue For
                If personen1(i).persname <> pers Then Continue For
                If personen1(i).vorname.Trim <> vo Then Continue For
                If personen1(i).gebdaten.datum <> geb Then Continue For

                spP = i

            Next

            ' in Liste 2 suchen
            spI = 0
            For i = 1 To personen2.Length - 1
                If personen2(i).zugeord Then Continue For
                If personen2(i).persname <> persI Then Continue For
                If personen2(i).vorname.Trim <> voI Then Continue For
                If personen2(i).gebdaten.datum <> gebI Then Continue For

                spI = i

            Next

            ' ------- kombinieren
            If spP > 0 And spI > 0 Then

                ' -------------------------------------------- Person
                ' Zugeordnet-Flag setzen
                ' ------------------------------------------------------------------
                personen1(spP).zugeord = True
                ' zugeord is set on both persons before SindGleichP is called, and both then
                ' receive its result in identisch.
                personen2(spI).zugeord = True
                ' Identisch-Flag setzen
                ' ------------------------------------------------------------------
                gleich = SindGleichP(personen1(spP), personen2(spI))
                personen1(spP).identisch = gleich
                personen2(spI).identisch = gleich

                ' The pair is appended at row anzZuordP of zuordP, which must have a free row
                ' there; because both persons are now marked, a later line naming the same persons
                ' finds no candidate.
                zuordP(anzZuordP, 0) = spP
                zuordP(anzZuordP, 1) = spI
                anzZuordP = anzZuordP + 1

                ' -------------------------------------------- Zähler angewendeter Zuordnungen
                k = k + 1

            End If
        Loop

        reader.Close()

        zeile = "Anzahl enthaltener Zuordnungsdefinitionen " & z & vbLf
        zeile = zeile & "Anzahl angewendeter Zuordnungen " & k
        MsgBox(zeile)

        ' True only when at least one pair was added.
        If k > 0 Then Return True
        Return False

    End Function

    ' Person in Liste einstellen
    ' ============================================================================================
    Public Sub PersonInListe(ByVal pers As person, ByVal liste As ListBox)

        ' Person und Liste müssen eingehen
        ' Prüfen auf Kennzeichnung und ggf. Name, Vorname, GebDatum
        ' einstellen in Liste, auf Index referenzieren (implizit durch Reihenf.)

        Dim s As String

        ' A Nothing or empty surname skips the person entirely; otherwise the row text has the
        ' form "Maier, Hans / 1850".
        If pers.persname = Nothing Then Exit Sub

        s = pers.persname.Trim & ", "
        s = s & pers.vorname.Trim
        s = s & " / " & pers.gebdaten.datum

        ' Assigned persons are left out, so a row number in the list equals the array index only
        ' while no earlier person was skipped.
        If Not pers.zugeord Then
            liste.Items.Add(s)
        End If

    End Sub

    ' zuordnen identische Personen
    ' ============================================================================================
    Public Sub ZuordnenIdent()

        ' Abzugleichende Personen mit fortlaufendem
        ' Index muessen eingehen
        ' gefundene Zuordnungen werden eingetragen und Zuordn.flags gesetzt

        Dim i, j, k As Integer
        ' Pairs each unassigned person of personen1 with the first unassigned person of personen2
        ' that has exactly the same surname, forename and birth date, appending the pairs after
        ' the existing rows of zuordP.
        Dim v As Integer
        Dim gleich As Boolean

        Me.Cursor = Cursors.WaitCursor
        ' DoEvents lets the wait cursor appear before the long loop; the later DoEvents call
        ' repaints the list selection each round.
        Application.DoEvents()

        ' bisherige Anzahl Zuordnungen
        k = anzZuordP

        ' Zähler für Liste 1 zurücksetzen
        v = 0

        ' Schleife über Liste 1
        For i = 1 To personen1.Length - 1
            ' Scrollen von Liste1
            If v < liste1.Items.Count Then
                ' v counts the unassigned persons of list 1 already passed and serves as the row
                ' to select, so liste1 scrolls along while the loop runs.
                liste1.SelectedIndex = v
            End If
            Application.DoEvents()

            ' Zähler nicht zugeordneter Personen
            If Not personen1(i).zugeord Then
                v = v + 1
            End If

            For j = 1 To personen2.Length - 1
                ' auf identische Person in Liste 2 sehen
                ' resp. falls bereits zugeordnet nichts tun
                ' -----------------

                If personen1(i).zugeord Then Exit For

                ' Namen, Vornamen & Co vergleichen
                ' -----------------
                gleich = True
                ' gleich starts True and any differing field clears it, and an already assigned
                ' person in list 2 is excluded too. Forenames are compared untrimmed, including
                ' any (a), (b) tags, so duplicates tagged in both lists pair letter by letter.
                If personen1(i).persname <> personen2(j).persname Then gleich = False
                If personen1(i).vorname <> personen2(j).vorname Then gleich = False
                If personen1(i).gebdaten.datum <> personen2(j).gebdaten.datum Then gleich = False
                If personen2(j).zugeord And gleich Then gleich = False

                ' Zuordnung vornehmen
                ' -----------------
                If gleich Then
                    ' Flags Zuordnung und Identisch
                    ' ------------------------------------
                    personen1(i).zugeord = True
                    ' Once personen1(i) is marked, the Exit For at the top of the next round ends
                    ' the search, so each person of list 1 receives at most one partner.
                    personen2(j).zugeord = True

                    ' Identisch
                    gleich = SindGleichP(personen1(i), personen2(j))
                    personen1(i).identisch = gleich
                    personen2(j).identisch = gleich

                    ' Zuordnungsliste
                    ' ------------------------------------
                    zuordP(k, 0) = i
                    ' k starts at anzZuordP, so new pairs follow the existing ones; anzZuordP
                    ' itself is only updated after the loop.
                    zuordP(k, 1) = j
                    k = k + 1
                End If
            Next
        Next

        Me.Cursor = Cursors.Default

        ' The button caption changes once this step has run.
        Me.btnPersZuord.Text = "Pers. erweitert zuordn."
        anzZuordP = k

    End Sub

End Class
