Imports System.Reflection
Imports ObraNix

''' <summary>Die Aufgaben des Tischplans ObraNix auf einer frischen Datenbank je Test.</summary>
Public Class TischplanTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets a fresh plan environment with its own database, and Dispose releases it after
    ''' the test.
    ''' </summary>
    Private ReadOnly umgebung As New Tischplanumgebung

    Public Sub Dispose() Implements IDisposable.Dispose
        umgebung.Dispose()
    End Sub

    ''' <summary>
    ''' The program is started the way its application framework would start it. The main form must
    ''' then show rooms and tables straight from the database, including table 13 added here.
    ''' </summary>
    <Fact>
    Public Sub Start_zeigt_Raeume_und_Tische_der_Datenbank()
        ' ein Tisch, wie der Tischplan des Back office (formTischplan) ihn anlegt: Nummer nur in Tischnummer
        umgebung.Schreiben("INSERT INTO katpsqltipl (id, tischnummer, raum, buttonx, buttony, sizew, sizeh, buttontag, tischfarbe, tischfarbe2, schriftfarbe, schriftgroesse, schriftart, tischrund, winkel, sichtbar, personen, alternatetable, alternatetable2, zusatzelement) VALUES (4, 13, 1, 280, 40, 80, 60, 'Button 4', -32944, -32944, -16777216, 12, 'Microsoft Sans Serif', 0, 0, 1, 1, 0, 0, 0)")
        ' wie My.MyApplication: Server, Datenbank und Datenpfad aus der PARAM.INI des Arbeitsverzeichnisses,
        ' hier des Ordners der Datenbank (wie run/)
        File.WriteAllText(Path.Combine(umgebung.Ordner, "PARAM.INI"), "[SQL]" & vbCrLf & "SQLSERVER=localhost" & vbCrLf & "SQLDATENBANK=" & umgebung.Datenbank & ";.\PSQL" & vbCrLf)
        ' The working directory and the register variable are changed only for the startup and
        ' restored in Finally. A failing start therefore never leaves later tests running in the
        ' database folder.
        Dim vorher As String = Directory.GetCurrentDirectory()
        Dim frm As Form
        ' register may be Nothing, and setting the variable back to Nothing removes it again.
        Dim register As String = Environment.GetEnvironmentVariable("PSQL_STANDIN_HOME")
        Try
            ' das Namensregister des Stand-ins bleibt, wo die Datenbank angelegt wurde
            Environment.SetEnvironmentVariable("PSQL_STANDIN_HOME", If(register, Path.Combine(vorher, "PSQL")))
            Directory.SetCurrentDirectory(umgebung.Ordner)
            ' The application class is created by reflection, allowing a non-public constructor,
            ' and OnCreateMainForm builds the form that MainForm returns. The message loop of a
            ' real start is never entered.
            Dim start As Object = Activator.CreateInstance(GetType(frmTischplanPVSW).Assembly.GetType("ObraNix.My.MyApplication"), True)
            start.GetType().GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(start, Nothing)
            frm = DirectCast(start.GetType().GetProperty("MainForm", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(start), Form)
        Finally
            Directory.SetCurrentDirectory(vorher)
            Environment.SetEnvironmentVariable("PSQL_STANDIN_HOME", register)
        End Try
        ' Show and DoEvents let the form's load handling run before its controls are searched.
        frm.Show()
        Application.DoEvents()

        ' Both rooms appear as buttons, as do tables 11 and 12 and the inserted table 13, whose
        ' number is held only in Tischnummer.
        Assert.NotNull(Tischplanumgebung.Element(Of Button)(frm, "Restaurant"))
        Assert.NotNull(Tischplanumgebung.Element(Of Button)(frm, "Terrasse"))
        Assert.NotNull(Tischplanumgebung.Element(Of Button)(frm, "11"))
        Assert.NotNull(Tischplanumgebung.Element(Of Button)(frm, "12"))
        Assert.NotNull(Tischplanumgebung.Element(Of Button)(frm, "13"))
        ' Texte nach Nummer
        Assert.Equal("belegte Tische", Tischplanumgebung.Steuerelement(frm, "btnZiffernblock").Text)
        ' The form was built outside the environment, so the test disposes it itself.
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' A press and release on table 11 hands over 11 * 100 = 1100.
    ''' </summary>
    <Fact>
    Public Sub Klick_auf_einen_Tisch_gibt_seine_Nummer_mal_100()
        Dim frm As frmTischplanPVSW = umgebung.Tischplan()

        Dim tisch As Button = Tischplanumgebung.Element(Of Button)(frm, "11")
        Tischplanumgebung.Maus(tisch, "OnMouseDown", 5, 5)
        Tischplanumgebung.Maus(tisch, "OnMouseUp", 5, 5)

        Assert.Equal(1100L, frm.Tischnummer_GALRETOR_uebergeben())
    End Sub

    <Fact>
    Public Sub Eingabe_einer_Nummer_gibt_sie_mal_100()
        Dim frm As frmTischplanPVSW = umgebung.Tischplan()

        ' Keys 1 and 2 type 12, and OK hands it over as 12 * 100 = 1200.
        For Each taste As String In {"btnTEN1", "btnTEN2", "btnTENOK"}
            Tischplanumgebung.Klick(Tischplanumgebung.Steuerelement(frm, taste))
        Next

        Assert.Equal(1200L, frm.Tischnummer_GALRETOR_uebergeben())
    End Sub

    ''' <summary>
    ''' A round table placed in design mode must be saved when the form closes. In a newly opened
    ''' plan it must come back as the only OvalButton of the room, and that button must be visible.
    ''' </summary>
    <Fact>
    Public Sub Neuer_runder_Tisch_wird_gespeichert_und_beim_naechsten_Start_gezeigt()
        Dim frm As frmTischplanPVSW = umgebung.Tischplan()
        Tischplanumgebung.Klick(Tischplanumgebung.Steuerelement(frm, "btnTischgestaltung"))
        Tischplanumgebung.Klick(Tischplanumgebung.Steuerelement(frm, "btnRunderButton"))
        ' The room panel is reached as the parent of table 11's button, because the click that
        ' places the round table goes to that panel.
        Dim raum As Control = Tischplanumgebung.Element(Of Button)(frm, "11").Parent
        Tischplanumgebung.Maus(raum, "OnMouseDown", 300, 200)
        Tischplanumgebung.Maus(raum, "OnMouseUp", 300, 200)
        frm.Close()

        ' Exactly one round table row in room 1 shows that closing the form saved the new table
        ' once.
        Dim rund As DataTable = umgebung.Abfrage("SELECT ButtonX, ButtonY FROM katpsqltipl WHERE TischRund = 1 AND Raum = 1")
        Assert.Equal(1, rund.Rows.Count)
        Dim neu As frmTischplanPVSW = umgebung.Tischplan()
        ' Single throws if the room shows no round button or more than one.
        Dim oval As OvalButton = Tischplanumgebung.Element(Of Button)(neu, "11").Parent.Controls.OfType(Of OvalButton)().Single()
        Assert.True(oval.Visible)
    End Sub

    <Fact>
    Public Sub Tischname_aus_frmName_bleibt_erhalten()
        ' The name is given in lower case after the plan has opened. The plan must hold it
        ' upper-cased and flag it for insertion.
        Dim frm As frmTischplanPVSW = umgebung.Tischplan()
        umgebung.Tischname = "fenster"

        Tischplanumgebung.Klick(Tischplanumgebung.Steuerelement(frm, "btnName"))

        Assert.Equal("FENSTER", frm.TischName)
        Assert.True(frm.bnTischnameInsert)
    End Sub

    ''' <summary>
    ''' Copy mode takes the first clicked table as its template unless that table is occupied. Here
    ''' 31 is occupied, so 32 becomes the template and 33 takes its colour.
    ''' </summary>
    <Fact>
    Public Sub Belegter_runder_Tisch_als_Vorlage_beim_Kopieren_wird_uebergangen()
        ' drei runde Tische; 31 ist belegt, 32 ist rot
        For Each t As Integer() In {New Integer() {31, -16744448}, New Integer() {32, -65536}, New Integer() {33, -16744448}}
            ' ButtonX is (number - 30) * 150, so tables 31, 32 and 33 stand at 150, 300 and 450 in
            ' room 1, well apart from each other.
            umgebung.Schreiben("INSERT INTO katpsqltipl (ID, Bezeichnung, ButtonX, ButtonY, SizeW, SizeH, ButtonTag, TischFarbe, TischRund, TischFarbe2, TischButton, Raum, " &
                               "Schriftgroesse, Schriftfarbe, Schriftart, Sichtbar, Tischkomma, Winkel, Tischnummer, Personen) " &
                               "VALUES (" & t(0) & ", '" & t(0) & "', " & (t(0) - 30) * 150 & ", 200, 75, 75, 'Button " & t(0) & "', " & t(1) & ", 1, " & t(1) & ", 0, 1, 9.75, -16777216, 'Arial', 1, 0, 0, " & t(0) & ", 4)")
        Next
        umgebung.Schreiben("INSERT INTO kaketisql (ketisqlke, ketisqltinr, ketisqlname, ketisqldatum, ketisqluhrz, ketisqleroeffvonke, ketisqluebung) VALUES (1, 31, '', 301231, 1200, 1, 0)")
        Dim frm As frmTischplanPVSW = umgebung.Tischplan()
        ' The visible round buttons are collected before copy mode starts, so the clicks go to the
        ' tables that are shown.
        Dim runde As List(Of OvalButton) = Tischplanumgebung.Element(Of Button)(frm, "11").Parent.Controls.OfType(Of OvalButton)().Where(Function(o) o.Visible).ToList()

        Tischplanumgebung.Klick(Tischplanumgebung.Steuerelement(frm, "btnCopyTisch"))
        For Each nr As String In {"31", "32", "33"}
            Dim tisch As OvalButton = runde.Single(Function(o) o.text = nr)
            Tischplanumgebung.Maus(tisch, "OnMouseDown", 30, 30)
            Tischplanumgebung.Maus(tisch, "OnMouseUp", 30, 30)
        Next

        ' der belegte Tisch wird keine Vorlage: 32 ist es, und 33 bekommt seine Farbe
        Assert.False(frm.IsDisposed)
        ' -65536 is the colour given to table 32 above.
        Assert.Equal(-65536, CInt(umgebung.Abfrage("SELECT TischFarbe FROM katpsqltipl WHERE ID = 33").Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub Belegter_eckiger_Tisch_als_Vorlage_beim_Kopieren_wird_uebergangen()
        ' dazu Tisch 13; 11 ist belegt, 12 ist rot
        umgebung.Schreiben("INSERT INTO katpsqltipl (ID, Bezeichnung, ButtonX, ButtonY, SizeW, SizeH, ButtonTag, TischFarbe, TischRund, TischFarbe2, TischButton, Raum, " &
                           "Schriftgroesse, Schriftfarbe, Schriftart, Sichtbar, Tischkomma, Winkel, Tischnummer, Personen) " &
                           "VALUES (4, '13', 280, 40, 75, 45, 'Button 4', -16744448, 0, -16744448, 1, 1, 9.75, -16777216, 'Arial', 1, 0, 0, 13, 4)")
        ' ID 2 is the row of table 12 in the test database.
        umgebung.Schreiben("UPDATE katpsqltipl SET TischFarbe = -65536, TischFarbe2 = -65536 WHERE ID = 2")
        umgebung.Schreiben("INSERT INTO kaketisql (ketisqlke, ketisqltinr, ketisqlname, ketisqldatum, ketisqluhrz, ketisqleroeffvonke, ketisqluebung) VALUES (1, 11, '', 301231, 1200, 1, 0)")
        Dim frm As frmTischplanPVSW = umgebung.Tischplan()
        Dim tische As List(Of Button) = {"11", "12", "13"}.Select(Function(nr) Tischplanumgebung.Element(Of Button)(frm, nr)).ToList()

        Tischplanumgebung.Klick(Tischplanumgebung.Steuerelement(frm, "btnCopyTisch"))
        For Each tisch As Button In tische
            Tischplanumgebung.Maus(tisch, "OnMouseDown", 5, 5)
            Tischplanumgebung.Maus(tisch, "OnMouseUp", 5, 5)
        Next

        ' der belegte Tisch wird keine Vorlage: 12 ist es, und 13 bekommt seine Farbe
        Assert.False(frm.IsDisposed)
        ' Row ID 4, which holds table 13, must end up with the colour of table 12.
        Assert.Equal(-65536, CInt(umgebung.Abfrage("SELECT TischFarbe FROM katpsqltipl WHERE ID = 4").Rows(0)(0)))
    End Sub

    ''' <summary>
    ''' A ketisqltinr of 11.6 addresses a part of table 11, and that part's occupied colour must
    ''' show on the whole table's button.
    ''' </summary>
    <Fact>
    Public Sub Belegter_Teil_eines_Tisches_faerbt_seinen_Tisch()
        ' Teil ,60 von Tisch 11, vom eigenen Bediener belegt
        umgebung.Schreiben("INSERT INTO kaketisql (ketisqlke, ketisqltinr, ketisqlname, ketisqldatum, ketisqluhrz, ketisqleroeffvonke, ketisqluebung) VALUES (1, 11.6, '', 301231, 1200, 1, 0)")
        Dim frm As frmTischplanPVSW = umgebung.Tischplan()

        Assert.Equal(Drawing.Color.Red.ToArgb(), Tischplanumgebung.Element(Of Button)(frm, "11").BackColor.ToArgb())
        ' und wieder nach dem Wechsel in den anderen Raum und zurück
        For Each raum As String In {"Terrasse", "Restaurant"}
            ' Switching to Terrasse and back redraws the first room, which must apply the occupied
            ' colour again.
            Tischplanumgebung.Maus(Tischplanumgebung.Element(Of Button)(frm, raum), "OnMouseDown", 5, 5)
        Next
        Assert.Equal(Drawing.Color.Red.ToArgb(), Tischplanumgebung.Element(Of Button)(frm, "11").BackColor.ToArgb())
    End Sub

    ''' <summary>
    ''' Room 1 must not be renumbered to 5 while room Bar already has that number, and the refusal
    ''' shows a message box.
    ''' </summary>
    <Fact>
    Public Sub Raum_wird_nicht_auf_eine_vergebene_Nummer_umnummeriert()
        umgebung.Schreiben("INSERT INTO katpsqlraum (RaumIndex, RaumNummer, RaumBezeichnung, RaumFarbe, RaumSchriftart, SchriftGroesse, SchriftFarbe, Raucher) VALUES (3, 5, 'Bar', -1, 'Arial', 10, -16777216, 0)")
        Dim frm As frmTischplanPVSW = umgebung.Tischplan()
        ' die Meldung "schon vergeben" (MessageBox) wird geschlossen
        Using meldung As New Timer With {.Interval = 50}
            ' The message box is modal and runs its own message loop, so this timer still fires.
            ' It closes the box by its form type and lets the call return.
            AddHandler meldung.Tick, Sub()
                                         For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                             If f.GetType().Name = "MessageBoxForm" Then f.Close()
                                         Next
                                     End Sub
            meldung.Start()
            ' wie frmProperty nach "Übernehmen" der Raumeigenschaften
            frm.RaumindexAenderungenSpeichern(1, 5)
        End Using

        ' There is still only one room numbered 5, and table ID 1 stays in room 1.
        Assert.Equal(1, umgebung.Abfrage("SELECT * FROM katpsqlraum WHERE RaumNummer = 5").Rows.Count)
        Assert.Equal(1, CInt(umgebung.Abfrage("SELECT Raum FROM katpsqltipl WHERE ID = 1").Rows(0)(0)))
    End Sub

    ''' <summary>
    ''' With the list of occupied tables shown, only table 11's button may carry the guest name,
    ''' because only its entry +125 matches zizinrmitnachkomma 125 in kazisql.
    ''' </summary>
    <Fact>
    Public Sub Belegte_Tische_zeigen_nur_den_Gast_ihres_Zimmers()
        ' Tisch 11 auf Zimmer 12,5 (Gast Meier), Tisch 12 auf Zimmer 12,6 (kein Gast)
        umgebung.Schreiben("INSERT INTO kaketisql (ketisqlke, ketisqltinr, ketisqlname, ketisqldatum, ketisqluhrz, ketisqleroeffvonke, ketisqluebung, ketisqlreart) VALUES (1, 11, '', 301231, 1200, 1, 0, '+125')")
        umgebung.Schreiben("INSERT INTO kaketisql (ketisqlke, ketisqltinr, ketisqlname, ketisqldatum, ketisqluhrz, ketisqleroeffvonke, ketisqluebung, ketisqlreart) VALUES (1, 12, '', 301231, 1200, 1, 0, '+126')")
        umgebung.Schreiben("INSERT INTO kazisql (zizinr, ziname, zizinrmitnachkomma) VALUES (12, 'Meier', 125)")
        Dim frm As frmTischplanPVSW = umgebung.Tischplan()

        Tischplanumgebung.Klick(Tischplanumgebung.Steuerelement(frm, "btnZiffernblock"))

        Dim mitMeier As New List(Of String)
        ' sammeln walks the control tree recursively, because the buttons may sit at any depth
        ' below the form.
        Dim sammeln As Action(Of Control) = Sub(c)
                                                For Each k As Control In c.Controls
                                                    If TypeOf k Is Button AndAlso k.Visible AndAlso k.Text.Contains("Meier") Then mitMeier.Add(k.Text)
                                                    sammeln(k)
                                                Next
                                            End Sub
        sammeln(frm)
        Assert.Equal(1, mitMeier.Count)
        Assert.StartsWith("11", mitMeier(0))
    End Sub

    ''' <summary>
    ''' A rotated label 20 wide and 120 high must end up more than three times as high as it is
    ''' wide, in both rooms.
    ''' </summary>
    <Fact>
    Public Sub Gedrehter_Text_ist_so_hoch_wie_sein_Text_lang()
        ' im ersten Raum (CreateLabel) und im zweiten (CreateLabel(pnl))
        For Each raum As Integer In {1, 2}
            umgebung.Schreiben("INSERT INTO katpsqllabel (id, bezeichnung, buttonx, buttony, sizew, sizeh, labelfarbe, labelkursiv, labelfett, labeltag, raum, gedreht) VALUES (" & raum & ", 'Eingang Terrasse', 300, 100, 20, 120, -1, 0, 0, 'Text " & raum & "Raum " & raum & "', " & raum & ", 1)")
        Next
        Dim frm As frmTischplanPVSW = umgebung.Tischplan()

        For Each raum As Integer In {1, 2}
            ' The labeltag value becomes the control name, and Controls.Find searches all child
            ' controls for that name.
            Dim gedreht As clsLabeldrehen = frm.Controls.Find("Text " & raum & "Raum " & raum, True).OfType(Of clsLabeldrehen)().Single()
            Assert.True(gedreht.Height > 3 * gedreht.Width, gedreht.Width & " x " & gedreht.Height)
        Next
    End Sub

    ''' <summary>
    ''' A failed query of the last bookings must hide the list instead of leaving it shown.
    ''' </summary>
    <Fact>
    Public Sub Fehler_der_Abfrage_der_letzten_Bonierungen_blendet_die_Liste_aus()
        Dim frm As frmTischplanPVSW = umgebung.Tischplan()
        Dim abfrage As ComponentModel.BackgroundWorker = DirectCast(GetType(frmTischplanPVSW).GetProperty("BackgroundWorker1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), ComponentModel.BackgroundWorker)
        ' The worker started with the form must finish first; otherwise its own completion could
        ' run after the faked one and change the list again.
        While abfrage.IsBusy
            Application.DoEvents()
        End While
        Dim liste As Control = Tischplanumgebung.Steuerelement(frm, "pnListView")
        ' The list is made visible first, so the assertion passes only if the completion handler
        ' hides it.
        liste.Visible = True

        ' wie der BackgroundWorker es meldet, wenn GetKaprBoLetzte10 wirft (Datenbank nicht erreichbar)
        GetType(ComponentModel.BackgroundWorker).GetMethod("OnRunWorkerCompleted", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(abfrage, {New ComponentModel.RunWorkerCompletedEventArgs(Nothing, New IOException("Datenbank nicht erreichbar"), False)})

        Assert.False(liste.Visible)
    End Sub
End Class
