using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using kalog;

namespace KAWEIVSQL
{
    /// <summary>
    /// Inventurliste und Differenzenliste je Lager und Artikel (kaarlasql) zu einem Stichtag: die
    /// Inventurliste mit dem Bestand am Ende des Stichtags und einer Spalte zum Zählen, die
    /// Differenzenliste mit alter und neuer Menge und Differenz der Inventurbuchung (kalksql, Art 4)
    /// des Stichtags. Die Bedienerabrechnung und der Tagesabschluss bauen sie ohne Fenster
    /// (ShowGUI false).
    /// </summary>
    public class formKAWEIVSQL : Masken.Gemeinsam.formAuswertung
    {
        private bool bInventurliste;

        public formKAWEIVSQL(PsqlConnection con, string DataPath, string PRSTART, kahelp.clsKahelp kahelp, string WSNR, Form formParent, bool ShowGUI)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent, ShowGUI)
        {
        }

        public DialogResult form_show(bool Inventurliste, int PasswortEbene)
        {
            bInventurliste = Inventurliste;
            iPasswortEbeneAktiv = PasswortEbene;
            return Zeigen();
        }

        protected override string Berichtsname { get { return bInventurliste ? "Inventurliste" : "Differenzenliste"; } }

        protected override clsKalog.enumTabellen LogBereich { get { return clsKalog.enumTabellen.InventurDifferenzenListe; } }

        protected override Datumsauswahl Datum { get { return Datumsauswahl.Stichtag; } }

        protected override string SQL_Zeilen()
        {
            return "SELECT arlalagernr AS Lager, arlanr AS ArtikelNr, RTRIM(arbez) AS Bezeichnung"
                + " FROM " + help.DB_NameEX_AR + "kaarlasql LEFT JOIN " + help.DB_NameEX_AR + "kaarsql ON arnr = arlanr"
                + " ORDER BY arlalagernr, arlanr";
        }

        /// <summary>Bestand und Differenzen in kleinen Einheiten, wie kahelp sie aus kaarlasql und kalksql liest.</summary>
        protected override DataTable Zeilen_aufbereiten(DataTable tbl, DateTime von, DateTime bis)
        {
            int iStichtag = Convert.ToInt32(bis.ToString("yyMMdd"));

            if (bInventurliste)
            {
                tbl.Columns.Add("Bestand", typeof(decimal));
                tbl.Columns.Add("Gezählt", typeof(decimal));
                foreach (DataRow dr in tbl.Rows)
                    dr["Bestand"] = (decimal)help.LagerbestandInKlEinhBeiDatum(Convert.ToInt32(dr["ArtikelNr"]), Convert.ToInt32(dr["Lager"]), iStichtag, false);
                return tbl;
            }

            tbl.Columns.Add("Bestand alt", typeof(decimal));
            tbl.Columns.Add("Bestand neu", typeof(decimal));
            tbl.Columns.Add("Differenz", typeof(decimal));
            foreach (DataRow dr in tbl.Select())
            {
                List<double> lDiff = help.LagerDifferenzInKlEinhBeiDatum(Convert.ToInt32(dr["ArtikelNr"]), Convert.ToInt32(dr["Lager"]), iStichtag);
                dr["Bestand alt"] = (decimal)lDiff[0];
                dr["Bestand neu"] = (decimal)lDiff[1];
                dr["Differenz"] = (decimal)lDiff[2];
                // Artikel ohne Inventurbuchung am Stichtag gehören nicht in die Liste
                if (lDiff[0] == 0 && lDiff[1] == 0 && lDiff[2] == 0) dr.Delete();
            }
            tbl.AcceptChanges();
            return tbl;
        }
    }
}
