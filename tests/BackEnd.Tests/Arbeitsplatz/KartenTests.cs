/*
 * Tests the card maintenance form opened by ShowKarten, together with its duplicate, bon-control
 * and colour dialogs. Karten seeds two cards, MEN with rows in every dependent table and GET with
 * none, so the effect of each action can be read back per table. Each test chains steps on a
 * Maskenbedienung: a step clicks through Klick, which posts the click with BeginInvoke, and the
 * next step's condition waits for the resulting dialog or form state. After ShowKarten returns,
 * each test asserts the resulting rows with SQL and checks that the Notbremse flag stayed false.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using BackEnd.Tests.DorraVo;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using KAKASQL;
using Xunit;
using static BackEnd.Tests.Arbeitsplatz.Hilfen;
using static BackEnd.Tests.DorraVo.Maskenbedienung;

namespace BackEnd.Tests.Arbeitsplatz
{
    // Karten KAKASQL (clsSqlHandler.ShowKarten): Liste, Bearbeiten mit Sperre, Löschen, Duplizieren und die
    // Unterdialoge Bonsteuerung und Farben.
    [Collection("BackOfficeDatenbank")]
    public class KartenTests
    {
        // Karten MEN (mit Gültigkeit 1, Warengruppensteuerung und Bonsteuerung) und GET
        private static BackOfficeDatenbank Karten()
        {
            BackOfficeDatenbank db = Speicher();
            // Table group 5 exists so that MEN's katigr 5 has an entry the group combo can show.
            Sql(db, "INSERT INTO katgsql (tgnr, tgbez) VALUES (5, 'Terrasse')");
            Sql(db, "INSERT INTO kakasql (kakurz, kabez, kazeile2, kalagerkarte, kaekarte, katigr, kagesperrt) VALUES ('MEN', 'Menükarte', 2, 1, 1, 5, 0)");
            Sql(db, "INSERT INTO kakasql (kakurz, kabez, kazeile2, kalagerkarte, kaekarte, katigr, kagesperrt) VALUES ('GET', 'Getränke', 0, 0, 0, 0, 0)");
            // This is the single validity row of MEN. 260101 is read back as 2026-01-01 and 1130
            // as 11:30, weekday value 6, with the article code M.
            Sql(db, "INSERT INTO kakaeksql (kaekkurz, kaekzeilennr, kaekdatv, kaekdatb, kaekwotag, kaekuhrzv, kaekuhrzb, kaekprebene, kaekarkz) VALUES ('MEN', 1, 260101, 261231, 6, 1130, 1400, 2, 'M')");
            Sql(db, "INSERT INTO kakakusql (kakukurz, kakuindex, kakuindexug, kakukurzbez, kakubez, kakubeil) VALUES ('MEN', 1, 0, 'VOR', 'Vorspeisen', '')");
            // The second category row carries 'BEI' in kakubeil; the duplicate test counts it by
            // that value to tell it apart from the VOR row.
            Sql(db, "INSERT INTO kakakusql (kakukurz, kakuindex, kakuindexug, kakukurzbez, kakubez, kakubeil) VALUES ('MEN', 2, 0, 'HAU', 'Hauptspeisen', 'BEI')");
            // Links MEN to workstation 1 with bon control 3; the duplicate test checks that this
            // link is copied.
            Sql(db, "INSERT INTO kakabssql (kabskurz, kabswsnr, kabsnr) VALUES ('MEN', 1, 3)");
            return db;
        }

        /// <summary>
        /// When a query matches no row, ExecuteScalar yields null and Convert.ToInt32 turns that
        /// into 0. A missing row and a zero value therefore look the same here.
        /// </summary>
        private static int Anzahl(BackOfficeDatenbank db, string sql)
        {
            return Convert.ToInt32(Wert(db, sql));
        }

        /// <summary>
        /// Every row is visited and each match is activated, so a card name that is not in the grid
        /// selects nothing.
        /// </summary>
        private static void Waehlen(formKAKASQL f, string kurz)
        {
            foreach (UltraGridRow r in Feld<UltraGrid>(f, "ultraGrid1").Rows)
                if (r.Cells[0].Value.ToString() == kurz) r.Activate();
        }

        [Fact]
        public void Liste_zeigt_die_Karten_und_die_gewählte_mit_ihrer_Gültigkeit()
        {
            using (BackOfficeDatenbank db = Karten())
            using (Maskenbedienung b = new Maskenbedienung())
            {
                string liste = null;
                b.Bei<formKAKASQL>(f =>
                {
                    UltraGrid grid = Feld<UltraGrid>(f, "ultraGrid1");
                    // The expected "GET,MEN,Menükarte" means GET is listed first and the second
                    // column holds the description.
                    liste = grid.Rows[0].Cells[0].Value + "," + grid.Rows[1].Cells[0].Value + "," + grid.Rows[1].Cells[1].Value;
                    // Activating the MEN row loads its header fields and first validity line into
                    // the controls checked below.
                    Waehlen(f, "MEN");
                    Assert.Equal("2", Feld<Control>(f, "xtbZeile2").Text);
                    Assert.True(Feld<UltraCheckEditor>(f, "ucbLager").Checked);
                    Assert.Equal(5, Convert.ToInt32(Feld<UltraComboEditor>(f, "uComboEditorTG").Value));
                    Assert.Equal(new DateTime(2026, 1, 1), Feld<UltraDateTimeEditor>(f, "uDateTimeBeginn1").DateTime.Date);
                    Assert.Equal(6, Convert.ToInt32(Feld<UltraComboEditor>(f, "uceTag_1").Value));
                    Assert.Equal("11:30", Feld<UltraDateTimeEditor>(f, "uDateTimeVon1").DateTime.ToString("HH:mm"));
                    Assert.Equal("M", Feld<Control>(f, "tbKZ1").Text);
                    f.Close();
                });
                db.SqlHandler.ShowKarten(false);
                Assert.False(b.Notbremse);
                Assert.Equal("GET,MEN,Menükarte", liste);
            }
        }

        [Fact]
        public void Bearbeiten_sperrt_die_Karte_und_Speichern_ersetzt_ihre_Gültigkeiten()
        {
            using (BackOfficeDatenbank db = Karten())
            using (Maskenbedienung b = new Maskenbedienung())
            {
                // The value -1 remains if the edit step never ran, so the assertion of 1 also
                // proves that the step ran.
                int sperrenBeimBearbeiten = -1;
                // The next step waits until the save button is enabled, which marks the form as
                // being in edit mode after the deferred click.
                b.Bei<formKAKASQL>(f => { Waehlen(f, "MEN"); Klick(f, "ubtnKarteBearbeiten"); })
                 .Bei<formKAKASQL>(f => Feld<Control>(f, "ubtnKarteSpeichern").Enabled, f =>
                 {
                     // The lock key is 'KA' followed by the card short name, written for this
                     // workstation while editing is open.
                     sperrenBeimBearbeiten = Anzahl(db, "SELECT COUNT(*) FROM kalocksql WHERE locksqlkey = 'KAMEN' AND locksqlwsnr = " + db.WSNR);
                     Feld<Control>(f, "xtbZeile2").Text = "3";
                     Feld<UltraCheckEditor>(f, "ucbLager").Checked = false;
                     // A date in the second validity line is stored as 260701, following the same
                     // yyMMdd form as the seeded row.
                     Feld<UltraDateTimeEditor>(f, "uDateTimeBeginn2").Value = new DateTime(2026, 7, 1);
                     Feld<Control>(f, "tbKZ2").Text = "S";
                     // The last step waits for the save button to become disabled again, so it
                     // closes the form only after the save has finished.
                     Klick(f, "ubtnKarteSpeichern");
                 })
                 .Bei<formKAKASQL>(f => !Feld<Control>(f, "ubtnKarteSpeichern").Enabled, f => f.Close());
                db.SqlHandler.ShowKarten(false);
                Assert.False(b.Notbremse);
                Assert.Equal(1, sperrenBeimBearbeiten);
                // An empty kalocksql shows that saving released the edit lock.
                Assert.Equal(0, Anzahl(db, "SELECT COUNT(*) FROM kalocksql"));
                // The row matches only if the lager flag was cleared and the group stayed 5;
                // otherwise Anzahl returns 0 instead of 3.
                Assert.Equal(3, Anzahl(db, "SELECT kazeile2 FROM kakasql WHERE kakurz = 'MEN' AND kalagerkarte = 0 AND katigr = 5"));
                Assert.Equal("1:260101:M 2:260701:S", string.Join(" ", new[] { 1, 2 }.Select(i =>
                    i + ":" + Wert(db, "SELECT kaekdatv FROM kakaeksql WHERE kaekkurz = 'MEN' AND kaekzeilennr = " + i) + ":" +
                    Wert(db, "SELECT RTRIM(kaekarkz) FROM kakaeksql WHERE kaekkurz = 'MEN' AND kaekzeilennr = " + i))));
            }
        }

        [Fact]
        public void Löschen_entfernt_die_Karte_aus_allen_vier_Tabellen()
        {
            using (BackOfficeDatenbank db = Karten())
            using (Maskenbedienung b = new Maskenbedienung())
            {
                // Antwort answers the confirmation whose text contains "Karte MEN löschen?" with
                // the button labelled Yes, ignoring ampersands in the label.
                b.Bei<formKAKASQL>(f => { Waehlen(f, "MEN"); Klick(f, "ubtnKarteLoeschen"); })
                 .Antwort("Karte MEN löschen?", "Yes")
                 .Bei<formKAKASQL>(f => f.Close());
                db.SqlHandler.ShowKarten(false);
                Assert.False(b.Notbremse);
                Assert.Equal("GET", Wert(db, "SELECT RTRIM(kakurz) FROM kakasql"));
                // All rows in the validity, category and bon-control tables belonged to MEN. A sum
                // of zero, together with an empty lock table, covers all four tables in one query.
                Assert.Equal(0, Anzahl(db, "SELECT (SELECT COUNT(*) FROM kakaeksql) + (SELECT COUNT(*) FROM kakakusql) + (SELECT COUNT(*) FROM kakabssql) + (SELECT COUNT(*) FROM kalocksql)"));
            }
        }

        [Fact]
        public void Duplizieren_legt_die_neue_Karte_mit_allen_Zeilen_an()
        {
            using (BackOfficeDatenbank db = Karten())
            using (Maskenbedienung b = new Maskenbedienung())
            {
                // The deferred menu click opens the duplicate dialog, and the next step fills it
                // in.
                b.Bei<formKAKASQL>(f => { Waehlen(f, "MEN"); Klick(f, "karteDuplizierenToolStripMenuItem"); })
                 .Bei<formKAKASQLneu>(f =>
                 {
                     Feld<Control>(f, "xtbKurzbez").Text = "ABD";
                     Feld<Control>(f, "tbBezeichnung").Text = "Abendkarte";
                     Feld<Button>(f, "ubtnOK").PerformClick();
                 })
                 .Bei<formKAKASQL>(f => f.Close());
                db.SqlHandler.ShowKarten(false);
                Assert.False(b.Notbremse);
                // The copy keeps MEN's lager flag 1 and table group 5 under the new short name and
                // description.
                Assert.Equal("Abendkarte", Wert(db, "SELECT RTRIM(kabez) FROM kakasql WHERE kakurz = 'ABD' AND kalagerkarte = 1 AND katigr = 5"));
                Assert.Equal(1, Anzahl(db, "SELECT COUNT(*) FROM kakaeksql WHERE kaekkurz = 'ABD' AND kaekdatv = 260101 AND kaekarkz = 'M'"));
                // The VOR row and the BEI row are separate rows, so a count of 2 means both
                // category rows were copied.
                Assert.Equal(2, Anzahl(db, "SELECT COUNT(*) FROM kakakusql WHERE kakukurz = 'ABD' AND (kakukurzbez = 'VOR' OR kakubeil = 'BEI')"));
                // Anzahl reads the bon-control number itself here; 3 is the value MEN's link
                // carried.
                Assert.Equal(3, Anzahl(db, "SELECT kabsnr FROM kakabssql WHERE kabskurz = 'ABD' AND kabswsnr = 1"));
                // The source card still has both of its category rows, so the copy did not move
                // them.
                Assert.Equal(2, Anzahl(db, "SELECT COUNT(*) FROM kakakusql WHERE kakukurz = 'MEN'"));
            }
        }

        [Fact]
        public void Bonsteuerung_speichert_und_löscht_die_Verknüpfung()
        {
            using (BackOfficeDatenbank db = Karten())
            using (Maskenbedienung b = new Maskenbedienung())
            {
                int nachSpeichern = -1;
                // No card is selected first; the link dialog takes its card from the xtbKarte
                // field.
                b.Bei<formKAKASQL>(f => Klick(f, "verknuepfungKarteUndBonsteuerungToolStripMenuItem"))
                 .Bei<formKAKASQLbs>(f =>
                 {
                     Feld<Control>(f, "xtbKarte").Text = "GET";
                     Feld<Control>(f, "xtbArbeitsplatz").Text = "2";
                     Feld<Control>(f, "xtbBonsteuerung").Text = "4";
                     Feld<Button>(f, "ubtnSpeichern").PerformClick();
                     // The new link is read right after the direct click, before the same step
                     // deletes it again.
                     nachSpeichern = Anzahl(db, "SELECT kabsnr FROM kakabssql WHERE kabskurz = 'GET' AND kabswsnr = 2");
                     // After the delete, only the MEN link remains, which shows that grid row 0
                     // was the new GET link.
                     Feld<UltraGrid>(f, "ultraGrid1").Rows[0].Activate();
                     Feld<Button>(f, "ubtnLoeschen").PerformClick();
                     f.Close();
                 })
                 .Bei<formKAKASQL>(f => f.Close());
                db.SqlHandler.ShowKarten(false);
                Assert.False(b.Notbremse);
                Assert.Equal(4, nachSpeichern);
                Assert.Equal("MEN", Wert(db, "SELECT RTRIM(kabskurz) FROM kakabssql"));
            }
        }

        [Fact]
        public void Farben_legen_den_Satz_an_und_ändern_ihn_danach()
        {
            using (BackOfficeDatenbank db = Karten())
            using (Maskenbedienung b = new Maskenbedienung())
            {
                // faerben ticks a colour radio button and calls the private tb_Click through
                // reflection, passing the given text box as sender. It then closes the dialog with
                // a deferred click.
                Action<formKAKASQLfarben, string, string> faerben = (f, farbe, feld) =>
                {
                    Feld<RadioButton>(f, farbe).Checked = true;
                    // If tb_Click is renamed, GetMethod returns null and the Invoke call throws.
                    f.GetType().GetMethod("tb_Click", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(f, new object[] { Feld<TextBox>(f, feld), EventArgs.Empty });
                    Klick(f, "uBtnSchliessen");
                };
                // zu becomes true once no colour dialog is open, so the next step only acts on the
                // main form after the dialog has closed.
                Func<formKAKASQL, bool> zu = f => !Application.OpenForms.OfType<formKAKASQLfarben>().Any();
                Color geladen = Color.Empty;
                // The colour dialog is opened twice. The first pass colours tbUgA and closes. The
                // second pass reads back the loaded tbUgA colour, then colours tbKarten and
                // closes.
                b.Bei<formKAKASQL>(f => Klick(f, "farbenToolStripMenuItem"))
                 .Bei<formKAKASQLfarben>(f => faerben(f, "rbRed", "tbUgA"))
                 .Bei(zu, f => Klick(f, "farbenToolStripMenuItem"))
                 .Bei<formKAKASQLfarben>(f => { geladen = Feld<TextBox>(f, "tbUgA").BackColor; faerben(f, "rbBlue", "tbKarten"); })
                 .Bei(zu, f => f.Close());
                db.SqlHandler.ShowKarten(false);
                Assert.False(b.Notbremse);
                // Choosing red in the first session shows up as DarkRed when the dialog loads
                // again.
                Assert.Equal(Color.DarkRed, geladen);
                // Exactly one row with id 1 shows that the second session updated the row created
                // by the first. The values stored by both sessions are present, and untergruppe_b
                // is untouched.
                Assert.Equal("1 6 1 0", Wert(db, "SELECT COUNT(*) || ' ' || MAX(untergruppe_a) || ' ' || MAX(karten) || ' ' || MAX(untergruppe_b) FROM kakasqlfarben WHERE id = 1"));
            }
        }

        [Fact]
        public void Bearbeiten_wird_abgewiesen_solange_ein_anderer_Arbeitsplatz_die_Karte_oder_alle_sperrt()
        {
            using (BackOfficeDatenbank db = Karten())
            using (Maskenbedienung b = new Maskenbedienung())
            // Arbeitsplatz 002 läuft (hält seine Startdatei offen) und sperrt die Karte MEN
            using (new FileStream(Path.Combine(db.Ordner, "PRSTART002.BEW"), FileMode.Create, FileAccess.ReadWrite, FileShare.None))
            {
                // A lock row for MEN held by workstation 2, recorded with this machine's name in
                // upper case.
                Sql(db, "INSERT INTO kalocksql (locksqlkey, locksqlwsnr, locksqlwsname, locksqlhostname) VALUES ('KAMEN', 2, 'Kasse 2', '" + SystemInformation.ComputerName.ToUpper() + "')");
                bool[] bearbeitbar = new bool[2];
                b.Bei<formKAKASQL>(f => { Waehlen(f, "MEN"); Klick(f, "ubtnKarteBearbeiten"); })
                 .Antwort("Sperre Karte MEN durch folgenden Arbeitsplatz: 002", "Cancel")
                 .Bei<formKAKASQL>(f =>
                 {
                     // groupBoxKarte stays disabled when editing was refused.
                     bearbeitbar[0] = Feld<Control>(f, "groupBoxKarte").Enabled;
                     // Changing the key to KAGESAMT turns the foreign lock into a lock on all
                     // cards, so the second attempt hits the other message.
                     Sql(db, "UPDATE kalocksql SET locksqlkey = 'KAGESAMT'");
                     Klick(f, "ubtnKarteBearbeiten");
                 })
                 .Antwort("Karte GESAMT ist an folgendem Arbeitsplatz gesperrt: 002", "Cancel")
                 .Bei<formKAKASQL>(f => { bearbeitbar[1] = Feld<Control>(f, "groupBoxKarte").Enabled; f.Close(); });
                db.SqlHandler.ShowKarten(false);
                Assert.False(b.Notbremse);
                Assert.Equal(new[] { false, false }, bearbeitbar);
                // The foreign lock row is still present for workstation 2, so neither refused
                // attempt removed it.
                Assert.Equal(2, Anzahl(db, "SELECT locksqlwsnr FROM kalocksql"));
            }
        }

        [Fact]
        public void Duplizieren_ohne_Kurzbezeichnung_bleibt_im_Dialog_und_kopiert_nichts()
        {
            using (BackOfficeDatenbank db = Karten())
            using (Maskenbedienung b = new Maskenbedienung())
            {
                bool offen = false;
                b.Bei<formKAKASQL>(f => { Waehlen(f, "MEN"); Klick(f, "karteDuplizierenToolStripMenuItem"); })
                 .Bei<formKAKASQLneu>(f => Klick(f, "ubtnOK"))
                 .Meldung("Bitte Kurzbezeichnung eingeben")
                 .Bei<formKAKASQLneu>(f => { offen = f.Visible; Feld<Button>(f, "ubtnAbbrechen").PerformClick(); })
                 .Bei<formKAKASQL>(f => f.Close());
                db.SqlHandler.ShowKarten(false);
                Assert.False(b.Notbremse);
                Assert.True(offen);
                // The card count is unchanged at two.
                Assert.Equal(2, Anzahl(db, "SELECT COUNT(*) FROM kakasql"));
            }
        }

        [Fact]
        public void Duplizieren_auf_eine_vorhandene_Karte_nimmt_alles_zurück()
        {
            using (BackOfficeDatenbank db = Karten())
            using (Maskenbedienung b = new Maskenbedienung())
            {
                // GET gets its own validity row so that the test can see whether the failed copy
                // disturbed it.
                Sql(db, "INSERT INTO kakaeksql (kaekkurz, kaekzeilennr, kaekdatv, kaekdatb, kaekwotag, kaekuhrzv, kaekuhrzb, kaekprebene, kaekarkz) VALUES ('GET', 1, 260301, 260331, 0, 0, 0, 1, 'G')");
                b.Bei<formKAKASQL>(f => { Waehlen(f, "MEN"); Klick(f, "karteDuplizierenToolStripMenuItem"); })
                 .Bei<formKAKASQLneu>(f =>
                 {
                     // GET already exists, so the duplicate's insert is expected to fail and show
                     // a PsqlException message.
                     Feld<Control>(f, "xtbKurzbez").Text = "GET";
                     Feld<Control>(f, "tbBezeichnung").Text = "Kopie";
                     Feld<Button>(f, "ubtnOK").PerformClick();
                 })
                 .Meldung("PsqlException")
                 .Bei<formKAKASQL>(f => f.Close());
                db.SqlHandler.ShowKarten(false);
                Assert.False(b.Notbremse);
                // GET keeps its description, its own validity row with code G, and no category
                // rows from MEN.
                Assert.Equal("Getränke", Wert(db, "SELECT RTRIM(kabez) FROM kakasql WHERE kakurz = 'GET'"));
                Assert.Equal("G", Wert(db, "SELECT RTRIM(kaekarkz) FROM kakaeksql WHERE kaekkurz = 'GET'"));
                Assert.Equal(0, Anzahl(db, "SELECT COUNT(*) FROM kakakusql WHERE kakukurz = 'GET'"));
            }
        }
    }
}
