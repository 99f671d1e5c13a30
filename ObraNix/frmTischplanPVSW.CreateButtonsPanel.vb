' Builds the table plan. For each visible row of dtButtonsAuslesen it places one table control on
' the given panel, scaled by the resolution factors, and adds hidden divider controls for the
' row's Tischkomma count. Before the loop it clears stored rotation entries and runs the dataset
' and neglected-table helpers. Inside the loop it matches each row against alBelegte_Tische,
' alTische_vernachlaessigt and hashbelegteTische to pick the fill colour, and uses the room
' helpers to pick the caption. Round tables and non-button tables become OvalButton controls, and
' button tables become standard Buttons with mouse handlers. Each main control's clsButtonSetting
' is stored in hashButtons under its table designation, and each matched occupied entry is removed
' from alBelegte_Tische.
Option Strict Off
Option Explicit On

Imports Pervasive.Data.SqlClient
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.drawing.drawing2d

Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns nothing. Its results are the controls added to pnl, the entries added to or
    ''' overwritten in hashButtons, the rotation entries registered through Buttonrotiert_eintragen,
    ''' and the occupied entries removed from alBelegte_Tische.
    ''' </summary>
    Private Sub CreateButtons(ByVal pnl As Panel)

        ' s  bestimmt, ob belegte Tische rot/violett oder in der Fremdbelegt-Farbe erscheinen
        ' a = Winkel der Tische
        ' b = Tischbezeichnung.

        Dim s As Boolean

        ' Angle in degrees from the Winkel column. Only the non-button oval path reads it: any
        ' value other than 0 registers the table as rotated, and a value above 90 shifts the left
        ' edge by clsRotieren.ErsterWert.
        Dim a As Integer

        ' Trimmed Tischnummer. It is matched against the occupied list first. A value of "0" is
        ' then blanked, which skips the room lookup and leaves the caption empty.
        Dim b As String

        ' Packed ARGB integers from TischFarbe and TischFarbe2. Free ovals get both as their two
        ' colours, while free standard buttons use only the first.
        Dim nBackColor As Integer

        Dim nBackColor2 As Integer

        ' Schriftfarbe as a packed ARGB integer. Every occupied table replaces it with black.
        Dim nForeColor As Integer

        ' Scaled by the X factor only; for example Schriftgroesse 10 with a factor of 1.2 gives
        ' 12.
        Dim nFontSize As Single

        Dim nFontName As String

        ' Scaled from SizeH and SizeW. The round and non-button paths recompute both with the
        ' factors swapped: Y for width, X for height.
        Dim nButtonHeight As Integer

        Dim nButtonWidth As Integer

        ' TischTeilungWidth... TischButton column, read only when TischRund is not 1. A value of 1
        ' selects a standard Button; any other value selects a rotatable OvalButton.
        Dim nPlace As Integer

        ' Taken from Button_enabled for the designation. The main control and all its dividers
        ' share it.
        Dim bIsDisabled As Boolean

        ' Tischkomma count. One hidden divider is created per unit, so 0 creates none and 3
        ' creates dividers captioned ",10", ",20" and ",30".
        Dim nTableDiff As Integer

        Dim nLeftPos As Integer

        Dim nTopPos As Integer

        ' A value of 1 sends the row down the round-table path whatever TischButton holds.
        Dim nTableIsOval As Integer

        Dim nPosition As Integer

        Dim nSplitt As Integer

        ' Divider suffix, (position + 1) * 10. Assigning Nothing to an Integer gives 0.
        Dim nDivWidth As Integer = Nothing

        ' Set to nButtonWidth - TischTeilungWidth, so nButtonWidth - nDivLeft makes each
        ' rectangular divider exactly TischTeilungWidth wide.
        Dim nDivLeft As Integer

        ' True when the occupied entry lies strictly above the table number but within .99 of it,
        ' for example 12.5 against table 12. Tischrot_violett then gets the whole part and the
        ' flag.
        Dim bTeilungsTisch As Boolean

        ' Current occupied entry parsed as a number.
        Dim nNummer As Double = 0

        ' Lower bound of the range that counts as this table: the table number itself.
        Dim nBereichVon As Double = 0
        ' Upper bound, table number + 0.99; for table 12 the range is 12 to 12.99.
        Dim nBereichBis As Double = 0
        ' Holds the occupied entry that matched this row, for the hashbelegteTische check. It is
        ' reset per row so a free table never reuses the previous row's match.
        Dim sTableNo As String = String.Empty

        ' Loop variable shared by the occupied-list loop and the neglected-list loop.
        Dim sTischnr As String

        Dim sTischbezeichnung As String

        ' Room from Tischnr_Zimmerauslesen; 0 means no room is linked and the plain number is
        ' shown.
        Dim nZimmernummer As Long

        ' Name from Tischbelegung_Nameauslesen. The value "keindsvorhanden" selects the /XX
        ' caption without a name line.
        Dim sZimmerbelegung As String
        Dim bStammgast_da As Boolean

        ' True only when a matching occupied entry was found and consumed for this row.
        Dim buttonBesetzt As Boolean

        ' Read only when the table is occupied. It turns a red table magenta.
        Dim bTischVernachlaessigt As Boolean

        ' A fresh object per row, so hashButtons entries never share one setting object.
        Dim buttonSetting As clsButtonSetting

        ' Created for every row, even round ones, because CreateResOnButtons receives it before
        ' the shape is known. Only the TischButton = 1 path adds it to pnl.
        Dim createTableButton As Button

        Dim createOvalTableButton As OvalButton

        ' Rotation entries from an earlier build are removed first. The flag then starts False, so
        ' the first rotated table in this run calls Buttonrotiert_eintragen with False.
        If Buttonrotiert_eingetragen = True Then
            Call Buttonrotiert_loeschen()
        End If
        Buttonrotiert_eingetragen = False

        ' Both helpers run once, before the loop reads dtButtonsAuslesen and, for occupied tables,
        ' alTische_vernachlaessigt.
        Call ButtonDataset_erstellen(0, 13)
        Call Tische_vernachlaessigt()

        ' One iteration per dataset row. The per-row variables are declared outside the loop, so
        ' they are reset at the top of each iteration.
        For Each cRow In dtButtonsAuslesen.Rows

            buttonSetting = New clsButtonSetting
            createTableButton = New Button

            ' s is not reset here. It is read only when buttonBesetzt is True, and that happens
            ' only after s was assigned for this same row.
            sZimmerbelegung = ""
            buttonBesetzt = False
            bTischVernachlaessigt = False
            bStammgast_da = False
            nZimmernummer = 0
            sTableNo = String.Empty

            'Winkel der Tische in Grad

            a = cRow.Item("Winkel")

            'Wenn Tisch nicht sichtbar, Tisch ausblenden.
            'Sons fährt der Tisch weiter durch das Script.
            If CInt(cRow.Item("Sichtbar")) <> 1 Then
                ' Hidden rows are skipped before any control is built and before alBelegte_Tische
                ' is scanned, so their occupied entries stay in the list for later rows.
                Continue For
            End If

            'Die X Richtung des Buttons
            nLeftPos = CInt(cRow.Item("ButtonX")) * FaktorAufloesungX


            'Die Y Richtung des Buttons
            nTopPos = CInt(cRow.Item("buttonY")) * FaktorAufloesungY

            'Tischbezeichnung
            b = Trim(cRow.Item("Tischnummer"))

            ' 
            '  Abfrage, ob der geöffnete Tisch ebenfalls gerade von einer
            '  anderen Kasse aus geöffnet wird.
            '  alBelegte_Tische enthält die Tischnummmern aller Tische die momentan
            '  von anderen Kassen bearbeitet werden


            For Each sTischnr In alBelegte_Tische

                ' Both values go through Double.Parse with the current culture. A non-numeric
                ' entry or table number throws here, and an empty occupied list skips the loop
                ' entirely.
                nNummer = Double.Parse(sTischnr)
                nBereichVon = Double.Parse(Trim(b))

                ' For example, table 12 accepts any parsed entry from 12 to 12.99.
                nBereichBis = nBereichVon + 0.99

                ' Pruefung, ob Tisch mit extension schon vergeben ist

                If Trim(b) = sTischnr Or nNummer >= nBereichVon And nNummer <= nBereichBis Then

                    ' Separates a split from the whole table. An entry of 12 gives False; 12.5
                    ' gives True because it is above the lower bound.
                    If nNummer > nBereichVon And nNummer <= nBereichBis Then
                        bTeilungsTisch = True
                    Else
                        bTeilungsTisch = False
                    End If

                    ' For operator "10" a match is ignored. The loop moves to the next entry
                    ' without marking the table or removing the entry.
                    If aktueller_Bediener = "10" Then

                        Continue For

                    End If


                    ' From here the matched entry defines this row's occupancy.
                    buttonBesetzt = True

                    ' Tischrot_violett decides red/magenta (True) versus the foreign-occupied
                    ' colour (False). For a split, Fix turns 12.5 into 12 before CInt.
                    If bTeilungsTisch Then
                        'Abfrage, Tischfarbe Rot oder nicht
                        s = Tischrot_violett(CInt(Fix(nNummer)), bTeilungsTisch)

                    Else

                        'Abfrage, Tischfarbe Rot oder nicht
                        s = Tischrot_violett(CInt(sTischnr))

                    End If

                    ' Cleared so the next row does not start with a leftover split state.
                    bTeilungsTisch = False

                    ' The matched entry is consumed, so a later row whose range overlaps cannot
                    ' claim it again. Exit For follows at once, so enumeration does not resume
                    ' over the changed list.
                    alBelegte_Tische.Remove(sTischnr)
                    ' Keeps the exact entry, such as 12.5, for the hashbelegteTische lookup below.
                    sTableNo = sTischnr

                    Exit For

                End If

                ' Reached only for entries that did not match. The flag stays True only through
                ' the Exit For above.
                buttonBesetzt = False

            Next


            ' Neglect is checked only for occupied tables; free tables keep False.
            If buttonBesetzt = True Then

                For Each sTischnr In alTische_vernachlaessigt

                    ' Compared by string against the trimmed table number, so "12" and "12.0" do
                    ' not match.
                    If Trim(b) = sTischnr Then

                        bTischVernachlaessigt = True
                        Exit For

                    End If

                    ' Reached only for non-matching entries. The Exit For above preserves a True
                    ' result.
                    bTischVernachlaessigt = False

                Next

                ' Also marks the table neglected when the matched occupied entry, not the table
                ' number, is in hashbelegteTische; for example, entry 12.5 marks table 12.
                If hashbelegteTische.Contains(Trim(sTableNo)) Then
                    bTischVernachlaessigt = True
                End If
            End If

            ' Receives the table number before "0" is blanked below.
            CreateResOnButtons(createTableButton, b)

            'zusammengelegte alte Nummer wiederaufbereiten
            If Trim(b) = "0" Then b = ""

            'Tischmitbelegung suchen
            If b <> "" Then
                ' CLng of the trimmed number. A result of 0 means no room is linked, so the
                ' caption stays the plain number.
                nZimmernummer = Tischnr_Zimmerauslesen(CLng(Trim(b)))
                If nZimmernummer = 0 Then
                    bStammgast_da = False
                Else


                    bStammgast_da = True


                    ' Only fetched when a room exists. The caption chains below then choose
                    ' between the /XX, /ZI and /SG formats.
                    sZimmerbelegung = Tischbelegung_Nameauslesen(nZimmernummer)

                End If
            End If

            'Die Bezeichnung des Tisches
            sTischbezeichnung = Trim(cRow.Item("ButtonTag"))

            'Wenn Tisch zusammengelegt worden ist, wird hier die übergebene Anzahl 
            ' der alten Tische ausgesucht.
            nSplitt = Anzahlzusammengelegter_Tische(sTischbezeichnung)


            'Die Breite des Tisches.
            nButtonWidth = CInt(cRow.Item("SizeW")) * FaktorAufloesungX

            'Die Höhe des Tisches.
            nButtonHeight = CInt(cRow.Item("SizeH")) * FaktorAufloesungY

            'Die Farbe des Tisches.
            nBackColor = cRow.Item("TischFarbe")

            'Ist der Tisch rund.
            '1 = Oval
            '0 = Geometrischer Tisch
            nTableIsOval = cRow.Item("TischRund")

            'Ist der Tisch ein Buttontisch
            '1 = Geometrischer Tisch
            '0 = Oval
            nPlace = cRow.Item("TischButton")

            'Die Farbe des Tisches.
            nBackColor2 = cRow.Item("TischFarbe2")

            'Die Schriftfarbe des Tisches.
            nForeColor = cRow.Item("Schriftfarbe")
            ' Set on the standard button now. The button path sets it again, and occupied tables
            ' overwrite it with black.
            createTableButton.ForeColor = Color.FromArgb(nForeColor)

            'Der Fontname
            nFontName = Trim(cRow.Item("Schriftart"))

            'Die Fontgroesse
            nFontSize = CSng(cRow.Item("Schriftgroesse")) * FaktorAufloesungX

            ' The font family comes from Schriftart; every control below builds its own Font
            ' instance with the same family and size.
            createTableButton.Font = New Drawing.Font("" + nFontName + "", nFontSize, FontStyle.Regular)

            'Die Anzahl der Kommatische an dem Tisch.
            nTableDiff = cRow.Item("Tischkomma")

            ' The setting keeps the configured row colours and the (possibly blanked) number, even
            ' when the table is drawn in an occupancy colour.
            buttonSetting.backColor = System.Drawing.Color.FromArgb(nBackColor)
            buttonSetting.backColor2 = System.Drawing.Color.FromArgb(nBackColor2)
            buttonSetting.forecolor = System.Drawing.Color.FromArgb(nForeColor)
            buttonSetting.bezeichnung = b

            ' Looked up by designation (ButtonTag), not by table number.
            If Button_enabled(sTischbezeichnung) = True Then

                bIsDisabled = False

            Else : bIsDisabled = True

            End If


            ' Round tables: the OvalButton is placed at the scaled position without any rotation
            ' handling.
            If nTableIsOval = 1 Then

                'Die Breite des Tisches.
                nButtonWidth = CInt(cRow.Item("SizeW")) * FaktorAufloesungY

                'Die Höhe des Tisches.
                nButtonHeight = CInt(cRow.Item("SizeH")) * FaktorAufloesungX

                ' Colour order: occupied with s and neglected gives magenta, occupied with s gives
                ' red, occupied without s gives Farbe_fremdbelegt, and free uses the row colours.
                If buttonBesetzt = True Then

                    If s = True Then
                        If bTischVernachlaessigt = True Then

                            ' Both colour arguments are the same, so the oval shows a single
                            ' colour.
                            createOvalTableButton = New OvalButton(Color.Magenta, Color.Magenta, FarbAngle, nButtonWidth, nButtonHeight, 1, 0)

                            createOvalTableButton.SetBounds(nLeftPos, nTopPos, nButtonWidth, nButtonHeight)


                            ' Captions, for example table 12 with room 104: "12" with no room,
                            ' "12/XX 104 -" for the sentinel name, and "12/ZI 104 -" or "12/SG 104
                            ' -" with the name on a second line, depending on
                            ' Zimmernr_istStammgast.
                            If bStammgast_da = False Then
                                createOvalTableButton.text = b

                            ElseIf sZimmerbelegung = "keindsvorhanden" Then
                                createOvalTableButton.text = "" & b & "/XX " & nZimmernummer & " -"

                            ElseIf Not Zimmernr_istStammgast(nZimmernummer) Then
                                createOvalTableButton.text = "" & b & "/ZI " & nZimmernummer & " -" & Environment.NewLine & "" & sZimmerbelegung & ""

                            Else : createOvalTableButton.text = "" & b & "/SG " & nZimmernummer & " -" & Environment.NewLine & "" & sZimmerbelegung & ""
                            End If

                            ' The designation serves as Tag, Name and hashButtons key.
                            createOvalTableButton.Tag = sTischbezeichnung
                            createOvalTableButton.Name = sTischbezeichnung

                            ' Occupied tables always use black text, whatever Schriftfarbe holds.
                            createOvalTableButton.ForeColor = Color.Black

                            createOvalTableButton.Font = New Drawing.Font("" + nFontName + "", nFontSize, FontStyle.Regular)

                            If bIsDisabled Then
                                createOvalTableButton.Enabled = False
                            Else : createOvalTableButton.Enabled = True
                            End If

                            ' Called after caption, tag and font are set and before the control
                            ' joins pnl.
                            CreateResOnOvalButtons(createOvalTableButton, b)

                            pnl.Controls.Add(createOvalTableButton)

                            buttonSetting.ButtonOval = createOvalTableButton
                            buttonSetting.isOvalButton = True

                            ' Adds or overwrites. If two rows share a designation, the later row's
                            ' setting wins in hashButtons, while both controls stay on pnl.
                            If Not hashButtons.ContainsKey(createOvalTableButton.Tag) Then
                                hashButtons.Add(createOvalTableButton.Tag, buttonSetting)

                            Else
                                hashButtons(createOvalTableButton.Tag) = buttonSetting
                            End If


                        Else

                            ' Same setup as the magenta branch, but in red for tables that are
                            ' occupied and not neglected.
                            createOvalTableButton = New OvalButton(Color.Red, Color.Red, FarbAngle, nButtonWidth, nButtonHeight, 1, 0)

                            createOvalTableButton.SetBounds(nLeftPos, nTopPos, nButtonWidth, nButtonHeight)

                            If bStammgast_da = False Then
                                createOvalTableButton.text = b

                            ElseIf sZimmerbelegung = "keindsvorhanden" Then
                                createOvalTableButton.text = "" & b & "/XX " & nZimmernummer & " -"

                            ElseIf Not Zimmernr_istStammgast(nZimmernummer) Then
                                createOvalTableButton.text = "" & b & "/ZI " & nZimmernummer & " -" & Environment.NewLine & "" & sZimmerbelegung & ""

                            Else : createOvalTableButton.text = "" & b & "/SG " & nZimmernummer & " -" & Environment.NewLine & "" & sZimmerbelegung & ""
                            End If

                            createOvalTableButton.Tag = sTischbezeichnung
                            createOvalTableButton.Name = sTischbezeichnung

                            createOvalTableButton.ForeColor = Color.Black

                            createOvalTableButton.Font = New Drawing.Font("" + nFontName + "", nFontSize, FontStyle.Regular)

                            If bIsDisabled Then
                                createOvalTableButton.Enabled = False
                            Else : createOvalTableButton.Enabled = True
                            End If

                            CreateResOnOvalButtons(createOvalTableButton, b)

                            pnl.Controls.Add(createOvalTableButton)

                            buttonSetting.ButtonOval = createOvalTableButton
                            buttonSetting.isOvalButton = True

                            If Not hashButtons.ContainsKey(createOvalTableButton.Tag) Then
                                hashButtons.Add(createOvalTableButton.Tag, buttonSetting)

                            Else
                                hashButtons(createOvalTableButton.Tag) = buttonSetting
                            End If
                        End If

                    Else

                        ' Occupied without s: drawn in the configured foreign-occupied colour.
                        createOvalTableButton = New OvalButton(Farbe_fremdbelegt, Farbe_fremdbelegt, FarbAngle, nButtonWidth, nButtonHeight, 1, 0)

                        createOvalTableButton.SetBounds(nLeftPos, nTopPos, nButtonWidth, nButtonHeight)

                        If bStammgast_da = False Then
                            createOvalTableButton.text = b

                        ElseIf sZimmerbelegung = "keindsvorhanden" Then
                            createOvalTableButton.text = "" & b & "/XX " & nZimmernummer & " -"

                        ElseIf Not Zimmernr_istStammgast(nZimmernummer) Then
                            createOvalTableButton.text = "" & b & "/ZI " & nZimmernummer & " -" & Environment.NewLine & "" & sZimmerbelegung & ""

                        Else : createOvalTableButton.text = "" & b & "/SG " & nZimmernummer & " -" & Environment.NewLine & "" & sZimmerbelegung & ""
                        End If

                        createOvalTableButton.Tag = sTischbezeichnung
                        createOvalTableButton.Name = sTischbezeichnung

                        createOvalTableButton.ForeColor = Color.Black

                        createOvalTableButton.Font = New Drawing.Font("" + nFontName + "", nFontSize, FontStyle.Regular)

                        If bIsDisabled Then
                            createOvalTableButton.Enabled = False
                        Else : createOvalTableButton.Enabled = True
                        End If

                        CreateResOnOvalButtons(createOvalTableButton, b)

                        pnl.Controls.Add(createOvalTableButton)

                        buttonSetting.ButtonOval = createOvalTableButton
                        buttonSetting.isOvalButton = True

                        If Not hashButtons.ContainsKey(createOvalTableButton.Tag) Then
                            hashButtons.Add(createOvalTableButton.Tag, buttonSetting)

                        Else
                            hashButtons(createOvalTableButton.Tag) = buttonSetting
                        End If
                    End If

                Else
                    ' Free round table: both row colours and the row's text colour are used.
                    createOvalTableButton = New OvalButton(Color.FromArgb(nBackColor), Color.FromArgb(nBackColor2), FarbAngle, nButtonWidth, nButtonHeight, 1, 0)


                    createOvalTableButton.SetBounds(nLeftPos, nTopPos, nButtonWidth, nButtonHeight)

                    'Jetzt soll statt der Tischnummer der reservierte Gast eingefügt werden.

                    If bStammgast_da = False Then
                        createOvalTableButton.text = b

                    ElseIf sZimmerbelegung = "keindsvorhanden" Then
                        createOvalTableButton.text = "" & b & "/XX " & nZimmernummer & " -"

                    ElseIf Not Zimmernr_istStammgast(nZimmernummer) Then
                        createOvalTableButton.text = "" & b & "/ZI " & nZimmernummer & " -" & Environment.NewLine & "" & sZimmerbelegung & ""

                    Else : createOvalTableButton.text = "" & b & "/SG " & nZimmernummer & " -" & Environment.NewLine & "" & sZimmerbelegung & ""
                    End If

                    createOvalTableButton.Tag = sTischbezeichnung
                    createOvalTableButton.Name = sTischbezeichnung

                    createOvalTableButton.ForeColor = Color.FromArgb(nForeColor)

                    createOvalTableButton.Font = New Drawing.Font("" + nFontName + "", nFontSize, FontStyle.Regular)

                    If bIsDisabled Then
                        createOvalTableButton.Enabled = False
                    Else : createOvalTableButton.Enabled = True
                    End If

                    CreateResOnOvalButtons(createOvalTableButton, b)

                    pnl.Controls.Add(createOvalTableButton)

                    buttonSetting.ButtonOval = createOvalTableButton
                    buttonSetting.isOvalButton = True

                    If Not hashButtons.ContainsKey(createOvalTableButton.Tag) Then
                        hashButtons.Add(createOvalTableButton.Tag, buttonSetting)

                    Else
                        hashButtons(createOvalTableButton.Tag) = buttonSetting
                    End If

                End If

                ' Hidden dividers for round tables, one per Tischkomma unit. The loop does not run
                ' when nTableDiff is 0.
                For nPosition = 0 To nTableDiff - 1

                    ' Gives 10, 20, 30 for positions 0, 1, 2.
                    nDivWidth = (nPosition + 1) * 10

                    ' Created with TischTeilungWidth as its height argument, although its bounds
                    ' below use the full table size.
                    Dim createOvalDivButton = New OvalButton(Color.FromArgb(nBackColor), Color.FromArgb(nBackColor2), FarbAngle, nButtonWidth, TischTeilungWidth, 1, 0)

                    ' Left edge = nLeftPos + nButtonHeight + TischTeilungWidth * k + 2 * (k + 1).
                    ' With 100, 60 and 20, k = 0 gives 162 and k = 1 gives 184.
                    createOvalDivButton.SetBounds(nLeftPos + nButtonHeight + (TischTeilungWidth * nPosition + (nPosition + 1) * 2), nTopPos, nButtonWidth, nButtonHeight)

                    createOvalDivButton.text = "," & nDivWidth & ""

                    ' Tag and Name are the designation plus the suffix, such as "T5,10". These
                    ' dividers are not stored in hashButtons.
                    createOvalDivButton.Tag = "" & sTischbezeichnung & "," & nDivWidth & ""

                    createOvalDivButton.Name = "" & sTischbezeichnung & "," & nDivWidth & ""


                    createOvalDivButton.ForeColor = Color.FromArgb(nForeColor)

                    createOvalDivButton.Font = New Drawing.Font("" + nFontName + "", nFontSize, FontStyle.Regular)

                    If bIsDisabled Then
                        createOvalDivButton.Enabled = False
                    Else : createOvalDivButton.Enabled = True
                    End If

                    ' Starts hidden; nothing in this method shows it.
                    createOvalDivButton.Visible = False

                    pnl.Controls.Add(createOvalDivButton)

                    ' Called once per divider, right after it joins pnl, with True for oval
                    ' dividers.
                    Call Kommatische_verschieben(pnl, sTischbezeichnung, True)
                Next

            Else
                ' Ab hier wird ein nicht runder Tisch beschrieben oder umgewandelt (umgewandelt:rund -> nicht rund).

                If nPlace = 1 Then

                    ' Standard rectangular button at the scaled position, using the X/Y-scaled
                    ' size from above.
                    createTableButton.SetBounds(nLeftPos, nTopPos, nButtonWidth, nButtonHeight)


                    If bStammgast_da = False Then
                        'Die Tischnummer wird in den Tisch geschrieben
                        createTableButton.Text = b

                    ElseIf sZimmerbelegung = "keindsvorhanden" Then
                        createTableButton.Text = "" & b & "/XX " & nZimmernummer & " -"

                    ElseIf Not Zimmernr_istStammgast(nZimmernummer) Then
                        createTableButton.Text = "" & b & "/ZI " & nZimmernummer & " -" & Environment.NewLine & "" & sZimmerbelegung & ""

                    Else : createTableButton.Text = "" & b & "/SG " & nZimmernummer & " -" & Environment.NewLine & "" & sZimmerbelegung & ""
                    End If

                    createTableButton.Tag = sTischbezeichnung
                    createTableButton.Name = sTischbezeichnung

                    createTableButton.ForeColor = Color.FromArgb(nForeColor)

                    createTableButton.Font = New Drawing.Font("" + nFontName + "", nFontSize, FontStyle.Regular)

                    ' Same colour order as the round path, applied as BackColor. A free table
                    ' takes nBackColor only.
                    If buttonBesetzt = True Then

                        If s = True Then
                            If bTischVernachlaessigt = True Then
                                createTableButton.BackColor = Color.Magenta

                            Else : createTableButton.BackColor = Color.Red
                            End If

                        Else : createTableButton.BackColor = Farbe_fremdbelegt
                        End If

                        ' Occupied buttons switch to black text after the row's text colour was
                        ' set above.
                        createTableButton.ForeColor = Color.Black

                    Else

                        createTableButton.BackColor = Color.FromArgb(nBackColor)

                    End If


                    If bIsDisabled Then
                        createTableButton.Enabled = False
                    Else : createTableButton.Enabled = True
                    End If


                    ' Only standard buttons and their dividers get these mouse handlers here.
                    AddHandler createTableButton.MouseUp, AddressOf Button_MouseUp
                    AddHandler createTableButton.MouseMove, AddressOf Button_MouseMove
                    AddHandler createTableButton.MouseDown, AddressOf Button_MouseDown

                    pnl.Controls.Add(createTableButton)

                    buttonSetting.buttonNormal = createTableButton
                    buttonSetting.isOvalButton = False

                    ' Add or overwrite, keyed by designation; a later row with the same
                    ' designation replaces the earlier setting.
                    If Not hashButtons.ContainsKey(createTableButton.Tag) Then
                        hashButtons.Add(createTableButton.Tag, buttonSetting)

                    Else
                        hashButtons(createTableButton.Tag) = buttonSetting
                    End If


                    ' Rectangular dividers sit in a row to the right of the table, each 2 pixels
                    ' apart.
                    For nPosition = 0 To nTableDiff - 1

                        Dim createTableDivButton = New Button()

                        nDivWidth = (nPosition + 1) * 10

                        nDivLeft = nButtonWidth - TischTeilungWidth

                        ' Left edge = nLeftPos + nButtonWidth + 2 * (k + 1) + TischTeilungWidth *
                        ' k. With 100, 80 and 20, k = 0 gives 182 and k = 1 gives 204, each 20
                        ' wide.
                        createTableDivButton.SetBounds(nLeftPos + nButtonWidth + (2 * (nPosition + 1)) + (TischTeilungWidth * nPosition), nTopPos, nButtonWidth - nDivLeft, nButtonHeight)

                        createTableDivButton.Text = "," & nDivWidth & ""

                        createTableDivButton.Tag = "" & sTischbezeichnung & "," & nDivWidth & ""

                        createTableDivButton.Name = "" & sTischbezeichnung & "," & nDivWidth & ""

                        createTableDivButton.ForeColor = Color.FromArgb(nForeColor)

                        createTableDivButton.Font = New Drawing.Font("" + nFontName + "", nFontSize, FontStyle.Regular)

                        createTableDivButton.BackColor = Color.FromArgb(nBackColor)

                        If bIsDisabled Then
                            createTableDivButton.Enabled = False
                        Else : createTableDivButton.Enabled = True
                        End If

                        AddHandler createTableDivButton.MouseUp, AddressOf Button_MouseUp
                        AddHandler createTableDivButton.MouseMove, AddressOf Button_MouseMove
                        AddHandler createTableDivButton.MouseDown, AddressOf Button_MouseDown

                        ' Hidden at creation, like the oval dividers.
                        createTableDivButton.Visible = False

                        pnl.Controls.Add(createTableDivButton)

                        ' Passes False for rectangular dividers, unlike the True passed on both
                        ' oval paths.
                        Call Kommatische_verschieben(pnl, sTischbezeichnung, False)
                    Next


                Else

                    'Die Breite des Tisches.
                    nButtonWidth = CInt(cRow.Item("SizeW")) * FaktorAufloesungY

                    'Die Höhe des Tisches.
                    nButtonHeight = CInt(cRow.Item("SizeH")) * FaktorAufloesungX

                    ' The shared rotation angle is set for every non-button row, including 0,
                    ' before any bounds below read it.
                    clsRotieren.rotWinkel = a

                    ' Only angled tables are registered. The first registration in this run passes
                    ' False, and later ones pass True, because the flag is updated after the first
                    ' call.
                    If a <> 0 Then
                        If Buttonrotiert_eingetragen = False Then
                            Call Buttonrotiert_eintragen(Buttonrotiert_eingetragen, sTischbezeichnung)
                            Buttonrotiert_eingetragen = True
                        Else
                            Call Buttonrotiert_eintragen(Buttonrotiert_eingetragen, sTischbezeichnung)
                        End If
                    End If

                    If buttonBesetzt = True Then

                        If s = True Then
                            If bTischVernachlaessigt = True Then

                                Dim createOvalTableButton2 = New OvalButton(Color.Magenta, Color.Magenta, FarbAngle, nButtonWidth, nButtonHeight, 0, 0)

                                ' Above 90 degrees the left edge moves left by
                                ' clsRotieren.ErsterWert; otherwise the scaled position is used
                                ' unchanged.
                                If clsRotieren.rotWinkel > 90 Then

                                    createOvalTableButton2.SetBounds(nLeftPos - clsRotieren.ErsterWert, nTopPos, nButtonWidth, nButtonHeight)

                                Else
                                    createOvalTableButton2.SetBounds(nLeftPos, nTopPos, nButtonWidth, nButtonHeight)

                                End If


                                If bStammgast_da = False Then
                                    createOvalTableButton2.text = b

                                ElseIf sZimmerbelegung = "keindsvorhanden" Then
                                    createOvalTableButton2.text = "" & b & "/XX " & nZimmernummer & " -"

                                ElseIf Not Zimmernr_istStammgast(nZimmernummer) Then
                                    createOvalTableButton2.text = "" & b & "/ZI " & nZimmernummer & " -" & Environment.NewLine & "" & sZimmerbelegung & ""

                                Else : createOvalTableButton2.text = "" & b & "/SG " & nZimmernummer & " -" & Environment.NewLine & "" & _
                                    sZimmerbelegung & ""
                                End If

                                createOvalTableButton2.Tag = sTischbezeichnung
                                createOvalTableButton2.Name = sTischbezeichnung

                                createOvalTableButton2.ForeColor = Color.Black

                                createOvalTableButton2.Font = New Drawing.Font("" + nFontName + "", nFontSize, FontStyle.Regular)


                                If bIsDisabled Then
                                    createOvalTableButton2.Enabled = False
                                Else : createOvalTableButton2.Enabled = True
                                End If


                                CreateResOnOvalButtons(createOvalTableButton2, b)

                                pnl.Controls.Add(createOvalTableButton2)

                                buttonSetting.ButtonOval = createOvalTableButton2
                                buttonSetting.isOvalButton = True

                                If Not hashButtons.ContainsKey(createOvalTableButton2.Tag) Then
                                    hashButtons.Add(createOvalTableButton2.Tag, buttonSetting)

                                Else
                                    hashButtons(createOvalTableButton2.Tag) = buttonSetting
                                End If


                            Else

                                ' Red variant of the non-button oval, for occupied tables that are
                                ' not neglected. The bounds rule is the same as the magenta
                                ' variant.
                                Dim createOvalTableButton3 = New OvalButton(Color.Red, Color.Red, FarbAngle, nButtonWidth, nButtonHeight, 0, 0)

                                If clsRotieren.rotWinkel > 90 Then

                                    createOvalTableButton3.SetBounds(nLeftPos - clsRotieren.ErsterWert, nTopPos, nButtonWidth, nButtonHeight)

                                Else
                                    createOvalTableButton3.SetBounds(nLeftPos, nTopPos, nButtonWidth, nButtonHeight)


                                End If

                                If bStammgast_da = False Then
                                    createOvalTableButton3.text = b

                                ElseIf sZimmerbelegung = "keindsvorhanden" Then
                                    createOvalTableButton3.text = "" & b & "/XX " & nZimmernummer & " -"

                                ElseIf Not Zimmernr_istStammgast(nZimmernummer) Then
                                    createOvalTableButton3.text = "" & b & "/ZI " & nZimmernummer & " -" & Environment.NewLine & "" & sZimmerbelegung & ""

                                Else : createOvalTableButton3.text = "" & b & "/SG " & nZimmernummer & " -" & Environment.NewLine & "" & sZimmerbelegung & ""
                                End If

                                createOvalTableButton3.Tag = sTischbezeichnung
                                createOvalTableButton3.Name = sTischbezeichnung

                                createOvalTableButton3.ForeColor = Color.Black

                                createOvalTableButton3.Font = New Drawing.Font("" + nFontName + "", nFontSize, FontStyle.Regular)


                                If bIsDisabled Then
                                    createOvalTableButton3.Enabled = False
                                Else : createOvalTableButton3.Enabled = True
                                End If


                                CreateResOnOvalButtons(createOvalTableButton3, b)

                                pnl.Controls.Add(createOvalTableButton3)

                                buttonSetting.ButtonOval = createOvalTableButton3
                                buttonSetting.isOvalButton = True

                                If Not hashButtons.ContainsKey(createOvalTableButton3.Tag) Then
                                    hashButtons.Add(createOvalTableButton3.Tag, buttonSetting)

                                Else
                                    hashButtons(createOvalTableButton3.Tag) = buttonSetting
                                End If
                            End If

                        Else

                            ' Foreign-occupied variant. It uses the same bounds rule and black
                            ' text.
                            Dim createOvalTableButton4 = New OvalButton(Farbe_fremdbelegt, Farbe_fremdbelegt, FarbAngle, nButtonWidth, nButtonHeight, 0, 0)

                            If clsRotieren.rotWinkel > 90 Then

                                createOvalTableButton4.SetBounds(nLeftPos - clsRotieren.ErsterWert, nTopPos, nButtonWidth, nButtonHeight)

                            Else
                                createOvalTableButton4.SetBounds(nLeftPos, nTopPos, nButtonWidth, nButtonHeight)


                            End If

                            If bStammgast_da = False Then
                                createOvalTableButton4.text = b

                            ElseIf sZimmerbelegung = "keindsvorhanden" Then
                                createOvalTableButton4.text = "" & b & "/XX " & nZimmernummer & " -"

                            ElseIf Not Zimmernr_istStammgast(nZimmernummer) Then
                                createOvalTableButton4.text = "" & b & "/ZI " & nZimmernummer & " -" & Environment.NewLine & "" & sZimmerbelegung & ""

                            Else : createOvalTableButton4.text = "" & b & "/SG " & nZimmernummer & " -" & Environment.NewLine & "" & sZimmerbelegung & ""
                            End If


                            createOvalTableButton4.Tag = sTischbezeichnung
                            createOvalTableButton4.Name = sTischbezeichnung

                            createOvalTableButton4.ForeColor = Color.Black

                            createOvalTableButton4.Font = New Drawing.Font("" + nFontName + "", nFontSize, FontStyle.Regular)


                            If bIsDisabled Then
                                createOvalTableButton4.Enabled = False
                            Else : createOvalTableButton4.Enabled = True
                            End If

                            CreateResOnOvalButtons(createOvalTableButton4, b)


                            pnl.Controls.Add(createOvalTableButton4)

                            buttonSetting.ButtonOval = createOvalTableButton4
                            buttonSetting.isOvalButton = True

                            If Not hashButtons.ContainsKey(createOvalTableButton4.Tag) Then
                                hashButtons.Add(createOvalTableButton4.Tag, buttonSetting)

                            Else
                                hashButtons(createOvalTableButton4.Tag) = buttonSetting
                            End If

                        End If

                    Else

                        ' Free non-button oval with the row colours. Its text colour comes from
                        ' Schriftfarbe, not black.
                        Dim createOvalTableButton5 = New OvalButton(Color.FromArgb(nBackColor), Color.FromArgb(nBackColor2), FarbAngle, nButtonWidth, nButtonHeight, 0, 0)

                        If clsRotieren.rotWinkel > 90 Then

                            createOvalTableButton5.SetBounds(nLeftPos - clsRotieren.ErsterWert, nTopPos, nButtonWidth, nButtonHeight)

                        Else
                            createOvalTableButton5.SetBounds(nLeftPos, nTopPos, nButtonWidth, nButtonHeight)


                        End If

                        'Jetzt soll statt der Tischnummer, der erste Eintrag der Reservierung sichtbar sein

                        If bStammgast_da = False Then
                            createOvalTableButton5.text = b

                        ElseIf sZimmerbelegung = "keindsvorhanden" Then
                            createOvalTableButton5.text = "" & b & "/XX " & nZimmernummer & " -"

                        ElseIf Not Zimmernr_istStammgast(nZimmernummer) Then
                            createOvalTableButton5.text = "" & b & "/ZI " & nZimmernummer & " -" & Environment.NewLine & "" & sZimmerbelegung & ""

                        Else : createOvalTableButton5.text = "" & b & "/SG " & nZimmernummer & " -" & Environment.NewLine & "" & sZimmerbelegung & ""
                        End If

                        createOvalTableButton5.Tag = sTischbezeichnung
                        createOvalTableButton5.Name = sTischbezeichnung

                        createOvalTableButton5.ForeColor = Color.FromArgb(nForeColor)

                        createOvalTableButton5.Font = New Drawing.Font("" + nFontName + "", nFontSize, FontStyle.Regular)


                        If bIsDisabled Then
                            createOvalTableButton5.Enabled = False
                        Else : createOvalTableButton5.Enabled = True
                        End If


                        CreateResOnOvalButtons(createOvalTableButton5, b)

                        pnl.Controls.Add(createOvalTableButton5)

                        buttonSetting.ButtonOval = createOvalTableButton5
                        buttonSetting.isOvalButton = True

                        If Not hashButtons.ContainsKey(createOvalTableButton5.Tag) Then
                            hashButtons.Add(createOvalTableButton5.Tag, buttonSetting)

                        Else
                            hashButtons(createOvalTableButton5.Tag) = buttonSetting
                        End If

                    End If

                    ' Dividers for non-button ovals. The angle only changes the size arguments
                    ' passed to OvalButton; the bounds formula is the same in both branches.
                    For nPosition = 0 To nTableDiff - 1

                        nDivWidth = (nPosition + 1) * 10


                        '  ------------------------------------
                        '  Der Winkel des Tisches ist 0, also waagerechte Anordnung
                        '  ------------------------------------
                        If a = 0 Then

                            ' Horizontal table: created with the full width and TischTeilungWidth.
                            Dim createOvalTableDivButton = New OvalButton(Color.FromArgb(nBackColor), Color.FromArgb(nBackColor2), FarbAngle, nButtonWidth, TischTeilungWidth, 0, 0)

                            createOvalTableDivButton.SetBounds(nLeftPos + nButtonHeight + (TischTeilungWidth * nPosition + (nPosition + 1) * 2), nTopPos, nButtonWidth, nButtonHeight)

                            createOvalTableDivButton.text = "," & nDivWidth & ""

                            createOvalTableDivButton.Tag = "" & sTischbezeichnung & "," & nDivWidth & ""

                            createOvalTableDivButton.Name = "" & sTischbezeichnung & "," & nDivWidth & ""

                            createOvalTableDivButton.ForeColor = Color.FromArgb(nForeColor)

                            createOvalTableDivButton.Font = New Drawing.Font("" + nFontName + "", nFontSize, FontStyle.Regular)

                            If bIsDisabled Then
                                createOvalTableDivButton.Enabled = False
                            Else : createOvalTableDivButton.Enabled = True
                            End If

                            createOvalTableDivButton.Visible = False

                            pnl.Controls.Add(createOvalTableDivButton)

                        Else

                            ' Angled table: created with TischTeilungWidth for both size
                            ' arguments.
                            Dim createOvalTableDivButton = New OvalButton(Color.FromArgb(nBackColor), Color.FromArgb(nBackColor2), FarbAngle, TischTeilungWidth, TischTeilungWidth, 0, 0)

                            createOvalTableDivButton.SetBounds(nLeftPos + nButtonHeight + (TischTeilungWidth * nPosition + (nPosition + 1) * 2), nTopPos, nButtonWidth, nButtonHeight)

                            createOvalTableDivButton.text = "," & nDivWidth & ""

                            createOvalTableDivButton.Tag = "" & sTischbezeichnung & "," & nDivWidth & ""

                            createOvalTableDivButton.Name = "" & sTischbezeichnung & "," & nDivWidth & ""

                            createOvalTableDivButton.ForeColor = Color.FromArgb(nForeColor)

                            createOvalTableDivButton.Font = New Drawing.Font("" + nFontName + "", nFontSize, FontStyle.Regular)

                            If bIsDisabled Then
                                createOvalTableDivButton.Enabled = False
                            Else : createOvalTableDivButton.Enabled = True
                            End If

                            createOvalTableDivButton.Visible = False

                            pnl.Controls.Add(createOvalTableDivButton)

                        End If

                        ' Called once per divider, after it joins pnl, with True as on the round
                        ' path.
                        Call Kommatische_verschieben(pnl, sTischbezeichnung, True)

                    Next

                End If

            End If

        Next


    End Sub

End Class
