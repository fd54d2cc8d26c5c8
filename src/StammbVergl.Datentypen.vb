' Declares the supporting types for the StammbVergl form: three enumerations, the Details
' structure, and the plain record structures locat and notiz. Details holds the text fields of one
' entry, plus the tel and notiz string arrays. It can be checked against another Details in two
' ways. SindGleichDet returns a single yes/no answer. Unterschiede returns each differing field as
' a (label, own value, other value) triple, appending each triple through the private helper
' Einzelunterschied. The enumerations and the other two structures carry only data in this code.
Partial Public Class StammbVergl
    Inherits System.Windows.Forms.Form
    Public Enum Aktion
        Geb = 0
        Tod = 1
        Tac = 2
        Taa = 3
        Bee = 4
        Knf = 5
        Emi = 6
        Woh = 7
        Eig = 8
        Occ = 9
        Pro = 10
        Rel = 11
        Nam = 12
        Ehe = 13
        Hzt = 14
        Div = 15
        Adr = 16
        kei = 17
    End Enum
    Public Enum UnterAkt
        Datum = 0
        Ort = 1
        Loc = 2
        Adr = 3
        Behoe = 4
        Typ = 5
        Age = 6
        Quel = 7
        Vertr = 8
        Tel = 9
        eMail = 10
        Www = 11
        Notiz = 12
        Cont = 13
        kei = 14
    End Enum
    Public Enum Modus
        zaehlen = 0
        verarb = 1
    End Enum
    Partial Public Structure Details
        Public inhalt As String
        Public datum As String
        Public ort As String
        Public loc As String
        Public adr As String
        Public behoe As String
        Public quel As String
        Public typ As String
        Public age As String
        Public vertr As String
        ''' <summary>
        ''' The array fields tel and notiz are Nothing until code assigns them. Unterschiede checks
        ''' them for Nothing before use, but SindGleichDet reads their Length directly, so it needs
        ''' both arrays allocated on both sides.
        ''' </summary>
        Public tel() As String
        Public email As String
        Public www As String
        Public notiz() As String

        ''' <summary>
        ''' The check runs in two passes. The first pass flags any string field that is empty on one
        ''' side and filled on the other. The second pass compares values and array contents.
        ''' Because VB treats a Nothing string as equal to "", a field that is Nothing on one side
        ''' and "" on the other counts as equal. The And operator does not short-circuit, so both
        ''' operands are always evaluated.
        ''' </summary>
        Public Function SindGleichDet(ByVal daten As Details) As Boolean
            Dim gleich As Boolean = True
            ' zuerst die Strings mit den abrufbaren Daten
            If (Me.inhalt <> Nothing) And (daten.inhalt = Nothing) Then gleich = False
            If (Me.inhalt = Nothing) And (daten.inhalt <> Nothing) Then gleich = False
            If (Me.datum <> Nothing) And (daten.datum = Nothing) Then gleich = False
            If (Me.datum = Nothing) And (daten.datum <> Nothing) Then gleich = False
            If (Me.ort <> Nothing) And (daten.ort = Nothing) Then gleich = False
            If (Me.ort = Nothing) And (daten.ort <> Nothing) Then gleich = False
            If (Me.loc <> Nothing) And (daten.loc = Nothing) Then gleich = False
            If (Me.loc = Nothing) And (daten.loc <> Nothing) Then gleich = False
            If (Me.adr <> Nothing) And (daten.adr = Nothing) Then gleich = False
            If (Me.adr = Nothing) And (daten.adr <> Nothing) Then gleich = False
            If (Me.behoe <> Nothing) And (daten.behoe = Nothing) Then gleich = False
            If (Me.behoe = Nothing) And (daten.behoe <> Nothing) Then gleich = False
            If (Me.quel <> Nothing) And (daten.quel = Nothing) Then gleich = False
            If (Me.quel = Nothing) And (daten.quel <> Nothing) Then gleich = False
            If (Me.typ <> Nothing) And (daten.typ = Nothing) Then gleich = False
            If (Me.typ = Nothing) And (daten.typ <> Nothing) Then gleich = False
            If (Me.age <> Nothing) And (daten.age = Nothing) Then gleich = False
            If (Me.age = Nothing) And (daten.age <> Nothing) Then gleich = False
            If (Me.vertr <> Nothing) And (daten.vertr = Nothing) Then gleich = False
            If (Me.vertr = Nothing) And (daten.vertr <> Nothing) Then gleich = False
            If (Me.email <> Nothing) And (daten.email = Nothing) Then gleich = False
            If (Me.email = Nothing) And (daten.email <> Nothing) Then gleich = False
            If (Me.www <> Nothing) And (daten.www = Nothing) Then gleich = False
            If (Me.www = Nothing) And (daten.www <> Nothing) Then gleich = False
            ' Returns early once a one-sided empty field is found, so the value and array
            ' comparisons only run when every field's emptiness matches.
            If Not gleich Then Return gleich
            ' wenn die Strings soweit mit Wert besetzt oder die Null sind, dann können sie
            ' auf Gleichheit geprüft werden
            If Me.inhalt <> daten.inhalt Then gleich = False
            If Me.datum <> daten.datum Then gleich = False
            If Me.ort <> daten.ort Then gleich = False
            If Me.loc <> daten.loc Then gleich = False
            If Me.adr <> daten.adr Then gleich = False
            If Me.behoe <> daten.behoe Then gleich = False
            If Me.quel <> daten.quel Then gleich = False
            If Me.typ <> daten.typ Then gleich = False
            If Me.age <> daten.age Then gleich = False
            If Me.vertr <> daten.vertr Then gleich = False
            If Me.email <> daten.email Then gleich = False
            If Me.www <> daten.www Then gleich = False
            ' The lengths must agree before the index loops below, otherwise daten.tel(i) or
            ' daten.notiz(i) would run past the end of the shorter array.
            If Me.tel.Length <> daten.tel.Length Then gleich = False
            If Me.notiz.Length <> daten.notiz.Length Then gleich = False
            If Not gleich Then Return gleich
            Dim i As Integer
            ' After the length check above, index i is valid in both arrays. Elements are compared
            ' in order, so the same numbers in a different order make the records unequal.
            For i = 0 To Me.tel.Length - 1
                If Me.tel(i) <> daten.tel(i) Then gleich = False
            Next
            For i = 0 To Me.notiz.Length - 1
                If Me.notiz(i) <> daten.notiz(i) Then gleich = False
            Next

            Return gleich
        End Function

        ''' <summary>
        ''' This returns a flat array of triples: label, first value, second value. The k-th
        ''' difference sits at indices 3k, 3k+1 and 3k+2, so two differences give Length 6. An empty
        ''' array means no difference was found. The field inhalt is reported with the empty label "".
        ''' </summary>
        Public Function Unterschiede(ByVal daten As Details) As String()

            Dim uSchiede() As String = New String() {}
            ' ReDim to upper bound -1 leaves a zero-length array. Einzelunterschied can then grow
            ' it from Length 0, and a caller finding no difference gets an empty array rather than
            ' Nothing.
            ReDim uSchiede(-1)
            ' zuerst die Strings mit den abrufbaren Daten
            If (Me.inhalt <> Nothing) And (daten.inhalt = Nothing) Then Call Einzelunterschied(uSchiede, "", Me.inhalt, "")
            If (Me.inhalt = Nothing) And (daten.inhalt <> Nothing) Then Call Einzelunterschied(uSchiede, "", "", daten.inhalt)
            ' For each field, at most one of the three conditions can hold: only mine filled, only
            ' theirs filled, or both filled and different. So each string field adds at most one
            ' triple. If both sides are empty, whether Nothing or "", nothing is added.
            If (Me.inhalt <> Nothing) And (daten.inhalt <> Nothing) And (Me.inhalt <> daten.inhalt) Then Call Einzelunterschied(uSchiede, "", Me.inhalt, daten.inhalt)

            If (Me.datum <> Nothing) And (daten.datum = Nothing) Then Call Einzelunterschied(uSchiede, "Datum", Me.datum, "")
            If (Me.datum = Nothing) And (daten.datum <> Nothing) Then Call Einzelunterschied(uSchiede, "Datum", "", daten.datum)
            If (Me.datum <> Nothing) And (daten.datum <> Nothing) And (Me.datum <> daten.datum) Then Call Einzelunterschied(uSchiede, "Datum", Me.datum, daten.datum)

            If (Me.ort <> Nothing) And (daten.ort = Nothing) Then Call Einzelunterschied(uSchiede, "Ort", Me.ort, "")
            If (Me.ort = Nothing) And (daten.ort <> Nothing) Then Call Einzelunterschied(uSchiede, "Ort", "", daten.ort)
            If (Me.ort <> Nothing) And (daten.ort <> Nothing) And (Me.ort <> daten.ort) Then Call Einzelunterschied(uSchiede, "Ort", Me.ort, daten.ort)

            If (Me.loc <> Nothing) And (daten.loc = Nothing) Then Call Einzelunterschied(uSchiede, "Loc", Me.loc, "")
            If (Me.loc = Nothing) And (daten.loc <> Nothing) Then Call Einzelunterschied(uSchiede, "Loc", "", daten.loc)
            If (Me.loc <> Nothing) And (daten.loc <> Nothing) And (Me.loc <> daten.loc) Then Call Einzelunterschied(uSchiede, "Loc", Me.loc, daten.loc)

            If (Me.adr <> Nothing) And (daten.adr = Nothing) Then Call Einzelunterschied(uSchiede, "Adr", Me.adr, "")
            If (Me.adr = Nothing) And (daten.adr <> Nothing) Then Call Einzelunterschied(uSchiede, "Adr", "", daten.adr)
            If (Me.adr <> Nothing) And (daten.adr <> Nothing) And (Me.adr <> daten.adr) Then Call Einzelunterschied(uSchiede, "Adr", Me.adr, daten.adr)

            If (Me.behoe <> Nothing) And (daten.behoe = Nothing) Then Call Einzelunterschied(uSchiede, "Behör", Me.behoe, "")
            If (Me.behoe = Nothing) And (daten.behoe <> Nothing) Then Call Einzelunterschied(uSchiede, "Behör", "", daten.behoe)
            If (Me.behoe <> Nothing) And (daten.behoe <> Nothing) And (Me.behoe <> daten.behoe) Then Call Einzelunterschied(uSchiede, "Behör", Me.behoe, daten.behoe)

            If (Me.quel <> Nothing) And (daten.quel = Nothing) Then Call Einzelunterschied(uSchiede, "Quell", Me.quel, "")
            If (Me.quel = Nothing) And (daten.quel <> Nothing) Then Call Einzelunterschied(uSchiede, "Quell", "", daten.quel)
            If (Me.quel <> Nothing) And (daten.quel <> Nothing) And (Me.quel <> daten.quel) Then Call Einzelunterschied(uSchiede, "Quell", Me.quel, daten.quel)

            If (Me.typ <> Nothing) And (daten.typ = Nothing) Then Call Einzelunterschied(uSchiede, "Typ", Me.typ, "")
            If (Me.typ = Nothing) And (daten.typ <> Nothing) Then Call Einzelunterschied(uSchiede, "Typ", "", daten.typ)
            If (Me.typ <> Nothing) And (daten.typ <> Nothing) And (Me.typ <> daten.typ) Then Call Einzelunterschied(uSchiede, "Typ", Me.typ, daten.typ)

            If (Me.age <> Nothing) And (daten.age = Nothing) Then Call Einzelunterschied(uSchiede, "Alter", Me.age, "")
            If (Me.age = Nothing) And (daten.age <> Nothing) Then Call Einzelunterschied(uSchiede, "Alter", "", daten.age)
            If (Me.age <> Nothing) And (daten.age <> Nothing) And (Me.age <> daten.age) Then Call Einzelunterschied(uSchiede, "Alter", Me.age, daten.age)

            If (Me.vertr <> Nothing) And (daten.vertr = Nothing) Then Call Einzelunterschied(uSchiede, "Vtrau", Me.vertr, "")
            If (Me.vertr = Nothing) And (daten.vertr <> Nothing) Then Call Einzelunterschied(uSchiede, "Vtrau", "", daten.vertr)
            If (Me.vertr <> Nothing) And (daten.vertr <> Nothing) And (Me.vertr <> daten.vertr) Then Call Einzelunterschied(uSchiede, "Vtrau", Me.vertr, daten.vertr)

            ' When only one side has a tel array, every element of that array is reported against
            ' "". Elements that are themselves empty are dropped by the equality check in
            ' Einzelunterschied.
            If (Me.tel IsNot Nothing) And (daten.tel Is Nothing) Then
                For Each sti As String In Me.tel
                    Call Einzelunterschied(uSchiede, "Tel", sti, "")
                Next
            End If
            If (Me.tel Is Nothing) And (daten.tel IsNot Nothing) Then
                For Each sti As String In daten.tel
                    Call Einzelunterschied(uSchiede, "Tel", "", sti)
                Next
            End If
            If (Me.tel IsNot Nothing) And (daten.tel IsNot Nothing) Then
                ' hoch is the last index that both arrays share. For lengths 2 and 4, hoch = 1, so
                ' positions 0 and 1 are compared pairwise and the tail loops handle positions 2
                ' and 3.
                Dim hoch As Integer = Math.Min(Me.tel.Length, daten.tel.Length) - 1
                Dim i As Integer
                For i = 0 To hoch
                    If Me.tel(i) <> daten.tel(i) Then Call Einzelunterschied(uSchiede, "Tel", Me.tel(i), daten.tel(i))
                Next
                ' This loop starts from the counter the previous loop left behind, which is the
                ' shorter length. If the loop does not run, i keeps that value. The next loop
                ' depends on it, so at most one of these two tail loops ever runs.
                For i = i To Me.tel.Length - 1
                    Call Einzelunterschied(uSchiede, "Tel", Me.tel(i), "")
                Next
                For i = i To daten.tel.Length - 1
                    Call Einzelunterschied(uSchiede, "Tel", "", daten.tel(i))
                Next
            End If

            ' The triples follow this code order, not the field declaration order: tel differences
            ' come before email and www, and notiz comes last.
            If (Me.email <> Nothing) And (daten.email = Nothing) Then Call Einzelunterschied(uSchiede, "eMail", Me.email, "")
            If (Me.email = Nothing) And (daten.email <> Nothing) Then Call Einzelunterschied(uSchiede, "eMail", "", daten.email)
            If (Me.email <> Nothing) And (daten.email <> Nothing) And (Me.email <> daten.email) Then Call Einzelunterschied(uSchiede, "eMail", Me.email, daten.email)

            If (Me.www <> Nothing) And (daten.www = Nothing) Then Call Einzelunterschied(uSchiede, "www", Me.www, "")
            If (Me.www = Nothing) And (daten.www <> Nothing) Then Call Einzelunterschied(uSchiede, "www", "", daten.www)
            If (Me.www <> Nothing) And (daten.www <> Nothing) And (Me.www <> daten.www) Then Call Einzelunterschied(uSchiede, "www", Me.www, daten.www)

            ' The notiz arrays are handled exactly like tel: a one-sided array is reported element
            ' by element, and two present arrays are compared position by position and then by
            ' their tails.
            If (Me.notiz IsNot Nothing) And (daten.notiz Is Nothing) Then
                For Each sti As String In Me.notiz
                    Call Einzelunterschied(uSchiede, "Notiz", sti, "")
                Next
            End If
            If (Me.notiz Is Nothing) And (daten.notiz IsNot Nothing) Then
                For Each sti As String In daten.notiz
                    Call Einzelunterschied(uSchiede, "Notiz", "", sti)
                Next
            End If
            If (Me.notiz IsNot Nothing) And (daten.notiz IsNot Nothing) Then
                Dim hoch As Integer = Math.Min(Me.notiz.Length, daten.notiz.Length) - 1
                Dim i As Integer
                For i = 0 To hoch
                    If Me.notiz(i) <> daten.notiz(i) Then Call Einzelunterschied(uSchiede, "Notiz", Me.notiz(i), daten.notiz(i))
                Next
                ' Example: Me.notiz has 3 entries and daten.notiz has 1. Then hoch = 0, and the
                ' pairwise loop ends with i = 1. This loop reports Me.notiz(1) and Me.notiz(2)
                ' against "" and leaves i = 3. The next loop runs from 3 to 0, so it does nothing.
                For i = i To Me.notiz.Length - 1
                    Call Einzelunterschied(uSchiede, "Notiz", Me.notiz(i), "")
                Next
                For i = i To daten.notiz.Length - 1
                    Call Einzelunterschied(uSchiede, "Notiz", "", daten.notiz(i))
                Next
            End If
            Return uSchiede
        End Function

        ''' <summary>
        ''' USchiede is passed ByRef because ReDim Preserve allocates a new array. Without ByRef,
        ''' the caller's variable would still point to the old, shorter array and the new triple
        ''' would be lost.
        ''' </summary>
        Private Sub Einzelunterschied(ByRef USchiede() As String, ByVal klarT As String, ByVal wert1 As String, ByVal wert2 As String)
            ' Equal values add nothing. This includes Nothing against "", since VB string
            ' comparison treats them as the same. Some callers pass an unchanged pair, such as an
            ' empty array element against "", and this check drops it.
            If wert1 = wert2 Then Exit Sub
            ' Einzelunterschied in die Tabelle einfügen und alles weitere erledigen
            Dim urspLen As Integer = USchiede.Length
            ' The new upper bound is urspLen + 2, so the Length grows by exactly 3. For example,
            ' from Length 0 the ReDim goes to (2), giving indices 0 to 2, and a second triple goes
            ' to (5), giving Length 6. Existing entries keep their positions.
            ReDim Preserve USchiede(urspLen + 2)
            USchiede(urspLen + 0) = klarT
            USchiede(urspLen + 1) = wert1
            USchiede(urspLen + 2) = wert2
        End Sub

    End Structure
    ''' <summary>
    ''' The arrays notizen and notiznr are declared without a size, so they are Nothing until code
    ''' allocates them. None of the code here keeps their lengths in step.
    ''' </summary>
    Public Structure locat
        Public name As String
        Public loci As Integer
        Public notizen() As String
        Public notiznr() As Integer
        Public zugeord As Boolean
        Public identisch As Boolean
    End Structure
    ''' <summary>
    ''' Pairs a text with an integer. The structure has no methods, so any meaning of noti depends
    ''' on the code that fills it.
    ''' </summary>
    Public Structure notiz
        Public inhalt As String
        Public noti As Integer
    End Structure
End Class
