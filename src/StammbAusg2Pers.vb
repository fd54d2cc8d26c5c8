Public Class StammbAusg2Pers

	Private prs() As Person
	Private koord(,) As Integer		'Koordinaten
	Private verwSchaft(,,) As Integer
	Private partSchaft(,) As Integer
	Private doppPers(,) As Integer
	Public partKetten()() As Integer
	Private obenFrei As Integer

	Private unbenutzt As Boolean

	'Als Args für diesen Konstruktor keine Parameter übergeben!
	Sub New()
		'Dieser Aufruf ist für den Windows-Formular-Designer erforderlich.
		InitializeComponent()
	End Sub

	'Konstruktor, wenn Combos benötigt
	Sub New(ByVal item1() As Object, ByVal prs() As Person, ByVal koord(,) As Integer,
	 ByVal doppPers(,) As Integer, ByVal verwSchaft(,,) As Integer, ByVal partSchaft(,) As Integer)
		Dim sLbltext As String
		Dim p, pp As Integer
		'Parameterbeschreibung siehe fedDtbSchema

		sLbltext = "Es werden diejenigen Personen angezeigt, die auf zwei "
		sLbltext &= "Wegen miteinander verwandt sind. Solche "
		sLbltext &= "Verwandtschaften entstehen zum Beispiel durch "
		sLbltext &= "Eheschließungen zwischen Cousin/Cousine."

		'Dieser Aufruf ist für den Windows-Formular-Designer erforderlich.
		InitializeComponent()

		If item1 IsNot Nothing Then cbPers1.Items.AddRange(item1)
		If item1 IsNot Nothing Then cbPers2.Items.AddRange(item1)
		If item1 IsNot Nothing Then btnOK.Enabled = False	'Combo wird bei Entstehung benutzt

		If item1 Is Nothing Then cbPers1.Visible = False
		If item1 Is Nothing Then cbPers2.Visible = False
		If item1 Is Nothing Then Me.Text = "2-Wege-Verwandschaften"

		If item1 Is Nothing Then lblBeschrift.Text = sLbltext

		p = btnEnde.Location.X
		pp = btnEnde.Location.Y
		' Moves the Cancel button into tb1's area, where tb1 (added first, so in front) covers it.
		' It still closes the form on Esc.
		btnEnde.Location = New Point(p, pp + 100)

		Me.prs = prs
		Me.koord = koord
		Me.verwSchaft = verwSchaft
		Me.partSchaft = partSchaft
		Me.doppPers = doppPers

		' Height above the text box. SizeChanged keeps it constant.
		obenFrei = Me.Size.Height - tb1.Size.Height
	End Sub

	Private Sub btnEnde_Click(ByVal sender As System.Object, _
	 ByVal e As System.EventArgs) Handles btnEnde.Click
		Me.Close()
	End Sub

	Private Sub StammbAusg2Pers_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.SizeChanged
		Dim p As Integer

		' SizeChanged can fire during construction, before obenFrei is set.
		If Not Me.Visible Then Exit Sub

		p = Me.Size.Height - obenFrei
		' The width is ignored because DockStyle.Bottom stretches tb1.
		tb1.Size = New Size(1, p)
	End Sub

	Private Sub cbPers1_SelectedIndexChanged(ByVal sender As System.Object, _
	 ByVal e As System.EventArgs) Handles cbPers1.SelectedIndexChanged
		Dim p1, p2 As Integer

		p1 = PersonAusCombobox(cbPers1)
		p2 = PersonAusCombobox(cbPers2)

		'Buttons nur freigeben, wenn zwei verschiedene Personen gewählt
		If p1 = 0 Or p2 = 0 Or p1 = p2 Then
			btnOK.Enabled = False
		Else
			btnOK.Enabled = True
		End If
	End Sub

	Private Sub cbPers2_SelectedIndexChanged(ByVal sender As System.Object, _
	 ByVal e As System.EventArgs) Handles cbPers2.SelectedIndexChanged
		cbPers1_SelectedIndexChanged(Nothing, Nothing)
	End Sub

	''' <summary>
	''' Expects item text ending in "(number)". For "Meier (42)", "(" is at 6 and Substring(7, 2)
	''' gives "42". Returns 0 when nothing is selected. Text without a trailing number makes Parse
	''' throw.
	''' </summary>
	Public Function PersonAusCombobox(ByVal combo As System.Windows.Forms.ComboBox) As Integer
		Dim anz, p1, p2 As Integer
		Dim sR As String

		sR = combo.SelectedItem

		If sR = Nothing Then
			Return 0
		End If

		p1 = sR.LastIndexOf("(")
		p2 = sR.Length

		anz = System.Int32.Parse(sR.Substring(p1 + 1, p2 - p1 - 2))
		Return anz
	End Function

	Private Sub btnOK_Click(ByVal sender As System.Object, _
	 ByVal e As System.EventArgs) Handles btnOK.Click
		Dim p1, p2 As Integer
		Dim sText As String

		' The chains are built on the first click and reused afterwards.
		If partKetten.Length = 0 Then
			partKettenErstellen()
		End If

		' Hidden combos mean the form was created with item1 = Nothing.
		If Not cbPers1.Visible Then	'D.h. Max. Verwandschaft
			Verwandt2Wege()
			Exit Sub
		End If
		p1 = PersonAusCombobox(cbPers1)
		p2 = PersonAusCombobox(cbPers2)


		If p1 = 0 Or p2 = 0 Then Exit Sub

		sText = VerwandtschaftAufbereiten(p1, p2, -1)

		tb1.Text = sText
	End Sub

	''' <summary>
	''' Builds partKetten. Each entry holds the Sippe of its first person and the Sippe of its last
	''' person (negative while the chain is still open), followed by persons in which each neighbour
	''' is a partner. A partnership between two persons not placed in any Sippe is never added.
	''' </summary>
	Public Sub partKettenErstellen()
		Dim i, psNr, anzPK, anz, sichtb, p1, p2, p, p3, selber, ZA As Integer
		Dim bewertet() As Boolean

		'Prinzip:
		'	In Schleife zunächst Ketten bebauen zwischen Personen von denen
		'	übereinstimmende Koordinaten vorliegen.

		Me.Cursor = Cursors.WaitCursor

		zA = partSchaft.GetLength(0) - 1
		ReDim bewertet(zA)

		'Partnerschaften aus doppPers mit Kennung -1 gelten als bewertet
		anz = doppPers.GetLength(0) - 1
		' Partnerships listed in doppPers with -1 in column 3 are left out of all chains.
		For i = 0 To anz
			If doppPers(i, 3) = -1 Then
				p = doppPers(i, 2)
				bewertet(p) = True
			End If
		Next

		anzPK = 0
		' Each pass adds at most one partnership and then restarts from index 0, so chains created
		' in this pass are seen. The Do ends after a full pass with no change.
		Do
			'Schleife über alle Partnerschaften
			anz = partSchaft.GetLength(0) - 1
			For psNr = 0 To anz
				If Not bewertet(psNr) Then
					p1 = partSchaft(psNr, 0)
					p2 = partSchaft(psNr, 1)

					'Zunächst Fälle, bei denen beide eingeordnet
					If koord(p1, 2) >= 0 And koord(p2, 2) >= 0 Then
						ReDim Preserve partKetten(anzPK)
						Dim arr(3) As Integer
						partKetten(anzPK) = arr
						partKetten(anzPK)(0) = koord(p1, 2)
						partKetten(anzPK)(1) = koord(p2, 2)
						partKetten(anzPK)(2) = p1
						partKetten(anzPK)(3) = p2
						anzPK += 1
						bewertet(psNr) = True
						Exit For
					End If


					'Zwischenfall
					If koord(p1, 2) >= 0 And koord(p2, 2) >= 0 Then
						For i = 0 To partKetten.Length - 1
							sichtb = partKetten(i).Length - 1
							selber = 0
							If partKetten(i)(1) < 0 Then	'Kette nicht geschlossen
								If partKetten(i)(sichtb) = p1 Then selber = p2
								If partKetten(i)(sichtb) = p2 Then selber = p1
							End If


							If selber > 0 Then	'Gefunden, jetzt einordnen
								sichtb += 1
								ReDim Preserve partKetten(anzPK)(sichtb)
								partKetten(anzPK)(sichtb) = selber
							End If
						Next

						If i <= partKetten.Length - 1 Then
							anzPK += 1
							bewertet(psNr) = True
							Exit For
						End If

					End If

					'Dann untere und obere Kette
					If koord(p1, 2) >= 0 Or koord(p2, 2) >= 0 Then

						'Gesuchte Person raussuchen
						selber = 0
						If koord(p2, 2) >= 0 Then
							selber = p1
							p3 = p2
						End If

						If koord(p1, 2) >= 0 Then
							selber = p2
							p3 = p1
						End If

						'Offene Kette suchen
						For i = 0 To partKetten.Length - 1
							sichtb = partKetten(i).Length - 1
							p = 0
							If partKetten(i)(1) < 0 Then
								If partKetten(i)(sichtb) = selber Then p = p3
								If partKetten(i)(sichtb) = p3 Then p = selber
							End If

							If p > 0 Then	 'Gefunden
								Exit For
							End If
						Next

						If i <= partKetten.Length - 1 Then	'Schleifenabbruch?
							sichtb += 1
							ReDim Preserve partKetten(i)(sichtb)
							partKetten(i)(sichtb) = p

							' If the appended person is placed, this closes the chain. If not, the
							' value stays negative and the chain remains open.
							partKetten(i)(1) = koord(p, 2)

							bewertet(psNr) = True
						Else
							' Starts a new chain at the placed partner. Its end Sippe is negative,
							' so the chain is open.
							ReDim Preserve partKetten(anzPK)
							Dim arr(3) As Integer
							partKetten(anzPK) = arr
							partKetten(anzPK)(0) = koord(p3, 2)
							partKetten(anzPK)(1) = koord(selber, 2)
							partKetten(anzPK)(2) = p3
							partKetten(anzPK)(3) = selber
							anzPK += 1
							bewertet(psNr) = True
						End If
						Exit For
					End If

				End If
			Next

			'Sobald eine Schleife keinen Eintrag vornehmen konnte, alles erledigt
			If psNr = partSchaft.GetLength(0) Then Exit Do
		Loop
		Me.Cursor = Cursors.Default
	End Sub

	Public Sub partKettenKontrollanzeige()
		Dim i, glied, laenge, kette As Integer
		Dim zeile As String

		'KONTROLLE
		tb1.Text = "Kontrollanzeige" & vbCrLf
		For kette = 0 To partKetten.Length - 1
			zeile = partKetten(kette)(0) & " - "
			zeile += partKetten(kette)(1) & vbTab
			For glied = 2 To partKetten(kette).Length - 1
				i = partKetten(kette)(glied)
				zeile += prs(i).famname.Trim & ", " + prs(i).vorname.Trim
				If glied = 2 Then zeile += " / "
				If glied > 2 Then zeile += " // "
			Next
			laenge = zeile.Length
			' Each chain has at least two persons, so the line ends in " // ", which is 4
			' characters.
			zeile = zeile.Substring(0, laenge - 4) & vbCrLf

			tb1.Text = tb1.Text & zeile
		Next

	End Sub


	Public Function VerwandtschaftAufbereiten(ByVal p1 As Integer, ByVal p2 As Integer, _
	 ByVal doppIndex As Integer) As String
		Dim PartKette() As Integer
		Dim j, vorPK, p, nachPK, kettenNr, pos As Integer
		Dim sText, anfText, endText As String
		Dim prv As Collections.ArrayList
		Dim si1, si2 As Integer

		si1 = koord(p1, 2)
		si2 = koord(p2, 2)

		' Row doppIndex describes the person's second placement; -1 means none.
		If doppIndex >= 0 Then si1 = doppPers(doppIndex, 3)

		sText = "#  "

		'Stehen den Personen Partnerketten vorwärts/rückwärts?
		anfText = ""
		If si1 < 0 Then
			prv = PartVerknuepfen(p1, False)
			If prv Is Nothing Then Return "#  Fehler"
			si1 = prv(0)
			p1 = prv(1)
			anfText = prv(2)
			' Cuts the leading "oo ". Callers in turn cut this function's leading "#  ".
			sText &= anfText.Substring(3)
		Else
			sText &= PersonInTextform(p1)
		End If

		endText = ""
		If si2 < 0 Then
			prv = PartVerknuepfen(p2, True)
			If prv Is Nothing Then Return "#  Fehler"
			si2 = prv(0)
			p2 = prv(1)
			endText = prv(2)
		End If

		'Absteigende und aufsteigende Linien verbinden
		PartKette = SippenVerknuepf(si1, si2)

		vorPK = doppIndex
		For j = 0 To PartKette.Length - 1
			kettenNr = PartKette(j)

			'Bestimmung der gemeinsamen Person und Mittelpunktsverbindung
			p = 0
			nachPK = partKetten(kettenNr).Length - 1
			' The entry person is the end of the chain that lies in the current Sippe. The
			' direction of travel decides whether the chain is read forward or backward.
			If partKetten(kettenNr)(0) = si1 Then p = partKetten(kettenNr)(2)
			If partKetten(kettenNr)(1) = si1 Then p = partKetten(kettenNr)(nachPK)

			'Behandlung der Partnerschaft p1 - p
			If p <> p1 Then
				sText &= InnerhSippeVerkn(p1, p, vorPK)
				p1 = p
			End If


			'Behandlung der Mittelpunktsverbindung, vorwärts
			If partKetten(kettenNr)(0) = si1 Then
				For nachPK = 3 To partKetten(kettenNr).Length - 1
					p = partKetten(kettenNr)(nachPK)
					sText &= "oo " & PersonInTextform(p)
				Next
				p1 = p
				pos = partKetten(kettenNr)(1)
			End If

			'Behandlung der Mittelpunktsverbindung, rückwärts
			If partKetten(kettenNr)(1) = si1 Then
				For nachPK = partKetten(kettenNr).Length - 2 To 2 Step -1
					p = partKetten(kettenNr)(nachPK)
					sText &= "oo " & PersonInTextform(p)
				Next
				p1 = p
				pos = partKetten(kettenNr)(0)
			End If

			' The alternative placement applies only to the first segment.
			vorPK = -1
			si1 = pos
		Next


		'Nochmal für den End
		If p1 <> p2 Then sText &= InnerhSippeVerkn(p1, p2, vorPK)

		sText &= endText

		Return sText
	End Function

	''' <summary>
	''' Finds the first chain that contains p. Returns the start Sippe, the start person, and the
	''' partner text between p and the start person. Returns Nothing if p is in no chain.
	''' </summary>
	Public Function PartVerknuepfen(ByVal p As Integer, ByVal vorwaerts As Boolean) As Collections.ArrayList
		Dim kette, glied, k, p2 As Integer
		Dim ha As New Collections.ArrayList

		For kette = 0 To partKetten.Length - 1
			For glied = 2 To partKetten(kette).Length - 1
				If partKetten(kette)(glied) = p Then
					ha.Add(partKetten(kette)(0))
					ha.Add(partKetten(kette)(2))
					Dim text As String = ""

					'Für Rückwärts
					If Not vorwaerts Then
						For k = glied To 2 Step -1
							p2 = partKetten(kette)(k)
							text += "oo " & PersonInTextform(p2)
						Next
					End If

					'Für Vorwärts
					If vorwaerts Then
						For k = 3 To glied
							p2 = partKetten(kette)(k)
							text += "oo " & PersonInTextform(p2)
						Next
					End If
					ha.Add(text)
					Return ha
				End If
			Next
		Next

		'Kette konnte nicht gefunden werden
		Return Nothing
	End Function

	''' <summary>
	''' Breadth-first search over Sippen, using only closed chains that join two different Sippen.
	''' Each chain is used at most once. stufen(level) holds triples: chain number, index of the
	''' predecessor triple in the previous level, and the Sippe reached. The result is an empty
	''' array both when si1 = si2 and when si2 cannot be reached.
	''' </summary>
	Public Function SippenVerknuepf(ByVal si1 As Integer, ByVal si2 As Integer) As Integer()
		'Return: Die Verknüpfung der beiden Sippen
		Dim v(-1) As Integer

		'Je Eintrag werden gespeichert: Kettennr., Index des Vordereintrags, Sippe
		Dim bewert(partKetten.Length - 1) As Boolean	'Schon bearb. Ketten

		Dim idx, stufe, kette, laenge, p, pp As Integer
		Dim stufen()() As Integer

		For p = 0 To partKetten.Length - 1
			If partKetten(p)(1) = -1 Then bewert(p) = True
			If partKetten(p)(0) = partKetten(p)(1) Then bewert(p) = True
		Next


		ReDim stufen(0)
		ReDim stufen(0)(2)
		stufen(0)(0) = -1
		stufen(0)(1) = -1
		stufen(0)(2) = si1

		Do
			'Schleife über der ganzen Vordereinträge
			For stufe = 0 To stufen.Length - 1
				'Schleife über alle Personeneinträge
				For idx = 0 To stufen(stufe).Length - 1 Step 3
					'Zielsippe erreicht?
					If stufen(stufe)(idx + 2) = si2 Then Exit Do
				Next
			Next

			'Überprüfen, ob über Rumpflinie weitere Vordereinträge
			ReDim Preserve stufen(stufe)
			ReDim stufen(stufe)(-1)
			For idx = 0 To stufen(stufe - 1).Length - 1 Step 3
				pp = stufen(stufe - 1)(idx + 2)

				For kette = 0 To bewert.Length - 1
					If Not bewert(kette) Then
						If partKetten(kette)(0) = pp Or partKetten(kette)(1) = pp Then
							If partKetten(kette)(0) = pp Then p = partKetten(kette)(1)
							If partKetten(kette)(1) = pp Then p = partKetten(kette)(0)

							laenge = stufen(stufe).Length

							ReDim Preserve stufen(stufe)(laenge + 2)
							stufen(stufe)(laenge) = kette	'Kettennr.
							stufen(stufe)(laenge + 1) = idx
							stufen(stufe)(laenge + 2) = p

							bewert(kette) = True
						End If
					End If
				Next
			Next

			'Keine weiteren Einträge vorhanden
			If stufen(stufe).Length = 0 Then Return v
		Loop

		'Umdenken der Datenstruktur in ein vorwärtsgerichtetes Array
		'und Rückgabe
		ReDim v(stufe - 1)

		' Follows the predecessor links back to level 1, so v lists chain numbers in order from
		' si1 to si2.
		Do While stufe > 0
			v(stufe - 1) = stufen(stufe)(idx)
			idx = stufen(stufe)(idx + 1)
			stufe -= 1
		Loop

		Return v
	End Function

	''' <summary>
	''' Links p and pp inside one Sippe. verwSchaft(level, slot, Sippe) holds a person number, 0 for
	''' an empty slot. Each person's path runs toward level 0, and their meeting level is the
	''' highest level where both paths use the same slot. Neither p nor pp is repeated at the start,
	''' but pp ends the text. With p on level 3, pp on level 4 and a meeting on level 1, the text is
	''' "&lt; on 2 &lt; on 1 &gt; on 2 &gt; on 3 &gt; pp".
	''' </summary>
	Public Function InnerhSippeVerkn(ByVal p As Integer, ByVal pp As Integer, ByVal doppIndex As Integer) As String
		Dim ok As Boolean
		Dim a(), b() As Integer
		Dim ai As Integer	'Index-Var
		Dim rs As String
		Dim ebene As Integer

		Dim ebene1, spalte1, ebene2, spalte2 As Integer
		If doppIndex < 0 Then ebene1 = koord(p, 0)
		If doppIndex < 0 Then spalte1 = koord(p, 1)

		If doppIndex >= 0 Then ebene1 = doppPers(doppIndex, 1)
		If doppIndex >= 0 Then spalte1 = doppPers(doppIndex, 2)

		ebene2 = koord(pp, 0)
		spalte2 = koord(pp, 1)
		Dim sippe As Integer = koord(pp, 2)

		Dim maxI As Integer = Math.Max(ebene1, ebene2)

		ReDim a(maxI)
		ReDim b(maxI)
		For ai = 0 To maxI
			a(ai) = -1
			b(ai) = -1
		Next

		'Schleife für die Suche vom oberen Ende nach unten
		maxI = ebene1
		a(maxI) = spalte1
		Do While maxI > 0
			ai = a(maxI)
			maxI -= 1	'Die Ebene unterhalb 

			' One level closer to 0, take the nearest occupied slot at or left of the current
			' index. If there is none, the path stops there and the rest of a() stays -1.
			Do While verwSchaft(maxI, ai, sippe) = 0
				ai -= 1
				If ai < 0 Then
					Exit Do
				End If
			Loop

			If ai < 0 Then
				Exit Do
			End If

			a(maxI) = ai
		Loop

		'Schleife für die Suche vom unteren Ende nach oben
		maxI = ebene2
		b(maxI) = spalte2
		Do While maxI > 0
			ai = b(maxI)
			maxI -= 1	'Die Ebene unterhalb überprüfen

			Do While verwSchaft(maxI, ai, sippe) = 0
				ai -= 1
				If ai < 0 Then
					Exit Do
				End If
			Loop

			If ai < 0 Then
				Exit Do
			End If

			b(maxI) = ai
		Loop


		'Probieren eines Matches bei beiden
		maxI = Math.Max(ebene1, ebene2)

		Do While maxI >= 0 AndAlso a(maxI) <> b(maxI)
			maxI -= 1
		Loop

		'Liegt das doch nicht verwandt sein vor?
		If maxI < 0 Then
			Return "Fehler" & vbCrLf
		End If

		rs = ""

		'Aufbauen des Textes
		ok = True	 'erstmal keine Person anfügen
		For ebene = ebene1 To maxI Step -1
			ai = a(ebene)
			p = verwSchaft(ebene, ai, sippe)	 'z.B. Vater

			If Not ok Then
				rs &= PersonInTextform(p)
			End If

			ok = False
			rs += " < "	 'Verknüpfung
		Next

		ai = rs.Length
		' Drops the trailing " < ". When p itself is the meeting point, nothing is left.
		If ai >= 3 Then
			rs = rs.Substring(0, ai - 3)	 'Entfernung letzte 3 Zeichen
		End If

		' After the For, ebene is maxI - 1, so +2 starts the descent one level below the meeting
		' person. That person was already written on the way up.
		ebene += 2
		Do While ebene <= ebene2
			ai = b(ebene)
			p = verwSchaft(ebene, ai, sippe)

			rs &= " > "
			If Not ok Then rs &= PersonInTextform(p)

			ok = False
			ebene += 1
		Loop
		Return rs
	End Function

	Public Function PersonInTextform(ByVal p As Integer) As String
		Dim rs As String
		rs = prs(p).famname.Trim
		rs &= ", " & prs(p).vorname.Trim
		' The trailing line break puts each following " < ", " > " or "oo " at the start of a
		' line.
		rs &= ", " & prs(p).gebdatum & vbCrLf
		Return rs
	End Function

	Public Sub Verwandt2Wege()
		Dim anz, i, pp, p, p2 As Integer
		Dim rs As String
		Dim rs2 As String

		rs = ""
		anz = doppPers.GetLength(0) - 1
		For i = 0 To anz
			pp = doppPers(i, 0)	'Person
			If rs.Length > 0 Then rs &= vbCrLf
			rs &= "#  "
			' A negative column 3 means the second way runs through the partnership in column 2.
			' Otherwise the row itself gives the second placement.
			If doppPers(i, 3) < 0 Then
				rs &= PersonInTextform(pp) & "oo "

				'Die 2. Person rausfinden
				p2 = doppPers(i, 2)
				If partSchaft(p2, 0) = pp Then p = partSchaft(p2, 1)
				If partSchaft(p2, 1) = pp Then p = partSchaft(p2, 0)
				rs2 = VerwandtschaftAufbereiten(p, pp, -1)
			Else
				rs2 = VerwandtschaftAufbereiten(pp, pp, i)
			End If

			rs &= rs2.Substring(3)
		Next

		tb1.Text = rs
	End Sub
End Class
