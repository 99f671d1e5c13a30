// Stand-in für den Pervasive-PSQL-Server: der gemeinsame Speicher hinter Pervasive.Data.SqlClient und BtLib.
// Eine Pervasive-Datenbank ist eine SQLite-Datei in ihrem Dictionary-Pfad; ein Namensregister im
// Stand-in-Ordner (Einstellung PSQL_STANDIN_HOME, sonst <Arbeitsverzeichnis>/PSQL) ordnet Datenbanknamen Pfaden zu.
using System;
using System.Collections.Generic;
using System.IO;
using Mono.Data.Sqlite;

[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("BtLib")]
[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("lybtrcom")]

namespace Pervasive.Data.SqlClient
{
    /// <summary>
    /// Namensregister und Dateien des Speichers; von BtLib und lybtrcom mitbenutzt.
    /// </summary>
    internal static class PsqlStore
    {
        /// <summary>Dateiname der SQLite-Datei im Dictionary-Pfad einer Datenbank.</summary>
        public const string DateiName = "PSQLSTORE.sqlite";
        const string RegisterName = "dbnames.cfg";
        static readonly object sperre = new object();

        /// <summary>Stand-in-Ordner mit dem Namensregister (Umgebungsvariable PSQL_STANDIN_HOME).</summary>
        public static string Home
        {
            get
            {
                string s = Environment.GetEnvironmentVariable("PSQL_STANDIN_HOME");
                if (string.IsNullOrEmpty(s)) s = Path.Combine(Directory.GetCurrentDirectory(), "PSQL");
                return Pfad(s);
            }
        }

        /// <summary>Pfad aus dem Code (Backslashes) in einen Pfad dieser Maschine.</summary>
        public static string Pfad(string p)
        {
            if (p == null) return null;
            p = p.Trim();
            if (Path.DirectorySeparatorChar == '/') p = p.Replace('\\', '/');
            return p.Length > 1 ? p.TrimEnd('/', '\\') : p;
        }

        /// <summary>Liefert Dictionary- und Datenpfad einer registrierten Datenbank, sonst null.</summary>
        public static string[] Suchen(string name)
        {
            if (string.IsNullOrEmpty(name)) return null;
            foreach (string[] e in Lesen())
                if (string.Equals(e[0], name.Trim(), StringComparison.OrdinalIgnoreCase))
                    return new string[] { e[1], e[2] };
            return null;
        }

        /// <summary>Alle registrierten Datenbanknamen.</summary>
        public static List<string> Namen()
        {
            List<string> l = new List<string>();
            foreach (string[] e in Lesen()) l.Add(e[0]);
            return l;
        }

        static List<string[]> gelesen;
        static string gelesenStand;

        /// <summary>Einträge des Registers (neu gelesen, wenn die Datei sich geändert hat).</summary>
        static List<string[]> Lesen()
        {
            string f = Path.Combine(Home, RegisterName);
            lock (sperre)
            {
                if (!File.Exists(f)) return new List<string[]>();
                FileInfo fi = new FileInfo(f);
                string stand = f + "|" + fi.LastWriteTimeUtc.Ticks + "|" + fi.Length;
                if (stand != gelesenStand)
                {
                    List<string[]> l = new List<string[]>();
                    foreach (string z in File.ReadAllLines(f))
                    {
                        string[] t = z.Split('|');
                        if (t.Length >= 3) l.Add(t);
                    }
                    gelesen = l;
                    gelesenStand = stand;
                }
                return gelesen;
            }
        }

        /// <summary>CREATE DATABASE: Eintrag im Register und leere SQLite-Datei; false, wenn der Name schon da ist.</summary>
        public static bool Anlegen(string name, string dictPfad, string dataPfad)
        {
            dictPfad = Path.GetFullPath(Pfad(dictPfad));
            dataPfad = string.IsNullOrEmpty(dataPfad) ? dictPfad : Path.GetFullPath(Pfad(dataPfad));
            lock (sperre)
            {
                bool neu = Suchen(name) == null;
                Directory.CreateDirectory(dictPfad);
                Directory.CreateDirectory(dataPfad);
                if (neu)
                {
                    Directory.CreateDirectory(Home);
                    File.AppendAllText(Path.Combine(Home, RegisterName), name.Trim() + "|" + dictPfad + "|" + dataPfad + Environment.NewLine);
                }
                string[] e = Suchen(name);
                using (SqliteConnection c = Oeffnen(e[0], true)) { }
                return neu;
            }
        }

