using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using kalog;

namespace KAPRZASQL
{
    /// <summary>
    /// Zahlungsaufstellung: Anzahl und Betrag je Zahlungsart und Währung aus den Zahlungen
    /// (kaprzlqusql) der Belege des Zeitraums. Der Tagesabschluss baut sie ohne Fenster
    /// (ShowGUI false) und gibt sie über Ausgabe aus.
    /// </summary>
    public class formKAPRZASQL : Masken.Gemeinsam.formAuswertung
    {
        public formKAPRZASQL(PsqlConnection con, string DataPath, string PRSTART, kahelp.clsKahelp kahelp, string WSNR, Form formParent, bool ShowGUI)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent, ShowGUI)
        {
        }

        protected override string Berichtsname { get { return "Zahlungsaufstellung"; } }

        protected override clsKalog.enumTabellen LogBereich { get { return clsKalog.enumTabellen.AuswZahlungsaufstellung; } }

        /// <summary>
        /// Nur Zahlungen zu Belegen (prart 1); Buchungen ohne Beleg wie die Eingabe des
        /// Kassen-Istbestands (prart 2) sind keine Zahlungen.
        /// </summary>
        protected override string SQL_Zeilen()
        {
            return "SELECT RTRIM(przlquart) AS Zahlungsart, RTRIM(zabez) AS Bezeichnung, RTRIM(przlqufw) AS Waehrung"
                + ", COUNT(*) AS Anzahl"
                + ", CAST(ROUND(SUM(przlqubetr), 2) AS DECIMAL(11,2)) AS Betrag"
                + " FROM zenlavio JOIN kaprzlqusql ON przlquguid = prguid"
                + " LEFT JOIN kazasql ON zakurz = przlquart"
                + " WHERE prdatum BETWEEN ? AND ? AND prloe = 0 AND pruebung = 0 AND prart = 1"
                + " GROUP BY przlquart, zabez, przlqufw ORDER BY przlquart, przlqufw";
        }
    }
}
