' Builds the on-screen control for one table of the seating plan. It scans the rows of
' dtButtonsAuslesen for the first one whose trimmed ButtonTag equals obTag, reads position, size,
' colours and font from that row, and adds the result to the panel returned by aktPanel. Occupancy
' comes from alBelegte_Tiche entries, matched either by exact text or by a numeric range that also
' covers split sub-tables; the matched entry is removed from that list, and
' alTische_vernachlaessigt and hashbelegteTische then decide the magenta state. The row's
' TischRund and TischButton values choose between a round OvalButton, a plain Button with mouse
' handlers, or an OvalButton placed with the help of clsRotieren. Each shape also gets
' tischkommaZahl hidden sub-table buttons, placed at increasing X offsets and passed to
' Kommatische_verschieben.
Imports System.Globalization            'Für Kultur-Info 

Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

    'NEU 
    Private Sub CreateButtons(ByVal obTag As String)

        'Variablen in Deklaration geändert !!!!

        Dim rotfarbig As Boolean

        'Hinweis: Hier werden die Buttons auf der Form dynamisch erstellt.
        Dim neuesPanel As Panel
        ' winkel holds the row's Winkel value. It is copied into clsRotieren.rotWinkel only in the
        ' last shape branch, where it also picks the sub-table constructor size (0 versus any
        ' other angle).
        Dim winkel As Integer = 0 'Winkel
        Dim TextBuchstaben As String 'Bezeichnung
        Dim tischfarbe As Integer 'Tischfarbe
        Dim tischfarbe2 As Integer 'Tischfarbe 2
        Dim rund As Integer 'Rund=1 oder nicht rund=0
        ' Whatever the inline note says, tischbuttonart is only tested against 1, which selects
        ' the plain Button branch. The rund = 1 test comes first and wins when both values are 1.
        Dim tischbuttonart As Integer 'Rund=1 oder nicht rund=0
        Dim TextschrifartName As String 'Schriftart
        Dim TextschrifartGroesse As Single 'Schriftgröße
        ' TischTag is the trimmed ButtonTag. It becomes Tag and Name of the main control and the
        ' prefix of every sub-table's "Tag,NN" tag and name.
        Dim TischTag As String
        Dim Schriftfarbe As Integer 'Schriftfarbe oder Zahl
        ' kommaTisch is True when the matched occupied entry lies strictly above the table number
        ' but inside its +0.99 range, for example 12.5 for table 12.
        Dim kommaTisch As Boolean
        ' tischkommaZahl, read from the Tischkomma column, is the number of sub-table buttons
        ' created after the main control. With 0 or a negative value the For loop runs zero times.
        Dim tischkommaZahl As Integer

        ' button_gesperrt is the negation of Button_enabled(TischTag). It is applied to the main
        ' control and to every sub-table button.
        Dim button_gesperrt As Boolean

        ' linksoben carries the scaled Y coordinate and rechtsoben the scaled X coordinate, as
        ' their order in every SetBounds call shows.
        Dim linksoben As Integer
        Dim rechtsoben As Integer
        ' buttonh and buttonw start out scaled with the X/Y factors. The round branch and the
        ' final branch recompute them with the factors swapped.
        Dim buttonh As Integer
        Dim buttonw As Integer

        ' TischTeilungPos is the sub-table suffix 10, 20, 30 and so on. TischTeilung is only used
        ' in the plain-button branch to derive a sub-table width.
        Dim TischTeilungPos As Integer
        Dim TischTeilung As Integer
        ' istBelegt ends up True only when the occupancy scan found a matching entry and the
        ' operator check did not skip it.
        Dim istBelegt As Boolean = False
        ' vernachlaessigt is only evaluated for occupied tables, and only the red case reads it.
        ' There it turns red into magenta.
        Dim vernachlaessigt As Boolean

        ' Holds the parsed occupied entry. tischlisteeingelsen holds the parsed table number and
        ' tischlistewerterhoeht that number plus 0.99, the upper end of the match range.
        Dim stammauflistungszahl As Double
        Dim tischlisteeingelsen As Double
        Dim tischlistewerterhoeht As Double
        ' belegterTischName keeps the exact text of the matched entry, for example "12.5", for the
        ' hashbelegteTische lookup.
        Dim belegterTischName As String

        ' hatResz, resitzungZimmer and Info hold the room lookup result. A room number of 0 means
        ' no room, and the label then shows the bare table number.
        Dim hatResz As Boolean = False
        Dim resitzungZimmer As Long
        Dim Info As String

        vernachlaessigt = False
        stammauflistungszahl = 0.0
        tischlisteeingelsen = 0.0
        tischlistewerterhoeht = 0.0
        belegterTischName = String.Empty

        'Dataset mit ButtonDaten füllen
        ButtonDataset_erstellen(0, 13)

        'hier alle vernachlässigten Tische in eine Ausnahmeliste übertragen
        Tische_vernachlaessigt()

        ' Only the first row whose tag matches is processed, because the Exit Sub at the end of
        ' the matching branch ends the call. Rows after it are never read, and if no row matches,
        ' no control is created.
        For Each cRow In dtButtonsAuslesen.Rows  'alle Datensätze aus der Tabelle "PlanDetails" werden durchgecheckt
            ' Per-row state is reset before the tag test. rotfarbig is not reset, but it is only
            ' read when istBelegt is True, and that only happens after the scan has just assigned
            ' it.
            Info = ""
            istBelegt = False
            vernachlaessigt = False

            hatResz = False
            resitzungZimmer = 0
            belegterTischName = String.Empty
            ' Only the column value is trimmed. obTag is compared as given, so a caller passing a
            ' padded tag matches no row.
            If Trim(cRow.Item("ButtonTag")) = obTag Then
                'alle Datensätze mit Tag = "obTag" werden bearbeitet

                'hier einen Button erzeugen
                Dim Tisch As New Button
                'Button-Werte auslesen und zuweisen
                winkel = cRow.Item("Winkel") 'Winkel
                ' The target panel is fetched before the visibility test. Every Controls.Add below
                ' goes to this one panel.
                neuesPanel = aktPanel()

                ' When Sichtbar is not 1, nothing is built, but the Exit Sub still ends the call.
                ' A later row with the same tag is therefore never considered.
                If CInt(cRow.Item("Sichtbar")) = 1 Then
                    'Button sichtbar oder nicht sichtbar

                    'Buttonposition und Grösse auslesen und zuweisen
                    rechtsoben = CInt(cRow.Item("ButtonX")) * FaktorAufloesungX
                    ' X is scaled by FaktorAufloesungX and Y by FaktorAufloesungY. This position
                    ' is used unchanged by all branches, except for the left shift in the final
                    ' branch when the angle is over 90.
                    linksoben = CInt(cRow.Item("buttony")) * FaktorAufloesungY

                    ' The table number is parsed with Double.Parse for every entry in the
                    ' occupancy scan. A non-numeric Tischnummer therefore throws a FormatException
                    ' as soon as alBelegte_Tische holds at least one entry.
                    TextBuchstaben = Trim(cRow.Item("Tischnummer")) 'Bezeichnung

                    'hier Abfrage, ob der Tisch in der Liste der belegten Tischdaten enthalten ist.
                    'hier wird die Liste alBelegte_Tische durchlaufen

                    For Each StammTischnummer As String In alBelegte_Tische

                        'eingeben ist eine Liste mit belegten Tischen
                        stammauflistungszahl = Double.Parse(StammTischnummer)
                        'tischlisteeingelsen ist die Nummer aus vorhandenen Tischliste
                        tischlisteeingelsen = Double.Parse(Trim(TextBuchstaben))
                        ' The range covers the table and its split parts. For table "12" it is 12
                        ' to 12.99.
                        tischlistewerterhoeht = tischlisteeingelsen + 0.99

                        ' A table counts as occupied on an exact text match or when the entry
                        ' falls inside the range. For table "12": entry "12" matches by text;
                        ' entry "12.5" (or "12,5" under a culture with a comma decimal separator)
                        ' parses to 12.5 and lies in 12..12.99; entry "13" does not match.
                        If Trim(TextBuchstaben) = StammTischnummer Or
                            (stammauflistungszahl >= tischlisteeingelsen And stammauflistungszahl <= tischlistewerterhoeht) Then
                            'Der Tisch ist belegt

                            'prüfen, ob es ein geteilter Tisch (Kommatisch) ist
                            If stammauflistungszahl > tischlisteeingelsen And
                                stammauflistungszahl <= tischlistewerterhoeht Then
                                ' A strict greater-than is used here, so an entry of 12 for table
                                ' 12 is a whole-table match (kommaTisch False), while 12.5 is a
                                ' sub-table match (kommaTisch True).
                                kommaTisch = True
                            Else
                                kommaTisch = False
                            End If

                            ' When aktueller_Bediener equals "10", every match is skipped with
                            ' Continue For. istBelegt then stays False, nothing is removed from
                            ' alBelegte_Tische, and the table is drawn in its own colours.
                            If aktueller_Bediener = "10" Then
                                Continue For
                            End If

                            istBelegt = True

                            If kommaTisch Then
                                ' For a sub-table match, Tischrot_violett receives the integer
                                ' part of the entry (12.5 gives 12) together with the kommaTisch
                                ' flag. Its result decides between the red/magenta colours and
                                ' Farbe_fremdbelegt.
                                rotfarbig = Tischrot_violett(CInt(Math.Floor(stammauflistungszahl)), kommaTisch)
                            Else
                                ' For a whole-table match, the entry text is converted with CInt
                                ' and passed without the flag.
                                rotfarbig = Tischrot_violett(CInt(StammTischnummer))
                            End If

                            kommaTisch = False

                            ' Remove takes the matched entry out of the shared alBelegte_Tische.
                            ' The GoTo right after it leaves the For Each at once, so the
                            ' enumeration never steps on after the list has changed.
                            alBelegte_Tische.Remove(StammTischnummer)
                            belegterTischName = StammTischnummer
                            GoTo istBelegtTischFound
                        Else
                            ' A mismatch clears the flag. After the loop, istBelegt is therefore
                            ' True only if the jump to the label was taken.
                            istBelegt = False
                        End If
                    Next
