' Answers questions about seating-plan tables and resets the form's editing state. Most table
' checks scan in-memory DataTables (dtButtonsAuslesen, dtAllgemein, TischzusammenDT,
' ZimmerzuordnungDT), and several first refill them with ButtonDataset_erstellen and a numeric
' code. Room and regular-guest checks query telvevexAccess and return only a Boolean. The guest
' name they find goes into the shared fields belegterTischgastname and belegterTischgastname2,
' together with the fetched table, so callers must read those fields right after the call. The
' merge, split and colouring routines change TischzusammenDT and the active panel's controls, and
' the Abbrechen routines and Einstellungen_zurueckstellen clear the many mode flags and edit
' controls back to idle.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports Pervasive.Data.SqlClient
Imports TouchscreenKeyboard
Imports BtrvAccessIxvaza
Imports Reservierung
Imports DorraVo
Imports Ordercard
Imports MaskeTransTischplan
Imports MaskeLogException

Partial Public Class frmTischplanPVSW
    Inherits System.Windows.Forms.Form

#Region "Prüfungen Tisch"

    ' ermitteln, ob der angeklickte Button ein Tisch rund ist
    Public Function TischButton_ausgeben(ByVal obTag As String) As Boolean
        ' Takes the first row whose trimmed ButtonTag equals obTag. A set TischButton flag wins;
        ' otherwise the TischRund flag decides. If no row matches, the function falls through and
        ' returns the Boolean default False.
        For Each cRow In dtButtonsAuslesen.Rows
            If obTag = Trim(cRow("ButtonTag")) Then
                If 1 = CInt(cRow("TischButton")) Then ' Boolscher Wert DB: BitRund
                    TischButton_ausgeben = True
                    Exit Function
                Else
                    If 1 = CInt(cRow("TischRund")) Then
                        TischButton_ausgeben = True
                    Else
                        TischButton_ausgeben = False
                    End If
                    Exit Function
                End If
            End If
        Next

    End Function

    Public Function TischButton_Flach(ByVal obTag As String) As Boolean
        ' Depends only on the TischButton flag of the first matching row: True when the flag is
        ' not 1. TischRund is not looked at, and an unknown tag gives False.
        For Each cRow In dtButtonsAuslesen.Rows
            If obTag = Trim(cRow("ButtonTag")) Then
                If 1 = CInt(cRow("TischButton")) Then
                    TischButton_Flach = False
                    Exit Function
                Else
                    TischButton_Flach = True
                    Exit Function
                End If
            End If
        Next

    End Function

    Public Function ovalerButton_rotiert(ByVal obTag As String) As Boolean

        ' Any non-zero Winkel, including a negative one, counts as rotated. A tag with no row
        ' returns False.
        For Each cRow In dtButtonsAuslesen.Rows
            If obTag = Trim(cRow("ButtonTag")) Then
                If CInt(cRow("Winkel")) = 0 Then
                    ovalerButton_rotiert = False
                    Exit Function
                Else
                    ovalerButton_rotiert = True
                    Exit Function
                End If
            End If
        Next

    End Function

#End Region

