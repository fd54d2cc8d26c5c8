' Lays out each family group (sippe) from the verwSchaft grid as text-art family trees in the
' rtfVorschau rich-text box, and mirrors every printed line into the ausgZeilen, ausgUStri and
' ausgFarbe arrays. KomfortDarstellen widens the grid so partners get their own column. It then
' computes character positions from the last row upward, centring each person with children over
' them, and writes three text lines per row plus a box-drawing connector line. The centring
' helpers and verwStrErzeug read the form-level arrays erweitert, hatPartner, istPartner,
' drehPartner, PersBreit, HalbBreit, kinderAnz and posByte, which KomfortDarstellen sizes and
' fills before using them. PartnerErmitteln flags returned partnerships in dargestellt, so
' unversipptePartner, when run after the trees, lists only the pairs not yet shown. AusgabeGesamt
' then prepends usage notes, saves the RTF file and removes the notes from the preview again.
Option Explicit On 
Imports System.Text
Partial Public Class StammbAusg
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The rows used are the first run of consecutive rows holding an entry for sippe, so an empty
    ''' row ends the group and any later rows are ignored. Every layout array is rebuilt here for
    ''' this sippe.
    ''' </summary>
    Public Sub KomfortDarstellen(ByVal sippe As Integer)
        Dim abst As String
        Dim abstB As Integer
        Dim farbe As Color
        Dim mitte, zeilEnde As Integer
        Dim schriftM As Font
        Dim lin As Integer
        Dim zeilMax As Integer = verwSchaft.GetLength(0) - 1
        Dim spalt As Integer
        Dim spaltMax As Integer = verwSchaft.GetLength(1) - 1
        Dim kind, kinderS As Integer
        Dim partMax As Integer = partSchaft.GetLength(0) - 1
        Dim sonderP, posB, spaMax, eltern, spaltM, perz As Integer
        Dim punkte1, perw, abst1, zeilMin As Integer
        Dim hatP(,) As Boolean
        Dim vf(,) As Integer
        Dim mehr As Boolean
        Dim verwSp As String
        Dim ende As Boolean = False
        Dim ln1 As Integer = 0
        Dim ks, spa, spaP, spaL As String
        Dim sonder, zeile As Integer

        ' Finds zeilMin, the first row with an entry in this sippe; if no row has one, zeilMin
        ' stays 0.
        For lin = 0 To zeilMax
            For spalt = 0 To spaltMax
                If verwSchaft(lin, spalt, sippe) > 0 Then
                    zeilMin = lin
                    ende = True
                    Exit For
                End If
            Next
            If ende Then Exit For
        Next
        ' zeilEnde starts past the last row, so a group reaching the bottom of the grid keeps
        ' every row; otherwise it becomes the first empty row after zeilMin.
        zeilEnde = zeilMax + 1
        For lin = zeilMin To zeilMax
            ende = False
            For spalt = 0 To spaltMax
                If verwSchaft(lin, spalt, sippe) > 0 Then
                    ende = True
                    Exit For
                End If
            Next
            If Not ende Then
                zeilEnde = lin
                Exit For
            End If
        Next
        ' sippZeilen(sippe, 0) holds the row count; (sippe, 1) is reset here and later raised to
        ' the longest surname line.
        sippZeilen(sippe, 0) = zeilEnde - zeilMin
        sippZeilen(sippe, 1) = 0
        zeilEnde = zeilEnde - 1

        ' erweitertes Array erzeugen
        ReDim erweitert(zeilEnde - zeilMin, (spaltMax * 2) + 1)
        ReDim hatPartner(zeilEnde - zeilMin, (spaltMax * 2) + 1)
        ReDim istPartner(zeilEnde - zeilMin, (spaltMax * 2) + 1)
        ' zeile counts the columns inserted so far: source column spalt lands at spalt + zeile,
        ' and a partner takes the cell to its right. Example: A in column 0 with partner B, and C
        ' in column 1 of the same row, puts A at 0 and B at 1; mehr then makes zeile 1, so C lands
        ' at 2.
        zeile = 0
        spaMax = 0
        For spalt = 0 To spaltMax
            mehr = False
            spaltM = 0
            ' spaltM is the row index relative to zeilMin and advances for every row, empty or
            ' not.
            For lin = zeilMin To zeilEnde
                perw = verwSchaft(lin, spalt, sippe)
                If perw > 0 Then
                    ' Eintrag in erweitertes Feld
                    erweitert(spaltM, spalt + zeile) = perw
                    If perw > 0 And (spalt + zeile) > spaMax Then spaMax = spalt + zeile
                End If
                ' eventuellen Partner eintragen
                perz = 0
                If perw > 0 Then perz = PartnerErmitteln(perw, sippe)
                If perz > 0 Then
                    hatPartner(spaltM, spalt + zeile) = True
                    istPartner(spaltM, spalt + zeile + 1) = True
                    erweitert(spaltM, spalt + zeile + 1) = perz
                    If spalt + zeile + 1 > spaMax Then spaMax = spalt + zeile + 1
                    ' A column is widened only when the partner would collide with an occupied
                    ' next source column in the same row, or when this is the last column;
                    ' otherwise the partner uses the empty neighbouring cell.
                    If spalt = spaltMax Then
                        mehr = True
                    Else
                        If verwSchaft(lin, spalt + 1, sippe) > 0 Then
                            mehr = True
                        End If
                    End If
                End If
                spaltM = spaltM + 1
            Next
            If mehr Then zeile = zeile + 1
        Next
        ' From here on, spaltMax and zeilMax describe the widened zero-based grid, and the arrays
        ' are resized to that extent via temporaries and ArrayKopieren.
        spaltMax = spaMax
        zeilMax = zeilEnde - zeilMin
        ReDim vf(zeilMax, spaltMax)
        ' erweitertes Array kopieren (reduzieren)
        ArrayKopieren(erweitert, vf)
        ' und wieder richtig dimensionieren
        ReDim erweitert(zeilMax, spaltMax)
        ArrayKopieren(vf, erweitert)
        ReDim hatP(zeilMax, spaltMax)
        ArrayKopieren(hatPartner, hatP)
        ReDim hatPartner(zeilMax, spaltMax)
        ArrayKopieren(hatP, hatPartner)
        ReDim hatP(zeilMax, spaltMax)
        ArrayKopieren(istPartner, hatP)
        ReDim istPartner(zeilMax, spaltMax)
        ArrayKopieren(hatP, istPartner)
        ReDim drehPartner(zeilMax, spaltMax)
        ' Drehungen (wenn Partner Vorgängergeneration ist) vorbereitende Infos beschaffen
        For lin = 0 To zeilMax
            ' A pair is flagged in both cells when the relative's geschlt is False and the
            ' partner's is True. Output then prints the partner first, and centring code adds the
            ' partner's width plus abstandP to reach the relative.
            For spalt = 0 To spaltMax - 1
                If hatPartner(lin, spalt) And istPartner(lin, spalt + 1) Then
                    perw = erweitert(lin, spalt)
                    perz = erweitert(lin, spalt + 1)
                    If prs(perw).geschlt = False And prs(perz).geschlt = True Then
                        drehPartner(lin, spalt) = True
                        drehPartner(lin, spalt + 1) = True
                    End If
                End If
            Next
        Next

        ' zu druckende Breiten ermitteln
        ReDim PersBreit(zeilMax, spaltMax)
        ReDim HalbBreit(zeilMax, spaltMax)
        ReDim kinderAnz(zeilMax, spaltMax)
        ReDim posByte(zeilMax, spaltMax)
        ' kinderAnz(lin, spalt) counts non-partner entries in row lin+1 from column spalt up to,
        ' but not including, the next non-partner entry of row lin. Example: row 0 persons at
        ' columns 0 and 3 and row 1 persons at 0 to 3 give 3 and 1. The last row gets no count.
        For lin = 0 To zeilMax - 1
            kind = 0
            For spalt = 0 To spaltMax
                ' Personen in vorderster Reihe ?
                If erweitert(lin, spalt) > 0 And istPartner(lin, spalt) = False Then
                    ' Anzahl Kinder zählen
                    eltern = 0
                    For kind = spalt To spaltMax
                        If kind > spalt And erweitert(lin, kind) > 0 And istPartner(lin, kind) = False Then Exit For
                        If erweitert(lin + 1, kind) > 0 And istPartner(lin + 1, kind) = False Then eltern = eltern + 1
                    Next
                    kinderAnz(lin, spalt) = eltern
                    eltern = 0
                    For kind = spalt To spaltMax
                        If kind > spalt And erweitert(lin, kind) > 0 And istPartner(lin, kind) = False Then Exit For
                        If erweitert(lin + 1, kind) > 0 And istPartner(lin + 1, kind) = False Then eltern = eltern + 1
                    Next
                End If
            Next
        Next
        ' Widths are surname lengths. HalbBreit assigns Length / 2 to an Integer, so halves round
        ' to even: length 5 gives 2 and length 7 gives 4.
        For lin = 0 To zeilMax
            For spalt = 0 To spaltMax
                perz = erweitert(lin, spalt)
                If perz > 0 Then
                    PersBreit(lin, spalt) = prs(perz).famname.Length
                    HalbBreit(lin, spalt) = prs(perz).famname.Length / 2
                End If
            Next
        Next

        ' The last row is laid out first, left to right. A relative starts at the cursor and moves
        ' it by its width plus abstandP, while a partner cell moves it by its width plus 4.
        punkte1 = 0
        ' erste Zeile berechnen: immer spaltenbündig
        For spalt = 0 To spaltMax
            If erweitert(zeilMax, spalt) > 0 And istPartner(zeilMax, spalt) = False Then
                posByte(zeilMax, spalt) = punkte1
            End If
            If erweitert(zeilMax, spalt) > 0 Then
                If istPartner(zeilMax, spalt) Then punkte1 = punkte1 + PersBreit(zeilMax, spalt) + 4
                If istPartner(zeilMax, spalt) = False Then
                    punkte1 = punkte1 + PersBreit(zeilMax, spalt) + abstandP
                End If
            End If
        Next
        'Folgezeilen berechnen
        For lin = zeilMax - 1 To 0 Step -1
            punkte1 = 0
            ' Spalten
            For spalt = 0 To spaltMax
                If erweitert(lin, spalt) > 0 And istPartner(lin, spalt) = False Then
                    If kinderAnz(lin, spalt) = 0 Then
                        posByte(lin, spalt) = punkte1
                    Else
                        kinderS = mitteKinderErmittl(lin, spalt)
                        eltern = mitteElternErmittl(lin, spalt, punkte1)
                        ' abst1 compares the parent centre at the cursor with the children's
                        ' centre. Example: cursor 10 and an unpartnered width 6 give 13, and
                        ' children centred at 20 give -7, so the parent moves to 17 with its
                        ' centre at 20. A positive value leaves the parent at the cursor and
                        ' pushes the lower rows right instead.
                        abst1 = eltern - kinderS
                        If abst1 >= 0 Then posByte(lin, spalt) = punkte1
                        If abst1 > 0 Then folgeVerschieb(lin + 1, spalt, abst1)
                        If abst1 < 0 Then posByte(lin, spalt) = punkte1 - abst1
                    End If
                    ' The cursor passes the relative and, if present, the partner, each followed
                    ' by abstandP, so the next person in the row starts after both.
                    punkte1 = posByte(lin, spalt) + PersBreit(lin, spalt) + abstandP
                    If hatPartner(lin, spalt) Then punkte1 = punkte1 + PersBreit(lin, spalt + 1) + abstandP
                End If
            Next
        Next

        farbe = System.Drawing.Color.FromArgb(0, 0, 0)

        ' Überschriften
        rtfVorschau.SelectedText = ControlChars.CrLf
        schriftM = New Font(rtfVorschau.Font, FontStyle.Underline)
        rtfVorschau.SelectionColor = farbe
        rtfVorschau.SelectionFont = schriftM
        rtfVorschau.SelectedText = "Sippe " & (sippe + 1) & ControlChars.CrLf & ControlChars.CrLf

        ' The three output arrays grow in step: each block is appended at ln1, their current
        ' length, and ausgUStri marks the heading line.
        ln1 = ausgZeilen.Length
        ReDim Preserve ausgZeilen(ln1 + 2)
        ReDim Preserve ausgUStri(ln1 + 2)
        ReDim Preserve ausgFarbe(ln1 + 2)
        ausgZeilen(ln1) = ""
        ausgZeilen(ln1 + 1) = "Sippe " & (sippe + 1)
        ausgZeilen(ln1 + 2) = ""
        ausgUStri(ln1 + 1) = True
        ln1 = ln1 + 3


        ' Each row yields three aligned lines (surname, first name, lebdaten), built in spa, spaP
        ' and spaL and padded with spaces up to posByte.
        For lin = 0 To zeilMax
            spa = ""
            spaP = ""
            spaL = ""
            punkte1 = 0
            ' Spalten
            For spalt = 0 To spaltMax
                perz = erweitert(lin, spalt)
                If perz > 0 And istPartner(lin, spalt) = False Then
                    ' The separator between partners in the surname line comes from verwStrErzeug
                    ' for the relative.
                    If hatPartner(lin, spalt) Then
                        verwSp = verwStrErzeug(perz)
                    End If
                    sonder = posByte(lin, spalt) - punkte1
                    abst = New String(" "c, sonder)
                    ' With drehPartner set, the partner's data go into the relative's slot, and
                    ' the relative follows after the separator.
                    If drehPartner(lin, spalt) Then perz = erweitert(lin, spalt + 1)
                    spa = spa & abst & prs(perz).famname
                    spaP = spaP & abst & prs(perz).vorname
                    spaL = spaL & abst & prs(perz).lebdaten
                    punkte1 = posByte(lin, spalt) + PersBreit(lin, spalt)
                    If hatPartner(lin, spalt) Then
                        perz = erweitert(lin, spalt + 1)
                        If drehPartner(lin, spalt) Then perz = erweitert(lin, spalt)
                        spa = spa & verwSp & prs(perz).famname
                        spaP = spaP & part1Str & prs(perz).vorname
                        ' The life-data separator is part2Str when the couple has children below
                        ' and abstPtStr otherwise.
                        If kinderAnz(lin, spalt) > 0 Then spaL = spaL & part2Str
                        If kinderAnz(lin, spalt) = 0 Then spaL = spaL & abstPtStr
                        spaL = spaL & prs(perz).lebdaten
                        punkte1 = punkte1 + abstandP + PersBreit(lin, spalt + 1)
                    End If
                End If
            Next
            'Farbe bestimmen
            sonder = zeilMin + lin
            ' Colour moves from red toward blue by farbDiff per absolute row zeilMin + lin; for
            ' example, farbDiff 20 and row 3 give (195, 0, 60). Both products must stay within 0
            ' to 255, because FromArgb rejects other values.
            farbe = System.Drawing.Color.FromArgb(255 - (farbDiff * sonder), 0, farbDiff * sonder)
            rtfVorschau.SelectionColor = farbe
            rtfVorschau.SelectedText = spa & ControlChars.CrLf
            rtfVorschau.SelectionColor = farbe
            rtfVorschau.SelectedText = spaP & ControlChars.CrLf
            rtfVorschau.SelectionColor = farbe
            rtfVorschau.SelectedText = spaL & ControlChars.CrLf
            ' geholte Bereiche
            ReDim Preserve ausgZeilen(ln1 + 2)
            ReDim Preserve ausgUStri(ln1 + 2)
            ReDim Preserve ausgFarbe(ln1 + 2)
            ausgZeilen(ln1) = spa
            ausgZeilen(ln1 + 1) = spaP
            ausgZeilen(ln1 + 2) = spaL
            ' ausgFarbe stores the absolute row plus one for all three lines.
            ausgFarbe(ln1) = sonder + 1
            ausgFarbe(ln1 + 1) = sonder + 1
            ausgFarbe(ln1 + 2) = sonder + 1
            ln1 = ln1 + 3
            ' Only the surname line's length is tracked as the group's width.
            If spa.Length > sippZeilen(sippe, 1) Then sippZeilen(sippe, 1) = spa.Length

            ' No connector line follows the last row, since there is no row below it.
            If lin = zeilMax Then Exit For

            ' For each parent with children, the connector line pads to the first child's centre.
            ' For each child it then draws ─ up to that child's centre and a corner: │ for an only
            ' child, ┌ for the first, ┐ for the last and ┬ between.
            spaP = ""
            punkte1 = 0
            ' Spalten
            For spalt = 0 To spaltMax
                perz = erweitert(lin, spalt)
                kinderS = kinderAnz(lin, spalt)
                If perz > 0 And istPartner(lin, spalt) = False And kinderS > 0 Then
                    ' Positionierung
                    abstB = posByte(lin + 1, spalt) - punkte1 + HalbBreit(lin + 1, spalt)
                    If drehPartner(lin + 1, spalt) Then abstB = abstB + PersBreit(lin + 1, spalt + 1) + abstandP
                    abst = New String(" "c, abstB)
                    spaP = spaP & abst
                    punkte1 = punkte1 + abstB
                    If hatPartner(lin, spalt) Then
                        ' mitte is the parent's centre, computed as in mitteElternErmittl: in the
                        ' gap between two partners, or at the middle of a single name.
                        mitte = posByte(lin, spalt) + CInt(abstandP / 2)
                        If drehPartner(lin, spalt) = False Then mitte = mitte + PersBreit(lin, spalt) _
                        Else mitte = mitte + PersBreit(lin, spalt + 1)
                    Else
                        mitte = posByte(lin, spalt) + HalbBreit(lin, spalt)
                    End If
                    ' sonder walks the columns of the next row, skipping empty and partner cells,
                    ' until kinderS children have been drawn.
                    sonder = spalt
                    While kinderS > 0
                        If erweitert(lin + 1, sonder) > 0 And istPartner(lin + 1, sonder) = False Then
                            abstB = posByte(lin + 1, sonder) - punkte1 + HalbBreit(lin + 1, sonder)
                            If drehPartner(lin + 1, sonder) Then abstB = abstB + PersBreit(lin + 1, sonder + 1) + abstandP
                            ks = New String("─"c, abstB)
                            sonderP = spaP.Length
                            spaP = spaP & ks
                            punkte1 = punkte1 + abstB
                            'Verzweigung eintragen
                            If kinderAnz(lin, spalt) = 1 Then
                                spaP = spaP & "│"
                            Else
                                If kinderS = kinderAnz(lin, spalt) Then
                                    spaP = spaP & "┌"
                                ElseIf kinderS = 1 Then
                                    spaP = spaP & "┐"
                                Else
                                    spaP = spaP & "┬"
                                End If
                            End If
                            punkte1 = punkte1 + 1
                            posB = spaP.Length
                            ' If the parent's centre falls inside the segment just drawn, that
                            ' character becomes ┴, or ┼ if it was ┬. Example: children at 4 and 14
                            ' with parent centre 9 give ┌ at 4, dashes from 5 to 13, ┐ at 14 and ┴
                            ' at 9. An only child sets posB to 0, so nothing is replaced.
                            If kinderAnz(lin, spalt) = 1 Then posB = 0
                            If mitte >= sonderP And mitte < posB Then
                                If spaP.Substring(mitte, 1) = "┬" Then
                                    ks = New String("┼"c, 1)
                                Else
                                    ks = New String("┴"c, 1)
                                End If
                                spaP = spaP.Substring(0, mitte) & ks & spaP.Substring(mitte + 1)
                            End If
                            kinderS = kinderS - 1
                        End If
                        sonder = sonder + 1
                    End While
                End If
            Next
            rtfVorschau.SelectionColor = farbe
            rtfVorschau.SelectedText = spaP & ControlChars.CrLf
            ReDim Preserve ausgZeilen(ln1)
            ReDim Preserve ausgUStri(ln1)
            ReDim Preserve ausgFarbe(ln1)
            ausgZeilen(ln1) = spaP
            ' The connector line takes the colour code of the row's last text line.
            ausgFarbe(ln1) = ausgFarbe(ln1 - 1)
            ln1 = ln1 + 1
        Next

    End Sub

    ''' <summary>
    ''' Returns the partner of pp, or 0, and sets dargestellt for the partnership row it returns so
    ''' that unversipptePartner skips it. partSchaft rows hold the two partners in columns 0 and 1
    ''' and the sippe in column 2; pp may be on either side, and the first matching row wins.
    ''' </summary>
    Public Function PartnerErmitteln(ByVal pp As Integer, ByVal sippe As Integer) As Integer
        Dim spalt, n, zeile, vgrad As Integer
        Dim n1 As Integer = partSchaft.GetLength(0) - 1
        Dim rueck As Integer
        Dim umw As Boolean

        For n = 0 To n1
            If partSchaft(n, 0) = pp And partSchaft(n, 2) = sippe Then
                rueck = partSchaft(n, 1)
                dargestellt(n) = True
                Return rueck
            ElseIf partSchaft(n, 1) = pp And partSchaft(n, 2) = sippe Then
                rueck = partSchaft(n, 0)
                dargestellt(n) = True
                Return rueck
            End If
        Next
        ' keine Partnerschaft in der aktuellen Sippe vorhanden
        spalt = koord(pp, 0)
        zeile = koord(pp, 1)
        vgrad = koord(pp, 2)
        rueck = 0
        If vgrad < 0 Then Return rueck
        umw = False
        If verwSchaft.GetLength(0) > spalt + 1 Then
            If verwSchaft(spalt + 1, zeile, vgrad) > 0 Then umw = True
        End If
        If umw Then
            ' unter Verwandtschaft geschrieben, also keine Darstellung
            rueck = 0
        Else
            ' in einer anderen Sippe unter "Partner" eingetragen ?
            For n = 0 To n1
                ' The fallback searches partnerships with sippe -1 first, then any partnership of
                ' pp regardless of sippe.
                If partSchaft(n, 0) = pp And partSchaft(n, 2) = -1 Then
                    rueck = partSchaft(n, 1)
                    dargestellt(n) = True
                    Return rueck
                ElseIf partSchaft(n, 1) = pp And partSchaft(n, 2) = -1 Then
                    rueck = partSchaft(n, 0)
                    dargestellt(n) = True
                    Return rueck
                End If
            Next
            For n = 0 To n1
                If partSchaft(n, 0) = pp Then
                    rueck = partSchaft(n, 1)
                    dargestellt(n) = True
                    Return rueck
                ElseIf partSchaft(n, 1) = pp Then
                    rueck = partSchaft(n, 0)
                    dargestellt(n) = True
                    Return rueck
                End If
            Next
            rueck = 0
        End If
        Return rueck

    End Function

    ''' <summary>
    ''' Returns the midpoint between the centres of the first and last child of the parent at
    ''' (zeile, spalte); a swapped child's centre is shifted by its partner's width plus abstandP.
    ''' Example: centres 4 and 13 give 4 + CInt(4.5) = 8, because CInt rounds halves to even.
    ''' </summary>
    Public Function mitteKinderErmittl(ByVal zeile As Integer, ByVal spalte As Integer) As Integer
        Dim kinder, akt, punkte1, punkte2 As Integer
        kinder = kinderAnz(zeile, spalte)
        Dim spaltenA As Integer = posByte.GetLength(1)
        punkte1 = posByte(zeile + 1, spalte) + HalbBreit(zeile + 1, spalte)
        If drehPartner(zeile + 1, spalte) Then
            punkte1 = punkte1 + PersBreit(zeile + 1, spalte + 1) + abstandP
        End If
        ' The scan stops at the kinderAnz-th non-partner cell of the next row, which is the last
        ' child.
        For akt = spalte To spaltenA - 1
            If erweitert(zeile + 1, akt) > 0 And istPartner(zeile + 1, akt) = False Then
                kinder = kinder - 1
                If kinder = 0 Then Exit For
            End If
        Next
        punkte2 = posByte(zeile + 1, akt) + HalbBreit(zeile + 1, akt)
        If drehPartner(zeile + 1, akt) Then
            punkte2 = punkte2 + PersBreit(zeile + 1, akt + 1) + abstandP
        End If
        mitteKinderErmittl = punkte1 + CInt((punkte2 - punkte1) / 2)
    End Function

    ''' <summary>
    ''' Returns the centre of the person or couple at (i, j) if it started at pos: the middle of the
    ''' name for a single person, otherwise half of abstandP past the first printed name.
    ''' </summary>
    Public Function mitteElternErmittl(ByVal i As Integer, ByVal j As Integer, ByVal pos As Integer) As Integer
        If hatPartner(i, j) = False Then
            mitteElternErmittl = pos + HalbBreit(i, j)
        Else
            mitteElternErmittl = pos + CInt(abstandP / 2)
            If drehPartner(i, j) = False Then
                mitteElternErmittl = mitteElternErmittl + PersBreit(i, j)
            Else
                mitteElternErmittl = mitteElternErmittl + PersBreit(i, j + 1)
            End If
        End If
    End Function

    ''' <summary>
    ''' Moves every relative in rows zeile and below, from column spalte rightwards, by breite.
    ''' Partner cells have no position of their own and follow their relative when printed.
    ''' </summary>
    Public Sub folgeVerschieb(ByVal zeile As Integer, ByVal spalte As Integer, ByVal breite As Integer)
        Dim i, j As Integer
        For i = zeile To posByte.GetLength(0) - 1
            For j = spalte To posByte.GetLength(1) - 1
                If erweitert(i, j) > 0 And istPartner(i, j) = False Then
                    posByte(i, j) = posByte(i, j) + breite
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Builds the separator between two partners' surnames: ▲ plus the partnership's verweise text,
    ''' with koord(el, 2) + 1 appended when that text has no hyphen, centred with spaces in abstandP
    ''' characters. Example: abstandP 10 and a 3-character text leave 7 spaces, split 4 before and 3
    ''' after because 3.5 rounds to even.
    ''' </summary>
    Public Function verwStrErzeug(ByVal pers As Integer) As String
        Dim n, n1, n2 As Integer
        Dim el As Integer
        Dim s As String
        Dim gerade As Integer

        n1 = partSchaft.GetLength(0) - 1
        For n = 0 To n1
            ' Partnerships with pers in column 0 are searched before those with pers in column 1;
            ' without any match, abstPtStr is returned.
            If partSchaft(n, 0) = pers And verweise(n) <> Nothing Then
                Exit For
            End If
        Next
        For n2 = 0 To n1
            If partSchaft(n2, 1) = pers And verweise(n2) <> Nothing Then
                Exit For
            End If
        Next
        el = 0
        If n <= n1 Then el = partSchaft(n, 1) _
            Else If n2 <= n1 Then el = partSchaft(n2, 0)
        If el = 0 Then Return abstPtStr
        gerade = koord(el, 2)
        If n > n1 And n2 <= n1 Then n = n2
        s = "▲" & verweise(n)
        If s.IndexOf("-") < 0 Then s = s & (gerade + 1)
        n1 = abstandP - s.Length
        n = n1 / 2
        n2 = n1 - n
        Return New String(" "c, n) & s & New String(" "c, n2)
    End Function

    ''' <summary>
    ''' Appends every partnership not flagged in dargestellt as three lines plus a blank one.
    ''' </summary>
    Public Sub unversipptePartner()
        Dim vgrad, l As Integer
        Dim farbe As Color
        Dim schriftM As Font = New Font(rtfVorschau.Font, FontStyle.Underline)
        Dim ue As Boolean = True
        Dim u As String
        Dim mitGesch As String
        Dim ln1 As Integer

        For l = 0 To partSchaft.GetLength(0) - 1
            Dim p1, p2 As Integer
            Dim perso1, perso2 As Person
            p1 = partSchaft(l, 0)
            perso1 = prs(p1)
            p2 = partSchaft(l, 1)
            perso2 = prs(p2)
            If dargestellt(l) Then Continue For
            ' Partner nicht dargestellt ?
            If ue Then
                u = "Partnerschaften, die in keinen anderen Sippen vorkommen"
                rtfVorschau.SelectionFont = schriftM
                rtfVorschau.SelectedText = ControlChars.CrLf & u & ControlChars.CrLf & ControlChars.CrLf
                ln1 = ausgZeilen.Length
                ReDim Preserve ausgZeilen(ln1 + 3)
                ReDim Preserve ausgUStri(ln1 + 3)
                ReDim Preserve ausgFarbe(ln1 + 3)
                ausgZeilen(ln1) = ""
                ausgZeilen(ln1 + 1) = u
                ausgZeilen(ln1 + 2) = ""
                ausgZeilen(ln1 + 3) = ""
                ausgUStri(ln1 + 1) = True
                ln1 = ln1 + 4
            End If
            ue = False
            ReDim Preserve ausgZeilen(ln1 + 3)
            ReDim Preserve ausgUStri(ln1 + 3)
            ReDim Preserve ausgFarbe(ln1 + 3)
            ' Colour uses koord(p1, 0) in the same red-to-blue formula as the trees, and ausgFarbe
            ' stores that value unchanged, not plus one.
            vgrad = koord(p1, 0)
            farbe = System.Drawing.Color.FromArgb(255 - (farbDiff * vgrad), 0, farbDiff * vgrad)
            mitGesch = verwStrErzeug(p1)
            u = perso1.famname & mitGesch & perso2.famname
            rtfVorschau.SelectionColor = farbe
            rtfVorschau.SelectedText = u & ControlChars.CrLf
            ausgZeilen(ln1) = u
            u = perso1.vorname & part1Str & perso2.vorname
            rtfVorschau.SelectionColor = farbe
            rtfVorschau.SelectedText = u & ControlChars.CrLf
            ausgZeilen(ln1 + 1) = u
            u = perso1.lebdaten & abstPtStr & perso2.lebdaten
            rtfVorschau.SelectionColor = farbe
            rtfVorschau.SelectedText = u & ControlChars.CrLf & ControlChars.CrLf
            ausgZeilen(ln1 + 2) = u
            ausgZeilen(ln1 + 3) = ""
            ausgFarbe(ln1) = vgrad
            ausgFarbe(ln1 + 1) = vgrad
            ausgFarbe(ln1 + 2) = vgrad
            ln1 = ln1 + 4
        Next
    End Sub

    ''' <summary>
    ''' Inserts usage notes at the start of the preview, saves the whole content to the path in
    ''' tbRtfDatei, and then deletes the inserted block, so the notes appear only in the file.
    ''' </summary>
    Public Sub AusgabeGesamt()
        Dim ln As Integer
        Dim u As String
        Dim s, e As Integer
        Dim schriftT, schriftF As Font

        schriftT = rtfVorschau.Font
        schriftF = New Font(rtfVorschau.Font, FontStyle.Bold)

        ' Hinweise
        rtfVorschau.Select(0, 0)
        rtfVorschau.SelectedText = "Benutzungshinweise:" & ControlChars.CrLf
        rtfVorschau.SelectedText = "- geeignetes Textprogramm (wie WordPad/Windows XP) verwenden" & ControlChars.CrLf
        rtfVorschau.SelectionColor = System.Drawing.Color.Red
        rtfVorschau.SelectedText = "- Zeilenumbruch des Textprogrammes ausschalten (über das Menü: Ansicht/Optionen)" & ControlChars.CrLf
        rtfVorschau.SelectedText = "- Änderungen nur im Überschreib-, nicht im Einfüge-Modus vornehmen" & ControlChars.CrLf

        ' The $Today$ placeholder in the resource text is replaced with the current date before
        ' insertion.
        u = rm.GetString("AusdruckHinweis")
        u = u.Replace("$Today$", Today)
        u = RtfKennungWeg(u)
        u = RtfZeilenwechselSubst(u)
        rtfVorschau.SelectedText = u

        If rdKomfort.Checked Then
            ' Verweistexte im Falle "VerweisGross"
            u = rm.GetString("VerweisGross")
            u = RtfKennungWeg(u)
            u = RtfZeilenwechselSubst(u)
            u = u.Replace("#", "▲")
            ' Text between the \b and \b0 markers is inserted in bold, and the offsets 3 and 4
            ' skip those markers with their trailing space. Without both markers in that order,
            ' the text is inserted unchanged.
            s = u.IndexOf("\b ")
            e = u.IndexOf("\b0 ")
            If s >= 0 And e > s Then
                rtfVorschau.SelectedText = u.Substring(0, s)
                rtfVorschau.SelectionFont = schriftF
                rtfVorschau.SelectedText = u.Substring(s + 3, e - s - 3)
                rtfVorschau.SelectionFont = schriftT
                rtfVorschau.SelectedText = u.Substring(e + 4)
            Else
                rtfVorschau.SelectedText = u
            End If
            ' Verweistexte im Falle "VerweisKlein"
            u = rm.GetString("VerweisKlein")
            u = RtfKennungWeg(u)
            u = RtfZeilenwechselSubst(u)
            u = u.Replace("#", "▲")
            s = u.IndexOf("\b ")
            e = u.IndexOf("\b0 ")
            If s >= 0 And e > s Then
                rtfVorschau.SelectedText = u.Substring(0, s)
                rtfVorschau.SelectionFont = schriftF
                rtfVorschau.SelectedText = u.Substring(s + 3, e - s - 3)
                rtfVorschau.SelectionFont = schriftT
                rtfVorschau.SelectedText = u.Substring(e + 4)
            Else
                rtfVorschau.SelectedText = u
            End If
        End If
        ' Datei speichern
        ln = rtfVorschau.SelectionStart
        Try
            rtfVorschau.SaveFile(tbRtfDatei.Text)
        Catch ex As Exception
            MsgBox("Fehler beim Speichern der RTF-Datei")
        End Try
        rtfVorschau.Select(0, ln)
        rtfVorschau.SelectedText = ""
    End Sub

End Class
