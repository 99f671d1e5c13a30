' Saves layout edits from the table-plan form to Pervasive tables and deletes plan elements. Each
' update method finds the element's row in an in-memory DataTable by trimmed tag:
' dtButtonsAuslesen for tables, LabelDT for labels, bmpDT for pictures. It then binds values in
' placeholder order and runs one UPDATE on the shared connButtonTP; on-screen positions and sizes
' are divided by FaktorAufloesungX/Y before storing. Single deletes go through telvevexAccess.
' Most errors are handed to clsLogException with WSNR and shown in a modal frmMessagebox instead
' of being rethrown. Several methods then rebuild the form's data through ButtonDataset_erstellen
' so the plan shows the stored state.
Imports BtrvAccessIxvaza
Imports LogException.clsLogException
Imports Reservierung.Reserv
Imports clsTransTischplan.clsTrans
Imports System.Data
Imports System.Linq
Imports MaskeLogException

Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Stores a table's on-screen position. bLeft and bTop are divided by the resolution factors
    ''' and rounded by CInt. The method does not open connButtonTP itself, unlike
    ''' Tischzusammenlegen_speichern.
    ''' </summary>
    Public Sub PositionsaenderungSpeichern(ByVal bLeft As Integer, ByVal bTop As Integer, ByVal bTag As String)
        Dim upButtonIxvaza As Pervasive.Data.SqlClient.PsqlCommand

        ' The ? placeholders are positional, so they are filled in the order the parameters are
        ' added below, not by the "@p1" names.
        upButtonIxvaza = New Pervasive.Data.SqlClient.PsqlCommand("UPDATE katpsqltipl SET ButtonX = ?, ButtonY = ? WHERE ButtonTag = ?", connButtonTP)

        Dim ParameterX As New Pervasive.Data.SqlClient.PsqlParameter("@p1", Pervasive.Data.SqlClient.PsqlDbType.Integer, 4, "ButtonX")
        Dim ParameterY As New Pervasive.Data.SqlClient.PsqlParameter("@p2", Pervasive.Data.SqlClient.PsqlDbType.Integer, 4, "ButtonY")
        Dim ParameterTag As New Pervasive.Data.SqlClient.PsqlParameter("@p3", Pervasive.Data.SqlClient.PsqlDbType.VarChar)

        Try
            For Each cRow In dtButtonsAuslesen.Rows
                ' Only the stored value is trimmed, so bTag must arrive without padding to match.
                If Trim(cRow("ButtonTag")) = bTag Then
                    ' VB's / yields a Double and CInt rounds half to even. For example, bLeft 301
                    ' with FaktorAufloesungX 2 gives 150.5, which is stored as 150; with a factor
                    ' of 1.5, bLeft 300 is stored as 200.
                    upButtonIxvaza.Parameters.Add(ParameterX).Value = CInt(bLeft / FaktorAufloesungX)
                    upButtonIxvaza.Parameters.Add(ParameterY).Value = CInt(bTop / FaktorAufloesungY)
                    ' The untrimmed row value is bound so the WHERE clause compares against the
                    ' tag exactly as stored.
                    upButtonIxvaza.Parameters.Add(ParameterTag).Value = cRow("ButtonTag")
                    ' Leaving at the first match keeps each parameter added only once, even if the
                    ' DataTable holds the tag twice.
                    Exit For
                End If
            Next

            ' The update runs after the loop whether or not a row matched.
            upButtonIxvaza.ExecuteNonQuery()

        Catch ex As Exception

            ' The error goes to clsLogException with the workstation value WSNR and is then shown
            ' modally. Nothing is rethrown, so the caller cannot tell that the save failed.
            Dim log1 As LogException.clsLogException = New LogException.clsLogException(ex, WSNR)

            Dim FehlerMeldung As New frmMessagebox(TransText(1520), TransText(1058).Trim, 2, 1)
            FehlerMeldung.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Works like PositionsaenderungSpeichern for labels: the row is looked up in LabelDT by
    ''' LabelTag, and the position is scaled by the same factors.
    ''' </summary>
    Public Sub LabelPositionsaenderungSpeichern(ByVal bLeft As Integer, ByVal bTop As Integer, ByVal bTag As String)

        Dim upButtonIxvaza As Pervasive.Data.SqlClient.PsqlCommand
        ' The label table keeps its coordinates in columns named ButtonX/ButtonY but is keyed by
        ' LabelTag.
        upButtonIxvaza = New Pervasive.Data.SqlClient.PsqlCommand("UPDATE katpsqllabel SET ButtonX = ?, ButtonY = ? WHERE LabelTag = ?", connButtonTP)


        Dim ParameterX As New Pervasive.Data.SqlClient.PsqlParameter("@p1", Pervasive.Data.SqlClient.PsqlDbType.Integer, 4, "ButtonX")
        Dim ParameterY As New Pervasive.Data.SqlClient.PsqlParameter("@p2", Pervasive.Data.SqlClient.PsqlDbType.Integer, 4, "ButtonY")
        Dim ParameterTag As New Pervasive.Data.SqlClient.PsqlParameter("@p3", Pervasive.Data.SqlClient.PsqlDbType.VarChar)


        Try
            For Each cRow In LabelDT.Rows
                ' The LabelTag column is compared here, so a table tag passed in will not match.
                If Trim(cRow("LabelTag")) = bTag Then
                    upButtonIxvaza.Parameters.Add(ParameterX).Value = CInt(bLeft / FaktorAufloesungX)
                    upButtonIxvaza.Parameters.Add(ParameterY).Value = CInt(bTop / FaktorAufloesungY)
                    upButtonIxvaza.Parameters.Add(ParameterTag).Value = cRow("LabelTag")
                    Exit For
                End If
            Next

            upButtonIxvaza.ExecuteNonQuery()

        Catch ex As Exception

            Dim log1 As LogException.clsLogException = New LogException.clsLogException(ex, WSNR)

            Dim FehlerMeldung As New frmMessagebox(TransText(1520), TransText(1058).Trim, 2, 1)
            FehlerMeldung.ShowDialog()
        End Try
    End Sub
    ''' <summary>
    ''' Works like PositionsaenderungSpeichern for pictures, looked up in bmpDT and written to
    ''' katpsqlbitm.
    ''' </summary>
    Public Sub PicturePositionsaenderungSpeichern(ByVal bLeft As Integer, ByVal bTop As Integer, ByVal bTag As String)

        Dim upButtonIxvaza As Pervasive.Data.SqlClient.PsqlCommand
        upButtonIxvaza = New Pervasive.Data.SqlClient.PsqlCommand("UPDATE katpsqlbitm SET ButtonX = ?, ButtonY = ? WHERE ButtonTag = ?", connButtonTP)

        Dim ParameterX As New Pervasive.Data.SqlClient.PsqlParameter("@p1", Pervasive.Data.SqlClient.PsqlDbType.Integer, 4, "ButtonX")
        Dim ParameterY As New Pervasive.Data.SqlClient.PsqlParameter("@p2", Pervasive.Data.SqlClient.PsqlDbType.Integer, 4, "ButtonY")
        Dim ParameterTag As New Pervasive.Data.SqlClient.PsqlParameter("@p3", Pervasive.Data.SqlClient.PsqlDbType.VarChar)


        Try
            For Each cRow In bmpDT.Rows
                If Trim(cRow("ButtonTag")) = bTag Then
                    upButtonIxvaza.Parameters.Add(ParameterX).Value = CInt(bLeft / FaktorAufloesungX)
                    upButtonIxvaza.Parameters.Add(ParameterY).Value = CInt(bTop / FaktorAufloesungY)
                    upButtonIxvaza.Parameters.Add(ParameterTag).Value = cRow("ButtonTag")
                    Exit For
                End If
            Next

            upButtonIxvaza.ExecuteNonQuery()

        Catch ex As Exception

            Dim log1 As LogException.clsLogException = New LogException.clsLogException(ex, WSNR)

            Dim FehlerMeldung As New frmMessagebox(TransText(1520), TransText(1058).Trim, 2, 1)
            FehlerMeldung.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Stores a table's size in SizeW/SizeH. oButton selects which resolution factor divides each
    ''' dimension.
    ''' </summary>
    Public Sub GroessenaenderungSpeichern(ByVal Width As Integer, ByVal Height As Integer, ByVal bTag As String, ByVal oButton As Integer)
        Dim upButtonIxvaza As Pervasive.Data.SqlClient.PsqlCommand
        upButtonIxvaza = New Pervasive.Data.SqlClient.PsqlCommand("UPDATE katpsqltipl SET SizeW = ?, SizeH = ? WHERE ButtonTag = ?", connButtonTP)

        Dim ParameterW As New Pervasive.Data.SqlClient.PsqlParameter("@p1", Pervasive.Data.SqlClient.PsqlDbType.Integer, 4, "SizeW")
        Dim ParameterH As New Pervasive.Data.SqlClient.PsqlParameter("@p2", Pervasive.Data.SqlClient.PsqlDbType.Integer, 4, "SizeH")
        Dim ParameterTag As New Pervasive.Data.SqlClient.PsqlParameter("@p3", Pervasive.Data.SqlClient.PsqlDbType.VarChar)

        Try
            For Each cRow In dtButtonsAuslesen.Rows
                If Trim(cRow("ButtonTag")) = bTag Then

                    ' With oButton 0, the width is divided by the X factor and the height by the Y
                    ' factor. Any other value swaps the factors. For example, with X=2 and Y=1.5,
                    ' Width 120 and Height 60 are stored as 60/40 for 0 and as 80/40 otherwise.
                    If oButton = 0 Then
                        upButtonIxvaza.Parameters.Add(ParameterW).Value = CInt(Width / FaktorAufloesungX)
                        upButtonIxvaza.Parameters.Add(ParameterH).Value = CInt(Height / FaktorAufloesungY)
                        upButtonIxvaza.Parameters.Add(ParameterTag).Value = cRow("ButtonTag")

                    Else
                        upButtonIxvaza.Parameters.Add(ParameterW).Value = CInt(Width / FaktorAufloesungY)
                        upButtonIxvaza.Parameters.Add(ParameterH).Value = CInt(Height / FaktorAufloesungX)
                        upButtonIxvaza.Parameters.Add(ParameterTag).Value = cRow("ButtonTag")
                    End If


                    Exit For
                End If
            Next

            upButtonIxvaza.ExecuteNonQuery()
        Catch ex As Exception

            Dim log1 As LogException.clsLogException = New LogException.clsLogException(ex, WSNR)

            Dim FehlerMeldung As New frmMessagebox(TransText(1520), TransText(1058).Trim, 2, 1)
            FehlerMeldung.ShowDialog()
        End Try
    End Sub


    ''' <summary>
    ''' Stores a picture's size. The katpsqlbitm columns are ButtonW/ButtonH, not SizeW/SizeH, and
    ''' there is no oButton choice, so X always scales width.
    ''' </summary>
    Public Sub PictureGroessenaenderungSpeichern(ByVal Width As Integer, ByVal Height As Integer, ByVal bTag As String)
        Dim upButtonIxvaza As Pervasive.Data.SqlClient.PsqlCommand
        upButtonIxvaza = New Pervasive.Data.SqlClient.PsqlCommand("UPDATE katpsqlbitm SET ButtonW = ?, ButtonH = ? WHERE ButtonTag = ?", connButtonTP)


        Dim ParameterW As New Pervasive.Data.SqlClient.PsqlParameter("@p1", Pervasive.Data.SqlClient.PsqlDbType.Integer, 4, "ButtonW")
        Dim ParameterH As New Pervasive.Data.SqlClient.PsqlParameter("@p2", Pervasive.Data.SqlClient.PsqlDbType.Integer, 4, "ButtonH")
        Dim ParameterTag As New Pervasive.Data.SqlClient.PsqlParameter("@p3", Pervasive.Data.SqlClient.PsqlDbType.VarChar)

        Try
            For Each cRow In bmpDT.Rows
                If Trim(cRow("ButtonTag")) = bTag Then

                    upButtonIxvaza.Parameters.Add(ParameterW).Value = CInt(Width / FaktorAufloesungX)
                    upButtonIxvaza.Parameters.Add(ParameterH).Value = CInt(Height / FaktorAufloesungY)
                    upButtonIxvaza.Parameters.Add(ParameterTag).Value = cRow("ButtonTag")
                    Exit For
                End If
            Next

            upButtonIxvaza.ExecuteNonQuery()
        Catch ex As Exception

            Dim log1 As LogException.clsLogException = New LogException.clsLogException(ex, WSNR)

            Dim FehlerMeldung As New frmMessagebox(TransText(1520), TransText(1058).Trim, 2, 1)
            FehlerMeldung.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the angle as given, with no resolution scaling, into a SmallInt column.
    ''' </summary>
    Public Sub WinkelaenderungSpeichern(ByVal bTag As String, ByVal bWinkel As Integer)
        Dim upButtonIxvaza As Pervasive.Data.SqlClient.PsqlCommand
        upButtonIxvaza = New Pervasive.Data.SqlClient.PsqlCommand("UPDATE katpsqltipl SET Winkel = ? WHERE ButtonTag = ?", connButtonTP)

        Dim ParameterW As New Pervasive.Data.SqlClient.PsqlParameter("@p1", Pervasive.Data.SqlClient.PsqlDbType.SmallInt, 2, "Winkel")
        Dim ParameterTag As New Pervasive.Data.SqlClient.PsqlParameter("@p2", Pervasive.Data.SqlClient.PsqlDbType.VarChar)
        Try
            For Each cRow In dtButtonsAuslesen.Rows
                If Trim(cRow("ButtonTag")) = bTag Then
                    upButtonIxvaza.Parameters.Add(ParameterW).Value = bWinkel
                    upButtonIxvaza.Parameters.Add(ParameterTag).Value = cRow("ButtonTag")
                    Exit For
                End If
            Next

            upButtonIxvaza.ExecuteNonQuery()
        Catch ex As Exception

            Dim log1 As LogException.clsLogException = New LogException.clsLogException(ex, WSNR)

            Dim FehlerMeldung As New frmMessagebox(TransText(1520), TransText(1058).Trim, 2, 1)
            FehlerMeldung.ShowDialog()
        End Try
        ' The reload with Aktueller_Raum and 22 sits outside the Try, so it also runs after a
        ' failed update and shows whatever the database holds.
        ButtonDataset_erstellen(Aktueller_Raum, 22)

    End Sub
    ''' <summary>
    ''' Stores bZahl in Tischkomma, a TinyInt column. Unlike WinkelaenderungSpeichern, it triggers
    ''' no reload, so the caller must refresh the view if needed.
    ''' </summary>
    Public Sub TischTeilen_Speichern(ByVal bTag As String, ByVal bZahl As Integer)
        Dim upButtonIxvaza As Pervasive.Data.SqlClient.PsqlCommand
        upButtonIxvaza = New Pervasive.Data.SqlClient.PsqlCommand("UPDATE katpsqltipl SET Tischkomma = ? WHERE ButtonTag = ?", connButtonTP)

        Dim ParameterW As New Pervasive.Data.SqlClient.PsqlParameter("@p1", Pervasive.Data.SqlClient.PsqlDbType.TinyInt, 1, "Tischkomma")
        ' The tag parameter here is typed Char, while the position and color updates use VarChar;
        ' the untrimmed row value is bound in both cases.
        Dim ParameterTag As New Pervasive.Data.SqlClient.PsqlParameter("@p2", Pervasive.Data.SqlClient.PsqlDbType.Char)
        Try
            For Each cRow In dtButtonsAuslesen.Rows
                If Trim(cRow("ButtonTag")) = bTag Then
                    upButtonIxvaza.Parameters.Add(ParameterW).Value = bZahl
                    upButtonIxvaza.Parameters.Add(ParameterTag).Value = cRow("ButtonTag")
                    Exit For
                End If
            Next

            upButtonIxvaza.ExecuteNonQuery()
        Catch ex As Exception

            Dim log1 As LogException.clsLogException = New LogException.clsLogException(ex, WSNR)

            Dim FehlerMeldung As New frmMessagebox(TransText(1520), TransText(1058).Trim, 2, 1)
            FehlerMeldung.ShowDialog()
        End Try


    End Sub

    ''' <summary>
    ''' Sets Sichtbar for one table, then reloads both datasets and disables the buttons through
    ''' Buttons_enablen(False).
    ''' </summary>
    Public Sub Tischzusammenlegen(ByVal bTag As String, ByVal bSichtbar As Integer)

        Dim upButtonIxvaza As Pervasive.Data.SqlClient.PsqlCommand

        upButtonIxvaza = New Pervasive.Data.SqlClient.PsqlCommand("UPDATE katpsqltipl SET Sichtbar = ? WHERE ButtonTag = ?", connButtonTP)

        Dim ParameterW As New Pervasive.Data.SqlClient.PsqlParameter("@p1", Pervasive.Data.SqlClient.PsqlDbType.TinyInt, 1, "Sichtbar")
        Dim ParameterTag As New Pervasive.Data.SqlClient.PsqlParameter("@p2", Pervasive.Data.SqlClient.PsqlDbType.Char)

        ' Matching and executing sit in separate Try blocks. An exception while matching is
        ' dropped here without logging or a message, and the update below is still attempted.
        Try
            For Each cRow In dtButtonsAuslesen.Rows
                Dim tb As String = Trim(cRow("ButtonTag"))

                If tb = bTag Then

                    upButtonIxvaza.Parameters.Add(ParameterW).Value = bSichtbar
                    upButtonIxvaza.Parameters.Add(ParameterTag).Value = cRow("ButtonTag")
                    Exit For
                End If

            Next

        Catch ex As Exception
            Dim fehler As String = ex.Message
        End Try
        ' Only a failure of the database update itself is logged and shown to the user.
        Try
            upButtonIxvaza.ExecuteNonQuery()
        Catch ex As Exception

            Dim log1 As LogException.clsLogException = New LogException.clsLogException(ex, WSNR)

            Dim FehlerMeldung As New frmMessagebox(TransText(1520), TransText(1058).Trim, 2, 1)
            FehlerMeldung.ShowDialog()
        End Try


        ' Both reloads run regardless of the outcome: first with AktuelleRaumnummer and 99, then
        ' with Aktueller_Raum and 22, in the same order as in Tischzusammenlegen_speichern.
        ButtonDataset_erstellen(AktuelleRaumnummer, 99)
        ButtonDataset_erstellen(Aktueller_Raum, 22)

        Buttons_enablen(False)

    End Sub

    ''' <summary>
    ''' Inserts one row into katpsqltizu that pairs a table number with the number it was joined to,
    ''' stamped with Aktueller_Raum. The two numbers are bound as Char(20).
    ''' </summary>
    Private Sub Tischzusammenlegen_speichern(ByVal tNummer As String, ByVal tZusammengelegt As String)
        Dim updateString As String = "INSERT INTO katpsqltizu (ID,Tischnummer,Zusammengelegt,Raum) values (?,?, ?,?)"
        Dim ParameterID As New Pervasive.Data.SqlClient.PsqlParameter("@p1", Pervasive.Data.SqlClient.PsqlDbType.Integer, 4, "ID")
        Dim ParameterTNummer As New Pervasive.Data.SqlClient.PsqlParameter("@p2", Pervasive.Data.SqlClient.PsqlDbType.Char, 20, "Tischnummer")
        Dim ParameterTZusammengelegt As New Pervasive.Data.SqlClient.PsqlParameter("@p3", Pervasive.Data.SqlClient.PsqlDbType.Char, 20, "Zusammengelegt")
        Dim ParameterRaum As New Pervasive.Data.SqlClient.PsqlParameter("@p4", Pervasive.Data.SqlClient.PsqlDbType.Integer, 4, "Raum")

        Dim updateTischInsertCommand As New Pervasive.Data.SqlClient.PsqlCommand(updateString, connButtonTP)
        ' The ID comes from Tischzusammen_IDberechnen using the same two numbers and is computed
        ' before the connection check below.
        Dim ID As Integer = Tischzusammen_IDberechnen(tNummer, tZusammengelegt)
        updateTischInsertCommand.Parameters.Add(ParameterID).Value = ID
        updateTischInsertCommand.Parameters.Add(ParameterTNummer).Value = tNummer
        updateTischInsertCommand.Parameters.Add(ParameterTZusammengelegt).Value = tZusammengelegt
        updateTischInsertCommand.Parameters.Add(ParameterRaum).Value = Aktueller_Raum

        ' This is the only method here that opens connButtonTP when it is closed; it leaves the
        ' connection open afterwards.
        If connButtonTP.State = ConnectionState.Closed Then connButtonTP.Open()
        Try
            updateTischInsertCommand.ExecuteNonQuery()
        Catch ex As Exception
            Dim log1 As LogException.clsLogException = New LogException.clsLogException(ex, WSNR)

            Dim FehlerMeldung As New frmMessagebox(TransText(1520), TransText(1058).Trim, 2, 1)
            FehlerMeldung.ShowDialog()
        End Try
        ' Same reload-and-disable sequence as Tischzusammenlegen, run even when the insert failed.
        ButtonDataset_erstellen(AktuelleRaumnummer, 99)
        ButtonDataset_erstellen(Aktueller_Raum, 22)

        Buttons_enablen(False)
    End Sub

    ''' <summary>
    ''' Saves both table colors. The Integer values are widened to the BigInt columns TischFarbe and
    ''' TischFarbe2. No reload follows.
    ''' </summary>
    Public Sub FarbeSpeichern(ByVal Farbe As Integer, ByVal Farbe2 As Integer, ByVal bTag As String)

        Dim upButtonIxvaza As Pervasive.Data.SqlClient.PsqlCommand

        upButtonIxvaza = New Pervasive.Data.SqlClient.PsqlCommand("UPDATE katpsqltipl SET TischFarbe = ?, TischFarbe2 = ? WHERE ButtonTag = ?", connButtonTP)

        Dim ParameterT As New Pervasive.Data.SqlClient.PsqlParameter("@p1", Pervasive.Data.SqlClient.PsqlDbType.BigInt, 8, "TischFarbe")
        Dim ParameterT2 As New Pervasive.Data.SqlClient.PsqlParameter("@p2", Pervasive.Data.SqlClient.PsqlDbType.BigInt, 8, "TischFarbe2")
        Dim ParameterTag As New Pervasive.Data.SqlClient.PsqlParameter("@p3", Pervasive.Data.SqlClient.PsqlDbType.VarChar)

        Try
            For Each cRow In dtButtonsAuslesen.Rows
                If Trim(cRow("ButtonTag")) = bTag Then
                    upButtonIxvaza.Parameters.Add(ParameterT).Value = Farbe
                    upButtonIxvaza.Parameters.Add(ParameterT2).Value = Farbe2
                    upButtonIxvaza.Parameters.Add(ParameterTag).Value = cRow("ButtonTag")
                    Exit For
                End If
            Next

            upButtonIxvaza.ExecuteNonQuery()
        Catch ex As Exception

            Dim log1 As LogException.clsLogException = New LogException.clsLogException(ex, WSNR)

            Dim FehlerMeldung As New frmMessagebox(TransText(1520), TransText(1058).Trim, 2, 1)
            FehlerMeldung.ShowDialog()
        End Try
    End Sub

    ''' <summary>
    ''' Deletes one table through telvevexAccess. A False result and an exception both show the same
    ''' TransText(1521) message, but only the exception is logged.
    ''' </summary>
    Public Sub Button_loeschen(ByVal bTag As String)
        Try

            If telvevexAccess.DeleteTischplanDaten(bTag) = False Then

                Dim FehlerMeldung As New frmMessagebox(TransText(1521), TransText(1058).Trim, 2, 1)
                FehlerMeldung.ShowDialog()
            End If

        Catch ex As Exception

            Dim log1 As LogException.clsLogException = New LogException.clsLogException(ex, WSNR)

            Dim FehlerMeldung As New frmMessagebox(TransText(1521), TransText(1058).Trim, 2, 1)
            FehlerMeldung.ShowDialog()

        End Try
        ' The reloads, the Groupbox3_bearbeiten(True) call and setting Loeschen run after any
        ' outcome, so Loeschen is True even when the delete failed.
        ButtonDataset_erstellen(AktuelleRaumnummer, 99)

        ButtonDataset_erstellen(Aktueller_Raum, 2)

        Groupbox3_bearbeiten(True)
        Loeschen = True

    End Sub

    ''' <summary>
    ''' Deletes a single label through telvevexAccess, reporting failure like Button_loeschen, then
    ''' reloads only with Aktueller_Raum and 2.
    ''' </summary>
    Public Sub Label_loeschen(ByVal bTag As String)
        Try

            If telvevexAccess.DeleteTischplanLabel(bTag) = False Then

                Dim FehlerMeldung As New frmMessagebox(TransText(1521), TransText(1058).Trim, 2, 1)
                FehlerMeldung.ShowDialog()
            End If

        Catch ex As Exception

            Dim log1 As LogException.clsLogException = New LogException.clsLogException(ex, WSNR)

            Dim FehlerMeldung As New frmMessagebox(TransText(1521), TransText(1058).Trim, 2, 1)
            FehlerMeldung.ShowDialog()

        End Try
        ButtonDataset_erstellen(Aktueller_Raum, 2)

    End Sub
    ''' <summary>
    ''' Overload keyed by an Integer: it deletes every label currently in LabelDT, whatever Raumnr
    ''' holds, so LabelDT must already contain the intended room's labels.
    ''' </summary>
    Public Sub Label_loeschen(ByVal Raumnr As Integer)

        ' Each Boolean result of DeleteTischplanLabel is ignored. This loop is not inside the Try
        ' below, and no reload follows, so LabelDT keeps listing the deleted labels until the next
        ' ButtonDataset_erstellen.
        For Each zeile As DataRow In LabelDT.Rows
            telvevexAccess.DeleteTischplanLabel(zeile("LabelTag").ToString)
        Next


        Try

        Catch ex As Exception

            Dim log1 As LogException.clsLogException = New LogException.clsLogException(ex, WSNR)

            Dim FehlerMeldung As New frmMessagebox(TransText(1521), TransText(1058).Trim, 2, 1)
            FehlerMeldung.ShowDialog()

        End Try

    End Sub

    'Button: Bitmap löschen
    Public Sub Bitmap_loeschen(ByVal bTag As String)

        ' Deletes one picture by tag, with the same False/exception reporting as Label_loeschen.
        Try
            If telvevexAccess.DeleteTischplanBitmap(bTag) = False Then
                Dim FehlerMeldung As New frmMessagebox(TransText(1521), TransText(1058).Trim, 2, 1)
                FehlerMeldung.ShowDialog()
            End If
        Catch ex As Exception

            Dim log1 As LogException.clsLogException = New LogException.clsLogException(ex, WSNR)
            Dim FehlerMeldung As New frmMessagebox(TransText(1521), TransText(1058).Trim, 2, 1)
            FehlerMeldung.ShowDialog()
        End Try
        ' The reload runs after either outcome, so the form reflects the database rather than the
        ' requested delete.
        ButtonDataset_erstellen(Aktueller_Raum, 2)
    End Sub

    ''' <summary>
    ''' Deletes every picture loaded in bmpDT through telvevexAccess; an exception stops the loop, so
    ''' the remaining pictures stay, and it is logged once.
    ''' </summary>
    Public Sub Bitmap_loeschen(ByVal bRaum As Integer)

        Dim deleteCmdString3 As String = "DELETE FROM katpsqlbitm WHERE ButtonTag = ?"
        Dim deleteBmpCommand As New Pervasive.Data.SqlClient.PsqlCommand(deleteCmdString3, connButtonTP)


        Dim bTag As New Pervasive.Data.SqlClient.PsqlParameter("@p1", Pervasive.Data.SqlClient.PsqlDbType.VarChar, 20, "ButtonTag")
        deleteBmpCommand.Parameters.Add(bTag)

        Try
            ' Each Boolean result is discarded, so a picture that was not deleted goes unreported.
            ' No reload follows, so bmpDT keeps its rows until the next rebuild.
            For Each zeile As DataRow In bmpDT.Rows
                telvevexAccess.DeleteTischplanBitmap(zeile("ButtonTag").ToString)
            Next
        Catch ex As Exception
            Dim log1 As LogException.clsLogException = New LogException.clsLogException(ex, WSNR)
            Dim FehlerMeldung As New frmMessagebox(TransText(1521), TransText(1058).Trim, 2, 1)
            FehlerMeldung.ShowDialog()
        End Try

    End Sub
End Class
