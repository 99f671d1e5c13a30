// Stand-in für den SQL-Dialekt des Pervasive-Servers: übersetzt, was SQLite anders schreibt
// (CREATE DATABASE, IN DICTIONARY/USING, keyN-Indizes, ALTER TABLE ... MODIFY/PSQL_MOVE, TOP n,
// DELETE ohne FROM, CAST, ISNULL, LCASE/UCASE, Datenbank-Präfixe).
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace Pervasive.Data.SqlClient
{
    internal static class PsqlDialekt
    {
        const RegexOptions O = RegexOptions.IgnoreCase | RegexOptions.Singleline;
        const string Id = "\"?([\\w$]+)\"?";

        /// <summary>
        /// Führt DDL mit Sonderform selbst aus (Rückgabe null, erledigt = Zeilenzahl); sonst der Text für SQLite.
        /// </summary>
        internal static string Ausfuehren(PsqlConnection con, string sql, out int erledigt, out string[] typen)
        {
            erledigt = 0;
            typen = null;
            List<string> lit;
            string t = Maskieren(sql, out lit).Trim().TrimEnd(';').Trim();
            Match x = Regex.Match(t, "^CREATE\\s+DATABASE\\s+(IF\\s+NOT\\s+EXISTS\\s+)?" + Id + "(.*)$", O);
            if (x.Success)
            {
                string dict = Literal(x.Groups[3].Value, "DICTIONARY_PATH", lit);
                string data = Literal(x.Groups[3].Value, "DATA_PATH", lit);
                if (dict == null) dict = Path.Combine(PsqlStore.Home, x.Groups[2].Value);
                if (!PsqlStore.Anlegen(x.Groups[2].Value, dict, data) && x.Groups[1].Length == 0)
                    throw new PsqlException("Die Datenbank ist bereits vorhanden: " + x.Groups[2].Value, -1);
                return null;
            }
            if (con.Sqlite == null) return t;

            x = Regex.Match(t, "^CREATE\\s+TABLE\\s+" + Id + "\\s*(IN\\s+DICTIONARY\\s*)?(USING\\s+\u0001(\\d+)\u0001\\s*)?(WITH\\s+REPLACE\\s*)?(\\(.*)$", O);
            if (x.Success)
            {
                string tab = x.Groups[1].Value;
                // IDENTITY-Spalten ohne Wert (NOT NULL) nehmen 0, das IdentitaetAnlegen zur nächsten Nummer macht
                string spalten = Regex.Replace(x.Groups[6].Value, "\\b((SMALL|BIG)?IDENTITY)\\b(?![^,]*\\bDEFAULT\\b)", "$1 DEFAULT 0", O);
                Ausfuehren(con, "CREATE TABLE \"" + tab + "\" " + Allgemein(con, spalten, lit));
                IdentitaetAnlegen(con, tab);
                // der echte Server legt die Datei im Datenpfad an; der Code prüft auf sie
                string datei = Path.Combine(con.DataPfad, x.Groups[4].Success ? PsqlStore.Pfad(lit[int.Parse(x.Groups[4].Value)]) : tab + ".mkd");
                // The file stays empty with zero bytes while the rows live in the SQLite database,
                // so it only marks that the table exists; a real server keeps the table's data in
                // this file.
                if (!File.Exists(datei)) File.WriteAllBytes(datei, new byte[0]);
                return null;
            }
            x = Regex.Match(t, "^DROP\\s+TABLE\\s+(IF\\s+EXISTS\\s+)?" + Id + "(\\s+IN\\s+DICTIONARY)?$", O);
            if (x.Success)
            {
                Ausfuehren(con, "DROP TABLE " + x.Groups[1].Value + "\"" + x.Groups[2].Value + "\"");
                string datei = Path.Combine(con.DataPfad, x.Groups[2].Value + ".mkd");
                if (!x.Groups[3].Success && File.Exists(datei)) File.Delete(datei);
                return null;
            }
            x = Regex.Match(t, "^CREATE\\s+(UNIQUE\\s+)?(NOT\\s+MODIFIABLE\\s+)?(PARTIAL\\s+)?INDEX\\s+" + Id + "(\\s+IN\\s+DICTIONARY)?\\s+ON\\s+" + Id + "\\s*(\\(.*\\))(\\s+IN\\s+DICTIONARY)?$", O);
            if (x.Success)
            {
                // Indexnamen gelten in SQLite je Datenbank, bei Pervasive je Tabelle: "tabelle.keyN"
                Ausfuehren(con, "CREATE " + x.Groups[1].Value + "INDEX \"" + x.Groups[6].Value + "." + x.Groups[4].Value + "\" ON \"" + x.Groups[6].Value + "\" " + x.Groups[7].Value);
                return null;
            }
            x = Regex.Match(t, "^DROP\\s+INDEX\\s+" + Id + "\\." + Id + "(\\s+IN\\s+DICTIONARY)?$", O);
            if (x.Success)
            {
                Ausfuehren(con, "DROP INDEX \"" + x.Groups[1].Value + "." + x.Groups[2].Value + "\"");
                return null;
            }
            x = Regex.Match(t, "^ALTER\\s+TABLE\\s+" + Id + "\\s+(.*)$", O);
            if (x.Success)
            {
                Aendern(con, x.Groups[1].Value, x.Groups[2].Value, lit);
                return null;
            }
            typen = CastTypen(t);
            return Allgemein(con, t, lit);
        }

        /// <summary>
        /// Typen der Ergebnisspalten, die die Auswahlliste mit CAST(x AS typ) angibt, mit Länge und Skala
        /// (SQLite kennt für Ausdrücke keinen Spaltentyp); null für andere Spalten.
        /// </summary>
        static string[] CastTypen(string t)
        {
            Match m = Regex.Match(t, "^\\s*SELECT\\s+(DISTINCT\\s+)?(TOP\\s+\\d+\\s+)?", O);
            if (!m.Success) return null;
            List<string> spalten = new List<string>();
            int tiefe = 0, start = m.Length, i = m.Length;
            for (; i < t.Length; i++)
            {
                if (t[i] == '(') tiefe++;
                else if (t[i] == ')') tiefe--;
                else if (tiefe == 0 && t[i] == ',') { spalten.Add(t.Substring(start, i - start)); start = i + 1; }
                else if (tiefe == 0 && string.Compare(t, i, "FROM", 0, 4, StringComparison.OrdinalIgnoreCase) == 0
                    && char.IsWhiteSpace(t[i - 1]) && (i + 4 >= t.Length || !char.IsLetterOrDigit(t[i + 4]))) break;
            }
            spalten.Add(t.Substring(start, i - start));
            string[] typen = new string[spalten.Count];
            for (int k = 0; k < spalten.Count; k++)
            {
                if (spalten[k].Trim().EndsWith("*")) break;   // danach stimmen die Stellen nicht mehr
                Match c = Regex.Match(spalten[k].Trim(), "^CAST\\s*\\(.*\\s+AS\\s+([A-Za-z]+)\\s*(\\([^)]*\\))?\\s*\\)(\\s+(AS\\s+)?\"?[\\w$]+\"?)?$", O);
                if (c.Success) typen[k] = c.Groups[1].Value + c.Groups[2].Value;
            }
            return typen;
        }

        static void Ausfuehren(PsqlConnection con, string sql)
        {
            using (SqliteCommand c = con.Sqlite.CreateCommand())
            {
                c.CommandText = sql;
                c.ExecuteNonQuery();
            }
        }

        /// <summary>Zeichenketten-Literale durch \u0001n\u0001 ersetzen, damit Umschreibungen sie nicht treffen.</summary>
        static string Maskieren(string sql, out List<string> lit)
        {
            lit = new List<string>();
            StringBuilder sb = new StringBuilder();
            int i = 0;
            while (i < sql.Length)
            {
                if (sql[i] != '\'') { sb.Append(sql[i++]); continue; }
                int j = i + 1;
                while (j < sql.Length && !(sql[j] == '\'' && (j + 1 >= sql.Length || sql[j + 1] != '\''))) j += sql[j] == '\'' ? 2 : 1;
                sb.Append('\u0001').Append(lit.Count).Append('\u0001');
                lit.Add(sql.Substring(i + 1, Math.Min(j, sql.Length) - i - 1).Replace("''", "'"));
                i = j + 1;
            }
            return sb.ToString();
        }

        static string Zurueck(string t, List<string> lit)
        {
            return Regex.Replace(t, "\u0001(\\d+)\u0001", m => "'" + lit[int.Parse(m.Groups[1].Value)].Replace("'", "''") + "'");
        }

        static string Literal(string t, string schluessel, List<string> lit)
        {
            Match m = Regex.Match(t, schluessel + "\\s*=?\\s*\u0001(\\d+)\u0001", O);
            return m.Success ? lit[int.Parse(m.Groups[1].Value)] : null;
        }

        /// <summary>Umschreibungen für gewöhnliche Befehle.</summary>
        static string Allgemein(PsqlConnection con, string t, List<string> lit)
        {
            t = Regex.Replace(t, "^(\\s*)DELETE\\s+(?!FROM\\b)", "$1DELETE FROM ", O);
            t = Regex.Replace(t, "\\bISNULL\\s*\\(", "IFNULL(", O);
            t = Regex.Replace(t, "\\bLCASE\\s*\\(", "LOWER(", O);
            t = Regex.Replace(t, "\\bUCASE\\s*\\(", "UPPER(", O);
            t = Regex.Replace(t, "\\bAS\\s+(DATETIME|TIMESTAMP|DATE|TIME)\\s*\\)", "AS TEXT)", O);
            t = Regex.Replace(t, "\\bAS\\s+BIT\\s*\\)", "AS INTEGER)", O);
            t = Top(t);
            t = Praefixe(con, t);
            return Zurueck(t, lit);
        }

        /// <summary>SELECT [DISTINCT] TOP n ... wird SELECT [DISTINCT] ... LIMIT n (am Ende seiner Klammerebene).</summary>
        static string Top(string t)
        {
            Regex r = new Regex("\\bSELECT\\s+(DISTINCT\\s+)?TOP\\s+(\\d+)\\s+", O);
            Match m;
            while ((m = r.Match(t)).Success)
            {
                int tiefe = 0, ende = t.Length;
                for (int i = m.Index + m.Length; i < t.Length; i++)
                {
                    if (t[i] == '(') tiefe++;
                    else if (t[i] == ')' && tiefe-- == 0) { ende = i; break; }
                }
                string rest = t.Substring(m.Index + m.Length, ende - m.Index - m.Length).TrimEnd();
                t = t.Substring(0, m.Index) + "SELECT " + m.Groups[1].Value + rest + " LIMIT " + m.Groups[2].Value + t.Substring(ende);
            }
            return t;
        }

        /// <summary>Präfix &lt;datenbank&gt;.tabelle: die eigene heißt main, andere werden angehängt.</summary>
        static string Praefixe(PsqlConnection con, string t)
        {
            List<string> namen = PsqlStore.Namen();
            return Regex.Replace(t, "(?<![\\w$.\"])\"?([A-Za-z_][\\w]*)\"?\\s*\\.(?=\\s*\"?[A-Za-z_])", m =>
            {
                string n = m.Groups[1].Value;
                if (string.Equals(n, con.Database, StringComparison.OrdinalIgnoreCase)) return "main.";
                string gefunden = namen.Find(s => string.Equals(s, n, StringComparison.OrdinalIgnoreCase));
                if (gefunden == null) return m.Value;
                if (!con.Angehaengt.Contains(gefunden.ToLowerInvariant()))
                {
                    string[] e = PsqlStore.Suchen(gefunden);
                    using (SqliteCommand c = con.Sqlite.CreateCommand())
                    {
                        c.CommandText = "ATTACH DATABASE ? AS \"" + gefunden + "\"";
                        c.Parameters.Add(new SqliteParameter { Value = Path.Combine(e[0], PsqlStore.DateiName) });
                        c.ExecuteNonQuery();
                    }
                    con.Angehaengt.Add(gefunden.ToLowerInvariant());
                }
                return "\"" + gefunden + "\".";
            });
        }

        /// <summary>IDENTITY-Spalten: 0 oder NULL beim Einfügen gibt die nächste Nummer.</summary>
        static void IdentitaetAnlegen(PsqlConnection con, string tab)
        {
            foreach (PsqlSpalte s in PsqlSpalte.Lesen(con.Sqlite, "main", tab))
                if (s.Decl.ToUpperInvariant().Contains("IDENTITY"))
                    Ausfuehren(con, "CREATE TRIGGER IF NOT EXISTS \"" + tab + ".identity." + s.Name + "\" AFTER INSERT ON \"" + tab + "\" WHEN NEW.\"" + s.Name + "\" IS NULL OR NEW.\"" + s.Name + "\" = 0 " +
                        "BEGIN UPDATE \"" + tab + "\" SET \"" + s.Name + "\" = (SELECT IFNULL(MAX(\"" + s.Name + "\"), 0) + 1 FROM \"" + tab + "\") WHERE rowid = NEW.rowid; END");
        }

        /// <summary>
        /// ALTER TABLE t [(] ADD|DROP|MODIFY|RENAME|PSQL_MOVE ... [, ...] [)]: die Tabelle wird mit der neuen
        /// Spaltenfolge neu aufgebaut, Daten und Indizes gehen mit.
        /// </summary>
        static void Aendern(PsqlConnection con, string tab, string klauseln, List<string> lit)
        {
            klauseln = klauseln.Trim();
            if (klauseln.StartsWith("(") && klauseln.EndsWith(")")) klauseln = klauseln.Substring(1, klauseln.Length - 2);
            List<PsqlSpalte> alt = PsqlSpalte.Lesen(con.Sqlite, "main", tab);
            if (alt.Count == 0) throw new PsqlException("Tabelle nicht gefunden: " + tab, -1);
            List<string> namen = new List<string>();     // neue Spaltennamen
            List<string> herkunft = new List<string>();  // alte Spalte oder null
            List<string> defs = new List<string>();
            foreach (PsqlSpalte s in alt) { namen.Add(s.Name); herkunft.Add(s.Name); defs.Add(s.Definition); }
            List<string> pk = new List<string>();
            foreach (PsqlSpalte s in alt) if (s.Pk > 0) pk.Add(s.Name);

            foreach (string k in Teilen(klauseln))
            {
                Match m;
                if ((m = Regex.Match(k, "^ADD\\s+(COLUMN\\s+)?" + Id + "\\s+(.*)$", O)).Success)
                {
                    namen.Add(m.Groups[2].Value); herkunft.Add(null);
                    defs.Add("\"" + m.Groups[2].Value + "\" " + Zurueck(m.Groups[3].Value, lit));
                }
                else if ((m = Regex.Match(k, "^DROP\\s+(COLUMN\\s+)?" + Id + "$", O)).Success)
                {
                    int i = Stelle(namen, m.Groups[2].Value, tab);
                    namen.RemoveAt(i); herkunft.RemoveAt(i); defs.RemoveAt(i);
                }
                else if ((m = Regex.Match(k, "^(MODIFY|ALTER)\\s+(COLUMN\\s+)?" + Id + "\\s+(.*)$", O)).Success)
                {
                    int i = Stelle(namen, m.Groups[3].Value, tab);
                    defs[i] = "\"" + namen[i] + "\" " + Zurueck(m.Groups[4].Value, lit);
                }
                else if ((m = Regex.Match(k, "^RENAME\\s+(COLUMN\\s+)?" + Id + "\\s+TO\\s+" + Id + "$", O)).Success)
                {
                    int i = Stelle(namen, m.Groups[2].Value, tab);
                    string neu = m.Groups[3].Value;
                    defs[i] = "\"" + neu + "\"" + defs[i].Substring(namen[i].Length + 2);
                    int p = pk.FindIndex(s => string.Equals(s, namen[i], StringComparison.OrdinalIgnoreCase));
                    if (p >= 0) pk[p] = neu;
                    namen[i] = neu;
                }
                else if ((m = Regex.Match(k, "^PSQL_MOVE\\s+" + Id + "\\s+TO\\s+PSQL_PHYSICAL\\s+(\\d+)$", O)).Success)
                {
                    int i = Stelle(namen, m.Groups[1].Value, tab);
                    int ziel = Math.Max(0, Math.Min(namen.Count - 1, int.Parse(m.Groups[2].Value) - 1));
                    string n = namen[i], h = herkunft[i], d = defs[i];
                    namen.RemoveAt(i); herkunft.RemoveAt(i); defs.RemoveAt(i);
                    namen.Insert(ziel, n); herkunft.Insert(ziel, h); defs.Insert(ziel, d);
                }
                else
                    throw new PsqlException("ALTER TABLE nicht verstanden: " + Zurueck(k, lit), -1);
            }

            List<PsqlIndex> indizes = PsqlIndex.Lesen(con.Sqlite, "main", tab);
            StringBuilder neuSql = new StringBuilder("CREATE TABLE \"" + tab + ".neu\" (" + string.Join(", ", defs.ToArray()));
            pk.RemoveAll(s => !namen.Exists(n => string.Equals(n, s, StringComparison.OrdinalIgnoreCase)));
            if (pk.Count > 0) neuSql.Append(", PRIMARY KEY (\"" + string.Join("\", \"", pk.ToArray()) + "\")");
            neuSql.Append(")");
            List<string> ziele = new List<string>(), quellen = new List<string>();
            for (int i = 0; i < namen.Count; i++)
                if (herkunft[i] != null) { ziele.Add("\"" + namen[i] + "\""); quellen.Add("\"" + herkunft[i] + "\""); }

            Ausfuehren(con, "SAVEPOINT psql_alter");
            try
            {
                Ausfuehren(con, neuSql.ToString());
                if (ziele.Count > 0)
                    Ausfuehren(con, "INSERT INTO \"" + tab + ".neu\" (" + string.Join(", ", ziele.ToArray()) + ") SELECT " + string.Join(", ", quellen.ToArray()) + " FROM \"" + tab + "\"");
                Ausfuehren(con, "DROP TABLE \"" + tab + "\"");
                Ausfuehren(con, "ALTER TABLE \"" + tab + ".neu\" RENAME TO \"" + tab + "\"");
                foreach (PsqlIndex ix in indizes)
                {
                    if (ix.Sql == null) continue;
                    List<string> spalten = new List<string>();
                    bool weg = false;
                    foreach (string s in ix.Spalten)
                    {
                        int i = herkunft.FindIndex(h => string.Equals(h, s, StringComparison.OrdinalIgnoreCase));
                        if (i < 0) weg = true; else spalten.Add("\"" + namen[i] + "\"");
                    }
                    if (!weg)
                        Ausfuehren(con, "CREATE " + (ix.Eindeutig ? "UNIQUE " : string.Empty) + "INDEX \"" + ix.Name + "\" ON \"" + tab + "\" (" + string.Join(", ", spalten.ToArray()) + ")");
                }
                IdentitaetAnlegen(con, tab);
                Ausfuehren(con, "RELEASE psql_alter");
            }
            catch
            {
                Ausfuehren(con, "ROLLBACK TO psql_alter");
                Ausfuehren(con, "RELEASE psql_alter");
                throw;
            }
        }

        static int Stelle(List<string> namen, string name, string tab)
        {
            int i = namen.FindIndex(s => string.Equals(s, name, StringComparison.OrdinalIgnoreCase));
            if (i < 0) throw new PsqlException("Spalte nicht gefunden: " + tab + "." + name, -4987);
            return i;
        }

        /// <summary>Teilt an Kommas der obersten Klammerebene.</summary>
        static List<string> Teilen(string t)
        {
            List<string> l = new List<string>();
            int tiefe = 0, start = 0;
            for (int i = 0; i <= t.Length; i++)
            {
                if (i == t.Length || (t[i] == ',' && tiefe == 0))
                {
                    string s = t.Substring(start, i - start).Trim();
                    if (s.Length > 0) l.Add(s);
                    start = i + 1;
                }
                else if (t[i] == '(') tiefe++;
                else if (t[i] == ')') tiefe--;
            }
            return l;
        }
    }
}
