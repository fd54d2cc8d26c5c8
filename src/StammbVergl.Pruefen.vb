' Collects the results of reading person and family records and then checks them for consistency.
' The Akt routines each take one text line and a column position, store the value into a person,
' family or detail record, and set the caller's bekannt flag. Repeated values go to DoppelAnfueg
' and tags with no target go to UndefAnfueg. These helpers and the fehlAnfueg routines grow
' form-level arrays one element at a time with ReDim Preserve: undef with its parallel undefAnz
' and undefBez, plus doppel, famfehl, locfehl and notfehl. PruefenFam clears famfehl and refills
' it by cross-checking the references between families and persons. FehlAnzeig, UndefAufbereiten
' and LeerFamilienWarn turn these lists into message boxes, and Nummer, Zahl and PeFaNoZuZahl
' parse numbers and reference tokens.
Imports StringCollection = System.Collections.Specialized.StringCollection

Partial Public Class StammbVergl
    Inherits System.Windows.Forms.Form

#Region "Private Sub for Vergleichen"
#Region "AktA"
    ''' <summary>
    ''' Always marks the line as known, but keeps text only in mode verarb. It then appends one
    ''' element holding the text from column pos to the end, e.g. zeile "1 NOTE abc" with pos 7 adds
    ''' "abc". In any other mode felder is left unchanged.
    ''' </summary>
    Public Sub AktA(ByRef bekannt As Boolean, ByRef felder() As String,
          ByVal zeile As String, ByVal pos As Integer, ByVal modu As Modus)
        bekannt = True
        If (modu = Modus.verarb) Then
            Dim i As Integer = felder.Length
            ReDim Preserve felder(i)
            felder(i) = zeile.Substring(pos)
        End If
    End Sub
#End Region

#Region "AktB"
    ''' <summary>
    ''' Handles a tag that may appear only once per record. The first call sets feld; every later
    ''' call with feld already True records the whole line plus fehlSchl as a duplicate and leaves
    ''' feld as it is.
    ''' </summary>
    Public Sub AktB(ByRef bekannt As Boolean, ByRef feld As Boolean,
          ByVal zeile As String, ByVal fehlSchl As String)
        bekannt = True
        If (Not feld) Then
            feld = True
        Else
            DoppelAnfueg(zeile, fehlSchl)
        End If
    End Sub
#End Region

#Region "AktH"
    ''' <summary>
    ''' Only the first occurrence fills det. Once IsLeer reports det as no longer empty, every
    ''' further line is recorded as a duplicate instead of overwriting the stored value.
    ''' </summary>
    Public Sub AktH(ByRef bekannt As Boolean, ByRef det As Details,
         ByVal zeile As String, ByVal pos As Integer, ByVal fehlSchl As String)
        bekannt = True
        If (Not det.IstLeer()) Then
            'Nickname schon aufgetreten !
            DoppelAnfueg(zeile, fehlSchl)
        Else
            ' The length test keeps Substring(pos, 1) in range when the line ends right at pos.
            ' Text is taken only if a blank follows pos, e.g. "2 NICK Hans" with pos 6 gives
            ' inhalt "Hans". A bare tag leaves inhalt untouched.
            If zeile.Length > pos Then
                If zeile.Substring(pos, 1) = " " Then
                    det.inhalt = zeile.Substring(pos + 1)
                End If
            End If
            'neuer Name wurde gefunden ==> Nickname anhaengen
        End If
    End Sub
#End Region

