' Declares the controls and working state of a Windows Forms window whose data fields come in
' pairs suffixed 1 and 2, one set per input file, for persons, families, notes and places. It also
' declares two-dimensional match tables with separate count fields, lists of names, and a few
' length and progress values. The constructor calls the base constructor and then
' InitializeComponent before any other code can touch the control fields. Every array field starts
' as Nothing and every Integer field as zero until other members of the class size and fill them.
Imports Microsoft.VisualBasic.ControlChars
Imports System.Drawing

Partial Public Class StammbVergl
    Inherits System.Windows.Forms.Form

#Region " Vom Designer erzeugter Code "

    ''' <summary>
    ''' MyBase.New runs first, then InitializeComponent; code that reads the WithEvents control
    ''' fields belongs after that call, because those fields stay Nothing until assigned.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' When disposing is True (an explicit Dispose rather than finalization), the components
    ''' container is released first, and only if it was ever created. The base Dispose always runs
    ''' last, in both cases, so the form's own resources are freed after its components.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Holds non-control components and may stay Nothing, which is why Dispose tests it before use.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnEinlesen As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnSpeichern As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbGedDatei1 As System.Windows.Forms.TextBox
    Friend WithEvents tbGedDatei2 As System.Windows.Forms.TextBox
    Friend WithEvents listeZus As System.Windows.Forms.ListView
    Friend WithEvents liste1 As System.Windows.Forms.ListBox
    Friend WithEvents liste2 As System.Windows.Forms.ListBox
    Friend WithEvents person1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents person2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tbDiffDatei As System.Windows.Forms.TextBox
    Friend WithEvents btnZuord As System.Windows.Forms.Button
    Friend WithEvents tbAnzP1 As System.Windows.Forms.TextBox
    Friend WithEvents tbAnzP2 As System.Windows.Forms.TextBox
    Friend WithEvents tbAnzF1 As System.Windows.Forms.TextBox
    Friend WithEvents tbAnzF2 As System.Windows.Forms.TextBox
    Friend WithEvents tbAnzZP As System.Windows.Forms.TextBox
    Friend WithEvents tbAnzZF As System.Windows.Forms.TextBox
    Friend WithEvents btnFixZuord As System.Windows.Forms.Button
    Friend WithEvents tbFixZuord As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnPersZuord As System.Windows.Forms.Button
    Friend WithEvents btnFamZuord As System.Windows.Forms.Button
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDatei1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEnde As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHilfeTech As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDatei2 As System.Windows.Forms.MenuItem
#End Region

    Friend WithEvents mnuDateiErg As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDateiFix As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEhedatum As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSonderfkt As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAusgabe As System.Windows.Forms.MenuItem
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents btnSpeiGed As System.Windows.Forms.Button
    Friend WithEvents tbDiffGed As System.Windows.Forms.TextBox
    Friend WithEvents mnuDateiDiffGed As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHilfeVglGedcom As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGleichnam As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAnzElem As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTeilbaum As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' This is the only Public field in the class, so code outside the form can read and set it;
    ''' the controls are Friend and the Dim fields are Private.
    ''' </summary>
    Public fortsetzen As Boolean
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDefElem As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGebListe As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHilfeBedien As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHilfeOberfl As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInfoUeber As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHilfeGebListe As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHilfeTeilbaum As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnEnde As System.Windows.Forms.Button
    Friend WithEvents LabelFortschr As System.Windows.Forms.Label
    Friend WithEvents mnuHilfeVergl As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Declared without bounds, so these arrays are Nothing until a ReDim; reading their length or
    ''' indexing them before that fails.
    ''' </summary>
    Dim undefAnz() As Integer
    Dim undef() As String
    Dim undefBez() As String
    ' group: Konstanten, Variable
    ' Personen-Liste
    Dim personen1() As person
    Dim personen2() As person
    ' Familien-Liste
    Dim familien1() As familie
    Dim familien2() As familie
    ' Notizen
    Dim notizen1() As notiz
    Dim notizen2() As notiz
    ' Orte 
    Dim locaten1() As locat
    Dim locaten2() As locat
    ' end group: Konstanten, Variable

    ' Ergebnis-Verweis-Felder der alphabetischen bzw. chronologischen Zuordnungen (Personen)
    Dim zuordP(,) As Integer
    ' Ergebnis-Felder der Familienzuordnung
    Dim zuordF(,) As Integer
    ''' <summary>
    ''' Like zuordP and zuordF, this table has no bounds until a ReDim, and ReDim Preserve can only
    ''' change its last dimension.
    ''' </summary>
    Dim zuordO(,) As Integer ' Orte
    ''' <summary>
    ''' These counts start at zero and nothing here ties them to the bounds of zuordP, zuordF or
    ''' zuordO, so code reading the tables must not assume that the array size equals the count.
    ''' </summary>
    Dim anzZuordP As Integer
    Dim anzZuordF As Integer
    Dim anzZuordO As Integer
    ' Array der Namen benötigter doppelter Gleichnamen
    Dim doppel() As String
    ' Array der Namen einzeln auftretender Personen in zwei GEDCOMs
    Dim notfehl() As String
    Dim famfehl() As String
    Dim locfehl() As String
    Dim gleichnam1() As String
    Dim gleichnam2() As String

    ' group: Parameter
    ' eine Standardkonstante, die nur deshalb nötig ist, um trim zu ersetzen
    Const leerz As Char = " "c
    Dim schritt As Integer
    Dim textPersZuord As String
    Dim lesfehler As String
    Dim leswarnen As String
    ' group: Sonderlänge
    Dim laepers As Integer
    Dim laevor As Integer
    Dim laegeb As Integer
    ' ende group: Sonderlänge
    ' ende group: Parameter
    Private rm As System.Resources.ResourceManager 'Ressource-Text-Manager

End Class
