' Rebuilds the table plan's strip of room panels. It collects checked-in guest rooms from
' eingecheckteZimmerDT and regular guests from StammgaesteDT, works out how many panels of at most
' 49 buttons each list needs, and checks that these fit next to the rooms already on the plan (14
' slots). It then creates each panel and its room button two per row, fills the panel's buttons
' from the head of the collected lists, and colours each one by matching it against the
' occupied-table lists. Every exit path finishes by placing the occupied-tables button with
' belegteTische_Raumanlegen after the last room button.
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports Pervasive.Data.SqlClient
Imports System.Resources
Imports System.Windows
Imports ObraNix.BtrvAccess.BtrvAccess
Imports ObraNix.Drucken
Imports ObraNix.Tiplangrafik
Imports ObraNix.Reservierung.Reservierung
Imports ADSIFSqlNet.IFSqlNet
Imports System.data.odbc


Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

#Region "Private Sub Zimmerbuttons_erzeugen()"
    ''' <summary>
    ''' Calling this more than once is supported because it first removes the "zimZ" buttons it
    ''' created last time. It consumes shared state as it works: matched rows are removed from
    ''' eingecheckteZimmerDT and matched entries from alBelegte_Tische. A second call therefore
    ''' needs those collections reloaded.
    ''' </summary>
    Private Sub Zimmerbuttons_erzeugen()

        Dim intIndex As Integer = 1
        ' alZimmer (room number), alTemp_Tische (guest name) and alTempLeer_Tische
        ' (ziZinrMitNachkomma) are filled in step, row by row. The fill loop takes the head of
        ' alZimmer and alTemp_Tische together, so the two must stay the same length and in the
        ' same order.
        Dim alZimmer As New ArrayList
        Dim strSQLZimmer As String = String.Empty
        Dim pnl As New System.Windows.Forms.Panel
        Dim AnzahlZimmerTischplan As Integer
        Dim blnZimmerTischplan As Boolean = False
        Dim alTemp_Tische As New ArrayList
        Dim zimTemp As String = String.Empty
        Dim zimTemp_special As String = String.Empty
        Dim Anzahl_Tische_ZahlAls_Kommazahl As Double
        Dim Anzahl_Tische_ZahlAls_Kommazahl_String As String
        Dim StammgastExistiertBereits As Boolean = False
        Dim blnZimmerAnzeigen As Boolean = False
        Dim blnStammgastAnzeigen As Boolean = False
        ' These are the parallel lists for regular guests: table number, surname and second name.
        ' The fill loop removes their heads together, one set per button.
        Dim alZimmer_Stg As New ArrayList
        Dim alTemp_Tische_Stg As New ArrayList
        Dim alNamePanelStg As New ArrayList
        Dim blnZimmerInfo As Boolean = False
        Dim blnTinrAngemeldet As Boolean = False
        Dim btnTemp_special As New Button
        Dim alTempLeer_Tische As New ArrayList
        ' Counts the guest buttons actually filled. It is written to the table plan log after all
        ' panels are built.
        Dim intAnzahlZimmerPnl As Integer = 0
        Dim dblTiNr As Double = 0
        Dim dblZimmer As Double
        Dim intZimmerNummer As Integer
        Dim Anzahl_Tische As Integer
        Dim Anzahl_Tische_vorher As Integer
        Dim ZimmerStart As Double
        Dim ZimmerEnde As Double
        Dim intZimmerInfoKz As Integer
        Dim BlnViolett As Boolean
        Dim strNameStg As String
        Dim StammgastTisch As String
        Dim zimmer As String
        Dim ZimmerStg As Double
        Dim M_String As String
        Dim GroesseMyFont As Single

        ' Stays False on every early exit. It only becomes True once the room panels are going to
        ' be built.
        Zimmerbutton_angelegt = False

        'Zimmerbuttons durchgehen und die löschen
        Dim arrCtrl(Me.Controls.Count - 1) As Control
        ' The controls are copied into an array first, because removing controls from Me.Controls
        ' while enumerating it would change the collection under the loop.
        Me.Controls.CopyTo(arrCtrl, 0)
        For Each ctrl As Control In arrCtrl
            If TypeOf (ctrl) Is Button Then
                ' Only buttons whose name contains "zimz" (case-insensitive) are removed. That
                ' matches the "zimZ" & i names given to the room buttons further down, so other
                ' buttons on the form stay.
                If ctrl.Name.ToLower.Contains("zimz") Then
                    RemoveHandler ctrl.MouseDown, AddressOf ZimmerRaum_Mousedown
                    Me.Controls.Remove(ctrl)
                    ctrl.Dispose()
                End If
            End If
        Next

        btnName.Visible = False
        blnZimmerAnzeigen = False
        blnStammgastAnzeigen = False

        AnzahlZimmer_gesamt = 0
        ButtonDataset_erstellen(0, 8)
        ' intZimmerNummer is the running vertical position, in unscaled units. It is multiplied by
        ' FaktorAufloesungY each time a button is placed.
        intZimmerNummer = letzterRaumbutton_Top

        ' With neither checked-in rooms nor regular guests there is nothing to build. Only the
        ' occupied-tables button is placed, and the method returns.
        If eingecheckteZimmerDT.Rows.Count = 0 Then
            blnZimmerAnzeigen = False
            If StammgaesteDT.Rows.Count = 0 Then
                blnStammgastAnzeigen = False
                If AnzahlZimmer_gesamt = 0 Then
                    ' Room buttons sit two per row. With a count of 0 the button goes at the
                    ' current top with False. With an even count a new row is started (topDownRaum
                    ' further down) with False. With an odd count it shares the last row and True
                    ' is passed. ZimmerRaum_anlegen below follows the same pattern.
                    belegteTische_Raumanlegen(btnTemp_special, CInt(intZimmerNummer * FaktorAufloesungY), False)
                Else
                    If AnzahlZimmer_gesamt Mod 2 = 0 Then
                        intZimmerNummer = intZimmerNummer + topDownRaum
                        belegteTische_Raumanlegen(btnTemp_special, CInt(intZimmerNummer * FaktorAufloesungY), False)
                    Else
                        belegteTische_Raumanlegen(btnTemp_special, CInt(intZimmerNummer * FaktorAufloesungY), True)
                    End If
                End If
                Exit Sub
            Else
                blnStammgastAnzeigen = True
            End If
        Else
            ' Checked-in rooms are only shown when Zimmer_grafisch_aufgebaut is set, even if rows
            ' exist.
            If Zimmer_grafisch_aufgebaut = True Then
                blnZimmerAnzeigen = True
            Else
                blnZimmerAnzeigen = False
            End If
            If StammgaesteDT.Rows.Count = 0 Then
                blnStammgastAnzeigen = False
            Else
                blnStammgastAnzeigen = True
            End If
        End If

        Dim waehrungsbetrag As Double = 0

        If blnZimmerAnzeigen = True Then

            ' Each checked-in row adds one entry to each of the three room lists. A DBNull name
            ' becomes an empty string, so later text building can test for "".
            For Each cRow In eingecheckteZimmerDT.Rows

                dblZimmer = CDbl(cRow("ziZinr"))
                waehrungsbetrag = CDbl(cRow("ziZinrMitNachkomma"))
                If IsDBNull(cRow("ziName")) Then
                    zimTemp = ""
                Else
                    zimTemp = Trim(CStr(cRow("ziName")))
                End If


                alZimmer.Add(dblZimmer)
                alTemp_Tische.Add(zimTemp)
                alTempLeer_Tische.Add(waehrungsbetrag)
            Next

            dblZimmer = 0

            AnzahlZimmerTischplan = alZimmer.Count

            ' This repeats the early exit above for an empty room list. It places the
            ' occupied-tables button with the same two-per-row rule and returns.
            If AnzahlZimmerTischplan = 0 Then
                If AnzahlZimmer_gesamt = 0 Then
                    belegteTische_Raumanlegen(btnTemp_special, CInt(intZimmerNummer * FaktorAufloesungY), False)
                Else
                    If AnzahlZimmer_gesamt Mod 2 = 0 Then
                        intZimmerNummer = intZimmerNummer + topDownRaum
                        belegteTische_Raumanlegen(btnTemp_special, CInt(intZimmerNummer * FaktorAufloesungY), False)
                    Else
                        belegteTische_Raumanlegen(btnTemp_special, CInt(intZimmerNummer * FaktorAufloesungY), True)
                    End If
                End If
                Exit Sub
            End If

            ' This computes the number of panels as count/49 rounded up. It does so by formatting
            ' the quotient and cutting it at the decimal separator. For example, 60 rooms give
            ' 1.2244898, which is cut to 1 and incremented to 2 panels. 98 rooms give exactly 2,
            ' with no separator, so 2 panels.
            Anzahl_Tische_ZahlAls_Kommazahl = CSng(AnzahlZimmerTischplan / 49)
            Anzahl_Tische_ZahlAls_Kommazahl_String = CStr(Anzahl_Tische_ZahlAls_Kommazahl)
            ' CStr formats using the current culture. Kultur_Schweiz chooses whether "." or "," is
            ' looked for as the separator. If the wrong one is searched, an exact-looking string
            ' would be passed whole to CInt.
            If Kultur_Schweiz Then
                If Anzahl_Tische_ZahlAls_Kommazahl_String.IndexOf(".") = -1 Then
                    Anzahl_Tische_vorher = CInt(Anzahl_Tische_ZahlAls_Kommazahl_String)
                Else
                    Anzahl_Tische_vorher = CInt(Anzahl_Tische_ZahlAls_Kommazahl_String.Substring(0, Anzahl_Tische_ZahlAls_Kommazahl_String.IndexOf(".")))
                    Anzahl_Tische_vorher += 1
                End If
            Else
                If Anzahl_Tische_ZahlAls_Kommazahl_String.IndexOf(",") = -1 Then
                    Anzahl_Tische_vorher = CInt(Anzahl_Tische_ZahlAls_Kommazahl_String)
                Else
                    Anzahl_Tische_vorher = CInt(Anzahl_Tische_ZahlAls_Kommazahl_String.Substring(0, Anzahl_Tische_ZahlAls_Kommazahl_String.IndexOf(",")))
                    Anzahl_Tische_vorher += 1
                End If
            End If

        Else
            Anzahl_Tische_vorher = 0
        End If

        ' Regular guests are dropped entirely when Stammgast_grafisch_aufgebaut is not set.
        ' Anzahl_Tische then becomes 0.
        If Not Stammgast_grafisch_aufgebaut Then
            blnStammgastAnzeigen = False
        End If

        If blnStammgastAnzeigen Then
            For Each cRow In StammgaesteDT.Rows
                dblZimmer = CDbl(cRow("gasqltinrka"))
                If IsDBNull(cRow("gasqlnachname")) Then
                    zimTemp = ""
                Else
                    zimTemp = Trim(CStr(cRow("gasqlnachname")))
                End If
                If IsDBNull(cRow("gasqlname2")) Then
                    zimTemp_special = ""
                Else
                    zimTemp_special = Trim(CStr(cRow("gasqlname2")))
                End If
                ' A guest whose table number equals a checked-in room number is skipped, so that
                ' number gets only one button. When rooms are not shown, alZimmer is empty and
                ' every guest is kept.
                StammgastExistiertBereits = False
                For i As Integer = 0 To alZimmer.Count - 1
                    If CDbl(alZimmer(i)) = dblZimmer Then
                        StammgastExistiertBereits = True
                        Exit For
                    End If
                Next
                If StammgastExistiertBereits = False Then
                    alZimmer_Stg.Add(dblZimmer)
                    alTemp_Tische_Stg.Add(zimTemp)
                    alNamePanelStg.Add(zimTemp_special)
                End If
            Next

            dblZimmer = 0
            ' This uses the same ceil(count/49) panel calculation as for rooms. For example, 10
            ' guests give 0.2040816, which becomes 0 + 1 = 1 panel.
            AnzahlZimmerTischplan = alZimmer_Stg.Count
            If AnzahlZimmerTischplan = 0 Then
                Anzahl_Tische = 0
            End If

            Anzahl_Tische_ZahlAls_Kommazahl = CSng(AnzahlZimmerTischplan / 49)
            Anzahl_Tische_ZahlAls_Kommazahl_String = CStr(Anzahl_Tische_ZahlAls_Kommazahl)
            If Kultur_Schweiz Then
                If Anzahl_Tische_ZahlAls_Kommazahl_String.IndexOf(".") = -1 Then
                    Anzahl_Tische = CInt(Anzahl_Tische_ZahlAls_Kommazahl_String)
                Else
                    Anzahl_Tische = CInt(Anzahl_Tische_ZahlAls_Kommazahl_String.Substring(0, Anzahl_Tische_ZahlAls_Kommazahl_String.IndexOf(".")))
                    Anzahl_Tische += 1
                End If
            Else
                If Anzahl_Tische_ZahlAls_Kommazahl_String.IndexOf(",") = -1 Then
                    Anzahl_Tische = CInt(Anzahl_Tische_ZahlAls_Kommazahl_String)
                Else
                    Anzahl_Tische = CInt(Anzahl_Tische_ZahlAls_Kommazahl_String.Substring(0, Anzahl_Tische_ZahlAls_Kommazahl_String.IndexOf(",")))
                    Anzahl_Tische += 1
                End If
            End If

        Else
            Anzahl_Tische = 0
        End If
        ' Old panels are cleared before new ones are added to alAktPanel. The panel list and the
        ' "pnlZ" numbering therefore always start again at 1.
        Panel_loeschen()
        alAktPanel.Clear()
        intZimmerNummer = letzterRaumbutton_Top
        ' The planned number of panels is room panels plus guest panels. The capacity checks below
        ' may reduce it to just one of the two.
        AnzahlangelegterZimmer = Anzahl_Tische_vorher + Anzahl_Tische
        ButtonDataset_erstellen(0, 4)

        ' dtRaumAuslesen holds the rooms already on the plan. Their count decides whether the new
        ' panels must share the 14-slot limit.
        Dim intAnzZimmer = dtRaumAuslesen.Rows.Count

        If intAnzZimmer = 0 Then
            ' With no rooms on the plan yet, the room panels start 3 scaled units below the last
            ' room button.
            intZimmerNummer = letzterRaumbutton_Top + CInt(3 * FaktorAufloesungY)
        End If

        ' With 14 slots available: if both groups fit, both are shown. If rooms alone need more
        ' than 14, guests are shown only if they fit, and otherwise nothing is shown. If rooms fit
        ' but the total does not, the guests are dropped.
        If intAnzZimmer = 0 Then
            ' Es gibt noch keine Zimmer, entweder Zimmer oder Stammgäste
            If AnzahlangelegterZimmer > 14 Then
                ' Alles geht nicht mehr auf einen Tischplan
                If Anzahl_Tische_vorher > 14 Then
                    ' Also Zimmer geht nicht mehr auf den Plan
                    If Anzahl_Tische > 14 Then
                        ' Stammgäste geht nicht mehr auf den Plan
                        If AnzahlZimmer_gesamt = 0 Then
                            ' Neither group fits. The occupied-tables button is placed with the
                            ' usual two-per-row rule, and no room panels are built.
                            belegteTische_Raumanlegen(btnTemp_special, CInt(intZimmerNummer * FaktorAufloesungY), False)
                        Else
                            If AnzahlZimmer_gesamt Mod 2 = 0 Then
                                intZimmerNummer = intZimmerNummer + topDownRaum

                                belegteTische_Raumanlegen(btnTemp_special, CInt(intZimmerNummer * FaktorAufloesungY), False)
                            Else
                                belegteTische_Raumanlegen(btnTemp_special, CInt(intZimmerNummer * FaktorAufloesungY), True)
                            End If
                        End If
                        Exit Sub
                    Else
                        'Zimmer geht nicht, Stammgäste passen auf den Plan
                        blnZimmerAnzeigen = False
                        ' From here on, only guest panels are built. The room list stays filled
                        ' but is not read by the fill loop.
                        blnStammgastAnzeigen = True


                        AnzahlangelegterZimmer = Anzahl_Tische
                    End If
                Else
                    ' Rooms alone fit, so the guest panels are subtracted from the total and
                    ' hidden.
                    blnZimmerAnzeigen = True
                    blnStammgastAnzeigen = False
                    AnzahlangelegterZimmer = AnzahlangelegterZimmer - Anzahl_Tische
                End If
            End If
        Else
            ' Es sind bereits Zimmer auf dem Tischplan

            Dim lngSumme As Integer = intAnzZimmer
            ' Existing rooms are rounded up to an even number, so a half-filled last row counts as
            ' a full row. For example, 5 existing rooms count as 6.
            If lngSumme Mod 2 <> 0 Then
                lngSumme += 1
            End If
            If lngSumme + AnzahlangelegterZimmer > 14 Then
                ' Zimmer und mögliche Stammgäste gehen nicht mehr auf den Plan
                If blnZimmerAnzeigen Then
                    If lngSumme + AnzahlangelegterZimmer - Anzahl_Tische > 14 Then
                        If AnzahlZimmer_gesamt = 0 Then
                            belegteTische_Raumanlegen(btnTemp_special, CInt(intZimmerNummer * FaktorAufloesungY), False)
                        Else
                            If AnzahlZimmer_gesamt Mod 2 = 0 Then
                                intZimmerNummer = intZimmerNummer + topDownRaum

                                belegteTische_Raumanlegen(btnTemp_special, CInt(intZimmerNummer * FaktorAufloesungY), False)
                            Else
                                belegteTische_Raumanlegen(btnTemp_special, CInt(intZimmerNummer * FaktorAufloesungY), True)
                            End If
                        End If
                        Exit Sub
                    Else
                        'Stgäste geht seperat nicht vorhanden
                        blnStammgastAnzeigen = False
                        ' Only room panels remain, so the total is reduced by the guest panel
                        ' count.
                        AnzahlangelegterZimmer = AnzahlangelegterZimmer - Anzahl_Tische
                    End If
                Else
                    If AnzahlZimmer_gesamt = 0 Then
                        belegteTische_Raumanlegen(btnTemp_special, CInt(intZimmerNummer * FaktorAufloesungY), False)
                    Else
                        If AnzahlZimmer_gesamt Mod 2 = 0 Then

                            intZimmerNummer = intZimmerNummer + topDownRaum

                            belegteTische_Raumanlegen(btnTemp_special, CInt(intZimmerNummer * FaktorAufloesungY), False)
                        Else
                            belegteTische_Raumanlegen(btnTemp_special, CInt(intZimmerNummer * FaktorAufloesungY), True)
                        End If
                    End If
                    Exit Sub
                End If
            End If

        End If

        ' From here on, panels are created. A total of 0 resets the flag again.
        Zimmerbutton_angelegt = True

        AnzahlZimmer_gesamt = AnzahlangelegterZimmer
        If AnzahlZimmer_gesamt = 0 Then
            Zimmerbutton_angelegt = False
        End If

        ' One panel and one room button are made per iteration. The room panels come first (i up
        ' to Anzahl_Tische_vorher), followed by the guest panels.
        For i As Integer = 1 To AnzahlZimmer_gesamt

            ' === Panel erzeugen =======================================================================================
            Dim pnlZimmer As New System.Windows.Forms.Panel

            Dim zimZ As New System.Windows.Forms.Button

            Dim intCounter As Integer = 0

            Dim intZaehlerPnl As Integer = 0
            blnZimmerTischplan = False
            Dim strHelpZimmer As String = ""
            Dim strHelpZimmer2 As String = ""
            ' For a room panel, ZimmerStart and ZimmerEnde are the first and last room numbers
            ' among the first 49 still in alZimmer. Because filled buttons are removed from the
            ' list, each panel's range continues where the previous one stopped.
            If blnZimmerAnzeigen = True Then
                If i > Anzahl_Tische_vorher Then
                    AnzahlZimmerTischplan = alZimmer_Stg.Count
                    ' At most 49 entries are read for the range. The strHelpZimmer values receive
                    ' the first and last surnames of that slice.
                    If AnzahlZimmerTischplan < 50 Then

                        For Each zimmer In alTemp_Tische_Stg
                            If Not blnZimmerTischplan Then
                                strHelpZimmer = zimmer
                                blnZimmerTischplan = True
                            End If
                            strHelpZimmer2 = zimmer
                        Next
                    Else
                        For Each zimmer In alTemp_Tische_Stg
                            If intCounter = 49 Then
                                Exit For
                            End If
                            If Not blnZimmerTischplan Then
                                strHelpZimmer = zimmer
                                blnZimmerTischplan = True
                            End If
                            strHelpZimmer2 = zimmer
                            intCounter += 1
                        Next
                    End If
                    ' Guest panels pass 0 as both range values. Only the name letters distinguish
                    ' them.
                    ZimmerStart = 0
                    ZimmerEnde = 0

                    blnZimmerAnzeigen = False


                Else
                    AnzahlZimmerTischplan = alZimmer.Count
                    If AnzahlZimmerTischplan < 50 Then
                        For Each ZimmerStg In alZimmer
                            If blnZimmerTischplan = False Then
                                ZimmerStart = ZimmerStg
                                blnZimmerTischplan = True
                            End If
                            ZimmerEnde = ZimmerStg
                        Next
                    Else
                        For Each ZimmerStg In alZimmer
                            If intCounter = 49 Then
                                Exit For
                            End If
                            If blnZimmerTischplan = False Then
                                ZimmerStart = ZimmerStg
                                blnZimmerTischplan = True
                            End If
                            ZimmerEnde = ZimmerStg
                            intCounter += 1
                        Next
                    End If
                End If
            Else
                AnzahlZimmerTischplan = alZimmer_Stg.Count
                If AnzahlZimmerTischplan < 50 Then

                    For Each zimmer In alTemp_Tische_Stg
                        If Not blnZimmerTischplan Then
                            strHelpZimmer = zimmer
                            blnZimmerTischplan = True
                        End If
                        strHelpZimmer2 = zimmer
                    Next
                Else
                    For Each zimmer In alTemp_Tische_Stg
                        If intCounter = 49 Then
                            Exit For
                        End If
                        If Not blnZimmerTischplan Then
                            strHelpZimmer = zimmer
                            blnZimmerTischplan = True
                        End If
                        strHelpZimmer2 = zimmer
                        intCounter += 1
                    Next
                End If
                ZimmerStart = 0
                ZimmerEnde = 0

                blnZimmerAnzeigen = False
            End If


            ' The button name "zimZ" & i is what the cleanup at the start of the method looks for,
            ' so this prefix and that filter must stay in agreement.
            Dim strPanelName As String = "pnlZ" & CStr(i) & ""
            Dim strButtonName As String = "zimZ" & CStr(i) & ""

            Panel_anlegen(pnlZimmer, strPanelName)


            ' ======  Button erzeugen ==============================================================================
            pnl = pnlZimmer


            alAktPanel.Add(pnl)


            ' Only the first letter of the first and last names is passed on. If either name is
            ' empty, both are cleared, which also keeps Substring(0, 1) from running on an empty
            ' string.
            If strHelpZimmer <> "" And strHelpZimmer2 <> "" Then

                strHelpZimmer = strHelpZimmer.Substring(0, 1)
                strHelpZimmer2 = strHelpZimmer2.Substring(0, 1)
            Else
                strHelpZimmer = ""
                strHelpZimmer2 = ""
            End If

            ' This uses the two-per-row layout. i = 1 starts at the current top. Every odd i after
            ' that moves down by topDownRaum and passes False. Every even i stays on the same row
            ' and passes True.
            If i = 1 Then
                ZimmerRaum_anlegen(zimZ, strButtonName, CInt(intZimmerNummer * FaktorAufloesungY), ZimmerStart, ZimmerEnde, i, strHelpZimmer, strHelpZimmer2, False)
            Else
                If i Mod 2 <> 0 Then
                    intZimmerNummer = intZimmerNummer + topDownRaum
                    ZimmerRaum_anlegen(zimZ, strButtonName, CInt(intZimmerNummer * FaktorAufloesungY), ZimmerStart, ZimmerEnde, i, strHelpZimmer, strHelpZimmer2, False)
                Else
                    ZimmerRaum_anlegen(zimZ, strButtonName, CInt(intZimmerNummer * FaktorAufloesungY), ZimmerStart, ZimmerEnde, i, strHelpZimmer, strHelpZimmer2, True)
                End If
            End If

            ' The last argument is True when the list has 50 or more entries, which is the same
            ' threshold as the 49-entry slice above.
            If AnzahlZimmerTischplan < 50 Then
                Berechnung_der_Zimmerbuttons(pnl.Width, pnl.Height, AnzahlZimmerTischplan, pnl, False)
            Else
                Berechnung_der_Zimmerbuttons(pnl.Width, pnl.Height, AnzahlZimmerTischplan, pnl, True)
            End If

            ' Every control in the panel is treated as a Button, because the loop variable is
            ' typed As Button. Each button is filled from the head of the current list and takes
            ' exactly one entry.
            For Each btn As Button In pnl.Controls

                If blnZimmerAnzeigen = True Then
                    ' The For Each with an immediate Exit For just reads the first remaining room
                    ' number into dblZimmer. If the list is already empty, the body does not run
                    ' and the button keeps the state Berechnung_der_Zimmerbuttons gave it.
                    For Each dblZimmer In alZimmer
                        btn.Name = "Zimmer " & dblZimmer & ""
                        btn.Tag = "" & dblZimmer & ""

                        For Each zimTemp In alTemp_Tische
                            strSQLZimmer = zimTemp
                            Exit For
                        Next
                        ' The guest name is consumed in step with the room number, which keeps
                        ' alTemp_Tische aligned with alZimmer.
                        alTemp_Tische.Remove(zimTemp)

                        blnTinrAngemeldet = False
                        dblTiNr = 0
                        ' This finds the matching checked-in row to read the info flag, the
                        ' ziZinrMitNachkomma code, and any table number from ziTinr. A DBNull or
                        ' zero ziTinr means no table is assigned.
                        For Each ziRow As DataRow In eingecheckteZimmerDT.Rows
                            If CDbl(ziRow("ziZinr")) = dblZimmer Then
                                If IsDBNull(ziRow("ziInfo")) = True Then
                                    blnZimmerInfo = False
                                ElseIf Trim(CStr(ziRow("ziInfo"))) = "" Then
                                    blnZimmerInfo = False
                                Else
                                    blnZimmerInfo = True
                                End If
                                intZimmerInfoKz = CInt(ziRow("zizinrmitnachkomma"))
                                If IsDBNull(ziRow("ziTinr")) = True Then
                                    blnTinrAngemeldet = False
                                ElseIf CInt(ziRow("ziTinr")) = 0 Then
                                    blnTinrAngemeldet = False
                                Else
                                    dblTiNr = CDbl(ziRow("ziTinr"))
                                    blnTinrAngemeldet = True
                                End If

                                ' The row is removed so it cannot match again. The loop is left
                                ' immediately, so the modified Rows collection is not enumerated
                                ' further.
                                eingecheckteZimmerDT.Rows.Remove(ziRow)
                                Exit For
                            End If
                        Next

                        ' The button text is built as follows. The first line is the room number,
                        ' with "(Info)" added when ziInfo has text. The guest name goes on a
                        ' second line. " Ti:" and the table number appear only when there is a
                        ' name and no info.
                        If strSQLZimmer = "" Then
                            If blnZimmerInfo = True Then
                                btn.Text = "" & CStr(dblZimmer) & " (Info)"

                            Else
                                btn.Text = "" & CStr(dblZimmer) & ""
                            End If
                        Else
                            If blnZimmerInfo = True Then
                                btn.Text = "" & CStr(dblZimmer) & " (Info)" & Environment.NewLine & "" & strSQLZimmer & ""
                            Else
                                If blnTinrAngemeldet Then
                                    btn.Text = "" & CStr(dblZimmer) & " Ti:" & dblTiNr.ToString & Environment.NewLine & "" & strSQLZimmer & ""
                                Else
                                    btn.Text = "" & CStr(dblZimmer) & "" & Environment.NewLine & "" & strSQLZimmer & ""
                                End If
                            End If
                        End If

                        Dim blnStgTisch As Boolean = False
                        Dim dblSuchErgebnis As Double = 0
                        Dim dblMinGastzimmer As Double = 0
                        Dim dblMaxGastzimmer As Double = 0
                        Dim blnSperreUnterGastzimmer As Boolean = False
                        ' This consumes the first occupied-table entry that belongs to this room.
                        ' An entry belongs if it equals the room number as text, or lies between
                        ' the room number and that number + 0.99. For room 12, the entries 12 and
                        ' 12.5 match but 13 does not.
                        For Each belegterTisch As String In alBelegte_Tische
                            dblSuchErgebnis = Double.Parse(belegterTisch)
                            ' einfache Logik, sowohl Kellner als auch GC-Ebene 
                            dblMinGastzimmer = dblZimmer
                            dblMaxGastzimmer = dblMinGastzimmer + 0.99
                            If CStr(dblZimmer) = belegterTisch Or dblSuchErgebnis >= dblMinGastzimmer And dblSuchErgebnis <= dblMaxGastzimmer Then
                                alBelegte_Tische.Remove(belegterTisch)
                                Exit For
                            End If

                        Next
                        Dim blnSperreVonBisGastzimmer As Boolean

                        ' This looks for an occupied table belonging to this room, and the first
                        ' match decides the colour. A value strictly above the room number, such
                        ' as 12.3 for room 12, counts as a sub-table. That case needs the operator
                        ' check and uses the two-argument Tischrot_violett.
                        For Each allebelegtentische As String In alAllebelegtenTische
                            blnSperreVonBisGastzimmer = False
                            dblSuchErgebnis = Double.Parse(allebelegtentische)

                            ' Tische bereits vom Zimmer aus belegt
                            dblMinGastzimmer = dblZimmer
                            dblMaxGastzimmer = dblMinGastzimmer + 0.99
                            If CStr(dblZimmer) = allebelegtentische Or dblSuchErgebnis >= dblMinGastzimmer And dblSuchErgebnis <= dblMaxGastzimmer Then
                                If dblSuchErgebnis > dblMinGastzimmer And dblSuchErgebnis <= dblMaxGastzimmer Then
                                    blnSperreUnterGastzimmer = True
                                Else
                                    blnSperreUnterGastzimmer = False
                                End If
                                blnStgTisch = True
                                ' Zimmerliste
                                If blnSperreUnterGastzimmer Then
                                    ' Uebungskellner and the operators "98" and "10" are checked
                                    ' under aktueller_Bediener. Everyone else is checked under
                                    ' Bediener_ZZ. A False result makes the button look free
                                    ' again.
                                    If Uebungskellner = True Or aktueller_Bediener = "98" Or aktueller_Bediener = "10" Then
                                        If telvevexAccess.CheckTischplanKeTiRetr(dblSuchErgebnis, aktueller_Bediener, intZimmerInfoKz) Then
                                            blnStgTisch = True
                                        Else
                                            blnStgTisch = False
                                        End If
                                    Else
                                        If telvevexAccess.CheckTischplanKeTiRetr(dblSuchErgebnis, Bediener_ZZ, intZimmerInfoKz) Then
                                            blnStgTisch = True
                                        Else
                                            blnStgTisch = False
                                        End If
                                    End If
                                    ' For sub-tables only the whole part is passed. For example,
                                    ' 12.3 is passed as 12, together with the sub-table flag.
                                    BlnViolett = Tischrot_violett(CInt(Fix(dblSuchErgebnis)), blnSperreUnterGastzimmer)

                                Else
                                    BlnViolett = Tischrot_violett(CInt(allebelegtentische))
                                End If
                                blnSperreUnterGastzimmer = False
                                Exit For

                            Else
                                ' When the room has no match of its own but has a table number
                                ' from ziTinr, the same search runs against that table's range.
                                ' Here the lower bound is inclusive, so the table number itself
                                ' already counts as a sub-table.
                                If dblTiNr > 0 Then
                                    dblMinGastzimmer = dblTiNr
                                    dblMaxGastzimmer = dblMinGastzimmer + 0.99
                                    If CStr(dblZimmer) = allebelegtentische Or dblSuchErgebnis >= dblMinGastzimmer And dblSuchErgebnis <= dblMaxGastzimmer Then
                                        If dblSuchErgebnis >= dblMinGastzimmer And dblSuchErgebnis <= dblMaxGastzimmer Then
                                            blnSperreUnterGastzimmer = True
                                        Else
                                            blnSperreUnterGastzimmer = False
                                        End If
                                        blnStgTisch = True
                                        ' Zimmerliste
                                        If blnSperreUnterGastzimmer Then
                                            If Uebungskellner = True Or aktueller_Bediener = "98" Or aktueller_Bediener = "10" Then
                                                If telvevexAccess.CheckTischplanKeTiRetr(dblSuchErgebnis, aktueller_Bediener, intZimmerInfoKz) Then
                                                    blnStgTisch = True
                                                Else
                                                    blnStgTisch = False
                                                End If
                                            Else
                                                If telvevexAccess.CheckTischplanKeTiRetr(dblSuchErgebnis, Bediener_ZZ, intZimmerInfoKz) Then
                                                    blnStgTisch = True
                                                Else
                                                    blnStgTisch = False
                                                End If
                                            End If
                                            BlnViolett = Tischrot_violett(CInt(Fix(dblSuchErgebnis)), blnSperreUnterGastzimmer)

                                        Else
                                            BlnViolett = Tischrot_violett(CInt(allebelegtentische))
                                        End If
                                        blnSperreUnterGastzimmer = False
                                        Exit For

                                    End If
                                End If
                            End If
                        Next
                        ' The colours work as follows. A matched table is OrangeRed when
                        ' Tischrot_violett returned True and light red otherwise. A button with no
                        ' match gets dark red text on LightSlateGray.
                        If blnStgTisch Then
                            If BlnViolett Then
                                btn.ForeColor = System.Drawing.Color.Black
                                btn.BackColor = System.Drawing.Color.OrangeRed
                            Else
                                btn.ForeColor = System.Drawing.Color.Black
                                btn.BackColor = System.Drawing.Color.FromArgb(255, 128, 128)
                            End If
                            'Anmelden möglich
                        Else
                            btn.ForeColor = System.Drawing.Color.FromArgb(68, 0, 0)
                            btn.BackColor = Color.LightSlateGray
                        End If
                        intZaehlerPnl = pnl.Controls.Count

                        ' The font size depends on how many buttons the panel holds, and all
                        ' buttons of a panel get the same size. For example, with
                        ' FaktorAufloesungX = 1.25 a panel of 30 buttons gets CInt(12 * 1.25) =
                        ' 15, and a panel of 20 gets CInt(17.5) = 18.
                        If intZaehlerPnl <= 25 Then
                            M_String = "Arial"
                            GroesseMyFont = CInt(14 * FaktorAufloesungX)
                        ElseIf intZaehlerPnl <= 36 Then
                            M_String = "Arial"
                            GroesseMyFont = CInt(12 * FaktorAufloesungX)
                        ElseIf intZaehlerPnl <= 49 Then
                            M_String = "Arial"
                            GroesseMyFont = CInt(11 * FaktorAufloesungX)
                        Else
                            M_String = "Arial"
                            GroesseMyFont = CInt(10 * FaktorAufloesungX)
                        End If

                        btn.Font = New Font("" & M_String & "", GroesseMyFont, Drawing.FontStyle.Regular)

                        btn.AllowDrop = False

                        Exit For
                    Next
                    alZimmer.Remove(dblZimmer)
                Else
                    ' For guests, the first remaining table number is read in the same way as for
                    ' rooms.
                    For Each dblZimmer In alZimmer_Stg
                        StammgastTisch = CStr(dblZimmer)
                        ' When there is exactly one digit after the separator, a "0" is appended.
                        ' For example, 12.5 formats as "12.5", length 4 minus separator index 2
                        ' equals 2, so it becomes "12.50". 12.25 and 12 stay unchanged.
                        If Kultur_Schweiz Then
                            If StammgastTisch.IndexOf(".") = -1 Then
                                StammgastTisch = CStr(dblZimmer)
                            Else
                                If StammgastTisch.Length - StammgastTisch.LastIndexOf(".") = 2 Then
                                    StammgastTisch = StammgastTisch.Insert(StammgastTisch.Length, "0")
                                End If
                            End If
                        Else
                            If StammgastTisch.IndexOf(",") = -1 Then
                                StammgastTisch = CStr(dblZimmer)
                            Else
                                If StammgastTisch.Length - StammgastTisch.LastIndexOf(",") = 2 Then
                                    StammgastTisch = StammgastTisch.Insert(StammgastTisch.Length, "0")
                                End If
                            End If
                        End If

                        ' Name and Tag use the padded text. That is the form in which the rest of
                        ' the form sees guest tables.
                        btn.Name = "Zimmer " & StammgastTisch & ""
                        btn.Tag = "" & StammgastTisch & ""

                        ' === Zimmernummer ändert Buttoneigenschaft =================================================================
                        For Each zimTemp In alTemp_Tische_Stg
                            strSQLZimmer = zimTemp
                            Exit For
                        Next
                        alTemp_Tische_Stg.Remove(zimTemp)

                        ' The surname and the second name are taken from the heads of their lists
                        ' in step with alZimmer_Stg, so all three lists stay aligned.
                        For Each zimTemp_special In alNamePanelStg
                            strNameStg = zimTemp_special
                            Exit For
                        Next
                        alNamePanelStg.Remove(zimTemp_special)


                        ' A guest with no surname shows only the table number. Otherwise the
                        ' surname and the second name follow on separate lines.
                        If strSQLZimmer = "" Then
                            btn.Text = "" & StammgastTisch & ""
                        Else
                            btn.Text = "" & StammgastTisch & "" & Environment.NewLine & "" & strSQLZimmer & "" & Environment.NewLine & "" & strNameStg & ""
                        End If

                        Dim blnAnwesend As Boolean = False
                        Dim dblSuchErgebnis As Double = 0
                        Dim dblMinGastzimmer As Double = 0
                        Dim dblMaxGastzimmer As Double = 0
                        Dim blnSperreUnterGastzimmer As Boolean = False
                        'wenn  Tisch bereits vom Zimmer belegt
                        For Each belegterTisch As String In alBelegte_Tische
                            dblSuchErgebnis = Double.Parse(belegterTisch)
                            ' einfache Logik, sowohl Kellner als auch GC-Ebene 
                            dblMinGastzimmer = dblZimmer
                            ' The upper bound is the whole part plus 0.99. For guest 12.5 the
                            ' range is 12.5 to 12.99, so 12.3 does not match but 12.7 does.
                            dblMaxGastzimmer = Math.Floor(dblMinGastzimmer) + 0.99
                            If CStr(dblZimmer) = belegterTisch Or dblSuchErgebnis >= dblMinGastzimmer And dblSuchErgebnis <= dblMaxGastzimmer Then
                                alBelegte_Tische.Remove(belegterTisch)
                                Exit For
                            End If
                        Next

                        For Each allebelegtentische As String In alAllebelegtenTische
                            dblSuchErgebnis = Double.Parse(allebelegtentische)
                            ' Tische bereits vom Zimmer aus belegt

                            dblMinGastzimmer = dblZimmer
                            dblMaxGastzimmer = Math.Floor(dblMinGastzimmer) + 0.99
                            If CStr(dblZimmer) = allebelegtentische Or dblSuchErgebnis >= dblMinGastzimmer And dblSuchErgebnis <= dblMaxGastzimmer Then
                                ' Unlike the room branch, the lower bound here is inclusive and no
                                ' operator check is done. A match on the guest's own number
                                ' therefore also takes the sub-table form of Tischrot_violett.
                                If dblSuchErgebnis >= dblMinGastzimmer And dblSuchErgebnis <= dblMaxGastzimmer Then
                                    blnSperreUnterGastzimmer = True
                                Else
                                    blnSperreUnterGastzimmer = False
                                End If
                                blnAnwesend = True
                                If blnSperreUnterGastzimmer Then
                                    BlnViolett = Tischrot_violett(CInt(Fix(dblSuchErgebnis)), blnSperreUnterGastzimmer)
                                Else
                                    BlnViolett = Tischrot_violett(CInt(allebelegtentische))
                                End If
                                blnSperreUnterGastzimmer = False
                                Exit For
                            End If

                        Next

                        If blnAnwesend = True Then
                            If BlnViolett = True Then
                                btn.ForeColor = System.Drawing.Color.Black
                                btn.BackColor = System.Drawing.Color.OrangeRed
                            Else
                                btn.ForeColor = System.Drawing.Color.Black
                                btn.BackColor = System.Drawing.Color.FromArgb(255, 128, 128)
                            End If
                            'Anmelden möglich
                        Else
                            btn.ForeColor = System.Drawing.Color.FromArgb(68, 0, 0)
                            btn.BackColor = Color.LightSlateGray
                        End If
                        intZaehlerPnl = pnl.Controls.Count

                        If intZaehlerPnl <= 25 Then
                            M_String = "Arial"
                            GroesseMyFont = CInt(14 * FaktorAufloesungX)
                        ElseIf intZaehlerPnl <= 36 Then
                            M_String = "Arial"
                            GroesseMyFont = CInt(12 * FaktorAufloesungX)
                        ElseIf intZaehlerPnl <= 49 Then
                            M_String = "Arial"
                            GroesseMyFont = CInt(11 * FaktorAufloesungX)
                        Else
                            M_String = "Arial"
                            GroesseMyFont = CInt(10 * FaktorAufloesungX)
                        End If

                        btn.Font = New Font("" & M_String & "", GroesseMyFont, Drawing.FontStyle.Regular)

                        btn.AllowDrop = False

                        ' This counts only the guest buttons that actually received an entry.
                        intAnzahlZimmerPnl += 1
                        Exit For
                    Next
                    ' The used table number is removed by value, so the next guest button starts
                    ' with the next entry.
                    alZimmer_Stg.Remove(dblZimmer)
                End If
            Next
            blnZimmerTischplan = False

        Next
        ' The log receives the number of guest buttons that were filled, not the number of panels.
        WriteTischplanLog("Stammgäste Zähler: " & intAnzahlZimmerPnl.ToString)
        ' The occupied-tables button always comes after the last room button. It uses the
        ' two-per-row rule, but a new row here moves down by buttonHeightRaum rather than
        ' topDownRaum.
        If AnzahlZimmer_gesamt = 0 Then
            belegteTische_Raumanlegen(btnTemp_special, CInt(intZimmerNummer * FaktorAufloesungY), False)

        Else
            If AnzahlZimmer_gesamt Mod 2 = 0 Then
                intZimmerNummer = intZimmerNummer + buttonHeightRaum
                belegteTische_Raumanlegen(btnTemp_special, CInt(intZimmerNummer * FaktorAufloesungY), False)

            Else
                belegteTische_Raumanlegen(btnTemp_special, CInt(intZimmerNummer * FaktorAufloesungY), True)

            End If
        End If

    End Sub


#End Region

End Class
