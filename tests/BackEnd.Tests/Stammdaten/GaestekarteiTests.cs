/*
 * Drives the guest file masks through scripted user steps on a fresh database. Covered are
 * creating, editing, printing, renaming, places, take-over into the ordering system and the
 * validation refusals. Each test seeds rows through Datenbank and Gast and builds a chain of
 * dialog steps on a Maskenbedienung. It then calls ShowGaestekartei and checks the tables through
 * Wert. Several tests drop a column in the middle of a dialog to make a save or copy fail, then
 * check that no partial rows remain. Lock tests insert kalocksql rows for workstation 2 and hold
 * PRSTART002.BEW open.
 */
using System;
using System.IO;
using System.Windows.Forms;
using BackEnd.Tests.DorraVo;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinListView;
using KACDSQL;
using KAGASQL;
using StartProgramm;
using Xunit;
using static BackEnd.Tests.Stammdaten.Zugriff;
using static BackEnd.Tests.DorraVo.Maskenbedienung;

namespace BackEnd.Tests.Stammdaten
{
    // KAGASQL: die Gästekartei aus clsSqlHandler.ShowGaestekartei mit Details, Orten, Umbenennen
    // und der Übernahme ins Boniersystem, auf einer frischen Datenbank.
    public class GaestekarteiTests
    {
        // Firmenstamm (Vorgabestaat A, Sammeltische der Kartei ab 500), Arbeitsplatz, ein Staat,
        // eine Warengruppe und ein Motiv, wie die Kasse sie anlegt
        private static BackOfficeDatenbank Datenbank(int sammeltischAb = 500)
        {
            // Builds the database and sets the first group table of the guest file from
            // sammeltischAb. New guests are offered table 500 by default; the Sammeltisch test
            // passes 899 instead. Also seeds state 'A', product group 1 and the single motive
            // 'UR', which the details mask uses as its first list item.
            BackOfficeDatenbank db = new BackOfficeDatenbank();
            Ausfuehren(db.SqlHandler.con, "INSERT INTO kafasql (fakey, fadatum, fastaat, faersterstischkartei) VALUES ('FA', 260101, 'A', ?)", sammeltischAb);
            Ausfuehren(db.SqlHandler.con, "INSERT INTO kafapsql (fapwsnr, fapbez) VALUES (1, 'Kasse 1')");
            Ausfuehren(db.SqlHandler.con, "INSERT INTO kagasqlstaaten (staatid, staat) VALUES ('A', 'Österreich')");
            Ausfuehren(db.SqlHandler.con, "INSERT INTO kawgsql (wgnr, wgbez) VALUES (1, 'Speisen')");
            Ausfuehren(db.SqlHandler.con, "INSERT INTO kagasqlmotive (motivid, motiv) VALUES ('UR', 'Urlaub')");
            db.SqlHandler.FormHauptmaske = new Form();
            return db;
        }

        /// <summary>
        /// Inserts a guest with state 'A', the value '10' in gasqlke, the group table in
        /// gasqltinrka and an optional chip number, which defaults to an empty string.
        /// </summary>
        private static void Gast(BackOfficeDatenbank db, string kurz, string nachname, decimal tisch, string chip = "")
        {
            Ausfuehren(db.SqlHandler.con, "INSERT INTO kagasql (gasqlkurz, gasqlnachname, gasqlstaat, gasqlke, gasqltinrka, gasqlkartennr) VALUES (?, ?, 'A', '10', ?, ?)", kurz, nachname, tisch, chip);
        }

        /// <summary>
        /// Runs a scalar query on the handler's connection with positional parameters. Callers
        /// convert or compare the returned object themselves.
        /// </summary>
        private static object Wert(BackOfficeDatenbank db, string sql, params object[] werte)
        {
            return Zugriff.Wert(db.SqlHandler.con, sql, werte);
        }

        /// <summary>
        /// Activates the grid row at the given index so the next button click acts on it. This
        /// works on any Form that has an ultraGrid1, including the places list and the place
        /// picker.
        /// </summary>
        private static void Zeile(Form f, int index)
        {
            Feld<UltraGrid>(f, "ultraGrid1").Rows[index].Activate();
        }

