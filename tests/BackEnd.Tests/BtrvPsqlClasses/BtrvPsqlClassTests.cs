/*
 * Each test gets its own database, made by the constructor through a PARAM.INI and
 * clsSqlHandler.OpenDatabase. BtrvPsqlClass is then initialized on that handler, so the static
 * readers use it. Tests insert rows with parameterized SQL over the handler's connection and check
 * what the BtrvPsqlClass readers return. Two tests open a different database and call Initialize
 * again, rebinding the static readers to their own handler. Dispose closes the connection and
 * removes the folder.
 */
using System;
using System.IO;
using System.Linq;
using BackEnd.Tests.DorraVo;
using BtrvPsqlClasses;
using DorraVo;
using Pervasive.Data.SqlClient;
using StartProgramm;
using VeltaTo;
using Xunit;

namespace BackEnd.Tests.BtrvPsqlClasses
{
    // Die Leser von BtrvPsqlClass über dem clsSqlHandler des Back office: jede Prüfung auf
    // einer frischen Datenbank, die clsSqlHandler.OpenDatabase anlegt wie StartProgramm/ (ein neuer
    // Ordner im aktuellen Verzeichnis mit PARAM.INI, das ihn relativ nennt). Die Werte schreibt der
    // Test wie die Masken des Back office: per SQL über dessen Verbindung.
    public class BtrvPsqlClassTests : IDisposable
    {
        /// <summary>
        /// "BP" plus ten uppercase hex characters; xUnit builds a new instance per test, so each
        /// test gets its own name.
        /// </summary>
        private readonly string sDatenbank = "BP" + Guid.NewGuid().ToString("N").Substring(0, 10).ToUpperInvariant();
        private readonly string sOrdner;
        private readonly clsSqlHandler sqlHandler;

        public BtrvPsqlClassTests()
        {
            // The folder lies under the current directory because PARAM.INI below refers to it
            // relatively, as .\NAME\.
            sOrdner = Path.Combine(Directory.GetCurrentDirectory(), sDatenbank);
            Directory.CreateDirectory(Path.Combine(sOrdner, "DATA"));
            // On Unix, Path.Combine yields the relative path "c:/mfserver", a folder inside the
            // current directory.
            Directory.CreateDirectory(Path.Combine("c:", "mfserver"));   // Kopie des Logbuchs (kalog)
            // PRSTART names the program folder; SQLDATENBANK gives the database name and, after
            // ";", its data folder.
            File.WriteAllText(Path.Combine(sOrdner, "PARAM.INI"),
                "[SYSTEM]\r\nPRSTART=.\\" + sDatenbank + "\\\r\n" +
                "[SQL]\r\nSQLSERVER=localhost\r\nSQLDATENBANK=" + sDatenbank + ";.\\" + sDatenbank + "\\DATA\r\n");
            sqlHandler = new clsSqlHandler("001", 1, sOrdner);
            // OpenDatabase must succeed (ErrorNumber 0) before Initialize, because every reader
            // goes through this handler.
            sqlHandler.OpenDatabase(1);
            Assert.Equal(0, sqlHandler.ErrorNumber);
            BtrvPsqlClass.Initialize(sqlHandler);
        }

        public void Dispose()
        {
            sqlHandler.CloseDB_Connection();
            // Cleanup errors are swallowed so a file still held open does not fail the test.
            try { Directory.Delete(sOrdner, true); } catch (IOException) { } catch (UnauthorizedAccessException) { }
        }

        private void Schreiben(string tabelle, string spalten, params object[] werte)
        {
            // One "?" marker per value, e.g. three values give "VALUES (?, ?, ?)". The parameters
            // all share the name "p" and bind by position, so the column list must match the value
            // order.
            PsqlCommand cmd = new PsqlCommand("INSERT INTO " + tabelle + " (" + spalten + ") VALUES (" +
                string.Join(", ", Enumerable.Repeat("?", werte.Length)) + ")", sqlHandler.con);
            foreach (object wert in werte)
                cmd.Parameters.Add(new PsqlParameter("p", wert));
            cmd.ExecuteNonQuery();
        }

