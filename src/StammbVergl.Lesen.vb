' Reads a GEDCOM genealogy file line by line and turns its INDI, FAM, NOTE and _LOC records into
' person, familie, notiz and locat entries for the StammbVergl form. Lesen runs as one of two
' passes, chosen by whether personen is Nothing. The counting pass writes record counts and
' per-record maxima into anzahlen. The processing pass uses those maxima to size each record's
' inner arrays and fills the caller's arrays. A record is built in a local variable while its
' lines are read, and it is stored when the next level-0 line arrives. Tag lines go to helpers
' such as AktS and AktF, which mark the line as known and set a field or report a repeat; unknown
' lines go to UndefAnfueg. Hard errors end up in lesfehler, and numbering gaps end up in leswarnen
' through WarnungAusbereiten.
Imports System.IO

Partial Public Class StammbVergl : Inherits Form
#Region "Lesen"
    ''' <summary>
    ''' Returns False if the file cannot be opened or a record number below 1 occurs, otherwise
    ''' True. The caller first calls with personen Nothing so anzahlen gets filled, then allocates
    ''' the arrays and calls again. Records are stored from index 1 on, so each array needs one slot
    ''' more than its count.
    ''' </summary>
    Public Function Lesen(ByVal dateiname As String, ByVal anzahlen As Integer(), ByVal personen As person(), ByVal familien As familie(), ByVal notizen As notiz(), ByVal locats As locat()) As Boolean
        '------------------
        'Datei einlesen
        '------------------
        lesfehler = ""
        leswarnen = ""
        Dim gedFile As StreamReader
        Try
            ' If opening fails, the function returns before the wait cursor is set, and lesfehler
            ' names the file.
            gedFile = New StreamReader(dateiname, System.Text.Encoding.Default)
        Catch ex As Exception
            lesfehler = "Öffnen Gedcom-Datei '" + dateiname + "'"
            Return False
        End Try

        ' In processing mode anzahlen must already hold the counting pass results: index 1 and 2
        ' size a person, index 8 and 9 size a family.
        Dim lesmodus As Modus
        If personen Is Nothing Then
            lesmodus = Modus.zaehlen
        Else
            lesmodus = Modus.verarb
            ' Slot 0 gets an empty record, because the first record read is stored at index 1.
            personen(0) = New person(anzahlen(1), anzahlen(2))
            familien(0) = New familie(anzahlen(8), anzahlen(9))
        End If

        ' The plain flags mark a record number below 1, which is an error. The "a" flags mark a
        ' number that breaks the 1, 2, 3 sequence, which only raises a warning.
        Dim fehlP, fehlPa, fehlF, fehlFa, fehlN, fehlNa, fehlL, fehlLa As Boolean
        fehlP = False : fehlPa = False : fehlF = False : fehlFa = False
        fehlN = False : fehlNa = False : fehlL = False : fehlLa = False

        ' These report lists are reset to empty at the start of every call, so each pass collects
        ' its own unknown and duplicate lines.
        undef = New String() {}
        undefAnz = New Integer() {}
        undefBez = New String() {}
        doppel = New String() {}


        ' The wait cursor is reset after the file is closed, just before the result is worked out.
        Cursor = Cursors.WaitCursor
        Dim inPerson, inFamilie, inNotiz, inOrt As Boolean
        inPerson = False : inFamilie = False : inNotiz = False : inOrt = False
        Dim inWohnsitz, inEreignis, inName, inBeruf, inReligion, inBesitz, inAdresse As Boolean
        Dim zeileBekannt, bekannt As Boolean

        Dim zeile, inhalt As String
        Dim laeng As Integer
        Dim schraegPos As Integer
        Dim persnr, famnr, famPers, notinr, locnr As Integer
        Dim akt As Aktion



        '------------------
        'Zählung Personen
        '------------------
        Dim anzpers As Integer = 0
        ' Each counter is raised when its record's header is read, so during the record it is also
        ' the array index where that record will be stored.
        Dim anzfami As Integer = 0
        Dim anznote As Integer = 0
        Dim anzlocs As Integer = 0
        ' These maxima are taken over all records, and only in the counting pass; they become the
        ' inner array sizes for the processing pass.
        Dim maxPersNotiz As Integer = 0
        Dim maxPersFams As Integer = 0
        Dim maxFamNotiz As Integer = 0
        Dim maxFamKinder As Integer
        Dim anzFams, anzPersNotiz, anzKinder, anzFamNotiz As Integer

        Dim persd As person
        Dim famd As familie
        Dim noted As notiz
        Dim locd As locat

        ' Record key such as "@I12@"; it is passed with every duplicate or unknown line so the
        ' report can name the record.
        Dim schlDetail As String = ""

        ' Holds the first MARR's data once a second MARR shows up in the same family.
        Dim det As Details = New Details(True)

        zeile = gedFile.ReadLine
        While zeile IsNot Nothing
            ' Level-1 CONT and CONC lines are left untrimmed so spaces at the edges of note text
            ' survive. All other lines are trimmed, including level-3 CONT.
            If zeile.StartsWith("1 CONT ") Then
            ElseIf zeile.StartsWith("1 CONC ") Then
            Else
                zeile = zeile.Trim()
            End If
            laeng = zeile.Length
            ' A level-0 line ends the current record. It must be stored before the header checks
            ' below replace persd, famd, noted or locd with a new record.
            If zeile.StartsWith("0 ") Then
                If inPerson And lesmodus = Modus.verarb Then
                    personen(anzpers) = persd
                End If
                If inPerson And lesmodus = Modus.zaehlen Then
                    If anzPersNotiz > maxPersNotiz Then maxPersNotiz = anzPersNotiz
                    If anzFams > maxPersFams Then maxPersFams = anzFams
                End If
                ' Marriage data is settled before the family is stored below, so the stored
                ' record holds it. det is only filled when a family has a second MARR.
                If inFamilie And Not det.IstLeer() Then
                    If Not famd.ehedaten.IstLeer() Then
                        DoppelAnfueg("1 MARR", " @F" + famd.fami.ToString() + "@")
                    Else
                        If famd.hztdaten.typ.ToUpper() = "CIVIL" And det.typ.ToUpper() = "RELI" Then
                            famd.ehedaten = famd.hztdaten
                            famd.hztdaten = det
                        Else
                            famd.ehedaten = det
                        End If
                    End If
                    ' det is cleared so the next family starts without a held-back MARR.
                    det = New Details(True)
                End If
                If inFamilie And lesmodus = Modus.verarb Then
                    familien(anzfami) = famd
                End If
                If inFamilie And lesmodus = Modus.zaehlen Then
                    If anzKinder > maxFamKinder Then maxFamKinder = anzKinder
                    If anzFamNotiz > maxFamNotiz Then maxFamNotiz = anzFamNotiz
                End If
                If inNotiz And lesmodus = Modus.verarb Then
                    notizen(anznote) = noted
                End If
                If inOrt And lesmodus = Modus.verarb Then
                    locats(anzlocs) = locd
                End If
                ' All context flags and the current event are cleared, so level-1 and level-2
                ' lines of the next record cannot attach to the previous one.
                inPerson = False : inFamilie = False : inNotiz = False : inOrt = False
                inWohnsitz = False : inEreignis = False : inName = False : inBeruf = False
                inReligion = False : inBesitz = False : inAdresse = False
                akt = Aktion.kei
                schlDetail = ""
            End If
            zeileBekannt = False
            ' Example "0 @I12@ INDI": the length is 12, so Substring(4, 2) gives "12". The six
            ' characters "@ INDI" and the four of "0 @I" are cut off.
            If zeile.StartsWith("0 @I") And zeile.EndsWith("@ INDI") Then
                zeileBekannt = True
                inhalt = zeile.Substring(4, laeng - 10)
                persnr = Nummer(inhalt)
                If persnr < 1 Then fehlP = True
                ' Records are stored by their position in the file, not by their number. A gap or
                ' a reordering therefore only sets the warning flag, and persd.indi keeps the
                ' number from the file.
                If persnr <> anzpers + 1 Then fehlPa = True
                anzpers += 1
                inPerson = True : anzPersNotiz = 0 : anzFams = 0
                persd = New person(anzahlen(1), anzahlen(2))
                persd.indi = persnr
                schlDetail = "@I" + CStr(persnr) + "@"
            End If
            If zeile.StartsWith("0 @F") And zeile.EndsWith("@ FAM") Then
                zeileBekannt = True
                ' "0 @F7@ FAM" has length 10, so Substring(4, 1) gives "7".
                inhalt = zeile.Substring(4, laeng - 9)
                famnr = Nummer(inhalt)
                If famnr < 1 Then fehlF = True
                If famnr <> anzfami + 1 Then fehlFa = True
                anzfami += 1
                inFamilie = True : anzFamNotiz = 0 : anzKinder = 0
                famd = New familie(anzahlen(8), anzahlen(9))
                famd.fami = famnr
                schlDetail = "@F" + CStr(famnr) + "@"
            End If
            If zeile.StartsWith("0 @N") And zeile.EndsWith("@ NOTE") Then
                zeileBekannt = True
                inhalt = zeile.Substring(4, laeng - 10)
                If inhalt.StartsWith("I") Then inhalt = inhalt.Substring(1)
                notinr = Nummer(inhalt)
                If notinr < 1 Then fehlN = True
                If notinr <> anznote + 1 Then fehlNa = True
                anznote += 1
                inNotiz = True
                noted = New notiz
                noted.noti = notinr
                schlDetail = "@N" + CStr(notinr) + "@"
            End If
            If zeile.StartsWith("0 @L") And zeile.EndsWith("@ _LOC") Then
                zeileBekannt = True
                inhalt = zeile.Substring(4, laeng - 10)
                If inhalt.StartsWith("I") Then inhalt = inhalt.Substring(1)
                locnr = Nummer(inhalt)
                If locnr < 1 Then fehlL = True
                If locnr <> anzlocs + 1 Then fehlLa = True
                anzlocs += 1
                inOrt = True
                locd = New locat
                ' The notes array starts empty so that AktA in the place block has an array to
                ' work on.
                locd.notizen = New String() {}
                locd.loci = locnr
                schlDetail = "@L" + CStr(locnr) + "@"
            End If

            'andere 0-Zeilen
            If zeile = "0 HEAD" Then zeileBekannt = True
            If zeile = "0 TRLR" Then zeileBekannt = True
            If zeile = "0 _TASK" Then zeileBekannt = True
            If zeile.StartsWith("0 @S") And zeile.EndsWith("@ SOUR") Then zeileBekannt = True
            If zeile.StartsWith("0 @SUB") And zeile.EndsWith("@ SUBM") Then zeileBekannt = True
            ' A level-0 line that matched none of the known record headers is reported with no
            ' event and no record key.
            If zeile.StartsWith("0 ") And zeileBekannt = False Then UndefAnfueg(zeile, Aktion.kei, "")


            '------------------
            '-1- Personen-Zeilen
            '------------------
            If inPerson Then
                ' A level-1 line starts a new context. The sub-flags and akt are cleared so that
                ' the following level-2 lines attach only to this line's tag.
                If zeile.StartsWith("1 ") Then inWohnsitz = False : inEreignis = False : inName = False : inBeruf = False : inReligion = False : inBesitz = False : inAdresse = False : akt = Aktion.kei
                bekannt = False
                ' The header line runs through this block too, since inPerson was just set; this
                ' keeps it from being reported as unknown.
                If zeile.StartsWith("0 @I") And zeile.EndsWith("@ INDI") Then bekannt = True
                If zeile.StartsWith("1 _UID ") Then bekannt = True
                If zeile = "2 PLAC" Then bekannt = True
                If zeile.StartsWith("2 SURN ") Then bekannt = True
                If zeile.StartsWith("2 GIVN ") Then bekannt = True
                ' The NAME variants must be tested before the plain "1 NAME ", because every one
                ' of them also starts with "1 NAME ".
                If zeile.StartsWith("1 NAME VARIATION ") Then
                    AktA(bekannt, persd.variname, zeile, 17, lesmodus)
                ElseIf zeile.StartsWith("1 NAME marr. ") Then
                    AktA(bekannt, persd.marrname, zeile, 13, lesmodus)
                ElseIf zeile.StartsWith("1 NAME a.k.a. ") Then
                    AktA(bekannt, persd.aliasname, zeile, 14, lesmodus)
                ElseIf zeile.StartsWith("1 NAME ") Then
                    bekannt = True
                    inName = True
                    akt = Aktion.Nam
                    ' Example "1 NAME John /Smith/": the slash is at 12; with the slashes removed
                    ' the line is "1 NAME John Smith", so persname is "Smith" and the first 12
                    ' characters, trimmed, leave vorname "John". Without a slash the whole text
                    ' is the given name.
                    schraegPos = zeile.IndexOf("/")
                    ' Without a slash, the split point is the end of the line, so the whole text
                    ' ends up in vorname.
                    If schraegPos < 0 Then schraegPos = zeile.Length
                    zeile = zeile.Replace("/", "").Trim()
                    ' Example "1 NAME John /": the slash is at 12, but "1 NAME John" has only 11
                    ' characters. One space is added so Substring(12) gives "" and does not throw.
                    If zeile.Length < schraegPos Then zeile = zeile + " "
                    AktS(bekannt, persd.persname, zeile, schraegPos, schlDetail)
                    zeile = zeile.Substring(0, schraegPos).Trim()
                    ' Example "1 NAME /Smith/": the slash is at 7 and the trimmed prefix "1 NAME"
                    ' has 6 characters. After the padding, vorname becomes "", and then " ".
                    If zeile.Length < 7 Then zeile = zeile + " "
                    AktS(bekannt, persd.vorname, zeile, 7, schlDetail)
                    ' In Visual Basic, comparing a string with Nothing also matches "", so an
                    ' empty name part is replaced by a single space too.
                    If persd.vorname = Nothing Then
                        persd.vorname = " "
                    End If
                    If persd.persname = Nothing Then
                        persd.persname = " "
                    End If
                End If
                If zeile.StartsWith("1 SEX ") Then AktS(bekannt, persd.sex, zeile, 6, schlDetail)
                If zeile.StartsWith("1 ALIA ") Then AktA(bekannt, persd.aliasname, zeile, 7, lesmodus)
                If zeile.StartsWith("1 BIRT") Then AktH(bekannt, persd.gebdaten, zeile, 6, schlDetail)
                If zeile.StartsWith("1 DEAT") Then AktH(bekannt, persd.toddaten, zeile, 6, schlDetail)
                If zeile.StartsWith("1 CHR") Then AktH(bekannt, persd.taucdaten, zeile, 5, schlDetail)
                If zeile.StartsWith("1 BAPM") Then AktH(bekannt, persd.tauadaten, zeile, 6, schlDetail)
                If zeile.StartsWith("1 BURI") Then AktH(bekannt, persd.beerdaten, zeile, 6, schlDetail)
                If zeile.StartsWith("1 CONF") Then AktH(bekannt, persd.confdaten, zeile, 6, schlDetail)
                If zeile.StartsWith("1 EMIG") Then AktH(bekannt, persd.emigdaten, zeile, 6, schlDetail)
                If zeile.StartsWith("1 ADDR") Then AktB(bekannt, inAdresse, zeile, schlDetail)
                If zeile.StartsWith("1 OCCU") Then AktD(bekannt, inBeruf, persd.berufe, zeile, 6, schlDetail)
                If zeile.StartsWith("1 RESI") Then AktD(bekannt, inWohnsitz, persd.wohngen, zeile, 6, schlDetail)
                If zeile.StartsWith("1 RELI") Then AktD(bekannt, inReligion, persd.relign, zeile, 6, schlDetail)
                If zeile.StartsWith("1 EVEN") Then AktD(bekannt, inEreignis, persd.ereigns, zeile, 6, schlDetail)
                If zeile.StartsWith("1 PROP") Then AktD(bekannt, inBesitz, persd.besitz, zeile, 6, schlDetail)
                ' akt records which event is open, so later level-2 DATE, PLAC or AGE lines are
                ' routed by AktU to that event.
                If zeile.StartsWith("1 BIRT") Then akt = Aktion.Geb
                If zeile.StartsWith("1 DEAT") Then akt = Aktion.Tod
                If zeile.StartsWith("1 CHR") Then akt = Aktion.Tac
                If zeile.StartsWith("1 BAPM") Then akt = Aktion.Taa
                If zeile.StartsWith("1 BURI") Then akt = Aktion.Bee
                If zeile.StartsWith("1 CONF") Then akt = Aktion.Knf
                If zeile.StartsWith("1 EMIG") Then akt = Aktion.Emi
                If zeile.StartsWith("1 ADDR") Then akt = Aktion.Adr
                If zeile.StartsWith("1 OCCU") Then akt = Aktion.Occ
                If zeile.StartsWith("1 RESI") Then akt = Aktion.Woh
                If zeile.StartsWith("1 RELI") Then akt = Aktion.Rel
                If zeile.StartsWith("1 EVEN") Then akt = Aktion.Eig
                If zeile.StartsWith("1 PROP") Then akt = Aktion.Pro
                If zeile.StartsWith("1 TITL ") Then AktS(bekannt, persd.titel, zeile, 7, schlDetail)
                If zeile.StartsWith("1 NMR ") Then AktS(bekannt, persd.zehen, zeile, 6, schlDetail)
                If zeile.StartsWith("1 NCHI ") Then AktS(bekannt, persd.zkinder, zeile, 7, schlDetail)
                If zeile.StartsWith("1 _HEIG ") Then AktS(bekannt, persd.groesse, zeile, 8, schlDetail)
                If zeile.StartsWith("1 _MDCL ") Then AktS(bekannt, persd.mdcl, zeile, 8, schlDetail)
                If zeile.StartsWith("1 EMAIL ") Then AktS(bekannt, persd.email, zeile, 8, schlDetail)

                ' Person lines pass persd together with a fresh familie, and the family block
                ' below does the reverse. akt and the UnterAkt value tell AktU which field to
                ' fill.
                If zeile.StartsWith("2 DATE ") Then AktU(bekannt, persd, New familie, akt, UnterAkt.Datum, zeile, 7, schlDetail)
                If zeile.StartsWith("2 PLAC ") Then AktU(bekannt, persd, New familie, akt, UnterAkt.Ort, zeile, 7, schlDetail)
                If zeile.StartsWith("3 _LOC ") Then AktU(bekannt, persd, New familie, akt, UnterAkt.Loc, zeile, 7, schlDetail)
                ' The two-space form is tested first, because "2 AGE  " also starts with "2 AGE ";
                ' offset 7 then skips the extra space.
                If zeile.StartsWith("2 AGE  ") Then
                    AktU(bekannt, persd, New familie, akt, UnterAkt.Age, zeile, 7, schlDetail)
                ElseIf zeile.StartsWith("2 AGE ") Then
                    AktU(bekannt, persd, New familie, akt, UnterAkt.Age, zeile, 6, schlDetail)
                End If
                If zeile.StartsWith("2 RESN ") Then AktU(bekannt, persd, New familie, akt, UnterAkt.Vertr, zeile, 7, schlDetail)
                If inWohnsitz And zeile.StartsWith("2 PHON ") Then AktU(bekannt, persd, New familie, akt, UnterAkt.Tel, zeile, 7, schlDetail)
                If inWohnsitz And zeile.StartsWith("2 EMAIL ") Then AktU(bekannt, persd, New familie, akt, UnterAkt.eMail, zeile, 8, schlDetail)
                If inWohnsitz And zeile.StartsWith("2 WWW ") Then AktU(bekannt, persd, New familie, akt, UnterAkt.Www, zeile, 6, schlDetail)
                ' "2 ADDR" without a value gives Substring(6) = "", so the address line is still
                ' marked as known.
                If zeile.StartsWith("2 ADDR ") Then
                    AktU(bekannt, persd, New familie, akt, UnterAkt.Adr, zeile, 7, schlDetail)
                ElseIf zeile.StartsWith("2 ADDR") Then
                    AktU(bekannt, persd, New familie, akt, UnterAkt.Adr, zeile, 6, schlDetail)
                End If
                If zeile.StartsWith("2 AGNC ") Then AktU(bekannt, persd, New familie, akt, UnterAkt.Behoe, zeile, 7, schlDetail)
                If zeile.StartsWith("2 SOUR ") Then
                    ' A source right under NAME belongs to the name. Any other level-2 source goes
                    ' to the open event.
                    If inName Then
                        AktS(bekannt, persd.namquel, zeile, 7, schlDetail)
                    Else
                        AktU(bekannt, persd, New familie, akt, UnterAkt.Quel, zeile, 7, schlDetail)
                    End If
                End If
                If inEreignis And zeile.StartsWith("2 TYPE ") Then AktU(bekannt, persd, New familie, akt, UnterAkt.Typ, zeile, 7, schlDetail)
                If zeile.StartsWith("2 NOTE ") Then AktU(bekannt, persd, New familie, akt, UnterAkt.Notiz, zeile, 7, schlDetail)
                If zeile.StartsWith("3 CONT ") Then AktU(bekannt, persd, New familie, akt, UnterAkt.Cont, zeile, 7, schlDetail)
                ' An empty continuation line under a residence or an occupation is accepted
                ' without storing anything.
                If (inWohnsitz Or inBeruf) And zeile = "3 CONT" Then bekannt = True

                ' CAUS is taken only while DEAT is the open event.
                If akt = Aktion.Tod And zeile.StartsWith("2 CAUS ") Then AktS(bekannt, persd.todgrund, zeile, 7, schlDetail)
                If inName And zeile.StartsWith("2 NICK ") Then AktA(bekannt, persd.nickname, zeile, 7, lesmodus)
                If inAdresse And zeile.StartsWith("2 ADR1 ") Then AktS(bekannt, persd.adr1, zeile, 7, schlDetail)
                If inAdresse And zeile.StartsWith("2 CITY ") Then AktS(bekannt, persd.adrort, zeile, 7, schlDetail)
                If inAdresse And zeile.StartsWith("2 STAE ") Then AktS(bekannt, persd.adrsta, zeile, 7, schlDetail)
                If inAdresse And zeile.StartsWith("2 POST ") Then AktS(bekannt, persd.adrplz, zeile, 7, schlDetail)
                If inAdresse And zeile.StartsWith("2 CTRY ") Then AktS(bekannt, persd.adrland, zeile, 7, schlDetail)

                ' FAMS lines are counted in both passes. In the counting pass their number becomes
                ' maxPersFams, which sizes fpartner for the processing pass.
                If zeile.StartsWith("1 FAMS ") Then
                    bekannt = True
                    If lesmodus = Modus.verarb Then persd.fpartner(anzFams) = zeile.Substring(7)
                    anzFams += 1
                End If
                If zeile.StartsWith("1 FAMC ") Then AktS(bekannt, persd.fkind, zeile, 7, schlDetail)
                If zeile.StartsWith("1 PHON ") Then AktA(bekannt, persd.tel, zeile, 7, lesmodus)
                If zeile.StartsWith("1 SOUR ") Then AktA(bekannt, persd.quel, zeile, 7, lesmodus)
                ' The counter rises after AktF, so the first note of a person goes to slot 0.
                If zeile.StartsWith("1 NOTE ") Then AktF(bekannt, persd.notizen, zeile, 7, schlDetail, anzPersNotiz, lesmodus) : anzPersNotiz += 1

                ' Whatever line none of the person checks claimed is reported with the current
                ' event and record key.
                If bekannt = False Then UndefAnfueg(zeile, akt, schlDetail)
            End If

            '------------------
            '-2- Familien-Zeilen
            '------------------
            If inFamilie Then
                bekannt = False
                If zeile.StartsWith("0 @F") And zeile.EndsWith("@ FAM") Then bekannt = True
                If zeile.StartsWith("1 HUSB @I") And zeile.EndsWith("@") Then
                    bekannt = True
                    ' Example "1 HUSB @I12@": the length is 12, so Substring(9, 2) gives "12".
                    inhalt = zeile.Substring(9, laeng - 10)
                    famPers = Nummer(inhalt)
                    If famPers < 1 Then fehlP = True
                    If lesmodus = Modus.verarb Then famd.part1 = famPers
                End If
                If zeile.StartsWith("1 WIFE @I") And zeile.EndsWith("@") Then
                    bekannt = True
                    inhalt = zeile.Substring(9, laeng - 10)
                    famPers = Nummer(inhalt)
                    If famPers < 1 Then fehlP = True
                    If lesmodus = Modus.verarb Then famd.part2 = famPers
                End If
                If zeile.StartsWith("1 CHIL @I") And zeile.EndsWith("@") Then
                    bekannt = True
                    inhalt = zeile.Substring(9, laeng - 10)
                    famPers = Nummer(inhalt)
                    If famPers < 1 Then fehlP = True
                    ' anzKinder counts children in both passes; in the counting pass it becomes the
                    ' family's child maximum.
                    If lesmodus = Modus.verarb Then famd.kinder(anzKinder) = famPers
                    anzKinder += 1
                End If
                If zeile.StartsWith("1 _FREL ") Then AktS(bekannt, famd.rel, zeile, 8, schlDetail)
                If zeile.StartsWith("1 _STAT ") Then AktS(bekannt, famd.stat, zeile, 8, schlDetail)
                If zeile.StartsWith("1 MARC") Then AktH(bekannt, famd.ehedaten, zeile, 6, schlDetail)
                ' A second MARR moves the first one's data into det before AktH below reads into
                ' hztdaten; reversing the two steps would report the second MARR as a duplicate.
                If zeile.StartsWith("1 MARR") Then
                    ' Only the first MARR is moved aside. If det is already filled, hztdaten is
                    ' left as it is.
                    If Not famd.hztdaten.IstLeer() And det.IstLeer() Then
                        det = famd.hztdaten
                        famd.hztdaten = New Details(True)
                    End If
                End If
                If zeile.StartsWith("1 MARR") Then AktH(bekannt, famd.hztdaten, zeile, 6, schlDetail)
                If zeile.StartsWith("1 DIV") Then AktH(bekannt, famd.divdaten, zeile, 6, schlDetail)
                If zeile.StartsWith("1 MARC") Then akt = Aktion.Ehe
                If zeile.StartsWith("1 MARR") Then akt = Aktion.Hzt
                If zeile.StartsWith("1 DIV") Then akt = Aktion.Div
                If zeile.StartsWith("2 DATE ") Then AktU(bekannt, New person, famd, akt, UnterAkt.Datum, zeile, 7, schlDetail)
                If zeile.StartsWith("2 PLAC ") Then AktU(bekannt, New person, famd, akt, UnterAkt.Ort, zeile, 7, schlDetail)
                If zeile.StartsWith("3 _LOC ") Then AktU(bekannt, New person, famd, akt, UnterAkt.Loc, zeile, 7, schlDetail)
                If zeile.StartsWith("2 ADDR ") Then
                    AktU(bekannt, New person, famd, akt, UnterAkt.Adr, zeile, 7, schlDetail)
                ElseIf zeile.StartsWith("2 ADDR") Then
                    AktU(bekannt, New person, famd, akt, UnterAkt.Adr, zeile, 6, schlDetail)
                End If
                If zeile.StartsWith("2 AGNC ") Then AktU(bekannt, New person, famd, akt, UnterAkt.Behoe, zeile, 7, schlDetail)
                If zeile.StartsWith("2 SOUR ") Then AktU(bekannt, New person, famd, akt, UnterAkt.Quel, zeile, 7, schlDetail)
                If zeile.StartsWith("2 TYPE ") Then AktU(bekannt, New person, famd, akt, UnterAkt.Typ, zeile, 7, schlDetail)
                If zeile.StartsWith("2 NOTE ") Then AktU(bekannt, New person, famd, akt, UnterAkt.Notiz, zeile, 7, schlDetail)

                ' _FREL and _MREL belong to the child read last. After the second CHIL, anzKinder
                ' is 2, so the value goes to slot 1.
                If zeile.StartsWith("2 _FREL ") Then AktF(bekannt, famd.frel, zeile, 8, schlDetail, anzKinder - 1, lesmodus)
                If zeile.StartsWith("2 _MREL ") Then AktF(bekannt, famd.mrel, zeile, 8, schlDetail, anzKinder - 1, lesmodus)

                If zeile.StartsWith("1 SOUR ") Then AktA(bekannt, famd.quel, zeile, 7, lesmodus)
                ' The family note counter follows the same order as for persons: the slot is taken
                ' first, then the counter is raised.
                If zeile.StartsWith("1 NOTE ") Then AktF(bekannt, famd.notizen, zeile, 7, schlDetail, anzFamNotiz, lesmodus) : anzFamNotiz += 1


                If bekannt = False Then UndefAnfueg(zeile, akt, schlDetail)
            End If
            '------------------
            '-3- Notizen-Zeilen
            '------------------
            If inNotiz Then
                If zeile.StartsWith("1 CONT ") Then
                    zeileBekannt = True
                    ' The first CONT line starts the text without a leading line break.
                    If noted.inhalt = Nothing Then
                        noted.inhalt = ""
                    Else
                        ' CONT starts a new line of note text, while CONC below joins directly
                        ' without a break.
                        noted.inhalt = noted.inhalt + ControlChars.CrLf
                    End If
                    noted.inhalt = noted.inhalt + zeile.Substring(7)
                End If
                ' An empty CONT line is a blank line of the note text.
                If zeile = "1 CONT" Then zeileBekannt = True : noted.inhalt = noted.inhalt + ControlChars.CrLf
                ' CONC appends text, so an empty CONC line adds nothing.
                If zeile.StartsWith("1 CONC ") Then zeileBekannt = True : noted.inhalt = noted.inhalt + zeile.Substring(7)
                If zeile.StartsWith("0 @N") And zeile.EndsWith("@ NOTE") Then zeileBekannt = True
                If zeileBekannt = False Then UndefAnfueg(zeile, akt, schlDetail)
            End If

            '------------------
            '-4- Orte
            '------------------
            If inOrt Then
                ' zeileBekannt doubles as the "known" flag for place lines.
                If zeile.StartsWith("1 NAME ") Then AktS(zeileBekannt, locd.name, zeile, 7, schlDetail)
                ' zeileBekannt is already True for the place header, so only later unmatched lines
                ' are reported.
                If zeile.StartsWith("1 NOTE ") Then AktA(zeileBekannt, locd.notizen, zeile, 7, lesmodus)
                If zeileBekannt = False Then UndefAnfueg(zeile, akt, schlDetail)
            End If
            ' No level-0 line follows the last line, so a record is stored only when a later
            ' level-0 line such as "0 TRLR" is read.
            zeile = gedFile.ReadLine

        End While
        gedFile.Close()

        ' Layout of anzahlen: 0 persons, 1 and 2 person note and FAMS maxima, 7 families, 8 and 9
        ' family note and child maxima, 10 notes, 11 places. The other slots are not written here.
        If lesmodus = Modus.zaehlen Then
            anzahlen(0) = anzpers
            anzahlen(1) = maxPersNotiz
            anzahlen(2) = maxPersFams
            anzahlen(7) = anzfami
            anzahlen(8) = maxFamNotiz
            anzahlen(9) = maxFamKinder
            anzahlen(10) = anznote
            anzahlen(11) = anzlocs
        End If
        Cursor = Cursors.Default
        lesfehler = ""
        ' If several flags are set, the last matching message wins; a place error overrides a note
        ' error, and so on down to persons.
        If fehlP Then lesfehler = "Person 0 kommt vor"
        If fehlF Then lesfehler = "Familie 0 kommt vor"
        If fehlN Then lesfehler = "Notiz 0 kommt vor"
        If fehlL Then lesfehler = "_Loc 0 kommt vor"
        If lesfehler.Length > 0 Then Return False
        ' leswarnen is cleared at the start of every call and built only in the counting pass. The
        ' caller must therefore read it between the two passes.
        If lesmodus = Modus.zaehlen Then WarnungAusbereiten(fehlPa, fehlFa, fehlNa, fehlLa)
        Return True
    End Function

    ''' <summary>
    ''' Builds a German sentence that lists the record kinds whose numbers are not in gapless
    ''' ascending order. If no flag is set, leswarnen is left unchanged.
    ''' </summary>
    Public Sub WarnungAusbereiten(ByVal fehlP As Boolean, ByVal fehlF As Boolean, ByVal fehlN As Boolean, ByVal fehlL As Boolean)
        If (fehlP = False) And (fehlF = False) And (fehlN = False) And (fehlL = False) Then Exit Sub

        Dim komma As Boolean
        If fehlP Then leswarnen = "Personen-Nr "

        ' Families get a comma when more kinds follow, and "und" when they are last. Example:
        ' persons and families only gives "Personen-Nr und Familien ".
        If fehlF Then
            If fehlN Or fehlL Then
                komma = True
            Else
                komma = False
            End If
            If leswarnen.Length = 0 Then
                leswarnen = "Familien "
            ElseIf komma Then
                leswarnen = leswarnen + ", Familien "
            Else
                leswarnen = leswarnen + "und Familien "
            End If
        End If

        ' Example with persons, families and notes: the families part gets a comma, so the result
        ' reads "Personen-Nr , Familien und Notizen ".
        If fehlN Then
            If fehlL Then
                komma = True
            Else
                komma = False
            End If
            If leswarnen.Length = 0 Then
                leswarnen = "Notizen "
            ElseIf komma Then
                leswarnen = leswarnen + ", Notizen "
            Else
                leswarnen = leswarnen + "und Notizen "
            End If
        End If

        ' Places are always the last kind, so they are joined with "und" whenever something comes
        ' before them.
        If fehlL Then
            If leswarnen.Length = 0 Then
                leswarnen = "Ortsangaben "
            Else
                leswarnen = leswarnen + "und Ortsangaben "
            End If
        End If

        ' The closing phrase is appended to the list built above, and is only reached when at
        ' least one flag is set.
        leswarnen = leswarnen + "sind nicht lückenlos aufsteigend"
    End Sub

    ''' <summary>
    ''' Sets a single-value field from the text after pos and marks the line as known. A field that
    ''' already holds a value is kept, and the line is reported as a duplicate instead.
    ''' </summary>
    Public Sub AktS(ByRef bekannt As Boolean, ByRef feld As String, ByVal zeile As String, ByVal pos As Integer, ByVal fehlSchl As String)
        bekannt = True
        ' The comparison with "" also matches a field that is still Nothing, so a field that has
        ' never been set counts as empty.
        If feld = "" Then
            feld = zeile.Substring(pos)
        Else
            ' Example: a second "1 SEX M" in @I3@ reports the tag prefix "1 SEX " with the key
            ' "@I3@", and the first value stays.
            DoppelAnfueg(zeile.Substring(0, pos), fehlSchl)
        End If
    End Sub

    ''' <summary>
    ''' Writes into a preallocated array slot only in the processing pass. In the counting pass it
    ''' just marks the line as known, and the caller's counter supplies the maximum size.
    ''' </summary>
    Public Sub AktF(ByRef bekannt As Boolean, ByVal felder As String(), ByVal zeile As String, ByVal pos As Integer, ByVal fehlSchl As String, ByVal lfdNr As Integer, ByVal modu As Modus)
        bekannt = True
        If modu = Modus.verarb Then felder(lfdNr) = zeile.Substring(pos)
    End Sub

#End Region
End Class
