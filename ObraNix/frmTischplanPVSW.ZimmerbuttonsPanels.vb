' Builds and manages the dynamic controls of the room and table plan form: a grid of numbered room
' or pseudo-table buttons inside a panel, the room-range and occupied-tables buttons at a fixed x
' position, and the panels that hold them. Berechnung_der_Zimmerbuttons picks a row and column
' grid and sets the shared zButtonWidth and zButtonHeight fields, which Zimmerbuttons_anlegen then
' reads to place each button. A click on the occupied-tables button goes to
' belegteTische_Mousedown, which toggles a mode keyed on btnZiffernblock's text and drives the
' fokusieren subs and the paBT panel cleanup. Controls are found again by name prefix (pnlZ, zimZ,
' paBT) or by the fixed name btnZiffernblockneu, so those names must match the code that creates
' them. Positions and sizes are scaled by FaktorAufloesungX and FaktorAufloesungY.
Option Strict Off
Option Explicit On

Imports ObraNix.clsTransTischplan
Imports ObraNix.MaskeTiPVSW
Imports ObraNix.clsZimmerplanPVSW
Imports ObraNix.clsTischplanPVSW
Imports ObraNix.clsConstIxvaZa
Imports ObraNix.frmTischplanPVSW
Imports ObraNix.MaskeTransTischplan
Imports ObraNix.clsTischbewegungPVSW
Imports ObraNix.clsBTPVSW
Imports ObraNix.mdlGeneralTiPVSW

Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region