        /// <summary>Öffnet die SQLite-Datei im Dictionary-Pfad (neu nur mit anlegen).</summary>
        public static SqliteConnection Oeffnen(string dictPfad, bool anlegen)
        {
            string datei = Path.Combine(Pfad(dictPfad), DateiName);
            if (!anlegen && !File.Exists(datei))
                throw new PsqlException("Datenbank nicht gefunden: " + dictPfad, -1206);
            SqliteConnection c = new SqliteConnection("Data Source=" + datei + ";Version=3");
            c.Open();
            using (SqliteCommand cmd = c.CreateCommand())
            {
                cmd.CommandText = "PRAGMA busy_timeout = 10000";
                cmd.ExecuteNonQuery();
                if (anlegen)
                {
                    // Lesen blockiert Schreiben der anderen Verbindungen (SQL- und BtLib-Seite) nicht
                    cmd.CommandText = "PRAGMA journal_mode = WAL";
                    cmd.ExecuteNonQuery();
                }
            }
            return c;
        }

        /// <summary>.NET-Typ einer Spalte nach ihrem Pervasive-Typnamen.</summary>
        public static Type Typ(string decl)
        {
            string t = (decl ?? string.Empty).ToUpperInvariant();
            if (t.Length == 0) return null;
            if (t.Contains("BIGINT") || t.Contains("BIGIDENTITY")) return typeof(long);
            if (t.Contains("SMALLINT") || t.Contains("SMALLIDENTITY")) return typeof(short);
            if (t.Contains("TINYINT")) return typeof(byte);
            if (t.Contains("INT") || t.Contains("IDENTITY")) return typeof(int);
            if (t.Contains("DOUBLE") || t.Contains("FLOAT") || t.Contains("REAL")) return typeof(double);
            if (t.Contains("DEC") || t.Contains("NUMERIC") || t.Contains("CURRENCY") || t.Contains("MONEY")) return typeof(decimal);
            if (t.Contains("DATE") || t.Contains("TIME")) return typeof(DateTime);
            if (t.Contains("BIT") || t.Contains("BOOL")) return typeof(bool);
            if (t.Contains("BINARY") || t.Contains("BLOB")) return typeof(byte[]);
            return typeof(string);
        }

        /// <summary>Wert in die Form, in der er gespeichert wird (Datum als Text, Wahrheitswert als 1/0).</summary>
        public static object Speicherwert(object v, Type ziel, string zeitform)
        {
            if (v == null || v is DBNull) return DBNull.Value;
            if (v is DateTime)
            {
                DateTime d = (DateTime)v;
                if (ziel == typeof(string)) return d.ToString();
                return d.ToString(zeitform ?? "yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture);
            }
            if (v is TimeSpan) return new DateTime(((TimeSpan)v).Ticks).ToString("HH:mm:ss");
            if (v is bool) return ((bool)v) ? 1L : 0L;
            if (v is Enum) v = Convert.ToInt64(v);
            try
            {
                if (ziel == typeof(string)) return Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture);
                if (ziel == typeof(int) || ziel == typeof(long) || ziel == typeof(short) || ziel == typeof(byte))
                    return v is string ? long.Parse(((string)v).Trim()) : Convert.ToInt64(v);
                // Pervasive DECIMAL, NUMERIC, CURRENCY and MONEY columns hold exact decimal
                // values. Here both decimal targets and decimal inputs (see the last step below)
                // are stored as double. For example, 0.1m arrives as the nearest binary double, so
                // sums can differ in the last digits from the server's.
                if (ziel == typeof(double) || ziel == typeof(decimal))
                    return v is string ? double.Parse(((string)v).Trim().Replace(',', '.'), System.Globalization.CultureInfo.InvariantCulture) : Convert.ToDouble(v);
                if (ziel == typeof(bool)) return Convert.ToBoolean(v is string ? (((string)v).Trim() == "1" || ((string)v).Trim().ToLower() == "true") : v) ? 1L : 0L;
            }
            catch (FormatException) { }
            if (v is decimal) return Convert.ToDouble(v);
            return v;
        }

        /// <summary>Gelesener Wert in den .NET-Typ der Spalte.</summary>
        public static object Lesewert(object v, Type ziel)
        {
            if (v == null || v is DBNull || ziel == null || v.GetType() == ziel) return v ?? DBNull.Value;
            try
            {
                if (ziel == typeof(DateTime))
                {
                    if (v is string)
                    {
                        if (((string)v).Trim().Length == 0) return DBNull.Value;
                        return DateTime.Parse((string)v, System.Globalization.CultureInfo.InvariantCulture);
                    }
                    return v;
                }
                if (ziel == typeof(bool) && v is string) return ((string)v).Trim() == "1" || ((string)v).Trim().ToLower() == "true";
                if (ziel == typeof(string)) return Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture);
                if (ziel != typeof(string) && v is string && ((string)v).Trim().Length == 0) return Convert.ChangeType(0, ziel);
                return Convert.ChangeType(v, ziel, System.Globalization.CultureInfo.InvariantCulture);
            }
            catch (Exception)
            {
                return v;
            }
        }
    }
}