' This label is reached either by the jump on a match or by the loop running out without one.
istBelegtTischFound:

                    If istBelegt = True Then
                        'damit wird geprüft, ob eine Ausnahme für diesen Tisch besteht.
                        For Each vernachlaessigterTisch As String In (alTische_vernachlaessigt)
                            ' This check compares the table number text, not the matched entry. A
                            ' sub-table occupancy such as 12.5 is therefore also flagged when "12"
                            ' is in alTische_vernachlaessigt.
                            If Trim(TextBuchstaben) = vernachlaessigterTisch Then
                                vernachlaessigt = True
                                GoTo istbelegtTischFound2
                            Else
                                vernachlaessigt = False
                            End If
                        Next
istbelegtTischFound2:
                        ' This second source is keyed by the matched entry text (for example
                        ' "12.5"). It can set vernachlaessigt even when the list check above did
                        ' not.
                        If hashbelegteTische.Contains(Trim(belegterTischName)) Then

                            vernachlaessigt = True
                        End If
                    End If

                    ' CreateResOnButtons receives the plain Button and the table number before "0"
                    ' is blanked. It runs for every visible row, whichever shape is chosen later.
                    CreateResOnButtons(Tisch, TextBuchstaben)

                    ' A table number of "0" is shown as empty text and skips the room lookup
                    ' below.
                    If Trim(TextBuchstaben) = "0" Then
                        TextBuchstaben = ""
                    End If

                    If TextBuchstaben <> "" Then

                        ' The room is looked up by the trimmed table number. A result of 0 keeps
                        ' hatResz False.
                        resitzungZimmer = Tischnr_Zimmerauslesen(Trim(TextBuchstaben))
                        If resitzungZimmer = 0 Then
                            hatResz = False
                        Else
                            hatResz = True
                            ' Info is only fetched when a room exists. The labels later compare it
                            ' with the literal "keindsvorhanden".
                            Info = Tischbelegung_Nameauslesen(resitzungZimmer)
                        End If
                    End If

                    TischTag = Trim(cRow.Item("ButtonTag"))
                    Dim anzahlZusammengelegt As Integer = Anzahlzusammengelegter_Tische(TischTag)

                    ' These sizes scaled with the X/Y factors are kept only by the tischbuttonart
                    ' = 1 branch. The two other shape branches recompute them.
                    buttonw = CInt(cRow.Item("SizeW")) * FaktorAufloesungX
                    buttonh = CInt(cRow.Item("SizeH")) * FaktorAufloesungY

                    ' Colours are stored as Integer ARGB values and turned into colours with
                    ' Color.FromArgb where they are used.
                    tischfarbe = (cRow.Item("TischFarbe")) 'Tischfarbe
                    rund = cRow.Item("TischRund") 'Rund=1 oder nicht rund=0
                    tischbuttonart = cRow.Item("TischButton") 'Rund=1 oder nicht rund=0
                    tischfarbe2 = cRow.Item("TischFarbe2") 'Tischfarbe 2
                    Schriftfarbe = cRow.Item("Schriftfarbe") 'Schriftfarbe oder Zahl
                    ' The fore colour and font set on the plain Button matter only if that Button
                    ' is added in the tischbuttonart branch. The OvalButton branches set their
                    ' own.
                    Tisch.ForeColor = Color.FromArgb(Schriftfarbe)
                    TextschrifartName = Trim(cRow.Item("Schriftart")) 'Schriftart
                    ' The font size is always scaled by the X factor, even where width and height
                    ' are swapped. For example, size 10 with a factor of 1.5 gives 15.
                    TextschrifartGroesse = CSng(cRow.Item("Schriftgroesse")) * FaktorAufloesungX 'Schriftgröße
                    Tisch.Font = New System.Drawing.Font("" & TextschrifartName & "", TextschrifartGroesse, FontStyle.Regular)
                    tischkommaZahl = cRow.Item("Tischkomma")

                    'wenn der Button nicht aktiviert ist, dann Voreinstellung ermitteln
                    If Button_enabled(TischTag) Then 'true heisst "enabled"
                        button_gesperrt = False 'Tag ist unverändert
                    Else
                        button_gesperrt = True 'Tag ist als gesperrt zu verstehen
                    End If

                    'wenn Tisch rund ist, werden die Faktoren für Breite und Höhe ausgetauscht
                    If rund = 1 Then 'rund

                        ' For round tables the factors are swapped. With SizeW 80, SizeH 60,
                        ' FaktorAufloesungX 1.5 and FaktorAufloesungY 1.2, the size becomes 96 x
                        ' 90 instead of 120 x 72.
                        buttonw = CInt(cRow.Item("SizeW")) * FaktorAufloesungY
                        buttonh = CInt(cRow.Item("SizeH")) * FaktorAufloesungX


                        ' Colour choice: occupied, rotfarbig and vernachlaessigt gives magenta;
                        ' occupied and rotfarbig gives red; occupied but not rotfarbig gives
                        ' Farbe_fremdbelegt; free uses the row's TischFarbe and TischFarbe2.
                        If istBelegt Then
                            'tisch wird als belegt erkannt

                            If rotfarbig Then
                                If vernachlaessigt Then

                                    ' Both colour arguments are magenta. The control keeps the
                                    ' position computed from ButtonX/buttony.
                                    Dim Tisch1 As New OvalButton(
                                                                 Color.Magenta, 'vernachlaessigt: magenta
                                                                 Color.Magenta, 'vernachlaessigt: magenta
                                                                 FarbAngle,
                                                                 buttonw, buttonh, 1, 0)


                                    Tisch1.SetBounds(rechtsoben, linksoben, buttonw, buttonh)
                                    If hatResz = False Then
                                        ' Label rule: with no room, only the table number is
                                        ' shown. With a room, the label reads "table/code room -",
                                        ' and the code depends on Info and on the regular-guest
                                        ' check.
                                        Tisch1.text = TextBuchstaben
                                    Else
                                        If Info = "keindsvorhanden" Then
                                            ' When Info equals "keindsvorhanden", the label gets
                                            ' the XX code and no second line. For example, table
                                            ' 12 and room 305 give "12/XX 305 -".
                                            Tisch1.text = "" & TextBuchstaben & "/XX " & resitzungZimmer & " -"
                                        Else
                                            ' ZI is used when Zimmernr_istStammgast returns False
                                            ' and SG when it returns True. Both add Info on a
                                            ' second line, for example "12/ZI 305 -" followed by a
                                            ' newline and Info.
                                            If Zimmernr_istStammgast(resitzungZimmer) = False Then
                                                Tisch1.text = "" & TextBuchstaben & "/ZI " & resitzungZimmer & " -" & Environment.NewLine & "" & Info & ""
                                            Else
                                                Tisch1.text = "" & TextBuchstaben & "/SG " & resitzungZimmer & " -" & Environment.NewLine & "" & Info & ""
                                            End If
                                        End If
                                    End If
                                    ' Tag and Name are both the plain TischTag, so the main
                                    ' control can be found by the same string that selected the
                                    ' row.
                                    Tisch1.Tag = TischTag 'tag
                                    Tisch1.Name = TischTag 'tag
                                    ' Occupied tables always get black text, whatever Schriftfarbe
                                    ' the row holds.
                                    Tisch1.ForeColor = Color.Black
                                    Tisch1.Font = New System.Drawing.Font("" & TextschrifartName & "", TextschrifartGroesse, FontStyle.Regular)
                                    If button_gesperrt = True Then
                                        ' A table whose tag Button_enabled rejects is still drawn,
                                        ' but it is disabled.
                                        Tisch1.Enabled = False
                                    Else
                                        Tisch1.Enabled = True
                                    End If
                                    ' CreateResOnOvalButtons receives the finished oval control
                                    ' and the table number, which is empty for table "0".
                                    CreateResOnOvalButtons(Tisch1, TextBuchstaben)
                                    neuesPanel.Controls.Add(Tisch1)

                                Else
                                    ' This is the same construction as the magenta case, but both
                                    ' colours are red because the table is not flagged as
                                    ' vernachlaessigt.
                                    Dim Tisch2 As New OvalButton(
                                                                 Color.Red, Color.Red,
                                                                 FarbAngle,
                                                                 buttonw, buttonh, 1, 0)


                                    Tisch2.SetBounds(rechtsoben, linksoben, buttonw, buttonh)
                                    If hatResz = False Then
                                        Tisch2.text = TextBuchstaben
                                    Else
                                        If Info = "keindsvorhanden" Then
                                            Tisch2.text = "" & TextBuchstaben & "/XX " & resitzungZimmer & " -"
                                        Else
                                            If Zimmernr_istStammgast(resitzungZimmer) = False Then
                                                Tisch2.text = "" & TextBuchstaben & "/ZI " & resitzungZimmer & " -" & Environment.NewLine & "" & Info & ""
                                            Else
                                                Tisch2.text = "" & TextBuchstaben & "/SG " & resitzungZimmer & " -" & Environment.NewLine & "" & Info & ""
                                            End If
                                        End If
                                    End If

                                    Tisch2.Tag = TischTag 'tag
                                    Tisch2.Name = TischTag 'tag
                                    Tisch2.ForeColor = Color.Black
                                    Tisch2.Font = New System.Drawing.Font("" & TextschrifartName & "", TextschrifartGroesse, FontStyle.Regular)
                                    If button_gesperrt Then
                                        Tisch2.Enabled = False
                                    Else
                                        Tisch2.Enabled = True
                                    End If
                                    CreateResOnOvalButtons(Tisch2, TextBuchstaben)
                                    neuesPanel.Controls.Add(Tisch2)
                                End If

                            Else ' not rotfarbig
                                ' Used when Tischrot_violett returned False for the occupied
                                ' entry. The occupied colour then comes from Farbe_fremdbelegt.
                                Dim Tisch3 As New OvalButton(
                                                                 Farbe_fremdbelegt, Farbe_fremdbelegt,
                                                                 FarbAngle,
                                                                 buttonw, buttonh, 1, 0)

                                Tisch3.SetBounds(rechtsoben, linksoben, buttonw, buttonh)
                                If hatResz = False Then
                                    Tisch3.text = TextBuchstaben
                                Else
                                    If Info = "keindsvorhanden" Then
                                        Tisch3.text = "" & TextBuchstaben & "/XX " & resitzungZimmer & " -"
                                    Else
                                        If Zimmernr_istStammgast(resitzungZimmer) = False Then
                                            Tisch3.text = "" & TextBuchstaben & "/ZI " & resitzungZimmer & " -" & Environment.NewLine & "" & Info & ""
                                        Else
                                            Tisch3.text = "" & TextBuchstaben & "/SG " & resitzungZimmer & " -" & Environment.NewLine & "" & Info & ""
                                        End If
                                    End If
                                End If
                                Tisch3.Tag = TischTag 'tag
                                Tisch3.Name = TischTag 'tag
                                Tisch3.ForeColor = Color.Black
                                Tisch3.Font = New System.Drawing.Font("" & TextschrifartName & "", TextschrifartGroesse, FontStyle.Regular)
                                If button_gesperrt Then
                                    Tisch3.Enabled = False
                                Else
                                    Tisch3.Enabled = True
                                End If
                                CreateResOnOvalButtons(Tisch3, TextBuchstaben)
                                neuesPanel.Controls.Add(Tisch3)

                            End If

                        Else 'istbelegt = false

                            ' A free table uses the row's two colours and keeps its configured
                            ' Schriftfarbe for the text.
                            Dim Tisch4 As New OvalButton(
                                                         Color.FromArgb(tischfarbe),
                                                         Color.FromArgb(tischfarbe2),
                                                         FarbAngle,
                                                         buttonw, buttonh, 1, 0)

                            Tisch4.SetBounds(rechtsoben, linksoben, buttonw, buttonh)
                            If hatResz = False Then
                                Tisch4.text = TextBuchstaben
                            Else
                                If Info = "keindsvorhanden" Then
                                    Tisch4.text = "" & TextBuchstaben & "/XX " & resitzungZimmer & " -"
                                Else
                                    If Zimmernr_istStammgast(resitzungZimmer) = False Then
                                        Tisch4.text = "" & TextBuchstaben & "/ZI " & resitzungZimmer & " -" & Environment.NewLine & "" & Info & ""
                                    Else
                                        Tisch4.text = "" & TextBuchstaben & "/SG " & resitzungZimmer & " -" & Environment.NewLine & "" & Info & ""
                                    End If
                                End If
                            End If
                            Tisch4.Tag = TischTag 'tag
                            Tisch4.Name = TischTag 'tag
                            Tisch4.ForeColor = Color.FromArgb(Schriftfarbe)
                            Tisch4.Font = New System.Drawing.Font("" & TextschrifartName & "", TextschrifartGroesse, FontStyle.Regular)
                            If button_gesperrt Then
                                Tisch4.Enabled = False
                            Else
                                Tisch4.Enabled = True
                            End If
                            CreateResOnOvalButtons(Tisch4, TextBuchstaben)
                            neuesPanel.Controls.Add(Tisch4)
                        End If
                        'Geteilte Tische erstellen
                        For i = 0 To tischkommaZahl - 1
                            ' Sub-tables are numbered 10, 20 and so on. Their X position is
                            ' rechtsoben + buttonh + TischTeilungWidth*i + 2*(i+1); with
                            ' rechtsoben 100, buttonh 60 and TischTeilungWidth 20, that gives 162
                            ' for i = 0 and 184 for i = 1.
                            TischTeilungPos = (i + 1) * 10
                            Dim Tisch5b1 As New OvalButton(
                                                         Color.FromArgb(tischfarbe),
                                                         Color.FromArgb(tischfarbe2),
                                                         FarbAngle,
                                                         buttonw, TischTeilungWidth, 1, 0)

                            Tisch5b1.SetBounds(rechtsoben + buttonh + ((TischTeilungWidth * i) + ((i + 1) * 2)),
                                               linksoben,
                                               buttonw,
                                               buttonh)
                            Tisch5b1.Text = "," & TischTeilungPos & ""
                            ' With TischTag "7", the pieces are tagged and named "7,10", "7,20"
                            ' and so on, matching their ",10", ",20" text.
                            Tisch5b1.Tag = "" & TischTag & "," & TischTeilungPos & ""
                            Tisch5b1.Name = "" & TischTag & "," & TischTeilungPos & ""
                            Tisch5b1.ForeColor = Color.FromArgb(Schriftfarbe)
                            Tisch5b1.Font = New System.Drawing.Font("" & TextschrifartName & "", TextschrifartGroesse, FontStyle.Regular)
                            If button_gesperrt Then
                                Tisch5b1.Enabled = False
                            Else
                                Tisch5b1.Enabled = True
                            End If
                            ' Every sub-table button is added hidden. Only later code that sets
                            ' Visible can show it.
                            Tisch5b1.Visible = False 'wer sich geteilte Tische anzeigen lassen will im bereich tischteilung aktivieren.
                            neuesPanel.Controls.Add(Tisch5b1)
                            ' Kommatische_verschieben runs after each piece has been added, so
                            ' each call sees the pieces added so far. True is passed for oval
                            ' pieces.
                            Kommatische_verschieben(neuesPanel, TischTag, True)
                        Next
                    ElseIf tischbuttonart = 1 Then 'rechteckig
                        'Alte Methode von früher


                        Tisch.SetBounds(rechtsoben, linksoben, buttonw, buttonh)
                        ' The plain Button uses the same label rules as the oval variants, but its
                        ' colours are set afterwards through BackColor.
                        If hatResz = False Then
                            Tisch.Text = TextBuchstaben
                        Else
                            If Info = "keindsvorhanden" Then
                                Tisch.Text = "" & TextBuchstaben & "/XX " & resitzungZimmer & " -"
                            Else
                                If Zimmernr_istStammgast(resitzungZimmer) = False Then
                                    Tisch.Text = "" & TextBuchstaben & "/ZI " & resitzungZimmer & " -" & Environment.NewLine & "" & Info & ""
                                Else
                                    Tisch.Text = "" & TextBuchstaben & "/SG " & resitzungZimmer & " -" & Environment.NewLine & "" & Info & ""
                                End If
                            End If
                        End If
                        Tisch.Tag = TischTag 'tag
                        Tisch.Name = TischTag 'tag

                        Tisch.ForeColor = Color.FromArgb(Schriftfarbe)
                        Tisch.Font = New System.Drawing.Font("" & TextschrifartName & "", TextschrifartGroesse, FontStyle.Regular)

                        ' The occupied colours mirror the oval branches: magenta or red for
                        ' rotfarbig, Farbe_fremdbelegt otherwise, each with black text.
                        If istBelegt Then

                            If rotfarbig Then
                                If vernachlaessigt Then

                                    Tisch.BackColor = Color.Magenta
                                    Tisch.ForeColor = Color.Black
                                Else
                                    Tisch.BackColor = Color.Red
                                    Tisch.ForeColor = Color.Black
                                End If
                            Else 'not rotfarbig

                                Tisch.BackColor = Farbe_fremdbelegt
                                Tisch.ForeColor = Color.Black
                            End If
                        Else
                            ' A free plain table gets only TischFarbe as its background.
                            ' TischFarbe2 is not used here, and the text keeps the Schriftfarbe
                            ' set above.
                            Tisch.BackColor = Color.FromArgb(tischfarbe)
                        End If

                        If button_gesperrt Then
                            Tisch.Enabled = False
                        Else
                            Tisch.Enabled = True
                        End If
                        ' Mouse handlers are attached only to the plain Buttons, meaning this main
                        ' button and its sub-table pieces. The oval controls get none in this
                        ' method.
                        AddHandler Tisch.MouseUp, AddressOf Button_MouseUp
                        AddHandler Tisch.MouseMove, AddressOf Button_MouseMove
                        AddHandler Tisch.MouseDown, AddressOf Button_MouseDown

                        neuesPanel.Controls.Add(Tisch)

                        'Geteilte Tische erstellen
                        'Hier einen Tisch erstellen und aufteilen, Aufteilungsanzahl steht in KommaZahl
                        For i = 0 To tischkommaZahl - 1
                            Dim Tisch5a = New Button
                            TischTeilungPos = (i + 1) * 10
                            ' TischTeilung is buttonw minus TischTeilungWidth, so the width passed
                            ' to SetBounds, buttonw - TischTeilung, equals TischTeilungWidth.
                            TischTeilung = buttonw - TischTeilungWidth
                            ' With rechtsoben 100, buttonw 80 and TischTeilungWidth 20, the first
                            ' piece starts at X 182 and the second at 204, each 20 wide.
                            Tisch5a.SetBounds(rechtsoben + (buttonw) + (2 * (i + 1)) + (i * TischTeilungWidth),
                                               linksoben,
                                               buttonw - TischTeilung,
                                               buttonh)
                            Tisch5a.Text = "," & TischTeilungPos & ""
                            Tisch5a.Tag = "" & TischTag & "," & TischTeilungPos & ""
                            Tisch5a.Name = "" & TischTag & "," & TischTeilungPos & ""
                            Tisch5a.ForeColor = Color.FromArgb(Schriftfarbe)
                            Tisch5a.Font = New System.Drawing.Font("" & TextschrifartName & "", TextschrifartGroesse, FontStyle.Regular)
                            ' Plain sub-table pieces always take the free-table colour, regardless
                            ' of the occupancy of the main table.
                            Tisch5a.BackColor = Color.FromArgb(tischfarbe)

                            If button_gesperrt = True Then
                                Tisch5a.Enabled = False
                            Else
                                Tisch5a.Enabled = True
                            End If
                            AddHandler Tisch5a.MouseUp, AddressOf Button_MouseUp
                            AddHandler Tisch5a.MouseMove, AddressOf Button_MouseMove
                            AddHandler Tisch5a.MouseDown, AddressOf Button_MouseDown

                            Tisch5a.Visible = False 'wer sich geteilte Tische anzeigen lassen will im bereich tischteilung aktivieren.
                            neuesPanel.Controls.Add(Tisch5a)
                            ' False is passed here, unlike the True used for the oval pieces.
                            Kommatische_verschieben(neuesPanel, TischTag, False)
                        Next
                    Else 'rechteckig
                        ' This final branch also swaps the X/Y factors for width and height, in
                        ' the same way as the round branch.
                        buttonw = CInt(cRow.Item("SizeW")) * FaktorAufloesungY
                        buttonh = CInt(cRow.Item("SizeH")) * FaktorAufloesungX
                        'Rotieren ClsRotieren einstellen, winkel wird gesetzt
                        clsRotieren.rotWinkel = winkel
                        ' rotWinkel is set before any control of this branch is built and before
                        ' ErsterWert is read below.
                        If istBelegt Then
                            If rotfarbig Then 'rot vergeben, nicht frei
                                If vernachlaessigt Then
                                    Dim Tisch6a As New OvalButton(
                                                                 Color.Magenta, 'vernachlässigt
                                                                 Color.Magenta, 'vernachlässigt
                                                                 FarbAngle,
                                                                 buttonw, buttonh, 0, 0)
                                    ' For angles above 90, the X position is shifted left by
                                    ' clsRotieren.ErsterWert. For all other angles it stays at the
                                    ' scaled ButtonX.
                                    If clsRotieren.rotWinkel > 90 Then
                                        Tisch6a.SetBounds(rechtsoben -
                                                          clsRotieren.ErsterWert,
                                                          linksoben, buttonw, buttonh)
                                    Else
                                        Tisch6a.SetBounds(rechtsoben, linksoben, buttonw, buttonh)
                                    End If
                                    If hatResz = False Then
                                        Tisch6a.Text = TextBuchstaben
                                    Else
                                        If Info = "keindsvorhanden" Then
                                            Tisch6a.Text = "" & TextBuchstaben & "/XX " & resitzungZimmer & " -"
                                        Else
                                            If Zimmernr_istStammgast(resitzungZimmer) = False Then
                                                Tisch6a.Text = "" & TextBuchstaben & "/ZI " & resitzungZimmer & " -" & Environment.NewLine & "" & Info & ""
                                            Else
                                                Tisch6a.Text = "" & TextBuchstaben & "/SG " & resitzungZimmer & " -" & Environment.NewLine & "" & Info & ""
                                            End If
                                        End If
                                    End If

                                    Tisch6a.Tag = TischTag 'tag
                                    Tisch6a.Name = TischTag 'tag
                                    ' The occupied variants of this branch also force black text,
                                    ' as the round variants do.
                                    Tisch6a.ForeColor = Color.Black
                                    Tisch6a.Font = New System.Drawing.Font("" & TextschrifartName & "", TextschrifartGroesse, FontStyle.Regular)
                                    If button_gesperrt = True Then
                                        Tisch6a.Enabled = False
                                    Else
                                        Tisch6a.Enabled = True
                                    End If
                                    CreateResOnOvalButtons(Tisch6a, TextBuchstaben)

                                    neuesPanel.Controls.Add(Tisch6a)
                                Else
                                    Dim Tisch2a As New OvalButton(
                                                                 Color.Red,
                                                                 Color.Red,
                                                                 FarbAngle,
                                                                 buttonw, buttonh, 0, 0)
                                    ' The red variant uses the same angle-dependent placement as
                                    ' the magenta one.
                                    If clsRotieren.rotWinkel > 90 Then
                                        Tisch2a.SetBounds(rechtsoben -
                                                          clsRotieren.ErsterWert,
                                                          linksoben, buttonw, buttonh)
                                    Else
                                        Tisch2a.SetBounds(rechtsoben, linksoben, buttonw, buttonh)
                                    End If
                                    If hatResz = False Then
                                        Tisch2a.Text = TextBuchstaben
                                    Else
                                        If Info = "keindsvorhanden" Then
                                            Tisch2a.Text = "" & TextBuchstaben & "/XX " & resitzungZimmer & " -"
                                        Else
                                            If Zimmernr_istStammgast(resitzungZimmer) = False Then
                                                Tisch2a.Text = "" & TextBuchstaben & "/ZI " & resitzungZimmer & " -" & Environment.NewLine & "" & Info & ""
                                            Else
                                                Tisch2a.Text = "" & TextBuchstaben & "/SG " & resitzungZimmer & " -" & Environment.NewLine & "" & Info & ""
                                            End If
                                        End If
                                    End If
                                    Tisch2a.Tag = TischTag 'tag
                                    Tisch2a.Name = TischTag 'tag
                                    Tisch2a.ForeColor = Color.Black
                                    Tisch2a.Font = New System.Drawing.Font("" & TextschrifartName & "", TextschrifartGroesse, FontStyle.Regular)
                                    If button_gesperrt = True Then
                                        Tisch2a.Enabled = False
                                    Else
                                        Tisch2a.Enabled = True
                                    End If
                                    CreateResOnOvalButtons(Tisch2a, TextBuchstaben)

                                    neuesPanel.Controls.Add(Tisch2a)

                                End If
                            Else
                                'nicht mehr rot farbig, fremdbelegt
                                Dim neueStammdaten As New OvalButton(
                                                                 Farbe_fremdbelegt,
                                                                 Farbe_fremdbelegt,
                                                                 FarbAngle,
                                                                 buttonw, buttonh, 0, 0)

                                ' The Farbe_fremdbelegt variant also applies the shift for angles
                                ' above 90.
                                If clsRotieren.rotWinkel > 90 Then
                                    neueStammdaten.SetBounds(rechtsoben -
                                                     clsRotieren.ErsterWert,
                                                     linksoben, buttonw, buttonh)
                                Else
                                    neueStammdaten.SetBounds(rechtsoben, linksoben, buttonw, buttonh)
                                End If
                                If hatResz = False Then
                                    neueStammdaten.Text = TextBuchstaben
                                Else
                                    If Info = "keindsvorhanden" Then
                                        neueStammdaten.Text = "" & TextBuchstaben & "/XX " & resitzungZimmer & " -"
                                    Else
                                        If Zimmernr_istStammgast(resitzungZimmer) = False Then
                                            neueStammdaten.Text = "" & TextBuchstaben & "/ZI " & resitzungZimmer & " -" & Environment.NewLine & "" & Info & ""
                                        Else
                                            neueStammdaten.Text = "" & TextBuchstaben & "/SG " & resitzungZimmer & " -" & Environment.NewLine & "" & Info & ""
                                        End If
                                    End If
                                End If
                                neueStammdaten.Tag = TischTag 'tag
                                neueStammdaten.Name = TischTag 'tag
                                neueStammdaten.ForeColor = Color.Black
                                neueStammdaten.Font = New System.Drawing.Font("" & TextschrifartName & "", TextschrifartGroesse, FontStyle.Regular)

                                If button_gesperrt = True Then
                                    neueStammdaten.Enabled = False
                                Else
                                    neueStammdaten.Enabled = True
                                End If

                                CreateResOnOvalButtons(neueStammdaten, TextBuchstaben)

                                neuesPanel.Controls.Add(neueStammdaten)

                            End If

                        Else
                            'Tische nicht belegt
                            Dim Tisch3a As New OvalButton(
                                                         Color.FromArgb(tischfarbe),
                                                         Color.FromArgb(tischfarbe2),
                                                         FarbAngle,
                                                         buttonw, buttonh, 0, 0)
                            ' A free table in this branch uses TischFarbe and TischFarbe2, and the
                            ' same shift rule.
                            If clsRotieren.rotWinkel > 90 Then
                                Tisch3a.SetBounds(rechtsoben -
                                                  clsRotieren.ErsterWert,
                                                  linksoben, buttonw, buttonh)
                            Else
                                Tisch3a.SetBounds(rechtsoben, linksoben, buttonw, buttonh)
                            End If
                            If hatResz = False Then
                                Tisch3a.Text = TextBuchstaben
                            Else
                                If Info = "keindsvorhanden" Then
                                    Tisch3a.Text = "" & TextBuchstaben & "/XX " & resitzungZimmer & " -"
                                Else
                                    If Zimmernr_istStammgast(resitzungZimmer) = False Then
                                        Tisch3a.Text = "" & TextBuchstaben & "/ZI " & resitzungZimmer & " -" & Environment.NewLine & "" & Info & ""
                                    Else
                                        Tisch3a.Text = "" & TextBuchstaben & "/SG " & resitzungZimmer & " -" & Environment.NewLine & "" & Info & ""
                                    End If
                                End If
                            End If
                            Tisch3a.Tag = TischTag 'tag
                            Tisch3a.Name = TischTag 'tag
                            ' Only the free variant keeps the row's Schriftfarbe.
                            Tisch3a.ForeColor = Color.FromArgb(Schriftfarbe)
                            Tisch3a.Font = New System.Drawing.Font("" & TextschrifartName & "", TextschrifartGroesse, FontStyle.Regular)

                            If button_gesperrt = True Then
                                Tisch3a.Enabled = False
                            Else
                                Tisch3a.Enabled = True
                            End If
                            CreateResOnOvalButtons(Tisch3a, TextBuchstaben)
                            neuesPanel.Controls.Add(Tisch3a)

                        End If

                        'Geteilte Tische erstellen
                        'Hier einen Tisch erstellen und aufteilen, Aufteilungsanzahl steht in KommaZahl
                        For i = 0 To tischkommaZahl - 1
                            TischTeilungPos = (i + 1) * 10
                            ' With an angle of 0, a sub-table is constructed with buttonw and
                            ' TischTeilungWidth. Any other angle constructs it square,
                            ' TischTeilungWidth by TischTeilungWidth.
                            If winkel = 0 Then
                                Dim Tisch5a As New OvalButton(
                                                         Color.FromArgb(tischfarbe),
                                                         Color.FromArgb(tischfarbe2),
                                                         FarbAngle,
                                                         buttonw, TischTeilungWidth, 0, 0)
                                ' Sub-tables here use the same X formula as in the round branch
                                ' and ignore the shift for angles above 90.
                                Tisch5a.SetBounds(rechtsoben + buttonh + ((TischTeilungWidth * i) + ((i + 1) * 2)),
                                                   linksoben,
                                                   buttonw,
                                                   buttonh)
                                Tisch5a.Text = "," & TischTeilungPos & ""
                                Tisch5a.Tag = "" & TischTag & "," & TischTeilungPos & ""
                                Tisch5a.Name = "" & TischTag & "," & TischTeilungPos & ""
                                Tisch5a.ForeColor = Color.FromArgb(Schriftfarbe)
                                Tisch5a.Font = New System.Drawing.Font("" & TextschrifartName & "", TextschrifartGroesse, FontStyle.Regular)
                                If button_gesperrt Then
                                    Tisch5a.Enabled = False
                                Else
                                    Tisch5a.Enabled = True
                                End If
                                Tisch5a.Visible = False 'wer sich geteilte Tische anzeigen lassen will im bereich tischteilung aktivieren.
                                neuesPanel.Controls.Add(Tisch5a)
                            Else
                                Dim Tisch5a As New OvalButton(
                                                         Color.FromArgb(tischfarbe),
                                                         Color.FromArgb(tischfarbe2),
                                                         FarbAngle,
                                                         TischTeilungWidth, TischTeilungWidth, 0, 0)
                                Tisch5a.SetBounds(rechtsoben + buttonh + ((TischTeilungWidth * i) + ((i + 1) * 2)),
                                                   linksoben,
                                                   buttonw,
                                                   buttonh)
                                Tisch5a.Text = "," & TischTeilungPos & ""
                                Tisch5a.Tag = "" & TischTag & "," & TischTeilungPos & ""
                                Tisch5a.Name = "" & TischTag & "," & TischTeilungPos & ""
                                Tisch5a.ForeColor = Color.FromArgb(Schriftfarbe)
                                Tisch5a.Font = New System.Drawing.Font("" & TextschrifartName & "", TextschrifartGroesse, FontStyle.Regular)
                                If button_gesperrt Then
                                    Tisch5a.Enabled = False
                                Else
                                    Tisch5a.Enabled = True
                                End If
                                Tisch5a.Visible = False 'wer sich geteilte Tische anzeigen lassen will im bereich tischteilung aktivieren.
                                neuesPanel.Controls.Add(Tisch5a)
                            End If

                            ' A single call after either variant passes True, as for the round
                            ' pieces.
                            Kommatische_verschieben(neuesPanel, TischTag, True)
                        Next
                    End If
                End If
                ' Reached for the first row with a matching tag, whether or not it was visible.
                ' This ends the scan of dtButtonsAuslesen.
                Exit Sub 'spart zeit
            End If

        Next

    End Sub


End Class
