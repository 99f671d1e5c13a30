' Deletes rooms, merged-table records and table entries of the table plan over the shared
' Pervasive connection connButtonTP, shifts the numbers of the remaining rooms down, and exposes
' the form's mode flags, colours and positions as properties. The room-delete methods first call
' ButtonDataset_erstellen, then look up the room's RaumIndex in the in-memory list dtRaumAuslesen.
' They delete the rows and choose a neighbouring room number. That number goes to
' RaumTische_auswaehlen and is stored in origRaumnummer and GleicherRaum before the view is
' rebuilt with Raum_disablen and CreateRaum. Database errors are logged with WSNR and reported in
' a frmMessagebox.
Imports Ordercard

Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form
    'GeprüfteVariablen 06.11.2007 ------------------------------------------------------------------------------
    'END GeprüfteVariablen 06.11.2007 --------------------------------------------------------------------------
#Region "Raum loeschen"

    'Beim Loeschen des Raumes, muss man fuer jeden Tisch die RaumNummer auf die naechste gueltige Zahl setzen.
    'Fuer Momentane Raum (an dem geloescht wird) die ID zum Tisch fuer jeden Tisch erfragen

    Private Sub Raeume_loeschen(ByVal rNummer As Integer)
        ' Stays 0 when rNummer is not found in dtRaumAuslesen, so the first-room branch further
        ' down is then skipped.
        Dim ButtonRaumIndex As Integer     'Index zur Raumnummer
        Dim raumnummer As Integer
        Dim sSQ As String
        Dim ButtonSQLComm As Pervasive.Data.SqlClient.PsqlCommand
        Dim raumParmN As Pervasive.Data.SqlClient.PsqlParameter
        Dim befehlC2 As Integer  'Bearbeitungscounterindex

        sSQ = "DELETE FROM katpsqlraum WHERE RaumNummer = ?"
        ButtonSQLComm = New Pervasive.Data.SqlClient.PsqlCommand(sSQ, connButtonTP)
        raumParmN = New Pervasive.Data.SqlClient.PsqlParameter("@p1", Pervasive.Data.SqlClient.PsqlDbType.Integer, 4, "RaumNummer")
        'für die Zeichnung speichern
        ButtonDataset_erstellen(AktuelleRaumnummer, 99)
        ' befehlC2 becomes the room to switch to after the delete. It collects the number of the
        ' last non-matching row seen before the deleted room.
        befehlC2 = 0
        'die jeweilige RaumIndex dazu herausfinden
        'es müssen immer Räume vorhanden sein, sonst wird es nicht vom Tischplan geprüft -> Nothing
        For Each cRow As DataRow In dtRaumAuslesen.Rows
            ' RaumNummer is compared as trimmed text converted with CInt. A non-numeric value
            ' throws here, outside the Try, so no error box is shown for it.
            If CInt(Trim(cRow("RaumNummer"))) = rNummer Then
                ButtonRaumIndex = cRow("RaumIndex")
                Exit For
            End If
        Next cRow
        'selektierte Räume aktualisieren
        Try
            ' Trace with rooms 3, 5, 7 in list order: deleting 5 gives row 3 → befehlC2 = 3, row 5
            ' → delete and leave the loop, result 3. Deleting 3 gives row 3 → delete but befehlC2
            ' is still 0, so the loop goes on: row 5 → 5, row 7 → 7, result 7.
            For Each cRow As DataRow In dtRaumAuslesen.Rows
                raumnummer = Trim(cRow("RaumNummer"))
                If raumnummer = CInt(Trim(rNummer)) Then
                    ' One statement removes every katpsqlraum row with this RaumNummer. The row in
                    ' dtRaumAuslesen itself is not removed by this method.
                    ButtonSQLComm.Parameters.Add(raumParmN).Value = rNummer
                    ButtonSQLComm.ExecuteNonQuery()
                    ' The loop stops only once a preceding room is known. If the deleted room
                    ' comes first in the list, the loop keeps running so that a later room can
                    ' become the fallback.
                    If befehlC2 <> 0 Then
                        Exit For
                    End If
                Else
                    befehlC2 = raumnummer
                End If
            Next cRow


        Catch ex As Exception
            Dim LogError As New LogException.clsLogException(ex, WSNR)
            ' Shows text 1521 with caption 1058. Exit Sub skips choosing a new room and redrawing,
            ' so origRaumnummer, GleicherRaum and the panels keep their old state.
            Dim mbTischResult As New frmMessagebox(clsTransTischplan.clsTrans.TransText(1521), clsTransTischplan.clsTrans.TransText(1058).Trim, 2, 1)
            mbTischResult.ShowDialog()
            Exit Sub
        End Try
        ' When the deleted room had index 1, the fallback from the loop is discarded and replaced
        ' by what Raumindex_Nummerausgeben returns for index 2.
        If ButtonRaumIndex = 1 Then   'wenn es der 1. Raum ist, der gelöscht wird, muß der nächste auf "1" gesetzt werden
            befehlC2 = 2
            befehlC2 = Raumindex_Nummerausgeben(befehlC2)
        End If
        'Abfragen, ob es weitere Räume gibt
        If dtRaumAuslesen.Rows.Count = 0 Then
            ' 0 marks that there is no room left to switch to; it flows into origRaumnummer,
            ' RaumTische_auswaehlen and GleicherRaum below.
            befehlC2 = 0
        End If
        ' The same target number is written before and after RaumTische_auswaehlen, which receives
        ' both the deleted and the target room.
        origRaumnummer = befehlC2
        RaumTische_auswaehlen(rNummer, befehlC2)
        GleicherRaum = befehlC2

        If befehlC2 = 0 Then
            ' With no remaining room, btnHauptraum is made visible only when Zimmerbutton_angelegt
            ' is set.
            If Zimmerbutton_angelegt = True Then
                btnHauptraum.Visible = True
            End If
        End If
        Dim pn As Panel = aktPanel()
        ' The current panel is shown even when the list is empty, because the early exit comes
        ' after this step.
        pn.Visible = True
        'Neue Räume zeichnen, bearbeiten
        If dtRaumAuslesen.Rows.Count = 0 Then
            ' With an empty room list nothing is rebuilt; Raum_disablen and CreateRaum run only
            ' when rooms remain.
            Exit Sub
        End If
        Raum_disablen()
        CreateRaum()
    End Sub

    'Beim Loeschen des Tisches bzw. des zusammengelegten Tisches, muss man fuer jeden Tisch die RaumNummer auf die naechste gueltige Zahl setzen.
    'Fuer Momentane Raum (an dem geloescht wird) die ID zum Tisch fuer jeden Tisch erfragen
    Private Sub Raeume_loeschen(ByVal rNummer As Integer, ByVal bID As Integer, ByVal bRaum As String)
        ' This overload also removes the merged-table records first. It decides whether to clear
        ' the room's tables, labels and bitmaps from the number of katpsqlraum rows the delete
        ' affected.
        Dim raumnummer As Integer
        Dim ButtonRaumIndex As Integer     'Index zur Raumnummer
        Dim sSQ As String
        Dim ButtonSQLComm As Pervasive.Data.SqlClient.PsqlCommand
        Dim tischzusammenParmN As Pervasive.Data.SqlClient.PsqlParameter
        Dim befehlC As Integer
        Dim befehlC2 As Integer

        'für die Zeichnung speichern
        ButtonDataset_erstellen(AktuelleRaumnummer, 99)
        'selektierte tischzusammen löschen
        sSQ = "DELETE FROM katpsqltizu WHERE ID = ?"
        ' This first command deletes katpsqltizu rows. It is replaced further down by a new
        ' command for katpsqlraum.
        ButtonSQLComm = New Pervasive.Data.SqlClient.PsqlCommand(sSQ, connButtonTP)
        'die jeweilige RaumIndex dazu herausfinden
        'es müssen immer Räume vorhanden sein, sonst wird es nicht vom Tischplan geprüft -> Nothing
        For Each cRow As DataRow In dtRaumAuslesen.Rows
            ' Same lookup as in the one-argument overload: ButtonRaumIndex stays 0 when rNummer is
            ' not listed.
            If CInt(Trim(cRow("RaumNummer"))) = rNummer Then
                ButtonRaumIndex = cRow("RaumIndex")
                Exit For
            End If
        Next cRow
        If connButtonTP.State = ConnectionState.Closed Then
            ' Only this method opens connButtonTP when it is closed. The other statements in this
            ' file execute without checking the connection state.
            connButtonTP.Open()
        End If
        Try
            tischzusammenParmN = New Pervasive.Data.SqlClient.PsqlParameter("@p1", Pervasive.Data.SqlClient.PsqlDbType.Integer, 4, "ID")
            ButtonSQLComm.Parameters.Add(tischzusammenParmN)
            ' One parameter object is reused and rebound for each row, so every ID in
            ' TischzusammenDT gets its own DELETE in list order.
            For Each cRow As DataRow In TischzusammenDT.Rows
                ButtonSQLComm.Parameters(0).Value = cRow("ID")
                ButtonSQLComm.ExecuteNonQuery()
            Next cRow
            'selektierte Räume aktualisieren
            sSQ = "DELETE FROM katpsqlraum WHERE RaumNummer = ?"
            ButtonSQLComm = New Pervasive.Data.SqlClient.PsqlCommand(sSQ, connButtonTP)
            Dim raumParmN As Pervasive.Data.SqlClient.PsqlParameter = New Pervasive.Data.SqlClient.PsqlParameter("@p2", Pervasive.Data.SqlClient.PsqlDbType.Integer, 4, "RaumNummer")
            ButtonSQLComm.Parameters.Add(raumParmN)
            ' befehlC collects the preceding non-matching room, the same way befehlC2 does in the
            ' other overload. befehlC2 here holds the number actually deleted.
            befehlC = 0
            ' Keeps the row count reported by the last katpsqlraum DELETE. It stays 0 when no
            ' listed room matches rNummer.
            Dim anzahlGeloescht As Integer = 0
            For Each cRow As DataRow In dtRaumAuslesen.Rows
                raumnummer = Trim(cRow("RaumNummer"))
                If raumnummer = CInt(Trim(rNummer)) Then
                    ButtonSQLComm.Parameters(0).Value = raumnummer
                    befehlC2 = raumnummer
                    anzahlGeloescht = ButtonSQLComm.ExecuteNonQuery
                    ' Same early exit as in the other overload: it stops only after a preceding
                    ' room was seen. For example, rooms 4, 6 and deleting 6 gives befehlC = 4.
                    If befehlC <> 0 Then
                        Exit For
                    End If
                Else
                    befehlC = raumnummer  'kein gleicher Eintrag
                End If
            Next cRow

            'wenn letzter Tisch der Raumnummer gelöscht wird dann auch Raum aus katpsqlraum, katpsqltipl,katpsqllabel,katpsqlbitm löschen
            If anzahlGeloescht = 1 Then
                ' This block runs only when the room delete reported exactly one row. With 0 or
                ' more than one affected rows, the tables, labels and bitmaps of that room stay.
                ' Each of the three statements builds a fresh command and parameter bound to
                ' befehlC2.
                sSQ = "DELETE FROM katpsqltipl WHERE raum = ?"
                ButtonSQLComm = New Pervasive.Data.SqlClient.PsqlCommand(sSQ, connButtonTP)
                raumParmN = New Pervasive.Data.SqlClient.PsqlParameter("@p2", Pervasive.Data.SqlClient.PsqlDbType.Integer, 4, "RaumNummer")
                raumParmN.Value = befehlC2
                ButtonSQLComm.Parameters.Add(raumParmN)
                ' The counts from these three deletes overwrite anzahlGeloescht, but nothing reads
                ' it afterwards.
                anzahlGeloescht = ButtonSQLComm.ExecuteNonQuery

                sSQ = "DELETE FROM katpsqllabel WHERE raum = ?"
                ButtonSQLComm = New Pervasive.Data.SqlClient.PsqlCommand(sSQ, connButtonTP)
                raumParmN = New Pervasive.Data.SqlClient.PsqlParameter("@p2", Pervasive.Data.SqlClient.PsqlDbType.Integer, 4, "RaumNummer")
                raumParmN.Value = befehlC2
                ButtonSQLComm.Parameters.Add(raumParmN)
                anzahlGeloescht = ButtonSQLComm.ExecuteNonQuery

                sSQ = "DELETE FROM katpsqlbitm WHERE raum = ?"
                ButtonSQLComm = New Pervasive.Data.SqlClient.PsqlCommand(sSQ, connButtonTP)
                raumParmN = New Pervasive.Data.SqlClient.PsqlParameter("@p2", Pervasive.Data.SqlClient.PsqlDbType.Integer, 4, "RaumNummer")
                raumParmN.Value = befehlC2
                ButtonSQLComm.Parameters.Add(raumParmN)
                anzahlGeloescht = ButtonSQLComm.ExecuteNonQuery
            End If

            'für eventuelle Lücke einen Wert eingeben, wenn nötig
            If ButtonRaumIndex = 1 Then
                ' If the deleted room held index 1, the target becomes what
                ' Raumindex_Nummerausgeben returns for index 2, replacing the loop's fallback.
                befehlC = 2
                befehlC = Raumindex_Nummerausgeben(befehlC)
            End If
            'Abfragen, ob es weitere Räume gibt
            If dtRaumAuslesen.Rows.Count = 0 Then
                ' No rooms left: 0 is passed on as the target and drives the btnHauptraum check
                ' below.
                befehlC = 0
            End If
            origRaumnummer = befehlC
            RaumTische_auswaehlen(rNummer, befehlC)
            GleicherRaum = befehlC

            If befehlC = 0 Then
                If Zimmerbutton_angelegt = True Then
                    ' Shown only if Zimmerbutton_angelegt is set, as in the one-argument overload.
                    btnHauptraum.Visible = True
                End If
            End If
            Dim pn As Panel = aktPanel()
            pn.Visible = True
            'Neue Räume zeichnen, bearbeiten
            If dtRaumAuslesen.Rows.Count = 0 Then
                ' Here too the panel is made visible before the early exit, so it shows even when
                ' the list is empty.
                Exit Sub
            End If
            Raum_disablen()
            CreateRaum()
        Catch ex As Exception
            ' Every step above shares this handler. Deletes that already ran stay in effect
            ' because no transaction wraps them. A failure in the redraw calls is reported with
            ' the same delete message, 1521.
            Dim LogError As New LogException.clsLogException(ex, WSNR)
            Dim mbTischResult As New frmMessagebox(clsTransTischplan.clsTrans.TransText(1521), clsTransTischplan.clsTrans.TransText(1058).Trim, 2, 1)
            mbTischResult.ShowDialog()
        End Try
    End Sub


    ''' <summary>
    ''' Shifts down the numbers of the rooms above the deleted number rNummer, one UPDATE per room
    ''' keyed by RaumIndex. Trace with rNummer = 2 and rooms 3, 4, 5 in ascending order: 3 &gt; 2
    ''' becomes 2 and the limit goes to 3; 4 &gt; 3 becomes 3 and the limit goes to 4; 5 &gt; 4
    ''' becomes 4.
    ''' </summary>
    Private Sub Raumnachloeschen_bearbeiten(ByVal rNummer As Integer)
        Dim sSQL As String = "UPDATE katpsqlraum SET RaumNummer = ? WHERE RaumIndex = ?"
        Dim SQLComm As New Pervasive.Data.SqlClient.PsqlCommand(sSQL, connButtonTP)
        Dim raumnummerParm As Pervasive.Data.SqlClient.PsqlParameter = New Pervasive.Data.SqlClient.PsqlParameter("@p1", Pervasive.Data.SqlClient.PsqlDbType.Integer, 4, "RaumNummer")
        Dim raumIndexParm As Pervasive.Data.SqlClient.PsqlParameter = New Pervasive.Data.SqlClient.PsqlParameter("@p2", Pervasive.Data.SqlClient.PsqlDbType.Integer)

        SQLComm.Parameters.Add(raumnummerParm)
        SQLComm.Parameters.Add(raumIndexParm)

        Dim nNummer As Integer
        For Each cRow In dtRaumAuslesen.Rows
            ' The limit rNummer rises after each update. The renumbering therefore depends on
            ' dtRaumAuslesen listing rooms in ascending number order; a row whose number is not
            ' above the raised limit is left unchanged.
            If CInt(Trim(cRow("RaumNummer"))) > rNummer Then
                nNummer = Trim(cRow("RaumNummer"))
                nNummer = nNummer - 1
                ' New numbers are computed from the values in dtRaumAuslesen, not read back from
                ' the database.
                SQLComm.Parameters(0).Value = nNummer 'neue Nummer
                SQLComm.Parameters(1).Value = cRow("RaumIndex")
                Try
                    ' Each row has its own Try. A failed update is logged and reported with text
                    ' 1520, and the loop continues with the next room.
                    SQLComm.ExecuteNonQuery()
                Catch ex As Exception
                    Dim LogError As New LogException.clsLogException(ex, WSNR)
                    Dim mbTischResult As New frmMessagebox(clsTransTischplan.clsTrans.TransText(1520), clsTransTischplan.clsTrans.TransText(1058).Trim, 2, 1)
                    mbTischResult.ShowDialog()
                End Try
                ' The limit still rises after a failed update, because this line runs after the
                ' Try either way.
                rNummer = rNummer + 1
            End If
        Next cRow
    End Sub

    ''' <summary>
    ''' Same shifting as Raumnachloeschen_bearbeiten, applied to RaumIndex and keyed by RaumNummer.
    ''' With rNummer = 1 and indexes 2, 3 in that order, they become 1 and 2, and the limit rises to
    ''' 2 and then 3.
    ''' </summary>
    Private Sub RaumIndexnachloeschen_bearbeiten(ByVal rNummer As Integer)
        Dim sSQL As String = "UPDATE katpsqlraum SET RaumIndex = ? WHERE RaumNummer = ?"
        Dim SQLComm As New Pervasive.Data.SqlClient.PsqlCommand(sSQL, connButtonTP)
        Dim raumIndexParm As Pervasive.Data.SqlClient.PsqlParameter = New Pervasive.Data.SqlClient.PsqlParameter("@p1", Pervasive.Data.SqlClient.PsqlDbType.Integer, 4, "RaumIndex")
        Dim raumnummerParm As Pervasive.Data.SqlClient.PsqlParameter = New Pervasive.Data.SqlClient.PsqlParameter("@p2", Pervasive.Data.SqlClient.PsqlDbType.Integer)


        SQLComm.Parameters.Add(raumIndexParm)
        SQLComm.Parameters.Add(raumnummerParm)
        Dim nNummer As Integer
        For Each cRow In dtRaumAuslesen.Rows
            ' RaumIndex is trimmed and converted with CInt, so a non-numeric value throws here,
            ' outside the per-row Try.
            If CInt(Trim(cRow("RaumIndex"))) > rNummer Then
                nNummer = Trim(cRow("RaumIndex"))
                nNummer = nNummer - 1
                SQLComm.Parameters(0).Value = nNummer 'neue Nummer
                SQLComm.Parameters(1).Value = cRow("RaumNummer")
                Try
                    SQLComm.ExecuteNonQuery()
                Catch ex As Exception
                    Dim LogError As New LogException.clsLogException(ex, WSNR)
                    Dim mbTischResult As New frmMessagebox(clsTransTischplan.clsTrans.TransText(1520), clsTransTischplan.clsTrans.TransText(1058).Trim, 2, 1)
                    mbTischResult.ShowDialog()
                End Try
                rNummer = rNummer + 1
            End If
        Next cRow
    End Sub


    ''' <summary>
    ''' Removes every katpsqltipl row whose ButtonTag equals bTag. The tag is passed as VarChar of
    ''' length 20.
    ''' </summary>
    Private Sub RaumTische_loeschen(ByVal bTag As String)
        Dim sSQ As String
        Dim ButtonSQLComm As Pervasive.Data.SqlClient.PsqlCommand
        Dim delTischParmN As Pervasive.Data.SqlClient.PsqlParameter
        'Zunächst beim Löschens des Raums alle Tische übernehmen
        sSQ = "DELETE FROM katpsqltipl WHERE ButtonTag = ?"
        ButtonSQLComm = New Pervasive.Data.SqlClient.PsqlCommand(sSQ, connButtonTP)
        delTischParmN = New Pervasive.Data.SqlClient.PsqlParameter("@p1", Pervasive.Data.SqlClient.PsqlDbType.VarChar, 20, "ButtonTag")
        ButtonSQLComm.Parameters.Add(delTischParmN).Value = bTag
        Try
            ' A failure is logged and reported with text 1521. No rows are touched in
            ' dtRaumAuslesen or in other tables.
            ButtonSQLComm.ExecuteNonQuery()
        Catch ex As Exception
            Dim LogError As New LogException.clsLogException(ex, WSNR)
            Dim mbTischResult As New frmMessagebox(clsTransTischplan.clsTrans.TransText(1521), clsTransTischplan.clsTrans.TransText(1058).Trim, 2, 1)
            mbTischResult.ShowDialog()
        End Try
    End Sub


#End Region

#Region "Tischzusammenlegung loeschen"
    'Beim Loeschen der zusammengelegten Tische, muss man fuer jeden Tisch in katpsqltizu die ID aufheben!
    Private Sub Tischzusammen_loeschen(ByVal bID As Integer)
        Dim sSQ As String
        Dim ButtonSQLComm As Pervasive.Data.SqlClient.PsqlCommand
        Dim tischParmN As Pervasive.Data.SqlClient.PsqlParameter

        ' Removes exactly the katpsqltizu rows with this ID; it does not read TischzusammenDT,
        ' unlike the two-argument overload.
        sSQ = "DELETE FROM katpsqltizu WHERE ID = ?"
        ButtonSQLComm = New Pervasive.Data.SqlClient.PsqlCommand(sSQ, connButtonTP)
        tischParmN = New Pervasive.Data.SqlClient.PsqlParameter("@p1", Pervasive.Data.SqlClient.PsqlDbType.Integer, 4, "ID")
        ButtonSQLComm.Parameters.Add(tischParmN).Value = bID
        Try
            ButtonSQLComm.ExecuteNonQuery()
        Catch ex As Exception
            Dim LogError As New LogException.clsLogException(ex, WSNR)
            Dim mbTischResult As New frmMessagebox(clsTransTischplan.clsTrans.TransText(1521), clsTransTischplan.clsTrans.TransText(1058).Trim, 2, 1)
            mbTischResult.ShowDialog()
        End Try
    End Sub

    Private Sub Tischzusammen_loeschen(ByVal bID As Integer, ByVal bRaum As String)
        Dim sSQ As String
        Dim ButtonSQLComm As Pervasive.Data.SqlClient.PsqlCommand
        Dim tischzusammenParmN As Pervasive.Data.SqlClient.PsqlParameter

        ' Deletes are driven by the rows of TischzusammenDT, one per ID.
        sSQ = "DELETE FROM katpsqltizu WHERE ID = ?"
        ButtonSQLComm = New Pervasive.Data.SqlClient.PsqlCommand(sSQ, connButtonTP)
        tischzusammenParmN = New Pervasive.Data.SqlClient.PsqlParameter("@p1", Pervasive.Data.SqlClient.PsqlDbType.Integer, 4, "ID")
        ButtonSQLComm.Parameters.Add(tischzusammenParmN)

        ' The Try wraps the whole loop, so the first failing ID stops it. Rows deleted before the
        ' failure stay deleted, and later IDs are not attempted.
        Try
            For Each cRow As DataRow In TischzusammenDT.Rows
                ButtonSQLComm.Parameters(0).Value = cRow("ID")
                ButtonSQLComm.ExecuteNonQuery()
            Next cRow
        Catch ex As Exception
            Dim LogError As New LogException.clsLogException(ex, WSNR)
            Dim mbTischResult As New frmMessagebox(clsTransTischplan.clsTrans.TransText(1521), clsTransTischplan.clsTrans.TransText(1058).Trim, 2, 1)
            mbTischResult.ShowDialog()
        End Try
    End Sub
#End Region

#Region "MASTER-Tischzimmerzuordnung"
    Private Sub NeueZimmerzuordnung_speichern(ByVal tNummer As Long, ByVal zNummer As Long) 'Master neu eingeben -> Slave update
    End Sub

#End Region

#Region "SLAVE-Nummer aus Tischzuordnung loeschen Master-Nr delete"

    'Aus katpsqlzizu muss wenn trim(Tischnummer) null ist oder == 0 auch der Master und alle zugehörigen Slave delete werden  
    '                                             wenn trim(Tischnummer) nicht null oder ungleich 0 ist nur die Zeile in katpsqlzizu deleten
    'Wenn Tisch nicht zusammengelegt ist, muß Zimmerzugehörigkeit für in Tischnummer für alle Slave erneuert werden.
    '                                        Für die gleiche TischNummer in zizu noch einen neuen Einrag machen (gleiche ZimmerNummer, 0 für Tischnr) 

    'Beim Loeschen bzw. Neuzuordnung des Tisches, muss der Master und alle Slave-Nummer fuer die Zimmerzugehoerigkeit
    'geloescht werden. Aber nur als Master, weil der Slave ueberall zum Rechnungdruck diese Nummer braucht
    Private Sub TischZimmerzugehoerigkeit_loeschen(ByVal bTnr As Long)
        Dim sSQ As String
        Dim ButtonSQLComm As Pervasive.Data.SqlClient.PsqlCommand
        Dim zizuTischParmN As Pervasive.Data.SqlClient.PsqlParameter

        ' Builds a DELETE on katpsqlzizu by Tischnummer.
        sSQ = "DELETE FROM katpsqlzizu WHERE Tischnummer = ?" 'master 1.Eintrag mit Raumnummer
        ButtonSQLComm = New Pervasive.Data.SqlClient.PsqlCommand(sSQ, connButtonTP)
        ' The Long table number is bound through a Double parameter of size 8.
        zizuTischParmN = New Pervasive.Data.SqlClient.PsqlParameter("@p1", Pervasive.Data.SqlClient.PsqlDbType.Double, 8, "Tischnummer")
        ButtonSQLComm.Parameters.Add(zizuTischParmN).Value = bTnr

        Try
        Catch ex As Exception
            Dim LogError As New LogException.clsLogException(ex, WSNR)
            Dim mbTischResult As New frmMessagebox(clsTransTischplan.clsTrans.TransText(1521), clsTransTischplan.clsTrans.TransText(1058).Trim, 2, 1)
            mbTischResult.ShowDialog()
        End Try
    End Sub

    Private Sub TischZimmerzugehoerigkeitZ_loeschen(ByVal bZnr As Long)
        Dim sSQ As String
        Dim ButtonSQLComm As Pervasive.Data.SqlClient.PsqlCommand
        Dim zizuZimmerParmN As Pervasive.Data.SqlClient.PsqlParameter

        ' Same pattern as TischZimmerzugehoerigkeit_loeschen, matching on Zimmernummer instead of
        ' Tischnummer.
        sSQ = "DELETE FROM katpsqlzizu WHERE Zimmernummer = ?"
        ButtonSQLComm = New Pervasive.Data.SqlClient.PsqlCommand(sSQ, connButtonTP)
        zizuZimmerParmN = New Pervasive.Data.SqlClient.PsqlParameter("@p1", Pervasive.Data.SqlClient.PsqlDbType.Double, 8, "Zimmernummer")
        ButtonSQLComm.Parameters.Add(zizuZimmerParmN).Value = bZnr
        Try
        Catch ex As Exception
            Dim LogError As New LogException.clsLogException(ex, WSNR)
            Dim mbTischResult As New frmMessagebox(clsTransTischplan.clsTrans.TransText(1521), clsTransTischplan.clsTrans.TransText(1058).Trim, 2, 1)
            mbTischResult.ShowDialog()
        End Try
    End Sub

    Private Sub Tischgelb_loeschen(ByVal gTnr As Long)
    End Sub

#End Region
#Region "Maximieren"
    ''' <summary>
    ''' Returns the X resolution factor FaktorAufloesungX. The Y factor is exposed separately below,
    ''' so code that scales both axes needs both properties.
    ''' </summary>
    Public ReadOnly Property Faktor_Maximieren() As Double 'Ermittelt den auseinandermultiplizierten Faktor
        Get
            Return FaktorAufloesungX
        End Get
    End Property
    Public ReadOnly Property Faktor_MaximierenY() As Double 'Ermittelt den auseinandermultiplizierten Faktor
        Get
            Return FaktorAufloesungY
        End Get
    End Property
#End Region
#Region "Eigenschaften"
#Region "Nummer"
    ''' <summary>
    ''' Like most properties in this region, only reads or writes its backing field. Setting it
    ''' triggers no redraw or database access.
    ''' </summary>
    Public Property Tischnummer() As Boolean
        Get
            Return Tischnummer_eingeben
        End Get
        Set(ByVal Value As Boolean)
            Tischnummer_eingeben = Value
        End Set
    End Property
#End Region
#Region "Raum umbenennen"
    Public Property Raum_umbenennen() As Boolean
        Get
            Return Raumumbenennen
        End Get
        Set(ByVal Value As Boolean)
            Raumumbenennen = Value
        End Set
    End Property
#End Region
#Region "Winkel aendern"
    Public Property Winkel() As Boolean
        Get
            Return Button_Winkel_aendern
        End Get
        Set(ByVal Value As Boolean)
            Button_Winkel_aendern = Value
        End Set
    End Property
#End Region
#Region "Tischzusammen"
    Public Property Tischzusammen() As Boolean
        Get
            Return Tisch_zusammenlegen
        End Get
        Set(ByVal Value As Boolean)
            Tisch_zusammenlegen = Value
        End Set
    End Property
#End Region
#Region "Tischzusammenaufheben"
    Public Property Tischzusammenaufheben() As Boolean
        Get
            Return Tischzusammen_aufheben
        End Get
        Set(ByVal Value As Boolean)
            Tischzusammen_aufheben = Value
        End Set
    End Property
#End Region
#Region "Zimmerzuordnungaufheben"
    Public Property Zimmerzuordnungaufheben() As Boolean
        Get
            Return Zimmerzuordnung_aufheben
        End Get
        Set(ByVal Value As Boolean)
            Zimmerzuordnung_aufheben = Value
        End Set
    End Property
#End Region
#Region "Verschieben"
    Public Property Verschieben() As Boolean
        Get
            Return buttonVerschieben
        End Get
        Set(ByVal Value As Boolean)
            ' The setter keeps buttonVerschieben and Buttons_verschieben equal, but the getter
            ' returns only buttonVerschieben. A direct write to Buttons_verschieben elsewhere is
            ' not visible through this property.
            buttonVerschieben = Value
            Buttons_verschieben = Value
        End Set
    End Property
#End Region
#Region "Veraendern"
    Public Property Veraendern() As Boolean
        Get
            Return buttonVeraendern
        End Get
        Set(ByVal Value As Boolean)
            ' Same pairing as Verschieben: buttonVeraendern and Buttons_veraendern are both set,
            ' and only buttonVeraendern is read back.
            buttonVeraendern = Value
            Buttons_veraendern = Value
        End Set
    End Property
#End Region
#Region "Einfaerben"
    Public Property Einfaerben() As Boolean
        Get
            Return Buttons_einfaerben
        End Get
        Set(ByVal Value As Boolean)
            Buttons_einfaerben = Value
        End Set
    End Property
#End Region
#Region "Einfaerben_beginn"
    Public Property Einfaerben_beginn() As Boolean
        Get
            Return Buttons_einfaerben_beginnen
        End Get
        Set(ByVal Value As Boolean)
            Buttons_einfaerben_beginnen = Value
        End Set
    End Property
#End Region
#Region "2Farben"
    Public Property ZweiFarben() As Boolean
        Get
            Return ZweiFarbenVerwenden
        End Get
        Set(ByVal Value As Boolean)
            ZweiFarbenVerwenden = Value
        End Set
    End Property
#End Region
#Region "AktuelleFarbe"
    ''' <summary>
    ''' First colour; Aktuelle_Farbe2 holds the second, and ZweiFarben holds the two-colour flag.
    ''' These setters only store values.
    ''' </summary>
    Public Property Aktuelle_Farbe() As System.Drawing.Color
        Get
            Return AktuelleFarbe
        End Get
        Set(ByVal Value As System.Drawing.Color)
            AktuelleFarbe = Value
        End Set
    End Property
#End Region
#Region "AktuelleFarbe2"
    Public Property Aktuelle_Farbe2() As System.Drawing.Color
        Get
            Return AktuelleFarbe2
        End Get
        Set(ByVal Value As System.Drawing.Color)
            AktuelleFarbe2 = Value
        End Set
    End Property
#End Region
#Region "Loeschen"
    Public Property Loeschen() As Boolean
        Get
            Return buttonLoeschen
        End Get
        Set(ByVal Value As Boolean)
            ' Stores the delete flag only; the delete methods above do not read it.
            buttonLoeschen = Value
        End Set
    End Property
#End Region
#Region "Raumloeschen"
    Public Property Raum_Loeschen() As Boolean
        Get
            Return raumLoeschen
        End Get
        Set(ByVal Value As Boolean)
            ' Stores the room-delete flag only; nothing in this file checks it before deleting.
            raumLoeschen = Value
        End Set
    End Property
#End Region
#Region "ButtonAussehen"
    Public Property ButtonAussehen() As Boolean
        Get
            Return buttonAussehenFlach
        End Get
        Set(ByVal Value As Boolean)
            buttonAussehenFlach = Value
        End Set
    End Property
#End Region
#Region "Aender5ungszusatzeintraege"
    Public Property Zusatzelement() As Boolean
        Get
            Return bZusatzelement
        End Get
        Set(ByVal Value As Boolean)
            bZusatzelement = Value
        End Set
    End Property
#End Region
#Region "aktueller_Raum"
    ''' <summary>
    ''' Setting it only stores the number. Nothing is redrawn or switched.
    ''' When hotel-room mode is off, this holds the room index returned by
    ''' Raumindex_Nummerausgeben, not the room number. At start in hotel-room mode it is 0.
    ''' </summary>
    Public Property Aktueller_Raum() As Integer
        Get
            Return AktuelleRaumnummer
        End Get
        Set(ByVal Value As Integer)
            AktuelleRaumnummer = Value
        End Set
    End Property
