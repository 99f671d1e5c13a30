Namespace Global.clsTransTischplan

    ''' <summary>
    ''' Die Texte des Tischplans nach ihrer Nummer, aus der Datei TransTischplan.txt im Ordner des
    ''' Programms (eine Zeile je Text: Nummer=Text). Die Datei wird beim ersten Aufruf gelesen.
    ''' </summary>
    Public Module clsTrans

        Public Const Dateiname As String = "TransTischplan.txt"

        Private texte As Dictionary(Of Integer, String)

        ''' <summary>
        ''' Der Text mit der Nummer; eine Nummer, die die Datei nicht hat, gibt einen leeren Text.
        ''' </summary>
        Public Function TransText(ByVal nummer As Integer) As String
            If texte Is Nothing Then
                Dim neu As New Dictionary(Of Integer, String)
                Dim datei As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Dateiname)
                For Each zeile As String In IO.File.ReadAllLines(datei, Text.Encoding.UTF8)
                    Dim pos As Integer = zeile.IndexOf("=")
                    If pos > 0 Then neu(CInt(zeile.Substring(0, pos))) = zeile.Substring(pos + 1)
                Next
                texte = neu
            End If
            Dim ergebnis As String = String.Empty
            texte.TryGetValue(nummer, ergebnis)
            Return ergebnis
        End Function

    End Module

End Namespace
