// Stand-in für Pervasive.Data.SqlClient.PsqlException: Fehler des Speichers mit der Pervasive-Fehlernummer,
// die die Aufrufer prüfen (-1206 Datenbank fehlt, -1404 Index fehlt, -4994 doppelter Schlüssel, -4987 Spalte fehlt).
using System;
using Mono.Data.Sqlite;

namespace Pervasive.Data.SqlClient
{
    public class PsqlException : System.Data.Common.DbException
    {
        int _number;

        public PsqlException(string message, int number) : base(message)
        {
            _number = number;
        }

        public PsqlException(string message, int number, Exception inner) : base(message, inner)
        {
            _number = number;
        }

        /// <summary>Pervasive-Fehlernummer (negativ).</summary>
        public int Number
        {
            get { return _number; }
        }

        /// <summary>Übersetzt einen SQLite-Fehler in die Nummer, die Pervasive dafür meldet.</summary>
        internal static PsqlException Aus(SqliteException e)
        {
            string m = e.Message ?? string.Empty;
            int n = -1;
            if (m.Contains("no such index")) n = -1404;
            else if (m.Contains("UNIQUE constraint") || m.Contains("PRIMARY KEY")) n = -4994;
            else if (m.Contains("no such column")) n = -4987;
            return new PsqlException(m.Replace("SQLite error", string.Empty).Trim(), n, e);
        }
    }
}
