' Lays families out on a three-dimensional grid, verwSchaft, indexed by generation row, column and
' clan layer, and records couples in partSchaft. FamilieBearbeiten handles at most one family per
' call. Each person placed goes into the 0-terminated work list bearbPers, and koord holds that
' person's current position. doppPers holds any further position of a person placed twice. A
' partner kept only in partSchaft has layer -1 in koord, and its column entry is then the
' partSchaft row index. Each inserted row, column or layer must also shift the matching koord and
' doppPers entries; kontrollPruef reports by message box where these structures disagree.
Imports System.Math
Partial Public Class StammbAusg
    Inherits System.Windows.Forms.Form

#Region "überarbeiten"
    ''' <summary>
    ''' Picks the first unfinished person in bearbPers (the list ends at its first 0) that belongs
    ''' to a family not yet in bearbFamilien, and lays out that family around this person. Persons
    ''' found in no open family are marked finished along the way. Returns False when no such person
    ''' is left, so a caller can repeat it until False. Whether the start person and each member are
    ''' parents (familien columns 0 and 1) or children (column 2 on) selects one of four placement
    ''' cases below.
    ''' </summary>
    Public Function FamilieBearbeiten() As Boolean
        Dim gefunden, schonBearb As Boolean
        gefunden = False
        Dim a, j, l, f, persOben, gef1, mitglied, e, b, tauschPers, m, g, h, passPers, i, k As Integer
        Dim geschwEnde, geschwFrei As Boolean
        For j = 0 To bearbPers.Length - 1
            If bearbPersErled(j) = False Then
                e = bearbPers(j)
                If e = 0 Then Exit For

                For f = 0 To familien.GetLength(0) - 1
                    If bearbFamilien(f) = False Then
                        For g = 0 To familien.GetLength(1) - 1
                            ' Any column counts, so the start person can be a parent or a child of
                            ' the family found.
                            If familien(f, g) = e Then gefunden = True
                        Next
                    End If
                    If gefunden = True Then Exit For
                Next

                If gefunden = True Then Exit For
                ' Reached only when no open family contains e, so this person is never looked at
                ' again.
                bearbPersErled(j) = True
            End If
            If gefunden = True Then Exit For
        Next
        ' f still holds the matching family, because both loops were left by Exit For.
        l = f
        If gefunden = False Then
            FamilieBearbeiten = False    'kontr'
            Exit Function
        End If

        ' a, b and m are e's row, column and layer. A negative layer marks a partner held only in
        ' partSchaft, whose row is that of the person it was paired with.
        a = koord(e, 0)     'Person wird umgesetzt
        b = koord(e, 1)
        m = koord(e, 2)

        'ist Person noch unbearbeitet?
        If m < 0 And familien(l, 2) = 0 Then
            'Person kommt als unbearb. in neue Fam.
            If familien(l, 0) = e Then mitglied = familien(l, 1)
            If familien(l, 1) = e Then mitglied = familien(l, 0)
            ' A childless family of a partner-only person adds nothing to the grid: the other
            ' parent is only recorded as a partner with layer -1.
            bearbFamilien(l) = True

            If mitglied > 0 Then
                PartnerAufnehmen(e, mitglied, -1, False)
            End If
            FamilieBearbeiten = True        'kontr'
            Exit Function       'oberes Objekt beendet
        End If

        'Person ist schon in SippBaum => tauschbar ?
        If m < 0 And familien(l, 2) > 0 Then
            'ja
            tauschPers = IstTauschbar(e, l)
            ' IstTauschbar yields a partner of e that sits in the grid with nothing above it; 0
            ' means there is no such partner, or e is itself a parent of family l.
            If tauschPers = 0 Then
                'nein
                b = a
                ' Without a swap, e opens a new layer h at its own row, column 0. The family is
                ' not marked done here, so a later call finds e again, now with layer h, and lays
                ' the family out from there.
                h = verwSchaft.GetLength(2)
                verwSchaftErweit(ErweitMod.hinten, 0, 0)
                verwSchaft(b, 0, h) = e
                koord(e, 0) = b
                koord(e, 1) = 0
                koord(e, 2) = h

                If familien(l, 0) = e Then mitglied = familien(l, 1)
                If familien(l, 1) = e Then mitglied = familien(l, 0)

                partSchaftSippeZu(e, mitglied, h)
                FamilieBearbeiten = True        'kontr'
                Exit Function       'oberes Objekt beendet
            End If

            'Person ist im SippBaum erhalten
            i = koord(tauschPers, 0)
            ' Swap: tauschPers takes over e's partner-only position (row, partSchaft row, layer
            ' -1), and e takes tauschPers's grid cell, so the family is laid out from a person
            ' already in the tree.
            k = koord(tauschPers, 1)
            h = koord(tauschPers, 2)
            koord(tauschPers, 0) = a
            koord(tauschPers, 1) = b
            koord(tauschPers, 2) = m

            'doppPers anpassen
            For j = 0 To doppPers.GetLength(0) - 1
                ' doppPers rows holding either person's old position are exchanged the same way.
                ' They must match on all three coordinates, so other appearances of the same
                ' person stay untouched.
                If doppPers(j, 0) = tauschPers Then
                    If doppPers(j, 1) = i Then
                        If doppPers(j, 2) = k Then
                            If doppPers(j, 3) = h Then
                                doppPers(j, 1) = a
                                doppPers(j, 2) = b
                                doppPers(j, 3) = m
                            End If
                        End If
                    End If
                End If
                If doppPers(j, 0) = e Then
                    If doppPers(j, 1) = a Then
                        If doppPers(j, 2) = b Then
                            If doppPers(j, 3) = m Then
                                doppPers(j, 1) = i
                                doppPers(j, 2) = k
                                doppPers(j, 3) = h
                            End If
                        End If
                    End If
                End If
            Next

            a = i
            b = k
            m = h
            koord(e, 0) = a
            koord(e, 1) = b
            koord(e, 2) = m
            ' The grid cell that held tauschPers now names e; from here on a, b and m are e's grid
            ' coordinates.
            verwSchaft(a, b, m) = e
        End If

        ' pruefMehrfVorh returns the other parent when e is a parent in a family with children and
        ' the cell under e is already taken. In that case the children are hung under that partner
        ' instead.
        gef1 = pruefMehrfVorh(l, e)
        If gef1 > 0 Then
            ' pruefPassSippe accepts the partner's own position if the cell under it is free or it
            ' is in the bottom row. Otherwise the partner is put into a new layer at e's row,
            ' column 0, and the layout continues in that layer.
            passPers = pruefPassSippe(gef1)

            If passPers > 0 Then
                a = koord(passPers, 0)
                b = koord(passPers, 1)
                m = koord(passPers, 2)
            Else
                h = verwSchaft.GetLength(2)
                verwSchaftErweit(ErweitMod.hinten, 0, 0)
                m = h
                b = 0
                verwSchaft(a, b, m) = gef1
            End If
        End If

        ' From here the family counts as done, so no later call picks it again.
        bearbFamilien(l) = True
        famFortschr += 1

        'Pos der Grundperson finden
        For j = 0 To familien.GetLength(1) - 1
            ' j ends as e's column in familien: 0 or 1 for a parent, 2 or more for a child.
            If familien(l, j) = e Then Exit For
        Next

        For f = 0 To familien.GetLength(1) - 1
            mitglied = familien(l, f)
            ' Columns 0 and 1 are visited even when a parent is 0; children stop at the first
            ' empty column.
            If f >= 2 And mitglied = 0 Then Exit For
            ' e itself is skipped by treating it as an empty entry.
            If f = j Then mitglied = 0
            schonBearb = False
            ' schonBearb tells whether the member is already in bearbPers. Such a member is later
            ' recorded in doppPers instead of being queued a second time.
            For g = 0 To bearbPers.Length - 1
                If mitglied = 0 Then Exit For
                If bearbPers(g) = 0 Then Exit For
                If bearbPers(g) = mitglied Then schonBearb = True
            Next

            ' An already queued partner keeps its koord, so the reset at the end of the method is
            ' skipped for it.
            If schonBearb = True And mitglied = gef1 Then gef1 = 0

            '----------
            If j >= 2 And f < 2 And mitglied > 0 Then
                ' e is a child and the member a parent. If the cell above e is taken, the member
                ' becomes that person's partner and gets no grid cell (h = -1); otherwise it goes
                ' into the cell above e. Example: e at row 0, column 3. The first parent finds no
                ' row above, so a row is added on top, e moves to row 1, and the parent takes row
                ' 0, column 3. The second parent then finds the first one above e and is paired
                ' with it.
                gefunden = False
                If a > 0 Then
                    persOben = verwSchaft(a - 1, b, m)
                    If persOben > 0 Then gefunden = True
                End If
                If gefunden = True Then
                    PartnerAufnehmen(persOben, mitglied, m, schonBearb)
                    h = -1
                End If
                If gefunden = False Then
                    i = a - 1
                    k = b
                    h = m
                    'Strukturmodifizieren
                    If a = 0 Then
                        ' Adding a row on top shifts every grid row, and every koord and doppPers
                        ' row, down by one. So a is raised here to follow e, and i becomes 0.
                        verwSchaftErweit(ErweitMod.oben, 0, 0)
                        a = 1
                        i = i + 1
                    End If
                    verwSchaft(i, k, h) = mitglied
                End If
            End If

            '----------
            If j < 2 And f >= 2 And mitglied > 0 Then
                ' e is a parent and the member a child. The child goes one row lower: straight
                ' under e if that cell is free, otherwise into the first column right of b whose
                ' rows from a + 1 down are empty. The search stops early at a column that has
                ' someone in rows 0 to a, which belongs to another branch.
                If a = verwSchaft.GetLength(0) - 1 Then
                    'Strukturmodifizieren
                    verwSchaftErweit(ErweitMod.unten, 0, 0)
                End If
                If verwSchaft(a + 1, b, m) = 0 Then
                    g = b
                Else
                    geschwFrei = False
                    For g = b + 1 To verwSchaft.GetLength(1) - 1
                        geschwEnde = SuchObGeschwEnde(a, g, m)
                        If geschwEnde = True Then Exit For

                        geschwFrei = SuchObGeschwFrei(a + 1, g, m)
                        If geschwFrei = True Then Exit For
                    Next
                    ' With no free column, rechts at g - 1 empties column g of layer m and pushes
                    ' everything from g on one column right.
                    If geschwFrei = False Then
                        'Strukturmodifizieren
                        verwSchaftErweit(ErweitMod.rechts, g - 1, m)
                    End If
                End If
                i = a + 1
                k = g
                h = m
                verwSchaft(i, k, h) = mitglied
            End If

            '--------------------------
            If j < 2 And f < 2 And mitglied > 0 Then
                ' e and the member are the two parents. The pair goes to partSchaft, with layer m
                ' only when the family has children, and the partner gets no grid cell.
                If familien(l, 2) > 0 Then
                    'SippBaum erhalten
                    PartnerAufnehmen(e, mitglied, m, schonBearb)
                Else
                    PartnerAufnehmen(e, mitglied, -1, schonBearb)
                End If
                ' For a family listed in ausschluesse the partner is marked finished, so it is not
                ' used as a start person afterwards.
                For g = 0 To ausschluesse.Length - 1
                    If l = ausschluesse(g) Then
                        PersonErledigt(mitglied)
                        Exit For
                    End If
                Next
                h = -1
            End If

            '-----------------------------------
            If j >= 2 And f >= 2 And mitglied > 0 Then
                ' e and the member are siblings. A free column right of e is found or inserted in
                ' e's row, as in the child case, with the branch test one row higher.
                geschwFrei = False
                geschwEnde = False
                For g = b + 1 To verwSchaft.GetLength(1) - 1
                    geschwEnde = SuchObGeschwEnde(a - 1, g, m)
                    If geschwEnde = True Then Exit For
                    geschwFrei = SuchObGeschwFrei(a, g, m)
                    If geschwFrei = True Then Exit For
                Next
                If geschwFrei = False Then
                    'Strukturmodifizieren
                    verwSchaftErweit(ErweitMod.rechts, g - 1, m)
                End If

                ' A sibling listed before e in familien goes left of e instead. verwSchaftSchieb
                ' opens column b + f - 2 by moving e's row and the rows below one step right, up
                ' to g. Example: e at column 5 with j = 4. Sibling f = 2 takes column 5 and e
                ' moves to 6; sibling f = 3 takes column 6 and e moves to 7, which keeps family
                ' order.
                If f < j Then
                    g = verwSchaftSchieb(a, b, m, f, g)
                End If

                'rechten Nachbarn einfügen
                i = a
                k = g
                h = m
                verwSchaft(i, k, h) = mitglied
            End If
            '-----------

            If mitglied > 0 And h >= 0 Then
                If schonBearb = False Then
                    BearbPersonAufnehmen(mitglied, i, k, h)
                Else
                    doppPersAufnehmen(mitglied, i, k, h)
                End If
            End If
        Next

        ' In the new-layer case, PartnerAufnehmen gave the partner a partSchaft row index and
        ' layer -1 in koord. These are overwritten with column 0 and layer m, which is its grid
        ' cell, because its row is already e's row.
        If gef1 > 0 Then
            koord(gef1, 1) = 0 'von verwSchaftBearbeiten zugew. Koordinaten weglöschen
            koord(gef1, 2) = m
        End If
        FamilieBearbeiten = True    'kontr'
    End Function
    ''' <summary>
    ''' Appends a partSchaft row holding the two persons in ascending order and the layer sippe (-1
    ''' for none). The partner is then queued, or recorded in doppPers when doppelt is set, with
    ''' bezug's row, the new partSchaft row index as column, and layer -1.
    ''' </summary>
    Public Sub PartnerAufnehmen(ByVal bezug As Integer, ByVal partner As Integer, ByVal sippe As Integer, ByVal doppelt As Boolean)

        Dim ind1 As Integer
        ind1 = partSchaft.GetLength(0)

        partSchaftErweitern()
        ' Keeping the smaller number in column 0 gives the pair order that PartSchaftSortieren
        ' sorts and searches by.
        partSchaft(ind1, 0) = Min(bezug, partner)
        partSchaft(ind1, 1) = Max(bezug, partner)
        partSchaft(ind1, 2) = sippe

        Dim a As Integer
        a = koord(bezug, 0)
        If doppelt = False Then
            BearbPersonAufnehmen(partner, a, ind1, -1)
        Else
            doppPersAufnehmen(partner, a, ind1, -1)
        End If
    End Sub
    ''' <summary>
    ''' Every slot holding the person is marked, so repeated entries in bearbPers are covered too.
    ''' </summary>
    Public Sub PersonErledigt(ByVal person As Integer)
        Dim a As Integer
        For a = 0 To bearbPers.Length - 1
            If bearbPers(a) = person Then bearbPersErled(a) = True
        Next
    End Sub
    ''' <summary>
    ''' Enlarges verwSchaft by one row on top (oben), one row at the bottom (unten) or one layer at
    ''' the back (hinten), or opens an empty column after column dim2 in layer dim3 (rechts). dim2
    ''' and dim3 are meant only for rechts; otherwise a warning box appears, but the call goes on.
    ''' </summary>
    Public Sub verwSchaftErweit(ByVal status As ErweitMod, ByVal dim2 As Integer, ByVal dim3 As Integer)
        Dim ind0, ind1, ind2 As Integer

        If status <> ErweitMod.rechts And (dim2 <> 0 Or dim3 <> 0) Then
            MsgBox("falscher Funktionsaufruf")
        End If

        Dim dim1Alt, dim2Alt, dim3Alt As Integer
        dim1Alt = verwSchaft.GetLength(0) - 1
        dim2Alt = verwSchaft.GetLength(1) - 1
        dim3Alt = verwSchaft.GetLength(2) - 1

        ' verwHan keeps the old contents while verwSchaft is redimensioned.
        Dim verwHan(dim1Alt, dim2Alt, dim3Alt) As Integer
        ArrayKopieren(verwSchaft, verwHan)
        If status = ErweitMod.oben Then dim1Alt = dim1Alt + 1
        If status = ErweitMod.unten Then dim1Alt = dim1Alt + 1
        If status = ErweitMod.hinten Then dim3Alt = dim3Alt + 1

        If status = ErweitMod.unten Then
            ReDim verwSchaft(dim1Alt, dim2Alt, dim3Alt)
            ArrayKopieren(verwHan, verwSchaft)
        End If
        If status = ErweitMod.hinten Then
            ReDim verwSchaft(dim1Alt, dim2Alt, dim3Alt)
            ArrayKopieren(verwHan, verwSchaft)
        End If

        ' A row on top moves every old row one down. So each queued person's koord row and each
        ' doppPers row rise by one, including partner-only persons, whose row follows their
        ' partner's.
        If status = ErweitMod.oben Then
            ReDim verwSchaft(dim1Alt, dim2Alt, dim3Alt)
            For ind0 = 0 To dim1Alt - 1
                For ind1 = 0 To dim2Alt
                    For ind2 = 0 To dim3Alt
                        verwSchaft(ind0 + 1, ind1, ind2) = verwHan(ind0, ind1, ind2)
                    Next
                Next
            Next

            For ind0 = 0 To bearbPers.Length - 1
                ind1 = bearbPers(ind0)
                If ind1 = 0 Then Exit For
                koord(ind1, 0) = koord(ind1, 0) + 1
            Next

            For ind0 = 0 To doppPers.GetLength(0) - 1
                doppPers(ind0, 1) = doppPers(ind0, 1) + 1
            Next
        End If

        ' The column count only grows if the last column of layer dim3 holds someone; otherwise
        ' that empty last column is used up by the shift. A new column is added to all layers, but
        ' only layer dim3 is shifted.
        If status = ErweitMod.rechts Then

            Dim nochFrei As Boolean
            nochFrei = True
            For ind0 = 0 To dim1Alt
                If verwSchaft(ind0, dim2Alt, dim3) > 0 Then nochFrei = False
            Next

            If nochFrei = False Then
                dim2Alt = dim2Alt + 1
                ReDim verwSchaft(dim1Alt, dim2Alt, dim3Alt)
                ArrayKopieren(verwHan, verwSchaft)
            End If

            ' Example with columns 0 to 3, dim2 = 1 and column 3 empty: column 2 moves to 3,
            ' column 2 is cleared, and every koord or doppPers column above 1 in that layer rises
            ' by one.
            For ind1 = dim2Alt To dim2 + 2 Step -1
                For ind0 = 0 To dim1Alt
                    verwSchaft(ind0, ind1, dim3) = verwSchaft(ind0, ind1 - 1, dim3)
                Next
            Next

            For ind0 = 0 To dim1Alt
                verwSchaft(ind0, dim2 + 1, dim3) = 0
            Next

            For ind1 = 0 To bearbPers.Length - 1
                ind2 = bearbPers(ind1)
                If ind2 = 0 Then Exit For
                If koord(ind2, 1) > dim2 And koord(ind2, 2) = dim3 Then koord(ind2, 1) = koord(ind2, 1) + 1    'kontr.
            Next

            For ind1 = 0 To doppPers.GetLength(0) - 1
                If doppPers(ind1, 2) > dim2 And doppPers(ind1, 3) = dim3 Then doppPers(ind1, 2) = doppPers(ind1, 2) + 1   'kontr.
            Next
        End If
    End Sub
    ''' <summary>
    ''' Adds one empty row at the end; PartnerAufnehmen reads the old length beforehand to get that
    ''' row's index.
    ''' </summary>
    Public Sub partSchaftErweitern()
        Dim dim1Alt As Integer = partSchaft.GetLength(0) - 1
        Dim hanArr(dim1Alt, 2) As Integer
        ArrayKopieren(partSchaft, hanArr)
        ReDim partSchaft(dim1Alt + 1, 2)
        ArrayKopieren(hanArr, partSchaft)
    End Sub
    ''' <summary>
    ''' Opens column dim2 + famPos - 2 in layer dim3. The cells from there up to endPos - 1 move one
    ''' column right, in row dim1 and every row below it. Rows above stay, so the persons above keep
    ''' their columns. endPos is overwritten, so the caller passes a column that is free from row
    ''' dim1 down. Returns the opened column.
    ''' </summary>
    Public Function verwSchaftSchieb(ByVal dim1 As Integer, ByVal dim2 As Integer, ByVal dim3 As Integer, ByVal famPos As Integer, ByVal endPos As Integer) As Integer
        Dim dim1ind, dim2ind, pers As Integer

        For dim1ind = dim1 To verwSchaft.GetLength(0) - 1
            For dim2ind = endPos To dim2 + famPos - 1 Step -1
                verwSchaft(dim1ind, dim2ind, dim3) = verwSchaft(dim1ind, dim2ind - 1, dim3)
            Next
            verwSchaft(dim1ind, dim2 + famPos - 2, dim3) = 0
        Next

        For dim1ind = 0 To bearbPers.Length - 1
            pers = bearbPers(dim1ind)
            If pers = 0 Then Exit For
            ' koord and doppPers entries move only inside the shifted block, matching the range
            ' copied above.
            If koord(pers, 0) >= dim1 Then
                If koord(pers, 2) = dim3 Then
                    If koord(pers, 1) >= dim2 + famPos - 2 Then
                        If koord(pers, 1) < endPos Then                    'kontr.
                            koord(pers, 1) = koord(pers, 1) + 1
                        End If
                    End If
                End If
            End If
        Next

        For dim1ind = 0 To doppPers.GetLength(0) - 1
            If doppPers(dim1ind, 1) >= dim1 Then
                If doppPers(dim1ind, 3) = dim3 Then
                    If doppPers(dim1ind, 2) >= dim2 + famPos - 2 Then
                        If doppPers(dim1ind, 2) < endPos Then        'kontr.
                            doppPers(dim1ind, 2) = doppPers(dim1ind, 2) + 1
                        End If
                    End If
                End If
            End If
        Next

        verwSchaftSchieb = dim2 + famPos - 2
    End Function
    ''' <summary>
    ''' Returns the first partner of pers in partSchaft row order that is in the top row, or that
    ''' has a layer and an empty row above it in that layer. Returns 0 if pers is a parent of family
    ''' fam, or if no partner qualifies.
    ''' </summary>
    Public Function IstTauschbar(ByVal pers As Integer, ByVal fam As Integer) As Integer

        If familien(fam, 0) = pers Then Return 0
        If familien(fam, 1) = pers Then Return 0

        Dim ind1, dim1, dim3, ziel As Integer
        Dim ind2 As Integer
        For ind1 = 0 To partSchaft.GetLength(0) - 1
            ziel = 0
            If partSchaft(ind1, 0) = pers Then ziel = partSchaft(ind1, 1)
            If partSchaft(ind1, 1) = pers Then ziel = partSchaft(ind1, 0)

            If ziel > 0 Then
                dim1 = koord(ziel, 0)
                dim3 = koord(ziel, 2)

                If dim1 = 0 Then
                    Return ziel      'Pers. in oberster Reihe
                End If

                If dim3 >= 0 Then     'Ziel hat SippBaum
                    For ind2 = 0 To verwSchaft.GetLength(1) - 1
                        ' ind2 reaches the column count only when the whole row above the partner
                        ' is empty in its layer.
                        If verwSchaft(dim1 - 1, ind2, dim3) <> 0 Then Exit For
                    Next
                    If ind2 = verwSchaft.GetLength(1) Then Return ziel 'keine Pers oberhalb Zielpers
                End If
            End If
        Next

        Return 0
    End Function
    ''' <summary>
    ''' Returns the other parent when persNr is a parent of fam, fam has children, persNr has a
    ''' layer, and the cell directly below it is occupied. The early exits return the default 0.
    ''' </summary>
    Public Function pruefMehrfVorh(ByVal fam As Integer, ByVal persNr As Integer) As Integer
        Dim ind1, ind2, ind3 As Integer
        Dim gefunden As Integer = 0
        If familien(fam, 0) <> persNr And familien(fam, 1) <> persNr Then Exit Function
        If familien(fam, 2) = 0 Then Exit Function   'modifiziert

        ind1 = koord(persNr, 0)
        ind2 = koord(persNr, 1)
        ind3 = koord(persNr, 2)

        If ind3 >= 0 Then
            If verwSchaft.GetLength(0) > ind1 + 1 Then
                If verwSchaft(ind1 + 1, ind2, ind3) > 0 Then
                    If familien(fam, 0) = persNr Then gefunden = familien(fam, 1)
                    If familien(fam, 1) = persNr Then gefunden = familien(fam, 0)
                End If
            End If
        End If

        Return gefunden
    End Function
    ''' <summary>
    ''' Returns mehrfPP when it sits in a layer and children can be hung under it; otherwise 0.
    ''' </summary>
    Public Function pruefPassSippe(ByVal mehrfPP As Integer) As Integer
        If koord(mehrfPP, 2) < 0 Then Return 0 'Sippe nicht vorhanden

        Dim ind1, ind2, ind3 As Integer
        ind1 = koord(mehrfPP, 0)
        ind2 = koord(mehrfPP, 1)
        ind3 = koord(mehrfPP, 2)

        ' In the bottom row there is no cell below to test; the child case in FamilieBearbeiten
        ' adds a row there.
        If ind1 = verwSchaft.GetLength(0) - 1 Then Return mehrfPP

        If verwSchaft(ind1 + 1, ind2, ind3) = 0 Then
            'Grundperson unten anheften
            Return mehrfPP
        Else
            'Lage ungeeignet
            Return 0
        End If
    End Function
    ''' <summary>
    ''' True when column dim2 of layer dim3 is empty from row dim1 to the bottom. It is also True
    ''' when dim1 lies past the last row, because the loop then does not run.
    ''' </summary>
    Public Function SuchObGeschwFrei(ByVal dim1 As Integer, ByVal dim2 As Integer, ByVal dim3 As Integer) As Boolean
        Dim gefunden As Boolean
        Dim a As Integer
        Dim b As Integer = verwSchaft.GetLength(0) - 1

        gefunden = True
        For a = dim1 To b
            If verwSchaft(a, dim2, dim3) > 0 Then gefunden = False
        Next
        Return gefunden
    End Function
    ''' <summary>
    ''' True when any of rows 0 to dim1 in that column is occupied. The sibling searches treat such
    ''' a column as another branch and stop there.
    ''' </summary>
    Public Function SuchObGeschwEnde(ByVal dim1 As Integer, ByVal dim2 As Integer, ByVal dim3 As Integer) As Boolean
        Dim gefunden As Boolean = False
        Dim a As Integer
        For a = 0 To dim1
            If verwSchaft(a, dim2, dim3) > 0 Then gefunden = True
        Next
        Return gefunden
    End Function
    ''' <summary>
    ''' Writes the person into the first 0 slot of bearbPers, which keeps the 0 end marker for every
    ''' loop that stops at 0, and sets its koord. bearbPers needs a free slot for this.
    ''' </summary>
    Public Sub BearbPersonAufnehmen(ByVal person As Integer, ByVal dim1 As Integer, ByVal dim2 As Integer, ByVal dim3 As Integer)
        Dim a As Integer
        For a = 0 To bearbPers.Length - 1
            If bearbPers(a) = 0 Then Exit For
        Next
        bearbPers(a) = person
        koord(person, 0) = dim1
        koord(person, 1) = dim2
        koord(person, 2) = dim3
    End Sub
    ''' <summary>
    ''' Appends a doppPers row for a further position of the person. If koord held only a
    ''' partner-only position (layer -1) and the new position is a grid cell, the two are exchanged.
    ''' koord then points into the grid, and doppPers keeps the partner position.
    ''' </summary>
    Public Sub doppPersAufnehmen(ByVal person As Integer, ByVal dim1 As Integer, ByVal dim2 As Integer, ByVal dim3 As Integer)
        'kontr'
        Dim a As Integer = doppPers.GetLength(0) - 1
        Dim hanArr(a, 3) As Integer
        ArrayKopieren(doppPers, hanArr)
        a = a + 1
        ReDim doppPers(a, 3)
        ArrayKopieren(hanArr, doppPers)

        doppPers(a, 0) = person
        doppPers(a, 1) = dim1
        doppPers(a, 2) = dim2
        doppPers(a, 3) = dim3
        If koord(person, 2) = -1 And dim3 >= 0 Then
            doppPers(a, 1) = koord(person, 0)
            doppPers(a, 2) = koord(person, 1)
            doppPers(a, 3) = koord(person, 2)
            koord(person, 0) = dim1
            koord(person, 1) = dim2
            koord(person, 2) = dim3
        End If
    End Sub
    Public Sub PartSchaftSortieren()
        Dim a As Integer
        Dim dim1 As Integer = partSchaft.GetLength(0) - 1
        Dim han1 As Integer
        Dim han2 As Integer
        Dim han3 As Integer
        Dim ohneFamRet, mitFamRet As String
        Dim gefunden As Boolean
        Dim dim2, ind1, ind2 As Integer
        ' Exchange sort: after the inner loop for a, row a holds the smallest remaining pair,
        ' ordered by first and then second person.
        For a = 0 To dim1
            For ind2 = a + 1 To dim1
                If partSchaft(a, 0) > partSchaft(ind2, 0) Or (partSchaft(a, 0) = partSchaft(ind2, 0) And partSchaft(a, 1) > partSchaft(ind2, 1)) Then
                    han1 = partSchaft(a, 0)
                    han2 = partSchaft(a, 1)
                    han3 = partSchaft(a, 2)
                    partSchaft(a, 0) = partSchaft(ind2, 0)
                    partSchaft(a, 1) = partSchaft(ind2, 1)
                    partSchaft(a, 2) = partSchaft(ind2, 2)
                    partSchaft(ind2, 0) = han1
                    partSchaft(ind2, 1) = han2
                    partSchaft(ind2, 2) = han3
                    ' doppPers partner-only rows and the koord of partner-only persons refer to
                    ' partSchaft rows by index, so they follow every swap.
                    doppPersAnpassen(a, ind2)
                End If
            Next
        Next

        ' Each family's parents are matched as an ascending pair, the order PartnerAufnehmen
        ' stores. A missing parent of 0 gives an empty name.
        dim2 = familien.GetLength(0) - 1
        For ind1 = 0 To dim2
            han1 = Min(familien(ind1, 0), familien(ind1, 1))
            han2 = Max(familien(ind1, 0), familien(ind1, 1))
            gefunden = False
            For a = 0 To dim1
                If partSchaft(a, 0) = han1 And partSchaft(a, 1) = han2 Then
                    gefunden = True
                End If
            Next
            If gefunden = False Then
                ohneFamRet = ""
                mitFamRet = ""
                If han1 > 0 Then ohneFamRet = prs(han1).vorname & " " & prs(han1).famname
                If han2 > 0 Then mitFamRet = prs(han2).vorname & " " & prs(han2).famname
            End If
        Next
    End Sub
    ''' <summary>
    ''' Applies only to rows with a negative clan, where column 2 holds a partSchaft row index, and
    ''' likewise to the koord of persons in bearbPers with a negative clan, where column 1 holds it.
    ''' </summary>
    Public Sub doppPersAnpassen(ByVal ind1 As Integer, ByVal ind2 As Integer)
        Dim a, pers As Integer
        For a = 0 To doppPers.GetLength(0) - 1
            If doppPers(a, 3) < 0 Then
                ' ElseIf stops a value just changed from ind1 to ind2 from being changed back in
                ' the same step.
                If doppPers(a, 2) = ind1 Then
                    doppPers(a, 2) = ind2
                ElseIf doppPers(a, 2) = ind2 Then
                    doppPers(a, 2) = ind1
                End If
            End If
        Next
        For a = 0 To bearbPers.Length - 1
            pers = bearbPers(a)
            If pers = 0 Then Exit For
            If koord(pers, 2) < 0 Then
                If koord(pers, 1) = ind1 Then
                    koord(pers, 1) = ind2
                ElseIf koord(pers, 1) = ind2 Then
                    koord(pers, 1) = ind1
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Runs four consistency checks and shows a message box for each mismatch. Queued persons are
    ''' checked against the grid or partSchaft, grid cells against koord or doppPers, doppPers rows
    ''' against the grid or partSchaft, and partSchaft person numbers against the range of prs.
    ''' </summary>
    Public Sub kontrollPruef()
        'kontr
        Dim a, b, c, d, e As Integer
        Dim g As Integer
        Dim ausgabe As String
        Dim vorhanden As Boolean
        Dim h As Boolean
        Dim i As Integer
        Dim k, l, m As Integer

        'Kontrolle koord::verwSchaft
        For a = 0 To bearbPers.Length - 1
            g = bearbPers(a)
            If g = 0 Then Exit For
            b = koord(g, 0)
            d = koord(g, 1)
            e = koord(g, 2)
            If e >= 0 Then
                If verwSchaft(b, d, e) <> g Then
                    ausgabe = "Fehler: 'koord' zeigt nicht auf richtige Person in 'verwSchaft'"
                    ausgabe = ausgabe & vbNewLine & "Person: " & g & ", Koord: " & b & "," & d & "," & e
                    MsgBox(ausgabe)
                End If
            Else
                vorhanden = False
                For c = 0 To partSchaft.GetLength(0) - 1
                    If partSchaft(c, 0) = g Then vorhanden = True
                    If partSchaft(c, 1) = g Then vorhanden = True
                    If vorhanden = True Then Exit For
                Next
                If vorhanden = False Then
                    ausgabe = "Fehler: zu 'koord' ist kein 'partSchaft'-Eintrag vorhanden"
                    ausgabe = ausgabe & vbNewLine & "Person: " & g
                    MsgBox(ausgabe)
                End If
            End If
        Next

        'verwSchaft::koord
        For a = 0 To verwSchaft.GetLength(0) - 1
            For c = 0 To verwSchaft.GetLength(1) - 1
                For d = 0 To verwSchaft.GetLength(2) - 1
                    g = verwSchaft(a, c, d)
                    ' A grid value outside koord's range would break the lookups below, so the
                    ' whole check stops here.
                    If g < 0 Or g >= koord.GetLength(0) Then
                        MsgBox("Indexfehler bei KontrollPrüfung")
                        Exit Sub
                    End If
                    If g > 0 Then
                        If koord(g, 0) <> a Or koord(g, 1) <> c Or koord(g, 2) <> d Then
                            h = True
                        Else
                            h = False
                        End If

                        'doppPers?
                        If h = True Then
                            For i = 0 To doppPers.GetLength(0) - 1
                                'kontr, ob doppPers i.O.
                                If doppPers(i, 0) = g Then
                                    If doppPers(i, 1) = a Then
                                        If doppPers(i, 2) = c Then
                                            If doppPers(i, 3) = d Then
                                                h = False
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If

                        If h = True Then
                            ausgabe = "Fehler: Person in 'verwSchaft' nicht richtig in 'koord'"
                            ausgabe = ausgabe & vbNewLine & "Person: " & g & ", Koord: " & a & "," & c & "," & d
                            MsgBox(ausgabe)
                        End If

                    End If
                Next
            Next
        Next

        'doppPers::partSchaft
        For a = 0 To doppPers.GetLength(0) - 1
            k = doppPers(a, 0)
            b = doppPers(a, 1)
            c = doppPers(a, 2)
            d = doppPers(a, 3)
            ' Only grid rows can be checked against verwSchaft; partner-only rows just need the
            ' person in some partSchaft row.
            If d >= 0 Then         'beachten
                If verwSchaft(b, c, d) <> k Then
                    ausgabe = "Fehler: 'doppPers' nicht in 'verwSchaft'"
                    ausgabe = ausgabe & vbNewLine & "Person: " & k & ", Koord: " & b & "," & c & "," & d
                    MsgBox(ausgabe)
                End If
            Else
                vorhanden = False
                For e = 0 To partSchaft.GetLength(0) - 1
                    If partSchaft(e, 0) = k Then vorhanden = True
                    If partSchaft(e, 1) = k Then vorhanden = True
                    If vorhanden = True Then Exit For
                Next
                If vorhanden = False Then
                    ausgabe = "Fehler: 'doppPers' nicht in 'partSchaft' vorhanden"
                    ausgabe = ausgabe & vbNewLine & "Person: " & k
                    MsgBox(ausgabe)
                End If
            End If
        Next

        'partSchaft::prs
        For b = 0 To partSchaft.GetLength(0) - 1
            vorhanden = True
            l = partSchaft(b, 0)
            ' Person numbers must lie between 1 and prs.Length - 1.
            If l <= 0 Or l >= prs.Length Then vorhanden = False
            m = partSchaft(b, 1)
            If m <= 0 Or m >= prs.Length Then vorhanden = False
            If vorhanden = False Then
                ausgabe = "Fehler: unzulässiger Wert in 'partSchaft': "
                ausgabe = ausgabe & l & " / " & m
                MsgBox(ausgabe)
            End If
        Next
    End Sub
#End Region


End Class
