Option Explicit On

Imports System.IO
Imports System.Text.ASCIIEncoding

Module StammbZubeh

    ''' <summary>
    ''' Alternates the export and comparison dialogs until one reports no continuation or is closed
    ''' within 2 seconds.
    ''' </summary>
    Public Sub Main()
        Dim BeginnZeit As DateTime

        Do ' alle Programme starten
            BeginnZeit = Now
            Dim StammAusgDlg As New StammbAusg  ' erzeugen
            StammAusgDlg.ShowDialog() ' als Dialog anzeigen
            If StammAusgDlg.fortsetzen Then ' weitermachen, wurde oben nicht abgebrochen und
                ' Closing a dialog in under 2 seconds counts as a request to quit.
                If Now.AddSeconds(-2) > BeginnZeit Then ' wenn Dialog mehr als 2 sec. angezeigt
                    BeginnZeit = Now 'dann hat der Anwender versucht etwas einzugeben oder zu verändern und 
                    Dim StammVrglDlg As New StammbVergl  ' das Programm wird angezeigt
                    StammVrglDlg.ShowDialog()
                    If StammVrglDlg.fortsetzen Then ' wenn nicht in diesem Programm abgebrochen und erneut
                        If Now.AddSeconds(-2) > BeginnZeit Then ' wenn Dialog mehr als 2 sec. angezeigt
                            '     wird der Anfang wieder gestartet
                        Else ' wenn wieder nach weniger als 2 sec. geschlossen wird, dann aussteigen
                            Exit Do
                        End If
                    Else ' wenn in diesem Programm abgebrochen, dann aussteigen
                        Exit Do
                    End If
                Else  ' wenn nach weniger als 2 sec. geschlossen wurde, dann aussteigen
                    Exit Do
                End If
            Else ' wenn nach Ende abgebrochen
                Exit Do ' dann aussteigen, sonst weitermachen
            End If
        Loop

    End Sub

    Public Function IsNumerisch(ByVal UebText As String) As Boolean
        Dim Zahl As Integer
        Dim Ergebnis As Boolean = True
        Try
            ' CInt throws for text that is no number, such as "abc" or "12abc", and for values
            ' beyond the Integer range.
            Zahl = CInt(UebText)
        Catch ex As Exception
            Ergebnis = False
        End Try
        Return Ergebnis
    End Function

    ''' <summary>
    ''' Only the folder must exist, not the file; any path exception gives False.
    ''' </summary>
    Public Function IstPfadGueltig(ByVal pfadname As String) As Boolean
        Dim DateiInfo As FileInfo
        Try
            DateiInfo = New FileInfo(pfadname)
            If Not DateiInfo.Directory.Exists Then
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Function IsGanzzahl(ByVal UebStrg As String) As Boolean
        Dim Ergebnis As Boolean = True
        Dim i As Integer
        Dim Zeichen As Char
        ' An empty string passes because the loop never runs.
        For i = 0 To UebStrg.Length - 1
            Zeichen = UebStrg.ToCharArray()(i)
            If Not Char.IsDigit(Zeichen) Then Ergebnis = False
        Next
        Return Ergebnis
    End Function
End Module
