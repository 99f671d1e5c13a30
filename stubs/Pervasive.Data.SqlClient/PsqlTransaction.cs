// Stand-in für Pervasive.Data.SqlClient.PsqlTransaction: eine SQLite-Transaktion auf der Verbindung.
using System.Data;
using System.Data.Common;
using Mono.Data.Sqlite;

namespace Pervasive.Data.SqlClient
{
    public sealed class PsqlTransaction : DbTransaction
    {
        readonly PsqlConnection _con;
        readonly IsolationLevel _level;
        SqliteTransaction _trans;

        internal PsqlTransaction(PsqlConnection con, IsolationLevel level)
        {
            if (con.Sqlite == null) throw new System.InvalidOperationException("Verbindung ist nicht geöffnet.");
            _con = con;
            _level = level;
            // The level is only reported back: SQLite begins its default transaction, where
            // ADO.NET providers begin one at this level.
            _trans = con.Sqlite.BeginTransaction();
        }

        public new PsqlConnection Connection { get { return _con; } }
        protected override DbConnection DbConnection { get { return _con; } }
        public override IsolationLevel IsolationLevel { get { return _level; } }

        public override void Commit()
        {
            _trans.Commit();
        }

        public override void Rollback()
        {
            _trans.Rollback();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && _trans != null) _trans.Dispose();
            _trans = null;
            base.Dispose(disposing);
        }
    }
}
