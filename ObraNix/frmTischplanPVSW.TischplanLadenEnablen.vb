' Builds and refreshes the room-based table plan on the form. Tischplan_laden resolves the current
' room from dtRaumAuslesen, falling back to the first row. It then builds the room panel or
' recolours the existing room buttons, creates or refreshes the panels of the other rooms, and
' decides which panel is visible. The other methods remove and recreate the table buttons, labels
' and bitmaps of a panel, enable or remove controls by name prefix ("Butt", "Zusa", "Text",
' "Raum", "zimZ"), and handle dropping one table onto another to merge them. State is shared
' through form fields such as isTischplanLaden, Aktueller_Raum, Tischzusammen and Neuaufbauen, so
' call order matters: BelegteTische_einlesen runs before controls are recreated or refreshed, and
' ButtonDataset_erstellen precedes panel construction.
Imports System.Data.SqlClient
Imports Reservierung.clsReservierung
Imports PVSW.Halle
Imports System.Drawing.Printing
Imports WindowsApplication2
Imports ADS3KReservierung
Imports Reservierung.clsAuftrTntButtons
Imports GeneralTools.FrmAuswahlliste
Imports Microsoft.Win32
Imports System.Reflection
Imports Reservierung.Buchung
Imports reservierung.reservierungcontainer

Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

