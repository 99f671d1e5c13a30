' Builds the table controls of the panel returned by aktPanel from the rows of dtButtonsAuslesen:
' one main control for each row whose Sichtbar is 1 and whose tag does not start with "Zusa", plus
' hidden comma buttons placed after it. Before the row loop it clears earlier rotated-button
' registrations and calls ButtonDataset_erstellen and Tische_vernachlaessigt. For each row it
' matches the label against alBelegte_Tische and removes the matched entry. It picks the colour
' from Tischrot_violett, alTische_vernachlaessigt and hashbelegteTische, and adds room and guest
' text from the room lookups. TischRund = 1 yields an OvalButton, TischButton = 1 a standard
' Button wired to the Button_Mouse handlers, and any other row an OvalButton placed with the angle
' stored in clsRotieren.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Drawing.Drawing2D


Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes no arguments and returns nothing. Its input comes from form fields (dtButtonsAuslesen,
    ''' alBelegte_Tische, alTische_vernachlaessigt, hashbelegteTische, aktueller_Bediener and the
    ''' resolution factors), and its output is the controls added to the current panel. It also
    ''' changes shared state: occupied entries it matches are removed from alBelegte_Tische, and
    ''' Buttonrotiert_eingetragen is reset and raised again. A second call therefore sees fewer
    ''' occupied tables unless that list is refilled in between.
    ''' </summary>
    Private Sub CreatenurButtons()
        Dim Winkel As Integer = 0
        Dim Tischbeschriftung As String

        Dim TischFarbe, TischFarbe2, TischButton, ButtonRund, SizeW, sizeh, Schriftfarbe As Integer
        Dim ButtonX, Buttony As Integer
        Dim Schriftgroesse As Single

        Dim Schriftart As String
        Dim anzahlKommas As Integer
        Dim ButtonSichtbar As Boolean
        ' Declared outside the row loop and never reset per row. It is read only when istBelegt is
        ' True, and istBelegt becomes True only in the step that assigns this flag for the same
        ' row, so a value left from an earlier row is not used.
        Dim ausgegrauterButton As Boolean = False
        Dim istBelegt As Boolean
        Dim TischIstVorgemerkt As Boolean
        Dim alteBediener As Boolean
        Dim BelegtsteTischNr As String
        Dim strBelegterTisch As String
        ' VonTisch holds the occupied entry as a number; bisBelegt and BisTisch hold the lower and
        ' upper bounds derived from the current table's label.
        Dim VonTisch As Double
        Dim BisTisch As Double
        Dim bisBelegt As Double
        Dim strBtnstring As String
        Dim buTischStammgast As Boolean

        istBelegt = False
        TischIstVorgemerkt = False
        VonTisch = 0
        BisTisch = 0
        bisBelegt = 0
        buTischStammgast = False
        strBelegterTisch = String.Empty

        ' Rotated buttons registered by an earlier build are removed once here. Lowering the flag
        ' afterwards makes the first rotated row of this build register with False again.
        If Buttonrotiert_eingetragen Then
            Buttonrotiert_loeschen()
        End If
        Buttonrotiert_eingetragen = False
        'holen des gerade anzuzeigendes Panels
        Dim myPalnel As Panel = aktPanel()
        'anlegen einer datatable um die button daten auszulesen
        ButtonDataset_erstellen(0, 13)
        'aufbereiten der Tischliste um die als "Tisch vernachlaessigt" deklarierten Tische temporaer einzuteilen
        Tische_vernachlaessigt()

        ' cRow is typed Object here, so every column access below is late-bound. Each read
        ' converts at run time, and a missing column or a cell that cannot be converted, such as
        ' DBNull, raises an exception that stops the whole build.
        For Each cRow In dtButtonsAuslesen.Rows
            'wenn das tag des aktuellen button auf  Zusa beginnt dann also Zusammengelegter tisch
            If Trim(cRow("ButtonTag")).StartsWith("Zusa") Then
                ' Rows whose tag starts with "Zusa" get no control at all in this method, not even
                ' a hidden one.
                Continue For
            Else
                'Variable fuer die id und Form des buttons
                Dim shape1 As New System.Windows.Forms.Button
                ' Guest name shown under the room number; it stays empty unless a room number is
                ' found for the label.
                Dim strTischBediener As String = ""
                'merker ob der aktuell anzuzeigende Tisch belegt ist
                istBelegt = False
                'merker ob Tisch "alt"-belegt (also nicht vom aktuellen Bediener  |  Tisch darf nicht Rot angezeigt werden )
                alteBediener = False
                ' The per-row flags and strBelegterTisch are declared outside the loop, so they
                ' are reset here to stop one row's occupancy or room result from leaking into the
                ' next.
                buTischStammgast = False
                'varibale zum halten der Zimmernummer
                Dim zimmerNr As Long = 0
                strBelegterTisch = String.Empty
                ' Winkel is read for every row, but only the rotated branch (TischRund and
                ' TischButton both not 1) uses it.
                Winkel = cRow("Winkel")

                'soll der button auch ohne Tischnr angezeigt werden
                If CInt(cRow("Sichtbar")) = 1 Then
                    ' Positions are scaled by the resolution factors. If a factor is fractional,
                    ' the product is converted back to Integer with round-half-to-even: 101 at
                    ' factor 1.5 gives 151.5, which becomes 152.
                    ButtonX = CInt(cRow("ButtonX")) * FaktorAufloesungX
                    Buttony = CInt(cRow("buttony")) * FaktorAufloesungY

                    ' The trimmed label is used for the occupancy match, the room lookup and the
                    ' visible text.
                    Tischbeschriftung = Trim(cRow("Bezeichnung"))

                    'pruefen ob tisch belegt
                    'pruefen ob sich innerhalb der belegten Tischnummern eine befindet die diesemTisch gehoert
                    For Each BelegtsteTischNr In alBelegte_Tische
                        ' Both sides are parsed with the current culture. Every occupied entry must be
                        ' numeric; a label that is not, such as "A1" or an empty one, matches no entry.
                        VonTisch = Double.Parse(BelegtsteTischNr)
                        If Not Double.TryParse(Trim(Tischbeschriftung), bisBelegt) Then Exit For
                        ' A table labelled 12 owns every occupied number from 12 to 12.99. An
                        ' entry "12.5" gives VonTisch 12.5 and matches; "12.995" and "13" fall
                        ' outside the range and do not.
                        BisTisch = bisBelegt + 0.99
                        If Trim(Tischbeschriftung) = BelegtsteTischNr Or (VonTisch >= bisBelegt And VonTisch <= BisTisch) Then
                            ' Only an entry strictly above the table's own number counts as
                            ' vorgemerkt. For table 12, "12.5" sets the flag, while "12" or
                            ' "12.0", where VonTisch equals bisBelegt, clears it.
                            If VonTisch > bisBelegt And VonTisch <= BisTisch Then
                                TischIstVorgemerkt = True
                            Else
                                TischIstVorgemerkt = False
                            End If
                            ' For operator "10", a matching entry is passed over without marking
                            ' the table or removing the entry. For that operator no table becomes
                            ' istBelegt, and every table is drawn in its free colours.
                            If (aktueller_Bediener = "10") Then
                                Continue For
                            End If
                            'tisch ist belegt
                            istBelegt = True
                            'ist tisch selber "alt belegt" oder wurde ein tisch innerhalb des raumes bereits belegt weil es sich um zusammengelegte tische handelt?
                            If TischIstVorgemerkt Then
                                ' Fix drops the fraction before the Integer conversion, so entry
                                ' "12.5" is passed as 12 together with the vorgemerkt flag. A
                                ' plain entry is converted from its string, so "12" gives 12. The
                                ' Boolean result selects red or magenta (True) versus
                                ' Farbe_fremdbelegt (False) further down.
                                ausgegrauterButton = Tischrot_violett(CInt(Fix(VonTisch)), TischIstVorgemerkt)
                            Else
                                ausgegrauterButton = Tischrot_violett(CInt(BelegtsteTischNr))
                            End If
                            TischIstVorgemerkt = False
                            ' The matched entry is taken out of the shared list, so each occupied
                            ' number colours at most one table in this build and is gone for later
                            ' calls. The loop must end right after this, because the list has just
                            ' changed under the running For Each.
                            alBelegte_Tische.Remove(BelegtsteTischNr)
                            ' Keeps the entry's own text, for example "12.5" rather than the label
                            ' "12", for the hashbelegteTische lookup below.
                            strBelegterTisch = BelegtsteTischNr
                            Exit For
                        Else
                            ' Because the loop stops at the first match, istBelegt is True only
                            ' when a match was found and the operator is not "10".
                            istBelegt = False
                        End If
                    Next
                    'ist tisch der selber belegte?
                    If istBelegt Then
                        ' alteBediener becomes True if the label itself appears in
                        ' alTische_vernachlaessigt. The Else keeps it False only until a match,
                        ' after which Exit For preserves the True.
                        For Each BelegtsteTischNr In alTische_vernachlaessigt
                            If Trim(Tischbeschriftung) = BelegtsteTischNr Then
                                'der tisch ist eingepflegt:bedeutet "tisch muss angezeigt werden
                                alteBediener = True
                                Exit For
                            Else
                                alteBediener = False
                            End If
                        Next
                        ' This is a second way to set alteBediener: the matched entry's text is
                        ' looked up in hashbelegteTische. With no Else, this check can only raise
                        ' the flag and never clears one set by the loop above.
                        If hashbelegteTische.Contains(Trim(strBelegterTisch)) Then
                            'tisch gefunden
                            alteBediener = True
                        End If

                    End If
                    'wenn tisch auch ohne Nr angezeigt werden soll  dann Tischbeschriftung loeschen
                    If Trim(Tischbeschriftung) = "0" Then
                        ' This must come after the occupancy loop, where the emptied label would
                        ' match nothing. A "0" table can still match occupied number 0 before its
                        ' text is blanked.
                        Tischbeschriftung = ""
                    End If
                    'pruefen ob es sich um ein zimmer handelt  die zimmernummer dem tisch()text( eigentlich sollte die hotelnr noch davor
                    If Tischbeschriftung <> "" Then
                        ' The room lookup runs only for non-empty labels, so blanked "0" tables
                        ' never carry room text. A result of 0 is treated as no room.
                        zimmerNr = Tischnr_Zimmerauslesen(Trim(Tischbeschriftung))
                        If zimmerNr = 0 Then
                            buTischStammgast = False
                        Else
                            buTischStammgast = True
                            ' The name lookup runs only for a non-zero room number. Its result is
                            ' compared with "keindsvorhanden" when the button text is built.
                            strTischBediener = Tischbelegung_Nameauslesen(zimmerNr)
                        End If
                    End If
                    ' The trimmed ButtonTag becomes the Tag and Name of the main control and the
                    ' prefix of each comma button's tag. For example, tag "T5" with two commas
                    ' gives "T5", "T5,10" and "T5,20".
                    strBtnstring = Trim(cRow("ButtonTag"))
                    Dim ZusammengelegteId As Integer = Anzahlzusammengelegter_Tische(strBtnstring)
                    SizeW = CInt(cRow("SizeW")) * FaktorAufloesungX
                    sizeh = CInt(cRow("SizeH")) * FaktorAufloesungY
                    TischFarbe = cRow("TischFarbe")
                    ' TischRund and TischButton are compared only with 1, and any other value
                    ' counts as not set. TischRund is checked first, so a row with both set to 1
                    ' becomes an oval.
                    ButtonRund = cRow("TischRund")
                    TischButton = cRow("TischButton")

                    TischFarbe2 = cRow("TischFarbe2")

                    Schriftfarbe = cRow("Schriftfarbe")
                    ' Color.FromArgb reads the stored Integer as a 32-bit ARGB value, so the top
                    ' byte is the alpha. A stored value without it, such as &HFF0000, is fully
                    ' transparent.
                    shape1.ForeColor = Color.FromArgb(Schriftfarbe)
                    Schriftart = Trim(cRow("Schriftart"))
                    ' Font size follows the horizontal factor only: 10 pt at FaktorAufloesungX 1.5
                    ' becomes 15 pt, whatever the vertical factor is.
                    Schriftgroesse = CSng(cRow("Schriftgroesse")) * FaktorAufloesungX
                    shape1.Font = New System.Drawing.Font("" & Schriftart & "", Schriftgroesse, System.Drawing.FontStyle.Regular)
                    ' Number of comma buttons created after the main control. A value of 0 or
                    ' below makes the For loops below run zero times.
                    anzahlKommas = cRow("Tischkomma")

                    'pruefen ob der aktuelle tisch der aktive button war
                    If Button_enabled(strBtnstring) Then
                        ' ButtonSichtbar is the negation of Button_enabled, and every control
                        ' below is disabled when it is True. A control is therefore enabled
                        ' exactly when Button_enabled returns True for the tag.
                        ButtonSichtbar = False
                    Else
                        ButtonSichtbar = True
                    End If
                    'ist es ein Ovaler button?
                    If ButtonRund = 1 Then
                        ' Round tables rescale width with the Y factor and height with the X
                        ' factor, the reverse of the sizes computed above. With SizeW 100,
                        ' FaktorAufloesungX 1.25 and FaktorAufloesungY 1.0, the width here is 100
                        ' instead of 125.
                        SizeW = (CInt(cRow("SizeW")) * FaktorAufloesungY)
                        sizeh = (CInt(cRow("SizeH")) * FaktorAufloesungX)
                        'zuerst platzieren des buttons
                        If istBelegt Then

                            ' The colour rule is shared by all three branches. An occupied table
                            ' with Tischrot_violett True is magenta when alteBediener is set and
                            ' red otherwise. An occupied table with False uses Farbe_fremdbelegt,
                            ' and a free table uses the row's TischFarbe and TischFarbe2.
                            If ausgegrauterButton Then
                                If alteBediener Then

                                    ' Both colour arguments are the same, so an occupied oval gets
                                    ' one flat colour; only free tables pass two different row
                                    ' colours. The round branch passes 1 as the sixth argument
                                    ' where the rotated branch passes 0.
                                    Dim oval As OvalButton = New OvalButton(Color.Magenta, Color.Magenta, FarbAngle, SizeW, sizeh, 1, 0)
                                    oval.SetBounds(ButtonX, Buttony, SizeW, sizeh)
                                    If Not buTischStammgast Then
                                        oval.text = Tischbeschriftung
                                    Else
                                        'gefundene hotelnummer dem tisch hinzufuegen
                                        'bediener noch hinzufuegen
                                        If strTischBediener = "keindsvorhanden" Then
                                            Dim Hotelbediener As String = " -"

                                            oval.text = Tischbeschriftung + "/" + "XX " & zimmerNr & Hotelbediener
                                        Else
                                            If Not Zimmernr_istStammgast(zimmerNr) Then
                                                oval.text = Tischbeschriftung + "/" + "ZI " & zimmerNr & " -" & System.Environment.NewLine & "" & strTischBediener & ""
                                            Else
                                                oval.text = Tischbeschriftung + "/" + "SG " & zimmerNr & " -" & System.Environment.NewLine & "" & strTischBediener & ""
                                            End If
                                        End If
                                    End If
                                    oval.Tag = strBtnstring
                                    oval.Name = strBtnstring
                                    ' Occupied main controls show black text and ignore
                                    ' Schriftfarbe; only free tables use the row's font colour.
                                    oval.ForeColor = System.Drawing.Color.Black
                                    oval.Font = New System.Drawing.Font("" & Schriftart & "", Schriftgroesse, System.Drawing.FontStyle.Regular)
                                    If ButtonSichtbar Then
                                        oval.Enabled = False
                                    Else
                                        oval.Enabled = True
                                    End If

                                    ' OvalButtons get no mouse handlers in this method. Only the
                                    ' standard Button branch and its comma buttons attach
                                    ' Button_MouseUp, Button_MouseMove and Button_MouseDown.
                                    myPalnel.Controls.Add(oval)
                                Else ' alte bediener
                                    Dim oval As OvalButton = New OvalButton(Color.Red, Color.Red, FarbAngle, SizeW, sizeh, 1, 0)
                                    oval.SetBounds(ButtonX, Buttony, SizeW, sizeh)
                                    If Not buTischStammgast Then
                                        oval.text = Tischbeschriftung
                                    Else
                                        'gefundene hotelnummer dem tisch hinzufuegen
                                        'bediener noch hinzufuegen
                                        If strTischBediener = "keindsvorhanden" Then
                                            Dim Hotelbediener As String = " -"

                                            oval.text = Tischbeschriftung + "/" + "XX " & zimmerNr & Hotelbediener
                                        Else
                                            If Not Zimmernr_istStammgast(zimmerNr) Then
                                                oval.text = Tischbeschriftung + "/" + "ZI " & zimmerNr & " -" & System.Environment.NewLine & "" & strTischBediener & ""
                                            Else
                                                oval.text = Tischbeschriftung + "/" + "SG " & zimmerNr & " -" & System.Environment.NewLine & "" & strTischBediener & ""
                                            End If
                                        End If
                                    End If

                                    oval.Tag = strBtnstring
                                    oval.Name = strBtnstring
                                    oval.ForeColor = System.Drawing.Color.Black
                                    oval.Font = New System.Drawing.Font("" & Schriftart & "", Schriftgroesse, System.Drawing.FontStyle.Regular)
                                    If ButtonSichtbar Then
                                        oval.Enabled = False
                                    Else
                                        oval.Enabled = True
                                    End If

                                    myPalnel.Controls.Add(oval)
                                End If
                            Else
                                'belegter anderer Tisch

                                Dim oval As OvalButton = New OvalButton(Farbe_fremdbelegt, Farbe_fremdbelegt, FarbAngle, SizeW, sizeh, 1, 0)
                                oval.SetBounds(ButtonX, Buttony, SizeW, sizeh)
                                If Not buTischStammgast Then
                                    oval.text = Tischbeschriftung
                                Else
                                    'gefundene hotelnummer dem tisch hinzufuegen
                                    'bediener noch hinzufuegen
                                    If strTischBediener = "keindsvorhanden" Then
                                        Dim Hotelbediener As String = " -"

                                        oval.text = Tischbeschriftung + "/" + "XX " & zimmerNr & Hotelbediener
                                    Else
                                        If Not Zimmernr_istStammgast(zimmerNr) Then
                                            oval.text = Tischbeschriftung + "/" + "ZI " & zimmerNr & " -" & System.Environment.NewLine & "" & strTischBediener & ""
                                        Else
                                            oval.text = Tischbeschriftung + "/" + "SG " & zimmerNr & " -" & System.Environment.NewLine & "" & strTischBediener & ""
                                        End If
                                    End If
                                End If

                                oval.Tag = strBtnstring
                                oval.Name = strBtnstring
                                oval.ForeColor = System.Drawing.Color.Black
                                oval.Font = New System.Drawing.Font("" & Schriftart & "", Schriftgroesse, System.Drawing.FontStyle.Regular)
                                If ButtonSichtbar Then
                                    oval.Enabled = False
                                Else
                                    oval.Enabled = True
                                End If

                                myPalnel.Controls.Add(oval)

                            End If
                        Else
                            Dim oval As OvalButton
                            ' A free oval keeps the row's two colours, the FarbAngle value and
                            ' Schriftfarbe for its text.
                            oval = New OvalButton(Color.FromArgb(TischFarbe), Color.FromArgb(TischFarbe2), FarbAngle, SizeW, sizeh, 1, 0)
                            oval.SetBounds(ButtonX, Buttony, SizeW, sizeh)
                            If Not buTischStammgast Then
                                oval.text = Tischbeschriftung
                            Else
                                'gefundene hotelnummer dem tisch hinzufuegen
                                'bediener noch hinzufuegen
                                If strTischBediener = "keindsvorhanden" Then
                                    Dim Hotelbediener As String = " -"

                                    oval.text = Tischbeschriftung + "/" + "XX " & zimmerNr & Hotelbediener
                                Else
                                    If Not Zimmernr_istStammgast(zimmerNr) Then
                                        oval.text = Tischbeschriftung + "/" + "ZI " & zimmerNr & " -" & System.Environment.NewLine & "" & strTischBediener & ""
                                    Else
                                        oval.text = Tischbeschriftung + "/" + "SG " & zimmerNr & " -" & System.Environment.NewLine & "" & strTischBediener & ""
                                    End If
                                End If
                            End If


                            oval.Tag = strBtnstring
                            oval.Name = strBtnstring
                            oval.ForeColor = Color.FromArgb(Schriftfarbe)
                            oval.Font = New System.Drawing.Font("" & Schriftart & "", Schriftgroesse, System.Drawing.FontStyle.Regular)
                            If ButtonSichtbar Then
                                oval.Enabled = False
                            Else
                                oval.Enabled = True
                            End If

                            myPalnel.Controls.Add(oval)

                        End If
                        'dann die kommatische am ovalen button platzieren  wenn erwuenscht

                        For kommaanzahl = 0 To anzahlKommas - 1
                            ' Comma buttons are numbered in steps of ten: with anzahlKommas 3 they
                            ' are ",10", ",20" and ",30", and the number also ends their Tag and
                            ' Name.
                            Dim ZiffernKommatische As Integer = (kommaanzahl + 1) * 10
                            ' The constructor receives TischTeilungWidth as the height, but
                            ' SetBounds below gives the control the full SizeW by sizeh.
                            Dim oval As OvalButton = New OvalButton(Color.FromArgb(TischFarbe), Color.FromArgb(TischFarbe2), FarbAngle, SizeW, TischTeilungWidth, 1, 0)
                            ' X starts after sizeh, then advances by TischTeilungWidth plus 2
                            ' pixels per button. ButtonX 100, sizeh 50 and TischTeilungWidth 30
                            ' give 152, 184 and 216 for the first three buttons.
                            oval.SetBounds(ButtonX + sizeh + ((TischTeilungWidth * kommaanzahl + ((kommaanzahl + 1) * 2))), Buttony, SizeW, sizeh)
                            oval.text = "," & ZiffernKommatische & ""
                            oval.Tag = "" & strBtnstring & "," & ZiffernKommatische & ""
                            oval.Name = "" & strBtnstring & "," & ZiffernKommatische & ""
                            oval.ForeColor = Color.FromArgb(Schriftfarbe)
                            oval.Font = New System.Drawing.Font("" & Schriftart & "", Schriftgroesse, System.Drawing.FontStyle.Regular)
                            If ButtonSichtbar Then
                                oval.Enabled = False
                            Else
                                oval.Enabled = True
                            End If
                            ' Comma buttons are added hidden and take the table's free colours
                            ' whatever its occupancy.
                            oval.Visible = False
                            myPalnel.Controls.Add(oval)

                            ' Runs once per comma button, each time after one more has been added.
                            ' The round and rotated branches pass True; the standard Button branch
                            ' passes False.
                            Kommatische_verschieben(myPalnel, strBtnstring, True)
                        Next

                    Else

                        ' TischButton = 1 gives a standard Windows Forms Button coloured through
                        ' BackColor; any other value falls through to the rotated OvalButton
                        ' branch.
                        If ((TischButton = 1)) Then


                            'zuerst platzieren des buttons

                            shape1.SetBounds(ButtonX, Buttony, SizeW, sizeh)
                            If Not buTischStammgast Then
                                shape1.Text = Tischbeschriftung
                            Else
                                'gefundene hotelnummer dem tisch hinzufuegen
                                'bediener noch hinzufuegen
                                If strTischBediener = "keindsvorhanden" Then
                                    Dim Hotelbediener As String = " -"

                                    shape1.Text = Tischbeschriftung + "/" + "XX " & zimmerNr & Hotelbediener
                                Else
                                    If Not Zimmernr_istStammgast(zimmerNr) Then
                                        shape1.Text = Tischbeschriftung + "/" + "ZI " & zimmerNr & " -" & System.Environment.NewLine & "" & strTischBediener & ""
                                    Else
                                        shape1.Text = Tischbeschriftung + "/" + "SG " & zimmerNr & " -" & System.Environment.NewLine & "" & strTischBediener & ""
                                    End If
                                End If
                            End If


                            shape1.Tag = strBtnstring
                            shape1.Name = strBtnstring
                            shape1.ForeColor = Color.FromArgb(Schriftfarbe)
                            shape1.Font = New System.Drawing.Font("" & Schriftart & "", Schriftgroesse, System.Drawing.FontStyle.Regular)
                            ' BackColor follows the same occupancy rules as the ovals. A free
                            ' standard Button uses only TischFarbe, so TischFarbe2 has no effect
                            ' on it.
                            If istBelegt Then
                                If ausgegrauterButton Then
                                    If alteBediener Then
                                        shape1.BackColor = Color.Magenta
                                    Else
                                        shape1.BackColor = Color.Red
                                    End If

                                Else
                                    shape1.BackColor = Farbe_fremdbelegt
                                End If
                                shape1.ForeColor = Color.Black
                            Else
                                shape1.BackColor = Color.FromArgb(TischFarbe)
                            End If

                            If ButtonSichtbar Then
                                shape1.Enabled = False
                            Else
                                shape1.Enabled = True
                            End If
                            ' The handlers are attached to a control created in this call, so each
                            ' control gets one subscription per event.
                            AddHandler shape1.MouseUp, AddressOf Button_MouseUp
                            AddHandler shape1.MouseMove, AddressOf Button_MouseMove
                            AddHandler shape1.MouseDown, AddressOf Button_MouseDown

                            myPalnel.Controls.Add(shape1)

                            'dann die kommatische am eckigen button platzieren  wenn erwuenscht
                            For kommaanzahl = 0 To anzahlKommas - 1
                                ' A standard table's comma buttons are standard Buttons too, with
                                ' the table's base colour and the same three mouse handlers.
                                Dim Komma As New Windows.Forms.Button
                                'errechnen der ziffern die dargestellt werden  und auch einen eigenen kommatischbutton erhalten
                                Dim ZiffernKommatische As Integer = (kommaanzahl + 1) * 10
                                Dim zweiterWert As Integer
                                ' zweiterWert is SizeW minus TischTeilungWidth, so the width
                                ' passed below, SizeW minus zweiterWert, is simply
                                ' TischTeilungWidth.
                                zweiterWert = SizeW - TischTeilungWidth
                                ' ButtonX 100, SizeW 80 and TischTeilungWidth 30 place the first
                                ' three buttons at 182, 214 and 246. Each is 30 wide, which leaves
                                ' a 2-pixel gap after the table and between buttons.
                                Komma.SetBounds(ButtonX + SizeW + ((2 * (kommaanzahl + 1)) + (kommaanzahl * TischTeilungWidth)), Buttony, SizeW - zweiterWert, sizeh)
                                Komma.Text = "," & ZiffernKommatische & ""
                                Komma.Tag = "" & strBtnstring & "," & ZiffernKommatische & ""
                                Komma.Name = "" & strBtnstring & "," & ZiffernKommatische & ""
                                Komma.ForeColor = Color.FromArgb(Schriftfarbe)
                                Komma.Font = New System.Drawing.Font("" & Schriftart & "", Schriftgroesse, System.Drawing.FontStyle.Regular)
                                Komma.BackColor = Color.FromArgb(TischFarbe)
                                If ButtonSichtbar Then
                                    Komma.Enabled = False
                                Else
                                    Komma.Enabled = True
                                End If

                                AddHandler Komma.MouseUp, AddressOf Button_MouseUp
                                AddHandler Komma.MouseMove, AddressOf Button_MouseMove
                                AddHandler Komma.MouseDown, AddressOf Button_MouseDown
                                Komma.Visible = False
                                myPalnel.Controls.Add(Komma)

                                ' False here versus True in the oval branches is the only
                                ' difference in this call.
                                Kommatische_verschieben(myPalnel, strBtnstring, False)

                            Next

                        Else

                            'if rotwinkel larger 90 then reduce vorzeichen

                            'zuerst platzieren des buttons
                            SizeW = (CInt(cRow("SizeW")) * FaktorAufloesungY)
                            sizeh = (CInt(cRow("SizeH")) * FaktorAufloesungX)
                            ' Set for every row of this branch, including angle 0, so the checks
                            ' above 90 below read this row's angle and not one left from an
                            ' earlier row.
                            clsRotieren.rotWinkel = Winkel
                            If Winkel <> 0 Then
                                ' Only non-zero angles are registered. The first registration
                                ' after the reset at the start passes False and raises the flag,
                                ' and later ones pass True; the two calls differ only in that
                                ' value.
                                If Buttonrotiert_eingetragen = False Then
                                    Buttonrotiert_eintragen(Buttonrotiert_eingetragen, strBtnstring)
                                    Buttonrotiert_eingetragen = True
                                Else
                                    Buttonrotiert_eintragen(Buttonrotiert_eingetragen, strBtnstring)
                                End If
                            End If


                            If istBelegt Then

                                If ausgegrauterButton Then
                                    If alteBediener Then

                                        Dim shape As OvalButton
                                        shape = New OvalButton(Color.Magenta, Color.Magenta, FarbAngle, SizeW, sizeh, 0, 0)
                                        ' Angles above 90 shift the control left by
                                        ' clsRotieren.ErsterWert: ButtonX 300 with ErsterWert 40
                                        ' gives 260. Angles up to and including 90 keep ButtonX,
                                        ' and width and height stay the unrotated SizeW and sizeh.
                                        If clsRotieren.rotWinkel > 90 Then
                                            shape.SetBounds(ButtonX - clsRotieren.ErsterWert, Buttony, SizeW, sizeh)
                                        Else
                                            shape.SetBounds(ButtonX, Buttony, SizeW, sizeh)
                                        End If

                                        If Not buTischStammgast Then
                                            shape.text = Tischbeschriftung
                                        Else
                                            'gefundene hotelnummer dem tisch hinzufuegen
                                            'bediener noch hinzufuegen
                                            If strTischBediener = "keindsvorhanden" Then
                                                Dim Hotelbediener As String = " -"

                                                shape.text = Tischbeschriftung + "/" + "XX " & zimmerNr & Hotelbediener
                                            Else
                                                If Not Zimmernr_istStammgast(zimmerNr) Then
                                                    shape.text = Tischbeschriftung + "/" + "ZI " & zimmerNr & " -" & System.Environment.NewLine & "" & strTischBediener & ""
                                                Else
                                                    shape.text = Tischbeschriftung + "/" + "SG " & zimmerNr & " -" & System.Environment.NewLine & "" & strTischBediener & ""
                                                End If
                                            End If


                                        End If
                                        shape.Tag = strBtnstring
                                        shape.Name = strBtnstring
                                        shape.ForeColor = Color.Black
                                        shape.Font = New System.Drawing.Font("" & Schriftart & "", Schriftgroesse, System.Drawing.FontStyle.Regular)
                                        If ButtonSichtbar Then
                                            shape.Enabled = False
                                        Else
                                            shape.Enabled = True
                                        End If
                                        myPalnel.Controls.Add(shape)
                                    Else
                                        'alte bediener

                                        Dim shape As OvalButton
                                        shape = New OvalButton(Color.Red, Color.Red, FarbAngle, SizeW, sizeh, 0, 0)
                                        If clsRotieren.rotWinkel > 90 Then
                                            shape.SetBounds(ButtonX - clsRotieren.ErsterWert, Buttony, SizeW, sizeh)
                                        Else
                                            shape.SetBounds(ButtonX, Buttony, SizeW, sizeh)
                                        End If

                                        If Not buTischStammgast Then
                                            shape.text = Tischbeschriftung
                                        Else
                                            'gefundene hotelnummer dem tisch hinzufuegen
                                            'bediener noch hinzufuegen
                                            If strTischBediener = "keindsvorhanden" Then
                                                Dim Hotelbediener As String = " -"

                                                shape.text = Tischbeschriftung + "/" + "XX " & zimmerNr & Hotelbediener
                                            Else
                                                If Not Zimmernr_istStammgast(zimmerNr) Then
                                                    shape.text = Tischbeschriftung + "/" + "ZI " & zimmerNr & " -" & System.Environment.NewLine & "" & strTischBediener & ""
                                                Else
                                                    shape.text = Tischbeschriftung + "/" + "SG " & zimmerNr & " -" & System.Environment.NewLine & "" & strTischBediener & ""
                                                End If
                                            End If


                                        End If
                                        shape.Tag = strBtnstring
                                        shape.Name = strBtnstring
                                        shape.ForeColor = Color.Black
                                        shape.Font = New System.Drawing.Font("" & Schriftart & "", Schriftgroesse, System.Drawing.FontStyle.Regular)
                                        If ButtonSichtbar Then
                                            shape.Enabled = False
                                        Else
                                            shape.Enabled = True
                                        End If
                                        myPalnel.Controls.Add(shape)

                                    End If
                                Else
                                    'belegter TISCH
                                    Dim shape As OvalButton
                                    ' An occupied table whose Tischrot_violett result was False
                                    ' gets Farbe_fremdbelegt, with black text, as in the other
                                    ' branches.
                                    shape = New OvalButton(Farbe_fremdbelegt, Farbe_fremdbelegt, FarbAngle, SizeW, sizeh, 0, 0)
                                    If clsRotieren.rotWinkel > 90 Then
                                        shape.SetBounds(ButtonX - clsRotieren.ErsterWert, Buttony, SizeW, sizeh)
                                    Else
                                        shape.SetBounds(ButtonX, Buttony, SizeW, sizeh)
                                    End If
                                    If Not buTischStammgast Then
                                        shape.text = Tischbeschriftung
                                    Else
                                        'gefundene hotelnummer dem tisch hinzufuegen
                                        'bediener noch hinzufuegen
                                        If strTischBediener = "keindsvorhanden" Then
                                            Dim Hotelbediener As String = " -"

                                            shape.text = Tischbeschriftung + "/" + "XX " & zimmerNr & Hotelbediener
                                        Else
                                            If Not Zimmernr_istStammgast(zimmerNr) Then
                                                shape.text = Tischbeschriftung + "/" + "ZI " & zimmerNr & " -" & System.Environment.NewLine & "" & strTischBediener & ""
                                            Else
                                                shape.text = Tischbeschriftung + "/" + "SG " & zimmerNr & " -" & System.Environment.NewLine & "" & strTischBediener & ""
                                            End If
                                        End If


                                    End If
                                    shape.Tag = strBtnstring
                                    shape.Name = strBtnstring
                                    shape.ForeColor = Color.Black
                                    shape.Font = New System.Drawing.Font("" & Schriftart & "", Schriftgroesse, System.Drawing.FontStyle.Regular)
                                    If ButtonSichtbar Then
                                        shape.Enabled = False
                                    Else
                                        shape.Enabled = True
                                    End If
                                    myPalnel.Controls.Add(shape)

                                End If

                            Else

                                Dim shape As OvalButton
                                ' A free rotated table uses the row's two colours and
                                ' Schriftfarbe, matching the free oval.
                                shape = New OvalButton(Color.FromArgb(TischFarbe), Color.FromArgb(TischFarbe2), FarbAngle, SizeW, sizeh, 0, 0)
                                If clsRotieren.rotWinkel > 90 Then
                                    shape.SetBounds(ButtonX - clsRotieren.ErsterWert, Buttony, SizeW, sizeh)
                                Else
                                    shape.SetBounds(ButtonX, Buttony, SizeW, sizeh)
                                End If
                                If Not buTischStammgast Then
                                    shape.text = Tischbeschriftung
                                Else
                                    'gefundene hotelnummer dem tisch hinzufuegen
                                    'bediener noch hinzufuegen
                                    If strTischBediener = "keindsvorhanden" Then
                                        Dim Hotelbediener As String = " -"

                                        shape.text = Tischbeschriftung + "/" + "XX " & zimmerNr & Hotelbediener
                                    Else
                                        If Not Zimmernr_istStammgast(zimmerNr) Then
                                            shape.text = Tischbeschriftung + "/" + "ZI " & zimmerNr & " -" & System.Environment.NewLine & "" & strTischBediener & ""
                                        Else
                                            shape.text = Tischbeschriftung + "/" + "SG " & zimmerNr & " -" & System.Environment.NewLine & "" & strTischBediener & ""
                                        End If
                                    End If


                                End If
                                shape.Tag = strBtnstring
                                shape.Name = strBtnstring
                                shape.ForeColor = Color.FromArgb(Schriftfarbe)
                                shape.Font = New System.Drawing.Font("" & Schriftart & "", Schriftgroesse, System.Drawing.FontStyle.Regular)

                                If ButtonSichtbar Then
                                    shape.Enabled = False
                                Else
                                    shape.Enabled = True
                                End If
                                myPalnel.Controls.Add(shape)

                            End If

                            'dann die kommatische am eckigen button platzieren  wenn erwuenscht

                            For kommaanzahl = 0 To anzahlKommas - 1
                                'errechnen der ziffern die dargestellt werden  und auch einen eigenen kommatischbutton erhalten
                                Dim ZiffernKommatische As Integer = (kommaanzahl + 1) * 10
                                ' At angle 0 the comma button is constructed with SizeW by
                                ' TischTeilungWidth, and at any other angle with TischTeilungWidth
                                ' by TischTeilungWidth. The bounds set afterwards are the same in
                                ' both cases.
                                If Winkel = 0 Then
                                    Dim shape As OvalButton
                                    shape = New OvalButton(Color.FromArgb(TischFarbe), Color.FromArgb(TischFarbe2), FarbAngle, SizeW, TischTeilungWidth, 0, 0)
                                    ' Placement uses the same formula as the round branch, from
                                    ' sizeh plus TischTeilungWidth and 2 pixels per step. It does
                                    ' not apply the ErsterWert shift used for the main control.
                                    shape.SetBounds(ButtonX + sizeh + ((TischTeilungWidth * kommaanzahl + ((kommaanzahl + 1) * 2))), Buttony, SizeW, sizeh)
                                    shape.text = "," & ZiffernKommatische & ""
                                    shape.Tag = "" & strBtnstring & "," & ZiffernKommatische & ""
                                    shape.Name = "" & strBtnstring & "," & ZiffernKommatische & ""
                                    shape.ForeColor = Color.FromArgb(Schriftfarbe)
                                    shape.Font = New System.Drawing.Font("" & Schriftart & "", Schriftgroesse, System.Drawing.FontStyle.Regular)
                                    If ButtonSichtbar Then
                                        shape.Enabled = False
                                    Else
                                        shape.Enabled = True
                                    End If
                                    ' Created hidden like every other comma button.
                                    shape.Visible = False
                                    myPalnel.Controls.Add(shape)
                                Else

                                    Dim shape As OvalButton
                                    shape = New OvalButton(Color.FromArgb(TischFarbe), Color.FromArgb(TischFarbe2), FarbAngle, TischTeilungWidth, TischTeilungWidth, 0, 0)
                                    shape.SetBounds(ButtonX + sizeh + ((TischTeilungWidth * kommaanzahl + ((kommaanzahl + 1) * 2))), Buttony, SizeW, sizeh)
                                    shape.text = "," & ZiffernKommatische & ""
                                    shape.Tag = "" & strBtnstring & "," & ZiffernKommatische & ""
                                    shape.Name = "" & strBtnstring & "," & ZiffernKommatische & ""
                                    shape.ForeColor = Color.FromArgb(Schriftfarbe)
                                    shape.Font = New System.Drawing.Font("" & Schriftart & "", Schriftgroesse, System.Drawing.FontStyle.Regular)
                                    If ButtonSichtbar Then
                                        shape.Enabled = False
                                    Else
                                        shape.Enabled = True
                                    End If
                                    shape.Visible = False
                                    myPalnel.Controls.Add(shape)
                                End If

                                ' Called with True, as in the round branch, once after each comma
                                ' button is added.
                                Kommatische_verschieben(myPalnel, strBtnstring, True)
                            Next

                        End If
                    End If
                End If
            End If

        Next
    End Sub

End Class
