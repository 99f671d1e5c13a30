' Handles the mouse on the table-plan form's buttons. While a button is held, MouseMove drags it
' by the offset from the grab point (MoveX/MoveY), and in resize mode it resizes it from the size
' held in bWidth/bHeight, never below a minimum. MouseUp keeps the button inside the plan, checks
' it against other buttons, saves position or size and resets the mode flags. When no editing mode
' is active, MouseUp instead checks the table against its room, hands the table number back and
' closes the form. Raum_MouseDown switches, deletes or renames rooms, keeping the highlighted room
' button's original colours in shared fields for later restoring.
Imports System.Drawing.Imaging
Imports System.Data.OleDb
Imports System.IO
Imports LogException
Imports System.Data.SqlClient
Imports System.Drawing
Imports clsTransTischplan
Imports Reservierung

Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form



    'irgendwie wird dar Knopf nich hochgestellt

#Region "Tischplan Maskentext"

    ''' <summary>
    ''' MoveMouseDown, MoveX, MoveY, bWidth and bHeight are only read here, so they must already
    ''' hold the grab point and the starting size when a move event arrives.
    ''' </summary>
    Private Sub Button_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim btnVerschieben As Button = CType(sender, Button)
        Try
            If MoveMouseDown Then
                ' e.X and e.Y are relative to the button, so the difference from the grab point is
                ' the distance to shift. Example: MoveX = 10 and e.X = 25 moves Left 15 pixels
                ' right; the next event is measured from the new position.
                btnVerschieben.Left = btnVerschieben.Left + (e.X - MoveX)
                btnVerschieben.Top = btnVerschieben.Top + (e.Y - MoveY)
            End If


            If Buttons_veraendern Then
                If e.Button = Windows.Forms.MouseButtons.Left Then

                    ' For a name that zusammengelegteTische_ausgeben reports True for, the handler
                    ' leaves before any size change.
                    If zusammengelegteTische_ausgeben(Trim(btnVerschieben.Name)) = True Then
                        Exit Sub
                    End If


                    'Höhe und Breite verändern
                    If btnVerschieben.Name.Substring(0, 4) = "Zusa" Then

                        Dim hoehe As Integer
                        Dim breite As Integer

                        breite = 3
                        hoehe = 3

                        ' Resizes only while the new height would stay above the minimum of 3.
                        ' Example: bHeight = 40, MoveY = 35. At e.Y = 10 the delta is -25, which
                        ' is greater than 3 - 40 = -37, so Height becomes 15. At e.Y = -5 the
                        ' delta is -40, so the height is left alone unless it has already dropped
                        ' below 3.
                        If CInt(e.Y - MoveY) > (hoehe - bHeight) Then
                            btnVerschieben.Height = bHeight + (e.Y - MoveY)
                        Else
                            If btnVerschieben.Height < hoehe Then
                                btnVerschieben.Height = hoehe
                            End If
                        End If
                        ' Same rule for width: new width = bWidth + (e.X - MoveX), used only while
                        ' it stays above 3.
                        If CInt(e.X - MoveX) > (breite - bWidth) Then
                            btnVerschieben.Width = bWidth + (e.X - MoveX)
                        Else
                            If btnVerschieben.Width < breite Then
                                btnVerschieben.Width = breite
                            End If
                        End If
                    Else


                        ' Ordinary table buttons use buttonMindestHeight and buttonMindestWidth as
                        ' their floor instead of the fixed 3 used for "Zusa" buttons.
                        If CInt(e.Y - MoveY) > (buttonMindestHeight - bHeight) Then
                            btnVerschieben.Height = bHeight + (e.Y - MoveY)
                        Else
                            If btnVerschieben.Height < buttonMindestHeight Then
                                btnVerschieben.Height = buttonMindestHeight
                            End If
                        End If

                        If CInt(e.X - MoveX) > (buttonMindestWidth - bWidth) Then
                            btnVerschieben.Width = bWidth + (e.X - MoveX)
                        Else
                            If btnVerschieben.Width < buttonMindestWidth Then
                                btnVerschieben.Width = buttonMindestWidth
                            End If
                        End If
                    End If

                End If
            End If

        Catch ex As Exception
            ' Every error is logged with WSNR. Datenbank_nichtgefunden picks text 1500 instead of
            ' 1501 and is reset. Both branches hand back "Fehler" as the table number and close
            ' the form.
            Dim LogException As New LogException.clsLogException(ex, WSNR)
            If Datenbank_nichtgefunden Then
                Dim msgbox As New frmMessagebox(clsTrans.TransText(1500) & ex.Message & "!", clsTrans.TransText(1058).Trim, 2, 1)
                msgbox.ShowDialog()
                Tischnummer_uebergeben("Fehler")
                Datenbank_nichtgefunden = False
                Me.Close()
                Exit Sub
            Else
                Dim msgbox As New frmMessagebox(clsTrans.TransText(1501) & ex.Message & "!", clsTrans.TransText(1058).Trim, 2, 1)
                msgbox.ShowDialog()
                Tischnummer_uebergeben("Fehler")
                Me.Close()
                Exit Sub

            End If

        End Try

    End Sub

    ''' <summary>
    ''' MouseUp finishes a drag or resize, or, when no editing mode is set, opens the clicked table.
    ''' Reservation modes are checked first and leave before any positioning.
    ''' </summary>
    Private Sub Button_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            'MoveMouseDown=False bei Verschieben=True
            If Buttons_verschieben Then
                ' MoveMouseDown is cleared only in move mode; in other modes it keeps its value.
                MoveMouseDown = False
            End If
            Dim btnVerschieben As Button = CType(sender, Button)
            Dim Bezeichnung As String
            ' The label read from the Tag also serves as the table number. A label that is not a
            ' whole number gives Tischnr = 0, which later skips the room check.
            Bezeichnung = ButtonTag_Bezeichnungauslesen(Trim(btnVerschieben.Tag))
            Dim Tischnr As Long
            If Not Long.TryParse(Bezeichnung, Tischnr) Then Tischnr = 0
            ' In instant-reservation mode the click only shows the reservation details for the
            ' chosen date and table, then cancels and restores the button's colours.
            If isReservierung And isSofortResAktiv And Not isResInfoAktiv Then
                resHandler.ShowReservierungDetails(dtpRes.Value, Tischnr, clsVariablen.useZimmer)
                cmdAbbrechen_Click(sender, e)
                btnVerschieben.BackColor = origBackColor
                btnVerschieben.ForeColor = origForecolor
                Exit Sub
            ElseIf isReservierung And isResInfoAktiv Then
                ' In reservation-info mode the lookup uses the label string rather than Tischnr.
                ' Without a reservation a notice is shown; with one, btnAufheben_Click runs.
                Dim existsRes As Boolean
                existsRes = resHandler.GetResFromTableNr(dtpRes.Value, Bezeichnung)
                If Not existsRes Then
                    Dim msgbox As frmMessagebox = New frmMessagebox("Es sind keine Reservierungen vorhanden", "Meldung", 4, 1)
                    msgbox.ShowDialog()
                Else
                    btnAufheben_Click(Nothing, Nothing)
                End If
                cmdAbbrechen_Click(sender, e)
                btnVerschieben.BackColor = origBackColor
                btnVerschieben.ForeColor = origForecolor
                Exit Sub
            End If


            'Ecke links oben
            If btnVerschieben.Left < 0 Then
                ' Left and top are clamped first, so the bottom-right check below works on a
                ' position that is already non-negative.
                btnVerschieben.Left = 0
            End If
            If btnVerschieben.Top < 0 Then
                btnVerschieben.Top = 0
            End If


            'Ecke rechts unten
            If btnVerschieben.Left + btnVerschieben.Width >= maxXPosition Then
                ' In resize mode the width is cut so the right edge sits on maxXPosition.
                ' Otherwise the button is shifted left. Example: maxXPosition = 800, Left = 760,
                ' Width = 60. Resizing gives Width 40 at Left 760; moving gives Left 740.
                If Buttons_veraendern Then
                    btnVerschieben.Width = maxXPosition - btnVerschieben.Left
                End If
                btnVerschieben.Left = maxXPosition - btnVerschieben.Width
            End If
            ' Same handling for the bottom edge against maxYPosition.
            If btnVerschieben.Top + btnVerschieben.Height >= maxYPosition Then
                If Buttons_veraendern Then
                    btnVerschieben.Height = maxYPosition - btnVerschieben.Top
                End If
                btnVerschieben.Top = maxYPosition - btnVerschieben.Height
            End If


            ' A button with an empty name skips the position check against other buttons.
            If btnVerschieben.Name = "" Then

            Else
                ' "Zusa" buttons are not checked. For the rest, a "/" in the text sets the last
                ' argument of ButtonPosition_pruefen to True.
                If btnVerschieben.Name.Substring(0, 4) <> "Zusa" Then
                    'Überprüfen, ob Positionen zr anderen Buttons passen
                    If btnVerschieben.Text.IndexOf("/") = -1 Then
                        ButtonPosition_pruefen(btnVerschieben.Left, btnVerschieben.Top, btnVerschieben.Width, btnVerschieben.Height, btnVerschieben.Name, sender, False, Bezeichnung, False)
                    Else
                        ButtonPosition_pruefen(btnVerschieben.Left, btnVerschieben.Top, btnVerschieben.Width, btnVerschieben.Height, btnVerschieben.Name, sender, False, Bezeichnung, True)
                    End If


                End If

            End If


            ' Position and size are saved only when no combining of tables is in progress;
            ' otherwise the button returns to BXAnfang/BYAnfang and the buttons are disabled.
            If Not Tischzusammen Then
                If Buttons_verschieben Then
                    ' The saved position is keyed by the button's Tag, and the Kommatische tied to
                    ' that Tag are moved along with it.
                    PositionsaenderungSpeichern(btnVerschieben.Left, btnVerschieben.Top, btnVerschieben.Tag)
                    'NEUE FUNKTION für kommatische: 24.05.2005
                    '-------------------------------------------
                    Kommatische_verschieben(Trim(btnVerschieben.Tag), False)
                    '-------------------------------------------

                End If
                If Buttons_veraendern Then
                    ' Size is saved the same way, the Kommatische follow, and Tischplan_geaendert
                    ' marks the plan as changed.
                    GroessenaenderungSpeichern(btnVerschieben.Width, btnVerschieben.Height, btnVerschieben.Tag, 0)
                    'NEUE FUNKTION für kommatische: 24.05.2005
                    '-------------------------------------------
                    Kommatische_verschieben(Trim(btnVerschieben.Tag), False)
                    Tischplan_geaendert = True
                    '-------------------------------------------
                End If
            Else
                btnVerschieben.Left = BXAnfang
                btnVerschieben.Top = BYAnfang
                Buttons_enablen(False)
            End If

            ' The mode flags are reset here: outside a combine, move or resize mode stays active
            ' for the next button.
            If Not Tischzusammen Then
                If Buttons_verschieben Then
                    Buttons_verschieben = True
                    Verschieben = True
                    Buttons_enablen(True)
                Else
                    If Buttons_veraendern Then
                        Buttons_veraendern = True
                        Veraendern = True
                    End If
                End If
            Else
                ' When Tisch_nichtzusammengelegt is False, move mode ends and the extra elements
                ' are disabled; otherwise the current mode stays and the buttons are enabled
                ' again. Both paths clear the two combine flags.
                If Not Tisch_nichtzusammengelegt Then
                    If Buttons_verschieben Then
                        Buttons_verschieben = False
                        Verschieben = False
                        Buttons_enablen(False)
                    Else
                        If Buttons_veraendern Then
                            Buttons_veraendern = True
                            Veraendern = True
                        End If
                    End If
                    Zusatzelemente_disablen()
                    Tischzusammen = False
                    Tisch_nichtzusammengelegt = False
                Else
                    If Buttons_verschieben Then
                        Buttons_verschieben = True
                        Verschieben = True
                        Buttons_enablen(True)
                    ElseIf Buttons_veraendern Then
                        Buttons_veraendern = True
                        Veraendern = True
                        Buttons_enablen(True)
                    End If
                    Tischzusammen = False
                    Tisch_nichtzusammengelegt = False
                End If
            End If

            ' The original colours are restored only when none of these marking modes is active;
            ' in those modes the button keeps its current colours.
            If Not Tischnummer And Not Einfaerben And Not Tisch_Komma And Not Winkel And Not Buttons_veraendern And Not Einfaerben_beginn And Not Tisch_nicht_oeffnen Then
                btnVerschieben.BackColor = origBackColor
                btnVerschieben.ForeColor = origForecolor
            End If

            ' Only a plain click, with none of the editing or marking modes set, goes on to open
            ' the table.
            If Not Tischnummer And Not Loeschen And Not Einfaerben And Not Tisch_Komma And Not Tischzusammenaufheben And Not Winkel And Not Buttons_verschieben And Not Buttons_veraendern And Not TischKopieren And Not TischEinstellungenKopieren And Not Kommatisch_sichtbar And Not Einfaerben_beginn And Not Tisch_nicht_oeffnen Then

                Dim tischname As String
                ButtonDataset_erstellen(0, 13)
                Dim pos1 As Integer
                Dim pos2 As Integer

                ' When the text contains "/", the name is the part after "/" up to "-", dropping
                ' the one character just before "-". Example: "A/Zim7 -B" has "/" at 1 and "-" at
                ' 7, and Substring(2, 4) gives "Zim7".
                If btnVerschieben.Text.IndexOf("/") <> -1 Then
                    pos1 = btnVerschieben.Text.IndexOf("/")
                    pos2 = btnVerschieben.Text.IndexOf("-")
                    If pos1 + 2 < pos2 Then
                        tischname = btnVerschieben.Text.Substring(pos1 + 1, pos2 - pos1 - 2)
                    End If
                Else
                    tischname = Trim(btnVerschieben.Text)
                End If

                Dim pos = 0
                ' Any exception in the room check is logged, together with the last pos reached,
                ' and reported. The table is then not opened, and the current room's buttons and
                ' the room list are rebuilt before leaving.
                Try
                    ' A table number of 0 skips the room check and goes straight to handing the
                    ' table back.
                    If Tischnr > 0 Then
                        pos = 1
                        ' When the displayed name equals the label, the table itself was clicked.
                        ' It may open only when Tischnr_Zimmerauslesen returns 0, and it is then
                        ' passed on with invoice holder 0.
                        If tischname = Bezeichnung Then

                            pos = 2
                            If Tischnr_Zimmerauslesen(Tischnr) = 0 Then
                                pos = 3
                                Rechnungstraeger_uebergeben(0)
                            Else
                                pos = 4
                                Dim msgbox As New frmMessagebox(clsTrans.TransText(1504) & Bezeichnung & clsTrans.TransText(1505), clsTrans.TransText(1058).Trim, 4, 1)
                                msgbox.ShowDialog()
                                Tisch_nicht_oeffnen = False
                                ButtonDataset_erstellen(Aktueller_Raum, 1)
                                nurButtons_neuaufbauen()
                                ZimmerListbox_auslesen()
                                Exit Sub

                            End If
                        Else
                            ' Otherwise the name holds a room. Its part after the first three
                            ' characters, "7" for "Zim7", must map back to this table through
                            ' Zimmernr_Tischauslesen before the room is passed as the invoice
                            ' holder.
                            pos = 5
                            Dim zimmernr As String
                            zimmernr = tischname
                            zimmernr = zimmernr.Substring(3)
                            If Zimmernr_Tischauslesen(zimmernr) = Tischnr Then
                                pos = 6
                                Rechnungstraeger_uebergeben(zimmernr)
                            Else
                                pos = 7
                                Dim msgbox As New frmMessagebox(clsTrans.TransText(1506) & Bezeichnung & clsTrans.TransText(1507), clsTrans.TransText(1058).Trim, 4, 1)
                                msgbox.ShowDialog()
                                ' On a mismatch the table is not opened. The current room's
                                ' buttons and the room list are rebuilt, the same as on a failed
                                ' room check.
                                Tisch_nicht_oeffnen = False
                                ButtonDataset_erstellen(Aktueller_Raum, 1)
                                nurButtons_neuaufbauen()
                                ZimmerListbox_auslesen()
                                Exit Sub
                            End If
                        End If
                    End If

                Catch newexc As Exception
                    ' pos records the last step reached in the room check, so the log shows which
                    ' branch failed.
                    Dim LogException As New LogException.clsLogException("Button_MouseUp - Position: " & pos.ToString, newexc, WSNR)
                    Dim msgbox As New frmMessagebox(clsTrans.TransText(1501) & newexc.Message & "!", clsTrans.TransText(1058).Trim, 2, 1)
                    msgbox.ShowDialog()
                    Tisch_nicht_oeffnen = False
                    ButtonDataset_erstellen(Aktueller_Raum, 1)
                    nurButtons_neuaufbauen()
                    ZimmerListbox_auslesen()
                    Exit Sub
                End Try

                ' The table is handed back, the plan is cancelled, the colours are restored and
                ' the form closes in every case.
                Tischnummer_uebergeben(Bezeichnung)
                cmdAbbrechen_Click(sender, e)
                btnVerschieben.BackColor = origBackColor
                btnVerschieben.ForeColor = origForecolor
                If mitKellnerschloss Then
                    Me.Close()
                Else
                    Me.Close()
                End If
            End If
            ' Tisch_nicht_oeffnen is cleared on every path that reaches this line, so its effect
            ' lasts for one click.
            Tisch_nicht_oeffnen = False
        Catch ex As Exception
            Dim LogException As New LogException.clsLogException(ex, WSNR)
            If Datenbank_nichtgefunden Then
                Dim msgbox As New frmMessagebox(clsTrans.TransText(1500) & ex.Message & "!", clsTrans.TransText(1058).Trim, 2, 1)
                msgbox.ShowDialog()
                Tischnummer_uebergeben("Fehler")
                Datenbank_nichtgefunden = False
                Me.Close()
                Exit Sub
            Else
                Dim msgbox As New frmMessagebox(clsTrans.TransText(1501) & ex.Message & "!", clsTrans.TransText(1058).Trim, 2, 1)
                msgbox.ShowDialog()
                Tischnummer_uebergeben("Fehler")
                Me.Close()
                Exit Sub

            End If

        End Try

    End Sub

    ''' <summary>
    ''' Toggles a Z button: white turns yellow, any other colour turns white, and the text is black
    ''' either way. The colours before the toggle are stored in origBackColor/origForecolor.
    ''' </summary>
    Private Sub ZButton_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim btnZButton As Button = CType(sender, Button)
        origBackColor = btnZButton.BackColor
        origForecolor = btnZButton.ForeColor

        If btnZButton.BackColor.Equals(Color.White) Then
            btnZButton.BackColor = Color.Yellow
            btnZButton.ForeColor = Color.Black
        Else

            btnZButton.BackColor = System.Drawing.Color.White
            btnZButton.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Room-button press. It first resets the table-plan UI state, then either deletes the room,
    ''' opens the rename dialog, or switches to the room.
    ''' </summary>
    Private Sub Raum_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim btnRaumButton As Button
        Dim aktPan As Panel
        Dim aktRaum As Panel
        btnRaumButton = CType(sender, Button)

        Dim graumtop As Integer
        graumtop = btnRaumButton.Top

        Try
            'wenn ein Tischbutton im Rasum gedrückt war, und die maus ursprünglich im Raum war, funktioniert die
            'reaktion beim verlassen den Raumes nicht.!!
            If isBTButtonPressed Then
                isBTButtonPressed = False
                GleicherRaum = 0
            End If
            ' These resets run before any room action, so even a cancelled delete leaves the info
            ' button hidden and Stammgast_info cleared.
            vglZimmeraktiv = False
            Panel_loeschen(True)
            belegteTisch_fokusieren(False)
            btnZiffernblock.Text = clsTrans.TransText(1039)
            If Tischzusammenaufheben Then
                Einstellungen_zurueckstellen()
                Buttons_enablen(False)
            End If

            AktuellerPanel.Visible = False
            aktuellgedrueckterZimmerbutton = 0
            btnInfo.BackColor = System.Drawing.Color.SteelBlue
            btnInfo.Visible = False
            btnName.Visible = True
            chkTiBedG.visible = False
            Stammgast_info = False

            'SchaltButton und TaxIDeingabebutton Focus lassen
            txtTischeingabe.Focus()

            If Raum_Loeschen Then
                Dim msgbox As New frmMessagebox(clsTrans.TransText(1502), clsTrans.TransText(1058).Trim, 5, 2)
                ' Choosing No leaves the room untouched.
                If msgbox.ShowDialog() = Windows.Forms.DialogResult.No Then
                    Exit Sub
                Else
                    Zimmerauswahlbutton_sichtbar(False, False, False)
                    ButtonDataset_erstellen(btnRaumButton.Tag, 22)
                    Raum_ZimmerTischloeschen(btnRaumButton.Tag)

                    ' aktPanel() is the panel shown now and aktPanel(Tag) the deleted room's
                    ' panel. When they are the same, its controls are cleared before hiding;
                    ' otherwise only the shown panel is hidden.
                    aktPan = aktPanel()
                    aktRaum = aktPanel(btnRaumButton.Tag)
                    If aktPan Is aktRaum Then
                        aktRaum.Controls.Clear()
                        aktRaum.Visible = False
                    Else
                        aktPan.Visible = False
                    End If

                    Label_loeschen(btnRaumButton.Tag)
                    Bitmap_loeschen(btnRaumButton.Tag)
                    Raeume_loeschen(btnRaumButton.Tag, 1, "Raum")
                    Tischplan_geaendert = True

                    btnRaumButton.Visible = False

                    ' When Panel_aufgebaut reports no panel, occupied tables, buttons, labels and
                    ' bitmaps are rebuilt for Aktueller_Raum before it is shown.
                    If Not Panel_aufgebaut() Then
                        BelegteTische_einlesen()
                        ButtonDataset_erstellen(Aktueller_Raum, 22)
                        CreateButtonsNeu(New Panel, False)
                        CreateLabel()
                        CreateBitmap()
                        Panel_aktivieren()
                    End If
                    aktRaum = aktPanel()
                    aktRaum.Visible = True

                    Dim ZimmerCount As Integer
                    ZimmerCount = dtRaumAuslesen.Rows.Count

                    ' The parity of the room count decides the arguments to
                    ' Zimmerauswahlbutton_sichtbar: an even count passes True, False, False and an
                    ' odd count True, True, True.
                    If ZimmerCount Mod 2 = 0 Then
                        Zimmerauswahlbutton_sichtbar(True, False, False)
                    Else
                        Zimmerauswahlbutton_sichtbar(True, True, True)
                    End If
                    Raumnummer_uebergeben(Aktueller_Raum)
                    GleicherRaum = Aktueller_Raum

                    ' The button of the room now current gets its colours stored in
                    ' origRaumBackcolor/Forecolor and origRaumnummer, then is highlighted white on
                    ' black. The loop stops at the first match.
                    For Each ctrl As Control In Me.Controls
                        If TypeOf ctrl Is Button Then
                            If ctrl.Name.StartsWith("Raum", StringComparison.Ordinal) Then
                                If CType(ctrl.Tag, Integer) = Aktueller_Raum Then
                                    origRaumBackcolor = ctrl.BackColor
                                    origRaumForecolor = ctrl.ForeColor
                                    origRaumnummer = Aktueller_Raum
                                    ctrl.BackColor = Color.White
                                    ctrl.ForeColor = Color.Black
                                    Exit For
                                End If
                            End If
                        End If
                    Next

                    Exit Sub
                End If
            End If

            If Raum_umbenennen Then
                Dim Fenstername As String

                Dim TischProperty As New frmProperty


                ' A highlighted room button is first set back to its stored colours, so the rename
                ' dialog receives the room's own colours, not the white highlight.
                If btnRaumButton.BackColor.Equals(Color.White) Then

                    btnRaumButton.BackColor = origRaumBackcolor
                    btnRaumButton.ForeColor = origRaumForecolor

                End If

                Dim Name As Integer = Trim(btnRaumButton.Tag)
                Dim raumindex As Integer
                Dim Index As Integer

                raumindex = Raumnummer_Indexausgeben(Name)
                Dim backcolor As Integer = Color.FromArgb(btnRaumButton.BackColor.ToArgb()).ToArgb
                Dim forecolor As Integer = Color.FromArgb(btnRaumButton.ForeColor.ToArgb()).ToArgb
                Dim schriftart As String
                Dim groesse As Single
                schriftart = btnRaumButton.Font.Name
                ' The font size shown on screen is divided by FaktorAufloesungX before it goes to
                ' the dialog.
                groesse = btnRaumButton.Font.Size / FaktorAufloesungX
                Fenstername = btnRaumButton.Text

                Index = Raumhoechstanzahl_ausgeben()

                ' The dialog is placed at a fixed offset from the form, scaled by clsFaktor, with
                ' different offsets when the form is maximized.
                If Not clsMaximieren.POSmax Then
                    TischProperty.Left = Me.Left + CInt(414 * clsFaktor.FaktorX)
                    TischProperty.Top = Me.Top + CInt(153 * clsFaktor.FaktorY)
                Else
                    TischProperty.Left = Me.Left + CInt(411 * clsFaktor.FaktorX)
                    TischProperty.Top = Me.Top + CInt(134 * clsFaktor.FaktorY)
                End If

                TischProperty.Show_Raum(Name, Fenstername, backcolor, forecolor, schriftart, groesse, raumindex, Index)

                Exit Sub
            End If

            ' Pressing the room already shown does nothing, unless Zimmernrgedrueckt is set.
            If Not Zimmernrgedrueckt Then
                If GleicherRaum = CInt(Trim(btnRaumButton.Tag)) Then
                    Exit Sub
                End If
            End If

            'Raumabhängig die Komma_Tische wieder verschwinden lassen
            If Komma_Tischname <> "" Then
                ' Kommatische shown for a table are hidden on a room change, and their table name
                ' is cleared.
                Kommatische_sichtbar(Komma_Tischname, False)
                Kommatisch_sichtbar = False
                Komma_Tischname = ""
            End If

            'Anzeige des aktuellen Raumes auf "Nicht sichtbar" setzen
            aktPanel.Visible = False
            ' The aktPanel hidden before this line and the one shown after it come before and
            ' after the change of Aktueller_Raum. Swapping these steps would hide and show the
            ' wrong panels.
            Aktueller_Raum = Trim(btnRaumButton.Tag)
            ButtonDataset_erstellen(Aktueller_Raum, 1)
            Raumnummer_uebergeben(Aktueller_Raum)
            GleicherRaum = Aktueller_Raum

            'Panel des zu zeigenden Raumes wird auf sichtbar gesetzt
            aktPanel.Visible = True

            ' The previously highlighted room button gets its stored colours back, unless
            ' Zimmernrgedrueckt is set. Every "zimZ" button is reset to black on pale green.
            If origRaumnummer <> 0 Then

                For Each ctrl As Control In Me.Controls

                    If TypeOf ctrl Is Button Then

                        If ctrl.Name.StartsWith("Raum", StringComparison.Ordinal) Then
                            If CType(ctrl.Tag, Integer) = origRaumnummer Then
                                If Not Zimmernrgedrueckt Then
                                    ctrl.BackColor = origRaumBackcolor
                                    ctrl.ForeColor = origRaumForecolor

                                End If
                            End If
                        ElseIf ctrl.Name.StartsWith("zimZ", StringComparison.Ordinal) Then
                            ctrl.ForeColor = Color.Black
                            ctrl.BackColor = Color.PaleGreen
                        End If
                    End If
                Next


            End If


            ' The new room's colours are stored before it is highlighted, so the next switch can
            ' restore them.
            origRaumBackcolor = btnRaumButton.BackColor
            origRaumForecolor = btnRaumButton.ForeColor
            origRaumnummer = btnRaumButton.Tag


            btnRaumButton.BackColor = Color.White
            btnRaumButton.ForeColor = Color.Black

            ' Zimmernrgedrueckt holds only for one room press and is cleared here.
            Zimmernrgedrueckt = False

            Buttons_refresh(False, New Panel)


        Catch ex As Exception
            Dim LogException As New LogException.clsLogException(ex, WSNR)
            If Datenbank_nichtgefunden Then
                Dim msgbox As New frmMessagebox(clsTrans.TransText(1500) & ex.Message & "!", clsTrans.TransText(1058).Trim, 2, 1)
                msgbox.ShowDialog()
                Tischnummer_uebergeben("Fehler")
                Datenbank_nichtgefunden = False
                Me.Close()
                Exit Sub
            Else
                Dim msgbox As New frmMessagebox(clsTrans.TransText(1501) & ex.Message & "!", clsTrans.TransText(1058).Trim, 2, 1)
                msgbox.ShowDialog()
                Tischnummer_uebergeben("Fehler")
                Me.Close()
                Exit Sub

            End If

        End Try

    End Sub

#End Region

#Region "Log für Tischplan"

    ''' <summary>
    ''' Appends one line per call to Tischplan.log in the working directory. The milliseconds follow
    ''' the long time string with no separator; any write error is ignored.
    ''' </summary>
    Private Sub WriteTischplanLog(ByVal message As String)

        Try
            Dim sw As StreamWriter = New StreamWriter("Tischplan.log", True)
            sw.WriteLine("Datum: " + DateTime.Now.ToLongDateString() + " Zeit: " + DateTime.Now.ToLongTimeString + DateTime.Now.Millisecond.ToString + " Message: " + message)
            sw.Close()
        Catch exc As Exception

        End Try

    End Sub

#End Region

End Class
