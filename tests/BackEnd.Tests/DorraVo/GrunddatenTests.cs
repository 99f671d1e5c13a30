using System;
using Pervasive.Data.SqlClient;
using StartProgramm;
using Xunit;

namespace BackEnd.Tests.DorraVo
{
    // Der Start legt auf einer neuen Datenbank die Einstellungssätze an, die kahelp und die Masken lesen.
    [Collection("BackOfficeDatenbank")]
    public class GrunddatenTests
    {
        [Fact]
        public void Start_legt_die_Einstellungssaetze_einmal_an_mit_dem_heutigen_Kassendatum()
        {
            using (BackOfficeDatenbank db = new BackOfficeDatenbank())
            {
                Grunddaten.Anlegen(db.SqlHandler, db.WSNR);
                Grunddaten.Anlegen(db.SqlHandler, db.WSNR);

                Assert.Equal(DateTime.Today, db.SqlHandler.help.KassendatumDateTime);
                foreach (string sSQL in new[] { "SELECT COUNT(*) FROM kafasql WHERE fakey = 'FA'", "SELECT COUNT(*) FROM kafalwsql WHERE falwkey = 'FALW'",
                    "SELECT COUNT(*) FROM kafanrsql WHERE fanrkey = 'FANR'", "SELECT COUNT(*) FROM kafastsql WHERE fastkey = 'FAST'",
                    "SELECT COUNT(*) FROM kafawaesql WHERE fawaekey = 'FAWAE'", "SELECT COUNT(*) FROM kafapsql WHERE fapwsnr = " + db.WSNR })
                    Assert.Equal(1, Convert.ToInt32(new PsqlCommand(sSQL, db.SqlHandler.con).ExecuteScalar()));
                // kahelp liest damit die Parameter der Bedienerabrechnung (Firma, Laufwerke, Arbeitsstation) vollständig
                Assert.Equal(27, db.SqlHandler.help.BedAbrechnungParameter.Count);
            }
        }
    }
}
