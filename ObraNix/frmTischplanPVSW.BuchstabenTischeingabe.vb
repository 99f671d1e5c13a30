' Handles table-number entry for the table plan, lists room-to-table assignments, and pages
' through panels of occupied tables. Digits come from the on-screen keypad buttons or from
' keystrokes in txtTischeingabe, and all of them pass through Ziffern_eingeben. The OK handler
' parses that text, hands it on with Tischnummer_uebergeben, picks a billing carrier through
' Rechnungstraeger_uebergeben, and closes the form. Several form-level fields are shared across
' handlers: Kultur_Schweiz selects point or comma as the decimal separator, Kommabereitsgedrueckt
' and the decimal-place flags track entry state, lstZimmerindex holds the list selection, and
' aktbelegterTischpanel holds the panel currently shown.
Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

#Region "Zimmerzuordnung anzeigen"

    ''' <summary>
    ''' Writes one text line per room in alZimmer_Tisch to txtbAusgabe. The n-th room is paired by
    ''' position with the n-th entry of alZimmer_Tischnr, and that table entry is left-padded with
    ''' zeros to the width returned by Zimmerzuordnung_einlesen_spez.
    ''' </summary>
    Private Sub ZimmerListbox_auslesen_spez()

        Dim Index, ZielIndex As Integer
        Dim ZimmerName, ZimmerNr, ColumnString, TischEintrag As String
        Dim ZielLaenge, QuelleLaenge, Differenz As Integer

        ' ZielIndex is the 1-based position in alZimmer_Tischnr that belongs to the current room.
        ' Index counts positions while the inner loop scans.
        Index = 1
        ZielIndex = 1

        ' A value of -1 means no room row is selected in the list.
        lstZimmerindex = -1
        ButtonDataset_erstellen(BtrvAccessIxvaza.ButtonPos.RechnungstraegerNr, BtrvAccessIxvaza.ButtonPos.Gastlieste)

        ' ZielLaenge is the target width of the table column that the zero padding fills up to.
        ZielLaenge = Zimmerzuordnung_einlesen_spez()

        txtbAusgabe.Clear()
        txtbAusgabe.Font = New System.Drawing.Font("Arial", 12, System.Drawing.FontStyle.Regular)

        For Each ZimmerNr In alZimmer_Tisch
            ZimmerName = Tischbelegung_Nameauslesen_spez(CLng(ZimmerNr))
            Index = 1
            ' Walks the list up to position ZielIndex, since the loop reads entries only by
            ' enumeration.
            For Each TischEintrag In alZimmer_Tischnr
                If Index = ZielIndex Then
                    QuelleLaenge = TischEintrag.Length
                    ' Example: with ZielLaenge 4 and entry "12", Differenz is 2 and the column
                    ' becomes "0012". A difference of 0, a negative one, or one above 6 leaves the
                    ' entry unpadded.
                    Differenz = ZielLaenge - QuelleLaenge

                    If Differenz = 1 Then
                        ColumnString = "0" + TischEintrag
                    ElseIf Differenz = 2 Then
                        ColumnString = "00" + TischEintrag
                    ElseIf Differenz = 3 Then
                        ColumnString = "000" + TischEintrag
                    ElseIf Differenz = 4 Then
                        ColumnString = "0000" + TischEintrag
                    ElseIf Differenz = 5 Then
                        ColumnString = "00000" + TischEintrag
                    ElseIf Differenz = 6 Then
                        ColumnString = "000000" + TischEintrag
                    Else
                        ColumnString = TischEintrag
                    End If

                    ' Advances the target so the next room takes the next table entry, and stops
                    ' the scan at once.
                    ZielIndex = ZielIndex + 1
                    Exit For
                End If
                Index = Index + 1
            Next

            ' A room with an empty name is left out of the output. ZielIndex has already advanced,
            ' so the positional pairing of later rooms stays intact.
            If ZimmerName = "" Then
                Continue For
            End If

            ' The unprefixed marker "keindsvorhanden" prints the row with no category tag and a
            ' blank name.
            If ZimmerName = "keindsvorhanden" Then
                ZimmerName = ""
                txtbAusgabe.AppendText("Tisch:  " + ColumnString + "          " + ZimmerNr + "   " + ZimmerName + "")
                txtbAusgabe.AppendText("" + Environment.NewLine + "")
            Else
                ' Any other name carries a one-character prefix that Remove(0, 1) strips. "S"
                ' gives the "SG" tag and any other first character gives "ZI". The marker is
                ' blanked again after stripping.
                If ZimmerName.StartsWith("S") Then
                    ZimmerName = ZimmerName.Remove(0, 1)
                    If ZimmerName = "keindsvorhanden" Then
                        ZimmerName = ""
                    End If
                    txtbAusgabe.AppendText("Tisch:  " + ColumnString + "   SG  " + ZimmerNr + "   " + ZimmerName + "")
                    txtbAusgabe.AppendText("" + Environment.NewLine + "")
                Else
                    ZimmerName = ZimmerName.Remove(0, 1)
                    If ZimmerName = "keindsvorhanden" Then
                        ZimmerName = ""
                    End If
                    txtbAusgabe.AppendText("Tisch:  " + ColumnString + "   ZI    " + ZimmerNr + "   " + ZimmerName + "")
                    txtbAusgabe.AppendText("" + Environment.NewLine + "")
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' Fills lstbZimmerzuordnung with one item per entry of alZimmer_oTisch, made of the
    ''' right-aligned number and its name. It then scrolls so that the item at lstIndex + 12 is in
    ''' view without leaving it selected.
    ''' </summary>
    Private Sub ZimmerListbox_auslesen(ByVal lstIndex As Integer)

        Dim i, groessteindex As Integer
        Dim Listeneintrag, ZimmerName As String
        Dim ListLaenge As Integer

        lstZimmerindex = -1
        ButtonDataset_erstellen(BtrvAccessIxvaza.ButtonPos.RechnungstraegerNr, BtrvAccessIxvaza.ButtonPos.Menuetasten)
        ' Both readers run before the list is rebuilt from alZimmer_oTisch.
        Zimmerzuordnung_einlesen()
        Zimmerzo_einlesen()
        lstbZimmerzuordnung.Items.Clear()
        ' The font size scales with FaktorAufloesungX, so the list grows with the screen
        ' resolution factor.
        lstbZimmerzuordnung.Font = New System.Drawing.Font("Arial", CInt(FaktorAufloesungX * 9), System.Drawing.FontStyle.Regular)

        groessteindex = 0

        ' The first pass only finds the longest entry, which the second pass needs for alignment.
        For Each Listeneintrag In alZimmer_oTisch
            ListLaenge = Listeneintrag.Length
            If groessteindex < ListLaenge Then
                groessteindex = ListLaenge
            End If
        Next

        For Each Listeneintrag In alZimmer_oTisch
            ZimmerName = Tischbelegung_Nameauslesen(CLng(Listeneintrag))
            ListLaenge = Listeneintrag.Length
            i = groessteindex - ListLaenge
            ' The total width is 2 * longest - own length. Example: if the longest entry has 4
            ' characters, "12" pads to width 6 and "1234" to width 4.
            Listeneintrag = Listeneintrag.PadLeft(i + groessteindex)

            lstbZimmerzuordnung.Items.Add("" + Listeneintrag + " " + ZimmerName + "")
        Next

        If lstbZimmerzuordnung.Items.Count <> 0 Then
            ' Setting SelectedIndex scrolls that item into view, and ClearSelected then removes
            ' the highlight. When lstIndex + 12 would reach past the end, lstIndex becomes Count -
            ' 13, which puts the index on the last item. Example: 20 items and lstIndex 10 give
            ' lstIndex 7 and index 19. The index stays valid even when there are fewer than 13
            ' items.
            If lstbZimmerzuordnung.Items.Count <= (lstIndex + 12) Then
                lstIndex = lstbZimmerzuordnung.Items.Count - 13
            End If
            lstbZimmerzuordnung.SelectedIndex = lstIndex + 12
            lstbZimmerzuordnung.ClearSelected()
        End If
    End Sub

    ''' <summary>
    ''' Returns the length of the longest entry in alZimmer_oTisch, clamped to the range 8 to 14.
    ''' Example: 5 gives 8, 20 gives 14, and 14 stays 14. An empty list yields 0 and therefore 8.
    ''' </summary>
    Private Function groessteZimmertischlaenge() As Integer

        Dim i As Integer
        Dim Listeneintrag As String

        i = 0

        For Each Listeneintrag In alZimmer_oTisch
            If (i = 0) Then
                i = Listeneintrag.Length
            ElseIf Listeneintrag.Length > i Then
                i = Listeneintrag.Length
            End If
        Next

        If (i <= 8) Then
            i = 8
        ElseIf (i >= 15) Then
            i = 14
        End If

        groessteZimmertischlaenge = i

        Return groessteZimmertischlaenge
    End Function


    ''' <summary>
    ''' Toggles the selection. Releasing the mouse on the already selected row clears it and resets
    ''' lstZimmerindex to -1, while any other row becomes the selection.
    ''' </summary>
    Private Sub lstbZimmerzuordnung_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
                                            Handles lstbZimmerzuordnung.MouseUp

        Dim index As Integer

        index = Me.lstbZimmerzuordnung.SelectedIndex

        If (index = -1) Then
            Exit Sub
        End If

        If (lstZimmerindex = -1) Then
            lstZimmerindex = index
        Else
            If (lstZimmerindex = index) Then
                lstbZimmerzuordnung.ClearSelected()
                lstZimmerindex = -1
            Else
                lstZimmerindex = index
            End If
        End If

    End Sub

    ''' <summary>
    ''' Pages forward through the controls named "paBT" plus a number. It shows and raises the panel
    ''' numbered aktbelegterTischpanel + 1 and advances the counter. When no such panel exists,
    ''' nothing changes, so paging stops at the last panel.
    ''' </summary>
    Private Sub btnbelTischevor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnbelTischevor.Click

        'Belegte Tische vorblättern
        Dim ctrl As Control
        Dim Anz As Integer
        Dim tm As Integer

        Anz = Anzahl_belegteTischpanels()

        For Each ctrl In Me.Controls
            If IsNothing(ctrl) Then
                Continue For
            End If

            If (Not ctrl.Name.StartsWith("paBT", StringComparison.Ordinal)) Then
                Continue For
            End If

            ' The text after the four-character prefix must convert to a number. Panel 0 is
            ' skipped, so the numbering counts from 1.
            tm = CInt(Trim(ctrl.Name.Substring(4)))

            If (tm = 0) Then
                Continue For
            End If

            If tm = aktbelegterTischpanel + 1 Then
                ctrl.Visible = True
                ctrl.BringToFront()
                aktbelegterTischpanel = aktbelegterTischpanel + 1
                Exit For
            End If

        Next

        txtTischeingabe.Focus()

    End Sub

    ''' <summary>
    ''' Pages back. It hides the panel currently shown and shows and raises the one numbered one
    ''' lower, and then decrements the counter.
    ''' </summary>
    Private Sub btnbelTischezurueck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnbelTischezurueck.Click

        'Belegte Tische zurückblättern
        Dim ctrl As Control
        Dim Anz As Integer
        Dim tm As Integer

        Anz = Anzahl_belegteTischpanels()

        For Each ctrl In Me.Controls

            If IsNothing(ctrl) Then
                Continue For
            End If

            If (Not ctrl.Name.StartsWith("paBT", StringComparison.Ordinal)) Then
                Continue For
            End If

            tm = CInt(Trim(ctrl.Name.Substring(4)))

            If (tm = 0) Then
                Continue For
            End If

            If tm = aktbelegterTischpanel Then
                ' Panel 1 is never hidden, so it remains visible underneath as the base page.
                If tm <> 1 Then
                    ctrl.Visible = False
                End If
            End If


            If tm = aktbelegterTischpanel - 1 Then
                ctrl.Visible = True
                ctrl.BringToFront()
                aktbelegterTischpanel = aktbelegterTischpanel - 1
                Exit For
            End If
        Next

        txtTischeingabe.Focus()

    End Sub

    ''' <summary>
    ''' Passes the letter as the table number. With mitKellnerschloss the form simply closes.
    ''' Otherwise it first resets the entry through cmdAbbrechen_Click, clears the panels, hides the
    ''' operator label and restores the keypad button caption from translated text 1039. The K, Z
    ''' and F buttons repeat this sequence with their own letter.
    ''' </summary>
    Private Sub btnC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnC.Click

        Tischnummer_uebergeben("C")

        If mitKellnerschloss = True Then
            Me.Close()
        Else
            cmdAbbrechen_Click(sender, e)
            Panel_loeschen(True)
            lblBedienerbel.Visible = False
            btnZiffernblock.Text = clsTransTischplan.clsTrans.TransText(1039)
            Me.Close()
        End If
    End Sub

    Private Sub btnK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnK.Click

        Tischnummer_uebergeben("K")

        If mitKellnerschloss = True Then
            Me.Close()
        Else
            cmdAbbrechen_Click(sender, e)
            Panel_loeschen(True)
            lblBedienerbel.Visible = False
            btnZiffernblock.Text = clsTransTischplan.clsTrans.TransText(1039)
            Me.Close()
        End If
    End Sub

    Private Sub btnZ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZ.Click

        Tischnummer_uebergeben("Z")

        If mitKellnerschloss = True Then
            Me.Close()
        Else
            cmdAbbrechen_Click(sender, e)
            Panel_loeschen(True)
            lblBedienerbel.Visible = False
            btnZiffernblock.Text = clsTransTischplan.clsTrans.TransText(1039)
            Me.Close()
        End If
    End Sub


    Private Sub btnF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnF.Click

        Tischnummer_uebergeben("F")

        If mitKellnerschloss = True Then
            Me.Close()
        Else
            cmdAbbrechen_Click(sender, e)
            Panel_loeschen(True)
            lblBedienerbel.Visible = False
            btnZiffernblock.Text = clsTransTischplan.clsTrans.TransText(1039)
            Me.Close()
        End If
    End Sub

    Private Sub btnS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnS.Click
        ' The S button shares the screenshot handler, so both print the form.
        btnScreenshot_Click(sender, e)
    End Sub

    Private Sub btnScreenshot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnScreenshot.Click

        PrintForm()

    End Sub

    ''' <summary>
    ''' Clears the entry. It resets every decimal-state flag, re-enables the separator button and
    ''' shows zero in the format of the active culture.
    ''' </summary>
    Private Sub btnTENC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTENC.Click

        ErsteNachkommastelle = False
        ZweiteNachkommastelle = False
        Kommabereitsgedrueckt = False
        Nummerneingabe_sperren = False
        btnTEKomma.Enabled = True

        If Kultur_Schweiz = True Then
            txtTischeingabe.Text = "0.00"
        Else
            txtTischeingabe.Text = "0,00"
        End If
        txtTischeingabe.Focus()

    End Sub


    Private Sub btnTEN7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTEN7.Click
        ' Each digit button only forwards its digit to Ziffern_eingeben, which owns the entry
        ' logic.
        Ziffern_eingeben(7)

    End Sub
    Private Sub btnTEN8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTEN8.Click
        Ziffern_eingeben(8)

    End Sub
    Private Sub btnTEN9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTEN9.Click
        Ziffern_eingeben(9)

    End Sub
    Private Sub btnTEN4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTEN4.Click
        Ziffern_eingeben(4)

    End Sub
    Private Sub btnTEN5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTEN5.Click
        Ziffern_eingeben(5)

    End Sub
    Private Sub btnTEN6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTEN6.Click
        Ziffern_eingeben(6)

    End Sub
    Private Sub btnTEN1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTEN1.Click
        Ziffern_eingeben(1)

    End Sub
    Private Sub btnTEN2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTEN2.Click
        Ziffern_eingeben(2)

    End Sub
    Private Sub btnTEN3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTEN3.Click
        Ziffern_eingeben(3)

    End Sub
    Private Sub btnTEN0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTEN0.Click
        Ziffern_eingeben(0)

    End Sub
    ''' <summary>
    ''' Enters the decimal separator of the active culture. Focus moves to the keypad panel rather
    ''' than the text box.
    ''' </summary>
    Private Sub btnTENK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTENK.Click

        If Kultur_Schweiz Then
            Ziffern_eingeben(".")
        Else
            Ziffern_eingeben(",")
        End If

        pnlNummernblock.Focus()

    End Sub

    ''' <summary>
    ''' Confirms the entry. The two branches are identical except for the separator they use.
    ''' </summary>
    Private Sub btnTENOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTENOK.Click

        Dim lInt As Integer
        Dim Nummer_au As Double
        Dim kopfetagen_au As String

        If Kultur_Schweiz = True Then

            ' Empty text counts as zero, and zero only returns focus without accepting anything.
            If txtTischeingabe.Text = "" Then
                txtTischeingabe.Text = "0.00"
            End If

            If txtTischeingabe.Text = "0.00" Then
                txtTischeingabe.Focus()
                Exit Sub
            End If

            ' Any value below 1, such as "0.50", is rejected through the delete handler instead of
            ' being accepted.
            If txtTischeingabe.Text.StartsWith("0.", StringComparison.Ordinal) Then
                btnTEloeschen_Click(sender, e)
                Exit Sub
            End If

            ' CDbl parses with the current culture, so the text separator has to match the system
            ' settings.
            Nummer_au = CDbl(Trim(txtTischeingabe.Text))

            Tischnummer_uebergeben(Nummer_au)

            ' A number known as a guest gets carrier 0. A room number is passed directly, and if
            ' it has a fractional part, its integer part is passed afterwards as well. Example:
            ' 12.5 passes 12.5 and then 12.
            If Tischnummer_alsGastvorhanden(Trim(CStr(Nummer_au))) Then
                Rechnungstraeger_uebergeben(0)
            ElseIf Tischnummer_alsZimmervorhanden(Trim(CStr(Nummer_au))) Then

                kopfetagen_au = Trim(CStr(Nummer_au))
                If kopfetagen_au.IndexOf(".") <> -1 Then
                    Rechnungstraeger_uebergeben(Nummer_au)
                    lInt = kopfetagen_au.IndexOf(".")
                    kopfetagen_au = kopfetagen_au.Substring(0, lInt)
                    Rechnungstraeger_uebergeben(CDbl(kopfetagen_au))
                Else
                    Rechnungstraeger_uebergeben(Nummer_au)
                End If

            Else
                ButtonDataset_erstellen(BtrvAccessIxvaza.ButtonPos.RechnungstraegerNr, BtrvAccessIxvaza.ButtonPos.Menuetasten)
                Dim ZimmerNummer_au As String

                ' Any other number is mapped to its room through Tischnr_Zimmerauslesen. CLng
                ' rounds the number first, and a result of "0" means no room, so carrier 0 is
                ' passed.
                ZimmerNummer_au = Trim(CStr(Tischnr_Zimmerauslesen(CLng(Nummer_au))))

                If ZimmerNummer_au = "0" Then
                    Rechnungstraeger_uebergeben(0)
                Else
                    Rechnungstraeger_uebergeben(CDbl(ZimmerNummer_au))
                End If

            End If

            ' Resets the entry, returns the info button to LightYellow and clears Stammgast_info.
            ' With mitKellnerschloss, cmdAbbrechen_Click runs a second time before the form
            ' closes.
            cmdAbbrechen_Click(sender, e)
            btnInfo.BackColor = Color.LightYellow
            Stammgast_info = False
            If mitKellnerschloss = True Then
                cmdAbbrechen_Click(sender, e)
                Me.Close()
            Else
                Me.Close()
            End If
        Else
            ' Same flow as the point branch, with comma as the separator.
            If txtTischeingabe.Text = "" Then
                txtTischeingabe.Text = "0,00"
            End If

            If txtTischeingabe.Text = "0,00" Then
                txtTischeingabe.Focus()
                Exit Sub
            End If

            If txtTischeingabe.Text.StartsWith("0,", StringComparison.Ordinal) Then
                btnTEloeschen_Click(sender, e)
                Exit Sub
            End If

            Nummer_au = CDbl(Trim(txtTischeingabe.Text))

            Tischnummer_uebergeben(Nummer_au)

            If Tischnummer_alsGastvorhanden(Trim(CStr(Nummer_au))) Then
                Rechnungstraeger_uebergeben(0)
            ElseIf Tischnummer_alsZimmervorhanden(Trim(CStr(Nummer_au))) Then

                kopfetagen_au = Trim(CStr(Nummer_au))
                If kopfetagen_au.IndexOf(",") <> -1 Then
                    Rechnungstraeger_uebergeben(Nummer_au)
                    lInt = kopfetagen_au.IndexOf(",")
                    kopfetagen_au = kopfetagen_au.Substring(0, lInt)
                    Rechnungstraeger_uebergeben(CDbl(kopfetagen_au))
                Else
                    Rechnungstraeger_uebergeben(Nummer_au)
                End If

            Else
                ButtonDataset_erstellen(BtrvAccessIxvaza.ButtonPos.RechnungstraegerNr, BtrvAccessIxvaza.ButtonPos.Menuetasten)
                Dim ZimmerNummer As String

                ZimmerNummer = Trim(CStr(Tischnr_Zimmerauslesen(CLng(Nummer_au))))

                If ZimmerNummer = "0" Then
                    Rechnungstraeger_uebergeben(0)
                Else
                    Rechnungstraeger_uebergeben(CDbl(ZimmerNummer))
                End If

            End If

            cmdAbbrechen_Click(sender, e)
            btnInfo.BackColor = Color.LightYellow
            Stammgast_info = False

            If mitKellnerschloss = True Then
                cmdAbbrechen_Click(sender, e)
                Me.Close()
            Else
                Me.Close()
            End If
        End If

    End Sub

    Private Sub txtTischeingabe_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
                Handles txtTischeingabe.KeyPress

        Dim LaufIndex As Integer
        Dim ZeichenIndex As Integer

        ' Enter and Escape trigger their actions but do not leave the handler. Both then fail the
        ' digit check below and are swallowed.
        If Asc(e.KeyChar) = Keys.Enter Then
            btnTENOK_Click(sender, New System.EventArgs)
        End If

        If (Asc(e.KeyChar) = Keys.Escape) Then
            If btnBeenden.Visible = True Then
                btnBeenden_Click(sender, New System.EventArgs)
            End If
        End If

        ' Backspace does not delete one character. It resets the whole entry to zero and
        ' re-enables the separator button.
        If e.KeyChar = vbBack Then
            If Kultur_Schweiz = True Then
                txtTischeingabe.Text = "0.00"
            Else
                txtTischeingabe.Text = "0,00"
            End If
            txtTischeingabe.Focus()

            ErsteNachkommastelle = False
            ZweiteNachkommastelle = False
            Nummerneingabe_sperren = False
            btnTEKomma.Enabled = True

            Exit Sub
        End If

        ' Only one separator is accepted per entry: Kommabereitsgedrueckt rejects a second one.
        ' All other non-digit keys are discarded.
        If Kultur_Schweiz = True Then
            If e.KeyChar = "."c Then
                If Kommabereitsgedrueckt = False Then
                    Kommabereitsgedrueckt = True
                Else
                    e.Handled = True
                    txtTischeingabe.Focus()
                    Exit Sub
                End If
            ElseIf Char.IsNumber(e.KeyChar) = False Then
                e.Handled = True
                txtTischeingabe.Focus()
                Exit Sub
            End If
        Else
            If e.KeyChar = ","c Then
                If Kommabereitsgedrueckt = False Then
                    Kommabereitsgedrueckt = True
                Else
                    e.Handled = True
                    txtTischeingabe.Focus()
                    Exit Sub
                End If
            ElseIf Char.IsNumber(e.KeyChar) = False Then
                e.Handled = True
                txtTischeingabe.Focus()
                Exit Sub
            End If
        End If

        LaufIndex = 0

        ' Maps the characters '0' through '9' to 0 through 9. A character that reaches this point
        ' without being a digit ends with LaufIndex 10 and is sent as the separator. Example: '3'
        ' gives 3 and ',' gives 10.
        For ZeichenIndex = Asc("0") To Asc("9")

            If e.KeyChar = ChrW(ZeichenIndex) Then
                Exit For
            End If

            LaufIndex = LaufIndex + 1
        Next

        If LaufIndex = 10 Then
            If Kultur_Schweiz = True Then
                Ziffern_eingeben(".")
            Else
                Ziffern_eingeben(",")
            End If
        Else
            Ziffern_eingeben(LaufIndex)
        End If

        ' Marking the key handled stops the TextBox from inserting it itself, so the text changes
        ' only through Ziffern_eingeben.
        e.Handled = True
        txtTischeingabe.Focus()

    End Sub

    Private Sub txtTischeingabe_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
                Handles txtTischeingabe.GotFocus

        ' Selecting all the text on focus makes the next input replace the shown value.
        txtTischeingabe.SelectAll()

    End Sub

    ''' <summary>
    ''' Toggles Stammgast_info. The button turns OrangeRed when it is on and SteelBlue when it is
    ''' off, and a confirmed entry in the OK handler later sets it to LightYellow and turns it off.
    ''' </summary>
    Private Sub btnInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInfo.Click

        If Stammgast_info = False Then
            Stammgast_info = True
            btnInfo.BackColor = Color.FromKnownColor(System.Drawing.KnownColor.OrangeRed)
        Else
            Stammgast_info = False
            btnInfo.BackColor = Color.SteelBlue
        End If
        txtTischeingabe.Focus()
    End Sub

#End Region


End Class