#Region "Zimmerplan Pseudotische zuordnen"

    'B105
    'Function zum berechnen der Zimmer oder Pseudotischbutton
    Private Sub Berechnung_der_Zimmerbuttons(ByVal bBreite As Integer, ByVal bHoehe As Integer, ByVal bAnzahl As Integer, ByVal aktPanel As Panel, ByVal mehrerePanels As Boolean)
        ' Spalte and Zeile start at zero; if no branch below matches (a single panel with more
        ' than 49 buttons) they stay zero, the shared sizes keep their previous values, and
        ' Zimmerbuttons_anlegen creates nothing.
        Dim Spalte As Integer
        Dim Zeile As Integer

        ' With a single panel the grid is the smallest near-square that holds bAnzahl buttons,
        ' adding a row before a column; e.g. 14 buttons fall in 13 to 16 and get a 4 by 4 grid,
        ' each button a quarter of bBreite wide and a quarter of bHoehe high.
        If mehrerePanels = False Then
            ' One or two buttons go in a single row, but each is still sized at a third of the
            ' panel, so they do not fill its width; counts 3 to 9 all use a 3 by 3 grid.
            If bAnzahl <= 2 Then
                Zeile = 1 'dann wird eine Zeile festgelegt
                Spalte = bAnzahl 'das die Anzahl der Buttons die Spalten ist
                zButtonWidth = bBreite / 3
                zButtonHeight = bHoehe / 3
            ElseIf bAnzahl <= 4 And bAnzahl >= 3 Then
                Zeile = 3
                Spalte = 3
                zButtonWidth = bBreite / 3
                zButtonHeight = bHoehe / 3

            ElseIf bAnzahl <= 6 And bAnzahl >= 5 Then
                Zeile = 3
                Spalte = 3
                zButtonWidth = bBreite / 3
                zButtonHeight = bHoehe / 3

            ElseIf bAnzahl <= 9 And bAnzahl >= 7 Then
                Zeile = 3
                Spalte = 3
                zButtonWidth = bBreite / 3
                zButtonHeight = bHoehe / 3

            ElseIf bAnzahl <= 12 And bAnzahl >= 10 Then
                ' Here rows outnumber columns: 10 to 12 buttons get 4 rows of 3, so the width is
                ' divided by 3 and the height by 4.
                Zeile = 4
                Spalte = 3
                zButtonWidth = bBreite / 3
                zButtonHeight = bHoehe / 4

            ElseIf bAnzahl <= 16 And bAnzahl >= 13 Then
                Zeile = 4
                Spalte = 4
                zButtonWidth = bBreite / 4
                zButtonHeight = bHoehe / 4

            ElseIf bAnzahl <= 20 And bAnzahl >= 17 Then
                Zeile = 5
                Spalte = 4
                zButtonWidth = bBreite / 4
                zButtonHeight = bHoehe / 5

            ElseIf bAnzahl <= 25 And bAnzahl >= 21 Then
                Zeile = 5
                Spalte = 5
                zButtonWidth = bBreite / 5
                zButtonHeight = bHoehe / 5

            ElseIf bAnzahl <= 30 And bAnzahl >= 26 Then
                Zeile = 6
                Spalte = 5
                zButtonWidth = bBreite / 5
                zButtonHeight = bHoehe / 6

            ElseIf bAnzahl <= 36 And bAnzahl >= 31 Then
                Zeile = 6
                Spalte = 6
                zButtonWidth = bBreite / 6
                zButtonHeight = bHoehe / 6

            ElseIf bAnzahl <= 42 And bAnzahl >= 37 Then
                Zeile = 7
                Spalte = 6
                zButtonWidth = bBreite / 6
                zButtonHeight = bHoehe / 7

            ElseIf bAnzahl <= 49 And bAnzahl >= 43 Then
                Zeile = 7
                Spalte = 7
                zButtonWidth = bBreite / 7
                zButtonHeight = bHoehe / 7

            End If
        Else
            ' When the buttons are spread over several panels, each panel uses the 7 by 7 grid
            ' whatever bAnzahl is.
            Zeile = 7
            Spalte = 7
            zButtonWidth = bBreite / 7
            zButtonHeight = bHoehe / 7
        End If

        ' Stores the count in the shared field and lays the buttons out with no gap between them
        ' (Abstand 0).
        Zimmerbuttons_Anzahl = bAnzahl
        'Sub zum berechnen der Buttons
        Zimmerbuttons_anlegen(bAnzahl, 0, Zeile, Spalte, aktPanel)

    End Sub

    'Sub zum erstellen der Zimmerbuttons bzw PseudotischButtons
    Private Sub Zimmerbuttons_anlegen(ByVal Anzahl As Integer, ByVal Abstand As Integer, ByVal Zeile As Integer, ByVal Spalte As Integer, ByVal aktPanel As Panel)
        ' bez is the 1-based button number stored in Tag; it is not reset between rows, so each
        ' row's loop starts from the value the previous For loop left behind, one past its end.
        Dim bez As Integer
        Dim zb As Button
        Dim zb1 As Button
        Dim bez1 As Integer
        Dim Left As Integer
        Dim ep As Integer
        Dim typZiff As Integer


        ' Fills the grid row by row; as soon as bez exceeds Anzahl the sub returns, so the last
        ' row may be partial and no empty buttons are made. Each button reads zButtonWidth and
        ' zButtonHeight, so Berechnung_der_Zimmerbuttons must set them first.
        For typZiff = 0 To Zeile - 1
            If typZiff = 0 Then
                ' First row: button bez sits at column bez-1, e.g. with width 100 and Abstand 0
                ' button 3 is at Left 200, Top 0.
                For bez = 1 To Spalte
                    If bez > Anzahl Then
                        Exit Sub
                    End If
                    zb = New Button
                    zb.Width = zButtonWidth
                    zb.Height = zButtonHeight
                    zb.Left = zb.Width * (bez - 1) + Abstand * (bez - 1)
                    zb.Top = 0
                    zb.Tag = bez
                    ' Every grid button gets the same two mouse handlers; besides size and
                    ' position, Tag is the only value set per button.
                    AddHandler zb.MouseDown, AddressOf ZButton_MouseDown
                    AddHandler zb.MouseUp, AddressOf Zimmerbutton_MouseUp
                    aktPanel.Controls.Add(zb)
                Next
            Else
                ' Later rows run from the next number up to Spalte*(typZiff+1); with 3 columns the
                ' second row (typZiff 1) covers buttons 4 to 6.
                For bez = bez To Spalte * (typZiff + 1)
                    If bez > Anzahl Then
                        Exit Sub
                    End If
                    zb1 = New Button
                    ' The expression reduces to bez - Spalte*typZiff, the 1-based column within
                    ' the row; e.g. bez 5, Spalte 3, typZiff 1 gives 2.
                    bez1 = bez - Spalte * typZiff - typZiff + 1 * typZiff
                    If bez1 = 0 Then
                        zb1.Width = zButtonWidth
                        zb1.Height = zButtonHeight
                        zb1.Left = 0
                        Left = 0
                        ep = 1
                        zb1.Tag = bez
                    Else
                        ' Columns are placed from the running offset Left and the gap counter ep,
                        ' both reset after each row: with width 100 and Abstand 0 the row's
                        ' buttons land at 0, 100 and 200.
                        zb1.Width = zButtonWidth
                        zb1.Height = zButtonHeight
                        zb1.Left = Left + Abstand * ep
                        If Left = 0 Then
                            Left = zb1.Width
                        Else
                            Left = zb1.Left + zb1.Width
                        End If
                        ep = ep + 1
                        zb1.Tag = bez
                    End If
                    ' Row typZiff starts typZiff button heights, plus as many gaps, below the
                    ' panel top.
                    zb1.Top = zButtonHeight * typZiff + Abstand * typZiff
                    AddHandler zb1.MouseDown, AddressOf ZButton_MouseDown
                    AddHandler zb1.MouseUp, AddressOf Zimmerbutton_MouseUp
                    aktPanel.Controls.Add(zb1)
                Next
            End If
            ' Resets the running offset and gap counter so the next row starts again at the left
            ' edge.
            Left = 0
            ep = 1
        Next

    End Sub

