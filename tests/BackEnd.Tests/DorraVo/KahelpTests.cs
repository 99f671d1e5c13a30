/*
 * Checks what kahelp does on a fresh database. It reads company data and the register date from
 * kafasql. Tageswechsel switches to the next day. HeuteBereitsBoniert and
 * HeuteBereitsRgAbgeschlossen check for rows with the current register date. Both splash screens
 * must really disappear when closed right after being shown. The tests write rows straight through
 * the handler's connection, and kahelp then sees them without any further call.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using DorraVo;
using Pervasive.Data.SqlClient;
using Xunit;

namespace BackEnd.Tests.DorraVo
{
    // Die Aufgaben von kahelp.clsKahelp, so wie clsSqlHandler.OpenDatabase es anlegt (help).
    [Collection("BackOfficeDatenbank")]
    public class KahelpTests
    {
        [Fact]
        public void Firmendaten_werden_aus_kafasql_gelesen()
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            {
                // fadatum is stored as the number YYMMDD: 260105 reads as "260105" and as 5
                // January 2026.
                new PsqlCommand("INSERT INTO kafasql (fakey, faname, fadatum) VALUES ('FA', 'Gasthof Linde', 260105)", db.SqlHandler.con).ExecuteNonQuery();

                Assert.Equal("Gasthof Linde", db.SqlHandler.help.FaName.Trim());
                Assert.Equal("260105", db.SqlHandler.help.KassendatumYYMMDD);
                Assert.Equal(new DateTime(2026, 1, 5), db.SqlHandler.help.KassendatumDateTime);
            }
        }

        [Fact]
        public void Tageswechsel_schreibt_das_neue_Kassendatum()
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            {
                new PsqlCommand("INSERT INTO kafasql (fakey, faname, fadatum) VALUES ('FA', 'Gasthof Linde', 260105)", db.SqlHandler.con).ExecuteNonQuery();

                // Tageswechsel returns true and writes 260106 into the same FA row, leaving the
                // company name as it was.
                Assert.True(db.SqlHandler.help.Tageswechsel(new DateTime(2026, 1, 6), 0));

                Assert.Equal(260106, Convert.ToInt32(new PsqlCommand("SELECT fadatum FROM kafasql WHERE fakey = 'FA'", db.SqlHandler.con).ExecuteScalar()));
                Assert.Equal("Gasthof Linde", db.SqlHandler.help.FaName.Trim());
                Assert.Equal(new DateTime(2026, 1, 6), db.SqlHandler.help.KassendatumDateTime);
            }
        }

        [Fact]
        public void Rechnungszaehlung_und_Bonierung_des_Kassentags_werden_getrennt_erkannt()
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            {
                new PsqlCommand("INSERT INTO kafasql (fakey, faname, fadatum) VALUES ('FA', 'Gasthof Linde', 260105)", db.SqlHandler.con).ExecuteNonQuery();
                // A zenlavio row with prdatum equal to the register date counts as already rung up
                // today. Because karzsql is still empty, no invoice close is detected yet.
                new PsqlCommand("INSERT INTO zenlavio (prdatum) VALUES (260105)", db.SqlHandler.con).ExecuteNonQuery();

                Assert.True(db.SqlHandler.help.HeuteBereitsBoniert);
                Assert.False(db.SqlHandler.help.HeuteBereitsRgAbgeschlossen);

                new PsqlCommand("INSERT INTO karzsql (rzdatum) VALUES (260105)", db.SqlHandler.con).ExecuteNonQuery();
                // A karzsql row with rzdatum equal to the register date is enough for the invoice
                // close to count.
                Assert.True(db.SqlHandler.help.HeuteBereitsRgAbgeschlossen);
            }
        }

        [Fact]
        public void Gleich_wieder_geschlossener_Wartebildschirm_bleibt_nicht_offen()
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            {
                // wie formKAFAEAPSQL_Load: zeigen und gleich danach schließen
                try
                {
                    db.SqlHandler.help.SplashScreenShow(new Point(0, 0), new Size(300, 200));
                    db.SqlHandler.help.SplashScreenClose();
                    // The pause gives the splash screen time to appear late. If it did, it would
                    // still be open after Close and SplashIsNull would be false.
                    Thread.Sleep(500);
                    Assert.True(db.SqlHandler.help.SplashIsNull);
                }
                finally { db.SqlHandler.help.SplashScreenClose(); }
            }
        }

        [Fact]
        public void Gleich_wieder_geschlossener_Wartebildschirm2_bleibt_nicht_offen()
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            {
                try
                {
                    db.SqlHandler.help.ShowSplashScreen2(new Point(0, 0));
                    db.SqlHandler.help.CloseSplashScreen2();
                    Thread.Sleep(500);
                    // This test checks Application.OpenForms for an open formSplashScreen2, not a
                    // flag.
                    Assert.DoesNotContain(Application.OpenForms.Cast<Form>(), f => f is kahelp.formSplashScreen2);
                }
                finally { db.SqlHandler.help.CloseSplashScreen2(); }
            }
        }
    }
}
