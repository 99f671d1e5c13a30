// Stand-in für BtLib.Record: ein Btrieve-Satz einer Tabelle als Hashtable (Feldname -> Wert).
// Lesen folgt dem Schlüssel des gewählten Index (keyN), Schreiben fügt ein, ändert und löscht die Zeile
// im SQLite-Speicher; Rückgabe ist der Btrieve-Status (0 gefunden, 4 Schlüssel fehlt, 5 doppelter
// Schlüssel, 8 keine Position, 9 Dateiende, 3 nicht geöffnet).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using Mono.Data.Sqlite;
using Pervasive.Data.SqlClient;

namespace BtLib
{
    /// <summary>
    /// Keeps each record in an SQLite table rather than a Btrieve file. Open reads the column and
    /// index lists, and every read fetches one row with a SELECT ordered by the chosen index's
    /// columns plus rowid. The current position is that row's rowid, and because rowid breaks ties,
    /// records with equal keys still have a fixed order for GetNext and GetPrevious. Delete first
    /// looks up both neighbours in index order, so stepping on afterwards jumps straight to them.
    /// Unset fields get the column default, otherwise empty text, zero or null by type, and an
    /// SQLite UNIQUE failure becomes status 5.
    /// </summary>
    public class Record : Hashtable
    {
        readonly Ddf _ddf;
        readonly string _tabelle;
        List<PsqlSpalte> _spalten = new List<PsqlSpalte>();
        List<PsqlIndex> _indizes = new List<PsqlIndex>();
        bool _offen;
        long? _rowid;            // aktuelle Position
        bool _geloescht;         // Position nach Delete: Nachbarn merken
        long? _naechster, _voriger;

        internal Record(Ddf ddf, string tabelle) : base(StringComparer.OrdinalIgnoreCase)
        {
            _ddf = ddf;
            _tabelle = tabelle;
        }

        public int IndexNumber { get; set; }

        public bool IsOpen
        {
            get { return _offen; }
        }

        /// <summary>Öffnet die Tabelle; fehlt sie, BtLib.Exception mit Status 12.</summary>
        public int Open()
        {
            _spalten = PsqlSpalte.Lesen(_ddf.Verbindung, "main", _tabelle);
            if (_spalten.Count == 0)
            {
                _offen = false;
                throw new Exception(12, "Datei nicht gefunden: " + _tabelle);
            }
            _indizes = PsqlIndex.Lesen(_ddf.Verbindung, "main", _tabelle);
            _offen = true;
            return 0;
        }

        /// <summary>Schließt die Tabelle; Open öffnet sie wieder.</summary>
        public void Close()
        {
            _offen = false;
            _rowid = null;
        }

        /// <summary>Alle Felder auf leer bzw. 0.</summary>
        public void ClearData()
        {
            foreach (PsqlSpalte s in Spalten()) this[s.Name] = Leer(s);
            _rowid = null;
            _geloescht = false;
        }

        /// <summary>Leere Tabelle mit den Spalten des Satzes.</summary>
        public DataTable GetDataTable()
        {
            DataTable dt = new DataTable(_tabelle);
            foreach (PsqlSpalte s in Spalten()) dt.Columns.Add(s.Name, s.NetTyp);
            return dt;
        }

        /// <summary>Alle Sätze der Tabelle in Schlüsselfolge, als Tabelle mit dem Tabellennamen.</summary>
        public DataSet GetDataSet()
        {
            DataSet ds = new DataSet();
            DataTable dt = ds.Tables.Add(_tabelle);
            PsqlIndex ix = PsqlIndex.Nummer(_indizes, IndexNumber);
            string ord = ix == null ? "rowid" : Folge(ix, false);
            using (SqliteCommand c = _ddf.Verbindung.CreateCommand())
            {
                c.CommandText = "SELECT * FROM \"" + _tabelle + "\" ORDER BY " + ord;
                using (SqliteDataReader r = c.ExecuteReader())
                    dt.Load(new PsqlDataReader(r, false));
            }
            return ds;
        }