#Region "AktD"
    ''' <summary>
    ''' Unlike AktH, repeats are allowed here: each call appends a fresh Details(True) to dets and
    ''' sets feld, so several entries collect in order. The new entry gets text only when a blank
    ''' follows pos.
    ''' </summary>
    Public Sub AktD(ByRef bekannt As Boolean, ByRef feld As Boolean, _
                          ByRef dets() As Details, ByVal zeile As String, ByVal pos As Integer, _
                          ByVal fehlSchl As String)
        bekannt = True
        feld = True
        Dim i As Integer
        i = dets.Length
        ReDim Preserve dets(i)
        dets(i) = New Details(True)
        If zeile.Length > pos Then
            If zeile.Substring(pos, 1) = " " Then
                dets(i).inhalt = zeile.Substring(pos + 1)
            End If
        End If
    End Sub
#End Region

#Region "AktU"
    ''' <summary>
    ''' Works in two stages. First it picks the detail record that belongs to the current event
    ''' stat. Then it stores the line's value into the sub-field named by uakt and writes the record
    ''' back to where it came from.
    ''' </summary>
    Public Sub AktU(ByRef bekannt As Boolean, ByRef pers As person, _
                          ByRef fami As familie, _
                          ByVal stat As Aktion, ByVal uakt As UnterAkt, ByVal zeile As String, _
                          ByVal pos As Integer, ByVal fehlSchl As String)
        'uakt steht fuer unterpunkte auf der 2. ebene
        Dim detail As Details
        bekannt = True
        Dim wahr As Boolean = False
        ' Single-value events map to fixed fields. Ehe, Hzt and Div come from the family record,
        ' all others from the person.
        If stat = Aktion.Geb Then detail = pers.gebdaten : wahr = True
        If stat = Aktion.Tod Then detail = pers.toddaten : wahr = True
        If stat = Aktion.Tac Then detail = pers.taucdaten : wahr = True
        If stat = Aktion.Taa Then detail = pers.tauadaten : wahr = True
        If stat = Aktion.Bee Then detail = pers.beerdaten : wahr = True
        If stat = Aktion.Ehe Then detail = fami.ehedaten : wahr = True
        If stat = Aktion.Hzt Then detail = fami.hztdaten : wahr = True
        If stat = Aktion.Div Then detail = fami.divdaten : wahr = True
        If stat = Aktion.Knf Then detail = pers.confdaten : wahr = True
        If stat = Aktion.Emi Then detail = pers.emigdaten : wahr = True
        Dim i As Integer, pa As Integer
        ' For list-valued events the target is the last element, which is the entry appended most
        ' recently (for example by AktD). The list must already hold at least one element. i keeps
        ' the index for the write-back further down.
        If stat = Aktion.Occ Then
            i = pers.berufe.Length - 1
            detail = pers.berufe(i) : wahr = True
        End If
        If stat = Aktion.Woh Then
            i = pers.wohngen.Length - 1
            detail = pers.wohngen(i) : wahr = True
        End If
        If stat = Aktion.Rel Then
            i = pers.relign.Length - 1
            detail = pers.relign(i) : wahr = True
        End If
        If stat = Aktion.Eig Then
            i = pers.ereigns.Length - 1
            detail = pers.ereigns(i) : wahr = True
        End If
        If stat = Aktion.Pro Then
            i = pers.besitz.Length - 1
            detail = pers.besitz(i) : wahr = True
        End If
        ' A stat with no detail record here, such as Nam, Adr or kei, is reported under the line's
        ' head text up to pos. The method then returns without touching any record.
        If Not wahr Then
            UndefAnfueg(zeile.Substring(0, pos), stat, fehlSchl)
            Return
        End If
        ' ober says whether a value was stored. Most sub-fields accept a value only while still
        ' empty, so a second DATE for the same event falls through to the duplicate branch below.
        Dim ober As Boolean = False
        If uakt = UnterAkt.Datum And detail.datum = "" Then
            detail.datum = zeile.Substring(pos) : ober = True
        End If
        If uakt = UnterAkt.Ort And detail.ort = "" Then
            detail.ort = zeile.Substring(pos) : ober = True
        End If
        If uakt = UnterAkt.Loc And detail.loc = "" Then
            detail.loc = zeile.Substring(pos) : ober = True
        End If
        If uakt = UnterAkt.Adr And detail.adr = "" Then
            detail.adr = zeile.Substring(pos) : ober = True
        End If
        If uakt = UnterAkt.Behoe And detail.behoe = "" Then
            detail.behoe = zeile.Substring(pos) : ober = True
        End If
        If uakt = UnterAkt.Quel And detail.quel = "" Then
            detail.quel = zeile.Substring(pos) : ober = True
        End If
        If uakt = UnterAkt.Typ And detail.typ = "" Then
            detail.typ = zeile.Substring(pos) : ober = True
        End If
        If uakt = UnterAkt.Age And detail.age = "" Then
            detail.age = zeile.Substring(pos) : ober = True
        End If
        If uakt = UnterAkt.Vertr And detail.vertr = "" Then
            detail.vertr = zeile.Substring(pos) : ober = True
        End If
        ' Telephone numbers and notes are lists: every occurrence appends and is never a
        ' duplicate. notnr grows alongside notiz so both keep the same length, and the new notnr
        ' slot keeps its default value.
        If uakt = UnterAkt.Tel Then
            pa = detail.tel.Length
            ReDim Preserve detail.tel(pa)
            detail.tel(pa) = zeile.Substring(pos) : ober = True
        End If
        If uakt = UnterAkt.eMail And detail.email = "" Then
            detail.email = zeile.Substring(pos) : ober = True
        End If
        If uakt = UnterAkt.Www And detail.www = "" Then
            detail.www = zeile.Substring(pos) : ober = True
        End If
        If uakt = UnterAkt.Notiz Then
            pa = detail.notiz.Length
            ReDim Preserve detail.notiz(pa)
            ReDim Preserve detail.notnr(pa)
            detail.notiz(pa) = zeile.Substring(pos) : ober = True
        End If
        ' A continuation line adds to the address after a CRLF, e.g. "Hauptstr 1" plus "Berlin"
        ' becomes "Hauptstr 1" CRLF "Berlin". An empty address yields a value that starts with
        ' CRLF. A continuation always counts as stored.
        If uakt = UnterAkt.Cont Then
            If detail.adr = Nothing Then detail.adr = ""
            detail.adr = detail.adr & vbCrLf & zeile.Substring(pos)
            ober = True
        End If
        ' The changed detail is written back into the same slot it was read from, with list
        ' entries using the saved index i. When nothing was stored, the duplicate is keyed by the
        ' line's head text up to pos plus fehlSchl.
        If ober Then
            If stat = Aktion.Geb Then pers.gebdaten = detail
            If stat = Aktion.Tod Then pers.toddaten = detail
            If stat = Aktion.Tac Then pers.taucdaten = detail
            If stat = Aktion.Taa Then pers.tauadaten = detail
            If stat = Aktion.Bee Then pers.beerdaten = detail
            If stat = Aktion.Knf Then pers.confdaten = detail
            If stat = Aktion.Emi Then pers.emigdaten = detail
            If stat = Aktion.Occ Then pers.berufe(i) = detail
            If stat = Aktion.Woh Then pers.wohngen(i) = detail
            If stat = Aktion.Rel Then pers.relign(i) = detail
            If stat = Aktion.Eig Then pers.ereigns(i) = detail
            If stat = Aktion.Pro Then pers.besitz(i) = detail
            If stat = Aktion.Ehe Then fami.ehedaten = detail
            If stat = Aktion.Hzt Then fami.hztdaten = detail
            If stat = Aktion.Div Then fami.divdaten = detail
        Else
            'Datumsangabe schon aufgetreten !
            DoppelAnfueg(zeile.Substring(0, pos), fehlSchl)
        End If
    End Sub
