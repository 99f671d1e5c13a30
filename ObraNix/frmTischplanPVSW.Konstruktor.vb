' Partial constructor and form-level state for a table-plan window used for reservations. The
' fields hold the editing-mode flags, layout defaults, colours and working lists that the rest of
' the form's methods read and change. The constructor stores the database access and PSQL
' connection data, sets culture-dependent input formatting and the operator label, then calls the
' room, table and occupancy loaders in a fixed order. It then builds the room buttons, picks which
' room or room-button view starts, and highlights the matching button. Finally it sets toolbar
' visibility for that mode; any exception is logged and reported in a message box instead of being
' rethrown.
Imports DorraVo
Imports Reservierung
Imports TouchscreenKeyboard
Imports System.Drawing.Printing
Imports LogException
Imports clsTransTischplan

Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Light grey-blue colour that the constructor assigns to the form's BackColor before any
    ''' layout is built.
    ''' </summary>
    Private bcolorPanelForm As System.Drawing.Color = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(239, Byte), Integer))

    'Ereignisse (Raum wurde geladen)

    'Ereignisse (Schliessungs-Signal)

    'Ereignisse (Start-Signal)

    Public Datenbank_nichtgefunden As Boolean = False

    ''' <summary>
    ''' Public flags readable and settable from outside the form; all start False, and the
    ''' constructor sets some of them itself.
    ''' </summary>
    Public Tisch_nicht_oeffnen As Boolean = False
    Public mitKellnerschloss As Boolean = False
    Public Tischplan_geaendert As Boolean = False
    Public Zimmer_grafisch_aufgebaut As Boolean = False
    Public Stammgast_grafisch_aufgebaut As Boolean = False
    Public Kultur_Schweiz As Boolean = False
    Public Zimmerauf_Tischzuordnen As Boolean = False
    Public Tischauf_Zimmer As Boolean = False

    ''' <summary>
    ''' Default geometry and font size for the room buttons, in pixels and points.
    ''' </summary>
    Private buttonHeightRaum As Integer = 55
    Private topDownRaum As Integer = 31
    Private buttonSchriftgrRaum As Integer = 10

    Private zweitenDruck As Boolean = False

    Private obRet As New Rectangle
    Private Raumnummern_eingeschraenkt As Boolean = False
    Private automatische_Tischzuordnung As Boolean = False
    Private Stammgast_alphabetisch As Boolean = False
    Private Stammgast_info As Boolean = False
    Private Uebungskellner As Boolean = False
    Private Kellner10 As Boolean = False

    Private clsTischplanpfad As New clsKassenverzeichnis
    Private clsDateibearbeiten As New clsDatei

    Private Buttons_erzeugen As Boolean = False
    Private Buttons_verschieben As Boolean = False
    Private Buttons_veraendern As Boolean = False
    Private Button_Winkel_aendern As Boolean = False
    Private lblAnlegen As Boolean = False
    Private lblVerschieben As Boolean = False
    Private lblLoeschen As Boolean = False

    Private pbAnlegen As Boolean = False
    Private pbVerschieben As Boolean = False
    Private pbLoeschen As Boolean = False
    Private pbVeraendern As Boolean = False
    Private Runden_Button_erzeugen As Boolean = False
    Private buttonVerschieben As Boolean = False
    Private buttonVeraendern As Boolean = False
    ''' <summary>
    ''' Pointer offsets start at zero.
    ''' </summary>
    Private offsetX As Integer = 0
    Private offsetY As Integer = 0
    Private buttonAussehenFlach As Boolean = False
    Private buttonLoeschen As Boolean = False
    Private raumLoeschen As Boolean = False
    Private bZusatzelement As Boolean = False

    Private AktuelleFarbe As System.Drawing.Color = System.Drawing.Color.Black
    Private AktuelleFarbe2 As System.Drawing.Color = System.Drawing.Color.Black
    Private Buttons_einfaerben As Boolean = False
    Private Buttons_einfaerben_beginnen As Boolean = False
    Private Tischnummer_eingeben As Boolean = False
    Public TischEinstellungenKopieren As Boolean = False
    Public TischKopieren As Boolean = False
    Private Tischzusammen_aufheben As Boolean = False
    Private Zimmerzuordnung_aufheben As Boolean = False
    Private Zimmerzuordnung_bleibt As Boolean = False
    Private ZweiFarbenVerwenden As Boolean = False
    Private AktuelleRaumnummer As Integer = 0
    Private Raumumbenennen As Boolean = False
    Private nurStammgaeste_anzeigen As Boolean = False
    Private POSMaximieren As Boolean = False
    Private Form_aufgebaut As Boolean = False
    Private Tisch_zusammenlegen As Boolean = False
    Private Neu_aufbauen As Boolean = False
    Private Tischkomma As Boolean = False
    Private Label_verschieben As Boolean = False
    Private Picture_verschieben As Boolean = False
    ''' <summary>
    ''' Plan extents default to an 800 by 600 area until other values are set.
    ''' </summary>
    Private maxXPosition As Integer = 800
    Private maxYPosition As Integer = 600
    Private VmaxXPosition As Integer = 800
    Private VmaxYPosition As Integer = 600
    Private panelX As Integer = 800
    Private panelY As Integer = 600
    Private intBonst As Long = 0
    Private AusserhalbdesBereichs As Boolean = False
    Private Kommatisch_sichtbar As Boolean = False
    Private Komma_vorhanden As Boolean = False
    Private Ovalbutton_exit As Boolean = False
    Private ErsteNachkommastelle As Boolean = False
    Private ZweiteNachkommastelle As Boolean = False
    Private Kommabereitsgedrueckt As Boolean = False
    Private Nummerneingabe_sperren As Boolean = False
    Private Buttonrotiert_eingetragen As Boolean = False

    ''' <summary>
    ''' Twelve panels created when the form object is constructed, before the constructor body runs.
    ''' </summary>
    Private pnl1 As New Panel
    Private pnl2 As New Panel
    Private pnl3 As New Panel
    Private pnl4 As New Panel
    Private pnl5 As New Panel
    Private pnl6 As New Panel
    Private pnl7 As New Panel
    Private pnl8 As New Panel
    Private pnl9 As New Panel
    Private pnl10 As New Panel
    Private pnl11 As New Panel
    Private pnl12 As New Panel
    Private Erster_Panel As Integer = 0
    ''' <summary>
    ''' Working lists start empty; the constructor fills alAusgewaehlteTische while parsing room
    ''' numbers and tests alBelegte_Tische after the occupancy loaders have run.
    ''' </summary>
    Private alBelegte_Tische As New ArrayList
    Private alBelegte_TischeAndere As New ArrayList
    Private alAusgewaehlteTische As New ArrayList
    Private alZimmer_Tisch As New ArrayList
    Private alZimmer_oTisch As New ArrayList
    Private alZimmer_Tischnr As New ArrayList
    Private alTische_vernachlaessigt As New ArrayList
    Private alTische_vernachlaessigt_bt As New ArrayList
    Private albereitszugeordnete_Tische As New ArrayList
    Private AktuellerPanel As New Panel
    Private alAktPanel As New ArrayList
    Private Zimmerbuttons_Anzahl As Integer = 0
    Private letzterRaumbutton_Top As Integer = 0
    Private Raumbutton_angelegt As Boolean = False
    Private AnzahlangelegterZimmer As Integer = 0
    Private alAllebelegtenTische As New ArrayList
    Private alUebungskellner As New ArrayList
    Private alPfadauslesen As New ArrayList
    Private ausListboxausgewaehlt As Boolean = False
    Private Tischnichtzusammengelegt As Boolean = False
    Private Tischdatei_erstellt As Boolean = False
    Private Zimmerbutton_angelegt As Boolean = False

    Private mitZimmergestartet As Boolean = False
    Private Tischgestaltung_nichtschliessen As Boolean = False
    Private allgemeinerFehler_aufgetreten As Boolean = False
    Private origRaumnummer As Integer = 0
    Private Zimmernrgedrueckt As Boolean = False
    ''' <summary>
    ''' Colour with ARGB components 255, 128, 128.
    ''' </summary>
    Private Farbe_fremdbelegt As Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
    Private belegterTischgastname2 As String = String.Empty
    Private aktbelegterTischpanel As Integer = 1

    Private btTischverschieben As Boolean = False
    Private btTischgestaltung As Boolean = False
    Private btRaumgestaltung As Boolean = False
    Private btZimmernrzuordnen As Boolean = False
    Private btZimmer As Boolean = False
    Private btChip As Boolean = False

    Private buttonMindestWidth As Integer = 25
    Private buttonMindestHeight As Integer = 25
    Private TischTeilungWidth As Integer = 50
    Private TischzusammenlegenVerlängerung As Integer = 25
    ''' <summary>
    ''' Two-dimensional string array with seven rows and one column.
    ''' </summary>
    Private CtlInfo(6, 0) As String

    Private bnDatenbankgesichert As Boolean = False
    ''' <summary>
    ''' Initialised from the form's location when fields are set up, then overwritten by the
    ''' constructor's position parameters.
    ''' </summary>
    Private Xpos As Integer = Me.Location.X
    Private Ypos As Integer = Me.Location.Y

    Private nextFreeTableNumberName As Integer = 0

    Public isToRefreshRes As Boolean = False
    Public isResInfoAktiv As Boolean = False
    Public isSofortResAktiv As Boolean = False
    Private isBTButtonPressed As Boolean = False
    Private isOrdercardButton As Boolean = False
    Private isTischvorgabe As Boolean = False
    Private strTischvorgabe As String = String.Empty

    ''' <summary>
    ''' Fixed layout constants; rButtonHeight and rButtonWidth default to a 45 by 45 size,
    ''' ButtonWidth and ButtonHeight to 75 by 25.
    ''' </summary>
    Private FarbAngle As Integer = 45
    Private PointBestimmung As Integer = 25
    Private VerschiebeFaktor As Integer = 68
    Private ButtonGroesseAendern As Integer = 150
    Private rButtonHeight As Integer = 45
    Private rButtonWidth As Integer = 45
    Private ButtonWidth As Integer = 75
    Private ButtonHeight As Integer = 25

    ''' <summary>
    ''' Builds the form for the given screen position and full-screen mode, using the passed PSQL
    ''' server, database name and Btrieve access object for all later loading.
    ''' </summary>
    Public Sub New(ByVal paramXPos As Integer, ByVal paramYPos As Integer, ByVal paramVollbild As Integer,
                   ByVal paramPsqlServer As String, ByVal paramPsqlDatabase As String, ByVal btrvAccess As BtrvAccessIxvaza.BtrvAccessIxvaza)
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        InitializeText()

        Dim strTilanapath = String.Empty

        Try

            ' Clears the loading flag and keeps the passed access object before any loader below
            ' uses it.
            isTischplanLaden = False
            telvevexAccess = btrvAccess

            ' Connection settings must be in place before clsSQLConnection is created and the
            ' loaders run.
            PsqlConnectionInfo.psql_Database = paramPsqlDatabase
            PsqlConnectionInfo.psql_Server = paramPsqlServer

            strTilanapath = String.Empty
            ' With strTilanapath empty, the register directory comes from GetAppDLLPath_alt;
            ' otherwise the given path is used, trimmed of leading and trailing spaces.
            If String.IsNullOrEmpty(strTilanapath) Then
                clsKassenverzeichnis.aktKassenverzeichnis = Trim(GetAppDLLPath_alt())
            Else
                clsKassenverzeichnis.aktKassenverzeichnis = Trim(strTilanapath)
            End If

            BackColor = bcolorPanelForm

            ' Replaces the values taken from Me.Location when the fields were initialised.
            Xpos = paramXPos
            Ypos = paramYPos

            ' Only the value 1 selects full screen; every other integer gives a normal window.
            If paramVollbild = 1 Then
                Me.Vollbild = True
            Else
                Me.Vollbild = False
            End If

            ' The SQL connection object is created before Kultur_auslesen and the table loaders
            ' are called.
            sqlConnTP = New clsSQLConnection

            ' Kultur_auslesen sets Kultur_Schweiz. The input box and the decimal key then use a
            ' point for Swiss formatting and a comma otherwise, so "0.00" or "0,00" appears as the
            ' starting text.
            Kultur_auslesen()
            If Kultur_Schweiz Then
                txtTischeingabe.Text = "0.00"
                btnTENK.Text = "."
            Else
                txtTischeingabe.Text = "0,00"
                btnTENK.Text = ","
            End If

            ' Bediener numerisch (Back office): Bediener 01 steht in kaketisql als 1
            aktueller_Bediener = "1"
            lblBediener.Text = "Reservierung"

            ' Font size shrinks with label length: "Reservierung" has 12 characters, fails the
            ' under-11 test and passes the under-16 test, so lblSchrift becomes 10.
            If lblBediener.Text.Length < 11 Then
                lblSchrift = 12
            ElseIf lblBediener.Text.Length < 16 Then
                lblSchrift = 10
            Else
                lblSchrift = 8
            End If

            lblBediener.Font = New Font("Arial", lblSchrift, FontStyle.Regular)
            lblBedienerbel.Font = New Font("Arial", lblSchrift, FontStyle.Regular)

            Stammgast_alphabetisch = True
            btnInfo.Visible = False

            ' Automatic room-to-table assignment is switched on here, so the condition below
            ' always calls ZimmerTischzuordnung_automatisch.
            automatische_Tischzuordnung = True

            If automatische_Tischzuordnung = True Then
                ZimmerTischzuordnung_automatisch()
            End If

            Dim aufTisch As Boolean = False
            Dim rekorr As Boolean = True
            Dim tisch As Integer = 0

            Dim Tischnummer_neu As String = ""

            ' The register directory is set again from the DLL path, and Kassen_verzeichnis takes
            ' the same path untrimmed.
            Dim aktpath As String = GetAppDLLPath_alt()
            clsKassenverzeichnis.aktKassenverzeichnis = Trim(aktpath)

            Kassen_verzeichnis = GetAppDLLPath_alt()
            ButtonDataset_erstellen(0, 4)

            ' Parses a slash-separated list of room numbers from the right. Each segment is kept
            ' only if it is numeric, at most two characters long and accepted by
            ' Raumnummer_vorhanden. For example, "3/12/7" yields 7, then 12, then 3; the leftmost
            ' segment has no slash left, so the loop exits after taking it.
            If Tischnummer_neu <> "" Then
                Dim punkt As Integer
                Dim index As Integer
                Dim Raumnr As Integer
                Dim Raumnr_vorhanden As Boolean = False

                alAusgewaehlteTische.Clear()
                ' At most 20 segments are examined; any remaining left part is ignored.
                For index = 1 To 20
                    If Tischnummer_neu.IndexOf("/") <> -1 Then
                        punkt = Tischnummer_neu.LastIndexOf("/")
                        punkt += 1
                        If IsNumeric(Tischnummer_neu.Substring(punkt)) Then
                            If Tischnummer_neu.Substring(punkt).Length <= 2 Then
                                Raumnr = CType(Tischnummer_neu.Substring(punkt), Integer)
                                If Raumnummer_vorhanden(Raumnr) Then
                                    alAusgewaehlteTische.Add(Raumnr)
                                    Raumnummern_eingeschraenkt = True
                                End If
                            End If
                        End If
                        ' punkt is moved back onto the slash, so the Substring call cuts off the
                        ' slash and the segment just read.
                        punkt -= 1
                        Tischnummer_neu = Tischnummer_neu.Substring(0, punkt)
                    Else
                        If IsNumeric(Tischnummer_neu) Then
                            If Tischnummer_neu.Length <= 2 Then
                                Raumnr = CType(Tischnummer_neu, Integer)
                                If Raumnummer_vorhanden(Raumnr) Then
                                    alAusgewaehlteTische.Add(Raumnr)
                                    Raumnummern_eingeschraenkt = True
                                End If
                            End If
                        End If
                        Exit For
                    End If
                Next
                ' Sorting puts the lowest room number first; for "3/12/7" the list becomes 3, 7,
                ' 12.
                alAusgewaehlteTische.Sort()

                ' Checks whether the current table value is one of the selected rooms; the loop
                ' reuses index as the item variable.
                For Each index In alAusgewaehlteTische
                    If index = tisch Then
                        Raumnr_vorhanden = True
                        Exit For
                    End If
                Next

                ' If the current value is not in the list, the lowest selected room is used, or 0
                ' when no segment was valid. With tisch = 0 and the list 3, 7, 12, tisch becomes
                ' 3.
                If Not Raumnr_vorhanden Then
                    If alAusgewaehlteTische.Count = 0 Then
                        tisch = 0
                    Else
                        alAusgewaehlteTische.Sort()
                        tisch = CType(alAusgewaehlteTische.Item(0), Integer)
                    End If
                End If
            Else
                ' Without a room list, rooms are not restricted.
                Raumnummern_eingeschraenkt = False
            End If

            ' Both graphic flags are set True, so the test below can't reset mitZimmergestartet,
            ' and it stays False at this point.
            Zimmer_grafisch_aufgebaut = True
            Stammgast_grafisch_aufgebaut = True
            Uebungskellner = False
            mitKellnerschloss = False
            mitZimmergestartet = False
            If Zimmer_grafisch_aufgebaut = False And Stammgast_grafisch_aufgebaut = False Then
                Me.mitZimmergestartet = False
            End If
            ' Whether a room number counts as pressed follows the room-start mode.
            Zimmernrgedrueckt = mitZimmergestartet
            allgemeinerFehler_aufgetreten = False

            ' In room-button mode the first room button is preselected. Otherwise the table value
            ' goes through Raumindex_Nummerausgeben, and its result becomes the current room.
            If Me.mitZimmergestartet Then
                Me.Aktueller_Raum = 0
                aktuellgedrueckterZimmerbutton = 1
            Else
                Me.Aktueller_Raum = tisch
                Aktueller_Raum = Raumindex_Nummerausgeben(Aktueller_Raum)
                aktuellgedrueckterZimmerbutton = 0
            End If

            ' The chosen room is passed on and also kept in GleicherRaum before any data is
            ' loaded.
            Raumnummer_uebergeben(Aktueller_Raum)
            GleicherRaum = Aktueller_Raum

            ' Practice waiters and occupied tables are read before Tischplan_laden, so the plan is
            ' built with the occupancy data already present.
            Uebungskellner_einlesen()
            BelegteTische_einlesen()
            BelegteTischeoriginal_einlesen()

            Tischplan_laden()

            ' Room buttons are created after the plan has loaded; this call is where
            ' Raumbutton_angelegt, Zimmerbutton_angelegt and AnzahlZimmer_gesamt are checked next.
            Zimmerbuttons_erzeugen()

            ' A preselected room button beyond the total count falls back to the first one.
            If aktuellgedrueckterZimmerbutton > AnzahlZimmer_gesamt Then
                aktuellgedrueckterZimmerbutton = 1
            End If

            'Erneut geändert am 15.05.08
            If Raumbutton_angelegt = False Then
                ' When no room button was created, the form starts in room-button mode if such
                ' buttons exist, defaulting to button 1 and reading its panel, or otherwise with
                ' no pressed button.
                If Zimmerbutton_angelegt = False Then
                    aktuellgedrueckterZimmerbutton = 0
                Else
                    If aktuellgedrueckterZimmerbutton = 0 Then
                        Aktueller_Raum = 0
                        aktuellgedrueckterZimmerbutton = 1
                    End If
                    mitZimmergestartet = True
                    Panel_auslesen(aktuellgedrueckterZimmerbutton)
                    btnHauptraum.Visible = True
                End If
            Else
                ' A room index still at 0 is recomputed from the table value through the same
                ' mapping as above.
                If Me.Aktueller_Raum = 0 Then
                    Aktueller_Raum = tisch
                    Aktueller_Raum = Raumindex_Nummerausgeben(Aktueller_Raum)
                End If

                ' Without room buttons, room-button mode and the pressed state are switched off so
                ' that the view below stays on rooms.
                If Zimmerbutton_angelegt = False Then
                    mitZimmergestartet = False
                    Zimmernrgedrueckt = False
                End If

                ' The panel is read only when room-button mode is active and room buttons exist;
                ' in every other case the pressed-button index is 0.
                If mitZimmergestartet = False Then
                    aktuellgedrueckterZimmerbutton = 0
                Else
                    If Zimmerbutton_angelegt = False Then
                        aktuellgedrueckterZimmerbutton = 0
                    Else
                        Panel_auslesen(aktuellgedrueckterZimmerbutton)
                    End If
                End If
            End If

            ' Pseudotische_auslesen is called only when the occupancy loaders found at least one
            ' occupied table.
            If alBelegte_Tische.Count <> 0 Then
                Pseudotische_auslesen()
            End If

            ' The number to highlight is the room index in room mode and the pressed button index
            ' in room-button mode.
            If mitZimmergestartet = False Then
                aktuelleZimmerbuttonnummer = Aktueller_Raum
            Else
                aktuelleZimmerbuttonnummer = aktuellgedrueckterZimmerbutton
            End If

            Dim ctrl As Control
            Dim zimmerabk As String
            ' The name prefix picks which group of buttons is searched: "zimZ" for room buttons,
            ' "Raum" for rooms.
            If mitZimmergestartet Then
                zimmerabk = "zimZ"
                Zimmernrgedrueckt = True
            Else
                zimmerabk = "Raum"
            End If
            For Each ctrl In Controls
                ' Only controls placed directly on the form are searched. Matching buttons need
                ' a Tag that CInt can convert.
                If TypeOf ctrl Is Button AndAlso ctrl.Name.StartsWith(zimmerabk, StringComparison.Ordinal) Then
                    ' With number 0, the button whose Tag is 1 is highlighted, and origRaumnummer
                    ' records 1.
                    If aktuelleZimmerbuttonnummer = 0 Then
                        '' Nummer =1 der Buttons wegnehmen
                        If CInt(ctrl.Tag) = 1 Then
                            'Neu - am 21.05.08
                            'Die zweite 1 weisst den Button als gedrückt aus
                            origRaumBackcolor = ctrl.BackColor
                            origRaumForecolor = ctrl.ForeColor
                            origRaumnummer = 1
                            ' White background and black text mark the pressed button; its
                            ' previous colours stay in origRaumBackcolor and origRaumForecolor.
                            ctrl.BackColor = Color.White
                            ctrl.ForeColor = Color.Black
                        End If
                    Else
                        ' Otherwise the button whose Tag equals the chosen number is highlighted,
                        ' and that number is recorded.
                        If CInt(ctrl.Tag) = aktuelleZimmerbuttonnummer Then
                            origRaumBackcolor = ctrl.BackColor
                            origRaumForecolor = ctrl.ForeColor
                            origRaumnummer = aktuelleZimmerbuttonnummer
                            ctrl.BackColor = Color.White
                            ctrl.ForeColor = Color.Black
                        End If
                    End If
                End If
            Next

            ' aufTisch is a local that starts False. When it is True, the occupied-table handler
            ' is called directly with a plain Object as sender and event args left unassigned.
            If aufTisch Then
                Dim neuSender As Object = New Object
                Dim neuMouseEventArgs As System.Windows.Forms.MouseEventArgs
                Call belegteTische_Mousedown(neuSender, neuMouseEventArgs)
            End If
            ' Table design, room design and room buttons are always shown, and their matching bt
            ' flags are set True.
            btnTischgestaltung.Visible = True
            btTischgestaltung = True
            btnRaumgestaltung.Visible = True
            btRaumgestaltung = True
            btnZimmer.Visible = True
            btZimmer = True

            btnZ.Text = "Zimmer"
            btnZ.Enabled = True

            ' rekorr is True here, so the chip and "Re-Korr" buttons are hidden and the screenshot
            ' buttons shown; the Else branch does the reverse and takes btChip from bnRekorr.
            If rekorr Then
                btnChip.Visible = False
                btChip = False
                btnC.Visible = False

                btnScreenshot.Visible = True
                btnS.Visible = True

            Else
                btnChip.Visible = True
                btChip = bnRekorr
                btnC.Visible = True
                btnC.Text = "Re-Korr"
                btnC.Enabled = True

                btnScreenshot.Visible = False
                btnS.Visible = False

            End If

            btnVerschieben.Visible = True
            btTischverschieben = True
            btnAufheben.Visible = True
            btnZizu.Visible = True
            btnSgzu.Visible = True
            ' With automatic assignment on, manual room-number assignment is flagged off.
            If automatische_Tischzuordnung Then
                btZimmernrzuordnen = False
            Else
                btZimmernrzuordnen = True
            End If
            btnZizuaufheben.Visible = False

            ' The exit button is hidden only when the waiter lock is active.
            If mitKellnerschloss = True Then
                btnBeenden.Visible = False
            Else
                btnBeenden.Visible = True
            End If

            ' Operator "10" loses the number pad and the C, K and Z keys, which get blank text and
            ' are disabled; the operator was set to "1" above, so Kellner10 ends up False here.
            If aktueller_Bediener = "10" Then
                btnZiffernblock.Visible = False

                btnC.Text = ""
                btnC.Enabled = False
                btnK.Text = ""
                btnK.Enabled = False
                btnZ.Text = ""
                btnZ.Enabled = False

                Kellner10 = True
            Else
                Kellner10 = False
            End If

            ' In room-button or table mode, the table editing buttons and the list view are
            ' hidden.
            If aufTisch Or mitZimmergestartet Then
                btnVerschieben.Visible = False
                btnAufheben.Visible = False
                pnListView.Visible = False
                btnZizu.Visible = False
                btnSgzu.Visible = False
                If mitZimmergestartet Then
                    ' Centres btnInfo over the span starting one button width plus 5 scaled pixels
                    ' left of btnZizu and two widths plus 1 scaled pixel wide. With btnZizu.Left
                    ' 500, width 80, factor 1 and btnInfo width 80: the start is 415, (161 - 80) /
                    ' 2 = 40.5 rounds to 40, so btnInfo.Left becomes 455.
                    btnInfo.Left = (btnZizu.Left - btnZizu.Width - CType(5 * FaktorAufloesungX, Integer)) + CType((btnZizu.Width + btnZizu.Width + CType(1 * FaktorAufloesungX, Integer) - btnInfo.Width) / 2, Integer)
                    btnInfo.Top = btnZizu.Top
                    btnInfo.Visible = True
                End If
            End If
            ' With automatic assignment, the manual room and regular-guest assignment buttons stay
            ' hidden in every mode.
            If automatische_Tischzuordnung Then
                btnZizu.Visible = False
                btnSgzu.Visible = False

            End If

        Catch ex As Exception
            ' Any failure during construction is logged with code "000" and reported to the user
            ' rather than thrown out of the constructor.
            Dim neuLogException As New clsLogException(ex, "000")
            ' Datenbank_nichtgefunden chooses the translated message. In the other case,
            ' allgemeinerFehler_aufgetreten is also set, so callers can tell the form did not
            ' finish building.
            If Datenbank_nichtgefunden Then
                Dim oMessageboxX As New frmMessagebox(clsTrans.TransText(1500) + ex.Message + "!", "Tischplananmeldung", 2, 1)
                oMessageboxX.ShowDialog()

            Else
                Dim oMessagebox As New frmMessagebox(clsTrans.TransText(1501) + ex.Message + "!", clsTrans.TransText(1058).Trim, 2, 1)
                oMessagebox.ShowDialog()
                allgemeinerFehler_aufgetreten = True

            End If
        End Try
    End Sub

End Class
