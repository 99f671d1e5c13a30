' Loads the table-plan data for one room into the form's shared DataTables, choosing which tables
' to load by a numeric request code, and inserts new table buttons, labels and bitmaps into their
' Pervasive tables. The loader either asks telvevexAccess for ready-made tables or builds them
' itself through sqlConnTP.CreateDataSet on the connButtonTP connection. Each insert method writes
' one row through a parameterised PsqlCommand on that same connection, opening it first if needed.
' Each then reloads with request 99 and then 22, so the in-memory tables include the new row.
Option Strict Off
Option Explicit On

Imports Pervasive.Data.SqlClient

Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

#Region "Declarations"
    'declaration IF-Number

    'Landeskennzahl

    'Variablen zum Verkleinern des Buttons, wenn ein Tisch auf der Grafik so eingestellt wurde,
    'dass seine Buttonlänge 2 Buttons entspricht
    'aktueller_Bediener:  z.B. 11 9 oder 1

    'Uebungskellner

    'Separator true=, false=.

    'WSNR wird in der PVSW-Oberfläche verwendet


    'Variablen für richtige Reservierung
#End Region
#Region "Datenbank Überarbeitungen"
    'Deklaration der Variablen

    Public WithEvents dtpRes As DateTimePicker
#End Region

#Region "Procedures"