        public short Read(Operation op)
        {
            if (!_offen) return 3;
            PsqlIndex ix = PsqlIndex.Nummer(_indizes, IndexNumber);
            if (ix == null) return 6;
            List<string> k = Schluessel(ix);
            List<object> werte = new List<object>();
            string wo, ord = Folge(ix, false), rueck = Folge(ix, true);
            short nichtGefunden = 9;
            switch (op)
            {
                case Operation.GetEqual:
                    wo = Vergleich(k, "=", werte);
                    nichtGefunden = 4;
                    break;
                case Operation.GetGreaterOrEqual:
                    wo = Vergleich(k, ">=", werte);
                    break;
                case Operation.GetLessOrEqual:
                    wo = Vergleich(k, "<=", werte);
                    ord = rueck;
                    break;
                case Operation.GetFirst:
                    wo = "1";
                    break;
                case Operation.GetLast:
                    wo = "1";
                    ord = rueck;
                    break;
                case Operation.GetNext:
                case Operation.GetPrevious:
                    if (_rowid == null) return 8;
                    bool vor = op == Operation.GetNext;
                    if (_geloescht)
                    {
                        long? ziel = vor ? _naechster : _voriger;
                        if (ziel == null) return 9;
                        wo = "rowid = " + ziel.Value;
                    }
                    else
                    {
                        wo = "(" + Liste(k) + ", rowid) " + (vor ? ">" : "<") + " (SELECT " + Liste(k) + ", rowid FROM \"" + _tabelle + "\" WHERE rowid = " + _rowid.Value + ")";
                        if (!vor) ord = rueck;
                    }
                    break;
                default:
                    throw new Exception(1, "Ungültige Leseoperation: " + op);
            }
            using (SqliteCommand c = _ddf.Verbindung.CreateCommand())
            {
                c.CommandText = "SELECT rowid AS \"rowid:btrv\", * FROM \"" + _tabelle + "\" WHERE " + wo + " ORDER BY " + ord + " LIMIT 1";
                foreach (object w in werte) c.Parameters.Add(new SqliteParameter { Value = w });
                using (PsqlDataReader r = new PsqlDataReader(c.ExecuteReader(), false))
                {
                    if (!r.Read()) return nichtGefunden;
                    _rowid = Convert.ToInt64(r.GetValue(0));
                    _geloescht = false;
                    foreach (PsqlSpalte s in _spalten)
                    {
                        object v = r.GetValue(s.Position + 1);
                        this[s.Name] = v is DBNull ? Leer(s) : v;
                    }
                }
            }
            return 0;
        }

        public short Write(Operation op)
        {
            if (!_offen) return 3;
            try
            {
                if (op == Operation.InsertOrUpdate)
                {
                    PsqlIndex ix = PsqlIndex.Nummer(_indizes, IndexNumber);
                    long? vorhanden = null;
                    if (ix != null)
                        using (SqliteCommand c = _ddf.Verbindung.CreateCommand())
                        {
                            List<object> werte = new List<object>();
                            c.CommandText = "SELECT rowid FROM \"" + _tabelle + "\" WHERE " + Vergleich(Schluessel(ix), "=", werte) + " LIMIT 1";
                            foreach (object w in werte) c.Parameters.Add(new SqliteParameter { Value = w });
                            object o = c.ExecuteScalar();
                            if (o != null && !(o is DBNull)) vorhanden = Convert.ToInt64(o);
                        }
                    if (vorhanden == null) return Write(Operation.Insert);
                    _rowid = vorhanden;
                    _geloescht = false;
                    return Write(Operation.Update);
                }
                using (SqliteCommand c = _ddf.Verbindung.CreateCommand())
                {
                    List<string> namen = new List<string>();
                    foreach (PsqlSpalte s in _spalten)
                    {
                        object v = this[s.Name];
                        // ungesetzte Felder: Vorgabe der Spalte, sonst leer bzw. 0 wie ein Btrieve-Satz
                        if (v == null && s.Vorgabe != null) continue;
                        namen.Add("\"" + s.Name + "\"");
                        c.Parameters.Add(new SqliteParameter { Value = s.Speicherwert(v ?? Leer(s)) });
                    }
                    if (op == Operation.Insert)
                    {
                        string[] p = new string[namen.Count];
                        for (int i = 0; i < p.Length; i++) p[i] = "?";
                        c.CommandText = namen.Count == 0 ? "INSERT INTO \"" + _tabelle + "\" DEFAULT VALUES"
                            : "INSERT INTO \"" + _tabelle + "\" (" + string.Join(", ", namen.ToArray()) + ") VALUES (" + string.Join(", ", p) + ")";
                        c.ExecuteNonQuery();
                        c.CommandText = "SELECT last_insert_rowid()";
                        c.Parameters.Clear();
                        _rowid = Convert.ToInt64(c.ExecuteScalar());
                        _geloescht = false;
                        return 0;
                    }
                    if (op == Operation.Update)
                    {
                        if (_rowid == null || _geloescht) return 8;
                        c.CommandText = "UPDATE \"" + _tabelle + "\" SET " + string.Join(" = ?, ", namen.ToArray()) + " = ? WHERE rowid = " + _rowid.Value;
                        c.ExecuteNonQuery();
                        return 0;
                    }
                    throw new Exception(1, "Ungültige Schreiboperation: " + op);
                }
            }
            catch (SqliteException e)
            {
                if ((e.Message ?? string.Empty).Contains("UNIQUE constraint")) return 5;
                throw new Exception(2, e.Message, e);
            }
        }

