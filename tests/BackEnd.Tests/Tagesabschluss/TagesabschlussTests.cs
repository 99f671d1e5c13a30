/*
 * Tests the day-end closing dialog (formKAPRTASQL) that clsSqlHandler.ShowAuswTagesabschluss
 * opens, each on a freshly seeded database. Datenbank stores a firm row with cash date 260105 and
 * the payment-list flag set, plus two receipts paid in cash. The Tagesabschluss helper sends
 * report output to a folder, registers steps that press the button and confirm the expected
 * message, runs the dialog and returns the text of every file written. The tests then check that
 * text, the firm's fadatum and the handler's TagesabschlussRueckgabe.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using BackEnd.Tests.DorraVo;
using DorraVo;
using Infragistics.Win.UltraWinGrid;
using KAFAEAGSQL;
using KAPRTASQL;
using Masken.Gemeinsam;
using Pervasive.Data.SqlClient;
using Xunit;
using static BackEnd.Tests.DorraVo.Maskenbedienung;
using static BackEnd.Tests.Stammdaten.Zugriff;

namespace BackEnd.Tests.Tagesabschluss
{
    // Tagesabschluss (clsSqlHandler.ShowAuswTagesabschluss, formKAPRTASQL), wie die Hauptmaske ihn
    // für das Kassendatum aufruft: die Berichte des Tages, danach der Tageswechsel.
    public class TagesabschlussTests
    {
        [Fact]
        public void Tagesabschluss_druckt_die_Zahlungen_und_setzt_das_Kassendatum_weiter()
        {
            using (BackOfficeDatenbank db = Datenbank())
            {
                string ausgabe = Tagesabschluss(db, "Tageswechsel auf 06.01.2026");

                // Zahlungsaufstellung: zwei Barzahlungen des Tages
                string[] zeile = ausgabe.Split('\n').Single(z => z.StartsWith("BA ")).Split('|').Select(s => s.Trim()).ToArray();
                // The two seeded cash payments, 12.5 + 7.5, give a count of 2 and a total of
                // 20.00.
                Assert.Equal(new[] { "BA", "Bargeld", "EUR", "2", "20.00" }, zeile);
                // fadatum is stored as YYMMDD, so the closing moves it from 260105 to 260106.
                Assert.Equal(260106, Convert.ToInt32(new PsqlCommand("SELECT fadatum FROM kafasql WHERE fakey = 'FA'", db.SqlHandler.con).ExecuteScalar()));
                Assert.Equal(clsSqlHandler.TA_Rueck.KeineAktion, db.SqlHandler.TagesabschlussRueckgabe);
            }
        }

        [Fact]
        public void In_den_Allgemeinen_Einstellungen_eingeschaltet_druckt_der_Tagesabschluss_die_Zahlungen()
        {
            using (BackOfficeDatenbank db = Datenbank())
            {
                // Clears the flag that Datenbank sets, so a BA row can only appear if the settings
                // dialog below switches it back on.
                Sql(db, "UPDATE kafasql SET fatatagesabdrucken = 0");
                db.SqlHandler.FormHauptmaske = new Form();
                using (Maskenbedienung bedienung = new Maskenbedienung().Bei<formKAFAEAGSQL>(f => { Feld<UltraGrid>(f, "ultraGrid1").Rows[0].Activate(); Klick(f, "uBtnAendern"); })
                    .Bei<StammdatenDetails>(f =>
                    {
                        // Relies on each check box following its label in the panel's Controls
                        // order: the check box for "TAZahlungsaufstellung" is taken from the index
                        // just after that label.
                        Control[] felder = Feld<Panel>(f, "pnlFelder").Controls.Cast<Control>().ToArray();
                        ((CheckBox)felder[Array.FindIndex(felder, c => c.Text == "TAZahlungsaufstellung") + 1]).Checked = true;
                        Klick(f, "uBtnSpeichern");
                    })
                    .Oben<formKAFAEAGSQL>(f => f.Close()))
                {
                    // Returns once the registered steps have saved the details and closed the list
                    // form.
                    db.SqlHandler.ShowEinstAllg(false);
                    Assert.False(bedienung.Notbremse);
                }

                string ausgabe = Tagesabschluss(db, "Tageswechsel auf 06.01.2026");

                // A row beginning with "BA " after a line break shows that the payment list was
                // printed.
                Assert.Contains("\nBA ", ausgabe);
            }
        }

        [Fact]
        public void Offene_Tische_verhindern_den_Tagesabschluss()
        {
            using (BackOfficeDatenbank db = Datenbank())
            {
                // One row in kaketisql (table 12, amount 18.5) is enough to make the closing
                // report open tables.
                Sql(db, "INSERT INTO kaketisql (ketisqlke, ketisqltinr, ketisqlsutisch) VALUES (7, 12, 18.5)");

                string ausgabe = Tagesabschluss(db, "Es sind noch Tische offen");

                // Der Aufrufer rechnet die Tische ab; kein Bericht, das Kassendatum bleibt
                Assert.Equal(clsSqlHandler.TA_Rueck.TischeAutomAbrechnen, db.SqlHandler.TagesabschlussRueckgabe);
                // No report is written, so the output folder is either missing or empty, and the
                // helper returns an empty string.
                Assert.Equal(string.Empty, ausgabe);
                Assert.Equal(260105, Convert.ToInt32(new PsqlCommand("SELECT fadatum FROM kafasql WHERE fakey = 'FA'", db.SqlHandler.con).ExecuteScalar()));
            }
        }

        // Kassendatum 05.01.2026, Zahlungsaufstellung im Tagesabschluss, zwei Belege mit Barzahlung
        private static BackOfficeDatenbank Datenbank()
        {
            BackOfficeDatenbank db = new BackOfficeDatenbank();
            // 260105 is the cash date; the last column turns on the payment list in the day-end
            // closing.
            Sql(db, "INSERT INTO kafasql (fakey, faname, fadatum, fatatagesabdrucken) VALUES ('FA', 'Gasthof Linde', 260105, 1)");
            Sql(db, "INSERT INTO kafapsql (fapwsnr, fapbez) VALUES (1, 'Kasse 1')");
            Sql(db, "INSERT INTO kafalwsql (falwkey) VALUES ('FALW')");
            Sql(db, "INSERT INTO kafanrsql (fanrkey) VALUES ('FANR')");
            // BA is the payment type that both receipts use and that the report row is keyed by.
            Sql(db, "INSERT INTO kazasql (zakurz, zabez) VALUES ('BA', 'Bargeld')");
            // The sort columns take betrag.Length, so "12.5" gets 4 and "7.5" gets 3, which gives
            // the two receipts different values.
            foreach (string betrag in new[] { "12.5", "7.5" })
            {
                // The same guid links the receipt row in zenlavio to its payment row in
                // kaprzlqusql.
                string guid = Guid.NewGuid().ToString();
                // Every date column is 260105, the cash date, so both receipts belong to the day
                // being closed.
                Sql(db, "INSERT INTO zenlavio (prguid, prdatum, prsort, prart, prdatum2, prsort2, prart3, prdatum3vorbon, prsort3, prloe, pruebung, prke) VALUES ('"
                    + guid + "', 260105, " + betrag.Length + ", 1, 260105, " + betrag.Length + ", 1, 260105, " + betrag.Length + ", 0, 0, 7)");
                Sql(db, "INSERT INTO kaprzlqusql (przlquguid, przlquzeilennr, przlqubetr, przlquart, przlqufw) VALUES ('" + guid + "', 1, " + betrag + ", 'BA', 'EUR')");
            }
            return db;
        }

        // Öffnet den Tagesabschluss, drückt "Tagesabschluss" und bestätigt die Meldung; gibt die Ausgabe zurück.
        // Der Klick läuft aus der Nachrichtenschleife: während eines Schritts tickt der Timer unter Mono nicht.
        private static string Tagesabschluss(BackOfficeDatenbank db, string meldung)
        {
            string ordner = Path.Combine(db.Ordner, "Ausgabe");
            // The report output is read back from this folder after the dialog has closed.
            Environment.SetEnvironmentVariable("STIMULSOFT_AUSGABE", ordner);
            // clsSqlHandler shows the main form again when its dialog closes, so a plain Form must
            // be set here.
            db.SqlHandler.FormHauptmaske = new Form();
            // btnTagesabschluss is a private field, so it is read by reflection; BeginInvoke lets
            // the step return before the click runs.
            using (Maskenbedienung bedienung = new Maskenbedienung().Bei<formKAPRTASQL>(f =>
                   f.BeginInvoke(((Button)f.GetType().GetField("btnTagesabschluss", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(f)).PerformClick)).Meldung(meldung))
            {
                // The same cash date is passed as both start and end, so only that one day is
                // closed.
                db.SqlHandler.ShowAuswTagesabschluss(false, 9, false, false, false, db.SqlHandler.help.KassendatumYYMMDD, db.SqlHandler.help.KassendatumYYMMDD, true, 1);
                // Reset before the assertion, so a failed check does not leave later tests writing
                // into this folder.
                Environment.SetEnvironmentVariable("STIMULSOFT_AUSGABE", null);
                Assert.False(bedienung.Notbremse);
            }
            // Files are concatenated in the order Directory.GetFiles returns them.
            return Directory.Exists(ordner) ? string.Concat(Directory.GetFiles(ordner).Select(File.ReadAllText)) : string.Empty;
        }

        /// <summary>
        /// Runs a statement without parameters and discards the affected-row count.
        /// </summary>
        private static void Sql(BackOfficeDatenbank db, string sql)
        {
            new PsqlCommand(sql, db.SqlHandler.con).ExecuteNonQuery();
        }
    }
}