#Region "ButtonDataset_erstellen"
    ''' <summary>
    ''' Fills form-level DataTables for RaumNummer according to Anfrage. Codes 1 to 22 pick a set of
    ''' tables and 99 only calls SettingBackDateTime. An unknown code loads nothing beyond the
    ''' regular-guest table. The connection is created lazily here, so any insert method depends on
    ''' this running at least once beforehand.
    ''' </summary>
    Private Sub ButtonDataset_erstellen(ByVal RaumNummer As Integer, ByVal Anfrage As Integer)

        ' Reset at the start so a failure flagged by an earlier call cannot end this call's checks
        ' early.
        Datenbank_nichtgefunden = False

        Dim BelTabIndex As Integer = 0
        Dim RowCount As Integer

        '13.04.2011: Die Connection für andere Methoden verwendbar machen...
        ' connButtonTP is Shared, so the connection made here by the first call is kept by every
        ' instance of this form. Later calls still run CreateConnection but do not replace it.
        If connButtonTP Is Nothing Then
            connButtonTP = New PsqlConnection("ServerDSN=" & PsqlConnectionInfo.psql_Database & ";Server=" & PsqlConnectionInfo.psql_Server)
        End If
        sqlConnTP.CreateConnection(connButtonTP)

        ' stammGaestetabelle

        StammgaesteDT = telvevexAccess.GetTischplanKagaDataTable

        ' StammgaesteDT has already been loaded above for every request code; several cases below
        ' replace it with a room-specific or filtered table.
        Select Case Anfrage

            ' Cases 1 and 2 load the same five tables; only the general button table is requested
            ' with True, the others with False.
            Case 1 'Statt Create_directtipl_Kaga
                dtAllgemein = telvevexAccess.GetTischplanDatenAllg(RaumNummer, True)
                dtButtonsAuslesen = telvevexAccess.GetTischplanDaten(RaumNummer, False)
                LabelDT = telvevexAccess.GetTischplanLabel(RaumNummer, False)
                bmpDT = telvevexAccess.GetTischplanBitmap(RaumNummer, False)
                TischzusammenDT = telvevexAccess.GetTischplanTiZu(RaumNummer, False)

            Case 2 'create nötig für Penet beim Sortieren der Laufliste 22.6.04
                dtAllgemein = telvevexAccess.GetTischplanDatenAllg(RaumNummer, True)
                dtButtonsAuslesen = telvevexAccess.GetTischplanDaten(RaumNummer, False)
                LabelDT = telvevexAccess.GetTischplanLabel(RaumNummer, False)
                bmpDT = telvevexAccess.GetTischplanBitmap(RaumNummer, False)
                TischzusammenDT = telvevexAccess.GetTischplanTiZu(RaumNummer, False)

            ' Like cases 1 and 2 but also loads the room table.
            Case 3
                dtAllgemein = telvevexAccess.GetTischplanDatenAllg(RaumNummer, True)
                RowCount = dtAllgemein.Rows.Count
                dtButtonsAuslesen = telvevexAccess.GetTischplanDaten(RaumNummer, False)
                dtRaumAuslesen = telvevexAccess.GetTischplanRaum(RaumNummer, True)
                LabelDT = telvevexAccess.GetTischplanLabel(RaumNummer, False)
                bmpDT = telvevexAccess.GetTischplanBitmap(RaumNummer, False)
                TischzusammenDT = telvevexAccess.GetTischplanTiZu(RaumNummer, False)

            ' Only the room table is refreshed; all other tables keep their current contents.
            Case 4
                dtRaumAuslesen = telvevexAccess.GetTischplanRaum(RaumNummer, True)

            ' Loads the full set plus the checked-in rooms table. Regular guests are reloaded for
            ' this room only while graphical regular-guest display is still enabled.
            Case 5 '19.10.2011 für SPM notwendig
                dtAllgemein = telvevexAccess.GetTischplanDatenAllg(RaumNummer, True)
                dtButtonsAuslesen = telvevexAccess.GetTischplanDaten(RaumNummer, False)
                dtRaumAuslesen = telvevexAccess.GetTischplanRaum(RaumNummer, True)
                TischzusammenDT = telvevexAccess.GetTischplanTiZu(RaumNummer, False)
                LabelDT = telvevexAccess.GetTischplanLabel(RaumNummer, False)
                bmpDT = telvevexAccess.GetTischplanBitmap(RaumNummer, False)
                eingecheckteZimmerDT = telvevexAccess.GetTischplanKazi(RaumNummer, True)  'Kazitabelle

                If Stammgast_grafisch_aufgebaut Then
                    ' When the "GA" record check reports too many records, graphical regular-guest
                    ' display is switched off. Because the flag stays False, later calls of cases
                    ' 5, 8, 13 and 15 skip this reload entirely.
                    If telvevexAccess.isTooManyRecors("GA") Then
                        Stammgast_grafisch_aufgebaut = False
                    Else
                        StammgaesteDT = telvevexAccess.GetTischplanKaga(RaumNummer, True)
                    End If
                End If

            ' Builds the combined-tables set directly with SQL instead of through telvevexAccess.
            ' CreateDataSet receives the adapter, dataset, table and the not-found flag.
            Case 6
                sqlConnTP.CreateDataSet(connButtonTP, TischzusammenDA, TischzusammenDS, TischzusammenDT, "SELECT * FROM katpsqltizu where Raum = " & RaumNummer & "", "katpsqltizu", Datenbank_nichtgefunden)
            ' Occupied tables are loaded with True and the current operator; reservations are
            ' added only in reservation mode.
            Case 7
                belegteTischeDT = telvevexAccess.GetTischplanTiKe(RaumNummer, True, aktueller_Bediener)

                'in ResList2 wuerde auch die eigene Reservierung uebernommen werden, wenn dann beim Oeffnen einer
                'Bestellung geprueft wird, ob eine Reservierung vorhanden ist, wuerde die eigene Reservierung
                'wieder angezeigt werde, deshalb neue Funktion in ReservationHandler: GetExistingReservations(Day As Date, includeOwn As Boolean)
                If isReservierung Then
                    ' dtpRes must already exist when isReservierung is set, because its date
                    ' selects the reservations. ReservierungDT comes from the three-argument
                    ' overload and ResList2 from the overload taking a string list.
                    ReservierungDT = resHandler.GetExistingReservations(dtpRes.Value, False, True)
                    ResList2 = resHandler.GetExistingReservations(dtpRes.Value, New List(Of String))
                End If

            ' Loads checked-in rooms, then optionally reduces the regular guests to those with a
            ' table assignment.
            Case 8 'für Instone
                eingecheckteZimmerDT = telvevexAccess.GetTischplanKazi(RaumNummer, True)
                Try
                    'Beim ersten Mal git es noch keinen Eintrag, wie oft sind nach dem Boot 6 oder
                    'einem REsetbutton nur noch vorgebuchte gaeste vorhanden, je nach dem stimmt das aufbaun nicht.

                    If Stammgast_grafisch_aufgebaut AndAlso Stammgast_grafisch_aufgebaut Then
                        If telvevexAccess.isTooManyRecors("GA") Then
                            Stammgast_grafisch_aufgebaut = False
                        Else
                            StammgaesteDT = telvevexAccess.GetTischplanKaga(RaumNummer, True, True)
                            ' Clone copies only the column layout, so the new table starts empty
                            ' and receives just the rows selected below.
                            Dim Dtk_Zimmer_True As DataTable = StammgaesteDT.Clone
                            Dim detselect() As DataRow

                            ' Keeps rows whose gasqltinrka is greater than 0, sorted by
                            ' gasqlnachname. For example, rows with values 0, 3 and 7 leave only
                            ' the 3 and 7 rows, in surname order.
                            detselect = StammgaesteDT.Select("gasqltinrka > 0", "gasqlnachname ASC")
                            For Each zimmer_row As DataRow In detselect
                                Dtk_Zimmer_True.ImportRow(zimmer_row)
                            Next
                            StammgaesteDT = Dtk_Zimmer_True
                        End If
                    End If
                Catch ex As Exception
                    MessageBox.Show("Fehler bei den Stammgästen Tischnummern! Bitte Tischzuordnungen kontrollieren")
                End Try

            Case 9
                dtAllgemein = telvevexAccess.GetTischplanDatenAllg(RaumNummer, True)
            ' Picks whose occupied tables are loaded. When the operator is a practice waiter, "98"
            ' or "10", and Bediener_ZZ is "ZZ", the current operator is used; otherwise
            ' Bediener_ZZ itself is passed. For example, operator "98" with Bediener_ZZ "ZZ"
            ' passes "98", but operator "98" with Bediener_ZZ "05" passes "05".
            Case 10
                'Wieso geht nicht alles in "If Bediener_Az = kB_UA" hinein????

                If ((Uebungskellner = True) Or (aktueller_Bediener = "98") Or (aktueller_Bediener = "10")) And Bediener_ZZ = "ZZ" Then
                    belegteTischeTeilDT = telvevexAccess.GetTischplanTiKe(RaumNummer, False, aktueller_Bediener)
                Else
                    belegteTischeTeilDT = telvevexAccess.GetTischplanTiKe(RaumNummer, False, Bediener_ZZ)
                End If
            ' Code 11 deliberately loads nothing beyond the regular-guest table loaded above.
            Case 11
            Case 12
                ' Replaces the room-assignment table with an empty one without columns; cases 13,
                ' 14 and 15 do the same.
                ZimmerzuordnungDT = New DataTable
            ' Combines the guest loading of case 5 (without the plan tables) with an empty
            ' room-assignment table and the reservation loading of case 7.
            Case 13 'für penet
                eingecheckteZimmerDT = telvevexAccess.GetTischplanKazi(RaumNummer, True)            'Kazitabelle
                If Stammgast_grafisch_aufgebaut Then
                    If telvevexAccess.isTooManyRecors("GA") Then
                        Stammgast_grafisch_aufgebaut = False
                    Else
                        StammgaesteDT = telvevexAccess.GetTischplanKaga(RaumNummer, True)
                    End If
                End If
                ZimmerzuordnungDT = New DataTable
                If isReservierung Then
                    ReservierungDT = resHandler.GetExistingReservations(dtpRes.Value, False, True)
                    ResList2 = resHandler.GetExistingReservations(dtpRes.Value, New List(Of String))
                End If
            ' Occupied tables for the current operator, loaded with True as in case 7, plus an
            ' empty room-assignment table.
            Case 14

                belegteTischeDT = telvevexAccess.GetTischplanTiKe(RaumNummer, True, aktueller_Bediener)

                ZimmerzuordnungDT = New DataTable

            ' Same as case 13 without the reservation lookup.
            Case 15 'für pms_oldb
                eingecheckteZimmerDT = telvevexAccess.GetTischplanKazi(RaumNummer, True)            'Kazitabelle
                If Stammgast_grafisch_aufgebaut Then
                    If telvevexAccess.isTooManyRecors("GA") Then
                        Stammgast_grafisch_aufgebaut = False
                    Else
                        StammgaesteDT = telvevexAccess.GetTischplanKaga(RaumNummer, True)
                    End If
                End If
                ZimmerzuordnungDT = New DataTable
            ' Unlike cases 12 to 15, fills the room-assignment table from the database with all
            ' rows, not only this room's rows.
            Case 16
                eingecheckteZimmerDT = telvevexAccess.GetTischplanKazi(RaumNummer, True)            'Kazitabelle
                sqlConnTP.CreateDataSet(connButtonTP, ZimmerzuordnungDA, ZimmerzuordnungDS, ZimmerzuordnungDT, "SELECT * FROM katpsqlzizu", "katpsqlzizu", Datenbank_nichtgefunden)
            Case 17 'für Querverkehr, Gruppenbemerkungstransfer

                'Begrenzung des Datasets auf die gewünschten Tische abhängig von Raum selber...
                BelTabIndex = RaumNummer + 99
                ' Restricts occupied tables to the numeric range of this room. For RaumNummer 3
                ' the SQL reads ketisqltinr >= 3 and ketisqltinr <= 3.99, so table numbers 3.01 to
                ' 3.99 (and 3 itself) are included.
                Dim tmpIndex As String = RaumNummer.ToString + ".99"
                sqlConnTP.CreateDataSet(connButtonTP, belegteTischeTeilDA, belegteTischeTeilDS, belegteTischeTeilDT, "SELECT ketisqlke, ketisqltinr, ketisqlname, ketisqleroeffvonke, ketisqluhrz, ketisqldatum, ketisqluebung" & _
                     " FROM kaketisql WHERE ketisqltinr >= " & RaumNummer & _
                     " and ketisqltinr <= " & tmpIndex & "", "BelegteTischeTeil", Datenbank_nichtgefunden)
            ' Loads the label table with True into LabelDTAllg, leaving LabelDT as it is.
            Case 18
                LabelDTAllg = telvevexAccess.GetTischplanLabel(RaumNummer, True)
                'Datasets erstellen
            Case 19
                ' Reloads the general button table with every room's rows ordered by ID, and stops
                ' the call if the database was not found.
                sqlConnTP.CreateDataSet(connButtonTP, allgemeinerDa, dsAllgemein, dtAllgemein, "SELECT * FROM katpsqltipl order by ID", "katpsqltipl", Datenbank_nichtgefunden)
                If Datenbank_nichtgefunden = True Then 'Falls die DB nicht gefunden wurde, wird abgebrochen
                    Exit Sub
                End If
            Case 20
                ' Refreshes both the all-labels table and LabelDT; here LabelDT receives every
                ' room's labels, not only this room's.
                LabelDTAllg = telvevexAccess.GetTischplanLabel(RaumNummer, True)
                sqlConnTP.CreateDataSet(connButtonTP, LabelDA, LabelDS, LabelDT, "SELECT * FROM katpsqllabel order by ID", "katpsqllabel", Datenbank_nichtgefunden)
                If Datenbank_nichtgefunden = True Then 'Falls die DB nicht gefunden wurde, wird abgebrochen
                    Exit Sub
                End If
            ' Loads every room's bitmaps, ordered by ID.
            Case 21
                'Bitmap
                sqlConnTP.CreateDataSet(connButtonTP, bmpDA, bmpDS, bmpDT, "SELECT * FROM katpsqlbitm order by ID", "katpsqlbitm", Datenbank_nichtgefunden)
                If Datenbank_nichtgefunden = True Then 'Falls die DB nicht gefunden wurde, wird abgebrochen
                    Exit Sub
                End If
            ' Full reload used after every insert. It loads all buttons, this room's buttons, all
            ' rooms, this room's labels, all labels, this room's bitmaps and this room's combined
            ' tables.
            Case 22
                ' Nicht create_doc_Kaga, aber wieder angepasst, dass aktualisiert wird.
                sqlConnTP.CreateDataSet(connButtonTP, allgemeinerDa, dsAllgemein, dtAllgemein, "SELECT * FROM katpsqltipl order by ID", "katpsqltipl", Datenbank_nichtgefunden)
                ' Each not-found check ends the whole call, so the tables after it keep the
                ' contents of the previous load.
                If Datenbank_nichtgefunden = True Then 'Falls die DB nicht gefunden wurde, wird abgebrochen
                    Exit Sub
                End If
                sqlConnTP.CreateDataSet(connButtonTP, buttonDa, dsButtonsAuslesen, dtButtonsAuslesen, "SELECT * FROM katpsqltipl where Raum = " & RaumNummer & " order by ID", "katpsqltipl", Datenbank_nichtgefunden)
                If Datenbank_nichtgefunden = True Then 'Falls die DB nicht gefunden wurde, wird abgebrochen
                    Exit Sub
                End If
                sqlConnTP.CreateDataSet(connButtonTP, raumDa, dsRaumAuslesen, dtRaumAuslesen, "SELECT * FROM katpsqlraum order by RaumIndex", "katpsqlraum", Datenbank_nichtgefunden)
                If Datenbank_nichtgefunden = True Then 'Falls die DB nicht gefunden wurde, wird abgebrochen
                    Exit Sub
                End If
                sqlConnTP.CreateDataSet(connButtonTP, LabelDA, LabelDS, LabelDT, "SELECT * FROM katpsqllabel where Raum = " & RaumNummer & " order by ID", "katpsqllabel", Datenbank_nichtgefunden)
                If Datenbank_nichtgefunden = True Then 'Falls die DB nicht gefunden wurde, wird abgebrochen
                    Exit Sub
                End If
                ' Here LabelDTAllg is loaded with all labels, as in cases 18 and 20.
                LabelDTAllg = telvevexAccess.GetTischplanLabel(RaumNummer, True)
                If Datenbank_nichtgefunden = True Then 'Falls die DB nicht gefunden wurde, wird abgebrochen
                    Exit Sub
                End If
                'Bitmap
                sqlConnTP.CreateDataSet(connButtonTP, bmpDA, bmpDS, bmpDT, "SELECT * FROM katpsqlbitm where Raum = " & RaumNummer & " order by ID", "katpsqlbitm", Datenbank_nichtgefunden)
                If Datenbank_nichtgefunden = True Then 'Falls die DB nicht gefunden wurde, wird abgebrochen
                    Exit Sub
                End If
                sqlConnTP.CreateDataSet(connButtonTP, TischzusammenDA, TischzusammenDS, TischzusammenDT, "SELECT * FROM katpsqltizu where Raum = " & RaumNummer & "", "katpsqltizu", Datenbank_nichtgefunden)
            ' Does not touch any plan table; the insert methods call this just before the reload
            ' with code 22.
            Case 99
                telvevexAccess.SettingBackDateTime()
        End Select

    End Sub
