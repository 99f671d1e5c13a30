Imports ObraNix

''' <summary>Die Regeln, auf denen die Aufgaben des Tischplans ruhen.</summary>
Public Class RegelnTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a new instance of this class for each test, so every test gets its own plan
    ''' environment and database, which Dispose releases again afterwards.
    ''' </summary>
    Private ReadOnly umgebung As New Tischplanumgebung

    Public Sub Dispose() Implements IDisposable.Dispose
        umgebung.Dispose()
    End Sub

    ''' <summary>
    ''' Each letter code maps to a fixed negative number, and unknown text such as Fehler maps to
    ''' -99. A plain number is multiplied by 100, so 12 becomes 1200.
    ''' </summary>
    <Theory>
    <InlineData("C", -1L)>
    <InlineData("E", -2L)>
    <InlineData("F", -3L)>
    <InlineData("K", -4L)>
    <InlineData("Z", -5L)>
    <InlineData("B", -6L)>
    <InlineData("L", -7L)>
    <InlineData("Fehler", -99L)>
    <InlineData("12", 1200L)>
    Public Sub Buchstaben_werden_negative_Nummern_und_nur_einmal_gelesen(code As String, nummer As Long)
        Dim frm As frmTischplanPVSW = umgebung.Tischplan()

        frm.Tischnummer_uebergeben(code)

        ' The second read must return 0, because the number is handed over once and then cleared;
        ' a stale table number is never picked up twice.
        Assert.Equal(nummer, frm.Tischnummer_GALRETOR_uebergeben())
        Assert.Equal(0L, frm.Tischnummer_GALRETOR_uebergeben())
    End Sub

    ''' <summary>
    ''' The merge of two tables must be stored in the database. It must be removed again, with table
    ''' 12 restored, after the separating mode and a click on the main table.
    ''' </summary>
    <Fact>
    Public Sub Zusammengelegte_Tische_werden_gespeichert_und_wieder_getrennt()
        Dim frm As frmTischplanPVSW = umgebung.Tischplan()
        Dim haupttisch As Button = Tischplanumgebung.Element(Of Button)(frm, "11")
        Dim tisch As Button = Tischplanumgebung.Element(Of Button)(frm, "12")

        ' Tisch 12 auf Tisch 11 gezogen, die Frage mit Ja beantwortet
        frm.ButtonPosition_pruefen(haupttisch.Left, haupttisch.Top, tisch.Width, tisch.Height, tisch.Name, tisch, False, "12", False)

        ' The merge is stored as one katpsqltizu row, with the main table's button tag in
        ' Tischnummer and the dropped table's tag in Zusammengelegt. Values are trimmed, so
        ' padding in the stored text does not matter.
        Dim zusammen As DataTable = umgebung.Abfrage("SELECT Tischnummer, Zusammengelegt FROM katpsqltizu")
        Assert.Equal(1, zusammen.Rows.Count)
        Assert.Equal("Button 1", zusammen.Rows(0)("Tischnummer").ToString().Trim())
        Assert.Equal("Button 2", zusammen.Rows(0)("Zusammengelegt").ToString().Trim())
        ' While the merge stands, the merged table's button is gone from the plan.
        Assert.Null(Tischplanumgebung.Element(Of Button)(frm, "12"))

        ' In the separating mode, a click on the main table deletes the row and brings button 12
        ' back. The click selects no table, so the handover stays 0.
        Tischplanumgebung.Klick(Tischplanumgebung.Steuerelement(frm, "btnAufheben"))
        haupttisch = Tischplanumgebung.Element(Of Button)(frm, "11")
        Tischplanumgebung.Maus(haupttisch, "OnMouseDown", 5, 5)
        Tischplanumgebung.Maus(haupttisch, "OnMouseUp", 5, 5)

        Assert.Equal(0, umgebung.Abfrage("SELECT * FROM katpsqltizu").Rows.Count)
        Assert.NotNull(Tischplanumgebung.Element(Of Button)(frm, "12"))
        Assert.Equal(0L, frm.Tischnummer_GALRETOR_uebergeben())
    End Sub

    ''' <summary>
    ''' A row in kaketisql with ketisqltinr 12 marks table 12 as occupied. The same drag as in the
    ''' test above must then leave katpsqltizu empty.
    ''' </summary>
    <Fact>
    Public Sub Belegter_Tisch_wird_nicht_zusammengelegt()
        umgebung.Schreiben("INSERT INTO kaketisql (ketisqlke, ketisqltinr, ketisqlname, ketisqldatum, ketisqluhrz, ketisqleroeffvonke, ketisqluebung) VALUES (1, 12, '', 301231, 1200, 1, 0)")
        Dim frm As frmTischplanPVSW = umgebung.Tischplan()
        Dim haupttisch As Button = Tischplanumgebung.Element(Of Button)(frm, "11")
        Dim tisch As Button = Tischplanumgebung.Element(Of Button)(frm, "12")

        frm.ButtonPosition_pruefen(haupttisch.Left, haupttisch.Top, tisch.Width, tisch.Height, tisch.Name, tisch, False, "12", False)

        Assert.Equal(0, umgebung.Abfrage("SELECT * FROM katpsqltizu").Rows.Count)
    End Sub

    ''' <summary>
    ''' In the split mode, a press on table 11 raises Tischkomma of its row (ID 1) from 0 to 1, and
    ''' a part button named ,10 appears.
    ''' </summary>
    <Fact>
    Public Sub Geteilter_Tisch_bekommt_einen_Kommatisch_mehr()
        Dim frm As frmTischplanPVSW = umgebung.Tischplan()
        Tischplanumgebung.Klick(Tischplanumgebung.Steuerelement(frm, "btnKommatische"))

        Tischplanumgebung.Maus(Tischplanumgebung.Element(Of Button)(frm, "11"), "OnMouseDown", 5, 5)

        Assert.Equal(1, CInt(umgebung.Abfrage("SELECT Tischkomma FROM katpsqltipl WHERE ID = 1").Rows(0)(0)))
        Assert.NotNull(Tischplanumgebung.Element(Of Button)(frm, ",10"))
    End Sub

    ''' <summary>
    ''' Both OK keys must hand over a table number preset by the caller, so the single digit 5
    ''' arrives as 5 * 100 = 500.
    ''' </summary>
    <Theory>
    <InlineData("btnTENOK")>
    <InlineData("btnTEok")>
    Public Sub Vorgegebene_einstellige_Tischnummer_wird_uebergeben(taste As String)
        Dim frm As frmTischplanPVSW = umgebung.Tischplan()
        ' wie der Aufrufer: Tisch 5 vorgeben, dann wird der Plan aktiviert
        frm.Tischnummer_einstellen("5", True)
        ' OnActivated is protected, so reflection runs the activation handling without showing and
        ' focusing the form.
        GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {EventArgs.Empty})

        Tischplanumgebung.Klick(Tischplanumgebung.Steuerelement(frm, taste))

        Assert.Equal(500L, frm.Tischnummer_GALRETOR_uebergeben())
    End Sub

    <Fact>
    Public Sub Belegter_Tisch_ohne_Eroeffner_wird_gezeigt_und_gelistet()
        umgebung.Schreiben("INSERT INTO kaketisql (ketisqlke, ketisqltinr, ketisqlname, ketisqldatum, ketisqluhrz, ketisqleroeffvonke, ketisqluebung) VALUES (1, 11, '', 301231, 1200, NULL, 0)")
        Dim frm As frmTischplanPVSW = umgebung.Tischplan()
        Assert.NotNull(Tischplanumgebung.Element(Of Button)(frm, "11"))

        Tischplanumgebung.Klick(Tischplanumgebung.Steuerelement(frm, "btnZiffernblock"))

        Assert.NotNull(Tischplanumgebung.Steuerelement(frm, "Tischbelegt 11"))
    End Sub

    ''' <summary>
    ''' The backup must write save_tischplan.bat into the program folder and clear
    ''' Tischplan_geaendert. The three files sit next to the test assembly and are deleted in
    ''' Finally whatever the outcome.
    ''' </summary>
    <Fact>
    Public Sub Geaenderter_Tischplan_wird_gesichert()
        ' ParamTP.ini, Sicherungsbatch und Skript liegen neben dem Programm
        Dim ordner As String = Path.GetDirectoryName(GetType(frmTischplanPVSW).Assembly.Location)
        Dim dateien As String() = {"ParamTP.ini", "save_tischplan.bat", "sscript.SQL"}.Select(Function(d) Path.Combine(ordner, d)).ToArray()
        File.WriteAllText(dateien(0), "SQLSERVER=localhost" & vbCrLf)
        Try
            Dim frm As frmTischplanPVSW = umgebung.Tischplan()
            ' der Programmordner, wie Windows ihn schreibt
            GetType(frmTischplanPVSW).GetField("Kassen_verzeichnis", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(frm, ordner.Replace("/", "\"))
            frm.Tischplan_geaendert = True

            frm.Datenbank_sichern()

            Assert.True(File.Exists(dateien(1)))
            Assert.False(frm.Tischplan_geaendert)

            ' eine zweite Sicherung schreibt wieder in den Programmordner
            File.Delete(dateien(1))
            frm.Tischplan_geaendert = True
            frm.Datenbank_sichern()

            Assert.True(File.Exists(dateien(1)))
            Assert.False(frm.Tischplan_geaendert)
        Finally
            ' File.Delete does not throw for a missing file, so this cleanup also works when the
            ' backup never wrote its batch.
            For Each d As String In dateien
                File.Delete(d)
            Next
        End Try
    End Sub

    ''' <summary>
    ''' Waiter 7 is listed as a practice waiter, so his table fits only in practice mode. Waiter 3
    ''' is not in the list, so his table fits either way.
    ''' </summary>
    <Theory>
    <InlineData("7", False, False)>
    <InlineData("3", False, True)>
    <InlineData("7", True, True)>
    Public Sub Tisch_eines_Uebungskellners_passt_nur_im_Uebungsmodus(kellner As String, uebung As Boolean, erwartet As Boolean)
        Dim frm As frmTischplanPVSW = umgebung.Tischplan()
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' The list of practice waiters and the mode flag are private fields, so reflection sets
        ' them and the check runs without further setup.
        DirectCast(GetType(frmTischplanPVSW).GetField("alUebungskellner", flags).GetValue(frm), ArrayList).AddRange({"5", "7"})
        GetType(frmTischplanPVSW).GetField("Uebungskellner", flags).SetValue(frm, uebung)
        Dim dt As New DataTable
        dt.Columns.Add("ketisqlke")
        Dim zeile As DataRow = dt.Rows.Add(kellner)

        ' The DataRow needs only the ketisqlke column, and the table number is passed as a Double.
        Assert.Equal(erwartet, GetType(frmTischplanPVSW).GetMethod("CheckTisch_Uebungskellner", flags).Invoke(frm, {11.0, zeile}))
    End Sub

    ''' <summary>
    ''' Buttons are 80 wide and 60 high with a gap of 5, so each cell is 85 by 65 and four fit in a
    ''' row. Table 6 sits at Left 85, Top 65, and tables 9 and 10 start the third row.
    ''' </summary>
    <Fact>
    Public Sub Belegte_Tische_in_mehreren_Zeilen_stehen_unter_der_ersten()
        Dim frm As frmTischplanPVSW = umgebung.Tischplan()
        Dim flags As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        GetType(frmTischplanPVSW).GetField("zButtonWidth", flags).SetValue(frm, 80)
        GetType(frmTischplanPVSW).GetField("zButtonHeight", flags).SetValue(frm, 60)
        Dim pnl As New Panel

        ' 10 belegte Tische, 4 je Zeile, 5 Punkte Abstand
        GetType(frmTischplanPVSW).GetMethod("Belegtetischbuttons_anlegen", flags).Invoke(frm, {10, 5, 3, 4, pnl})

        Assert.Equal(10, pnl.Controls.Count)
        For Each b As Control In pnl.Controls
            ' The Tag of each created button holds its running number from 1, which fixes its
            ' expected cell.
            Dim nr As Integer = CInt(b.Tag)
            Assert.Equal(((nr - 1) Mod 4) * 85, b.Left)
            Assert.Equal(((nr - 1) \ 4) * 65, b.Top)
        Next
    End Sub
End Class