#End Region
#Region "Neu_aufbauen"
    Public Property Neuaufbauen() As Boolean
        Get
            Return Neu_aufbauen
        End Get
        Set(ByVal Value As Boolean)
            Neu_aufbauen = Value
        End Set
    End Property
#End Region
#Region "Tisch_Komma"
    Public Property Tisch_Komma() As Boolean
        Get
            Return Tischkomma
        End Get
        Set(ByVal Value As Boolean)
            Tischkomma = Value
        End Set
    End Property
#End Region
#Region "Tischplanpositionen"
    Public Property Tischplan_positionL() As Integer 'Die aktuelle TischplanPosition von der linke Seite
        Get
            ' Returns the stored left position. Setting the property does not move the form or the
            ' plan.
            Return TischplanLeft
        End Get
        Set(ByVal Value As Integer)
            TischplanLeft = Value
        End Set
    End Property
    Public Property Tischplan_positionT() As Integer  'Die aktuelle TischplanPosition von der obere Seite
        Get
            Return TischplanTop
        End Get
        Set(ByVal Value As Integer)
            TischplanTop = Value
        End Set
    End Property
#End Region
#Region "loeschen vom Ovalbutton"
    Public Property ExitOvalbutton() As Boolean
        Get
            Return Ovalbutton_exit
        End Get
        Set(ByVal Value As Boolean)
            Ovalbutton_exit = Value
        End Set
    End Property