#End Region

#Region "NeuenButton_speichern"
    ''' <summary>
    ''' Inserts one table button for the current room and rewrites bTag to the tag actually stored.
    ''' A tag that ends up as "Zusatzelement n" is saved as an additional element with name "0" and
    ''' table number 0. Otherwise TNum becomes both the name and the table number.
    ''' </summary>
    Private Sub NeuenButton_speichern(ByVal num As Integer, _
    ByVal TNum As Integer, _
    ByVal PosX As Integer, _
    ByVal PosY As Integer, _
    ByRef bTag As String, _
    ByVal bFarbe As Integer, _
    ByVal bFarbe2 As Integer, _
    ByVal Tirund As Integer, _
    ByVal RundButt As Boolean, _
    ByVal TiFlach As Integer)

        Dim TiBesetzt As Integer
        Dim ZusatzTisch As Boolean

        ' The ? markers are filled in the order the parameters are added below, so the Add calls
        ' must follow this column list exactly.
        Dim str_cmd_Button As String = "INSERT INTO katpsqltipl " & _
                                        "(ID,Bezeichnung, ButtonX, ButtonY, SizeW, SizeH, ButtonTag, " & _
                                        "TischFarbe, TischRund, TischFarbe2,TischButton,Raum,Schriftgroesse, Schriftfarbe, " & _
                                        "Schriftart, Sichtbar, Tischkomma, Winkel,Tischnummer,Personen) " & _
                                        "values (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"

        ZusatzTisch = False

        ' Uses the shared connButtonTP, so ButtonDataset_erstellen must have created it before
        ' this runs.
        Dim cmd_Button As New PsqlCommand(str_cmd_Button, connButtonTP)


        'Laden der Variablen in die Parameters die für den Befehl benötigt werden
        Dim p1_Button As New PsqlParameter("@p1", PsqlDbType.PsqlInt, 4, "ID")
        Dim p2_Button As New PsqlParameter("@p2", PsqlDbType.PsqlChar, 10, "Bezeichnung")
        Dim p3_Button As New PsqlParameter("@p3", PsqlDbType.PsqlInt, 4, "ButtonX")
        Dim p4_Button As New PsqlParameter("@p4", PsqlDbType.PsqlInt, 4, "ButtonY")
        Dim p5_Button As New PsqlParameter("@p5", PsqlDbType.PsqlInt, 4, "SizeW")
        Dim p6_Button As New PsqlParameter("@p6", PsqlDbType.PsqlInt, 4, "SizeH")
        Dim p7_Button As New PsqlParameter("@p7", PsqlDbType.PsqlChar, 20, "ButtonTag")
        Dim p8_Button As New PsqlParameter("@p8", PsqlDbType.PsqlBigInt, 8, "TischFarbe")
        Dim p9_Button As New PsqlParameter("@p9", PsqlDbType.PsqlBit, 1, "TischRund")
        Dim p10_Button As New PsqlParameter("@p10", PsqlDbType.PsqlBigInt, 8, "TischFarbe2")
        Dim p11_Button As New PsqlParameter("@p11", PsqlDbType.PsqlBit, 1, "TischButton")
        Dim p12_Button As New PsqlParameter("@p12", PsqlDbType.PsqlInt, 4, "Raum")
        Dim p13_Button As New PsqlParameter("@p13", PsqlDbType.PsqlNumeric, 8, "Schriftgroesse")
        Dim p14_Button As New PsqlParameter("@p14", PsqlDbType.PsqlBigInt, 8, "Schriftfarbe")
        Dim p15_Button As New PsqlParameter("@p15", PsqlDbType.PsqlChar, 20, "Schriftart")
        Dim p16_Button As New PsqlParameter("@p16", PsqlDbType.PsqlBit, 1, "Sichtbar")
        Dim p17_Button As New PsqlParameter("@p17", PsqlDbType.PsqlBit, 1, "Tischkomma")
        Dim p18_Button As New PsqlParameter("@p18", PsqlDbType.PsqlDecimal, 2, "Winkel")
        Dim p19_Button As New PsqlParameter("@p19", PsqlDbType.PsqlBigInt, 8, "Tischnummer")
        Dim p20_Button As New PsqlParameter("@p20", PsqlDbType.PsqlBigInt, 8, "Personen")

        'Eintragen der Variablen in die Spalten
        cmd_Button.Parameters.Add(p1_Button).Value = num
        ' An additional element is recognised only by an exact match with num. For num 12,
        ' "Zusatzelement 12" matches, but "Zusatzelement 11" does not.
        If bTag = "Zusatzelement " & num & "" Then
            ZusatzTisch = True
            cmd_Button.Parameters.Add(p2_Button).Value = "0"
        Else
            cmd_Button.Parameters.Add(p2_Button).Value = CStr(TNum)
        End If
        ' Screen positions are divided by the resolution factor before storing. CInt rounds to the
        ' nearest whole number: PosX 151 with factor 1.5 gives 100.67 and is stored as 101.
        cmd_Button.Parameters.Add(p3_Button).Value = CInt(PosX / FaktorAufloesungX) 'VB6:Screen.TwipsPerPixelX
        cmd_Button.Parameters.Add(p4_Button).Value = CInt(PosY / FaktorAufloesungY) 'VB6:Screen.TwipsPerPixelY
        ' Rectangular buttons store width and height as given. For round buttons the two are
        ' swapped, so with rButtonWidth 120, rButtonHeight 60 and factors 1, SizeW becomes 60 and
        ' SizeH 120.
        If RundButt = False Then
            cmd_Button.Parameters.Add(p5_Button).Value = CInt(rButtonWidth / FaktorAufloesungX) 'VB6:Screen.TwipsPerPixelX
            cmd_Button.Parameters.Add(p6_Button).Value = CInt(rButtonHeight / FaktorAufloesungY) 'VB6:Screen.TwipsPerPixelY
        Else
            cmd_Button.Parameters.Add(p5_Button).Value = CInt(rButtonHeight / FaktorAufloesungY) 'VB6:Screen.TwipsPerPixelY
            cmd_Button.Parameters.Add(p6_Button).Value = CInt(rButtonWidth / FaktorAufloesungX) 'VB6:Screen.TwipsPerPixelX
        End If
        ' The counter starts at num and is used only to build replacement tags; the ID column
        ' keeps num.
        TiBesetzt = num
        Dim check_str, replace_str As String
        check_str = bTag
        ' While CheckButtonTag returns True for the candidate, the number is raised by one and a
        ' fresh tag of the same kind is built. For num 5 with "Button 5" and "Button 6" reported,
        ' the loop ends at "Button 7".
        While telvevexAccess.CheckButtonTag(check_str)
            TiBesetzt = TiBesetzt + 1
            If ZusatzTisch = True Then
                replace_str = "Zusatzelement " & TiBesetzt.ToString
            Else
                replace_str = "Button " & TiBesetzt.ToString
            End If
            check_str = replace_str
        End While
        ' bTag is ByRef, so the caller receives the tag that was actually written.
        bTag = check_str
        cmd_Button.Parameters.Add(p7_Button).Value = bTag
        cmd_Button.Parameters.Add(p8_Button).Value = bFarbe
        cmd_Button.Parameters.Add(p9_Button).Value = Tirund
        cmd_Button.Parameters.Add(p10_Button).Value = bFarbe2
        cmd_Button.Parameters.Add(p11_Button).Value = TiFlach
        cmd_Button.Parameters.Add(p12_Button).Value = Aktueller_Raum
        ' The font size is passed as text with the decimal separator chosen by Kultur_Schweiz, so
        ' both settings describe the value 9.75.
        If Kultur_Schweiz Then
            cmd_Button.Parameters.Add(p13_Button).Value = "9.75"
        Else
            cmd_Button.Parameters.Add(p13_Button).Value = "9,75"
        End If
        ' New buttons always start with these fixed defaults: this font colour, Arial, visible, no
        ' table comma, angle 0 and one person.
        cmd_Button.Parameters.Add(p14_Button).Value = "-256"
        cmd_Button.Parameters.Add(p15_Button).Value = "Arial"
        cmd_Button.Parameters.Add(p16_Button).Value = 1
        cmd_Button.Parameters.Add(p17_Button).Value = 0
        cmd_Button.Parameters.Add(p18_Button).Value = 0
        ' Matches the name column: additional elements get table number 0, normal buttons get TNum
        ' as a Long.
        If ZusatzTisch = True Then
            cmd_Button.Parameters.Add(p19_Button).Value = 0
        Else
            cmd_Button.Parameters.Add(p19_Button).Value = CLng(TNum)
        End If

        cmd_Button.Parameters.Add(p20_Button).Value = 1

        ' The connection is opened only when closed and is left open afterwards for the following
        ' commands and the reload.
        If connButtonTP.State = ConnectionState.Closed Then
            connButtonTP.Open()
        End If

        ' On failure the exception is logged with WSNR and a translated message is shown, but the
        ' method does not stop. The reload below still runs.
        Try

            'ausführen des Befehls cmd_Button
            cmd_Button.ExecuteNonQuery()

        Catch ex As Exception
            Dim LogException As New LogException.clsLogException(ex, WSNR)
            Dim msgbox As New frmMessagebox(clsTransTischplan.clsTrans.TransText(1520), clsTransTischplan.clsTrans.TransText(1058).Trim, 2, 1)
            msgbox.ShowDialog()
        End Try

        'Refresh
        ButtonDataset_erstellen(AktuelleRaumnummer, 99)
        ' Runs after the request 99 call. Code 22 reloads the plan for AktuelleRaumnummer, while
        ' the inserted row's Raum came from Aktueller_Raum.
        ButtonDataset_erstellen(AktuelleRaumnummer, 22)
    End Sub
#End Region

#Region "NeuenLabel_speichern"
    ''' <summary>
    ''' Inserts one label row for the current room. The stored size does not come from the
    ''' arguments: SizeW is buttonHeightRaum and SizeH is ButtonHeight, each divided by its
    ''' resolution factor.
    ''' </summary>
    Private Sub NeuenLabel_speichern(ByVal num As Integer, _
    ByVal lblBez As String, _
    ByVal PosX As Integer, _
    ByVal PosY As Integer, _
    ByVal bTag As String, _
    ByVal lFarbe As Integer, _
    ByVal lFett As Integer, _
    ByVal lKursiv As Integer, _
    ByVal lGedreht As Integer) 'VB-Umstieg 22.10.2009
        ' Twelve columns and twelve ? markers; the parameters below are added in this column
        ' order.
        Dim str_cmd_Label As String = "INSERT INTO katpsqllabel " & _
                                            "(ID,Bezeichnung, ButtonX, ButtonY, SizeW, SizeH, " & _
                                            "Labelfarbe, Labelkursiv, Labelfett, LabelTag, Raum,Gedreht) " & _
                                            "values (?,?,?,?,?,?,?,?,?,?,?,?)" 'VB-Umstieg 22.10.2009

        'Laden der Variablen in die Parameters die für den Befehl benötigt werden
        Dim cmd_Label As New PsqlCommand(str_cmd_Label, connButtonTP)
        Dim p1_Label As New PsqlParameter("@p1", PsqlDbType.PsqlInt, 4, "ID")
        Dim p2_Label As New PsqlParameter("@p2", PsqlDbType.PsqlChar, 10, "Bezeichnung")
        Dim p3_Label As New PsqlParameter("@p3", PsqlDbType.PsqlInt, 4, "ButtonX")
        Dim p4_Label As New PsqlParameter("@p4", PsqlDbType.PsqlInt, 4, "ButtonY")
        Dim p5_Label As New PsqlParameter("@p5", PsqlDbType.PsqlInt, 4, "SizeW")
        Dim p6_Label As New PsqlParameter("@p6", PsqlDbType.PsqlInt, 4, "SizeH")
        Dim p7_Label As New PsqlParameter("@p7", PsqlDbType.PsqlInt, 8, "LabelFarbe")
        Dim p8_Label As New PsqlParameter("@p8", PsqlDbType.PsqlBit, 1, "Labelkursiv")
        Dim p9_Label As New PsqlParameter("@p9", PsqlDbType.PsqlBit, 1, "Labelfett")
        Dim p10_Label As New PsqlParameter("@p10", PsqlDbType.PsqlVarChar, 20, "LabelTag")
        Dim p11_Label As New PsqlParameter("@p11", PsqlDbType.PsqlInt, 4, "Raum")
        Dim p12_Label As New PsqlParameter("@p12", PsqlDbType.PsqlBit, 1, "Gedreht") 'VB-Umstieg 22.10.2009
        'Eintragen der Variablen in die Spalten
        cmd_Label.Parameters.Add(p1_Label).Value = num
        cmd_Label.Parameters.Add(p2_Label).Value = lblBez
        cmd_Label.Parameters.Add(p3_Label).Value = CInt(PosX / FaktorAufloesungX) 'VB6:Screen.TwipsPerPixelX
        cmd_Label.Parameters.Add(p4_Label).Value = CInt(PosY / FaktorAufloesungY) 'VB6:Screen.TwipsPerPixelY
        ' The width column takes buttonHeightRaum divided by the X factor, so every new label gets
        ' the same stored size whatever its text.
        cmd_Label.Parameters.Add(p5_Label).Value = CInt(buttonHeightRaum / FaktorAufloesungX) 'VB6: Screen.TwipsPerPixelX
        cmd_Label.Parameters.Add(p6_Label).Value = CInt(ButtonHeight / FaktorAufloesungY) 'VB6:Screen.TwipsPerPixelY
        cmd_Label.Parameters.Add(p7_Label).Value = lFarbe
        cmd_Label.Parameters.Add(p8_Label).Value = lKursiv
        cmd_Label.Parameters.Add(p9_Label).Value = lFett
        cmd_Label.Parameters.Add(p10_Label).Value = bTag
        cmd_Label.Parameters.Add(p11_Label).Value = Aktueller_Raum
        cmd_Label.Parameters.Add(p12_Label).Value = lGedreht 'VB-Umstieg 22.10.2009

        ' Same connection handling as for buttons: the connection is opened when closed and is not
        ' closed here.
        If connButtonTP.State = ConnectionState.Closed Then
            connButtonTP.Open()
        End If

        Try

            'ausführen des Befehls cmd_Label
            cmd_Label.ExecuteNonQuery()

        Catch ex As Exception
            Dim LogException As New LogException.clsLogException(ex, WSNR)
            Dim msgbox As New frmMessagebox(clsTransTischplan.clsTrans.TransText(1520), clsTransTischplan.clsTrans.TransText(1058).Trim, 2, 1)
            msgbox.ShowDialog()
        End Try

        'Refresh
        ButtonDataset_erstellen(AktuelleRaumnummer, 99)
        ' Runs after the request 99 call. Code 22 reloads so LabelDT and LabelDTAllg include the
        ' new label, even if the insert above failed.
        ButtonDataset_erstellen(AktuelleRaumnummer, 22)

    End Sub