#End Region
#End Region

#Region "Private Sub for..."
#Region "UndefAnfueg"
    ''' <summary>
    ''' Counts unknown tags. The key is the line's head plus a short tag for the current event. Each
    ''' distinct key is stored once, with an occurrence count in undefAnz and the first reference
    ''' schl in undefBez.
    ''' </summary>
    Public Sub UndefAnfueg(ByVal zeile As String, ByVal aktStat As Aktion, ByVal schl As String)
        Dim i As Integer
        ' An empty line holds no key and is passed over.
        If zeile.Length = 0 Then Exit Sub
        i = undef.Length
        ' The search starts at index 2 so that the blank after a one-digit level is skipped. For
        ' example, "2 DATE 1900" gives ps 6 and key "2 DATE", which becomes "2 DATE Geb" under
        ' Aktion.Geb. With no later blank, the whole line is the key.
        Dim ps As Integer = zeile.IndexOf(" "c, 2)
        Dim s As String
        If ps > 0 Then s = zeile.Substring(0, ps)
        If ps <= 0 Then s = zeile
        If aktStat = Aktion.Knf Then s = s & " Cnf"
        If aktStat = Aktion.Bee Then s = s & " Bee"
        If aktStat = Aktion.Div Then s = s & " Div"
        If aktStat = Aktion.Ehe Then s = s & " Ehe"
        If aktStat = Aktion.Eig Then s = s & " Eig"
        If aktStat = Aktion.Pro Then s = s & " Pro"
        If aktStat = Aktion.Emi Then s = s & " Emi"
        If aktStat = Aktion.Geb Then s = s & " Geb"
        If aktStat = Aktion.Hzt Then s = s & " Hzt"
        If aktStat = Aktion.Nam Then s = s & " Nam"
        If aktStat = Aktion.Tac Then s = s & " Tac"
        If aktStat = Aktion.Taa Then s = s & " Taa"
        If aktStat = Aktion.Tod Then s = s & " Tod"
        If aktStat = Aktion.Woh Then s = s & " Woh"
        If aktStat = Aktion.Occ Then s = s & " Occ"
        If aktStat = Aktion.Rel Then s = s & " Rel"
        If aktStat = Aktion.Adr Then s = s & " Adr"
        If aktStat = Aktion.kei Then s = s & " kei"
        ' If the loop finds the key it stops on that index. Otherwise i ends at undef.Length,
        ' which is also the index of the slot appended below.
        For i = 0 To undef.Length - 1
            If undef(i) = s Then Exit For
        Next

        If i < undef.Length Then
            undefAnz(i) += 1
        Else
            ' The three parallel arrays grow together so that index i refers to the same entry in
            ' each. The reference is only kept from the first occurrence.
            ReDim Preserve undef(i)
            ReDim Preserve undefAnz(i)
            ReDim Preserve undefBez(i)
            undef(i) = s
            undefAnz(i) = 1
            undefBez(i) = schl
        End If
    End Sub
#End Region

#Region "DoppelAnfueg"
    ''' <summary>
    ''' The key is the line and schl joined with no separator. An identical key already in doppel is
    ''' skipped, so each duplicate is listed once no matter how often it occurs.
    ''' </summary>
    Public Sub DoppelAnfueg(ByVal zeile As String, ByVal schl As String)
        Dim ii As Integer = doppel.Length
        Dim hinzf As Boolean = False
        Dim s5 As String
        For Each s5 In doppel
            If s5 = zeile & schl Then
                hinzf = True
                Exit For
            End If
        Next

        If hinzf Then Exit Sub
        ReDim Preserve doppel(ii)
        doppel(ii) = zeile & schl
    End Sub
#End Region

#Region "FamfehlAnfueg"
    ''' <summary>
    ''' Appends without checking for repeats, so famfehl keeps every message in call order.
    ''' </summary>
    Public Sub FamfehlAnfueg(ByVal zeile As String)
        Dim i As Integer
        i = famfehl.Length
        ReDim Preserve famfehl(i)
        famfehl(i) = zeile
    End Sub
