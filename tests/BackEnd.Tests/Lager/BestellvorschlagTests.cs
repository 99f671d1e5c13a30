/*
 * Tests the order-proposal report. Each test seeds a company row and stock rows for bottled
 * articles, then opens the proposal dialog through the SQL handler. Scripted form steps choose
 * printer output and press the output button, and the test reads back what was printed into a
 * folder under the database folder. The helpers share that folder through the STIMULSOFT_AUSGABE
 * environment variable, which Ausgabe sets before the dialog opens and clears afterwards.
 * Assertions find the header row and look columns up by name, so the column order of the print
 * does not matter.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using BackEnd.Tests.DorraVo;
using KAWEBVSQL;
using Pervasive.Data.SqlClient;
using Xunit;
using static BackEnd.Tests.DorraVo.Maskenbedienung;

namespace BackEnd.Tests.Lager
{
    // Bestellvorschlag KAWEBVSQL (clsSqlHandler.ShowLagerBestellvorschlag): Einkaufsartikel unter dem
    // Mindestbestand mit der Menge bis zum Sollbestand, gedruckt über Reports\DA4_Bestellvorschlag.mrt.
    public class BestellvorschlagTests
    {
        [Fact]
        public void Bestellvorschlag_druckt_die_Artikel_unter_dem_Mindestbestand()
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            {
                Sql(db, "INSERT INTO kafasql (fakey, faname, fadatum) VALUES ('FA', 'Gasthof Linde', 260105)");
                // 0,5-l-Flaschen: 1000 ml Bestand, Mindestbestand 2000, Sollbestand 6000 -> 10 Flaschen
                Artikel(db, 1, "Weisswein", 1000, 2000, 6000);
                // über dem Mindestbestand: kein Vorschlag
                Artikel(db, 2, "Rotwein", 3000, 2000, 6000);

                // No message is expected here, so Ausgabe clicks the output button directly inside
                // the form step.
                string ausgabe = Ausgabe(db, null);

                // The header row is found by its first column name, and a cell is matched to its
                // column by header index. Single fails if the article shows up on more than one
                // line.
                string[] kopf = Spalten(ausgabe.Split('\n').First(z => z.StartsWith("LieferantNr")));
                string[] zeile = Spalten(ausgabe.Split('\n').Single(z => z.Contains("Weisswein")));
                Assert.Equal("10", zeile[Array.IndexOf(kopf, "Bestellmenge")]);
                Assert.DoesNotContain("Rotwein", ausgabe);
            }
        }

        [Fact]
        public void Ueberschritte_eine_Einheit_den_Sollbestand_gibt_es_keinen_Vorschlag()
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            {
                Sql(db, "INSERT INTO kafasql (fakey, faname, fadatum) VALUES ('FA', 'Gasthof Linde', 260105)");
                // unter dem Mindestbestand, doch 1000 + 500 ml lägen über dem Sollbestand 1200
                Artikel(db, 1, "Weisswein", 1000, 1100, 1200);

                // The expected message is confirmed and nothing is printed, so the output folder
                // never appears and Ausgabe returns the empty string.
                Assert.Equal(string.Empty, Ausgabe(db, "Keine Daten mit den gewählten Filterkriterien"));
            }
        }

        // Druckt den Vorschlag (Lager 0, alle Lieferanten) und gibt die Druckausgabe zurück; eine
        // erwartete Meldung wird bestätigt.
        private static string Ausgabe(BackOfficeDatenbank db, string meldung)
        {
            string ordner = Path.Combine(db.Ordner, "Ausgabe");
            // Set before the dialog opens so the print lands under this database's folder. The
            // finally block clears it so later tests do not write there.
            Environment.SetEnvironmentVariable("STIMULSOFT_AUSGABE", ordner);
            try
            {
                db.SqlHandler.FormHauptmaske = new Form();
                using (Maskenbedienung bedienung = new Maskenbedienung())
                {
                    // Eine Meldung während eines Schritts bedient die Maskenbedienung unter Mono nicht
                    // (der Timer tickt nicht, solange sein Schritt läuft): dann klickt die Nachrichtenschleife.
                    bedienung.Bei<formKAWEBVSQL>(f =>
                    {
                        // Printer output is chosen so that the print ends up as a file in the
                        // output folder that Ausgabe reads.
                        Feld<RadioButton>(f, "rbAusgabeDrucker").Checked = true;
                        if (meldung == null) Feld<Button>(f, "btnAusgabe").PerformClick();
                        else f.BeginInvoke(Feld<Button>(f, "btnAusgabe").PerformClick);
                    });
                    // Steps are registered in the order the windows appear: the dialog step, then
                    // the expected message, then the step that closes the dialog.
                    if (meldung != null) bedienung.Meldung(meldung);
                    bedienung.Bei<formKAWEBVSQL>(f => f.Close());
                    // Runs the dialog while the registered steps act on it. Notbremse must stay
                    // false, as it does when no unexpected message turned up.
                    db.SqlHandler.ShowLagerBestellvorschlag(false);
                    Assert.False(bedienung.Notbremse);
                }
                // Every file in the folder is concatenated into one string. A missing folder means
                // nothing was printed, which gives the empty string.
                return Directory.Exists(ordner) ? string.Concat(Directory.GetFiles(ordner).Select(File.ReadAllText)) : string.Empty;
            }
            finally
            {
                Environment.SetEnvironmentVariable("STIMULSOFT_AUSGABE", null);
            }
        }

        private static void Artikel(BackOfficeDatenbank db, int nr, string bez, double bestand, double mind, double soll)
        {
            // arinhalt 0.5 with unit L makes one bottle 500 ml, the unit of the stock figures.
            // Example: 6000 - 1000 = 5000 ml is 10 bottles.
            Sql(db, "INSERT INTO kaarsql (arnr, arbez, arinhalt, areinheit, areinheitoffen, areinkauf) VALUES (?, ?, 0.5, 'L', 'CL', 1)", nr, bez);
            // The stock row is for store 0, the store the proposal is printed for.
            Sql(db, "INSERT INTO kaarlasql (arlanr, arlalagernr, arlabestinkle, arlamindinkle, arlasollinkle, arlaeinheitengebinde) VALUES (?, 0, ?, ?, ?, 0)", nr, bestand, mind, soll);
        }

        private static void Sql(BackOfficeDatenbank db, string sql, params object[] werte)
        {
            PsqlCommand cmd = new PsqlCommand(sql, db.SqlHandler.con);
            // Parameters are named p0, p1 and so on from the current count, and they fill the ?
            // placeholders in order.
            foreach (object w in werte) cmd.Parameters.Add(new PsqlParameter("p" + cmd.Parameters.Count, w));
            cmd.ExecuteNonQuery();
        }

        private static string[] Spalten(string zeile)
        {
            return zeile.Split('|').Select(s => s.Trim()).ToArray();
        }

    }
}
