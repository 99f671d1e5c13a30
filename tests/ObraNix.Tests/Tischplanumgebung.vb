Imports System.Reflection
Imports Pervasive.Data.SqlClient
Imports ObraNix

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Eine frische Datenbank je Test, wie das Back office sie anlegt (BackOfficeDatenbank: OpenDatabase des
''' clsSqlHandler), mit zwei Räumen und drei Tischen, wie der Tischplan sie schreibt; dazu der Tischplan,
''' wie der Start ihn erzeugt.
''' </summary>
Public Class Tischplanumgebung
    Implements IDisposable

    Private ReadOnly backOffice As New BackOfficeDatenbank
    Public ReadOnly Ordner As String = backOffice.Ordner
    Public ReadOnly Datenbank As String = backOffice.Datenbank
    Private ReadOnly antworten As New Timer With {.Interval = 50}
    Private ReadOnly formulare As New List(Of Form)
    Private ReadOnly kultur As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture

    ''' <summary>Was der nächste Dialog frmName bekommt.</summary>
    Public Tischname As String

    Public Sub New()
        ' Der Tischplan rechnet mit deutscher Schreibweise (Komma als Dezimalzeichen).
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        For Each sql As String In {
            "INSERT INTO katpsqlraum (RaumIndex, RaumNummer, RaumBezeichnung, RaumFarbe, RaumSchriftart, SchriftGroesse, SchriftFarbe, Raucher) VALUES (1, 1, 'Restaurant', -1, 'Arial', 10, -16777216, 0)",
            "INSERT INTO katpsqlraum (RaumIndex, RaumNummer, RaumBezeichnung, RaumFarbe, RaumSchriftart, SchriftGroesse, SchriftFarbe, Raucher) VALUES (2, 2, 'Terrasse', -1, 'Arial', 10, -16777216, 0)",
            Tisch(1, 11, 40, "Button 1", 1),
            Tisch(2, 12, 160, "Button 2", 1),
            Tisch(3, 21, 40, "Button 3", 2)}
            Schreiben(sql)
        Next
        ' Die Verbindung des Tischplans ist Shared: jeder Test beginnt ohne die des vorigen.
        GetType(frmTischplanPVSW).GetField("connButtonTP", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
        AddHandler antworten.Tick, AddressOf Antworten_Tick
        antworten.Start()
    End Sub

    ''' <summary>Ein Tisch, wie der Tischplan ihn anlegt (Spalten seines INSERT).</summary>
    Private Shared Function Tisch(id As Integer, nr As Integer, x As Integer, tag As String, raum As Integer) As String
        Return "INSERT INTO katpsqltipl (ID, Bezeichnung, ButtonX, ButtonY, SizeW, SizeH, ButtonTag, TischFarbe, TischRund, TischFarbe2, TischButton, Raum, " &
               "Schriftgroesse, Schriftfarbe, Schriftart, Sichtbar, Tischkomma, Winkel, Tischnummer, Personen) " &
               "VALUES (" & id & ", '" & nr & "', " & x & ", 40, 75, 45, '" & tag & "', -16744448, 0, -16744448, 1, " & raum & ", 9.75, -16777216, 'Arial', 1, 0, 0, " & nr & ", 4)"
    End Function

    Private Shared Sub Ausfuehren(con As PsqlConnection, sql As String)
        Using cmd As New PsqlCommand(sql, con)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Der Tischplan mit den Argumenten, die der Start ihm gibt, gezeigt.</summary>
    Public Function Tischplan() As frmTischplanPVSW
        Dim frm As New frmTischplanPVSW(0, 0, 0, "localhost", Datenbank, New BtrvAccessIxvaza.BtrvAccessIxvaza(backOffice.DatenPfad))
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
        backOffice.Dispose()
    End Sub
End Class
