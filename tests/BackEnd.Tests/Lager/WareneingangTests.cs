/*
 * Tests the goods-receipt and order dialog of the SQL handler. Datenbank seeds one supplier and
 * two bottled articles; only the first article gets a supplier price and a stock row. Buchen
 * drives the dialog through one scripted step: pick the supplier, enter both article numbers, set
 * the first quantity and press the book button. A receipt run writes a document header, positions,
 * stock rows and stock movements, which the tests read back with Zeile. An order run only prints,
 * so its test checks the printed file and that nothing was booked. The statistics test books first
 * and then prints from a second dialog.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using BackEnd.Tests.DorraVo;
using Infragistics.Win.UltraWinEditors;
using Pervasive.Data.SqlClient;
using TELDANIA;
using Xunit;
using static BackEnd.Tests.DorraVo.Maskenbedienung;

namespace BackEnd.Tests.Lager
{
    // Wareneingang und Bestellung TELDANIA (clsSqlHandler.ShowLagerBestellungWareneingang): ein Beleg beim Lieferanten
    // in kawzsql/kawpsql, der Bestand des Lagers in kaarlasql wächst; eine Bestellung wird nur gedruckt.
    public class WareneingangTests
    {
        [Fact]
        public void Wareneingang_bucht_Beleg_und_Bestand()
        {
            using (BackOfficeDatenbank db = Datenbank())
            {
                // Books a goods receipt for supplier 3, using the seeded price of 4.50 for article
                // 1.
                Buchen(db, true, 3);

                // 12 Flaschen zu 4,50 beim Lieferanten 3
                Assert.Equal(new object[] { "R", 3, 54d }, Zeile(db, "SELECT wzart, CAST(wzlinr AS INT), CAST(wznetto AS DOUBLE) FROM kawzsql"));
                Assert.Equal(new object[] { "Weisswein", 12d }, Zeile(db, "SELECT RTRIM(wparbez), CAST(wpmengeinant AS DOUBLE) FROM kawpsql WHERE wparnr = 1 AND wpart = 'R'"));
                // 1000 ml + 12 x 500 ml; der Artikel ohne Lagerzeile bekommt eine mit einer Flasche
                Assert.Equal(new object[] { 7000d }, Zeile(db, "SELECT CAST(arlabestinkle AS DOUBLE) FROM kaarlasql WHERE arlanr = 1 AND arlalagernr = 0"));
                // Article 2 had no stock row, so one bottle of 500 ml starts its stock from 0.
                Assert.Equal(new object[] { 500d }, Zeile(db, "SELECT CAST(arlabestinkle AS DOUBLE) FROM kaarlasql WHERE arlanr = 2 AND arlalagernr = 0"));
                // je Position eine Zugangsbuchung (Art 1) mit altem und neuem Bestand, am Buchungstag
                Assert.Equal(new object[] { 260105, 1, 1000d, 7000d, 12d, 54d, 0 }, Zeile(db, "SELECT CAST(lkdatum1 AS INT), CAST(lksort1 AS INT), CAST(lkbestandaltinkle AS DOUBLE), CAST(lkbestandneuinkle AS DOUBLE), CAST(lkbestveraendinant AS DOUBLE), CAST(lkekbetragnetto AS DOUBLE), CAST(lkdatensatznichtverw AS INT) FROM kalksql WHERE lkart1 = 1 AND lkekarnr1 = 1 AND lklagernrnum2 = 0"));
                // Article 2's movement starts from 0 for the same reason.
                Assert.Equal(new object[] { 0d, 500d }, Zeile(db, "SELECT CAST(lkbestandaltinkle AS DOUBLE), CAST(lkbestandneuinkle AS DOUBLE) FROM kalksql WHERE lkart1 = 1 AND lkekarnr1 = 2"));
                // Exactly one movement per position and no other stock movement rows.
                Assert.Equal(new object[] { 2 }, Zeile(db, "SELECT COUNT(*) FROM kalksql"));
            }
        }

        [Fact]
        public void Ohne_Lieferant_wird_nicht_gebucht()
        {
            using (BackOfficeDatenbank db = Datenbank())
            {
                // A null supplier leaves the supplier box empty when the book button is pressed.
                Buchen(db, true, null);

                // Zeile returns an empty array when the query yields no row, so this checks that
                // no document exists.
                Assert.Empty(Zeile(db, "SELECT wzbelegnr FROM kawzsql"));
                // Article 1 keeps its seeded 1000 ml.
                Assert.Equal(new object[] { 1000d }, Zeile(db, "SELECT CAST(arlabestinkle AS DOUBLE) FROM kaarlasql WHERE arlanr = 1"));
            }
        }

        [Fact]
        public void Bestellung_druckt_die_Positionen_und_bucht_nichts()
        {
            using (BackOfficeDatenbank db = Datenbank())
            {
                string ordner = Path.Combine(db.Ordner, "Ausgabe");
                // Set only around Buchen so the folder holds just this print, which Single below
                // relies on. The finally block clears it again.
                Environment.SetEnvironmentVariable("STIMULSOFT_AUSGABE", ordner);
                try { Buchen(db, false, 3); }
                finally { Environment.SetEnvironmentVariable("STIMULSOFT_AUSGABE", null); }

                string[] zeilen = File.ReadAllText(Directory.GetFiles(ordner).Single()).Split('\n');
                string[] kopf = Spalten(zeilen.First(z => z.StartsWith("ArtikelNr")));
                string[] weisswein = Spalten(zeilen.Single(z => z.Contains("Weisswein")));
                // Quantity and net of article 1 come out as 12 and 54, the same figures a receipt
                // would book.
                Assert.Equal("12", weisswein[Array.IndexOf(kopf, "Menge")]);
                Assert.Equal("54", weisswein[Array.IndexOf(kopf, "Netto")]);
                // An order writes neither a document nor stock.
                Assert.Empty(Zeile(db, "SELECT wzbelegnr FROM kawzsql"));
                Assert.Equal(new object[] { 1000d }, Zeile(db, "SELECT CAST(arlabestinkle AS DOUBLE) FROM kaarlasql WHERE arlanr = 1"));
            }
        }

        [Fact]
        public void Statistik_druckt_die_gebuchten_Wareneingaenge()
        {
            using (BackOfficeDatenbank db = Datenbank())
            {
                // Booked before the output variable is set, so a print from the booking does not
                // land in the folder searched below.
                Buchen(db, true, 3);
                string ordner = Path.Combine(db.Ordner, "Ausgabe");
                Environment.SetEnvironmentVariable("STIMULSOFT_AUSGABE", ordner);
                try
                {
                    // Three steps run in order. The main dialog queues the statistics click so its
                    // step returns before the statistics dialog opens. The statistics dialog
                    // prints and closes itself. Then the main dialog closes.
                    using (Maskenbedienung bedienung = new Maskenbedienung()
                        .Bei<formTELDANIA>(f => f.BeginInvoke(Feld<Button>(f, "btnStatistik").PerformClick))
                        .Bei<formTELDANIAstatistik>(f => { Feld<RadioButton>(f, "rbAusgabeDrucker").Checked = true; Feld<Button>(f, "btnAusgabe").PerformClick(); f.Close(); })
                        .Bei<formTELDANIA>(f => f.Close()))
                    {
                        db.SqlHandler.ShowLagerBestellungWareneingang(false, true, 9);
                        Assert.False(bedienung.Notbremse);
                    }
                }
                finally { Environment.SetEnvironmentVariable("STIMULSOFT_AUSGABE", null); }

                // Warenein-/ausgänge, nach Artikeln komprimiert
                string text = File.ReadAllText(Directory.GetFiles(ordner, "DA4_WareneingangLieferantArtikel_*").Single());
                // The print holds a section named after the position table, and the booked article
                // appears in it.
                Assert.Contains("[kawpsql]", text);
                Assert.Contains("Weisswein", text);
            }
        }

        private static BackOfficeDatenbank Datenbank()
        {
            BackOfficeDatenbank db = new BackOfficeDatenbank();
            Sql(db, "INSERT INTO kafasql (fakey, faname, fadatum) VALUES ('FA', 'Gasthof Linde', 260105)");
            Sql(db, "INSERT INTO kalisql (lisqlnr, lisqlname) VALUES (3, 'Weinhandel Berger')");
            Sql(db, "INSERT INTO kaarsql (arnr, arbez, arinhalt, areinheit, areinheitoffen, areinkauf) VALUES (1, 'Weisswein', 0.5, 'L', 'CL', 1)");
            Sql(db, "INSERT INTO kaarsql (arnr, arbez, arinhalt, areinheit, areinheitoffen, areinkauf) VALUES (2, 'Rotwein', 0.5, 'L', 'CL', 1)");
            // Purchase price of 4.50 for article 1 at supplier 3. Article 2 has no such row.
            Sql(db, "INSERT INTO kaarxsql (arxnr, arxzeilennr, arxlinr, arxliekp) VALUES (1, 1, 3, 4.5)");
            // Only article 1 has a stock row in store 0, holding 1000 ml. Article 2 gets its first
            // row from a receipt.
            Sql(db, "INSERT INTO kaarlasql (arlanr, arlalagernr, arlabestinkle, arlamindinkle, arlasollinkle, arlaeinheitengebinde) VALUES (1, 0, 1000, 0, 0, 0)");
            return db;
        }

        // Wählt den Lieferanten, nimmt die Artikel 1 (12 Flaschen) und 2 (eine) per Nummer auf und bucht bzw. druckt.
        private static void Buchen(BackOfficeDatenbank db, bool wareneingang, object lieferant)
        {
            db.SqlHandler.FormHauptmaske = new Form();
            using (Maskenbedienung bedienung = new Maskenbedienung().Bei<formTELDANIA>(f =>
            {
                // A null value leaves the dialog without a supplier.
                Feld<UltraComboEditor>(f, "uceLief").Value = lieferant;
                foreach (string nr in new[] { "1", "2" })
                {
                    Feld<TextBox>(f, "tbArtikelNr").Text = nr;
                    // The private key handler is called directly with Enter, as if the number had
                    // been typed and confirmed. The sender is passed as null.
                    f.GetType().GetMethod("tbArtikelNr_KeyDown", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(f, new object[] { null, new KeyEventArgs(Keys.Enter) });
                }
                // Only the first position's quantity changes. The second keeps what the entry
                // produced, which is one bottle according to the receipt assertions.
                Feld<DataTable>(f, "tblPos").Rows[0]["Menge"] = 12d;
                Feld<Button>(f, "btnBuchen").PerformClick();
                f.Close();
            }))
            {
                // wareneingang chooses between booking a receipt and printing an order. The call
                // returns once the step has closed the dialog.
                db.SqlHandler.ShowLagerBestellungWareneingang(false, wareneingang, 9);
                Assert.False(bedienung.Notbremse);
            }
        }

        private static void Sql(BackOfficeDatenbank db, string sql)
        {
            new PsqlCommand(sql, db.SqlHandler.con).ExecuteNonQuery();
        }

        // Die erste Zeile des Ergebnisses (leer ohne Zeile)
        private static object[] Zeile(BackOfficeDatenbank db, string sql)
        {
            using (PsqlDataReader dr = new PsqlCommand(sql, db.SqlHandler.con).ExecuteReader())
            {
                if (!dr.Read()) return new object[0];
                object[] werte = new object[dr.FieldCount];
                // Values keep the types the reader returns. This is why the queries CAST columns,
                // so the values compare equal to the int and double values expected.
                dr.GetValues(werte);
                return werte;
            }
        }

        private static string[] Spalten(string zeile)
        {
            return zeile.Split('|').Select(s => s.Trim()).ToArray();
        }

    }
}
