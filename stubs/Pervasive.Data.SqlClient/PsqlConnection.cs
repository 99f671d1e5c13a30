// Stand-in für Pervasive.Data.SqlClient.PsqlConnection: öffnet die SQLite-Datei der Datenbank aus dem
// Namensregister des Stand-ins. Der Servername zählt nicht: der Server ist immer diese Maschine.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using Mono.Data.Sqlite;

namespace Pervasive.Data.SqlClient
{
    public sealed class PsqlConnection : DbConnection, ICloneable
    {
        string _connectionString = string.Empty;
        string _datenbank = string.Empty;
        string _server = string.Empty;
        ConnectionState _state = ConnectionState.Closed;
        internal SqliteConnection Sqlite;
        internal string DictPfad;
        internal string DataPfad;
        internal readonly List<string> Angehaengt = new List<string>();

        public PsqlConnection() { }

        public PsqlConnection(string connectionString)
        {
            ConnectionString = connectionString;
        }

        /// <summary>ServerDSN=..;ServerName=.. oder Server Name=..;Database Name=..; (Groß/Klein und Leerzeichen egal).</summary>
        public override string ConnectionString
        {
            get { return _connectionString; }
            set
            {
                _connectionString = value ?? string.Empty;
                _datenbank = string.Empty;
                _server = string.Empty;
                foreach (string teil in _connectionString.Split(';'))
                {
                    int i = teil.IndexOf('=');
                    if (i < 0) continue;
                    string k = teil.Substring(0, i).Replace(" ", string.Empty).ToLowerInvariant();
                    string v = teil.Substring(i + 1).Trim();
                    if (k == "serverdsn" || k == "databasename" || k == "database" || k == "dbq" || k == "initialcatalog") _datenbank = v;
                    else if (k == "servername" || k == "server" || k == "host") _server = v;
                }
            }
        }

        public override string Database { get { return _datenbank; } }
        /// <summary>
        /// DataSource only reports the server name parsed from the connection string: Open never
        /// uses it and always opens a local SQLite file, whereas the provider connects to the named
        /// server.
        /// </summary>
        public override string DataSource { get { return _server; } }
        /// <summary>
        /// ServerVersion reports the SQLite version here instead of the database server's version.
        /// </summary>
        public override string ServerVersion { get { return "SQLite " + (Sqlite != null ? Sqlite.ServerVersion : string.Empty); } }
        public override ConnectionState State { get { return _state; } }

        public override void Open()
        {
            if (_state == ConnectionState.Open) return;
            if (_datenbank.Length > 0)
            {
                string[] e = PsqlStore.Suchen(_datenbank);
                if (e == null)
                    throw new PsqlException("Die angegebene Datenbank wurde nicht gefunden: " + _datenbank, -1206);
                Sqlite = PsqlStore.Oeffnen(e[0], false);
                DictPfad = e[0];
                DataPfad = e[1];
                // The X$File and X$Field views only mimic the Pervasive dictionary tables. Data
                // type, size, decimals and flags are always 0, and the file location is just the
                // table name plus .mkd, unlike a real dictionary, which records these values.
                using (SqliteCommand c = Sqlite.CreateCommand())
                {
                    // Dictionary-Tabellen, die der Code liest
                    c.CommandText = "CREATE TEMP VIEW IF NOT EXISTS X$File AS SELECT m.rowid AS Xf$Id, m.name AS Xf$Name, m.name || '.mkd' AS Xf$Loc, 0 AS Xf$Flags FROM main.sqlite_master m WHERE m.type = 'table';" +
                        "CREATE TEMP VIEW IF NOT EXISTS X$Field AS SELECT f.rowid * 1000 + p.cid AS Xe$Id, f.rowid AS Xe$File, p.name AS Xe$Name, 0 AS Xe$DataType, p.cid AS Xe$Offset, 0 AS Xe$Size, 0 AS Xe$Dec, 0 AS Xe$Flags FROM main.sqlite_master f, pragma_table_info(f.name) p WHERE f.type = 'table';";
                    c.ExecuteNonQuery();
                }
            }
            _state = ConnectionState.Open;
        }

        public override void Close()
        {
            if (Sqlite != null) Sqlite.Dispose();
            Sqlite = null;
            Angehaengt.Clear();
            _state = ConnectionState.Closed;
        }

        public override void ChangeDatabase(string databaseName)
        {
            Close();
            _datenbank = databaseName;
            Open();
        }

