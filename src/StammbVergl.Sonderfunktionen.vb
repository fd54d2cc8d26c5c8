' Adds three menu functions to the comparison form, all driven by the first file's arrays
' personen1, familien1, notizen1 and locaten1, whose index 0 is used only as a template. The
' element count and element definition handlers build a datStru from personen1(0) and familien1(0)
' to learn the element layout. They fill parallel arrays, one slot or row per counted element, and
' pass them to a StammbVglAnzElem dialog. The partial tree handler asks whether to output a list
' or a Gedcom file, then chains the Teilbaum selection calls, each using the results of the
' earlier ones.
Partial Public Class StammbVergl
    Inherits System.Windows.Forms.Form

    Private Sub mnuAnzElem_Click(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) _
                           Handles mnuAnzElem.Click
        ' With only the template at index 0 there is nothing to count, so the menu does nothing.
        If personen1.Length() <= 1 Then Exit Sub
        If familien1.Length() <= 1 Then Exit Sub
        Dim dstr As New datStru(personen1(0), familien1(0))
        Dim istr, jstr As datStru
        Dim aElem() As Integer, Elementnam1(), Elementnam2() As String, j As Integer
        Dim pers As person, fam As familie, erster As Boolean
        j = 0
        ' A first pass sizes the arrays: one slot per element that ZaehlEinbeziehen accepts, plus
        ' two slots for the note and location totals.
        For Each istr In dstr.elem
            If istr.ZaehlEinbeziehen() Then j = j + 1
        Next istr
        j = j + 2
        ReDim aElem(j - 1)
        ReDim Elementnam1(j - 1), Elementnam2(j - 1)
        j = 0
        For Each jstr In dstr.elem
            If jstr.ZaehlEinbeziehen() Then
                Elementnam1(j) = jstr.klarT
                ' "=" is shown as "-", so a split tag reads like an ordinary tag path.
                Elementnam2(j) = jstr.syntx.Replace("=", "-")
                j = j + 1
            End If
        Next jstr
        ' The last two slots are filled after the loop from notizen1 and locaten1 rather than by
        ' ElemZaehlen.
        Elementnam1(j) = "Notizen" : Elementnam2(j) = "NOTE" : j = j + 1
        Elementnam1(j) = "Ortangaben" : Elementnam2(j) = "_LOC"

        ' erster skips the first person, which only serves as a template like index 0.
        erster = True '1. Datei
        For Each pers In personen1
            dstr = New datStru(pers, familien1(0))
            If Not erster Then ElemZaehlen(dstr, aElem)
            erster = False
        Next pers
        erster = True
        ' Families are counted against personen1(0), so only the family part of each datStru adds
        ' real values.
        For Each fam In familien1
            dstr = New datStru(personen1(0), fam)
            If Not erster Then ElemZaehlen(dstr, aElem)
            erster = False
        Next fam
        ' The "- 1" leaves out index 0 of each array, matching the person and family loops that
        ' skip it.
        j = aElem.Length() - 2
        aElem(j) = notizen1.Length() - 1
        j = aElem.Length() - 1
        aElem(j) = locaten1.Length() - 1
        Dim anzElemDlg As New StammbVglAnzElem(aElem, _
                                             Elementnam1, Elementnam2)
        anzElemDlg.ShowDialog()
    End Sub

    ''' <summary>
    ''' Adds the counts of one datStru into elemente slot by slot. Arrays are reference types, so
    ''' the caller's array sees the changes even though it is passed ByVal. Slot j advances in the
    ''' same order as the name arrays in mnuAnzElem.
    ''' </summary>
    Public Sub ElemZaehlen(ByVal dstr As datStru, ByVal elemente() As _
        Integer)
        Dim jstr As datStru
        Dim j, k, l As Integer
        Dim aElem() As Integer
        ' j is the next slot to fill, and k counts how many following elements must be skipped.
        j = 0 : k = 0
        For Each jstr In dstr.elem
            If k > 0 Then
                k = k - 1
            Else
                ' An included element adds only aElem(0) to one slot.
                aElem = jstr.ZaehlElemente()
                If jstr.ZaehlEinbeziehen() Then
                    elemente(j) = elemente(j) + aElem(0)
                    j = j + 1
                Else
                    ' A non-included element spreads its whole array over consecutive slots. For
                    ' example, a length of 3 fills slots j to j+2.
                    For l = 0 To aElem.Length() - 1
                        elemente(j) = elemente(j) + aElem(l)
                        j = j + 1
                    Next l
                    ' The next aElem.Length elements are then skipped, because the array just
                    ' added already covers their slots and they must not be counted twice.
                    k = aElem.Length()
                End If
            End If
        Next jstr
    End Sub

    ''' <summary>
    ''' Returns the length of an Integer or String array, and 1 for Nothing or any other object. For
    ''' example, {} gives 0, {4,7} gives 2, and a single Integer gives 1.
    ''' </summary>
    Public Function AnzahlUnterElem(ByVal element As Object) As Integer
        'Achtung, kann sowohl ein Integer-Array als auch ein
        'String-Array erhalten. Deshalb der Object-Parameter
        Dim ielem() As Integer = New Integer() {}
        Dim selem() As String = New String() {}, i As Integer
        i = 1
        If Not (element Is Nothing) Then
            If element.GetType() Is ielem.GetType() Then
                ielem = element : i = ielem.Length()
            End If
            If element.GetType() Is selem.GetType() Then
                selem = element : i = selem.Length()
            End If
        End If
        AnzahlUnterElem = i
    End Function

    Private Sub mnuDefElem_Click(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) _
                           Handles mnuDefElem.Click
        ' Builds a table of indent levels, element names and Gedcom-style tag lines for every
        ' element, with the same template precondition as mnuAnzElem.
        If personen1.Length() <= 1 Then Exit Sub
        If familien1.Length() <= 1 Then Exit Sub
        Dim dstr As New datStru(personen1(0), familien1(0))
        Dim istr, jstr As datStru
        Dim Elementanzahl, anzElem, Einzug, EinzEnd As Integer
        Dim syntx As String, Element() As String
        Dim Einrueck() As String, Syntaxis() As String, i As Integer
        Dim erster As Boolean
        Elementanzahl = 0
        For Each istr In dstr.elem
            If istr.ZaehlEinbeziehen() Then
                Elementanzahl = Elementanzahl + 1
            End If
            ' An element ending in "-ADDR" gets an extra CONT row, so it needs an extra slot.
            If istr.syntx.EndsWith("-ADDR") Then
                Elementanzahl = Elementanzahl + 1
            End If
        Next istr
        ' The +8 covers the fixed rows written outside the loop: Person, Familie and the six note
        ' and location rows. The +1 adds one more slot.
        Elementanzahl = Elementanzahl + 8
        Elementanzahl = Elementanzahl + 1
        ReDim Einrueck(Elementanzahl - 1)
        ReDim Element(Elementanzahl - 1)
        ReDim Syntaxis(Elementanzahl - 1)
        Elementanzahl = 0
        Einrueck(Elementanzahl) = "0"
        Element(Elementanzahl) = "Person"
        Syntaxis(Elementanzahl) = "@I...@ INDI"
        Elementanzahl = Elementanzahl + 1
        erster = True
        For Each jstr In dstr.elem
            ' The Familie header row goes in once, before the first element whose syntx starts
            ' with "FAM-".
            If jstr.syntx.StartsWith("FAM-") And erster Then
                Einrueck(Elementanzahl) = "0"
                Element(Elementanzahl) = "Familie"
                Syntaxis(Elementanzahl) = "@F...@ FAM"
                erster = False
                Elementanzahl = Elementanzahl + 1
            End If
            If jstr.ZaehlEinbeziehen Then
                syntx = jstr.syntx
                anzElem = 0
                Einzug = 0
                ' The loop counts the dashes to get the depth and leaves Einzug on the last dash.
                ' For "INDI-BIRT-DATE" it finds dashes at 4 and 9, giving anzElem 2 and Einzug 9.
                ' The row then reads "-- -- DATE" with indent "2".
                EinzEnd = syntx.IndexOf("-")
                While EinzEnd > 0
                    anzElem = anzElem + 1
                    Einzug = EinzEnd
                    EinzEnd = syntx.IndexOf("-", EinzEnd + 1)
                End While
                ' A "=" after the last dash splits the tag into two rows. For "INDI-NAME=GIVN",
                ' the first row is "-- NAME" at indent 1. Then anzElem becomes 2 and Einzug moves
                ' to the "=", so the next row is "-- -- GIVN".
                EinzEnd = syntx.IndexOf("=", Einzug + 1)
                If EinzEnd > 0 Then
                    Einrueck(Elementanzahl) = anzElem.ToString()
                    i = anzElem
                    Syntaxis(Elementanzahl) = ""
                    While i > 0
                        Syntaxis(Elementanzahl) = Syntaxis(Elementanzahl) & _
                            "-- "
                        i = i - 1
                    End While
                    Syntaxis(Elementanzahl) = Syntaxis(Elementanzahl) & _
                        syntx.Substring(Einzug + 1, (EinzEnd - 1) - Einzug)
                    Element(Elementanzahl) = jstr.langT
                    Elementanzahl = Elementanzahl + 1
                    anzElem = anzElem + 1
                    Einzug = EinzEnd
                End If
                ' This row is written for every included element. It holds the text after Einzug,
                ' which is either the last tag or the part after "=".
                Einrueck(Elementanzahl) = anzElem.ToString()
                Syntaxis(Elementanzahl) = ""
                i = anzElem
                While i > 0
                    Syntaxis(Elementanzahl) = Syntaxis(Elementanzahl) & "-- "
                    i = i - 1
                End While
                Syntaxis(Elementanzahl) = Syntaxis(Elementanzahl) & _
                    jstr.syntx.Substring(Einzug + 1)
                Element(Elementanzahl) = jstr.langT
                Elementanzahl = Elementanzahl + 1
                ' The CONT row sits one level below the address row and reuses its name with
                ' "-Fortsetzung".
                If jstr.syntx.EndsWith("-ADDR") Then
                    anzElem = anzElem + 1
                    Einrueck(Elementanzahl) = anzElem.ToString()
                    Syntaxis(Elementanzahl) = ""
                    i = anzElem
                    While i > 0
                        Syntaxis(Elementanzahl) = Syntaxis(Elementanzahl) & _
                            "-- "
                        i = i - 1
                    End While
                    Syntaxis(Elementanzahl) = Syntaxis(Elementanzahl) & "CONT"
                    Element(Elementanzahl) = Element(Elementanzahl - 1) & _
                            "-Fortsetzung"
                    Elementanzahl = Elementanzahl + 1
                End If
            End If
        Next jstr
        ' Fixed rows for note records with CONT and CONC lines, and for _LOC records with NAME and
        ' NOTE subtags.
        Einrueck(Elementanzahl) = "0"
        Element(Elementanzahl) = "Notiz"
        Syntaxis(Elementanzahl) = _
               "@N...@ NOTE"
        Elementanzahl = Elementanzahl + 1
        Einrueck(Elementanzahl) = "1"
        Element(Elementanzahl) = "Text"
        Syntaxis(Elementanzahl) = "-- CONT"
        Elementanzahl = Elementanzahl + 1
        Einrueck(Elementanzahl) = "1"
        Element(Elementanzahl) = "Text-Fortsetzung"
        Syntaxis(Elementanzahl) = "-- CONC"
        Elementanzahl = Elementanzahl + 1
        Einrueck(Elementanzahl) = "0"
        Element(Elementanzahl) = "Ortsangabe"
        Syntaxis(Elementanzahl) = "@L...@ _LOC"
        Elementanzahl = Elementanzahl + 1
        Einrueck(Elementanzahl) = "1"
        Element(Elementanzahl) = "Name"
        Syntaxis(Elementanzahl) = "-- NAME"
        Elementanzahl = Elementanzahl + 1
        Einrueck(Elementanzahl) = "1"
        Element(Elementanzahl) = "Notiz"
        Syntaxis(Elementanzahl) = "-- NOTE"
        Elementanzahl = Elementanzahl + 1
        ' This constructor receives three string arrays, unlike the integer-count call in
        ' mnuAnzElem.
        Dim SBElemMitEinrueck As _
            New StammbVglAnzElem(Einrueck, Element, Syntaxis)
        SBElemMitEinrueck.ShowDialog()
    End Sub

    Private Sub mnuTeilbaum_Click(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) _
                           Handles mnuTeilbaum.Click
        Dim Dialogant As MsgBoxResult, Nachricht As String
        Nachricht = "Diejenigen Personen und deren Familien, die zuletzt im Programm "
        Nachricht = Nachricht & " 'Stammbaum-Ausgabe' verarbeitet wurden, werden ausgegeben. "
        Nachricht = Nachricht & "Das hat dann einen Sinn, wenn es sich dort um dieselbe "
        Nachricht = Nachricht & "Gedcom-Datei handelte, die hier als '1. Datei', also auf der "
        Nachricht = Nachricht & "linken Seite, eingelesen wurde." + vbCrLf + vbCrLf
        Nachricht = Nachricht & "Sollen die Personen als Liste ausgegeben werden (ja)" + vbCrLf
        Nachricht = Nachricht & "oder stattdessen als Gedcom-Datei (nein)?"
        ' Yes chooses the list, No chooses the Gedcom file, and Cancel leaves every branch below
        ' unused.
        Dialogant = MsgBox(Nachricht, _
           MsgBoxStyle.YesNoCancel, "Teilstammbaum")
        Dim pl(), fl(), ll(), nl() As Integer
        ' Both outputs need the persons first, because TeilbaumFamilien selects from pl.
        If Dialogant = MsgBoxResult.Yes Or _
            Dialogant = MsgBoxResult.No Then
            pl = TeilbaumPersonen()
            fl = TeilbaumFamilien(pl)
        End If
        ' Only the Gedcom output gathers locations and notes. TeilbaumNotizen also takes ll, so
        ' TeilbaumLocaten must run first.
        If Dialogant = MsgBoxResult.No Then
            ll = TeilbaumLocaten(pl, fl)
            nl = TeilbaumNotizen(pl, fl, ll)
        End If
        If Dialogant = MsgBoxResult.Yes Then
            TeilbaumListe(pl, fl)
        End If
        If Dialogant = MsgBoxResult.No Then
            ' The Gedcom output receives fl, ll and nl but not pl.
            TeilbaumGedcom(fl, ll, nl)
        End If
    End Sub

End Class
