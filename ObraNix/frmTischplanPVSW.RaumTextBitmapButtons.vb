' Implements the toolbar handlers of the table-plan form, which switch the editor between modes
' such as table numbering, copying settings, joining or un-joining tables, comma tables, text
' labels, rotation and bitmaps. Most mode handlers first call Einstellungen_zurueckstellen and
' only then set their own form-level flags and panel colours, so the order of those calls matters
' when adding a new mode. Adding a room builds a Button at runtime, gives it the lowest free room
' number, saves it with NeuenRaum_speichern and highlights it. Adding a bitmap places a PictureBox
' on the active panel and saves it with NeuenBitmap_speichern. The larger handlers log any
' exception, show a message, report "Fehler" through Tischnummer_uebergeben and close the form.
#Region "Imports"
Imports System.Data
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Math
Imports DorraVo
Imports Ordercard.clsGlobaleEinstellungen
Imports System.Drawing.Printing
Imports clsTransTischplan
#End Region 'Imports
Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens frmProperty for the colour assignment with yellow as the starting colour, placed at an
    ''' offset from this form that is scaled by clsFaktor. For example, with FaktorX = 1.5 in the
    ''' non-maximised layout, the left offset becomes CInt(414 * 1.5) = 621 pixels.
    ''' </summary>
    Private Sub lblAktuelleFarbe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblAktuelleFarbe.Click
        Dim currentcolor As Integer
        Dim frmP As New frmProperty
        Dim clPicker As New Color
        clPicker = Color.Yellow
        ' Converting to Color and back yields the same integer, so currentcolor is simply yellow's
        ' ARGB value.
        currentcolor = Color.FromArgb(clPicker.ToArgb).ToArgb
        ' The maximised and normal layouts use different pixel offsets (411/134 against 414/153)
        ' before scaling.
        If clsMaximieren.POSmax = False Then
            frmP.Left = Me.Left + CInt(414 * clsFaktor.FaktorX)
            frmP.Top = Me.Top + CInt(153 * clsFaktor.FaktorY)
        Else
            frmP.Left = Me.Left + CInt(411 * clsFaktor.FaktorX)
            frmP.Top = Me.Top + CInt(134 * clsFaktor.FaktorY)
        End If
        frmP.Show_TischplanFarbzuordnung(currentcolor)
    End Sub

    ''' <summary>
    ''' Enters table-number mode. It clears the delete flag and both copy flags, and repaints
    ''' btnCopyTisch in AntiqueWhite so the button no longer shows an active copy mode.
    ''' </summary>
    Private Sub btnTischnummer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTischnummer.Click
        'Funktionen aus- bzw. anschalten
        Einstellungen_zurueckstellen()
        Zusatzelemente_disablen()
        Tischnummer = True
        NurButtons_enablen()
        lblAktuelleFarbe.Enabled = True
        lblZweiteFarbe.Enabled = True
        pnlTisch.BackColor = Color.FromKnownColor(KnownColor.InactiveCaptionText)
        Groupbox3_bearbeiten(False)
        Loeschen = False
        TischEinstellungenKopieren = False
        TischKopieren = False
        btnCopyTisch.BackColor = Color.AntiqueWhite
    End Sub

    ''' <summary>
    ''' Toggles copy-settings mode for btnCopyTisch, using TischEinstellungenKopieren as the state.
    ''' The first click resets settings, enters the mode and marks the button red with the caption
    ''' "kopieren". A second click clears both copy flags and restores the colour and the "kopieren
    ''' aus" caption. TischKopieren is cleared only on the way out.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopyTisch.Click
        If TischEinstellungenKopieren = False Then
            Einstellungen_zurueckstellen()
            Zusatzelemente_disablen()
            TischEinstellungenKopieren = True
            NurButtons_enablen()
            lblAktuelleFarbe.Enabled = True
            lblZweiteFarbe.Enabled = True
            pnlTisch.BackColor = Color.FromKnownColor(KnownColor.InactiveCaptionText)
            Groupbox3_bearbeiten(False)
            Loeschen = False
            Tischnummer = False
            btnCopyTisch.BackColor = Color.Red
            btnCopyTisch.Text = "kopieren"
        Else
            TischEinstellungenKopieren = False
            TischKopieren = False
            btnCopyTisch.BackColor = Color.AntiqueWhite
            btnCopyTisch.Text = "kopieren aus"
        End If
    End Sub

    ''' <summary>
    ''' Creates a new room button. The room count limits how many rooms are allowed. A number is
    ''' chosen by finding the first gap in the existing RaumNummer values, and the button is stacked
    ''' vertically at x = 450. The room is then saved, the editor switches to the active panel, and
    ''' the new room is highlighted.
    ''' </summary>
    Private Sub btnRaumanlegen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRaumanlegen.Click
        'Funktionen aus- bzw. anschalten
        Dim DynamischerRaum As Button
        Dim foreClr, backClr As Integer
        Dim positionL As Integer = 25
        Dim RaumNr As Integer = 1
        DynamischerRaum = New Button
        Try
            Dim btnWidth As Integer
            Dim btnHeight As Integer
            Dim panelAus As Panel
            Dim NummerVorhanden As Boolean
            Dim dRow As DataRow
            Dim Nimm_naechste_Nummer_0 As Integer
            Dim NaechsteRaumNr As Integer
            ' The main-room button is hidden and pnlRaum is moved back before the limit checks, so
            ' these two changes remain even when the method exits early below.
            btnHauptraum.Visible = False 'Hauptraum-Button ausblenden
            pnlRaum.Left = pnlRaumL
            pnlRaum.Top = pnlRaumT
            Dim AktuelleRaumNr As Integer
            ' Starts as the number of existing rooms in dtRaumAuslesen. It is adjusted below only
            ' for the limit checks and is not used as the new room number.
            AktuelleRaumNr = dtRaumAuslesen.Rows.Count
            'Bei mehr als 9 Raumen Buttonheight flacher machen.
            If AktuelleRaumNr > 9 Then
                ' Nothing in this method sets these three form fields back, so the flatter layout
                ' stays in effect for later buttons.
                buttonHeightRaum = 32
                buttonSchriftgrRaum = 8
                topDownRaum = 32
            End If
            'Max. 12 Raeume anzeigen
            If AktuelleRaumNr >= 12 Then
                ' Leaves before Einstellungen_zurueckstellen, so the current editing mode is left
                ' as it was.
                Exit Sub
            End If
            ' Rounds an even count up to the next odd number, for example 10 becomes 11.
            If AktuelleRaumNr Mod 2 = 0 Then AktuelleRaumNr = AktuelleRaumNr + 1
            If AnzahlangelegterZimmer <> 0 Then
                ' With 10 rooms and AnzahlangelegterZimmer = 4, the check gives 11 + 4 = 15 > 14,
                ' so no room is added. With 9 rooms and 5 assigned, 9 + 5 = 14 passes.
                If AktuelleRaumNr + AnzahlangelegterZimmer > 14 Then Exit Sub
            End If
            Einstellungen_zurueckstellen()
            'Funktionen aus- bzw. anschalten
            pnlRaum.BackColor = Color.FromKnownColor(KnownColor.InactiveCaptionText)
            Groupbox1_bearbeiten(False)
            Raum_Loeschen = False
            Zimmerauswahlbutton_sichtbar(False, False, False)
            Dim RaumNummerVorhanden As Integer
            RaumNummerVorhanden = 0
            NummerVorhanden = False
            ' Looks for the lowest number from 1 to Count that does not appear in RaumNummer. For
            ' rooms numbered 1, 2 and 4 (Count = 3), 1 and 2 are found and 3 is missing, so
            ' RaumNummerVorhanden = 3. If the numbers run 1..Count without a gap, it stays 0. A
            ' non-numeric RaumNummer makes CInt throw, which ends in the Catch block.
            For Nimm_naechste_Nummer_0 = 1 To dtRaumAuslesen.Rows.Count
                NummerVorhanden = False
                For Each dRow In dtRaumAuslesen.Rows
                    If Nimm_naechste_Nummer_0 = CInt(Trim(dRow("RaumNummer"))) Then
                        NummerVorhanden = True
                        ' Jumps out of the inner loop on the first match, so the outer loop moves
                        ' to the next candidate number.
                        GoTo WeiterMitFelder
                    End If
                Next
