' Extracts a sub-tree from the first loaded family tree (personen1, familien1, locaten1) and
' writes it either as a readable list or as a GEDCOM excerpt. TeilbaumPersonen maps the selected
' record numbers to indices in personen1. TeilbaumFamilien, TeilbaumLocaten and TeilbaumNotizen
' then gather the families, places and notes those persons reference, in that order, each step
' using the previous result. Output goes through file number 1 with PrintLine, so that file must
' be open when the Ausg* methods run. The column widths laepers, laevor, laegeb, besbreit and
' ausbreit are shared fields that all layouts read.
Imports System.IO
Imports System.Text
Imports Microsoft.VisualBasic
Imports System.Math
Partial Public Class StammbVergl : Inherits System.Windows.Forms.Form

  Public Partial Structure person

    Public persname As String 'Das Persönlichkeitsmerkmal (PN); 1x
    Public vorname As String 'Das Persönlichkeitsmerkmal (GN); 1x
    Public sex As String 'Geschlecht
    Public namquel As String
    Public aliasname() As String 'Das Persönlichkeitsmerkmal (ALIA); n x
    Public nickname() As String 'Das Persönlichkeitsmerkmal (NICK); n x
    Public marrname() As String 'Das Persönlichkeitsmerkmal (MARNM); n x
    Public variname() As String 'Das Persönlichkeitsmerkmal (_NAME); n x
    ''' <summary>
    ''' Single events; their loc, locnr and notnr members are what TeilbaumLocaten and
    ''' TeilbaumNotizen collect.
    ''' </summary>
    Public gebdaten As Details 'Geburt
    Public toddaten As Details 'Tod
    Public taucdaten As Details 'christliche Taufe
    Public tauadaten As Details 'Taufe allgemein
    Public beerdaten As Details 'Beerdigung
    Public confdaten As Details 'Konfirmation
    Public emigdaten As Details 'Emigration
    Public todgrund As String 'Todesgrund 
    Public adr1 As String
    Public adrort As String
    Public adrsta As String
    Public adrplz As String
    Public adrland As String
    ''' <summary>
    ''' Repeating events; TeilbaumLocaten and TeilbaumNotizen walk these with For Each, so they must
    ''' be arrays (possibly empty) and not Nothing.
    ''' </summary>
    Public berufe() As Details 'n x
    Public wohngen() As Details 'n x
    Public relign() As Details 'n x
    Public ereigns() As Details 'n x
    Public besitz() As Details 'n x
    Public titel As String
    Public groesse As String
    Public mdcl As String
    Public email As String
    Public tel() As String
    Public quel() As String
    Public zehen As String
    Public zkinder As String
    Public fkind As String
    Public fpartner() As String

    Public notizen() As String 'Notizen zur Person, mehrzeilig, je Zeile ein Array - Eintrag

    ''' <summary>
    ''' Note numbers attached to the person itself; a 0 entry is skipped by NotizAnfuegen.
    ''' </summary>
    Public notiznr() As Integer 'Laufende Nr der Notiz
    ''' <summary>
    ''' Record number compared with StammbAusg.AuswahlPersonen in TeilbaumPersonen; it differs from
    ''' the person's index in personen1.
    ''' </summary>
    Public indi As Integer 'Laufende Nr des Betroffenen
    Public zugeord As Boolean
    Public identisch As Boolean

  End Structure

  ''' <summary>
  ''' Writes one line per child to file 1, skipping slots whose person number is 0 or below; the
  ''' printed number is the zero-based slot, so skipped slots leave gaps. Name, first name and birth
  ''' date must not be Nothing, because PadRight is called on them.
  ''' </summary>
  Public Sub AusgKinderE(ByVal fam1 As familie, ByVal personen() As person) 'Ausgabe der Kinder der Familie im StammbVergl-Format
    Dim i, kind As Integer 'Kind: Pers-Nummer
    Dim ausg As String 'Ausgabestring
    For i = 0 To fam1.kinder.Length - 1
      kind = fam1.kinder(i)
      If kind > 0 Then
        ausg = "  Kind " & CStr(i) & ": "
        ausg = ausg & personen(kind).persname.PadRight(laepers)

        ausg = ausg & personen(kind).vorname.PadRight(laevor)
        ausg = ausg & personen(kind).gebdaten.datum.PadRight(laegeb)
        PrintLine(1, ausg)
      End If
    Next
  End Sub
  ''' <summary>
  ''' Returns False at once if either family has both marriage and wedding data. Otherwise it
  ''' returns True only when SindGleichDet reports both the ehedaten pair and the hztdaten pair as
  ''' equal.
  ''' </summary>
  Public Function PruefEheHzt(ByVal f1 As familie, ByVal f2 As familie) As Boolean
    'prüft, ob bei beiden Familien nur einer der beiden Hochz.-Typen
    'gesetzt ist (hzt ist ehestif, ehe==uniehe),
    'und ob sich der Typ geändert hat, aber nur, wenn nur einer aktuell ist

    Dim letzt As Boolean 'ausgabe der letzten info
    Dim e1, hz1, e2, hz2 As Boolean

    e1 = False
    hz1 = False
    If Not f1.ehedaten.IstLeer Then 'hat f1 Ehedaten?
      e1 = True
    End If
    If Not f1.hztdaten.IstLeer Then 'hat f1 Hochz.-Daten?
      hz1 = True
    End If
    If e1 And hz1 Then 'hat f1 beide?
      Return False 'nachprüfen ist nicht möglich
    End If
    e2 = False
    hz2 = False
    If Not f2.ehedaten.IstLeer Then
      e2 = True
    End If
    If Not f2.hztdaten.IstLeer Then
      hz2 = True
    End If
    If e2 And hz2 Then 'hat f2 beide?
      Return False 'nachprüfen ist nicht möglich
    End If

    letzt = True
    If Not f1.ehedaten.SindGleichDet(f2.ehedaten) Then letzt = False
    If Not f1.hztdaten.SindGleichDet(f2.hztdaten) Then letzt = False
    Return letzt
  End Function

  ''' <summary>
  ''' Compares only the notes of two places. When they differ, it prints the place header and then
  ''' the notes side by side, numbered from 1.
  ''' </summary>
  Public Sub AusgUSchiedO(ByVal l1 As locat, ByVal l2 As locat)
    'gibt unterschiedliche Orts-Daten aus; l1/l2: zu vergleichende Orts-Terme
    Dim n1, n2, i As Integer

    If SindGleichNo(l1.notizen, l2.notizen) Then Exit Sub

    AusgLoca(l1)
    n1 = l1.notizen.Length
    n2 = l2.notizen.Length
    ' After this loop VB leaves i at Min(n1, n2), and the next two loops continue from there. With
    ' n1=3 and n2=5, notes 1–3 are printed as pairs, the second loop runs zero times, and notes 4
    ' and 5 appear with an empty left side.
    For i = 0 To Min(n1, n2) - 1
      AusgOrTeilU(l1, l2, "Notiz" & CStr(i + 1) & ":", l1.notizen(i), l2.notizen(i))
    Next
    For i = i To n1 - 1
      AusgOrTeilU(l1, l2, "Notiz" & CStr(i + 1) & ":", l1.notizen(i), "")
    Next
    For i = i To n2 - 1
      AusgOrTeilU(l1, l2, "Notiz" & CStr(i + 1) & ":", "", l2.notizen(i))
    Next
  End Sub
  ''' <summary>
  ''' Prints a blank line, then " - " and the place name padded to the combined width of the three
  ''' person columns.
  ''' </summary>
  Public Sub AusgLoca(ByVal loc As locat)
    Dim text As String

    PrintLine(1)

    ' A VB string comparison with Nothing is also true for "", so an empty name prints "(fehlt)"
    ' as well.
    If loc.name <> Nothing Then
      text = loc.name
    Else
      text = "(fehlt)"
    End If

    text = text.PadRight(laepers + laevor + laegeb)
    PrintLine(1, " - " & text)
  End Sub
  ''' <summary>
  ''' Prints two texts side by side: label padded to besbreit, left text in chunks of ausbreit
  ''' characters up to column 57, then a space, then the right chunk padded to 98. Each pass takes
  ''' up to ausbreit characters from each side and repeats until both are used up; continuation
  ''' lines get a blank label. If ausbreit were 40, a 90-character left text and a 10-character
  ''' right text would give three lines: 40/10, 40/empty, 10/empty.
  ''' </summary>
  Public Sub AusgFaTeilU(ByVal fam1 As familie, ByVal fam2 As familie, _
      ByVal beschrift As String, ByVal feld1 As String, ByVal feld2 As String)
    'gibt einen Unterschied zw Familienfeldern aus
    Dim n1, n2 As Integer 'Längen der Ausgabe-Strings; positiv bedeutet: Text muss noch ausgegeben werden
    Dim c1, c2, ausg As String 'Ausgabestrings
    Dim f1, f2 As String

    f1 = feld1
    f2 = feld2
    If f1 = Nothing Then f1 = ""
    If f2 = Nothing Then f2 = ""
    ' Line breaks are turned into padding first, so the lengths used below already include the
    ' padding spaces.
    f1 = ZeilenwechselSubst(f1)
    f2 = ZeilenwechselSubst(f2)
    n1 = f1.Length
    n2 = f2.Length
    ausg = "     " & beschrift
    ausg = ausg.PadRight(besbreit)
    Do While n1 > 0 Or n2 > 0
      If n1 > ausbreit Then
        c1 = f1.Substring(0, ausbreit)
        f1 = f1.Substring(ausbreit)
      Else
        c1 = f1
        f1 = ""
      End If
      ausg = ausg & c1
      ' The columns line up only while besbreit plus ausbreit stays at or below 57; otherwise
      ' PadRight adds nothing and the right column shifts.
      ausg = ausg.PadRight(57)
      ausg = ausg & " "
      If n2 > ausbreit Then
        c2 = f2.Substring(0, ausbreit)
        f2 = f2.Substring(ausbreit)
      Else
        c2 = f2
        f2 = ""
      End If
      ausg = ausg & c2
      ausg = ausg.PadRight(98)
      PrintLine(1, ausg)
      n1 = f1.Length
      n2 = f2.Length
      ausg = "     ".PadRight(besbreit)
    Loop
  End Sub
  ''' <summary>
  ''' Same two-column layout as AusgFaTeilU, applied to place fields; AusgUSchiedO calls it for each
  ''' note pair.
  ''' </summary>
  Public Sub AusgOrTeilU(ByVal loc1 As locat, ByVal loc2 As locat, _
      ByVal beschrift As String, ByVal feld1 As String, ByVal feld2 As String)
    'gibt einen Unterschied zw Ortsfeldern aus
    Dim n1, n2 As Integer 'Längen der Ausgabe-Strings; positiv bedeutet: Text muss noch ausgegeben werden
    Dim c1, c2, ausg As String 'Ausgabestrings
    Dim f1, f2 As String

    f1 = feld1
    f2 = feld2
    If f1 = Nothing Then f1 = ""
    If f2 = Nothing Then f2 = ""
    f1 = ZeilenwechselSubst(f1)
    f2 = ZeilenwechselSubst(f2)
    n1 = f1.Length
    n2 = f2.Length
    ausg = "     " & beschrift
    ausg = ausg.PadRight(besbreit)
    Do While n1 > 0 Or n2 > 0
      If n1 > ausbreit Then
        c1 = f1.Substring(0, ausbreit)
        f1 = f1.Substring(ausbreit)
      Else
        c1 = f1
        f1 = ""
      End If
      ausg = ausg & c1
      ausg = ausg.PadRight(57)
      ausg = ausg & " "
      If n2 > ausbreit Then
        c2 = f2.Substring(0, ausbreit)
        f2 = f2.Substring(ausbreit)
      Else
        c2 = f2
        f2 = ""
      End If
      ausg = ausg & c2
      ausg = ausg.PadRight(98)
      PrintLine(1, ausg)
      n1 = f1.Length
      n2 = f2.Length
      ausg = "     ".PadRight(besbreit)
    Loop
  End Sub

  ''' <summary>
  ''' Replaces each vbNewLine (two characters, CR+LF) with spaces reaching the next multiple of
  ''' ausbreit. The text after the break therefore starts a new chunk in the wrapping loops.
  ''' </summary>
  Public Function ZeilenwechselSubst(ByVal teil As String) As String
    'wandelt vbNewLine in Leerzeichen um, 
    'dass die Teile der Ausgabestrings 
    Dim i, a As Integer
    Dim b As String
    ZeilenwechselSubst = teil
    i = ZeilenwechselSubst.IndexOf(vbNewLine)
    Do While i >= 0
      ' Mod binds tighter than the subtraction. With ausbreit 10 and a break at index 13, 10 - 3 =
      ' 7 spaces fill indices 13–19, and the next text starts at 20. A break at an exact multiple
      ' gives a full blank chunk, and ausbreit must not be 0.
      a = (ausbreit - i Mod ausbreit)
      b = New String(" ", a)
      ZeilenwechselSubst = ZeilenwechselSubst.Substring(0, i) _
          & b & ZeilenwechselSubst.Substring(i + 2)
      i = ZeilenwechselSubst.IndexOf(vbNewLine)
    Loop
  End Function
  ''' <summary>
  ''' For each selected record number, in selection order, searches personen1 linearly for the entry
  ''' whose indi matches and stores that index. When no entry matches, the slot keeps its default 0
  ''' and so points to personen1(0).
  ''' </summary>
  Public Function TeilbaumPersonen() As Integer()
    'erzeugt den Vektor mit den im Teilstammbaum enthaltenen Personen-Nummern
    Dim i, e1, e2 As Integer
    Dim p1 As person 'Datensatz Person
    Dim teilPerson() As Integer
    ReDim teilPerson(StammbAusg.AuswahlPersonen.Length - 1)
    i = 0
    For Each e1 In StammbAusg.AuswahlPersonen
      For e2 = 0 To personen1.Length - 1
        p1 = personen1(e2)
        If p1.indi = e1 Then 'persnr ist laufende Nummer, wie Programm mit der Person umgeht
          teilPerson(i) = e2
          Exit For
        End If
      Next
      i += 1
    Next
    Return teilPerson
  End Function
  ''' <summary>
  ''' Keeps a family when at least two of its members are in teilPers: both partners, or one partner
  ''' and a child. Children alone never qualify. The resulting family indices are sorted by the
  ''' position of the family's partner in teilPers.
  ''' </summary>
  Public Function TeilbaumFamilien(ByVal teilPers() As Integer) As Integer()
    'erzeugt den Vektor mit den im Teilstammbaum enthaltenen Familien-Nummern
    'anhand der übergebenen Personenliste (je zu vergl. Stammbaum)
    Dim i, e1, enpers, laenge, ehe As Integer
    Dim p1, p2, k1 As Boolean 'Person 1 dabei usw
    Dim fami1 As familie
    Dim teilFam(), merk() As Integer
    ReDim teilFam(-1), merk(-1)
    For i = 0 To familien1.GetLength(0) - 1
      fami1 = familien1(i)
      p1 = False
      p2 = False
      k1 = False
      For Each enpers In teilPers
        ' A family with several children needs only one of them in the list to set k1.
        If enpers = fami1.part1 Then p1 = True
        If enpers = fami1.part2 Then p2 = True
        For Each e1 In fami1.kinder
          If enpers = e1 Then k1 = True
        Next
      Next
      If (p1 And p2) Or (p1 And k1) Or (p2 And k1) Then 'Teilbaum?
        laenge = teilFam.Length
        ReDim Preserve teilFam(laenge), merk(laenge)
        teilFam(laenge) = i
        ' merk records the position of partner 1 if that partner is present, otherwise the
        ' position of partner 2; in the second case p2 is necessarily set.
        For e1 = 0 To teilPers.Length - 1 'finde Person
          If p1 And teilPers(e1) = fami1.part1 Then merk(laenge) = e1
          If Not p1 And teilPers(e1) = fami1.part2 Then merk(laenge) = e1
        Next
      End If
    Next
    ' Exchange sort on merk that swaps teilFam in step. Families whose partner sits at positions 5
    ' and 2 come out in the order position 2, position 5.
    For ehe = 0 To merk.Length - 1 'sortieren
      For e1 = ehe + 1 To merk.Length - 1
        If merk(ehe) > merk(e1) Then
          enpers = merk(ehe)
          merk(ehe) = merk(e1)
          merk(e1) = enpers
          laenge = teilFam(ehe)
          teilFam(ehe) = teilFam(e1)
          teilFam(e1) = laenge
        End If
      Next
    Next
    Return teilFam
  End Function
  ''' <summary>
  ''' Collects distinct place numbers from every event of the sub-tree persons and then from the
  ''' divorce, marriage and wedding data of the sub-tree families. The result keeps first-seen
  ''' order.
  ''' </summary>
  Public Function TeilbaumLocaten( _
      ByVal teilPers() As Integer, ByVal teilFami() As Integer) As Integer()
    Dim fam1 As familie
    Dim i, pers As Integer
    Dim pers1 As person
    Dim teilLoca(-1) As Integer

    For i = 0 To teilPers.GetLength(0) - 1
      pers = teilPers(i)
      pers1 = personen1(pers)

      teilLoca = LocatAnfuegen(teilLoca, pers1.gebdaten)
      teilLoca = LocatAnfuegen(teilLoca, pers1.toddaten)
      teilLoca = LocatAnfuegen(teilLoca, pers1.taucdaten)
      teilLoca = LocatAnfuegen(teilLoca, pers1.tauadaten)
      teilLoca = LocatAnfuegen(teilLoca, pers1.beerdaten)
      teilLoca = LocatAnfuegen(teilLoca, pers1.emigdaten)
      teilLoca = LocatAnfuegen(teilLoca, pers1.confdaten)
      For Each det As Details In pers1.berufe
        teilLoca = LocatAnfuegen(teilLoca, det)
      Next
      For Each det As Details In pers1.wohngen
        teilLoca = LocatAnfuegen(teilLoca, det)
      Next
      For Each det As Details In pers1.relign
        teilLoca = LocatAnfuegen(teilLoca, det)
      Next
      For Each det As Details In pers1.ereigns
        teilLoca = LocatAnfuegen(teilLoca, det)
      Next
      For Each det As Details In pers1.besitz
        teilLoca = LocatAnfuegen(teilLoca, det)
      Next
    Next

    For i = 0 To teilFami.GetLength(0) - 1
      pers = teilFami(i)
      fam1 = familien1(pers)

      teilLoca = LocatAnfuegen(teilLoca, fam1.divdaten)
      teilLoca = LocatAnfuegen(teilLoca, fam1.ehedaten)
      teilLoca = LocatAnfuegen(teilLoca, fam1.hztdaten)
    Next
    Return teilLoca
  End Function
  ''' <summary>
  ''' Appends det.locnr unless the detail has no place text, has number 0, or the number is already
  ''' listed. ReDim Preserve allocates a new array, so callers must use the returned array.
  ''' </summary>
  Public Function LocatAnfuegen(ByVal locat() As Integer, _
      ByVal det As Details) As Integer()
    Dim teilLocat, neuLocat As Integer

    If det.loc = Nothing Then Return locat
    If det.loc.Length = 0 Then Return locat
    If det.locnr = 0 Then Return locat
    For Each teilLocat In locat
      If teilLocat = det.locnr Then Return locat
    Next

    'Ort noch nicht vorhanden, also hinzu:
    neuLocat = locat.Length
    ReDim Preserve locat(neuLocat)
    locat(neuLocat) = det.locnr
    Return locat
  End Function
  ''' <summary>
  ''' Gathers note numbers from persons (own notes and each event), then families, then the places
  ''' in teilLoca. Unlike places, notes are not deduplicated, so a shared note can appear several
  ''' times; TeilbaumGedcom only tests membership, so duplicates do not change its output.
  ''' </summary>
  Public Function TeilbaumNotizen(ByVal teilPers() As Integer, _
      ByVal teilFami() As Integer, ByVal teilLoca() As Integer) As Integer()
    Dim fam1 As familie
    Dim i, pers As Integer
    Dim loc1 As locat
    Dim pers1 As person
    Dim teilNoti(-1), ein As Integer

    For i = 0 To teilPers.GetLength(0) - 1
      pers = teilPers(i)
      pers1 = personen1(pers)
      For Each ein In pers1.notiznr
        teilNoti = NotizAnfuegen(teilNoti, ein)
      Next

      For Each ein In pers1.gebdaten.notnr
        teilNoti = NotizAnfuegen(teilNoti, ein)
      Next
      For Each ein In pers1.toddaten.notnr
        teilNoti = NotizAnfuegen(teilNoti, ein)
      Next
      For Each ein In pers1.taucdaten.notnr
        teilNoti = NotizAnfuegen(teilNoti, ein)
      Next
      For Each ein In pers1.tauadaten.notnr
        teilNoti = NotizAnfuegen(teilNoti, ein)
      Next
      For Each ein In pers1.beerdaten.notnr
        teilNoti = NotizAnfuegen(teilNoti, ein)
      Next
      For Each ein In pers1.emigdaten.notnr
        teilNoti = NotizAnfuegen(teilNoti, ein)
      Next
      For Each ein In pers1.confdaten.notnr
        teilNoti = NotizAnfuegen(teilNoti, ein)
      Next
      For Each det As Details In pers1.berufe
        For Each ein In det.notnr
          teilNoti = NotizAnfuegen(teilNoti, ein)
        Next
      Next
      For Each det As Details In pers1.wohngen
        For Each ein In det.notnr
          teilNoti = NotizAnfuegen(teilNoti, ein)
        Next
      Next
      For Each det As Details In pers1.relign
        For Each ein In det.notnr
          teilNoti = NotizAnfuegen(teilNoti, ein)
        Next
      Next
      For Each det As Details In pers1.ereigns
        For Each ein In det.notnr
          teilNoti = NotizAnfuegen(teilNoti, ein)
        Next
      Next
      For Each det As Details In pers1.besitz
        For Each ein In det.notnr
          teilNoti = NotizAnfuegen(teilNoti, ein)
        Next
      Next
    Next

    For i = 0 To teilFami.GetLength(0) - 1
      pers = teilFami(i)
      fam1 = familien1(pers)
      For Each ein In fam1.notiznr
        teilNoti = NotizAnfuegen(teilNoti, ein)
      Next

      For Each ein In fam1.divdaten.notnr
        teilNoti = NotizAnfuegen(teilNoti, ein)
      Next
      For Each ein In fam1.ehedaten.notnr
        teilNoti = NotizAnfuegen(teilNoti, ein)
      Next
      For Each ein In fam1.hztdaten.notnr
        teilNoti = NotizAnfuegen(teilNoti, ein)
      Next
    Next
    For i = 0 To teilLoca.GetLength(0) - 1
      ' Here pers holds a place index into locaten1, not a person.
      pers = teilLoca(i)
      loc1 = locaten1(pers)
      For Each ein In loc1.notiznr
        teilNoti = NotizAnfuegen(teilNoti, ein)
      Next
    Next
    Return teilNoti
  End Function

  ''' <summary>
  ''' Appends neuNotiz without checking for duplicates; 0 means no note and is ignored. The returned
  ''' array replaces the caller's one.
  ''' </summary>
  Public Function NotizAnfuegen(ByVal notizen() As Integer, ByVal neuNotiz As Integer) As Integer()
    Dim neuPerson As Integer

    If neuNotiz = 0 Then Return notizen

    'Notiz hinzu:
    neuPerson = notizen.Length
    ReDim Preserve notizen(neuPerson)
    notizen(neuPerson) = neuNotiz
    Return notizen
  End Function
  ''' <summary>
  ''' Writes the readable sub-tree list, overwriting the file named in tbDiffDatei. The name columns
  ''' must be sized before any person line is printed.
  ''' </summary>
  Public Sub TeilbaumListe(ByVal teilPers() As Integer, ByVal teilFami() As Integer)
    'listet alle Personen und deren Lebensdaten, familien ohne Einzelheiten

    FileOpen(1, tbDiffDatei.Text, OpenMode.Output, OpenAccess.Write)
    PrintLine(1, "Personenliste des Teilstammbaumes aus " & tbGedDatei1.Text)
    PrintLine(1, "erzeugt am " & Today)
    PrintLine(1, "Anzahl Personen: " & teilPers.Length.ToString)
    PrintLine(1, "Anzahl Familien: " & teilFami.Length.ToString)
    PrintLine(1)
    laepers = 0
    laevor = 0
    Dim laenge As Integer
    Dim pers As Integer
    Dim persDat As person
    For Each pers In teilPers
      persDat = personen1(pers)
      laenge = persDat.persname.Length
      If laenge > laepers Then laepers = laenge
      laenge = persDat.vorname.Length
      If laenge > laevor Then laevor = laenge
    Next
    ' Each width is the longest name or first name in the sub-tree plus 2 spaces of gap. laegeb is
    ' not set here, so its current value is used.
    laepers = laepers + 2
    laevor = laevor + 2
    For Each pers In teilPers
      AusgTeilPers(personen1(pers))
    Next

    PrintLine(1)

    For Each pers In teilFami
      AusgTeilFam(familien1(pers))
    Next

    FileClose(1)
  End Sub
  ''' <summary>
  ''' Prints name, first name and birth date in the shared columns. It then prints each field in
  ''' which the person differs from personen1(0), compared through datStru with empty families on
  ''' both sides.
  ''' </summary>
  Public Sub AusgTeilPers(ByVal pers As person)
    'listet alle Personen und deren Lebensdaten, familien ohne Einzelheiten

    Dim i As Integer
    Dim d1, d2 As datStru
    Dim ausg, alles() As String

    ausg = pers.persname
    ausg = ausg.PadRight(laepers)
    ausg = ausg & pers.vorname
    ausg = ausg.PadRight(laepers + laevor)
    ausg = ausg & pers.gebdaten.datum
    PrintLine(1, ausg)

    d1 = New datStru(pers, New familie)
    d2 = New datStru(personen1(0), New familie)
    alles = d1.Unterschiede(d2)
    ' Unterschiede returns a flat array of triples that AusgEinzUntersch consumes; its length must
    ' be a multiple of 3.
    For i = 0 To alles.Length - 1 Step 3
      AusgEinzUntersch(alles(i), alles(i + 1), alles(i + 2))
    Next
  End Sub
  ''' <summary>
  ''' Prints "partner1 oo partner2" with each half padded to the name columns; a missing partner
  ''' (number 0 or below) leaves a blank half. Then come the children and the family's differences
  ''' from familien1(0).
  ''' </summary>
  Public Sub AusgTeilFam(ByVal fam As familie)
    'listet alle Familien und deren Daten

    Dim d1, d2 As datStru
    Dim ausg, alles() As String
    Dim pers As person
    Dim i As Integer

    i = fam.part1
    If i > 0 Then
      pers = personen1(i)
      ausg = pers.persname
      ausg = ausg.PadRight(laepers)
      ausg = ausg & pers.vorname
    Else
      ausg = ""
    End If
    ausg = ausg.PadRight(laepers + laevor)

    i = fam.part2
    Dim ausg2 As String = ""
    If i > 0 Then
      pers = personen1(i)
      ausg2 = ausg2 & pers.persname
      ausg2 = ausg2.PadRight(laepers)
      ausg2 = ausg2 & pers.vorname
    Else
      ausg2 = ""
    End If
    ausg2 = ausg2.PadRight(laepers + laevor)

    PrintLine(1, ausg & " oo " & ausg2)
    AusgKinderE(fam, personen1)
    ' Both sides use personen1(0) as the person, so the person part is identical and the
    ' differences come from the family records.
    d1 = New datStru(personen1(0), fam)
    d2 = New datStru(personen1(0), familien1(0))
    alles = d1.Unterschiede(d2)
    For i = 0 To alles.Length - 1 Step 3
      AusgEinzUntersch(alles(i), alles(i + 1), alles(i + 2))
    Next
  End Sub
  ''' <summary>
  ''' Runs the export twice. The first pass only builds the map from old to new identifiers; if the
  ''' GEDCOM file cannot be opened it returns Nothing and nothing is written. The second pass writes
  ''' the excerpt using that map.
  ''' </summary>
  Public Sub TeilbaumGedcom(ByVal teilFami() As Integer, ByVal teilLoca() As Integer, ByVal teilNoti() As Integer)
    'gibt Auszug aus gedcom-Datei (tbGedDatei1) nach tbDiffGed aus. 
    Dim altSchl As Hashtable 'alt: Schlüs, neu: Schlüsselwert

    altSchl = TeilbaumGedcom(teilFami, teilLoca, teilNoti, Nothing)
    If altSchl Is Nothing Then Exit Sub

    'zweiter Lauf mit den neuen Lfd-Nr
    TeilbaumGedcom(teilFami, teilLoca, teilNoti, altSchl)

  End Sub
  ''' <summary>
  ''' altSchl Nothing means the counting pass; otherwise this is the writing pass. The source file
  ''' is read line by line, and a decision made on a level-0 line applies to all following lines
  ''' until the next level-0 line.
  ''' </summary>
  Public Function TeilbaumGedcom(ByVal teilFami() As Integer, ByVal teilLoca() As Integer, ByVal teilNoti() As Integer, _
          ByVal altSchl As Hashtable) As Hashtable
    'gibt Auszug aus gedcom-Datei (tbGedDatei1) nach tbDiffGed aus. 
    Dim letzt As Boolean
    Dim personen() As Integer = StammbAusg.AuswahlPersonen
    Dim pnr, neuSchl As String 'Personen-, neue Nummer 
    Dim inr, fnr, lnr, nnr As Integer ' Laufende Nr Pers, Fami, Locat, Note
    Dim gedLines As StreamReader 'Sätze einlesen
    Dim datei As String = tbGedDatei1.Text
    Dim passt As Boolean 'passt FAMS (Familien-Verzweigung)
    Dim teil As String
    Dim listNr As Integer
    Dim satzNr As Integer
    Dim neuSchlL As Hashtable 'alt: Schlüs, neu: Schlüsselwert

    Try
      gedLines = New StreamReader(datei, System.Text.Encoding.Default)
    Catch ex As Exception
      MsgBox("Öffnen Gedcom-Datei '" & datei & "'", MsgBoxStyle.OkOnly, "Fehler ")
      Return Nothing
    End Try
    If Not altSchl Is Nothing Then
      FileOpen(1, tbDiffGed.Text, OpenMode.Output, OpenAccess.Write)
    End If

    letzt = True
    inr = 0
    fnr = 0
    lnr = 0
    nnr = 0
    neuSchlL = New Hashtable
    teil = gedLines.ReadLine
    Do While teil IsNot Nothing 'Job durchführen
      '0 @I133794@ INDI kann "0 @I13045@ INDI 234" sein
      If teil.StartsWith("0 ") Then
        letzt = True
        pnr = GibIdentFeld(teil, True)
        If pnr <> Nothing Then
          satzNr = Zahl(pnr)
          letzt = False
          If pnr.StartsWith("@I") Then
            ' Persons are checked against the selected record numbers directly, while families,
            ' places and notes are checked against the collected lists.
            For Each listNr In personen
              If listNr = satzNr Then letzt = True
            Next
          End If
          If pnr.StartsWith("@F") Then
            For Each listNr In teilFami
              If listNr = satzNr Then letzt = True
            Next
          End If
          If pnr.StartsWith("@L") Then
            For Each listNr In teilLoca
              If listNr = satzNr Then letzt = True
            Next
          End If
          If pnr.StartsWith("@N") Then
            For Each listNr In teilNoti
              If listNr = satzNr Then letzt = True
            Next
          End If
          If letzt Then
            If altSchl Is Nothing Then
              'pruefen, ob Schlüss existiert
              If pnr.StartsWith("@I") Then
                ' Each kind has its own counter, so new identifiers are numbered 1, 2, … per kind
                ' in file order. With included records @I5@, @F2@, @I9@ the map becomes @I5@→@I1@,
                ' @F2@→@F1@, @I9@→@I2@.
                inr = inr + 1
              End If
              If pnr.StartsWith("@F") Then
                fnr = fnr + 1
              End If
              If pnr.StartsWith("@L") Then
                lnr = lnr + 1
              End If
              If pnr.StartsWith("@N") Then
                nnr = nnr + 1
              End If
              neuSchl = SchluesselAufbauen(pnr, inr, fnr, lnr, nnr)
              ' Hashtable.Add throws on a duplicate key, so each identifier must head only one
              ' level-0 record.
              neuSchlL.Add(pnr, neuSchl)
            End If

          End If
        End If
      End If
      ' Writing pass, only for lines of included records. A FAMS, FAMC, HUSB or WIFE line is
      ' dropped when its target is not in the map. Any line whose first identifier is in the map
      ' is written with the new identifier. "1 FAMS @F7@" with @F7@ excluded is dropped, and "1
      ' FAMS @F2@" becomes "1 FAMS @F1@".
      If Not altSchl Is Nothing And letzt Then 'FAMS, HUSB, WIFE
        pnr = GibIdentFeld(teil, False)
        passt = False
        If pnr <> Nothing Then
          If teil.StartsWith("1 FAMS ") Then passt = True
          If teil.StartsWith("1 FAMC ") Then passt = True
          If teil.StartsWith("1 HUSB ") Then passt = True
          If teil.StartsWith("1 WIFE ") Then passt = True
          If altSchl.ContainsKey(pnr) Then
            passt = False
            teil = teil.Replace(pnr, altSchl(pnr))
          End If
        End If
        If Not passt Then
          'noch nicht gefunden oder nicht dazu gehörig, FAMS ausfiltern
          PrintLine(1, teil)
        End If
      End If
      teil = gedLines.ReadLine
    Loop

    If Not altSchl Is Nothing Then FileClose(1)
    gedLines.Close()
    Return neuSchlL
  End Function
  Public Function GibIdentFeld(ByVal zeile As String, ByVal gesamt As Boolean) As String
    'gesamt: Satz 0:
    'FALSE: nicht mit "0" anfangen, Wert "LFD-Nr." stehenlassen
    Dim lfd, i, laeng, la2 As Integer
    Dim teil As String
    teil = zeile.Trim 'führende Leerzeichen abwerfen
    laeng = teil.Length
    If gesamt Then
      If teil.StartsWith("0 @I") And teil.EndsWith("@ INDI") Then
        Return teil.Substring(2, laeng - 7)
      ElseIf teil.StartsWith("0 @F") And teil.EndsWith("@ FAM") Then
        Return teil.Substring(2, laeng - 6)
      ElseIf teil.StartsWith("0 @L") And teil.EndsWith("@ _LOC") Then
        Return teil.Substring(2, laeng - 7)
      ElseIf teil.StartsWith("0 @N") And teil.EndsWith("@ NOTE") Then
        Return teil.Substring(2, laeng - 7)
      End If
    End If

    i = zeile.IndexOf("@")
    If i < 0 Then Return Nothing
    la2 = zeile.IndexOf("@", i + 1)
    If la2 < 0 Then Return Nothing
    laeng = la2 - i + 1
    teil = zeile.Substring(i, laeng)
    lfd = Zahl(teil) 'Laufende Nummer 
    ' An identifier whose Zahl value is 0 is treated as absent, as is a line without two @ signs.
    If lfd = 0 Then Return Nothing 'führende Nullen bei Zahl verhindert, steht sonst 0
    Return teil
  End Function

  Public Function SchluesselAufbauen(ByVal ident As String, ByVal lfdI As Integer, ByVal lfdF As Integer, _
          ByVal lfdL As Integer, ByVal lfdN As Integer) As String
    Dim lfd As Integer
    If ident.StartsWith("@I") Then lfd = lfdI
    If ident.StartsWith("@F") Then lfd = lfdF
    If ident.StartsWith("@L") Then lfd = lfdL
    If ident.StartsWith("@N") Then lfd = lfdN

    Dim neuSchl As String
    neuSchl = ident.Substring(0, 2) & lfd.ToString & "@"
    Return neuSchl
  End Function
End Class
