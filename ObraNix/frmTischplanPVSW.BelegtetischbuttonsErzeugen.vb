' Builds the button panels that show the occupied tables for the current server.
' Belegtetischbuttons_erzeugen removes the old paBT panels and filters the rows of belegteTischeDT
' into the queue alBuch. The filter depends on the server, practice mode and the own-tables
' checkbox. It then works out how many panels of up to 49 buttons are needed. For each panel,
' Berechnung_der_Belegtentischbuttons picks a grid and hands it to Belegtetischbuttons_anlegen,
' and each resulting button takes its label and colour from the next queued table. New panels are
' tracked in alAktPanel, and the cell size passes through the form fields zButtonWidth and
' zButtonHeight.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.SqlTypes
Imports Pervasive.Data.SqlClient


Imports ObraNix.TischplanDatenmanager
Imports ObraNix.TischplanModul
Imports ObraNix.MaskeTransTischplan
Imports ObraNix.MaskeLogException





Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form


#Region "Membervariables"

#End Region



#Region "Tischbuttons erzeugen (aktueller Tischplan (oberster Plan))"

    ''' <summary>
    ''' Rebuilds all occupied-table panels from scratch on each call. Old paBT panels are removed
    ''' first, so calling it again does not stack panels. Queued tables are consumed one per button,
    ''' in row order, across panels paBT1..paBTn.
    ''' </summary>
    Private Sub Belegtetischbuttons_erzeugen()

        Dim belegtTiNr As Double
        Dim ketische_als_dta As clsTischDaten

        Dim buttonZaehler As Integer

        Dim aktTiButton As Button

        ' Queue of clsTischDaten for the tables that pass the server filter. Each labelled button
        ' removes its entry, so the count left over is what the next panel is sized for.
        Dim alBuch As New ArrayList


        Dim aktPanel As New Panel

        Dim btAnzahl As Int32

        Dim belegt_ja As Boolean

        Dim belegt_fremd As Boolean = False

        Dim TinrComplete As String

        Dim Uebung As Boolean

        Dim aktketischina As String
        Dim aktketischnaExtern As String
        Dim Zimmergastname As String
        Dim RaumNr As Long
        Dim Zi_vorhanden As Boolean = False

        Dim PanelAnzahl As Integer

        ' Keys are the raw ketisqltinr texts of ZZ tables opened by another server. Buttons whose
        ' formatted number matches a key get Farbe_fremdbelegt.
        Dim belegtFremdTischnummer_Liste As Hashtable


        ' The checkbox state comes from nurEigeneTiVisible/nurEigeneTiChecked before filtering,
        ' because the filter below reads chkTiBedG.Checked.
        chkTiBedG.Visible = nurEigeneTiVisible ' bei allen außer 98 ist der Button vorhanden 
        chkTiBedG.Checked = nurEigeneTiChecked 'wenn aktiviert, dann Anzeige der eignenen Tische 'bei  98: beinhaltet die Sicht auf nur 98 Tische / bei den anderen Kellnern: 98 + der jeweilige Kellner

        belegtFremdTischnummer_Liste = New Hashtable()

        '---------------STEUERUNG der Anzeige ' NEU : Sachen, die im frühen IF auftreten, übersteuern die Logik im IF-ELSE 
        Dim oTiKomma As Boolean
        Dim Kn_vorhanden As Boolean

        oTiKomma = False
        Dim findeLeereButton As Boolean = False


        Kn_vorhanden = False
        Uebung = False
        btnName.Visible = True
        findeLeereButton = False
        AnzahlBelegtetische_gesamt = 0
        alBuch.Clear()
        ' Reset per call: AnzahlBelegtetische_gesamt ends up holding the number of panels, not the
        ' number of tables.
        ButtonDataset_erstellen(0, 14)

        ' An empty table source skips filtering entirely and leads to a single empty paBT1 panel
        ' below.
        If belegteTischeDT.Rows.Count = 0 Then
            findeLeereButton = False
        Else
            findeLeereButton = True
        End If

        For Each vorhPanel As Panel In alAktPanel
            Dim xName As String = vorhPanel.Name
            buttonZaehler = vorhPanel.Controls.Count
        Next

        Dim ctlControl As Control
        ' The controls are copied with ToList so that removing a panel does not change the
        ' collection being walked.
        For Each ctlControl In Me.Controls.Cast(Of Control)().ToList()
            If TypeOf ctlControl Is Panel Then
                ' Only panels whose name starts with "paBT" are removed and disposed, which are
                ' the ones this method creates. Other panels on the form stay.
                If ctlControl.Name.StartsWith("paBT", StringComparison.Ordinal) Then
                    Me.Controls.Remove(ctlControl)
                    alAktPanel.Remove(DirectCast(ctlControl, Panel))
                    ctlControl.Dispose()
                End If
            End If
        Next

        Dim panelName As String
        panelName = "paBT0"


        ' paBT0 is created on every call, with the extra True argument, and before any table
        ' panel. Table buttons are only ever placed on paBT1 onward.
        btPanel_anlegen(aktPanel, panelName, True)

        alAktPanel.Add(aktPanel)
        aktPanel.Visible = True
        aktPanel.BringToFront()



        If findeLeereButton = True Then
            For Each cRow In belegteTischeDT.Rows

                Dim tiretr As String

                Dim ketisdaten As New clsTischDaten


                ' A DBNull name gives an empty tina. A name that is empty or only whitespace
                ' leaves tina as the new clsTischDaten holds it.
                If IsDBNull(cRow("ketisqlname")) = False Then
                    If String.IsNullOrEmpty(cRow("ketisqlname")) = False Then
                        If CStr(cRow("ketisqlname")).Trim() <> String.Empty Then
                            ketisdaten.tina = cRow("ketisqlname")
                        End If
                    End If
                Else
                    ketisdaten.tina = String.Empty
                End If

                ' ketisqluebung must convert to an integer; only the value 1 marks a practice
                ' table.
                If CInt(cRow("ketisqluebung")) = 1 Then
                    Uebung = True
                Else
                    Uebung = False
                End If


                TinrComplete = cRow("ketisqltinr")


                tiretr = String.Empty
                Zi_vorhanden = False
                ' When ketisqlreart contains "+", its first character is dropped to get tiretr,
                ' e.g. "+125" becomes "125", and the row counts as a room booking. Remove(0, 1)
                ' drops the first character wherever the "+" is.
                If String.IsNullOrEmpty(cRow("ketisqlreart")) = False Then
                    If CStr(cRow("ketisqlreart")).Contains("+") Then

                        tiretr = CStr(cRow("ketisqlreart")).Remove(0, 1)
                        Zi_vorhanden = True

                    End If
                End If

                ' The table number is held as Double here. Its later text form therefore follows
                ' the current culture's decimal separator, which the Kultur_Schweiz branches
                ' depend on.
                belegtTiNr = cRow("ketisqltinr")

                ketisdaten.tinr = belegtTiNr
                ketisdaten.tiretr = tiretr
                ketisdaten.isZimmer = Zi_vorhanden


                ' Only rows owned by the current server or by the shared owner "ZZ" are
                ' considered; all other rows are ignored.
                If Trim(cRow("ketisqlke")) = Trim(aktueller_Bediener) Or Trim(cRow("ketisqlke")) = "ZZ" Then

                    ' Servers 98 and 10 get their own rows unconditionally. Their ZZ rows only
                    ' appear through the checkbox branch, because the else branch below excludes
                    ' both servers.
                    If aktueller_Bediener = "98" And (Trim(cRow("ketisqlke"))) = aktueller_Bediener.Trim Then

                        alBuch.Add(ketisdaten)

                    ElseIf aktueller_Bediener = "10" And (Trim(cRow("ketisqlke"))) = aktueller_Bediener.Trim Then

                        alBuch.Add(ketisdaten)
                    ElseIf chkTiBedG.Checked = True And Trim(cRow("ketisqlke")) = "ZZ" Then
                        ' wenn Haken in Chkb gesetzt, dann nur: eingene Tische bzw. eigen+98s  bzw. nur 98 TIsche ohen Tiersilber

                        If Uebungskellner = True Then

                            If Uebung = True Then

                                alBuch.Add(ketisdaten)
                            End If

                        Else

                            ' With the checkbox set and no practice server, a ZZ table with no
                            ' opening server is always shown. Otherwise it is shown only if it was
                            ' opened by aktueller_Bediener2 and the current server is neither 10
                            ' nor 98.
                            If IsDBNull(cRow("ketisqleroeffvonke")) Then
                                alBuch.Add(ketisdaten)
                            Else
                                If Trim(cRow("ketisqleroeffvonke")) = aktueller_Bediener2.Trim Then

                                    If aktueller_Bediener <> "10" Then
                                        If aktueller_Bediener <> "98" Then

                                            alBuch.Add(ketisdaten)

                                        End If
                                    End If
                                End If
                            End If

                        End If
                    Else
                        ' A practice server (Uebungskellner) only ever sees practice tables,
                        ' whoever owns them.
                        If Uebungskellner = True Then

                            If Uebung = True Then

                                alBuch.Add(ketisdaten)
                            End If

                        Else

                            ' Without the checkbox filter, ordinary servers see their own rows and
                            ' all ZZ rows; servers 10 and 98 never reach this add.
                            If aktueller_Bediener <> "10" Then

                                If aktueller_Bediener <> "98" Then

                                    alBuch.Add(ketisdaten)

                                    ' ZZ tables opened by a different server are still shown but
                                    ' recorded as foreign. Hashtable.Add throws if the same
                                    ' ketisqltinr text appears in two such rows.
                                    If Trim(cRow("ketisqlke")) = "ZZ" AndAlso Not IsDBNull(cRow("ketisqleroeffvonke")) AndAlso Trim(cRow("ketisqleroeffvonke")) <> aktueller_Bediener2.Trim Then

                                        Call belegtFremdTischnummer_Liste.Add(TinrComplete, Nothing)

                                    End If
                                End If
                            End If
                        End If

                    End If

                End If


            Next


            ' All filtering is done at this point. From here on, alBuch.Count is the number of
            ' buttons to label.
            belegtTiNr = 0
            btAnzahl = alBuch.Count

            ' jetzt testen, ob es noch weitere Panels 'pa'  geben soll, wegen zu vielen Buttons 
            Dim rest As Double
            Dim strpanelanzahl As String
            ' Panel count is the ceiling of tables/49, found by looking for the decimal separator
            ' in the culture-formatted quotient. For example, 60 tables gives 60/49 ≈ 1.22, so the
            ' integer part 1 plus 1 makes 2 panels; 49 gives "1" with no separator, so 1 panel.
            rest = CSng(btAnzahl / 49)
            strpanelanzahl = rest
            ' Kultur_Schweiz selects "." as the separator to search for; otherwise "," is used. If
            ' the flag and the actual number format disagree, the integer part is not found.
            If Kultur_Schweiz = True Then
                If strpanelanzahl.IndexOf(".") = -1 Then
                    PanelAnzahl = strpanelanzahl
                Else
                    PanelAnzahl = strpanelanzahl.Substring(0, strpanelanzahl.IndexOf("."))
                    PanelAnzahl = PanelAnzahl + 1
                End If
            Else
                If strpanelanzahl.IndexOf(",") = -1 Then
                    PanelAnzahl = strpanelanzahl
                Else
                    PanelAnzahl = strpanelanzahl.Substring(0, strpanelanzahl.IndexOf(","))
                    PanelAnzahl = PanelAnzahl + 1
                End If
            End If
        Else
            PanelAnzahl = 0
        End If

        AnzahlBelegtetische_gesamt = PanelAnzahl
        ' When no table passed the filter (or there were no rows), an empty paBT1 is still created
        ' so the panel area is not left without a plan panel.
        If AnzahlBelegtetische_gesamt = 0 Then
            Dim panelName0 As String
            Dim aktPanel0 As New Panel

            panelName0 = "paBT1"
            ' hier  btPanel_anlegen
            btPanel_anlegen(aktPanel0, panelName0)

            alAktPanel.Add(aktPanel0)
            aktPanel0.Visible = True
            aktPanel0.BringToFront()


        End If

        ' Für jedes Bedienpanel 1-n

        For z As Int32 = 1 To AnzahlBelegtetische_gesamt

            ' Each pass creates panel paBTz. It is sized for the tables still left in alBuch,
            ' because labelled tables are removed as the buttons are filled.
            Dim btPanel_ab1 As New Panel
            Dim aktPa_ab1 As Integer

            Dim aktButton As New Button
            Dim belegtetische As Integer

            aktPa_ab1 = 0
            belegtetische = 0

            If z > AnzahlBelegtetische_gesamt Then
                Exit Sub
            End If



            btAnzahl = alBuch.Count

            Dim panelName_ab1 As String
            panelName_ab1 = "paBT" & z & ""

            ' hier  btPanel_anlegen
            btPanel_anlegen(btPanel_ab1, panelName_ab1)

            alAktPanel.Add(btPanel_ab1)
            btPanel_ab1.Visible = True
            btPanel_ab1.BringToFront()

            ' Fewer than 50 remaining tables get a grid fitted to their count. 50 or more get the
            ' fixed 7x7 grid and spill into the next panel.
            If btAnzahl < 50 Then
                Berechnung_der_Belegtentischbuttons(btPanel_ab1.Width, btPanel_ab1.Height, btAnzahl, btPanel_ab1, False)
            Else
                Berechnung_der_Belegtentischbuttons(btPanel_ab1.Width, btPanel_ab1.Height, btAnzahl, btPanel_ab1, True)
            End If


            ButtonDataset_erstellen(0, 8)

            ' Each button on the new panel takes the first table still in alBuch. The inner loop
            ' only ever looks at the first entry because of the Exit For at its end.
            For Each aktTiButton In btPanel_ab1.Controls


                For Each ketische_als_dta In alBuch

                    aktTiButton.Name = "Tischbelegt " & ketische_als_dta.tinr & ""
                    aktTiButton.Tag = "" & ketische_als_dta.tinr & ""


                    Dim tisch_btinr As String
                    Dim tisch_btinrTemp As String
                    Dim nurTiNummer1 As String

                    ' tinr is a Double, so its text uses the current culture's decimal separator,
                    ' e.g. "12.5" or "12,5".
                    tisch_btinr = Trim(ketische_als_dta.tinr)
                    tisch_btinrTemp = Trim(ketische_als_dta.tinr)

                    If Kultur_Schweiz = True Then

                        ' tisch_btinrTemp is the displayed number. A single decimal digit is
                        ' padded to two, e.g. "12.5" becomes "12.50". The length minus the last
                        ' separator index equals 2 exactly when one digit follows the separator.
                        If tisch_btinrTemp.IndexOf(".") = -1 Then
                            tisch_btinrTemp = Trim(ketische_als_dta.tinr)
                        Else

                            If (tisch_btinrTemp.Length - (tisch_btinrTemp.LastIndexOf("."))) = 2 Then
                                tisch_btinrTemp = tisch_btinrTemp.Insert(tisch_btinrTemp.Length, "0")
                            End If
                        End If



                        ' A fractional table number becomes a sub-table. nurTiNummer1 keeps the
                        ' integer part and tisch_btinr becomes the number times 100, e.g. 12.5
                        ' gives "12" and "1250", and oTiKomma marks this case.
                        If tisch_btinr.IndexOf(".") <> -1 Then


                            Dim Schleife As Integer

                            Schleife = tisch_btinr.IndexOf(".")
                            nurTiNummer1 = tisch_btinr.Substring(0, Schleife)

                            tisch_btinr = Trim(CDbl(tisch_btinr) * 100)
                            oTiKomma = True
                        Else
                            tisch_btinr = Trim(ketische_als_dta.tinr)
                            oTiKomma = False

                            ' With a room suffix, a separator goes before the last character of
                            ' tiretr, so "125" becomes 12.5 in tiretrD. nurTiNummer1 becomes "12"
                            ' and tisch_btinr "1250".
                            If String.IsNullOrEmpty(ketische_als_dta.tiretr) Then
                                nurTiNummer1 = tisch_btinr
                            Else

                                tisch_btinr = ketische_als_dta.tiretr.Insert(ketische_als_dta.tiretr.Length - 1, ".")
                                ketische_als_dta.tiretrD = CDbl(tisch_btinr)


                                Dim Schleife As Integer

                                Schleife = tisch_btinr.IndexOf(".")
                                nurTiNummer1 = tisch_btinr.Substring(0, Schleife)

                                tisch_btinr = Trim(CDbl(tisch_btinr) * 100)
                            End If
                        End If

                        ' Whenever tiretr is set, this block repeats the suffix handling and
                        ' resets oTiKomma to False. As a result, a table with a room suffix always
                        ' takes the non-fractional label path below, even if its own number has
                        ' decimals.
                        If String.IsNullOrEmpty(ketische_als_dta.tiretr) Then
                        Else
                            tisch_btinr = Trim(ketische_als_dta.tinr)
                            oTiKomma = False

                            If String.IsNullOrEmpty(ketische_als_dta.tiretr) Then
                                nurTiNummer1 = tisch_btinr
                            Else

                                tisch_btinr = ketische_als_dta.tiretr.Insert(ketische_als_dta.tiretr.Length - 1, ".")
                                ketische_als_dta.tiretrD = CDbl(tisch_btinr)


                                Dim Schleife As Integer

                                Schleife = tisch_btinr.IndexOf(".")
                                nurTiNummer1 = tisch_btinr.Substring(0, Schleife)

                                tisch_btinr = Trim(CDbl(tisch_btinr) * 100)
                            End If

                        End If

                    Else

                        ' Same handling as the "." branch above, with "," as the decimal
                        ' separator. For example, "12,5" is shown as "12,50" and looked up as
                        ' "1250".
                        If tisch_btinrTemp.IndexOf(",") = -1 Then
                            tisch_btinrTemp = Trim(ketische_als_dta.tinr)
                        Else
                            If (tisch_btinrTemp.Length - (tisch_btinrTemp.LastIndexOf(","))) = 2 Then
                                tisch_btinrTemp = tisch_btinrTemp.Insert(tisch_btinrTemp.Length, "0")
                            End If
                        End If


                        If tisch_btinr.IndexOf(",") <> -1 Then
                            Dim Schleife As Integer


                            Schleife = tisch_btinr.IndexOf(",")
                            nurTiNummer1 = tisch_btinr.Substring(0, Schleife)

                            tisch_btinr = Trim(CDbl(tisch_btinr) * 100)

                            oTiKomma = True
                        Else
                            tisch_btinr = Trim(ketische_als_dta.tinr)

                            oTiKomma = False
                            If String.IsNullOrEmpty(ketische_als_dta.tiretr) Then
                                nurTiNummer1 = tisch_btinr
                            Else
                                tisch_btinr = ketische_als_dta.tiretr.Insert(ketische_als_dta.tiretr.Length - 1, ",")

                                ketische_als_dta.tiretrD = CDbl(tisch_btinr)
                                Dim Schleife As Integer


                                Schleife = tisch_btinr.IndexOf(",")
                                nurTiNummer1 = tisch_btinr.Substring(0, Schleife)

                                tisch_btinr = Trim(CDbl(tisch_btinr) * 100)

                            End If

                        End If
                        ' As in the "." branch, a non-empty tiretr overrides the fractional result
                        ' and forces oTiKomma to False.
                        If String.IsNullOrEmpty(ketische_als_dta.tiretr) Then
                        Else
                            tisch_btinr = Trim(ketische_als_dta.tinr)
                            oTiKomma = False

                            If String.IsNullOrEmpty(ketische_als_dta.tiretr) Then
                                nurTiNummer1 = tisch_btinr
                            Else

                                tisch_btinr = ketische_als_dta.tiretr.Insert(ketische_als_dta.tiretr.Length - 1, ",")
                                ketische_als_dta.tiretrD = CDbl(tisch_btinr)
                                Dim Schleife As Integer


                                Schleife = tisch_btinr.IndexOf(",")
                                nurTiNummer1 = tisch_btinr.Substring(0, Schleife)

                                tisch_btinr = Trim(CDbl(tisch_btinr) * 100)

                            End If
                        End If

                    End If


                    ' Label priority: first a guest registered on the table number, then a room
                    ' booking for nurTiNummer1, then a room read from the table itself. If none of
                    ' these applies, the table's own name is used.
                    If oTiKomma = False Then

                        ' belegterTischgastname and belegterTischgastname2 are read right after
                        ' this call. An empty primary name shows only the number; otherwise the
                        ' label has three lines: number, second name, name.
                        If Tischnummer_alsGastvorhanden(tisch_btinr) Then

                            aktketischina = belegterTischgastname
                            aktketischnaExtern = belegterTischgastname2

                            If aktketischina = "" Then
                                aktTiButton.Text = "" & tisch_btinrTemp & ""
                            Else
                                aktTiButton.Text = "" & tisch_btinrTemp & "" & System.Environment.NewLine & "" & aktketischnaExtern & "" & System.Environment.NewLine & "" & aktketischina & ""
                            End If

                        ElseIf Tischnummer_alsZimmervorhanden(nurTiNummer1, ketische_als_dta.tiretrD) Then
                            ' The room label "number :ZI +suffix" plus the guest name is used only
                            ' when a name was found and the row was marked as a room booking by
                            ' the "+" in ketisqlreart.
                            aktketischina = belegterTischgastname
                            If aktketischina = "" Or ketische_als_dta.isZimmer = False Then
                                aktTiButton.Text = "" & tisch_btinrTemp & ""
                            Else
                                aktTiButton.Text = "" & tisch_btinrTemp & " :ZI +" & ketische_als_dta.tiretr & System.Environment.NewLine & "" & aktketischina & ""
                            End If

                        Else

                            ' A room number of 0 means no room is linked to the table.
                            RaumNr = Tischnr_Zimmerauslesen(ketische_als_dta.tinr)
                            If RaumNr = 0 Then
                                Zi_vorhanden = False
                            Else
                                Zi_vorhanden = True
                                Zimmergastname = Tischbelegung_Nameauslesen(RaumNr)
                            End If

                            If Zi_vorhanden = False Then

                                ' A non-empty tina is shown as "number : name". In VB a string
                                ' compared with Nothing also matches an empty string, so empty and
                                ' null names both show the bare number.
                                If ketische_als_dta.tina <> Nothing Or String.IsNullOrEmpty(ketische_als_dta.tina) = False Then
                                    aktTiButton.Text = "" & tisch_btinrTemp & " : " & ketische_als_dta.tina & ""
                                Else
                                    aktTiButton.Text = "" & tisch_btinrTemp & ""
                                End If

                            Else
                                ' The name value "keindsvorhanden" is treated as no guest data:
                                ' the label shows "/XX room -" with no name line.
                                If Zimmergastname = "keindsvorhanden" Then
                                    aktTiButton.Text = "" & tisch_btinrTemp & "/XX " & RaumNr & " -"
                                Else
                                    ' Regular guests are marked "/SG" and other room guests "/ZI",
                                    ' each followed by the guest name on a second line.
                                    If Zimmernr_istStammgast(RaumNr) = False Then
                                        aktTiButton.Text = "" & tisch_btinrTemp & "/ZI " & RaumNr & " -" & System.Environment.NewLine & "" & Zimmergastname & ""
                                    Else
                                        aktTiButton.Text = "" & tisch_btinrTemp & "/SG " & RaumNr & " -" & System.Environment.NewLine & "" & Zimmergastname & ""
                                    End If
                                End If
                            End If

                        End If


                    Else

                        ' Fractional table numbers use the second form of the guest lookup (extra
                        ' True argument). The room lookup then gets tinr instead of tiretrD, and
                        ' the room label is not gated by isZimmer.
                        If Tischnummer_alsGastvorhanden(tisch_btinr, True) Then

                            aktketischina = belegterTischgastname
                            aktketischnaExtern = belegterTischgastname2

                            If aktketischina = "" Then
                                aktTiButton.Text = "" & tisch_btinrTemp & ""
                            Else
                                aktTiButton.Text = "" & tisch_btinrTemp & "" & System.Environment.NewLine & "" & aktketischnaExtern & "" & System.Environment.NewLine & "" & aktketischina & ""
                            End If

                        ElseIf Tischnummer_alsZimmervorhanden(nurTiNummer1, ketische_als_dta.tinr) Then

                            aktketischina = belegterTischgastname
                            If aktketischina = "" Then
                                aktTiButton.Text = "" & tisch_btinrTemp & ""
                            Else
                                aktTiButton.Text = "" & tisch_btinrTemp & " :ZI +" & ketische_als_dta.tiretr & System.Environment.NewLine & "" & aktketischina & ""
                            End If

                        Else

                            ' neu: Ausgaben ohne OrderCard-'Tiroller'leiste (index 9)
                            ButtonDataset_erstellen(0, 8)


                            ' Same room fallback as the non-fractional path: room 0 shows the
                            ' table name, otherwise an "/XX", "/ZI" or "/SG" label.
                            RaumNr = Tischnr_Zimmerauslesen(ketische_als_dta.tinr)
                            If RaumNr = 0 Then
                                Zi_vorhanden = False
                            Else
                                Zi_vorhanden = True
                                Zimmergastname = Tischbelegung_Nameauslesen(RaumNr)
                            End If

                            If Zi_vorhanden = False Then

                                If ketische_als_dta.tina <> Nothing Or String.IsNullOrEmpty(ketische_als_dta.tina) = False Then
                                    aktTiButton.Text = "" & tisch_btinrTemp & " : " & ketische_als_dta.tina & ""
                                Else
                                    aktTiButton.Text = "" & tisch_btinrTemp & ""
                                End If

                            Else
                                If Zimmergastname = "keindsvorhanden" Then
                                    aktTiButton.Text = "" & tisch_btinrTemp & "/XX " & RaumNr & " -"
                                Else
                                    If Zimmernr_istStammgast(RaumNr) = False Then
                                        aktTiButton.Text = "" & tisch_btinrTemp & "/ZI " & RaumNr & " -" & System.Environment.NewLine & "" & Zimmergastname & ""
                                    Else
                                        aktTiButton.Text = "" & tisch_btinrTemp & "/SG " & RaumNr & " -" & System.Environment.NewLine & "" & Zimmergastname & ""
                                    End If
                                End If
                            End If

                        End If

                    End If


                    ' Reset for each button so that a colour decision never carries over from the
                    ' previous table.
                    belegt_ja = False
                    belegt_fremd = False


                    ' Both lookups use the formatted display text tisch_btinrTemp, e.g. "12.50".
                    ' An entry only matches if it was stored with exactly the same text.
                    If belegtFremdTischnummer_Liste.Contains((tisch_btinrTemp)) Then
                        belegt_fremd = True

                    End If

                    If hashbelegteTische.Contains((tisch_btinrTemp)) Then
                        belegt_ja = True
                    End If

                    ' Foreign-opened tables take precedence over the other colours. Tables found
                    ' in hashbelegteTische are magenta and all others orange-red.
                    If belegt_fremd = True Then
                        aktTiButton.ForeColor = Color.Black
                        aktTiButton.BackColor = Farbe_fremdbelegt
                    Else
                        If belegt_ja = False Then

                            aktTiButton.ForeColor = Color.Black
                            aktTiButton.BackColor = Color.OrangeRed

                        Else

                            aktTiButton.ForeColor = Color.Black
                            aktTiButton.BackColor = Color.Magenta

                        End If
                    End If


                    ' Font size depends on how many buttons the panel holds, not on the length of
                    ' the label. Up to 36 buttons use 14pt, up to 42 use 12pt, and more use 10pt,
                    ' each scaled by FaktorAufloesungX. For example, a factor of 1.25 gives
                    ' CInt(17.5) = 18.
                    buttonZaehler = btPanel_ab1.Controls.Count
                    Dim strSchrifttyp As String
                    Dim intSchriftgroesse As Single
                    If buttonZaehler <= 36 Then


                        strSchrifttyp = "Arial"

                        intSchriftgroesse = CInt(14 * FaktorAufloesungX)

                    Else
                        If buttonZaehler <= 42 Then
                            strSchrifttyp = "Arial"
                            intSchriftgroesse = CInt(12 * FaktorAufloesungX)

                        Else
                            If buttonZaehler <= 49 Then
                                strSchrifttyp = "Arial"
                                intSchriftgroesse = CInt(10 * FaktorAufloesungX)

                            Else

                                strSchrifttyp = "Arial"
                                intSchriftgroesse = CInt(10 * FaktorAufloesungX)

                            End If

                        End If
                    End If

                    ' A new Font is created for every button. Its size is already whole-numbered
                    ' by CInt, though the variable is Single.
                    aktTiButton.Font = New Font("" & strSchrifttyp & "", intSchriftgroesse, FontStyle.Regular)

                    aktTiButton.AllowDrop = False


                    ' Leaving after the first entry makes alBuch work as a queue. The variable
                    ' keeps that entry so it can be removed below.
                    Exit For
                Next
                ' The labelled table is removed so the next button takes the next one. When alBuch
                ' is empty the inner loop does not run, the button keeps its text, and
                ' ArrayList.Remove of an object no longer in the list does nothing.
                alBuch.Remove(ketische_als_dta)

            Next

        Next

    End Sub
#End Region

#Region "Ausrechnen der Platzverteilung der Tischbuttons"

    ''' <summary>
    ''' Chooses a rows-by-columns grid for bAnzahl buttons and the cell size for the panel. The
    ''' sizes are stored in the form fields zButtonWidth/zButtonHeight rather than passed on, then
    ''' Belegtetischbuttons_anlegen is asked to lay out the grid.
    ''' </summary>
    Private Sub Berechnung_der_Belegtentischbuttons(ByVal bBreite As Integer, ByVal bHoehe As Integer, ByVal bAnzahl As Integer, ByVal aktPanel As Panel, ByVal mehrerePanels As Boolean)

        Dim btColumns As Integer
        Dim btRows As Integer

        ' The fitted grid is the smallest near-square one covering bAnzahl, e.g. 20 buttons on an
        ' 800x700 panel give 5 rows by 4 columns of 200x140 cells. Any bAnzahl above 49 matches no
        ' branch here, which the caller avoids by passing mehrerePanels for 50 or more.
        If mehrerePanels = False Then


            ' One or two buttons sit in a single row but keep third-of-panel cells, so they are
            ' not stretched. A count of 0 gives one row of zero columns.
            If bAnzahl <= 2 Then

                btRows = 1
                btColumns = bAnzahl
                zButtonWidth = CInt(bBreite / 3)
                zButtonHeight = CInt(bHoehe / 3)


            ElseIf bAnzahl <= 4 And bAnzahl >= 3 Then

                ' Three to nine buttons all share the 3x3 grid, so cell size stays the same across
                ' that range.
                btRows = 3
                btColumns = 3
                zButtonWidth = CInt(bBreite / 3)
                zButtonHeight = CInt(bHoehe / 3)

            ElseIf bAnzahl <= 6 And bAnzahl >= 5 Then

                btRows = 3
                btColumns = 3
                zButtonWidth = CInt(bBreite / 3)
                zButtonHeight = CInt(bHoehe / 3)


            ElseIf bAnzahl <= 9 And bAnzahl >= 7 Then

                btRows = 3
                btColumns = 3
                zButtonWidth = CInt(bBreite / 3)
                zButtonHeight = CInt(bHoehe / 3)


            ElseIf bAnzahl <= 12 And bAnzahl >= 10 Then

                ' From ten buttons on, rows grow before columns. Width divides by the column count
                ' and height by the row count, each rounded by CInt.
                btRows = 4
                btColumns = 3
                zButtonWidth = CInt(bBreite / 3)
                zButtonHeight = CInt(bHoehe / 4)


            ElseIf bAnzahl <= 16 And bAnzahl >= 13 Then

                btRows = 4
                btColumns = 4
                zButtonWidth = CInt(bBreite / 4)
                zButtonHeight = CInt(bHoehe / 4)


            ElseIf bAnzahl <= 20 And bAnzahl >= 17 Then

                btRows = 5
                btColumns = 4
                zButtonWidth = CInt(bBreite / 4)
                zButtonHeight = CInt(bHoehe / 5)

            ElseIf bAnzahl <= 25 And bAnzahl >= 21 Then

                btRows = 5
                btColumns = 5

                zButtonWidth = CInt(bBreite / 5)
                zButtonHeight = CInt(bHoehe / 5)


            ElseIf bAnzahl <= 30 And bAnzahl >= 26 Then

                btRows = 6
                btColumns = 5

                zButtonWidth = CInt(bBreite / 5)
                zButtonHeight = CInt(bHoehe / 6)


            ElseIf bAnzahl <= 36 And bAnzahl >= 31 Then

                btRows = 6
                btColumns = 6

                zButtonWidth = CInt(bBreite / 6)
                zButtonHeight = CInt(bHoehe / 6)


            ElseIf bAnzahl <= 42 And bAnzahl >= 37 Then

                btRows = 7
                btColumns = 6

                zButtonWidth = CInt(bBreite / 6)
                zButtonHeight = CInt(bHoehe / 7)


            ElseIf bAnzahl <= 49 And bAnzahl >= 43 Then

                btRows = 7
                btColumns = 7

                zButtonWidth = CInt(bBreite / 7)
                zButtonHeight = CInt(bHoehe / 7)

            End If
        Else


            ' When more panels follow, every full panel uses the 7x7 grid. That matches the
            ' 49-per-panel division used to count panels.
            btRows = 7
            btColumns = 7

            zButtonWidth = CInt(bBreite / 7)
            zButtonHeight = CInt(bHoehe / 7)
        End If

        ' Button creation starts at offset 0 with the grid just chosen. zButtonWidth and
        ' zButtonHeight must be set before this call because they are not passed as arguments.
        Belegtetischbuttons_anlegen(bAnzahl, 0, btRows, btColumns, aktPanel)


    End Sub

#End Region

End Class
