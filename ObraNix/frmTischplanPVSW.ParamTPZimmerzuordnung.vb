' Form logic for the table plan that reads connection settings from a key file, tracks the
' selected room button and maps tables to rooms in both directions. Most lookups scan form-level
' DataTables filled through ButtonDataset_erstellen, whose numeric code picks the data set, so
' several methods refresh the table first and then search it. ZimmerTischzuordnung_automatisch
' rebuilds the table-to-room table from checked-in rooms. The form events handle the status timer,
' the table number input, startup errors and a warning while buttons are being created.
Imports System.Media
Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Imports BtrvAccessIxvaza.clsBtrvAccess
Imports BtrvAccessIxvaza.FM
Imports Reservierung.Reservation
Imports Reservierung.frmSuchergebnisse
Imports Ordercard.clsButtonHandler
Imports System.Data.SqlTypes
Imports Pervasive.Data.SqlClient
Imports Pervasive.Data.CommonTypes

Imports LogException
Imports clsTransTischplan

Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form
#Region " Vom Windows Form Designer generierter Code "

#End Region

    ''' <summary>
    ''' Scans ParamTP.ini next to the application DLL line by line and returns the text after the
    ''' key chosen by Wert: "S" for SQLSERVER=, "U" for SQLUSER=, "P" for SQLPW= and "V" for AV=.
    ''' The first matching line wins, so "SQLSERVER=HOST1" yields "HOST1". If the key is absent or
    ''' Wert is another letter, the function result is never assigned and Nothing is returned.
    ''' </summary>
    Private Function Servername_ParamTPauslesen(ByVal Wert As String) As String
        Dim sInput As String
        Dim ParamTP As String = "ParamTP.ini"

        Dim ParamTPPfad As String = GetAppDLLPath_alt() & "\" & ParamTP

        Dim IOStream As System.IO.StreamReader
        If System.IO.File.Exists(ParamTPPfad) Then
            ' Encoding.Default reads the file with the system ANSI code page, not UTF-8.
            IOStream = New System.IO.StreamReader(New System.IO.FileStream(ParamTPPfad, System.IO.FileMode.Open), System.Text.Encoding.Default)

            IOStream.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)
            Do While IOStream.Peek() > -1

                sInput = IOStream.ReadLine()
                If Wert = "S" Then
                    If sInput.StartsWith("SQLSERVER=") Then
                        Servername_ParamTPauslesen = sInput.Substring(10)
                        Exit Do
                    End If
                ElseIf Wert = "U" Then
                    If sInput.StartsWith("SQLUSER=") Then
                        Servername_ParamTPauslesen = sInput.Substring(8)
                        Exit Do
                    End If
                ElseIf Wert = "P" Then
                    If sInput.StartsWith("SQLPW=") Then
                        Servername_ParamTPauslesen = sInput.Substring(6)
                        Exit Do
                    End If
                ElseIf Wert = "V" Then
                    If sInput.StartsWith("AV=") Then
                        Servername_ParamTPauslesen = sInput.Substring(3)
                        Exit Do
                    End If
                End If
            Loop
            IOStream.Close()
            Return Servername_ParamTPauslesen
        Else
            ' Without the file a message box is shown and the literal "Fehler" is returned, so
            ' callers must treat that string as an error marker rather than a setting.
            Dim _frmMessagebox As New frmMessagebox(clsTrans.TransText(1529), clsTrans.TransText(1524), 2, 1)
            _frmMessagebox.ShowDialog()
            Servername_ParamTPauslesen = "Fehler"
            Return Servername_ParamTPauslesen
        End If
    End Function
    ''' <summary>
    ''' Returns True as soon as a row's trimmed RaumIndex, converted with CInt, equals rNummer. With
    ''' an empty dtRaumAuslesen the loop never runs and the default False is returned.
    ''' </summary>
    Private Function Raumnummer_vorhanden(ByVal rNummer As Integer) As Boolean
        For Each cRow In dtRaumAuslesen.Rows
            If rNummer = CInt(Trim(cRow.Item("RaumIndex"))) Then
                Raumnummer_vorhanden = True
                Exit For
            Else
                Raumnummer_vorhanden = False
            End If
        Next
    End Function
    ''' <summary>
    ''' Sets Kultur_Schweiz only for the three Swiss cultures de-CH, fr-CH and it-CH. The name is
    ''' upper-cased before comparing, so "de-CH" becomes "DE-CH" and matches, while "de-DE" or
    ''' "fr-FR" give False.
    ''' </summary>
    Private Sub Kultur_auslesen()
        Dim info As System.Threading.Thread
        Dim acst As String

        info = System.Threading.Thread.CurrentThread
        acst = info.CurrentCulture.ToString

        If UCase(acst) = "DE-CH" Or UCase(acst) = "FR-CH" Or UCase(acst) = "IT-CH" Then
            Kultur_Schweiz = True
        Else
            Kultur_Schweiz = False
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the current room: room buttons are disabled first when room numbers are restricted,
    ''' the data set is loaded with code 4 for Aktueller_Raum, and CreateRaum redraws it.
    ''' </summary>
    Private Sub Raum_neuaufbauen()
        If Raumnummern_eingeschraenkt Then
            Zimmer_disablen()
        End If
        ButtonDataset_erstellen(Aktueller_Raum, 4)
        CreateRaum(True)
        ' After the redraw, the room button whose Tag equals origRaumnummer is painted white on
        ' black as the selection mark. Raumbutton_weiss later tests for exactly this color pair.
        For Each cControl As Control In Me.Controls
            If TypeOf (cControl) Is Button Then
                If cControl.Name.StartsWith("Raum", StringComparison.Ordinal) AndAlso CInt(cControl.Tag) = origRaumnummer Then
                    cControl.ForeColor = Color.Black
                    cControl.BackColor = Color.White
                    Exit For
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Counts buttons whose names begin with "Raum". The Substring(0, 4) needs at least four
    ''' characters, which is why shorter names are skipped first.
    ''' </summary>
    Private Function Raumbuttons_zaehlen() As Integer
        Dim Zaehler As Integer = 0
        Dim sName As String
        For Each cControl As Control In Me.Controls
            If TypeOf (cControl) Is Button Then
                ' Unnamed and short-named buttons are skipped before the prefix check.
                If cControl.Name.Length < 4 Then Continue For
                sName = cControl.Name.Substring(0, 4)
                If sName = "Raum" Then
                    Zaehler += 1
                End If
            End If
        Next
        Return Zaehler
    End Function
    ''' <summary>
    ''' Reports whether any room button carries the selection colors, white background with black
    ''' text, as set by Raum_neuaufbauen. The first hit ends the search.
    ''' </summary>
    Private Function Raumbutton_weiss() As Boolean
        Dim Zaehler As Integer = 0
        Dim sName As String
        Dim Raum_weiss As Boolean = False
        For Each cControl As Control In Me.Controls
            If TypeOf (cControl) Is Button Then
                If cControl.Name.Length < 4 Then Continue For
                sName = cControl.Name.Substring(0, 4)
                If sName = "Raum" Then
                    If cControl.BackColor.Equals(Color.White) And cControl.ForeColor.Equals(Color.Black) Then
                        Raum_weiss = True
                        Exit For
                    End If
                End If
            End If
        Next
        Return Raum_weiss
    End Function
    ''' <summary>
    ''' Maps the listbox selection to the same position in alZimmer_oTisch by counting entries until
    ''' the index is reached. Returns 0 when nothing is selected, the list is empty, or the index
    ''' lies past the list's end.
    ''' </summary>
    Public Function ausgewaehlte_Zimmerzuordnung() As Long
        Dim i As Integer
        Dim str As String
        Dim Zaehler As Integer = 0
        i = lstbZimmerzuordnung.SelectedIndex
        If i = -1 Then
            ausgewaehlte_Zimmerzuordnung = 0
        Else
            If alZimmer_oTisch.Count <> 0 Then

                For Each str In alZimmer_oTisch
                    If Zaehler = i Then
                        ' The entry is converted through CDbl before CLng, so text such as "12.0"
                        ' becomes 12. CLng rounds half to even, so "12.5" gives 12.
                        ausgewaehlte_Zimmerzuordnung = CLng(CDbl(Trim(str)))
                        Exit For
                    Else
                        Zaehler += 1
                    End If
                Next
            Else
                ausgewaehlte_Zimmerzuordnung = 0
            End If
        End If

    End Function
    ''' <summary>
    ''' Returns True if any assignment row shares either the table number or the room number.
    ''' Tischauf_Zimmer records which one matched: True when the table matched, even if the room
    ''' matched as well, and False when only the room matched. Only the first matching row is
    ''' considered.
    ''' </summary>
    Public Function Zimmer_Tisch_zugeordnet(ByVal zTinr As Long, ByVal zZinr As Long) As Boolean
        Dim iTisch As Long
        Dim iZimmer As Long
        Zimmer_Tisch_zugeordnet = False
        ButtonDataset_erstellen(0, 12) 'Zimmerzuordnungsdaten auflisten
        If ZimmerzuordnungDT.Rows.Count = 0 Then
            Zimmer_Tisch_zugeordnet = False
            Exit Function
        End If

        For Each cRow In ZimmerzuordnungDT.Rows
            ' The trimmed text is converted implicitly to Long. A value that is not numeric throws
            ' here instead of being skipped.
            iTisch = Trim(cRow.Item("Tischnummer"))
            iZimmer = Trim(cRow.Item("Zimmernummer"))

            If iTisch = zTinr Or iZimmer = zZinr Then
                Zimmer_Tisch_zugeordnet = True
                If iTisch = zTinr Then
                    Tischauf_Zimmer = True
                Else
                    Tischauf_Zimmer = False
                End If
                Exit Function
            End If
        Next
        Exit Function

    End Function
    ''' <summary>
    ''' Reloads the room listbox for the current selection index, which is -1 when nothing is
    ''' selected.
    ''' </summary>
    Public Sub lstZimmer_neu()
        ZimmerListbox_auslesen(lstbZimmerzuordnung.SelectedIndex)
    End Sub
    ''' <summary>
    ''' Returns the room for table Tinr from the first matching row, or 0 if there is none. Unlike
    ''' Zimmernr_Tischauslesen it does not reload ZimmerzuordnungDT, so it depends on the table's
    ''' current contents. A result of 0 cannot be told apart from a stored room 0.
    ''' </summary>
    Public Function Tischnr_Zimmerauslesen(ByVal Tinr As Long) As Long
        Dim iTisch As Long
        Dim iZimmer As Long

        Tischnr_Zimmerauslesen = 0
        If ZimmerzuordnungDT.Rows.Count = 0 Then
            Tischnr_Zimmerauslesen = 0
            Exit Function
        End If

        For Each zRow As DataRow In ZimmerzuordnungDT.Rows
            iTisch = Trim(zRow.Item("Tischnummer"))
            iZimmer = Trim(zRow.Item("Zimmernummer"))

            If iTisch = Tinr Then
                Tischnr_Zimmerauslesen = iZimmer
                Exit Function
            End If
        Next
        Exit Function
    End Function
    ''' <summary>
    ''' Reverse lookup: it refreshes the assignment data with code 12, then returns the table of the
    ''' first row whose room equals Zinr, or 0 if no row matches.
    ''' </summary>
    Public Function Zimmernr_Tischauslesen(ByVal Zinr As Long) As Long
        Dim iTisch As Long
        Dim iZimmer As Long

        Zimmernr_Tischauslesen = 0
        ButtonDataset_erstellen(0, 12) 'Zimmerzuordnungsdaten auflisten
        If ZimmerzuordnungDT.Rows.Count = 0 Then
            Zimmernr_Tischauslesen = 0
            Exit Function
        End If

        For Each zRow As DataRow In ZimmerzuordnungDT.Rows
            iTisch = Trim(zRow.Item("Tischnummer"))
            iZimmer = Trim(zRow.Item("Zimmernummer"))

            If iZimmer = Zinr Then
                Zimmernr_Tischauslesen = iTisch
                Exit Function
            End If
        Next
        Exit Function
    End Function

    ''' <summary>
    ''' Returns the trimmed Tischnummer of the first dtAllgemein row whose ButtonTag equals bTag.
    ''' With no match the result is never assigned, so Nothing is returned. Tischnummer_Tagauslesen
    ''' performs the inverse lookup.
    ''' </summary>
    Public Function ButtonTag_Bezeichnungauslesen(ByVal bTag As String) As String

        Dim i As Integer = dtAllgemein.Rows.Count
        For Each myrow As DataRow In dtAllgemein.Rows
            If bTag = Trim(myrow.Item("ButtonTag")) Then
                ButtonTag_Bezeichnungauslesen = Trim(myrow.Item("Tischnummer"))
                Exit Function
            End If
        Next

    End Function
    ''' <summary>
    ''' Inverse of ButtonTag_Bezeichnungauslesen: it finds the button tag for a table caption, and
    ''' also returns Nothing when no row matches.
    ''' </summary>
    Public Function Tischnummer_Tagauslesen(ByVal bNr As String) As String

        For Each myrow As DataRow In dtAllgemein.Rows
            If bNr = Trim(myrow.Item("Tischnummer")) Then
                Tischnummer_Tagauslesen = Trim(myrow.Item("ButtonTag"))
                Exit Function
            End If
        Next

    End Function
    ''' <summary>
    ''' Looks up the occupant name for ziNr, first among checked-in rooms and then among regular
    ''' guests. The result is cut at the first comma, so "Name, Vorname" yields "Name". The sentinel
    ''' "keindsvorhanden" means neither table had a match, while "" means a row matched but its name
    ''' was DBNull.
    ''' </summary>
    Private Function Tischbelegung_Nameauslesen( _
     ByVal ziNr As Long) As String

        Dim getTischName As String = "keindsvorhanden"
        Dim IndScharf As Integer
        Dim nRow As DataRow

        For Each nRow In eingecheckteZimmerDT.Rows
            If Not ziNr = CLng(Trim(nRow.Item("ziZinr"))) Then
            Else
                If IsDBNull(nRow.Item("ziName")) Then
                    getTischName = ""
                Else
                    getTischName = Trim(nRow.Item("ziName"))
                End If
                IndScharf = getTischName.IndexOf(",")
                'String am Komma abschneiden
                If Not IndScharf = -1 Then
                    getTischName = getTischName.Substring(0, IndScharf)
                End If
                Return (getTischName)

            End If
        Next

        'Schnittstellenänderung, sind alles Objekte, die in gleicher Weis en Nameauszulesen sind, aber auf Gruppentisch
        For Each nRow In StammgaesteDT.Rows
            ' Regular guests are keyed by gasqltinrka, which is compared with ziNr times 100, so
            ' ziNr 12 matches a row holding 1200.
            If Not ziNr * 100 = CLng(Trim(nRow.Item("gasqltinrka"))) Then
            Else
                If IsDBNull(nRow.Item("gasqlnachname")) Then
                    getTischName = ""
                Else
                    getTischName = Trim(nRow.Item("gasqlnachname"))
                End If
                IndScharf = getTischName.IndexOf(",")
                'String am Komma abschneiden
                If Not IndScharf = -1 Then
                    getTischName = getTischName.Substring(0, IndScharf)
                End If
                Return (getTischName)

            End If
        Next

        Return (getTischName)

    End Function

    ''' <summary>
    ''' Same two-stage search as Tischbelegung_Nameauslesen, but the name is not cut at a comma. A
    ''' prefix shows where the match came from: "Z" for checked-in rooms and "S" for regular guests.
    ''' A DBNull name gives "Zkeindsvorhanden" or "Skeindsvorhanden", and no match at all gives
    ''' plain "keindsvorhanden".
    ''' </summary>
    Private Function Tischbelegung_Nameauslesen_spez( _
             ByVal ziNr As Long) As String

        Dim getTischName As String = "keindsvorhanden"
        Dim nRow As DataRow

        For Each nRow In eingecheckteZimmerDT.Rows
            If Not ziNr = CLng(Trim(nRow.Item("ziZinr"))) Then
            Else
                If IsDBNull(nRow.Item("ziName")) Then
                    getTischName = "Zkeindsvorhanden"
                Else
                    getTischName = Trim(nRow.Item("ziName"))
                    getTischName = "Z" + getTischName
                End If
                Return (getTischName)
            End If
        Next

        'Schnittstellenänderung, sind alles Objekte, die in gleicher Weis en Nameauszulesen sind, aber auf Gruppentisch
        For Each nRow In StammgaesteDT.Rows
            If Not ziNr * 100 = CLng(Trim(nRow.Item("gasqltinrka"))) Then
            Else
                If IsDBNull(nRow.Item("gasqlnachname")) Then
                    getTischName = "Skeindsvorhanden"
                Else
                    getTischName = Trim(nRow.Item("gasqlnachname"))
                    getTischName = "S" + getTischName
                End If
                Return (getTischName)

            End If
        Next

        Return (getTischName)

    End Function

    ''' <summary>
    ''' Removes the table-to-room assignment for every table control on the room's panel. Plain
    ''' buttons tagged "Butt…" are handled only when their caption contains "/", the combined
    ''' room/table label. Oval buttons tagged "Butt…" are always handled. The tag is first
    ''' translated into its table caption through dtAllgemein.
    ''' </summary>
    Private Sub Raum_ZimmerTischloeschen(ByVal bTag As Integer)

        Dim actPnl As Panel
        Dim bTisdi, bTisdiCaption As String

        'Panel, welches für die einzelnen Räume immer gleich ist
        actPnl = aktPanel(bTag)

        For Each cControl As Control In actPnl.Controls
            If TypeOf (cControl) Is Button Then
                If Trim(cControl.Tag).StartsWith("Butt") Then
                    'einzige Möglichkeit bei EG
                    'Raummodelle
                    'Tischnummer auslesen, wenn Bezeichnung ein "Zimmer/Tischnummer"-Kriterium aufweist
                    If cControl.Text.IndexOf("/") <> -1 Then
                        bTisdiCaption = ButtonTag_Bezeichnungauslesen(Trim(CStr(cControl.Tag)))
                        TischZimmerzugehoerigkeit_loeschen(Trim(bTisdiCaption))
                    End If
                End If
            ElseIf TypeOf (cControl) Is OvalButton Then
                If Trim(cControl.Tag).StartsWith("Butt") Then
                    bTisdiCaption = ButtonTag_Bezeichnungauslesen(Trim(CStr(cControl.Tag)))
                    TischZimmerzugehoerigkeit_loeschen(Trim(bTisdiCaption))
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Resets both assignment buttons to one shared background color.
    ''' </summary>
    Private Sub Zuordnungsbuttons_zurueckstellen()
        btnZizu.BackColor = Color.FromArgb(0, 78, 152)
        btnSgzu.BackColor = Color.FromArgb(0, 78, 152)

    End Sub
    ''' <summary>
    ''' Moves every PictureBox on the active panel to the back of the z-order, so buttons on the
    ''' same panel are drawn on top of the background images.
    ''' </summary>
    Private Sub Bitmap_sendback()

        Dim actPnl As New Panel

        actPnl = aktPanel()

        For Each cControl As Control In actPnl.Controls
            If TypeOf (cControl) Is PictureBox Then
                cControl.SendToBack()

            End If
        Next
    End Sub
    ''' <summary>
    ''' Counts form controls whose names start with "paBT" and then subtracts one. Five such panels
    ''' therefore give 4, and none at all gives -1.
    ''' </summary>
    Private Function Anzahl_belegteTischpanels() As Integer
        Dim TischpanelZaehler As Integer = 0

        For Each cControl As Control In Me.Controls

            If IsNothing(cControl) Then
            Else
                If cControl.Name.StartsWith("paBT", StringComparison.Ordinal) Then
                    TischpanelZaehler += 1
                End If
            End If
        Next
        'negative Zählvariante zum Tischpanel mit Title der Spalte
        TischpanelZaehler -= 1
        Anzahl_belegteTischpanels = TischpanelZaehler

    End Function
    ''' <summary>
    ''' Hides or restores the main buttons while the occupied-tables view is open. On hiding,
    ''' bScreen records whether the screenshot button was visible. On restoring, only that button
    ''' comes back, otherwise the chip button returns according to btChip. btnZimmer is restored
    ''' according to btZimmer rather than to Wert.
    ''' </summary>
    Private Sub belTische_Aufruf(ByVal Wert As Boolean)
        'wie die Belegungsdetails bei Raumtischen
        If Wert = False Then
            btnZimmer.Visible = Wert
            btnKartei.Visible = Wert
            btnFunktionen.Visible = Wert
            lblBediener.Visible = Wert

            If btnScreenshot.Visible = True Then
                bScreen = True
                btnScreenshot.Visible = False
            Else
                bScreen = False
                btnChip.Visible = False
            End If

        Else
            btnZimmer.Visible = btZimmer
            btnKartei.Visible = Wert
            btnFunktionen.Visible = Wert
            lblBediener.Visible = Wert

            If bScreen Then
                btnScreenshot.Visible = True
            Else
                btnChip.Visible = btChip
            End If

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the whole table-to-room table: all existing rows are deleted, and then each
    ''' checked-in room with a nonzero table is saved. Only the first room per table is kept, so
    ''' rooms 101→5, 102→5 and 103→7 produce the assignments 5→101 and 7→103.
    ''' </summary>
    Private Sub ZimmerTischzuordnung_automatisch()

        Dim TischPOL As Long
        Dim sqlDelete As String
        Dim cmdDel As PsqlCommand
        Dim zRow As DataRow
        Dim paramtypeDel As PsqlParameter
        Dim found As Boolean

        ButtonDataset_erstellen(0, 16) 'Zimmerzuordnungsdaten auflisten

        'vor auto. Tisch-Zimmer-zuordnung sollen alle Zuordnungssätze gelöscht  und neue angelegt  werden
        sqlDelete = "DELETE FROM Zimmerzuordnung " & "WHERE Tischnummer = ?"
        cmdDel = New PsqlCommand(sqlDelete, connButtonTP)

        ' Deleted rows no longer have a current version, so the key parameter has to read the
        ' Original value of Tischnummer for the DELETE to find its row.
        paramtypeDel = cmdDel.Parameters.Add("@p1", CType(3, PsqlDbType), 8, "Tischnummer")
        found = False
        paramtypeDel.SourceVersion = DataRowVersion.Original

        'Löschstatement unten zuweisen
        ZimmerzuordnungDA.DeleteCommand = cmdDel

        'Lösche die Row 
        For Each zRow In ZimmerzuordnungDT.Rows
            zRow.Delete()
        Next
        'Aktualisiere die Basis
        Try
            ' Update sends one DELETE for each row marked as deleted. If it fails, the error is
            ' logged and shown, and the rebuild still continues with the inserts below.
            ZimmerzuordnungDA.Update(ZimmerzuordnungDT)
        Catch ex As Exception
            Dim logEintrag As clsLogException = New clsLogException(ex, WSNR)
            Dim _frmMessagebox As New frmMessagebox(clsTrans.TransText(1521) & ex.Message & "", clsTrans.TransText(1058).Trim, 2, 1)
            _frmMessagebox.ShowDialog()
        End Try

        ' Tables already saved during this run are collected here so later rooms on the same table
        ' are skipped.
        albereitszugeordnete_Tische.Clear()

        Dim TischNr As Long
        Dim Zimmernr As Long
        Dim zimmerzugeordnet As Boolean

        For Each zRow In eingecheckteZimmerDT.Rows
            zimmerzugeordnet = False

            If IsDBNull(zRow.Item("ziTinr")) Then
            Else
                If Not CLng(zRow.Item("ziTinr")) = 0 Then
                    TischNr = zRow.Item("ziTinr")
                    Zimmernr = zRow.Item("ziZinr")

                    'hinzfügen
                    If albereitszugeordnete_Tische.Count = 0 Then
                        albereitszugeordnete_Tische.Add(TischNr)
                        zimmerzugeordnet = False
                    Else
                        For Each TischPOL In albereitszugeordnete_Tische
                            If TischPOL = TischNr Then
                                zimmerzugeordnet = True
                                Exit For
                            End If
                        Next
                    End If

                    If Not zimmerzugeordnet Then
                        'hinzufügen in Liste
                        albereitszugeordnete_Tische.Add(TischNr)
                        NeueZimmerzuordnung_speichern(TischNr, Zimmernr)
                    End If
                End If
            End If
        Next


    End Sub

    ''' <summary>
    ''' The timer for occupied tables keeps running only if the waiter lock is active, no table
    ''' panel is shown, the database was not just saved and the plan is unchanged. In every other
    ''' case it is stopped while the form is active.
    ''' </summary>
    Private Sub frmTischplan_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated

        If mitKellnerschloss And Not pnlTisch.Visible And Not bnDatenbankgesichert And Not Tischplan_geaendert Then
            'Kellnerschloss vorhanden und kein Tisch angezeigt -> Timer nicht anhalten
        Else
            timerBelegteTische.Enabled = False
        End If

        ' A preset table number is filled in and fully selected, so the next keystroke replaces
        ' it.
        If isTischvorgabe Then
            txtTischeingabe.Text = strTischvorgabe
            txtTischeingabe.Focus()
            txtTischeingabe.SelectionStart = 0
            txtTischeingabe.Select(0, txtTischeingabe.Text.Length)
        Else
            txtTischeingabe.Focus()
        End If
    End Sub
    ''' <summary>
    ''' The original position of pnlRaum is stored for later restoring. If the database was missing
    ''' or an error occurred earlier, "Fehler" is passed on as the table number, the flag is reset
    ''' and the form closes.
    ''' </summary>
    Private Sub frmTischplan_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        pnlRaumL = pnlRaum.Left
        pnlRaumT = pnlRaum.Top
        If Me.Datenbank_nichtgefunden Or allgemeinerFehler_aufgetreten Then
            Me.Tischnummer_uebergeben("Fehler")
            Me.Datenbank_nichtgefunden = False
            Me.Close()
        End If

        txtTischeingabe.Focus()
    End Sub
    ''' <summary>
    ''' While round or normal buttons are being created, a mouse release on the form repaints it and
    ''' shows a warning message.
    ''' </summary>
    Private Sub frmTischplan_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If Runden_Button_erzeugen Or Buttons_erzeugen Then
            Me.Refresh()
            Dim _frmMessagebox As New frmMessagebox(clsTrans.TransText(1530), clsTrans.TransText(1531), 3, 1)
            _frmMessagebox.ShowDialog()
        End If

    End Sub

End Class
