' Handles the lock button on the table plan by cancelling any pending action, passing "L" to
' Tischnummer_uebergeben and closing the form. When mitKellnerschloss is false, it first clears
' table focus, the panel and the keypad caption. The delegates declare callback signatures.
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports Pervasive.Data.SqlClient


Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

    Private Sub btnLock_Click(sender As Object, e As EventArgs) Handles btnLock.Click
        btnAufheben.ForeColor = System.Drawing.Color.Aqua
        Zuordnungsbuttons_zurueckstellen()
        Tischnummer_ermitteln()
        ' Both branches cancel, but only when Tischzusammenaufheben is set are the buttons then
        ' disabled.
        If Tischzusammenaufheben Then
            cmdAbbrechen_Click(sender, e)
            Buttons_enablen(False)
        Else
            cmdAbbrechen_Click(sender, e)
        End If
        btnInfo.BackColor = System.Drawing.Color.LightSteelBlue
        Stammgast_info = False
        ' Benutzer ausloggen
        Tischnummer_uebergeben("L")


        ' Either branch closes the form, and the cleanup runs only before the close.
        If mitKellnerschloss Then
            Me.Close()
        Else

            belegteTisch_fokusieren(False)
            Panel_loeschen(True)
            ' Neuen Steuertext laden
            btnZiffernblock.Text = clsTransTischplan.clsTrans.TransText(1039)

            Me.Close()
        End If
    End Sub

    Public Delegate Sub ReserierungClosedEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub ReserierungLoadedEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub ReservierungStartEventHandler(sender As Object, e As EventArgs)
    Public Delegate Sub ShowLastBonsOnListDelegate(ByVal datum As String, ByVal ke As String, ByVal pDt As DataTable)

End Class