WeiterMitFelder:
                If NummerVorhanden = False Then
                    RaumNummerVorhanden = Nimm_naechste_Nummer_0
                    Exit For
                End If
            Next
            ' Each existing room adds 26 pixels to the starting value of 25. For example, 3 rooms
            ' give a top position of 25 + 3 * 26 = 103.
            For Each cRow In dtRaumAuslesen.Rows
                positionL = positionL + 26
            Next
            Dim RaumPositionL As Integer
            Dim RaumPositionT As Integer
            RaumNr = RaumNummerVorhanden
            NaechsteRaumNr = dtRaumAuslesen.Rows.Count + 1
            ' Without a gap, the new room takes Count + 1; rooms 1, 2 and 3 produce room 4.
            ' NaechsteRaumNr is also passed to NeuenRaum_speichern.
            If RaumNr = 0 Then RaumNr = NaechsteRaumNr
            RaumPositionL = 450
            RaumPositionT = positionL
            ' Width and height are scaled by the resolution factors, but the left and top
            ' positions are not.
            btnWidth = 55 * FaktorAufloesungX
            btnHeight = buttonHeightRaum * FaktorAufloesungY
            If RaumNr = 0 Then RaumNr = 1
            DynamischerRaum.SetBounds(RaumPositionL, RaumPositionT, btnWidth, btnHeight)
            DynamischerRaum.Text = ""
            ' The Tag holds the room number and the Name starts with "Raum". The loops at the end
            ' of this method and in btnRaumloeschen_Click find room buttons by these two values.
            DynamischerRaum.Tag = RaumNr
            DynamischerRaum.BackColor = Color.Green
            ' The colours are saved as ARGB integers, green for the background and yellow for the
            ' text. The same pair is stored below as the room's original colours.
            backClr = Color.FromArgb(Color.Green.ToArgb).ToArgb
            foreClr = Color.FromArgb(Color.Yellow.ToArgb).ToArgb
            DynamischerRaum.Name = "Raum" & CStr(RaumNr) & "" 'Internen Namen festlegen
            DynamischerRaum.Font = New Font("Arial", 9.75!, FontStyle.Regular)
            AddHandler DynamischerRaum.MouseDown, AddressOf Raum_MouseDown
            ' The button is added to the form's own Controls, not to a panel. That is why the
            ' highlight loop below searches Me.Controls.
            Me.Controls.Add(DynamischerRaum)
            NeuenRaum_speichern(RaumNr, "", backClr, foreClr, NaechsteRaumNr)
            Tischplan_geaendert = True
            GleicherRaum = RaumNr
            Panel_unsichtbar()
            ' After every panel is hidden, only the panel returned by aktPanel is shown again.
            panelAus = aktPanel()
            panelAus.Visible = True
            'Zimmerauswahlbutton aktivieren
            Dim vAnzahlRaum As Integer
            ' The row count is read again after saving, and its parity decides which flags are
            ' passed to Zimmerauswahlbutton_sichtbar.
            vAnzahlRaum = dtRaumAuslesen.Rows.Count
            If vAnzahlRaum Mod 2 = 0 Then
                Zimmerauswahlbutton_sichtbar(True, False, True)
            Else
                Zimmerauswahlbutton_sichtbar(True, True, False)
            End If
            origRaumBackcolor = Color.Green
            origRaumForecolor = Color.Yellow
            origRaumnummer = RaumNr
            ' When room numbers are restricted, the room controls are disabled and rebuilt through
            ' CreateRaum(True) before the new room is highlighted.
            If Raumnummern_eingeschraenkt Then
                Zimmer_disablen()
                CreateRaum(True)
            End If
            Dim ctrl As Control
            ' Paints the new room's button white with black text, and every button whose name
            ' starts with "zimZ" pale green. Other room buttons are not repainted in this loop.
            For Each ctrl In Me.Controls
                If TypeOf (ctrl) Is Button Then
                    ' Room buttons need a Tag that converts with CInt.
                    If ctrl.Name.StartsWith("Raum", StringComparison.Ordinal) Then
                        If CInt(ctrl.Tag) = RaumNr Then
                            ctrl.BackColor = Color.White
                            ctrl.ForeColor = Color.Black
                        End If
                    ElseIf ctrl.Name.StartsWith("zimZ", StringComparison.Ordinal) Then
                        ctrl.BackColor = Color.PaleGreen
                        ctrl.ForeColor = Color.Black
                    End If
                End If
            Next
        Catch ex As Exception
            ' The exception is logged with WSNR. The message text depends on
            ' Datenbank_nichtgefunden (1500 or 1501). The flag is cleared only in the database
            ' branch, and both branches close the form.
            Dim trace As New LogException.clsLogException(ex, WSNR)
            If Datenbank_nichtgefunden Then
                Dim showexeption As New frmMessagebox _
               (clsTrans.TransText(1500) & ex.Message & "!", clsTrans.TransText(1058).Trim, 2, 1)
                showexeption.ShowDialog()
                Call Tischnummer_uebergeben("Fehler")
                Datenbank_nichtgefunden = False
                Me.Close()
            Else
                Dim showexeption As New frmMessagebox _
               (clsTrans.TransText(1501) & ex.Message & "!", clsTrans.TransText(1058).Trim, 2, 1)
                showexeption.ShowDialog()
                Call Tischnummer_uebergeben("Fehler")
                Me.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Enters room-delete mode and enables group box 1. With restricted room numbers it also
    ''' rebuilds the rooms and highlights the button whose Tag matches origRaumnummer, stopping at
    ''' the first match.
    ''' </summary>
    Private Sub btnRaumloeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRaumloeschen.Click
        'Funktionen aus- bzw. anschalten
        Einstellungen_zurueckstellen()
        pnlRaum.Left = pnlRaumL
        pnlRaum.Top = pnlRaumT
        Raum_Loeschen = True
        Groupbox1_bearbeiten(True)
        If Raumnummern_eingeschraenkt Then
            Zimmer_disablen()
            CreateRaum(True)
            Dim ctrl As Control
            For Each ctrl In Me.Controls
                If TypeOf (ctrl) Is Button Then
                    If ctrl.Name.StartsWith("Raum", StringComparison.Ordinal) Then
                        If CInt(ctrl.Tag) = origRaumnummer Then
                            ctrl.ForeColor = Color.Black
                            ctrl.BackColor = Color.White
                            Exit Sub
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Lets other code trigger the un-join action without a click. Sender and e are Nothing, and
    ''' they are passed on unchanged to cmdAbbrechen_Click.
    ''' </summary>
    Public Sub btnAufhebenClick()
        btnAufheben_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Toggles the mode for undoing joined tables or room assignments. The on-state is recorded
    ''' only by btnAufheben's ForeColor being OrangeRed. The handler first rebuilds the button
    ''' dataset and cancels any pending action. It stops, with the colour set to Aqua, when the
    ''' relevant DataTable has no rows.
    ''' </summary>
    Private Sub btnAufheben_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAufheben.Click
        Try
            Dim arlZimmerzuordnungen As ArrayList
            'Funktionen aus- bzw. anschalten
            Zuordnungsbuttons_zurueckstellen()
            ButtonDataset_erstellen(Aktueller_Raum, 1)
            Buttons_enablen(False)
            If Zimmerzuordnungaufheben Then
                ' Set before cmdAbbrechen_Click runs, so that call sees the value as True. It is
                ' set back to False once the mode has been entered.
                Zimmerzuordnung_bleibt = True
            End If
            cmdAbbrechen_Click(sender, e)
            ' Bedingung auf 0 , da notfalls beim Öffnen bereits ein Tisch zusammenhängen konnte.
            If Zimmerzuordnungaufheben Then
                ' ZimmerzuordnungDT is checked when room assignments are being undone. Otherwise
                ' TischzusammenDT is checked.
                If ZimmerzuordnungDT.Rows.Count = 0 Then
                    Zimmerzuordnungaufheben = False
                    btnAufheben.ForeColor = Color.Aqua
                    Exit Sub
                End If
            Else
                If TischzusammenDT.Rows.Count = 0 Then
                    btnAufheben.ForeColor = Color.Aqua
                    Exit Sub
                End If
            End If
            ' A second click while the button is OrangeRed switches the mode off. Any other colour
            ' enters the mode and sets OrangeRed.
            If btnAufheben.ForeColor.Equals(Color.FromKnownColor(KnownColor.OrangeRed)) Then
                btnAufheben.ForeColor = Color.Aqua
                Zimmerzuordnungaufheben = False
            Else
                Einstellungen_zurueckstellen()
                Tischzusammenaufheben = True
                NurButtons_enablen()
                lblAktuelleFarbe.Enabled = True
                lblZweiteFarbe.Enabled = True
                'Tische die mit dem Haupttisch zusammengefasst wurden bekommen durch
                'Haupttisch_einfaerben überarbeitete separate Farbe aus Datensaetzen errechnen!
                If Zimmerzuordnungaufheben Then
                    ' Chooses which list of main tables to colour: only room assignments, or
                    ' joined tables grouped by their main table.
                    arlZimmerzuordnungen = nurZimmerzuordnungen()
                Else
                    arlZimmerzuordnungen = ZusammengelegtTische_Haupttisch()
                End If
                Haupttisch_einfaerben(arlZimmerzuordnungen)
                btnAufheben.ForeColor = Color.FromKnownColor(KnownColor.OrangeRed)
                Zimmerzuordnung_bleibt = False
            End If
        Catch ex As Exception
            Dim trace As New LogException.clsLogException(ex, WSNR)
            If Datenbank_nichtgefunden Then
                Dim showexeption As New frmMessagebox _
               (clsTrans.TransText(1500) & ex.Message & "!", clsTrans.TransText(1058).Trim, 2, 1)
                showexeption.ShowDialog()
                Call Tischnummer_uebergeben("Fehler")
                Datenbank_nichtgefunden = False
                Me.Close()
                Exit Sub
            End If
            ' Outside the database case, this handler also shows text 1500 and then closes the
            ' form.
            Dim showexeption1 As New frmMessagebox _
                    (clsTrans.TransText(1500) & ex.Message & "!", clsTrans.TransText(1058).Trim, 2, 1)
            showexeption1.ShowDialog()
            Call Tischnummer_uebergeben("Fehler")
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Enters comma-table mode. It greys both panels and disables all three group boxes. Comma
    ''' tables are shown, and Kommatisch_sichtbar set, only when Komma_Tischname is not empty.
    ''' </summary>
    Private Sub btnKommatische_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKommatische.Click
        'Kommatische können in jeder Stammraumliste hinzugefügt werden (Tischparameter Mauskomma)
        'Funktionen aus- bzw. anschalten
        Einstellungen_zurueckstellen()
        NurButtons_enablen()
        Tisch_Komma = True
        pnlRaum.BackColor = Color.FromKnownColor(KnownColor.InactiveCaptionText)
        pnlTisch.BackColor = Color.FromKnownColor(KnownColor.InactiveCaptionText)
        Groupbox1_bearbeiten(False)
        Groupbox2_bearbeiten(False)
        Groupbox3_bearbeiten(False)
        Loeschen = False
        Raum_Loeschen = False
        If Komma_Tischname <> "" Then
            Kommatische_sichtbar(Komma_Tischname, True)
            Kommatisch_sichtbar = True
        End If
    End Sub

    ''' <summary>
    ''' Toggles the table design panel. When the panel is hidden, settings are reset and the room is
    ''' rebuilt. If the number of room buttons differs before and after Raum_neuaufbauen, the room
    ''' controls are disabled. When the panel is already visible, the pending action is cancelled
    ''' and focus returns to txtTischeingabe.
    ''' </summary>
    Private Sub btnTischgestaltung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTischgestaltung.Click
        Dim vAnzahlElemente As Integer
        Dim vAnzahlElemente1 As Integer
        Zuordnungsbuttons_zurueckstellen()
        If pnlTisch.Visible = False Then
            Einstellungen_zurueckstellen()
            If pnlRaum.Visible = False Then
                ' The dataset is rebuilt and the buttons disabled only when the room panel is
                ' closed too, so switching from room design to table design skips this step.
                ButtonDataset_erstellen(Aktueller_Raum, 1)
                Buttons_enablen(False)
            End If
            'Anzahl Elemente ermitteln:
            vAnzahlElemente = Raumbuttons_zaehlen()
            Raum_neuaufbauen()
            'Anzahl Elemente nach Raum_neuaufbauen ermitteln:
            vAnzahlElemente1 = Raumbuttons_zaehlen()
            If vAnzahlElemente <> vAnzahlElemente1 Then
                Zimmer_disablen()
            End If
            Kommatische_unsichtbar()
            ' The Then branch is empty, so the Else branch runs only when pnlRaum, pnlNummernblock
            ' or lstbPseudotische is visible. For example, with pnlRaum open it cancels, writes
            ' the file through clsDateibearbeiten.Datei_erzeugen and sets Tischdatei_erstellt.
            If Not (pnlRaum.Visible Or pnlNummernblock.Visible Or lstbPseudotische.Visible) = True Then
            Else
                cmdAbbrechen_Click(sender, e)
                clsDateibearbeiten.Datei_erzeugen()
                Tischdatei_erstellt = True
            End If
            ' Opening the panel ends an active un-join mode and clears both un-join flags.
            If Tischzusammenaufheben Then
                Tischzusammenaufheben = False
                Zimmerzuordnungaufheben = False
                Buttons_enablen(False)
            End If
            ' The form position is stored each time the panel is opened.
            Tischplan_positionL = Me.Left
            Tischplan_positionT = Me.Top
            pnlTisch.Visible = True
        Else
            cmdAbbrechen_Click(sender, e)
            txtTischeingabe.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Mirrors btnTischgestaltung_Click for the room panel, checking pnlTisch where that method
    ''' checks pnlRaum. The room panel opens at the table panel's location.
    ''' </summary>
    Private Sub btnRaumgestaltung_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRaumgestaltung.Click
        Dim vAnzahlElemente As Integer
        Dim vAnzahlElemente1 As Integer
        Zuordnungsbuttons_zurueckstellen()
        If pnlRaum.Visible = False Then
            Einstellungen_zurueckstellen()
            If pnlTisch.Visible = False Then
                ButtonDataset_erstellen(Aktueller_Raum, 1)
                Buttons_enablen(False)
            End If

            'Anzahl Elemente ermitteln:
            vAnzahlElemente = Raumbuttons_zaehlen()
            Raum_neuaufbauen()
            'Anzahl Elemente nach Raum_neuaufbauen ermitteln:
            vAnzahlElemente1 = Raumbuttons_zaehlen()
            If vAnzahlElemente <> vAnzahlElemente1 Then
                Zimmer_disablen()
            End If
            Kommatische_unsichtbar()
            If Not (pnlTisch.Visible Or pnlNummernblock.Visible Or lstbPseudotische.Visible) = True Then
            Else
                cmdAbbrechen_Click(sender, e)
                clsDateibearbeiten.Datei_erzeugen()
                Tischdatei_erstellt = True
            End If
            If Tischzusammenaufheben Then
                Tischzusammenaufheben = False
                Zimmerzuordnungaufheben = False
                Buttons_enablen(False)
            End If
            pnlRaum.Left = pnlTisch.Left
            pnlRaum.Top = pnlTisch.Top
            pnlRaum.Visible = True
        Else
            cmdAbbrechen_Click(sender, e)
            txtTischeingabe.Focus()
        End If
    End Sub

    Private Sub btnRaumbeenden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRaumbeenden.Click
        ' Rebuilds the button dataset for the current room with mode 99, then cancels the pending
        ' action.
        ButtonDataset_erstellen(AktuelleRaumnummer, 99)
        cmdAbbrechen_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Every key is rejected by default. Only backspace (Chr(8)) and characters that IsNumeric
    ''' accepts, which for a single character means digits, are let through.
    ''' </summary>
    Private Sub txtLaenge_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLaenge.KeyPress
        e.Handled = True
        If e.KeyChar = Chr(8) Or IsNumeric(e.KeyChar) = True Then
            e.Handled = False
        End If
    End Sub

    Private Sub txtHoehe_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtHoehe.KeyPress
        e.Handled = True
        If e.KeyChar = Chr(8) Or IsNumeric(e.KeyChar) = True Then
            e.Handled = False
        End If
    End Sub

    ''' <summary>
    ''' Keeps the length within a range when the box loses focus. Empty text becomes 25, and the
    ''' minimum is 3 when chkBezeichnung is checked and 25 otherwise. A value at or above pnl1.Width
    ''' becomes pnl1.Width - 10 * factor. For example, with a width of 400, a factor of 1 and an
    ''' input of 500, the value becomes 390.
    ''' </summary>
    Private Sub txtLaenge_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLaenge.LostFocus
        If txtLaenge.Text = "" Then txtLaenge.Text = 25
        If chkBezeichnung.CheckState = CheckState.Checked Then
            If CInt(txtLaenge.Text) < 3 Then
                txtLaenge.Text = 3
                ' Below the minimum, only buttonMindestWidth is updated. clsMaximieren.Tischlaenge
                ' keeps its previous value.
                buttonMindestWidth = 3
            Else
                If CInt(txtLaenge.Text) >= pnl1.Width Then txtLaenge.Text = pnl1.Width - CInt(10 * FaktorAufloesungX)
                buttonMindestWidth = CInt(txtLaenge.Text)
                clsMaximieren.Tischlaenge = CInt(txtLaenge.Text)
            End If
        Else
            If CInt(txtLaenge.Text) < 25 Then
                txtLaenge.Text = 25
                buttonMindestWidth = 25
            Else
                If CInt(txtLaenge.Text) >= pnl1.Width Then txtLaenge.Text = pnl1.Width - CInt(10 * FaktorAufloesungX)
                buttonMindestWidth = CInt(txtLaenge.Text)
                clsMaximieren.Tischlaenge = CInt(txtLaenge.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same rules as txtLaenge_LostFocus, but applied to the height against pnl1.Height.
    ''' It updates buttonMindestHeight, and updates clsMaximieren.Tischhoehe only when the value is
    ''' not below the minimum.
    ''' </summary>
    Private Sub txtHoehe_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHoehe.LostFocus

        If txtHoehe.Text = "" Then txtHoehe.Text = 25
        If chkBezeichnung.CheckState = CheckState.Checked Then
            If CInt(txtHoehe.Text) < 3 Then
                txtHoehe.Text = 3
                buttonMindestHeight = 3
            Else
                If CInt(txtHoehe.Text) >= pnl1.Height Then txtHoehe.Text = pnl1.Height - CInt(10 * FaktorAufloesungY)
                buttonMindestHeight = CInt(txtHoehe.Text)
                clsMaximieren.Tischhoehe = CInt(txtHoehe.Text)
            End If
        Else
            If CInt(txtHoehe.Text) < 25 Then
                txtHoehe.Text = 25
                buttonMindestHeight = 25
            Else
                If CInt(txtHoehe.Text) >= pnl1.Height Then txtHoehe.Text = pnl1.Height - CInt(10 * FaktorAufloesungY)
                buttonMindestHeight = CInt(txtHoehe.Text)
                clsMaximieren.Tischhoehe = CInt(txtHoehe.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enters rotation mode. Einstellungen_zurueckstellen is called with True here, and both the
    ''' target and current rotation angles start at 45.
    ''' </summary>
    Private Sub btnWinkel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWinkel.Click
        'Funktionen aus- bzw. anschalten
        Einstellungen_zurueckstellen(True)
        txtWinkel.Enabled = True
        txtWinkel.Text = "45"
        clsRotieren.zuRotWinkel = 45
        clsRotieren.aktRotWinkel = 45
        Winkel = True
        Loeschen = False
    End Sub

    Private Sub txtLaenge_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLaenge.Enter
        ' The text is selected on entry and on mouse-down, so typing replaces the value instead of
        ' adding to it.
        txtLaenge.SelectAll()
    End Sub

    Private Sub txtHoehe_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHoehe.Enter
        txtHoehe.SelectAll()
    End Sub

    Private Sub txtHoehe_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtHoehe.MouseDown
        txtHoehe.SelectAll()
    End Sub

    Private Sub txtLaenge_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtLaenge.MouseDown
        txtLaenge.SelectAll()
    End Sub

    Private Sub txtText_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtText.MouseDown
        txtText.SelectAll()
    End Sub

    ''' <summary>
    ''' Uses the same digit-and-backspace filter as the length and height boxes, so a minus sign
    ''' cannot be typed.
    ''' </summary>
    Private Sub txtWinkel_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtWinkel.KeyPress
        e.Handled = True
        If e.KeyChar = Chr(8) Or IsNumeric(e.KeyChar) = True Then
            e.Handled = False
        End If
    End Sub

    Private Sub txtWinkel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtWinkel.MouseDown
        txtWinkel.SelectAll()
    End Sub

    ''' <summary>
    ''' Empty text becomes 0. Values above 90 reset to 45 and re-enter rotation mode. Any other
    ''' value is copied into both rotation angles. For example, 120 becomes 45, while 30 sets both
    ''' angles to 30.
    ''' </summary>
    Private Sub txtWinkel_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtWinkel.LostFocus
        If txtWinkel.Text = "" Then txtWinkel.Text = 0
        If CInt(txtWinkel.Text) > 90 Then
            txtWinkel.Text = "45"
            clsRotieren.zuRotWinkel = 45
            clsRotieren.aktRotWinkel = 45
            Winkel = True
            Loeschen = False
        Else
            clsRotieren.zuRotWinkel = CInt(txtWinkel.Text)
            clsRotieren.aktRotWinkel = CInt(txtWinkel.Text)
        End If
    End Sub

    ''' <summary>
    ''' Enters text-creation mode. It enables the text box and the bold, italic and rotate options,
    ''' then moves focus to the text box so typing can start at once.
    ''' </summary>
    Private Sub btnTextanlegen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTextanlegen.Click
        'Funktionen aus- bzw. anschalten
        Einstellungen_zurueckstellen()
        pnlRaum.Left = pnlTisch.Left
        pnlRaum.Top = pnlTisch.Top
        lblAnlegen = True
        txtText.Enabled = True
        chkFett.Enabled = True
        chkTextdrehen.Enabled = True
        chkKursiv.Enabled = True
        Loeschen = False
        lblLoeschen = False
        txtText.Focus()
    End Sub

    ''' <summary>
    ''' Enters text-move mode. It greys both panels, disables all three group boxes and clears every
    ''' delete flag.
    ''' </summary>
    Private Sub btnTextverschieben_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTextverschieben.Click
        'Funktionen aus- bzw. anschalten
        Einstellungen_zurueckstellen()
        Zusatzelemente_disablen()
        pnlRaum.Left = pnlTisch.Left
        pnlRaum.Top = pnlTisch.Top
        lblVerschieben = True
        pnlRaum.BackColor = Color.FromKnownColor(KnownColor.InactiveCaptionText)
        pnlTisch.BackColor = Color.FromKnownColor(KnownColor.InactiveCaptionText)
        Groupbox1_bearbeiten(False)
        Groupbox2_bearbeiten(False)
        Groupbox3_bearbeiten(False)
        lblLoeschen = False
        Loeschen = False
        Raum_Loeschen = False
    End Sub

    ''' <summary>
    ''' Enters text-delete mode, with Einstellungen_zurueckstellen called with True, and enables
    ''' group box 2.
    ''' </summary>
    Private Sub btnTextloeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTextloeschen.Click
        'Funktionen aus- bzw. anschalten
        Einstellungen_zurueckstellen(True)
        Zusatzelemente_disablen()
        pnlRaum.Left = pnlTisch.Left
        pnlRaum.Top = pnlTisch.Top
        lblLoeschen = True
        Groupbox2_bearbeiten(True)
    End Sub

    ''' <summary>
    ''' Adds a picture to the current room. The image must come directly from the Bitmaps folder
    ''' under clsKassenverzeichnis.aktKassenverzeichnis. A PictureBox is placed at 0,0 on the active
    ''' panel with mouse handlers for moving, and saved with its natural size.
    ''' </summary>
    Private Sub btnBitmapanlegen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBitmapanlegen.Click
        Try
            Dim strResult As String
            Dim BMPZaehler As Integer = 1
            Dim BMPName As String
            Dim neuesBMP As PictureBox
            Dim bmpNr As Integer = 1
            Dim BMPPfadgesamt As String
            Dim BMPPfad As String
            Dim kasPanel As Panel
            Dim BMPName1 As String
            Dim meldung1 As frmMessagebox
            Dim Kassenlaenge As Integer
            Dim Fileptr As Integer
            Dim BMPExt As String
            Dim Laengeneu As Integer
            Dim meldung As frmMessagebox
            ' Without a current room, a message is shown and the method stops before any settings
            ' are reset.
            If AktuelleRaumnummer = 0 Then
                meldung = New frmMessagebox _
                    (clsTrans.TransText(1530), clsTrans.TransText(1058).Trim, 3, 1)
                meldung.ShowDialog()
                Exit Sub
            End If
            kasPanel = aktPanel()
            Einstellungen_zurueckstellen()
            BMPPfadgesamt = clsKassenverzeichnis.aktKassenverzeichnis
            BMPPfadgesamt = "" & BMPPfadgesamt & "\Bitmaps"
            OpenFileDialog.InitialDirectory = BMPPfadgesamt
            OpenFileDialog.Filter = "Bilddateien (*.bmp, *.gif, *.jpg, *.ico)|*.bmp;*.gif;*.jpg;*.ico"

            If OpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                neuesBMP = New PictureBox
                BMPPfad = clsKassenverzeichnis.aktKassenverzeichnis
                BMPPfad = "" & BMPPfad & "\Bitmaps"
                Kassenlaenge = BMPPfad.Length
                strResult = OpenFileDialog.FileName
                ' Cuts the file name off at the last backslash and compares the folder with the
                ' Bitmaps path, ignoring case. For example, with the folder "D:\Pos", a file
                ' "D:\Pos\Bitmaps\logo.bmp" passes, while a file in a subfolder of Bitmaps is
                ' rejected.
                Fileptr = strResult.LastIndexOf("\")
                Laengeneu = strResult.Length
                BMPExt = strResult
                BMPExt = BMPExt.Remove(Fileptr, (Laengeneu - Fileptr))
                If BMPPfad.ToUpper <> BMPExt.ToUpper Then
                    meldung1 = New frmMessagebox _
                   (clsTrans.TransText(1533), clsTrans.TransText(1058).Trim, 2, 1)
                    meldung1.ShowDialog()
                    Exit Sub
                End If
                BMPExt = strResult
                ' Laengeneu - (Laengeneu - Kassenlaenge) equals Kassenlaenge, so this removes the
                ' Bitmaps path and its backslash and leaves the bare file name, for example
                ' "logo.bmp". Only the file name is saved.
                BMPName1 = BMPExt.Remove(0, (Laengeneu - (Laengeneu - Kassenlaenge)) + 1)
                BMPPfad = "" & BMPPfad & "\" & BMPName1 & ""
                neuesBMP.Image = Image.FromFile(BMPPfad)
                ' AutoSize comes first so that Width and Height take the image's natural size for
                ' saving. StretchImage is switched on only after saving.
                neuesBMP.SizeMode = PictureBoxSizeMode.AutoSize
                neuesBMP.Left = 0
                neuesBMP.Top = 0
                neuesBMP.Enabled = True
                ' Rebuilds the dataset with mode 21 before bmpDT is read for the next picture
                ' number.
                ButtonDataset_erstellen(0, 21)
                ' Each row whose ID is at or below the counter moves the counter up by one. With
                ' IDs 1, 2 and 3 this gives 4, with IDs 1 and 3 it gives 2, and with an empty
                ' table it gives 1. The result depends on row order: IDs 3 then 1 give 2.
                For Each cRow In bmpDT.Rows
                    If BMPZaehler >= CInt(cRow("ID")) Then
                        BMPZaehler = BMPZaehler + 1
                        bmpNr = BMPZaehler
                    ElseIf BMPZaehler < CInt(cRow("ID")) Then
                        bmpNr = BMPZaehler
                    Else
                        bmpNr = BMPZaehler
                        Exit For
                    End If
                Next
                ' The same string is used as both Name and Tag. For example, picture 2 in room 3
                ' becomes "Picture2Raum 3".
                BMPName = "Picture" & bmpNr & "Raum " & CStr(Aktueller_Raum) & ""
                neuesBMP.Tag = BMPName
                neuesBMP.Name = BMPName
                AddHandler neuesBMP.MouseUp, AddressOf Bitmap_MouseUp
                AddHandler neuesBMP.MouseMove, AddressOf Bitmap_MouseMove
                AddHandler neuesBMP.MouseDown, AddressOf Bitmap_MouseDown
                kasPanel.Controls.Add(neuesBMP)
                NeuesBitmap_speichern(bmpNr, BMPName1, 0, 0, neuesBMP.Width, neuesBMP.Height, BMPName)
                Tischplan_geaendert = True
                neuesBMP.SizeMode = PictureBoxSizeMode.StretchImage
            End If
            ' The delete flags are cleared even when the file dialog is cancelled.
            Loeschen = False
            lblLoeschen = False
        Catch ex As Exception
            Dim trace As New LogException.clsLogException(ex, WSNR)
            If Datenbank_nichtgefunden Then
                Dim showexeption As New frmMessagebox _
               (clsTrans.TransText(1500) & ex.Message & "!", clsTrans.TransText(1058).Trim, 2, 1)
                showexeption.ShowDialog()
                Call Tischnummer_uebergeben("Fehler")
                Datenbank_nichtgefunden = False
                Me.Close()
                Exit Sub
            End If
            Dim showexeption1 As New frmMessagebox _
                (clsTrans.TransText(1501) & ex.Message & "!", clsTrans.TransText(1058).Trim, 2, 1)
            showexeption1.ShowDialog()
            Call Tischnummer_uebergeben("Fehler")
            Me.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Enters bitmap-move mode. It greys both panels, disables all three group boxes and clears the
    ''' delete flags.
    ''' </summary>
    Private Sub btnBitmapverschieben_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBitmapverschieben.Click
        'Funktionen aus- bzw. anschalten
        Einstellungen_zurueckstellen()
        pbVerschieben = True
        pnlRaum.BackColor = Color.FromKnownColor(KnownColor.InactiveCaptionText)
        pnlTisch.BackColor = Color.FromKnownColor(KnownColor.InactiveCaptionText)
        Groupbox1_bearbeiten(False)
        Groupbox2_bearbeiten(False)
        Groupbox3_bearbeiten(False)
        pbLoeschen = False
        Loeschen = False
        Raum_Loeschen = False
    End Sub

    ''' <summary>
    ''' Enters bitmap-delete mode and enables group box 1.
    ''' </summary>
    Private Sub btnBitmaploeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBitmaploeschen.Click
        'Funktionen aus- bzw. anschalten
        Einstellungen_zurueckstellen()
        pbLoeschen = True
        Groupbox1_bearbeiten(True)
    End Sub
End Class
