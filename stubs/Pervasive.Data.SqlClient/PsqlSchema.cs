// Stand-in für das Pervasive-Dictionary: Spalten und Indizes einer Tabelle, aus SQLite gelesen
// (für GetSchema, ALTER TABLE und die Schlüssel der BtLib-Sätze).
using System;
using System.Collections.Generic;
using Mono.Data.Sqlite;

namespace Pervasive.Data.SqlClient
{
    internal sealed class PsqlSpalte
    {
        internal string Name;
        internal int Position;
        internal string Decl;
        internal bool NotNull;
        internal string Vorgabe;
        internal int Pk;

        /// <summary>Typname ohne Länge, groß geschrieben (NATIVE_DATA_TYPE).</summary>
        internal string Typname
        {
            get { int i = Decl.IndexOf('('); return (i < 0 ? Decl : Decl.Substring(0, i)).Trim().ToUpperInvariant(); }
        }

        internal int? Praezision { get { string[] t = Klammer(); return t.Length > 0 ? int.Parse(t[0]) : null; } }
        internal int Skala { get { string[] t = Klammer(); return t.Length > 1 ? int.Parse(t[1]) : 0; } }

        string[] Klammer()
        {
            int a = Decl.IndexOf('('), b = Decl.IndexOf(')');
            if (a < 0 || b < a) return new string[0];
            string[] t = Decl.Substring(a + 1, b - a - 1).Split(',');
            for (int i = 0; i < t.Length; i++) t[i] = t[i].Trim();
            return t;
        }

        internal Type NetTyp { get { return PsqlStore.Typ(Decl) ?? typeof(string); } }

        /// <summary>Wert in der Speicherform dieser Spalte (DATE als yyyy-MM-dd, TIME als HH:mm:ss).</summary>
        internal object Speicherwert(object v)
        {
            string d = Decl.ToUpperInvariant();
            string form = d.Contains("DATETIME") || d.Contains("TIMESTAMP") ? null : d.Contains("DATE") ? "yyyy-MM-dd" : d.Contains("TIME") ? "HH:mm:ss" : null;
            return PsqlStore.Speicherwert(v, NetTyp, form);
        }

        /// <summary>Spaltendefinition für CREATE TABLE.</summary>
        internal string Definition
        {
            get { return "\"" + Name + "\" " + Decl + (Vorgabe != null ? " DEFAULT " + Vorgabe : string.Empty) + (NotNull ? " NOT NULL" : string.Empty); }
        }

        internal static List<PsqlSpalte> Lesen(SqliteConnection con, string schema, string tabelle)
        {
            List<PsqlSpalte> l = new List<PsqlSpalte>();
            using (SqliteCommand c = con.CreateCommand())
            {
                c.CommandText = "PRAGMA \"" + schema + "\".table_info(\"" + tabelle + "\")";
                using (SqliteDataReader r = c.ExecuteReader())
                    while (r.Read())
                        l.Add(new PsqlSpalte
                        {
                            Position = Convert.ToInt32(r.GetValue(0)),
                            Name = Convert.ToString(r.GetValue(1)),
                            Decl = Convert.ToString(r.GetValue(2)),
                            NotNull = Convert.ToInt32(r.GetValue(3)) != 0,
                            Vorgabe = r.IsDBNull(4) ? null : Convert.ToString(r.GetValue(4)),
                            Pk = Convert.ToInt32(r.GetValue(5))
                        });
            }
            return l;
        }
    }

    internal sealed class PsqlIndex
    {
        /// <summary>Name in SQLite: "tabelle.keyN".</summary>
        internal string Name;
        internal string Sql;
        internal bool Eindeutig;
        internal List<string> Spalten = new List<string>();

        /// <summary>Name, wie der Code ihn vergibt (keyN).</summary>
        internal string Kurzname
        {
            get { int i = Name.IndexOf('.'); return i < 0 ? Name : Name.Substring(i + 1); }
        }

        /// <summary>Indizes in Anlegereihenfolge (ein Primärschlüssel zuerst).</summary>
        internal static List<PsqlIndex> Lesen(SqliteConnection con, string schema, string tabelle)
        {
            List<PsqlIndex> l = new List<PsqlIndex>();
            using (SqliteCommand c = con.CreateCommand())
            {
                c.CommandText = "SELECT name, sql FROM \"" + schema + "\".sqlite_master WHERE type = 'index' AND tbl_name = ? COLLATE NOCASE ORDER BY sql IS NOT NULL, rowid";
                c.Parameters.Add(new SqliteParameter { Value = tabelle });
                using (SqliteDataReader r = c.ExecuteReader())
                    while (r.Read())
                        l.Add(new PsqlIndex { Name = r.GetString(0), Sql = r.IsDBNull(1) ? null : r.GetString(1) });
            }
            foreach (PsqlIndex ix in l)
            {
                using (SqliteCommand c = con.CreateCommand())
                {
                    c.CommandText = "PRAGMA \"" + schema + "\".index_info(\"" + ix.Name + "\")";
                    using (SqliteDataReader r = c.ExecuteReader())
                        while (r.Read()) ix.Spalten.Add(Convert.ToString(r.GetValue(2)));
                }
                ix.Eindeutig = ix.Sql == null || ix.Sql.TrimStart().StartsWith("CREATE UNIQUE", StringComparison.OrdinalIgnoreCase);
            }
            // Ein Primärschlüssel auf einer INTEGER-Spalte ist in SQLite die rowid und hat keinen
            // eigenen Index; er steht trotzdem als erster Index (key0) in der Liste.
            if (!l.Exists(ix => ix.Sql == null))
            {
                PsqlIndex pk = new PsqlIndex { Name = "sqlite_autoindex_" + tabelle + "_1", Eindeutig = true };
                List<PsqlSpalte> spalten = PsqlSpalte.Lesen(con, schema, tabelle).FindAll(sp => sp.Pk > 0);
                spalten.Sort((a, b) => a.Pk.CompareTo(b.Pk));
                foreach (PsqlSpalte sp in spalten) pk.Spalten.Add(sp.Name);
                if (pk.Spalten.Count > 0) l.Insert(0, pk);
            }
            return l;
        }

        /// <summary>Index mit der Btrieve-Nummer n: der Index keyN, sonst der n-te.</summary>
        internal static PsqlIndex Nummer(List<PsqlIndex> liste, int n)
        {
            foreach (PsqlIndex ix in liste)
                if (string.Equals(ix.Kurzname, "key" + n, StringComparison.OrdinalIgnoreCase)) return ix;
            return n >= 0 && n < liste.Count ? liste[n] : null;
        }
    }
}
