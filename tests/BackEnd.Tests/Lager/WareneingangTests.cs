using System;
using System.Data;
using System.Reflection;
using System.Windows.Forms;
using BackEnd.Tests.DorraVo;
using Infragistics.Win.UltraWinEditors;
using Pervasive.Data.SqlClient;
using TELDANIA;
using Xunit;

namespace BackEnd.Tests.Lager
{
    // 022 Wareneingang (clsSqlHandler.ShowLagerBestellungWareneingang): ein Beleg beim Lieferanten
    // in kawzsql/kawpsql, der Bestand des Lagers in kaarlasql wächst.
    public class WareneingangTests
    {
        [Fact]
        public void Wareneingang_bucht_Beleg_und_Bestand()
        {
            using (BackOfficeDatenbank db = Datenbank())
            {
                Buchen(db, 3, f => Feld<DataTable>(f, "tblPos").Rows[0]["Menge"] = 12d);

                // 12 Flaschen zu 4,50 beim Lieferanten 3
                Assert.Equal(new object[] { "R", 3, 54d }, Zeile(db, "SELECT wzart, CAST(wzlinr AS INT), CAST(wznetto AS DOUBLE) FROM kawzsql"));
                Assert.Equal(new object[] { "Weisswein", 12d }, Zeile(db, "SELECT RTRIM(wparbez), CAST(wpmengeinant AS DOUBLE) FROM kawpsql WHERE wparnr = 1 AND wpart = 'R'"));
                // 1000 ml + 12 x 500 ml; der Artikel ohne Lagerzeile bekommt eine mit einer Flasche
                Assert.Equal(new object[] { 7000d }, Zeile(db, "SELECT CAST(arlabestinkle AS DOUBLE) FROM kaarlasql WHERE arlanr = 1 AND arlalagernr = 0"));
                Assert.Equal(new object[] { 500d }, Zeile(db, "SELECT CAST(arlabestinkle AS DOUBLE) FROM kaarlasql WHERE arlanr = 2 AND arlalagernr = 0"));
            }
        }

        [Fact]
        public void Ohne_Lieferant_wird_nicht_gebucht()
        {
            using (BackOfficeDatenbank db = Datenbank())
            {
                Buchen(db, null, f => { });

                Assert.Empty(Zeile(db, "SELECT wzbelegnr FROM kawzsql"));
                Assert.Equal(new object[] { 1000d }, Zeile(db, "SELECT CAST(arlabestinkle AS DOUBLE) FROM kaarlasql WHERE arlanr = 1"));
            }
        }

        private static BackOfficeDatenbank Datenbank()
        {
            BackOfficeDatenbank db = new BackOfficeDatenbank();
            Sql(db, "INSERT INTO kafasql (fakey, faname, fadatum) VALUES ('FA', 'Gasthof Linde', 260105)");
            Sql(db, "INSERT INTO kalisql (lisqlnr, lisqlname) VALUES (3, 'Weinhandel Berger')");
            Sql(db, "INSERT INTO kaarsql (arnr, arbez, arinhalt, areinheit, areinheitoffen, areinkauf) VALUES (1, 'Weisswein', 0.5, 'L', 'CL', 1)");
            Sql(db, "INSERT INTO kaarsql (arnr, arbez, arinhalt, areinheit, areinheitoffen, areinkauf) VALUES (2, 'Rotwein', 0.5, 'L', 'CL', 1)");
            Sql(db, "INSERT INTO kaarxsql (arxnr, arxzeilennr, arxlinr, arxliekp) VALUES (1, 1, 3, 4.5)");
            Sql(db, "INSERT INTO kaarlasql (arlanr, arlalagernr, arlabestinkle, arlamindinkle, arlasollinkle, arlaeinheitengebinde) VALUES (1, 0, 1000, 0, 0, 0)");
            return db;
        }

        // Wählt den Lieferanten, nimmt die Artikel 1 und 2 per Nummer auf, ändert die Positionen und bucht.
        private static void Buchen(BackOfficeDatenbank db, object lieferant, Action<formTELDANIA> positionen)
        {
            db.SqlHandler.FormHauptmaske = new Form();
            using (Maskenbedienung bedienung = new Maskenbedienung().Bei<formTELDANIA>(f =>
            {
                Feld<UltraComboEditor>(f, "uceLief").Value = lieferant;
                foreach (string nr in new[] { "1", "2" })
                {
                    Feld<TextBox>(f, "tbArtikelNr").Text = nr;
                    f.GetType().GetMethod("tbArtikelNr_KeyDown", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(f, new object[] { null, new KeyEventArgs(Keys.Enter) });
                }
                positionen(f);
                Feld<Button>(f, "btnBuchen").PerformClick();
                f.Close();
            }))
            {
                db.SqlHandler.ShowLagerBestellungWareneingang(false, true, 9);
                Assert.False(bedienung.Notbremse);
            }
        }

        private static void Sql(BackOfficeDatenbank db, string sql)
        {
            new PsqlCommand(sql, db.SqlHandler.con).ExecuteNonQuery();
        }

        // Die erste Zeile des Ergebnisses (leer ohne Zeile)
        private static object[] Zeile(BackOfficeDatenbank db, string sql)
        {
            using (PsqlDataReader dr = new PsqlCommand(sql, db.SqlHandler.con).ExecuteReader())
            {
                if (!dr.Read()) return new object[0];
                object[] werte = new object[dr.FieldCount];
                dr.GetValues(werte);
                return werte;
            }
        }

        private static T Feld<T>(object maske, string name)
        {
            return (T)maske.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(maske);
        }
    }
}