        [Fact]
        public void Neuer_Gast_mit_Rabatt_Motiv_und_Bemerkung_steht_in_der_Kartei()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                string sammeltisch = null;
                bool chipKnopf = true;
                // The proposed group table and the enabled state of the chip button are read
                // before any field is typed. The new guest then gets 10 percent on product group
                // 1, the first motive checked and a remark.
                bedienung.Bei<formKAGASQL>(f => Klick(f, "ubtnNeu"))
                    .Bei<formKAGASQLdetails>(f =>
                    {
                        sammeltisch = Feld<TextBox>(f, "xtbSammeltisch").Text;
                        chipKnopf = Feld<Button>(f, "btnChipdetails").Enabled;
                        Feld<TextBox>(f, "xtbKurzbez").Text = "MEIER";
                        Feld<TextBox>(f, "tbNachname").Text = "Meier";
                        Feld<UltraComboEditor>(f, "uComboEditorWG1").Value = 1;
                        Feld<TextBox>(f, "xtbRab1").Text = "10";
                        Feld<UltraListView>(f, "ulvMotive").Items[0].CheckState = CheckState.Checked;
                        Feld<UltraTextEditor>(f, "ultraTextEditor1").Text = "Fensterplatz";
                        Klick(f, "uBtnSpeichern");
                    })
                    .Oben<formKAGASQLdetails>(f => f.Close())
                    .Oben<formKAGASQL>(f => f.Close());
                db.SqlHandler.ShowGaestekartei(false, false, 0);

