''' <summary>
''' Shares the Aktuelle_Tischnummer string and the Aktueller_Splittisch Long as process-wide fields.
''' </summary>
Public Class clsAktuellerTisch

    Public Shared Aktuelle_Tischnummer As String
    Public Shared Aktueller_Splittisch As Long

End Class