        [Fact]
        public void Firma_Arbeitsplatz_und_Waehrungen_aus_dem_Back_office()
        {
            Schreiben("kafasql", "fakey, faname, fadatum", "FA", "Gasthof Linde", 260105);
            Schreiben("kafapsql", "fapwsnr, fapbez", 1, "Schank");
            Schreiben("kafapsql", "fapwsnr, fapbez", 2, "Terrasse");
            Schreiben("kafawaesql", "fawaekey, fawaekurz1, fawaebez1, fawaegeldkurs1, fawaekurz2, fawaegeldkurs2", "FAWAE", "EUR", "Euro", 1m, "CHF", 0.95m);

            Assert.Equal("Gasthof Linde", BtrvPsqlClass.GetKafa().faname);
            // das Kassendatum steht hinter den von clsSqlHandler (DorraVo) umbenannten Spalten famodulwawinecta und fawawi
            Assert.Equal(260105, BtrvPsqlClass.GetKafa().fadatum);
            Assert.Equal("Terrasse", BtrvPsqlClass.GetKafaP(2).fapbez);
            clskafawaesql waehrungen = BtrvPsqlClass.GetKafaWae();
            Assert.Equal("Euro", waehrungen.fawaebez1);
            // The exchange rates are written as decimal and read back as double.
            Assert.Equal(1d, waehrungen.fawaegeldkurs1);
            Assert.Equal("CHF", waehrungen.fawaekurz2);
            Assert.Equal(0.95d, waehrungen.fawaegeldkurs2);
        }

        [Fact]
        public void Schalter_der_Firma_lesen_sich_nach_dem_Laden_und_Setzen()
        {
            // The flags are stored as 1/0 and read as bool.
            Schreiben("kafasql", "fakey, fatischueb, faumsatzueb, fatabdabr", "FA", 1, 0, 1);

            clskafasql firma = BtrvPsqlClass.GetKafa();
            Assert.True(firma.fatischueb);
            Assert.False(firma.faumsatzueb);
            Assert.True(firma.fatabdabr);
            // Setting the properties is expected to change what the getters return on the same
            // object.
            firma.fatischueb = false;
            firma.faumsatzueb = true;
            Assert.False(firma.fatischueb);
            Assert.True(firma.faumsatzueb);
        }

        [Fact]
        public void Neu_Laden_der_Firma_aus_einem_Satz_ohne_Spalte_meldet_den_Fehler()
        {
            Schreiben("kafasql", "fakey, faname", "FA", "Gasthof Linde");
            clskafasql firma = BtrvPsqlClass.GetKafa();
            var satz = sqlHandler.help.BtrvRec[kahelp.clsKahelp.Table.kafa];
            // The record dictionary comes from the handler's help tables, and removing faort makes
            // it one column short.
            satz.Remove("faort");   // ein Satz, dem eine Spalte fehlt

            Assert.Throws<NullReferenceException>(() => firma.SetRecordValues(satz));
        }

        [Fact]
        public void Ohne_Zeile_geben_die_Leser_null()
        {
            // On an empty database every reader returns null rather than throwing.
            Assert.Null(BtrvPsqlClass.GetKafa());
            Assert.Null(BtrvPsqlClass.GetKafaP(1));
            Assert.Null(BtrvPsqlClass.GetKafaWae());
            Assert.Null(BtrvPsqlClass.GetKafanr());
            Assert.Null(BtrvPsqlClass.GetKafalw());
            Assert.Null(BtrvPsqlClass.GetKafaSt());
            Assert.Null(BtrvPsqlClass.GetKafaX(1));
            Assert.Null(BtrvPsqlClass.GetKafaPx(1, 1));
            Assert.Null(BtrvPsqlClass.GetKafaPbs(1, 1, 1));
            Assert.Null(BtrvPsqlClass.GetKafaPcom(1, 1));
            Assert.Null(BtrvPsqlClass.GetKafaPpr(1, 1));
        }