#Region "Prüfungstischnr"

    '' alle Tischnummern auslesen
    Public Sub Alle_Tischnummern()
        Dim y As Integer = 0
        Dim tinr As String
        Dim tinr_laenge As Integer

        ' Refills dtAllgemein before reading it, so the array reflects the data loaded by this
        ' call.
        ButtonDataset_erstellen(0, 9)


        ' The loop only reads the row count and exits at once. ReDim with Count as the upper bound
        ' gives Count+1 slots, so after the fill below the last slot stays Nothing. An empty table
        ' never enters the loop and leaves AlleTischnummern as it was.
        For Each cRow In dtAllgemein.Rows
            tinr_laenge = cRow.Table.Rows.Count
            ReDim AlleTischnummern(tinr_laenge)
            Exit For
        Next

        For Each cRow In dtAllgemein.Rows
            tinr = Trim(cRow("Bezeichnung"))
            AlleTischnummern(y) = tinr
            'Zaehler 
            y = y + 1
        Next

    End Sub


    Public Function Tischnummer_vorhanden(ByVal Tinummer As String) As Boolean
        Dim y As Integer = 0
        ' Reloads dtAllgemein on every call. Both sides are trimmed before comparing, so " 12"
        ' matches "12". An empty table ends with the default False.
        ButtonDataset_erstellen(0, 9)
        For Each cRow In dtAllgemein.Rows

            If Trim(cRow("Bezeichnung")) = Trim(Tinummer) Then
                Tischnummer_vorhanden = True
                Return Tischnummer_vorhanden
            Else
                Tischnummer_vorhanden = False
            End If

        Next
        Return Tischnummer_vorhanden
    End Function


    ' da es Sondertische / Rundumbuttons es gibt, die keine Zimmer sind - also als Bezeichnung steht
    ' denn die Bezeichnung entspricht der Zimmernummer (außer bei Sondertischen/Rundumbuttons
    Public Function Tischnummer_alsZimmervorhanden(ByVal Tinummer As String, ByVal zimmer As Double) As Boolean

        ' Overload that also needs the guest's room number. A checked-in row counts only if its
        ' stored room value divided by 10 equals zimmer.
        Dim drSearchRoom As DataRow


        'Prüfen ob Belegungs-Tischnummer als Zimmer vorhanden ist
        Dim lTinummer As Long = CLng(Tinummer)


        'Prüfen ob die Tischnummer als Zimmernie ixistiert
        Datenbank_nichtgefunden = False
        ' Datenbankabfrage starten

        eingecheckteZimmerDT = telvevexAccess.GetTischplanKaziSearchRoom(CInt(Tinummer), False)
        'Abfrage auf null
        If eingecheckteZimmerDT.Rows.Count = 0 Then
            Tischnummer_alsZimmervorhanden = False
            Return Tischnummer_alsZimmervorhanden
        End If

        ' Schleife durchlaufen, um den eingecheckten Namen auszulesen
        Dim zimmerGefunden As Boolean = False
        belegterTischgastname = ""

        For Each drSearchRoom In eingecheckteZimmerDT.Rows
            ' The stored number carries one decimal place scaled by ten. For example, 1235 becomes
            ' 123.5, which matches zimmer = 123.5 but not 123.
            Dim doubZimmernr As Double = CDbl(drSearchRoom("ziZinrMitNachkomma")) / 10
            ' 1.09.2015
            If doubZimmernr = zimmer Then
                zimmerGefunden = True
                ' A matching row with a null name does not end the loop, so a later matching row
                ' that has a name can still supply belegterTischgastname.
                If IsDBNull(drSearchRoom("ziName")) Then
                    belegterTischgastname = ""
                Else
                    belegterTischgastname = Trim(drSearchRoom("ziName"))
                    Exit For
                End If
            End If
        Next

        ' This returns True only when a row matched zimmer. Otherwise belegterTischgastname is
        ' left empty.
        Tischnummer_alsZimmervorhanden = zimmerGefunden

        Return Tischnummer_alsZimmervorhanden

    End Function
    ' da es Sondertische / Rundumbuttons es gibt, die keine Zimmer sind - also als Bezeichnung steht
    ' denn die Bezeichnung entspricht der Zimmernummer (außer bei Sondertischen/Rundumbuttons
    Public Function Tischnummer_alsZimmervorhanden(ByVal Tinummer As String) As Boolean

        ' Overload without a room filter: any row returned for the table number makes the result
        ' True, whether or not a name was found.
        Dim drSearchRoom As DataRow


        'Prüfen ob Belegungs-Tischnummer als Zimmer vorhanden ist
        Dim lTinummer As Long = CLng(Tinummer)


        'Prüfen ob die Tischnummer als Zimmernie ixistiert
        Datenbank_nichtgefunden = False
        ' Datenbankabfrage starten

        eingecheckteZimmerDT = telvevexAccess.GetTischplanKaziSearchRoom(CLng(Tinummer), False)
        'Abfrage auf null
        If eingecheckteZimmerDT.Rows.Count = 0 Then
            Tischnummer_alsZimmervorhanden = False
            Return Tischnummer_alsZimmervorhanden
        End If

        ' Schleife durchlaufen, um den eingecheckten Namen auszulesen

        For Each drSearchRoom In eingecheckteZimmerDT.Rows
            ' The name comes from the first row with a non-null ziName. If every row is null, the
            ' name is "".
            If IsDBNull(drSearchRoom("ziName")) Then
                belegterTischgastname = ""
            Else
                belegterTischgastname = Trim(drSearchRoom("ziName"))
                Exit For
            End If

        Next


        Tischnummer_alsZimmervorhanden = True

        Return Tischnummer_alsZimmervorhanden

    End Function

    Public Function Tischnummer_alsGastvorhanden(ByVal Tinummer As String) As Boolean

        ' Looks the number up as a regular guest. CLng(CDbl(...)) and CLng both throw on text that
        ' is not numeric, before any query runs.
        Dim drGast As DataRow


        'Prüfen ob Belegungs-Tischnummer als Zimmer vorhanden ist
        Dim lTinummer As Long = CLng(CDbl(Tinummer))


        'Prüfen ob die Tischnummer als Gast nicht ixistiert
        Datenbank_nichtgefunden = False
        ' Datenbankabfrage starten

        StammgaesteDT = telvevexAccess.GetTischplanKaga(CLng(Tinummer), False)

        'Abfrage auf null
        If StammgaesteDT.Rows.Count = 0 Then
            Tischnummer_alsGastvorhanden = False
            Return Tischnummer_alsGastvorhanden
        End If
        ' Only the first guest row is used: the surname goes to belegterTischgastname and
        ' gasqlvorname to belegterTischgastname2, or "" when that is null.
        For Each drGast In StammgaesteDT.Rows
            belegterTischgastname = Trim(drGast("gasqlnachname"))
            If Not IsDBNull(drGast("gasqlvorname")) Then
                belegterTischgastname2 = Trim(CStr(drGast("gasqlvorname")))
            Else
                belegterTischgastname2 = ""
            End If
            Exit For

        Next

        Tischnummer_alsGastvorhanden = True

        Return Tischnummer_alsGastvorhanden

    End Function

    Private Function Tischnummer_alsGastvorhanden(ByVal Tinummer As String, ByVal belTisch As Boolean) As Boolean

        ' Same lookup as the public overload, but the second name field is read from gasqlname2
        ' instead of gasqlvorname.
        Dim drGast As DataRow


        'Prüfen ob Belegungs-Tischnummer als Zimmer vorhanden ist
        Dim lTinummer As Long = CLng(Tinummer)


        'Prüfen ob die Tischnummer als Gast nicht ixistiert
        Datenbank_nichtgefunden = False
        ' Datenbankabfrage starten

        StammgaesteDT = telvevexAccess.GetTischplanKaga(CLng(Tinummer), False)

        'Abfrage auf null
        If StammgaesteDT.Rows.Count = 0 Then
            Tischnummer_alsGastvorhanden = False
            Return Tischnummer_alsGastvorhanden
        End If
        For Each drGast In StammgaesteDT.Rows
            belegterTischgastname = Trim(drGast("gasqlnachname"))
            If Not IsDBNull(drGast("gasqlname2")) Then
                belegterTischgastname2 = Trim(drGast("gasqlname2"))
            Else
                belegterTischgastname2 = ""
            End If
            Exit For

        Next

        Tischnummer_alsGastvorhanden = True

        Return Tischnummer_alsGastvorhanden

    End Function
