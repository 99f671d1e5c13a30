''' <summary>
''' Holds a server name and a database name in process-wide shared fields.
''' </summary>
Public Class PsqlConnectionInfo
    Public Shared psql_Server As String
    Public Shared psql_Database As String
End Class
