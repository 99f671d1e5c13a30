/*
 * Drives the chip-details mask through scripted user steps against a freshly built database,
 * covering range copy and range delete. Each test creates the database with Datenbank, seeds chips
 * with Chip, and then chains the dialog steps on a Maskenbedienung. The last step of each chain
 * closes formKACDSQL, and ShowChipdetails is called only after the chain is built. The outcome is
 * then read back with SQL through Wert. The lock tests also hold PRSTART002.BEW open and insert a
 * kalocksql row for workstation 2.
 */
using System;
using System.IO;
using System.Windows.Forms;
using BackEnd.Tests.DorraVo;
using Infragistics.Win.UltraWinGrid;
using KACDSQL;
using Xunit;
using static BackEnd.Tests.Stammdaten.Zugriff;
using static BackEnd.Tests.DorraVo.Maskenbedienung;

namespace BackEnd.Tests.Stammdaten
{
    // KACDSQL: die Chipliste aus clsSqlHandler.ShowChipdetails, Chips über einen Bereich
    // kopieren und löschen, auf einer frischen Datenbank.
    public class ChipdetailsTests
    {
        /// <summary>
        /// Builds a new database with one firm row in kafasql and workstation 1 in kafapsql, then
        /// assigns a bare Form that is never shown as FormHauptmaske before any mask is opened.
        /// </summary>
        private static BackOfficeDatenbank Datenbank()
        {
            BackOfficeDatenbank db = new BackOfficeDatenbank();
            Ausfuehren(db.SqlHandler.con, "INSERT INTO kafasql (fakey, fadatum) VALUES ('FA', 260101)");
            Ausfuehren(db.SqlHandler.con, "INSERT INTO kafapsql (fapwsnr, fapbez) VALUES (1, 'Kasse 1')");
            db.SqlHandler.FormHauptmaske = new Form();
            return db;
        }

        // Chip mit Guthaben und zwei Arbeitsdatensätzen, wie die Kasse ihn schreibt
        private static void Chip(BackOfficeDatenbank db, long nr, decimal saldo)
        {
            Ausfuehren(db.SqlHandler.con, "INSERT INTO kacdsql (cdnr, cdname, cdsaldo, cdpersonalnr) VALUES (?, 'Gast', ?, '')", nr, saldo);
            for (int z = 1; z <= 2; z++)
                Ausfuehren(db.SqlHandler.con, "INSERT INTO kacdarsql (cdarnr, cdarzeilennr, cdarmenge) VALUES (?, ?, ?)", nr, z, z * 10);
        }

        /// <summary>
        /// Passes the handler's own connection and the positional parameters to Zugriff.Wert.
        /// Callers convert the returned object themselves, with Convert.ToDecimal or ToInt32, or
        /// compare it to a string.
        /// </summary>
        private static object Wert(BackOfficeDatenbank db, string sql, params object[] werte)
        {
            return Zugriff.Wert(db.SqlHandler.con, sql, werte);
        }

        /// <summary>
        /// Fills the from/to text boxes with the plain ToString of the two numbers and then clicks
        /// the named button, so the same helper serves both the copy and the delete dialog.
        /// </summary>
        private static void Bereich(Form f, long von, long bis, string knopf)
        {
            Feld<TextBox>(f, "xtbChipVon").Text = von.ToString();
            Feld<TextBox>(f, "xtbChipBis").Text = bis.ToString();
            Klick(f, knopf);
        }

        /// <summary>
        /// Activates a row by its index in ultraGrid1, which makes it the row the following button
        /// click acts on.
        /// </summary>
        private static void Zeile(formKACDSQL f, int index)
        {
            Feld<UltraGrid>(f, "ultraGrid1").Rows[index].Activate();
        }

        [Fact]
        public void Kopieren_ueber_einen_Bereich_legt_neue_Chips_an_und_ueberspringt_vorhandene()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Chip(db, 1000, 50);
                Chip(db, 2002, 7);
                // Copies the first grid row into 2001..2003. Chip 2002 already exists, so only
                // 2001 and 2003 are inserted, which gives the expected text "2 Datensätze
                // eingefügt / 1 Datensatz übersprungen".
                bedienung.Bei<formKACDSQL>(f => { Zeile(f, 0); Klick(f, "ubtnKopieren"); })
                    .Bei<formKACDSQLkopieren>(f => Bereich(f, 2001, 2003, "ubtnOK"))
                    .Meldung("2 Datensätze eingefügt\n1 Datensatz übersprungen")
                    .Oben<formKACDSQLkopieren>(f => f.Close())
                    .Oben<formKACDSQL>(f => f.Close());
                db.SqlHandler.ShowChipdetails(false, 0);

