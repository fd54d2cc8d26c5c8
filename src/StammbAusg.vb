' Declares a Windows Forms window along with the state its processing code shares between calls:
' the controls, and the private arrays, constants and settings for persons, family links and
' output lines. The constructor runs the base Form constructor, then InitializeComponent. Dispose
' releases the component container before handing off to the base form. Field initializers run in
' declaration order when an instance is created, so a field built from another field takes the
' value that field held at that moment.
Option Explicit On 

Imports System
Imports System.ComponentModel
Imports System.Windows.Forms

Partial Public Class StammbAusg
    Inherits System.Windows.Forms.Form

#Region " Vom Windows Form-Designer generierter Code "

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu

    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Only an explicit disposal, where disposing is True, touches components; on the finalizer
        ' path managed objects may already be collected, so only the base class runs.
        If disposing Then
            ' The guard keeps Dispose from failing when the container was never created.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths, so the form's own window and controls are released
        ' either way.
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers in the class bind to these controls through Handles clauses; each
    ''' field is Nothing until a control is assigned to it.
    ''' </summary>
    Friend WithEvents btnStart As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents rtfVorschau As System.Windows.Forms.RichTextBox
    Friend WithEvents tbGedDatei As System.Windows.Forms.TextBox
    Friend WithEvents btnEinlesen As System.Windows.Forms.Button
    Friend WithEvents cbStartpers As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnSpeichern As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tbRtfDatei As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents rdEinfach As System.Windows.Forms.RadioButton
    Friend WithEvents rdKomfort As System.Windows.Forms.RadioButton
    Friend WithEvents TrackBar1 As System.Windows.Forms.TrackBar
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents UpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnEnde As System.Windows.Forms.Button
    Friend WithEvents rdGemeinsam As System.Windows.Forms.RadioButton
    Friend WithEvents rdSeitweise As System.Windows.Forms.RadioButton
    Friend WithEvents LabelFortschr As System.Windows.Forms.Label
    Friend WithEvents pgrFortschritt As System.Windows.Forms.ProgressBar
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuDatei As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGebListe As System.Windows.Forms.MenuItem
    Friend WithEvents MenuHilfe As System.Windows.Forms.MenuItem
    Friend WithEvents MenuSonderfkt As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDateiGedcom As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDateiRtf As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuVergl As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHilfeVerw As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInfoUeber As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHilfeTeilbaum As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEnde As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHilfeOberfl As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTextformat As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHilfePListen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHilfeBedien As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHilfeTech As System.Windows.Forms.MenuItem
    Friend WithEvents mnuVerarbPers As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAscii As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHilfeSeitenw As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBegrenz As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHilfeGrund As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGebDatum As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUnicode As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTodDatum As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHilfeGebListe As System.Windows.Forms.MenuItem
    Friend WithEvents mnuVerw2Pers As System.Windows.Forms.MenuItem
    Friend WithEvents mnuVerw2Weg As System.Windows.Forms.MenuItem
#End Region

    ''' <summary>
    ''' Public and False by default, so it reads False until some code sets it.
    ''' </summary>
    Public fortsetzen As Boolean
    ''' <summary>
    ''' Shared, so all instances of the form use this one array; it is Nothing until assigned and
    ''' outlives any single window.
    ''' </summary>
    Public Shared AuswahlPersonen() As Integer

    Dim prsNull As Person
    Dim prs() As Person
    Dim familien(,) As Integer
    Const leerz As Char = " "c
    Const abstandG As Int32 = 4
    Dim abstandP As Integer = 4
    ''' <summary>
    ''' Built from the constant abstandG, so it always holds four spaces.
    ''' </summary>
    Dim abstGwStr As New String(leerz, abstandG)
    ''' <summary>
    ''' Built once from abstandP's initial value 4, because initializers run in order; later
    ''' assignments to abstandP do not change this string.
    ''' </summary>
    Dim abstPtStr As New String(leerz, abstandP)
    ''' <summary>
    ''' With no As clause, the type is inferred from the Char literal. These are box-drawing
    ''' characters for lines and junctions: for example, ┬ joins a horizontal line to a branch going
    ''' down.
    ''' </summary>
    Const UNIwaagr = "─"c
    Const UNIsenkr = "│"c
    Const UNIre_un = "┐"c
    Const UNIli_un = "┌"c
    Const UNImi_un = "┬"c
    Const UNIli_ob = "└"c
    Const UNIkreuz = "┼"c
    Const UNImi_ob = "┴"c
    Const UNIre_ob = "┘"c
    Const UNIre_mi = "├"c
    Const UNIvweis = "▲"c

    ''' <summary>
    ''' A complete RTF fragment holding only the \page control word, which forces a page break where
    ''' it is inserted into rich text.
    ''' </summary>
    Const seitenwechsel = "{\rtf1\page }"

    Dim fehlertext As String
    Dim zoomFakt As Double
    Dim farbDiff As Integer
    Dim verarbeitet As Boolean
    Dim part1Str As String
    Dim part2Str As String
    Dim verwSchaft(,,) As Integer
    ''' <summary>
    ''' An upper bound of -1 in the first dimension gives zero rows of three columns (indexes 0 to
    ''' 2), so the array is not Nothing and GetLength(0) is 0.
    ''' </summary>
    Dim partSchaft(,) As Integer = New Integer(-1, 2) {}
    Dim verweise() As String
    Dim dargestellt() As Boolean
    ''' <summary>
    ''' Zero rows of four columns, indexes 0 to 3.
    ''' </summary>
    Dim doppPers(,) As Integer = New Integer(-1, 3) {}
    ''' <summary>
    ''' Zero rows of three columns, like partSchaft.
    ''' </summary>
    Dim koord(,) As Integer = New Integer(-1, 2) {}
    Dim bearbFamilien() As Boolean
    Dim bearbPers() As Integer
    Dim bearbPersErled() As Boolean
    Dim ausschluesse() As Integer
    Dim sippZeilen(,) As Integer
    Dim seitTeil(,) As Integer
    Dim ausgZeilen() As String
    Dim ausgUStri() As Boolean
    Dim ausgFarbe() As Integer
    ''' <summary>
    ''' A jagged array: each inner array is separate and may have its own length.
    ''' </summary>
    Dim partKetten()() As Integer
    ''' <summary>
    ''' Nothing until assigned, so any lookup through it needs an instance first.
    ''' </summary>
    Dim rm As System.Resources.ResourceManager
    Dim famFortschr As Integer
    Dim erweitert(,) As Integer
    Dim hatPartner(,) As Boolean
    Dim istPartner(,) As Boolean
    Dim drehPartner(,) As Boolean
    Dim PersBreit(,) As Integer
    Dim HalbBreit(,) As Integer
    Dim kinderAnz(,) As Integer
    Dim posByte(,) As Integer

End Class
