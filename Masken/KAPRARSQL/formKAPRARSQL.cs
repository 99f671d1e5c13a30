using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using kalog;

namespace KAPRARSQL
{
    /// <summary>
    /// Artikelstatistik: Menge und Umsatz je Artikel aus den Bonierungen (zenlavio mit kaprbosql)
    /// des Zeitraums.
    /// </summary>
    public class formKAPRARSQL : Masken.Gemeinsam.formAuswertung
    {
        public formKAPRARSQL(PsqlConnection con, string DataPath, string PRSTART, kahelp.clsKahelp kahelp, string WSNR, Form formParent)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent, true)
        {
        }

        protected override string Berichtsname { get { return "Artikelstatistik"; } }

        protected override clsKalog.enumTabellen LogBereich { get { return clsKalog.enumTabellen.AuswArtikelstatistik; } }

        /// <summary>
        /// Gezählt werden die Artikelzeilen (prart 1, Satzart 1 und 7), die nicht gelöscht und nicht
        /// im Übungsbetrieb gebucht sind; der Umsatz ist Menge mal Preis.
        /// </summary>
        protected override string SQL_Zeilen()
        {
            return "SELECT prboarnr AS ArtikelNr, RTRIM(prbobez) AS Bezeichnung"
                + ", CAST(SUM(prbomenge) AS DECIMAL(11,3)) AS Menge"
                + ", CAST(ROUND(SUM(prbomenge * prbopreis), 2) AS DECIMAL(11,2)) AS Umsatz"
                + " FROM zenlavio JOIN kaprbosql ON prboguid = prguid"
                + " WHERE prdatum BETWEEN ? AND ? AND prloe = 0 AND pruebung = 0 AND prart = 1 AND prsatzart IN (1, 7)"
                + " GROUP BY prboarnr, prbobez ORDER BY prboarnr";
        }
    }
}
