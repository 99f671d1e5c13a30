/*
 * Builds the Back office main form the way the program does and clicks its buttons by field name.
 * Each modal form that opens is closed by a Maskenbedienung step. Each test gets its own fresh
 * database and closes the main form at the end. The third test opens a second workstation, 002, on
 * the same folder, to show that record locks from workstation 001 apply only while its main form
 * is open.
 */
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using DorraVo;
using Infragistics.Win.Misc;
using kalock;
using KAPRBASQL;
using KAPRTASQL;
using StartProgramm;
using Xunit;
using ZENLAVIO;
using static BackEnd.Tests.DorraVo.Maskenbedienung;

namespace BackEnd.Tests.DorraVo
{
    // Die Hauptmaske des Back office (StartProgramm), wie Program.Main sie anlegt: Grunddaten, Passwortebene 1,
    // die Startdatei im Ordner PRSTART der PARAM.INI; ihre Knöpfe öffnen die Masken über clsSqlHandler.Show*.
    [Collection("BackOfficeDatenbank")]
    public class HauptmaskeTests
    {
        /// <summary>
        /// Shown without a modal loop, so the test can go on and trigger the buttons while the form
        /// stays open.
        /// </summary>
        private static formHauptmaske Hauptmaske(BackOfficeDatenbank db)
        {
            Grunddaten.Anlegen(db.SqlHandler, db.WSNR);
            db.SqlHandler.PasswortEbeneAktiv = 1;
            formHauptmaske maske = new formHauptmaske(db.SqlHandler, Startdatei(db));
            maske.Show();
            return maske;
        }

        private static string Startdatei(BackOfficeDatenbank db)
        {
            // Relative to the working directory, because the folder name matches PRSTART=.\NAME\
            // in PARAM.INI.
            return Path.Combine(db.Datenbank, "PRSTART" + db.WSNR + ".BEW");
        }

        // Drückt den Knopf; der Schritt schließt die Maske, die er öffnet (sonst greift die Notbremse).
        private static void Druecken(formHauptmaske maske, string knopf, Maskenbedienung bedienung)
        {
            // The using block stops the step timer after the click. PerformClick only returns once
            // the modal form opened by the button has closed again.
            using (bedienung)
            {
                Feld<UltraButton>(maske, knopf).PerformClick();
                // The button name is the failure message, so a failing step shows which button
                // hung.
                Assert.False(bedienung.Notbremse, knopf);
            }
        }

        [Fact]
        public void Nach_Bedienerabrechnung_Tagesabschluss_und_Protokoll_liegt_jeder_Knopf_an_seinem_Ort()
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            {
                formHauptmaske maske = Hauptmaske(db);
                // The position is saved before the three masks open, to check afterwards that
                // returning from them did not move the main form.
                Point ort = maske.Location;

                Druecken(maske, "ubtnAuswBedienerabrechnung", new Maskenbedienung().Bei<formKAPRBASQL>(f => f.Close()));
                Druecken(maske, "ubtnAuswTagesabschluss", new Maskenbedienung().Bei<formKAPRTASQL>(f => f.Close()));
                Druecken(maske, "ubtnAuswProtokoll", new Maskenbedienung().Bei<formZENLAVIO>(f => f.Close()));

                // Die Maske bekommt Ort und Größe jeder Maske zurück
                Assert.Equal(ort, maske.Location);
                foreach (Control k in maske.Controls)
                    Assert.True(maske.ClientRectangle.Contains(k.Bounds), k.Text);
                maske.Close();
            }
        }

        [Fact]
        public void Wareneingang_Differenzenliste_und_Differenzen_korrigieren_haben_je_ihren_Knopf()
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            {
                formHauptmaske maske = Hauptmaske(db);

                // These masks are found by their window title, which must match exactly, leading
                // space included.
                Druecken(maske, "ubtnLagerWareneingang", new Maskenbedienung().Bei(f => f.Text == " Wareneingang", f => f.Close()));
                Druecken(maske, "ubtnLagerDifferenzenliste", new Maskenbedienung().Bei(f => f.Text == "Differenzenliste", f => f.Close()));
                Druecken(maske, "ubtnLagerDiffKorr", new Maskenbedienung().Bei(f => f.Text == "Lagerkorrektur Differenzen", f => f.Close()));
                maske.Close();
            }
        }

        [Fact]
        public void Solange_die_Hauptmaske_offen_ist_gelten_die_Sperren_ihres_Arbeitsplatzes()
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            {
                formHauptmaske maske = Hauptmaske(db);
                clsSqlHandler platz2 = new clsSqlHandler("002", 1, db.Ordner);
                platz2.OpenDatabase(1);
                // Workstation 002 needs its own settings records before its kalock can be used.
                Grunddaten.Anlegen(platz2, "002");

                // Workstation 001 gets the lock on article 42, and 002 is then refused the same
                // record.
                Assert.True(db.SqlHandler.help.kalock.Try_insert_lock("42", clsKalock.enumTabellen.Artikel, false));
                Assert.False(platz2.help.kalock.Try_insert_lock("42", clsKalock.enumTabellen.Artikel, false));

                // Geschlossen ist die Startdatei weg, der Arbeitsplatz gilt als beendet
                maske.Close();
                Assert.False(File.Exists(Startdatei(db)));
                // Once the main form is closed, 002 can take the lock. The main form's own Close
                // therefore ends workstation 001 and frees its locks.
                Assert.True(platz2.help.kalock.Try_insert_lock("42", clsKalock.enumTabellen.Artikel, false));
                // This second connection belongs to the test, not to db, so the test closes it
                // itself.
                platz2.CloseDB_Connection();
            }
        }
    }
}
