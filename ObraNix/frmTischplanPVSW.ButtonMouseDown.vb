' Handles a mouse press on a table button of the seating plan and picks one action from the form's
' mode flags: copying table settings, editing table properties, deleting, colouring, assigning a
' room, splitting a table into separator sub-tables, moving or resizing, or selecting a table.
' Most branches start from the table number taken from the button's Tag. They rely on shared form
' state such as dtAllgemein, origBackColor, origForecolor, Komma_Tischname and the mode flags, and
' on helpers that read or change table and room data. When no edit mode is active, the button's
' colours are stored and its highlight is toggled first, and many branches restore those colours
' when they refuse a click. An exception inside the Try is logged and shown,
' Tischnummer_uebergeben receives "Fehler", and the form closes.
Imports System.Data.SqlTypes
Imports Pervasive.Data.SqlClient

Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

#Region "Events"
    ''' <summary>
    ''' The If/ElseIf chain sets the priority between modes: only the first matching flag acts. So
    ''' copy mode wins over Tischnummer, deleting and colouring, and the last Else covers room
    ''' assignment, splitting, moving, resizing and normal selection in that order.
    ''' </summary>
    Private Sub Button_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim sKomma_Test As String
        ' Kommapos starts at 0, the default for Integer, and only changes when a separator search
        ' runs; the selection step further down treats 0 as the plain table-number case.
        Dim Kommapos As Integer
        Dim sBuch_therapeuten As String

        Dim wButtonTisch As Button
        Dim herkunftTisch As String
        ' Becomes True only in room-assignment mode when no room is selected and the button text
        ' contains "/"; that case then takes the path that removes an existing assignment.
        Dim keinezugeordneteTischnummer As Boolean = False

        wButtonTisch = CType(sender, Button)

        ' The highlight toggle runs only with every edit flag off: a white button turns yellow,
        ' any other colour turns white, both with black text. The colours are stored before the
        ' change so that later branches can undo the toggle when they reject the click.
        If TischEinstellungenKopieren = False And TischKopieren = False And Tischnummer = False And Einfaerben = False And Tisch_Komma = False And Winkel = False And Buttons_veraendern = False And Einfaerben_beginn = False Then
            origBackColor = wButtonTisch.BackColor
            origForecolor = wButtonTisch.ForeColor

            If wButtonTisch.BackColor.Equals(System.Drawing.Color.White) Then
                wButtonTisch.BackColor = System.Drawing.Color.Yellow
                wButtonTisch.ForeColor = System.Drawing.Color.Black
            Else
                wButtonTisch.BackColor = System.Drawing.Color.White
                wButtonTisch.ForeColor = System.Drawing.Color.Black
            End If

        End If
        ' Many branches later convert herkunftTisch with CType to Long, so a Tag whose text is not
        ' numeric raises an exception, which the Catch reports before closing the form.
        herkunftTisch = ButtonTag_Bezeichnungauslesen(Trim(CType(wButtonTisch.Tag, String)))
        ' This call runs outside the Try block, so an exception from it is not handled by the
        ' Catch below.
        ButtonDataset_erstellen(0, 13)
        Try
            Dim hfarbe As System.Drawing.Color
            Dim iForeColorFarbe As Integer
            Dim sFont As String
            Dim lTischnummer As Long

            ' TischKopieren is set before the separator check. The next click therefore goes to
            ' the apply branch below, even if this click exits there.
            If TischEinstellungenKopieren = True And TischKopieren = False Then
                ' An occupied table cannot be the copy source. This exit comes before
                ' TischKopieren is set, so the next click is again treated as picking a source.
                If Tisch_belegt(herkunftTisch) = True Then
                    Exit Sub
                End If
                TischKopieren = True ' Kopieren aktivieren

                ' The dialog is kept in clsCopyProperty.frmProp rather than in a local variable,
                ' so the apply branch on a later click can call EinstellungenUebernehmen on the
                ' same instance.
                clsCopyProperty.frmProp = New frmProperty

                Dim wButton As Button
                Dim sTag As String
                Dim herkunftBackColor As Integer
                Dim herkunftForeColor As Integer
                Dim herkunftFont As String
                Dim herkunftFontSize As Single
                Dim herkunftLabel As String
                Dim sBuch_TischButton As Integer

                wButton = CType(sender, Button)

                ' A non-zero result from Tischnr_Zimmerauslesen means the table has a room
                ' assignment. That case opens the dialog through Show_TischmitZuordnung with the
                ' Tag only. Otherwise SetEinstellungen also receives the label, the TischButton
                ' value and AlleTischnummern.
                If Tischnr_Zimmerauslesen(CType(herkunftTisch, Long)) <> 0 Then
                    'Zimmerzugeordnet
                    sTag = Trim(CType(wButton.Tag, String))

                    ' The FromArgb/ToArgb round trip turns the colour into a signed 32-bit ARGB
                    ' integer, the form the dialog methods take; Color.White, for example, gives
                    ' -1.
                    hfarbe = System.Drawing.Color.FromArgb(wButton.BackColor.ToArgb())
                    herkunftBackColor = hfarbe.ToArgb
                    hfarbe = wButton.ForeColor

                    herkunftForeColor = System.Drawing.Color.FromArgb(hfarbe.ToArgb()).ToArgb()
                    herkunftFont = wButton.Font.Name
                    ' The displayed font size is divided by FaktorAufloesungX before it goes to
                    ' the dialog; a 12-point font with a factor of 1.5 is passed as 8.
                    herkunftFontSize = wButton.Font.Size / FaktorAufloesungX

                    ' The dialog is placed at a fixed offset from the form's corner, scaled by
                    ' clsFaktor, with other offsets when clsMaximieren.POSmax is set. With FaktorX
                    ' 1.25, 398 * 1.25 = 497.5, and CInt rounds it to the even value 498.
                    If Not clsMaximieren.POSmax Then
                        clsCopyProperty.frmProp.Left = Me.Left + CInt(398 * clsFaktor.FaktorX)
                        clsCopyProperty.frmProp.Top = Me.Top + CInt(156 * clsFaktor.FaktorY)
                    Else
                        clsCopyProperty.frmProp.Left = Me.Left + CInt(395 * clsFaktor.FaktorX)
                        clsCopyProperty.frmProp.Top = Me.Top + CInt(135 * clsFaktor.FaktorY)
                    End If
                    ' The same back colour is passed for both colour parameters.
                    clsCopyProperty.frmProp.Show_TischmitZuordnung(wButton.Width, wButton.Height, herkunftBackColor, herkunftBackColor, sTag, herkunftForeColor, herkunftFont, herkunftFontSize)
                Else
                    'keine Zimmerzuordnung
                    sTag = Trim(CType(wButton.Tag, String))


                    ' Suche nach Komma im Text
                    If Kultur_Schweiz Then
                        ' With Kultur_Schweiz the separator searched for is "." instead of ",". A
                        ' Tag that contains the separator belongs to a split sub-table and ends
                        ' the click here.
                        Kommapos = sTag.IndexOf(".")
                    Else
                        Kommapos = sTag.IndexOf(",")
                    End If

                    If Not Kommapos = -1 Then
                        Exit Sub
                    End If

                    hfarbe = wButton.BackColor
                    herkunftBackColor = System.Drawing.Color.FromArgb(hfarbe.ToArgb()).ToArgb()
                    ' Linear search of dtAllgemein for the first row whose trimmed ButtonTag
                    ' equals the Tag. If no row matches, sBuch_TischButton keeps its default of 0
                    ' and that value goes to the dialog.
                    For Each cRow In dtAllgemein.Rows
                        If sTag = Trim(CType(cRow.Item("ButtonTag"), String)) Then
                            sBuch_TischButton = CType(cRow.Item("TischButton"), Integer)
                            Exit For
                        End If
                    Next
                    herkunftLabel = Trim(wButton.Text)

                    ' Alle_Tischnummern runs just before AlleTischnummern is handed to the dialog
                    ' together with the button's colours and font.
                    Alle_Tischnummern()
                    hfarbe = wButton.ForeColor
                    iForeColorFarbe = System.Drawing.Color.FromArgb(hfarbe.ToArgb()).ToArgb()
                    sFont = wButton.Font.Name
                    Dim iFontSize As Single = wButton.Font.Size / FaktorAufloesungX
                    'top und left für ProPerty einstellen

                    If Not clsMaximieren.POSmax Then
                        clsCopyProperty.frmProp.Left = Me.Left + CInt(398 * clsFaktor.FaktorX)
                        clsCopyProperty.frmProp.Top = Me.Top + CInt(156 * clsFaktor.FaktorY)
                    Else
                        clsCopyProperty.frmProp.Left = Me.Left + CInt(395 * clsFaktor.FaktorX)
                        clsCopyProperty.frmProp.Top = Me.Top + CInt(135 * clsFaktor.FaktorY)
                    End If
                    ' An empty label is passed as CType(0, String), which is the text "0".
                    If herkunftLabel = "" Then
                        clsCopyProperty.frmProp.SetEinstellungen(wButton.Width, wButton.Height, herkunftBackColor, herkunftBackColor, CType(0, String), 0, sTag, sBuch_TischButton, AlleTischnummern, iForeColorFarbe, sFont, iFontSize, False, True)
                    Else
                        clsCopyProperty.frmProp.SetEinstellungen(wButton.Width, wButton.Height, herkunftBackColor, herkunftBackColor, herkunftLabel, 0, sTag, sBuch_TischButton, AlleTischnummern, iForeColorFarbe, sFont, iFontSize, False, True)
                    End If
                End If

            ElseIf TischKopieren = True And TischEinstellungenKopieren = True Then


                Dim wButton As Button
                Dim sTag As String
                Dim sBuch_TischButton As Integer
                ' In the apply step only the target button's Tag and its TischButton value are
                ' handed to the dialog created when the source was picked.
                wButton = CType(sender, Button)
                sTag = Trim(CType(wButton.Tag, String))
                'bei diesem Tag die Booknummer rausfinden

                For Each cRow In dtAllgemein.Rows
                    ' Same lookup as in the source step: the first matching ButtonTag row wins,
                    ' and 0 is passed when nothing matches.
                    If sTag = Trim(CType(cRow.Item("ButtonTag"), String)) Then
                        sBuch_TischButton = CType(cRow.Item("TischButton"), Integer)
                        Exit For
                    End If
                Next

                clsCopyProperty.frmProp.EinstellungenUebernehmen(sTag, sBuch_TischButton, 0, CType(0, String))

            ElseIf Tischnummer = True Then
                ' Halten Buttons gedrückt
                ' Tisch mit Ziffer oder Buchstabe dazu

                ' sender ist der Button, der gedrückt wurde

                Dim wButton As Button
                Dim sTag As String


                Dim sBuch_TischButton As Integer

                Dim iBackColorTisch As Integer
                Dim iForeColorTisch As Integer
                Dim sFontTisch As String
                Dim iFontSizeTisch As Single
                Dim sLabelTisch As String

                ' Property editing creates a new local dialog on each click, unlike copy mode,
                ' which keeps its dialog in clsCopyProperty.
                Dim frmProp = New frmProperty

                wButton = CType(sender, Button)
                ' Occupied tables cannot be edited; the click ends before any dialog is created or
                ' shown.
                If Tisch_belegt(herkunftTisch) = True Then
                    Exit Sub
                End If

                ' As in copy mode, a table with a room assignment gets the reduced
                ' Show_TischmitZuordnung dialog, and other tables get the full Show overload with
                ' label, TischButton value and table list.
                If Tischnr_Zimmerauslesen(CType(herkunftTisch, Long)) <> 0 Then
                    sTag = Trim(CType(wButton.Tag, String))

                    hfarbe = wButton.BackColor
                    iBackColorTisch = System.Drawing.Color.FromArgb(hfarbe.ToArgb()).ToArgb()

                    hfarbe = wButton.ForeColor
                    iForeColorTisch = System.Drawing.Color.FromArgb(hfarbe.ToArgb()).ToArgb()
                    sFontTisch = wButton.Font.Name
                    iFontSizeTisch = wButton.Font.Size / FaktorAufloesungX

                    If Not clsMaximieren.POSmax Then
                        frmProp.Left = Me.Left + CInt(398 * clsFaktor.FaktorX)
                        frmProp.Top = Me.Top + CInt(156 * clsFaktor.FaktorY)
                    Else
                        frmProp.Left = Me.Left + CInt(395 * clsFaktor.FaktorX)
                        frmProp.Top = Me.Top + CInt(135 * clsFaktor.FaktorY)
                    End If

                    frmProp.Show_TischmitZuordnung(wButton.Width, wButton.Height, iBackColorTisch, iBackColorTisch, sTag, iForeColorTisch, sFontTisch, iFontSizeTisch)
                Else
                    'keine Zimmerzuordnung
                    sTag = Trim(CType(wButton.Tag, String))

                    ' Suche nach Komma im Text
                    If Kultur_Schweiz Then
                        Kommapos = sTag.IndexOf(".")
                    Else
                        Kommapos = sTag.IndexOf(",")
                    End If

                    ' Sub-tables whose Tag contains the culture's separator are not edited here.
                    If Not Kommapos = -1 Then
                        Exit Sub
                    End If

                    hfarbe = wButton.BackColor
                    iBackColorTisch = System.Drawing.Color.FromArgb(hfarbe.ToArgb()).ToArgb()

                    ' The first dtAllgemein row with a matching ButtonTag supplies TischButton;
                    ' without a match 0 is passed.
                    For Each cRow In dtAllgemein.Rows
                        If sTag = Trim(CType(cRow.Item("ButtonTag"), String)) Then
                            sBuch_TischButton = CType(cRow.Item("TischButton"), Integer)
                            Exit For
                        End If
                    Next

                    sLabelTisch = Trim(wButton.Text)
                    Alle_Tischnummern()

                    hfarbe = wButton.ForeColor
                    iForeColorTisch = System.Drawing.Color.FromArgb(hfarbe.ToArgb()).ToArgb()

                    sFontTisch = wButton.Font.Name
                    iFontSizeTisch = wButton.Font.Size / FaktorAufloesungX

                    'top und left für ProPerty einstellen

                    If Not clsMaximieren.POSmax Then
                        frmProp.Left = Me.Left + CInt(398 * clsFaktor.FaktorX)
                        frmProp.Top = Me.Top + CInt(156 * clsFaktor.FaktorY)
                    Else
                        frmProp.Left = Me.Left + CInt(395 * clsFaktor.FaktorX)
                        frmProp.Top = Me.Top + CInt(135 * clsFaktor.FaktorY)
                    End If
                    ' As in copy mode, an empty button text is passed to the dialog as the text
                    ' "0".
                    If sLabelTisch = "" Then
                        frmProp.Show(wButton.Width, wButton.Height, iBackColorTisch, iBackColorTisch, CType(0, String), 0, sTag, sBuch_TischButton, AlleTischnummern, iForeColorTisch, sFontTisch, iFontSizeTisch, False, True)
                    Else
                        frmProp.Show(wButton.Width, wButton.Height, iBackColorTisch, iBackColorTisch, sLabelTisch, 0, sTag, sBuch_TischButton, AlleTischnummern, iForeColorTisch, sFontTisch, iFontSizeTisch, False, True)
                    End If
                End If

            ElseIf Loeschen = True Then
                ' Löschen
                Dim wButton As Button
                Dim sTagBezeichnung As String
                ' Deleting is refused for merged tables (checked by button name), for occupied
                ' tables, and for tables with a room assignment. The last case also shows a
                ' message and restores the colours that were stored before the highlight toggle.
                wButton = CType(sender, Button)
                ' Nur eingefügten Button löschen
                If zusammengelegteTische_ausgeben(Trim(wButton.Name)) = True Then
                    Exit Sub
                End If

                If Tisch_belegt(herkunftTisch) = True Then
                    Exit Sub
                End If

                If Tischnr_Zimmerauslesen(CType(herkunftTisch, Long)) <> 0 Then
                    Dim frmMessagebox1 As frmMessagebox

                    frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1535), clsTransTischplan.clsTrans.TransText(1058).Trim, 4, 1)
                    frmMessagebox1.ShowDialog()

                    wButton.BackColor = origBackColor
                    wButton.ForeColor = origForecolor
                    Exit Sub
                End If

                sTagBezeichnung = Trim(CType(wButton.Tag, String))
                ' Button_loeschen receives the trimmed Tag. Setting Tischplan_geaendert records
                ' that the plan has changed, and the button is only hidden, not removed from the
                ' form's controls.
                Button_loeschen(sTagBezeichnung)

                Tischplan_geaendert = True

                wButton.Visible = False

            ElseIf Einfaerben = True Then
                ' Einfärben anmachen soweit richtig
                Dim wButton As Button
                ' Colouring applies AktuelleFarbe to any table that is not occupied. The same ARGB
                ' value goes to FarbeSpeichern as both colour arguments, keyed by the button's
                ' trimmed Tag.
                Dim Hintergrund As Integer
                Dim sTagBezeichnung As String

                wButton = CType(sender, Button)

                If Tisch_belegt(herkunftTisch) = True Then
                    Exit Sub
                End If

                wButton.BackColor = AktuelleFarbe

                sTagBezeichnung = Trim(CType(wButton.Tag, String))

                hfarbe = wButton.BackColor
                Hintergrund = System.Drawing.Color.FromArgb(hfarbe.ToArgb()).ToArgb()

                FarbeSpeichern(Hintergrund, Hintergrund, sTagBezeichnung)
                Tischplan_geaendert = True

            Else

                'Zimmerzuordnung von Button aufrufen

                keinezugeordneteTischnummer = False

                Dim wButton As Button


                Dim Zimmernr As Long
                Dim LaengeZusatzElemente As Integer
                Dim Anfangspos As Integer
                Dim Zusatzelemente As String

                ' Room-assignment mode. An empty button text means there is no table number:
                ' buttons whose name starts with "Zusa" are ignored without a message, and all
                ' others get a message and have their colours restored.
                If Zimmerauf_Tischzuordnen = True Then
                    wButton = CType(sender, Button)


                    If wButton.Text = "" Then

                        If wButton.Name.Substring(0, 4) = "Zusa" Then
                            Exit Sub
                        End If
                        Dim frmMessagebox1 As frmMessagebox
                        frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1536), clsTransTischplan.clsTrans.TransText(1058).Trim, 4, 1)
                        frmMessagebox1.ShowDialog()
                        wButton.BackColor = origBackColor
                        wButton.ForeColor = origForecolor
                        Exit Sub
                    End If
                    ' A result of 0 from ausgewaehlte_Zimmerzuordnung means no room is selected.
                    ' That is only accepted when the button text contains "/", the form the text
                    ' has when an assignment is shown; the click then goes on to remove the
                    ' assignment instead of creating one.
                    Zimmernr = ausgewaehlte_Zimmerzuordnung()
                    If Zimmernr = 0 Then
                        If wButton.Text.IndexOf("/") = -1 Then

                            Dim frmMessagebox1 As frmMessagebox
                            frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1539), clsTransTischplan.clsTrans.TransText(1058).Trim, 4, 1)
                            frmMessagebox1.ShowDialog()
                            wButton.BackColor = origBackColor
                            wButton.ForeColor = origForecolor
                            Exit Sub
                        Else
                            keinezugeordneteTischnummer = True
                        End If
                    End If
                    ' Tischauf_Zimmer is cleared right before Zimmer_Tisch_zugeordnet and read
                    ' right after it. Its value after the call picks which of the two "already
                    ' assigned" messages appears.
                    Tischauf_Zimmer = False

                    ' When Zimmer_Tisch_zugeordnet returns True and a room is selected, the click
                    ' ends after a message and a reload of the buttons and the room list. Without
                    ' a selected room, the room number is read back from the button text.
                    If Zimmer_Tisch_zugeordnet(CType(herkunftTisch, Long), Zimmernr) = True Then
                        If keinezugeordneteTischnummer = False Then
                            If Tischauf_Zimmer = True Then
                                Dim frmMessagebox1 As frmMessagebox
                                frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1540) & " " & herkunftTisch & " " & clsTransTischplan.clsTrans.TransText(1541), clsTransTischplan.clsTrans.TransText(1058).Trim, 4, 1)
                                frmMessagebox1.ShowDialog()

                                ButtonDataset_erstellen(Aktueller_Raum, 1)
                                nurButtons_neuaufbauen()
                                ZimmerListbox_auslesen(lstbZimmerzuordnung.SelectedIndex)
                            Else
                                Dim frmMessagebox1 As frmMessagebox
                                frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1542) & Zimmernr & " " & clsTransTischplan.clsTrans.TransText(1543), clsTransTischplan.clsTrans.TransText(1058).Trim, 4, 1)
                                frmMessagebox1.ShowDialog()

                                ButtonDataset_erstellen(Aktueller_Raum, 1)
                                nurButtons_neuaufbauen()
                                ZimmerListbox_auslesen(lstbZimmerzuordnung.SelectedIndex)
                            End If

                            wButton.BackColor = origBackColor
                            wButton.ForeColor = origForecolor
                            Exit Sub
                        Else

                            ' The room number is cut from the text between "/" and "-", skipping
                            ' three characters after "/" and one before "-". For "7/Zi 104 -": "/"
                            ' is at 1 and "-" at 9, so the length is 9 - 1 - 5 = 3 and the
                            ' substring starting at 5 is "104".
                            Anfangspos = wButton.Text.IndexOf("/")
                            LaengeZusatzElemente = wButton.Text.IndexOf("-")
                            LaengeZusatzElemente = LaengeZusatzElemente - Anfangspos
                            Zusatzelemente = wButton.Text.Substring(Anfangspos + 4, LaengeZusatzElemente - 5)
                            If Tischnr_Zimmerauslesen(CType(herkunftTisch, Long)) = CType(Zusatzelemente, Long) Then

                                ' The assignment is marked for removal only when the parsed number
                                ' equals the table's stored number. For an occupied table whose
                                ' number is a regular guest (Zimmernr_istStammgast), removal is
                                ' refused with a message. In the other cases both flags are set
                                ' and the removal runs further down.
                                If Tisch_belegt(herkunftTisch) = True Then
                                    ' Alarm zuweisung aufheben. Nummer war bereits als Zimmer vorhanden. Jetzt ein NEUES Zimmer, aber Tisch noch belegt
                                    If Zimmernr_istStammgast(CType(Zusatzelemente, Long)) Then
                                        Dim frmMessagebox1 As frmMessagebox

                                        frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1544), clsTransTischplan.clsTrans.TransText(1058).Trim, 4, 1)
                                        frmMessagebox1.ShowDialog()
                                        wButton.BackColor = origBackColor
                                        wButton.ForeColor = origForecolor
                                        Exit Sub
                                    Else
                                        'solange Tisch belegt, die aktuelle ZimmerNummer weiterhin anzeigen
                                        Tischzusammenaufheben = True
                                        Zimmerzuordnungaufheben = True
                                    End If
                                Else
                                    'keine Zimmerzuordnung
                                    Tischzusammenaufheben = True
                                    Zimmerzuordnungaufheben = True
                                End If
                            End If

                        End If


                    End If

                    If keinezugeordneteTischnummer = False Then
                        ' Storing a new assignment takes one of two paths, depending on whether
                        ' Zimmernr is a regular-guest number. Both refuse a table number that
                        ' differs from the room number but already exists as a room or as a guest.
                        ' The regular-guest path also refuses occupied tables.
                        If Zimmernr_istStammgast(Zimmernr) = False Then
                            ' , Zimmernummer eingeben

                            If Trim(herkunftTisch) <> Zimmernr Then
                                ' Trim(herkunftTisch) <> Zimmernr compares a String with a Long,
                                ' so the text is converted to a number: "12" and 12 count as
                                ' equal, and the duplicate checks are then skipped.
                                If Tischnummer_alsZimmervorhanden(herkunftTisch) = True Then
                                    Dim frmMessagebox1 As frmMessagebox

                                    frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1545), clsTransTischplan.clsTrans.TransText(1546), 5, 1)
                                    frmMessagebox1.ShowDialog()
                                    wButton.BackColor = origBackColor
                                    wButton.ForeColor = origForecolor
                                    Exit Sub
                                End If
                                If Tischnummer_alsGastvorhanden(herkunftTisch) = True Then
                                    Dim frmMessagebox1 As frmMessagebox

                                    frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1545), clsTransTischplan.clsTrans.TransText(1546), 5, 1)
                                    frmMessagebox1.ShowDialog()
                                    wButton.BackColor = origBackColor
                                    wButton.ForeColor = origForecolor
                                    Exit Sub
                                End If
                            End If
                            ' After saving, the room list is reread with the index after the
                            ' current selection, the button's colours are restored, and
                            ' Tisch_nicht_oeffnen is set before leaving.
                            NeueZimmerzuordnung_speichern(CType(herkunftTisch, Long), Zimmernr)
                            ZimmerListbox_auslesen(lstbZimmerzuordnung.SelectedIndex + 1)
                            wButton.BackColor = origBackColor
                            wButton.ForeColor = origForecolor
                            Bitmap_sendback()
                            Tisch_nicht_oeffnen = True
                            Exit Sub
                        Else
                            ' , Stammgast eingeben

                            If Trim(herkunftTisch) <> Zimmernr Then
                                If Tischnummer_alsZimmervorhanden(herkunftTisch) = True Then
                                    Dim frmMessagebox1 As frmMessagebox

                                    frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1545), clsTransTischplan.clsTrans.TransText(1546), 5, 1)
                                    frmMessagebox1.ShowDialog()
                                    wButton.BackColor = origBackColor
                                    wButton.ForeColor = origForecolor
                                    Exit Sub
                                End If
                                If Tischnummer_alsGastvorhanden(herkunftTisch) = True Then
                                    Dim frmMessagebox1 As frmMessagebox

                                    frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1545), clsTransTischplan.clsTrans.TransText(1546), 5, 1)
                                    frmMessagebox1.ShowDialog()
                                    wButton.BackColor = origBackColor
                                    wButton.ForeColor = origForecolor
                                    Exit Sub
                                End If
                            End If
                            ' Zimmerzuordnung neu, keine alte !
                            If Tisch_belegt(herkunftTisch) = True Then
                                ' A regular guest cannot be assigned to a table that is occupied;
                                ' this check comes only after the duplicate checks.
                                Dim frmMessagebox1 As frmMessagebox
                                frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1547), clsTransTischplan.clsTrans.TransText(1058).Trim, 3, 1)
                                frmMessagebox1.ShowDialog()
                                wButton.BackColor = origBackColor
                                wButton.ForeColor = origForecolor
                                Exit Sub
                            Else
                                NeueZimmerzuordnung_speichern(CType(herkunftTisch, Long), Zimmernr)
                                ZimmerListbox_auslesen(lstbZimmerzuordnung.SelectedIndex + 1)
                                wButton.BackColor = origBackColor
                                wButton.ForeColor = origForecolor
                                Bitmap_sendback()
                                Tisch_nicht_oeffnen = True
                                Exit Sub
                            End If

                        End If
                    End If

                End If
                ' Reached when neither save path exited, which includes the removal case prepared
                ' above. With Zimmerzuordnungaufheben set, the stored link is deleted and the
                ' buttons and room list are rebuilt from the data. Otherwise
                ' TischZugehoerigkeit_auslesen runs and the pending action is cancelled through
                ' cmdAbbrechen_Click.
                If Tischzusammenaufheben = True Then
                    ' Zimmernummer wird aufgehoben

                    If Zimmerzuordnungaufheben = True Then
                        ' Zimmernummer loeschen

                        TischZimmerzugehoerigkeit_loeschen(CType(herkunftTisch, Long))

                        ' button aktualisieren
                        ButtonDataset_erstellen(Aktueller_Raum, 1)
                        ' Clearing Zimmerzuordnungaufheben keeps the next click from deleting an
                        ' assignment again.
                        Zimmerzuordnungaufheben = False
                        Tischzusammen_aufheben = False

                        nurButtons_neuaufbauen()
                        ZimmerListbox_auslesen()
                        Bitmap_sendback()
                        Tisch_nicht_oeffnen = True
                        btnAufheben.ForeColor = Color.Aqua

                        Exit Sub
                    Else
                        wButton = CType(sender, Button)
                        TischZugehoerigkeit_auslesen(sender, CType(wButton.Tag, String))
                        cmdAbbrechen_Click(sender, e)
                        Tisch_nicht_oeffnen = True
                        btnAufheben.ForeColor = Color.Aqua
                        Exit Sub
                    End If
                End If

                ' Split mode has no effect while Buttons_verschieben is set. Buttons without text
                ' get the same handling as in room assignment.
                If Tisch_Komma = True Then
                    ' Tisch unterteilen

                    If Buttons_verschieben = True Then
                        Exit Sub
                    End If

                    'testen, ob der Tisch schon mal getrennt wurde => Buttons werden Visible = false gesetzt !!

                    wButton = CType(sender, Button)

                    If wButton.Text = "" Then
                        If wButton.Name.Substring(0, 4) = "Zusa" Then
                            Exit Sub
                        End If
                        Dim frmMessagebox1 As frmMessagebox

                        frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1536), clsTransTischplan.clsTrans.TransText(1058).Trim, 4, 1)
                        frmMessagebox1.ShowDialog()

                        Exit Sub
                    End If
                    ' TeilungsTischnummer stores the last table whose divisions were read, so a
                    ' second click on the same table number does nothing. For a different table
                    ' the divisions are read from its Tag.
                    If TeilungsTischnummer = CType(herkunftTisch, Long) Then
                        ' ist bereits schon mal geteilt worden
                        Exit Sub
                    Else
                        TeilungsTischnummer = CType(herkunftTisch, Long)
                        TischTeilungen_auslesen(Trim(CType(wButton.Tag, String)))
                    End If


                    ' All buttons are disabled, and the sub-tables of a previously shown table are
                    ' hidden before those of the clicked button are shown; Komma_Tischname then
                    ' names the table whose sub-tables are visible.
                    Buttons_enablen(False)
                    If wButton.Name = Komma_Tischname Then
                    Else
                        Kommatische_sichtbar(Komma_Tischname, False)
                        Kommatisch_sichtbar = False
                        Komma_Tischname = wButton.Name
                    End If
                    If Not Komma_Tischname = "" Then
                        Kommatische_sichtbar(Komma_Tischname, True)
                        Kommatisch_sichtbar = True
                    End If

                    Exit Sub

                ElseIf Buttons_verschieben = True Then


                    wButton = CType(sender, Button)

                    ' Starting a drag: the button's start position and the click point inside the
                    ' button are stored, and MoveMouseDown marks that a drag is in progress.
                    BXAnfang = wButton.Left
                    BYAnfang = wButton.Top
                    wButton.BringToFront()
                    MoveMouseDown = True
                    MoveX = e.X
                    MoveY = e.Y

                Else

                    wButton = CType(sender, Button)

                    ' BringToFront keeps a button that is being resized or selected above any
                    ' buttons that overlap it.
                    wButton.BringToFront()
                    If Buttons_veraendern = True Then

                        ' Starting a resize: the click point and the current width and height are
                        ' stored as the reference for the size change.
                        MoveX = e.X
                        MoveY = e.Y
                        bWidth = wButton.Width
                        bHeight = wButton.Height

                    Else
                        Dim sTagBezeichnung As String

                        ' While sub-tables are shown, a button name is cut at the culture's
                        ' separator and compared with Komma_Tischname; for example "Tisch12,1"
                        ' becomes "Tisch12". A click on a button that does not belong to that
                        ' table hides the sub-tables and clears Komma_Tischname.
                        If Not Komma_Tischname = "" Then
                            sKomma_Test = wButton.Name
                            ' Suche nach Komma im Text
                            If Kultur_Schweiz Then
                                Kommapos = sKomma_Test.IndexOf(".", 0)
                            Else
                                Kommapos = sKomma_Test.IndexOf(",", 0)
                            End If

                            If Not Kommapos = -1 Then

                                sKomma_Test = sKomma_Test.Substring(0, Kommapos)
                            End If
                            If Not sKomma_Test = Komma_Tischname Then
                                Kommatische_sichtbar(Komma_Tischname, False)
                                Kommatisch_sichtbar = False
                                Komma_Tischname = ""
                            End If

                        End If

                        ' wenn keine kommatische sichtbar sind
                        If Kommatisch_sichtbar = False Then
                            ' Komma_vorhanden is cleared before Kommatische_sichtbar and tested
                            ' after it. When it becomes True, this click only reveals the
                            ' sub-tables and records their table name, and the table is not
                            ' selected.
                            Komma_vorhanden = False
                            Kommatische_sichtbar(wButton.Name, True)
                            If Komma_vorhanden = True Then
                                Kommatisch_sichtbar = True
                                Komma_Tischname = wButton.Name
                                Exit Sub
                            End If
                        End If

                        sTagBezeichnung = Trim(CType(wButton.Tag, String))
                        ' Only enabled buttons are selected. A separator found at a position
                        ' greater than 0 means a sub-table: the current number is then built from
                        ' sKomma_Test from its eighth character on plus the button text. Otherwise
                        ' the trimmed herkunftTisch is used.
                        If Button_enabled(sTagBezeichnung) Then
                            If Kommapos = 0 Then
                                clsAktuellerTisch.Aktuelle_Tischnummer = Trim(herkunftTisch)
                            Else
                                If Not Kommapos = -1 Then
                                    sBuch_therapeuten = Trim(sKomma_Test.Substring(7))
                                    sBuch_therapeuten = "" + sBuch_therapeuten + "" + wButton.Text + ""
                                    clsAktuellerTisch.Aktuelle_Tischnummer = sBuch_therapeuten
                                Else
                                    clsAktuellerTisch.Aktuelle_Tischnummer = Trim(herkunftTisch)
                                End If
                            End If
                            ' Outside Winkel mode a button without text cannot be selected; the
                            ' click shows a message and restores the colours.
                            If Winkel = False Then
                                If Trim(wButton.Text) = "" Then
                                    Dim frmMessagebox1 As frmMessagebox
                                    frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1536), clsTransTischplan.clsTrans.TransText(1546), 5, 1)
                                    frmMessagebox1.ShowDialog()
                                    wButton.BackColor = origBackColor
                                    wButton.ForeColor = origForecolor
                                    Exit Sub
                                End If
                            End If

                            ' A merged table cannot be selected: after the message the pending
                            ' action is cancelled through btnAbbrechen_Click.
                            If zusammengelegtenTisch_ausgeben(wButton.Name) = True Then

                                Dim frmMessagebox1 As frmMessagebox
                                frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1548), clsTransTischplan.clsTrans.TransText(1546), 5, 1)
                                frmMessagebox1.ShowDialog()
                                btnAbbrechen_Click(sender, e)

                                Exit Sub
                            End If
                            ' Tischnummer nur auf vorhandensein in der tisch.dat testen, nicht drauf ob die Zimmerzuordnung noch aktuell ist
                            Tischnummer_vorhanden(herkunftTisch)
                            ' When the room graphic is built, the room checks are skipped.
                            ' Otherwise, for a table number that exists as a room, the stored
                            ' number from Tischnr_Zimmerauslesen decides: 0 ends the click, with a
                            ' reload when the text still shows "/". A number that differs from
                            ' herkunftTisch deletes the link and rebuilds. A matching number lets
                            ' selection go on.
                            If Zimmer_grafisch_aufgebaut = True Then

                            ElseIf Tischnummer_alsZimmervorhanden(herkunftTisch) = True Then
                                lTischnummer = Tischnr_Zimmerauslesen(CType(herkunftTisch, Long))
                                If lTischnummer = 0 Then
                                    If wButton.Text.IndexOf("/") <> -1 Then
                                        Dim frmMessagebox1 As frmMessagebox
                                        frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1506) & herkunftTisch & " " & clsTransTischplan.clsTrans.TransText(1507), "Fehler bei der Tischanmeldung", 5, 1)
                                        frmMessagebox1.ShowDialog()
                                        wButton.BackColor = origBackColor
                                        wButton.ForeColor = origForecolor
                                        ButtonDataset_erstellen(Aktueller_Raum, 1)
                                        nurButtons_neuaufbauen()
                                        ZimmerListbox_auslesen()
                                    End If
                                    Exit Sub
                                ElseIf lTischnummer <> CType(herkunftTisch, Long) Then
                                    Dim frmMessagebox1 As frmMessagebox
                                    frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1545), clsTransTischplan.clsTrans.TransText(1546), 5, 1)
                                    frmMessagebox1.ShowDialog()

                                    TischZimmerzugehoerigkeit_loeschen(CType(herkunftTisch, Long))
                                    ButtonDataset_erstellen(Aktueller_Raum, 1)
                                    Zimmerzuordnungaufheben = False
                                    nurButtons_neuaufbauen()
                                    ZimmerListbox_auslesen()
                                    btnAufheben.ForeColor = Color.Aqua
                                    Exit Sub
                                End If
                            End If

                            ' The same consistency check runs for regular-guest numbers, either
                            ' because the guest graphic is built or because the number exists as a
                            ' guest. With the guest graphic, a missing stored number also shows a
                            ' message when the text has no "/".
                            If Stammgast_grafisch_aufgebaut = True Then
                                If Tischnummer_alsGastvorhanden(herkunftTisch) = True Then
                                    lTischnummer = Tischnr_Zimmerauslesen(CType(herkunftTisch, Long))
                                    If lTischnummer = 0 Then

                                        If wButton.Text.IndexOf("/") <> -1 Then

                                            Dim frmMessagebox1 As frmMessagebox
                                            frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1550) & herkunftTisch & clsTransTischplan.clsTrans.TransText(1551), clsTransTischplan.clsTrans.TransText(1546), 5, 1)
                                            frmMessagebox1.ShowDialog()
                                            wButton.BackColor = origBackColor
                                            wButton.ForeColor = origForecolor
                                            ButtonDataset_erstellen(Aktueller_Raum, 1)

                                            nurButtons_neuaufbauen()
                                            ZimmerListbox_auslesen()
                                        Else
                                            Dim frmMessagebox1 As frmMessagebox
                                            frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1553), clsTransTischplan.clsTrans.TransText(1546), 5, 1)
                                            frmMessagebox1.ShowDialog()
                                            wButton.BackColor = origBackColor
                                            wButton.ForeColor = origForecolor

                                        End If
                                        Exit Sub
                                    ElseIf lTischnummer <> CType(herkunftTisch, Long) Then
                                        Dim frmMessagebox1 As frmMessagebox

                                        frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1545), clsTransTischplan.clsTrans.TransText(1546), 5, 1)
                                        frmMessagebox1.ShowDialog()

                                        TischZimmerzugehoerigkeit_loeschen(CType(herkunftTisch, Long))
                                        ButtonDataset_erstellen(Aktueller_Raum, 1)
                                        Zimmerzuordnungaufheben = False
                                        nurButtons_neuaufbauen()
                                        ZimmerListbox_auslesen()
                                        btnAufheben.ForeColor = Color.Aqua
                                        Exit Sub
                                    End If
                                End If
                            ElseIf Tischnummer_alsGastvorhanden(herkunftTisch) = True Then
                                ' Stored number 0 ends the click; a different stored number
                                ' removes the stale link, rebuilds the buttons and the room list,
                                ' and resets Zimmerzuordnungaufheben.
                                lTischnummer = Tischnr_Zimmerauslesen(CType(herkunftTisch, Long))

                                If lTischnummer = 0 Then
                                    If wButton.Text.IndexOf("/") <> -1 Then

                                        Dim frmMessagebox1 As frmMessagebox
                                        frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1506) & herkunftTisch & clsTransTischplan.clsTrans.TransText(1507), clsTransTischplan.clsTrans.TransText(1546), 5, 1)
                                        frmMessagebox1.ShowDialog()
                                        wButton.BackColor = origBackColor
                                        wButton.ForeColor = origForecolor

                                        ButtonDataset_erstellen(Aktueller_Raum, 1)
                                        nurButtons_neuaufbauen()
                                        ZimmerListbox_auslesen()
                                    End If
                                    Exit Sub
                                ElseIf lTischnummer <> CType(herkunftTisch, Long) Then
                                    Dim frmMessagebox1 As frmMessagebox

                                    frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1545), clsTransTischplan.clsTrans.TransText(1546), 5, 1)
                                    frmMessagebox1.ShowDialog()
                                    TischZimmerzugehoerigkeit_loeschen(CType(herkunftTisch, Long))
                                    ButtonDataset_erstellen(Aktueller_Raum, 1)
                                    Zimmerzuordnungaufheben = False
                                    nurButtons_neuaufbauen()
                                    ZimmerListbox_auslesen()
                                    btnAufheben.ForeColor = Color.Aqua
                                    Exit Sub
                                End If
                            End If
                            Dim Tischnummer_multi As Long


                            Tischnummer_multi = CType(herkunftTisch, Double) * 100
                            ' In Winkel mode a message is shown once every check has passed, and
                            ' no further action follows in this handler.
                            If Winkel = True Then

                                Dim frmMessagebox1 As frmMessagebox
                                frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1554), clsTransTischplan.clsTrans.TransText(1058).Trim, 4, 1)
                                frmMessagebox1.ShowDialog()

                            End If

                        End If
                    End If
                End If

            End If
        Catch ex As System.Exception
            ' Every exception inside the Try is logged together with WSNR. Datenbank_nichtgefunden
            ' chooses which message text appears and is reset afterwards.
            Dim clsError As New LogException.clsLogException(ex, WSNR)
            If Datenbank_nichtgefunden Then
                Dim frmMessagebox1 As frmMessagebox
                frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1500) & ex.Message & "!", clsTransTischplan.clsTrans.TransText(1058).Trim, 2, 1)
                frmMessagebox1.ShowDialog()

                ' Both error paths pass "Fehler" to Tischnummer_uebergeben before the form closes.
                Tischnummer_uebergeben("Fehler")
                Datenbank_nichtgefunden = False
                Me.Close()
            Else
                Dim frmMessagebox1 As frmMessagebox

                frmMessagebox1 = New frmMessagebox(clsTransTischplan.clsTrans.TransText(1501) & ex.Message & "!", clsTransTischplan.clsTrans.TransText(1058).Trim, 2, 1)
                frmMessagebox1.ShowDialog()

                Tischnummer_uebergeben("Fehler")

                Me.Close()
            End If

        End Try
    End Sub

#End Region

End Class