        [Fact]
        public void Feste_Schluessel_lesen_nur_ihre_Zeile()
        {
            // The firm row uses key "FB", so GetKafa, which expects "FA", finds nothing. The other
            // tables carry their one fixed key and are found.
            Schreiben("kafasql", "fakey, faname", "FB", "Filiale");
            Schreiben("kafanrsql", "fanrkey", "FANR");
            Schreiben("kafalwsql", "falwkey", "FALW");
            Schreiben("kafastsql", "fastkey", "FAST");

            Assert.Null(BtrvPsqlClass.GetKafa());
            Assert.Equal("FANR", BtrvPsqlClass.GetKafanr().fanrkey);
            Assert.Equal("FALW", BtrvPsqlClass.GetKafalw().falwkey);
            Assert.Equal("FAST", BtrvPsqlClass.GetKafaSt().fastkey);
        }

        [Fact]
        public void Zusammengesetzte_Schluessel_brauchen_jeden_Teil()
        {
            // je Tabelle die Zeile (Arbeitsplatz 1, Zeile 2) und daneben (2, 1)
            Schreiben("kafaxsql", "faxzeilennr", 2);
            // Each table gets rows (1, 2) and (2, 1), so a lookup of (2, 2) mixes parts of both
            // rows and must miss.
            foreach (int[] k in new[] { new[] { 1, 2 }, new[] { 2, 1 } })
            {
                Schreiben("kafapxsql", "fapxwsnr, fapxzeilennr", k[0], k[1]);
                Schreiben("kafapbssql", "fapbswsnr, fapbsnr, fapbszeilennr", k[0], 3, k[1]);
                Schreiben("kafapcomsql", "fapcomwsnr, fapcomzeilennr", k[0], k[1]);
                Schreiben("kafapprsql", "fapprwsnr, fapprzeilennr", k[0], k[1]);
            }

            Assert.Equal(2, BtrvPsqlClass.GetKafaX(2).faxzeilennr);
            Assert.Equal(2, BtrvPsqlClass.GetKafaPx(1, 2).fapxzeilennr);
            // For kafapbs the middle part (3) must match as well; (1, 4, 2) misses.
            Assert.Equal(2, BtrvPsqlClass.GetKafaPbs(1, 3, 2).fapbszeilennr);
            Assert.Equal(2, BtrvPsqlClass.GetKafaPcom(1, 2).fapcomzeilennr);
            Assert.Equal(2, BtrvPsqlClass.GetKafaPpr(1, 2).fapprzeilennr);
            Assert.Null(BtrvPsqlClass.GetKafaPx(2, 2));
            Assert.Null(BtrvPsqlClass.GetKafaPbs(1, 4, 2));
            Assert.Null(BtrvPsqlClass.GetKafaPcom(2, 2));
            Assert.Null(BtrvPsqlClass.GetKafaPpr(2, 2));
        }

        [Fact]
        public void VeltaTo_Tabellen_lesen_ueber_Btrieve_was_das_Back_office_schrieb()
        {
            // A separate database with its own handler; Initialize rebinds BtrvPsqlClass to it.
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            {
                Grunddaten.Anlegen(db.SqlHandler, db.WSNR);   // Firma "FA" mit dem heutigen Kassendatum
                // Articles go in as 1002 before 1001 to show that Btrieve reads them in key order.
                foreach (string sSQL in new[] { "INSERT INTO kaarsql (arnr, arbez) VALUES (1002, 'Fanta')", "INSERT INTO kaarsql (arnr, arbez) VALUES (1001, 'Cola')" })
                    new PsqlCommand(sSQL, db.SqlHandler.con).ExecuteNonQuery();
                BtrvPsqlClass.Initialize(db.SqlHandler);

                Assert.Equal(BtrvPsqlClass.GetKafa().fadatum.ToString(), BtrvPsqlClass.GetTblKafa());
                ArticleTable artikel = new ArticleTable(db.SqlHandler.DataPath, true);
                Assert.Equal(0, artikel.btrOpen(ArticleTable.OpenModes.Normal));
                artikel.Keys.idx00_key0.sgm00_arnr = 1000;
                // Searching from 1000 with greater-or-equal lands on 1001, and GetNext moves on to
                // 1002.
                Assert.Equal(0, artikel.btrGetGreaterThanOrEqual(ArticleTable.KeyName.key0));
                Assert.Equal("1001 Cola", artikel.fldarnr + " " + artikel.fldarbez);
                Assert.Equal(0, artikel.btrGetNext(ArticleTable.KeyName.key0));
                Assert.Equal("1002 Fanta", artikel.fldarnr + " " + artikel.fldarbez);
                artikel.Keys.idx00_key0.sgm00_arnr = 1003;
                // Article 1003 does not exist, and Btrieve answers with status 4, key not found.
                Assert.Equal(4, artikel.btrGetEqual(ArticleTable.KeyName.key0));
                Assert.Equal(0, artikel.btrClose());
            }
        }

