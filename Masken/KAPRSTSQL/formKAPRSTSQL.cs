using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using kalog;

namespace KAPRSTSQL
{
    /// <summary>
    /// Steuerauswertung: Brutto, Netto und Mehrwertsteuer je Steuersatz aus den Bonierungen des
    /// Zeitraums. Der Tagesabschluss baut sie ohne Fenster (ShowGUI false) und gibt sie über
    /// Ausgabe aus.
    /// </summary>
    public class formKAPRSTSQL : Masken.Gemeinsam.formAuswertung
    {
        public formKAPRSTSQL(PsqlConnection con, string DataPath, string PRSTART, kahelp.clsKahelp kahelp, string WSNR, Form formParent, bool ShowGUI)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent, ShowGUI)
        {
        }

        protected override string Berichtsname { get { return "Steuerauswertung"; } }

        protected override clsKalog.enumTabellen LogBereich { get { return clsKalog.enumTabellen.AuswSteuerauswertung; } }

        /// <summary>
        /// Die Preise sind brutto: Netto = Brutto * 100 / (100 + Satz), MwSt = Brutto - Netto, je
        /// Satz gerundet, so dass Netto und MwSt zusammen das Brutto ergeben.
        /// </summary>
        protected override string SQL_Zeilen()
        {
            return "SELECT prbomwkz AS MwStKZ, CAST(prbomwpr AS DECIMAL(5,2)) AS Steuersatz"
                + ", CAST(ROUND(SUM(prbomenge * prbopreis), 2) AS DECIMAL(11,2)) AS Brutto"
                + ", CAST(ROUND(SUM(prbomenge * prbopreis) * 100.0 / (100.0 + prbomwpr), 2) AS DECIMAL(11,2)) AS Netto"
                + ", CAST(ROUND(SUM(prbomenge * prbopreis), 2) - ROUND(SUM(prbomenge * prbopreis) * 100.0 / (100.0 + prbomwpr), 2) AS DECIMAL(11,2)) AS MwSt"
                + " FROM zenlavio JOIN kaprbosql ON prboguid = prguid"
                + " WHERE prdatum BETWEEN ? AND ? AND prloe = 0 AND pruebung = 0 AND prart = 1 AND prsatzart IN (1, 7)"
                + " GROUP BY prbomwkz, prbomwpr ORDER BY prbomwkz, prbomwpr";
        }
    }
}
