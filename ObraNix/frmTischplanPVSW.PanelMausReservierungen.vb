#Region "Imports"

Imports System.Resources
Imports clsTransTischplan
Imports Reservierung
Imports LogException
Imports System.Windows.Forms
Imports System.Drawing

#End Region

Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

#Region "Variables"

    ' Käfig

    ' aktuell angezeigte Raumnummer

    ' unterschiedliche Bildschrimauflösung - Position der Objekte muss angepasst werden (kleiner 1,0)

    ' maximale Position der Objekte im Panel

    ' wird ein Button im Panel oder in der Titelleiste aufgerufen

    ' alle Tische die auf dem Plan vorhanden sind


    ' fremdbelegter Tisch

    ' Teilung des Tisches setzen

    'für Reservierung
    'für die Gast ein/auschecken

    'new Tooltip Icon

#End Region

#Region "Ereignisse"

#Region "MouseDown"

    ''' <summary>
    ''' Records the drag start for the rectangle used by Panel_MouseMove and Panel_MouseUp. A press
    ''' at or beyond maxXPosition or maxYPosition, with any mouse button, sets AusserhalbdesBereichs
    ''' so both later handlers do nothing. Inside the area only a left press clears the flag, so a
    ''' right press there leaves the previous value in place.
    ''' </summary>
    Private Sub Panel_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        TextBox1.Focus()

        ' Nach rechts unten aufziehen
        XAnfang = e.X
        ' XAnfang and YAnfang are set before the range check, so they hold the press point even
        ' when the press is rejected.
        YAnfang = e.Y

        ' falls außerhalb des Bereichs
        If XAnfang >= maxXPosition Then

            AusserhalbdesBereichs = True
            Exit Sub
        ElseIf YAnfang >= maxYPosition Then

            AusserhalbdesBereichs = True
            Exit Sub
        End If

        ' neuer Linksklick = rechter Button löschen
        If e.Button <> MouseButtons.Left Then Exit Sub

        AusserhalbdesBereichs = False

        ' The start is clamped to offsetX and offsetY; for example, offsetX 10 and a press at X 4
        ' give startX 10. endX and endY equal the start, so the first MouseMove erases a zero-size
        ' frame.
        startX = Math.Max(e.X, offsetX)
        startY = Math.Max(e.Y, offsetY)
        endX = startX
        endY = startY

    End Sub

#End Region

#Region "MouseMove"

    ''' <summary>
    ''' Draws the dashed drag frame while the left button is held, and only in one of the three
    ''' creation modes: button, round button or label.
    ''' </summary>
    Private Sub Panel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If AusserhalbdesBereichs = True Then Exit Sub

        If (Buttons_erzeugen = False) And (Runden_Button_erzeugen = False) And (lblAnlegen = False) Then
            Exit Sub
        End If

        If e.Button <> MouseButtons.Left Then
            Exit Sub
        End If

        Dim aktPoint As Point, rect As Rectangle

        ' DrawReversibleFrame works in screen coordinates, so the start point is converted through
        ' the control that raised the event. Drawing the same frame twice restores the screen, so
        ' the previous rectangle is drawn once more before the end point moves.
        aktPoint = New Point(startX, startY)
        aktPoint = DirectCast(sender, Control).PointToScreen(aktPoint)
        rect = New Rectangle(aktPoint.X, aktPoint.Y, endX - startX, endY - startY)
        ControlPaint.DrawReversibleFrame(rect, Color.Black, FrameStyle.Dashed)
        ' altes Rechteck löschen
        endX = Math.Min(e.X, Width)
        endY = Math.Min(e.Y, Height)

        rect = New Rectangle(aktPoint.X, aktPoint.Y, endX - startX, endY - startY)
        ControlPaint.DrawReversibleFrame(rect, Color.Black, FrameStyle.Dashed)
        ' neues Rechteck zeichnen

    End Sub

#End Region

