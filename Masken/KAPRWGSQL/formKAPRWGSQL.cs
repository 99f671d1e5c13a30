/*
 * Builds the goods-group statistic through the shared report base by supplying the report name,
 * the log area and the row query. After output it hooks in the printing of the configured protocol
 * chains over the protocol form handed to the constructor.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using Pervasive.Data.SqlClient;
using kalog;

namespace KAPRWGSQL
{
    /// <summary>
    /// Warengruppenstatistik: Menge und Umsatz je Warengruppe aus den Bonierungen des Zeitraums.
    /// Nach dem Druck folgt die Protokollkette der Warengruppenstatistik (Firmenstamm) über die
    /// Protokollauswertung.
    /// </summary>
    public class formKAPRWGSQL : Masken.Gemeinsam.formAuswertung
    {
        /// <summary>
        /// Used only in Nach_Ausgabe to print the protocol chains.
        /// </summary>
        private ZENLAVIO.formZENLAVIO frmKapr;

        public formKAPRWGSQL(PsqlConnection con, string DataPath, string PRSTART, kahelp.clsKahelp kahelp, string WSNR, Form formParent, ZENLAVIO.formZENLAVIO frmKapr)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent, true)
        {
            this.frmKapr = frmKapr;
        }

        protected override string Berichtsname { get { return "Warengruppenstatistik"; } }

        protected override clsKalog.enumTabellen LogBereich { get { return clsKalog.enumTabellen.AuswWarengruppenstatistik; } }

        protected override string SQL_Zeilen()
        {
            // The LEFT JOIN keeps booked goods groups that have no master record; their
            // Bezeichnung is null. The goods-group table is read with the help.DB_NameEX_AR
            // prefix.
            return "SELECT prbowgnr AS Warengruppe, RTRIM(wgbez) AS Bezeichnung"
                + ", CAST(SUM(prbomenge) AS DECIMAL(11,3)) AS Menge"
                + ", CAST(ROUND(SUM(prbomenge * prbopreis), 2) AS DECIMAL(11,2)) AS Umsatz"
                + " FROM zenlavio JOIN kaprbosql ON prboguid = prguid"
                + " LEFT JOIN " + help.DB_NameEX_AR + "kawgsql ON wgnr = prbowgnr"
                + " WHERE prdatum BETWEEN ? AND ? AND prloe = 0 AND pruebung = 0 AND prart = 1 AND prsatzart IN (1, 7)"
                + " GROUP BY prbowgnr, wgbez ORDER BY prbowgnr";
        }

        /// <summary>
        /// The chains are printed only for printer output and only if at least one chain number is
        /// configured. dtVon and dtBis carry the range of the report just produced.
        /// </summary>
        protected override void Nach_Ausgabe(bool AusgabeDrucker)
        {
            List<int> iListKette = help.Warengruppenstatistik_Protokollketten;
            if (AusgabeDrucker && iListKette.Count > 0) frmKapr.Protokollkette_ausgeben(iListKette, dtVon, dtBis, 0);
        }
    }
}
