''' <summary>
''' A dialog for choosing which partnerships to exclude. The constructor builds one label per row of
''' familien from two persons' names, fills the combo box with them, and shows the incoming
''' exclusion indices as labels in the list. The add and remove buttons are enabled or disabled by
''' comparing label texts. On OK, every listed label is mapped back to its row index in
''' ausschluesse.
''' </summary>
Public Class StammbAusgBegrenz

	Public ausschluesse() As Integer
	''' <summary>
	''' One label per familien row, with an empty string for skipped rows, so fam(i) always belongs
	''' to row i.
	''' </summary>
	Private fam() As String

	Public Sub New()
		MyBase.New()

		'Dieser Aufruf ist für Windows Form-Designer erforderlich.
		InitializeComponent()
	End Sub

	Public Sub New(ByVal familien(,) As Integer, ByVal prs() As Person, ByVal ausschluesse() As Integer)
		MyBase.New()

		'Dieser Aufruf ist für Windows Form-Designer erforderlich.
		InitializeComponent()

		'Fügen Sie Initialisierungen nach dem Aufruf von InitializeComponent() hinzu.
		Dim aktfam As String
		Dim ok As Boolean
		Dim i As Integer
		Dim p1, p2 As Person

		ReDim fam(familien.GetLength(0) - 1)
		For i = 0 To familien.GetLength(0) - 1
			ok = True
			' A row is skipped if either person index is below 1.
			If familien(i, 0) < 1 Then ok = False
			If familien(i, 1) < 1 Then ok = False
			If ok Then
				p1 = prs(familien(i, 0))
				p2 = prs(familien(i, 1))
				' With surnames "A" and "C" and first names "B" and "D", the label becomes "A, B
				' oo C, D".
				aktfam = p1.famname.Trim & ", " & p1.vorname.Trim
				aktfam = aktfam + " oo "
				aktfam = aktfam & p2.famname.Trim & ", " & p2.vorname.Trim
				Me.cbPartSch.Items.Add(aktfam)
			Else
				aktfam = ""
			End If
			fam(i) = aktfam
		Next

		If Me.cbPartSch.Items.Count = 0 Then
			Me.cbPartSch.Enabled = False
			Me.listPartAus.Enabled = False
			Me.btnZufueg.Enabled = False
			Me.btnOK.Enabled = False
			Me.listPartAus.Items.Add("Es gibt keine Partnerschaften")
		Else
			Me.cbPartSch.SelectedIndex = 0
			For i = 0 To ausschluesse.Length - 1
				' Each incoming exclusion indexes fam directly, so it must be a valid row number.
				Me.listPartAus.Items.Add(fam(ausschluesse(i)))
			Next
		End If
		Me.btnEntf.Enabled = False
	End Sub

	Private Sub btnZufueg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZufueg.Click
		Dim i As Integer
		If Me.cbPartSch.SelectedIndex >= 0 Then
			For i = 0 To Me.listPartAus.Items.Count - 1
				If Me.cbPartSch.Text = Me.listPartAus.Items(i) Then Exit For
			Next
			' i reaches Count only when no listed label matched, so the same label is never added
			' twice.
			If i = Me.listPartAus.Items.Count Then
				Me.listPartAus.Items.Add(Me.cbPartSch.Text)
			End If
		End If
		Me.btnZufueg.Enabled = False
	End Sub

	Private Sub btnEntf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEntf.Click
		Dim aktpos As Integer
		aktpos = Me.listPartAus.SelectedIndex
		If aktpos >= 0 Then
			Me.listPartAus.Items.RemoveAt(aktpos)
			' Re-checks whether the combo selection can now be added again.
			Me.cbPartSch_SelectedIndexChanged(Nothing, Nothing)
		End If
	End Sub

	Private Sub cbPartSch_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPartSch.SelectedIndexChanged
		Dim i As Integer
		If Me.cbPartSch.SelectedIndex < 0 Then
			Me.btnZufueg.Enabled = False
		Else
			For i = 0 To Me.listPartAus.Items.Count - 1
				If Me.cbPartSch.Text = Me.listPartAus.Items(i) Then Exit For
			Next
			If i = Me.listPartAus.Items.Count Then
				Me.btnZufueg.Enabled = True
			Else
				Me.btnZufueg.Enabled = False
			End If
		End If
	End Sub

	Private Sub listPartAus_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles listPartAus.SelectedIndexChanged
		If Me.listPartAus.SelectedIndex >= 0 Then
			Me.btnEntf.Enabled = True
		Else
			Me.btnEntf.Enabled = False
		End If
	End Sub

	Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
		Dim z, idx As Integer
		Dim aktpar As String
		' An empty list gives Count - 1 = -1, which yields an empty array.
		ReDim Me.ausschluesse(Me.listPartAus.Items.Count - 1)
		For z = 0 To Me.listPartAus.Items.Count - 1
			aktpar = CType(Me.listPartAus.Items(z), String)
			For idx = 0 To Me.fam.Length - 1
				' Labels are matched by text, so duplicate labels resolve to the first matching
				' row.
				If Me.fam(idx) = aktpar Then
					Me.ausschluesse(z) = idx
					Exit For
				End If
			Next
		Next
		Me.DialogResult = DialogResult.OK
	End Sub

End Class