#End Region


#Region "Raum"

    ' Tische des Raumes mit nRaum auswählen
    Private Sub RaumTische_auswaehlen(ByVal rNummer As Integer, ByVal nRaum As Integer)

        ' 01.08.2011
        ButtonDataset_erstellen(rNummer, 22)

        ' AktuelleRaumnummer is set before the code-3 load and the disabling calls, so they see
        ' the newly chosen room.
        AktuelleRaumnummer = nRaum
        ButtonDataset_erstellen(nRaum, 3)

        Raum_disablen()     ' alle Räume außer den, in welchem das Buttongrößen-Panel gezeigt wird, werden disabled

        Buttons_enablen(False)    ' alle Tische werden disabled

        ' Room 0 stops after all tables and rooms have been disabled, so no room is built for it.
        If nRaum = 0 Then
            Exit Sub
        End If

        CreateRaum()        ' 25.01.2011

    End Sub

    Public Sub TischZugehoerigkeit_auslesen(ByVal sender As Object, ByVal bTag As String)

        ' alle Tische der Zusammenlegung auslesen
        ' jede einzelne davon auf nicht sichtbar setzen


        Dim altables As New ArrayList
        ' The merged tags are copied into altables first. The loop below then works over a fixed
        ' list, whatever each deletion does to TischzusammenDT.
        For Each cRow In TischzusammenDT.Rows
            If bTag = Trim(cRow("Tischnummer")) Then
                altables.Add(CStr(cRow("Zusammengelegt")))
            End If
        Next


        Dim crdatensatz As String
        For Each crdatensatz In altables
            ' For each merged partner, calls Tischzusammenlegen with 1, then deletes the merge
            ' record whose ID is built from the main tag and the partner tag.
            Tischzusammenlegen(crdatensatz, 1)

            Dim TaktuelleID As Integer
            TaktuelleID = Tischzusammen_IDberechnen(bTag, crdatensatz)
            Tischzusammen_loeschen(TaktuelleID)

        Next

        ' Reloads with codes 99 and 22 after all deletions so the plan shows the split tables. All
        ' table buttons are then disabled.
        ButtonDataset_erstellen(AktuelleRaumnummer, 99)
        ButtonDataset_erstellen(Aktueller_Raum, 22)

        Buttons_enablen(False)

    End Sub


    Private Function Anzahlzusammengelegter_Tische(ByVal bTag As String) As Integer
        Dim Anzahl As Integer
        Dim drdatensatz As DataRow
        ' Counts every TischzusammenDT row whose trimmed Tischnummer equals bTag. No match gives
        ' 0.
        For Each drdatensatz In TischzusammenDT.Rows
            If bTag = Trim(drdatensatz("Tischnummer")) Then
                ' Gefunden
                Anzahl += 1
            End If
        Next

        Return Anzahl

    End Function

    Private Function IstTisch_rund(ByVal bTag As String) As Boolean
        ' ist Tisch rund/oval (z.B.)
        For Each drButtondetails As DataRow In dtButtonsAuslesen.Rows
            ' Only the TischRund flag counts here, unlike TischButton_ausgeben. An unknown tag
            ' gives False.
            If bTag = Trim(drButtondetails("ButtonTag")) Then
                If CInt(drButtondetails("TischRund")) = 1 Then
                    IstTisch_rund = True
                Else
                    IstTisch_rund = False
                End If
                Return IstTisch_rund
            End If
        Next

    End Function

    Private Function Tischzusammen_IDberechnen(ByVal tNummer As String, ByVal tZusammen As String) As Integer
        Dim tNummer_l As Integer, tZusammen_l As Integer
        Dim TnummerID As Integer

        ' Both tags must be longer than seven characters and have a numeric rest, or Substring or
        ' CInt throws. The rest is parsed as an integer, so leading zeros are lost.
        tNummer_l = tNummer.Length
        tNummer_l -= 7                 ' Endung wird übernommen

        tNummer_l = CInt(tNummer.Substring(7, tNummer_l))

        tZusammen_l = tZusammen.Length
        tZusammen_l -= 7
        tZusammen_l = CInt(tZusammen.Substring(7, tZusammen_l))

        ' The two numbers are joined as text, not added. For example, rests "12" and "5" give 12
        ' and 5, then "125", then ID 125.
        TnummerID = CInt("" & tNummer_l & "" & tZusammen_l & "")

        Return TnummerID

    End Function


    ' alle Nummern der Haupttische ermitteln, bei denen nur ein Tisch teilgenommen hat
    ' damit ist es einfach, die anderen Nummern einfärben zu können
    Private Function ZusammengelegtTische_Haupttisch() As ArrayList
        ' Refills TischzusammenDT with code 6 for the current room before collecting the
        ' main-table numbers.
        ButtonDataset_erstellen(Aktueller_Raum, 6)
        Dim vTische As New ArrayList


        Dim DbohneStruk_Tinummer As String, sbohneStruk_Tinummer As String
        ' A number is dropped only when it equals the number just before it. Duplicates are
        ' therefore removed only if equal numbers are adjacent in the table's row order.
        For Each drTischzusammen As DataRow In TischzusammenDT.Rows
            sbohneStruk_Tinummer = Trim(CStr(drTischzusammen("Tischnummer")))

            ' DbohneStruk_Tinummer starts as Nothing, which VB treats as equal to "", so the first
            ' row is always added.
            If DbohneStruk_Tinummer = "" Then
                vTische.Add(sbohneStruk_Tinummer)
                DbohneStruk_Tinummer = sbohneStruk_Tinummer
            Else
                If DbohneStruk_Tinummer = sbohneStruk_Tinummer Then
                    Continue For
                Else
                    vTische.Add(sbohneStruk_Tinummer)
                    DbohneStruk_Tinummer = sbohneStruk_Tinummer
                End If
            End If

        Next

        Return vTische

    End Function

    ' wenn Zimmerzuordnung aufgehoben wird, bedeutet dies, dass alle Zimmerzuordnungen eingefärbt sind
    ' den Haupttisch finden
    Private Function nurZimmerzuordnungen() As ArrayList
        ButtonDataset_erstellen(0, 12)

        Dim vaelleTische As New ArrayList
        Dim CauchTinr As Double
        Dim CbohneStruk_Tinummer As String
        For Each drzimmerzuordnung As DataRow In ZimmerzuordnungDT.Rows
            ' Tischnummer is read as a Double, and Trim turns it into text before the table number
            ' is passed to Tischnummer_Tagauslesen. Every row adds one entry, with no duplicate
            ' check.
            CauchTinr = drzimmerzuordnung("Tischnummer")
            CbohneStruk_Tinummer = Tischnummer_Tagauslesen(Trim(CauchTinr))
            vaelleTische.Add(CbohneStruk_Tinummer)
        Next

        Return vaelleTische

    End Function

    ' wenn Zimmerzuordnung aufgehoben wird, bedeutet dies, dass alle Zimmerzuordnungen eingefärbt sind
    Private Sub Haupttisch_einfaerben(ByVal alI As ArrayList)
        ' alI steht für zusammengelegte Tische

        Dim alIAnzahl As Integer
        Dim panel As Panel
        Dim btn As Button
        Dim CoB As OvalButton
        Dim btnInhalt As String, btnInhalt2 As String

        Dim gefunden As Boolean = False

        Dim istZimmer As Boolean = False      ' panle 20-6 - R20/01
        Dim ZName As Long                     ' panle 20-6 - R20/01

        Dim laenge1 As Integer, laenge2 As Integer

        panel = aktPanel()

        ButtonDataset_erstellen(0, 13)

        ' Walks every control on the active panel. Controls whose Name is in alI are coloured; all
        ' others are hidden at the end of the outer loop.
        For Each btns As Control In panel.Controls
            gefunden = False

            For Each Tisch As String In alI

                If btns.Name = Tisch Then
                    btnInhalt = btns.Text
                    ' Cuts the text to the part between the slash and the character before the
                    ' first dash. For example, "A/12 - B" has "/" at 1 and "-" at 5, so
                    ' Substring(2, 2) gives "12". Without a dash, or when the dash is too close,
                    ' the text stays whole.
                    If btnInhalt.IndexOf("/") <> -1 Then                ' alle Zeichen bis zum Schrägstrich löschen
                        laenge1 = btnInhalt.IndexOf("/")
                        laenge2 = btnInhalt.IndexOf("-")
                        If laenge1 + 2 < laenge2 Then
                            btnInhalt = btnInhalt.Substring(laenge1 + 1, laenge2 - laenge1 - 2)        ' ausgeben nach dem Schrägstrich
                        End If
                    End If

                    ' aus tinrzuordnung herausnehmen                    ' vom Bediener eingebene Tischnummer (tnr_neu) mit der tischnummer aus diesem Button vergleichen
                    If btnInhalt = "" Then
                        ' An empty caption falls back to the button's Bezeichnung. A non-zero
                        ' result from Tischnr_Zimmerauslesen marks it as a room and keeps that
                        ' number in ZName.
                        btnInhalt = ButtonTag_Bezeichnungauslesen(Trim(btns.Tag))

                        '07.2.2014 - vor Anfärben auch nach Tischnummer in Bezeichnung suchen
                        If Tischnr_Zimmerauslesen(CLng(btnInhalt)) = 0 Then          ' herausfinden, ob eine ZImmernummer hinterlegt ist
                            istZimmer = False
                        Else
                            istZimmer = True
                            ZName = Trim(btnInhalt)
                        End If
                        ' Anfärben, falls Tischnummer und Bezeichnung übereinstimmen
                        '13.12.2013 Ende

                    ElseIf btnInhalt.StartsWith("S") Or btnInhalt.StartsWith("Z") Then  ' hier können mehrere Zimmerzuordnungen bestehen (S3;..)
                        ' Captions starting with S or Z lose their first three characters. The
                        ' numeric rest is turned into a room number by Zimmernr_Tischauslesen.
                        istZimmer = True
                        btnInhalt = btnInhalt.Substring(3)
                        ZName = Zimmernr_Tischauslesen(CLng(btnInhalt))
                    Else
                        istZimmer = False
                    End If

                    ' p20-6 - R20/01 Ende

                    If Zimmerzuordnungaufheben = True Then
                        ' Buttonfarbe nicht einfärben, AUSGENOMMEN Zimmerzuordnung
                        If TypeOf btns Is Button Then
                            ' When releasing a room assignment, buttons turn PeachPuff, and a room
                            ' button's caption becomes the room number held in ZName.
                            btn = CType(btns, Button)
                            btn.BackColor = Color.PeachPuff
                            btn.ForeColor = Color.Black
                            ' p20-6 - R20/01 Zimmernr einsetzen
                            If istZimmer = True Then
                                btn.Text = ZName
                            End If
                        ElseIf TypeOf btns Is OvalButton Then
                            CoB = btns
                            CoB.StartColor = Color.PeachPuff
                            CoB.EndColor = Color.PeachPuff
                            CoB.ForeColor = Color.Black
                            ' p20-6 - R20/01 Zimmernr einsetzen
                            If istZimmer = True Then
                                CoB.text = ZName
                            End If

                        Else
                            btns.ForeColor = Color.Red
                            ' p20-6 - R20/01 Zimmernr einsetzen
                            If istZimmer = True Then
                                btns.Text = ZName
                            End If
                        End If
                    Else

                        ' Without a release, merged tables are marked MediumOrchid. Controls that
                        ' are neither Button nor OvalButton only get red text in both cases.
                        If TypeOf btns Is Button Then
                            btn = CType(btns, Button)
                            btn.BackColor = Color.MediumOrchid
                            btn.ForeColor = Color.Black
                        ElseIf TypeOf btns Is OvalButton Then
                            CoB = btns
                            CoB.StartColor = Color.MediumOrchid
                            CoB.EndColor = Color.MediumOrchid
                            CoB.ForeColor = Color.Black
                        Else
                            btns.ForeColor = Color.Red
                        End If

                    End If
                    gefunden = True

                End If
            Next

            ' Controls outside alI are hidden because, as the comment notes, their back colour
            ' could not otherwise be changed while marked.
            If gefunden = False Then
                ' Textbox auf nicht sichtbar setzen, da sonst Button markiert ist und Backcolor
                ' nicht verändert werden kann
                btns.Visible = False
            End If

        Next

    End Sub

