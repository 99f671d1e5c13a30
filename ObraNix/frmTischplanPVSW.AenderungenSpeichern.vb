' Saves edits to rooms and table buttons of the table plan to the Pervasive database through
' connButtonTP, then rebuilds what the form shows. Each save method builds a command whose ?
' placeholders are filled in the order the parameters are added, and binds values only after
' finding the matching row in the in-memory table (dtButtonsAuslesen or dtRaumAuslesen). A failed
' statement is logged with clsLogException and reported in a translated frmMessagebox, and the
' method carries on. After writing, the methods reset the edit state through cmdAbbrechen_Click,
' set mode flags, and reload the button data through ButtonDataset_erstellen. Renumbering a room
' first checks that the new number is free, then moves the room and its dependent rows inside one
' transaction.
Imports Pervasive.Data.SqlClient

Imports LogException
Imports TouchscreenKeyboard
Imports Reservierung
Imports clsTransTischplan

Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

    ' aktuelle Dataset Row


#Region " Datenbank "

    ''' <summary>
    ''' Inserts a room row. The font is fixed to Arial at size 8.25, Raucher is fixed to 0, rFarbe
    ''' goes into RaumFarbe and rFarbe2 into SchriftFarbe. rIx becomes RaumIndex and rNummer becomes
    ''' RaumNummer.
    ''' </summary>
    Private Sub NeuenRaum_speichern(ByVal rNummer As Integer, ByVal rBezeichnung As String, ByVal rFarbe As Integer, ByVal rFarbe2 As Integer, ByVal rIx As Integer)

        Dim pCmd As PsqlCommand
        Dim sSql As String
        sSql = "INSERT INTO katpsqlraum (RaumIndex,RaumNummer, RaumBezeichnung, RaumFarbe, RaumSchriftart, SchriftGroesse, SchriftFarbe,Raucher) values (?,?,?,?,?,?,?,0)"

        pCmd = New PsqlCommand(sSql, connButtonTP)
        Dim myParam1 As New PsqlParameter("@p1", PsqlDbType.Integer, 4, "RaumIndex")
        Dim myParam2 As New PsqlParameter("@p2", PsqlDbType.Integer, 4, "RaumNummer")
        Dim myParam3 As New PsqlParameter("@p3", PsqlDbType.VarChar, 25, "RaumBezeichnung")
        Dim myParam4 As New PsqlParameter("@p4", PsqlDbType.BigInt, 8, "RaumFarbe")
        Dim myParam5 As New PsqlParameter("@p5", PsqlDbType.VarChar, 20, "RaumSchriftart")
        Dim myParam6 As New PsqlParameter("@p6", PsqlDbType.Float, 8, "SchriftGroesse")
        Dim myParam7 As New PsqlParameter("@p7", PsqlDbType.BigInt, 8, "SchriftFarbe")


        pCmd.Parameters.Add(myParam1).Value = rIx
        pCmd.Parameters.Add(myParam2).Value = rNummer
        pCmd.Parameters.Add(myParam3).Value = rBezeichnung
        pCmd.Parameters.Add(myParam4).Value = rFarbe
        pCmd.Parameters.Add(myParam5).Value = "Arial"
        ' The font size is passed as text, so its decimal separator must match the setting: a
        ' point when Kultur_Schweiz is set, a comma otherwise.
        If Kultur_Schweiz Then
            pCmd.Parameters.Add(myParam6).Value = "8.25"
        Else
            pCmd.Parameters.Add(myParam6).Value = "8,25"
        End If

        pCmd.Parameters.Add(myParam7).Value = rFarbe2

        ' Only the Closed state is checked. An open connection is reused as it is.
        If connButtonTP.State = ConnectionState.Closed Then connButtonTP.Open()

        Try
            pCmd.ExecuteNonQuery()
        Catch ex As Exception
            Dim logex As New clsLogException(ex, WSNR)
            Dim frmMsg As New frmMessagebox(clsTrans.TransText(1520), clsTrans.TransText(1058).Trim, 2, 1)
            frmMsg.ShowDialog()
        End Try

        ' The Catch does not rethrow, so the new room becomes current and the data is reloaded
        ' even when the insert failed.
        AktuelleRaumnummer = rNummer

        ButtonDataset_erstellen(AktuelleRaumnummer, 99)
        ButtonDataset_erstellen(AktuelleRaumnummer, 4)


        ' The new room number is passed as both arguments.
        RaumTische_auswaehlen(rNummer, rNummer)

    End Sub

    ''' <summary>
    ''' Saves a table button's label, stored size, colours, shape, font and number, identified by
    ''' its ButtonTag. The on-screen size is divided by the resolution factors so the database holds
    ''' an unscaled size.
    ''' </summary>
    Public Sub ButtonAenderungenSpeichern(ByVal Width As Integer, ByVal Height As Integer, ByVal Farbe As Integer, ByVal Farbe2 As Integer, ByVal Rund As Integer, ByVal Bezeichnung As String, ByVal bTag As String, ByVal bSchrift As String, ByVal bSchriftgroesse As Single, ByVal bSchriftfarbe As Integer)

        ' sender and e are never assigned. They stay Nothing and only serve to call the click
        ' handler directly.
        Dim e As EventArgs
        Dim sender As Object
        Dim pCmd As New PsqlCommand("UPDATE katpsqltipl SET Bezeichnung = ?, SizeW = ?, SizeH = ?, TischFarbe = ?, TischRund = ?, TischFarbe2 = ?, Schriftgroesse = ?, Schriftfarbe = ?, Schriftart = ?, Tischnummer = ?  WHERE ButtonTag = ?", connButtonTP)
        Dim myParam1 As New PsqlParameter("@p1", PsqlDbType.Char, 10, "Bezeichnung")
        Dim myParam10, myParam11 As PsqlParameter
        Dim myParam2 As New PsqlParameter("@p2", PsqlDbType.Integer, 4, "SizeW")
        Dim myParam3 As New PsqlParameter("@p3", PsqlDbType.Integer, 4, "SizeH")
        Dim myParam4 As New PsqlParameter("@p4", PsqlDbType.BigInt, 8, "TischFarbe")
        Dim myParam5 As New PsqlParameter("@p5", PsqlDbType.TinyInt, 1, "TischRund")
        Dim myParam6 As New PsqlParameter("@p6", PsqlDbType.BigInt, 8, "TischFarbe2")
        Dim myParam7 As New PsqlParameter("@p7", PsqlDbType.Float, 8, "Schriftgroesse")
        Dim myParam8 As New PsqlParameter("@p8", PsqlDbType.BigInt, 8, "Schriftfarbe")
        Dim myParam9 As New PsqlParameter("@p9", PsqlDbType.VarChar, 20, "Schriftart")
        myParam10 = New PsqlParameter("@p10", PsqlDbType.BigInt, 8, "Tischnummer")
        myParam11 = New PsqlParameter("@p11", PsqlDbType.VarChar)

        ' When no row's trimmed tag equals bTag, no parameter is bound and the command is executed
        ' without values.
        For Each cRow In dtButtonsAuslesen.Rows
            If Trim(CStr(cRow("ButtonTag"))) = bTag Then
                pCmd.Parameters.Add(myParam1).Value = Bezeichnung
                ' Square buttons with TischButton = 1 divide width by the X factor and height by
                ' the Y factor. All other buttons use the factors swapped. Example: Width 120 with
                ' FaktorAufloesungX 1.25 stores 96, while the swapped branch with
                ' FaktorAufloesungY 1.2 stores 100.
                If CInt(cRow("Tischrund")) = 0 Then
                    If CInt(cRow("TischButton")) = 1 Then
                        pCmd.Parameters.Add(myParam2).Value = CInt(Width / FaktorAufloesungX)
                        pCmd.Parameters.Add(myParam3).Value = CInt(Height / FaktorAufloesungY)
                    Else
                        pCmd.Parameters.Add(myParam2).Value = CInt(Width / FaktorAufloesungY)
                        pCmd.Parameters.Add(myParam3).Value = CInt(Height / FaktorAufloesungX)
                    End If
                Else
                    pCmd.Parameters.Add(myParam2).Value = CInt(Width / FaktorAufloesungY)
                    pCmd.Parameters.Add(myParam3).Value = CInt(Height / FaktorAufloesungX)
                End If
                pCmd.Parameters.Add(myParam4).Value = Farbe
                pCmd.Parameters.Add(myParam5).Value = Rund
                pCmd.Parameters.Add(myParam6).Value = Farbe2
                pCmd.Parameters.Add(myParam7).Value = bSchriftgroesse
                pCmd.Parameters.Add(myParam8).Value = bSchriftfarbe
                pCmd.Parameters.Add(myParam9).Value = bSchrift
                ' Bezeichnung must be numeric text. CLng is outside the Try, so a non-numeric
                ' label raises an exception to the caller before anything is written.
                pCmd.Parameters.Add(myParam10).Value = CLng(Bezeichnung)
                ' The WHERE value is the untrimmed tag from the row, so it matches the stored
                ' value exactly, including any padding.
                pCmd.Parameters.Add(myParam11).Value = CStr(cRow("ButtonTag"))
                Exit For
            End If
        Next

        Try
            Dim iErgebnis As Integer = pCmd.ExecuteNonQuery()
        Catch ex As Exception
            Dim logex As New clsLogException(ex, WSNR)
            Dim frmMsg As New frmMessagebox(clsTrans.TransText(1520), clsTrans.TransText(1058).Trim, 2, 1)
            frmMsg.ShowDialog()
        End Try

        ' The edit state is reset first, and only afterwards is the table panel shown again.
        ' Reversing these steps would let the reset hide the panel.
        cmdAbbrechen_Click(sender, e)
        pnlTisch.Visible = True
        ' Tischnummer is set only when neither table-copy mode is active.
        If Not TischKopieren And Not TischEinstellungenKopieren Then
            Tischnummer = True
        End If
        ButtonDataset_erstellen(AktuelleRaumnummer, 99)
        ButtonDataset_erstellen(Aktueller_Raum, 22)
        Buttons_enablen(False)
        ' Removes the saved number from the list box so it cannot be offered again.
        TischnummerausListboxentfernen(Bezeichnung)

    End Sub

    ''' <summary>
    ''' Same as the size-aware overload, but it leaves SizeW and SizeH untouched and always sets
    ''' Tischnummer. Bezeichnung must again convert with CLng.
    ''' </summary>
    Public Sub ButtonAenderungenSpeichern(ByVal Farbe As Integer, ByVal Farbe2 As Integer, ByVal Rund As Integer, ByVal Bezeichnung As String, ByVal bTag As String, ByVal bSchrift As String, ByVal bSchriftgroesse As Single, ByVal bSchriftfarbe As Integer)

        Dim e As EventArgs
        Dim sender As Object
        Dim pCmd As New PsqlCommand("UPDATE katpsqltipl SET Bezeichnung = ?, TischFarbe = ?, TischRund = ?, TischFarbe2 = ?, Schriftgroesse = ?, Schriftfarbe = ?, Schriftart = ?, Tischnummer = ?  WHERE ButtonTag = ?", connButtonTP)
        Dim myParam1 As New PsqlParameter("@p1", PsqlDbType.Char, 10, "Bezeichnung")
        Dim myParam2 As New PsqlParameter("@p2", PsqlDbType.BigInt, 8, "TischFarbe")
        Dim myParam3 As New PsqlParameter("@p3", PsqlDbType.TinyInt, 1, "TischRund")
        Dim myParam4 As New PsqlParameter("@p4", PsqlDbType.BigInt, 8, "TischFarbe2")
        Dim myParam5 As New PsqlParameter("@p5", PsqlDbType.Float, 8, "Schriftgroesse")
        Dim myParam6 As New PsqlParameter("@p6", PsqlDbType.BigInt, 8, "Schriftfarbe")
        Dim myParam7 As New PsqlParameter("@p7", PsqlDbType.VarChar, 20, "Schriftart")
        Dim myParam8 As New PsqlParameter("@p8", PsqlDbType.BigInt, 8, "Tischnummer")
        Dim myParam9 As New PsqlParameter("@p9", PsqlDbType.VarChar)

        For Each cRow In dtButtonsAuslesen.Rows
            If Trim(CStr(cRow("ButtonTag"))) = bTag Then
                pCmd.Parameters.Add(myParam1).Value = Bezeichnung
                pCmd.Parameters.Add(myParam2).Value = Farbe
                pCmd.Parameters.Add(myParam3).Value = Rund
                pCmd.Parameters.Add(myParam4).Value = Farbe2
                pCmd.Parameters.Add(myParam5).Value = bSchriftgroesse
                pCmd.Parameters.Add(myParam6).Value = bSchriftfarbe
                pCmd.Parameters.Add(myParam7).Value = bSchrift
                pCmd.Parameters.Add(myParam8).Value = CLng(Bezeichnung)
                ' The raw column value is passed unchanged, so the WHERE matches the stored tag
                ' exactly.
                pCmd.Parameters.Add(myParam9).Value = cRow("ButtonTag")
                Exit For
            End If
        Next

        Try
            pCmd.ExecuteNonQuery()
        Catch ex As Exception
            Dim logex As New clsLogException(ex, WSNR)
            Dim frmMsg As New frmMessagebox(clsTrans.TransText(1520), clsTrans.TransText(1058).Trim, 2, 1)
            frmMsg.ShowDialog()
        End Try

        cmdAbbrechen_Click(sender, e)
        pnlTisch.Visible = True
        Tischnummer = True
        ButtonDataset_erstellen(AktuelleRaumnummer, 99)
        ButtonDataset_erstellen(Aktueller_Raum, 22)
        Buttons_enablen(False)
        TischnummerausListboxentfernen(Bezeichnung)

    End Sub

    ''' <summary>
    ''' Changes only the colours and the font of a button. Label, size, shape and number stay as
    ''' stored, and the number list box is not touched.
    ''' </summary>
    Public Sub ButtonAenderungenSpeichern(ByVal Width As Integer, ByVal Height As Integer, ByVal Farbe As Integer, ByVal Farbe2 As Integer, ByVal bTag As String, ByVal bSchrift As String, ByVal bSchriftgroesse As Single, ByVal bSchriftfarbe As Integer)

        Dim e As EventArgs
        Dim sender As Object
        Dim pCmd As New PsqlCommand("UPDATE katpsqltipl SET TischFarbe = ?, TischFarbe2 = ?, Schriftgroesse = ?, Schriftfarbe = ?, Schriftart = ?  WHERE ButtonTag = ?", connButtonTP)
        Dim myParam1 As New PsqlParameter("@p1", PsqlDbType.BigInt, 8, "TischFarbe")
        Dim myParam2 As New PsqlParameter("@p2", PsqlDbType.BigInt, 8, "TischFarbe2")
        Dim myParam3 As New PsqlParameter("@p3", PsqlDbType.Float, 8, "Schriftgroesse")
        Dim myParam4 As New PsqlParameter("@p4", PsqlDbType.BigInt, 8, "Schriftfarbe")
        Dim myParam5 As New PsqlParameter("@p5", PsqlDbType.VarChar, 20, "Schriftart")
        Dim myParam6 As New PsqlParameter("@p6", PsqlDbType.VarChar)

        For Each cRow In dtButtonsAuslesen.Rows
            ' When no row matches the tag, the six parameters stay unbound when the update runs.
            If Trim(CStr(cRow("ButtonTag"))) = bTag Then
                pCmd.Parameters.Add(myParam1).Value = Farbe
                pCmd.Parameters.Add(myParam2).Value = Farbe2
                pCmd.Parameters.Add(myParam3).Value = bSchriftgroesse
                pCmd.Parameters.Add(myParam4).Value = bSchriftfarbe
                pCmd.Parameters.Add(myParam5).Value = bSchrift
                pCmd.Parameters.Add(myParam6).Value = cRow("ButtonTag")
                Exit For
            End If
        Next

        Try
            pCmd.ExecuteNonQuery()
        Catch ex As Exception
            Dim logex As New clsLogException(ex, WSNR)
            Dim frmMsg As New frmMessagebox(clsTrans.TransText(1520), clsTrans.TransText(1058).Trim, 2, 1)
            frmMsg.ShowDialog()
        End Try

        cmdAbbrechen_Click(sender, e)
        pnlTisch.Visible = True
        ' Tischnummer is set without checking the copy modes, and the reload uses the same codes
        ' as the other button overloads.
        Tischnummer = True
        ButtonDataset_erstellen(AktuelleRaumnummer, 99)
        ButtonDataset_erstellen(Aktueller_Raum, 22)
        Buttons_enablen(False)

    End Sub

    ''' <summary>
    ''' Updates a room's name, colours and font. rIndex is compared with RaumNummer, not RaumIndex.
    ''' Farbe is stored as RaumFarbe and Farbe2 as SchriftFarbe.
    ''' </summary>
    Public Sub RaumAenderungenSpeichern(ByVal rBezeichnung As String, ByVal Farbe As Integer, ByVal Farbe2 As Integer, ByVal SchriftGroesse As Single, ByVal Schriftart As String, ByVal rIndex As Integer)

        Dim e As EventArgs
        Dim sender As Object
        Dim pCmd As New PsqlCommand("UPDATE katpsqlraum SET RaumBezeichnung = ?, RaumFarbe = ?, RaumSchriftart = ?, SchriftGroesse = ?, SchriftFarbe = ? WHERE RaumNummer = ?", connButtonTP)
        Dim ctl As Control
        Dim myParam1 As New PsqlParameter("@p1", PsqlDbType.VarChar, 25, "RaumBezeichnung")
        Dim myParam2 As New PsqlParameter("@p2", PsqlDbType.BigInt, 8, "RaumFarbe")
        Dim myParam3 As New PsqlParameter("@p3", PsqlDbType.VarChar, 20, "RaumSchriftart")
        Dim myParam4 As New PsqlParameter("@p4", PsqlDbType.Float, 8, "SchriftGroesse")
        Dim myParam5 As New PsqlParameter("@p5", PsqlDbType.BigInt, 8, "SchriftFarbe")
        Dim myParam6 As New PsqlParameter("@p6", PsqlDbType.Integer)
        Dim bRaumSichtbar As Boolean = False

        For Each cRow In dtRaumAuslesen.Rows
            ' The stored RaumNummer must convert to an integer after trimming. Otherwise CInt
            ' throws here, outside the Try.
            If CInt(Trim(CStr(cRow("RaumNummer")))) = rIndex Then
                pCmd.Parameters.Add(myParam1).Value = rBezeichnung
                pCmd.Parameters.Add(myParam2).Value = Farbe
                pCmd.Parameters.Add(myParam3).Value = Schriftart
                pCmd.Parameters.Add(myParam4).Value = SchriftGroesse
                pCmd.Parameters.Add(myParam5).Value = Farbe2
                pCmd.Parameters.Add(myParam6).Value = cRow("RaumNummer")
                Exit For
            End If
        Next

        Try
            pCmd.ExecuteNonQuery()
        Catch ex As Exception
            Dim logex As New clsLogException(ex, WSNR)
            Dim frmMsg As New frmMessagebox(clsTrans.TransText(1520), clsTrans.TransText(1058).Trim, 2, 1)
            frmMsg.ShowDialog()
        End Try

        ' The room panel's visibility is captured before cmdAbbrechen_Click and restored
        ' afterwards, so a room panel that was open stays open.
        If pnlRaum.Visible Then
            bRaumSichtbar = True
        End If
        cmdAbbrechen_Click(sender, e)
        If bRaumSichtbar Then
            pnlRaum.Visible = True
        End If
        ' Raum_umbenennen is raised before the datasets are reloaded and the room buttons are
        ' recreated.
        Raum_umbenennen = True
        ButtonDataset_erstellen(AktuelleRaumnummer, 99)
        ButtonDataset_erstellen(Aktueller_Raum, 2)
        ButtonDataset_erstellen(Aktueller_Raum, 4)
        Raum_disablen()
        CreateRaum()

        ' When the edited room is the originally selected one, the cached original colours are
        ' replaced. A later restore then uses the new colours. Color.FromArgb reads the integer as
        ' ARGB, so -16776961 (&HFF0000FF) is opaque blue.
        If origRaumnummer = rIndex Then
            origRaumBackcolor = Color.FromArgb(Farbe)
            origRaumForecolor = Color.FromArgb(Farbe2)
        End If

        ' An origRaumnummer of 0 means no room was originally selected, and nothing is recoloured.
        If origRaumnummer <> 0 Then
            ' Me.Controls holds only the form's direct children, so buttons inside panels are not
            ' visited. AndAlso stops at the first false test, so the Tag conversion runs only for
            ' buttons whose name starts with Raum.
            For Each ctl In Me.Controls
                ' A room button's Tag must convert to an integer.
                If TypeOf ctl Is Button AndAlso ctl.Name.StartsWith("Raum", StringComparison.Ordinal) AndAlso CInt(ctl.Tag) = origRaumnummer AndAlso Not Zimmernrgedrueckt Then
                    ctl.BackColor = Color.White
                    ctl.ForeColor = Color.Black
                End If
            Next
        End If
        ' Cleared on every path past this point, so the next save starts with the flag off.
        Zimmernrgedrueckt = False

    End Sub

    ''' <summary>
    ''' Gives a room a new position by setting both RaumIndex and RaumNummer to rIndexneu, then
    ''' moves the tables, labels and items of the old room to the new number.
    ''' </summary>
    Public Sub RaumindexAenderungenSpeichern(ByVal rIndexalt As Integer, ByVal rIndexneu As Integer)

        Dim pCmd As PsqlCommand
        Dim ctl As Control
        Dim myParam1, myParam2, myParam3, myParam4 As PsqlParameter
        Dim iAnzahl As Integer = 0
        Dim pTrans As PsqlTransaction = Nothing
        ' Any room that already uses rIndexneu as index or as number blocks the change.
        Dim sSql As String = "Select * from katpsqlraum where raumindex = ? or raumnummer = ?"

        pCmd = New PsqlCommand(sSql, connButtonTP)
        myParam1 = New PsqlParameter("@p1", PsqlDbType.Integer, 4, "RaumIndex")
        myParam2 = New PsqlParameter("@p2", PsqlDbType.Integer, 4, "RaumNummer")
        myParam3 = New PsqlParameter("@p1", PsqlDbType.Integer, 4, "RaumIndex")
        myParam4 = New PsqlParameter("@p2", PsqlDbType.Integer, 4, "RaumNummer")
        myParam1.Value = rIndexneu
        myParam2.Value = rIndexneu
        myParam3.Value = rIndexalt
        myParam4.Value = rIndexalt
        pCmd.Parameters.Add(myParam1)
        pCmd.Parameters.Add(myParam2)
        ' ExecuteScalar returns the first column of the first row, or Nothing when no row matches.
        ' So iAnzahl is 1 when any row exists, and 0 otherwise.
        iAnzahl = If(pCmd.ExecuteScalar() Is Nothing, 0, 1)
        If iAnzahl > 0 Then
            MessageBox.Show("Diese Position oder Raumnummer ist schon vergeben")
            ' On a conflict the method returns before any refresh, and Zimmernrgedrueckt keeps its
            ' value.
            Exit Sub
        End If

        Try
            ' Only a room whose index and number both equal rIndexalt is matched. Example: old 3/3
            ' becomes 5/5, while a room with index 2 and number 3 is not matched and leaves the
            ' dependent tables unchanged.
            sSql = "UPDATE katpsqlraum SET Raumindex = ?, RaumNummer = ? WHERE RaumIndex = ? AND RaumNummer = ?"
            pCmd = New PsqlCommand(sSql, connButtonTP)
            If connButtonTP.State = ConnectionState.Closed Then connButtonTP.Open()
            ' All four updates run on this one transaction, so the dependent tables never point to
            ' a room number that was not moved with them.
            pTrans = connButtonTP.BeginTransaction()
            myParam1 = New PsqlParameter("@p1", PsqlDbType.Integer, 4, "RaumIndex")
            myParam2 = New PsqlParameter("@p2", PsqlDbType.Integer, 4, "RaumNummer")
            myParam3 = New PsqlParameter("@p1", PsqlDbType.Integer, 4, "RaumIndex")
            myParam4 = New PsqlParameter("@p2", PsqlDbType.Integer, 4, "RaumNummer")
            myParam1.Value = rIndexneu
            myParam2.Value = rIndexneu
            myParam3.Value = rIndexalt
            myParam4.Value = rIndexalt
            pCmd.Parameters.Add(myParam1)
            pCmd.Parameters.Add(myParam2)
            pCmd.Parameters.Add(myParam3)
            pCmd.Parameters.Add(myParam4)
            pCmd.Transaction = pTrans
            iAnzahl = pCmd.ExecuteNonQuery()
            ' The Raum column is rewritten in the three dependent tables only when the room row
            ' itself changed.
            If iAnzahl > 0 Then
                sSql = "UPDATE katpsqltipl SET Raum = ? WHERE Raum = ?"
                pCmd = New PsqlCommand(sSql, connButtonTP)
                pCmd.Transaction = pTrans
                myParam1 = New PsqlParameter("@p1", PsqlDbType.Integer, 4, "RaumIndex")
                myParam3 = New PsqlParameter("@p1", PsqlDbType.Integer, 4, "RaumIndex")
                myParam1.Value = rIndexneu
                myParam3.Value = rIndexalt
                ' Both parameters are named @p1. Only the order in which they are added counts:
                ' the first fills SET with the new number, the second fills WHERE with the old
                ' one.
                pCmd.Parameters.Add(myParam1)
                pCmd.Parameters.Add(myParam3)
                iAnzahl = pCmd.ExecuteNonQuery()

                sSql = "UPDATE katpsqllabel SET Raum = ? WHERE Raum = ?"
                pCmd = New PsqlCommand(sSql, connButtonTP)
                pCmd.Transaction = pTrans
                myParam1 = New PsqlParameter("@p1", PsqlDbType.Integer, 4, "RaumIndex")
                myParam3 = New PsqlParameter("@p1", PsqlDbType.Integer, 4, "RaumIndex")
                myParam1.Value = rIndexneu
                myParam3.Value = rIndexalt
                pCmd.Parameters.Add(myParam1)
                pCmd.Parameters.Add(myParam3)
                iAnzahl = pCmd.ExecuteNonQuery()

                sSql = "UPDATE katpsqlbitm SET Raum = ? WHERE Raum = ?"
                pCmd = New PsqlCommand(sSql, connButtonTP)
                pCmd.Transaction = pTrans
                myParam1 = New PsqlParameter("@p1", PsqlDbType.Integer, 4, "RaumIndex")
                myParam3 = New PsqlParameter("@p1", PsqlDbType.Integer, 4, "RaumIndex")
                myParam1.Value = rIndexneu
                myParam3.Value = rIndexalt
                pCmd.Parameters.Add(myParam1)
                pCmd.Parameters.Add(myParam3)
                iAnzahl = pCmd.ExecuteNonQuery()
            End If
            ' Commit runs only after all updates succeeded. Any exception before it leads to the
            ' Rollback in the Catch.
            pTrans.Commit()
        Catch ex As Exception
            ' The error is logged, the changes are rolled back and a message is shown. The refresh
            ' below runs whether the updates went through or not.
            Dim sFehler As String = ex.Message
            Dim logex As New clsLogException(ex, WSNR)
            If pTrans IsNot Nothing Then pTrans.Rollback()
            Dim frmMsg As New frmMessagebox(clsTrans.TransText(1520), clsTrans.TransText(1058).Trim, 2, 1)
            frmMsg.ShowDialog()
        End Try

        ' The data reload and room rebuild use codes 2 and 4, the same codes
        ' RaumAenderungenSpeichern uses, in this order.
        ButtonDataset_erstellen(Aktueller_Raum, 2)
        Raum_disablen()
        ButtonDataset_erstellen(Aktueller_Raum, 4)
        CreateRaum()

        ' The button of the originally selected room is recoloured white on black after the
        ' rebuild, matching RaumAenderungenSpeichern. The flag is then cleared.
        If origRaumnummer <> 0 Then
            For Each ctl In Me.Controls
                If TypeOf ctl Is Button AndAlso ctl.Name.StartsWith("Raum", StringComparison.Ordinal) AndAlso CInt(ctl.Tag) = origRaumnummer AndAlso Not Zimmernrgedrueckt Then
                    ctl.BackColor = Color.White
                    ctl.ForeColor = Color.Black
                End If
            Next
        End If
        Zimmernrgedrueckt = False

    End Sub

#End Region

End Class
