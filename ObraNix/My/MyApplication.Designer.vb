Option Strict On
Option Explicit On


Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Der Tischplan startet mit Server, Datenbank und Datenpfad aus der PARAM.INI des
        ''' Arbeitsverzeichnisses, oben links, nicht als Vollbild.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Dim param As New readParam.clsReadParam(IO.Path.Combine(IO.Directory.GetCurrentDirectory(), "PARAM.INI"))
            Me.MainForm = New Global.ObraNix.frmTischplanPVSW(0, 0, 0, param.ServerName, param.DatabaseName, New BtrvAccessIxvaza.BtrvAccessIxvaza(param.DataPath_Client))
        End Sub
    End Class
End Namespace
