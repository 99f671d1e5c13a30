' Opens Pervasive connections and loads query results into DataSets. Field initialisers read the
' server and database names from PsqlConnectionInfo before the constructor runs, and the
' constructor builds the connection string from them. CreateDataSet then reuses or creates a
' connection, opens it if it is closed, fills a new DataSet and hands everything back through
' ByRef arguments. CreateDataSet_alt only builds SqlClient objects with integrated security and
' leaves them unfilled.
Imports System.Data.SqlClient
Imports System.IO
Imports Pervasive.Data.SqlClient
Public Class clsSQLConnection

    Private ReadOnly key() As Byte = {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, _
         13, 14, 15, 16, 17, 18, 19, 20, 21, 22, 23, 24}

    Private ReadOnly iv() As Byte = {1, 2, 3, 4, 5, 6, 7, 8}

    Private Parameintrag As Boolean = False
    Private clsEinst As New clsEinstellungen(key, iv)

    ''' <summary>
    ''' Field initialisers run before the body of New, so this name and database_name are set when
    ''' the connection string is built.
    ''' </summary>
    Private Server_name As String = ausgelesener_Text("S")
    Private User_name As String = String.Empty
    Private Pass_wort As String = String.Empty
    Private database_name As String = ausgelesener_Text("D")

    Protected SQL_CONNECTION_STRING As String
    Private psqlConn As PsqlConnection

    Protected strConn As String
    Protected DidPreviouslyConnect As Boolean

    Public Sub New()

        ' Example: database "db1" and server "srv1" give "ServerDSN=db1;Server=srv1".
        SQL_CONNECTION_STRING = "ServerDSN=" & database_name & ";Server=" & Server_name
        strConn = SQL_CONNECTION_STRING
        DidPreviouslyConnect = False

    End Sub

    Public Property Verbindungbereitsaufgebaut() As Boolean
        Get
            Return DidPreviouslyConnect
        End Get
        Set(ByVal Value As Boolean)
            DidPreviouslyConnect = Value
        End Set
    End Property

    ''' <summary>
    ''' Sets up a connection, command, adapter and empty DataSet but neither opens nor fills them;
    ''' sDataTable and SQLTable stay untouched. The loop runs once: success clears i, and either
    ''' handler shows a message, sets DB_nichtvorhanden to True and exits.
    ''' </summary>
    Public Sub CreateDataSet_alt(ByRef connSQL As SqlConnection, _
                             ByRef sDA As SqlDataAdapter, _
                             ByRef sDataset As DataSet, _
                             ByRef sDataTable As DataTable, _
                             ByVal strSQL As String, _
                             ByVal SQLTable As String, _
                             ByRef DB_nichtvorhanden As Boolean)

        Dim i As Boolean = True

        While i
            Try
                connSQL = New SqlConnection("Data Source=" & Server_name & ";Initial Catalog=" & database_name & ";Integrated Security=True")
                Dim sDAC As New SqlCommand(strSQL, connSQL)
                sDA = New SqlDataAdapter(sDAC)
                sDataset = New DataSet
                Verbindungbereitsaufgebaut() = True
                DB_nichtvorhanden = False
                i = False

            Catch ex As System.Data.SqlClient.SqlException
                Dim msgFloppy As New frmMessagebox("Es konnte keine Verbindung zur Datenbank hergestellt werden! " & _
                                                   ex.Message & "!", "Tischplananmeldung", 2, 1)
                msgFloppy.ShowDialog()
                DB_nichtvorhanden = True
                Exit While
            Catch ex As System.Exception
                Dim msgFloppy As New frmMessagebox("Um dieses Programm ausführen zu können benötigen Sie einen SQL-Server!", _
                                                   "Tischplananmeldung", 2, 1)
                msgFloppy.ShowDialog()
                DB_nichtvorhanden = True
                Exit While
            End Try
        End While

    End Sub

    ''' <summary>
    ''' Keeps the passed connection in psqlConn and opens it only when it is Closed; any other state
    ''' is left as it is. The loop body runs exactly once.
    ''' </summary>
    Public Sub CreateConnection(ByRef connSQL As PsqlConnection)

        Dim i As Boolean = True

        While i

            Me.psqlConn = connSQL


            If (connSQL.State = ConnectionState.Closed) Then
                connSQL.Open()
            End If

            i = False
        End While


    End Sub

    ''' <summary>
    ''' The connection is passed ByRef, so one created here reaches the caller, and later calls with
    ''' it reuse the open connection. The adapter, DataSet and table are also handed back.
    ''' </summary>
    Public Sub CreateDataSet(ByRef connSQL As PsqlConnection, _
                             ByRef sDA As PsqlDataAdapter, _
                             ByRef sDataset As DataSet, _
                             ByRef sDataTable As DataTable, _
                             ByVal strSQL As String, _
                             ByVal SQLTable As String, _
                             ByRef DB_nichtvorhanden As Boolean)

        Dim i As Boolean = True

        While i
            If (connSQL Is Nothing) Then
                connSQL = New PsqlConnection(strConn)
            End If
            If (connSQL.State = ConnectionState.Closed) Then
                connSQL.Open()
            End If

            Dim sDAC As New PsqlCommand(strSQL, connSQL)
            sDA = New PsqlDataAdapter(sDAC)
            sDataset = New DataSet
            ' The flag is True while Fill runs. With no Try here, a failing query leaves it True
            ' and the exception goes to the caller.
            DB_nichtvorhanden = True
            sDA.Fill(sDataset, SQLTable)
            ' The table is looked up by the same name Fill was given, so it is the freshly loaded
            ' result.
            sDataTable = sDataset.Tables(SQLTable)
            i = False
            Verbindungbereitsaufgebaut() = True
            DB_nichtvorhanden = False
        End While
    End Sub

    ''' <summary>
    ''' "S" returns the configured server and "D" the database, both from PsqlConnectionInfo; any
    ''' other key returns Nothing.
    ''' </summary>
    Private Function ausgelesener_Text(ByVal Wert As String) As String
        Dim Ergebnis As String
        Dim MeineDatei As clsDatei ' Deklaration der Datei
        ' Variablendeklarationen
        Dim strVerzeichnis As String ' Variable für den Pfad der Datei
        Dim strDatei As String ' Variable für den Dateinamen
        strDatei = "PARAM.INI"
        strVerzeichnis = GetAppDLLPath() & "\" & strDatei
        MeineDatei = New clsDatei() ' Das Objekt aufrufen
        If Wert = "S" Then
            Ergebnis = PsqlConnectionInfo.psql_Server
        End If
        If Wert = "D" Then
            Ergebnis = PsqlConnectionInfo.psql_Database
        End If
        Return Ergebnis
    End Function

    ''' <summary>
    ''' Returns the directory held in clsKassenverzeichnis.aktKassenverzeichnis.
    ''' </summary>
    Private Function GetAppDLLPath() As String

        Dim Pfad As String = Reflection.Assembly.GetExecutingAssembly.Location

        Dim File As New FileInfo(Reflection.Assembly.GetExecutingAssembly.Location)

        Return clsKassenverzeichnis.aktKassenverzeichnis

    End Function
End Class
