Imports DorraVo

''' <summary>
''' Frische Back-office-Datenbank, angelegt durch den eigenen Start des Back office (wie BackOfficeDatenbank
''' in BackEnd.Tests): ein neuer Ordner im aktuellen Verzeichnis mit PARAM.INI und Datenordner, darauf
''' clsSqlHandler.OpenDatabase(1), das die Datenbank mit allen Tabellen erstellt (Datenordner PSQL wie run/). PARAM.INI nennt den
''' Ordner relativ (".\NAME\"), denn readParam schreibt die Werte groß und kahelp schneidet den Datenpfad
''' am letzten Backslash ab.
''' </summary>
Public Class BackOfficeDatenbank
    Implements IDisposable

    Public ReadOnly Datenbank As String = "BO" & Guid.NewGuid().ToString("N").Substring(0, 10).ToUpperInvariant()
    Public ReadOnly Ordner As String = Path.Combine(Directory.GetCurrentDirectory(), Datenbank)
    Public ReadOnly SqlHandler As clsSqlHandler

    Public ReadOnly Property DatenPfad As String
        Get
            Return Path.Combine(Ordner, "PSQL")
        End Get
    End Property

    Public Sub New()
        Directory.CreateDirectory(DatenPfad)
        ' kalog schreibt seine Kopie nach c:\mfserver (unter Mono im aktuellen Verzeichnis)
        Directory.CreateDirectory(Path.Combine("c:", "mfserver"))
        File.WriteAllText(Path.Combine(Ordner, "PARAM.INI"),
            "[SYSTEM]" & vbCrLf & "PRSTART=.\" & Datenbank & "\" & vbCrLf &
            "[SQL]" & vbCrLf & "SQLSERVER=localhost" & vbCrLf & "SQLDATENBANK=" & Datenbank & ";.\" & Datenbank & "\PSQL" & vbCrLf)
        SqlHandler = New clsSqlHandler("001", 1, Ordner)
        SqlHandler.OpenDatabase(1)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        SqlHandler.CloseDB_Connection()
        Try
            Directory.Delete(Ordner, True)
        Catch ex As IOException
        Catch ex As UnauthorizedAccessException
        End Try
    End Sub
End Class
