/*
 * Gives the shared report base three things: the report name, the log area and the row query,
 * which sums quantity and revenue per table group.
 */
using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using kalog;

namespace KAPRTGSQL
{
    /// <summary>
    /// Tischgruppenstatistik: Menge und Umsatz je Tischgruppe; ein Tisch gehört zu jeder Gruppe,
    /// in deren Tischbereichen (katgtisql) seine Nummer liegt.
    /// </summary>
    public class formKAPRTGSQL : Masken.Gemeinsam.formAuswertung
    {
        public formKAPRTGSQL(PsqlConnection con, string DataPath, string PRSTART, kahelp.clsKahelp kahelp, string WSNR, Form formParent)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent, true)
        {
        }

        protected override string Berichtsname { get { return "Tischgruppenstatistik"; } }

        protected override clsKalog.enumTabellen LogBereich { get { return clsKalog.enumTabellen.AuswTischgruppenstatistik; } }

        protected override string SQL_Zeilen()
        {
            // The inner join matches each table number against every range in katgtisql (ends
            // inclusive). A table that lies in two ranges counts in both groups, and a table that
            // lies in no range is dropped. Revenue is rounded after summing: 3 × 2.50 plus 1 ×
            // 4.00 gives 11.50.
            return "SELECT tgnr AS Tischgruppe, RTRIM(tgbez) AS Bezeichnung"
                + ", CAST(SUM(prbomenge) AS DECIMAL(11,3)) AS Menge"
                + ", CAST(ROUND(SUM(prbomenge * prbopreis), 2) AS DECIMAL(11,2)) AS Umsatz"
                + " FROM zenlavio JOIN kaprbosql ON prboguid = prguid"
                + " JOIN katgtisql ON prtinr BETWEEN tgtitinrv AND tgtitinrb"
                + " JOIN katgsql ON tgnr = tgtinr"
                + " WHERE prdatum BETWEEN ? AND ? AND prloe = 0 AND pruebung = 0 AND prart = 1 AND prsatzart IN (1, 7)"
                + " GROUP BY tgnr, tgbez ORDER BY tgnr";
        }
    }
}