        /// <summary>Löscht den zuletzt gelesenen Satz; GetNext/GetPrevious gehen danach von seiner Stelle aus weiter.</summary>
        public short Delete()
        {
            if (!_offen) return 3;
            if (_rowid == null || _geloescht) return 8;
            PsqlIndex ix = PsqlIndex.Nummer(_indizes, IndexNumber);
            _naechster = _voriger = null;
            if (ix != null)
            {
                List<string> k = Schluessel(ix);
                _naechster = Nachbar(k, ">", Folge(ix, false));
                _voriger = Nachbar(k, "<", Folge(ix, true));
            }
            using (SqliteCommand c = _ddf.Verbindung.CreateCommand())
            {
                c.CommandText = "DELETE FROM \"" + _tabelle + "\" WHERE rowid = " + _rowid.Value;
                c.ExecuteNonQuery();
            }
            _geloescht = true;
            return 0;
        }

        long? Nachbar(List<string> k, string op, string ord)
        {
            using (SqliteCommand c = _ddf.Verbindung.CreateCommand())
            {
                c.CommandText = "SELECT rowid FROM \"" + _tabelle + "\" WHERE (" + Liste(k) + ", rowid) " + op + " (SELECT " + Liste(k) + ", rowid FROM \"" + _tabelle + "\" WHERE rowid = " + _rowid.Value + ") ORDER BY " + ord + " LIMIT 1";
                object o = c.ExecuteScalar();
                return o == null || o is DBNull ? null : Convert.ToInt64(o);
            }
        }

        List<PsqlSpalte> Spalten()
        {
            if (_spalten.Count == 0)
                try { _spalten = PsqlSpalte.Lesen(_ddf.Verbindung, "main", _tabelle); }
                catch (System.Exception) { }
            return _spalten;
        }

        static object Leer(PsqlSpalte s)
        {
            Type t = s.NetTyp;
            if (t == typeof(string)) return string.Empty;
            if (t == typeof(DateTime) || t == typeof(byte[])) return DBNull.Value;
            return Convert.ChangeType(0, t);
        }

        static List<string> Schluessel(PsqlIndex ix)
        {
            List<string> k = new List<string>();
            foreach (string s in ix.Spalten)
                if (!k.Exists(x => string.Equals(x, s, StringComparison.OrdinalIgnoreCase))) k.Add(s);
            return k;
        }

        static string Liste(List<string> k)
        {
            return "\"" + string.Join("\", \"", k.ToArray()) + "\"";
        }

        static string Folge(PsqlIndex ix, bool absteigend)
        {
            string r = absteigend ? " DESC" : string.Empty;
            List<string> k = Schluessel(ix);
            k.Add("rowid");
            return "\"" + string.Join("\"" + r + ", \"", k.ToArray()) + "\"" + r;
        }

        /// <summary>Schlüsselvergleich mit den Feldwerten des Satzes, in der Speicherform der Spalten.</summary>
        string Vergleich(List<string> k, string op, List<object> werte)
        {
            foreach (string n in k)
            {
                PsqlSpalte s = _spalten.Find(x => string.Equals(x.Name, n, StringComparison.OrdinalIgnoreCase));
                werte.Add(s.Speicherwert(this[n]));
            }
            string[] p = new string[k.Count];
            for (int i = 0; i < p.Length; i++) p[i] = "?";
            return "(" + Liste(k) + ") " + op + " (" + string.Join(", ", p) + ")";
        }
    }
}
