// Stand-in für Pervasive.Data.SqlClient.PsqlCommand: übersetzt Pervasives SQL (PsqlDialekt) und führt es
// über Mono.Data.Sqlite aus; die Parameter gehen der Reihe nach an die ?-Stellen.
using System;
using System.Data;
using System.Data.Common;
using Mono.Data.Sqlite;

namespace Pervasive.Data.SqlClient
{
    public sealed class PsqlCommand : DbCommand, ICloneable
    {
        string _text = string.Empty;
        PsqlConnection _con;
        PsqlTransaction _trans;
        readonly PsqlParameterCollection _parameter = new PsqlParameterCollection();

        public PsqlCommand() { }
        public PsqlCommand(string cmdText) { _text = cmdText; }
        public PsqlCommand(string cmdText, PsqlConnection connection) { _text = cmdText; _con = connection; }
        public PsqlCommand(string cmdText, PsqlConnection connection, PsqlTransaction transaction)
        {
            _text = cmdText; _con = connection; _trans = transaction;
        }

        public override string CommandText { get { return _text; } set { _text = value ?? string.Empty; } }
        public override int CommandTimeout { get; set; } = 30;
        public override CommandType CommandType { get; set; } = CommandType.Text;
        public override bool DesignTimeVisible { get; set; }
        public override UpdateRowSource UpdatedRowSource { get; set; } = UpdateRowSource.None;

        public new PsqlConnection Connection { get { return _con; } set { _con = value; } }
        protected override DbConnection DbConnection { get { return _con; } set { _con = (PsqlConnection)value; } }

        public new PsqlTransaction Transaction { get { return _trans; } set { _trans = value; } }
        protected override DbTransaction DbTransaction { get { return _trans; } set { _trans = (PsqlTransaction)value; } }

        public new PsqlParameterCollection Parameters { get { return _parameter; } }
        protected override DbParameterCollection DbParameterCollection { get { return _parameter; } }

        /// <summary>
        /// Cancel does nothing in this stub, whereas the provider's Cancel tries to stop a running
        /// command.
        /// </summary>
        public override void Cancel() { }
        /// <summary>
        /// Prepare does nothing here; the provider prepares the statement at the data source.
        /// </summary>
        public override void Prepare() { }
        protected override DbParameter CreateDbParameter() { return new PsqlParameter(); }
        public new PsqlParameter CreateParameter() { return new PsqlParameter(); }

        public object Clone()
        {
            PsqlCommand c = new PsqlCommand(_text, _con, _trans);
            foreach (PsqlParameter p in _parameter) c.Parameters.Add(p);
            return c;
        }

        /// <summary>SQLite-Befehl mit übersetztem Text und gebundenen Parametern; null, wenn der Befehl schon erledigt ist.</summary>
        SqliteCommand Vorbereiten(out int erledigt, out string[] typen)
        {
            if (_con == null || _con.State != ConnectionState.Open)
                throw new InvalidOperationException("Die Verbindung ist nicht geöffnet.");
            string sql = PsqlDialekt.Ausfuehren(_con, _text, out erledigt, out typen);
            if (sql == null) return null;
            if (_con.Sqlite == null)
                throw new PsqlException("Keine Datenbank angegeben.", -1206);
            SqliteCommand sc = _con.Sqlite.CreateCommand();
            sc.CommandText = sql;
            // Any CommandTimeout below 30, including 0, becomes 30 seconds here, whereas in
            // ADO.NET a timeout of 0 means waiting without limit.
            sc.CommandTimeout = Math.Max(CommandTimeout, 30);
            foreach (PsqlParameter p in _parameter)
                sc.Parameters.Add(new SqliteParameter { Value = p.Speicherwert() });
            return sc;
        }

        public override int ExecuteNonQuery()
        {
            int erledigt;
            string[] typen;
            try
            {
                using (SqliteCommand sc = Vorbereiten(out erledigt, out typen))
                    return sc == null ? erledigt : sc.ExecuteNonQuery();
            }
            catch (SqliteException e) { throw PsqlException.Aus(e); }
        }

        public override object ExecuteScalar()
        {
            using (PsqlDataReader r = ExecuteReader())
                return r.Read() && r.FieldCount > 0 ? r.GetValue(0) : null;
        }

        public new PsqlDataReader ExecuteReader()
        {
            return ExecuteReader(CommandBehavior.Default);
        }

        public new PsqlDataReader ExecuteReader(CommandBehavior behavior)
        {
            int erledigt;
            string[] typen;
            try
            {
                using (SqliteCommand sc = Vorbereiten(out erledigt, out typen))
                {
                    if (sc == null) throw new PsqlException("Der Befehl liefert keine Zeilen.", -1);
                    using (SqliteDataReader r = sc.ExecuteReader())
                        return new PsqlDataReader(r, (behavior & CommandBehavior.SchemaOnly) != 0, typen);
                }
            }
            catch (SqliteException e) { throw PsqlException.Aus(e); }
        }

        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior)
        {
            return ExecuteReader(behavior);
        }
    }
}
