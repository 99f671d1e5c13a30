Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Die Beschriftungen, die der Tischplan aus den Texten nach Nummer nimmt (clsTrans).
    ''' </summary>
    Private Sub InitializeText()
        btnZiffernblock.Text = clsTransTischplan.clsTrans.TransText(1039)
    End Sub

End Class