#End Region

#Region "LocfehlAnfueg"
    ''' <summary>
    ''' Appends zeile only if locfehl does not already contain it.
    ''' </summary>
    Public Sub LocfehlAnfueg(ByVal zeile As String)
        Dim i As Integer
        i = locfehl.Length
        Dim hinzf As Boolean = False
        Dim s7 As String
        For Each s7 In locfehl
            If s7 = zeile Then
                hinzf = True
                Exit For
            End If
        Next

        If Not hinzf Then ReDim Preserve locfehl(i)
        If Not hinzf Then locfehl(i) = zeile
    End Sub
#End Region

#Region "NotfehlAnfueg"
    ''' <summary>
    ''' Same rule as LocfehlAnfueg, applied to notfehl.
    ''' </summary>
    Public Sub NotfehlAnfueg(ByVal zeile As String)
        Dim i As Integer
        i = notfehl.Length
        Dim hinzf As Boolean = False
        Dim s3 As String
        For Each s3 In notfehl
            If s3 = zeile Then
                hinzf = True
                Exit For
            End If
        Next
        If Not hinzf Then ReDim Preserve notfehl(i)
        If Not hinzf Then notfehl(i) = zeile
    End Sub
#End Region

#Region "PruefenFam"
    ''' <summary>
    ''' Cross-checks families and persons in four passes. The passes are: partners and children of
    ''' each family, children listed in more than one slot, persons who are partner 1 in one family
    ''' and partner 2 in another, and the family references held by each person. Every finding
    ''' becomes one famfehl line.
    ''' </summary>
    Public Sub PruefenFam(ByVal personen() As person, ByVal familien() As familie)
        Dim locnot(-1) As String
        ' famfehl is cleared here, so each run reports only its own findings.
        ReDim famfehl(-1)
        Dim e, j As Integer
        Dim pers1 As person
        Dim pers2 As person
        Dim vn As Integer, fa As Integer, ki As Integer
        Dim famNo As Integer
        Dim persEnde As Integer = personen.Length - 1
        Dim famende As Integer = familien.Length - 1
        Dim kindEnde As Integer
        ' The child count is taken from family 1 and used for every family, so all kinder arrays
        ' are expected to have the same length. With no family beyond index 0, the family loops do
        ' not run.
        kindEnde = 0 : If familien.Length > 1 Then kindEnde = familien(1).kinder.Length - 1
        ' Index 0 of familien is skipped in this and the next two passes.
        For fa = 1 To famende
            famNo = familien(fa).fami
            vn = familien(fa).part1
            pers1 = New person
            ki = familien(fa).part2
            pers2 = New person
            ' After a full search without a match, e is persEnde + 1, which triggers the report
            ' below. A zero partner number exits at e = 0, so an absent partner is not reported.
            For e = 0 To persEnde
                If vn = 0 Then Exit For
                If personen(e).indi = vn Then
                    pers1 = personen(e)
                    Exit For
                End If
            Next
            If vn > 0 And e > persEnde Then
                FamfehlAnfueg("Fam F" & famNo & ", Part1= I" & vn & " unzulässig")
            End If
            For e = 0 To persEnde
                If ki = 0 Then Exit For
                If personen(e).indi = ki Then
                    pers2 = personen(e)
                    Exit For
                End If
            Next
            If ki > 0 And e > persEnde Then
                FamfehlAnfueg("Fam F" & famNo & ", Part2= I" & ki & " unzulässig")
            End If
            ' The partner's own fpartner list must contain a reference to this family. Otherwise
            ' the family entry is reported as set up wrongly. pers1 was reset above, so an
            ' unresolved partner is not checked.
            If pers1.indi <> 0 Then
                Dim agef As Boolean
                agef = False
                For j = 0 To pers1.fpartner.Length - 1
                    vn = PeFaNoZuZahl(pers1.fpartner(j))
                    If vn = famNo Then agef = True
                Next
                If Not agef Then
                    FamfehlAnfueg("Fam F" & famNo & ", Part1 I" & familien(fa).part1 & " falsch angelegt")
                End If
            End If
            If pers2.indi <> 0 Then
                Dim agef As Boolean
                agef = False
                For j = 0 To pers2.fpartner.Length - 1
                    vn = PeFaNoZuZahl(pers2.fpartner(j))
                    If vn = famNo Then agef = True
                Next
                If Not agef Then
                    FamfehlAnfueg("Fam F" & famNo & ", Part2 I" & familien(fa).part2 & " falsch angelegt")
                End If
            End If
            For e = 0 To kindEnde
                vn = familien(fa).kinder(e)
                If vn > 0 Then
                    For j = 0 To persEnde
                        If personen(j).indi = vn Then pers1 = personen(j) : Exit For
                    Next
                    If j > persEnde Then
                        FamfehlAnfueg("Fam F" & famNo & ", Kind I" & vn & " unzulässig")
                    Else
                        ' A child that resolves to a person must point back to this family through
                        ' fkind.
                        ki = PeFaNoZuZahl(pers1.fkind)
                        If ki <> famNo Then
                            FamfehlAnfueg("Fam F" & famNo & ", Kind I" & vn & " falsch angelegt")
                        End If
                    End If
                End If
            Next
        Next
        ' Compares every child slot with every other. For the same family the inner loop stops at
        ' the slot itself, so each pair is compared once. Slots from two different families are
        ' visited in both orders.
        For e = 1 To famende
            For j = 1 To famende
                For fa = 0 To kindEnde
                    For famNo = 0 To kindEnde
                        If e = j And fa = famNo Then Exit For
                        vn = familien(e).kinder(fa)
                        ki = familien(j).kinder(famNo)
                        If vn = ki And vn <> 0 Then
                            FamfehlAnfueg("Kind I" & vn & " doppelt in Fam. F" & _
                                familien(e).fami & " und F" & familien(j).fami)
                        End If
                    Next
                Next
            Next
        Next
        ' e and j may be equal, so a person entered as both partners of one family is also
        ' reported.
        For e = 1 To famende
            For j = 1 To famende
                vn = familien(e).part1
                fa = familien(j).part2
                If vn <> 0 And fa <> 0 Then
                    If vn = fa Then
                        Dim persNr As Integer
                        ' The persons array is indexed here by person number, so personen(vn) must
                        ' be the record whose indi is vn.
                        persNr = personen(vn).indi
                        FamfehlAnfueg("Person I" & persNr & " in Fam F" & _
                                      familien(e).fami & " / F" & familien(j).fami & _
                                      " widersprüchlich")
                    End If
                End If
            Next
        Next

        ' Works from the person side; records without persname are skipped. Both family searches
        ' here start at index 0, unlike the passes above.
        For Each pers1 In personen
            If pers1.persname <> Nothing Then
                vn = PeFaNoZuZahl(pers1.fkind) : fa = pers1.indi
                If vn > 0 Then
                    For e = 0 To famende
                        If familien(e).fami = vn Then Exit For
                    Next
                    If e > famende Then
                        FamfehlAnfueg("Person I" & fa & ", Kindsch-Verweis F" & _
                                vn & " unzulässig")
                    Else
                        For j = 0 To kindEnde
                            If familien(e).kinder(j) = fa Then Exit For
                        Next
                        If j > kindEnde Then
                            FamfehlAnfueg("Person I" & fa & ", Kindsch-Verweis F" & _
                                vn & " falsch")
                        End If
                    End If
                End If
                ' Each partner reference must name an existing family that lists this person as
                ' part1 or part2.
                For e = 0 To pers1.fpartner.Length - 1
                    vn = PeFaNoZuZahl(pers1.fpartner(e)) : fa = pers1.indi
                    If vn > 0 Then
                        For j = 0 To famende
                            If familien(j).fami = vn Then Exit For
                        Next
                        If j > famende Then
                            FamfehlAnfueg("Person I" & fa & ", Elternverweis F" & _
                                vn & " unzulässig")
                        Else
                            Dim agef As Boolean
                            agef = False
                            If familien(j).part1 = fa Then agef = True
                            If familien(j).part2 = fa Then agef = True
                            If Not agef Then
                                FamfehlAnfueg("Person I" & fa & ", Eltern-Verweis F" & _
                                            vn & " falsch")
                            End If
                        End If
                    End If
                Next
            End If
        Next
    End Sub
