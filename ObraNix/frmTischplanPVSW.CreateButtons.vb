' Creates the table-plan controls on the active panel from the rows of dtButtonsAuslesen. Each
' visible row becomes a round OvalButton, a plain Button or an angled OvalButton, followed by
' hidden sub-table buttons numbered ,10 ,20 and so on. Before a row is drawn, its label is matched
' against alBelegte_Tische; a match picks a status colour (magenta, red or Farbe_fremdbelegt) and
' removes that entry, so each entry colours at most one button per call. Main-button settings go
' into hashButtons under the button tag, and that table is replaced on every call.
' ButtonDataset_erstellen and Tische_vernachlaessigt run once before the row loop, after rotation
' records from an earlier build have been cleared.
Imports TouchscreenKeyboard
Imports BtrvAccessIxvaza
Imports Reservierung
Imports DorraVo
Imports Ordercard
Imports MaskeTransTischplan
Imports MaskeLogException


Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form
#Region "Methoden"

#Region "Create Buttons"


    ''' <summary>
    ''' Returns nothing. Its result is the controls added to the panel from aktPanel, plus a rebuilt
    ''' hashButtons whose settings objects point at those controls.
    ''' </summary>
    Sub CreateButtons()
        Dim pnlObject As System.Windows.Forms.Panel
        Dim iniWinkel As Integer = 0
        Dim BezButtons As String

        Dim TischFarbe As Integer
        Dim TischRund As Integer
        Dim TischButton As Integer
        Dim TischFarbe2 As Integer
        Dim Schriftfarbe As Integer

        Dim Schriftart As String
        Dim Schriftgroesse As Single
        Dim ButtonName As String

        Dim iCounter As Integer
        Dim TischKomma As Integer

        Dim XPosition As Integer
        Dim YPosition As Integer
        Dim SizeX As Integer
        Dim SizeY As Integer

        Dim counter1 As Integer


        ' Holds what Tischrot_violett returned for the matched entry. It is not reset per row, but
        ' it is read only when fremdtischbelegt is True, and that flag turns True only in the same
        ' row just before this value is set.
        Dim tisch_fremdbelegt As Boolean
        Dim nichtsichtbarer_Tisch As Boolean
        Dim myTisch As Double
        Dim myTisch2 As Double
        Dim myfremdTisch As String
        Dim myfremdTisch2 As Double
        ' True when the matched entry lies strictly above the label's number, for example entry
        ' 12.5 for label 12. It is set back to False after each use.
        Dim istTeiltisch As Boolean
        ' True when Tischnr_Zimmerauslesen returns a room for this table's label. It switches the
        ' button text to the room format.
        Dim istBedienzimmer_fuer_status As Boolean = False
        ' True when this row's label matched an entry of alBelegte_Tische. It selects the status
        ' colours instead of the row's own colours.
        Dim fremdtischbelegt As Boolean = False
        Dim bedf As String

        nichtsichtbarer_Tisch = False
        myfremdTisch2 = 0.0
        myTisch = 0
        myTisch2 = 0.0
        istTeiltisch = False
        bedf = String.Empty

        ' A new table on each call, so settings of buttons from an earlier build are dropped. Keys
        ' are button tags: ButtonTag of the row, or that tag plus ,10/,20 for round sub-tables.
        ' Values are clsButtonSetting objects.
        hashButtons = New Hashtable
        ' Rotation records from an earlier build are cleared before any row is processed. The flag
        ' is then lowered, so the first angled button of this build is entered with False.
        If Buttonrotiert_eingetragen = True Then
            Buttonrotiert_loeschen()
        End If
        Buttonrotiert_eingetragen = False

        ' Every control created in this call is added to this one panel.
        pnlObject = aktPanel()
        ' Runs once before the loop; the loop then reads dtButtonsAuslesen.
        ButtonDataset_erstellen(0, 13)

        ' Runs once before the loop. alTische_vernachlaessigt is read later, per row, whenever a
        ' table is occupied.
        Tische_vernachlaessigt()
        For Each cRow In dtButtonsAuslesen.Rows

            ' Both objects are new for each row. ButtonObject is placed on the panel only in the
            ' TischButton branch, although CreateResOnButtons receives it for every visible row.
            ' DateObject collects the colours, the label and the created control for hashButtons.
            Dim ButtonObject As New Button
            Dim DateObject As New clsButtonSetting

            Dim ZimmerInMonoButtons As String = ""
            ' The per-row flags are reset here so the status of the previous row cannot carry
            ' over.
            fremdtischbelegt = False
            nichtsichtbarer_Tisch = False
            istBedienzimmer_fuer_status = False
            Dim resBediener As Long = 0
            bedf = String.Empty


            ' The angle is used only by the third branch (neither round nor plain button), both
            ' for rotation and for placement when it is above 90.
            iniWinkel = CType(cRow("Winkel"), Integer)

            ' A row with Sichtbar other than 1 produces no control and no hashButtons entry, and
            ' it consumes no entry of alBelegte_Tische.
            If CType(cRow("Sichtbar"), Integer) = 1 Then
                ' Stored positions are scaled by the resolution factors, X by FaktorAufloesungX
                ' and Y by FaktorAufloesungY. For example, ButtonX 200 with factor 2 gives 400.
                XPosition = CType(cRow("ButtonX"), Integer) * FaktorAufloesungX
                YPosition = CType(cRow("buttony"), Integer) * FaktorAufloesungY
                BezButtons = Trim(cRow("Bezeichnung"))
                For Each myfremdTisch In alBelegte_Tische
                    ' Double.Parse throws for an entry that is not a number. A label that is not
                    ' a number, such as an empty Bezeichnung, matches no entry. Both parses read
                    ' the decimal separator of the current culture.
                    ' These parses run only when alBelegte_Tische has entries.
                    myfremdTisch2 = Double.Parse(myfremdTisch)
                    'BezButtons ist ein String aus der Datenbank;dann muss ein Trim
                    'gemacht werden.

                    If Not Double.TryParse(Trim(BezButtons), myTisch) Then Exit For
                    ' A label n matches any entry from n to n + 0.99. Example: label 12 gives the
                    ' range 12 to 12.99, so entries 12 and 12.5 match and 13 does not. An entry
                    ' equal to the trimmed label text matches even without the range test.
                    myTisch2 = myTisch + 0.99
                    'alle Status wie reserviert Gast eingecheckt Gast auf Zimmer etc.

                    If Trim(BezButtons) = myfremdTisch Or (myfremdTisch2 >= myTisch And myfremdTisch2 <= myTisch2) Then
                        'um zu sehen ob eine beliebige Nummer nach dem Komma z.B. 10 oder 20 etc
                        If myfremdTisch2 > myTisch And myfremdTisch2 <= myTisch2 Then
                            istTeiltisch = True
                        Else
                            istTeiltisch = False
                        End If
                        ' For operator 10 every entry is skipped. Nothing is removed from the list
                        ' and fremdtischbelegt stays False, so the table keeps its own colours.
                        If aktueller_Bediener = "10" Then Continue For
                        fremdtischbelegt = True

                        If istTeiltisch = True Then
                            ' A sub-table entry is reduced to its whole table number, so 12.5
                            ' becomes 12, and is passed with istTeiltisch True. The returned flag
                            ' later decides between magenta/red and Farbe_fremdbelegt.
                            tisch_fremdbelegt = Tischrot_violett(CInt(Math.Floor(myfremdTisch2)), istTeiltisch)
                        Else
                            ' For an exact match, the entry text itself is converted to an integer
                            ' table number.
                            tisch_fremdbelegt = Tischrot_violett(CInt(myfremdTisch))
                        End If
                        istTeiltisch = False
                        ' The matched entry is taken out of the list, so a later row with the same
                        ' label is not coloured again by it. The Exit For right after ends the
                        ' enumeration before it would step on over the changed list.
                        alBelegte_Tische.Remove(myfremdTisch)
                        ' bedf keeps the matched entry text for the hashbelegteTische check below.
                        bedf = myfremdTisch

                        Exit For
                    End If
                    ' Reached only by an entry that did not match.
                    fremdtischbelegt = False
                Next

                ' For an occupied table, decide whether it is drawn magenta. That happens when its
                ' label is listed in alTische_vernachlaessigt or the matched entry is a key in
                ' hashbelegteTische.
                If fremdtischbelegt = True Then
                    For Each myfremdTisch In alTische_vernachlaessigt
                        If Trim(BezButtons) = myfremdTisch Then

                            nichtsichtbarer_Tisch = True
                            Exit For
                        End If
                        ' A non-matching entry resets the flag, and the Exit For above keeps a
                        ' match from being overwritten by later entries.
                        nichtsichtbarer_Tisch = False
                    Next
                    ' This check runs after the loop. It can only set the flag, never clear it.
                    If hashbelegteTische.Contains(Trim(bedf)) Then
                        nichtsichtbarer_Tisch = True
                    End If
                End If


                ' A label of 0 is shown as an empty button and skips the room lookup below.
                If Trim(BezButtons) = "0" Then
                    BezButtons = ""
                End If

                If BezButtons <> "" Then
                    ' The trimmed label is converted to Long for the lookup. A non-zero result is
                    ' the room linked to this table and switches the button text to the room
                    ' format.
                    resBediener = Tischnr_Zimmerauslesen(CType(Trim(BezButtons), Long))
                    If resBediener = 0 Then
                        istBedienzimmer_fuer_status = False
                    Else
                        istBedienzimmer_fuer_status = True
                        ' The returned text goes on a second line of the button, unless it is the
                        ' marker keindsvorhanden, which gives the /XX form without a second line.
                        ZimmerInMonoButtons = Tischbelegung_Nameauslesen(resBediener)
                    End If
                End If

                ' ButtonTag becomes Tag and Name of the main control and its key in hashButtons.
                ' Sub-table tags append a comma and 10, 20, and so on.
                ButtonName = Trim(cRow("ButtonTag"))
                Dim itisch_zustzlCounter As Integer = Anzahlzusammengelegter_Tische(ButtonName)

                ' Here width uses the X factor and height the Y factor. The round and angled
                ' branches recompute both with the factors swapped.
                SizeX = CType(cRow("SizeW"), Integer) * FaktorAufloesungX
                SizeY = CType(cRow("SizeH"), Integer) * FaktorAufloesungY

                TischFarbe = CType(cRow("TischFarbe"), Integer)
                TischRund = CType(cRow("TischRund"), Integer)
                TischButton = CType(cRow("TischButton"), Integer)
                TischFarbe2 = CType(cRow("TischFarbe2"), Integer)
                Schriftfarbe = CType(cRow("Schriftfarbe"), Integer)

                ' This ForeColor and Font apply to ButtonObject, which is kept only in the
                ' TischButton branch; the other branches set their own.
                ButtonObject.ForeColor = System.Drawing.Color.FromArgb(Schriftfarbe)
                'Farbwert muss vorher klar sein, um hier neue Font zu zuweisen.
                Schriftart = Trim(cRow("Schriftart"))

                ' The font size is scaled by the X factor only.
                Schriftgroesse = CType(cRow("Schriftgroesse"), Single) * FaktorAufloesungX

                ButtonObject.Font = New Font(Schriftart, Schriftgroesse, FontStyle.Regular)

                ' Number of sub-table buttons for this table. For example, 3 creates ,10 ,20 and
                ' ,30, while 0 creates none.
                TischKomma = CType(cRow("Tischkomma"), Integer)

                ' The row's own colours are stored even when the control is drawn in a status
                ' colour, so the settings still hold the table's configured colours.
                DateObject.backColor = Color.FromArgb(TischFarbe)
                DateObject.backColor2 = Color.FromArgb(TischFarbe2)
                DateObject.forecolor = Color.FromArgb(Schriftfarbe)
                DateObject.bezeichnung = BezButtons

                'Reservierung erstellen:
                CreateResOnButtons(ButtonObject, BezButtons)

                Dim isTischdeaktiv As Boolean
                ' Button_enabled decides per tag. Its result is applied to the main control and to
                ' every sub-table control of the row.
                If Button_enabled(ButtonName) Then 'Tischbuttons aktiv?
                    isTischdeaktiv = False
                Else
                    isTischdeaktiv = True
                End If
                '************************************************************************
                '************************************************************************
                '**********ROUND ODER QUADRAT BUTTON*************************************
                If TischRund = 1 Then 'Oval button 
                    ' Round tables scale width by the Y factor and height by the X factor.
                    ' Example: SizeW 60 and SizeH 40 with X factor 2 and Y factor 1 give 60 by 80
                    ' here, instead of the 120 by 40 computed above.
                    SizeX = CType(cRow("SizeW"), Integer) * FaktorAufloesungY
                    SizeY = CType(cRow("SizeH"), Integer) * FaktorAufloesungX
                    ' Colour choice for an occupied table: if Tischrot_violett returned True,
                    ' hidden tables (nichtsichtbarer_Tisch) are magenta and others red; if it
                    ' returned False, the colour is Farbe_fremdbelegt. Unoccupied tables use the
                    ' row's two colours. Status buttons get black text, normal ones the row's
                    ' Schriftfarbe.
                    If fremdtischbelegt = True Then
                        If tisch_fremdbelegt = True Then
                            If nichtsichtbarer_Tisch = True Then
                                Dim OvalButtonf1 As OvalButton
                                ' Both colour arguments are the same, so the oval is plain
                                ' magenta. The last two constructor arguments are 1 and 0 in the
                                ' round branch, and 0 and 0 in the angled branch.
                                OvalButtonf1 = New OvalButton(Color.Magenta, Color.Magenta, farbAngle, SizeX, SizeY, 1, 0)
                                OvalButtonf1.SetBounds(XPosition, YPosition, SizeX, SizeY)

                                ' Text format: the plain label, or, when a room is linked, one of
                                ' three forms. It is label/XX room - for the marker
                                ' keindsvorhanden; otherwise label/ZI room - with the name on a
                                ' second line, or /SG in place of /ZI when Zimmernr_istStammgast
                                ' is True. Example: label 12 with room 204 gives 12/ZI 204 - with
                                ' the name below.
                                If istBedienzimmer_fuer_status = False Then
                                    OvalButtonf1.text = BezButtons
                                Else

                                    If ZimmerInMonoButtons = "keindsvorhanden" Then
                                        OvalButtonf1.text = "" & BezButtons & "/XX " + resBediener.ToString & " -"
                                    Else
                                        If Zimmernr_istStammgast(resBediener) = False Then
                                            OvalButtonf1.text = "" & BezButtons & "/ZI " & resBediener.ToString & " -" & Environment.NewLine & "" & ZimmerInMonoButtons & ""
                                        Else
                                            OvalButtonf1.text = "" & BezButtons & "/SG " & resBediener.ToString & " -" & Environment.NewLine & "" & ZimmerInMonoButtons & ""
                                        End If
                                    End If
                                End If
                                ' Tag and Name both carry ButtonName; the Tag is the key in
                                ' hashButtons.
                                OvalButtonf1.Tag = ButtonName
                                OvalButtonf1.Name = ButtonName
                                OvalButtonf1.ForeColor = Color.Black
                                OvalButtonf1.Font = New Font(Schriftart, Schriftgroesse, FontStyle.Regular)
                                If isTischdeaktiv Then
                                    OvalButtonf1.Enabled = False
                                Else
                                    OvalButtonf1.Enabled = True
                                End If
                                'Create Reservierung mit Tischname ButtonName
                                CreateResOnOvalButtons(OvalButtonf1, BezButtons)

                                pnlObject.Controls.Add(OvalButtonf1)

                                DateObject.ButtonOval = OvalButtonf1
                                DateObject.isOvalButton = True
                                ' Hashtable.Add throws on an existing key, so a later row with the
                                ' same ButtonTag replaces the earlier settings instead.
                                If hashButtons.ContainsKey(OvalButtonf1.Tag) = False Then
                                    hashButtons.Add(OvalButtonf1.Tag, DateObject)
                                Else
                                    hashButtons(OvalButtonf1.Tag) = DateObject
                                End If

                            Else

                                Dim OvalButtonf2 As OvalButton
                                ' Same as the magenta case except for the colour: the table is
                                ' occupied, Tischrot_violett returned True, and the table is not
                                ' hidden.
                                OvalButtonf2 = New OvalButton(Color.Red, Color.Red, farbAngle, SizeX, SizeY, 1, 0)
                                OvalButtonf2.SetBounds(XPosition, YPosition, SizeX, SizeY)

                                If istBedienzimmer_fuer_status = False Then
                                    OvalButtonf2.text = BezButtons
                                Else

                                    If ZimmerInMonoButtons = "keindsvorhanden" Then
                                        OvalButtonf2.text = "" & BezButtons & "/XX " + resBediener.ToString & " -"
                                    Else
                                        If Zimmernr_istStammgast(resBediener) = False Then
                                            OvalButtonf2.text = "" & BezButtons & "/ZI " & resBediener.ToString & " -" & Environment.NewLine & "" & ZimmerInMonoButtons & ""
                                        Else
                                            OvalButtonf2.text = "" & BezButtons & "/SG " & resBediener.ToString & " -" & Environment.NewLine & "" & ZimmerInMonoButtons & ""
                                        End If
                                    End If
                                End If
                                OvalButtonf2.Tag = ButtonName
                                OvalButtonf2.Name = ButtonName
                                OvalButtonf2.ForeColor = Color.Black
                                OvalButtonf2.Font = New Font(Schriftart, Schriftgroesse, FontStyle.Regular)
                                If isTischdeaktiv Then
                                    OvalButtonf2.Enabled = False
                                Else
                                    OvalButtonf2.Enabled = True

                                End If
                                CreateResOnOvalButtons(OvalButtonf2, BezButtons)

                                pnlObject.Controls.Add(OvalButtonf2)

                                DateObject.ButtonOval = OvalButtonf2
                                DateObject.isOvalButton = True

                                If hashButtons.ContainsKey(OvalButtonf2.Tag) = False Then
                                    hashButtons.Add(OvalButtonf2.Tag, DateObject)
                                Else
                                    hashButtons(OvalButtonf2.Tag) = DateObject
                                End If

                            End If

                        Else
                            Dim OvalButtonf3 As OvalButton
                            ' The table is occupied but Tischrot_violett returned False, so the
                            ' form's Farbe_fremdbelegt is used for both colour arguments.
                            OvalButtonf3 = New OvalButton(Farbe_fremdbelegt, Farbe_fremdbelegt, farbAngle, SizeX, SizeY, 1, 0)
                            OvalButtonf3.SetBounds(XPosition, YPosition, SizeX, SizeY)


                            If istBedienzimmer_fuer_status = False Then
                                OvalButtonf3.text = BezButtons
                            Else

                                If ZimmerInMonoButtons = "keindsvorhanden" Then
                                    OvalButtonf3.text = "" & BezButtons & "/XX " + resBediener.ToString & " -"
                                Else
                                    If Zimmernr_istStammgast(resBediener) = False Then
                                        OvalButtonf3.text = "" & BezButtons & "/ZI " & resBediener.ToString & " -" & Environment.NewLine & "" & ZimmerInMonoButtons & ""
                                    Else
                                        OvalButtonf3.text = "" & BezButtons & "/SG " & resBediener.ToString & " -" & Environment.NewLine & "" & ZimmerInMonoButtons & ""
                                    End If
                                End If
                            End If
                            OvalButtonf3.Tag = ButtonName
                            OvalButtonf3.Name = ButtonName
                            OvalButtonf3.ForeColor = Color.Black
                            OvalButtonf3.Font = New Font(Schriftart, Schriftgroesse, FontStyle.Regular)
                            If isTischdeaktiv Then
                                OvalButtonf3.Enabled = False
                            Else
                                OvalButtonf3.Enabled = True
                            End If

                            'Create Reservierung mit Tischname ButtonName
                            CreateResOnOvalButtons(OvalButtonf3, BezButtons)

                            pnlObject.Controls.Add(OvalButtonf3)

                            DateObject.ButtonOval = OvalButtonf3
                            DateObject.isOvalButton = True
                            If hashButtons.ContainsKey(OvalButtonf3.Tag) = False Then
                                hashButtons.Add(OvalButtonf3.Tag, DateObject)
                            Else
                                hashButtons(OvalButtonf3.Tag) = DateObject
                            End If

                        End If


                    Else 'kein fremdbelegte Tische=kein status anzeige nötig
                        Dim OvalButtonf1 As OvalButton
                        ' Unoccupied round table: drawn from TischFarbe to TischFarbe2 at
                        ' farbAngle, with the row's own font colour.
                        OvalButtonf1 = New OvalButton(Color.FromArgb(TischFarbe), Color.FromArgb(TischFarbe2), farbAngle, SizeX, SizeY, 1, 0)

                        OvalButtonf1.SetBounds(XPosition, YPosition, SizeX, SizeY)

                        If istBedienzimmer_fuer_status = False Then
                            OvalButtonf1.text = BezButtons
                        Else
                            If ZimmerInMonoButtons = "keindsvorhanden" Then
                                OvalButtonf1.text = "" & BezButtons & "/XX " + resBediener.ToString & " -"
                            Else
                                If Zimmernr_istStammgast(resBediener) = False Then
                                    OvalButtonf1.text = "" & BezButtons & "/ZI " & resBediener.ToString & " -" & Environment.NewLine & "" & ZimmerInMonoButtons & ""
                                Else
                                    OvalButtonf1.text = "" & BezButtons & "/SG " & resBediener.ToString & " -" & Environment.NewLine & "" & ZimmerInMonoButtons & ""
                                End If
                            End If
                        End If

                        OvalButtonf1.Tag = ButtonName
                        OvalButtonf1.Name = ButtonName

                        OvalButtonf1.ForeColor = Color.FromArgb(Schriftfarbe)
                        OvalButtonf1.Font = New Font(Schriftart, Schriftgroesse, FontStyle.Regular)
                        If isTischdeaktiv Then
                            OvalButtonf1.Enabled = False
                        Else
                            OvalButtonf1.Enabled = True
                        End If
                        'Create Reservierung mit Tischname ButtonName
                        CreateResOnOvalButtons(OvalButtonf1, BezButtons)

                        pnlObject.Controls.Add(OvalButtonf1)

                        DateObject.ButtonOval = OvalButtonf1
                        DateObject.isOvalButton = True
                        If hashButtons.ContainsKey(OvalButtonf1.Tag) = False Then
                            hashButtons.Add(OvalButtonf1.Tag, DateObject)
                        Else
                            hashButtons(OvalButtonf1.Tag) = DateObject
                        End If


                    End If
                    ' Creates one hidden sub-table button per unit of Tischkomma. iCounter runs
                    ' 10, 20, 30, so the text is ,10 and the tag is ButtonName,10.
                    For counter1 = 0 To TischKomma - 1
                        iCounter = (counter1 + 1) * 10
                        Dim OvalButtonKomma As OvalButton
                        OvalButtonKomma = New OvalButton(Color.FromArgb(TischFarbe), Color.FromArgb(TischFarbe2), farbAngle, SizeX, TischteilungWidth, 1, 0)
                        ' Sub-tables sit to the right, offset by SizeY, plus one TischteilungWidth
                        ' and 2 pixels for each step. Example: XPosition 100, SizeY 50 and
                        ' TischteilungWidth 30 give 152 for ,10 and 184 for ,20.
                        OvalButtonKomma.SetBounds(XPosition + SizeY + (TischteilungWidth * counter1 + (counter1 + 1) * 2), YPosition, SizeX, SizeY)

                        OvalButtonKomma.text = "," & iCounter & ""

                        OvalButtonKomma.Tag = "" & ButtonName & "," & iCounter & ""
                        OvalButtonKomma.Name = "" & ButtonName & "," & iCounter & ""

                        OvalButtonKomma.ForeColor = Color.FromArgb(Schriftfarbe)
                        OvalButtonKomma.Font = New Font(Schriftart, Schriftgroesse, FontStyle.Regular)
                        If isTischdeaktiv Then
                            OvalButtonKomma.Enabled = False
                        Else
                            OvalButtonKomma.Enabled = True
                        End If

                        ' Sub-tables start hidden. Kommatische_verschieben is called after each
                        ' one is added, with True for oval sub-tables.
                        OvalButtonKomma.Visible = False

                        pnlObject.Controls.Add(OvalButtonKomma)

                        ' Each sub-table gets its own settings entry with the layout values of its
                        ' table, so the main table's entry keeps its own button.
                        Dim KommaObject As New clsButtonSetting
                        KommaObject.backColor = Color.FromArgb(TischFarbe)
                        KommaObject.backColor2 = Color.FromArgb(TischFarbe2)
                        KommaObject.forecolor = Color.FromArgb(Schriftfarbe)
                        KommaObject.bezeichnung = BezButtons
                        KommaObject.ButtonOval = OvalButtonKomma
                        KommaObject.isOvalButton = True
                        ' In the round branch each sub-table is registered in hashButtons under
                        ' its own tag. The sub-tables of the other two branches get no entry.
                        If hashButtons.ContainsKey(OvalButtonKomma.Tag) = False Then
                            hashButtons.Add(OvalButtonKomma.Tag, KommaObject)
                        Else
                            hashButtons(OvalButtonKomma.Tag) = KommaObject
                        End If
                        'Lage der Kommatische
                        Kommatische_verschieben(pnlObject, ButtonName, True)


                    Next 'for besetzte KommaZähler hochzählen
                    '++++++++++++++++++++++++HIER IST EIN STRICH+++++++++++++++++++++++++++++++++
                    '++++++++++++++++++++++++HIER IST EIN STRICH+++++++++++++++++++++++++++++++++

                ElseIf TischButton = 1 Then
                    'TischButton door normal button 
                    ButtonObject.SetBounds(XPosition, YPosition, SizeX, SizeY)


                    ' Plain buttons use the same text format as the ovals.
                    If istBedienzimmer_fuer_status = False Then
                        ButtonObject.Text = BezButtons
                    Else
                        If ZimmerInMonoButtons = "keindsvorhanden" Then
                            ButtonObject.Text = "" & BezButtons & "/XX " + resBediener.ToString & " -"
                        Else
                            If Zimmernr_istStammgast(resBediener) = False Then
                                ButtonObject.Text = "" & BezButtons & "/ZI " & resBediener.ToString & " -" & Environment.NewLine & "" & ZimmerInMonoButtons & ""
                            Else
                                ButtonObject.Text = "" & BezButtons & "/SG " & resBediener.ToString & " -" & Environment.NewLine & "" & ZimmerInMonoButtons & ""
                            End If
                        End If
                    End If
                    ButtonObject.Tag = ButtonName
                    ButtonObject.Name = ButtonName
                    ButtonObject.ForeColor = Color.FromArgb(Schriftfarbe)
                    ButtonObject.Font = New Font(Schriftart, Schriftgroesse, FontStyle.Regular)
                    ' A plain Button takes a single BackColor, so TischFarbe2 plays no part here.
                    ' Status colours follow the same rules as the ovals, with black text.
                    If fremdtischbelegt = True Then
                        'status farbe Belegung mit Bediener-Zimmernrummer
                        If tisch_fremdbelegt = True Then
                            'Magenta für dr Aufbereitungstage
                            If nichtsichtbarer_Tisch = True Then
                                ButtonObject.BackColor = Color.Magenta
                            Else
                                ButtonObject.BackColor = Color.Red
                            End If
                        Else
                            ButtonObject.BackColor = Farbe_fremdbelegt
                        End If
                        ButtonObject.ForeColor = Color.Black
                    Else
                        'Tischfarbe normal
                        ButtonObject.BackColor = Color.FromArgb(TischFarbe)
                    End If

                    If isTischdeaktiv Then    'Deaktiver Button fuer nicht sichtbare Tisch.
                        ButtonObject.Enabled = False
                    Else
                        ButtonObject.Enabled = True
                    End If

                    ' In this method, only plain buttons and their sub-tables get these mouse
                    ' handlers; the oval branches attach none here.
                    AddHandler ButtonObject.MouseUp, AddressOf Button_MouseUp
                    AddHandler ButtonObject.MouseMove, AddressOf Button_MouseMove
                    AddHandler ButtonObject.MouseDown, AddressOf Button_MouseDown

                    'Punkt5 control hinzufügen.
                    pnlObject.Controls.Add(ButtonObject)

                    ' isOvalButton False marks that buttonNormal, not ButtonOval, holds this row's
                    ' control.
                    DateObject.buttonNormal = ButtonObject
                    DateObject.isOvalButton = False

                    If hashButtons.ContainsKey(ButtonObject.Tag) = False Then
                        hashButtons.Add(ButtonObject.Tag, DateObject)
                    Else
                        hashButtons(ButtonObject.Tag) = DateObject
                    End If

                    ' Plain sub-tables use the same numbering, but they get no hashButtons entry
                    ' and take only the row's TischFarbe.
                    For counter1 = 0 To TischKomma - 1
                        'hier wird die Teilung eingetragen also  mit Tischnummer,10
                        Dim lblKomma As Button
                        lblKomma = New Button

                        iCounter = (counter1 + 1) * 10

                        ' TeilerSizeY is SizeX minus the strip width, so the width passed below,
                        ' SizeX - TeilerSizeY, equals TischteilungWidth.
                        Dim TeilerSizeY As Integer = SizeX - TischteilungWidth
                        ' Each sub-table is placed after the table's right edge, with a 2-pixel
                        ' gap per step. Example: XPosition 100, SizeX 80 and TischteilungWidth 30
                        ' give 182 for ,10 and 214 for ,20.
                        lblKomma.SetBounds(XPosition + SizeX + (2 * (counter1 + 1)) + (counter1 * TischteilungWidth), YPosition, SizeX - TeilerSizeY, SizeY)

                        lblKomma.Text = "," & iCounter & ""

                        lblKomma.Tag = "" & ButtonName & "," & iCounter & ""
                        lblKomma.Name = "" & ButtonName & "," & iCounter & ""

                        lblKomma.ForeColor = Color.FromArgb(Schriftfarbe)
                        lblKomma.Font = New Font(Schriftart, Schriftgroesse, FontStyle.Regular)
                        lblKomma.BackColor = Color.FromArgb(TischFarbe)
                        If isTischdeaktiv Then
                            lblKomma.Enabled = False
                        Else
                            lblKomma.Enabled = True
                        End If

                        AddHandler lblKomma.MouseUp, AddressOf Button_MouseUp
                        AddHandler lblKomma.MouseMove, AddressOf Button_MouseMove
                        AddHandler lblKomma.MouseDown, AddressOf Button_MouseDown
                        ' Created hidden. Kommatische_verschieben then runs with False for plain
                        ' sub-tables.
                        lblKomma.Visible = False

                        pnlObject.Controls.Add(lblKomma)


                        'Lage der Kommatische
                        Kommatische_verschieben(pnlObject, ButtonName, False)
                    Next
                Else
                    ' Third kind of table, drawn as an OvalButton with the row's angle. Sizes use
                    ' swapped factors, as in the round branch.
                    SizeX = CType(cRow("SizeW"), Integer) * FaktorAufloesungY
                    SizeY = CType(cRow("SizeH"), Integer) * FaktorAufloesungX
                    ' The angle is stored on clsRotieren before this row's OvalButton is built,
                    ' and the placement checks below read it back.
                    clsRotieren.rotWinkel = iniWinkel
                    ' Angled buttons are entered by tag through Buttonrotiert_eintragen. The first
                    ' call of this build receives False and every later one True; the next
                    ' CreateButtons call clears them through Buttonrotiert_loeschen.
                    If iniWinkel <> 0 Then
                        If Buttonrotiert_eingetragen = False Then
                            Buttonrotiert_eintragen(Buttonrotiert_eingetragen, ButtonName)
                            Buttonrotiert_eingetragen = True
                        Else
                            Buttonrotiert_eintragen(Buttonrotiert_eingetragen, ButtonName)
                        End If
                    End If
                    If fremdtischbelegt = True Then
                        If tisch_fremdbelegt = True Then
                            If nichtsichtbarer_Tisch = True Then
                                Dim OvalButtonf1 As OvalButton
                                OvalButtonf1 = New OvalButton(Color.Magenta, Color.Magenta, farbAngle, SizeX, SizeY, 0, 0)
                                ' For angles above 90 the button moves left by
                                ' clsRotieren.ErsterWert. At 90 or less it stays at the stored
                                ' position.
                                If clsRotieren.rotWinkel > 90 Then
                                    OvalButtonf1.SetBounds(XPosition - clsRotieren.ErsterWert, YPosition, SizeX, SizeY)
                                Else
                                    OvalButtonf1.SetBounds(XPosition, YPosition, SizeX, SizeY)
                                End If


                                If istBedienzimmer_fuer_status = False Then
                                    OvalButtonf1.text = BezButtons
                                Else

                                    If ZimmerInMonoButtons = "keindsvorhanden" Then
                                        OvalButtonf1.text = "" & BezButtons & "/XX " + resBediener.ToString & " -"
                                    Else
                                        If Zimmernr_istStammgast(resBediener) = False Then
                                            OvalButtonf1.text = "" & BezButtons & "/ZI " & resBediener.ToString & " -" & Environment.NewLine & "" & ZimmerInMonoButtons & ""
                                        Else
                                            OvalButtonf1.text = "" & BezButtons & "/SG " & resBediener.ToString & " -" & Environment.NewLine & "" & ZimmerInMonoButtons & ""
                                        End If
                                    End If
                                End If

                                OvalButtonf1.Tag = ButtonName
                                OvalButtonf1.Name = ButtonName
                                OvalButtonf1.ForeColor = Color.Black
                                OvalButtonf1.Font = New Font(Schriftart, Schriftgroesse, FontStyle.Regular)
                                If isTischdeaktiv Then
                                    OvalButtonf1.Enabled = False
                                Else
                                    OvalButtonf1.Enabled = True
                                End If
                                CreateResOnOvalButtons(OvalButtonf1, BezButtons)

                                pnlObject.Controls.Add(OvalButtonf1)

                                DateObject.ButtonOval = OvalButtonf1
                                DateObject.isOvalButton = True

                                If hashButtons.ContainsKey(OvalButtonf1.Tag) = False Then
                                    hashButtons.Add(OvalButtonf1.Tag, DateObject)
                                Else
                                    hashButtons(OvalButtonf1.Tag) = DateObject
                                End If

                            Else
                                Dim OvalButtonf2 As OvalButton
                                OvalButtonf2 = New OvalButton(Color.Red, Color.Red, farbAngle, SizeX, SizeY, 0, 0)
                                If clsRotieren.rotWinkel > 90 Then
                                    OvalButtonf2.SetBounds(XPosition - clsRotieren.ErsterWert, YPosition, SizeX, SizeY)
                                Else
                                    OvalButtonf2.SetBounds(XPosition, YPosition, SizeX, SizeY)
                                End If

                                If istBedienzimmer_fuer_status = False Then
                                    OvalButtonf2.text = BezButtons
                                Else

                                    If ZimmerInMonoButtons = "keindsvorhanden" Then
                                        OvalButtonf2.text = "" & BezButtons & "/XX " + resBediener.ToString & " -"
                                    Else
                                        If Zimmernr_istStammgast(resBediener) = False Then
                                            OvalButtonf2.text = "" & BezButtons & "/ZI " & resBediener.ToString & " -" & Environment.NewLine & "" & ZimmerInMonoButtons & ""
                                        Else
                                            OvalButtonf2.text = "" & BezButtons & "/SG " & resBediener.ToString & " -" & Environment.NewLine & "" & ZimmerInMonoButtons & ""
                                        End If
                                    End If
                                End If
                                OvalButtonf2.Tag = ButtonName
                                OvalButtonf2.Name = ButtonName
                                OvalButtonf2.ForeColor = Color.Black
                                OvalButtonf2.Font = New Font(Schriftart, Schriftgroesse, FontStyle.Regular)
                                If isTischdeaktiv Then
                                    OvalButtonf2.Enabled = False
                                Else
                                    OvalButtonf2.Enabled = True
                                End If
                                CreateResOnOvalButtons(OvalButtonf2, BezButtons)

                                pnlObject.Controls.Add(OvalButtonf2)

                                DateObject.ButtonOval = OvalButtonf2
                                DateObject.isOvalButton = True
                                If hashButtons.ContainsKey(OvalButtonf2.Tag) = False Then
                                    hashButtons.Add(OvalButtonf2.Tag, DateObject)
                                Else
                                    hashButtons(OvalButtonf2.Tag) = DateObject
                                End If
                            End If
                        Else
                            Dim OvalButtonf3 As OvalButton
                            OvalButtonf3 = New OvalButton(Farbe_fremdbelegt, Farbe_fremdbelegt, farbAngle, SizeX, SizeY, 0, 0)
                            If clsRotieren.rotWinkel > 90 Then
                                OvalButtonf3.SetBounds(XPosition - clsRotieren.ErsterWert, YPosition, SizeX, SizeY)
                            Else
                                OvalButtonf3.SetBounds(XPosition, YPosition, SizeX, SizeY)
                            End If

                            If istBedienzimmer_fuer_status = False Then
                                OvalButtonf3.text = BezButtons
                            Else

                                If ZimmerInMonoButtons = "keindsvorhanden" Then
                                    OvalButtonf3.text = "" & BezButtons & "/XX " + resBediener.ToString & " -"
                                Else
                                    If Zimmernr_istStammgast(resBediener) = False Then
                                        OvalButtonf3.text = "" & BezButtons & "/ZI " & resBediener.ToString & " -" & Environment.NewLine & "" & ZimmerInMonoButtons & ""
                                    Else
                                        OvalButtonf3.text = "" & BezButtons & "/SG " & resBediener.ToString & " -" & Environment.NewLine & "" & ZimmerInMonoButtons & ""
                                    End If
                                End If
                            End If

                            OvalButtonf3.Tag = ButtonName
                            OvalButtonf3.Name = ButtonName
                            OvalButtonf3.ForeColor = Color.Black
                            OvalButtonf3.Font = New Font(Schriftart, Schriftgroesse, FontStyle.Regular)
                            If isTischdeaktiv Then
                                OvalButtonf3.Enabled = False
                            Else
                                OvalButtonf3.Enabled = True
                            End If
                            CreateResOnOvalButtons(OvalButtonf3, BezButtons)

                            pnlObject.Controls.Add(OvalButtonf3)

                            DateObject.ButtonOval = OvalButtonf3
                            DateObject.isOvalButton = True
                            If hashButtons.ContainsKey(OvalButtonf3.Tag) = False Then
                                hashButtons.Add(OvalButtonf3.Tag, DateObject)
                            Else
                                hashButtons(OvalButtonf3.Tag) = DateObject
                            End If

                        End If


                    Else 'kein fremdbelegte Tische=kein status anzeige nötig
                        Dim OvalButtonf1 As OvalButton
                        ' Unoccupied angled table: drawn with the row's two colours and font
                        ' colour, placed with the same angle rule as the status buttons.
                        OvalButtonf1 = New OvalButton(Color.FromArgb(TischFarbe), Color.FromArgb(TischFarbe2), farbAngle, SizeX, SizeY, 0, 0)

                        If clsRotieren.rotWinkel > 90 Then
                            OvalButtonf1.SetBounds(XPosition - clsRotieren.ErsterWert, YPosition, SizeX, SizeY)
                        Else
                            OvalButtonf1.SetBounds(XPosition, YPosition, SizeX, SizeY)
                        End If

                        If istBedienzimmer_fuer_status = False Then
                            OvalButtonf1.text = BezButtons
                        Else

                            If ZimmerInMonoButtons = "keindsvorhanden" Then
                                OvalButtonf1.text = "" & BezButtons & "/XX " + resBediener.ToString & " -"
                            Else
                                If Zimmernr_istStammgast(resBediener) = False Then
                                    OvalButtonf1.text = "" & BezButtons & "/ZI " & resBediener.ToString & " -" & Environment.NewLine & "" & ZimmerInMonoButtons & ""
                                Else
                                    OvalButtonf1.text = "" & BezButtons & "/SG " & resBediener.ToString & " -" & Environment.NewLine & "" & ZimmerInMonoButtons & ""
                                End If
                            End If
                        End If

                        OvalButtonf1.Tag = ButtonName
                        OvalButtonf1.Name = ButtonName

                        OvalButtonf1.ForeColor = Color.FromArgb(Schriftfarbe)
                        OvalButtonf1.Font = New Font(Schriftart, Schriftgroesse, FontStyle.Regular)
                        If isTischdeaktiv Then    'Deaktiver Button fuer nicht sichtbare Tisch.
                            OvalButtonf1.Enabled = False
                        Else
                            OvalButtonf1.Enabled = True
                        End If
                        CreateResOnOvalButtons(OvalButtonf1, BezButtons)

                        pnlObject.Controls.Add(OvalButtonf1)

                        DateObject.ButtonOval = OvalButtonf1
                        DateObject.isOvalButton = True
                        If hashButtons.ContainsKey(OvalButtonf1.Tag) = False Then
                            hashButtons.Add(OvalButtonf1.Tag, DateObject)
                        Else
                            hashButtons(OvalButtonf1.Tag) = DateObject
                        End If

                    End If

                    ' Sub-tables of angled tables are hidden and not registered in hashButtons.
                    ' They use the same numbering and position formula as the round sub-tables.
                    For counter1 = 0 To TischKomma - 1
                        Dim OvalButtonKomma As OvalButton
                        iCounter = (counter1 + 1) * 10
                        '********************TISCHTEILUNG AN DER 0 ENTFERNUNG ODER HÖHE******
                        If iniWinkel = 0 Then
                            ' At angle 0 the oval is built SizeX by TischteilungWidth. It then
                            ' gets bounds of SizeX by SizeY.
                            OvalButtonKomma = New OvalButton(Color.FromArgb(TischFarbe), Color.FromArgb(TischFarbe2), farbAngle, SizeX, TischteilungWidth, 0, 0)
                            OvalButtonKomma.SetBounds(XPosition + SizeY + (TischteilungWidth * counter1 + (counter1 + 1) * 2), YPosition, SizeX, SizeY)
                            OvalButtonKomma.text = "," & iCounter & ""

                            OvalButtonKomma.Tag = "" & ButtonName & "," & iCounter & ""
                            OvalButtonKomma.Name = "" & ButtonName & "," & iCounter & ""

                            OvalButtonKomma.ForeColor = Color.FromArgb(Schriftfarbe)
                            OvalButtonKomma.Font = New Font(Schriftart, Schriftgroesse, FontStyle.Regular)
                            If isTischdeaktiv Then
                                OvalButtonKomma.Enabled = False
                            Else
                                OvalButtonKomma.Enabled = True
                            End If
                            OvalButtonKomma.Visible = False
                            pnlObject.Controls.Add(OvalButtonKomma)
                        Else
                            ' At any other angle the oval is built as a TischteilungWidth square.
                            ' It is then given the same SizeX by SizeY bounds and position.
                            OvalButtonKomma = New OvalButton(Color.FromArgb(TischFarbe), Color.FromArgb(TischFarbe2), farbAngle, TischteilungWidth, TischteilungWidth, 0, 0)
                            OvalButtonKomma.SetBounds(XPosition + SizeY + (TischteilungWidth * counter1 + (counter1 + 1) * 2), YPosition, SizeX, SizeY)
                            OvalButtonKomma.text = "," & iCounter & ""

                            OvalButtonKomma.Tag = "" & ButtonName & "," & iCounter & ""
                            OvalButtonKomma.Name = "" & ButtonName & "," & iCounter & ""

                            OvalButtonKomma.ForeColor = Color.FromArgb(Schriftfarbe)
                            OvalButtonKomma.Font = New Font(Schriftart, Schriftgroesse, FontStyle.Regular)
                            If isTischdeaktiv Then
                                OvalButtonKomma.Enabled = False
                            Else
                                OvalButtonKomma.Enabled = True
                            End If
                            OvalButtonKomma.Visible = False
                            pnlObject.Controls.Add(OvalButtonKomma)
                        End If
                        'Lage der Kommatische
                        Kommatische_verschieben(pnlObject, ButtonName, True)

                    Next
                End If

            End If

        Next
    End Sub
#End Region

#End Region

End Class
