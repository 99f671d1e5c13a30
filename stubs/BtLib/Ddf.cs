// Stand-in für BtLib.Ddf: öffnet die Datenbank, deren Dictionary im angegebenen Pfad liegt
// (dieselbe SQLite-Datei, die die SQL-Seite des Pervasive-Stand-ins benutzt).
using System;
using System.IO;
using Mono.Data.Sqlite;
using Pervasive.Data.SqlClient;

[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("lybtrcom")]

namespace BtLib
{
    public class Ddf
    {
        readonly string _pfad;
        SqliteConnection _con;

        public Ddf(string path)
        {
            _pfad = PsqlStore.Pfad(path);
        }

        public int CodePage { get; set; }

        public Record GetRecord(string name)
        {
            return new Record(this, name);
        }

        /// <summary>Verbindung zur SQLite-Datei; der Pfad ist Dictionary- oder Datenpfad einer registrierten Datenbank.</summary>
        internal SqliteConnection Verbindung
        {
            get
            {
                if (_con != null) return _con;
                string dict = _pfad;
                if (!File.Exists(Path.Combine(dict, PsqlStore.DateiName)))
                    foreach (string n in PsqlStore.Namen())
                    {
                        string[] e = PsqlStore.Suchen(n);
                        if (string.Equals(e[1], _pfad, StringComparison.OrdinalIgnoreCase)) dict = e[0];
                    }
                try
                {
                    _con = PsqlStore.Oeffnen(dict, false);
                }
                catch (PsqlException ex)
                {
                    throw new Exception(12, "Datei nicht gefunden: " + _pfad, ex);
                }
                return _con;
            }
        }
    }
}
