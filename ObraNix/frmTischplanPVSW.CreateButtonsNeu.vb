' Rebuilds the table-plan controls on a panel from the rows of dtButtonsAuslesen, after
' ButtonDataset_erstellen and Tische_vernachlaessigt have run. Each row with Sichtbar 1 goes
' through the same steps. It is scaled by FaktorAufloesungX/Y and matched against
' alBelegte_Tische, and the first matching entry is removed from that list. It gets a label with
' an optional room group and name, and is drawn as an OvalButton for TischRund = 1, a plain Button
' for TischButton = 1, or an otherwise possibly rotated OvalButton. Occupied tables are filled
' Magenta, Red or Farbe_fremdbelegt depending on Tischrot_violett, alTische_vernachlaessigt and
' hashbelegteTische, while free ones use the row's own colours. Each main control is stored in
' hashButtons under its ButtonTag, and the row's Tischkomma value adds that many hidden
' sub-buttons with a ",10", ",20" suffix, each followed by a call to Kommatische_verschieben.
Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

#Region "CreateButtonsNeue"
    ''' <summary>
    ''' Builds one control per visible row and only ever adds to the target panel; it removes no
    ''' existing controls itself. With usePanel True the controls go to pnl, with False the pnl
    ''' argument is ignored and aktPanel() supplies the target.
    ''' </summary>
    Private Sub CreateButtonsNeu(ByVal pnl As Panel, ByVal usePanel As Boolean)
        ' Holds the Tischrot_violett result for the current row. It is read only when
        ' buttontrifft_zu is True, and buttontrifft_zu becomes True only in the same step that
        ' assigns it, so a value left over from an earlier row is never used.
        Dim farbumschalten As Boolean

        Dim ipWinkel As Integer = 0

        Dim Bezeichnung As String

        Dim iTischFarbe As Integer
        Dim iTischFarbe2 As Integer
        Dim iTischSchriftfarbe As Integer

        Dim sSchriftart As String
        Dim fSchriftgroesse As Single
        Dim bsichtbar As Boolean

        Dim iTischTeilungskommas As Integer
        Dim width As Integer
        Dim height As Integer
        Dim iTischrund As Integer
        Dim iTischButton As Integer
        Dim Buttonleft As Integer
        Dim Buttontop As Integer

        Dim ivorhandenheitZimmer As Boolean = False
        Dim istButtonTischzugewiesen As Boolean = False
        ' Numeric forms used by the matching loop: the parsed occupied entry, the parsed table
        ' number, and that number plus 0.99. For example, table 7 accepts entries from 7 up to
        ' 7.99.
        Dim tnrAlleBelegungen As Double
        Dim tnrAktuelleBelegung As Double
        Dim tnrMaximale_Belegung As Double
        Dim buttontrifft_zu As Boolean = False
        Dim belegter_Tisch As String
        Dim aktuellerTisch As String
        Dim ineinbuttonhaengender_Tisch As Boolean

        Dim pnlAktiv As Panel

        tnrAlleBelegungen = 0
        tnrAktuelleBelegung = 0
        tnrMaximale_Belegung = 0

        'Wird auf TRUE gesetzt, wenn mehrere Tische gruppiert sind,
        'und wird wieder FALSE, wenn alle Tische im Array abgearbeitet wurden
        ineinbuttonhaengender_Tisch = False
        belegter_Tisch = String.Empty

        ' Rotation records from the previous build are cleared once here. The flag is then reset
        ' so the first rotated row of this build calls Buttonrotiert_eintragen with False.
        If Buttonrotiert_eingetragen Then
            Buttonrotiert_loeschen()
        End If
        Buttonrotiert_eingetragen = False

        If usePanel Then
            pnlAktiv = pnl
        Else
            pnlAktiv = aktPanel()
        End If

        ' Runs before the loop starts reading the rows of dtButtonsAuslesen.
        ButtonDataset_erstellen(0, 13)

        ' Runs once before any row is processed; occupied rows are later checked against
        ' alTische_vernachlaessigt.
        Tische_vernachlaessigt()
        'hier der code um die Buttons anzuzeigen.


        For Each cRow In dtButtonsAuslesen.Rows
            ' A plain Button is created for every row and gets font and resources, but it reaches
            ' the panel only in the TischButton = 1 branch. The other shapes create their own
            ' OvalButton.
            Dim newbutton As New Button
            ' Collects this row's colours and label and, once the shape is chosen, the control
            ' itself; this object is what hashButtons stores for the tag.
            Dim oset As New clsButtonSetting
            Dim ivorhandenheitName As String = ""
            ' Per-row state is reset here so that a match found on the previous row cannot colour
            ' or label this one.
            buttontrifft_zu = False
            istButtonTischzugewiesen = False
            ivorhandenheitZimmer = False
            Dim TischnrGruppe As Long = 0
            belegter_Tisch = String.Empty
            ' The angle is read for every row, including invisible ones, but it is only used in
            ' the rotated-shape branch.
            ipWinkel = CInt(cRow.Item("Winkel"))

            ' Rows whose Sichtbar is not 1 produce no control and no hashButtons entry. They also
            ' never consume an entry of alBelegte_Tische, so that entry stays for later rows.
            If CInt(cRow.Item("Sichtbar")) = 1 Then

                ' Stored coordinates are scaled to the current screen. For example, ButtonX 200
                ' with FaktorAufloesungX 1.25 gives Buttonleft 250; CInt rounds exact halves to
                ' the nearest even number.
                Buttonleft = CInt(CInt(cRow.Item("ButtonX")) * FaktorAufloesungX)
                Buttontop = CInt(CInt(cRow.Item("buttony")) * FaktorAufloesungY)

                ' Bezeichnung is both the visible label and the matching key. It must be numeric
                ' text whenever alBelegte_Tische has entries, because Double.Parse runs on it for
                ' each entry visited.
                Bezeichnung = Trim(CStr(cRow.Item("Tischnummer")))

                '##########################################################################################################
                'Hier wird geprüft, ob Tische denselben Namen haben
                'Geht von oben nach unten alle Tische nach einer Belegung ab und vergleicht 
                'die Tischbezeichnung, wird ein Tisch gefunden, der mehrfach belegt ist
                'wird also die Zahl der Belegung als Maxliste in der Schleife ermittelt
                'Innerhalb dieser Schleife wird ermittelt, welcher Tisch inne Buttonliste mehrfach vorkommt..-> 
                'ineinbuttonhaengender_Tisch mit True belegt
                'setzt dannach den Mehrfachtisch aus dem Array raus

                For Each aktuellerTisch In alBelegte_Tische
                    ' Each occupied entry must be numeric text as well, or Double.Parse throws.
                    ' The table number is parsed again for each entry.
                    tnrAlleBelegungen = Double.Parse(aktuellerTisch)
                    tnrAktuelleBelegung = Double.Parse(Trim(Bezeichnung))
                    ' Table 12 gives a window from 12 to 12.99, so an entry 12 matches exactly, an
                    ' entry 12.5 matches as a grouped part, and an entry 13 does not match.
                    tnrMaximale_Belegung = tnrAktuelleBelegung + 0.99

                    ' Entries are visited in list order and the first match wins. For whole table
                    ' numbers, an entry such as 12.5 lies inside the window of table 12 only.
                    If Trim(Bezeichnung) = aktuellerTisch Or (tnrAlleBelegungen >= tnrAktuelleBelegung And tnrAlleBelegungen <= tnrMaximale_Belegung) Then

                        ' Only a value strictly above the table number counts as grouped: entry
                        ' 12.5 for table 12 sets the flag, and entry 12 clears it.
                        If tnrAlleBelegungen > tnrAktuelleBelegung And tnrAlleBelegungen <= tnrMaximale_Belegung Then

                            ineinbuttonhaengender_Tisch = True

                        Else

                            ineinbuttonhaengender_Tisch = False

                        End If

                        ' For operator "10", matching entries are skipped. The button is not
                        ' marked occupied, the entry stays in alBelegte_Tische, and the search
                        ' goes on with the next entry.
                        If aktueller_Bediener = "10" Then

                            Continue For

                        End If

                        buttontrifft_zu = True


                        ' Grouped matches pass the whole table number together with the grouped
                        ' flag. Plain matches pass the entry text through CInt, so entry 12 calls
                        ' Tischrot_violett(12).
                        If ineinbuttonhaengender_Tisch = True Then

                            ' Fix drops the fractional part of the entry, so 12.5 gives 12 and
                            ' 13.6 gives 13.
                            farbumschalten = Tischrot_violett(CInt(Fix(tnrAlleBelegungen)), ineinbuttonhaengender_Tisch)

                        Else

                            farbumschalten = Tischrot_violett(CInt(aktuellerTisch))

                        End If

                        ' Cleared right after use so that the grouped state of this match does not
                        ' carry into a later row.
                        ineinbuttonhaengender_Tisch = False
                        ' Removing the matched entry means each occupied entry colours at most one
                        ' button, the first visible row that matches. The Exit For right after it
                        ' keeps the loop from advancing over the changed collection.
                        alBelegte_Tische.Remove(aktuellerTisch)

                        ' Keeps the matched entry text, for example 12.5, for the
                        ' hashbelegteTische lookup below; it stays empty when nothing matched.
                        belegter_Tisch = aktuellerTisch

                        Exit For
                    Else

                        ' A non-matching entry clears the flag, so a loop that finds no match
                        ' leaves the button marked free.
                        buttontrifft_zu = False

                    End If
                Next

                'Ermiteln, ob Tisch im Array von Tischen_vernachlässigt vorhanden ist
                'Somit können auch Tische vernachlässigt werden
                If buttontrifft_zu Then

                    ' Only occupied buttons are checked here. The resulting
                    ' istButtonTischzugewiesen matters only when farbumschalten is True, where it
                    ' chooses between Magenta and Red.
                    For Each aktuellerTisch In alTische_vernachlaessigt

                        ' Comparison here is by exact trimmed text, unlike the numeric window
                        ' above, so table 12 does not pick up an entry 12.5 from this list.
                        If Trim(Bezeichnung) = aktuellerTisch Then
                            istButtonTischzugewiesen = True
                            Exit For
                        Else
                            istButtonTischzugewiesen = False
                        End If
                    Next

                    ' A second source sets the same flag: the matched entry text, such as 12.5, is
                    ' looked up in hashbelegteTische and can turn a False from the list loop into
                    ' True.
                    If hashbelegteTische.Contains(Trim(belegter_Tisch)) Then
                        istButtonTischzugewiesen = True
                    End If

                End If
                ' Table number 0 is treated as no number: the label stays empty and the room
                ' lookup is skipped. This check runs after the matching loop, so "0" has already
                ' been parsed and compared there.
                If Trim(Bezeichnung) = "0" Then
                    Bezeichnung = ""
                End If

                If Bezeichnung <> "" Then
                    'Tischnummer

                    TischnrGruppe = Tischnr_Zimmerauslesen(CLng(Trim(Bezeichnung)))

                    If TischnrGruppe = 0 Then
                        ivorhandenheitZimmer = False

                    Else

                        ivorhandenheitZimmer = True
                        ' The returned text is either a name or the marker "keindsvorhanden",
                        ' which the label builders below test for.
                        ivorhandenheitName = Tischbelegung_Nameauslesen(TischnrGruppe)

                    End If
                End If

                ' ButtonTag becomes the control's Tag and Name and its key in hashButtons.
                ' Sub-buttons append ",10", ",20" and so on to it.
                Dim buttontag As String = Trim(CStr(cRow.Item("ButtonTag")))

                Dim ibuttonbelegt As Integer = Anzahlzusammengelegter_Tische(buttontag)

                ' The default size scales width by X and height by Y. The round and rotated
                ' branches recompute both with the factors swapped.
                width = CInt(CInt(cRow.Item("SizeW")) * FaktorAufloesungX)
                height = CInt(CInt(cRow.Item("SizeH")) * FaktorAufloesungY)

                iTischFarbe = CInt(cRow.Item("TischFarbe"))
                iTischrund = CInt(cRow.Item("TischRund"))
                iTischButton = CInt(cRow.Item("TischButton"))
                iTischFarbe2 = CInt(cRow.Item("TischFarbe2"))
                iTischSchriftfarbe = CInt(cRow.Item("Schriftfarbe"))
                ' Colours are stored as packed ARGB integers and turned back into colours with
                ' Color.FromArgb.
                newbutton.ForeColor = System.Drawing.Color.FromArgb(iTischSchriftfarbe)
                sSchriftart = Trim(CStr(cRow.Item("Schriftart")))
                ' Font size scales with the horizontal factor only, so size 10 at
                ' FaktorAufloesungX 1.5 becomes 15.
                fSchriftgroesse = CSng(CSng(cRow.Item("Schriftgroesse")) * FaktorAufloesungX)
                newbutton.Font = New Font("" & sSchriftart & "", fSchriftgroesse, FontStyle.Regular)

                ' Number of sub-buttons built after the main control; 0 or a negative value builds
                ' none, since the For loops then run zero times.
                iTischTeilungskommas = CInt(cRow.Item("Tischkomma"))

                ' oset keeps the configured row colours even when the control is drawn Magenta,
                ' Red or Farbe_fremdbelegt. hashButtons therefore holds the configured colours
                ' rather than the displayed ones.
                oset.backColor = Color.FromArgb(iTischFarbe)
                oset.backColor2 = Color.FromArgb(iTischFarbe2)

                oset.forecolor = Color.FromArgb(iTischSchriftfarbe)
                oset.bezeichnung = Bezeichnung

                ' Called on the plain Button whichever shape is chosen later; the oval shapes get
                ' CreateResOnOvalButtons as well.
                CreateResOnButtons(newbutton, Bezeichnung)
                'Button sperren, Falls button_enabled vom TO auf NEIN

                If Button_enabled(buttontag) Then
                    ' bsichtbar is the inverse of Button_enabled: a True result leaves it False
                    ' and the control enabled, and a False result disables the control. A disabled
                    ' table is still drawn and registered.
                    bsichtbar = False
                Else
                    bsichtbar = True
                End If

                'i_rund = 0 = nicht rund
                'i_rund = 1 = rund
                If iTischrund = 1 Then
                    ' Round tables swap the factors. SizeW 100 and SizeH 60 at X 1.25 and Y 0.8
                    ' give width 80 and height 75, instead of the default 125 and 48.
                    width = CInt(CInt(cRow.Item("SizeW")) * FaktorAufloesungY)
                    height = CInt(CInt(cRow.Item("SizeH")) * FaktorAufloesungX)

                    ' Colour precedence for an occupied table: Magenta when Tischrot_violett
                    ' returned True and istButtonTischzugewiesen is set, Red when it returned True
                    ' without that flag, and Farbe_fremdbelegt when it returned False.
                    If buttontrifft_zu Then

                        'Tisch aktuell belegt
                        'Wenn der belegte Tisch gerade grade belegt wurde
                        'oder die Dauerbelegung ist abgelaufen
                        'dann wird er rot eingefärbt
                        If farbumschalten Then

                            If istButtonTischzugewiesen Then
                                Dim newButtonOval As New OvalButton(Color.Magenta, Color.Magenta, FarbAngle, width, height, 1, 0)
                                newButtonOval.SetBounds(Buttonleft, Buttontop, width, height)

                                ' Label formats, shown for table 12 and group 305. Without a group
                                ' the label is just 12. With the marker "keindsvorhanden" it is
                                ' "12/XX 305 -". Otherwise it is "12/ZI 305 -" or "12/SG 305 -",
                                ' depending on Zimmernr_istStammgast, followed by a line break and
                                ' the name.
                                If Not ivorhandenheitZimmer Then
                                    newButtonOval.text = Bezeichnung
                                Else
                                    If ivorhandenheitName = "keindsvorhanden" Then
                                        newButtonOval.text = "" & Bezeichnung & "/XX " & CStr(TischnrGruppe) & " -"
                                    Else
                                        If Not Zimmernr_istStammgast(TischnrGruppe) Then
                                            newButtonOval.text = "" & Bezeichnung & "/ZI " & CStr(TischnrGruppe) & " -" & Environment.NewLine & "" & ivorhandenheitName & ""
                                        Else
                                            newButtonOval.text = "" & Bezeichnung & "/SG " & CStr(TischnrGruppe) & " -" & Environment.NewLine & "" & ivorhandenheitName & ""
                                        End If
                                    End If
                                End If
                                newButtonOval.Tag = buttontag
                                newButtonOval.Name = buttontag
                                ' Every occupied variant writes black text; only the free variant
                                ' keeps the row's Schriftfarbe.
                                newButtonOval.ForeColor = Color.Black
                                newButtonOval.Font = New Font("" & sSchriftart & "", fSchriftgroesse, FontStyle.Regular)
                                If bsichtbar Then newButtonOval.Enabled = False Else newButtonOval.Enabled = True
                                CreateResOnOvalButtons(newButtonOval, Bezeichnung)

                                pnlAktiv.Controls.Add(newButtonOval)
                                oset.ButtonOval = newButtonOval
                                oset.isOvalButton = True
                                ' A new tag is added and a repeated one overwritten. Two rows with
                                ' the same ButtonTag, or a rebuild that did not empty hashButtons,
                                ' therefore keep the last control in the map instead of Add
                                ' throwing on a duplicate key.
                                If hashButtons.ContainsKey(newButtonOval.Tag) = False Then
                                    hashButtons.Add(newButtonOval.Tag, oset)
                                Else
                                    hashButtons.Item(newButtonOval.Tag) = oset
                                End If
                            Else

                                ' Same construction and registration as the Magenta variant, only
                                ' with a red fill; a change to the labels or registration has to
                                ' be made in both.
                                Dim newButtonOval As New OvalButton(Color.Red, Color.Red, FarbAngle, width, height, 1, 0)
                                newButtonOval.SetBounds(Buttonleft, Buttontop, width, height)
                                If Not ivorhandenheitZimmer Then
                                    newButtonOval.text = Bezeichnung
                                Else
                                    If ivorhandenheitName = "keindsvorhanden" Then
                                        newButtonOval.text = "" & Bezeichnung & "/XX " & CStr(TischnrGruppe) & " -"
                                    Else
                                        If Not Zimmernr_istStammgast(TischnrGruppe) Then
                                            newButtonOval.text = "" & Bezeichnung & "/ZI " & CStr(TischnrGruppe) & " -" & Environment.NewLine & "" & ivorhandenheitName & ""
                                        Else
                                            newButtonOval.text = "" & Bezeichnung & "/SG " & CStr(TischnrGruppe) & " -" & Environment.NewLine & "" & ivorhandenheitName & ""
                                        End If
                                    End If
                                End If
                                newButtonOval.Tag = buttontag
                                newButtonOval.Name = buttontag
                                newButtonOval.ForeColor = Color.Black
                                newButtonOval.Font = New Font("" & sSchriftart & "", fSchriftgroesse, FontStyle.Regular)
                                If bsichtbar Then newButtonOval.Enabled = False Else newButtonOval.Enabled = True
                                CreateResOnOvalButtons(newButtonOval, Bezeichnung)

                                pnlAktiv.Controls.Add(newButtonOval)
                                oset.ButtonOval = newButtonOval
                                oset.isOvalButton = True
                                If hashButtons.ContainsKey(newButtonOval.Tag) = False Then
                                    hashButtons.Add(newButtonOval.Tag, oset)
                                Else
                                    hashButtons.Item(newButtonOval.Tag) = oset
                                End If
                            End If
                        Else

                            ' Occupied without a colour switch: both fill colours are
                            ' Farbe_fremdbelegt.
                            Dim newButtonOval As New OvalButton(Farbe_fremdbelegt, Farbe_fremdbelegt, FarbAngle, width, height, 1, 0)

                            newButtonOval.SetBounds(Buttonleft, Buttontop, width, height)
                            If Not ivorhandenheitZimmer Then
                                newButtonOval.text = Bezeichnung
                            Else
                                If ivorhandenheitName = "keindsvorhanden" Then
                                    newButtonOval.text = "" & Bezeichnung & "/XX " & CStr(TischnrGruppe) & " -"
                                Else
                                    If Not Zimmernr_istStammgast(TischnrGruppe) Then
                                        newButtonOval.text = "" & Bezeichnung & "/ZI " & CStr(TischnrGruppe) & " -" & Environment.NewLine & "" & ivorhandenheitName & ""
                                    Else
                                        newButtonOval.text = "" & Bezeichnung & "/SG " & CStr(TischnrGruppe) & " -" & Environment.NewLine & "" & ivorhandenheitName & ""
                                    End If
                                End If
                            End If
                            newButtonOval.Tag = buttontag
                            newButtonOval.Name = buttontag
                            newButtonOval.ForeColor = Color.Black
                            newButtonOval.Font = New Font("" & sSchriftart & "", fSchriftgroesse, FontStyle.Regular)
                            If bsichtbar Then newButtonOval.Enabled = False Else newButtonOval.Enabled = True
                            CreateResOnOvalButtons(newButtonOval, Bezeichnung)

                            pnlAktiv.Controls.Add(newButtonOval)
                            oset.ButtonOval = newButtonOval
                            oset.isOvalButton = True
                            If hashButtons.ContainsKey(newButtonOval.Tag) = False Then
                                hashButtons.Add(newButtonOval.Tag, oset)
                            Else
                                hashButtons.Item(newButtonOval.Tag) = oset
                            End If

                        End If
                    Else
                        ' Free table: a gradient from TischFarbe to TischFarbe2 at FarbAngle, with
                        ' the row's own font colour.
                        Dim newButtonOval As New OvalButton(Color.FromArgb(iTischFarbe), Color.FromArgb(iTischFarbe2), FarbAngle, width, height, 1, 0)

                        newButtonOval.SetBounds(Buttonleft, Buttontop, width, height)
                        If Not ivorhandenheitZimmer Then
                            newButtonOval.text = Bezeichnung
                        Else
                            If ivorhandenheitName = "keindsvorhanden" Then
                                newButtonOval.text = "" & Bezeichnung & "/XX " & CStr(TischnrGruppe) & " -"
                            Else
                                If Not Zimmernr_istStammgast(TischnrGruppe) Then
                                    newButtonOval.text = "" & Bezeichnung & "/ZI " & CStr(TischnrGruppe) & " -" & Environment.NewLine & "" & ivorhandenheitName & ""
                                Else
                                    newButtonOval.text = "" & Bezeichnung & "/SG " & CStr(TischnrGruppe) & " -" & Environment.NewLine & "" & ivorhandenheitName & ""
                                End If
                            End If
                        End If
                        newButtonOval.Tag = buttontag
                        newButtonOval.Name = buttontag

                        newButtonOval.ForeColor = Color.FromArgb(iTischSchriftfarbe)
                        newButtonOval.Font = New Font("" & sSchriftart & "", fSchriftgroesse, FontStyle.Regular)
                        If bsichtbar Then newButtonOval.Enabled = False Else newButtonOval.Enabled = True
                        CreateResOnOvalButtons(newButtonOval, Bezeichnung)

                        pnlAktiv.Controls.Add(newButtonOval)
                        oset.ButtonOval = newButtonOval
                        oset.isOvalButton = True

                        If hashButtons.ContainsKey(newButtonOval.Tag) = False Then
                            hashButtons.Add(newButtonOval.Tag, oset)
                        Else
                            hashButtons.Item(newButtonOval.Tag) = oset

                        End If

                    End If
                    'Tischkommas einfügen
                    For x = 0 To iTischTeilungskommas - 1
                        ' Sub-buttons are numbered in steps of ten. Tischkomma 3 gives ",10",
                        ' ",20" and ",30", each tagged as the main tag plus that suffix, for
                        ' example T7,10.
                        Dim nextNumber As Integer = (x + 1) * 10
                        ' The constructor gets TischTeilungWidth as its height, but the SetBounds
                        ' call below gives the sub-button the full table width and height at
                        ' Buttonleft + height + TischTeilungWidth*x + 2*(x+1). With Buttonleft
                        ' 100, height 60 and TischTeilungWidth 20, x = 0 gives 162 and x = 1 gives
                        ' 184.
                        Dim newButtonOval As New OvalButton(Color.FromArgb(iTischFarbe), Color.FromArgb(iTischFarbe2), FarbAngle, width, TischTeilungWidth, 1, 0)

                        'Set position to the right of Buttonx

                        newButtonOval.SetBounds(Buttonleft + height + (TischTeilungWidth * x + (x + 1) * 2), Buttontop, width, height)
                        newButtonOval.text = "," & CStr(nextNumber) + ""
                        newButtonOval.Tag = "" & buttontag & "," & CStr(nextNumber) & ""
                        newButtonOval.Name = "" & buttontag & "," & CStr(nextNumber) & ""


                        newButtonOval.ForeColor = Color.FromArgb(iTischSchriftfarbe)
                        newButtonOval.Font = New Font("" & sSchriftart & "", fSchriftgroesse, FontStyle.Regular)
                        If bsichtbar Then newButtonOval.Enabled = False Else newButtonOval.Enabled = True


                        '*********************************************************************
                        'Hier kommt Switch aufs Panel
                        newButtonOval.Visible = False

                        ' Sub-buttons are added hidden, after the main control; nothing in this
                        ' method makes them visible.
                        pnlAktiv.Controls.Add(newButtonOval)
                        '*********************************************************************


                        Dim osetKomma As New clsButtonSetting
                        ' The sub-button's setting copies the colours and label of its table but
                        ' points at its own control, so each suffix tag has a separate entry.
                        osetKomma.backColor = oset.backColor
                        osetKomma.backColor2 = oset.backColor2
                        osetKomma.forecolor = oset.forecolor
                        osetKomma.bezeichnung = oset.bezeichnung
                        osetKomma.ButtonOval = newButtonOval
                        osetKomma.isOvalButton = True

                        If hashButtons.ContainsKey(newButtonOval.Tag) = False Then
                            hashButtons.Add(newButtonOval.Tag, osetKomma)
                        Else
                            hashButtons.Item(newButtonOval.Tag) = osetKomma
                        End If
                        ' Called once per sub-button with the panel and the main tag. It receives
                        ' True here and in the rotated branch, and False in the plain-button
                        ' branch.
                        Kommatische_verschieben(pnlAktiv, buttontag, True)
                    Next
                Else
                    ' TischButton = 1 selects a standard Windows Forms button at the default
                    ' scaled size. It is the only shape to which this method attaches MouseUp,
                    ' MouseMove and MouseDown.
                    If iTischButton = 1 Then
                        newbutton.SetBounds(Buttonleft, Buttontop, width, height)
                        If Not ivorhandenheitZimmer Then
                            newbutton.Text = Bezeichnung
                        Else
                            If ivorhandenheitName = "keindsvorhanden" Then
                                newbutton.Text = "" & Bezeichnung & "/XX " & CStr(TischnrGruppe) & " -"
                            Else
                                If Not Zimmernr_istStammgast(TischnrGruppe) Then
                                    newbutton.Text = "" & Bezeichnung & "/ZI " & CStr(TischnrGruppe) & " -" & Environment.NewLine & "" & ivorhandenheitName & ""
                                Else
                                    newbutton.Text = "" & Bezeichnung & "/SG " & CStr(TischnrGruppe) & " -" & Environment.NewLine & "" & ivorhandenheitName & ""
                                End If
                            End If
                        End If
                        newbutton.Tag = buttontag
                        newbutton.Name = buttontag
                        newbutton.ForeColor = Color.FromArgb(iTischSchriftfarbe)
                        newbutton.Font = New Font("" & sSchriftart & "", fSchriftgroesse, FontStyle.Regular)
                        'Button-Farben die an die jeweilige Farbe anpassen für die rot/violette Anzeige der Tische
                        If buttontrifft_zu Then

                            'Tisch aktuell belegt
                            'Wenn der belegte Tisch gerade grade belegt wurde
                            'oder die Dauerbelegung ist abgelaufen
                            'dann wird er rot eingefärbt
                            If farbumschalten Then
                                ' Same precedence as the oval shapes, but applied as a solid
                                ' BackColor instead of a gradient.
                                If istButtonTischzugewiesen Then
                                    newbutton.BackColor = Color.Magenta
                                Else
                                    newbutton.BackColor = Color.Red
                                End If

                            Else

                                newbutton.BackColor = Farbe_fremdbelegt


                            End If

                            ' Text turns black on any occupied fill; a free table keeps the
                            ' Schriftfarbe set just above.
                            newbutton.ForeColor = Color.Black

                        Else

                            newbutton.BackColor = Color.FromArgb(iTischFarbe)

                        End If
                        If bsichtbar Then newbutton.Enabled = False Else newbutton.Enabled = True

                        ' Each rebuild creates new Button instances, so these handlers are
                        ' attached once per control and do not stack.
                        AddHandler newbutton.MouseUp, AddressOf Button_MouseUp
                        AddHandler newbutton.MouseMove, AddressOf Button_MouseMove
                        AddHandler newbutton.MouseDown, AddressOf Button_MouseDown

                        pnlAktiv.Controls.Add(newbutton)
                        oset.buttonNormal = newbutton
                        ' Tells readers of hashButtons that buttonNormal, not ButtonOval, holds
                        ' the control for this tag.
                        oset.isOvalButton = False
                        If hashButtons.ContainsKey(newbutton.Tag) = False Then
                            hashButtons.Add(newbutton.Tag, oset)
                        Else
                            hashButtons.Item(newbutton.Tag) = oset
                        End If

                        For x = 0 To iTischTeilungskommas - 1
                            Dim newButtonOval As New System.Windows.Forms.Button

                            Dim nextNumber As Integer = (x + 1) * 10
                            ' Sub-buttons sit to the right of the full width at Buttonleft + width
                            ' + 2*(x+1) + x*TischTeilungWidth, and their width works out to width
                            ' - (width - TischTeilungWidth) = TischTeilungWidth. With Buttonleft
                            ' 100, width 80 and TischTeilungWidth 20, x = 0 gives left 182 and
                            ' width 20.
                            Dim i_Buttonbreite As Integer = width - TischTeilungWidth

                            newButtonOval.SetBounds(Buttonleft + width + (2 * (x + 1) + (x * TischTeilungWidth)), Buttontop, width - i_Buttonbreite, height)
                            newButtonOval.Text = "," & CStr(nextNumber) + ""
                            newButtonOval.Tag = "" & buttontag & "," & CStr(nextNumber) & ""
                            newButtonOval.Name = "" & buttontag & "," & CStr(nextNumber) & ""

                            newButtonOval.ForeColor = Color.FromArgb(iTischSchriftfarbe)
                            newButtonOval.Font = New Font("" & sSchriftart & "", fSchriftgroesse, FontStyle.Regular)
                            ' Unlike the oval sub-buttons, these get a solid TischFarbe and the
                            ' same mouse handlers as the main button, and no hashButtons entry is
                            ' made for them.
                            newButtonOval.BackColor = Color.FromArgb(iTischFarbe)
                            If bsichtbar Then newButtonOval.Enabled = False Else newButtonOval.Enabled = True
                            AddHandler newButtonOval.MouseUp, AddressOf Button_MouseUp

                            AddHandler newButtonOval.MouseMove, AddressOf Button_MouseMove
                            AddHandler newButtonOval.MouseDown, AddressOf Button_MouseDown

                            '********************************************************************************************
                            'Hier kommt Switch aufs Panel
                            newButtonOval.Visible = False
                            pnlAktiv.Controls.Add(newButtonOval)
                            '********************************************************************************************
                            Kommatische_verschieben(pnlAktiv, buttontag, False)
                        Next


                    Else

                        ' All remaining rows become OvalButtons that may be rotated; like round
                        ' tables, they swap the X and Y factors when sizing.
                        width = CInt(CInt(cRow.Item("SizeW")) * FaktorAufloesungY)
                        height = CInt(CInt(cRow.Item("SizeH")) * FaktorAufloesungX)
                        ' Set for every such row, including angle 0, so an angle from a previous
                        ' row never carries over into clsRotieren.
                        clsRotieren.rotWinkel = ipWinkel
                        ' Only rotated rows are recorded. The first call in a build passes False
                        ' and later calls pass True, because the flag is set right after the first
                        ' call.
                        If ipWinkel <> 0 Then
                            If Buttonrotiert_eingetragen = False Then
                                Buttonrotiert_eintragen(Buttonrotiert_eingetragen, buttontag)
                                Buttonrotiert_eingetragen = True
                            Else
                                Buttonrotiert_eintragen(Buttonrotiert_eingetragen, buttontag)
                            End If

                        End If

                        'Tisch belegt
                        If buttontrifft_zu Then
                            If farbumschalten Then
                                If istButtonTischzugewiesen Then

                                    ' Same Magenta/Red/Farbe_fremdbelegt precedence as the round
                                    ' branch, built with 0 instead of 1 as the sixth constructor
                                    ' argument.
                                    Dim newButtonOval As New OvalButton(Color.Magenta, Color.Magenta, FarbAngle, width, height, 0, 0)

                                    ' Angles above 90 shift the control left by
                                    ' clsRotieren.ErsterWert; angles of 90 and below keep
                                    ' Buttonleft unchanged.
                                    If clsRotieren.rotWinkel > 90 Then
                                        newButtonOval.SetBounds(Buttonleft - clsRotieren.ErsterWert, Buttontop, width, height)
                                    Else
                                        newButtonOval.SetBounds(Buttonleft, Buttontop, width, height)
                                    End If
                                    If Not ivorhandenheitZimmer Then
                                        newButtonOval.text = Bezeichnung
                                    Else
                                        If ivorhandenheitName = "keindsvorhanden" Then
                                            newButtonOval.text = "" & Bezeichnung & "/XX " & CStr(TischnrGruppe) & " -"
                                        Else
                                            If Not Zimmernr_istStammgast(TischnrGruppe) Then
                                                newButtonOval.text = "" & Bezeichnung & "/ZI " & CStr(TischnrGruppe) & " -" & Environment.NewLine & "" & ivorhandenheitName & ""
                                            Else
                                                newButtonOval.text = "" & Bezeichnung & "/SG " & CStr(TischnrGruppe) & " -" & Environment.NewLine & "" & ivorhandenheitName & ""
                                            End If
                                        End If
                                    End If
                                    newButtonOval.Tag = buttontag
                                    newButtonOval.Name = buttontag
                                    newButtonOval.ForeColor = Color.Black
                                    newButtonOval.Font = New Font("" & sSchriftart & "", fSchriftgroesse, FontStyle.Regular)
                                    If bsichtbar Then newButtonOval.Enabled = False Else newButtonOval.Enabled = True
                                    CreateResOnOvalButtons(newButtonOval, Bezeichnung)

                                    pnlAktiv.Controls.Add(newButtonOval)
                                    oset.ButtonOval = newButtonOval
                                    oset.isOvalButton = True

                                    If hashButtons.ContainsKey(newButtonOval.Tag) = False Then
                                        hashButtons.Add(newButtonOval.Tag, oset)
                                    Else
                                        hashButtons.Item(newButtonOval.Tag) = oset
                                    End If
                                Else

                                    ' Red variant, with the same angle shift, labels and
                                    ' registration as the Magenta one above.
                                    Dim newButtonOval As New OvalButton(Color.Red, Color.Red, FarbAngle, width, height, 0, 0)

                                    If clsRotieren.rotWinkel > 90 Then
                                        newButtonOval.SetBounds(Buttonleft - clsRotieren.ErsterWert, Buttontop, width, height)
                                    Else
                                        newButtonOval.SetBounds(Buttonleft, Buttontop, width, height)
                                    End If
                                    If Not ivorhandenheitZimmer Then
                                        newButtonOval.text = Bezeichnung
                                    Else
                                        If ivorhandenheitName = "keindsvorhanden" Then
                                            newButtonOval.text = "" & Bezeichnung & "/XX " & CStr(TischnrGruppe) & " -"
                                        Else
                                            If Not Zimmernr_istStammgast(TischnrGruppe) Then
                                                newButtonOval.text = "" & Bezeichnung & "/ZI " & CStr(TischnrGruppe) & " -" & Environment.NewLine & "" & ivorhandenheitName & ""
                                            Else
                                                newButtonOval.text = "" & Bezeichnung & "/SG " & CStr(TischnrGruppe) & " -" & Environment.NewLine & "" & ivorhandenheitName & ""
                                            End If
                                        End If
                                    End If
                                    newButtonOval.Tag = buttontag
                                    newButtonOval.Name = buttontag
                                    newButtonOval.ForeColor = Color.Black
                                    newButtonOval.Font = New Font("" & sSchriftart & "", fSchriftgroesse, FontStyle.Regular)
                                    If bsichtbar Then newButtonOval.Enabled = False Else newButtonOval.Enabled = True
                                    CreateResOnOvalButtons(newButtonOval, Bezeichnung)

                                    pnlAktiv.Controls.Add(newButtonOval)
                                    oset.ButtonOval = newButtonOval
                                    oset.isOvalButton = True

                                    If hashButtons.ContainsKey(newButtonOval.Tag) = False Then
                                        hashButtons.Add(newButtonOval.Tag, oset)
                                    Else
                                        hashButtons.Item(newButtonOval.Tag) = oset
                                    End If
                                End If
                            Else

                                ' Occupied without a colour switch: both fills are
                                ' Farbe_fremdbelegt, and the text is black as in the other
                                ' occupied variants.
                                Dim newButtonOval As New OvalButton(Farbe_fremdbelegt, Farbe_fremdbelegt, FarbAngle, width, height, 0, 0)
                                If clsRotieren.rotWinkel > 90 Then
                                    newButtonOval.SetBounds(Buttonleft - clsRotieren.ErsterWert, Buttontop, width, height)
                                Else
                                    newButtonOval.SetBounds(Buttonleft, Buttontop, width, height)
                                End If

                                If Not ivorhandenheitZimmer Then
                                    newButtonOval.text = Bezeichnung
                                Else
                                    If ivorhandenheitName = "keindsvorhanden" Then
                                        newButtonOval.text = "" & Bezeichnung & "/XX " & CStr(TischnrGruppe) & " -"
                                    Else
                                        If Not Zimmernr_istStammgast(TischnrGruppe) Then
                                            newButtonOval.text = "" & Bezeichnung & "/ZI " & CStr(TischnrGruppe) & " -" & Environment.NewLine & "" & ivorhandenheitName & ""
                                        Else
                                            newButtonOval.text = "" & Bezeichnung & "/SG " & CStr(TischnrGruppe) & " -" & Environment.NewLine & "" & ivorhandenheitName & ""
                                        End If
                                    End If
                                End If
                                newButtonOval.Tag = buttontag
                                newButtonOval.Name = buttontag
                                newButtonOval.ForeColor = Color.Black
                                newButtonOval.Font = New Font("" & sSchriftart & "", fSchriftgroesse, FontStyle.Regular)
                                If bsichtbar Then newButtonOval.Enabled = False Else newButtonOval.Enabled = True
                                CreateResOnOvalButtons(newButtonOval, Bezeichnung)

                                pnlAktiv.Controls.Add(newButtonOval)
                                oset.ButtonOval = newButtonOval
                                oset.isOvalButton = True

                                If hashButtons.ContainsKey(newButtonOval.Tag) = False Then
                                    hashButtons.Add(newButtonOval.Tag, oset)
                                Else
                                    hashButtons.Item(newButtonOval.Tag) = oset
                                End If

                            End If
                        Else

                            ' Free table: a gradient in the row's colours and the row's font
                            ' colour, with the same angle shift as the occupied variants.
                            Dim newButtonOval As New OvalButton(Color.FromArgb(iTischFarbe), Color.FromArgb(iTischFarbe2), FarbAngle, width, height, 0, 0)
                            If clsRotieren.rotWinkel > 90 Then
                                newButtonOval.SetBounds(Buttonleft - clsRotieren.ErsterWert, Buttontop, width, height)
                            Else
                                newButtonOval.SetBounds(Buttonleft, Buttontop, width, height)
                            End If

                            If Not ivorhandenheitZimmer Then
                                newButtonOval.text = Bezeichnung
                            Else
                                If ivorhandenheitName = "keindsvorhanden" Then
                                    newButtonOval.text = "" & Bezeichnung & "/XX " & CStr(TischnrGruppe) & " -"
                                Else
                                    If Not Zimmernr_istStammgast(TischnrGruppe) Then
                                        newButtonOval.text = "" & Bezeichnung & "/ZI " & CStr(TischnrGruppe) & " -" & Environment.NewLine & "" & ivorhandenheitName & ""
                                    Else
                                        newButtonOval.text = "" & Bezeichnung & "/SG " & CStr(TischnrGruppe) & " -" & Environment.NewLine & "" & ivorhandenheitName & ""
                                    End If
                                End If
                            End If

                            newButtonOval.Tag = buttontag
                            newButtonOval.Name = buttontag
                            newButtonOval.ForeColor = Color.FromArgb(iTischSchriftfarbe)
                            newButtonOval.Font = New Font("" & sSchriftart & "", fSchriftgroesse, FontStyle.Regular)
                            If bsichtbar Then newButtonOval.Enabled = False Else newButtonOval.Enabled = True
                            CreateResOnOvalButtons(newButtonOval, Bezeichnung)

                            pnlAktiv.Controls.Add(newButtonOval)
                            oset.ButtonOval = newButtonOval
                            oset.isOvalButton = True
                            If hashButtons.ContainsKey(newButtonOval.Tag) = False Then
                                hashButtons.Add(newButtonOval.Tag, oset)
                            Else
                                hashButtons.Item(newButtonOval.Tag) = oset
                            End If

                        End If

                        ' Sub-buttons of this shape are only added to the panel; no
                        ' clsButtonSetting is created for them and hashButtons is not updated.
                        For x = 0 To iTischTeilungskommas - 1
                            Dim nextNumber As Integer = (x + 1) * 10

                            ' Angle 0 builds the sub-button as width by TischTeilungWidth, and any
                            ' other angle as a TischTeilungWidth square. In both cases SetBounds
                            ' then applies the full table width and height at the same offset as
                            ' for round tables.
                            If ipWinkel = 0 Then
                                Dim newButtonOval As New OvalButton(Color.FromArgb(iTischFarbe), Color.FromArgb(iTischFarbe2), FarbAngle, width, TischTeilungWidth, 0, 0)
                                newButtonOval.SetBounds(Buttonleft + height + (TischTeilungWidth * x + (x + 1) * 2), Buttontop, width, height)

                                newButtonOval.text = "," & CStr(nextNumber) + ""
                                newButtonOval.Tag = "" & buttontag & "," & CStr(nextNumber) & ""
                                newButtonOval.Name = "" & buttontag & "," & CStr(nextNumber) & ""

                                newButtonOval.ForeColor = Color.FromArgb(iTischSchriftfarbe)
                                newButtonOval.Font = New Font("" & sSchriftart & "", fSchriftgroesse, FontStyle.Regular)
                                If bsichtbar Then newButtonOval.Enabled = False Else newButtonOval.Enabled = True


                                '******************************************************************************
                                'Hier kommt Switch aufs Panel
                                newButtonOval.Visible = False

                                pnlAktiv.Controls.Add(newButtonOval)
                                '******************************************************************************

                            Else
                                Dim newButtonOval As New OvalButton(Color.FromArgb(iTischFarbe), Color.FromArgb(iTischFarbe2), FarbAngle, TischTeilungWidth, TischTeilungWidth, 0, 0)
                                newButtonOval.SetBounds(Buttonleft + height + (TischTeilungWidth * x + (x + 1) * 2), Buttontop, width, height)

                                newButtonOval.text = "," & CStr(nextNumber) + ""
                                newButtonOval.Tag = "" & buttontag & "," & CStr(nextNumber) & ""
                                newButtonOval.Name = "" & buttontag & "," & CStr(nextNumber) & ""

                                newButtonOval.ForeColor = Color.FromArgb(iTischSchriftfarbe)
                                newButtonOval.Font = New Font("" & sSchriftart & "", fSchriftgroesse, FontStyle.Regular)
                                If bsichtbar Then newButtonOval.Enabled = False Else newButtonOval.Enabled = True


                                '******************************************************************************
                                'Hier kommt Switch aufs Panel
                                newButtonOval.Visible = False

                                pnlAktiv.Controls.Add(newButtonOval)
                            End If
                            ' Called once per sub-button with True, as in the round branch.
                            Kommatische_verschieben(pnlAktiv, buttontag, True)
                            '******************************************************************************

                        Next
                    End If
                End If
            End If
        Next
    End Sub
#End Region
End Class
