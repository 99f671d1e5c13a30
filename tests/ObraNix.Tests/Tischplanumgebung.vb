Imports System.Reflection
Imports Pervasive.Data.SqlClient
Imports ObraNix

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Eine frische Datenbank je Test (Stand-in-Speicher in einem eigenen Ordner) mit den Tabellen des
''' Tischplans, wie 037_DorraVo sie anlegt (kazisql mit den Spalten zi*, die der Tischplan liest),
''' zwei Räumen und drei Tischen; dazu der Tischplan, wie der Start ihn erzeugt.
''' </summary>
Public Class Tischplanumgebung
    Implements IDisposable

    Public ReadOnly Ordner As String = Path.Combine(Path.GetTempPath(), "obranix-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Datenbank As String = "TP" & Guid.NewGuid().ToString("N").Substring(0, 10)
    Private ReadOnly antworten As New Timer With {.Interval = 50}
    Private ReadOnly formulare As New List(Of Form)
    Private ReadOnly kultur As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

    ''' <summary>Was der nächste Dialog frmName bekommt.</summary>
    Public Tischname As String

    Public Sub New()
        ' Der Tischplan rechnet mit deutscher Schreibweise (Komma als Dezimalzeichen).
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Directory.CreateDirectory(Ordner)
        Using server As New PsqlConnection("Server Name=localhost")
            server.Open()
            Ausfuehren(server, "CREATE DATABASE IF NOT EXISTS " & Datenbank & " DICTIONARY_PATH '" & Ordner & "' DATA_PATH '" & Ordner & "'")
            server.ChangeDatabase(Datenbank)
            For Each sql As String In {
                "CREATE TABLE katpsqltipl (ID INTEGER NOT NULL, Bezeichnung VARCHAR(10) NOT NULL, ButtonX INTEGER NOT NULL, ButtonY INTEGER NOT NULL, SizeW INTEGER NOT NULL, SizeH INTEGER NOT NULL, ButtonTag VARCHAR(20) NOT NULL, TischFarbe BIGINT NOT NULL, TischRund TINYINT NOT NULL, TischFarbe2 BIGINT NOT NULL, TischButton TINYINT NOT NULL, Raum INTEGER NOT NULL, Schriftgroesse DOUBLE, Schriftfarbe BIGINT, Schriftart VARCHAR(20), Sichtbar TINYINT NOT NULL, Tischkomma TINYINT NOT NULL, Winkel SMALLINT NOT NULL, Tischnummer BIGINT DEFAULT '0' NOT NULL, Personen BIGINT DEFAULT '0' NOT NULL, PRIMARY KEY (ID))",
                "CREATE TABLE katpsqlraum (RaumIndex INTEGER NOT NULL, RaumNummer INTEGER NOT NULL, RaumBezeichnung VARCHAR(25), RaumFarbe BIGINT, RaumSchriftart VARCHAR(20), SchriftGroesse DOUBLE, SchriftFarbe BIGINT, Raucher BIT DEFAULT '0' NOT NULL, PRIMARY KEY (RaumIndex))",
                "CREATE TABLE katpsqllabel (ID INTEGER NOT NULL, Bezeichnung VARCHAR(20) NOT NULL, ButtonX INTEGER NOT NULL, ButtonY INTEGER NOT NULL, SizeW INTEGER NOT NULL, SizeH INTEGER NOT NULL, Labelfarbe BIGINT NOT NULL, Labelkursiv TINYINT NOT NULL, Labelfett TINYINT NOT NULL, LabelTag VARCHAR(20) NOT NULL, Raum INTEGER NOT NULL, Gedreht TINYINT NOT NULL, PRIMARY KEY (ID))",
                "CREATE TABLE katpsqlbitm (ID INTEGER NOT NULL, Bezeichnung VARCHAR(50) NOT NULL, ButtonX INTEGER NOT NULL, ButtonY INTEGER NOT NULL, ButtonW INTEGER NOT NULL, ButtonH INTEGER NOT NULL, ButtonTag VARCHAR(20) NOT NULL, Raum INTEGER NOT NULL, PRIMARY KEY (ID))",
                "CREATE TABLE katpsqltizu (ID INTEGER NOT NULL, Tischnummer VARCHAR(20) NOT NULL, Zusammengelegt VARCHAR(20) NOT NULL, Raum INTEGER NOT NULL, PRIMARY KEY (ID))",
                "CREATE TABLE katpsqlzizu (Tischnummer BIGINT NOT NULL, Zimmernummer BIGINT NOT NULL, Bediener CHAR(2) NOT NULL, PRIMARY KEY (Tischnummer))",
                "CREATE TABLE kaketisql (ketisqlke CHAR(2) NOT NULL, ketisqltinr DECIMAL(16,2) NOT NULL, ketisqlsutisch DECIMAL(9,2), ketisqlzei DECIMAL(1,0), ketisqlname CHAR(8), ketisqlwsnr DECIMAL(3,0), ketisqldatum DECIMAL(6,0), ketisqluhrz DECIMAL(4,0), ketisqlsperrereko DECIMAL(1,0), ketisqleroeffvonke CHAR(2), ketisqlreart CHAR(6), ketisqldboxretr DECIMAL(1,0), ketisqluebung DECIMAL(1,0), ketifiller CHAR(198))",
                "CREATE UNIQUE INDEX Key1 ON kaketisql (ketisqlke, ketisqltinr)",
                "CREATE TABLE kazisql (zizinr DECIMAL(5,0) NOT NULL, ziname CHAR(30), zitinr DECIMAL(17,2), ziinfo CHAR(250), zizinrmitnachkomma DECIMAL(5,0), ziank DECIMAL(7,0), ziabr DECIMAL(7,0))",
                "CREATE TABLE kagasql (gasqlkurz CHAR(8) NOT NULL, gasqlnachname CHAR(60), gasqlvorname CHAR(60), gasqlname2 CHAR(60), gasqlke CHAR(2) NOT NULL, gasqltinrka DECIMAL(16,2) NOT NULL, gasqlstammga DECIMAL(1,0) DEFAULT '0')",
                "INSERT INTO katpsqlraum VALUES (1, 1, 'Restaurant', -1, 'Arial', 10, -16777216, 0)",
                "INSERT INTO katpsqlraum VALUES (2, 2, 'Terrasse', -1, 'Arial', 10, -16777216, 0)",
                "INSERT INTO katpsqltipl VALUES (1, '11', 40, 40, 75, 45, 'Button 1', -16744448, 0, -16744448, 1, 1, 9.75, -16777216, 'Arial', 1, 0, 0, 11, 4)",
                "INSERT INTO katpsqltipl VALUES (2, '12', 160, 40, 75, 45, 'Button 2', -16744448, 0, -16744448, 1, 1, 9.75, -16777216, 'Arial', 1, 0, 0, 12, 4)",
                "INSERT INTO katpsqltipl VALUES (3, '21', 40, 40, 75, 45, 'Button 3', -16744448, 0, -16744448, 1, 2, 9.75, -16777216, 'Arial', 1, 0, 0, 21, 2)"}
                Ausfuehren(server, sql)
            Next
        End Using
        ' Die Verbindung des Tischplans ist Shared: jeder Test beginnt ohne die des vorigen.
        GetType(frmTischplanPVSW).GetField("connButtonTP", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
        AddHandler antworten.Tick, AddressOf Antworten_Tick
        antworten.Start()
    End Sub

    Private Shared Sub Ausfuehren(con As PsqlConnection, sql As String)
        Using cmd As New PsqlCommand(sql, con)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Der Tischplan mit den Argumenten, die der Start ihm gibt, gezeigt.</summary>
    Public Function Tischplan() As frmTischplanPVSW
        Dim frm As New frmTischplanPVSW(0, 0, 0, "localhost", Datenbank, New BtrvAccessIxvaza.BtrvAccessIxvaza(Ordner))
        formulare.Add(frm)
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    Public Sub Schreiben(sql As String)
        Using con As New PsqlConnection("Server Name=localhost;Database Name=" & Datenbank)
            con.Open()
            Ausfuehren(con, sql)
        End Using
    End Sub

    Public Function Abfrage(sql As String) As DataTable
        Using con As New PsqlConnection("Server Name=localhost;Database Name=" & Datenbank)
            con.Open()
            Dim dt As New DataTable
            Using da As New PsqlDataAdapter(New PsqlCommand(sql, con))
                da.Fill(dt)
            End Using
            Return dt
        End Using
    End Function

    ''' <summary>Das sichtbare Steuerelement mit dem Text (ein Tisch zeigt seine Nummer).</summary>
    Public Shared Function Element(Of T As Control)(wurzel As Control, text As String) As T
        For Each c As Control In wurzel.Controls
            If TypeOf c Is T AndAlso c.Visible AndAlso c.Text = text Then Return DirectCast(c, T)
            Dim tiefer As T = Element(Of T)(c, text)
            If tiefer IsNot Nothing Then Return tiefer
        Next
        Return Nothing
    End Function

    Public Shared Function Steuerelement(frm As Form, name As String) As Control
        Return frm.Controls.Find(name, True).First()
    End Function

    ''' <summary>Löst ein Ereignis des Steuerelements aus, wie ein Klick oder die Maus es tut.</summary>
    Public Shared Sub Ausloesen(c As Control, methode As String, e As EventArgs)
        GetType(Control).GetMethod(methode, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
        Application.DoEvents()
    End Sub

    Public Shared Sub Klick(c As Control)
        Ausloesen(c, "OnClick", EventArgs.Empty)
    End Sub

    Public Shared Sub Maus(c As Control, methode As String, x As Integer, y As Integer)
        Ausloesen(c, methode, New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

    ''' <summary>Beantwortet offene Meldungen mit Ja bzw. Ok und gibt in frmName den Tischnamen ein.</summary>
    Private Sub Antworten_Tick(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If TypeOf f Is frmMessagebox Then
                DirectCast(Steuerelement(f, "btnJa"), Button).PerformClick()
            ElseIf TypeOf f Is frmName AndAlso f.Visible Then
                Steuerelement(f, "txtName").Text = Tischname
                DirectCast(Steuerelement(f, "btnOK"), Button).PerformClick()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        antworten.Dispose()
        Threading.Thread.CurrentThread.CurrentCulture = kultur
        For Each f As Form In formulare
            f.Dispose()
        Next
        Try
            Directory.Delete(Ordner, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