#Region "MouseUp"

    ''' <summary>
    ''' Finishes a drag on the panel. The checks run in a fixed order, and the first one that fails
    ''' shows its message and stops. After them a label, a round button or a rectangular button is
    ''' created, depending on the active mode. Any exception is logged and reported, "Fehler" is
    ''' passed to Tischnummer_uebergeben and the form closes.
    ''' </summary>
    Private Sub Panel_MouseUp(ByVal sender As Object, _
                     ByVal e As System.Windows.Forms.MouseEventArgs)

        Try

            ' DirectCast throws if the sender is not a Panel; that ends in the Catch and closes
            ' the form.
            Dim refPnl As Windows.Forms.Panel = DirectCast(sender, Panel)

            Dim pName As String = refPnl.Name

            Dim aktPnl As Windows.Forms.Panel = aktPanel()

            ' Panel_MouseDown sets this flag for presses outside maxXPosition or maxYPosition.
            If AusserhalbdesBereichs = True Then Exit Sub

            If Raumbutton_weiss() = False Then

                ' Repainting the panel and the form before the dialog clears the dashed frame that
                ' MouseMove left on the screen.
                aktPnl.Refresh()
                Me.Refresh()

                Dim MsgBox As New frmMessagebox(clsTrans.TransText(1516), clsTrans.TransText(1058).Trim, _
                                                3, 1)
                MsgBox.ShowDialog()

                Exit Sub

            End If

            ' Creating anything needs a current room number other than 0.
            If ((Buttons_erzeugen = True) Or (Runden_Button_erzeugen = True) Or (lblAnlegen = True)) Then
                If AktuelleRaumnummer = 0 Then

                    aktPnl.Refresh()
                    Me.Refresh()

                    Dim MsgBox As New frmMessagebox(clsTrans.TransText(1517), clsTrans.TransText(1058).Trim, _
                                                    3, 1)
                    MsgBox.ShowDialog()

                    Exit Sub
                End If
            End If

            ' Label mode needs text in txtText. The form stays in label mode either way; with
            ' empty text, focus goes back to txtText.
            If lblAnlegen = True Then
                If txtText.Text = "" Then

                    aktPnl.Refresh()
                    Me.Refresh()

                    Dim MsgBox As New frmMessagebox(clsTrans.TransText(1518), clsTrans.TransText(1058).Trim, _
                                                    3, 1)
                    MsgBox.ShowDialog()
                    txtText.Focus()
                Else
                    Label_anlegen(sender, e)
                    Tischplan_geaendert = True
                End If
                Exit Sub
            End If

            ' ButtonAussehen also leads here, even when Buttons_erzeugen is set, so this check has
            ' to come before the rectangular-button branch.
            If Runden_Button_erzeugen = True Or ButtonAussehen = True Then
                ' Falls ein Button rotiert sein sollte - Einstellung zurücksetzen
                clsRotieren.rotWinkel = 0
                Runder_Button(sender, e)
                Tischplan_geaendert = True
                aktPnl.Refresh()
                Me.Refresh()
                Exit Sub
            End If

            If Buttons_erzeugen = True Then

