Imports System.IO

Partial Public Class StammbVergl : Inherits Form
#Region "Lesen"
    ''' <summary>
    ''' Reads the file in one of two passes. With personen = Nothing it only counts and fills
    ''' anzahlen; the caller then sizes the arrays from anzahlen and calls again to load. Returns
    ''' False with lesfehler set when the file cannot be opened or any number is below 1.
    ''' </summary>
    Public Function Lesen(ByVal dateiname As String, ByVal anzahlen As Integer(), ByVal personen As person(), ByVal familien As familie(), ByVal notizen As notiz(), ByVal locats As locat()) As Boolean
        '------------------
        'Datei einlesen
        '------------------
        lesfehler = ""
        leswarnen = ""
        Dim gedcp As StreamReader
        Try
            gedcp = New StreamReader(dateiname, System.Text.Encoding.Default)
        Catch ex As Exception
            lesfehler = "Öffnen Gedcom-Datei '" + dateiname + "'"
            Return False
        End Try

        Dim lesmodus As Modus
        If personen Is Nothing Then
            lesmodus = Modus.zaehlen
        Else
            lesmodus = Modus.verarb
            Dim neuPerson As New person(anzahlen(1), anzahlen(2))
            Dim beisp As person = neuPerson
            personen(0) = beisp
            Dim neuFamilie As New familie(anzahlen(8), anzahlen(9))
            Dim beisf As familie = neuFamilie
            familien(0) = beisf
        End If

        Dim fehlP, fehlPa, fehlF, fehlFa, fehlN, fehlNa, fehlL, fehlLa As Boolean
        fehlP = False : fehlPa = False : fehlF = False : fehlFa = False
        fehlN = False : fehlNa = False : fehlL = False : fehlLa = False

        ' These lists restart on every call, so after both passes they hold what the loading pass
        ' found.
        undef = New String() {}
        undefAnz = New Integer() {}
        undefBez = New String() {}
        doppel = New String() {}


        Cursor = Cursors.WaitCursor
        Dim indiq, inerbe, indip, inconb As Boolean
        indiq = False : inerbe = False : indip = False : inconb = False
        Dim indire, indiec, indif, indibe, indirl, indipa, indiwo As Boolean
        Dim inder, uninder As Boolean

        Dim zeile, inhalt As String
        Dim laeng As Integer
        Dim unva As Integer
        Dim persnr, famnr, famna2, notinr, locnr As Integer
        Dim akt As Aktion



        '------------------
        'Zählung Personen
        '------------------
        Dim anzpers As Integer = 0
        Dim anzfami As Integer = 0
        Dim anznote As Integer = 0
        Dim anzlocs As Integer = 0
        Dim maf1 As Integer = 0
        Dim maf2 As Integer = 0
        Dim maf3 As Integer = 0
        Dim maf4 As Integer
        Dim anzpa1, anzpa2, max1, max2 As Integer

        Dim persd As person
        Dim famid As familie
        Dim noted As notiz
        Dim locd As locat

        Dim schlDetail As String = ""

        Dim det As Details = New Details(True)

        zeile = gedcp.ReadLine
        While zeile IsNot Nothing
            ' Level-1 CONT and CONC lines stay untrimmed so spaces at the start or end of
            ' continued note text are kept. All other lines are trimmed, and laeng is taken
            ' afterwards.
            If zeile.StartsWith("1 CONT ") Then
            ElseIf zeile.StartsWith("1 CONC ") Then
            Else
                zeile = zeile.Trim()
            End If
            laeng = zeile.Length
            If zeile.StartsWith("0 ") Then
                ' A record is stored only when the next level-0 line arrives, so the last record
                ' needs a following 0 line such as "0 TRLR". Records go to the slot given by the
                ' running count (1, 2, ...), not to the number in the file, so every array needs
                ' count + 1 elements.
                If indiq And lesmodus = Modus.verarb Then
                    personen(anzpers) = persd
                End If
                If indiq And lesmodus = Modus.zaehlen Then
                    If anzpa2 > maf1 Then maf1 = anzpa2
                    If anzpa1 > maf2 Then maf2 = anzpa1
                End If
                ' Marriage data is settled before the family is stored at 124, so the stored
                ' record holds it. det is only filled when a family has a second MARR.
                If inerbe And Not det.IstLeer() Then
                    If Not famid.ehedaten.IstLeer() Then
                        DoppelAnfueg("1 MARR", " @F" + famid.fami.ToString() + "@")
                    Else
                        ' Two MARR events: a CIVIL one paired with a RELI one puts the civil event
                        ' in ehedaten and the religious one in hztdaten. Otherwise the first MARR
                        ' goes to ehedaten. The type check ignores case.
                        If famid.hztdaten.typ.ToUpper() = "CIVIL" And det.typ.ToUpper() = "RELI" Then
                            famid.ehedaten = famid.hztdaten
                            famid.hztdaten = det
                        Else
                            famid.ehedaten = det
                        End If
                    End If
                    det = New Details(True)
                End If
                If inerbe And lesmodus = Modus.verarb Then
                    familien(anzfami) = famid
                End If
                If inerbe And lesmodus = Modus.zaehlen Then
                    If max1 > maf4 Then maf4 = max1
                    If max2 > maf3 Then maf3 = max2
                End If
                If indip And lesmodus = Modus.verarb Then
                    notizen(anznote) = noted
                End If
                If inconb And lesmodus = Modus.verarb Then
                    locats(anzlocs) = locd
                End If
                indiq = False : inerbe = False : indip = False : inconb = False
                indire = False : indiec = False : indif = False : indibe = False
                indirl = False : indipa = False : indiwo = False
                akt = Aktion.kei
                schlDetail = ""
            End If
            inder = False
            If zeile.StartsWith("0 @I") And zeile.EndsWith("@ INDI") Then
                inder = True
                ' Strips "0 @I" (4 characters) and "@ INDI" (6): "0 @I12@ INDI" has length 12, so
                ' Substring(4, 2) gives "12".
                inhalt = zeile.Substring(4, laeng - 10)
                persnr = Nummer(inhalt)
                If persnr < 1 Then fehlP = True
                ' Numbers must run 1, 2, 3 without gaps; any other order only sets the warning
                ' flag.
                If persnr <> anzpers + 1 Then fehlPa = True
                anzpers += 1
                indiq = True : anzpa2 = 0 : anzpa1 = 0
                persd = New person(anzahlen(1), anzahlen(2))
                persd.indi = persnr
                schlDetail = "@I" + CStr(persnr) + "@"
            End If
            If zeile.StartsWith("0 @F") And zeile.EndsWith("@ FAM") Then
                inder = True
                ' "@ FAM" is 5 characters, hence 9: "0 @F3@ FAM" gives "3".
                inhalt = zeile.Substring(4, laeng - 9)
                famnr = Nummer(inhalt)
                If famnr < 1 Then fehlF = True
                If famnr <> anzfami + 1 Then fehlFa = True
                anzfami += 1
                inerbe = True : max2 = 0 : max1 = 0
                Dim neuFamilie As New familie(anzahlen(8), anzahlen(9))
                famid = neuFamilie
                famid.fami = famnr
                schlDetail = "@F" + CStr(famnr) + "@"
            End If
            If zeile.StartsWith("0 @N") And zeile.EndsWith("@ NOTE") Then
                inder = True
                inhalt = zeile.Substring(4, laeng - 10)
                If inhalt.StartsWith("I") Then inhalt = inhalt.Substring(1)
                notinr = Nummer(inhalt)
                If notinr < 1 Then fehlN = True
                If notinr <> anznote + 1 Then fehlNa = True
                anznote += 1
                indip = True
                Dim note As New notiz
                noted = note
                noted.noti = notinr
                schlDetail = "@N" + CStr(notinr) + "@"
            End If
            If zeile.StartsWith("0 @L") And zeile.EndsWith("@ _LOC") Then
                inder = True
                inhalt = zeile.Substring(4, laeng - 10)
                If inhalt.StartsWith("I") Then inhalt = inhalt.Substring(1)
                locnr = Nummer(inhalt)
                If locnr < 1 Then fehlL = True
                If locnr <> anzlocs + 1 Then fehlLa = True
                anzlocs += 1
                inconb = True
                Dim loci As New locat
                locd = loci
                locd.notizen = New String() {}
                locd.loci = locnr
                schlDetail = "@L" + CStr(locnr) + "@"
            End If

            'andere 0-Zeilen
            If zeile = "0 HEAD" Then inder = True
            If zeile = "0 TRLR" Then inder = True
            If zeile = "0 _TASK" Then inder = True
            If zeile.StartsWith("0 @S") And zeile.EndsWith("@ SOUR") Then inder = True
            If zeile.StartsWith("0 @SUB") And zeile.EndsWith("@ SUBM") Then inder = True
            ' Only the level-0 line of an unknown record is reported. Its sub-lines, like those
            ' under HEAD or SOUR, match no record flag and are skipped silently.
            If zeile.StartsWith("0 ") And inder = False Then UndefAnfueg(zeile, Aktion.kei, "")


            '------------------
            '-1- Personen-Zeilen
            '------------------
            If indiq Then
                ' Each level-1 tag ends the previous one's sub-context, so level-2 lines attach
                ' only to the latest level-1 tag.
                If zeile.StartsWith("1 ") Then indire = False : indiec = False : indif = False : indibe = False : indirl = False : indipa = False : indiwo = False : akt = Aktion.kei
                uninder = False
                If zeile.StartsWith("0 @I") And zeile.EndsWith("@ INDI") Then uninder = True
                If zeile.StartsWith("1 _UID ") Then uninder = True
                If zeile = "2 PLAC" Then uninder = True
                If zeile.StartsWith("2 SURN ") Then uninder = True
                If zeile.StartsWith("2 GIVN ") Then uninder = True
                If zeile.StartsWith("1 NAME VARIATION ") Then
                    AktA(uninder, persd.variname, zeile, besbreit, lesmodus)
                ElseIf zeile.StartsWith("1 NAME marr. ") Then
                    AktA(uninder, persd.marrname, zeile, 13, lesmodus)
                ElseIf zeile.StartsWith("1 NAME a.k.a. ") Then
                    AktA(uninder, persd.aliasname, zeile, 14, lesmodus)
                ElseIf zeile.StartsWith("1 NAME ") Then
                    uninder = True
                    indif = True
                    akt = Aktion.Nam
                    ' Example "1 NAME John /Smith/": the slash is at 12; with the slashes removed
                    ' the line is "1 NAME John Smith", so persname is "Smith" and the first 12
                    ' characters, trimmed, leave vorname "John". Without a slash the whole text
                    ' is the given name.
                    unva = zeile.IndexOf("/")
                    If unva < 0 Then unva = zeile.Length
                    zeile = zeile.Replace("/", "").Trim()
                    ' With an empty surname, "1 NAME John //" shrinks to 11 characters; the
                    ' padding keeps Substring(12) valid and yields "".
                    If zeile.Length < unva Then zeile = zeile + " "
                    AktS(uninder, persd.persname, zeile, unva, schlDetail)
                    zeile = zeile.Substring(0, unva).Trim()
                    ' With no given name, "1 NAME /Smith/" cuts to "1 NAME"; the padding makes
                    ' Substring(7) give "".
                    If zeile.Length < 7 Then zeile = zeile + " "
                    AktS(uninder, persd.vorname, zeile, 7, schlDetail)
                    ' In VB an empty string equals Nothing, so an empty name part is stored as a
                    ' single space.
                    If persd.vorname = Nothing Then
                        persd.vorname = " "
                    End If
                    If persd.persname = Nothing Then
                        persd.persname = " "
                    End If
                End If
                If zeile.StartsWith("1 SEX ") Then AktS(uninder, persd.sex, zeile, 6, schlDetail)
                If zeile.StartsWith("1 ALIA ") Then AktA(uninder, persd.aliasname, zeile, 7, lesmodus)
                If zeile.StartsWith("1 BIRT") Then AktH(uninder, persd.gebdaten, zeile, 6, schlDetail)
                If zeile.StartsWith("1 DEAT") Then AktH(uninder, persd.toddaten, zeile, 6, schlDetail)
                If zeile.StartsWith("1 CHR") Then AktH(uninder, persd.taucdaten, zeile, 5, schlDetail)
                If zeile.StartsWith("1 BAPM") Then AktH(uninder, persd.tauadaten, zeile, 6, schlDetail)
                If zeile.StartsWith("1 BURI") Then AktH(uninder, persd.beerdaten, zeile, 6, schlDetail)
                If zeile.StartsWith("1 CONF") Then AktH(uninder, persd.confdaten, zeile, 6, schlDetail)
                If zeile.StartsWith("1 EMIG") Then AktH(uninder, persd.emigdaten, zeile, 6, schlDetail)
                If zeile.StartsWith("1 ADDR") Then AktB(uninder, indiwo, zeile, schlDetail)
                If zeile.StartsWith("1 OCCU") Then AktD(uninder, indibe, persd.berufe, zeile, 6, schlDetail)
                If zeile.StartsWith("1 RESI") Then AktD(uninder, indire, persd.wohngen, zeile, 6, schlDetail)
                If zeile.StartsWith("1 RELI") Then AktD(uninder, indirl, persd.relign, zeile, 6, schlDetail)
                If zeile.StartsWith("1 EVEN") Then AktD(uninder, indiec, persd.ereigns, zeile, 6, schlDetail)
                If zeile.StartsWith("1 PROP") Then AktD(uninder, indipa, persd.besitz, zeile, 6, schlDetail)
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
                If zeile.StartsWith("1 TITL ") Then AktS(uninder, persd.titel, zeile, 7, schlDetail)
                If zeile.StartsWith("1 NMR ") Then AktS(uninder, persd.zehen, zeile, 6, schlDetail)
                If zeile.StartsWith("1 NCHI ") Then AktS(uninder, persd.zkinder, zeile, 7, schlDetail)
                If zeile.StartsWith("1 _HEIG ") Then AktS(uninder, persd.groesse, zeile, 8, schlDetail)
                If zeile.StartsWith("1 _MDCL ") Then AktS(uninder, persd.mdcl, zeile, 8, schlDetail)
                If zeile.StartsWith("1 EMAIL ") Then AktS(uninder, persd.email, zeile, 8, schlDetail)

                ' Level-2 details go to whichever event akt last selected from a level-1 tag.
                If zeile.StartsWith("2 DATE ") Then AktU(uninder, persd, New familie, akt, UnterAkt.Datum, zeile, 7, schlDetail)
                If zeile.StartsWith("2 PLAC ") Then AktU(uninder, persd, New familie, akt, UnterAkt.Ort, zeile, 7, schlDetail)
                If zeile.StartsWith("3 _LOC ") Then AktU(uninder, persd, New familie, akt, UnterAkt.Loc, zeile, 7, schlDetail)
                ' The double-space form is tested first so that either spacing leaves only the
                ' age.
                If zeile.StartsWith("2 AGE  ") Then
                    AktU(uninder, persd, New familie, akt, UnterAkt.Age, zeile, 7, schlDetail)
                ElseIf zeile.StartsWith("2 AGE ") Then
                    AktU(uninder, persd, New familie, akt, UnterAkt.Age, zeile, 6, schlDetail)
                End If
                If zeile.StartsWith("2 RESN ") Then AktU(uninder, persd, New familie, akt, UnterAkt.Vertr, zeile, 7, schlDetail)
                If indire And zeile.StartsWith("2 PHON ") Then AktU(uninder, persd, New familie, akt, UnterAkt.Tel, zeile, 7, schlDetail)
                If indire And zeile.StartsWith("2 EMAIL ") Then AktU(uninder, persd, New familie, akt, UnterAkt.eMail, zeile, 8, schlDetail)
                If indire And zeile.StartsWith("2 WWW ") Then AktU(uninder, persd, New familie, akt, UnterAkt.Www, zeile, 6, schlDetail)
                ' After trimming, an ADDR line without a value is just "2 ADDR", so the form with
                ' a trailing space always has text after it.
                If zeile.StartsWith("2 ADDR ") Then
                    AktU(uninder, persd, New familie, akt, UnterAkt.Adr, zeile, 7, schlDetail)
                ElseIf zeile.StartsWith("2 ADDR") Then
                    AktU(uninder, persd, New familie, akt, UnterAkt.Adr, zeile, 6, schlDetail)
                End If
                If zeile.StartsWith("2 AGNC ") Then AktU(uninder, persd, New familie, akt, UnterAkt.Behoe, zeile, 7, schlDetail)
                ' A source directly under NAME belongs to the name, otherwise to the current
                ' event.
                If zeile.StartsWith("2 SOUR ") Then
                    If indif Then
                        AktS(uninder, persd.namquel, zeile, 7, schlDetail)
                    Else
                        AktU(uninder, persd, New familie, akt, UnterAkt.Quel, zeile, 7, schlDetail)
                    End If
                End If
                If indiec And zeile.StartsWith("2 TYPE ") Then AktU(uninder, persd, New familie, akt, UnterAkt.Typ, zeile, 7, schlDetail)
                If zeile.StartsWith("2 NOTE ") Then AktU(uninder, persd, New familie, akt, UnterAkt.Notiz, zeile, 7, schlDetail)
                If zeile.StartsWith("3 CONT ") Then AktU(uninder, persd, New familie, akt, UnterAkt.Cont, zeile, 7, schlDetail)
                If (indire Or indibe) And zeile = "3 CONT" Then uninder = True

                If akt = Aktion.Tod And zeile.StartsWith("2 CAUS ") Then AktS(uninder, persd.todgrund, zeile, 7, schlDetail)
                If indif And zeile.StartsWith("2 NICK ") Then AktA(uninder, persd.nickname, zeile, 7, lesmodus)
                If indiwo And zeile.StartsWith("2 ADR1 ") Then AktS(uninder, persd.adr1, zeile, 7, schlDetail)
                If indiwo And zeile.StartsWith("2 CITY ") Then AktS(uninder, persd.adrort, zeile, 7, schlDetail)
                If indiwo And zeile.StartsWith("2 STAE ") Then AktS(uninder, persd.adrsta, zeile, 7, schlDetail)
                If indiwo And zeile.StartsWith("2 POST ") Then AktS(uninder, persd.adrplz, zeile, 7, schlDetail)
                If indiwo And zeile.StartsWith("2 CTRY ") Then AktS(uninder, persd.adrland, zeile, 7, schlDetail)

                If zeile.StartsWith("1 FAMS ") Then
                    uninder = True
                    ' Stores the raw reference, e.g. "@F3@". The count also sets the FAMS maximum.
                    If lesmodus = Modus.verarb Then persd.fpartner(anzpa1) = zeile.Substring(7)
                    anzpa1 += 1
                End If
                If zeile.StartsWith("1 FAMC ") Then AktS(uninder, persd.fkind, zeile, 7, schlDetail)
                If zeile.StartsWith("1 PHON ") Then AktA(uninder, persd.tel, zeile, 7, lesmodus)
                If zeile.StartsWith("1 SOUR ") Then AktA(uninder, persd.quel, zeile, 7, lesmodus)
                If zeile.StartsWith("1 NOTE ") Then AktF(uninder, persd.notizen, zeile, 7, schlDetail, anzpa2, lesmodus) : anzpa2 += 1

                If uninder = False Then UndefAnfueg(zeile, akt, schlDetail)
            End If

            '------------------
            '-2- Familien-Zeilen
            '------------------
            If inerbe Then
                uninder = False
                If zeile.StartsWith("0 @F") And zeile.EndsWith("@ FAM") Then uninder = True
                ' Strips "1 HUSB @I" (9 characters) and the closing "@": "1 HUSB @I7@" has length
                ' 11, so Substring(9, 1) gives "7". A reference below 1 raises the same error as a
                ' person numbered 0.
                If zeile.StartsWith("1 HUSB @I") And zeile.EndsWith("@") Then
                    uninder = True
                    inhalt = zeile.Substring(9, laeng - 10)
                    famna2 = Nummer(inhalt)
                    If famna2 < 1 Then fehlP = True
                    If lesmodus = Modus.verarb Then famid.part1 = famna2
                End If
                If zeile.StartsWith("1 WIFE @I") And zeile.EndsWith("@") Then
                    uninder = True
                    inhalt = zeile.Substring(9, laeng - 10)
                    famna2 = Nummer(inhalt)
                    If famna2 < 1 Then fehlP = True
                    If lesmodus = Modus.verarb Then famid.part2 = famna2
                End If
                If zeile.StartsWith("1 CHIL @I") And zeile.EndsWith("@") Then
                    uninder = True
                    inhalt = zeile.Substring(9, laeng - 10)
                    famna2 = Nummer(inhalt)
                    If famna2 < 1 Then fehlP = True
                    ' max1 counts children in both passes; in the counting pass it becomes the
                    ' family's child maximum.
                    If lesmodus = Modus.verarb Then famid.kinder(max1) = famna2
                    max1 += 1
                End If
                If zeile.StartsWith("1 _FREL ") Then AktS(uninder, famid.rel, zeile, 8, schlDetail)
                If zeile.StartsWith("1 _STAT ") Then AktS(uninder, famid.stat, zeile, 8, schlDetail)
                If zeile.StartsWith("1 MARC") Then AktH(uninder, famid.ehedaten, zeile, 6, schlDetail)
                ' A second MARR moves the first one's data into det before AktH on 366 reads into
                ' hztdaten; reversing the two steps would report the second MARR as a duplicate.
                If zeile.StartsWith("1 MARR") Then
                    If Not famid.hztdaten.IstLeer() And det.IstLeer() Then
                        det = famid.hztdaten
                        famid.hztdaten = New Details(True)
                    End If
                End If
                If zeile.StartsWith("1 MARR") Then AktH(uninder, famid.hztdaten, zeile, 6, schlDetail)
                If zeile.StartsWith("1 DIV") Then AktH(uninder, famid.divdaten, zeile, 6, schlDetail)
                If zeile.StartsWith("1 MARC") Then akt = Aktion.Ehe
                If zeile.StartsWith("1 MARR") Then akt = Aktion.Hzt
                If zeile.StartsWith("1 DIV") Then akt = Aktion.Div
                If zeile.StartsWith("2 DATE ") Then AktU(uninder, New person, famid, akt, UnterAkt.Datum, zeile, 7, schlDetail)
                If zeile.StartsWith("2 PLAC ") Then AktU(uninder, New person, famid, akt, UnterAkt.Ort, zeile, 7, schlDetail)
                If zeile.StartsWith("3 _LOC ") Then AktU(uninder, New person, famid, akt, UnterAkt.Loc, zeile, 7, schlDetail)
                If zeile.StartsWith("2 ADDR ") Then
                    AktU(uninder, New person, famid, akt, UnterAkt.Adr, zeile, 7, schlDetail)
                ElseIf zeile.StartsWith("2 ADDR") Then
                    AktU(uninder, New person, famid, akt, UnterAkt.Adr, zeile, 6, schlDetail)
                End If
                If zeile.StartsWith("2 AGNC ") Then AktU(uninder, New person, famid, akt, UnterAkt.Behoe, zeile, 7, schlDetail)
                If zeile.StartsWith("2 SOUR ") Then AktU(uninder, New person, famid, akt, UnterAkt.Quel, zeile, 7, schlDetail)
                If zeile.StartsWith("2 TYPE ") Then AktU(uninder, New person, famid, akt, UnterAkt.Typ, zeile, 7, schlDetail)
                If zeile.StartsWith("2 NOTE ") Then AktU(uninder, New person, famid, akt, UnterAkt.Notiz, zeile, 7, schlDetail)

                If zeile.StartsWith("2 _FREL ") Then AktF(uninder, famid.frel, zeile, 8, schlDetail, max1 - 1, lesmodus)
                If zeile.StartsWith("2 _MREL ") Then AktF(uninder, famid.mrel, zeile, 8, schlDetail, max1 - 1, lesmodus)

                If zeile.StartsWith("1 SOUR ") Then AktA(uninder, famid.quel, zeile, 7, lesmodus)
                If zeile.StartsWith("1 NOTE ") Then AktF(uninder, famid.notizen, zeile, 7, schlDetail, max2, lesmodus) : max2 += 1


                If uninder = False Then UndefAnfueg(zeile, akt, schlDetail)
            End If
            '------------------
            '-3- Notizen-Zeilen
            '------------------
            If indip Then
                If zeile.StartsWith("1 CONT ") Then
                    inder = True
                    If noted.inhalt = Nothing Then
                        noted.inhalt = ""
                    Else
                        ' CONT starts a new line of note text, while CONC on 407 joins directly
                        ' without a break.
                        noted.inhalt = noted.inhalt + ControlChars.CrLf
                    End If
                    noted.inhalt = noted.inhalt + zeile.Substring(7)
                End If
                ' An empty CONT line is a blank line of the note text.
                If zeile = "1 CONT" Then inder = True : noted.inhalt = noted.inhalt + ControlChars.CrLf
                If zeile.StartsWith("1 CONC ") Then inder = True : noted.inhalt = noted.inhalt + zeile.Substring(7)
                If zeile.StartsWith("0 @N") And zeile.EndsWith("@ NOTE") Then inder = True
                If inder = False Then UndefAnfueg(zeile, akt, schlDetail)
            End If

            '------------------
            '-4- Orte
            '------------------
            If inconb Then
                ' inder doubles as the "known" flag for place lines.
                If zeile.StartsWith("1 NAME ") Then AktS(inder, locd.name, zeile, 7, schlDetail)
                If zeile.StartsWith("1 NOTE ") Then AktA(inder, locd.notizen, zeile, 7, lesmodus)
                If inder = False Then UndefAnfueg(zeile, akt, schlDetail)
            End If
            zeile = gedcp.ReadLine

        End While
        gedcp.Close()

        ' Slots: 0 persons, 1 most "1 NOTE" per person, 2 most FAMS per person, 7 families, 8 most
        ' notes per family, 9 most children per family, 10 notes, 11 places. The loading pass
        ' builds person and familie from slots 1/2 and 8/9.
        If lesmodus = Modus.zaehlen Then
            anzahlen(0) = anzpers
            anzahlen(1) = maf1
            anzahlen(2) = maf2
            anzahlen(7) = anzfami
            anzahlen(8) = maf3
            anzahlen(9) = maf4
            anzahlen(10) = anznote
            anzahlen(11) = anzlocs
        End If
        Cursor = Cursors.Default
        lesfehler = ""
        ' Only the last message set survives, so places win over notes, families and persons. A
        ' zero number ends with False, while ordering gaps only produce a warning.
        If fehlP Then lesfehler = "Person 0 kommt vor"
        If fehlF Then lesfehler = "Familie 0 kommt vor"
        If fehlN Then lesfehler = "Notiz 0 kommt vor"
        If fehlL Then lesfehler = "_Loc 0 kommt vor"
        If lesfehler.Length > 0 Then Return False
        ' leswarnen is cleared at the start of every call, so it must be read after the counting
        ' pass and before the loading pass.
        If lesmodus = Modus.zaehlen Then WarnungAusbereiten(fehlPa, fehlFa, fehlNa, fehlLa)
        Return True
    End Function

    ''' <summary>
    ''' Builds one German sentence from the gap flags. All four give "Personen-Nr , Familien ,
    ''' Notizen und Ortsangaben sind nicht lückenlos aufsteigend"; persons and families only give
    ''' "Personen-Nr und Familien sind ...".
    ''' </summary>
    Public Sub WarnungAusbereiten(ByVal fehlP As Boolean, ByVal fehlF As Boolean, ByVal fehlN As Boolean, ByVal fehlL As Boolean)
        If (fehlP = False) And (fehlF = False) And (fehlN = False) And (fehlL = False) Then Exit Sub

        Dim komma As Boolean
        If fehlP Then leswarnen = "Personen-Nr "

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

        If fehlL Then
            If leswarnen.Length = 0 Then
                leswarnen = "Ortsangaben "
            Else
                leswarnen = leswarnen + "und Ortsangaben "
            End If
        End If

        leswarnen = leswarnen + "sind nicht lückenlos aufsteigend"
    End Sub

    ''' <summary>
    ''' Marks the line as known. The first value wins: if feld already holds text, the tag part
    ''' (e.g. "1 SEX " for pos 6) is reported as a duplicate under the record key. A field that is
    ''' Nothing counts as empty.
    ''' </summary>
    Public Sub AktS(ByRef bekannt As Boolean, ByRef feld As String, ByVal zeile As String, ByVal pos As Integer, ByVal fehlSchl As String)
        bekannt = True
        If feld = "" Then
            feld = zeile.Substring(pos)
        Else
            DoppelAnfueg(zeile.Substring(0, pos), fehlSchl)
        End If
    End Sub

    ''' <summary>
    ''' Marks the line as known and writes slot lfdNr only in the loading pass; the caller advances
    ''' the index in both passes. The array is passed by value, but writes to its elements are seen
    ''' by the caller.
    ''' </summary>
    Public Sub AktF(ByRef bekannt As Boolean, ByVal felder As String(), ByVal zeile As String, ByVal pos As Integer, ByVal fehlSchl As String, ByVal lfdNr As Integer, ByVal modu As Modus)
        bekannt = True
        If modu = Modus.verarb Then felder(lfdNr) = zeile.Substring(pos)
    End Sub

#End Region
End Class