                Assert.False(bedienung.Notbremse);
                // With an empty guest file and a first group table of 500, the proposed table is
                // 500.
                Assert.Equal("500", sammeltisch);
                // ohne Chip-Modul bleiben Chipdetails und Ordercard gesperrt
                Assert.False(chipKnopf);
                // Each part of the guest lands in its own table, all keyed by the short name: the
                // guest row, the rebate per product group, the motive and the remark.
                Assert.Equal("Meier", Wert(db, "SELECT RTRIM(gasqlnachname) FROM kagasql WHERE gasqlkurz = 'MEIER'"));
                Assert.Equal(500, Convert.ToInt32(Wert(db, "SELECT gasqltinrka FROM kagasql WHERE gasqlkurz = 'MEIER'")));
                Assert.Equal(10, Convert.ToInt32(Wert(db, "SELECT garasqlrab FROM kagarasql WHERE garasqlkurz = 'MEIER' AND garasqlrabwg = 1")));
                Assert.Equal("UR", Wert(db, "SELECT RTRIM(gamosqlmotiv) FROM kagamosql WHERE gamosqlkurz = 'MEIER'"));
                Assert.Equal("Fensterplatz", Wert(db, "SELECT RTRIM(gabemsqlbemerkung) FROM kagabemsql WHERE gabemsqlkurz = 'MEIER'"));
            }
        }

        [Fact]
        public void Scheitert_der_Gast_Satz_werden_Rabatt_Motiv_und_Bemerkung_nicht_gespeichert()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                // The fields are filled first, and the birth-date column is dropped just before
                // the save click. The save then fails with a message that contains the column
                // name.
                bedienung.Bei<formKAGASQL>(f => Klick(f, "ubtnNeu"))
                    .Bei<formKAGASQLdetails>(f =>
                    {
                        Eingeben(f, "MEIER", "Meier");
                        Feld<UltraComboEditor>(f, "uComboEditorWG1").Value = 1;
                        Feld<TextBox>(f, "xtbRab1").Text = "10";
                        Feld<UltraListView>(f, "ulvMotive").Items[0].CheckState = CheckState.Checked;
                        Feld<UltraTextEditor>(f, "ultraTextEditor1").Text = "Fensterplatz";
                        // eine ältere Datenbank ohne die Spalte für das Geburtsdatum
                        Ausfuehren(db.SqlHandler.con, "ALTER TABLE kagasql DROP gasqlgeburtsdatum");
                        Klick(f, "uBtnSpeichern");
                    })
                    .Meldung("gasqlgeburtsdatum")
                    .Oben<formKAGASQLdetails>(f => f.Close())
                    .Oben<formKAGASQL>(f => f.Close());
                db.SqlHandler.ShowGaestekartei(false, false, 0);

                // Sums the row counts of all four guest tables. A result of 0 shows that the
                // rebate, motive and remark were not written either once the guest row failed.
                Assert.Equal(0, Convert.ToInt32(Wert(db, "SELECT (SELECT COUNT(*) FROM kagasql) + (SELECT COUNT(*) FROM kagarasql) + (SELECT COUNT(*) FROM kagamosql) + (SELECT COUNT(*) FROM kagabemsql)")));
                Assert.False(bedienung.Notbremse);
            }
        }

        [Fact]
        public void Auf_einer_neuen_Datenbank_wird_der_erste_Gast_mit_einem_Staat_des_Starts_gespeichert()
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                // Uses Grunddaten.Anlegen on an empty database instead of the Datenbank helper, so
                // the states come from that setup and the test can pick state "D".
                Grunddaten.Anlegen(db.SqlHandler, db.WSNR);
                db.SqlHandler.FormHauptmaske = new Form();
                bedienung.Bei<formKAGASQL>(f => Klick(f, "ubtnNeu"))
                    .Bei<formKAGASQLdetails>(f => { Eingeben(f, "MEIER", "Meier"); Feld<UltraComboEditor>(f, "uComboEditorStaat").Value = "D"; Klick(f, "uBtnSpeichern"); })
                    .Oben<formKAGASQLdetails>(f => f.Close())
                    .Oben<formKAGASQL>(f => f.Close());
                db.SqlHandler.ShowGaestekartei(false, false, 0);

                Assert.False(bedienung.Notbremse);
                Assert.Equal("D", Wert(db, "SELECT RTRIM(gasqlstaat) FROM kagasql WHERE gasqlkurz = 'MEIER'"));
            }
        }

        [Fact]
        public void Bearbeiten_sperrt_den_Gast_und_speichert_die_Aenderung()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Gast(db, "MEIER", "Meier", 500);
                object sperreOffen = null, sperreDanach = null;
                bedienung.Bei<formKAGASQL>(f => { Zeile(f, 0); Klick(f, "ubtnBearbeiten"); })
                    .Bei<formKAGASQLdetails>(f =>
                    {
                        // Read while the details mask is still open: the lock key is "GAGA" plus
                        // the short name, here GAGAMEIER, and it belongs to workstation 1. The
                        // count is read again once the details are closed and must have dropped to
                        // 0.
                        sperreOffen = Wert(db, "SELECT locksqlwsnr FROM kalocksql WHERE locksqlkey = 'GAGAMEIER'");
                        Feld<TextBox>(f, "tbNachname").Text = "Maier";
                        Klick(f, "uBtnSpeichern");
                    })
                    .Oben<formKAGASQLdetails>(f => f.Close())
                    .Oben<formKAGASQL>(f => { sperreDanach = Wert(db, "SELECT COUNT(*) FROM kalocksql"); f.Close(); });
                db.SqlHandler.ShowGaestekartei(false, false, 0);

                Assert.False(bedienung.Notbremse);
                Assert.Equal(1, Convert.ToInt32(sperreOffen));
                Assert.Equal(0, Convert.ToInt32(sperreDanach));
                Assert.Equal("Maier", Wert(db, "SELECT RTRIM(gasqlnachname) FROM kagasql WHERE gasqlkurz = 'MEIER'"));
            }
        }

        [Fact]
        public void Ausgabe_der_Details_druckt_den_Gast_ueber_die_Vorlage()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Gast(db, "MEIER", "Meier", 500);
                string ordner = Path.Combine(db.Ordner, "Ausgabe");
                // Points the report output at a folder inside the test database directory. The
                // finally block clears the variable again, even when the mask fails, so later
                // tests do not write there.
                Environment.SetEnvironmentVariable("STIMULSOFT_AUSGABE", ordner);
                try
                {
                    bedienung.Bei<formKAGASQL>(f => { Zeile(f, 0); Klick(f, "ubtnBearbeiten"); })
                        .Bei<formKAGASQLdetails>(f => { Feld<RadioButton>(f, "rbAusgabeDrucker").Checked = true; Klick(f, "ubtnAusgabe"); })
                        .Oben<formKAGASQLdetails>(f => f.Close())
                        .Oben<formKAGASQL>(f => f.Close());
                    db.SqlHandler.ShowGaestekartei(false, false, 0);
                }
                finally { Environment.SetEnvironmentVariable("STIMULSOFT_AUSGABE", null); }

                Assert.False(bedienung.Notbremse);
                // Assert.Single requires exactly one file in the folder. Its text must contain the
                // table name in brackets and the guest's short name.
                string text = File.ReadAllText(Assert.Single(Directory.GetFiles(ordner)));
                Assert.Contains("[kagasql]", text);
                Assert.Contains("MEIER", text);
            }
        }

        [Fact]
        public void Umbenennen_bringt_Gast_Rabatte_Motive_und_Bemerkung_unter_die_neue_Kurzbezeichnung()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Gast(db, "MEIER", "Meier", 500);
                // Adds a rebate, a motive and a remark under MEIER, so the rename has rows in all
                // four tables to carry over.
                Ausfuehren(db.SqlHandler.con, "INSERT INTO kagarasql (garasqlkurz, garasqlzeilennr, garasqlrabwg, garasqlrab) VALUES ('MEIER', 1, 1, 10)");
                Ausfuehren(db.SqlHandler.con, "INSERT INTO kagamosql (gamosqlkurz, gamosqlzeilennr, gamosqlmotiv) VALUES ('MEIER', 1, 'UR')");
                Ausfuehren(db.SqlHandler.con, "INSERT INTO kagabemsql (gabemsqlkurz, gabemsqlbemerkung) VALUES ('MEIER', 'Fensterplatz')");
                bedienung.Bei<formKAGASQL>(f => { Zeile(f, 0); Klick(f, "ubtnUmbenennen"); })
                    .Bei<formKAGASQLkurbezumbenennen>(f => { Feld<TextBox>(f, "tbKurbezNeu").Text = "MAIER"; Klick(f, "uBtnOK"); })
                    .Oben<formKAGASQL>(f => f.Close());
                db.SqlHandler.ShowGaestekartei(false, false, 0);

                Assert.False(bedienung.Notbremse);
                // After renaming, no table keeps a row under MEIER, and each of the four carries
                // its values under MAIER.
                Assert.Equal(0, Convert.ToInt32(Wert(db, "SELECT (SELECT COUNT(*) FROM kagasql WHERE gasqlkurz = 'MEIER') + (SELECT COUNT(*) FROM kagarasql WHERE garasqlkurz = 'MEIER') + (SELECT COUNT(*) FROM kagamosql WHERE gamosqlkurz = 'MEIER') + (SELECT COUNT(*) FROM kagabemsql WHERE gabemsqlkurz = 'MEIER')")));
                Assert.Equal("Meier", Wert(db, "SELECT RTRIM(gasqlnachname) FROM kagasql WHERE gasqlkurz = 'MAIER'"));
                Assert.Equal(10, Convert.ToInt32(Wert(db, "SELECT garasqlrab FROM kagarasql WHERE garasqlkurz = 'MAIER'")));
                Assert.Equal("UR", Wert(db, "SELECT RTRIM(gamosqlmotiv) FROM kagamosql WHERE gamosqlkurz = 'MAIER'"));
                Assert.Equal("Fensterplatz", Wert(db, "SELECT RTRIM(gabemsqlbemerkung) FROM kagabemsql WHERE gabemsqlkurz = 'MAIER'"));
            }
        }

        [Fact]
        public void Scheitert_eine_Kopie_beim_Umbenennen_bleibt_unter_der_neuen_Kurzbezeichnung_nichts()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                // A guest with one rebate and one motive. Dropping kagarasql.filler makes copying
                // the rebate fail after the guest row itself may already have been copied.
                Gast(db, "MEIER", "Meier", 500);
                Ausfuehren(db.SqlHandler.con, "INSERT INTO kagarasql (garasqlkurz, garasqlzeilennr, garasqlrabwg, garasqlrab) VALUES ('MEIER', 1, 1, 10)");
                Ausfuehren(db.SqlHandler.con, "INSERT INTO kagamosql (gamosqlkurz, gamosqlzeilennr, gamosqlmotiv) VALUES ('MEIER', 1, 'UR')");
                // eine ältere Datenbank ohne die Füllspalte der Rabatte: deren Kopie scheitert
                Ausfuehren(db.SqlHandler.con, "ALTER TABLE kagarasql DROP filler");
                bedienung.Bei<formKAGASQL>(f => { Zeile(f, 0); Klick(f, "ubtnUmbenennen"); })
                    .Bei<formKAGASQLkurbezumbenennen>(f => { Feld<TextBox>(f, "tbKurbezNeu").Text = "MAIER"; Klick(f, "uBtnOK"); })
                    .Meldung("Exception")
                    .Oben<formKAGASQLkurbezumbenennen>(f => f.Close())
                    .Oben<formKAGASQL>(f => f.Close());
                db.SqlHandler.ShowGaestekartei(false, false, 0);

                Assert.False(bedienung.Notbremse);
                // Nothing is left under MAIER in the guest, rebate or motive table, and the guest
                // is still found under MEIER with its name.
                Assert.Equal(0, Convert.ToInt32(Wert(db, "SELECT (SELECT COUNT(*) FROM kagasql WHERE gasqlkurz = 'MAIER') + (SELECT COUNT(*) FROM kagarasql WHERE garasqlkurz = 'MAIER') + (SELECT COUNT(*) FROM kagamosql WHERE gamosqlkurz = 'MAIER')")));
                Assert.Equal("Meier", Wert(db, "SELECT RTRIM(gasqlnachname) FROM kagasql WHERE gasqlkurz = 'MEIER'"));
            }
        }

        [Fact]
        public void Orte_anlegen_aendern_loeschen_und_in_den_Details_waehlen()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Gast(db, "MEIER", "Meier", 500);
                object nachAnlegen = null, nachAendern = null;
                string plz = null, ort = null;
                // Selects the first state in the combo box before typing, so the new place gets a
                // state alongside its postcode and name.
                Action<Form, string, string> eingeben = (f, p, o) => { Feld<UltraComboEditor>(f, "uComboEditorStaat").SelectedIndex = 0; Feld<TextBox>(f, "xtbPLZ").Text = p; Feld<TextBox>(f, "tbOrt").Text = o; };
                // Creates 6020 as "Insbruck", then edits the first row to "Innsbruck", reading the
                // stored name after each step. Wien 1010 is then inserted directly. Entering
                // postcode "10" in the guest details and picking the first row of the place picker
                // fills 1010 and Wien. Finally the second row of the places list, which the prompt
                // shows to be Innsbruck, is deleted.
                bedienung.Bei<formKAGASQL>(f => Klick(f, "ubtnOrte"))
                    .Bei<formKAGASQLorte>(f => Klick(f, "uBtnNeu"))
                    .Oben<formKAGASQLorte>(f => { eingeben(f, "6020", "Insbruck"); Klick(f, "uBtnNeu"); })
                    .Oben<formKAGASQLorte>(f => { nachAnlegen = Wert(db, "SELECT RTRIM(ortsname) FROM kagasqlorte WHERE plz = '6020'"); Zeile(f, 0); Klick(f, "uBtnBearbeiten"); })
                    .Oben<formKAGASQLorte>(f => { Feld<TextBox>(f, "tbOrt").Text = "Innsbruck"; Klick(f, "uBtnBearbeiten"); })
                    .Oben<formKAGASQLorte>(f => { nachAendern = Wert(db, "SELECT RTRIM(ortsname) FROM kagasqlorte WHERE plz = '6020'"); Ausfuehren(db.SqlHandler.con, "INSERT INTO kagasqlorte (staat, plz, ortsname) VALUES ('A', '1010', 'Wien')"); f.Close(); })
                    .Oben<formKAGASQL>(f => { Zeile(f, 0); Klick(f, "ubtnBearbeiten"); })
                    .Bei<formKAGASQLdetails>(f => { Feld<TextBox>(f, "xtbPLZ").Text = "10"; Klick(f, "btnOrt"); })
                    .Bei<formKAGASQLauswahlOrt>(f => { Zeile(f, 0); Klick(f, "uBtnOK"); })
                    .Oben<formKAGASQLdetails>(f => { plz = Feld<TextBox>(f, "xtbPLZ").Text; ort = Feld<TextBox>(f, "tbOrt").Text; f.Close(); })
                    .Oben<formKAGASQL>(f => Klick(f, "ubtnOrte"))
                    .Bei<formKAGASQLorte>(f => { Zeile(f, 1); Klick(f, "uBtnLoeschen"); })
                    .Meldung("Ort 'Innsbruck' löschen?")
                    .Oben<formKAGASQLorte>(f => f.Close())
                    .Oben<formKAGASQL>(f => f.Close());
                db.SqlHandler.ShowGaestekartei(false, false, 0);

                Assert.False(bedienung.Notbremse);
                // Each of the first two values was captured right after its save, so these asserts
                // separate creating from editing.
                Assert.Equal("Insbruck", nachAnlegen);
                Assert.Equal("Innsbruck", nachAendern);
                Assert.Equal("1010", plz);
                Assert.Equal("Wien", ort);
                // Wert reads a single value here, and after the delete only Wien is expected in
                // kagasqlorte.
                Assert.Equal("Wien", Wert(db, "SELECT RTRIM(ortsname) FROM kagasqlorte"));
            }
        }

        [Fact]
        public void Aus_dem_Boniersystem_gibt_die_Kartei_den_uebernommenen_Gast_zurueck()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Gast(db, "HUBER", "Huber", 501);
                Gast(db, "MEIER", "Meier", 500);
                // The chain has no closing step. With the second argument set to true, clicking
                // take-over on the second row ends the call, and the chosen short name is read
                // from GaestekarteiReturnValue.
                bedienung.Bei<formKAGASQL>(f => { Zeile(f, 1); Klick(f, "ubtnUebernehmen"); });
                db.SqlHandler.ShowGaestekartei(false, true, 0);

                Assert.False(bedienung.Notbremse);
                Assert.Equal("MEIER", db.SqlHandler.GaestekarteiReturnValue);
            }
        }

        /// <summary>
        /// Fills the short-name and last-name boxes. It is used to enter valid or deliberately
        /// empty values before a save.
        /// </summary>
        private static void Eingeben(Form f, string kurz, string nachname)
        {
            Feld<TextBox>(f, "xtbKurzbez").Text = kurz;
            Feld<TextBox>(f, "tbNachname").Text = nachname;
        }

        [Fact]
        public void Ohne_Kurzbezeichnung_ohne_Nachname_oder_mit_Rabatt_ohne_Warengruppe_wird_nichts_gespeichert()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                // Three saves on the same details mask: one without a short name, one without a
                // last name, and one with a rebate of 10 but no product group chosen. None of them
                // may write a guest.
                bedienung.Bei<formKAGASQL>(f => Klick(f, "ubtnNeu"))
                    .Bei<formKAGASQLdetails>(f => { Eingeben(f, "", "Meier"); Klick(f, "uBtnSpeichern"); })
                    .Oben<formKAGASQLdetails>(f => { Eingeben(f, "MEIER", ""); Klick(f, "uBtnSpeichern"); })
                    .Oben<formKAGASQLdetails>(f => { Eingeben(f, "MEIER", "Meier"); Feld<TextBox>(f, "xtbRab1").Text = "10"; Klick(f, "uBtnSpeichern"); })
                    .Oben<formKAGASQLdetails>(f => f.Close())
                    .Oben<formKAGASQL>(f => f.Close());
                db.SqlHandler.ShowGaestekartei(false, false, 0);

                Assert.False(bedienung.Notbremse);
                Assert.Equal(0, Convert.ToInt32(Wert(db, "SELECT COUNT(*) FROM kagasql")));
            }
        }

        [Fact]
        public void Vergebene_Kurzbezeichnung_wird_beim_Anlegen_und_Umbenennen_abgelehnt()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Gast(db, "HUBER", "Huber", 501);
                Gast(db, "MEIER", "Meier", 500);
                string kurzNachPruefung = null;
                // Focusing the short-name box and then the last-name box through BeginInvoke runs
                // the leave check after the values are set. That check reports MEIER as taken and
                // clears the box, as the captured empty string shows.
                bedienung.Bei<formKAGASQL>(f => Klick(f, "ubtnNeu"))
                    // beim Verlassen des Feldes
                    .Bei<formKAGASQLdetails>(f => { Eingeben(f, "MEIER", "Maier"); f.BeginInvoke(() => { Feld<TextBox>(f, "xtbKurzbez").Focus(); Feld<TextBox>(f, "tbNachname").Focus(); }); })
                    .Meldung("Kurzbezeichnung MEIER ist bereits vergeben!")
                    // beim Speichern, ohne das Feld zu verlassen; danach wird unter einer freien gespeichert
                    .Oben<formKAGASQLdetails>(f => { kurzNachPruefung = Feld<TextBox>(f, "xtbKurzbez").Text; Eingeben(f, "MEIER", "Maier"); Klick(f, "uBtnSpeichern"); })
                    .Meldung("Gast-Kurzbezeichnung bereits vergeben!")
                    .Oben<formKAGASQLdetails>(f => { Eingeben(f, "MAIER", "Maier"); Klick(f, "uBtnSpeichern"); })
                    .Oben<formKAGASQLdetails>(f => f.Close())
                    .Oben<formKAGASQL>(f => { Zeile(f, 0); Klick(f, "ubtnUmbenennen"); })
                    .Bei<formKAGASQLkurbezumbenennen>(f => { Feld<TextBox>(f, "tbKurbezNeu").Text = "MEIER"; Klick(f, "uBtnOK"); })
                    .Meldung("Kurzbezeichnung existiert bereits!")
                    .Oben<formKAGASQLkurbezumbenennen>(f => f.Close())
                    .Oben<formKAGASQL>(f => f.Close());
                db.SqlHandler.ShowGaestekartei(false, false, 0);

                Assert.False(bedienung.Notbremse);
                Assert.Equal("", kurzNachPruefung);
                // Both existing guests keep their names, and only the new MAIER row was added.
                Assert.Equal("Meier", Wert(db, "SELECT RTRIM(gasqlnachname) FROM kagasql WHERE gasqlkurz = 'MEIER'"));
                Assert.Equal("Huber", Wert(db, "SELECT RTRIM(gasqlnachname) FROM kagasql WHERE gasqlkurz = 'HUBER'"));
                Assert.Equal("Maier", Wert(db, "SELECT RTRIM(gasqlnachname) FROM kagasql WHERE gasqlkurz = 'MAIER'"));
            }
        }

        [Fact]
        public void Sammeltisch_der_Neuanlage_ist_der_erste_freie_ausser_900_bis_999()
        {
            using (BackOfficeDatenbank db = Datenbank(899))
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                // The first group table is 899 and MEIER already holds it. The next free number
                // after skipping 900 to 999 is therefore 1000.
                Gast(db, "MEIER", "Meier", 899);
                string sammeltisch = null;
                bedienung.Bei<formKAGASQL>(f => Klick(f, "ubtnNeu"))
                    .Bei<formKAGASQLdetails>(f => { sammeltisch = Feld<TextBox>(f, "xtbSammeltisch").Text; f.Close(); })
                    .Oben<formKAGASQL>(f => f.Close());
                db.SqlHandler.ShowGaestekartei(false, false, 0);

                Assert.False(bedienung.Notbremse);
                // The mask may format the table number with a group separator.
                // formKACDSQL.sGroupSep is removed before comparing with "1000".
                Assert.Equal("1000", sammeltisch.Replace(formKACDSQL.sGroupSep, ""));
            }
        }

        [Fact]
        public void Sperre_eines_anderen_Arbeitsplatzes_verhindert_Bearbeiten()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            using (new FileStream(Path.Combine(db.Ordner, "PRSTART002.BEW"), FileMode.Create, FileAccess.ReadWrite, FileShare.None))
            {
                Gast(db, "MEIER", "Meier", 500);
                // Locks MEIER for workstation 2 on this machine's upper-cased host name, under the
                // same GAGA-plus-short-name key the edit path uses.
                Ausfuehren(db.SqlHandler.con, "INSERT INTO kalocksql (locksqlkey, locksqlwsnr, locksqlwsname, locksqlhostname) VALUES ('GAGAMEIER', 2, 'Kasse 2', ?)", SystemInformation.ComputerName.ToUpper());
                bool detailsOffen = false;
                // The lock prompt is answered with Cancel. The next form on top is closed whatever
                // its type, and the test records whether it was the details mask, which it must
                // not be.
                bedienung.Bei<formKAGASQL>(f => { Zeile(f, 0); Klick(f, "ubtnBearbeiten"); })
                    .Antwort("Sperre Gast MEIER", DialogResult.Cancel)
                    .Oben<Form>(f => { detailsOffen = f is formKAGASQLdetails; f.Close(); });
                db.SqlHandler.ShowGaestekartei(false, false, 0);

                Assert.False(bedienung.Notbremse);
                Assert.False(detailsOffen);
                // Cancelling leaves the foreign lock in place, still owned by workstation 2.
                Assert.Equal(2, Convert.ToInt32(Wert(db, "SELECT locksqlwsnr FROM kalocksql WHERE locksqlkey = 'GAGAMEIER'")));
            }
        }

        [Fact]
        public void Chip_eines_anderen_Gastes_und_belegter_Sammeltisch_werden_nicht_gespeichert()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                // HUBER holds chip 4711 and table 501. The kaketisql row marks table 502 as having
                // orders under ke '10'.
                Gast(db, "HUBER", "Huber", 501, "4711");
                Gast(db, "MEIER", "Meier", 500);
                // auf Sammeltisch 502 ist boniert
                Ausfuehren(db.SqlHandler.con, "INSERT INTO kaketisql (ketisqltinr, ketisqlke) VALUES (502, '10')");
                string chip = null, sammeltisch = null;
                // The second row is MEIER, the guest named in the conflict message is HUBER. The
                // taken chip is refused and its box cleared, then table 502 is refused and the box
                // falls back to 500.
                bedienung.Bei<formKAGASQL>(f => { Zeile(f, 1); Klick(f, "ubtnBearbeiten"); })
                    .Bei<formKAGASQLdetails>(f => { Feld<TextBox>(f, "tbChipNr").Text = "4711"; Klick(f, "uBtnSpeichern"); })
                    .Meldung("ChipNr wurde bereits an 'HUBER (Huber)' vergeben")
                    .Oben<formKAGASQLdetails>(f => { chip = Feld<TextBox>(f, "tbChipNr").Text; Feld<TextBox>(f, "xtbSammeltisch").Text = "502"; Klick(f, "uBtnSpeichern"); })
                    .Meldung("Sammeltisch 502 ist bereits belegt.")
                    .Oben<formKAGASQLdetails>(f => { sammeltisch = Feld<TextBox>(f, "xtbSammeltisch").Text; f.Close(); })
                    .Oben<formKAGASQL>(f => f.Close());
                db.SqlHandler.ShowGaestekartei(false, false, 0);

                Assert.False(bedienung.Notbremse);
                Assert.Equal("", chip);
                Assert.Equal("500", sammeltisch);
                // Neither refused value reached the database: MEIER keeps an empty chip number and
                // table 500.
                Assert.Equal("", Wert(db, "SELECT RTRIM(gasqlkartennr) FROM kagasql WHERE gasqlkurz = 'MEIER'"));
                Assert.Equal(500, Convert.ToInt32(Wert(db, "SELECT gasqltinrka FROM kagasql WHERE gasqlkurz = 'MEIER'")));
            }
        }
    }
}