#End Region

#Region "Buttons belegter Raum"

    'Sub für den Zimmerplan und die Zimmerbuttons
    Private Sub ZimmerRaum_anlegen(ByVal zb As Button, _
                                                  ByVal bName As String, _
                                                  ByVal bTop As Integer, _
                                                  ByVal bBezAnfang As Double, _
                                                  ByVal bBezEnde As Double, _
                                                  ByVal bBeztag As Integer, _
                                                  ByVal sgBezAnf As String, _
                                                  ByVal sgBezEnde As String, _
                                                  ByVal zweites As Boolean)

        'B -Start-    18.05.2007           Steht in Modul und ist daher doppelt
        Dim minSteps As Long
        'B -Ende-    18.05.2007
        Dim zbFontSize As Integer
        Dim zbFontName As String

        ' The button uses a fixed base x of 814 and a width of 88, both scaled by
        ' FaktorAufloesungX.
        Dim zbLeft As Integer
        Dim zbWidth As Integer

        zbLeft = 814
        zbWidth = 88


        zb.FlatStyle = FlatStyle.Popup
        zb.ForeColor = Color.Black
        zb.BackColor = Color.PaleGreen
        zb.Width = zbWidth * FaktorAufloesungX
        zb.Height = buttonHeightRaum * FaktorAufloesungY
        ' A second button (zweites) is placed directly to the right of the first with a 2-pixel
        ' gap; e.g. at factor 1 it starts at 814 + 88 + 2 = 904.
        If Not zweites Then
            zb.Left = zbLeft * FaktorAufloesungX
        Else
            zb.Left = CInt(zbLeft * FaktorAufloesungX) + CInt(zbWidth * FaktorAufloesungX) + 2
        End If
        zb.Top = bTop
        zb.Name = bName
        ' Tag holds the integer bBeztag passed in by the caller.
        zb.Tag = bBeztag

        zbFontName = "Arial"

        If bBezAnfang < 10 Then
            minSteps = 1
        ElseIf bBezAnfang < 100 Then
            minSteps = 2
        ElseIf bBezAnfang < 1000 Then
            minSteps = 3
        ElseIf bBezAnfang < 10000 Then
            minSteps = 4
        ElseIf bBezAnfang < 100000 Then
            minSteps = 5
        Else
            minSteps = 6
        End If

        If minSteps >= 5 Then
            zbFontSize = buttonSchriftgrRaum * FaktorAufloesungX
        ElseIf minSteps = 4 Then
            If bBezEnde > 99999 Then
                zbFontSize = buttonSchriftgrRaum * FaktorAufloesungX
            Else
                zbFontSize = (buttonSchriftgrRaum + 1) * FaktorAufloesungX
            End If
        ElseIf minSteps = 3 Then
            If bBezEnde > 999999 Then
                zbFontSize = buttonSchriftgrRaum * FaktorAufloesungX
            ElseIf bBezEnde > 9999 And bBezEnde <= 999999 Then
                zbFontSize = (buttonSchriftgrRaum + 1) * FaktorAufloesungX
            Else
                zbFontSize = (buttonSchriftgrRaum + 1) * FaktorAufloesungX
            End If
        ElseIf minSteps = 2 Then
            If bBezEnde > 9999999 Then
                zbFontSize = buttonSchriftgrRaum * FaktorAufloesungX
            ElseIf bBezEnde > 99999 And bBezEnde <= 9999999 Then
                zbFontSize = (buttonSchriftgrRaum + 1) * FaktorAufloesungX
            Else
                zbFontSize = (buttonSchriftgrRaum + 1) * FaktorAufloesungX
            End If
        Else
            If bBezEnde > 99999999 Then
                zbFontSize = buttonSchriftgrRaum * FaktorAufloesungX
            ElseIf bBezEnde > 999999 And bBezEnde <= 99999999 Then
                zbFontSize = (buttonSchriftgrRaum + 1) * FaktorAufloesungX
            Else
                zbFontSize = (buttonSchriftgrRaum + 1) * FaktorAufloesungX
            End If
        End If

        ' This is the size given to the Font below for room ranges; e.g. buttonSchriftgrRaum 8 at
        ' factor 2 gives 16.
        If FaktorAufloesungX > 2 Then
            zbFontSize = buttonSchriftgrRaum * FaktorAufloesungX
        Else
            zbFontSize = buttonSchriftgrRaum * FaktorAufloesungX
        End If

        ' A range of 0 to 0 marks the regular-guest button instead of a room range; any other pair
        ' is shown as "ZI  start - end", e.g. 101 and 120 give "ZI  101 - 120".
        If bBezAnfang = 0 And bBezEnde = 0 Then
            If Stammgast_alphabetisch = True Then
                ' In alphabetical mode, scale factors above 2 use one step less, e.g. factor 3
                ' gives buttonSchriftgrRaum times 2.
                If FaktorAufloesungX > 2 Then
                    zbFontSize = buttonSchriftgrRaum * (FaktorAufloesungX - 1)
                Else
                    zbFontSize = buttonSchriftgrRaum * FaktorAufloesungX
                End If
                zb.Font = New Font("" & zbFontName & "", zbFontSize, FontStyle.Regular)
                ' With no letter bounds the generic two-line caption is shown; otherwise the
                ' bounds appear in the text, e.g. "Stammgast A-K".
                If sgBezAnf = "" And sgBezEnde = "" Then
                    zb.Text = "Stamm" & Environment.NewLine & "gäste"
                Else
                    zb.Text = "Stammgast " & sgBezAnf & "-" & sgBezEnde & ""
                End If
            Else
                zb.Font = New Font("" & zbFontName & "", zbFontSize, FontStyle.Regular)
                zb.Text = "Stamm" & Environment.NewLine & "gäste"
            End If
        Else
            zb.Font = New Font("" & zbFontName & "", zbFontSize, FontStyle.Regular)
            zb.Text = "ZI  " & bBezAnfang & " - " & bBezEnde & ""
        End If

        ' The button is added to the form's own Controls, not to a panel, and clicks go to
        ' ZimmerRaum_Mousedown.
        AddHandler zb.MouseDown, AddressOf ZimmerRaum_Mousedown
        zb.Visible = True
        Me.Controls.Add(zb)

    End Sub

    ''' <summary>
    ''' Creates the gold occupied-tables button in the same fixed slot as the room-range buttons;
    ''' its clicks go to belegteTische_Mousedown.
    ''' </summary>
    Private Sub belegteTische_Raumanlegen(ByVal zb As Button, _
                                    ByVal bTop As Integer, _
                                    ByVal zweites As Boolean)

        Dim zbFontSize As Integer
        Dim iControl As Control

        ' Beseitigen der Ziffernblockbuttons 
        For Each iControl In Me.Controls
            ' First unhooks, removes and disposes any earlier button carrying the fixed name
            ' before the new one is set up.
            If TypeOf iControl Is Button Then
                If iControl.Name = "btnZiffernblockneu" Then
                    RemoveHandler iControl.MouseDown, AddressOf belegteTische_Mousedown
                    Me.Controls.Remove(iControl)
                    iControl.Dispose()
                End If
            End If
        Next

        Dim zbLeft As Integer
        Dim zbWidth As Integer

        'B -Start-  19.5.2007

        'B STARTANPASSUNG auf Menu:810,80 ( sollte in Auflösung 2 81, 85 sein)

        'B STARTäNDERUNG 20070924
        zbLeft = 814
        'E STARTäNDERUNG
        zbWidth = 88

        'B ENDEANPASSUNG
        'B '-Ende-  19.5.2007

        zb.FlatStyle = FlatStyle.Popup
        zb.ForeColor = Color.Black
        zb.BackColor = Color.Gold
        zb.Width = zbWidth * FaktorAufloesungX
        zb.Height = buttonHeightRaum * FaktorAufloesungY

        If Not zweites Then
            zb.Left = zbLeft * FaktorAufloesungX
        Else
            zb.Left = CInt(zbLeft * FaktorAufloesungX) + CInt(zbWidth * FaktorAufloesungX) + 2
        End If

        ' If computing the scaled size throws, a fixed size of 11 is used.
        Try
            If FaktorAufloesungX > 2 Then
                zbFontSize = buttonSchriftgrRaum * FaktorAufloesungX
            Else
                zbFontSize = buttonSchriftgrRaum * FaktorAufloesungX
            End If
        Catch ex As Exception
            zbFontSize = 11
        End Try

        zb.Font = New Font("Arial", zbFontSize, FontStyle.Regular)
        zb.Top = bTop
        ' Name and Tag both get the fixed string that belegteTisch_fokusieren,
        ' belegteZimmer_fokusieren and Zimmerauswahlbutton_sichtbar search for.
        zb.Name = "btnZiffernblockneu"
        'B STARTÄNDERUNG 20070924
        zb.Tag = "btnZiffernblockneu"
        ' The caption is translated text 1039, the same text belegteTische_Mousedown compares
        ' btnZiffernblock.Text against.
        zb.Text = clsTrans.TransText(1039)
        'E STARTÄNDERUNg

        AddHandler zb.MouseDown, AddressOf belegteTische_Mousedown
        zb.Visible = True
        Me.Controls.Add(zb)

    End Sub

    ''' <summary>
    ''' Switches the toolbar between occupied-tables mode (Wert True) and normal mode; all changes
    ''' happen inside the loop, so nothing changes unless a control named btnZiffernblockneu is on
    ''' the form.
    ''' </summary>
    Private Sub belegteTisch_fokusieren(ByVal Wert As Boolean)
        Dim iControl As Control

        For Each iControl In Me.Controls
            If iControl.Name = "btnZiffernblockneu" Then
                If Wert Then
                    iControl.BackColor = Color.OrangeRed
                    iControl.ForeColor = Color.Black
                    btnVerschieben.Visible = False
                    btnAufheben.Visible = False
                    btnZizu.Visible = False
                    btnSgzu.Visible = False

                    ' The forward button takes btnZizu's size and place, and the back button is
                    ' put one btnZizu width plus 5 scaled pixels to its left; e.g. Left 700, width
                    ' 80, factor 1 gives 615.
                    btnbelTischevor.Width = btnZizu.Width
                    btnbelTischevor.Height = btnZizu.Height
                    btnbelTischevor.Left = btnZizu.Left
                    btnbelTischevor.Top = btnZizu.Top

                    btnbelTischezurueck.Width = btnSgzu.Width
                    btnbelTischezurueck.Height = btnSgzu.Height
                    btnbelTischezurueck.Left = btnZizu.Left - btnZizu.Width - CInt(5 * FaktorAufloesungX)
                    btnbelTischezurueck.Top = btnZizu.Top

                    btnbelTischevor.Visible = True
                    btnbelTischezurueck.Visible = True

                Else
                    ' Leaving the mode restores the gold colour and a fixed two-line caption, and
                    ' shows the action buttons again only as far as the flags btTischverschieben,
                    ' btTischgestaltung, btRaumgestaltung and btZimmernrzuordnen allow.
                    iControl.BackColor = Color.Gold
                    iControl.ForeColor = Color.Black
                    iControl.Text = "belegte" & Environment.NewLine & "Tische"
                    btnVerschieben.Visible = btTischverschieben
                    btnAufheben.Visible = btTischverschieben
                    ' The list panel is only shown again here, never hidden.
                    If bonsListVisible = True Then
                        pnListView.Visible = True
                    End If
                    btnTischgestaltung.Visible = btTischgestaltung
                    btnRaumgestaltung.Visible = btRaumgestaltung
                    btnZizu.Visible = btZimmernrzuordnen
                    btnSgzu.Visible = btZimmernrzuordnen

                    btnbelTischevor.Visible = False
                    btnbelTischezurueck.Visible = False

                    ' The info button is reset to its normal colour and hidden, and Stammgast_info
                    ' is cleared.
                    btnInfo.BackColor = Color.LightSteelBlue
                    btnInfo.Visible = False

                    'B STARTÄNDERUNG 20070927
                    Stammgast_info = False
                    'E STARTÄNDERUNG
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Same toolbar switch as belegteTisch_fokusieren, but for room mode: True keeps the button
    ''' gold and positions the forward and back buttons without showing them; False restores the
    ''' same state as leaving occupied-tables mode, except that the caption is left unchanged.
    ''' </summary>
    Private Sub belegteZimmer_fokusieren(ByVal Wert As Boolean)
        Dim iControl As Control

        For Each iControl In Me.Controls
            If iControl.Name = "btnZiffernblockneu" Then

                If Wert Then
                    iControl.BackColor = Color.Gold
                    iControl.ForeColor = Color.Black
                    btnVerschieben.Visible = False
                    btnAufheben.Visible = False
                    btnZizu.Visible = False
                    btnSgzu.Visible = False

                    btnbelTischevor.Width = btnZizu.Width
                    btnbelTischevor.Height = btnZizu.Height
                    btnbelTischevor.Left = btnZizu.Left
                    btnbelTischevor.Top = btnZizu.Top

                    btnbelTischezurueck.Width = btnSgzu.Width
                    btnbelTischezurueck.Height = btnSgzu.Height
                    btnbelTischezurueck.Left = btnZizu.Left - btnZizu.Width - CInt(5 * FaktorAufloesungX)
                    btnbelTischezurueck.Top = btnZizu.Top

                    btnbelTischevor.Visible = False
                    btnbelTischezurueck.Visible = False
                Else
                    iControl.BackColor = Color.Gold
                    iControl.ForeColor = Color.Black
                    btnVerschieben.Visible = btTischverschieben
                    'B STARTÄNDERUNG 06.09.07
                    If bonsListVisible = True Then
                        pnListView.Visible = True
                    End If
                    'E STARTÄNDERUNG
                    btnAufheben.Visible = btTischverschieben
                    btnTischgestaltung.Visible = btTischgestaltung
                    btnRaumgestaltung.Visible = btRaumgestaltung
                    btnZizu.Visible = btZimmernrzuordnen
                    btnSgzu.Visible = btZimmernrzuordnen

                    btnbelTischevor.Visible = False
                    btnbelTischezurueck.Visible = False

                    btnInfo.BackColor = Color.LightSteelBlue
                    btnInfo.Visible = False

                    Stammgast_info = False
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Toggles occupied-tables mode; the state is read from btnZiffernblock.Text: translated text
    ''' 1039 means the mode is off, so this click turns it on and sets the text to 1058; any other
    ''' text turns it off and restores 1039.
    ''' </summary>
    Private Sub belegteTische_Mousedown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        vglZimmeraktiv = False
        Zuordnungsbuttons_zurueckstellen()
        If btnZiffernblock.Text = clsTrans.TransText(1039) Then
            isBTButtonPressed = True
            btnName.Visible = True
            lstbPseudotische.Visible = False
            Kommatische_unsichtbar()
            ' Both branches cancel the current action; when Tischzusammenaufheben is set, the
            ' other buttons are also disabled.
            If Tischzusammenaufheben = True Then
                cmdAbbrechen_Click(sender, e)
                Buttons_enablen(False)
            Else
                cmdAbbrechen_Click(sender, e)
            End If
            btnAufheben.ForeColor = Color.Aqua
            pnlNummernblock.Left = pnlTisch.Left
            pnlNummernblock.Top = pnlTisch.Top
            ' Resets the decimal entry state so the number pad starts from zero; Swiss culture
            ' uses a dot as separator and others a comma, giving "0.00" or "0,00".
            ErsteNachkommastelle = False
            ZweiteNachkommastelle = False
            Kommabereitsgedrueckt = False
            Nummerneingabe_sperren = False
            btnTEKomma.Enabled = True
            If Kultur_Schweiz = True Then
                txtTischeingabe.Text = "0.00"
                btnTEKomma.Text = "."
            Else
                txtTischeingabe.Text = "0,00"
                btnTEKomma.Text = ","
            End If
            ' If a room was selected, belTische_Aufruf is called with False and then True, and the
            ' room panel is hidden in between.
            If Zimmernrgedrueckt = True Then 'B202
                belTische_Aufruf(False) 'B202
                AktuellerPanel.Visible = False 'B202
                belTische_Aufruf(True) 'B202
            End If 'B202
            btnZiffernblock.Text = clsTrans.TransText(1058).Trim
            belegteTisch_fokusieren(True)
            ' Panel_loeschen(False) then looks for the panel named paBT1 among the form's controls
            ' and shows it, so the panels must be on the form by this point; aktbelegterTischpanel
            ' is set to 1 both here and there.
            Belegtetischbuttons_erzeugen()
            aktbelegterTischpanel = 1
            Panel_loeschen(False)
            btnInfo.BackColor = Color.SteelBlue
            btnInfo.Visible = False

            btnVerschieben.Visible = False
            'B STARTÄNDERUNG 20070711
            btnRaumgestaltung.Visible = False
            btnTischgestaltung.Visible = False
            'E STARTÄNDERUNG 

            btnAufheben.Visible = False

            Stammgast_info = False

            ' Focus goes to the table number input.
            txtTischeingabe.Focus()
        Else
            ' Leaving the mode removes and disposes all paBT panels through Panel_loeschen(True)
            ' before the toolbar is restored.
            isBTButtonPressed = False
            btnName.Visible = False
            cmdAbbrechen_Click(sender, e)
            Panel_loeschen(True)
            belegteTisch_fokusieren(False)
            ' With a room selected, the room panel comes back and the room-mode toolbar is
            ' applied; otherwise Buttons_refresh is called with a new empty Panel.
            If Zimmernrgedrueckt = True Then '----------------------- Zimmer  engedrückt?
                AktuellerPanel.Visible = True 'B201 
                belegteZimmer_fokusieren(True)
                btnInfo.Visible = True
            Else
                Buttons_refresh(False, New Panel)
            End If
            btnZiffernblock.Text = clsTrans.TransText(1039)
        End If
    End Sub

#End Region

#Region " Sub Panel Anlegen und variables auslesen "

    'Neue Sub für Zimmerplan
    Private Sub Panel_anlegen(ByVal aktPanel As Panel, _
                                            ByVal pnlName As String)

        ' Prepares a panel of panelX by panelY scaled units, 8 scaled units in from the form's
        ' top-left corner, hidden and emptied, and adds it to the form; the caller shows it later.
        aktPanel.BorderStyle = BorderStyle.None
        aktPanel.BackColor = Me.BackColor
        aktPanel.Width = panelX * FaktorAufloesungX
        aktPanel.Height = panelY * FaktorAufloesungY
        aktPanel.Top = 8 * FaktorAufloesungY
        aktPanel.Left = 8 * FaktorAufloesungX
        aktPanel.Name = pnlName
        aktPanel.Visible = False
        aktPanel.Controls.Clear()
        Me.Controls.Add(aktPanel)

    End Sub

    Private Sub Panel_anlegen(ByVal aktPanel As Panel, _
                                           ByVal pnlName As String, _
                                           ByVal grundPanel As Boolean)

        aktPanel.BorderStyle = BorderStyle.None
        aktPanel.BackColor = Me.BackColor
        aktPanel.Width = panelX * FaktorAufloesungX
        aktPanel.Height = panelY * FaktorAufloesungY
        ' This overload puts the panel at the form's origin instead of using the 8-unit offset.
        aktPanel.Top = 0
        aktPanel.Left = 0
        aktPanel.Name = pnlName
        aktPanel.Visible = False
        aktPanel.Controls.Clear()
        Me.Controls.Add(aktPanel)


    End Sub

    'Neue Sub für Tischplan
    Private Sub btPanel_anlegen(ByVal aktPanel As Panel, _
                                                 ByVal pnlName As String)

        ' Does the same steps as the two-argument Panel_anlegen, with the 8-unit offset.
        aktPanel.BorderStyle = BorderStyle.None
        aktPanel.BackColor = Me.BackColor
        aktPanel.Width = panelX * FaktorAufloesungX
        aktPanel.Height = panelY * FaktorAufloesungY
        aktPanel.Top = 8 * FaktorAufloesungY
        aktPanel.Left = 8 * FaktorAufloesungX
        aktPanel.Name = pnlName
        aktPanel.Visible = False
        aktPanel.Controls.Clear()
        Me.Controls.Add(aktPanel)

    End Sub

    Private Sub btPanel_anlegen(ByVal aktPanel As Panel, _
                                                  ByVal pnlName As String, _
                                                 ByVal grundPanel As Boolean)
        aktPanel.BorderStyle = BorderStyle.None
        aktPanel.BackColor = Me.BackColor
        aktPanel.Width = panelX * FaktorAufloesungX
        aktPanel.Height = panelY * FaktorAufloesungY
        ' Origin-placed variant, like the three-argument Panel_anlegen.
        aktPanel.Top = 0
        aktPanel.Left = 0
        aktPanel.Name = pnlName
        aktPanel.Visible = False
        aktPanel.Controls.Clear()
        Me.Controls.Add(aktPanel)

    End Sub

    'Sub löscht das Panel und die darin liegenden Buttons ab
    'kleiner 3 um z.b den Zimmerplanpanel im aktuellen Tischplanpanel zu löschen
    Private Sub Panel_loeschen()
        Dim iControl As Control
        ' Walks the controls backwards by index so that removing one does not shift the ones still
        ' to visit; pnlZ panels are emptied before removal and zimZ controls are removed, and
        ' neither is disposed here.
        For i As Integer = Me.Controls.Count - 1 To 0 Step -1
            iControl = Me.Controls(i)
            ' Empty slots are skipped.
            If IsNothing(iControl) Then
            ElseIf iControl.Name.StartsWith("pnlZ", StringComparison.Ordinal) Then
                iControl.Controls.Clear()
                Me.Controls.Remove(iControl)
            ElseIf iControl.Name.StartsWith("zimZ", StringComparison.Ordinal) Then
                Me.Controls.Remove(iControl)
            End If
        Next

    End Sub

    'Sub löscht das Panel und die darin liegenden Buttons ab
    'größer 3 um z.b den Zimmerplanpanel im aktuellen Tischplanpanel zu löschen

    'B206 (Mouseklick Boxauswahl)
    Private Sub Panel_loeschen(ByVal Wert As Boolean)
        Dim iControl As Control
        Dim merker As Integer

        ' Only controls whose name starts with paBT are handled.
        For Each iControl In Me.Controls
            If IsNothing(iControl) Then
            ElseIf iControl.Name.StartsWith("paBT", StringComparison.Ordinal) Then
                If Wert = False Then
                    ' The text after "paBT" is converted to a number, e.g. "paBT1" gives 1; only
                    ' panel 1 is shown and brought to front, and other paBT panels are left as
                    ' they are.
                    merker = Trim(iControl.Name.Substring(4))
                    If merker = 1 Then
                        aktbelegterTischpanel = 1
                        iControl.BringToFront()
                        iControl.Visible = True
                    End If
                Else
                    ' Removes the panel from both the form and alAktPanel and disposes it, then
                    ' calls itself to scan the form again for further paBT panels.
                    Me.Controls.Remove(iControl)
                    alAktPanel.Remove(iControl)
                    iControl.Dispose()
                    Panel_loeschen(True)
                End If
            End If
        Next
    End Sub
    'Sub liest den aktuellen Panel aus, um z.B den Zimmerplanpanel im Tischplanpanel auszulesen
    Private Sub Panel_auslesen(ByVal pNr As Integer)

        ' Counts the panels in alAktPanel from 1 and stops at pNr, e.g. pNr 2 with three panels
        ' selects the second; if pNr is out of range the loop ends on the last panel, and with an
        ' empty list AktuellerPanel stays the panel just hidden, which is then shown again.
        Dim pZaehle As Integer = 1
        AktuellerPanel.Visible = False
        Panel_unsichtbar()
        For Each pnl As Panel In alAktPanel
            AktuellerPanel = pnl
            If pZaehle = pNr Then Exit For
            pZaehle = pZaehle + 1
        Next
        ' The chosen panel is brought to front and shown after Panel_unsichtbar has run.
        AktuellerPanel.BringToFront()
        AktuellerPanel.Visible = True

    End Sub
#End Region

#Region "Zimmerbutton eingedrückt"

    ''' <summary>
    ''' Applies one rule to every zimZ control and to btnZiffernblockneu: Wert False hides them,
    ''' Gleich True shows them in place, and otherwise they move 55 scaled units down (Plus True) or
    ''' up and are shown.
    ''' </summary>
    Private Sub Zimmerauswahlbutton_sichtbar(ByVal Wert As Boolean, ByVal Plus As Boolean, ByVal Gleich As Boolean)
        Dim iControl As Control
        For Each iControl In Me.Controls
            If iControl.Name.StartsWith("zimZ", StringComparison.Ordinal) Then
                If Wert = False Then
                    iControl.Visible = False
                    'B 605 neuer Funktionsaufruf
                ElseIf Gleich = True Then
                    iControl.Visible = True
                    'B605 Ende
                Else
                    If Plus = True Then
                        ' The shift is relative to the current Top, e.g. 110 at factor 2, so a
                        ' down call followed by an up call brings a control back to where it was.
                        iControl.Top = iControl.Top + CInt(55 * FaktorAufloesungY)
                        iControl.Visible = True
                    Else
                        iControl.Top = iControl.Top - CInt(55 * FaktorAufloesungY)
                        iControl.Visible = True
                    End If
                End If
            ElseIf iControl.Name = "btnZiffernblockneu" Then
                If Wert = False Then
                    iControl.Visible = False
                    'B605 neuer Funktionsaufruf
                ElseIf Gleich = True Then
                    iControl.Visible = True
                    'B605 Ende

                Else
                    If Plus = True Then
                        iControl.Top = iControl.Top + CInt(55 * FaktorAufloesungY)
                        iControl.Visible = True
                    Else
                        iControl.Top = iControl.Top - CInt(55 * FaktorAufloesungY)
                        iControl.Visible = True
                    End If
                End If
            End If
        Next
    End Sub

#End Region

End Class