no_tischnr:
                Dim AnlegenButton_Button As Button

                ' Neue Tischnummer vergeben.

                Dim iChange As Integer = 1

                Dim newID As Integer = 1

                Dim zus As Integer = 1

                AnlegenButton_Button = New Button()

                ' This refills dtAllgemein, whose ID column is walked below.
                ButtonDataset_erstellen(0, 19)

                Dim thisDataset As Integer

                thisDataset = dtAllgemein.Rows.Count

                ' Each ID at or below the counter bumps the counter, and an ID above it leaves
                ' newID at the gap. IDs 1, 2, 3 give 4; IDs 1, 3, 4 give 2. The result depends on
                ' row order (3 then 1 gives 2), and the Do While loop below steps past any ID that
                ' CheckButtonID still reports as used.
                For Each cRow In dtAllgemein.Rows

                    If iChange >= CInt(cRow("ID")) Then
                        iChange += 1
                        newID = iChange
                    ElseIf iChange < CInt(cRow("ID")) Then
                        newID = iChange
                    Else
                        newID = iChange
                        Exit For
                    End If
                Next

                ' The loop ends at the first ID for which CheckButtonID returns False.
                Do While telvevexAccess.CheckButtonID(newID, False) = True
                    ' falls in dem Raum die ID der Buttons schon vergeben ist
                    newID += 1
                Loop


                ' zus is passed to NeuenButton_speichern as 0.
                zus = 0

                ' Position berechnen

                XEnde = e.X
                ' The release point is stored in XEnde and YEnde before Button_Position_berechnen
                ' runs.
                YEnde = e.Y

                Button_Position_berechnen()
                ' The ButtonHeight field, initially 25, is overwritten with rButtonHeight (45) and
                ' keeps that value after this call.
                ButtonHeight = rButtonHeight

                ' The overshoot is measured from startX but subtracted from buttonXPos. With
                ' maxXPosition 800, startX 780 and width 45, 825 - 800 = 25, so buttonXPos moves
                ' 25 to the left. Y works the same way with the height.
                If (startX + rButtonWidth > maxXPosition) Then

                    buttonXPos = buttonXPos - ((startX + rButtonWidth) - maxXPosition)

                End If

                If (startY + ButtonHeight > maxYPosition) Then

                    buttonYPos = buttonYPos - ((startY + ButtonHeight) - maxYPosition)

                End If

                AnlegenButton_Button.SetBounds(buttonXPos, buttonYPos, rButtonWidth, ButtonHeight)

                ' Nähere Eigenschaften des Buttons
                AnlegenButton_Button.ForeColor = Color.Yellow
                ' The font size scales with FaktorAufloesungX; a factor of 0.8 gives 7.8 pt.
                AnlegenButton_Button.Font = New Drawing.Font("Arial", CSng(9.75 * FaktorAufloesungX), FontStyle.Regular)

                ' Standardmaßig vergebene Bezeichnung
                Dim iCol, rCol As Integer
                Dim cText As String


                ' Normal tables are green, enabled, and named and tagged "Button n". Zusatzelement
                ' items are blue, disabled and named "Zusatzelement n". Both are saved through
                ' NeuenButton_speichern before they are added to the panel, and both get the same
                ' three mouse handlers.
                If Zusatzelement = False Then
                    AnlegenButton_Button.Text = ""
                    AnlegenButton_Button.Tag = "Button " & CStr(newID) & ""
                    AnlegenButton_Button.Name = "Button " & CStr(newID) & ""
                    cText = "Button " & CStr(newID) & ""

                    ' iCol and rCol hold the same colour as an ARGB integer; Color.FromArgb
                    ' followed by ToArgb returns the value unchanged.
                    iCol = Color.FromArgb(Color.Green.ToArgb).ToArgb
                    rCol = Color.FromArgb(Color.Green.ToArgb).ToArgb

                    AnlegenButton_Button.BackColor = Color.Green

                    ' Button abspeichern
                    NeuenButton_speichern(newID, zus, buttonXPos, buttonYPos, cText, iCol, rCol, 0, False, 1)
                    AnlegenButton_Button.Tag = cText

                    AddHandler AnlegenButton_Button.MouseUp, AddressOf Button_MouseUp
                    AddHandler AnlegenButton_Button.MouseMove, AddressOf Button_MouseMove
                    AddHandler AnlegenButton_Button.MouseDown, AddressOf Button_MouseDown
                    aktPnl.Controls.Add(AnlegenButton_Button)
                Else
                    AnlegenButton_Button.Text = ""
                    AnlegenButton_Button.Tag = "Zusatzelement " & CStr(newID) & ""
                    AnlegenButton_Button.Name = "Zusatzelement " & CStr(newID) & ""
                    cText = "Zusatzelement " & CStr(newID) & ""

                    iCol = Color.FromArgb(Color.Blue.ToArgb).ToArgb
                    rCol = Color.FromArgb(Color.Blue.ToArgb).ToArgb

                    AnlegenButton_Button.BackColor = Color.Blue
                    ' A disabled button does not raise its mouse events, so the handlers added
                    ' below stay idle while it is disabled.
                    AnlegenButton_Button.Enabled = False

                    ' Button abspeichern
                    NeuenButton_speichern(newID, zus, buttonXPos, buttonYPos, cText, iCol, rCol, 0, False, 1)
                    AnlegenButton_Button.Tag = cText

                    AddHandler AnlegenButton_Button.MouseUp, AddressOf Button_MouseUp
                    AddHandler AnlegenButton_Button.MouseMove, AddressOf Button_MouseMove
                    AddHandler AnlegenButton_Button.MouseDown, AddressOf Button_MouseDown
                    aktPnl.Controls.Add(AnlegenButton_Button)
                End If
                ' Only this path and the label and round-button paths mark the plan as changed.
                Tischplan_geaendert = True

                aktPnl.Refresh()
                Me.Refresh()

            Else

                Exit Sub

            End If

        Catch ex As Exception

            Dim LogTisch As New clsLogException(ex, WSNR)

            ' With a missing database the flag is reset before the form closes, so it no longer
            ' holds after this handler.
            If Datenbank_nichtgefunden Then

                Dim MsgBox As New frmMessagebox(clsTrans.TransText(1500) + ex.Message + "!", clsTrans.TransText(1058).Trim, _
                                                2, 1)
                MsgBox.ShowDialog()

                Tischnummer_uebergeben("Fehler")

                Datenbank_nichtgefunden = False

                Me.Close()

                Exit Sub

            End If

            Dim MsgBox2 As New frmMessagebox(clsTrans.TransText(1501) + ex.Message + "!", clsTrans.TransText(1058).Trim, _
                                             2, 1)
            MsgBox2.ShowDialog()

            ' Every other error also reports "Fehler" and closes the form.
            Tischnummer_uebergeben("Fehler")

            Me.Close()

        End Try

    End Sub


