Imports System.IO

''' <summary>
''' Creates, checks and deletes the marker file TPG0001.bew in the directory held in
''' clsKassenverzeichnis.aktKassenverzeichnis. Datei_erzeugen first asks Datei_vorhanden and refuses
''' to touch an existing file; otherwise it writes a single text line. Datei_loeschen deletes the
''' file only if it is there. Errors are caught and shown in a modal frmMessagebox, so no method
''' here throws to its caller.
''' </summary>
Public Class clsDatei

    Private clsDateipfad As New clsKassenverzeichnis

    Public Function Datei_vorhanden(ByVal Datei As String) As Boolean
        Try
            ' File.Exists does not throw for an empty or invalid path, so those cases also return
            ' False.
            If File.Exists(Datei) Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Dim MsgBox As New frmMessagebox("Es ist ein Fehler aufgetreten!", "Datei", 2, 1)
            MsgBox.ShowDialog()
        End Try
    End Function

    ''' <summary>
    ''' Returns the folder of the executing assembly through FileInfo.DirectoryName.
    ''' </summary>
    Private Function GetAppDLLPath_alt() As String
        Dim strPfad As String = Reflection.Assembly.GetExecutingAssembly.Location
        Dim file As New FileInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)

        Return (file.DirectoryName)

    End Function

    Public Sub Datei_erzeugen()
        Dim strDateiname As String = "TPG0001.bew"
        ' aktKassenverzeichnis must be set first; the file name is appended after a single
        ' backslash.
        Dim strAppDLLPath As String = clsKassenverzeichnis.aktKassenverzeichnis & "\" & strDateiname
        If Datei_vorhanden(strAppDLLPath) Then
            Dim MsgBox As New frmMessagebox("Datei exisitiert bereits!", "Datei", 2, 1)
            MsgBox.ShowDialog()
            Exit Sub
        End If
        Try
            ' CreateNew throws if the file has appeared since the check, and the Catch reports
            ' that.
            Dim fs As New FileStream(strAppDLLPath, IO.FileMode.CreateNew)
            Dim sw As New StreamWriter(fs)
            sw.WriteLine("Tischplan gesperrt!")
            sw.Close()
            fs.Close()
        Catch ex As Exception
            Dim MsgBox As New frmMessagebox("Es ist ein Fehler aufgetreten!", "Datei", 2, 1)
            MsgBox.ShowDialog()
        End Try
    End Sub

    Public Sub Datei_loeschen()
        Dim strDateiname As String = "TPG0001.bew"
        Dim strAppDLLPath As String = clsKassenverzeichnis.aktKassenverzeichnis & "\" & strDateiname
        Try
            If File.Exists(strAppDLLPath) Then
                File.Delete(strAppDLLPath)
            End If
        Catch ex As Exception
            Dim MsgBox As New frmMessagebox("Es ist ein Fehler aufgetreten!", "Datei", 2, 1)
            MsgBox.ShowDialog()
        End Try
    End Sub

End Class
