' Handles the table plan's mouse events. It builds a grid of numbered buttons and reacts to room
' and area buttons. A release on a numbered or room button hands a table number, and for rooms a
' billing carrier, to Tischnummer_uebergeben and Rechnungstraeger_uebergeben, then closes the
' form. Picture boxes and labels are edited through shared mode flags (pbLoeschen, pbVerschieben,
' pbVeraendern, lblLoeschen, lblVerschieben). MouseDown captures the grab point and starting size
' in MoveX/MoveY and bWidth/bHeight, MouseMove applies them, and MouseUp clamps the control to
' maxXPosition/maxYPosition and saves it by its Tag name. Room selection keeps the previous room's
' number and colors in the origRaum fields so they can be restored on the next press.
Imports System
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Image
Imports System.Drawing.Graphics
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports Pervasive.Data.SqlClient
Imports LogException
Imports Ordercard
Imports CYNENOR.IFSqlNet
Imports TouchscreenKeyboard
Imports reservierung
Imports BtrvAccessIxvaza
Imports clsTransTischplan
Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates buttons numbered 1 to Anzahl on aktPanel in a grid Spalte wide and at most Zeile
    ''' rows high. Each button is zButtonWidth by zButtonHeight, with Abstand pixels between them.
    ''' The number goes into Tag, and each button is wired to ZButton_MouseDown and
    ''' Belegtertischbutton_MouseUp. Numbers above Zeile*Spalte get no button, and Zeile 0 creates
    ''' nothing.
    ''' </summary>
    Private Sub Belegtetischbuttons_anlegen(ByVal Anzahl As Integer, ByVal Abstand As Integer, ByVal Zeile As Integer, ByVal Spalte As Integer, ByVal aktPanel As System.Windows.Forms.Panel)
        Dim b As System.Windows.Forms.Button
        Dim c As Boolean
        Dim zeilenvergleich As Integer
        Dim LeftPositionvergleich As Integer
        Dim LeftPositiondavor As Integer
        Dim zz, i, j As Integer

        ' The column counter j is deliberately not reset between rows; the rows share it so
        ' numbering continues across them.
        For i = 0 To Zeile - 1
            If i = 0 Then
                ' In the first row the position follows directly from j. For example, with width
                ' 80 and Abstand 5, button 3 gets Left 160 + 10 = 170.
                For j = 1 To Spalte
                    If j > Anzahl Then
                        Exit Sub
                    End If
                    b = New System.Windows.Forms.Button

                    b.Width = zButtonWidth
                    b.Height = zButtonHeight
                    b.Left = (b.Width * (j - 1)) + ((Abstand) * (j - 1))
                    b.Top = 0
                    b.Tag = j

                    AddHandler b.MouseDown, AddressOf ZButton_MouseDown
                    AddHandler b.MouseUp, AddressOf Belegtertischbutton_MouseUp

                    aktPanel.Controls.Add(b)
                Next j
            Else
                ' After a For loop ends, VB leaves the counter one past its end value, so row i
                ' starts at Spalte*i+1. With Spalte 4, row 1 covers 5 to 8 and row 2 covers 9 to
                ' 12.
                For j = j To (Spalte * (i + 1))
                    ' Exiting the whole sub, not just the inner loop, stops every later row once
                    ' Anzahl buttons exist. With Anzahl 10 and Spalte 4, the last row holds only 9
                    ' and 10.
                    If j > Anzahl Then
                        Exit Sub
                    End If
                    b = New System.Windows.Forms.Button
                    ' zeilenvergleich is the 0-based column inside the row. Column 0 starts at
                    ' Left 0 and seeds the running width and the gap counter.
                    zeilenvergleich = j - (Spalte * i) - 1
                    If zeilenvergleich = 0 Then
                        b.Width = zButtonWidth
                        b.Height = zButtonHeight
                        b.Left = 0
                        LeftPositiondavor = b.Width
                        zz = 1
                        b.Tag = j
                    Else
                        b.Width = zButtonWidth
                        b.Height = zButtonHeight
                        ' LeftPositiondavor holds the widths placed so far in this row, zz the gaps.
                        b.Left = LeftPositiondavor + (Abstand * zz)
                        ' With width 80 and Abstand 5, column 1 gets 80 + 5 = 85.
                        ' LeftPositiondavor then becomes 160 and zz becomes 2, so column 2 gets
                        ' 170, matching the first row's spacing.
                        If LeftPositiondavor = 0 Then
                            LeftPositiondavor = b.Width
                        Else
                            LeftPositiondavor = LeftPositiondavor + b.Width
                        End If
                        zz = zz + 1
                        b.Tag = j
                    End If
                    ' Rows stack by height plus gap. With height 50 and Abstand 5, row 2 gets Top
                    ' 110.
                    b.Top = (zButtonHeight * i) + (Abstand * i)

                    AddHandler b.MouseDown, AddressOf ZButton_MouseDown
                    AddHandler b.MouseUp, AddressOf Belegtertischbutton_MouseUp

                    aktPanel.Controls.Add(b)
                Next j
            End If
            ' Reset for the next row; that row's first button sets both values again anyway.
            LeftPositiondavor = 0
            zz = 1
        Next i

    End Sub

    ''' <summary>
    ''' Release handler for the buttons from Belegtetischbuttons_anlegen. It converts the Integer
    ''' Tag to Double, hands it over as table number, runs cmdAbbrechen_Click and closes the form.
    ''' </summary>
    Private Sub Belegtertischbutton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim aktButton As System.Windows.Forms.Button
        Dim AktTischnummer As Double
        Dim Aktdbl As Double
        Dim vglTischnummertext As String
        Dim vglTischnummer As Double
        Dim TischnummerAlsStammgast As Boolean
        Dim TischnummerAlsZimmer As Boolean
        Dim Tischnummer_eingetragen As Boolean

        aktButton = CType(sender, System.Windows.Forms.Button)
        AktTischnummer = CType(aktButton.Tag, Double)
        TischnummerAlsStammgast = False

        ' Numbers from 10000000 up are refused with a message. The button gets its colors back
        ' from the shared origBackColor/origForecolor, and the form stays open.
        If AktTischnummer >= 10000000 Then
            Dim frmMsg As New frmMessagebox(clsTrans.TransText(1503), clsTrans.TransText(1058).Trim, 4, 1)
            frmMsg.ShowDialog()
            aktButton.BackColor = origBackColor
            aktButton.ForeColor = origForecolor
            Exit Sub
        End If

        ' On the accepted path the number is handed over first. cmdAbbrechen_Click then runs with
        ' this handler's own sender and arguments before the colors are reset and the form closes.
        Tischnummer_uebergeben(AktTischnummer)
        vglTischnummertext = Trim(CType(AktTischnummer, String))
        cmdAbbrechen_Click(sender, e)
        aktButton.BackColor = origBackColor
        aktButton.ForeColor = origForecolor
        If mitKellnerschloss Then
            Me.Close()
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Decides which table number and which billing carrier to hand over when a room button is
    ''' released. The room's number comes from Tag; the decision depends on Stammgast_info,
    ''' Kultur_Schweiz and what was typed into txtTischeingabe. Accepted paths fall through to the
    ''' shared close at the end; refused paths show a message, reset the button colors and return.
    ''' </summary>
    Private Sub Zimmerbutton_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim aktButton As System.Windows.Forms.Button
        Dim Tischnummer As Double
        Dim Aktdbl As Double
        Dim vglTischnummertext As String
        Dim vglTischnummer As Double
        Dim TischnummerAlsStammgast As Boolean
        Dim TischnummerAlsZimmer As Boolean
        Dim Tischnummer_eingetragen As Boolean
        Dim aktuelleZimmernummer As Double
        Dim aktuelleZimmerinfo As String
        Dim aktuelleZimmername As String

        aktButton = CType(sender, System.Windows.Forms.Button)
        Tischnummer = CType(aktButton.Tag, Double)

        ' The same upper limit as for numbered buttons, with its own message text.
        If Tischnummer >= 10000000 Then
            Dim frmMsg As New frmMessagebox(clsTrans.TransText(1508), clsTrans.TransText(1058).Trim, 4, 1)
            frmMsg.ShowDialog()
            aktButton.BackColor = origBackColor
            aktButton.ForeColor = origForecolor
            Exit Sub
        End If

        ''################ Rückkehr Optionalität Stammgastinfo
        If Stammgast_info Then
            ' Info mode only shows guest info and returns without handing anything over or closing
            ' the form. ButtonDataset_erstellen(0, 16) runs before eingecheckteZimmerDT is
            ' scanned. The first row whose ziZinr equals the room number ends the search, and a
            ' DBNull or blank ziInfo shows nothing.
            ButtonDataset_erstellen(0, 16)
            For Each aktselbstberechnungDR As DataRow In eingecheckteZimmerDT.Rows
                If CType(aktselbstberechnungDR("ziZinr"), Double) = Tischnummer Then
                    aktuelleZimmername = Trim(CType(aktselbstberechnungDR("ziName"), String))
                    If IsDBNull(aktselbstberechnungDR("ziInfo")) Then
                        Exit For
                    End If
                    aktuelleZimmerinfo = Trim(CType(aktselbstberechnungDR("ziInfo"), String))
                    If aktuelleZimmerinfo = "" Then
                        'keine vorhandene Nachricht!
                    Else
                        Dim frmMsgGastinfo As New frmGastinfo(aktuelleZimmerinfo, aktuelleZimmername, Tischnummer)
                        frmMsgGastinfo.ShowDialog()
                    End If
                    Exit For
                End If
            Next
            aktButton.BackColor = origBackColor
            aktButton.ForeColor = origForecolor
            Exit Sub
        End If
        ''################ Rückkehr Optionalität Stammgastinfo

        If Kultur_Schweiz Then
            ' Empty input means the room itself becomes the table number. The billing carrier is
            ' the room number, or 0 when Zimmernr_istStammgast reports the room as Stammgast. This
            ' carrier rule repeats on every branch that hands over the room number.
            If txtTischeingabe.Text = "" Then
                Tischnummer_uebergeben(Tischnummer)
                TischnummerAlsStammgast = Zimmernr_istStammgast(Tischnummer)
                If TischnummerAlsStammgast = False Then
                    Rechnungstraeger_uebergeben(Tischnummer)
                Else
                    Rechnungstraeger_uebergeben(0)
                End If
            Else
                ' A text starting with "0." is accepted only as exactly "0.00", which is treated
                ' like empty input. Any other text, such as "0.5", calls Bitmap_sendback, shows
                ' text 1509 and puts "0.00" back into the field.
                If txtTischeingabe.Text.StartsWith("0.", StringComparison.Ordinal) Then
                    If txtTischeingabe.Text <> "0.00" Then
                        Bitmap_sendback()
                        Dim frmMsg As New frmMessagebox(clsTrans.TransText(1509), clsTrans.TransText(1058).Trim, 4, 1)
                        frmMsg.ShowDialog()
                        cmdAbbrechen_Click(sender, e)
                        aktButton.BackColor = origBackColor
                        aktButton.ForeColor = origForecolor
                        txtTischeingabe.Text = "0.00"
                        txtTischeingabe.Focus()
                        Exit Sub
                    Else
                        Tischnummer_uebergeben(Tischnummer)
                        TischnummerAlsStammgast = Zimmernr_istStammgast(Tischnummer)
                        If TischnummerAlsStammgast = False Then
                            Rechnungstraeger_uebergeben(Tischnummer)
                        Else
                            Rechnungstraeger_uebergeben(0)
                        End If
                    End If
                Else
                    ' A typed number is used only for rooms that are not Stammgast; a Stammgast
                    ' room ignores the text and hands over its own number with carrier 0. CType on
                    ' non-numeric text throws InvalidCastException, and this method has no handler
                    ' for it.
                    If Zimmernr_istStammgast(Tischnummer) = False Then
                        ' The lookups below receive the number re-formatted from Double, so " 012"
                        ' is checked as "12".
                        Aktdbl = CType(Trim(txtTischeingabe.Text), Double)
                        ''########## eingegebene Tischnummer ist schon als Gast vorhanden #############
                        If Tischnummer_alsGastvorhanden(Trim(CType(Aktdbl, String))) Then
                            'Aktdbl : Eingetragene Tischnummer; Tischnummer: Zimmernummer
                            If Aktdbl = Tischnummer Then
                                Tischnummer_uebergeben(Tischnummer)
                                TischnummerAlsStammgast = Zimmernr_istStammgast(Tischnummer)
                                If TischnummerAlsStammgast = False Then
                                    Rechnungstraeger_uebergeben(Tischnummer)
                                Else
                                    Rechnungstraeger_uebergeben(0)
                                End If
                            Else
                                Dim frmMsg As New frmMessagebox(clsTrans.TransText(1510), clsTrans.TransText(1058).Trim, 4, 1)
                                frmMsg.ShowDialog()
                                cmdAbbrechen_Click(sender, e)
                                aktButton.BackColor = origBackColor
                                aktButton.ForeColor = origForecolor
                                txtTischeingabe.Focus()
                                Exit Sub
                            End If
                            ''########## eingegebene Tischnummer ist schon als Zimmer vorhanden #############
                        ElseIf Tischnummer_alsZimmervorhanden(Trim(CType(Aktdbl, String))) Then
                            If Aktdbl = Tischnummer Then
                                Tischnummer_uebergeben(Tischnummer)
                                TischnummerAlsStammgast = Zimmernr_istStammgast(Tischnummer)
                                If TischnummerAlsStammgast = False Then
                                    Rechnungstraeger_uebergeben(Tischnummer)
                                Else
                                    Rechnungstraeger_uebergeben(0)
                                End If
                            Else
                                Dim frmMsg As New frmMessagebox(clsTrans.TransText(1511), clsTrans.TransText(1058).Trim, 4, 1)
                                frmMsg.ShowDialog()
                                cmdAbbrechen_Click(sender, e)
                                aktButton.BackColor = origBackColor
                                aktButton.ForeColor = origForecolor
                                txtTischeingabe.Focus()
                                Exit Sub
                            End If
                        Else
                            ' The typed number is neither a guest nor a room. It is refused with
                            ' text 1512 when Tischnummerzuordnung_Stammgast reports it. Otherwise
                            ' any existing table assignment for it is removed first, and then it
                            ' is handed over as the table, billed to the pressed room. For
                            ' example, room 105 with 12 typed hands over table 12 and carrier 105.
                            ButtonDataset_erstellen(0, 13)
                            If Tischnummerzuordnung_Stammgast(Aktdbl) Then
                                Dim frmMsg As New frmMessagebox(clsTrans.TransText(1512), clsTrans.TransText(1058).Trim, 4, 1)
                                frmMsg.ShowDialog()
                                cmdAbbrechen_Click(sender, e)
                                aktButton.BackColor = origBackColor
                                aktButton.ForeColor = origForecolor
                                txtTischeingabe.Text = "0.00"
                                txtTischeingabe.Focus()
                                Exit Sub
                            Else
                                If Tischnummerzuordnung_Tisch(Aktdbl) Then
                                    TischZimmerzugehoerigkeit_loeschen(Aktdbl)
                                End If
                                Tischnummer_uebergeben(Aktdbl)
                                Rechnungstraeger_uebergeben(Tischnummer)
                            End If
                        End If
                    Else
                        ' The room is Stammgast, so the typed text is ignored and carrier 0 is
                        ' handed over.
                        Tischnummer_uebergeben(Tischnummer)
                        TischnummerAlsStammgast = Zimmernr_istStammgast(Tischnummer)
                        If TischnummerAlsStammgast = False Then
                            Rechnungstraeger_uebergeben(Tischnummer)
                        Else
                            Rechnungstraeger_uebergeben(0)
                        End If
                    End If
                End If
            End If
        Else
            ' Non-Swiss branch. It makes the same decisions as the Swiss branch above, with "0,"
            ' and "0,00" as the zero text and 1514 as the message for a non-zero value.
            If txtTischeingabe.Text = "" Then
                Tischnummer_uebergeben(Tischnummer)
                TischnummerAlsStammgast = Zimmernr_istStammgast(Tischnummer)
                If TischnummerAlsStammgast = False Then
                    Rechnungstraeger_uebergeben(Tischnummer)
                Else
                    Rechnungstraeger_uebergeben(0)
                End If
            Else
                If txtTischeingabe.Text.StartsWith("0,", StringComparison.Ordinal) Then
                    If txtTischeingabe.Text <> "0,00" Then
                        Bitmap_sendback()
                        Dim frmMsg As New frmMessagebox(clsTrans.TransText(1514), clsTrans.TransText(1058).Trim, 4, 1)
                        frmMsg.ShowDialog()
                        cmdAbbrechen_Click(sender, e)
                        aktButton.BackColor = origBackColor
                        aktButton.ForeColor = origForecolor
                        txtTischeingabe.Text = "0,00"
                        txtTischeingabe.Focus()
                        Exit Sub
                    Else
                        Tischnummer_uebergeben(Tischnummer)
                        TischnummerAlsStammgast = Zimmernr_istStammgast(Tischnummer)
                        If TischnummerAlsStammgast = False Then
                            Rechnungstraeger_uebergeben(Tischnummer)
                        Else
                            Rechnungstraeger_uebergeben(0)
                        End If
                    End If
                Else
                    If Zimmernr_istStammgast(Tischnummer) = False Then
                        ' The conversion follows the same rules as in the Swiss branch, so the
                        ' typed text must be numeric here as well.
                        Aktdbl = CType(Trim(txtTischeingabe.Text), Double)
                        ''########## eingegebene Tischnummer ist schon als Gast vorhanden #############
                        If Tischnummer_alsGastvorhanden(Trim(CType(Aktdbl, String))) Then
                            'Aktdbl : Eingetragene Tischnummer; Tischnummer: Zimmernummer
                            If Aktdbl = Tischnummer Then
                                Tischnummer_uebergeben(Tischnummer)
                                TischnummerAlsStammgast = Zimmernr_istStammgast(Tischnummer)
                                If TischnummerAlsStammgast = False Then
                                    Rechnungstraeger_uebergeben(Tischnummer)
                                Else
                                    Rechnungstraeger_uebergeben(0)
                                End If
                            Else
                                Dim frmMsg As New frmMessagebox(clsTrans.TransText(1510), clsTrans.TransText(1058).Trim, 4, 1)
                                frmMsg.ShowDialog()
                                cmdAbbrechen_Click(sender, e)
                                aktButton.BackColor = origBackColor
                                aktButton.ForeColor = origForecolor
                                txtTischeingabe.Focus()
                                Exit Sub
                            End If
                            ''########## eingegebene Tischnummer ist schon als Zimmer vorhanden #############
                        ElseIf Tischnummer_alsZimmervorhanden(Trim(CType(Aktdbl, String))) Then
                            If Aktdbl = Tischnummer Then
                                Tischnummer_uebergeben(Tischnummer)
                                TischnummerAlsStammgast = Zimmernr_istStammgast(Tischnummer)
                                If TischnummerAlsStammgast = False Then
                                    Rechnungstraeger_uebergeben(Tischnummer)
                                Else
                                    Rechnungstraeger_uebergeben(0)
                                End If
                            Else
                                Dim frmMsg As New frmMessagebox(clsTrans.TransText(1511), clsTrans.TransText(1058).Trim, 4, 1)
                                frmMsg.ShowDialog()
                                cmdAbbrechen_Click(sender, e)
                                aktButton.BackColor = origBackColor
                                aktButton.ForeColor = origForecolor
                                txtTischeingabe.Focus()
                                Exit Sub
                            End If
                        Else
                            ButtonDataset_erstellen(0, 13)
                            If Tischnummerzuordnung_Stammgast(Aktdbl) Then
                                Dim frmMsg As New frmMessagebox(clsTrans.TransText(1512), clsTrans.TransText(1058).Trim, 4, 1)
                                frmMsg.ShowDialog()
                                cmdAbbrechen_Click(sender, e)
                                aktButton.BackColor = origBackColor
                                aktButton.ForeColor = origForecolor
                                txtTischeingabe.Text = "0,00"
                                txtTischeingabe.Focus()
                                Exit Sub
                            Else
                                If Tischnummerzuordnung_Tisch(Aktdbl) Then
                                    TischZimmerzugehoerigkeit_loeschen(Aktdbl)
                                End If
                                Tischnummer_uebergeben(Aktdbl)
                                Rechnungstraeger_uebergeben(Tischnummer)
                            End If
                        End If
                    Else
                        Tischnummer_uebergeben(Tischnummer)
                        TischnummerAlsStammgast = Zimmernr_istStammgast(Tischnummer)
                        If TischnummerAlsStammgast = False Then
                            Rechnungstraeger_uebergeben(Tischnummer)
                        Else
                            Rechnungstraeger_uebergeben(0)
                        End If
                    End If
                End If
            End If
        End If

        ' Reached only by accepted paths, because every refusal returns early. The common end
        ' cancels the pending input, restores the button colors and closes the form.
        cmdAbbrechen_Click(sender, e)
        aktButton.BackColor = origBackColor
        aktButton.ForeColor = origForecolor
        If mitKellnerschloss Then
            Me.Close()
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Selects a room or area button. It records the button in vglButtonZimmer and resets the
    ''' number pad label and button layout. It then loads the panel for the button's number through
    ''' Panel_auslesen and moves the white highlight from the previously selected button to this
    ''' one.
    ''' </summary>
    Private Sub ZimmerRaum_Mousedown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim ctl As System.Windows.Forms.Control
        Dim vglButton As System.Windows.Forms.Button
        Dim vglbtnLength As Integer
        Dim vglPanel As System.Windows.Forms.Panel
        Dim vglButtonNumber As Integer
        Dim aktZimmerobjekt As System.Windows.Forms.Control

        vglButton = CType(sender, System.Windows.Forms.Button)
        vglButtonZimmer = vglButton
        vglZimmeraktiv = True
        isBTButtonPressed = False
        Panel_loeschen(True)
        btnZiffernblock.Text = clsTrans.TransText(1039)
        If Tischzusammenaufheben Then
            Einstellungen_zurueckstellen()
            Buttons_enablen(False)
        End If
        btnAufheben.ForeColor = Drawing.Color.Aqua

        ' The name is a 4-character prefix followed by the number. For example, "Raum7" has length
        ' 5, so Substring(4, 1) yields "7". A name without digits after the prefix makes the
        ' conversion at the Substring call throw.
        vglbtnLength = vglButton.Name.Length
        vglbtnLength = vglbtnLength - 4

        btnbelTischevor.Visible = False
        btnbelTischezurueck.Visible = False
        ' Centres btnInfo over a span that starts btnZizu.Width plus 5 scaled pixels left of
        ' btnZizu and is 2*btnZizu.Width plus 1 scaled pixel wide. With width 80, factor 1,
        ' btnZizu.Left 500 and btnInfo.Width 100, the span starts at 415 and the offset is
        ' CInt(30.5) = 30 (rounding to even), giving Left 445.
        btnInfo.Left = btnZizu.Left - btnZizu.Width - CInt(5 * FaktorAufloesungX) + CInt((btnZizu.Width + btnZizu.Width + CInt(1 * FaktorAufloesungX) - btnInfo.Width) / 2)
        btnInfo.Top = btnZizu.Top

        ' Buttons whose text starts with "Stamm" hide btnInfo and switch Stammgast_info off.
        ' Zimmerbutton_MouseUp then no longer takes its info-only path.
        If vglButton.Text.StartsWith("Stamm") Then
            btnInfo.BackColor = Color.LightSteelBlue
            btnInfo.Visible = False
            Stammgast_info = False
        Else
            btnInfo.Visible = True
            btnName.Visible = False
            chkTiBedG.Visible = False
        End If

        ''Ziffernblock wieder rückstellen, wenn ZimmerRaumbutton gedrückt UND gleichzeitig Knoten abgemacht wurde!
        For Each aktZimmerobjekt In Me.Controls
            If aktZimmerobjekt.Name = "btnZiffernblockneu" Then
                aktZimmerobjekt.BackColor = Color.Gold
                aktZimmerobjekt.ForeColor = Color.Black
                Exit For
            End If
        Next

        vglButtonNumber = CType(vglButton.Name.Substring(4, vglbtnLength), Integer)

        If aktuellgedrueckterZimmerbutton = vglButtonNumber Then 'verhindern, dass doppelte Buttons entstehen!
            AktuellerPanel.Visible = True
            txtTischeingabe.Focus()
            btnName.Visible = False
            chkTiBedG.Visible = False
            Exit Sub
        End If

        ' Zimmernrgedrueckt still holds the state from the previous press here; it is set True
        ' only at the end of this method.
        Zuordnungsbuttons_zurueckstellen()
        If Zimmernrgedrueckt Then
            belTische_Aufruf(False)
            AktuellerPanel.Visible = False
            belTische_Aufruf(True)
            btnName.Visible = False
            chkTiBedG.Visible = False
        End If
        belegteZimmer_fokusieren(True)
        cmdAbbrechen_Click(sender, Nothing)

        ' The panel currently shown is hidden before Panel_auslesen loads the pressed number.
        ' aktuellgedrueckterZimmerbutton records that number for the repeat check above.
        vglPanel = aktPanel()
        vglPanel.Visible = False
        GleicherRaum = 0
        Panel_auslesen(vglButtonNumber)

        aktuellgedrueckterZimmerbutton = vglButtonNumber
        aktuelleZimmerbuttonnummer = aktuellgedrueckterZimmerbutton
        ' origRaumnummer is tested as a number: 0 means no room was selected before, so no colors
        ' are restored.
        If origRaumnummer Then
            ''was ist wenn der (vorherige) Raum ein belegter Raum ist!?
            For Each aktRaumobjekt As Control In Me.Controls
                If TypeOf aktRaumobjekt Is Button Then
                    If aktRaumobjekt.Name.StartsWith("Raum", StringComparison.Ordinal) Then
                        If CType(aktRaumobjekt.Tag, Integer) = origRaumnummer Then
                            If Zimmernrgedrueckt = False Then
                                aktRaumobjekt.BackColor = origRaumBackcolor
                                aktRaumobjekt.ForeColor = origRaumForecolor
                            End If
                        End If
                    ElseIf aktRaumobjekt.Name.StartsWith("zimZ", StringComparison.Ordinal) Then
                        If CType(aktRaumobjekt.Tag, Integer) = origRaumnummer Then
                            If Zimmernrgedrueckt Then
                                aktRaumobjekt.BackColor = Color.PaleGreen
                                aktRaumobjekt.ForeColor = Color.Black
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' The button's current colors are saved before the white highlight so the next press can
        ' restore them.
        origRaumBackcolor = vglButton.BackColor
        origRaumForecolor = vglButton.ForeColor
        origRaumnummer = CType(vglButton.Tag, Integer)
        vglButton.BackColor = Color.White
        vglButton.ForeColor = Color.Black
        Zimmernrgedrueckt = True
        txtTischeingabe.Focus()
    End Sub

    ''' <summary>
    ''' What a click on a picture does depends on the mode flags. Delete mode removes the picture by
    ''' its Tag name. Move mode records the start position and grab point. Resize mode, tested
    ''' separately and not as ElseIf, records the grab point and starting size.
    ''' </summary>
    Private Sub Bitmap_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim BitMapname As String
        Dim aktBitmap As System.Windows.Forms.PictureBox

        Try
            If pbLoeschen Then
                aktBitmap = CType(sender, System.Windows.Forms.PictureBox)
                BitMapname = Trim(CType(aktBitmap.Tag, String))
                ' The picture is only hidden here and the plan is marked changed. pbLoeschen stays
                ' True, so further clicks keep deleting.
                Bitmap_loeschen(BitMapname)

                Tischplan_geaendert = True
                aktBitmap.Visible = False
                pbLoeschen = True
                Groupbox1_bearbeiten(True)
                Exit Sub
            ElseIf pbVerschieben Then
                aktBitmap = CType(sender, System.Windows.Forms.PictureBox)
                ' Picture_verschieben tells Bitmap_MouseMove to follow the mouse. MoveX/MoveY are
                ' relative to the picture itself.
                BXAnfang = aktBitmap.Left
                BYAnfang = aktBitmap.Top
                aktBitmap.BringToFront()
                Picture_verschieben = True
                MoveX = e.X
                MoveY = e.Y
            End If
            If pbVeraendern Then
                ' Resize reuses MoveX/MoveY for the grab point, and bWidth/bHeight keep the size
                ' the drag starts from.
                aktBitmap = CType(sender, System.Windows.Forms.PictureBox)
                MoveX = e.X
                MoveY = e.Y
                bWidth = aktBitmap.Width
                bHeight = aktBitmap.Height
            End If
        Catch ex As Exception
            ' Error path, shared by the other edit handlers. It logs the exception with WSNR and
            ' shows text 1500 (clearing Datenbank_nichtgefunden) or 1501 followed by the exception
            ' message. It then hands "Fehler" over as the table number and closes the form.
            Dim LogEx As New LogException.clsLogException(ex, WSNR)
            If Datenbank_nichtgefunden Then
                Dim frmMsg As New frmMessagebox(clsTrans.TransText(1500) & ex.Message & "!", clsTrans.TransText(1058).Trim, 2, 1)
                frmMsg.ShowDialog()
                Tischnummer_uebergeben("Fehler")
                Datenbank_nichtgefunden = False
                Me.Close()
                Exit Sub
            Else
                Dim frmMsg As New frmMessagebox(clsTrans.TransText(1501) & ex.Message & "!", clsTrans.TransText(1058).Trim, 2, 1)
                frmMsg.ShowDialog()
                Tischnummer_uebergeben("Fehler")
                Me.Close()
                Exit Sub
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Applies a drag to a picture while move or resize mode was started by Bitmap_MouseDown.
    ''' </summary>
    Private Sub Bitmap_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim aktbb As System.Windows.Forms.PictureBox

        aktbb = CType(sender, System.Windows.Forms.PictureBox)

        If Picture_verschieben Then
            ' e is relative to the picture, which moves with each event, so adding e.X - MoveX
            ' keeps the grab point under the cursor. For example, grabbed at 10 with the event at
            ' 14, the picture moves 4 right, and the next event reports about 10 again.
            aktbb.Left = aktbb.Left + (e.X - MoveX)
            aktbb.Top = aktbb.Top + (e.Y - MoveY)
        End If

        If pbVeraendern Then
            ' Resizing works only while the left button is held. A new size is taken only while it
            ' stays above the minimum. With bHeight 60 and minimum 40, a drag of -15 gives 45,
            ' while -25 keeps the last height and only raises it to 40 if it is smaller.
            If Not e.Button = Windows.Forms.MouseButtons.Left Then
                Exit Sub
            Else
                ''''Höhe ändern
                If e.Y - MoveY > buttonMindestHeight - bHeight Then
                    aktbb.Height = bHeight + (e.Y - MoveY)
                Else
                    If aktbb.Height < buttonMindestHeight Then
                        aktbb.Height = buttonMindestHeight
                    End If
                End If
                ''''Breite ändern
                If e.X - MoveX > buttonMindestWidth - bWidth Then
                    ' The width follows the same rule against buttonMindestWidth, using the
                    ' horizontal offset.
                    aktbb.Width = bWidth + (e.X - MoveX)
                Else
                    If aktbb.Width < buttonMindestWidth Then
                        aktbb.Width = buttonMindestWidth
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finishes a picture move or resize: clamps the picture into the plan area, saves its position
    ''' or size by Tag name and keeps the chosen mode on.
    ''' </summary>
    Private Sub Bitmap_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim pbV As Boolean
        Dim pbVe As Boolean

        ' Releases are refused while buttons, round buttons or labels are being created.
        If Runden_Button_erzeugen = True Or Buttons_erzeugen = True Or lblAnlegen = True Then
            Dim frmMsg As New frmMessagebox(clsTrans.TransText(1515), clsTrans.TransText(1058).Trim, 4, 1)
            frmMsg.ShowDialog()
            Exit Sub
        End If
        If pbVerschieben = False And pbVeraendern = False Then
            Exit Sub
        End If
        Try
            Dim aktselRB As System.Windows.Forms.PictureBox

            If pbVerschieben Then
                Picture_verschieben = False
            End If
            aktselRB = CType(sender, System.Windows.Forms.PictureBox)
            ' Clamps the picture into the area from 0 to maxXPosition and maxYPosition.
            If aktselRB.Left < 0 Then
                aktselRB.Left = 0
            End If
            If aktselRB.Top < 0 Then
                aktselRB.Top = 0
            End If
            ' With maxXPosition 800, Left 750 and Width 100, the width shrinks to 50 when
            ' Buttons_veraendern is set; otherwise the picture shifts to Left 700.
            If aktselRB.Left + aktselRB.Width >= maxXPosition Then
                If Buttons_veraendern Then
                    aktselRB.Width = maxXPosition - aktselRB.Left
                End If
                aktselRB.Left = maxXPosition - aktselRB.Width
            End If
            If aktselRB.Top + aktselRB.Height >= maxYPosition Then
                If Buttons_veraendern Then
                    aktselRB.Height = maxYPosition - aktselRB.Top
                End If
                aktselRB.Top = maxYPosition - aktselRB.Height
            End If
            ' Position is saved in move mode and size in resize mode, both keyed by the trimmed
            ' Tag name.
            If pbVerschieben Then
                PicturePositionsaenderungSpeichern(aktselRB.Left, aktselRB.Top, Trim(CType(aktselRB.Tag, String)))
                Tischplan_geaendert = True
            End If

            If pbVeraendern Then
                PictureGroessenaenderungSpeichern(aktselRB.Width, aktselRB.Height, Trim(CType(aktselRB.Tag, String)))
                Tischplan_geaendert = True
            End If
            ' The mode flags are copied before Einstellungen_zurueckstellen, and one of them is
            ' set again after it, so the same mode stays active for the next picture. Move wins
            ' when both were set.
            pbV = pbVerschieben
            pbVe = pbVeraendern
            Einstellungen_zurueckstellen()
            If pbV Then
                pbVerschieben = True
            ElseIf pbVe Then
                pbVeraendern = True
            End If
            ' Puts the picture back behind the other controls after BringToFront during the move.
            aktselRB.SendToBack()

        Catch ex As Exception
            Dim LogEx As New LogException.clsLogException(ex, WSNR)
            If Datenbank_nichtgefunden Then
                Dim frmMsg As New frmMessagebox(clsTrans.TransText(1500) & ex.Message & "!", clsTrans.TransText(1058).Trim, 2, 1)
                frmMsg.ShowDialog()
                Tischnummer_uebergeben("Fehler")
                Datenbank_nichtgefunden = False
                Me.Close()
                Exit Sub
            Else
                Dim frmMsg As New frmMessagebox(clsTrans.TransText(1501) & ex.Message & "!", clsTrans.TransText(1058).Trim, 2, 1)
                frmMsg.ShowDialog()
                Tischnummer_uebergeben("Fehler")
                Me.Close()
                Exit Sub
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Label counterpart of Bitmap_MouseDown, with delete and move modes only.
    ''' </summary>
    Private Sub Label_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim lblname As String
        Dim aktlbl As System.Windows.Forms.Label

        Try
            If lblLoeschen Then
                aktlbl = CType(sender, System.Windows.Forms.Label)
                lblname = Trim(CType(aktlbl.Tag, String))
                ' The label is hidden and the plan marked changed. lblLoeschen stays True for
                ' further deletes, and Groupbox2_bearbeiten(True) is called.
                Label_loeschen(lblname)

                Tischplan_geaendert = True
                aktlbl.Visible = False
                lblLoeschen = True
                Groupbox2_bearbeiten(True)
            ElseIf lblVerschieben Then
                aktlbl = CType(sender, System.Windows.Forms.Label)
                ' Label_verschieben lets Label_MouseMove follow the mouse from the grab point in
                ' MoveX/MoveY.
                BXAnfang = aktlbl.Left
                BYAnfang = aktlbl.Top
                aktlbl.BringToFront()
                Label_verschieben = True
                MoveX = e.X
                MoveY = e.Y
            End If
        Catch ex As Exception
            Dim LogEx As New LogException.clsLogException(ex, WSNR)
            If Datenbank_nichtgefunden Then
                Dim frmMsg As New frmMessagebox(clsTrans.TransText(1500) & ex.Message & "!", clsTrans.TransText(1058).Trim, 2, 1)
                frmMsg.ShowDialog()
                Tischnummer_uebergeben("Fehler")
                Datenbank_nichtgefunden = False
                Me.Close()
                Exit Sub
            Else
                Dim frmMsg As New frmMessagebox(clsTrans.TransText(1501) & ex.Message & "!", clsTrans.TransText(1058).Trim, 2, 1)
                frmMsg.ShowDialog()
                Tischnummer_uebergeben("Fehler")
                Me.Close()
                Exit Sub
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Applies the same grab-point offset as Bitmap_MouseMove, keeping the point where the label
    ''' was grabbed under the cursor.
    ''' </summary>
    Private Sub Label_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim aktlbl As System.Windows.Forms.Label

        aktlbl = CType(sender, System.Windows.Forms.Label)

        If Label_verschieben Then
            aktlbl.Left = aktlbl.Left + (e.X - MoveX)
            aktlbl.Top = aktlbl.Top + (e.Y - MoveY)
        End If
    End Sub

    ''' <summary>
    ''' Finishes a label move. The label is only shifted, never resized, to fit the area before its
    ''' position is saved by Tag name. After the settings reset and Zusatzelemente_disablen,
    ''' lblVerschieben is set again so the next label can be dragged.
    ''' </summary>
    Private Sub Label_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If lblVerschieben = False Then
            Exit Sub
        End If
        Try
            Dim aktlbl As System.Windows.Forms.Label

            If lblVerschieben Then
                Label_verschieben = False
            End If
            aktlbl = CType(sender, System.Windows.Forms.Label)
            If aktlbl.Left < 0 Then
                aktlbl.Left = 0
            End If
            If aktlbl.Top < 0 Then
                aktlbl.Top = 0
            End If
            If aktlbl.Left + aktlbl.Width >= maxXPosition Then
                aktlbl.Left = maxXPosition - aktlbl.Width
            End If
            If aktlbl.Top + aktlbl.Height >= maxYPosition Then
                aktlbl.Top = maxYPosition - aktlbl.Height
            End If
            LabelPositionsaenderungSpeichern(aktlbl.Left, aktlbl.Top, Trim(CType(aktlbl.Tag, String)))
            Tischplan_geaendert = True
            Einstellungen_zurueckstellen(True)
            Zusatzelemente_disablen()
            lblVerschieben = True
        Catch ex As Exception
            Dim LogEx As New LogException.clsLogException(ex, WSNR)
            If Datenbank_nichtgefunden Then
                Dim frmMsg As New frmMessagebox(clsTrans.TransText(1500) & ex.Message & "!", clsTrans.TransText(1058).Trim, 2, 1)
                frmMsg.ShowDialog()
                Tischnummer_uebergeben("Fehler")
                Datenbank_nichtgefunden = False
                Me.Close()
                Exit Sub
            Else
                Dim frmMsg As New frmMessagebox(clsTrans.TransText(1501) & ex.Message & "!", clsTrans.TransText(1058).Trim, 2, 1)
                frmMsg.ShowDialog()
                Tischnummer_uebergeben("Fehler")
                Me.Close()
                Exit Sub
            End If

        End Try
    End Sub

End Class