                Assert.False(bedienung.Notbremse);
                Assert.Equal(0m, Convert.ToDecimal(Wert(db, "SELECT SUM(cdsaldo) FROM kacdsql WHERE cdnr IN (2001, 2003)")));
                Assert.Equal(2, Convert.ToInt32(Wert(db, "SELECT SUM(cdexportmarketing) FROM kacdsql WHERE cdnr IN (2001, 2003)")));
                Assert.Equal(20, Convert.ToInt32(Wert(db, "SELECT cdarmenge FROM kacdarsql WHERE cdarnr = 2003 AND cdarzeilennr = 2")));
                Assert.Equal(7m, Convert.ToDecimal(Wert(db, "SELECT cdsaldo FROM kacdsql WHERE cdnr = 2002")));
                Assert.Equal(0, Convert.ToInt32(Wert(db, "SELECT COUNT(*) FROM kalocksql")));
            }
        }

        [Fact]
        public void Kopieren_eines_an_einem_anderen_Arbeitsplatz_gesperrten_Chips_unterbleibt()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            using (new FileStream(Path.Combine(db.Ordner, "PRSTART002.BEW"), FileMode.Create, FileAccess.ReadWrite, FileShare.None))
            {
                Chip(db, 1000, 50);
                // Locks chip 1000 for workstation 2 on this machine's upper-cased host name. The
                // key is "CD" plus the number left-padded with zeros to 18 digits, so 1000 gives
                // "CD000000000000001000". The file PRSTART002.BEW is held open without sharing for
                // the whole block.
                Ausfuehren(db.SqlHandler.con, "INSERT INTO kalocksql (locksqlkey, locksqlwsnr, locksqlwsname, locksqlhostname) VALUES (?, 2, 'Kasse 2', ?)",
                    "CD" + "1000".PadLeft(18, '0'), SystemInformation.ComputerName.ToUpper());
                // The lock prompt is answered with Cancel, so no copy is made and kacdsql still
                // holds only chip 1000.
                bedienung.Bei<formKACDSQL>(f => { Zeile(f, 0); Klick(f, "ubtnKopieren"); })
                    .Bei<formKACDSQLkopieren>(f => Bereich(f, 2001, 2003, "ubtnOK"))
                    .Antwort("Sperre Chip 1000", DialogResult.Cancel)
                    .Oben<formKACDSQLkopieren>(f => f.Close())
                    .Oben<formKACDSQL>(f => f.Close());
                db.SqlHandler.ShowChipdetails(false, 0);

                Assert.False(bedienung.Notbremse);
                Assert.Equal(1, Convert.ToInt32(Wert(db, "SELECT COUNT(*) FROM kacdsql")));
            }
        }

        [Fact]
        public void Loeschen_ueber_einen_Bereich_entfernt_Chips_mit_Arbeitsdaten()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Chip(db, 2001, 1);
                Chip(db, 2002, 2);
                Chip(db, 2003, 3);
                string ergebnis = null;
                // Deletes the range 2001..2002 out of three chips. After the confirmation, the
                // result label is read before the dialog's delete button is clicked once more.
                bedienung.Bei<formKACDSQL>(f => Klick(f, "ubtnLoeschen"))
                    .Bei<formKACDSQLcdloeschen>(f => Bereich(f, 2001, 2002, "ubtnLoeschen"))
                    .Meldung("Chipdetails wirklich löschen?")
                    .Oben<formKACDSQLcdloeschen>(f => { ergebnis = Feld<Control>(f, "ulblLoeschen").Text; Klick(f, "ubtnLoeschen"); })
                    .Oben<formKACDSQL>(f => f.Close());
                db.SqlHandler.ShowChipdetails(false, 0);

                Assert.False(bedienung.Notbremse);
                // Both selected chips are gone together with their work rows. Only chip 2003
                // remains, with its two lines.
                Assert.Equal("2 von 2 ausgewählten Datensätzen gelöscht.", ergebnis);
                Assert.Equal(2003, Convert.ToInt64(Wert(db, "SELECT cdnr FROM kacdsql")));
                Assert.Equal(2, Convert.ToInt32(Wert(db, "SELECT COUNT(*) FROM kacdarsql")));
            }
        }

        [Fact]
        public void Loeschen_verlangt_eine_gueltige_Obergrenze_und_uebergeht_gesperrte_Chips()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            using (new FileStream(Path.Combine(db.Ordner, "PRSTART002.BEW"), FileMode.Create, FileAccess.ReadWrite, FileShare.None))
            {
                Chip(db, 2001, 1);
                Chip(db, 2002, 2);
                Ausfuehren(db.SqlHandler.con, "INSERT INTO kalocksql (locksqlkey, locksqlwsnr, locksqlwsname, locksqlhostname) VALUES (?, 2, 'Kasse 2', ?)",
                    "CD" + "2001".PadLeft(18, '0'), SystemInformation.ComputerName.ToUpper());
                string ergebnis = null;
                // The first attempt passes a to-value below the from-value, and the chain expects
                // no prompt before the second attempt with 2001..2002. Locked chip 2001 is then
                // answered with Ignore.
                bedienung.Bei<formKACDSQL>(f => Klick(f, "ubtnLoeschen"))
                    // bis kleiner von: nichts geschieht, keine Rückfrage
                    .Bei<formKACDSQLcdloeschen>(f => Bereich(f, 2002, 2001, "ubtnLoeschen"))
                    .Oben<formKACDSQLcdloeschen>(f => Bereich(f, 2001, 2002, "ubtnLoeschen"))
                    .Meldung("Chipdetails wirklich löschen?")
                    .Antwort("Chip 2001 ist gesperrt!", DialogResult.Ignore)
                    .Oben<formKACDSQLcdloeschen>(f => { ergebnis = Feld<Control>(f, "ulblLoeschen").Text; f.Close(); })
                    .Oben<formKACDSQL>(f => f.Close());
                db.SqlHandler.ShowChipdetails(false, 0);

                Assert.False(bedienung.Notbremse);
                // Ignore skips the locked chip: 1 of 2 is deleted, and 2001 is the chip that
                // remains.
                Assert.Equal("1 von 2 ausgewählten Datensätzen gelöscht.\n1 Datensatz übersprungen.", ergebnis);
                Assert.Equal(2001, Convert.ToInt64(Wert(db, "SELECT cdnr FROM kacdsql")));
            }
        }
    }
}
