/*
 * Drives the master-data masks end to end. Each test seeds rows with plain SQL, registers a chain
 * of steps on the Maskenbedienung, then calls one clsSqlHandler Show* method. Values captured
 * inside the steps and the table contents are asserted only after that call returns. Steps reach
 * the forms' private buttons, grid and field panel through reflection, fill the detail dialog from
 * a "Caption=Value;..." string and post their clicks. Oben limits a step to the topmost visible
 * form, which keeps apart steps that target the same form type.
 */
using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using BackEnd.Tests.DorraVo;
using DorraVo;
using Infragistics.Win.UltraWinGrid;
using KAARSQL;
using KAFAEAGSQL;
using KAFANRSQL;
using KATGSQL;
using KAWGSQL;
using KAZASQL;
using Masken.Gemeinsam;
using Pervasive.Data.SqlClient;
using Xunit;

namespace BackEnd.Tests.Masken
{
    // Die Stammdatenmasken (gemeinsame Grundmaske StammdatenMaske), geöffnet durch clsSqlHandler.Show*
    // auf einer frischen Back-office-Datenbank und bedient über ihre eigenen Knöpfe.
    public class StammdatenTests : IDisposable
    {
        /// <summary>
        /// xUnit creates a new class instance for each test, so every test gets its own database,
        /// main form and step runner, and Dispose releases all three.
        /// </summary>
        private readonly BackOfficeDatenbank db = new BackOfficeDatenbank();
        private readonly Form haupt = new Form();
        private readonly Maskenbedienung bedienung = new Maskenbedienung();

        public StammdatenTests()
        {
            db.SqlHandler.FormHauptmaske = haupt;
            // wie an der Kasse: die Firmenzeile (kalog liest ihr Kassendatum) und der Arbeitsplatz,
            // dessen Namen die Sperre beim Ändern einträgt
            Ausfuehren("INSERT INTO kafasql (fakey, faname, fadatum) VALUES ('FA', 'Gasthof Linde', 260105)");
            Ausfuehren("INSERT INTO kafapsql (fapwsnr, fapbez) VALUES (1, 'Kasse 1')");
        }

        public void Dispose()
        {
            bedienung.Dispose();
            haupt.Dispose();
            db.Dispose();
        }

        /// <summary>
        /// Runs on the handler's own connection, so the seeded rows are read by the masks through
        /// that same connection.
        /// </summary>
        private void Ausfuehren(string sql)
        {
            new PsqlCommand(sql, db.SqlHandler.con).ExecuteNonQuery();
        }

        /// <summary>
        /// Returns the first column of the first row; callers Trim strings and Convert numbers,
        /// because the column type decides what comes back.
        /// </summary>
        private object Wert(string sql)
        {
            return new PsqlCommand(sql, db.SqlHandler.con).ExecuteScalar();
        }

        /// <summary>
        /// Walks from the runtime type up through its base types, because GetField with NonPublic
        /// does not return private fields declared on a base class, such as controls of the shared
        /// mask. If no class in the chain has the field, it throws MissingFieldException naming the
        /// runtime type.
        /// </summary>
        private static object Privat(object o, string name)
        {
            for (Type t = o.GetType(); t != null; t = t.BaseType)
            {
                FieldInfo fi = t.GetField(name, BindingFlags.NonPublic | BindingFlags.Instance);
                if (fi != null) return fi.GetValue(o);
            }
            throw new MissingFieldException(o.GetType().Name, name);
        }

        // Klick nach dem Schritt: ein Dialog, den der Knopf öffnet, wird dann vom nächsten Schritt bedient.
        private static void Klicken(Form f, string knopf)
        {
            Button b = (Button)Privat(f, knopf);
            // Posting the click lets the current step return first; a direct PerformClick would
            // not return until a modal dialog opened by the button was closed, so the next step
            // could not take over that dialog.
            f.BeginInvoke(b.PerformClick);
        }

