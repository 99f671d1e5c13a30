/*
 * Tests the workstation settings form opened by ShowEinstArbPlatz against a fresh test database.
 * Each test seeds rows and registers steps on a Maskenbedienung, then calls ShowEinstArbPlatz,
 * which runs those steps while the form is shown and returns once a step closes it. Values the
 * form loaded are copied into a local inside the step and asserted afterwards. Saved values are
 * read back with SQL through Wert. Every test also asserts that the Maskenbedienung's Notbremse
 * flag stayed false.
 */
using System;
using System.Windows.Forms;
using BackEnd.Tests.DorraVo;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinListView;
using KAFAEAPSQL;
using Xunit;
using static BackEnd.Tests.Arbeitsplatz.Hilfen;
using static BackEnd.Tests.DorraVo.Maskenbedienung;

namespace BackEnd.Tests.Arbeitsplatz
{
    // Einstellungen Arbeitsplatz KAFAEAPSQL (clsSqlHandler.ShowEinstArbPlatz): lädt und speichert die Einstellungen
    // dieses Arbeitsplatzes (kafapsql) mit seinen Zeilen 1 bis 9 (kafapxsql).
    [Collection("BackOfficeDatenbank")]
    public class ArbeitsplatzTests
    {
        // Räume 1 und 2, Karte MEN; der Satz der Arbeitsstation (vom Start angelegt) mit diesen Werten und
        // seine Zeile 1
        private static BackOfficeDatenbank Arbeitsplatz(string Setzen)
        {
            // Speicher already creates the kafapsql row for db.WSNR, so the UPDATE below has a row
            // to change instead of matching nothing.
            BackOfficeDatenbank db = Speicher();
            Sql(db, "INSERT INTO katpsqlraum (raumindex, raumnummer, raumbezeichnung, raucher) VALUES (1, 1, 'Saal', 0)");
            Sql(db, "INSERT INTO katpsqlraum (raumindex, raumnummer, raumbezeichnung, raucher) VALUES (2, 2, 'Stube', 0)");
            Sql(db, "INSERT INTO kakasql (kakurz, kabez) VALUES ('MEN', 'Menükarte')");
            // Setzen is spliced verbatim into the SET clause, so callers pass comma-separated
            // assignments such as "fapwsart = 1, faperlaubteraumnrn = '2'".
            Sql(db, "UPDATE kafapsql SET fapbez = 'Theke', " + Setzen + " WHERE fapwsnr = " + db.WSNR);
            // Only row 1 is seeded here; the save test expects nine rows afterwards, so saving has
            // to create rows 2 to 9.
            Sql(db, "INSERT INTO kafapxsql (fapxwsnr, fapxzeilennr, fapxarkz, fapxarmenge) VALUES (" + db.WSNR + ", 1, 'BIER', 10)");
            return db;
        }

        [Fact]
        public void Öffnen_lädt_den_Satz_dieses_Arbeitsplatzes_in_die_Maske()
        {
            // The allowed rooms '2' must load as room 1 unchecked and room 2 checked. The value
            // 260110 must appear as 2026-01-10, which shows the column holds the date as yyMMdd.
            using (BackOfficeDatenbank db = Arbeitsplatz("fapwsart = 1, fapkarte = 'MEN', faperlaubteraumnrn = '2', fapcopydatumkasseoff = 260110"))
            using (Maskenbedienung b = new Maskenbedienung())
            {
                string geladen = null;
                // Oben holds this step back until the form is the topmost visible window, so no
                // message box from its Load is still open.
                b.Bei<formKAFAEAPSQL>(Oben, f =>
                {
                    UltraListView raeume = Feld<UltraListView>(f, "ulvTischRaeume");
                    geladen = string.Join("|", Feld<Control>(f, "tbWS_Name").Text, Feld<RadioButton>(f, "rbDivKassenplatz").Checked,
                        Feld<UltraComboEditor>(f, "uceDivKarte").Value, raeume.Items["1"].CheckState, raeume.Items["2"].CheckState,
                        Feld<Control>(f, "xtbBonierLimitKZ").Text, Feld<Control>(f, "xtbBonierLimitMenge").Text,
                        Feld<UltraDateTimeEditor>(f, "udtFormLetzteOfflKop").DateTime.ToString("yyyy-MM-dd"));
                    // Closing the form inside the step is what lets ShowEinstArbPlatz return to
                    // the assertions.
                    f.Close();
                });
                db.SqlHandler.ShowEinstArbPlatz(false);
                Assert.False(b.Notbremse);
                Assert.Equal("Theke|True|MEN|Unchecked|Checked|BIER|10|2026-01-10", geladen);
            }
        }

