/*
 * Tests that clsSqlHandler.OpenDatabase builds every table and its .mkd file in a fresh folder,
 * leaves an existing database and its rows untouched on a second open, and restores a table whose
 * file or dictionary entry is gone. It also checks that OpenDatabase reports -6 while the lock
 * file CheckDB.bew is held open, and -1 when PARAM.INI is missing. Column definitions are compared
 * as "|"-joined strings. One Spalten overload builds them from the connection's Columns schema,
 * the other from the handler's private sArray fields, and SpaltenOhneLaenge blanks length and
 * scale on the database side so both lists line up.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using DorraVo;
using Pervasive.Data.SqlClient;
using Xunit;

namespace BackEnd.Tests.DorraVo
{
    // clsSqlHandler.OpenDatabase auf einem frischen Ordner: Datenbank, Tabellen und ihre Dateien.
    [Collection("BackOfficeDatenbank")]
    public class OpenDatabaseTests
    {
        // Spalten einer Tabelle so, wie CheckTableFields sie vergleicht: Name, Typ, Länge, Nachkommastellen, Nullable
        private static List<string> Spalten(DataTable dtColumns, string Tabelle)
        {
            // Matches the lowercased TABLE_NAME against Tabelle unchanged, so callers must pass a
            // lowercase name. Sorting by ORDINAL_POSITION keeps the table's column order, which
            // the later SequenceEqual depends on.
            return dtColumns.Rows.Cast<DataRow>()
                .Where(r => r["TABLE_NAME"].ToString().ToLower() == Tabelle)
                .OrderBy(r => Convert.ToInt32(r["ORDINAL_POSITION"]))
                .Select(r => r["COLUMN_NAME"].ToString().ToLower() + "|" + r["NATIVE_DATA_TYPE"] + "|" + r["NUMERIC_PRECISION"] + "|" + r["NUMERIC_SCALE"] + "|" + r["IS_NULLABLE"].ToString().ToLower())
                .ToList();
        }

        /// <summary>
        /// Each row i of the array holds the name, type, length, scale and nullable flag in columns
        /// 0 to 4; the result has the same layout as the database side.
        /// </summary>
        private static List<string> Spalten(string[,] sArray)
        {
            List<string> l = new List<string>();
            for (int i = 0; i < sArray.GetLength(0); i++)
            {
                // Länge und Nachkommastellen vergleicht CheckTableFields nur bei DECIMAL, CHAR und VARCHAR
                bool bLaenge = sArray[i, 1] == "DECIMAL" || sArray[i, 1] == "CHAR" || sArray[i, 1] == "VARCHAR";
                // For any other type, fields 2 and 3 stay empty. For example, a row with type DATE
                // and length 4 becomes "name|DATE|||nullable".
                l.Add(sArray[i, 0] + "|" + sArray[i, 1] + "|" + (bLaenge ? sArray[i, 2] : string.Empty) + "|" + (bLaenge ? sArray[i, 3] : string.Empty) + "|" + sArray[i, 4]);
            }
            return l;
        }

        /// <summary>
        /// Applies the same blanking to database entries. The type in field 1 is compared
        /// case-sensitively, so length and scale survive only when the schema reports the type
        /// exactly as DECIMAL, CHAR or VARCHAR.
        /// </summary>
        private static List<string> SpaltenOhneLaenge(List<string> Spalten)
        {
            return Spalten.Select(s => { string[] t = s.Split('|'); return t[1] == "DECIMAL" || t[1] == "CHAR" || t[1] == "VARCHAR" ? s : t[0] + "|" + t[1] + "|||" + t[4]; }).ToList();
        }

        /// <summary>
        /// Takes a snapshot of every Columns and Indexes schema row, each row as its values joined
        /// by "|". Any changed column, index or row order makes two snapshots differ.
        /// </summary>
        private static List<string> Schema(PsqlConnection con)
        {
            List<string> l = con.GetSchema("Columns").Rows.Cast<DataRow>()
                .Select(r => string.Join("|", r.ItemArray.Select(o => o.ToString()))).ToList();
            l.AddRange(con.GetSchema("Indexes").Rows.Cast<DataRow>().Select(r => string.Join("|", r.ItemArray.Select(o => o.ToString()))));
            return l;
        }

        [Fact]
        public void OpenDatabase_legt_jede_Tabelle_mit_ihren_Spalten_und_ihrer_Datei_an()
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            {
                // The fresh folder must open without error; the tests below show -6 and -1 for the
                // failure cases.
                Assert.Equal(0, db.SqlHandler.ErrorNumber);
                List<string> tabellen = db.SqlHandler.con.GetSchema("Tables").Rows.Cast<DataRow>().Select(r => r["TABLE_NAME"].ToString().ToLower()).ToList();
                // This is an exact count, so any change in the number of tables that OpenDatabase
                // creates fails here.
                Assert.Equal(109, tabellen.Count);
                foreach (string t in tabellen)
                    Assert.True(File.Exists(Path.Combine(db.DatenPfad, t + ".mkd")), t + ".mkd fehlt");

                DataTable dtColumns = db.SqlHandler.con.GetSchema("Columns");
                // Builds one normalized column list per table, in the same order as tabellen.
                List<List<string>> tabellenSpalten = tabellen.Select(t => SpaltenOhneLaenge(Spalten(dtColumns, t))).ToList();
                // Jede Spaltendefinition (sArray*) steht als Tabelle mit genau diesen Spalten in der Datenbank
                foreach (FieldInfo fi in typeof(clsSqlHandler).GetFields(BindingFlags.NonPublic | BindingFlags.Instance).Where(f => f.Name.StartsWith("sArray")))
                {
                    // Reads the private array from this handler instance by reflection. Any() only
                    // requires some table to match, so a definition is not tied to a table of the
                    // same name.
                    List<string> erwartet = Spalten((string[,])fi.GetValue(db.SqlHandler));
                    Assert.True(tabellenSpalten.Any(s => s.SequenceEqual(erwartet)), fi.Name + ": keine Tabelle mit diesen Spalten");
                }
            }
        }

        [Fact]
        public void Zweites_OpenDatabase_laesst_Tabellen_und_Daten_wie_sie_sind()
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            {
                // Inserts a row first, so the second open is checked for keeping data as well as
                // schema.
                new PsqlCommand("INSERT INTO kafasql (fakey, faname, fadatum) VALUES ('FA', 'Gasthof Linde', 260105)", db.SqlHandler.con).ExecuteNonQuery();
                // The snapshot is taken while the first connection is still open, so it reflects
                // the schema exactly as the first OpenDatabase left it.
                List<string> vorher = Schema(db.SqlHandler.con);
                // Closes the first connection before a second handler opens the same folder.
                db.SqlHandler.CloseDB_Connection();

                clsSqlHandler zweiter = new clsSqlHandler(db.WSNR, 1, db.Ordner);
                zweiter.OpenDatabase(1);
                try
                {
                    Assert.Equal(0, zweiter.ErrorNumber);
                    // Identical snapshots mean the second open dropped or altered no column or
                    // index.
                    Assert.Equal(vorher, Schema(zweiter.con));
                    // RTRIM strips trailing spaces, so the result does not depend on how the
                    // column pads the stored value.
                    Assert.Equal("Gasthof Linde", new PsqlCommand("SELECT RTRIM(faname) FROM kafasql WHERE fakey = 'FA'", zweiter.con).ExecuteScalar());
                    // If any table had been changed, the workstation log KALOG<WSNR>.LOG in the
                    // folder would contain this text.
                    Assert.DoesNotContain("Tabelle angepasst", File.ReadAllText(Path.Combine(db.Ordner, "KALOG" + db.WSNR + ".LOG")));
                }
                finally
                {
                    zweiter.CloseDB_Connection();
                }
            }
        }

        /// <summary>
        /// In both cases the second OpenDatabase must bring the dictionary entry and the
        /// kazasql.mkd file back together.
        /// </summary>
        [Theory]
        [InlineData("DROP TABLE kazasql IN DICTIONARY")]   // Datei da, Tabelle nicht im Dictionary (Status 2)
        [InlineData(null)]                                 // Tabelle im Dictionary, Datei fehlt (Status 1)
        public void Tabelle_ohne_Datei_oder_Dictionary_wird_neu_verbunden(string sSQL)
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            {
                string sDatei = Path.Combine(db.DatenPfad, "kazasql.mkd");
                if (sSQL != null)
                    new PsqlCommand(sSQL, db.SqlHandler.con).ExecuteNonQuery();
                else
                    File.Delete(sDatei);
                // Closes the damaged database before a second handler opens it.
                db.SqlHandler.CloseDB_Connection();

                clsSqlHandler zweiter = new clsSqlHandler(db.WSNR, 1, db.Ordner);
                zweiter.OpenDatabase(1);
                try
                {
                    Assert.Equal(0, zweiter.ErrorNumber);
                    Assert.True(File.Exists(sDatei));
                    // The restriction array filters on its second entry, the table name; exactly
                    // one row means the table is back in the dictionary.
                    Assert.Equal(1, zweiter.con.GetSchema("Tables", new string[] { null, "kazasql" }).Rows.Count);
                    // key0 auf zakurz ist wieder angelegt
                    Assert.Equal("zakurz", zweiter.con.GetSchema("Indexes", new string[] { null, "kazasql" }).Rows[0]["COLUMN_NAME"]);
                }
                finally
                {
                    zweiter.CloseDB_Connection();
                }
            }
        }

        [Fact]
        public void OpenDatabase_meldet_minus_6_solange_eine_andere_Station_die_Sperrdatei_haelt()
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            {
                clsSqlHandler zweiter = new clsSqlHandler(db.WSNR, 1, db.Ordner);
                // With append false, the StreamWriter creates or truncates CheckDB.bew and keeps
                // it open until the block ends; OpenDatabase must report -6 for that whole time.
                using (new StreamWriter(Path.Combine(db.Ordner, "CheckDB.bew"), false))
                {
                    zweiter.OpenDatabase(1);
                    Assert.Equal(-6, zweiter.ErrorNumber);
                }
                // The file still exists after the block, yet the same handler now opens with 0. So
                // only a held-open file blocks, and a handler that got -6 can simply call
                // OpenDatabase again.
                zweiter.OpenDatabase(1);
                Assert.Equal(0, zweiter.ErrorNumber);
                zweiter.CloseDB_Connection();
            }
        }

        [Fact]
        public void Ohne_PARAM_INI_meldet_der_Handler_minus_1()
        {
            // The folder name is "BO" plus 10 uppercase hex characters under the current
            // directory, so the folder contains no PARAM.INI.
            string sOrdner = Path.Combine(Directory.GetCurrentDirectory(), "BO" + Guid.NewGuid().ToString("N").Substring(0, 10).ToUpperInvariant());
            Directory.CreateDirectory(sOrdner);
            Directory.CreateDirectory(Path.Combine("c:", "mfserver"));
            try
            {
                string sWSNR = BackOfficeDatenbank.NeueArbeitsstation();
                clsSqlHandler handler = new clsSqlHandler(sWSNR, 1, sOrdner);
                // The constructor already sets -1. OpenDatabase keeps it, and the reason "Datei
                // nicht vorhanden" goes to the workstation log inside that folder.
                Assert.Equal(-1, handler.ErrorNumber);
                handler.OpenDatabase(1);
                Assert.Equal(-1, handler.ErrorNumber);
                Assert.Contains("Datei nicht vorhanden", File.ReadAllText(Path.Combine(sOrdner, "KALOG" + sWSNR + ".LOG")));
            }
            finally
            {
                // Deletes the folder and the log it holds recursively, even when an assertion
                // failed.
                Directory.Delete(sOrdner, true);
            }
        }
    }
}