#Region " Methoden "

    ''' <summary>
    ''' Runs in two modes chosen by isTischplanLaden. With False it is the first build: it creates
    ''' the panels, computes the resolution factors, maximizes the form, and creates buttons, labels
    ''' and bitmaps for every other allowed room. With True it only restores room button colours and
    ''' refreshes existing table buttons in place, with no controls recreated. Both modes first
    ''' resolve the current room and end by deciding whether the active panel is shown.
    ''' </summary>
    Private Sub Tischplan_laden()           '(Tischplan aufbauen)

        Dim Hilfsraum As Integer
        ' Stays 0 when dtRaumAuslesen has no rows, in which case 0 becomes the fallback room
        ' below.
        Dim ersterRaumnummer As Integer
        Dim raumGefunden As Boolean
        Dim istersterRaum As Boolean = False
        'bei der ersten Vergrösserung wird immer der erste Raum herangezogen

        raumGefunden = False

        ' The scaling factors are reset only on the first build, so a reload keeps the scaling
        ' already applied to the existing controls.
        If isTischplanLaden = False Then
            FaktorAufloesungX = 1.0
            FaktorAufloesungY = 1.0
        End If

        Tischnummer_Fkt_GALRETOR = 0

        Tischplan = Me

        ' Rooms anzeigen :

        'Einlesen der Raumlnummer -> Raumpanel erzeugen
        ButtonDataset_erstellen(AktuelleRaumnummer, 4)
        ' The first row is compared with Aktueller_Raum before it is remembered as the fallback.
        ' Example: rows 3, 5, 7 and Aktueller_Raum = 9 give no match, so ersterRaumnummer = 3 and
        ' room 3 becomes current. If the current room is the first row, the loop exits before
        ' ersterRaumnummer is set, which is harmless because raumGefunden is then True.
        For Each cRow In dtRaumAuslesen.Rows                  'übergibt die erste Raumnummer ohne Liste einzulesen
            If istersterRaum = False Then
                'glichen Raum  ermitteln und bereits hier ohne Liste einlesen
                If (Aktueller_Raum = CInt(Trim(CStr(cRow("RaumNummer"))))) Then
                    raumGefunden = True
                    Exit For
                End If
                ersterRaumnummer = CInt(Trim(CStr(cRow("RaumNummer"))))
                istersterRaum = True
            Else
                If (Aktueller_Raum = CInt(Trim(CStr(cRow("RaumNummer"))))) Then
                    raumGefunden = True
                    Exit For
                End If
            End If
        Next
        ' The fallback room is passed on through Raumnummer_uebergeben and also stored in
        ' GleicherRaum, so the later steps work with a room that exists in the table.
        If raumGefunden = False Then        'Wenn Raum nicht gefunden Default- Raum nehmen
            Aktueller_Raum = ersterRaumnummer
            Raumnummer_uebergeben(Aktueller_Raum)
            GleicherRaum = Aktueller_Raum
        End If
        'im weiteren hier die andeken Räume die noch nicht aufgebaut wurden einlesen

        Dim arrayAndereRaeume As New ArrayList
        arrayAndereRaeume = New ArrayList

        ' Compares against AktuelleRaumnummer, not Aktueller_Raum. Every room number that differs
        ' from it is collected; these rooms get their panels built or refreshed in the loops
        ' further down.
        For Each cRow In dtRaumAuslesen.Rows
            If AktuelleRaumnummer <> CInt(Trim(CStr(cRow("RaumNummer")))) Then
                arrayAndereRaeume.Add(CInt(Trim(CStr(cRow("RaumNummer")))))
            End If
        Next

        ' For operator "10" the list is rebuilt to hold every room, including the current one. Its
        ' panel is then also handled by the other-rooms loops.
        If aktueller_Bediener = "10" Then
            arrayAndereRaeume.Clear()
            For Each cRow In dtRaumAuslesen.Rows
                arrayAndereRaeume.Add(CInt(Trim(CStr(cRow("RaumNummer")))))
            Next
        End If


        ButtonDataset_erstellen(AktuelleRaumnummer, 5)      'aktuellen zugeordnete Raumnummer einlesen
        '(steht auch in  Resize_urspruenglichn)
        Dim ctr As Control
        If isTischplanLaden = False Then
            ' First-build order: create the panel and the room area, record the client size in
            ' xx/yy, and compute the resolution factors with mode 4. The factors are copied into
            ' clsFaktor, and the controls are resized relative to the recorded size before the
            ' form is maximized.
            CreatePanel()

            CreateRaumSpezial()  'hier soll Raumnummer aufgebaut werden                 'Erster Raum anzeigen
            xx = Me.ClientSize.Width
            yy = Me.ClientSize.Height

            Aufloesungsfaktor_berechnen(4)
            clsFaktor.FaktorX = XAufloesung
            clsFaktor.FaktorY = YAufloesung

            Resize_urspruenglich(Me, xx, yy)

            Maximieren()
            ' The maximum positions are scaled by whatever FaktorAufloesungX/Y hold after
            ' Maximieren. Example: 800 with a factor of 1.25 becomes 1000.
            ' Button_Position_berechnen later clamps drag ends to these values.
            maxXPosition = CInt(maxXPosition * FaktorAufloesungX)
            maxYPosition = CInt(maxYPosition * FaktorAufloesungY)


        Else
            'für Tischplanladen für die nächsten Räume
            For Each ctr In Me.Controls
                ' On reload, the room button whose Tag equals origRaumnummer gets its original
                ' colours back unless Zimmernrgedrueckt is True. Every "zimZ" button is reset to
                ' black on pale green.
                If TypeOf (ctr) Is Button Then
                    If ctr.Name.StartsWith("Raum", StringComparison.Ordinal) Then
                        If CInt(ctr.Tag) = origRaumnummer Then
                            If Zimmernrgedrueckt <> True Then
                                ctr.BackColor = origRaumBackcolor
                                ctr.ForeColor = origRaumForecolor
                            End If
                        End If

                    ElseIf ctr.Name.StartsWith("zimZ", StringComparison.Ordinal) Then
                        ctr.ForeColor = Color.Black
                        ctr.BackColor = Color.PaleGreen
                    End If
                End If
            Next


            ' usePanel is False, so the new Panel passed here is not used; the buttons of
            ' aktPanel() are refreshed instead.
            Buttons_refresh(False, New Panel)


        End If
        Panel_aktivieren()

        ' Set after the current panel is built and activated, before the other rooms are handled.
        Form_aufgebaut = True           'sonst kann "Resize_Runden_Buttons_tauschen" nicht ausgeführt werden
        Dim aktuellesPanel As Panel

        aktuellesPanel = aktPanel()

        If isTischplanLaden = False Then
            ' The empty Then branch skips a room only when restrictions are active and the room is
            ' missing from hashErlaubteRaueme. Every other room gets its data loaded and its
            ' buttons, labels and bitmap created on its own panel, and that panel is then
            ' activated.
            For Each Hilfsraum In arrayAndereRaeume
                If hashErlaubteRaueme.Contains(Hilfsraum) = False And Raumnummern_eingeschraenkt = True Then
                Else
                    ButtonDataset_erstellen(Hilfsraum, 1)       'von Label_Info_Raum
                    Dim pnl As Panel
                    pnl = aktPanel(Hilfsraum)

                    CreateButtonsNeu(pnl, True)
                    CreateLabel(pnl)
                    CreateBitmap(pnl)
                    Panel_aktivieren(Hilfsraum)        'von Raumnummer_ausgeben -Button
                End If
            Next
        Else    'tischplan Laden
            ' On reload, the panels of the other rooms already exist. They are hidden and their
            ' buttons refreshed in place, with no controls recreated.
            For Each Hilfsraum In arrayAndereRaeume
                If hashErlaubteRaueme.Contains(Hilfsraum) = False And Raumnummern_eingeschraenkt = True Then
                Else
                    Dim pnl As Panel
                    pnl = aktPanel(Hilfsraum)
                    pnl.Visible = False

                    Buttons_refresh(True, pnl)

                End If
            Next

        End If

        ' The loop above called ButtonDataset_erstellen for other rooms on the first build, so the
        ' current room's data is requested again before the visibility decision.
        ButtonDataset_erstellen(AktuelleRaumnummer, 5)          'von Label_Info_Raum
        Dim eingecheckteZimmer As Boolean
        eingecheckteZimmer = False
        ' Any row in eingecheckteZimmerDT counts as checked-in rooms being present.
        If eingecheckteZimmerDT.Rows.Count = 0 Then
            eingecheckteZimmer = False
        Else
            eingecheckteZimmer = True
        End If

        aktuellesPanel = aktPanel()

        ' When started with rooms and checked-in rooms exist, the table panel is hidden and
        ' GleicherRaum is reset to 0. In every other case the current room's panel is shown.
        If mitZimmergestartet = True Then
            'Panels nicht einblenden, wenn Zuordnung false ist

            If eingecheckteZimmer = True Then
                'nur Zimmerplan wird sichtbar
                aktuellesPanel.Visible = False
                GleicherRaum = 0
            Else
                'Raumplan wird sichtbar
                aktuellesPanel.Visible = True
            End If
        Else
            'RaumModus
            aktuellesPanel.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Reads the table number from txtTischeingabe using the separator of the configured culture:
    ''' "." for Kultur_Schweiz, otherwise ",". Empty input is replaced by the zero text "0.00" or
    ''' "0,00", and then nothing is passed on. Input starting with "0" plus the separator leaves the
    ''' function early. Any other text is converted and handed to Tischnummer2_uebergeben; for
    ''' example "12.5" with Kultur_Schweiz passes 12.5.
    ''' </summary>
    Public Function Tischnummer_ermitteln() As Long
        Dim Tischnummer As Double

        If Kultur_Schweiz = True Then
            If txtTischeingabe.Text = "" Then txtTischeingabe.Text = "0.00"

            If txtTischeingabe.Text <> "0.00" Then
                ' Input starting with a zero and a separator, such as "0.5", is not passed on.
                ' Shorter input is passed on.
                If txtTischeingabe.Text.StartsWith("0.", StringComparison.Ordinal) Then Exit Function
                ' CDbl parses with the current thread culture and throws InvalidCastException on
                ' non-numeric text; nothing in this method catches it.
                Tischnummer = CDbl(Trim(txtTischeingabe.Text))
                Tischnummer2_uebergeben(Tischnummer)
            End If
        Else
            If txtTischeingabe.Text = "" Then txtTischeingabe.Text = "0,00"

            If txtTischeingabe.Text <> "0,00" Then
                If txtTischeingabe.Text.StartsWith("0,", StringComparison.Ordinal) Then Exit Function
                Tischnummer = CDbl(Trim(txtTischeingabe.Text))
                Tischnummer2_uebergeben(Tischnummer)
            End If
        End If

    End Function


    ''' <summary>
    ''' The preset text is kept only while isTischvor is True. Passing False clears strTischvorgabe,
    ''' so an earlier preset cannot remain behind the flag.
    ''' </summary>
    Public Sub Tischnummer_einstellen(ByVal tischnummer As String, ByVal isTischvor As Boolean)
        isTischvorgabe = isTischvor
        If isTischvor Then
            strTischvorgabe = tischnummer
        Else
            strTischvorgabe = String.Empty
        End If
    End Sub
    ''' <summary>
    ''' Recursively sets FlatStyle.System on every descendant of ctrl that has a FlatStyle property,
    ''' but not on ctrl itself. Reflection lets any control type with that property be handled
    ''' without a type check per class. EnableVisualStyles and DoEvents run again on each recursive
    ''' call into a container.
    ''' </summary>
    Public Shared Sub SetSystemStyle(ByVal ctrl As Control)

        Application.EnableVisualStyles()
        Application.DoEvents()
        Dim contl As Control
        For Each contl In ctrl.Controls
            Dim prp As PropertyInfo
            prp = contl.GetType().GetProperty("FlatStyle")
            If (prp IsNot Nothing) Then
                prp.SetValue(contl, FlatStyle.System, Nothing)
            End If

            If contl.Controls.Count > 0 Then
                SetSystemStyle(contl)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Called with the rectangle of a table button named bname that was just placed or moved. It
    ''' looks for another visible "Butt" control on the active panel that it overlaps. At the first
    ''' overlapping candidate whose name has no comma, it either rejects the merge or asks the user
    ''' and merges the dragged table into that target. Every outcome except the Loeschen exit and
    ''' the dialog's Yes answer sets Tischzusammen and Tisch_nichtzusammengelegt, and the Yes answer
    ''' sets Tischzusammen. The exit block can then cancel the current action and restore move or
    ''' undo mode.
    ''' </summary>
    Public Sub ButtonPosition_pruefen(ByVal bx As Integer, ByVal by As Integer, ByVal bw As Integer, ByVal bh As Integer, ByVal bname As String, ByVal sender As Object, ByVal ovalButton As Boolean, ByVal bText As String, ByVal Zizugeordnet As Boolean)
        Dim abbrechenArgs As MouseEventArgs
        Dim abbrechenSender As Object
        Dim pnl As Panel
        Dim ctr As Control
        Dim msgboxTextTisch As String = clsTransTischplan.clsTrans.TransText(1522)
        Dim msgboxTextFrage As String = clsTransTischplan.clsTrans.TransText(1058).Trim
        Dim frmMsgbox As New frmMessagebox(msgboxTextTisch, msgboxTextFrage, 5, 2)
        Tisch_nichtzusammengelegt = False
        pnl = aktPanel()
        For Each ctr In pnl.Controls
            If ctr.Name.StartsWith("Butt", StringComparison.Ordinal) Then
                If ctr.Name = bname Then
                    Continue For
                End If
                If ctr.Visible = False Then
                    Continue For
                End If
                ' Inclusive overlap test. Example: a target at Left = 100, Width = 50 and a
                ' dragged width bw = 40 overlap horizontally for any bx from 60 to 150; the
                ' vertical test works the same way with Top, Height and bh.
                If (bx >= ctr.Left - bw And bx <= ctr.Left + ctr.Width) AndAlso (by >= ctr.Top - bh And by <= ctr.Top + ctr.Height) Then
                    ' While merges are being undone, overlaps are ignored.
                    If Tischzusammenaufheben = True Then
                        Continue For
                    End If
                    ' A target whose name contains a comma is passed over, and the scan continues
                    ' with the next control.
                    Dim kommaPosition As Integer = ctr.Name.IndexOf(",")
                    If kommaPosition = -1 Then 'kein Tisch
                        ' In delete mode the method returns at once after disposing the dialog, so
                        ' the Neuaufbauen handling below is skipped.
                        If Loeschen = True Then
                            frmMsgbox.Dispose()
                            Exit Sub
                        End If
                        ''''''''''''''''''''''
                        If Zizugeordnet = True Then
                            Tischzusammen = True
                            Tisch_nichtzusammengelegt = True
                            GoTo vorzeitigAbbruch
                        End If
                        ''''''''''''''''''''''

                        If zusammengelegteTische_ausgeben(Trim(bname)) = True Then
                            Tischzusammen = True
                            Tisch_nichtzusammengelegt = True
                            GoTo vorzeitigAbbruch
                        End If

                        If Tischbezeichnung_ausgeben(Trim(ctr.Name)) = True Then
                            Tischzusammen = True
                            Tisch_nichtzusammengelegt = True
                            GoTo vorzeitigAbbruch
                        End If

                        If Tisch_belegt(Trim(bText)) = True Then
                            Tischzusammen = True
                            Tisch_nichtzusammengelegt = True
                            GoTo vorzeitigAbbruch
                        End If

                        ' On Yes, the merge of the dragged table (its Tag) into the target (its
                        ' Name) is saved, applied with Tischzusammenlegen, and the dragged button
                        ' is hidden. sender is cast according to ovalButton, and DirectCast throws
                        ' InvalidCastException if the flag does not match the control's actual
                        ' type.
                        If frmMsgbox.ShowDialog() = DialogResult.Yes Then
                            Tisch_nicht_oeffnen = True

                            If ovalButton = True Then
                                Dim Buttonneu As OvalButton
                                Buttonneu = DirectCast(sender, OvalButton)
                                'zu Tisch zusammenlegen dazu
                                Tischzusammenlegen_speichern(ctr.Name, CStr(Buttonneu.Tag))
                                Tischzusammen = True
                                Tischzusammenlegen(CStr(Buttonneu.Tag), 0)
                                Buttonneu.Visible = False
                            Else
                                Dim Buttonneu As Button
                                Buttonneu = DirectCast(sender, Button)
                                'zu Tisch zusammenlegen dazu
                                Tischzusammenlegen_speichern(ctr.Name, CStr(Buttonneu.Tag))
                                Tischzusammen = True
                                Tischzusammenlegen(CStr(Buttonneu.Tag), 0)
                                Buttonneu.Visible = False
                            End If
                            ' Neuaufbauen takes the result of IstTisch_rund for the target, which
                            ' decides whether the exit block below cancels the current action;
                            ' btnAufheben is coloured Aqua.
                            Neuaufbauen = IstTisch_rund(ctr.Name)
                            btnAufheben.ForeColor = Color.Aqua
                            GoTo vorzeitigAbbruch
                        Else        'no clicked
                            Tischzusammen = True
                            Tisch_nichtzusammengelegt = True
                            GoTo vorzeitigAbbruch
                        End If
                    End If
                End If
            End If
        Next
' Reached on every path except the Loeschen exit, including a scan that finds no overlap. If
' Neuaufbauen is set, it is cleared first. In move mode the radio buttons are locked and the move
' flags are set again after the cancel handler runs; in undo mode Tischzusammenaufheben is set
' again after the cancel handler runs.
vorzeitigAbbruch:
        frmMsgbox.Dispose()
        If Neuaufbauen = True Then
            Neuaufbauen = False
            If Verschieben = True Then
                ' Both abbrechenSender and abbrechenArgs are never assigned, so the handler
                ' receives Nothing for sender and arguments.
                cmdAbbrechen_Click(abbrechenSender, abbrechenArgs)
                rdButtons_bearbeiten(True)
                Buttons_verschieben = True
                buttonVerschieben = True
            ElseIf Tischzusammenaufheben = True Then
                cmdAbbrechen_Click(abbrechenSender, abbrechenArgs)
                Tischzusammenaufheben = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns the drag from XAnfang/YAnfang to XEnde/YEnde into a position and a positive size. Only
    ''' the end point is clamped to maxXPosition/maxYPosition. The smaller coordinate becomes the
    ''' position and the difference becomes the size. Example: XAnfang = 200 and XEnde = 150 give
    ''' buttonXPos = 150 and rButtonWidth = 50.
    ''' </summary>
    Private Sub Button_Position_berechnen()

        'XEnde=  Grösse wird festgelegt, wenn zu groß wird auf Maximum gesetzt
        If XEnde >= maxXPosition Then XEnde = maxXPosition
        If YEnde >= maxYPosition Then YEnde = maxYPosition
        'Festlegung der Buttonposition bei weiteren Resize
        If XAnfang <= XEnde Then
            rButtonWidth = XEnde - XAnfang
            buttonXPos = XAnfang
        Else
            rButtonWidth = XAnfang - XEnde
            buttonXPos = XEnde
        End If
        If YAnfang <= YEnde Then
            rButtonHeight = YEnde - YAnfang
            buttonYPos = YAnfang
        Else
            rButtonHeight = YAnfang - YEnde
            buttonYPos = YEnde
        End If

        ' A too-small extra element takes its size from txtLaenge/txtHoehe: below 12 for round
        ' ones, below 3 otherwise. CInt throws if those texts are not numeric. Ordinary tables are
        ' raised to buttonMindestWidth/buttonMindestHeight instead.
        If Zusatzelement = True Then
            If Runden_Button_erzeugen = True Then
                If rButtonWidth < 12 Then rButtonWidth = CInt(txtLaenge.Text)
                If rButtonHeight < 12 Then rButtonHeight = CInt(txtHoehe.Text)

            Else
                If rButtonWidth < 3 Then rButtonWidth = CInt(txtLaenge.Text)
                If rButtonHeight < 3 Then rButtonHeight = CInt(txtHoehe.Text)
            End If

        Else
            If rButtonWidth < buttonMindestWidth Then
                rButtonWidth = buttonMindestWidth
            End If
            If rButtonHeight < buttonMindestHeight Then
                rButtonHeight = buttonMindestHeight
            End If
        End If

    End Sub
    ''' <summary>
    ''' rbNormal is selected before the lock state is applied, so a locked pair always shows the
    ''' normal style.
    ''' </summary>
    Private Sub rdButtons_bearbeiten(ByVal Sperren As Boolean)
        rbNormal.Checked = True
        If Sperren Then
            rbNormal.Enabled = False
            rbFlach.Enabled = False
        Else
            rbNormal.Enabled = True
            rbFlach.Enabled = True
        End If

    End Sub
    ''' <summary>
    ''' Returns False only for tags whose first six characters, after trimming, are "Zusatz". The
    ''' trimmed tag must be at least six characters long, or Substring throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Private Function Button_enabled(ByVal bTag As String) As Boolean
        Dim ButtonArt As String
        bTag = Trim(bTag)
        ButtonArt = bTag.Substring(0, 6)
        Select Case ButtonArt
            Case "Zusatz"
                Return False
            Case Else
                Return True
        End Select

    End Function
    ''' <summary>
    ''' With True it only enables the buttons, oval buttons, labels, picture boxes and panels of the
    ''' active panel. With False it removes unnamed buttons, "Butt" and "Zusa" buttons, all oval
    ''' buttons, "Text" labels and all picture boxes. It then rereads the occupied tables and
    ''' recreates buttons, labels and bitmaps.
    ''' </summary>
    Private Sub Buttons_enablen(ByVal Wert As Boolean)
        Dim pnl As Panel = aktPanel()
        Dim ctr As Control
        Dim buttonart As String
        'Enablen von allen Buttons und allen Buttonstexten und Bitmaps
        If Wert Then
            For Each ctr In pnl.Controls
                If TypeOf (ctr) Is Button Then
                    ctr.Enabled = True
                ElseIf TypeOf (ctr) Is OvalButton Then
                    ctr.Enabled = True
                ElseIf TypeOf (ctr) Is Label Then
                    ctr.Enabled = True
                ElseIf TypeOf (ctr) Is PictureBox Then
                    ctr.Enabled = True
                ElseIf TypeOf (ctr) Is Panel Then
                    ctr.Enabled = True
                End If
            Next
        Else
            ' Controls are collected first and removed afterwards, because removing from
            ' pnl.Controls inside its own For Each would break the enumeration.
            Dim ArrayForm As New ArrayList
            pnl = aktPanel()
            For Each ctr In pnl.Controls
                If TypeOf (ctr) Is Button Then
                    If ctr.Name = "" Then
                        ArrayForm.Add(ctr)
                    Else
                        ' Math.Min keeps Substring valid for names shorter than four characters; a
                        ' one-character name yields just that character.
                        buttonart = ctr.Name.Substring(0, Math.Min(4, ctr.Name.Length))
                        If buttonart = "Butt" Or buttonart = "Zusa" Then
                            ArrayForm.Add(ctr)
                        End If
                    End If
                ElseIf TypeOf (ctr) Is OvalButton Then
                    ArrayForm.Add(ctr)
                ElseIf TypeOf (ctr) Is Label Then
                    buttonart = ctr.Name.Substring(0, Math.Min(4, ctr.Name.Length))
                    If buttonart = "Text" Then
                        ArrayForm.Add(ctr)
                    End If
                ElseIf TypeOf (ctr) Is PictureBox Then
                    ArrayForm.Add(ctr)
                End If
            Next
            For Each ctr In ArrayForm
                pnl.Controls.Remove(ctr)
            Next
            BelegteTische_einlesen()
            ' Unlike Buttons_enablenRes, the recreation here passes False to CreateButtonsNeu and
            ' calls CreateLabel and CreateBitmap without a panel argument.
            CreateButtonsNeu(pnl, False)
            CreateLabel()
            CreateBitmap()

        End If
    End Sub
    ''' <summary>
    ''' Updates existing table controls in place instead of recreating them. It rereads the occupied
    ''' tables, then handles "Butt" buttons and all oval buttons whose Tag is a key in hashButtons
    ''' and whose setting has a non-empty bezeichnung. Reservations are drawn on them when
    ''' isReservierung is set. Any exception is logged with WSNR and not rethrown, so a failure
    ''' leaves the rest of the panel unrefreshed.
    ''' </summary>
    Private Sub Buttons_refresh(ByVal usePanel As Boolean, ByVal pnl As Panel)
        Try
            Dim buttonart As String
            Dim ctr As Control
            Dim aktPnl As Panel
            BelegteTische_einlesen()
            If usePanel Then
                aktPnl = pnl
            Else
                aktPnl = aktPanel()
            End If
            For Each ctr In aktPnl.Controls
                If TypeOf (ctr) Is Button Then
                    buttonart = ctr.Name.Substring(0, Math.Min(4, ctr.Name.Length))
                    If buttonart = "Butt" Then
                        If hashButtons.ContainsKey(ctr.Tag) Then
                            Dim editButtonRawSetting As clsButtonSetting = DirectCast(hashButtons(ctr.Tag), clsButtonSetting)
                            Dim editButton As Button = DirectCast(ctr, Button)
                            ' RefreshButtons takes both a Button and an OvalButton, so a new
                            ' OvalButton is created for each plain button; it is not added to any
                            ' panel.
                            Dim editOvalButton As New OvalButton()
                            If String.IsNullOrEmpty(editButtonRawSetting.bezeichnung) Then Continue For
                            RefreshButtons(editButtonRawSetting, editButton, editOvalButton)
                            If isReservierung = True Then CreateResOnButtons(editButton, editButtonRawSetting.bezeichnung)
                        End If
                    End If
                ElseIf TypeOf (ctr) Is OvalButton Then
                    If hashButtons.ContainsKey(ctr.Tag) Then
                        Dim editOvalButtonRawSetting As clsButtonSetting = DirectCast(hashButtons(ctr.Tag), clsButtonSetting)
                        Dim editOvalButton As OvalButton = DirectCast(ctr, OvalButton)
                        Dim editButton As New Button()
                        If String.IsNullOrEmpty(editOvalButtonRawSetting.bezeichnung) Then Continue For
                        RefreshButtons(editOvalButtonRawSetting, editButton, editOvalButton)
                        If isReservierung = True Then CreateResOnOvalButtons(editOvalButton, editOvalButtonRawSetting.bezeichnung)
                    End If
                End If
            Next
        Catch Exp As Exception
            Dim msgExp As New LogException.clsLogException(Exp, WSNR)
        End Try

    End Sub
    ''' <summary>
    ''' Applies the same removal set as Buttons_enablen(False), but to the panel passed in. The
    ''' controls are then rebuilt on that panel with CreateButtonsNeu(pnl, True), CreateLabel(pnl)
    ''' and CreateBitmap(pnl).
    ''' </summary>
    Private Sub Buttons_enablenRes(ByVal pnl As Panel)
        Dim buttonart As String
        Dim ctr As Control
        Dim Alleentsperren As Boolean = False
        'Enablen von allen Buttons und allen Buttonstexten und Bitmaps
        If Alleentsperren Then
            For Each ctr In pnl.Controls
                If TypeOf (ctr) Is Button Then
                    ctr.Enabled = True
                ElseIf TypeOf (ctr) Is OvalButton Then
                    ctr.Enabled = True
                ElseIf TypeOf (ctr) Is Label Then
                    ctr.Enabled = True
                ElseIf TypeOf (ctr) Is PictureBox Then
                    ctr.Enabled = True
                ElseIf TypeOf (ctr) Is Panel Then
                    ctr.Enabled = True
                End If
            Next
        Else
            Dim ArrayForm As New ArrayList
            For Each ctr In pnl.Controls
                If TypeOf (ctr) Is Button Then
                    If ctr.Name = "" Then
                        ArrayForm.Add(ctr)
                    Else
                        buttonart = ctr.Name.Substring(0, Math.Min(4, ctr.Name.Length))
                        If buttonart = "Butt" Or buttonart = "Zusa" Then
                            ArrayForm.Add(ctr)
                        End If
                    End If
                ElseIf TypeOf (ctr) Is OvalButton Then
                    ArrayForm.Add(ctr)
                ElseIf TypeOf (ctr) Is Label Then
                    buttonart = ctr.Name.Substring(0, Math.Min(4, ctr.Name.Length))
                    If buttonart = "Text" Then
                        ArrayForm.Add(ctr)
                    End If
                ElseIf TypeOf (ctr) Is PictureBox Then
                    ArrayForm.Add(ctr)
                End If
            Next
            For Each ctr In ArrayForm
                pnl.Controls.Remove(ctr)
            Next
            BelegteTische_einlesen()
            CreateButtonsNeu(pnl, True)
            CreateLabel(pnl)
            CreateBitmap(pnl)

        End If
    End Sub

    ''' <summary>
    ''' Removes only the "Butt" table buttons and oval buttons of the active panel, leaving labels,
    ''' bitmaps, extras and unnamed controls in place. It then rereads the occupied tables and calls
    ''' CreateButtonsNeu with a new Panel and False.
    ''' </summary>
    Private Sub nurButtons_neuaufbauen()
        Dim pnl As Panel
        Dim ArrayForm As New ArrayList
        pnl = aktPanel()
        Dim ctr As Control
        Dim buttonart As String
        For Each ctr In pnl.Controls
            If TypeOf (ctr) Is Button Then
                If ctr.Name = "" Then
                    Continue For
                Else
                    buttonart = ctr.Name.Substring(0, Math.Min(4, ctr.Name.Length))
                    If buttonart = "Butt" Then
                        ArrayForm.Add(ctr)
                    End If
                End If
            ElseIf TypeOf (ctr) Is OvalButton Then
                If ctr.Name = "" Then
                    Continue For
                Else
                    buttonart = ctr.Name.Substring(0, Math.Min(4, ctr.Name.Length))
                    If buttonart = "Butt" Then
                        ArrayForm.Add(ctr)
                    End If
                End If
            End If
        Next
        For Each ctr In ArrayForm
            pnl.Controls.Remove(ctr)
        Next
        BelegteTische_einlesen()
        CreateButtonsNeu(New Panel, False)
    End Sub
    ''' <summary>
    ''' Removes the "Raum" buttons from the form's own controls, not from a panel; the removed
    ''' controls are not disposed here.
    ''' </summary>
    Private Sub Raum_disablen()
        Dim ArrayForm As New ArrayList
        Dim ctr As Control
        Dim buttonart As String
        For Each ctr In Me.Controls
            If TypeOf (ctr) Is Button Then
                If ctr.Name = "" Then
                    Continue For
                Else
                    buttonart = ctr.Name.Substring(0, Math.Min(4, ctr.Name.Length))
                    If buttonart = "Raum" Then
                        ArrayForm.Add(ctr)
                    End If
                End If
            End If
        Next
        For Each ctr In ArrayForm
            Me.Controls.Remove(ctr)
        Next
    End Sub
    ''' <summary>
    ''' Removes the "zimZ" buttons from the form's own controls and disposes each one after removal.
    ''' </summary>
    Private Sub Zimmer_disablen()
        Dim ArrayForm As New ArrayList
        Dim ctr As Control
        Dim buttonart As String
        For Each ctr In Me.Controls
            If TypeOf (ctr) Is Button Then
                If ctr.Name = "" Then
                    Continue For
                Else
                    buttonart = ctr.Name.Substring(0, Math.Min(4, ctr.Name.Length))
                    If buttonart = "zimZ" Then
                        ArrayForm.Add(ctr)
                    End If
                End If
            End If
        Next
        For Each ctr In ArrayForm
            Me.Controls.Remove(ctr)
            ctr.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Works on the form's own controls: named buttons and oval buttons starting with "Zusa" are
    ''' disabled, every other named one is enabled, and unnamed ones are left unchanged.
    ''' </summary>
    Private Sub NurButtons_enablen()
        Dim ctr As Control
        Dim buttonart As String

        For Each ctr In Me.Controls
            If TypeOf (ctr) Is Button Then
                'Zusatzelemente sperren
                If ctr.Name = "" Then
                    Continue For
                End If
                buttonart = ctr.Name.Substring(0, Math.Min(4, ctr.Name.Length))
                If buttonart = "Zusa" Then
                    ctr.Enabled = False
                Else
                    ctr.Enabled = True
                End If
            ElseIf TypeOf (ctr) Is OvalButton Then
                If ctr.Name = "" Then
                    Continue For
                End If
                buttonart = ctr.Name.Substring(0, Math.Min(4, ctr.Name.Length))
                If buttonart = "Zusa" Then
                    ctr.Enabled = False
                Else
                    ctr.Enabled = True
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Same enabling rule as NurButtons_enablen, applied to the controls of the active panel
    ''' instead of the form.
    ''' </summary>
    Public Sub Zusatzelemente_disablen()
        Dim ctr As Control
        Dim buttonart As String

        For Each ctr In aktPanel().Controls
            If TypeOf (ctr) Is Button Then
                'Zusatzelemente sperren
                If ctr.Name = "" Then
                    Continue For
                End If
                buttonart = ctr.Name.Substring(0, Math.Min(4, ctr.Name.Length))
                If buttonart = "Zusa" Then
                    ctr.Enabled = False
                Else
                    ctr.Enabled = True
                End If
            ElseIf TypeOf (ctr) Is OvalButton Then
                If ctr.Name = "" Then
                    Continue For
                End If
                buttonart = ctr.Name.Substring(0, Math.Min(4, ctr.Name.Length))
                If buttonart = "Zusa" Then
                    ctr.Enabled = False
                Else
                    ctr.Enabled = True
                End If
            End If
        Next
    End Sub

#End Region

End Class
