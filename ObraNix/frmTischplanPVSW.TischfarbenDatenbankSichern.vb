' Answers questions about tables on the plan and saves the plan database. Lookups such as
' Tisch_belegt, Bediener_darf_Tisch_oeffnen, the Tischrot_violett overloads and the Uebungskellner
' checks call ButtonDataset_erstellen with a number and a mode first. They then scan form-level
' tables or lists and compare trimmed cells with aktueller_Bediener, alUebungskellner or a passed
' name. Room helpers map between RaumNummer and RaumIndex in dtRaumAuslesen, and the Groupbox
' helpers recolor editing controls. Datenbank_sichern writes sscript.SQL, then save_tischplan.bat,
' and runs the batch, which copies the script and osql.exe to C:\ and executes the backup. Option
' Strict Off lets DataRow cells be trimmed, compared and assigned to Integer without explicit
' casts.
Option Strict Off
Option Explicit On

Imports Reservierung.frmReservierungPVSW
Imports System.IO
Imports clsTransTischplan

Partial Public Class frmTischplanPVSW
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Returns True only when a row whose trimmed ButtonTag equals Tischname has the Bezeichnung
	''' "0", and it returns at that row. A matching row with any other Bezeichnung leaves the result
	''' unchanged, and each non-matching row sets False, so no match or an empty table yields False.
	''' Example: tag "T5" with Bezeichnung "0" gives True, while "Bar" gives False.
	''' </summary>
	Public Function Tischbezeichnung_ausgeben(ByVal Tischname As String) As Boolean
		 
		ButtonDataset_erstellen(Aktueller_Raum, 2)
		
		For Each cRow In dtButtonsAuslesen.Rows
			If Trim(cRow("ButtonTag")) = Trim(Tischname) Then
                If Trim(cRow("Bezeichnung")) <> "0" Then
                Else
                    Tischbezeichnung_ausgeben = True
                    Return Tischbezeichnung_ausgeben
                End If
			Else
                Tischbezeichnung_ausgeben = False
			End If
		Next cRow
		
	End Function
	Public Function Tisch_belegt(ByVal bName As String) As Boolean
		Dim bLabel As String
		
        ButtonDataset_erstellen(0, 7)
		 
		
		BelegteTischeoriginal_einlesen()
		
		' The first trimmed match returns True. An empty list or no match leaves the result False,
		' and because both sides are trimmed " 7" and "7" count as equal.
		For Each bLabel In alAllebelegtenTische
			If Trim(bLabel) = Trim(bName) Then
                Tisch_belegt = True
                Return Tisch_belegt
            Else
                Tisch_belegt = False
            End If
        Next bLabel
		
	End Function
	Public Sub TischnummerausListboxentfernen(ByVal Tischnummer As String)
		Dim sNummer As String
		 
		 
        For Each sNummer In lstbPseudotische.Items
            If Trim(sNummer) = Trim(Tischnummer) Then
                lstbPseudotische.Items.Remove(sNummer)
                ' Leaving right after Remove stops the For Each from going on over the Items
                ' collection it just changed, so only the first matching entry is removed.
                Exit Sub
            End If
        Next sNummer
		
	End Sub
	
	Public Sub alleButtons_enablen()
		
		Buttons_enablen(True)
		
	End Sub
	
	''' <summary>
	''' Moves every PictureBox on the panel returned by aktPanel to the back of the z-order, so the
	''' other controls on that panel are drawn over the images. Only direct children of the panel
	''' are visited.
	''' </summary>
	Private Sub Bitmap_Hintergrund()

        Dim c As Control
		Dim aktuellePanel As Panel = Nothing
		 
		
		aktuellePanel = aktPanel()
		
        For Each c In aktuellePanel.Controls
            If TypeOf c Is PictureBox Then
                c.SendToBack()
            End If
        Next c
		 
		
	End Sub
	
	''' <summary>
	''' The first row in belegteTischeDT whose ketisqltinr equals Tischnr decides the result. That
	''' row gives True when its ketisqlke is aktueller_Bediener or "ZZ", and False otherwise.
	''' Without such a row the default True stands.
	''' </summary>
	Public Function Bediener_darf_Tisch_oeffnen(ByVal Tischnr As Long) As Boolean  
		
		 
		ButtonDataset_erstellen(0, 7)
		
		Bediener_darf_Tisch_oeffnen = True
		For Each cRow In belegteTischeDT.Rows
            ' ketisqltinr must hold a number after trimming, because CLng throws otherwise.
            ' Example: Tischnr 12, and the first row for 12 has ketisqlke "05" while
            ' aktueller_Bediener is "07". That row gives False and stops the scan.
            If CLng(Trim(cRow("ketisqltinr"))) <> Tischnr Then
            Else
                If aktueller_Bediener = Trim(cRow("ketisqlke")) Then
                    Bediener_darf_Tisch_oeffnen = True
                    Return Bediener_darf_Tisch_oeffnen
                Else
                    If Trim(cRow("ketisqlke")) = "ZZ" Then
                        Bediener_darf_Tisch_oeffnen = True
                    Else
                        Bediener_darf_Tisch_oeffnen = False
                    End If
                    Return Bediener_darf_Tisch_oeffnen
                End If
            End If
        Next cRow
		
	End Function

    ''' <summary>
    ''' Restores a white background and black text on the room button of origRaumnummer unless
    ''' Zimmernrgedrueckt is set. Only buttons placed directly on the form are found, and their
    ''' names must start with "Raum". Each such button needs a Tag that CInt can convert.
    ''' </summary>
    Public Sub nachAbbrechen_Raumaktivieren()
        Dim raumButton As Control

        If origRaumnummer <> 0 Then
            For Each raumButton In Me.Controls
                If TypeOf raumButton Is Button Then
                    If raumButton.Name.StartsWith("Raum", StringComparison.Ordinal) Then
                        If CInt(raumButton.Tag) = origRaumnummer Then
                            If Zimmernrgedrueckt = False Then
                                raumButton.BackColor = Color.White
                                raumButton.ForeColor = Color.Black
                            End If

                        End If
                    End If
                End If
            Next raumButton
        End If
        ' Cleared in every case, also when origRaumnummer is 0, so the next cancel starts with the
        ' flag reset.
        Zimmernrgedrueckt = False

    End Sub
	
	
    ''' <summary>
    ''' Maps a room number to RaumIndex using the first matching row of dtRaumAuslesen. Example:
    ''' rows (RaumNummer 3, RaumIndex 1) and (5, 2) give 2 for rNummer 5. They give 0 for rNummer 7,
    ''' since an unmatched number leaves geffRaumnummer at 0. Any exception, such as a RaumNummer
    ''' cell CInt cannot convert, returns Aktueller_Raum instead.
    ''' </summary>
    Private Function Raumnummer_Indexausgeben(ByVal rNummer As Integer) As Integer
        Dim DsRow As DataRow
        Dim geffRaumnummer As Integer

        Try

            For Each DsRow In dtRaumAuslesen.Rows
                If CInt(Trim(DsRow("RaumNummer"))) = rNummer Then
                    geffRaumnummer = DsRow("RaumIndex")
                    Exit For
                End If
            Next DsRow


            Raumnummer_Indexausgeben = geffRaumnummer

        Catch e As Exception
            'wird in clsreservierungen nicht beachtet
            'hier im ggegensatz zu clstransaktionen kein next
            'wenn auch raumnummer nach der index generiert wird in cls reservierungen
            Raumnummer_Indexausgeben = Aktueller_Raum
        End Try

    End Function
    ''' <summary>
    ''' Works in reverse of Raumnummer_Indexausgeben: it returns the RaumNummer of the first row
    ''' whose RaumIndex equals rIndex, or 0 when none does. There is no Try here, so a cell CInt
    ''' cannot convert throws to the caller.
    ''' </summary>
    Private Function Raumindex_Nummerausgeben(ByVal rIndex As Integer) As Integer
        Dim DsRow As DataRow
        Dim raumnummer As Integer

        For Each DsRow In dtRaumAuslesen.Rows
            If CInt(Trim(DsRow("RaumIndex"))) = rIndex Then
                raumnummer = DsRow("RaumNummer")
                Exit For
            End If
        Next DsRow

        Raumindex_Nummerausgeben = raumnummer

    End Function
    Private Function Raumhoechstanzahl_ausgeben() As Integer
        Dim raumhoechstanzahl As Integer

        raumhoechstanzahl = dtRaumAuslesen.Rows.Count

        Raumhoechstanzahl_ausgeben = raumhoechstanzahl

    End Function
    ''' <summary>
    ''' Scans belegteTischeTeilDT after ButtonDataset_erstellen runs with mode 10. A "ZZ" row ends
    ''' the scan and decides by ketisqleroeffvonke, and a row of aktueller_Bediener ends it with
    ''' True. Any other row sets False and the scan goes on, so an empty table or only foreign rows
    ''' give False.
    ''' </summary>
    Private Function Tischrot_violett(ByVal bTnr As Integer) As Boolean
        Dim brow As DataRow

        ButtonDataset_erstellen(bTnr, 10)

        For Each brow In belegteTischeTeilDT.Rows

            If Trim(brow("ketisqlke")) = "ZZ" Then
                ' ToString turns a DBNull in ketisqleroeffvonke into an empty string before Trim,
                ' so a missing value does not throw here.
                If Trim(brow("ketisqleroeffvonke").ToString()) = aktueller_Bediener Then
                    Tischrot_violett = True
                Else
                    Tischrot_violett = False
                End If
                Exit Function
            Else
                If Trim(brow("ketisqlke")) = aktueller_Bediener Then
                    Tischrot_violett = True
                    Exit Function
                Else
                    Tischrot_violett = False
                End If
            End If


        Next brow

    End Function
    ''' <summary>
    ''' Makes the same decision as the Integer overload, but ButtonDataset_erstellen receives mode
    ''' 17 instead of 10.
    ''' </summary>
    Private Function Tischrot_violett(ByVal bTnr As Integer, ByVal komma As Boolean) As Boolean
        Dim brow As DataRow

        ButtonDataset_erstellen(bTnr, 17)

        For Each brow In belegteTischeTeilDT.Rows

            If Trim(brow("ketisqlke")) = "ZZ" Then
                If Trim(brow("ketisqleroeffvonke").ToString()) = aktueller_Bediener Then
                    Tischrot_violett = True
                Else
                    Tischrot_violett = False
                End If
                Exit Function
            Else
                If Trim(brow("ketisqlke")) = aktueller_Bediener Then
                    Tischrot_violett = True
                    Exit Function
                Else
                    Tischrot_violett = False
                End If
            End If


        Next brow

    End Function

    ''' <summary>
    ''' Unlike the Integer overloads, any "ZZ" row gives True without checking who opened it. A row
    ''' of aktueller_Bediener also gives True, and other rows set False and let the scan continue.
    ''' </summary>
    Private Function Tischrot_violett(ByVal bTnr As Double) As Boolean
        Dim brow As DataRow

        ' The number is scaled by 100 before the call, so 12.05 is passed as 1205 and 7 as 700.
        ButtonDataset_erstellen(bTnr * 100, 10)

        For Each brow In belegteTischeTeilDT.Rows

            If Trim(brow("ketisqlke")) = "ZZ" Then
                Tischrot_violett = True
                Exit Function
            ElseIf Trim(brow("ketisqlke")) = aktueller_Bediener Then
                Tischrot_violett = True
                Exit Function
            Else
                Tischrot_violett = False
            End If


        Next brow

    End Function
    ''' <summary>
    ''' Judges only the passed btRow, and an empty alUebungskellner returns True at once. Otherwise
    ''' the result is True when the row's ketisqlke being listed agrees with Uebungskellner.
    ''' Example: with list {"90"}, ketisqlke "90" gives True if Uebungskellner is True and False if
    ''' it is False; "05" gives the opposite.
    ''' </summary>
    Private Function CheckTisch_Uebungskellner(ByVal bTnr As Double, ByVal btRow As DataRow) As Boolean
        Dim i As Integer = 1
        Dim aktKellner As String


        Dim aktUebungskellnerzahl As Integer = alUebungskellner.Count

        If aktUebungskellnerzahl = 0 Then
            CheckTisch_Uebungskellner = True
            Exit Function
        Else
            CheckTisch_Uebungskellner = False
        End If

        ButtonDataset_erstellen(bTnr * 100, 10)

        For i = 0 To aktUebungskellnerzahl - 1

            aktKellner = Trim(alUebungskellner(i))

            ' A match sets the result to the value of Uebungskellner and ends the loop. A
            ' non-match sets the opposite, which stands only when no listed waiter matches.
            If Trim(btRow("ketisqlke")) = aktKellner Then

                If Uebungskellner = True Then
                    CheckTisch_Uebungskellner = True
                Else
                    CheckTisch_Uebungskellner = False
                End If
                Exit For
            Else
                If Uebungskellner = True Then
                    CheckTisch_Uebungskellner = False
                Else
                    CheckTisch_Uebungskellner = True
                End If
            End If

        Next i


    End Function

    ''' <summary>
    ''' Applies the rule of CheckTisch_Uebungskellner to each row of belegteTischeTeilDT and returns
    ''' True at the first row where it holds. An empty list returns True, but an empty table with a
    ''' non-empty list returns False. Example: Uebungskellner True, list {"90"}, rows "05" then
    ''' "90": the first row gives False and the second gives True.
    ''' </summary>
    Private Function Tisch_Uebungskellner(ByVal bTnr As Double) As Boolean
        Dim brow As DataRow

        Dim i As Integer = 1
        Dim aktKellner As String

        Dim aktUebungskellnerzahl As Integer = alUebungskellner.Count

        If aktUebungskellnerzahl = 0 Then
            Tisch_Uebungskellner = True
            Exit Function
        Else
            Tisch_Uebungskellner = False
        End If


        ButtonDataset_erstellen(bTnr * 100, 10)

        For Each brow In belegteTischeTeilDT.Rows

            For i = 0 To aktUebungskellnerzahl - 1

                aktKellner = Trim(alUebungskellner(i))

                If Trim(brow("ketisqlke")) = aktKellner Then
                    If Uebungskellner = True Then
                        Tisch_Uebungskellner = True
                    Else
                        Tisch_Uebungskellner = False
                    End If

                    ' Ends only the inner loop over alUebungskellner; the row's result is checked
                    ' just below.
                    Exit For
                Else
                    If Uebungskellner = True Then
                        Tisch_Uebungskellner = False
                    Else
                        Tisch_Uebungskellner = True
                    End If
                End If


            Next i
            ' The outer scan stops at the first row judged True, and a False row lets the next row
            ' overwrite the result.
            If Tisch_Uebungskellner = True Then
                Exit For
            End If


        Next brow

    End Function
    Private Sub Uebungskellner_einlesen()


    End Sub

    ''' <summary>
    ''' Wert True highlights the box, both radio buttons and only the button set of the checked
    ''' mode, room or bitmap. The other set keeps whatever color it had. Wert False resets both sets
    ''' to AntiqueWhite and the box to CornflowerBlue.
    ''' </summary>
    Private Sub Groupbox1_bearbeiten(ByVal Wert As Boolean)

        'Groupbox "Raeume/Bitmaps"

        If Wert = True Then
            GroupBox1.BackColor = Color.SandyBrown

            rdoRaumeinstellung.BackColor = Color.SandyBrown
            rdoBitmapeinstellung.BackColor = Color.SandyBrown

            If rdoRaumeinstellung.Checked = True Then

                btnRaumanlegen.BackColor = Color.SandyBrown
                btnRaumloeschen.BackColor = Color.SandyBrown
                btnRAUMbenennen.BackColor = Color.SandyBrown
                btnRaumbeenden.BackColor = Color.SandyBrown
            Else

                btnBitmapanlegen.BackColor = Color.SandyBrown
                btnBitmapverschieben.BackColor = Color.SandyBrown
                btnBitmapveraendern.BackColor = Color.SandyBrown
                btnBitmaploeschen.BackColor = Color.SandyBrown

            End If

        Else

            GroupBox1.BackColor = Color.CornflowerBlue

            rdoRaumeinstellung.BackColor = Color.CornflowerBlue
            rdoBitmapeinstellung.BackColor = Color.CornflowerBlue

            btnRaumanlegen.BackColor = Color.AntiqueWhite
            btnRaumloeschen.BackColor = Color.AntiqueWhite
            btnRAUMbenennen.BackColor = Color.AntiqueWhite
            btnRaumbeenden.BackColor = Color.AntiqueWhite

            btnBitmapanlegen.BackColor = Color.AntiqueWhite
            btnBitmapverschieben.BackColor = Color.AntiqueWhite
            btnBitmapveraendern.BackColor = Color.AntiqueWhite
            btnBitmaploeschen.BackColor = Color.AntiqueWhite

        End If

    End Sub
    ''' <summary>
    ''' Uses the same highlight scheme for the text group: SandyBrown when active, and otherwise
    ''' CornflowerBlue for the box and check boxes and AntiqueWhite for the buttons.
    ''' </summary>
    Private Sub Groupbox2_bearbeiten(ByVal Wert As Boolean)

        'Groupbox "Text"

        If Wert = True Then

            GroupBox2.BackColor = Color.SandyBrown

            chkKursiv.BackColor = Color.SandyBrown
            chkFett.BackColor = Color.SandyBrown
            chkTextdrehen.BackColor = Color.SandyBrown

            btnTextanlegen.BackColor = Color.SandyBrown
            btnTextverschieben.BackColor = Color.SandyBrown
            btnTextloeschen.BackColor = Color.SandyBrown

        Else

            GroupBox2.BackColor = Color.CornflowerBlue

            chkKursiv.BackColor = Color.CornflowerBlue
            chkFett.BackColor = Color.CornflowerBlue
            chkTextdrehen.BackColor = Color.CornflowerBlue

            btnTextanlegen.BackColor = Color.AntiqueWhite
            btnTextverschieben.BackColor = Color.AntiqueWhite
            btnTextloeschen.BackColor = Color.AntiqueWhite

        End If

    End Sub
    ''' <summary>
    ''' Uses the same scheme for the room-size group, recoloring its radio buttons, check box and
    ''' all editing buttons together.
    ''' </summary>
    Private Sub Groupbox3_bearbeiten(ByVal Wert As Boolean)

        'Groupbox "Raumgroesse"

        If Wert = True Then

            GroupBox3.BackColor = Color.SandyBrown

            rbNormal.BackColor = Color.SandyBrown
            rbFlach.BackColor = Color.SandyBrown

            chkBezeichnung.BackColor = Color.SandyBrown

            btnTischnummer.BackColor = Color.SandyBrown

            btnErzeugen.BackColor = Color.SandyBrown
            btnRunderButton.BackColor = Color.SandyBrown
            btnFarbauswahl.BackColor = Color.SandyBrown
            btnWinkel.BackColor = Color.SandyBrown
            btnVeraendern.BackColor = Color.SandyBrown
            cmdLoeschen.BackColor = Color.SandyBrown
            cmdAbbrechen.BackColor = Color.SandyBrown

        Else

            GroupBox3.BackColor = Color.CornflowerBlue

            rbNormal.BackColor = Color.CornflowerBlue
            rbFlach.BackColor = Color.CornflowerBlue

            chkBezeichnung.BackColor = Color.CornflowerBlue

            btnTischnummer.BackColor = Color.AntiqueWhite

            btnErzeugen.BackColor = Color.AntiqueWhite
            btnRunderButton.BackColor = Color.AntiqueWhite
            btnFarbauswahl.BackColor = Color.AntiqueWhite
            btnWinkel.BackColor = Color.AntiqueWhite
            btnVeraendern.BackColor = Color.AntiqueWhite
            cmdLoeschen.BackColor = Color.AntiqueWhite
            cmdAbbrechen.BackColor = Color.AntiqueWhite


        End If

    End Sub
	
    ''' <summary>
    ''' Runs only when Tischplan_geaendert is set. sscript_schreiben must come first, because the
    ''' batch copies sscript.SQL from Kassen_verzeichnis. A failed script write is only shown to the
    ''' user and does not stop the following steps.
    ''' </summary>
    Public Sub Datenbank_sichern()

        If Tischplan_geaendert = True Then
            Dim dateiname As String
            Dim saveScript As String
            Dim sqlshell As Process = New Process

            saveScript = "save_tischplan.bat"
            dateiname = Kassen_verzeichnis & "\" & saveScript

            sscript_schreiben()

            'Save batch datei erstellen
            If Save_bat_schreiben(dateiname) = False Then
                Dim frmMesse As New frmMessagebox(clsTrans.TransText(1523), clsTrans.TransText(1524), 2, 1)
                frmMesse.ShowDialog()
                Exit Sub
            End If


            ' The flags change before the batch runs, so a missing batch file or a failed start
            ' still counts as saved and clears Tischplan_geaendert.
            bnDatenbankgesichert = True
            Tischplan_geaendert = False


            If File.Exists(dateiname) = True Then
                Try
                    sqlshell = Process.Start(dateiname)
                    ' WaitForExit blocks this form's thread until the batch, including the OSQL
                    ' backup, has finished.
                    sqlshell.WaitForExit()
                    sqlshell.Close()

                Catch e As Exception
                    Dim LogEx As New LogException.clsLogException(e, WSNR)
                    Dim frmMesse As New frmMessagebox(clsTrans.TransText(1525) & e.Message & "!", clsTrans.TransText(1524), 2, 1)
                    frmMesse.ShowDialog()
                End Try
            Else
                Dim frmMesse As New frmMessagebox(clsTrans.TransText(1526), clsTrans.TransText(1524), 2, 1)
                frmMesse.ShowDialog()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Returns True only after the batch was fully written and closed. Server, user and password
    ''' come from Servername_ParamTPauslesen with the keys S, U and P. A server value of "Fehler"
    ''' returns False with no message, and Datenbank_sichern reports that case. A write exception is
    ''' logged with clsLogException, shown to the user, and returns False.
    ''' </summary>
    Private Function Save_bat_schreiben(ByVal Datei As String) As Boolean
        Dim i As Integer
        Dim stelle As Integer
        Dim komma As Integer
        Dim gesamtlaenge As Integer
        Dim aktPfad As String
        Dim aktPfadOK As Boolean
        Dim servername As String
        Dim Bedienername As String
        Dim Passwort As String
        Dim weiter As Boolean = False

        Save_bat_schreiben = False
        servername = Servername_ParamTPauslesen("S")

        '31.10.08 Anpassung, wird aktuell nicht benötigt
        If servername = "Fehler" Then
        Else
            Bedienername = Servername_ParamTPauslesen("U")
            Passwort = Servername_ParamTPauslesen("P")

            alPfadauslesen.Clear()


            ' A local copy of Kassen_verzeichnis is split at each backslash, and its front part is
            ' removed on every pass; the form's field keeps the full folder for the next save.
            ' Example: "C:\Kasse\Netz" gives "C:", "Kasse" and "Netz" in three passes. A path with
            ' more than 20 parts leaves weiter False.
            Dim Kassen_verzeichnis As String = Me.Kassen_verzeichnis
            For i = 1 To 20

                'alPfadauslesen beinhaltet den einzelnen Pfad

                'kassenverzeichnis ist der Gesamtpfad
                gesamtlaenge = Kassen_verzeichnis.Length
                If Kassen_verzeichnis.IndexOf("\") = -1 Then
                    aktPfad = Trim(Kassen_verzeichnis)
                    alPfadauslesen.Add(aktPfad)
                    weiter = True
                    Exit For
                Else
                    stelle = Kassen_verzeichnis.IndexOf("\")
                    aktPfad = Trim(Kassen_verzeichnis.Substring(0, stelle))
                    alPfadauslesen.Add(aktPfad)

                    komma = stelle + 1
                    Kassen_verzeichnis = Kassen_verzeichnis.Substring(komma, gesamtlaenge - komma)
                End If

            Next i
            If weiter = False Then
                Dim FM As New frmMessagebox(clsTrans.TransText(1527), clsTrans.TransText(1528), 2, 1)
                FM.ShowDialog()
                Exit Function
            End If

            If alPfadauslesen.Count = 0 Then
                Dim FM As New frmMessagebox(clsTrans.TransText(1527), "save_tischplan.bat", 2, 1)
                FM.ShowDialog()
            Else

                aktPfadOK = False
                ' An existing batch is deleted and created anew, so each save writes into an empty
                ' file. Both branches write the same lines.
                If IO.File.Exists(Datei) Then
                    Try
                        System.IO.File.Delete(Datei)
                        Dim sFileStream As System.IO.FileStream = System.IO.File.Create(Datei)
                        sFileStream.Close()

                        ' FileMode.Open on the freshly created empty file makes the writer start
                        ' at offset 0.
                        Dim sFile As New System.IO.StreamWriter(New System.IO.FileStream(Datei, System.IO.FileMode.Open), System.Text.Encoding.Default)

                        sFile.WriteLine("ECHO OFF")
                        sFile.WriteLine("CLS")
                        sFile.WriteLine("CD\")

                        ' The first path part, such as "D:", is written alone to switch drives and
                        ' is followed by CD\. Each later part becomes a CD command. Example:
                        ' "D:\Kasse\Netz" gives "D:", "CD\", "CD Kasse" and "CD Netz".
                        For Each aktPfad In alPfadauslesen
                            If aktPfadOK = False Then
                                sFile.WriteLine("" & aktPfad & "")
                                sFile.WriteLine("CD\")
                                aktPfadOK = True
                            Else
                                sFile.WriteLine("CD " & aktPfad & "")
                            End If
                        Next aktPfad

                        ' From Kassen_verzeichnis the batch copies sscript.SQL to C:\ and copies
                        ' osql.exe from the Tischplan subfolder. It then goes back one level, runs
                        ' the copied OSQL on the copied script and deletes both copies. Both files
                        ' must exist there for the backup to run.
                        sFile.WriteLine("COPY sscript.SQL C:\")
                        sFile.WriteLine("CD Tischplan")
                        sFile.WriteLine("COPY osql.exe C:\")
                        sFile.WriteLine("CD..")
                        ' Doubled quotes in the literal put user, password and server in quotes on
                        ' the OSQL command line, so values containing spaces stay one argument
                        ' each.
                        sFile.WriteLine("C:\OSQL -U""" & Bedienername & """ -P""" & Passwort & """ -S """ & servername & """ -i C:\sscript.SQL")
                        sFile.WriteLine("DEL C:\sscript.SQL")
                        sFile.WriteLine("DEL C:\osql.exe")


                        sFile.Close()
                        Save_bat_schreiben = True
                    Catch e As Exception
                        Dim LogEx As New LogException.clsLogException(e, WSNR)
                        Dim FM As New frmMessagebox("Es ist ein Fehler aufgetreten: " & e.Message & "!", "save_tischplan.bat", 2, 1)
                        FM.ShowDialog()
                    End Try
                Else

                    Try
                        Dim sFileStream As System.IO.FileStream = System.IO.File.Create(Datei)
                        sFileStream.Close()
                        Dim sFile As New System.IO.StreamWriter(New System.IO.FileStream(Datei, System.IO.FileMode.Open), System.Text.Encoding.Default)


                        sFile.WriteLine("ECHO OFF")
                        sFile.WriteLine("CLS")
                        sFile.WriteLine("CD\")

                        For Each aktPfad In alPfadauslesen
                            If aktPfadOK = False Then
                                sFile.WriteLine("" & aktPfad & "")
                                sFile.WriteLine("CD\")
                                aktPfadOK = True
                            Else
                                sFile.WriteLine("CD " & aktPfad & "")
                            End If
                        Next aktPfad

                        sFile.WriteLine("COPY sscript.SQL C:\")
                        sFile.WriteLine("CD Tischplan")
                        sFile.WriteLine("COPY osql.exe C:\")
                        sFile.WriteLine("CD..")
                        sFile.WriteLine("C:\OSQL -U""" & Bedienername & """ -P""" & Passwort & """ -S """ & servername & """ -i C:\sscript.SQL")

                        sFile.WriteLine("DEL C:\sscript.SQL")
                        sFile.WriteLine("DEL C:\osql.exe")

                        sFile.Close()
                        Save_bat_schreiben = True
                    Catch e As Exception
                        Dim LogEx As New LogException.clsLogException(e, WSNR)
                        Dim FM As New frmMessagebox(clsTrans.TransText(1525) & e.Message & "!", "save_tischplan.bat", 2, 1)
                        FM.ShowDialog()
                    End Try
                End If

            End If
        End If
    End Function

    ''' <summary>
    ''' Writes sscript.SQL in Kassen_verzeichnis with a single BACKUP DATABASE statement, replacing
    ''' any existing file. Errors are logged and shown but not returned, so the caller goes on to
    ''' write and run the batch either way.
    ''' </summary>
    Private Sub sscript_schreiben()
        Dim sscriptdatei As String = "sscript.SQL"
        Dim dateiname As String = Kassen_verzeichnis & "\" & sscriptdatei
        If IO.File.Exists(dateiname) Then
            Try
                System.IO.File.Delete(dateiname)
                Dim sFileStream As System.IO.FileStream = System.IO.File.Create(dateiname)
                sFileStream.Close()
                Dim sFile As New System.IO.StreamWriter(New System.IO.FileStream(dateiname, System.IO.FileMode.Open), System.Text.Encoding.Default)
                ' WITH INIT overwrites the existing backup sets in Tischplan.bak, so only the
                ' latest backup is kept. The disk path is resolved by the SQL Server instance,
                ' where C:\tischplan_backup must exist.
                sFile.WriteLine("BACKUP DATABASE Tischplan TO DISK='C:\tischplan_backup\Tischplan.bak' WITH INIT")
                sFile.Close()
            Catch e As Exception
                Dim LogEx As New LogException.clsLogException(e, WSNR)
                Dim FM As New frmMessagebox("Es ist ein Fehler aufgetreten: " & e.Message & "!", sscriptdatei, 2, 1)
                FM.ShowDialog()
            End Try
        Else
            Try
                Dim sFileStream As System.IO.FileStream = System.IO.File.Create(dateiname)
                sFileStream.Close()
                Dim sFile As New System.IO.StreamWriter(New System.IO.FileStream(dateiname, System.IO.FileMode.Open), System.Text.Encoding.Default)
                sFile.WriteLine("BACKUP DATABASE Tischplan TO DISK='C:\tischplan_backup\Tischplan.bak' WITH INIT")
                sFile.Close()
            Catch e As Exception
                Dim LogEx As New LogException.clsLogException(e, WSNR)
                Dim FM As New frmMessagebox(clsTrans.TransText(1525) & e.Message & "!", sscriptdatei, 2, 1)
                FM.ShowDialog()
            End Try
        End If

    End Sub

End Class
