/*
 * Tests the evaluation and stock-list dialogs, which share one form type. Buchungen seeds journal
 * rows, receipt lines and payments so that only two receipts count for the period. Each statistics
 * case prints through Drucken, which selects printer output, presses the output button, closes the
 * form and returns the report's table lines as trimmed cells joined by |. Other tests read the
 * grid directly, confirm expected messages, or check stock rows after saving counts and
 * corrections. Buttons that can open a message are pressed through Spaeter, and closing steps use
 * Oben so they only act when no message lies over the form.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using BackEnd.Tests.DorraVo;
using DorraVo;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Masken.Gemeinsam;
using Pervasive.Data.SqlClient;
using Xunit;

namespace BackEnd.Tests.Masken
{
    // Die Auswertungen und Lagerlisten (Masken/Gemeinsam/Auswertung): geöffnet über clsSqlHandler.Show*,
    // ausgegeben über den Stimulsoft-Stand-in auf den Drucker (Textdatei im Ordner STIMULSOFT_AUSGABE).
    public class AuswertungTests
    {
        // Kassendatum 05.01.2026 (Vorgabe des Zeitraums). Gezählt werden die ersten beiden Belege; dann
        // folgen ein gelöschter, einer im Übungsbetrieb, einer vom Vortag und die Eingabe des Kassen-Istbestands.
        private static void Buchungen(BackOfficeDatenbank db)
        {
            Sql(db, "INSERT INTO kafasql (fakey, faname, fadatum) VALUES ('FA', 'Gasthof Linde', 260105)");
            Sql(db, "INSERT INTO kawgsql (wgnr, wgbez) VALUES (1, 'Getränke')");
            Sql(db, "INSERT INTO kawgsql (wgnr, wgbez) VALUES (2, 'Speisen')");
            Sql(db, "INSERT INTO katgsql (tgnr, tgbez) VALUES (1, 'Saal')");
            Sql(db, "INSERT INTO katgsql (tgnr, tgbez) VALUES (2, 'Terrasse')");
            // Table group 1 covers tables 1 to 9, and group 2 covers tables 10 to 19.
            Sql(db, "INSERT INTO katgtisql (tgtinr, tgtizeilennr, tgtitinrv, tgtitinrb) VALUES (1, 1, 1, 9)");
            Sql(db, "INSERT INTO katgtisql (tgtinr, tgtizeilennr, tgtitinrv, tgtitinrb) VALUES (2, 1, 10, 19)");
            Sql(db, "INSERT INTO kazasql (zakurz, zabez) VALUES ('BA', 'Bar')");
            Sql(db, "INSERT INTO kazasql (zakurz, zabez) VALUES ('KK', 'Kreditkarte')");
            // Article fields in the order Bon inserts them: number, name, goods group, price, VAT
            // key, VAT rate.
            object[] bier = { 10, "Bier", 1, 4.50m, 1, 20m }, schnitzel = { 20, "Schnitzel", 2, 12.00m, 2, 10m };
            // First counted receipt, at table 5: 2 x 4.50 + 12.00 = 21.00, paid with BA.
            Bon(db, 260105, 0, 0, 5, bier, 2m); Bon(db, 260105, 0, 0, 5, schnitzel, 1m); Zahlung(db, 260105, 1, 0, 0, "BA", 21.00m);
            // Second counted receipt, at table 15: 4.50, paid with KK.
            Bon(db, 260105, 0, 0, 15, bier, 1m); Zahlung(db, 260105, 1, 0, 0, "KK", 4.50m);
            // Deleted receipt (loe 1), left out of every total.
            Bon(db, 260105, 1, 0, 5, bier, 5m); Zahlung(db, 260105, 1, 1, 0, "BA", 22.50m);
            // Practice receipt (uebung 1), also left out.
            Bon(db, 260105, 0, 1, 5, bier, 7m); Zahlung(db, 260105, 1, 0, 1, "BA", 31.50m);
            // Receipt on the previous day, outside the preset period.
            Bon(db, 260104, 0, 0, 5, bier, 3m); Zahlung(db, 260104, 1, 0, 0, "BA", 13.50m);
            // Cash count row with prart 2. It must not count as a payment of 100.
            Zahlung(db, 260105, 2, 0, 0, "BA", 100m);
        }

        // Eine Artikelzeile (prart 1, Satzart 1) mit ihrer Bonzeile; Artikel: Nr, Bezeichnung, Warengruppe, Preis, MwSt-Kz, MwSt-%
        private static void Bon(BackOfficeDatenbank db, int datum, int loe, int uebung, int tisch, object[] artikel, decimal menge)
        {
            // An article line uses prart 1 and satzart 1.
            string guid = Zeile(db, datum, 1, 1, loe, uebung, tisch);
            Sql(db, "INSERT INTO kaprbosql (prboguid, prboarnr, prbobez, prbowgnr, prbopreis, prbomwkz, prbomwpr, prbomenge) VALUES (?, ?, ?, ?, ?, ?, ?, ?)",
                new object[] { guid }.Concat(artikel).Concat(new object[] { menge }).ToArray());
        }

        // Eine Zahlung zu einem Beleg (prart 1) oder der Kassen-Istbestand (prart 2, Satzart 5)
        private static void Zahlung(BackOfficeDatenbank db, int datum, int art, int loe, int uebung, string zahlart, decimal betrag)
        {
            // Payments of receipts get satzart 0 and the cash count gets satzart 5. All of them
            // are written with table 0.
            string guid = Zeile(db, datum, art, art == 2 ? 5 : 0, loe, uebung, 0);
            Sql(db, "INSERT INTO kaprzlqusql (przlquguid, przlquzeilennr, przlqubetr, przlquart, przlqufw) VALUES (?, 1, ?, ?, 'EUR')", guid, betrag, zahlart);
        }

        // Eine Zeile des Journals (zenlavio) mit der nächsten Position; Bonzeile und Zahlung hängen über prguid an ihr
        private static string Zeile(BackOfficeDatenbank db, int datum, int art, int satzart, int loe, int uebung, int tisch)
        {
            string guid = Guid.NewGuid().ToString();
            // Position is the number of rows so far plus 1, so the journal numbers its rows 1, 2,
            // 3 in insert order and each key stays unique.
            int sort = Convert.ToInt32(new PsqlCommand("SELECT COUNT(*) FROM zenlavio", db.SqlHandler.con).ExecuteScalar()) + 1;
            // The same date, kind and position also fill the secondary key columns.
            Sql(db, "INSERT INTO zenlavio (prdatum, prsort, prart, prdatum2, prsort2, prart3, prdatum3vorbon, prsort3, prguid, prsatzart, prloe, pruebung, prtinr)"
                + " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)", datum, sort, art, datum, sort, art, datum, sort, guid, satzart, loe, uebung, tisch);
            return guid;
        }

        /// <summary>
        /// Each case holds the report table name, the Show call that opens its dialog and the
        /// expected printed lines. Tax example: at 20 %, 13.50 * 100 / 120 = 11.25 net and 2.25
        /// tax; at 10 %, 12.00 * 100 / 110 = 10.91 net and 1.09 tax.
        /// </summary>
        public static IEnumerable<object[]> Statistiken()
        {
            // Bier: 2 + 1 = 3 bottles at 4.50, giving 13.50. Schnitzel: 1 at 12.00. The deleted,
            // practice and previous-day Bier are not counted.
            yield return new object[] { "Artikelstatistik", (Action<clsSqlHandler>)(h => h.ShowAuswArtikelstatistik(false)),
                new[] { "10|Bier|3.000|13.50", "20|Schnitzel|1.000|12.00" } };
            yield return new object[] { "Warengruppenstatistik", (Action<clsSqlHandler>)(h => h.ShowAuswWarengruppenstatistik(false)),
                new[] { "1|Getränke|3.000|13.50", "2|Speisen|1.000|12.00" } };
            // Saal (tables 1 to 9) holds table 5: 2 Bier + 1 Schnitzel = 3 items, 9.00 + 12.00 =
            // 21.00. Terrasse holds table 15 with 4.50.
            yield return new object[] { "Tischgruppenstatistik", (Action<clsSqlHandler>)(h => h.ShowAuswTischgruppenstatistik(false)),
                new[] { "1|Saal|3.000|21.00", "2|Terrasse|1.000|4.50" } };
            // One counted payment per payment type. The 22.50, 31.50 and 13.50 payments and the
            // 100 cash count are excluded.
            yield return new object[] { "Zahlungsaufstellung", (Action<clsSqlHandler>)(h => h.ShowAuswZahlungsaufstellung(false, true)),
                new[] { "BA|Bar|EUR|1|21.00", "KK|Kreditkarte|EUR|1|4.50" } };
            // Netto = Brutto * 100 / (100 + Satz), MwSt = Brutto - Netto
            yield return new object[] { "Steuerauswertung", (Action<clsSqlHandler>)(h => h.ShowAuswSteuerauswertung(false, true)),
                new[] { "1|20.00|13.50|11.25|2.25", "2|10.00|12.00|10.91|1.09" } };
        }

        [Theory]
        [MemberData(nameof(Statistiken))]
        public void Statistik_summiert_die_Belege_des_Zeitraums_und_druckt_sie(string bericht, Action<clsSqlHandler> show, string[] erwartet)
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            {
                Buchungen(db);
                // Drucken opens the dialog through the case's Show call and returns only the lines
                // of the named report table.
                Assert.Equal(erwartet, Drucken(db, bericht, show));
            }
        }

        // Im Raster: Artikelnummern (DECIMAL(n,0)) als ganze Zahlen, Beträge mit Nachkommastellen
        [Fact]
        public void Statistik_zeigt_ganze_Zahlen_ohne_Nachkommastellen()
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Buchungen(db);
                db.SqlHandler.FormHauptmaske = new Form();
                object artikel = null, umsatz = null;
                bedienung.Bei<formAuswertung>(f =>
                {
                    // The step reads the first grid row while the form is shown, then closes the
                    // form so Show returns.
                    DataGridViewRow zeile = ((DataGridView)f.Controls["ultraGrid1"]).Rows[0];
                    artikel = zeile.Cells["ArtikelNr"].FormattedValue;
                    umsatz = zeile.Cells["Umsatz"].FormattedValue;
                    f.Close();
                });
                db.SqlHandler.ShowAuswArtikelstatistik(false);
                Assert.False(bedienung.Notbremse);
                Assert.Equal("10", artikel);
                // The expected text uses the same pattern under the current culture, so the check
                // holds in any culture.
                Assert.Equal(13.5m.ToString("#,##0.00##"), umsatz);
            }
        }

        [Fact]
        public void Arbeitszeitauswertung_paart_Beginn_und_Ende_je_Bediener_mit_Summe()
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            {
                Sql(db, "INSERT INTO kafasql (fakey, fadatum) VALUES ('FA', 260105)");
                int sort = 0;
                // Status 0 starts a shift and status 1 ends it. zesort numbers the five entries 1
                // to 5 in insert order.
                foreach (object[] z in new[] { new object[] { 1, "Anna", 0, 8000000 }, new object[] { 1, "Anna", 1, 12300000 },
                    new object[] { 1, "Anna", 0, 13000000 }, new object[] { 1, "Anna", 1, 15000000 }, new object[] { 2, "Ben", 0, 9000000 } })
                    Sql(db, "INSERT INTO kazesql (zecomputerdatum, zebdcommiskurz, zesort, zebdcommisname, zestatus, zeuhrz) VALUES (260105, ?, ?, ?, ?, ?)",
                        z[0], ++sort, z[1], z[2], z[3]);

                // The first operator's shifts of 4.5 and 2 hours sum to 6.5. The second operator
                // has a start without an end, so end and hours stay blank and the sum is 0.
                Assert.Equal(new[] {
                    "1|Anna|05.01.2026 08:00|05.01.2026 12:30|4.5", "1|Anna|05.01.2026 13:00|05.01.2026 15:00|2", "1|Summe Anna|||6.5",
                    "2|Ben|05.01.2026 09:00||", "2|Summe Ben|||0" },
                    Drucken(db, "Arbeitszeitauswertung", h => h.ShowAuswArbeitszeitauswertung(false)));
            }
        }

        [Fact]
        public void Leerer_Zeitraum_und_von_nach_bis_werden_abgewiesen()
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Buchungen(db);
                db.SqlHandler.FormHauptmaske = new Form();
                // The first step clears the period start; the second sets it after the period end.
                // Each click must bring up the validity message, which is confirmed before the
                // next step runs.
                bedienung.Bei<formAuswertung>(f => { ((UltraDateTimeEditor)f.Controls["udteVon"]).Value = null; Spaeter(f, "btnBerechnen"); })
                    .Meldung("gültigen Zeitraum")
                    .Bei<formAuswertung>(f => { ((UltraDateTimeEditor)f.Controls["udteVon"]).Value = new DateTime(2026, 1, 6); Spaeter(f, "btnBerechnen"); })
                    .Meldung("gültigen Zeitraum")
                    .Bei(Oben, f => f.Close());
                // Notbremse stays false only if both messages came as expected and the form was
                // then closed.
                db.SqlHandler.ShowAuswArtikelstatistik(false);
                Assert.False(bedienung.Notbremse);
            }
        }

        [Fact]
        public void Bestand_abspeichern_setzt_den_gezaehlten_Bestand_und_die_Differenzenliste_zeigt_die_Differenzen()
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Lager(db);
                // Ohne Eingabe zählt ein Artikel als 0 (fainveintragen 0, Vorgabe des Firmenstamms)
                bedienung.Bei<formAuswertung>(f => { Eingeben(f, "Gezählt", 48m); Spaeter(f, "btnSpeichern"); }).Bei(Oben, f => f.Close());
                // true selects saving the counted stock. The correction test passes false.
                db.SqlHandler.ShowLagerKorrBestandAbspeichernDiffKorr(false, true, 9);
                Assert.False(bedienung.Notbremse);

                // Bier is set to the entered 48, and Cola to 0 because nothing was entered for it.
                Assert.Equal(new[] { "10|48.000", "20|0.000" }, Abfrage(db, "SELECT arlanr, arlabestinkle FROM kaarlasql ORDER BY arlanr"));
                // Cells are store, article, name, stock before, counted and difference: 48 - 50 =
                // -2 and 0 - 8 = -8.
                Assert.Equal(new[] { "1|10|Bier|50|48|-2", "1|20|Cola|8|0|-8" },
                    Drucken(db, "Differenzenliste", h => h.ShowLagerInventurlisteDifferenzenliste(false, false, 9, true)));
            }
        }

        [Fact]
        public void Differenzkorrektur_bucht_die_Differenz_zum_Bestand()
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Lager(db);
                // The entered difference is added to the stock: 50 + 5 = 55. Cola had no input and
                // keeps 8.
                bedienung.Bei<formAuswertung>(f => { Eingeben(f, "Differenz", 5m); Spaeter(f, "btnSpeichern"); }).Bei(Oben, f => f.Close());
                db.SqlHandler.ShowLagerKorrBestandAbspeichernDiffKorr(false, false, 9);
                Assert.False(bedienung.Notbremse);

                Assert.Equal(new[] { "10|55.000", "20|8.000" }, Abfrage(db, "SELECT arlanr, arlabestinkle FROM kaarlasql ORDER BY arlanr"));
            }
        }

        [Fact]
        public void Inventurliste_zeigt_den_Bestand_am_Ende_des_Stichtags()
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            {
                Lager(db);
                // Eine Lagerbewegung von 40 auf 50 am Tag nach dem Stichtag: am Stichtag lagen 40 Bier im Lager
                Sql(db, "INSERT INTO kalksql (lkart1, lkekarnr1, lkdatum1, lksort1, lklagernrnum2, lkekarnr2, lkdatum2, lksort2, lkbestandaltinkle, lkbestandneuinkle, lkbestveraendinkle)"
                    + " VALUES (2, 10, 260106, 1, 1, 10, 260106, 1, 40, 50, 10)");

                // Bier shows the current 50 minus the later change of 10, which is 40. Cola has no
                // movement and shows its 8. The last cell stays empty.
                Assert.Equal(new[] { "1|10|Bier|40|", "1|20|Cola|8|" },
                    Drucken(db, "Inventurliste", h => h.ShowLagerInventurlisteDifferenzenliste(false, true, 9, true)));
            }
        }

        // Kassendatum 05.01.2026; Lager 1 mit 50 Bier (10) und 8 Cola (20)
        private static void Lager(BackOfficeDatenbank db)
        {
            Sql(db, "INSERT INTO kafasql (fakey, fadatum) VALUES ('FA', 260105)");
            Sql(db, "INSERT INTO kaarsql (arnr, arbez) VALUES (10, 'Bier')");
            Sql(db, "INSERT INTO kaarsql (arnr, arbez) VALUES (20, 'Cola')");
            // Both articles lie in store 1, the store that the printed rows show first.
            Sql(db, "INSERT INTO kaarlasql (arlanr, arlalagernr, arlabestinkle) VALUES (10, 1, 50)");
            Sql(db, "INSERT INTO kaarlasql (arlanr, arlalagernr, arlabestinkle) VALUES (20, 1, 8)");
            // Assigned here so the tests can call the Show methods right after seeding.
            db.SqlHandler.FormHauptmaske = new Form();
        }

        // Öffnet die Maske über Show*, gibt ihre Zeilen auf den Drucker aus, schließt sie und gibt die
        // gedruckten Zeilen der Tabelle <bericht> zurück (Zellen durch | getrennt, ohne Spaltenköpfe).
        private static string[] Drucken(BackOfficeDatenbank db, string bericht, Action<clsSqlHandler> show)
        {
            string ordner = Path.Combine(db.Ordner, "Ausgabe");
            // The output folder sits under the database folder, and the print file is searched for
            // there below.
            Environment.SetEnvironmentVariable("STIMULSOFT_AUSGABE", ordner);
            db.SqlHandler.FormHauptmaske = new Form();
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                // Output is pressed through Spaeter because it can open a message. The closing
                // step acts only when the form is on top.
                bedienung.Bei<formAuswertung>(f => { ((RadioButton)f.Controls["rbAusgabeDrucker"]).Checked = true; Spaeter(f, "btnAusgabe"); })
                    .Bei(Oben, f => f.Close());
                show(db.SqlHandler);
                Assert.False(bedienung.Notbremse);
            }
            // Exactly one print file for the report is expected. Reading starts at the line
            // [bericht], skips it and the next line (the column headers), and takes lines up to
            // the first blank one. Example: ' 10 | Bier | 3.000 ' becomes '10|Bier|3.000'.
            return File.ReadAllLines(Directory.GetFiles(ordner, bericht + "_*_Druck.txt").Single())
                .SkipWhile(z => z.Trim() != "[" + bericht + "]").Skip(2).TakeWhile(z => z.Trim().Length > 0)
                .Select(z => string.Join("|", z.Split('|').Select(s => s.Trim()))).ToArray();
        }

        // Ein Knopf, der eine (modale) Meldung öffnen kann, wird erst nach dem Schritt gedrückt
        private static void Spaeter(Form f, string knopf)
        {
            // BeginInvoke queues the click on the form's message loop, so the current step returns
            // first and the next step can handle a modal message.
            f.BeginInvoke(() => ((Button)f.Controls[knopf]).PerformClick());
        }

        // Die Maske, über der keine Meldung steht (steht eine unerwartet da, greift die Notbremse)
        private static bool Oben(Form f)
        {
            // True only while this evaluation form is the last visible form in
            // Application.OpenForms.
            return f is formAuswertung && Application.OpenForms.Cast<Form>().Last(o => o.Visible) == f;
        }

        // Die Eingabe in der ersten Zeile des Rasters
        private static void Eingeben(Form f, string spalte, decimal wert)
        {
            ((DataTable)((UltraGrid)f.Controls["ultraGrid1"]).DataSource).Rows[0][spalte] = wert;
        }

        private static void Sql(BackOfficeDatenbank db, string sql, params object[] werte)
        {
            PsqlCommand cmd = new PsqlCommand(sql, db.SqlHandler.con);
            // Every parameter is named p, and the values follow the order of the ? placeholders.
            foreach (object w in werte) cmd.Parameters.AddWithValue("p", w);
            cmd.ExecuteNonQuery();
        }

        private static string[] Abfrage(BackOfficeDatenbank db, string sql)
        {
            DataTable t = new DataTable();
            new PsqlDataAdapter(new PsqlCommand(sql, db.SqlHandler.con)).Fill(t);
            // Each row becomes its values joined by |, for example 10|48.000.
            return t.Rows.Cast<DataRow>().Select(r => string.Join("|", r.ItemArray.Select(Convert.ToString))).ToArray();
        }
    }
}