        [Fact]
        public void Speichern_schreibt_Satz_und_Zeilen_des_Arbeitsplatzes()
        {
            using (BackOfficeDatenbank db = Arbeitsplatz("fapwsart = 1, faperlaubteraumnrn = '2'"))
            using (Maskenbedienung b = new Maskenbedienung())
            {
                b.Bei<formKAFAEAPSQL>(Oben, f =>
                {
                    Feld<Control>(f, "tbWS_Name").Text = "Bar";
                    Feld<UltraCheckEditor>(f, "ucbDivVollbild").Checked = true;
                    Feld<Control>(f, "xtbBonierLimitMenge").Text = "12";
                    // Klick posts the click with BeginInvoke, so the save runs after this step has
                    // returned.
                    Klick(f, "uBtnSpeichern");
                });
                db.SqlHandler.ShowEinstArbPlatz(false);
                Assert.False(b.Notbremse);
                // RTRIM strips trailing blanks so the comparison is exact. fapwsart and the
                // allowed rooms come back unchanged as 1 and '2', while name and full screen carry
                // the edited values.
                Assert.Equal("Bar|1|1|2", Wert(db, "SELECT RTRIM(fapbez) || '|' || fapvollbild || '|' || fapwsart || '|' || RTRIM(faperlaubteraumnrn) FROM kafapsql WHERE fapwsnr = " + db.WSNR));
                // COUNT proves nine rows now exist. MAX returns BIER and 12 only if none of the
                // added rows holds a larger code or quantity.
                Assert.Equal("9 BIER 12", Wert(db, "SELECT COUNT(*) || ' ' || MAX(RTRIM(fapxarkz)) || ' ' || MAX(fapxarmenge) FROM kafapxsql WHERE fapxwsnr = " + db.WSNR));
            }
        }

        [Fact]
        public void Neue_Datenbank_ohne_Betrieb_und_Lager_öffnet_und_Speichern_legt_die_Zeilen_an()
        {
            // The plain Speicher database has no rooms, no cards and no kafapxsql rows, so the
            // form must open without them.
            using (BackOfficeDatenbank db = Speicher())
            using (Maskenbedienung b = new Maskenbedienung())
            {
                b.Bei<formKAFAEAPSQL>(Oben, f => { Feld<Control>(f, "tbWS_Name").Text = "Neu"; Klick(f, "uBtnSpeichern"); });
                db.SqlHandler.ShowEinstArbPlatz(false);
                Assert.False(b.Notbremse);
                // fapbenr is stored as 0 when no value was chosen on the form.
                Assert.Equal("Neu|0", Wert(db, "SELECT RTRIM(fapbez) || '|' || fapbenr FROM kafapsql WHERE fapwsnr = " + db.WSNR));
                Assert.Equal(9, Convert.ToInt32(Wert(db, "SELECT COUNT(*) FROM kafapxsql WHERE fapxwsnr = " + db.WSNR)));
            }
        }

        [Fact]
        public void Art_und_Übertragung_ohne_Lizenz_fallen_auf_Büroplatz_und_keine_zurück()
        {
            // The database asks for workstation type 3 and transfer 1. The form is expected to
            // show the office-station and no-transfer options instead, with the PocketPC and Walla
            // choices disabled.
            using (BackOfficeDatenbank db = Arbeitsplatz("fapwsart = 3, faptransfer = 1"))
            using (Maskenbedienung b = new Maskenbedienung())
            {
                string geladen = null;
                b.Bei<formKAFAEAPSQL>(Oben, f =>
                {
                    geladen = string.Join("|", Feld<RadioButton>(f, "rbDivPocketPC").Enabled, Feld<RadioButton>(f, "rbDivBueroplatz").Checked,
                        Feld<Control>(f, "rbTransWalla").Enabled, Feld<RadioButton>(f, "rbTransKein").Checked);
                    f.Close();
                });
                db.SqlHandler.ShowEinstArbPlatz(false);
                Assert.False(b.Notbremse);
                Assert.Equal("False|True|False|True", geladen);
            }
        }
    }
}