#End Region

    ''' <summary>
    ''' Shows reservation state on a rectangular table button. When reservations are active, every
    ''' ResList2 entry whose Table equals the button text as a number adds its tooltip text, and the
    ''' first such entry decides status, group and guest kind. The icon chosen from that status
    ''' becomes the button image; without any match, an existing image is removed. Errors are logged
    ''' and shown in a message box.
    ''' </summary>
    Private Sub CreateResOnButtons(ByVal b As Windows.Forms.Button, ByVal bBez As String)

        Dim reservationArival As String = String.Empty

        Dim ResStatus As String = String.Empty
        Dim ResSMGroup As Boolean = False
        Dim ResGroupID As String = String.Empty
        Dim ResSMAbsender As Boolean = False
        Dim ResNormalerGast As Boolean = False
        ' Starts as "Info", so the tooltip always begins with that word.
        Dim tooltipText As String = "Info"
        Dim foundRes As Boolean = False

        Dim iconRes As Icon

        Try

            If Me.isReservierung Then

                If Not String.IsNullOrEmpty(bBez) Then

                    'mit foreach ist es sicherer (indexof liefert gelegentlich zuviele Elemente.)

                    For Each ResTable In Me.ResList2

                        ' The conversion to Long throws for text that is not a whole number, which
                        ' ends in the Catch.
                        If CType(bBez, Long) = ResTable.Table Then

                            ' reservationArival is copied from the running text each time, so
                            ' after the loop it holds the text of every matching reservation.
                            tooltipText += ResTable.GetToolTipText()

                            reservationArival = tooltipText

                            If foundRes = False Then
                                ResStatus = ResTable.Status
                                ResSMGroup = ResTable.Gruppe
                                ResSMAbsender = ResTable.Hotelgast
                                ResNormalerGast = ResTable.IsNormalerGast()
                                ResGroupID = ResTable.GesRaumID
                                foundRes = True
                            End If

                        End If

                    Next

                End If

                'Symbole einfügen, wenn Reservierung vorliegt
                iconRes = My.Resources.gr_clock

                ' reservationArival is non-empty only when at least one reservation matched.
                If Not String.IsNullOrEmpty(reservationArival) Then

                    Dim Calculated_Code As Integer = 0
                    ' The old image is kept so it can be disposed once it has been replaced.
                    Dim oldImage As Image = b.Image

                    ' With status "A", groups get a colour icon per group and hotel guests a house
                    ' icon (house_Nor for normal guests, home2 otherwise). Anything else keeps the
                    ' gr_clock icon set above.
                    If ResStatus = "A" Then

                        If ResSMGroup Then

                            'nimm einfach den nächsten Farbindex, falls noch nicht in der Hashtable, sonst nimm den vorhandenen.
                            Calculated_Code = hashIcos.Count

                            ' The index wraps. With 12 groups already in hashIcos, a 13th group
                            ' gets index 0 and shares the first group's icon. hashIcos is a form
                            ' field, so a group keeps the same icon on every button and on later
                            ' calls.
                            If Calculated_Code > 11 Then Calculated_Code = 0


                            If hashIcos.Contains(ResGroupID) Then
                                iconRes = CType(hashIcos(ResGroupID), Icon)
                            Else
                                hashIcos.Add(ResGroupID, icoList(Calculated_Code))
                                iconRes = icoList(Calculated_Code)
                            End If

                            b.Image = iconRes.ToBitmap()

                        ElseIf ResSMAbsender Then

                            If ResNormalerGast Then
                                iconRes = My.Resources.house_Nor
                            Else
                                iconRes = My.Resources.home2
                            End If

                            b.Image = iconRes.ToBitmap

                        Else

                            'normale Reservierung

                            b.Image = iconRes.ToBitmap()

                        End If


                    End If


                    ' "N" shows user, "V" bl_clock and "U" or_clock. Any other status leaves the
                    ' image as it was.
                    If ResStatus = "N" Then

                        iconRes = My.Resources.user
                        b.Image = iconRes.ToBitmap()

                    End If

                    If ResStatus = "V" Then

                        iconRes = My.Resources.bl_clock

                        b.Image = iconRes.ToBitmap()

                    End If

                    If ResStatus = "U" Then

                        iconRes = My.Resources.or_clock

                        b.Image = iconRes.ToBitmap()

                    End If

                    ' The previous bitmap is disposed only when it was actually replaced; statuses
                    ' that set no image leave it alone.
                    If oldImage IsNot Nothing AndAlso oldImage IsNot b.Image Then
                        oldImage.Dispose()
                    End If

                    ' Status "E" leaves before text alignment and tooltip are set, so an "E" table
                    ' keeps its previous tooltip.
                    If ResStatus = "E" Then

                        Exit Sub

                    End If

                    ' The text moves to the right while the icon sits at the top left.
                    b.TextAlign = ContentAlignment.MiddleRight

                    toolTip1.ToolTipTitle = "Info"
                    toolTip1.SetToolTip(b, reservationArival)

                    b.ImageAlign = ContentAlignment.TopLeft

                Else

                    ' Only a button that still carries an image is reset. reservationArival is
                    ' empty here, so the tooltip is set to empty text.
                    If Not IsNothing(b.Image) Then

                        b.Image.Dispose()
                        b.Image = Nothing
                        b.TextAlign = ContentAlignment.MiddleCenter
                        toolTip1.ToolTipTitle = "Info"
                        toolTip1.SetToolTip(b, reservationArival)

                    End If
                End If
            End If

        Catch ex As Exception
            Dim lEx As New clsLogException(ex, WSNR)
            MessageBox.Show("CreateResOnButtons: " + ex.Message)
        End Try
    End Sub

#Region "Neue Prozeduren für Ovale"
    ''' <summary>
    ''' Counterpart for oval buttons, with the same matching and icon choice. Here the image is in
    ''' b.PictureBox1, and ShowIcon and UnShowIcon switch its display. The tooltip starts empty and
    ''' is set on both the picture box and the button. There is no Try, so a non-numeric bBez lets
    ''' the conversion exception reach the caller.
    ''' </summary>
    Private Sub CreateResOnOvalButtons(ByVal b As OvalButton, ByVal bBez As String)

        Dim reservationArival As String = String.Empty

        Dim ResStatus As String = String.Empty
        Dim ResSMGroup As Boolean = False
        Dim ResGroupID As String = String.Empty
        Dim ResSMAbsender As Boolean = False
        Dim ResNormalerGast As Boolean = False
        Dim tooltipText As String = String.Empty
        Dim foundRes As Boolean = False

        Dim iconRes As Icon

        If Me.isReservierung Then

            If Not String.IsNullOrEmpty(bBez) Then

                'mit foreach ist es sicherer (indexof liefert gelegentlich zuviele Elemente.)

                For Each ResTable In Me.ResList2

                    If CType(bBez, Long) = ResTable.Table Then

                        tooltipText += ResTable.GetToolTipText()

                        reservationArival = tooltipText

                        If foundRes = False Then
                            ResStatus = ResTable.Status
                            ResSMGroup = ResTable.Gruppe
                            ResSMAbsender = ResTable.Hotelgast
                            ResNormalerGast = ResTable.IsNormalerGast()
                            ResGroupID = ResTable.GesRaumID
                            foundRes = True
                        End If

                    End If

                Next

            End If

            'Symbole einfügen, wenn Reservierung vorliegt
            iconRes = My.Resources.gr_clock

            If Not String.IsNullOrEmpty(reservationArival) Then

                Dim Calculated_Code As Integer = 0
                Dim oldImage As Image = b.PictureBox1.Image

                If ResStatus = "A" Then

                    If ResSMGroup Then

                        'nimm einfach den nächsten Farbindex, falls noch nicht in der Hashtable, sonst nimm den vorhandenen.
                        Calculated_Code = hashIcos.Count

                        ' As for rectangular buttons, a 13th new group wraps to index 0 and shares
                        ' the first icon.
                        If Calculated_Code > 11 Then Calculated_Code = 0

                        If hashIcos.Contains(ResGroupID) Then
                            iconRes = CType(hashIcos(ResGroupID), Icon)
                        Else
                            hashIcos.Add(ResGroupID, icoList(Calculated_Code))
                            iconRes = icoList(Calculated_Code)
                        End If
                        b.PictureBox1.Image = iconRes.ToBitmap()

                    ElseIf ResSMAbsender Then

                        If ResNormalerGast Then
                            iconRes = My.Resources.house_Nor
                        Else
                            iconRes = My.Resources.home2
                        End If

                        b.PictureBox1.Image = iconRes.ToBitmap

                    Else

                        'normale Reservierung

                        iconRes = My.Resources.gr_clock
                        b.PictureBox1.Image = iconRes.ToBitmap()

                    End If


                End If


                If ResStatus = "N" Then

                    iconRes = My.Resources.user

                    b.PictureBox1.Image = iconRes.ToBitmap()

                End If

                If ResStatus = "V" Then

                    iconRes = My.Resources.bl_clock

                    b.PictureBox1.Image = iconRes.ToBitmap()

                End If

                If ResStatus = "U" Then

                    iconRes = My.Resources.or_clock

                    b.PictureBox1.Image = iconRes.ToBitmap()

                End If

                If oldImage IsNot Nothing AndAlso oldImage IsNot b.PictureBox1.Image Then
                    oldImage.Dispose()
                End If

                ' Status "E" skips the tooltips and ShowIcon and keeps the previous display.
                If ResStatus = "E" Then

                    Exit Sub
                End If

                toolTip1.ToolTipTitle = "Info"
                Me.toolTip1.SetToolTip(b.PictureBox1, tooltipText)
                toolTip1.SetToolTip(b, tooltipText)

                b.ShowIcon(iconRes)

            Else

                ' With no match, both tooltips get empty text and the icon is hidden, even if none
                ' was shown.
                toolTip1.ToolTipTitle = "Info"
                Me.toolTip1.SetToolTip(b.PictureBox1, tooltipText)
                toolTip1.SetToolTip(b, tooltipText)

                b.UnShowIcon()


            End If

        End If

    End Sub
#End Region

    ''' <summary>
    ''' Colours one table button from the occupied-table list. The first entry in alBelegte_Tische
    ''' that equals the button text, or lies no more than 0.99 above its number, marks the button
    ''' occupied, is removed, and picks magenta, red or Farbe_fremdbelegt. Otherwise the stored
    ''' colours from buttsett are applied. nButton or oButton is used depending on
    ''' buttsett.isOvalButton. Errors are only logged.
    ''' </summary>
    Private Sub RefreshButtons(buttsett As clsButtonSetting, nButton As Windows.Forms.Button, oButton As OvalButton)
        Dim divPanel As Windows.Forms.Panel
        Dim divBackColor, divBackColor2 As Integer
        Dim divText As String
        Dim divAngle As Integer
        Dim x As Integer = 0

        Dim buttontext As String

        Dim BtnTischPos As Integer = 0
        Dim TischPos As Integer
        Dim BtnTischPosEnd As Integer

        Dim TischTempVar As Double = 0
        Dim zusTischVar As Double = 0
        Dim neuerTischVar As Double = 0
        Dim gefundenerTisch As Boolean = False
        Dim blVernachTischBez As Boolean = False
        Dim blTischbelegt As Boolean = False
        Dim blnEntfernt As Boolean = False
        Dim isSecondary As Boolean
        Dim belegterTisch As String
        Dim tTable As String = String.Empty


        Try
            buttontext = buttsett.bezeichnung

            ' Prüfen ob Div Button

            For Each belegterTisch In alBelegte_Tische
                ' Both values are parsed as Double on every pass; a non-numeric entry or button
                ' text throws into the Catch.
                TischTempVar = Double.Parse(belegterTisch)
                zusTischVar = Double.Parse(Trim(buttontext))
                neuerTischVar = zusTischVar + 0.99

                ' Example: button "12" and entry "12.5" give 12 <= 12.5 <= 12.99, a match with
                ' gefundenerTisch True, so Tischrot_violett gets 12 and True. Entry "12" matches
                ' with gefundenerTisch False and is passed as 12 alone. Entry "13" does not match.
                If Trim(buttontext) = belegterTisch Or (TischTempVar >= zusTischVar And TischTempVar <= neuerTischVar) Then

                    If TischTempVar > zusTischVar And TischTempVar <= neuerTischVar Then
                        gefundenerTisch = True
                    Else
                        gefundenerTisch = False
                    End If

                    ' For operator "10" every match is skipped without setting blnEntfernt, so no
                    ' entry is removed and the button keeps its stored colours.
                    If aktueller_Bediener = "10" Then
                        Continue For
                    End If
                    blnEntfernt = True

                    If gefundenerTisch Then
                        isSecondary = Tischrot_violett(CInt(Fix(TischTempVar)), gefundenerTisch)
                    Else
                        isSecondary = Tischrot_violett(CInt(belegterTisch))
                    End If

                    gefundenerTisch = False
                    ' Once removed, the entry cannot colour another button. Exit For right after
                    ' the removal is required, because changing an ArrayList during For Each makes
                    ' the next step throw.
                    alBelegte_Tische.Remove(belegterTisch)

                    tTable = belegterTisch
                    Exit For
                Else
                    blnEntfernt = False
                End If
            Next
            If blnEntfernt = True Then
                For Each belegterTisch In alTische_vernachlaessigt
                    If Trim(buttontext) = belegterTisch Then
                        blVernachTischBez = True
                        Exit For
                    Else

                        blVernachTischBez = False
                    End If
                Next
                ' Whether the button turns magenta or red depends on whether hashbelegteTische
                ' holds the matched entry.
                If hashbelegteTische.Contains(Trim(tTable)) Then
                    blVernachTischBez = True
                Else
                    blVernachTischBez = False
                End If
            End If

            If blnEntfernt = True Then
                ' isSecondary True gives magenta when the entry is in hashbelegteTische and red
                ' when it is not. isSecondary False gives Farbe_fremdbelegt. The text is black in
                ' all three cases.
                If isSecondary Then
                    If blVernachTischBez = True Then
                        If buttsett.isOvalButton Then
                            oButton.StartColor = Color.Magenta
                            oButton.EndColor = Color.Magenta
                            oButton.ForeColor = Color.Black
                        Else
                            nButton.BackColor = Color.Magenta
                            nButton.ForeColor = Color.Black
                        End If

                    Else
                        If buttsett.isOvalButton Then
                            oButton.StartColor = Color.Red
                            oButton.EndColor = Color.Red
                            oButton.ForeColor = Color.Black
                        Else
                            nButton.BackColor = Color.Red
                            nButton.ForeColor = Color.Black
                        End If


                    End If
                Else
                    If buttsett.isOvalButton Then
                        oButton.StartColor = Farbe_fremdbelegt
                        oButton.EndColor = Farbe_fremdbelegt
                        oButton.ForeColor = Color.Black
                    Else
                        nButton.BackColor = Farbe_fremdbelegt
                        nButton.ForeColor = Color.Black
                    End If

                End If
            Else
                ' Unoccupied oval buttons get a gradient from backColor to backColor2; rectangular
                ' buttons use only backColor.
                If buttsett.isOvalButton Then
                    oButton.StartColor = buttsett.backColor
                    oButton.EndColor = buttsett.backColor2
                    oButton.ForeColor = buttsett.forecolor
                Else
                    nButton.BackColor = buttsett.backColor
                    nButton.ForeColor = buttsett.forecolor
                End If

            End If

            For x = 0 To BtnTischPosEnd - 1
                TischPos = (x + 1) * 10

                ' in itpl_buttonpositions müssen die Dateipositionen der einzelnen Divbuttons eingetragen sein, damit diese abgefragt werden kein.


                Dim ButtonDiv As New OvalButton(Color.FromArgb(divBackColor),
                                                        Color.FromArgb(divBackColor2),
                                                        Me.FarbAngle, divAngle, TischTeilungWidth, 1, 0)


                Kommatische_verschieben(divPanel, divText, True)
            Next
        Catch ex As Exception
            ' The exception is logged only; no message is shown.
            Dim LogTisch As New clsLogException(ex, WSNR)
        End Try
    End Sub
#End Region
End Class
