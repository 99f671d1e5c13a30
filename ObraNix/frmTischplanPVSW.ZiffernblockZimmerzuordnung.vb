' Handles the table-plan form's number pad, its room and regular-guest assignment lists, the
' pseudo-table list and several mode buttons. The digit buttons feed Ziffern_eingeben, and
' btnTEok_Click turns the typed text into a table number. It hands that number on through
' Tischnummer_uebergeben and picks a bill carrier through the guest and room lookups before
' closing the form. Most handlers first reset the assignment buttons and call cmdAbbrechen_Click,
' so the previous view is cancelled before a new panel or list is placed at pnlTisch's position.
' Shared flags such as Tischzusammenaufheben, Kultur_Schweiz and mitKellnerschloss decide the
' branches, and Kultur_Schweiz selects "." or "," as the decimal separator throughout.
Imports clsTransTischplan

Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

    ' Vergleichsvariable um zu sehen ob last-modified der db_Belegetische geändert wurde und 
    ' man die Tischbuttons neu einlesen muss 

    Private Sub btnBitmapveraendern_Click(ByVal sender As System.Object, _
                                          ByVal e As System.EventArgs) Handles btnBitmapveraendern.Click
        ' Sets the table size and the minimum button size to 50 each, then enters bitmap-change
        ' mode and switches off all three delete modes, so only one editing mode is active.
        clsMaximieren.Tischlaenge = 50
        clsMaximieren.Tischhoehe = 50
        buttonMindestWidth = 50
        buttonMindestHeight = 50
        Einstellungen_zurueckstellen()
        pbVeraendern = True
        ' The panel colour marks that the table panel is now in edit mode.
        pnlTisch.BackColor = System.Drawing.Color.FromKnownColor(KnownColor.InactiveCaptionText)
        Groupbox3_bearbeiten(False)
        pbLoeschen = False
        Loeschen = False
        Raum_Loeschen = False

    End Sub

    Private Sub btnChip_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles btnChip.Click

        ' All of the chip button's work is delegated to TischRetour.
        TischRetour()

    End Sub

    Private Sub btnZimmer_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles btnZimmer.Click

        ' Resets the cancel button's colour, in case the merge-undo mode had changed it.
        btnAufheben.ForeColor = Color.Aqua
        Zuordnungsbuttons_zurueckstellen()
        ' cmdAbbrechen_Click runs in both branches; only the merge-undo mode also disables the
        ' buttons afterwards.
        If Tischzusammenaufheben Then
            Me.cmdAbbrechen_Click(sender, e)
            Buttons_enablen(False)
        Else
            Me.cmdAbbrechen_Click(sender, e)
        End If
        btnInfo.BackColor = Color.LightSteelBlue
        Stammgast_info = False
        ' Passes the letter marker "Z" instead of a number, so the receiver can tell this button
        ' apart from the "F" and "K" buttons.
        Tischnummer_uebergeben("Z")
        ' Both branches close the form, so the waiter-lock setting makes no difference here.
        If mitKellnerschloss = True Then
            Me.Close()
        Else
            Me.Close()
        End If

    End Sub


    Private Sub btnFunktionen_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles btnFunktionen.Click

        btnAufheben.ForeColor = Color.Aqua
        ' Tischnummer_ermitteln runs both before and after the cancel step, so the table number is
        ' read again after cmdAbbrechen_Click has run.
        Tischnummer_ermitteln()
        Zuordnungsbuttons_zurueckstellen()
        If Tischzusammenaufheben Then
            Me.cmdAbbrechen_Click(sender, e)
            Buttons_enablen(False)
        Else
            Me.cmdAbbrechen_Click(sender, e)
        End If
        btnInfo.BackColor = Color.LightSteelBlue
        Stammgast_info = False

        Tischnummer_ermitteln()
        Tischnummer_uebergeben("F")
        ' Stops the occupied-tables timer and clears its comparison value before the form closes.
        timerBelegteTische.Enabled = False
        vglbelegteTischeDT = 0
        If mitKellnerschloss = True Then
            ' nur Formular schließen
            Me.Close()
        Else
            ' Without the waiter lock, the focus on occupied tables, the panel and the number-pad
            ' caption are reset first, so the form is left in its closed-pad state.
            belegteTisch_fokusieren(False)
            Panel_loeschen(True)
            btnZiffernblock.Text = clsTrans.TransText(1039)
            Me.Close()
        End If
    End Sub


    Private Sub btnKartei_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles btnKartei.Click

        btnAufheben.ForeColor = Color.Aqua
        Zuordnungsbuttons_zurueckstellen()
        ' Here the table number is determined after the assignment buttons are reset and before
        ' the cancel step, and it is read only once.
        Tischnummer_ermitteln()
        If Tischzusammenaufheben Then
            Me.cmdAbbrechen_Click(sender, e)
            Buttons_enablen(False)
        Else
            Me.cmdAbbrechen_Click(sender, e)
        End If
        btnInfo.BackColor = Color.LightSteelBlue
        Stammgast_info = False
        ' The "K" marker is passed before the close branch, so it is handed over whichever way the
        ' form closes.
        Tischnummer_uebergeben("K")

        If mitKellnerschloss = True Then
            Me.Close()
        Else
            belegteTisch_fokusieren(False)
            Panel_loeschen(True)
            btnZiffernblock.Text = clsTrans.TransText(1039)
            Me.Close()
        End If

    End Sub

    Private Sub btnRAUMbenennen_Click(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) Handles btnRAUMbenennen.Click

        Dim btn As Windows.Forms.Control

        Einstellungen_zurueckstellen()
        ' The room panel goes back to its stored position pnlRaumL/pnlRaumT rather than to the
        ' table panel's position.
        pnlRaum.Left = pnlRaumL
        pnlRaum.Top = pnlRaumT
        Raumumbenennen = True
        pnlRaum.BackColor = Color.FromKnownColor(KnownColor.InactiveCaptionText)

        Groupbox1_bearbeiten(False)
        Raum_Loeschen = False

        ' Only when room numbers are restricted are the rooms disabled and the room buttons
        ' rebuilt, and the original room is then highlighted.
        If Raumnummern_eingeschraenkt Then
            Zimmer_disablen()
            CreateRaum(True)

            ' Searches the form's top-level controls for the first button whose Tag equals
            ' origRaumnummer, shows it black on white, and stops at that match.
            For Each btn In Me.Controls
                If TypeOf btn Is Button Then
                    ' Buttons starting with "Raum" need a numeric Tag for CInt.
                    If btn.Name.StartsWith("Raum", StringComparison.Ordinal) Then
                        If CInt(btn.Tag) = origRaumnummer Then
                            btn.ForeColor = Color.Black
                            btn.BackColor = Color.White
                            Exit For
                        End If
                    End If
                End If
            Next btn

        End If

    End Sub

    Private Sub btnTE0_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles btnTE0.Click

        ' Each digit button passes its own digit to Ziffern_eingeben, which handles all input and
        ' decimal places.
        Ziffern_eingeben(0)

    End Sub


    Private Sub btnTEKomma_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) Handles btnTEKomma.Click

        ' The separator key sends "." in the Swiss culture and "," otherwise, matching the zero
        ' text the field is reset to.
        If Kultur_Schweiz Then
            Ziffern_eingeben(".")
        Else
            Ziffern_eingeben(",")
        End If
        ' Gives focus back to the pad panel after the separator is entered.
        pnlNummernblock.Focus()

    End Sub


    Private Sub btnTE1_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles btnTE1.Click

        Ziffern_eingeben(1)

    End Sub


    Private Sub btnTE2_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles btnTE2.Click

        Ziffern_eingeben(2)

    End Sub


    Private Sub btnTE3_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles btnTE3.Click

        Ziffern_eingeben(3)

    End Sub


    Private Sub btnTE4_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles btnTE4.Click

        Ziffern_eingeben(4)

    End Sub


    Private Sub btnTE5_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles btnTE5.Click

        Ziffern_eingeben(5)

    End Sub


    Private Sub btnTE6_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles btnTE6.Click

        Ziffern_eingeben(6)

    End Sub


    Private Sub btnTE7_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles btnTE7.Click

        Ziffern_eingeben(7)

    End Sub


    Private Sub btnTE8_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles btnTE8.Click

        Ziffern_eingeben(8)

    End Sub


    Private Sub btnTE9_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) Handles btnTE9.Click

        Ziffern_eingeben(9)

    End Sub


    Private Sub btnTEloeschen_Click(ByVal sender As System.Object, _
                                    ByVal e As System.EventArgs) Handles btnTEloeschen.Click

        ' Clears the decimal-entry state and re-enables the separator key, so a new number can be
        ' typed from the start.
        ErsteNachkommastelle = False
        ZweiteNachkommastelle = False
        Kommabereitsgedrueckt = False
        Nummerneingabe_sperren = False
        btnTEKomma.Enabled = True
        If Kultur_Schweiz Then
            ' The field is reset to zero written with the culture's separator, the same text
            ' btnTEok_Click treats as no entry.
            txtTischeingabe.Text = "0.00"
        Else
            txtTischeingabe.Text = "0,00"
        End If
        txtTischeingabe.Focus()

    End Sub


    Private Sub btnZiffernblock_Click(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) Handles btnZiffernblock.Click
        Zuordnungsbuttons_zurueckstellen()
        ' Toggles the number pad: when it is hidden it opens with a fresh entry state, and when it
        ' is shown it is closed and cancelled.
        If pnlNummernblock.Visible = False Then
            lstbPseudotische.Visible = False
            ' Hides the pseudo-table list and the comma tables so they do not overlap the pad,
            ' which is placed at pnlTisch's position.
            Kommatische_unsichtbar()
            If Tischzusammenaufheben Then
                Me.cmdAbbrechen_Click(sender, e)
                Buttons_enablen(False)
            Else
                Me.cmdAbbrechen_Click(sender, e)
            End If
            btnAufheben.ForeColor = Color.Aqua

            pnlNummernblock.Left = pnlTisch.Left
            pnlNummernblock.Top = pnlTisch.Top
            ' Same reset as btnTEloeschen_Click, and the separator key also gets the culture's
            ' symbol as its caption.
            ErsteNachkommastelle = False
            ZweiteNachkommastelle = False
            Kommabereitsgedrueckt = False
            Nummerneingabe_sperren = False
            btnTEKomma.Enabled = True
            If Kultur_Schweiz Then
                txtTischeingabe.Text = "0.00"
                btnTEKomma.Text = "."
            Else
                txtTischeingabe.Text = "0,00"
                btnTEKomma.Text = ","
            End If

            btnZiffernblock.Text = clsTrans.TransText(1058).Trim
            ' Builds the occupied-table buttons and starts at panel 1, then shows the operator's
            ' name on the pad.
            Belegtetischbuttons_erzeugen()
            aktbelegterTischpanel = 1
            lblBedienerbel.Text = lblBediener.Text
            lblBedienerbel.Visible = True

            pnlNummernblock.Visible = True

            Panel_loeschen(False)
            txtTischeingabe.Focus()
        Else
            ' A second press closes the pad, hides the operator label and restores the button's
            ' caption 1039.
            Me.cmdAbbrechen_Click(sender, e)
            Panel_loeschen(True)
            lblBedienerbel.Visible = False
            btnZiffernblock.Text = clsTrans.TransText(1039)
        End If

    End Sub


    Private Sub btnTEok_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles btnTEok.Click

        Dim Tischnummer As Double
        Dim kommatisch As String
        Dim Nothilfe As String

        ' The two branches differ only in the separator they expect; a blank field is first set to
        ' zero so it counts as no entry.
        If Kultur_Schweiz Then
            If txtTischeingabe.Text = "" Then
                txtTischeingabe.Text = "0.00"
            End If
            If txtTischeingabe.Text <> "0.00" Then
                ' Any entry that starts with "0." (or "0," below), i.e. a number below 1 such as
                ' "0.50", clears the field and aborts.
                If txtTischeingabe.Text.StartsWith("0.", StringComparison.Ordinal) Then
                    btnTEloeschen_Click(sender, e)
                    Exit Sub
                End If
                ' The trimmed text goes to the Double by implicit conversion, the same
                ' culture-dependent parse that CDbl uses in the other branch.
                Tischnummer = Trim(txtTischeingabe.Text)

                Tischnummer_uebergeben(Tischnummer)


                ' Trim turns the Double back into text, so "12,00" becomes "12" and "12,50"
                ' becomes "12,5"; a number found as a guest gets bill carrier 0.
                If Tischnummer_alsGastvorhanden(Trim(Tischnummer)) = True Then
                    Rechnungstraeger_uebergeben(0)

                ElseIf Tischnummer_alsZimmervorhanden(Trim(Tischnummer)) = True Then
                    kommatisch = Trim(Tischnummer)
                    ' The "." is found only if the culture's number format writes it; with "12.5"
                    ' the full number is passed first, then "12", the part before the separator.
                    If kommatisch.IndexOf(".") <> -1 Then
                        Rechnungstraeger_uebergeben(Tischnummer)
                        Dim c As Integer = kommatisch.IndexOf(".")
                        kommatisch = kommatisch.Substring(0, c)
                        Rechnungstraeger_uebergeben(kommatisch)

                    Else
                        Rechnungstraeger_uebergeben(Tischnummer)
                    End If

                Else
                    ' Builds the button dataset before Tischnr_Zimmerauslesen reads the room for
                    ' the number; a result of "0" is passed on as carrier 0.
                    ButtonDataset_erstellen(0, 13)
                    Nothilfe = Trim(Tischnr_Zimmerauslesen(Tischnummer))
                    If Nothilfe = "0" Then
                        Rechnungstraeger_uebergeben(0)
                    Else
                        Rechnungstraeger_uebergeben(Nothilfe)
                    End If
                End If
                ' After a carrier is chosen, the pad is closed and its caption restored, and the
                ' form closes whichever way the waiter-lock branch goes.
                Panel_loeschen(True)
                lblBedienerbel.Visible = False
                btnZiffernblock.Text = clsTrans.TransText(1039)
                Me.cmdAbbrechen_Click(sender, e)
                ' With the waiter lock, cancel runs a second time before the form closes.
                If mitKellnerschloss Then
                    Me.cmdAbbrechen_Click(sender, e)
                    Me.Close()
                Else
                    Me.Close()
                End If
            Else
                ' An entry of exactly zero keeps the pad open and just returns focus to the field.
                txtTischeingabe.Focus()
            End If
        Else
            If txtTischeingabe.Text = "" Then
                txtTischeingabe.Text = "0,00"
            End If
            If txtTischeingabe.Text <> "0,00" Then
                ' Same rule as the Swiss branch, with "," as the separator: for example "0,75" is
                ' cleared and nothing is passed.
                If txtTischeingabe.Text.StartsWith("0,", StringComparison.Ordinal) Then
                    btnTEloeschen_Click(sender, e)
                    Exit Sub
                End If
                ' "12,00" parses to 12, so the later search for "," fails and the plain number is
                ' passed as the carrier.
                Tischnummer = CDbl(Trim(txtTischeingabe.Text))

                Tischnummer_uebergeben(Tischnummer)


                If Tischnummer_alsGastvorhanden(Trim(Tischnummer)) Then
                    Rechnungstraeger_uebergeben(0)

                ElseIf Tischnummer_alsZimmervorhanden(Trim(Tischnummer)) Then
                    kommatisch = Trim(Tischnummer)

                    ' For "12,5" the carrier is first 12.5 and then "12"; both calls happen one
                    ' after the other.
                    If kommatisch.IndexOf(",") <> -1 Then
                        Rechnungstraeger_uebergeben(Tischnummer)
                        Dim c As Integer = kommatisch.IndexOf(",")
                        kommatisch = kommatisch.Substring(0, c)
                        Rechnungstraeger_uebergeben(kommatisch)

                    Else
                        Rechnungstraeger_uebergeben(Tischnummer)
                    End If

                Else
                    ' If the number is neither a guest nor a room, the room is looked up by the
                    ' table number after the dataset is built.
                    ButtonDataset_erstellen(0, 13)
                    Nothilfe = Trim(Tischnr_Zimmerauslesen(Tischnummer))
                    If Nothilfe = "0" Then
                        Rechnungstraeger_uebergeben(0)
                    Else
                        Rechnungstraeger_uebergeben(Nothilfe)
                    End If
                End If
                Panel_loeschen(True)
                lblBedienerbel.Visible = False
                btnZiffernblock.Text = clsTrans.TransText(1039)
                Me.cmdAbbrechen_Click(sender, e)
                If mitKellnerschloss Then
                    Me.cmdAbbrechen_Click(sender, e)
                    Me.Close()
                Else
                    Me.Close()
                End If
            Else
                txtTischeingabe.Focus()
            End If
        End If

    End Sub

    Private Sub btnPseudotische_Click(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) Handles btnPseudotische.Click
        Zuordnungsbuttons_zurueckstellen()
        ' Toggles the pseudo-table list: it opens with the number pad and comma tables hidden and
        ' no row selected, and a second press only cancels.
        If lstbPseudotische.Visible = False Then
            Kommatische_unsichtbar()
            pnlNummernblock.Visible = False
            If Tischzusammenaufheben Then
                Me.cmdAbbrechen_Click(sender, e)
                Buttons_enablen(False)
            Else
                Me.cmdAbbrechen_Click(sender, e)
            End If
            btnAufheben.ForeColor = Color.Aqua
            lstbPseudotische.Left = pnlTisch.Left
            lstbPseudotische.Top = pnlTisch.Top
            lstbPseudotische.Visible = True
            ' Clears the selection so the previous pick does not count as a new choice.
            lstbPseudotische.ClearSelected()

        Else
            Me.cmdAbbrechen_Click(sender, e)
        End If
    End Sub


    Private Sub lstbPseudotische_Click(ByVal sender As Object, _
                                       ByVal e As System.EventArgs) Handles lstbPseudotische.Click

        Dim ThemaZahl As Double
        Dim Tischname As String
        Dim Rueckgabeindex As Integer
        Dim Listboxindex As Integer

        Rueckgabeindex = 0
        Listboxindex = lstbPseudotische.SelectedIndex
        ' A click outside any row gives index -1 and is ignored.
        If Listboxindex = -1 Then Exit Sub

        ' Walks alBelegte_Tische to the entry at the same position as the clicked row, e.g. row 2
        ' takes the third entry; if the list is shorter, ThemaZahl stays 0.
        If alBelegte_Tische.Count <> 0 Then
            For Each Tischname In alBelegte_Tische
                If Rueckgabeindex = Listboxindex Then
                    ThemaZahl = CDbl(Trim(Tischname))
                    Exit For
                End If
                Rueckgabeindex += 1
            Next Tischname
        End If
        ' Numbers above 10,000,000 are refused with a message box, the row is deselected and no
        ' number is passed.
        If ThemaZahl > 10000000 Then
            Dim TemaBest As New frmMessagebox(clsTrans.TransText(1534), clsTrans.TransText(1058).Trim, 4, 1)
            TemaBest.ShowDialog()
            lstbPseudotische.SetSelected(Listboxindex, False)
            Exit Sub
        End If
        Tischnummer_uebergeben(ThemaZahl)
        ' This flag lets the MouseUp handler close the form only after a valid row has been
        ' picked.
        ausListboxausgewaehlt = True
    End Sub


    Private Sub lstbPseudotische_MouseUp(ByVal sender As Object, ByVal e As Windows.Forms.MouseEventArgs) _
        Handles lstbPseudotische.MouseUp

        ' Closes the form only once the Click handler has set the flag; with the waiter lock,
        ' cancel runs first with new, empty event arguments.
        If ausListboxausgewaehlt Then
            If mitKellnerschloss Then
                Dim ea As New System.EventArgs
                Me.cmdAbbrechen_Click(sender, ea)
                Me.Close()
            Else
                Me.Close()
            End If
        End If

    End Sub

    Private Sub btnHauptraum_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) Handles btnHauptraum.Click
        Dim btn As Windows.Forms.Control

        ' Returns to the main room: the panel and the focus on occupied tables are cleared and the
        ' number-pad caption is restored.
        Panel_loeschen(True)
        belegteTisch_fokusieren(False)
        btnZiffernblock.Text = clsTrans.TransText(1039)

        ' Every top-level button whose name starts with "zimZ" goes back to black on pale green,
        ' which clears any room-button highlight.
        For Each btn In Me.Controls
            If TypeOf btn Is Button Then
                If btn.Name.StartsWith("zimZ", StringComparison.Ordinal) Then
                    btn.ForeColor = Color.Black
                    btn.BackColor = Color.PaleGreen
                End If
            End If
        Next btn
        AktuellerPanel.Visible = False
        ' Hides the current panel and resets the pressed-room state, so no room button counts as
        ' selected.
        aktuellgedrueckterZimmerbutton = 0
        Zimmernrgedrueckt = False

    End Sub

    Private Sub rdoRaumeinstellung_Click(ByVal sender As System.Object, _
                                         ByVal e As System.EventArgs) Handles rdoRaumeinstellung.Click

        ' Both radio handlers place the room panel over the table panel and mark it with the edit
        ' colour; they differ only in the mode text they pass to Raum_Bitmap_umstellen.
        Einstellungen_zurueckstellen()
        pnlRaum.Left = pnlTisch.Left
        pnlRaum.Top = pnlTisch.Top
        pnlRaum.BackColor = Color.FromKnownColor(KnownColor.InactiveCaptionText)

        Groupbox1_bearbeiten(False)
        Raum_Bitmap_umstellen("Bitmaps")
    End Sub

    Private Sub rdoBitmapeinstellung_Click(ByVal sender As System.Object, _
                                           ByVal e As System.EventArgs) Handles rdoBitmapeinstellung.Click

        Einstellungen_zurueckstellen()
        pnlRaum.Left = pnlTisch.Left
        pnlRaum.Top = pnlTisch.Top
        pnlRaum.BackColor = Color.FromKnownColor(KnownColor.InactiveCaptionText)
        Groupbox1_bearbeiten(False)
        Raum_Bitmap_umstellen("Raum")

    End Sub

    Private Sub btnZizu_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles btnZizu.Click

        btnAufheben.ForeColor = Color.Aqua
        ' Choosing a room assignment ends the table-merge undo and the room-assignment undo modes
        ' first.
        If Tischzusammenaufheben Then
            Tischzusammenaufheben = False
            Zimmerzuordnungaufheben = False
            Buttons_enablen(False)
        End If
        If lstbZimmerzuordnung.Visible Then
            ' If the list is showing the regular-guest view, it is rebuilt and the highlight moves
            ' from btnSgzu to btnZizu; if not, a second press cancels.
            If nurStammgaeste_anzeigen Then
                Me.cmdAbbrechen_Click(sender, e)
                ZimmerListbox_auslesen()
                lstbZimmerzuordnung.Left = pnlTisch.Left
                ' The list sits slightly above the table panel, shifted by 2 scaled by the
                ' vertical resolution factor, e.g. factor 1.5 gives CInt(3.0) = 3 pixels.
                lstbZimmerzuordnung.Top = pnlTisch.Top - CInt(2.0 * FaktorAufloesungY)
                btnSgzu.BackColor = Color.FromArgb(0, 78, 152)
                btnZizu.BackColor = Color.FromKnownColor(KnownColor.OrangeRed)
                lstbZimmerzuordnung.Visible = True
                lstbZimmerzuordnung.ClearSelected()
                Zimmerauf_Tischzuordnen = True
            Else
                btnZizu.BackColor = Color.OrangeRed
                Me.cmdAbbrechen_Click(sender, e)
            End If
        Else
            ' Opening from hidden leaves nurStammgaeste_anzeigen as it is and only marks btnZizu.
            Me.cmdAbbrechen_Click(sender, e)
            ZimmerListbox_auslesen()
            lstbZimmerzuordnung.Left = pnlTisch.Left
            lstbZimmerzuordnung.Top = pnlTisch.Top - CInt(2.0 * FaktorAufloesungY)
            btnZizu.BackColor = Color.FromKnownColor(KnownColor.OrangeRed)
            lstbZimmerzuordnung.Visible = True
            lstbZimmerzuordnung.ClearSelected()
            Zimmerauf_Tischzuordnen = True
        End If

    End Sub

    Private Sub btnSgzu_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles btnSgzu.Click

        btnAufheben.ForeColor = Color.Aqua
        If Tischzusammenaufheben Then
            Tischzusammenaufheben = False
            Zimmerzuordnungaufheben = False
            Buttons_enablen(False)
        End If

        If lstbZimmerzuordnung.Visible Then
            ' The mirror image of btnZizu_Click: if the list is visible in the other view, it
            ' switches to regular guests only; if it already shows them, the button colour is
            ' reset and the view is cancelled.
            If Not nurStammgaeste_anzeigen Then
                Me.cmdAbbrechen_Click(sender, e)
                nurStammgaeste_anzeigen = True
                ZimmerListbox_auslesen()
                lstbZimmerzuordnung.Left = pnlTisch.Left
                lstbZimmerzuordnung.Top = pnlTisch.Top - CInt(2.0 * FaktorAufloesungY)
                btnZizu.BackColor = Color.FromArgb(0, 78, 152)
                btnSgzu.BackColor = Color.FromKnownColor(KnownColor.OrangeRed)
                lstbZimmerzuordnung.Visible = True
                lstbZimmerzuordnung.ClearSelected()
                Zimmerauf_Tischzuordnen = True
            Else
                btnSgzu.BackColor = Color.FromArgb(0, 78, 152)
                Me.cmdAbbrechen_Click(sender, e)
            End If
        Else
            Me.cmdAbbrechen_Click(sender, e)
            ' Opening from hidden always switches to regular guests only before the list is read.
            nurStammgaeste_anzeigen = True
            ZimmerListbox_auslesen()
            lstbZimmerzuordnung.Left = pnlTisch.Left
            lstbZimmerzuordnung.Top = pnlTisch.Top - CInt(2.0 * FaktorAufloesungY)
            btnSgzu.BackColor = Color.FromKnownColor(KnownColor.OrangeRed)
            lstbZimmerzuordnung.Visible = True
            lstbZimmerzuordnung.ClearSelected()
            Zimmerauf_Tischzuordnen = True
        End If
    End Sub


    Private Sub btnZizuaufheben_Click(ByVal sender As System.Object, _
                                      ByVal e As System.EventArgs) Handles btnZizuaufheben.Click

        ' Ends the merge-undo mode and toggles room-assignment undo, then lets btnAufheben_Click
        ' act on the new state.
        If Tischzusammenaufheben Then
            Tischzusammenaufheben = False
        End If
        If Zimmerzuordnungaufheben Then
            Zimmerzuordnungaufheben = False
        Else
            Zimmerzuordnungaufheben = True
            ' The cancel button's colour is reset only when the undo mode is switched on.
            btnAufheben.ForeColor = Color.Aqua

        End If
        Me.btnAufheben_Click(sender, e)

    End Sub

    Private Sub ZimmerListbox_auslesen_alt()

        Dim Mydatensatz As String
        Dim Indexdifferenz As Integer
        Dim Listbreiteabziehen As Boolean
        Dim Mehrabzuziehen As Boolean
        Dim Laengenwert As Integer

        Listbreiteabziehen = False
        Mehrabzuziehen = False
        Zimmerzuordnung_einlesen()
        Me.Zimmerzo_einlesen()
        lstbZimmerzuordnung.Items.Clear()
        ' Chooses the font size from the longest entry: up to 10 characters uses 11, 11 to 12 uses
        ' 10, and longer uses 9, each scaled by FaktorAufloesungX.
        Laengenwert = groessteZimmertischlaenge()

        If Laengenwert <= 10 Then
            lstbZimmerzuordnung.Font = New Font("Arial", CInt(11 * FaktorAufloesungX), FontStyle.Regular)
        ElseIf Laengenwert >= 11 And Laengenwert <= 12 Then
            lstbZimmerzuordnung.Font = New Font("Arial", CInt(10 * FaktorAufloesungX), FontStyle.Regular)
        Else
            lstbZimmerzuordnung.Font = New Font("Arial", CInt(9 * FaktorAufloesungX), FontStyle.Regular)
        End If
        ' Pads each entry on the left; for example, with Laengenwert 10, "101" has difference 7
        ' and becomes 17 characters wide, and an entry with a separator gets 6 more.
        For Each Mydatensatz In alZimmer_oTisch
            Dim Zeichenlaenge As Integer = Mydatensatz.Length
            If Zeichenlaenge <= 12 Then
                Indexdifferenz = Laengenwert - Zeichenlaenge

                ' A zero difference is raised to 1; if the entry is as long as the longest one,
                ' Laengenwert is lowered by 1 for this entry only and restored below.
                If Indexdifferenz = 0 Then Indexdifferenz = 1
                If Zeichenlaenge = Laengenwert Then
                    Laengenwert = Laengenwert - 1
                    Listbreiteabziehen = True
                End If
                ' Entries of 9 to 12 characters get one space less padding.
                If Zeichenlaenge >= 9 And Zeichenlaenge <= 12 Then

                    Indexdifferenz = Indexdifferenz - 1
                End If

                If Kultur_Schweiz Then
                    If Mydatensatz.IndexOf(".") = -1 Then
                        Mydatensatz = Mydatensatz.PadLeft(Laengenwert + Indexdifferenz)
                    Else
                        Mydatensatz = Mydatensatz.PadLeft(Laengenwert + Indexdifferenz + 6)
                    End If
                Else
                    If Mydatensatz.IndexOf(",") = -1 Then
                        Mydatensatz = Mydatensatz.PadLeft(Laengenwert + Indexdifferenz)
                    Else
                        Mydatensatz = Mydatensatz.PadLeft(Laengenwert + Indexdifferenz + 6)
                    End If
                End If

                If Listbreiteabziehen Then
                    Listbreiteabziehen = False
                    Laengenwert = Laengenwert + 1
                End If
            Else
                ' Entries longer than 12 characters get 2 spaces less padding without a separator
                ' and 4 more with one.
                Indexdifferenz = Laengenwert - Zeichenlaenge
                If Indexdifferenz = 0 Then Indexdifferenz = 1
                If Zeichenlaenge = Laengenwert Then
                    Laengenwert = Laengenwert - 1
                    Listbreiteabziehen = True
                End If


                If Kultur_Schweiz Then
                    If Mydatensatz.IndexOf(".") = -1 Then
                        Mydatensatz = Mydatensatz.PadLeft(Laengenwert + Indexdifferenz - 2)
                    Else
                        Mydatensatz = Mydatensatz.PadLeft(Laengenwert + Indexdifferenz + 4)
                    End If
                Else
                    If Mydatensatz.IndexOf(",") = -1 Then
                        Mydatensatz = Mydatensatz.PadLeft(Laengenwert + Indexdifferenz - 2)
                    Else
                        Mydatensatz = Mydatensatz.PadLeft(Laengenwert + Indexdifferenz + 4)
                    End If
                End If

                If Listbreiteabziehen Then
                    Listbreiteabziehen = False
                    Laengenwert = Laengenwert + 1
                End If
            End If
            lstbZimmerzuordnung.Items.Add(Mydatensatz)
        Next
    End Sub

    Private Sub ZimmerListbox_auslesen()

        Dim Mydatensatz As String
        Dim Zimmer_oTisch As String
        Dim Indexvergleich_alterDatensatz As Integer
        Dim Zeichenlaenge As Integer
        Dim Indexdifferenz As Integer

        ' Resets the selected row, rebuilds the dataset and reads the room assignments before the
        ' list is filled again.
        lstZimmerindex = -1
        ButtonDataset_erstellen(0, 13)
        Zimmerzuordnung_einlesen()
        Zimmerzo_einlesen()
        lstbZimmerzuordnung.Items.Clear()
        lstbZimmerzuordnung.Font = New Font("Arial", CInt(9 * FaktorAufloesungX), FontStyle.Regular)
        Indexvergleich_alterDatensatz = 0
        ' The first pass only finds the length of the longest entry.
        For Each Mydatensatz In alZimmer_oTisch
            Zimmer_oTisch = Mydatensatz
            Zeichenlaenge = Zimmer_oTisch.Length()
            If Indexvergleich_alterDatensatz < Zeichenlaenge Then
                Indexvergleich_alterDatensatz = Zeichenlaenge
            End If
        Next
        For Each Mydatensatz In alZimmer_oTisch
            Zimmer_oTisch = Mydatensatz
            Dim Zimmername As String = Tischbelegung_Nameauslesen(Zimmer_oTisch)
            Zeichenlaenge = Zimmer_oTisch.Length()
            ' Pads each entry to twice the longest length minus its own length, so each missing
            ' character adds two spaces: with a longest length of 5, "12" gets PadLeft(8), six
            ' spaces.
            Indexdifferenz = Indexvergleich_alterDatensatz - Zeichenlaenge
            Zimmer_oTisch = Zimmer_oTisch.PadLeft(Indexdifferenz + Indexvergleich_alterDatensatz)
            ' Each row shows the padded room or table number followed by the occupant name that
            ' Tischbelegung_Nameauslesen reads for it.
            lstbZimmerzuordnung.Items.Add("" + Zimmer_oTisch + " " + Zimmername + "")
        Next

    End Sub


End Class
