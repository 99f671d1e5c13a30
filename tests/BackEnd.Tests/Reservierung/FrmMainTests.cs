/*
 * Drives the reservation form the way a user would, on a fresh back-office database with two rooms
 * and three tables. Oeffnen shows the form, Eingeben fills name, persons, table and times, and
 * Druecken clicks a button while a timer answers every modal dialog and collects its text. Namen
 * reads the saved names back from karessql in start-time order, and Raster reads the grid as
 * "table name" strings. An empty result from Druecken means the action raised no message. A single
 * result is the warning or confirmation the test expects.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using BackEnd.Tests.DorraVo;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Pervasive.Data.SqlClient;
using Reservierung;
using X3000StartRes;
using Xunit;
using static BackEnd.Tests.DorraVo.Maskenbedienung;

namespace BackEnd.Tests.Reservierung
{
    // Die Reservierungsmaske (frmMain) auf einer frischen Back-office-Datenbank: Raum 1 mit den Tischen 1
    // und 2, Raum 2 mit Tisch 21. Bedient wird sie wie von Hand: Felder füllen, Knöpfe drücken.
    public class FrmMainTests
    {
        /// <summary>
        /// Captured once when the class loads. Every von/bis hour counts from midnight of this day,
        /// so 18 and 20 mean 18:00 to 20:00 today.
        /// </summary>
        private static readonly DateTime dHeute = DateTime.Today;

        private static void Ausfuehren(PsqlConnection con, string sql)
        {
            new PsqlCommand(sql, con).ExecuteNonQuery();
        }

        private static frmMain Oeffnen(BackOfficeDatenbank db, long raum)
        {
            // The room index passed in decides which room's tables and reservations the form
            // shows.
            frmMain frm = new frmMain(false, db.SqlHandler.con, db.SqlHandler, Point.Empty, Size.Empty, raum, false, null);
            frm.Show();
            // Lets the form finish loading before the tests touch its controls.
            Application.DoEvents();
            return frm;
        }

        private static BackOfficeDatenbank DatenbankMitTischen()
        {
            BackOfficeDatenbank db = new BackOfficeDatenbank();
            // Room 1 gets tables 1 and 2, and room 2 gets table 21. The tests depend on this split
            // when they filter the grid by room.
            Ausfuehren(db.SqlHandler.con, "INSERT INTO katpsqlraum (raumindex, raumnummer, raumbezeichnung, raucher) VALUES (1, 1, 'Restaurant', 0)");
            Ausfuehren(db.SqlHandler.con, "INSERT INTO katpsqlraum (raumindex, raumnummer, raumbezeichnung, raucher) VALUES (2, 2, 'Terrasse', 1)");
            Ausfuehren(db.SqlHandler.con, "INSERT INTO katpsqltipl (id, raum, tischnummer, personen) VALUES (1, 1, 1, 2)");
            Ausfuehren(db.SqlHandler.con, "INSERT INTO katpsqltipl (id, raum, tischnummer, personen) VALUES (2, 1, 2, 4)");
            Ausfuehren(db.SqlHandler.con, "INSERT INTO katpsqltipl (id, raum, tischnummer, personen) VALUES (3, 2, 21, 4)");
            return db;
        }

        private static void Eingeben(Form frm, string name, long tisch, int von, int bis)
        {
            Feld<TextBox>(frm, "tbName").Text = name;
            Feld<TextBox>(frm, "xtbPersonen").Text = "2";
            // The combo value is the table number, not the row id in katpsqltipl.
            Feld<UltraComboEditor>(frm, "ucmbTisch").Value = tisch;
            Feld<UltraDateTimeEditor>(frm, "udteVon").DateTime = dHeute.AddHours(von);
            Feld<UltraDateTimeEditor>(frm, "udteBis").DateTime = dHeute.AddHours(bis);
        }

        // Drückt einen Knopf; jedes Meldungsfenster, das er öffnet, wird mit der Antwort geschlossen.
        // Gibt die Texte der Meldungen zurück.
        private static List<string> Druecken(Form frm, string knopf, DialogResult antwort = DialogResult.OK)
        {
            Dictionary<Form, string> meldungen = new Dictionary<Form, string>();
            // A Windows Forms timer ticks on the UI thread. While a modal dialog opened by the
            // click runs its own message loop, the ticks still arrive and can close that dialog
            // from inside.
            Timer timer = new Timer();
            timer.Interval = 100;
            timer.Tick += (s, e) =>
            {
                // Copies OpenForms before looping, because setting DialogResult closes the form
                // and would change the collection during the loop.
                foreach (Form f in System.Linq.Enumerable.ToList(System.Linq.Enumerable.Cast<Form>(Application.OpenForms)))
                {
                    // Only modal forms other than the reservation form are answered, so the form
                    // under test is never closed here.
                    if (f == frm || !f.Modal) continue;
                    // The dictionary is keyed by form, so a dialog seen on several ticks before it
                    // closes is recorded once.
                    meldungen[f] = string.Join(" ", Maskenbedienung.Texte(f));
                    f.DialogResult = antwort;
                }
            };
            timer.Start();
            // PerformClick returns only after every dialog it opened has been answered. The timer
            // can then be disposed.
            Feld<Button>(frm, knopf).PerformClick();
            timer.Dispose();
            return new List<string>(meldungen.Values);
        }

        private static List<string> Namen(PsqlConnection con)
        {
            List<string> l = new List<string>();
            using (PsqlDataReader dr = new PsqlCommand("SELECT name FROM karessql ORDER BY timefrom", con).ExecuteReader())
                while (dr.Read()) l.Add(dr.GetString(0).Trim());
            return l;
        }

        private static List<string> Raster(Form frm)
        {
            List<string> l = new List<string>();
            foreach (UltraGridRow row in Feld<UltraGrid>(frm, "ugReservierungen").Rows)
                l.Add(row.Cells["Tisch"].Value + " " + row.Cells["Name"].Value.ToString().Trim());
            return l;
        }

        [Fact]
        public void Neue_Reservierungen_werden_gespeichert_und_beim_naechsten_Oeffnen_gezeigt()
        {
            using (BackOfficeDatenbank db = DatenbankMitTischen())
            {
                using (frmMain frm = Oeffnen(db, 1))
                {
                    Eingeben(frm, "Muster", 1, 18, 20);
                    // An empty list shows the save went through without a warning.
                    Assert.Empty(Druecken(frm, "ubtnSpeichern"));
                    Eingeben(frm, "Beispiel", 2, 19, 21);
                    Assert.Empty(Druecken(frm, "ubtnSpeichern"));
                    Assert.Equal(new List<string> { "1 Muster", "2 Beispiel" }, Raster(frm));
                }
                // The first pair of names comes back after the form is closed, which shows the
                // saves reached the database rather than only the grid.
                Assert.Equal(new List<string> { "Muster", "Beispiel" }, Namen(db.SqlHandler.con));
                // Opening the form a second time reloads the grid from the database.
                using (frmMain frm = Oeffnen(db, 1))
                    Assert.Equal(new List<string> { "1 Muster", "2 Beispiel" }, Raster(frm));
            }
        }

        // Wie die Kasse sie öffnet (X3000StartRes.StartResDll, modal): keine Zeile gewählt, "Neu" und "Speichern" legen an
        [Fact]
        public void Ueber_StartResDll_geoeffnet_legt_Speichern_eine_weitere_Reservierung_an()
        {
            using (BackOfficeDatenbank db = DatenbankMitTischen())
            {
                using (frmMain frm = Oeffnen(db, 1))
                {
                    Eingeben(frm, "Muster", 1, 18, 20);
                    Druecken(frm, "ubtnSpeichern");
                    Eingeben(frm, "Beispiel", 2, 19, 21);
                    Druecken(frm, "ubtnSpeichern");
                }
                // Starts as true so the assertion below fails if the step never runs.
                bool loeschenAktiv = true;
                using (Maskenbedienung bedienung = new Maskenbedienung())
                {
                    bedienung.Bei<frmMain>(f =>
                    {
                        // Opened through StartResDll, no grid row is active, so deleting is not
                        // offered.
                        loeschenAktiv = Feld<Button>(f, "ubtnLoeschen").Enabled;
                        Feld<Button>(f, "ubtnNeu").PerformClick();
                        Eingeben(f, "Dritte", 2, 21, 23);
                        Feld<Button>(f, "ubtnSpeichern").PerformClick();
                        f.Close();
                    });
                    // Opens the form modally as the register does. The scripted step adds a third
                    // reservation and closes the form.
                    Assert.True(new StartResDll(false, db.SqlHandler, new Point(0, 0), new Size(1024, 768), 1, false, null).ShowReservierung());
                    Assert.False(bedienung.Notbremse);
                }
                Assert.False(loeschenAktiv);
                Assert.Equal(new List<string> { "Muster", "Beispiel", "Dritte" }, Namen(db.SqlHandler.con));
            }
        }

        [Fact]
        public void Gewaehlte_Reservierung_wird_geaendert_und_geloescht()
        {
            using (BackOfficeDatenbank db = DatenbankMitTischen())
            using (frmMain frm = Oeffnen(db, 1))
            {
                Eingeben(frm, "Muster", 1, 18, 20);
                Druecken(frm, "ubtnSpeichern");
                Eingeben(frm, "Beispiel", 2, 19, 21);
                Druecken(frm, "ubtnSpeichern");
                UltraGrid raster = Feld<UltraGrid>(frm, "ugReservierungen");

                // Activating a row loads its reservation into the edit fields, as the name check
                // shows. The next save then updates that row instead of adding one.
                raster.Rows[1].Activate();
                Assert.Equal("Beispiel", Feld<TextBox>(frm, "tbName").Text);
                Feld<TextBox>(frm, "tbName").Text = "Beispiel-Neu";
                Druecken(frm, "ubtnSpeichern");
                Assert.Equal(new List<string> { "Muster", "Beispiel-Neu" }, Namen(db.SqlHandler.con));

                raster.Rows[0].Activate();
                // Answering No to the delete question keeps both rows, and the question names the
                // guest.
                Assert.Contains("Muster", Assert.Single(Druecken(frm, "ubtnLoeschen", DialogResult.No)));
                Assert.Equal(2, Namen(db.SqlHandler.con).Count);
                Assert.Single(Druecken(frm, "ubtnLoeschen", DialogResult.Yes));
                Assert.Equal(new List<string> { "Beispiel-Neu" }, Namen(db.SqlHandler.con));
                // Only table 2 is left in the grid after the delete.
                Assert.Equal(new List<string> { "2 Beispiel-Neu" }, Raster(frm));
            }
        }

        [Fact]
        public void Ueberschneidung_am_selben_Tisch_wird_abgelehnt()
        {
            using (BackOfficeDatenbank db = DatenbankMitTischen())
            using (frmMain frm = Oeffnen(db, 1))
            {
                Eingeben(frm, "Muster", 1, 18, 20);
                Druecken(frm, "ubtnSpeichern");

                Eingeben(frm, "Beispiel", 1, 19, 21);
                // 19 to 21 overlaps 18 to 20 on table 1, so the save is refused with one message
                // and nothing is written.
                Assert.Contains("Tisch 1 ist von", Assert.Single(Druecken(frm, "ubtnSpeichern")));
                Assert.Equal(new List<string> { "Muster" }, Namen(db.SqlHandler.con));

                // direkt danach und ein anderer Tisch sind frei
                Eingeben(frm, "Beispiel", 1, 20, 22);
                Assert.Empty(Druecken(frm, "ubtnSpeichern"));
                Eingeben(frm, "Dritte", 2, 18, 20);
                Assert.Empty(Druecken(frm, "ubtnSpeichern"));

                // die eigene Zeit überschneidet sich nicht mit sich selbst
                Feld<UltraGrid>(frm, "ugReservierungen").Rows[0].Activate();
                // The reservation in the first grid row is shortened to end at 19:00. Its own
                // saved time is not counted as a clash.
                Feld<UltraDateTimeEditor>(frm, "udteBis").DateTime = dHeute.AddHours(19);
                Assert.Empty(Druecken(frm, "ubtnSpeichern"));
                // Still three rows, so that save updated the reservation rather than adding one.
                Assert.Equal(3, Namen(db.SqlHandler.con).Count);
            }
        }

        [Fact]
        public void Raster_zeigt_nur_den_gewaehlten_Tag_und_die_Tische_des_Raumes()
        {
            using (BackOfficeDatenbank db = DatenbankMitTischen())
            using (frmMain frm = Oeffnen(db, 2))
            {
                Eingeben(frm, "Terrasse", 21, 18, 20);
                Druecken(frm, "ubtnSpeichern");
                // The grid follows udteDatum. "Morgen" shows up under tomorrow even though
                // Eingeben sets its times on today's date, so the date of the reservation comes
                // from this field.
                Feld<UltraDateTimeEditor>(frm, "udteDatum").DateTime = dHeute.AddDays(1);
                Eingeben(frm, "Morgen", 21, 18, 20);
                Druecken(frm, "ubtnSpeichern");
                Assert.Equal(new List<string> { "21 Morgen" }, Raster(frm));

                Feld<UltraDateTimeEditor>(frm, "udteDatum").DateTime = dHeute;
                Assert.Equal(new List<string> { "21 Terrasse" }, Raster(frm));
                // Room 1 has no reservations, so switching the room combo empties the grid.
                Feld<UltraComboEditor>(frm, "ucmbRaum").Value = 1L;
                Assert.Empty(Raster(frm));
            }
        }

        [Fact]
        public void Gast_wird_ueber_die_Kurzbezeichnung_aus_der_Kartei_geholt()
        {
            using (BackOfficeDatenbank db = DatenbankMitTischen())
            using (frmMain frm = Oeffnen(db, 1))
            {
                Ausfuehren(db.SqlHandler.con, "INSERT INTO kagasql (gasqlkurz, gasqlnachname, gasqlvorname, gasqltel, gasqlke, gasqltinrka, gasqlkartennr) VALUES ('MUST', 'Muster', 'Anna', '0123', '', 0, '')");

                Feld<TextBox>(frm, "xtbGastKurz").Text = "XY";
                // An unknown short name gives one message and leaves the name field empty.
                Assert.Contains("XY ist in der Gästekartei nicht vorhanden", Assert.Single(Druecken(frm, "ubtnGast")));
                Assert.Equal(string.Empty, Feld<TextBox>(frm, "tbName").Text);

                Feld<TextBox>(frm, "xtbGastKurz").Text = "MUST";
                // A known short name fills name, first name and phone from kagasql without a
                // message.
                Assert.Empty(Druecken(frm, "ubtnGast"));
                Assert.Equal("Muster", Feld<TextBox>(frm, "tbName").Text);
                Assert.Equal("Anna", Feld<TextBox>(frm, "tbVorname").Text);
                Assert.Equal("0123", Feld<TextBox>(frm, "tbTelefon").Text);
            }
        }

        [Fact]
        public void Hotelgast_fuer_den_Tischplan_kommt_aus_karessql()
        {
            using (BackOfficeDatenbank db = DatenbankMitTischen())
            {
                using (frmMain frm = Oeffnen(db, 1))
                {
                    Eingeben(frm, "Muster", 1, 18, 20);
                    Druecken(frm, "ubtnSpeichern");
                    Eingeben(frm, "Huber", 2, 18, 20);
                    Druecken(frm, "ubtnSpeichern");
                }
                // Marks the reservation on table 2 as a hotel guest directly in the table. The
                // handler has to read that flag from karessql.
                Ausfuehren(db.SqlHandler.con, "UPDATE karessql SET hotelgast = 1, hotelganr = 'G1' WHERE tablenr = 2");

                ReservationHandler handler = new ReservationHandler("localhost", db.Datenbank);
                // Reads the day through a separate handler connection, with an empty list as the
                // second argument.
                List<ReservationData> tag = handler.GetExistingReservations(dHeute, new List<string>());
                Assert.False(tag.Find(r => r.Table == 1).Hotelgast);
                Assert.True(tag.Find(r => r.Table == 2).Hotelgast);
                handler.CloseDatabaseObjects();
            }
        }
    }
}
