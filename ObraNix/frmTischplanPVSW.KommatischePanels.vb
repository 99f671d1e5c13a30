' Shows, hides and positions the extra elements of joined tables on the table-plan panels, and
' also handles table rotation, switching between room and bitmap tools, mapping room numbers to
' panels, and table colours. An extra element is a control whose name or tag starts with its base
' table's tag followed by a separator (a comma, or a dot in the Swiss-culture path) and a suffix.
' The fields Komma_Tischname, Kommatisch_sichtbar and Komma_vorhanden hold the shared state: which
' table's extra elements are on screen, and whether the last show request found any.
' Aktueller_Raum picks one of the twelve panels pnl1 to pnl12 through aktPanel, and every
' visibility, move and delete operation works on that panel. clsRotierteButtons.Rotierte_Buttons
' collects the tags of rotated tables, and Winkel_aendern updates it before the table is redrawn.
Imports TouchscreenKeyboard
Imports System.Data.OleDb
Imports System.Drawing.Pen
Imports System.Array
Imports System.Drawing.Bitmap
Imports System.Drawing.Rectangle
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Resources
Imports System.Runtime.InteropServices
Imports BtrvAccessIxvaza
Imports Reservierung
Imports Maske_Reserve___Dialoge.MaskeTransTischplan
Imports System.IO
Imports Pervasive.Data.SqlClient
Imports Ordercard
Imports DorraVo


Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks the current room's panel and shows or hides every control whose name, cut at its first
    ''' comma, equals Wert; for example, with Wert "12" the controls "12,10" and "12,20" are matched
    ''' but "120,10" is not. Callers that need to know whether anything was shown must set
    ''' Komma_vorhanden to False beforehand, because this method only ever sets it to True.
    ''' </summary>
    Private Sub Kommatische_sichtbar(ByVal Wert As String, ByVal Sichtbar As Boolean)
        Dim Kommaposition As Integer
        Dim ctrl As Control
        Dim CtrlTag As String
        Dim pnl As Panel
        pnl = aktPanel()
        For Each ctrl In pnl.Controls
            CtrlTag = ctrl.Name
            ' Controls whose name has no comma, such as the base table button itself, are skipped
            ' here, so a table is never hidden through its own extra elements.
            Kommaposition = CtrlTag.IndexOf(",", 0)
            If Kommaposition <> -1 Then
                CtrlTag = CtrlTag.Substring(0, Kommaposition)
                If CtrlTag = Wert Then
                    If Sichtbar = True Then
                        ctrl.Visible = True
                        ' Showing an element also brings it to the top of the z-order, so it is
                        ' not covered by the base table or by neighbouring tables.
                        ctrl.BringToFront()
                        Komma_vorhanden = True
                    Else
                        ctrl.Visible = False
                    End If


                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Hides the extra elements of the table recorded in Komma_Tischname and clears that record;
    ''' when nothing is recorded it does nothing, so repeated calls are harmless.
    ''' </summary>
    Private Sub Kommatische_unsichtbar()
        If Komma_Tischname <> "" Then
            Kommatische_sichtbar(Komma_Tischname, False)
            Kommatisch_sichtbar = False
            Komma_Tischname = ""
        End If
    End Sub

    Public Sub OvalKommatische_unsichtbar()
        Kommatische_unsichtbar()
    End Sub

    ''' <summary>
    ''' Shows the extra elements that belong to Bnummer, first hiding those of any other table that
    ''' is currently shown, so at most one table's elements are on screen. ExitOvalbutton reports
    ''' whether elements were found.
    ''' </summary>
    Public Sub RundeKommatische_sichtbar(ByVal Bnummer As String)
        Dim Komma As Integer
        Dim Btext As String

        If Komma_Tischname <> "" Then
            Btext = Bnummer
            ' Only the part before the first comma is compared, so clicking an extra element such
            ' as "12,10" counts as the same table as "12" and keeps its elements visible.
            Komma = Btext.IndexOf(",", 0)
            If Komma <> -1 Then
                Btext = Btext.Substring(0, Komma)
            End If
            If Btext <> Komma_Tischname Then
                Kommatische_sichtbar(Komma_Tischname, False)
                Kommatisch_sichtbar = False
                Komma_Tischname = ""
            End If
        End If
        ' This runs only when nothing is shown; when the same table is already shown, the state is
        ' left as it is.
        If Kommatisch_sichtbar = False Then
            Komma_vorhanden = False
            ' Komma_vorhanden was cleared on the line above, so after this call it is True only if
            ' at least one matching control was made visible.
            Kommatische_sichtbar(Bnummer, True)
            If Komma_vorhanden = True Then
                Kommatisch_sichtbar = True
                Komma_Tischname = Bnummer
                ' The table is recorded as shown only when it really has extra elements; otherwise
                ' Komma_Tischname stays empty and ExitOvalbutton is set to False.
                ExitOvalbutton = True
            Else
                ExitOvalbutton = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Puts the form into editing mode, with the buttons disabled, and forces the extra elements of
    ''' bName to show. Unlike RundeKommatische_sichtbar, it does not check whether any element
    ''' exists, so Kommatisch_sichtbar becomes True whenever a name is set.
    ''' </summary>
    Public Sub RundeKommatische_anlegen(ByVal bName As String)
        Buttons_enablen(False)
        ' When the name changes, the old table's elements are hidden before the new name is
        ' stored; when it is the same table, they are left as they are.
        If bName <> Komma_Tischname Then
            Kommatische_sichtbar(Komma_Tischname, False)
            Kommatisch_sichtbar = False
            Komma_Tischname = bName
        End If
        ' An empty bName clears Komma_Tischname above, and this check then skips the show step.
        If Komma_Tischname <> "" Then
            Kommatische_sichtbar(Komma_Tischname, True)
            Kommatisch_sichtbar = True
        End If
    End Sub

    ''' <summary>
    ''' Saves a new rotation angle for the table obTag, updates the list of rotated tables, rebuilds
    ''' the table's controls and sets the angle to offer for the next step. NeuerOBButton selects
    ''' whether the assigned angle (zuWinkel) or the current angle (aktWinkel) is stored.
    ''' </summary>
    Public Sub Winkel_aendern(ByVal obTag As String, ByVal NeuerOBButton As Boolean)
        Dim zuWinkel As Integer
        Dim aktWinkel As Integer
        Dim gefunden As Boolean = False

        ' Both angles come from the shared rotation settings in clsRotieren, and the value worked
        ' out at the end is written back there.
        zuWinkel = clsRotieren.zuRotWinkel
        aktWinkel = clsRotieren.aktRotWinkel

        ' wenn der Winkel für einen zu drehenden Tisch geändert wird,
        ' dann gilt der zugewiesene Winkel
        If NeuerOBButton Then
            WinkelaenderungSpeichern(obTag, zuWinkel)
            aktWinkel = zuWinkel
        Else
            ' wenn der Winkel eines gedrehten Tisches geändert wird,
            ' dann wird der aktuelle Winkel um den zugewiesenen um-
            ' gesetzt
            WinkelaenderungSpeichern(obTag, aktWinkel)
        End If

        ' Gespeicherten Winkel auf 0 gesetzt
        ' bedeutet der Tisch soll nicht mehr gedreht werden
        If aktWinkel = 0 Then
            ' rotierter button
            ' aus der Liste entfernen, die Button sammelt,
            ' die nicht mehr gedreht werden sollen
            Dim aRbuttons As New ArrayList
            Dim rButtonTag As String

            aRbuttons = clsRotierteButtons.Rotierte_Buttons

            If IsNothing(aRbuttons) = False Then

                ' The loop stops right after Remove, because changing an ArrayList while a For
                ' Each is still enumerating it would throw on the next step.
                For Each rButtonTag In aRbuttons
                    If rButtonTag = obTag Then
                        aRbuttons.Remove(rButtonTag)
                        Exit For
                    End If
                Next
            End If
        Else
            Dim aRbuttons As New ArrayList
            Dim rButtonTag As String

            ' Wenn der aktuelle Winkel gedreht werden soll,
            ' dann wird der rotierte Button in die Veraltungs-
            ' klasse eingetragen (sofern noch nicht)
            aRbuttons = clsRotierteButtons.Rotierte_Buttons

            ' When no rotated-table list exists yet, a new list holding only this tag is stored.
            ' Otherwise the tag is added only if it is missing, so each tag appears at most once.
            If IsNothing(aRbuttons) Then
                Dim aR As New ArrayList

                aR.Add(obTag)

                clsRotierteButtons.Rotierte_Buttons = aR
            Else
                For Each rButtonTag In aRbuttons
                    If rButtonTag = obTag Then
                        gefunden = True
                        Exit For
                    End If
                Next
                If gefunden = False Then
                    aRbuttons.Add(obTag)

                    clsRotierteButtons.Rotierte_Buttons = aRbuttons
                End If
            End If
        End If

        ' The table's own control and its extra elements are removed from the current panel before
        ' BelegteTische_einlesen runs, so the rebuild does not find the old controls still in
        ' place.
        VorhandeneTische_loeschen(obTag)
        BelegteTische_einlesen()
        Buttons_enablen(False)

        ' The angle steps by zuWinkel and falls back to zuWinkel once it passes 90. For example,
        ' with zuWinkel 45 a new table stores 45 and offers 90 next. With zuWinkel 90 and a
        ' current angle of 90, it stores 90, reaches 180 and falls back to 90.
        aktWinkel += zuWinkel

        If aktWinkel > 90 Then
            aktWinkel = zuWinkel
        End If

        clsRotieren.aktRotWinkel = aktWinkel

        Einstellungen_zurueckstellen(True)
        txtWinkel.Enabled = True
        ' The next angle is shown in txtWinkel, and the Winkel and Loeschen flags are set so that
        ' the form stays in rotation mode and not in delete mode.
        txtWinkel.Text = aktWinkel
        Winkel = True
        Loeschen = False

        Bitmap_Hintergrund()
    End Sub

    ''' <summary>
    ''' Switches the visible tool buttons. The value "Raum" hides the four room buttons and shows
    ''' the four bitmap buttons, and any other string does the opposite.
    ''' </summary>
    Private Sub Raum_Bitmap_umstellen(ByVal Wert As String)
        If Wert = "Raum" Then
            btnRaumanlegen.Visible = False
            btnRaumloeschen.Visible = False
            btnRAUMbenennen.Visible = False
            btnRaumbeenden.Visible = False
            btnBitmapanlegen.Visible = True
            btnBitmaploeschen.Visible = True
            btnBitmapverschieben.Visible = True
            btnBitmapveraendern.Visible = True
        Else
            btnRaumanlegen.Visible = True
            btnRaumloeschen.Visible = True
            btnRAUMbenennen.Visible = True
            btnRaumbeenden.Visible = True
            btnBitmapanlegen.Visible = False
            btnBitmaploeschen.Visible = False
            btnBitmapverschieben.Visible = False
            btnBitmapveraendern.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The Boolean version acts only on True: it checks the room setting option and shows the room
    ''' buttons in place of the bitmap buttons. False changes nothing.
    ''' </summary>
    Private Sub Raum_Bitmap_umstellen(ByVal Wert As Boolean)
        If Wert = True Then
            rdoRaumeinstellung.Checked = True
            btnRaumanlegen.Visible = True
            btnRaumloeschen.Visible = True
            btnRAUMbenennen.Visible = True
            btnRaumbeenden.Visible = True
            btnBitmapanlegen.Visible = False
            btnBitmaploeschen.Visible = False
            btnBitmapverschieben.Visible = False
            btnBitmapveraendern.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' Returns the folder that holds the running assembly, taken from the directory of its file
    ''' location.
    ''' </summary>
    Private Function GetAppDLLPath_alt() As String
        Dim ExePath As String
        Dim exeDirectoryInfo As FileInfo
        ExePath = System.Reflection.Assembly.GetExecutingAssembly.Location
        ' Holen des Directory's, in dem die Executive abgelegt ist aus
        ' der DLL-Location
        exeDirectoryInfo = New FileInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
        Return exeDirectoryInfo.DirectoryName
    End Function

    ''' <summary>
    ''' Empties the shared list of rotated-table tags in place, so every holder of that list sees it
    ''' empty.
    ''' </summary>
    Private Sub Buttonrotiert_loeschen()
        Dim aRbuttons As New ArrayList

        aRbuttons = clsRotierteButtons.Rotierte_Buttons
        aRbuttons.Clear()
    End Sub

    ''' <summary>
    ''' With Wert True, rbName is appended to the existing shared list. With False, the list is
    ''' replaced by a new one that holds only rbName, and the earlier entries are dropped.
    ''' </summary>
    Private Sub Buttonrotiert_eintragen(ByVal Wert As Boolean, ByVal rbName As String)
        If Wert = True Then
            Dim aRbuttons As New ArrayList

            aRbuttons = clsRotierteButtons.Rotierte_Buttons
            aRbuttons.Add(rbName)
        Else
            Dim aR As New ArrayList

            aR.Add(rbName)

            clsRotierteButtons.Rotierte_Buttons = aR
        End If
    End Sub

    ''' <summary>
    ''' Maps Aktueller_Raum to its panel. Values 1 to 11 map to pnl1 to pnl11, and every other
    ''' value, including 0 or anything above 12, maps to pnl12.
    ''' </summary>
    Private Function aktPanel() As Panel
        If Aktueller_Raum = 1 Then
            aktPanel = pnl1
        ElseIf Aktueller_Raum = 2 Then
            aktPanel = pnl2
        ElseIf Aktueller_Raum = 3 Then
            aktPanel = pnl3
        ElseIf Aktueller_Raum = 4 Then
            aktPanel = pnl4
        ElseIf Aktueller_Raum = 5 Then
            aktPanel = pnl5
        ElseIf Aktueller_Raum = 6 Then
            aktPanel = pnl6
        ElseIf Aktueller_Raum = 7 Then
            aktPanel = pnl7
        ElseIf Aktueller_Raum = 8 Then
            aktPanel = pnl8
        ElseIf Aktueller_Raum = 9 Then
            aktPanel = pnl9
        ElseIf Aktueller_Raum = 10 Then
            aktPanel = pnl10
        ElseIf Aktueller_Raum = 11 Then
            aktPanel = pnl11
        Else
            aktPanel = pnl12
        End If
    End Function

    ''' <summary>
    ''' Same mapping as the version without parameters, but for an explicit room number; any value
    ''' outside 1 to 11 again gives pnl12.
    ''' </summary>
    Private Function aktPanel(ByVal pnummer As Integer) As Panel
        If pnummer = 1 Then
            aktPanel = pnl1
        ElseIf pnummer = 2 Then
            aktPanel = pnl2
        ElseIf pnummer = 3 Then
            aktPanel = pnl3
        ElseIf pnummer = 4 Then
            aktPanel = pnl4
        ElseIf pnummer = 5 Then
            aktPanel = pnl5
        ElseIf pnummer = 6 Then
            aktPanel = pnl6
        ElseIf pnummer = 7 Then
            aktPanel = pnl7
        ElseIf pnummer = 8 Then
            aktPanel = pnl8
        ElseIf pnummer = 9 Then
            aktPanel = pnl9
        ElseIf pnummer = 10 Then
            aktPanel = pnl10
        ElseIf pnummer = 11 Then
            aktPanel = pnl11
        Else
            aktPanel = pnl12
        End If
    End Function

    ''' <summary>
    ''' Marks the current room's panel as built in clsMaximieren. Rooms outside 1 to 11 set the flag
    ''' for panel 12, matching aktPanel.
    ''' </summary>
    Private Sub Panel_aktivieren()
        ' prüfen, welches Panel vorhanden ist

        If Aktueller_Raum = 1 Then
            clsMaximieren.Pnl1_akt = True
        ElseIf Aktueller_Raum = 2 Then
            clsMaximieren.Pnl2_akt = True
        ElseIf Aktueller_Raum = 3 Then
            clsMaximieren.Pnl3_akt = True
        ElseIf Aktueller_Raum = 4 Then
            clsMaximieren.Pnl4_akt = True
        ElseIf Aktueller_Raum = 5 Then
            clsMaximieren.Pnl5_akt = True
        ElseIf Aktueller_Raum = 6 Then
            clsMaximieren.Pnl6_akt = True
        ElseIf Aktueller_Raum = 7 Then
            clsMaximieren.Pnl7_akt = True
        ElseIf Aktueller_Raum = 8 Then
            clsMaximieren.Pnl8_akt = True
        ElseIf Aktueller_Raum = 9 Then
            clsMaximieren.Pnl9_akt = True
        ElseIf Aktueller_Raum = 10 Then
            clsMaximieren.Pnl10_akt = True
        ElseIf Aktueller_Raum = 11 Then
            clsMaximieren.Pnl11_akt = True
        Else
            clsMaximieren.Pnl12_akt = True
        End If
    End Sub

    ''' <summary>
    ''' Marks the panel of the given room number as built, using the same fallback to panel 12 as
    ''' aktPanel.
    ''' </summary>
    Private Sub Panel_aktivieren(ByVal pNummer As Integer)
        ' prüfen, welches Panel vorhanden ist

        If pNummer = 1 Then
            clsMaximieren.Pnl1_akt = True
        ElseIf pNummer = 2 Then
            clsMaximieren.Pnl2_akt = True
        ElseIf pNummer = 3 Then
            clsMaximieren.Pnl3_akt = True
        ElseIf pNummer = 4 Then
            clsMaximieren.Pnl4_akt = True
        ElseIf pNummer = 5 Then
            clsMaximieren.Pnl5_akt = True
        ElseIf pNummer = 6 Then
            clsMaximieren.Pnl6_akt = True
        ElseIf pNummer = 7 Then
            clsMaximieren.Pnl7_akt = True
        ElseIf pNummer = 8 Then
            clsMaximieren.Pnl8_akt = True
        ElseIf pNummer = 9 Then
            clsMaximieren.Pnl9_akt = True
        ElseIf pNummer = 10 Then
            clsMaximieren.Pnl10_akt = True
        ElseIf pNummer = 11 Then
            clsMaximieren.Pnl11_akt = True
        Else
            clsMaximieren.Pnl12_akt = True
        End If
    End Sub

    ''' <summary>
    ''' Reads the built flag that Panel_aktivieren sets for the current room, with the same fallback
    ''' to panel 12.
    ''' </summary>
    Private Function Panel_aufgebaut() As Boolean
        If Aktueller_Raum = 1 Then
            Panel_aufgebaut = clsMaximieren.Pnl1_akt
        ElseIf Aktueller_Raum = 2 Then
            Panel_aufgebaut = clsMaximieren.Pnl2_akt
        ElseIf Aktueller_Raum = 3 Then
            Panel_aufgebaut = clsMaximieren.Pnl3_akt
        ElseIf Aktueller_Raum = 4 Then
            Panel_aufgebaut = clsMaximieren.Pnl4_akt
        ElseIf Aktueller_Raum = 5 Then
            Panel_aufgebaut = clsMaximieren.Pnl5_akt
        ElseIf Aktueller_Raum = 6 Then
            Panel_aufgebaut = clsMaximieren.Pnl6_akt
        ElseIf Aktueller_Raum = 7 Then
            Panel_aufgebaut = clsMaximieren.Pnl7_akt
        ElseIf Aktueller_Raum = 8 Then
            Panel_aufgebaut = clsMaximieren.Pnl8_akt
        ElseIf Aktueller_Raum = 9 Then
            Panel_aufgebaut = clsMaximieren.Pnl9_akt
        ElseIf Aktueller_Raum = 10 Then
            Panel_aufgebaut = clsMaximieren.Pnl10_akt
        ElseIf Aktueller_Raum = 11 Then
            Panel_aufgebaut = clsMaximieren.Pnl11_akt
        Else
            Panel_aufgebaut = clsMaximieren.Pnl12_akt
        End If
    End Function

    ''' <summary>
    ''' Hides all twelve room panels; the caller is expected to show the one it needs afterwards.
    ''' </summary>
    Private Sub Panel_unsichtbar()
        ' alle Panels inaktiv setzen
        pnl1.Visible = False
        pnl2.Visible = False
        pnl3.Visible = False
        pnl4.Visible = False
        pnl5.Visible = False
        pnl6.Visible = False
        pnl7.Visible = False
        pnl8.Visible = False
        pnl9.Visible = False
        pnl10.Visible = False
        pnl11.Visible = False
        pnl12.Visible = False
    End Sub

    ''' <summary>
    ''' Places the extra elements of table bTag on the current room's panel in a row to the right of
    ''' the table. When an element would pass the right limit, that element and the ones after it
    ''' are moved to the left side. The table's position, size and angle are read from its row in
    ''' dtButtonsAuslesen.
    ''' </summary>
    Public Sub Kommatische_verschieben(ByVal bTag As String, Optional ByVal OvalB As Boolean = False)
        Dim Tischkomma As Integer
        Dim BreiteB As Integer
        Dim HoeheB As Integer
        Dim BPosX As Integer
        Dim BPosY As Integer
        Dim xGrenze As Integer
        Dim maximum As Boolean = False
        Dim ctrl As Control
        Dim rotiertVorhanden As Boolean = False
        Dim aktpnl As Panel

        ' springende Tische
        Dim AnzElemente As Integer
        Dim zaehler As Integer
        Dim ctrlTag As String
        Dim startStelle As Integer


        rotiertVorhanden = False

        aktpnl = aktPanel()
        ' Only the first row whose trimmed ButtonTag equals bTag is used. If no row matches,
        ' Tischkomma stays 0 and the method leaves without moving anything.
        For Each cRow In dtButtonsAuslesen.Rows
            rotiertVorhanden = False

            ' Button selektieren, die Tischzusammenlegung haben
            If Trim(cRow("ButtonTag")) = bTag Then
                Tischkomma = cRow("Tischkomma")
                ' Stored coordinates are scaled by the resolution factors, so positions follow the
                ' current screen size.
                BPosX = CInt(cRow("ButtonX")) * FaktorAufloesungX
                BPosY = CInt(cRow("buttony")) * FaktorAufloesungY

                ' A non-zero stored angle marks the table as rotated. This changes the oval size
                ' calculation and uses wider gaps of 10 in place of 2 between elements.
                If CInt(cRow("Winkel")) <> 0 Then
                    rotiertVorhanden = True
                End If

                ' For oval tables the scaling factors are swapped: the width uses
                ' FaktorAufloesungY and the height uses FaktorAufloesungX together with the
                ' joining extension.
                If OvalB = False Then
                    ' Tischbreite einlesen
                    BreiteB = CInt(CInt(cRow("SizeW")) * FaktorAufloesungX) + CInt(AnzElemente * TischzusammenlegenVerlängerung * FaktorAufloesungX)

                    ' Tischhöhe einlesen
                    HoeheB = CInt(cRow("SizeH")) * FaktorAufloesungY
                Else
                    ' Tischbreite einlesen
                    BreiteB = CInt(cRow("SizeW")) * FaktorAufloesungY

                    ' Tischhöhe einlesen
                    HoeheB = CInt(CInt(cRow("SizeH")) * FaktorAufloesungX) + CInt(AnzElemente * TischzusammenlegenVerlängerung * FaktorAufloesungX)

                    If rotiertVorhanden = True Then
                        Dim aR As New ArrayList

                        ' For a rotated oval table, the width and height are replaced by the size
                        ' of the box that encloses the rotated table, as computed by
                        ' OB_rechteck_berechnen.
                        aR = OB_rechteck_berechnen(BreiteB, HoeheB, cRow("Winkel"))

                        BreiteB = aR(0)
                        HoeheB = aR(1)
                    End If
                End If

                Exit For
            End If
        Next

        ' es können bis zu 9 Tische zusammengelegt werden
        If Tischkomma = 0 Then
            ' Tischkomma is the number of joined elements. Zero means the table has none, so there
            ' is nothing to place.
            Exit Sub
        End If

        AnzElemente = Anzahlzusammengelegter_Tische(bTag)

        ' rechts im Tisch vorhandene Elemente herausfinden
        For zaehler = 0 To Tischkomma - 1
            ' The elements are found by tag suffixes in steps of ten. With Tischkomma 3, the tags
            ' searched are "bTag,10", "bTag,20" and "bTag,30".
            startStelle = (zaehler + 1) * 10

            For Each ctrl In aktpnl.Controls
                ctrlTag = Trim(CType(ctrl.Tag, String))

                ' Alle Tische des aktuellen Tischs selektieren
                ' (Tag richtig belegt)
                If ctrlTag = "" & bTag & "," & startStelle & "" Then
                    If OvalB = False Then
                        ' Each element goes right of the table with a growing gap. For example,
                        ' with BPosX 100, BreiteB 80 and TischTeilungWidth 30, element 0 gets Left
                        ' 182 and element 1 gets Left 214. Oval tables use HoeheB in place of
                        ' BreiteB.
                        ctrl.Left = BPosX + BreiteB + (2 * (zaehler + 1)) + (zaehler * TischTeilungWidth)
                    Else
                        If rotiertVorhanden Then
                            ctrl.Left = BPosX + HoeheB + (10 * (zaehler + 1)) + (zaehler * TischTeilungWidth)
                        Else
                            ctrl.Left = BPosX + HoeheB + (2 * (zaehler + 1)) + (zaehler * TischTeilungWidth)
                        End If
                    End If

                    ' Every element takes the table's top edge and height, so the joined row lines
                    ' up with the table.
                    ctrl.Top = BPosY
                    ctrl.Height = HoeheB

                    ' wenn der Raum bis nicht bis zum Ende ausgefüllt ist,
                    ' wird die Grenze auf die vorhandene width erhöht.
                    If VmaxXPosition = maxXPosition Then
                        ' The right limit is maxXPosition, except when VmaxXPosition equals it and
                        ' the X factor is not 1; in that case the limit is scaled by
                        ' clsFaktor.FaktorX.
                        If clsFaktor.FaktorX = 1 Then
                            xGrenze = maxXPosition
                        Else
                            xGrenze = VmaxXPosition * clsFaktor.FaktorX
                        End If
                    Else
                        xGrenze = maxXPosition
                    End If

                    ' wenn die Grenze erreicht ist, wird nach links
                    ' zum vorhandenen Elemnt gegangen
                    ' bis zu maximal 9 Tische vorhanden sind
                    If (ctrl.Left + TischTeilungWidth) > xGrenze Then
                        ' The overflow check counts the element's whole width. Once it is set, the
                        ' outer loop stops, and zaehler keeps the index of the element that
                        ' overflowed.
                        maximum = True
                    End If

                    Exit For
                End If
            Next

            If maximum = True Then
                Exit For
            End If
        Next

        ' nach links weiterdrücken
        If maximum = True Then
            Dim lzaehler As Integer

            lzaehler = 1
            ' This pass restarts one element before the one that overflowed and places elements to
            ' the left of the table, counting outward from lzaehler 1. For example, with BPosX 100
            ' and TischTeilungWidth 30, the first element moved gets Left 66 (gap 2) or 50 (gap 10
            ' when rotated).
            For zaehler = (zaehler - 1) To (Tischkomma - 1)
                startStelle = (zaehler + 1) * 10

                For Each ctrl In aktpnl.Controls
                    ctrlTag = Trim(CType(ctrl.Tag, String))

                    ' Alle Tische des aktuellen Tischs selektieren
                    ' (Tag richtig belegt)
                    If ctrlTag = "" & bTag & "," & startStelle & "" Then
                        If rotiertVorhanden = True Then
                            ctrl.Left = BPosX - ((10 * (lzaehler + 1)) + (lzaehler * TischTeilungWidth))
                        Else
                            ctrl.Left = BPosX - ((2 * (lzaehler + 1)) + (lzaehler * TischTeilungWidth))
                        End If

                        ctrl.Top = BPosY
                        ctrl.Height = HoeheB

                        ' lzaehler goes up only when a matching control was found, so a missing
                        ' suffix does not leave an empty slot on the left.
                        lzaehler += 1

                        Exit For
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same placement as the version above, but it works on the panel passed in rather than on the
    ''' current room's panel, so a room that is not currently selected can be laid out.
    ''' </summary>
    Public Sub Kommatische_verschieben(ByVal vorhandener_Panel As Panel, ByVal bTag As String, Optional ByVal OvalB As Boolean = False)
        Dim Tischkomma As Integer
        Dim BreiteB As Integer
        Dim HoeheB As Integer
        Dim BPosX As Integer
        Dim BPosY As Integer
        Dim xGrenze As Integer
        Dim maximum As Boolean = False
        Dim ctrl As Control
        Dim rotiertVorhanden As Boolean = False
        Dim aktpnl As Panel

        ' springende Tische
        Dim AnzElemente As Integer
        Dim zaehler As Integer
        Dim ctrlTag As String
        Dim startStelle As Integer


        rotiertVorhanden = False

        aktpnl = vorhandener_Panel
        For Each cRow In dtButtonsAuslesen.Rows
            rotiertVorhanden = False

            ' Button selektieren, die Tischzusammenlegung haben
            If Trim(cRow("ButtonTag")) = bTag Then
                Tischkomma = cRow("Tischkomma")
                BPosX = CInt(cRow("ButtonX")) * FaktorAufloesungX
                BPosY = CInt(cRow("buttony")) * FaktorAufloesungY

                If CInt(cRow("Winkel")) <> 0 Then
                    rotiertVorhanden = True
                End If

                If OvalB = False Then
                    ' Tischbreite einlesen
                    BreiteB = CInt(CInt(cRow("SizeW")) * FaktorAufloesungX) + CInt(AnzElemente * TischzusammenlegenVerlängerung * FaktorAufloesungX)

                    ' Tischhöhe einlesen
                    HoeheB = CInt(cRow("SizeH")) * FaktorAufloesungY
                Else
                    ' Tischbreite einlesen
                    BreiteB = CInt(cRow("SizeW")) * FaktorAufloesungY

                    ' Tischhöhe einlesen
                    HoeheB = CInt(CInt(cRow("SizeH")) * FaktorAufloesungX) + CInt(AnzElemente * TischzusammenlegenVerlängerung * FaktorAufloesungX)

                    If rotiertVorhanden = True Then
                        Dim aR As New ArrayList

                        aR = OB_rechteck_berechnen(BreiteB, HoeheB, cRow("Winkel"))

                        BreiteB = aR(0)
                        HoeheB = aR(1)
                    End If
                End If

                Exit For
            End If
        Next

        ' es können bis zu 9 Tische zusammengelegt werden
        If Tischkomma = 0 Then
            Exit Sub
        End If

        AnzElemente = Anzahlzusammengelegter_Tische(bTag)

        ' rechts im Tisch vorhandene Elemente herausfinden
        For zaehler = 0 To Tischkomma - 1
            startStelle = (zaehler + 1) * 10

            For Each ctrl In aktpnl.Controls
                ctrlTag = Trim(CType(ctrl.Tag, String))

                ' Alle Tische des aktuellen Tischs selektieren
                ' (Tag richtig belegt)
                If ctrlTag = "" & bTag & "," & startStelle & "" Then
                    If OvalB = False Then
                        ctrl.Left = BPosX + BreiteB + (2 * (zaehler + 1)) + (zaehler * TischTeilungWidth)
                    Else
                        If rotiertVorhanden Then
                            ctrl.Left = BPosX + HoeheB + (10 * (zaehler + 1)) + (zaehler * TischTeilungWidth)
                        Else
                            ctrl.Left = BPosX + HoeheB + (2 * (zaehler + 1)) + (zaehler * TischTeilungWidth)
                        End If
                    End If

                    ctrl.Top = BPosY
                    ctrl.Height = HoeheB

                    ' wenn der Raum bis nicht bis zum Ende ausgefüllt ist,
                    ' wird die Grenze auf die vorhandene width erhöht.
                    If VmaxXPosition = maxXPosition Then
                        If clsFaktor.FaktorX = 1 Then
                            xGrenze = maxXPosition
                        Else
                            xGrenze = VmaxXPosition * clsFaktor.FaktorX
                        End If
                    Else
                        xGrenze = maxXPosition
                    End If

                    ' wenn die Grenze erreicht ist, wird nach links
                    ' zum vorhandenen Elemnt gegangen
                    ' bis zu maximal 9 Tische vorhanden sind
                    If (ctrl.Left + TischTeilungWidth) > xGrenze Then
                        maximum = True
                    End If

                    Exit For
                End If
            Next

            If maximum = True Then
                Exit For
            End If
        Next

        ' nach links weiterdrücken
        If maximum = True Then
            Dim lzaehler As Integer

            lzaehler = 1
            For zaehler = (zaehler - 1) To (Tischkomma - 1)
                startStelle = (zaehler + 1) * 10

                For Each ctrl In aktpnl.Controls
                    ctrlTag = Trim(CType(ctrl.Tag, String))

                    ' Alle Tische des aktuellen Tischs selektieren
                    ' (Tag richtig belegt)
                    If ctrlTag = "" & bTag & "," & startStelle & "" Then
                        If rotiertVorhanden = True Then
                            ctrl.Left = BPosX - ((10 * (lzaehler + 1)) + (lzaehler * TischTeilungWidth))
                        Else
                            ctrl.Left = BPosX - ((2 * (lzaehler + 1)) + (lzaehler * TischTeilungWidth))
                        End If

                        ctrl.Top = BPosY
                        ctrl.Height = HoeheB

                        lzaehler += 1

                        Exit For
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Removes from the current panel the table bTag's own control and all its extra elements.
    ''' Controls whose tag has no separator must match bTag by name exactly. Controls whose tag has
    ''' a separator are matched when their name up to and including that separator equals bTag plus
    ''' the separator.
    ''' </summary>
    Private Sub VorhandeneTische_loeschen(ByVal bTag As String)
        Dim aktPl As Panel
        Dim ctrl As Control
        Dim ctrlTag As String
        Dim KommaPos As Integer
        ' Button ctrlarray hinzugefügt um die vorhandenen Buttons
        ' zu erfassen, die dann später in dem pnl gelöscht werden.
        ' Wenn nach pnl.Controls durchlaufen wird, wird nicht jeder
        ' button gelöscht, da die Collection dabei enumeriert wird
        ' und die Position des Eliminierten buttons geht dann sozu-
        ' sagen verloren und man muss erneut nach einem button in der
        ' geänderten Collection suchen


        Dim ctrlarray As New ArrayList

        ' Wenn eine Maximierung vorhanden ist, dann nur die Buttons löschen,
        ' für die die Operation gilt.
        aktPl = aktPanel()

        For Each ctrl In aktPl.Controls
            ctrlTag = ctrl.Tag
            ' With Kultur_Schweiz a dot is the separator, otherwise a comma. The separator is
            ' looked for in the Tag, but the matching below uses the Name at that same position.
            If Kultur_Schweiz = True Then
                KommaPos = ctrlTag.IndexOf(".", 0)
            Else
                KommaPos = ctrlTag.IndexOf(",", 0)
            End If
            ' Kommatische und Buttons löschen (in aktuellem Panel)
            If KommaPos = -1 Then
                If Trim(ctrl.Name) = "" & bTag & "" Then
                    ctrlarray.Add(ctrl)
                End If
            Else
                If Kultur_Schweiz = True Then
                    ' Cutting the name just after the separator keeps "12,10" from matching a
                    ' table named "1": "12," is compared with "1," and they differ.
                    If Trim(ctrl.Name.Substring(0, KommaPos + 1)) = "" & bTag & "." Then
                        ctrlarray.Add(ctrl)
                    End If
                Else
                    If Trim(ctrl.Name.Substring(0, KommaPos + 1)) = "" & bTag & "," Then
                        ctrlarray.Add(ctrl)
                    End If
                End If
            End If
        Next

        ' Alle vorhandene Buttons löschen
        For Each ctrl In ctrlarray
            ' Removal happens only after the enumeration has finished, through the collected list.
            ' Each removed control is also disposed so that its window handle is released.
            aktPl.Controls.Remove(ctrl)
            ctrl.Dispose()
        Next

    End Sub

    ''' <summary>
    ''' Returns an ArrayList holding the enclosing width and height of an xw1 by xw2 rectangle
    ''' rotated by xWinkel degrees. Angles 0 and 180 return the sizes unchanged, and 90 swaps them;
    ''' any other angle is computed with sine and Pythagoras.
    ''' </summary>
    Private Function OB_rechteck_berechnen(ByVal xw1 As Integer, ByVal xw2 As Integer, ByVal xWinkel As Integer) As ArrayList
        Dim a, b As Double
        Dim xex, xey As Double
        Dim xrx, xry As Double
        Dim xra As Double

        ' Der Tischpan hat gewisse Probleme, wenn er mit um einen Grad versetzz-
        ' ten Winkeln arbeitet. Ggf hängt das mit der Ermittlung der in Grad
        ' angegebenen Radianten zusammen. Aufgrund dessen werden nur die Winkel
        ' 90, 180 und 270 Grad zugelassen.

        Dim clsA As New ArrayList


        ' Winkel muss in Radianten umgerechnet werden
        xra = xWinkel * PI / 180

        If xWinkel = 0 Or xWinkel = 180 Then
            clsA.Add(xw1)
            clsA.Add(xw2)

            Return clsA
        End If

        If xWinkel = 90 Then
            clsA.Add(xw2)
            clsA.Add(xw1)

            Return clsA
        End If

        ' The projection a is rounded to a whole number: a fractional part below 0.05 (including a
        ' negative one after CInt rounded up) takes the rounded value, anything else goes up by
        ' one. For example, 100 at 45 degrees gives 70.71, and CInt gives 71 with a difference of
        ' -0.29, so a becomes 71.
        a = xw1 * Math.Sin(xra)
        xex = a
        If a - CInt(a) <> 0 Then
            If a - CInt(a) < 0.05 Then
                a = CInt(a)
            Else
                a = CInt(a) + 1
            End If
        End If

        ' The other side uses the unrounded projection kept in xex. Sqrt(100² - 70.71²) gives
        ' 70.71, which is rounded the same way to 71.
        xey = Pow(xw1, 2) - Pow(xex, 2)
        xey = Sqrt(xey)
        If xey - CInt(xey) <> 0 Then
            If xey - CInt(xey) < 0.05 Then
                xey = CInt(xey)
            Else
                xey = CInt(xey) + 1
            End If
        End If

        ' The second side is handled the same way. For example, 50 at 45 degrees gives 35.36,
        ' whose fraction of 0.36 is at least 0.05, so b becomes 36; its other side, computed from
        ' the unrounded xrx, also becomes 36.
        b = xw2 * Math.Sin(xra)
        xrx = b
        ' Laut Istdaten zu rechnen, nicht laut Winkel
        If b - CInt(b) <> 0 Then
            If b - CInt(b) < 0.05 Then
                b = CInt(b)
            Else
                b = CInt(b) + 1
            End If
        End If

        xry = Pow(xw2, 2) - Pow(xrx, 2)
        xry = Sqrt(xry)
        If xry - CInt(xry) <> 0 Then
            If xry - CInt(xry) < 0.05 Then
                xry = CInt(xry)
            Else
                xry = CInt(xry) + 1
            End If
        End If

        ' The width is b + xey and the height is a + xry, so in the example above a 100 by 50
        ' table at 45 degrees needs a 107 by 107 box.
        clsA.Add(CInt(b + xey))
        clsA.Add(CInt(a + xry))

        OB_rechteck_berechnen = clsA
    End Function

    ' Farbe eines Tisches ändern. Die einzufärbenden Tische werden mit
    ' Shift-Klick geändert. Alle bereits eingefärbten Tische bleiben
    ' in ihrer Farbe.
    Public Sub Tischplanfarbe_zuweisen(ByVal Farbe As Integer)
        ' Farbe is treated as a packed 32-bit ARGB value. The chosen colour is shown on
        ' lblAktuelleFarbe, and Einfaerben turns on colouring mode for the following table clicks.
        Aktuelle_Farbe = Color.FromArgb(Farbe)
        lblAktuelleFarbe.BackColor = Aktuelle_Farbe
        Einfaerben = True
    End Sub

    ''' <summary>
    ''' Sets the second colour and shows it on lblZweiteFarbe. It also switches on colouring mode
    ''' and two-colour use, which stays on until other code clears ZweiFarbenVerwenden.
    ''' </summary>
    Public Sub Tischplanfarbe2_zuweisen(ByVal Farbe As Integer)
        Aktuelle_Farbe2 = Color.FromArgb(Farbe)
        lblZweiteFarbe.BackColor = Aktuelle_Farbe2
        Einfaerben = True
        ZweiFarbenVerwenden = True
    End Sub

End Class
