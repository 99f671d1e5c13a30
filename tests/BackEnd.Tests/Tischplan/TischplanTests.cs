/*
 * Tests the table plan form (formTischplan) that clsSqlHandler.ShowTischplan opens, each on a
 * freshly seeded database. Helpers write rooms, tables and reservations straight into the tables
 * the form reads. They fake mouse input by calling the protected OnMouse* handlers through
 * reflection, and they find table buttons by searching the control tree for the type name
 * clsTischButton. Each test registers steps on a Maskenbedienung that operate the form while
 * ShowTischplan blocks. Afterwards it checks database rows, the handler's Telvevex return values
 * or values captured inside the steps. The class belongs to the "BackOfficeDatenbank" xUnit
 * collection, so xUnit never runs it in parallel with the other classes in that collection.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using BackEnd.Tests.DorraVo;
using DorraVo;
using Pervasive.Data.SqlClient;
using StartProgramm;
using Tischplan;
using Xunit;
using static BackEnd.Tests.DorraVo.Maskenbedienung;

namespace BackEnd.Tests.Tischplan
{
    // Der Tischplan (formTischplan), wie das Back office ihn öffnet: clsSqlHandler.ShowTischplan auf einer frischen
    // Datenbank mit den Grunddaten des Starts (Firma mit Kassendatum, Arbeitsstation).
    [Collection("BackOfficeDatenbank")]
    public class TischplanTests
    {
        // wie StartProgramm: Tisch-, Raumgestaltung, Tische verschieben, jeder auf jeden Tisch, Drucken,
        // Tischreservierung; Raum 1; Stelle 14 der Liste: abmelden nach Minuten
        private const string TISCHPLAN = "11010001010000100000000" + "1|0|0|0| | | |0| |0|0| || |0| |0";
        /// <summary>
        /// Identical to TISCHPLAN except that the field at zero-based index 14 of the '|'-separated
        /// list is 1 instead of 0.
        /// </summary>
        private const string TISCHPLAN_ABMELDEN = "11010001010000100000000" + "1|0|0|0| | | |0| |0|0| || |1| |0";

        /// <summary>
        /// A PsqlParameter argument is passed as it is, so callers can fix the type (as
        /// Reservierung does for DATE and TIME); any other value is wrapped. The parameters fill
        /// the ? placeholders in argument order, and the shared name "p" does not matter.
        /// </summary>
        private static void Sql(BackOfficeDatenbank db, string sql, params object[] werte)
        {
            PsqlCommand cmd = new PsqlCommand(sql, db.SqlHandler.con);
            foreach (object w in werte) cmd.Parameters.Add(w as PsqlParameter ?? new PsqlParameter("p", w));
            cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Each row becomes one string with its trimmed column values joined by single spaces, so
        /// expectations are written like "1 1 100 Button 1".
        /// </summary>
        private static List<string> Abfrage(BackOfficeDatenbank db, string sql)
        {
            List<string> l = new List<string>();
            using (PsqlDataReader dr = new PsqlCommand(sql, db.SqlHandler.con).ExecuteReader())
                while (dr.Read()) l.Add(string.Join(" ", Enumerable.Range(0, dr.FieldCount).Select(i => Convert.ToString(dr.GetValue(i)).Trim())));
            return l;
        }

        private static BackOfficeDatenbank Datenbank()
        {
            BackOfficeDatenbank db = new BackOfficeDatenbank();
            // der Tischplan übernimmt Größe und Lage der Hauptmaske
            db.SqlHandler.FormHauptmaske = new Form { Size = new System.Drawing.Size(1024, 768) };
            Grunddaten.Anlegen(db.SqlHandler, db.WSNR);
            return db;
        }

        // Räume und Tische, wie der Tischplan sie schreibt (RaumAnlegen, TischAnlegen)
        private static void Raum(BackOfficeDatenbank db, int nr, string name, params long[] tische)
        {
            // raumindex and raumnummer both get the room number; colours and font are fixed
            // values.
            Sql(db, "INSERT INTO katpsqlraum (raumindex, raumnummer, raumbezeichnung, raumfarbe, schriftfarbe, raumschriftart, schriftgroesse, raucher) " +
                    "VALUES (?, ?, ?, -2894893, -16777216, 'Microsoft Sans Serif', 14, 0)", nr, nr, name);
            // Each table's id is its number, buttonx is (number % 10) * 120 and y is 50, with a
            // size of 80 x 60. Table 12 is therefore at (240, 50); tables 11, 21 and 31 all sit at
            // x 120.
            foreach (long tisch in tische)
                Sql(db, "INSERT INTO katpsqltipl (id, tischnummer, raum, buttonx, buttony, sizew, sizeh, buttontag, tischfarbe, tischfarbe2, schriftfarbe, " +
                        "schriftgroesse, schriftart, tischrund, winkel, sichtbar, personen, alternatetable, alternatetable2, zusatzelement) " +
                        "VALUES (?, ?, ?, ?, 50, 80, 60, ?, -32944, -32944, -16777216, 12, 'Microsoft Sans Serif', 0, 0, 1, 1, 0, 0, 0)",
                        (int)tisch, tisch, nr, (int)(tisch % 10) * 120, "Button " + tisch);
        }

        private static T Wert<T>(object o, string name)
        {
            // Reads a public instance property by reflection; if no such property exists,
            // GetProperty gives null and the call throws.
            return (T)o.GetType().GetProperty(name).GetValue(o);
        }

        private static void Klick(object o, string knopf)
        {
            // Unlike Zugriff.Klick, this clicks at once, inside the running step, so the next
            // statement already sees the result.
            Feld<Button>(o, knopf).PerformClick();
        }

        // Maus drücken und loslassen an einer Stelle des Steuerelements
        private static void Maus(Control c, int x, int y)
        {
            // Calling the protected handlers directly needs no window message or real cursor; x
            // and y are relative to the control. Down always comes before up, as a real click
            // would.
            foreach (string m in new[] { "OnMouseDown", "OnMouseUp" })
                typeof(Control).GetMethod(m, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(c, new object[] { new MouseEventArgs(MouseButtons.Left, 1, x, y, 0) });
        }

        // die Tischknöpfe (clsTischButton) der Maske
        private static List<Button> Tische(Control c)
        {
            // Searches depth first through every nested container, because table buttons sit
            // inside the room panels and not directly on the form.
            List<Button> l = new List<Button>();
            foreach (Control k in c.Controls)
            {
                if (k.GetType().Name == "clsTischButton") l.Add((Button)k);
                l.AddRange(Tische(k));
            }
            return l;
        }

        private static Button Tisch(Form f, double nr)
        {
            // Single throws if no table, or more than one, has this number; TischNr is compared as
            // a double.
            return Tische(f).Single(t => Wert<double>(t, "TischNr") == nr);
        }

        [Fact]
        public void Raum_und_zwei_Tische_werden_gespeichert_und_beim_naechsten_Start_gezeigt()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                bedienung.Bei<formTischplan>(f =>
                {
                    // Creates a room first, because table creation places tables into the current
                    // room's TischPanel.
                    Klick(f, "btnRaumMenu");
                    Klick(f, "btnRaumAnlegen");
                    Klick(f, "btnRaumBeenden");
                    Klick(f, "btnTischMenu");
                    Klick(f, "btnTischAnlegen");
                    Control raum = Wert<Control>(Feld<object>(f, "RaumAktuell"), "TischPanel");
                    // In table-creation mode each click on the panel places a table there; x 100
                    // and x 300 later appear as buttonx.
                    Maus(raum, 100, 100);
                    Maus(raum, 300, 100);
                    Klick(f, "btnTischLabelBearbeiten");
                    foreach (Button tisch in Tische(f))
                    {
                        Maus(tisch, 5, 5);
                        // The table at x 100 (left < 200) gets number 1 and the one at x 300 gets
                        // number 2, so the expected rows do not depend on the search order.
                        Feld<TextBox>(f, "xtbTischBearbNr").Text = tisch.Left < 200 ? "1" : "2";
                        Klick(f, "btnTischBearbOK");
                    }
                    Klick(f, "btnTischMenuBeenden");
                    f.Close();
                });
                db.SqlHandler.ShowTischplan(false, true, false, TISCHPLAN);

                Assert.False(bedienung.Notbremse);
                Assert.Equal(new List<string> { "1" }, Abfrage(db, "SELECT raumnummer FROM katpsqlraum"));
                Assert.Equal(new List<string> { "1 1 100 Button 1", "2 1 300 Button 2" }, Abfrage(db, "SELECT tischnummer, raum, buttonx, buttontag FROM katpsqltipl ORDER BY tischnummer"));

                // nächster Start des Back office auf derselben Datenbank
                clsSqlHandler zweiter = new clsSqlHandler(db.WSNR, 1, db.Ordner);
                zweiter.OpenDatabase(1);
                zweiter.FormHauptmaske = db.SqlHandler.FormHauptmaske;
                List<double> gezeigt = null;
                // A step added to the same bedienung after the first run; it records the numbers
                // of the visible tables, sorted.
                bedienung.Bei<formTischplan>(f => { gezeigt = Tische(f).Where(t => t.Visible).Select(t => Wert<double>(t, "TischNr")).OrderBy(n => n).ToList(); f.Close(); });
                zweiter.ShowTischplan(false, true, false, TISCHPLAN);
                zweiter.CloseDB_Connection();
                Assert.Equal(new List<double> { 1, 2 }, gezeigt);
            }
        }

        // Ein Label aus dem Tischplan des Back office im Raum: ObraNix auf derselben Datenbank gibt beim Klick
        // auf einen Tisch dessen Nummer mal 100
        [Fact]
        public void Mit_Label_aus_dem_Tischplan_gibt_ObraNix_beim_Klick_die_Tischnummer()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                // Tables 11 and 12 in room 1, written directly instead of through the plan.
                Raum(db, 1, "Restaurant", 11, 12);
                bedienung.Bei<formTischplan>(f =>
                {
                    Klick(f, "btnTischMenu");
                    Klick(f, "btnLabelAnlegen");
                    Feld<TextBox>(f, "tbLabelAnlegenText").Text = "Bar";
                    // In label-creation mode a click on the panel places the label with the text
                    // entered above.
                    Maus(Wert<Control>(Feld<object>(f, "RaumAktuell"), "TischPanel"), 400, 300);
                    Klick(f, "btnTischMenuBeenden");
                    f.Close();
                });
                db.SqlHandler.ShowTischplan(false, true, false, TISCHPLAN);
                // Exactly one label row for room 1 proves that the plan saved it before ObraNix
                // reads the database.
                Assert.Single(Abfrage(db, "SELECT bezeichnung FROM katpsqllabel WHERE raum = 1"));

                // wie der Start von ObraNix (My.MyApplication), in deutscher Schreibweise wie unter LANG=de_DE
                System.Globalization.CultureInfo kultur = System.Threading.Thread.CurrentThread.CurrentCulture;
                // Restored in finally, so a failure here does not leave de-DE for later tests.
                System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("de-DE");
                try
                {
                    using (ObraNix.frmTischplanPVSW obraNix = new ObraNix.frmTischplanPVSW(0, 0, 0, "localhost", db.Datenbank, new BtrvAccessIxvaza.BtrvAccessIxvaza(db.DatenPfad)))
                    {
                        obraNix.Show();
                        Application.DoEvents();
                        // Declared as null first so the lambda can call itself to walk all nested
                        // controls.
                        Func<Control, IEnumerable<Control>> alle = null;
                        alle = c => c.Controls.Cast<Control>().SelectMany(k => new[] { k }.Concat(alle(k)));
                        // The button captioned "12" is table 12; clicking it through
                        // OnMouseDown/OnMouseUp is what triggers the hand-over.
                        Maus(alle(obraNix).OfType<Button>().First(b => b.Visible && b.Text == "12"), 5, 5);
                        Assert.Equal(1200L, obraNix.Tischnummer_GALRETOR_uebergeben());
                    }
                }
                finally { System.Threading.Thread.CurrentThread.CurrentCulture = kultur; }
                Assert.False(bedienung.Notbremse);
            }
        }

        [Fact]
        public void Tisch_per_Klick_oder_Nummer_und_OK_wird_geoeffnet()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Raum(db, 1, "Restaurant", 11, 12);
                // Clicking a table closes the plan and leaves the result on the handler, so this
                // step needs no Close.
                bedienung.Bei<formTischplan>(f => Maus(Tisch(f, 12), 5, 5));
                db.SqlHandler.ShowTischplan(false, true, false, TISCHPLAN);
                Assert.Equal(clsSqlHandler.enumTelvevexReturnValue.TischOeffnen, db.SqlHandler.TelvevexReturnValue);
                // The table number goes out multiplied by 100 and zero-padded to 16 digits: 12
                // becomes "0000000000001200". The room number is padded to two digits.
                Assert.Equal("0000000000001200", db.SqlHandler.TelvevexTischNr);
                Assert.Equal("01", db.SqlHandler.TelvevexRaumNr);

                bool offenBei0 = false;
                bedienung.Bei<formTischplan>(f =>
                {
                    // eine Nummer unter 1 öffnet nichts, die Maske bleibt offen
                    Feld<TextBox>(f, "xtbTischNr").Text = "0";
                    // Number 0 is below 1, so OK keeps the form open; offenBei0 captures that
                    // before the second entry.
                    Klick(f, "btnOK");
                    offenBei0 = f.Visible;
                    Feld<TextBox>(f, "xtbTischNr").Text = "11";
                    // Table 11 exists, so OK closes the plan with "0000000000001100".
                    Klick(f, "btnOK");
                });
                db.SqlHandler.ShowTischplan(false, true, false, TISCHPLAN);
                Assert.True(offenBei0);
                Assert.Equal(clsSqlHandler.enumTelvevexReturnValue.TischOeffnen, db.SqlHandler.TelvevexReturnValue);
                Assert.Equal("0000000000001100", db.SqlHandler.TelvevexTischNr);
                Assert.False(bedienung.Notbremse);
            }
        }

        // wie das Reservierungsprogramm sie schreibt (ReservationData.GetInsertSqlParameters): Tag als DATE, Zeiten als TIME
        [Fact]
        public void Drucken_gibt_den_Raum_ueber_die_Vorlage_aus()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Raum(db, 1, "Terrasse", 1);
                string ordner = Path.Combine(db.Ordner, "Ausgabe");
                // Reset in finally so later tests do not write their reports into this folder.
                Environment.SetEnvironmentVariable("STIMULSOFT_AUSGABE", ordner);
                try
                {
                    bedienung.Bei<formTischplan>(f => { Klick(f, "btnDrucken"); f.Close(); });
                    db.SqlHandler.ShowTischplan(false, true, false, TISCHPLAN);
                }
                finally { Environment.SetEnvironmentVariable("STIMULSOFT_AUSGABE", null); }

                Assert.False(bedienung.Notbremse);
                // Exactly one file whose name begins with DA4_Tischplan_ must exist; "[Raum]" and
                // the room name must both appear in its text.
                string text = File.ReadAllText(Directory.GetFiles(ordner, "DA4_Tischplan_*").Single());
                Assert.Contains("[Raum]", text);
                Assert.Contains("Terrasse", text);
            }
        }

        private static void Reservierung(BackOfficeDatenbank db, long tisch, DateTime tag, string status)
        {
            // DATE and TIME values are sent as typed parameters, since a plain DateTime parameter
            // would not carry those column types.
            Func<PsqlDbType, DateTime, PsqlParameter> p = (typ, wert) => { PsqlParameter par = new PsqlParameter("p", typ); par.Value = wert; return par; };
            // The seven placeholders take, in order: id, status, datefrom, dateto, timefrom,
            // timeto and tablenr. Each reservation runs from 18:00 to 20:00 on the given day.
            Sql(db, "INSERT INTO karessql (id, art, status, datefrom, dateto, timefrom, timeto, tablenr, roomnumber, guestid, titel, anrede, name, vorname, telefon, email, " +
                    "personen, kinder, klkinder, notiz, notizs, raucher, statusbez, hotelgast, hotelganr) VALUES (?, 'T', ?, ?, ?, ?, ?, ?, 0, '', '', 'Herr', 'Muster', '', '', '', 2, 0, 0, '', '', 0, '', 0, '')",
                    Guid.NewGuid().ToString(), status, p(PsqlDbType.Date, tag), p(PsqlDbType.Date, tag), p(PsqlDbType.Time, tag.AddHours(18)), p(PsqlDbType.Time, tag.AddHours(20)), tisch);
        }

        [Fact]
        public void Reservierungen_des_gewaehlten_Tages_zeigen_ihr_Symbol()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                // Table 11 gets status A today, table 12 gets N today and table 13 gets A
                // tomorrow.
                Raum(db, 1, "Restaurant", 11, 12, 13);
                Reservierung(db, 11, DateTime.Today, "A");
                Reservierung(db, 12, DateTime.Today, "N");
                Reservierung(db, 13, DateTime.Today.AddDays(1), "A");
                List<string> heute = null, morgen = null;
                // One string per table in number order: the status of each of its reservations,
                // with "+Symbol" added where an icon was set.
                Func<Form, List<string>> symbole = f => Tische(f).OrderBy(t => Wert<double>(t, "TischNr"))
                    .Select(t => string.Join(",", Wert<List<clsReservierung>>(t, "Reservierungen").Select(r => r.Status + (r.Icon != null ? "+Symbol" : "")))).ToList();
                bedienung.Bei<formTischplan>(f =>
                {
                    heute = symbole(f);
                    // Changing only the picker's value must reload the reservations; today's
                    // entries then drop off tables 11 and 12.
                    Feld<DateTimePicker>(f, "dtPickerRes").Value = DateTime.Today.AddDays(1);
                    morgen = symbole(f);
                    f.Close();
                });
                db.SqlHandler.ShowTischplan(false, true, false, TISCHPLAN);

                // The expected strings show that status A is shown as Offen and N as Angekommen.
                Assert.Equal(new List<string> { "Offen+Symbol", "Angekommen+Symbol", "" }, heute);
                Assert.Equal(new List<string> { "", "", "Offen+Symbol" }, morgen);
            }
        }

        [Fact]
        public void Wiederholtes_Verweilen_auf_einem_reservierten_Tisch_nutzt_einen_Tooltip_der_Maske()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Raum(db, 1, "Restaurant", 11);
                Reservierung(db, 11, DateTime.Today, "A");
                List<ToolTip> tooltips = null;
                string text = null;
                bedienung.Bei<formTischplan>(f =>
                {
                    Button tisch = Tisch(f, 11);
                    // Three hovers on the same table must not add three ToolTip components.
                    for (int i = 0; i < 3; i++)
                        typeof(Control).GetMethod("OnMouseHover", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(tisch, new object[] { EventArgs.Empty });
                    // Counts the ToolTip components held by the form's designer container; the
                    // text is read only when there is exactly one.
                    tooltips = Feld<System.ComponentModel.IContainer>(f, "components").Components.OfType<ToolTip>().ToList();
                    text = tooltips.Count == 1 ? tooltips[0].GetToolTip(tisch) : null;
                    f.Close();
                });
                db.SqlHandler.ShowTischplan(false, true, false, TISCHPLAN);

                Assert.False(bedienung.Notbremse);
                // ein Tooltip, den die Maske beim Schließen mit freigibt, statt eines neuen je Verweilen
                Assert.Single(tooltips);
                Assert.Contains("Herr Muster", text);
            }
        }

        [Fact]
        public void Ohne_Eingabe_meldet_der_Zeitgeber_ab_nur_nicht_mit_Kellnerschloss()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Raum(db, 1, "Restaurant", 11);
                // mit Kellnerschloss: nach zwei Takten des Zeitgebers noch offen
                DateTime bis = DateTime.MaxValue;
                bool offen = false;
                // The static dtInput is moved two minutes back so that the timer's next check sees
                // no recent input. The second step fires only once the plan is open and 2.5
                // seconds have passed.
                bedienung.Bei<formTischplan>(f => { formTischplan.dtInput = DateTime.Now.AddMinutes(-2); bis = DateTime.Now.AddSeconds(2.5); })
                         .Bei(f => f is formTischplan && DateTime.Now > bis, f => { offen = f.Visible; f.Close(); });
                // The third argument is true here, the Kellnerschloss case, so the timer must not
                // close the plan.
                db.SqlHandler.ShowTischplan(false, true, true, TISCHPLAN_ABMELDEN);
                Assert.True(offen);

                // ohne: die letzte Eingabe liegt länger als eine Minute zurück, der Tischplan schließt sich
                bedienung.Bei<formTischplan>(f => { formTischplan.dtInput = DateTime.Now.AddMinutes(-2); })
                         .Bei(f => false, f => { });
                // No step closes the form this time; ShowTischplan can only return because the
                // timer logs out.
                db.SqlHandler.ShowTischplan(false, true, false, TISCHPLAN_ABMELDEN);
                Assert.False(bedienung.Notbremse);
                Assert.Equal(clsSqlHandler.enumTelvevexReturnValue.Abmeldung, db.SqlHandler.TelvevexReturnValue);
            }
        }

        // Eine Meldung mit dem Textteil mit "Nein" beantworten.
        private static Maskenbedienung Nein(Maskenbedienung bedienung, string textteil)
        {
            // Setting DialogResult on a modally shown form closes it with that result without
            // clicking any button.
            return bedienung.Bei(f => Maskenbedienung.Texte(f).Any(t => t.Contains(textteil)), f => f.DialogResult = DialogResult.No);
        }

        [Fact]
        public void Vergebene_Tischnummer_wird_abgelehnt()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Raum(db, 1, "Restaurant", 11, 12);
                bool bearbeitungOffen = false;
                bedienung.Bei<formTischplan>(f =>
                {
                    Klick(f, "btnTischMenu");
                    Klick(f, "btnTischLabelBearbeiten");
                    // Selects table 12 for editing and tries to give it number 11, which table 11
                    // already has.
                    Maus(Tisch(f, 12), 5, 5);
                    Feld<TextBox>(f, "xtbTischBearbNr").Text = "11";
                    Klick(f, "btnTischBearbOK");
                }).Meldung("TischNr existiert bereits!").Bei<formTischplan>(f =>
                {
                    // After the rejection message the edit box must still be visible, so a
                    // corrected number can be entered.
                    bearbeitungOffen = Feld<Control>(f, "uGroupBoxTischBearb").Visible;
                    Feld<TextBox>(f, "xtbTischBearbNr").Text = "13";
                    Klick(f, "btnTischBearbOK");
                    Klick(f, "btnTischMenuBeenden");
                    f.Close();
                });
                db.SqlHandler.ShowTischplan(false, true, false, TISCHPLAN);

                Assert.False(bedienung.Notbremse);
                Assert.True(bearbeitungOffen);
                // Ordered by id, which is the original number: the row with id 12 now has table
                // number 13.
                Assert.Equal(new List<string> { "11", "13" }, Abfrage(db, "SELECT tischnummer FROM katpsqltipl ORDER BY id"));
            }
        }

        [Fact]
        public void Ueberlappende_Tische_werden_zusammengelegt_oder_zurueckgesetzt()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Raum(db, 1, "Restaurant", 11, 12, 13);
                System.Drawing.Point? zurueck = null;
                // Presses on table nr, moves it 20 px right of table 11 and releases it. Table 11
                // is at (120, 50), so the target is (140, 50) and the 80 px wide buttons overlap.
                Action<Form, double> aufTisch11 = (f, nr) =>
                {
                    // die Form eines Tisches (Region) entsteht beim Zeichnen
                    f.Refresh();
                    Application.DoEvents();
                    Button tisch = Tisch(f, nr);
                    typeof(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(tisch, new object[] { new MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0) });
                    tisch.Location = Tisch(f, 11).Location + new System.Drawing.Size(20, 0);
                    typeof(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(tisch, new object[] { new MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0) });
                };
                // Move mode must be on before dragging; it is turned off again in the last step.
                bedienung.Bei<formTischplan>(f => { Klick(f, "btnVerschieben"); aufTisch11(f, 12); });
                Nein(bedienung, "Wollen Sie diese Tische zusammenlegen?")
                    .Bei<formTischplan>(f => { zurueck = Tisch(f, 12).Location; aufTisch11(f, 13); })
                    .Meldung("Wollen Sie diese Tische zusammenlegen?")
                    .Bei<formTischplan>(f => { Klick(f, "btnVerschieben"); f.Close(); });
                db.SqlHandler.ShowTischplan(false, true, false, TISCHPLAN);

                Assert.False(bedienung.Notbremse);
                // Nein: Tisch 12 zurück an seinen Platz, nichts gespeichert; Ja: Tisch 13 unsichtbar zu Tisch 11
                Assert.Equal(new System.Drawing.Point(240, 50), zurueck);
                // Table 13 keeps buttonx 360 but is saved with sichtbar 0 after being merged with
                // table 11; table 12 keeps 240.
                Assert.Equal(new List<string> { "11 120 1", "12 240 1", "13 360 0" }, Abfrage(db, "SELECT tischnummer, buttonx, sichtbar FROM katpsqltipl ORDER BY id"));
            }
        }

        [Fact]
        public void Geloeschter_Raum_nimmt_seine_Tische_mit_und_die_folgenden_ruecken_nach()
        {
            using (BackOfficeDatenbank db = Datenbank())
            using (Maskenbedienung bedienung = new Maskenbedienung())
            {
                Raum(db, 1, "Restaurant", 11);
                Raum(db, 2, "Terrasse", 21);
                Raum(db, 3, "Saal", 31);
                bedienung.Bei<formTischplan>(f =>
                {
                    Klick(f, "btnRaumMenu");
                    Klick(f, "btnRaumLoeschen");
                    // Deletes the room at index 1 of the form's ListRaeume by clicking its
                    // RaumButton; the deletion is then confirmed through the message.
                    Wert<Button>(Feld<System.Collections.IList>(f, "ListRaeume")[1], "RaumButton").PerformClick();
                }).Meldung("Raum wirklich löschen?").Bei<formTischplan>(f => { Klick(f, "btnRaumBeenden"); f.Close(); });
                db.SqlHandler.ShowTischplan(false, true, false, TISCHPLAN);

                Assert.False(bedienung.Notbremse);
                // Terrasse is gone and Saal moves from number 3 to 2. Its table 31 follows into
                // room 2, while table 21 is deleted with its room.
                Assert.Equal(new List<string> { "1 Restaurant", "2 Saal" }, Abfrage(db, "SELECT raumnummer, raumbezeichnung FROM katpsqlraum ORDER BY raumnummer"));
                Assert.Equal(new List<string> { "11 1", "31 2" }, Abfrage(db, "SELECT tischnummer, raum FROM katpsqltipl ORDER BY tischnummer"));
            }
        }
    }
}
