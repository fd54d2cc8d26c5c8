''' <summary>
''' Holds one person's names, date strings and flags, set by a constructor that copies its six
''' arguments.
''' </summary>
Public Structure Person
    Public famname As String
    Public vorname As String
    Public gebdatum As String
    Public toddatum As String
    Public lebdaten As String
    Public geschlt As Boolean
    Public lebt As Boolean
    Public indi As Integer
    Public Sub New(ByVal fam As String, ByVal vor As String, ByVal geb As String, ByVal tod As String, ByVal leb As String, ByVal geslt As Boolean)
        famname = fam
        vorname = vor
        gebdatum = geb
        toddatum = tod
        lebdaten = leb
        geschlt = geslt
        ' lebt starts True whatever tod holds, and indi is left at 0.
        lebt = True
    End Sub
End Structure