        /// <summary>
        /// The index is zero-based, so 0 activates the first grid row.
        /// </summary>
        private static void ZeileWaehlen(Form f, int index)
        {
            ((UltraGrid)Privat(f, "ultraGrid1")).Rows[index].Activate();
        }

        // Das Eingabefeld hinter seiner Beschriftung im Detaildialog
        private static Control Feld(Form details, string ueberschrift)
        {
            // Inputs follow their labels in the panel's control order, so the control right after
            // the matching Label is the field. An unknown caption throws ArgumentException
            // carrying the caption.
            Control.ControlCollection felder = ((Control)Privat(details, "pnlFelder")).Controls;
            for (int i = 0; i < felder.Count; i++)
                if (felder[i] is Label && felder[i].Text == ueberschrift) return felder[i + 1];
            throw new ArgumentException(ueberschrift);
        }

        // "Beschriftung=Wert;..." in den Detaildialog eintragen und speichern
        private static void Eingeben(Form details, string eingaben)
        {
            // Example: "Nr=3;Bezeichnung=Bier;MwStKz=1" yields three caption/value pairs.
            // RemoveEmptyEntries makes a trailing ';' harmless, and an empty string sets nothing
            // and only clicks save.
            foreach (string e in eingaben.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
            {
                string[] t = e.Split('=');
                Control feld = Feld(details, t[0]);
                // Check boxes go through bool.Parse, so their value must be "true" or "false";
                // every other control gets the text as written.
                if (feld is CheckBox) ((CheckBox)feld).Checked = bool.Parse(t[1]);
                else feld.Text = t[1];
            }
            // Saving is posted like any click, so a message raised by the save is handled by the
            // next registered step.
            Klicken(details, "uBtnSpeichern");
        }

        // Schritt für T, wenn T das oberste Fenster ist (kein Dialog und keine Meldung über ihm offen)
        private Maskenbedienung Oben<T>(Action<T> aktion) where T : Form
        {
            // A step matches only when the form is a T and is also the last visible entry in
            // Application.OpenForms. While a detail dialog or message box is open above the mask,
            // the mask is not last and a step for it does not match.
            return bedienung.Bei(f => f is T && f == Application.OpenForms.Cast<Form>().LastOrDefault(x => x.Visible), f => aktion((T)f));
        }

        [Fact]
        public void Warengruppen_anlegen_aendern_loeschen()
        {
            // Database values are read inside the steps while the mask is still open and are
            // asserted only after ShowWarengruppen returns.
            object nachAnlegen = null, nachAendern = null;
            bedienung.Bei<formKAWGSQL>(f => Klicken(f, "uBtnNeu"))
                .Bei<StammdatenDetails>(f => Eingeben(f, "Nr=3;Bezeichnung=Bier;MwStKz=1"));
            // erst wenn die Maske nach dem Speichern neu gelesen hat: sie steht schon oben, während
            // ShowDialog des Detaildialogs noch zurückkehrt
            bedienung.Bei(f => f is formKAWGSQL && f == Application.OpenForms.Cast<Form>().LastOrDefault(x => x.Visible) && ((UltraGrid)Privat(f, "ultraGrid1")).Rows.Count == 1,
                f => { nachAnlegen = Wert("SELECT wgbez FROM kawgsql WHERE wgnr = 3"); ZeileWaehlen(f, 0); Klicken(f, "uBtnAendern"); })
                .Bei<StammdatenDetails>(f => Eingeben(f, "Bezeichnung=Fassbier"));
            // After the rename is saved, the name is read back, row 0 is deleted and the
            // "löschen?" confirmation is handled by the chained Meldung step.
            Oben<formKAWGSQL>(f => { nachAendern = Wert("SELECT wgbez FROM kawgsql WHERE wgnr = 3"); ZeileWaehlen(f, 0); Klicken(f, "uBtnLoeschen"); })
                .Meldung("löschen?");
            // Closing the mask is the last step; the Show call below must return before any
            // assertion runs.
            Oben<formKAWGSQL>(f => f.Close());

            // All steps are registered before this call, because it opens the mask and control
            // comes back only after the steps have run.
            db.SqlHandler.ShowWarengruppen(false);

            Assert.False(bedienung.Notbremse);
            Assert.Equal("Bier", Convert.ToString(nachAnlegen).Trim());
            Assert.Equal("Fassbier", Convert.ToString(nachAendern).Trim());
            // The table is empty again, so the delete took effect after the rename.
            Assert.Equal(0, Convert.ToInt32(Wert("SELECT COUNT(*) FROM kawgsql")));
            // gespeichert: der Aufrufer liest die Artikeldaten neu
            Assert.Equal(1100, db.SqlHandler.ArtikelReturnValue);
        }

        // Jede Maske über ihren Show*-Aufruf: eine Zeile ihrer Tabelle anlegen (die Masken, die nur
        // ändern: die vorhandene Zeile ändern) und sie in der Tabelle finden.
        [Theory]
        [InlineData("ShowEinstAllg", "UPDATE kafasql SET faort = 'Wien'", "Ort=Innsbruck", "kafasql WHERE fakey = 'FA' AND faort = 'Innsbruck'")]
        [InlineData("ShowBelegnummern", null, "BonNr=100", "kafanrsql WHERE fanrkey = 'FANR' AND fanrbonr = 100")]
        [InlineData("ShowPasswoerter", "INSERT INTO kafaupsql (faupsortnr, faupcodecobol, faupbez) VALUES (10, 'ART', 'Artikel')", "Ebene1=true", "kafaupsql WHERE faupsortnr = 10 AND faupberechtigung1 = 1")]
        [InlineData("ShowSteuertabelle", null, "MwSt1=20;KücheMwSt=true", "kafastsql WHERE fastkey = 'FAST' AND fastmwpr1 = 20 AND fastkumw = 1")]
        [InlineData("ShowWaehrungen", null, "Kurz1=CHF;Bezeichnung1=Franken", "kafawaesql WHERE fawaekey = 'FAWAE' AND fawaekurz1 = 'CHF'")]
        [InlineData("ShowArtikel", null, "ArtikelNr=1001;Bezeichnung=Cola;Einheit=l;Rabattfähig=true", "kaarsql WHERE arnr = 1001 AND arbez = 'Cola' AND arrabattfaehig = 1")]
        [InlineData("ShowWarengruppen", null, "Nr=3;Bezeichnung=Bier;MwStKz=1", "kawgsql WHERE wgnr = 3 AND wgmwkz = 1")]
        [InlineData("ShowWarenhauptgruppen", null, "Nr=2;Bezeichnung=Getränke", "kawhsql WHERE whnr = 2 AND whbez = 'Getränke'")]
        [InlineData("ShowBetriebe", null, "Nr=1;Bezeichnung=Hauptbetrieb", "kabesql WHERE besqlnr = 1 AND besqlbez = 'Hauptbetrieb'")]
        [InlineData("ShowChipgruppen", null, "Nr=5;Bezeichnung=Personal", "kacgsql WHERE cgnr = 5 AND cgname = 'Personal'")]
        [InlineData("ShowInterneKonten", null, "Kurzbez=PE;Bezeichnung=Personal", "kakisql WHERE kikurz = 'PE' AND kibez = 'Personal'")]
        [InlineData("ShowLager", null, "Nr=1;Bezeichnung=Keller", "kalasql WHERE lasqlnr = 1 AND lasqlbez = 'Keller'")]
        [InlineData("ShowLieferanten", null, "Nr=12;Name=Brauerei;NettoDrucken=true", "kalisql WHERE lisqlnr = 12 AND lisqlname = 'Brauerei' AND lisqldrnetto = 1")]
        [InlineData("ShowTischgruppen", null, "Nr=1;Bezeichnung=Terrasse", "katgsql WHERE tgnr = 1 AND tgbez = 'Terrasse'")]
        [InlineData("ShowZahlungsarten", null, "Kurzbez=BA;Bezeichnung=Bar;SummeCash=true", "kazasql WHERE zakurz = 'BA' AND zasummecash = 1")]
        [InlineData("ShowGutscheine", null, "GutscheinNr=500;Sort=1", "kagssql WHERE gsnr = 500 AND gssort = 1")]
        [InlineData("ShowKassabuch", null, "Nr=1", "kakbsql WHERE kbnr = 1")]
        public void Maske_legt_eine_Zeile_ihrer_Tabelle_an(string show, string vorher, string eingaben, string zeile)
        {
            // With a setup statement the row already exists, so the step edits grid row 0 instead
            // of creating a row; only the general-settings and password cases run this way.
            if (vorher != null) Ausfuehren(vorher);
            bedienung.Bei<StammdatenMaske>(f =>
            {
                if (vorher == null) Klicken(f, "uBtnNeu");
                else { ZeileWaehlen(f, 0); Klicken(f, "uBtnAendern"); }
            }).Bei<StammdatenDetails>(f => Eingeben(f, eingaben));
            Oben<StammdatenMaske>(f => f.Close());

            // The Show method is looked up by its name from InlineData; GetMethod(string) throws
            // AmbiguousMatchException if that name is overloaded.
            MethodInfo m = typeof(clsSqlHandler).GetMethod(show);
            // Every bool parameter gets false and every other parameter gets a boxed int 0; two
            // bool and two int parameters therefore give (false, false, 0, 0).
            m.Invoke(db.SqlHandler, m.GetParameters().Select(p => p.ParameterType == typeof(bool) ? (object)false : 0).ToArray());

            Assert.False(bedienung.Notbremse);
            // zeile carries table and condition, so for Warengruppen the query is "SELECT COUNT(*)
            // FROM kawgsql WHERE wgnr = 3 AND wgmwkz = 1", and it must find exactly one row with
            // the entered values.
            Assert.Equal(1, Convert.ToInt32(Wert("SELECT COUNT(*) FROM " + zeile)));
        }

        [Fact]
        public void Leerer_und_doppelter_Schluessel_werden_abgewiesen()
        {
            // The row with key BA exists before the mask opens, so the second save attempt
            // collides with it.
            Ausfuehren("INSERT INTO kazasql (zakurz, zabez) VALUES ('BA', 'Bar')");
            // Saving with only a Bezeichnung must be refused with the Kurzbez message, and the
            // dialog stays open for the next step.
            bedienung.Bei<formKAZASQL>(f => Klicken(f, "uBtnNeu"))
                .Bei<StammdatenDetails>(f => Eingeben(f, "Bezeichnung=Karte"))
                .Meldung("Bitte Kurzbez eingeben");
            // The still-open dialog now gets the existing key BA, and the save must report it as
            // already present.
            Oben<StammdatenDetails>(f => Eingeben(f, "Kurzbez=BA"))
                .Meldung("bereits vorhanden");
            // Cancel discards the dialog; the assertions show that the original row keeps its name
            // and that no second row was added.
            Oben<StammdatenDetails>(f => Klicken(f, "uBtnAbbrechen"));
            Oben<formKAZASQL>(f => f.Close());

            db.SqlHandler.ShowZahlungsarten(false);

            Assert.False(bedienung.Notbremse);
            Assert.Equal(1, Convert.ToInt32(Wert("SELECT COUNT(*) FROM kazasql")));
            Assert.Equal("Bar", Convert.ToString(Wert("SELECT zabez FROM kazasql")).Trim());
        }

        // Eine Zahl als Schlüssel: leer gelassen abgewiesen (nicht als 0 gespeichert); die Nr (DECIMAL(3,0))
        // steht nach dem Verlassen des Feldes ohne Nachkommastellen da, auch in der Meldung.
        [Fact]
        public void Leere_Nr_wird_abgewiesen_und_doppelte_Nr_als_ganze_Zahl_gemeldet()
        {
            // Group 10 exists beforehand, so entering 10 in the Nr field must collide with it.
            Ausfuehren("INSERT INTO kawgsql (wgnr, wgbez) VALUES (10, 'Bier')");
            bedienung.Bei<formKAWGSQL>(f => Klicken(f, "uBtnNeu"))
                .Bei<StammdatenDetails>(f => Eingeben(f, "Bezeichnung=Wein"))
                .Meldung("Bitte Nr eingeben");
            // This is the same dialog after the first refusal, now with a number that already
            // exists.
            Oben<StammdatenDetails>(f =>
            {
                XTextBox.XTextBox nr = (XTextBox.XTextBox)Feld(f, "Nr");
                nr.Text = "10";
                nr.FormateXTextBox();   // wie beim Verlassen des Feldes
                Klicken(f, "uBtnSpeichern");
            }).Meldung("Warengruppen 10 bereits vorhanden!");
            Oben<StammdatenDetails>(f => Klicken(f, "uBtnAbbrechen"));
            Oben<formKAWGSQL>(f => f.Close());

            db.SqlHandler.ShowWarengruppen(false);

            Assert.False(bedienung.Notbremse);
            // Both refused saves leave only the pre-existing group 10.
            Assert.Equal(1, Convert.ToInt32(Wert("SELECT COUNT(*) FROM kawgsql")));
        }

        [Fact]
        public void Tischbereiche_werden_mit_ihrer_Tischgruppe_geloescht()
        {
            // Group 1 owns two table ranges (1-20 and 50-60) and group 2 owns one (100-120).
            Ausfuehren("INSERT INTO katgsql (tgnr, tgbez) VALUES (1, 'Terrasse'), (2, 'Saal')");
            Ausfuehren("INSERT INTO katgtisql (tgtinr, tgtizeilennr, tgtitinrv, tgtitinrb) VALUES (1, 1, 1, 20), (1, 2, 50, 60), (2, 1, 100, 120)");
            // Row 0 is expected to be group 1, and deleting it must also remove its ranges in
            // katgtisql.
            bedienung.Bei<formKATGSQL>(f => { ZeileWaehlen(f, 0); Klicken(f, "uBtnLoeschen"); })
                .Meldung("löschen?");
            Oben<formKATGSQL>(f => f.Close());

            db.SqlHandler.ShowTischgruppen(false);

            Assert.False(bedienung.Notbremse);
            // Only group 2 remains, so the single tgnr read back is 2.
            Assert.Equal(2, Convert.ToInt32(Wert("SELECT tgnr FROM katgsql")));
            // The sum shows which ranges survive: all three would give 1 + 1 + 2 = 4, while group
            // 2's single range alone gives 2.
            Assert.Equal(2, Convert.ToInt32(Wert("SELECT SUM(tgtinr) FROM katgtisql")));
        }

        [Fact]
        public void Belegnummern_zeigen_und_schreiben_nur_ihre_feste_Zeile()
        {
            // The second row under another key shows whether the mask ignores rows other than
            // FANR.
            Ausfuehren("INSERT INTO kafanrsql (fanrkey, fanrbonr) VALUES ('FANR', 7), ('ALT', 9)");
            int gezeigt = -1;
            bool loeschenSichtbar = true, schluesselFrei = true;
            string schluessel = null;
            // The first step records the grid row count and the delete button's visibility, then
            // clicks New.
            bedienung.Bei<formKAFANRSQL>(f =>
            {
                gezeigt = ((UltraGrid)Privat(f, "ultraGrid1")).Rows.Count;
                loeschenSichtbar = ((Control)Privat(f, "uBtnLoeschen")).Visible;
                Klicken(f, "uBtnNeu");
            }).Bei<StammdatenDetails>(f =>
            {
                // The key field arrives preset to FANR and disabled, so a new record can only
                // target the existing fixed row, and saving reports it as already present.
                schluessel = Feld(f, "Schlüssel").Text;
                schluesselFrei = Feld(f, "Schlüssel").Enabled;
                Eingeben(f, "BonNr=1");
            }).Meldung("bereits vorhanden");
            Oben<StammdatenDetails>(f => Klicken(f, "uBtnAbbrechen"));
            Oben<formKAFANRSQL>(f => f.Close());

            db.SqlHandler.ShowBelegnummern(false);

            Assert.False(bedienung.Notbremse);
            Assert.Equal(1, gezeigt);
            Assert.False(loeschenSichtbar);
            Assert.Equal("FANR", schluessel);
            Assert.False(schluesselFrei);
            // The refused save leaves BonNr 7 on FANR and keeps both rows, including the ALT row.
            Assert.Equal(7, Convert.ToInt32(Wert("SELECT fanrbonr FROM kafanrsql WHERE fanrkey = 'FANR'")));
            Assert.Equal(2, Convert.ToInt32(Wert("SELECT COUNT(*) FROM kafanrsql")));
        }

        [Fact]
        public void Allgemeine_Einstellungen_lassen_Firmenname_und_Lizenz_unberuehrt()
        {
            // Warenwirtschaft 2 (Kost) ist eine Zahl, kein Schalter
            Ausfuehren("UPDATE kafasql SET fawawi = 2");
            // The licence value is captured before the mask opens, so the equality check below
            // shows that saving left it untouched, whatever it holds.
            object lizenz = Wert("SELECT falizenznr6 FROM kafasql");
            bool neuSichtbar = true, nameFrei = true, lizenzFeld = true;
            // Before editing, the step records that New is hidden, that the company-name field is
            // disabled and that no field label contains "Lizenz". A company name is still typed
            // in, so the assertions can show that saving ignores it.
            bedienung.Bei<formKAFAEAGSQL>(f => { neuSichtbar = ((Control)Privat(f, "uBtnNeu")).Visible; ZeileWaehlen(f, 0); Klicken(f, "uBtnAendern"); })
                .Bei<StammdatenDetails>(f => { nameFrei = Feld(f, "Firmenname").Enabled; lizenzFeld = ((Control)Privat(f, "pnlFelder")).Controls.OfType<Label>().Any(l => l.Text.Contains("Lizenz")); Eingeben(f, "Firmenname=Fremd;Ort=Innsbruck"); });
            Oben<formKAFAEAGSQL>(f => f.Close());

            db.SqlHandler.ShowEinstAllg(false);

            Assert.False(bedienung.Notbremse);
            Assert.False(neuSichtbar);
            Assert.False(nameFrei);
            Assert.Equal("Gasthof Linde", Convert.ToString(Wert("SELECT faname FROM kafasql")).Trim());
            Assert.False(lizenzFeld);
            Assert.Equal(lizenz, Wert("SELECT falizenznr6 FROM kafasql"));
            Assert.Equal("Innsbruck", Convert.ToString(Wert("SELECT faort FROM kafasql")).Trim());
            // The value 2 survives the save unchanged.
            Assert.Equal(2, Convert.ToInt32(Wert("SELECT fawawi FROM kafasql")));
            Assert.Equal(1111, db.SqlHandler.ArtikelReturnValue);
        }

        [Fact]
        public void Artikel_aus_dem_Boniersystem_uebernehmen_gibt_seine_Nummer_zurueck()
        {
            Ausfuehren("INSERT INTO kaarsql (arnr, arbez) VALUES (1001, 'Cola'), (1002, 'Fanta')");
            // Row index 1 is the second grid row, expected to hold article 1002. No Close step
            // follows, so the Uebernehmen click must itself end the mask for ShowArtikel to
            // return.
            bedienung.Bei<formKAARSQL>(f => { ZeileWaehlen(f, 1); Klicken(f, "uBtnUebernehmen"); });

            // Here the second flag is true, unlike the reflective runs where every flag is false.
            db.SqlHandler.ShowArtikel(false, true, 0, 0);

            Assert.False(bedienung.Notbremse);
            // The number of the chosen article comes back through ArtikelReturnValue.
            Assert.Equal(1002, db.SqlHandler.ArtikelReturnValue);
        }
    }
}
