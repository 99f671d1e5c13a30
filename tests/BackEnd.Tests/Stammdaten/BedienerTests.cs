/*
 * Drives the operator list that clsSqlHandler.ShowBediener opens, on a fresh database per test.
 * Before each call the test gives Maskenbedienung a chain of steps for the forms and messages that
 * appear in turn. Bei starts at a form, Oben continues once that form is on top again, and Meldung
 * and Antwort deal with expected messages. The steps click buttons, fill fields and copy values
 * into locals. The assertions after ShowBediener check those locals and the tables, and a false
 * Notbremse confirms the script ran through.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using BackEnd.Tests.DorraVo;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using KABDSQL;
using Pervasive.Data.SqlClient;
using Xunit;
using static BackEnd.Tests.Stammdaten.Zugriff;
using static BackEnd.Tests.DorraVo.Maskenbedienung;

namespace BackEnd.Tests.Stammdaten
{
    // KABDSQL: die Bedienerliste aus clsSqlHandler.ShowBediener mit Details, Kopieren, Löschen
    // und Filtereinstellungen, auf einer frischen Datenbank.
    public class BedienerTests
    {
        private static BackOfficeDatenbank Datenbank()
        {
            BackOfficeDatenbank db = new BackOfficeDatenbank();
            // Firmenstamm (kalog liest das Kassendatum daraus) und der Arbeitsplatz, dessen Namen die Sperre einträgt
            Ausfuehren(db.SqlHandler.con, "INSERT INTO kafasql (fakey, fadatum) VALUES ('FA', 260101)");
            Ausfuehren(db.SqlHandler.con, "INSERT INTO kafapsql (fapwsnr, fapbez) VALUES (1, 'Kasse 1')");
            // The operator masks are given a main form to belong to.
            db.SqlHandler.FormHauptmaske = new Form();
            return db;
        }

        private static void Bediener(BackOfficeDatenbank db, int kurz, string name, string code)
        {
            // Inserts with positional parameters, so names and codes need no quoting.
            Ausfuehren(db.SqlHandler.con, "INSERT INTO kabdsql (bdsqlkurz, bdsqlname, bdsqlcode) VALUES (?, ?, ?)", kurz, name, code);
        }

        private static object Wert(BackOfficeDatenbank db, string sql, params object[] werte)
        {
            return Zugriff.Wert(db.SqlHandler.con, sql, werte);
        }

        // SQL, das der Pervasive-Dialekt nicht kennt, direkt an den SQLite-Speicher hinter der Verbindung
        private static void Speicher(BackOfficeDatenbank db, string sql)
        {
            // Reads the private field "Sqlite" of PsqlConnection by reflection. If that field is
            // renamed, GetField returns null and the call throws.
            IDbConnection roh = (IDbConnection)typeof(PsqlConnection).GetField("Sqlite", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(db.SqlHandler.con);
            using (IDbCommand cmd = roh.CreateCommand())
            {
                cmd.CommandText = sql;
                cmd.ExecuteNonQuery();
            }
        }

        private static void Eingeben(formKABDSQLdetails f, string kurz, string name, string code)
        {
            Feld<TextBox>(f, "xtbKurzbez").Text = kurz;
            Feld<TextBox>(f, "tbName").Text = name;
            Feld<TextBox>(f, "tbCode1").Text = code;
        }

        private static void Zeile(formKABDSQL f, int index)
        {
            Feld<UltraGrid>(f, "ultraGrid1").Rows[index].Activate();
        }

        [Fact]
        public void Neuer_Bediener_aus_den_Details_steht_in_kabdsql()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                // Details with the checkbox ucbMitBelTiStarten ticked are saved as
                // bdtiplanstartmodus 3, as the last assertion checks.
                bedienung.Bei<formKABDSQL>(f => Klick(f, "uBtnNeu"))
                    .Bei<formKABDSQLdetails>(f => { Eingeben(f, "12", "Anna", "4711"); Feld<CheckBox>(f, "ucbMitBelTiStarten").Checked = true; Klick(f, "uBtnSpeichern"); })
                    .Oben<formKABDSQLdetails>(f => f.Close())
                    .Oben<formKABDSQL>(f => f.Close());
                db.SqlHandler.ShowBediener(false, "");

                Assert.False(bedienung.Notbremse);
                Assert.Equal("Anna", Wert(db, "SELECT RTRIM(bdsqlname) FROM kabdsql WHERE bdsqlkurz = 12"));
                Assert.Equal("4711", Wert(db, "SELECT RTRIM(bdsqlcode) FROM kabdsql WHERE bdsqlkurz = 12"));
                Assert.Equal(3, Convert.ToInt32(Wert(db, "SELECT bdtiplanstartmodus FROM kabdsql WHERE bdsqlkurz = 12")));
            }
        }

        [Fact]
        public void Bearbeiten_sperrt_den_Bediener_und_speichert_die_Aenderung()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Bediener(db, 12, "Anna", "4711");
                // Tischplan startet mit belegten Tischen: bleibt nach dem Speichern erhalten
                Ausfuehren(db.SqlHandler.con, "UPDATE kabdsql SET bdtiplanstartmodus = 3");
                object sperreOffen = null, sperreDanach = null;
                bedienung.Bei<formKABDSQL>(f => { Zeile(f, 0); Klick(f, "ubtnBearbeiten"); })
                    .Bei<formKABDSQLdetails>(f =>
                    {
                        // While the details form is open, operator 12 is locked by workstation 1
                        // under key BD0012.
                        sperreOffen = Wert(db, "SELECT locksqlwsnr FROM kalocksql WHERE locksqlkey = 'BD0012'");
                        Feld<TextBox>(f, "tbName").Text = "Berta";
                        Klick(f, "uBtnSpeichern");
                    })
                    .Oben<formKABDSQLdetails>(f => f.Close())
                    .Oben<formKABDSQL>(f => { sperreDanach = Wert(db, "SELECT COUNT(*) FROM kalocksql"); f.Close(); });
                // Opens the list with code 4711, the code of the only operator.
                db.SqlHandler.ShowBediener(false, "4711");

                Assert.False(bedienung.Notbremse);
                Assert.Equal(1, Convert.ToInt32(sperreOffen));
                Assert.Equal(0, Convert.ToInt32(sperreDanach));
                Assert.Equal("Berta", Wert(db, "SELECT RTRIM(bdsqlname) FROM kabdsql WHERE bdsqlkurz = 12"));
                // Saving the details must not reset a start mode of 3 that was set outside the
                // form.
                Assert.Equal(3, Convert.ToInt32(Wert(db, "SELECT bdtiplanstartmodus FROM kabdsql WHERE bdsqlkurz = 12")));
            }
        }

        [Fact]
        public void Umstellung_auf_Uebungsbediener_ohne_offene_Tische_warnt_und_speichert()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Bediener(db, 12, "Anna", "4711");
                bedienung.Bei<formKABDSQL>(f => { Zeile(f, 0); Klick(f, "ubtnBearbeiten"); })
                    .Bei<formKABDSQLdetails>(f => { Feld<UltraOptionSet>(f, "uOptionSetBedienerFuer").Value = "U"; Klick(f, "uBtnSpeichern"); })
                    .Meldung("ACHTUNG: Der Übungsbediener wird bei der Finanzamtausgabe auch angeführt!")
                    .Oben<formKABDSQLdetails>(f => f.Close())
                    .Oben<formKABDSQL>(f => f.Close());
                db.SqlHandler.ShowBediener(false, "");

                Assert.False(bedienung.Notbremse);
                Assert.Equal("U", Wert(db, "SELECT bdsqlsond FROM kabdsql WHERE bdsqlkurz = 12"));
            }
        }

        [Fact]
        public void Kopieren_legt_den_neuen_Bediener_mit_Revieren_an()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Bediener(db, 12, "Anna", "4711");
                Ausfuehren(db.SqlHandler.con, "INSERT INTO kabdtisql (bdtisqlkurz, bdtisqlzeilennr, bdtisqltischvon, bdtisqltischbis) VALUES (12, 1, 100, 199)");
                bedienung.Bei<formKABDSQL>(f => { Zeile(f, 0); Klick(f, "btnKopieren"); })
                    .Bei<formKABDSQLkopieren>(f => { Feld<TextBox>(f, "tbKurzbez").Text = "13"; Klick(f, "ubtnOK"); })
                    .Oben<formKABDSQLkopieren>(f => f.Close())
                    .Oben<formKABDSQL>(f => f.Close());
                db.SqlHandler.ShowBediener(false, "");

                Assert.False(bedienung.Notbremse);
                Assert.Equal("Bediener 13", Wert(db, "SELECT RTRIM(bdsqlname) FROM kabdsql WHERE bdsqlkurz = 13"));
                Assert.Equal("13", Wert(db, "SELECT RTRIM(bdsqlcode) FROM kabdsql WHERE bdsqlkurz = 13"));
                Assert.Equal(199, Convert.ToInt32(Wert(db, "SELECT bdtisqltischbis FROM kabdtisql WHERE bdtisqlkurz = 13 AND bdtisqlzeilennr = 1")));
            }
        }

        [Fact]
        public void Loeschen_entfernt_den_Bediener_mit_Revieren_und_Rabattstaffeln()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Bediener(db, 12, "Anna", "4711");
                Ausfuehren(db.SqlHandler.con, "INSERT INTO kabdtisql (bdtisqlkurz, bdtisqlzeilennr, bdtisqltischvon, bdtisqltischbis) VALUES (12, 1, 100, 199)");
                Ausfuehren(db.SqlHandler.con, "INSERT INTO kabdrasql (bdrasqlkurz, bdrasqlzeilennr, bdrasqlrabattstaffel) VALUES (12, 1, 10)");
                bedienung.Bei<formKABDSQL>(f => { Zeile(f, 0); Klick(f, "uBtnLoeschen"); })
                    .Meldung("löschen?")
                    .Oben<formKABDSQL>(f => f.Close());
                db.SqlHandler.ShowBediener(false, "");

                Assert.False(bedienung.Notbremse);
                // One sum of the three counts shows that the operator, its table ranges and its
                // discount tiers are all deleted.
                Assert.Equal(0, Convert.ToInt32(Wert(db, "SELECT (SELECT COUNT(*) FROM kabdsql) + (SELECT COUNT(*) FROM kabdtisql) + (SELECT COUNT(*) FROM kabdrasql)")));
            }
        }

        [Fact]
        public void Ausgabe_druckt_die_Bedienerliste_ueber_die_Vorlage()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Bediener(db, 12, "Anna", "4711");
                Bediener(db, 13, "Bert", "4712");
                string ordner = Path.Combine(db.Ordner, "Ausgabe");
                // Both start at their maximum, so the timing assertion fails if the preview step
                // never runs.
                DateTime geklickt = DateTime.MaxValue;
                TimeSpan bisVorschau = TimeSpan.MaxValue;
                string vorschau = null;
                bool frei = false;
                // Print and preview output go to this folder while the variable is set. The
                // finally block clears it so other tests are not affected.
                Environment.SetEnvironmentVariable("STIMULSOFT_AUSGABE", ordner);
                try
                {
                    // erst auf den Drucker, dann auf den Bildschirm: die Vorschau ist ein modaler Dialog über der Maske.
                    // Ihr Schritt läuft erst, wenn das Fenster gezeigt (gemappt) und der UI-Thread wieder frei ist.
                    bedienung.Bei<formKABDSQL>(f => { Feld<RadioButton>(f, "rbAusgabeDrucker").Checked = true; Klick(f, "uBtnAusgabe"); })
                        .Oben<formKABDSQL>(f => { Feld<RadioButton>(f, "rbAusgabeBildschirm").Checked = true; geklickt = DateTime.Now; Klick(f, "uBtnAusgabe"); })
                        .Bei(f => f.Text.StartsWith("Vorschau - DBO_Bediener_"), f => { bisVorschau = DateTime.Now - geklickt; vorschau = string.Join("\n", f.Controls.OfType<ListBox>().Single().Items.Cast<string>()); f.Close(); })
                        .Oben<formKABDSQL>(f => { frei = f.Enabled; f.Close(); });
                    db.SqlHandler.ShowBediener(false, "");
                }
                finally { Environment.SetEnvironmentVariable("STIMULSOFT_AUSGABE", null); }

                Assert.False(bedienung.Notbremse);
                // ohne A4-Ausgabe am Arbeitsplatz die Vorlage DBO_Bediener.mrt
                string text = File.ReadAllText(Assert.Single(Directory.GetFiles(ordner, "DBO_Bediener_*_Druck.txt")));
                Assert.Contains("[kabdsql]", text);
                Assert.Contains("Anna", text);
                // die Vorschau zeigt beide Bediener bald nach dem Klick (die Zeilen der Liste sind Tausende Zeichen lang)
                Assert.True(bisVorschau < TimeSpan.FromSeconds(5), "Vorschau erst nach " + bisVorschau);
                Assert.Contains("Anna", vorschau);
                Assert.Contains("Bert", vorschau);
                // nach dem Schließen der Vorschau ist die Maske wieder bedienbar
                Assert.True(frei);
            }
        }

        [Fact]
        public void Gespeicherter_Standardfilter_gilt_beim_naechsten_Oeffnen()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Bediener(db, 11, "Anna", "1");
                Bediener(db, 12, "Berta", "2");
                string anzahl = null;
                bedienung.Bei<formKABDSQL>(f =>
                    {
                        UltraGridBand band = Feld<UltraGrid>(f, "ultraGrid1").DisplayLayout.Bands[0];
                        // Adds a Name filter for "Bert", which only Berta matches.
                        band.ColumnFilters[band.Columns["Name"].Index].FilterConditions.Add(FilterComparisionOperator.Contains, "Bert");
                        Menue(f, "filtereinstellungenToolStripMenuItem");
                    })
                    .Bei<formKABDSQLfilter>(f => { Feld<TextBox>(f, "tbFilterName").Text = "Nur Berta"; Feld<CheckBox>(f, "ucbStandard").Checked = true; Klick(f, "ubtnSpeichern"); })
                    .Oben<formKABDSQLfilter>(f => f.Close())
                    .Oben<formKABDSQL>(f => f.Close())
                    .Oben<formKABDSQL>(f => { anzahl = Feld<Control>(f, "lblDatensaetze").Text; f.Close(); });
                db.SqlHandler.ShowBediener(false, "");
                db.SqlHandler.ShowBediener(false, "");

                Assert.False(bedienung.Notbremse);
                // One record is shown: Berta, through the "Bert" filter.
                Assert.Equal("Anzahl Datensätze: 1", anzahl);
            }
        }

        [Fact]
        public void Sperre_eines_anderen_Arbeitsplatzes_verhindert_Bearbeiten_und_Loeschen()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            // Arbeitsplatz 2 läuft (hält seine Startdatei offen) und hat Bediener 12 gesperrt
            using (new FileStream(Path.Combine(db.Ordner, "PRSTART002.BEW"), FileMode.Create, FileAccess.ReadWrite, FileShare.None))
            {
                Bediener(db, 12, "Anna", "4711");
                // Adds a lock on BD0012 for workstation 2, carrying this computer's name in upper
                // case. Its start file is held open above, so the lock counts as live.
                Ausfuehren(db.SqlHandler.con, "INSERT INTO kalocksql (locksqlkey, locksqlwsnr, locksqlwsname, locksqlhostname) VALUES ('BD0012', 2, 'Kasse 2', ?)", SystemInformation.ComputerName.ToUpper());
                bedienung.Bei<formKABDSQL>(f => { Zeile(f, 0); Klick(f, "ubtnBearbeiten"); })
                    .Antwort("Sperre Bediener 12", DialogResult.Cancel)
                    .Oben<formKABDSQL>(f => { Zeile(f, 0); Klick(f, "uBtnLoeschen"); })
                    .Meldung("kann nicht gelöscht werden")
                    .Oben<formKABDSQL>(f => f.Close());
                db.SqlHandler.ShowBediener(false, "");

                Assert.False(bedienung.Notbremse);
                Assert.Equal("Anna", Wert(db, "SELECT RTRIM(bdsqlname) FROM kabdsql WHERE bdsqlkurz = 12"));
                // The foreign lock is still there and still belongs to workstation 2.
                Assert.Equal(2, Convert.ToInt32(Wert(db, "SELECT locksqlwsnr FROM kalocksql WHERE locksqlkey = 'BD0012'")));
            }
        }

        [Fact]
        public void Zurueckblaettern_bei_Lesefehler_oder_ohne_vorherigen_Bediener_bleibt_auf_dem_Bediener_und_seiner_Sperre()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Bediener(db, 11, "Anna", "4711");
                Bediener(db, 12, "Berta", "4712");
                string nachLesefehler = null, nachErstem = null;
                object sperrenNachLesefehler = null, sperrenNachErstem = null;
                // GROUP_CONCAT joins every lock key with commas, so a result of just "BD0012"
                // means operator 12 holds the only lock.
                const string SPERREN = "SELECT GROUP_CONCAT(RTRIM(locksqlkey)) FROM kalocksql";
                bedienung.Bei<formKABDSQL>(f => { Zeile(f, 1); Klick(f, "ubtnBearbeiten"); })
                    // die Tabelle ist beim Lesen nicht erreichbar
                    .Bei<formKABDSQLdetails>(f => { Speicher(db, "ALTER TABLE kabdsql RENAME TO kabdsql_weg"); Klick(f, "ubtnZurueck"); })
                    .Meldung("no such table")
                    .Oben<formKABDSQLdetails>(f =>
                    {
                        // The table is restored before anything else in this step reads it.
                        Speicher(db, "ALTER TABLE kabdsql_weg RENAME TO kabdsql");
                        nachLesefehler = Feld<TextBox>(f, "xtbKurzbez").Text;
                        sperrenNachLesefehler = Wert(db, SPERREN);
                        // ein anderer Arbeitsplatz löscht den Bediener davor: 12 ist nun der erste
                        Ausfuehren(db.SqlHandler.con, "DELETE FROM kabdsql WHERE bdsqlkurz = 11");
                        Klick(f, "ubtnZurueck");
                    })
                    .Oben<formKABDSQLdetails>(f => { nachErstem = Feld<TextBox>(f, "xtbKurzbez").Text; sperrenNachErstem = Wert(db, SPERREN); f.Close(); })
                    .Oben<formKABDSQL>(f => f.Close());
                db.SqlHandler.ShowBediener(false, "");

                Assert.False(bedienung.Notbremse);
                // After both the read error and the missing predecessor, the form stays on 12 and
                // keeps only its own lock.
                Assert.Equal("12", nachLesefehler);
                Assert.Equal("BD0012", sperrenNachLesefehler);
                Assert.Equal("12", nachErstem);
                Assert.Equal("BD0012", sperrenNachErstem);
            }
        }

        [Fact]
        public void Ohne_Name_ohne_Code_oder_mit_vergebenem_Code_wird_nichts_gespeichert()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Bediener(db, 11, "Anna", "4711");
                bedienung.Bei<formKABDSQL>(f => Klick(f, "uBtnNeu"))
                    .Bei<formKABDSQLdetails>(f => { Eingeben(f, "12", "", "4712"); Klick(f, "uBtnSpeichern"); })
                    .Oben<formKABDSQLdetails>(f => { Eingeben(f, "12", "Berta", ""); Klick(f, "uBtnSpeichern"); })
                    .Oben<formKABDSQLdetails>(f => { Eingeben(f, "12", "Berta", "4711"); Klick(f, "uBtnSpeichern"); })
                    .Meldung("Code wurde mehrfach vergeben: Bediener 11")
                    .Oben<formKABDSQLdetails>(f => f.Close())
                    .Oben<formKABDSQL>(f => f.Close());
                db.SqlHandler.ShowBediener(false, "");

                Assert.False(bedienung.Notbremse);
                // Only Anna is left, so none of the three attempts stored a row.
                Assert.Equal(1, Convert.ToInt32(Wert(db, "SELECT COUNT(*) FROM kabdsql")));
            }
        }

        [Fact]
        public void Vergebene_Kurzbezeichnung_wird_beim_Anlegen_und_Kopieren_abgelehnt()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Bediener(db, 11, "Anna", "4711");
                Bediener(db, 12, "Berta", "4712");
                string kurzNachPruefung = null;
                bedienung.Bei<formKABDSQL>(f => Klick(f, "uBtnNeu"))
                    .Bei<formKABDSQLdetails>(f => { Eingeben(f, "12", "Carla", "4713"); f.BeginInvoke(() => { Feld<TextBox>(f, "xtbKurzbez").Focus(); Feld<TextBox>(f, "tbName").Focus(); }); })
                    .Meldung("Kurzbezeichnung 12 ist bereits vergeben")
                    .Oben<formKABDSQLdetails>(f => { kurzNachPruefung = Feld<TextBox>(f, "xtbKurzbez").Text; f.Close(); })
                    .Oben<formKABDSQL>(f => { Zeile(f, 0); Klick(f, "btnKopieren"); })
                    .Bei<formKABDSQLkopieren>(f => { Feld<TextBox>(f, "tbKurzbez").Text = "12"; Klick(f, "ubtnOK"); })
                    .Meldung("Bediener ist bereits vorhanden")
                    .Oben<formKABDSQLkopieren>(f => f.Close())
                    .Oben<formKABDSQL>(f => f.Close());
                db.SqlHandler.ShowBediener(false, "");

                Assert.False(bedienung.Notbremse);
                // The refused short name is cleared from the field.
                Assert.Equal("", kurzNachPruefung);
                // Berta is unchanged and the count is still two, so neither the new entry nor the
                // copy overwrote operator 12.
                Assert.Equal("Berta", Wert(db, "SELECT RTRIM(bdsqlname) FROM kabdsql WHERE bdsqlkurz = 12"));
                Assert.Equal(2, Convert.ToInt32(Wert(db, "SELECT COUNT(*) FROM kabdsql")));
            }
        }
    }
}