        /// <summary>
        /// readlink resolves a /proc/self/fd entry to the path of the open file; this ties the test
        /// to Linux.
        /// </summary>
        [System.Runtime.InteropServices.DllImport("libc")]
        private static extern int readlink(string pfad, byte[] ziel, int laenge);

        [Fact]
        public void Kassendatum_ueber_Btrieve_laesst_die_Tabelle_nicht_offen()
        {
            Schreiben("kafasql", "fakey, fadatum", "FA", 260105);
            // offene Dateien des Prozesses in diesem Datenbankordner
            Func<int> offen = () => Directory.GetFiles("/proc/self/fd").Count(fd =>
            {
                byte[] ziel = new byte[4096];
                // n is the length written, or -1 on failure; the target is not zero-terminated, so
                // only n bytes are decoded.
                int n = readlink(fd, ziel, ziel.Length);
                return n > 0 && System.Text.Encoding.UTF8.GetString(ziel, 0, n).StartsWith(sOrdner);
            });
            // The count of this process's open files in the test folder is taken before and
            // compared after three reads, so each read must close what it opens.
            int vorher = offen();

            for (int i = 0; i < 3; i++)
                Assert.Equal("260105", BtrvPsqlClass.GetTblKafa());

            Assert.Equal(vorher, offen());
        }

        [Fact]
        public void VeltaTo_Tabellen_oeffnen_auch_unter_einem_Datenpfad_mit_Umlauten()
        {
            // Datenordner mit Umlauten (unter Mono UTF-8: zwei Bytes je Umlaut), groß wie readParam ihn liest
            string sName = "BU" + Guid.NewGuid().ToString("N").Substring(0, 10).ToUpperInvariant();
            string sOrdnerU = Path.Combine(Directory.GetCurrentDirectory(), sName);
            Directory.CreateDirectory(Path.Combine(sOrdnerU, "GÄSTEHÄUSER-MÜHLHÖFE-SÜD"));
            File.WriteAllText(Path.Combine(sOrdnerU, "PARAM.INI"),
                "[SYSTEM]\r\nPRSTART=.\\" + sName + "\\\r\n" +
                "[SQL]\r\nSQLSERVER=localhost\r\nSQLDATENBANK=" + sName + ";.\\" + sName + "\\GÄSTEHÄUSER-MÜHLHÖFE-SÜD\r\n");
            // This handler opens in addition to the one from the constructor. The finally block
            // closes it and removes its folder even when an assertion fails.
            clsSqlHandler handler = new clsSqlHandler("001", 1, sOrdnerU);
            try
            {
                handler.OpenDatabase(1);
                Assert.Equal(0, handler.ErrorNumber);
                new PsqlCommand("INSERT INTO kafasql (fakey, fadatum) VALUES ('FA', 260105)", handler.con).ExecuteNonQuery();
                BtrvPsqlClass.Initialize(handler);

                // Both the Btrieve date read and the article table must open under a data path
                // containing non-ASCII characters.
                Assert.Equal("260105", BtrvPsqlClass.GetTblKafa());
                ArticleTable artikel = new ArticleTable(handler.DataPath, true);
                Assert.Equal(0, artikel.btrOpen(ArticleTable.OpenModes.Normal));
                Assert.Equal(0, artikel.btrClose());
            }
            finally
            {
                handler.CloseDB_Connection();
                try { Directory.Delete(sOrdnerU, true); } catch (IOException) { } catch (UnauthorizedAccessException) { }
            }
        }
    }
}