#End Region

    Public Sub TischTeilungen_auslesen(ByVal bTag As String)
        Dim Tischkomma As Integer
        Dim sender As New Object
        Dim e As New EventArgs

        ' Raises Tischkomma of the first matching button by one and saves it. When the value is
        ' already 9, the sub leaves at once, without the cancel call and without setting
        ' Tisch_Komma.
        For Each cRow In dtButtonsAuslesen.Rows
            If bTag = Trim(cRow("ButtonTag")) Then
                Tischkomma = cRow("Tischkomma")
                If Tischkomma = 9 Then
                    Exit Sub
                End If

                Tischkomma = Tischkomma + 1

                TischTeilen_Speichern(bTag, Tischkomma)
                Exit For
            End If
        Next

        ' Runs even when no row matches bTag. Tisch_Komma is set only after cmdAbbrechen_Click has
        ' run, so that handler cannot clear it.
        cmdAbbrechen_Click(sender, e)
        Tisch_Komma = True

    End Sub


#Region "Abbrechen"
    ' 17.06.2011
    Public Sub Abbrechen()
        ' p20-10
        Buttons_enablen(False)
        ' Buttons are first disabled and then re-enabled by the reset with True, so all tables end
        ' up enabled.
        Einstellungen_zurueckstellen(True)
    End Sub
    ' panle 20-6 - R20/01
    Public Sub Abbrechen2()
        Dim sender As New Object, e As New EventArgs
        cmdAbbrechen_Click(sender, e)
        ' After the cancel handler, the release button colour and the assignment buttons are put
        ' back separately.
        btnAufheben.ForeColor = Color.Aqua
        Zuordnungsbuttons_zurueckstellen()

    End Sub
    ' p20-6 - R20/01 Ende
    Public Sub Abbrechen3()
        Dim sender As New Object, e As New EventArgs
        btnAbbrechen_Click(sender, e)

    End Sub
    ' panle 20-17 - R20/14
    Public Sub Abbrechen4()
        Dim label1 As Integer, label2 As Integer      '  20-41 - R20/31

        Dim sender As New Object, e As New EventArgs
        btnAbbrechen_Click(sender, e)

        ' Room buttons are counted before and after the rebuild. Zimmer_disablen runs only when
        ' the count changed.
        label1 = Raumbuttons_zaehlen()      ' 20-41 - R20/31
        Raum_neuaufbauen()                  ' 25.1.2011
        label2 = Raumbuttons_zaehlen()      ' 20-41 - R20/31
        If label1 <> label2 Then            ' 20-41 - R20/31
            Zimmer_disablen()
        End If
    End Sub
    ' panle 20-17 - R20/14 Ende
    ' 30.06.2011 
    Public Sub Abbrechen5()

        ' The code-1 reload comes before the rebuild and the listbox refresh, so both use the
        ' reloaded data.
        ButtonDataset_erstellen(Aktueller_Raum, 1)            ' ist für ZImmerzuordnung nötig
        nurButtons_neuaufbauen()                                ' nur Button ungefärbt bei Zimmerzuordnung - alles neu laden
        ZimmerListbox_auslesen()                                ' Listbox neu laden, damit derjenige Tisch nicht mehr ausgegeben wird

    End Sub
    Public Sub Abbrechen_nachZuordnungloeschen(ByVal Tinr_statt_Zinr As String)

        Dim sender As New Object, e As New EventArgs
        ' The assignment is deleted before the reload, so the rebuilt buttons and the room list no
        ' longer show it. The flags are cleared before nurButtons_neuaufbauen runs.
        TischZimmerzugehoerigkeit_loeschen(Tinr_statt_Zinr)     ' Zuordnung wird entfernt, da Zimmer ausgecheckt

        ButtonDataset_erstellen(Aktueller_Raum, 1)
        Zimmerzuordnungaufheben = False
        Tischzusammen_aufheben = False
        nurButtons_neuaufbauen()
        ZimmerListbox_auslesen()        ' alle Zimmer anzeigen
        Bitmap_sendback()
        btnAufheben.ForeColor = Color.Aqua
    End Sub

    Public Sub Abbrechen_nachzusammenlegen()
        ' nach Zusammenlegen die Bargaeste auch
        Buttons_enablen(False)      ' alle Buttons sperren

    End Sub

