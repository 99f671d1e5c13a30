''' <summary>
''' Shares the directory path that clsDatei joins with its marker file name.
''' </summary>
Public Class clsKassenverzeichnis
    Public Shared aktKassenverzeichnis As String

End Class