#End Region

#Region "UndefAufbereiten"
    '20230810  Funkt. nötig, weil in MsgAnz() viel mehr Msg-Ausg. sein können als undef-Zeiler
    Public Function UndefAufbereiten(ByVal undef() As String, ByVal anz() As Integer,
                                     ByVal bezug() As String) As String()
        ' Formats each unknown-tag entry for display. For example, undef "2 DATE Geb" with anz 3
        ' and bezug "@I5@" gives "2 DATE Geb (3 Mal, erstmals bei @I5@)". anz and bezug must be at
        ' least as long as undef.
        Dim ii As Integer
        Dim v(undef.Length - 1) As String
        For ii = 0 To undef.Length - 1
            If anz(ii) > 1 Then
                v(ii) = undef(ii) & " (" & anz(ii) & " Mal, erstmals bei " & bezug(ii) & ")"
            Else
                v(ii) = undef(ii) & " (bei " & bezug(ii) & ")"
            End If
        Next
        Return v
    End Function
#End Region

#Region "FehlAnzeig"
    ''' <summary>
    ''' Shows the whole list in one message box titled uebschr and does nothing for an empty list.
    ''' Each entry is preceded by a line feed, so the text begins with an empty line.
    ''' </summary>
    Public Sub FehlAnzeig(ByVal fehldaten() As String, ByVal uebschr As String)
        If fehldaten.Length = 0 Then Return
        Dim msgtxt As String = ""
        Dim s2 As String
        For Each s2 In fehldaten
            msgtxt = msgtxt & vbLf & s2
        Next
        MsgBox(msgtxt, , uebschr)
    End Sub
