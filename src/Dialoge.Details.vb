' Describes the person and family records of a genealogy comparison form and flattens them into a
' fixed, labelled list of fields for counting and comparing. The datStru constructor walks a
' person and a family in a fixed order, adding entries that each carry a value, a short label, a
' GEDCOM-style tag path and a long German label, and expanding each Details block into fourteen
' sub-entries. The order never depends on the data, so two lists built this way line up index by
' index, which SindGleich and Unterschiede rely on when they compare elem(n) of one list with
' elem(n) of another. GibTyp classifies each stored value so that the counting and comparison
' methods can pick the right cast. Details(True) and the record constructors allocate empty
' arrays, which the For Each loops in ZaehlDetail and the Length checks in IstLeer need.
Partial Public Class StammbVergl
    Inherits System.Windows.Forms.Form

    Partial Public Structure person
        ''' <summary>
        ''' Sizes the note and partner arrays from the counts given, so a count of 0 yields an empty
        ''' array (upper bound -1); every other array field starts empty and every event block is
        ''' created with Details(True), so its strings are "" and its arrays are allocated.
        ''' </summary>
        Sub New(ByVal anzNotizen As Integer, ByVal anzPartner As Integer)
            ReDim notizen(anzNotizen - 1), notiznr(anzNotizen - 1)
            ReDim fpartner(anzPartner - 1)
            ReDim aliasname(-1), nickname(-1), marrname(-1), variname(-1)
            gebdaten = New Details(True)
            toddaten = New Details(True)
            taucdaten = New Details(True)
            tauadaten = New Details(True)
            beerdaten = New Details(True)
            confdaten = New Details(True)
            emigdaten = New Details(True)
            ReDim berufe(-1), wohngen(-1), relign(-1), ereigns(-1), besitz(-1), tel(-1), quel(-1)
        End Sub
    End Structure
    Public Structure familie
        Dim part1, part2, kinder() As Integer
        Dim mrel, frel As String()
        Dim ehedaten, hztdaten, divdaten As Details
        Dim quel, notizen As String()
        Dim notiznr() As Integer
        Dim stat, rel As String, fami As Integer
        Dim zugeord, identisch As Boolean
        ''' <summary>
        ''' kinder, mrel and frel get the same length so that index i describes the same child in
        ''' all three; notizen and notiznr are likewise sized together.
        ''' </summary>
        Sub New(ByVal anzNotizen As Integer, ByVal anzKinder As Integer)
            ReDim kinder(anzKinder - 1), mrel(anzKinder - 1), frel(anzKinder - 1)
            ReDim notizen(anzNotizen - 1), notiznr(anzNotizen - 1)
            ehedaten = New Details(True)
            hztdaten = New Details(True)
            divdaten = New Details(True)
            ReDim quel(-1)
        End Sub
    End Structure

    ''' <summary>
    ''' One labelled field value: the top-level instance built by New(p, f) holds the flat list in
    ''' elem, and each entry of that list keeps its value boxed in feldW together with klarT, syntx
    ''' and langT.
    ''' </summary>
    Public Structure datStru
        ''' <summary>
        ''' Kind of value in feldW as reported by GibTyp: scalar string, integer or Details, their
        ''' array forms, or kein for Nothing and any type not listed.
        ''' </summary>
        Enum Typen
            str = 0
            int = 1
            det = 2
            strA = 3
            intA = 4
            detA = 5
            kein = 6
        End Enum
        Dim feldW As Object
        Dim klarT, syntx, langT As String
        Dim elem As datStru()
        ''' <summary>
        ''' Adds the person fields first and the family fields after them; the add overload is
        ''' chosen by the static type of each argument, so a Details argument becomes fourteen
        ''' entries, a Details array fifteen, and other values one each. Inserting or moving a call
        ''' shifts every later index, so lists that are compared with each other must all be built
        ''' by this same sequence.
        ''' </summary>
        Sub New(ByVal p As person, ByVal f As familie)
            ' Starts empty so that the first add writes index 0.
            ReDim elem(-1)
            add(p.sex, "Geschlecht", "INDI-SEX", "Geschlecht")
            add(p.aliasname, "Alias", "INDI-ALIA", "Alias")
            add(p.nickname, "Nickname", "INDI-NICK", "Nickname")
            add(p.marrname, "Marrname", "INDI-NAME marr.", "Ehename")
            add(p.variname, "Variname", "INDI-NAME VARIATION", "Namensvariation")
            add(p.namquel, "NameQuelle", "INDI-NAME-SOUR", "Quellenangabe")
            add(p.gebdaten, "Geb", "INDI-BIRT", "Geburt")
            add(p.toddaten, "Tod", "INDI-DEAT", "Tod")
            add(p.todgrund, "Todgrund", "INDI-DEAT-CAUS", "Todesursache")
            add(p.taucdaten, "TaufC", "INDI-CHR", "Taufe/christl")
            add(p.tauadaten, "TaufA", "INDI-BAPM", "Taufe/allg")
            add(p.beerdaten, "Beer", "INDI-BURI", "Beerdigung")
            add(p.confdaten, "Konf", "INDI-CONF", "Konfirmation")
            add(p.emigdaten, "Emig", "INDI-EMIG", "Emigration")
            add(p.adr1, "Adresse", "INDI-ADDR=ADR1", "Adresse")
            add(p.adrort, "AdrOrt", "INDI-ADDR-CITY", "Ort")
            add(p.adrsta, "AdrStae", "INDI-ADDR-STAE", "Staat")
            add(p.adrplz, "AdrPLZ", "INDI-ADDR-POST", "PLZ")
            add(p.adrland, "AdrLand", "INDI-ADDR-CTRY", "Land")
            add(p.berufe, "Beruf", "INDI-OCCU", "Beruf")
            add(p.wohngen, "Wohn", "INDI-RESI", "Wohnsitz")
            add(p.relign, "Relig", "INDI-RELI", "Religion")
            add(p.ereigns, "Ereig", "INDI-EVEN", "Ereignis")
            add(p.titel, "Titel", "INDI-TITL", "Titel")
            add(p.besitz, "Besitz", "INDI-PROP", "Besitz")
            add(p.zehen, "ZEhen", "INDI-NMR", "Anzahl Ehen")
            add(p.zkinder, "ZKinder", "INDI-NCHI", "Anzahl Kinder")
            add(p.groesse, "Größe", "INDI-_HEIG", "Körpergröße")
            add(p.mdcl, "unbekannt", "INDI-_MDCL", "(unbekannt)")
            add(p.email, "eMail", "INDI-EMAIL", "eMail")
            add(p.tel, "Tel", "INDI-PHONE", "Tel")
            add(p.quel, "Pers-Quelle", "INDI-SOUR", "Quellenangabe")
            add(p.notizen, "Pers-Notiz", "INDI-NOTE", "Notiz")
            add(f.part1, "Mann", "FAM-HUSB", "(Ehe-)Mann")
            add(f.part2, "Frau", "FAM-WIFE", "(Ehe-)Frau")
            add(f.kinder, "Kind", "FAM-CHIL", "Kind")
            add(f.mrel, "Kind-MRel", "FAM-CHIL-_MREL", "Kindschaft/Vater")
            add(f.frel, "Kind-FRel", "FAM-CHIL-_FREL", "Kindschaft/Mutter")
            add(f.ehedaten, "Ehe", "FAM-MARC", "Eheschließung/amtlich")
            add(f.hztdaten, "Trau", "FAM-MARR", "Hochzeit/kirchlich")
            add(f.divdaten, "Schd", "FAM-DIV", "Scheidung")
            add(f.rel, "Fam-Rel", "FAM-_FREL", "Fam-Rel")
            add(f.stat, "Status", "FAM-_STAT", "Familienstand")
            add(f.quel, "Fam-Quelle", "FAM-SOUR", "Quellenangabe")
            add(f.notizen, "Fam-Notizen", "FAM-NOTE", "Notiz")
        End Sub
        ''' <summary>
        ''' Grows elem by exactly one slot: with elem.Length = 5, ReDim Preserve elem(5) gives six
        ''' slots and the new entry lands at index 5. The value is kept as Object, and GibTyp later
        ''' recovers its kind from the runtime type.
        ''' </summary>
        Private Sub add(ByVal feldL As Object, ByVal klarT As String, ByVal syntx As String, ByVal langT As String)
            Dim i1 As Integer = elem.Length
            ReDim Preserve elem(i1)
            elem(i1).feldW = feldL
            elem(i1).klarT = klarT
            elem(i1).syntx = syntx
            elem(i1).langT = langT
        End Sub
        ''' <summary>
        ''' Expands an event block into fourteen entries in a fixed order (inhalt, datum, ort, loc,
        ''' adr, behoe, quel, typ, age, vertr, tel, email, www, notiz), deriving each label from the
        ''' parent's: for Geb the date entry is Geb-Datum with tag INDI-BIRT-DATE. ZaehlDetail uses
        ''' the same order for its counters.
        ''' </summary>
        Private Sub add(ByVal feldL As Details, ByVal klarT As String, ByVal syntx As String, ByVal langT As String)
            add(feldL.inhalt, klarT, syntx, langT)
            add(feldL.datum, klarT & "-Datum", syntx & "-DATE", langT & "-Datum")
            add(feldL.ort, klarT & "-Ort", syntx & "-PLAC", langT & "-Ort")
            add(feldL.loc, klarT & "-Loc", syntx & "--_LOC", langT & "-Ortsangabe")
            add(feldL.adr, klarT & "-Adr", syntx & "-ADDR", langT & "-Adresse")
            add(feldL.behoe, klarT & "-Behoe", syntx & "-AGNC", langT & "-Behörde")
            add(feldL.quel, klarT & "-Quelle", syntx & "-SOUR", langT & "-Quellenangabe")
            add(feldL.typ, klarT & "-Typ", syntx & "-TYPE", langT & "-Typ")
            add(feldL.age, klarT & "-Alter", syntx & "-AGE", langT & "-Alter")
            add(feldL.vertr, klarT & "-VTrau", syntx & "-RESN", langT & "-Vertraulich")
            add(feldL.tel, klarT & "-Tel", syntx & "-TEL", langT & "-Tel")
            add(feldL.email, klarT & "-eMail", syntx & "-EMAIL", langT & "-EMail")
            add(feldL.www, klarT & "-www", syntx & "-WWW", langT & "-Internet")
            add(feldL.notiz, klarT & "-Notiz", syntx & "-NOTE", langT & "-Notiz")
        End Sub
        ''' <summary>
        ''' A Details array becomes one entry holding the whole array, followed by the fourteen
        ''' sub-entries of an empty block; those trailing entries carry the labels that match the
        ''' per-sub-field totals ZaehlElemente returns for the array entry. Their number does not
        ''' depend on the array's length, which keeps indices aligned between lists.
        ''' </summary>
        Private Sub add(ByVal feldL As Details(), ByVal klarT As String, ByVal syntx As String, ByVal langT As String)
            Dim i1 As Integer = elem.Length, d1 As Details = New Details(True)
            ReDim Preserve elem(i1)
            elem(i1).feldW = feldL
            elem(i1).klarT = klarT
            elem(i1).syntx = syntx
            elem(i1).langT = langT
            add(d1, klarT, syntx, langT)  'for counting entries
        End Sub
        ''' <summary>
        ''' Compares the exact runtime type of feldW with sample values of each kind; Nothing and
        ''' any type not listed give kein. A boxed Integer matches int, while other numeric types
        ''' such as Long fall through to kein.
        ''' </summary>
        Private Function GibTyp() As datStru.Typen
            Dim z1 As String = ""
            Dim i1 As Integer
            Dim i8() As Integer = New Integer() {}
            Dim s8() As String = New String() {}
            Dim d1() As Details = New Details() {}
            If feldW Is Nothing Then
                Return datStru.Typen.kein
            ElseIf feldW.GetType Is i1.GetType Then
                Return datStru.Typen.int
            ElseIf feldW.GetType Is z1.GetType Then
                Return datStru.Typen.str
            ElseIf feldW.GetType Is Me.GetType Then
                Return datStru.Typen.det
            ElseIf feldW.GetType Is i8.GetType Then
                Return datStru.Typen.intA
            ElseIf feldW.GetType Is s8.GetType Then
                Return datStru.Typen.strA
            ElseIf feldW.GetType Is d1.GetType Then
                Return datStru.Typen.detA
            End If
            Return datStru.Typen.kein
        End Function
        ''' <summary>
        ''' Returns False only for kinds det and detA, and True for every other kind, kein included.
        ''' </summary>
        Public Function ZaehlEinbeziehen() As Boolean
            Dim typ As datStru.Typen = Me.GibTyp
            If typ = datStru.Typen.det Then
                Return False
            ElseIf typ = datStru.Typen.detA Then
                Return False
            End If
            Return True
        End Function
        ''' <summary>
        ''' Counts filled values in this entry: scalars give a one-element array holding 0 or 1,
        ''' string and integer arrays give one element holding the number of filled items, and a
        ''' Details array gives fourteen per-sub-field totals. Example: an intA value {3, 0, -1, 7}
        ''' yields {2}, since only positive numbers count; a strA value {"a", "", Nothing} yields
        ''' {1}.
        ''' </summary>
        Public Function ZaehlElemente() As Integer()
            Dim AnzahlElem(0) As Integer, d1 As Details, dA() As Details
            Dim i, s As Integer, s8() As String, i8() As Integer, z As String
            Dim typ As datStru.Typen = Me.GibTyp
            ' A value of Nothing counts as zero, giving {0}.
            If feldW Is Nothing Then Return AnzahlElem
            If typ = datStru.Typen.int Then
                s = Me.feldW
                If s > 0 Then AnzahlElem(0) = 1
            End If
            If typ = datStru.Typen.str Then
                z = Me.feldW
                If z <> Nothing AndAlso z.Length > 0 Then AnzahlElem(0) = 1
            End If
            If typ = datStru.Typen.intA Then
                i8 = Me.feldW
                For i = 0 To i8.Length - 1
                    If i8(i) > 0 Then AnzahlElem(0) += 1
                Next
            End If
            If typ = datStru.Typen.strA Then
                s8 = Me.feldW
                For i = 0 To s8.Length - 1
                    If s8(i) IsNot Nothing AndAlso s8(i).Length > 0 Then AnzahlElem(0) += 1
                Next
            End If
            If typ = datStru.Typen.detA Then
                ' Fourteen counters, one per sub-field in the order the Details overload of add
                ' creates them, so index 1 counts dates and index 13 counts notes.
                ReDim AnzahlElem(13)
                dA = Me.feldW
                For Each d1 In dA
                    ZaehlDetail(AnzahlElem, d1)
                Next
            End If
            Return AnzahlElem
        End Function
        ''' <summary>
        ''' Adds one to each counter whose sub-field is filled; the array is passed as a reference,
        ''' so the caller's counters change. For string fields Nothing and "" both count as empty,
        ''' each non-empty tel entry counts separately, and notes are counted through notnr entries
        ''' greater than 0. tel and notnr must be allocated, as Details(True) does, for the For Each
        ''' loops to run.
        ''' </summary>
        Private Sub ZaehlDetail(ByVal anzahlElem As Integer(), ByVal det As Details)
            With det
                If .inhalt <> Nothing AndAlso .inhalt.Length > 0 Then anzahlElem(0) += 1
                If .datum <> Nothing AndAlso .datum.Length > 0 Then anzahlElem(1) += 1
                If .ort <> Nothing AndAlso .ort.Length > 0 Then anzahlElem(2) += 1
                If .loc <> Nothing AndAlso .loc.Length > 0 Then anzahlElem(3) += 1
                If .adr <> Nothing AndAlso .adr.Length > 0 Then anzahlElem(4) += 1
                If .behoe <> Nothing AndAlso .behoe.Length > 0 Then anzahlElem(5) += 1
                If .quel <> Nothing AndAlso .quel.Length > 0 Then anzahlElem(6) += 1
                If .typ <> Nothing AndAlso .typ.Length > 0 Then anzahlElem(7) += 1
                If .age <> Nothing AndAlso .age.Length > 0 Then anzahlElem(8) += 1
                If .vertr <> Nothing AndAlso .vertr.Length > 0 Then anzahlElem(9) += 1
                Dim s As String
                For Each s In .tel
                    If s.Length > 0 Then anzahlElem(10) += 1
                Next
                If .email <> Nothing AndAlso .email.Length > 0 Then anzahlElem(11) += 1
                If .www <> Nothing AndAlso .www.Length > 0 Then anzahlElem(12) += 1
                Dim i As Integer
                For Each i In .notnr
                    If i > 0 Then anzahlElem(13) += 1
                Next
            End With
        End Sub
        ''' <summary>
        ''' Walks both lists index by index and returns False at the first differing entry, or True
        ''' if none differs; dat must have been built by the same constructor so that dat.elem(n) is
        ''' the same field, and it needs at least as many entries. Kinds det and detA are compared
        ''' through SindGleichDet, and kein entries are only checked for Nothing.
        ''' </summary>
        Public Function SindGleich(ByVal dat As datStru) As Boolean
            Dim df As datStru, df1, df2 As Details, s1, s2 As String, i1, i2, n As Integer
            Dim t1 As datStru.Typen
            For n = 0 To elem.Length - 1
                With elem(n)
                    df = dat.elem(n)
                    t1 = .GibTyp
                    ' An entry that is Nothing on one side only counts as a difference, whatever
                    ' its kind.
                    If .feldW Is Nothing And df.feldW IsNot Nothing Then Return False
                    If .feldW IsNot Nothing And df.feldW Is Nothing Then Return False
                    ' Visual Basic string comparison treats Nothing and "" as equal, so an unset
                    ' string matches an empty one.
                    If t1 = datStru.Typen.str Then
                        s1 = .feldW
                        s2 = df.feldW
                        If s1 <> s2 Then Return False
                    End If
                    If t1 = datStru.Typen.int Then
                        i1 = .feldW
                        i2 = df.feldW
                        If i1 <> i2 Then Return False
                    End If
                    If t1 = datStru.Typen.det Then
                        df1 = .feldW
                        df2 = df.feldW
                        If df1.SindGleichDet(df2) = False Then Return False
                    End If
                    ' Arrays of different length are equal when the common prefix matches and the
                    ' extra items of the longer one are empty: {"a"} equals {"a", ""} but not
                    ' {"a", "b"}.
                    If t1 = datStru.Typen.strA Then
                        Dim ss1() As String = .feldW
                        Dim ss2() As String = df.feldW
                        Dim k, l As Integer
                        l = Math.Min(ss1.Length, ss2.Length)
                        For k = 0 To l - 1
                            If ss1(k) <> ss2(k) Then Return False
                        Next
                        ' After the first loop k equals l, so these loops continue from the end of
                        ' the common prefix; when ss1 is the longer array, the next loop starts
                        ' past the end of ss2 and does nothing.
                        For k = k To ss1.Length - 1
                            If ss1(k) <> Nothing Then Return False
                        Next
                        For k = k To ss2.Length - 1
                            If ss2(k) <> Nothing Then Return False
                        Next
                    End If
                    ' Same rule for integers, where the extra items must be 0: {5} equals {5, 0}
                    ' but not {5, 2}.
                    If t1 = datStru.Typen.intA Then
                        Dim ii1() As Integer = .feldW
                        Dim ii2() As Integer = df.feldW
                        Dim k, l As Integer
                        l = Math.Min(ii1.Length, ii2.Length)
                        For k = 0 To l - 1
                            If ii1(k) <> ii2(k) Then Return False
                        Next
                        For k = k To ii1.Length - 1
                            If ii1(k) <> Nothing Then Return False
                        Next
                        For k = k To ii2.Length - 1
                            If ii2(k) <> Nothing Then Return False
                        Next
                    End If
                    If t1 = datStru.Typen.detA Then
                        Dim d1() As Details = .feldW
                        Dim d2() As Details = df.feldW
                        Dim k As Integer
                        ' Unlike the other array kinds, Details arrays must have the same length
                        ' to be equal.
                        If d1.Length <> d2.Length Then Return False
                        For k = 0 To d1.Length - 1
                            If d1(k).SindGleichDet(d2(k)) = False Then Return False
                        Next
                    End If
                End With
            Next
            Return True
        End Function
        ''' <summary>
        ''' Collects differences as a flat array of triples (label, value in this list, value in
        ''' dat), so item 3*m is a label and items 3*m+1 and 3*m+2 are the two values; an empty
        ''' result means nothing was reported. Like SindGleich, it pairs entries by index. When only
        ''' one side has a given kind, the missing side is treated as Nothing, 0 or an empty array.
        ''' </summary>
        Public Function Unterschiede(ByVal dat As datStru) As String()
            Dim US(-1) As String
            Dim df As datStru, _
                      s1, s2 As String, _
                    i1, i2, n, k As Integer, ss1() As String, ss2() As String
            Dim t1, t2 As datStru.Typen
            For n = 0 To elem.Length - 1
                With elem(n)
                    df = dat.elem(n)
                    t1 = .GibTyp
                    t2 = df.GibTyp
                    If t1 = datStru.Typen.str Or t2 = datStru.Typen.str Then
                        s1 = Nothing : s2 = Nothing
                        If t1 = datStru.Typen.str Then s1 = .feldW
                        If t2 = datStru.Typen.str Then s2 = df.feldW
                        ' Example: if an entry labelled X holds "a" here and "b" in dat, the
                        ' triple X, a, b is appended.
                        If s1 <> s2 Then Unterschied(US, n, s1, s2)
                    End If
                    If t1 = datStru.Typen.int Or t2 = datStru.Typen.int Then
                        i1 = 0 : i2 = 0
                        If t1 = datStru.Typen.int Then i1 = .feldW
                        If t2 = datStru.Typen.int Then i2 = df.feldW
                        If i1 <> i2 Then Unterschied(US, n, i1, i2)
                    End If
                    If t1 = datStru.Typen.det Or t2 = datStru.Typen.det Then
                    End If
                    If t1 = datStru.Typen.strA Or t2 = datStru.Typen.strA Then
                        ReDim ss1(-1), ss2(-1)
                        If t1 = datStru.Typen.strA Then ss1 = .feldW
                        If t2 = datStru.Typen.strA Then ss2 = df.feldW
                        For k = 0 To Math.Min(ss1.Length, ss2.Length) - 1
                            If ss1(k) <> ss2(k) Then Unterschied(US, n, ss1(k), ss2(k))
                        Next
                        ' Every extra item of the longer array is reported against Nothing, even
                        ' when it is empty, whereas SindGleich accepts empty extras.
                        For k = k To ss1.Length - 1
                            Unterschied(US, n, ss1(k), Nothing)
                        Next
                        For k = k To ss2.Length - 1
                            Unterschied(US, n, Nothing, ss2(k))
                        Next
                    End If
                    If t1 = datStru.Typen.intA Or t2 = datStru.Typen.intA Then
                        Dim ii1() As Integer = {}
                        Dim ii2() As Integer = {}
                        If t1 = datStru.Typen.intA Then ii1 = .feldW
                        If t2 = datStru.Typen.intA Then ii2 = df.feldW
                        For k = 0 To Math.Min(ii1.Length, ii2.Length) - 1
                            If ii1(k) <> ii2(k) Then Unterschied(US, n, ii1(k), ii2(k))
                        Next
                        ' Extra integers are reported against 0.
                        For k = k To ii1.Length - 1
                            Unterschied(US, n, ii1(k), 0)
                        Next
                        For k = k To ii2.Length - 1
                            Unterschied(US, n, 0, ii2(k))
                        Next
                    End If
                    ' Differing block pairs are expanded into per-sub-field triples by the Details
                    ' overload of Unterschied; extra blocks on either side are compared with a new
                    ' Details.
                    If t1 = datStru.Typen.detA Or t2 = datStru.Typen.detA Then
                        Dim d1() As Details = .feldW
                        Dim d2() As Details = df.feldW
                        For k = 0 To Math.Min(d1.Length, d2.Length) - 1
                            If d1(k).SindGleichDet(d2(k)) = False Then Unterschied(US, n, d1(k), d2(k))
                        Next
                        For k = k To d1.Length - 1
                            Unterschied(US, n, d1(k), New Details)
                        Next
                        For k = k To d2.Length - 1
                            Unterschied(US, n, New Details, d2(k))
                        Next
                    End If
                End With
            Next
            Return US
        End Function
        ''' <summary>
        ''' Appends one triple: with three items already present, the array grows to six and the new
        ''' items land at indices 3, 4 and 5.
        ''' </summary>
        Private Sub Unterschied(ByRef USchiede As String(), ByVal index As Integer, _
                                ByVal strg1 As String, ByVal strg2 As String)
            Dim i As Integer = USchiede.Length
            ReDim Preserve USchiede(i + 2)
            USchiede(i) = elem(index).klarT
            USchiede(i + 1) = strg1
            USchiede(i + 2) = strg2
        End Sub
        ''' <summary>
        ''' Integer form of the same append; both values are written with ToString, so a side that
        ''' is missing shows as 0.
        ''' </summary>
        Private Sub Unterschied(ByRef USchiede As String(), ByVal index As Integer, _
                                ByVal i1 As Integer, ByVal i2 As Integer)
            Dim i As Integer = USchiede.Length
            ReDim Preserve USchiede(i + 2)
            USchiede(i) = elem(index).klarT
            USchiede(i + 1) = i1.ToString
            USchiede(i + 2) = i2.ToString
        End Sub
        ''' <summary>
        ''' Merges the differences between two event blocks: the result of det1.Unterschiede is read
        ''' as triples whose first item is a sub-field label, and each such label is prefixed with
        ''' this entry's klarT before the triples are copied to the end of USchiede.
        ''' </summary>
        Private Sub Unterschied(ByRef USchiede As String(), ByVal index As Integer, _
                                ByVal det1 As Details, ByVal det2 As Details)
            Dim k, l, i As Integer, klarT As String
            klarT = elem(index).klarT
            Dim us() As String = det1.Unterschiede(det2)
            k = us.Length : l = USchiede.Length
            ' Grows the array by exactly k items and uses l as the write position, starting at the
            ' old length.
            ReDim Preserve USchiede(k + l - 1)
            For i = 0 To us.Length - 1
                If i Mod 3 = 0 Then
                    ' Short combined labels get a hyphen, longer ones are joined directly: Geb
                    ' with Ort gives Geb-Ort (3 + 3 < 10), while Pers-Quelle with Ort gives
                    ' Pers-QuelleOrt; an empty sub-label leaves klarT unchanged.
                    If klarT.Length + us(i).Length < 10 And us(i).Length > 0 Then
                        USchiede(l) = klarT & "-" & us(i)
                    Else
                        USchiede(l) = klarT & us(i)
                    End If
                Else
                    USchiede(l) = us(i)
                End If
                l += 1
            Next
        End Sub
    End Structure
    Partial Public Structure Details
        Dim locnr As Integer
        Dim notnr() As Integer
        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless constructor, so the Boolean
        ''' argument only selects this initialising constructor and its value is ignored; every
        ''' string becomes "" and every array is allocated empty.
        ''' </summary>
        Sub New(ByVal unbenutzt As Boolean)
            inhalt = "" : datum = "" : ort = "" : loc = "" : locnr = 0
            adr = "" : behoe = "" : quel = ""
            typ = "" : age = "" : vertr = ""
            email = ""
            www = ""
            ReDim tel(-1)
            ReDim notiz(-1), notnr(-1)
        End Sub
        ''' <summary>
        ''' Returns True only when every string field is Nothing or "" (a string compared with
        ''' Nothing is unequal only when it is non-empty) and the tel and notiz arrays are empty;
        ''' locnr and notnr are not checked. A block made by Details(True) is therefore empty, and
        ''' tel and notiz must be allocated because their Length is read directly.
        ''' </summary>
        Public Function IstLeer() As Boolean
            Dim istLe As Boolean = True
            With me
                If .inhalt   <> Nothing Then istLe = False
                If .datum    <> Nothing Then istLe = False
                If .ort      <> Nothing Then istLe = False
                If .loc      <> Nothing Then istLe = False
                If .adr      <> Nothing Then istLe = False
                If .behoe    <> Nothing Then istLe = False
                If .quel     <> Nothing Then istLe = False
                If .typ      <> Nothing Then istLe = False
                If .age      <> Nothing Then istLe = False
                If .vertr    <> Nothing Then istLe = False
                If .email    <> Nothing then istLe = False
                If .www      <> Nothing then istLe = False
                If .tel.Length > 0     Then istLe = False
                If .notiz.Length > 0 Then istLe = False
            End With
            Return istLe
        End Function
    End Structure

End Class