        public new PsqlTransaction BeginTransaction()
        {
            return BeginTransaction(IsolationLevel.ReadCommitted);
        }

        public new PsqlTransaction BeginTransaction(IsolationLevel isolationLevel)
        {
            return new PsqlTransaction(this, isolationLevel);
        }

        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel)
        {
            return BeginTransaction(isolationLevel);
        }

        public new PsqlCommand CreateCommand()
        {
            return new PsqlCommand(string.Empty, this);
        }

        protected override DbCommand CreateDbCommand()
        {
            return CreateCommand();
        }

        public object Clone()
        {
            return new PsqlConnection(_connectionString);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) Close();
            base.Dispose(disposing);
        }

        public override DataTable GetSchema()
        {
            // GetSchema() without a name returns the Tables collection here, whereas in ADO.NET it
            // returns the MetaDataCollections list.
            return GetSchema("Tables");
        }

        public override DataTable GetSchema(string collectionName)
        {
            return GetSchema(collectionName, null);
        }

        /// <summary>Tables, Columns und Indexes aus dem Speicher; Einschränkung 2 ist der Tabellenname.</summary>
        public override DataTable GetSchema(string collectionName, string[] restrictionValues)
        {
            if (Sqlite == null) throw new InvalidOperationException("Verbindung ist nicht geöffnet.");
            string tabelle = restrictionValues != null && restrictionValues.Length > 1 ? restrictionValues[1] : null;
            DataTable dt = new DataTable(collectionName);
            List<string> tabellen = new List<string>();
            using (SqliteCommand c = Sqlite.CreateCommand())
            {
                c.CommandText = "SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite_%' ORDER BY rowid";
                using (SqliteDataReader r = c.ExecuteReader())
                    while (r.Read())
                        if (tabelle == null || string.Equals(tabelle, r.GetString(0), StringComparison.OrdinalIgnoreCase))
                            tabellen.Add(r.GetString(0));
            }
            switch (collectionName.ToLowerInvariant())
            {
                case "tables":
                    dt.Columns.Add("TABLE_CATALOG"); dt.Columns.Add("TABLE_SCHEMA");
                    dt.Columns.Add("TABLE_NAME"); dt.Columns.Add("TABLE_TYPE");
                    foreach (string t in tabellen) dt.Rows.Add(_datenbank, null, t, "TABLE");
                    return dt;
                case "columns":
                    dt.Columns.Add("TABLE_CATALOG"); dt.Columns.Add("TABLE_NAME"); dt.Columns.Add("COLUMN_NAME");
                    dt.Columns.Add("ORDINAL_POSITION", typeof(int)); dt.Columns.Add("NATIVE_DATA_TYPE");
                    dt.Columns.Add("NUMERIC_PRECISION", typeof(int)); dt.Columns.Add("NUMERIC_SCALE", typeof(int));
                    dt.Columns.Add("IS_NULLABLE", typeof(bool)); dt.Columns.Add("COLUMN_HASDEFAULT", typeof(bool));
                    dt.Columns.Add("COLUMN_DEFAULT");
                    foreach (string t in tabellen)
                        foreach (PsqlSpalte s in PsqlSpalte.Lesen(Sqlite, "main", t))
                            dt.Rows.Add(_datenbank, t, s.Name, s.Position + 1, s.Typname, s.Praezision.HasValue ? s.Praezision.Value : DBNull.Value,
                                s.Decl.Contains(",") ? s.Skala : DBNull.Value, !s.NotNull, s.Vorgabe != null, s.Vorgabe);
                    return dt;
                case "indexes":
                    dt.Columns.Add("TABLE_CATALOG"); dt.Columns.Add("TABLE_NAME"); dt.Columns.Add("INDEX_NAME");
                    dt.Columns.Add("COLUMN_NAME"); dt.Columns.Add("ORDINAL_POSITION", typeof(int)); dt.Columns.Add("UNIQUE", typeof(bool));
                    foreach (string t in tabellen)
                        foreach (PsqlIndex ix in PsqlIndex.Lesen(Sqlite, "main", t))
                            for (int i = 0; i < ix.Spalten.Count; i++)
                                dt.Rows.Add(_datenbank, t, ix.Kurzname, ix.Spalten[i], i + 1, ix.Eindeutig);
                    return dt;
                default:
                    // Only Tables, Columns and Indexes are known; any other collection name,
                    // including MetaDataCollections, throws ArgumentException.
                    throw new ArgumentException("Unbekannte Schema-Sammlung: " + collectionName);
            }
        }
    }
}