#End Region

    Public Sub Zimmerzuordnung_speichern(ByVal tNr As Long, ByVal zNr As Long)
        ' speichern

        NeueZimmerzuordnung_speichern(tNr, zNr)

        ' 4.2.2014 geändert wegen fehlender selectedindex
        ZimmerListbox_auslesen(lstbZimmerzuordnung.SelectedIndex + 1)
        ' The listbox is reloaded with SelectedIndex + 1, so with nothing selected (-1) it gets 0.
        Bitmap_sendback()

    End Sub

    ''' <summary>
    ''' SWP_NOMOVE and SWP_NOSIZE make SetWindowPos ignore the zero position and size, so the form
    ''' is only hidden, not moved or shrunk.
    ''' </summary>
    Public Sub Verstecken()
        ' Form verstecken

        SetWindowPos(Me.Handle.ToInt32(), 0, 0, 0, 0, 0, SWP_HIDEWINDOW Or SWP_NOMOVE Or SWP_NOSIZE)

    End Sub

    Public Sub Close_Tischplan()

        Dim sender As New Object, e As New EventArgs

        ' Runs the cancel handler so the edit modes are reset before the form closes.
        cmdAbbrechen_Click(sender, e)
        Me.Close()
    End Sub

    ' alle Einstellungen zurücksetzen
    Private Sub Einstellungen_zurueckstellen(ByVal Wert As Boolean)
        ' Wert only chooses whether all table buttons end enabled or disabled. Unlike the
        ' parameterless overload, this one leaves TischKopieren, TischEinstellungenKopieren and
        ' btnCopyTisch unchanged.
        buttonVerschieben = False
        Buttons_verschieben = False
        If Wert = True Then
            Buttons_enablen(True)
        Else
            Buttons_enablen(False)
        End If
        Tischzusammenaufheben = False
        ' Zimmerzuordnungaufheben survives the reset while Zimmerzuordnung_bleibt is True.
        If Zimmerzuordnung_bleibt = False Then
            Zimmerzuordnungaufheben = False
        End If
        TeilungsTischnummer = 0
        Buttons_erzeugen = False
        Buttons_veraendern = False
        Tisch_Komma = False
        buttonVeraendern = False
        buttonVerschieben = False
        Buttons_verschieben = False
        lblAnlegen = False
        lblVerschieben = False
        lblLoeschen = False
        Runden_Button_erzeugen = False
        ButtonAussehen = False
        btnVerschieben.Text = "Verschieben"
        rdButtons_bearbeiten(True)
        chkBezeichnung.Checked = False
        chkBezeichnung.Enabled = False
        lstbZimmerzuordnung.Visible = False
        Loeschen = False
        Einfaerben = False
        Einfaerben_beginn = False
        Tischnummer = False
        ZweiFarbenVerwenden = False
        lblZweiteFarbe.BackColor = Control.DefaultBackColor
        lblAktuelleFarbe.BackColor = Control.DefaultBackColor
        lblZweiteFarbe.Enabled = False
        lblAktuelleFarbe.Enabled = False
        Raum_Loeschen = False
        pnlRaum.BackColor = Color.CornflowerBlue
        pnlTisch.BackColor = Color.CornflowerBlue
        Groupbox1_bearbeiten(False)
        Groupbox2_bearbeiten(False)
        Groupbox3_bearbeiten(False)
        Raumumbenennen = False
        txtLaenge.Text = ""
        txtHoehe.Text = ""
        txtLaenge.Enabled = False
        txtHoehe.Enabled = False
        Winkel = False
        txtWinkel.Text = ""
        txtWinkel.Enabled = False
        txtText.Text = ""
        txtText.Enabled = False
        chkFett.Checked = False
        chkFett.Enabled = False
        chkTextdrehen.Checked = False
        chkTextdrehen.Enabled = False
        chkKursiv.Checked = False
        chkKursiv.Enabled = False
        pbAnlegen = False
        pbLoeschen = False
        pbVeraendern = False
        pbVerschieben = False
        ' The minimum button size and the default table size go back to 25 by 25.
        buttonMindestWidth = 25
        buttonMindestHeight = 25
        clsMaximieren.Tischlaenge = 25
        clsMaximieren.Tischhoehe = 25
        btnAufheben.ForeColor = Color.Aqua
        Zimmerauf_Tischzuordnen = False
        nurStammgaeste_anzeigen = False
    End Sub

    ' alle Einstellungen zurücksetzen, Buttons bleiben unverändert
    Private Sub Einstellungen_zurueckstellen()
        ' Resets the same flags and edit controls as the other overload and also clears the copy
        ' modes, but never calls Buttons_enablen, so buttons keep their current enabled state.
        buttonVerschieben = False
        Buttons_verschieben = False
        Tischzusammenaufheben = False
        If Zimmerzuordnung_bleibt = False Then
            Zimmerzuordnungaufheben = False
        End If
        TeilungsTischnummer = 0
        Buttons_erzeugen = False
        Buttons_veraendern = False
        Tisch_Komma = False
        buttonVeraendern = False
        buttonVerschieben = False
        Buttons_verschieben = False
        lblAnlegen = False
        lblVerschieben = False
        lblLoeschen = False
        lstbZimmerzuordnung.Visible = False
        Runden_Button_erzeugen = False
        ButtonAussehen = False
        btnVerschieben.Text = "Verschieben"
        rdButtons_bearbeiten(True)
        chkBezeichnung.Checked = False
        chkBezeichnung.Enabled = False
        Loeschen = False
        Einfaerben = False
        Einfaerben_beginn = False
        Tischnummer = False
        TischKopieren = False
        TischEinstellungenKopieren = False
        ZweiFarbenVerwenden = False
        btnCopyTisch.BackColor = Color.AntiqueWhite
        btnCopyTisch.Text = "kopieren"
        lblZweiteFarbe.BackColor = Control.DefaultBackColor
        lblAktuelleFarbe.BackColor = Control.DefaultBackColor
        lblZweiteFarbe.Enabled = False
        lblAktuelleFarbe.Enabled = False
        Raum_Loeschen = False
        pnlRaum.BackColor = Color.CornflowerBlue
        pnlTisch.BackColor = Color.CornflowerBlue
        Groupbox1_bearbeiten(False)
        Groupbox2_bearbeiten(False)
        Groupbox3_bearbeiten(False)
        Raumumbenennen = False
        txtLaenge.Text = ""
        txtHoehe.Text = ""
        txtLaenge.Enabled = False
        txtHoehe.Enabled = False
        Winkel = False
        txtWinkel.Text = ""
        txtWinkel.Enabled = False
        txtText.Text = ""
        txtText.Enabled = False
        chkFett.Checked = False
        chkFett.Enabled = False
        chkTextdrehen.Checked = False
        chkTextdrehen.Enabled = False
        chkKursiv.Checked = False
        chkKursiv.Enabled = False
        pbAnlegen = False
        pbLoeschen = False
        pbVeraendern = False
        pbVerschieben = False
        buttonMindestWidth = 25
        buttonMindestHeight = 25
        clsMaximieren.Tischlaenge = 25
        clsMaximieren.Tischhoehe = 25
        btnAufheben.ForeColor = Color.Aqua
        Zimmerauf_Tischzuordnen = False
        nurStammgaeste_anzeigen = False
    End Sub
End Class