#End Region

#Region "LeerFamilienWarn"
    ''' <summary>
    ''' Counts families from index 1 that have neither partner and warns once. The erst flag only
    ''' selects which file the title names.
    ''' </summary>
    Public Sub LeerFamilienWarn(ByVal familien() As familie, ByVal erst As Boolean)
        Dim anz As Integer = 0
        Dim f As Integer
        For f = 1 To familien.Length - 1
            If familien(f).part1 = 0 And familien(f).part2 = 0 Then
                anz = anz + 1
            End If
        Next
        If anz = 0 Then Exit Sub
        Dim str As String
        ' str starts unset, and VB's & treats Nothing as an empty string, so the plural case reads
        ' e.g. "Es sind 3 Familien ohne Partner vorhanden."
        If anz = 1 Then str = "Es ist eine Familie "
        If anz > 1 Then str = str & "Es sind " & anz & " Familien "
        str = str & "ohne Partner vorhanden."
        If erst Then MsgBox(str, , "Warnung bezüglich 1. Datei")
        If Not erst Then MsgBox(str, , "Warnung bezüglich 2. Datei")
    End Sub


#End Region

#Region "Nummer"
    ''' <summary>
    ''' Returns 0 for text longer than six characters or for text IsNumerisch rejects, so 0 also
    ''' stands for invalid input. For example, "123" gives 123 and "1234567" gives 0.
    ''' </summary>
    Public Function Nummer(ByVal numm As String) As Integer
        If Len(numm) > 6 Then Return 0
        If Not IsNumerisch(numm) Then Return 0
        Return Val(numm)
    End Function