#End Region

#Region "NeuesBitmap_speichern"
    ''' <summary>
    ''' Inserts one bitmap row for the current room. Unlike the label insert, position and size both
    ''' come from the arguments, scaled by the resolution factors.
    ''' </summary>
    Private Sub NeuesBitmap_speichern(ByVal num As Integer, _
    ByVal bmpBez As String, _
    ByVal PosX As Integer, _
    ByVal PosY As Integer, _
    ByVal bmpW As Integer, _
    ByVal bmpH As Integer, _
    ByVal bmpTag As String)
        ' Eight columns filled positionally by p1 to p8 in the order they are added.
        Dim str_cmd_Bitmap As String = "INSERT INTO katpsqlbitm " & _
                                            "(ID,Bezeichnung, ButtonX, ButtonY, ButtonW, ButtonH, ButtonTag, Raum) " & _
                                            "values (?,?,?,?,?,?,?,?)" 'VB-Umstieg 22.10.2009
        Dim cmd_Bitmap As New PsqlCommand(str_cmd_Bitmap, connButtonTP)
        'Laden der Variablen in die Parameters die für den Befehl benötigt werden
        Dim p1_Bitmap As New PsqlParameter("@p1", PsqlDbType.PsqlInt, 4, "ID")
        Dim p2_Bitmap As New PsqlParameter("@p2", PsqlDbType.PsqlChar, 10, "Bezeichnung")
        Dim p3_Bitmap As New PsqlParameter("@p3", PsqlDbType.PsqlInt, 4, "ButtonX")
        Dim p4_Bitmap As New PsqlParameter("@p4", PsqlDbType.PsqlInt, 4, "ButtonY")
        Dim p5_Bitmap As New PsqlParameter("@p5", PsqlDbType.PsqlInt, 4, "ButtonW")
        Dim p6_Bitmap As New PsqlParameter("@p6", PsqlDbType.PsqlInt, 4, "ButtonH")
        Dim p7_Bitmap As New PsqlParameter("@p7", PsqlDbType.PsqlVarChar, 20, "ButtonTag")
        Dim p8_Bitmap As New PsqlParameter("@p8", PsqlDbType.PsqlInt, 4, "Raum")
        'Eintragen der Variablen in die Spalten
        cmd_Bitmap.Parameters.Add(p1_Bitmap).Value = num
        cmd_Bitmap.Parameters.Add(p2_Bitmap).Value = bmpBez
        cmd_Bitmap.Parameters.Add(p3_Bitmap).Value = CInt(PosX / FaktorAufloesungX) 'VB6:Screen.TwipsPerPixelX
        cmd_Bitmap.Parameters.Add(p4_Bitmap).Value = CInt(PosY / FaktorAufloesungY) 'VB6:Screen.TwipsPerPixelY
        ' Width and height are scaled like the position. For example, bmpW 300 with factor 1.5 is
        ' stored as 200.
        cmd_Bitmap.Parameters.Add(p5_Bitmap).Value = CInt(bmpW / FaktorAufloesungX) 'VB6:Screen.TwipsPerPixelX
        cmd_Bitmap.Parameters.Add(p6_Bitmap).Value = CInt(bmpH / FaktorAufloesungY) 'VB6:Screen.TwipsPerPixelY
        cmd_Bitmap.Parameters.Add(p7_Bitmap).Value = bmpTag
        cmd_Bitmap.Parameters.Add(p8_Bitmap).Value = Aktueller_Raum

        ' Opens the shared connection only if it is closed, matching the other insert methods.
        If connButtonTP.State = ConnectionState.Closed Then
            connButtonTP.Open()
        End If

        Try

            'ausführen des Befehls cmd_Bitmap
            cmd_Bitmap.ExecuteNonQuery()

        Catch ex As Exception
            Dim LogException As New LogException.clsLogException(ex, WSNR)
            Dim msgbox As New frmMessagebox(clsTransTischplan.clsTrans.TransText(1520), clsTransTischplan.clsTrans.TransText(1058).Trim, 2, 1)
            msgbox.ShowDialog()
        End Try

        'Refresh
        ButtonDataset_erstellen(AktuelleRaumnummer, 99)
        ' Runs after the request 99 call. Code 22 reloads so bmpDT holds this room's bitmaps
        ' including the new one.
        ButtonDataset_erstellen(AktuelleRaumnummer, 22)
    End Sub
#End Region

#End Region

End Class