#End Region
#Region "zusammengelegte Tische aufheben"
    Public Property Tisch_nichtzusammengelegt() As Boolean
        Get
            Return Tischnichtzusammengelegt
        End Get
        Set(ByVal Value As Boolean)
            Tischnichtzusammengelegt = Value
        End Set
    End Property
#End Region
#End Region
#Region "NEUE FUNKTIONEN rundherum --> Edges"
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            Dim Baseparams As System.Windows.Forms.CreateParams = MyBase.CreateParams

            ' The base class style is replaced by a fixed value instead of being combined with it,
            ' so style bits set by the base are dropped. WinForms reads this property when the
            ' window handle is created.
            Baseparams.ClassStyle = 520
            Return Baseparams
        End Get
    End Property
#End Region
    ''' <summary>
    ''' Builds a list of room numbers, then for each one rebuilds its button data with
    ''' ButtonDataset_erstellen(…, 1). After that it looks up that room's panel through
    ''' aktPanel(Raumnr) and enables its buttons with Buttons_enablenRes.
    ''' </summary>
    Private Sub AnderePanelsNeuLaden()
        Dim pn As Panel
        Dim pn2 As Panel
        Dim Raumnr As Integer
        Dim Raumliste As New ArrayList
        Raumliste = New ArrayList
        'nur Räume die noch nicht angezeigt werden löschen
        For Each cRow In dtRaumAuslesen.Rows
            ' The room currently shown is left out. For example, rooms 1, 2, 3 with
            ' AktuelleRaumnummer = 2 give the list 1, 3.
            If Not AktuelleRaumnummer = CInt(Trim(cRow("RaumNummer"))) Then
                Raumliste.Add(CInt(Trim(cRow("RaumNummer"))))
            End If
        Next cRow
        If aktueller_Bediener = "10" Then
            ' When aktueller_Bediener is "10", the list is cleared and refilled with every room,
            ' the current one included.
            Raumliste.Clear()   'für Supervisor machen
            'Abfragen, ob es weitere Räume gibt
            For Each cRow In dtRaumAuslesen.Rows
                Raumliste.Add(CInt(Trim(cRow("RaumNummer"))))
            Next cRow
        End If
        pn = aktPanel()
        ' Each ArrayList item is unboxed into the Integer Raumnr. The button data for a room is
        ' built before its panel is looked up and enabled.
        For Each Raumnr In Raumliste
            ButtonDataset_erstellen(Raumnr, 1)
            pn2 = aktPanel(Raumnr)
            Buttons_enablenRes(pn2)
        Next
    End Sub

End Class