#End Region

#Region "ZahlZuPfNo"
    Public Function Zahl(ByVal numm As String) As Integer
        Dim l As Integer = Len(numm)
        If l < 4 Then Return 0
        If Not Mid(numm, 1, 1) = "@" Then Return 0
        If Not Mid(numm, l) = "@" Then Return 0
        Dim c As String = Mid(numm, 2, 1)
        If c <> "I" And c <> "F" And c <> "N" And c <> "L" Then Return 0
        Return Nummer(Mid(numm, 3, l - 3))
    End Function
#End Region

#Region "PeFaNoZuZahl"
    Public Function PeFaNoZuZahl(ByVal strPeFaNo As String) As Integer
        Dim errorFlag As Boolean = False
        If Len(strPeFaNo) > 8 Then Return 0
        If Len(strPeFaNo) < 4 Then Return 0
        errorFlag = True
        If strPeFaNo.StartsWith("@I") Then errorFlag = False
        If strPeFaNo.StartsWith("@F") Then errorFlag = False
        If strPeFaNo.StartsWith("@N") Then errorFlag = False
        ' The closing-@ test runs after the prefix tests and can override them.
        If Not strPeFaNo.EndsWith("@") Then errorFlag = True
        If errorFlag Then Return 0
        Dim hi As Integer = strPeFaNo.Length
        ' Removes the two-character prefix and the closing @, e.g. "@F7@" has hi = 4, giving
        ' Substring(2, 1) = "7" and the value 7.
        Dim hs As String = strPeFaNo.Substring(2, hi - 3)
        If Not IsNumerisch(hs) Then Return 0
        Return Val(hs)
    End Function
#End Region

#Region "LeerdatenFuellen"
    ''' <summary>
    ''' Fills each unnamed entry from index 1 with a placeholder named "fehlt", with its index as
    ''' first name and indi. This keeps the index equal to the person number that PruefenFam relies
    ''' on. The array is passed by reference as .NET arrays are, so the changes reach the caller.
    ''' </summary>
    Public Sub LeerdatenFuellen(ByVal personen() As person, ByVal anzahlen() As Integer)
        Dim j As Integer
        Dim kanz As Integer = anzahlen(1) - 1
        Dim fanz As Integer = anzahlen(2) - 1
        For j = 1 To personen.Length - 1
            If personen(j).persname = Nothing Then
                personen(j).persname = "fehlt" : personen(j).vorname = j.ToString()
                personen(j).indi = j
                ' kanz and fanz are upper bounds, so notizen and notiznr get anzahlen(1) slots and
                ' fpartner gets anzahlen(2) slots. The empty fpartner slots have length 0 for Len,
                ' so PeFaNoZuZahl returns 0 for them and no family reference is produced.
                ReDim personen(j).notizen(kanz)
                ReDim personen(j).notiznr(kanz)
                ReDim personen(j).fpartner(fanz)
                ' An upper bound of -1 gives zero-length arrays, so loops over these lists run
                ' zero times instead of hitting Nothing.
                ReDim personen(j).aliasname(-1) : ReDim personen(j).nickname(-1)
                ReDim personen(j).marrname(-1) : ReDim personen(j).variname(-1)
                ReDim personen(j).berufe(-1) : ReDim personen(j).wohngen(-1)
                ReDim personen(j).relign(-1) : ReDim personen(j).ereigns(-1)
                ReDim personen(j).tel(-1) : ReDim personen(j).quel(-1)
            End If
        Next
    End Sub
#End Region
#End Region


End Class
