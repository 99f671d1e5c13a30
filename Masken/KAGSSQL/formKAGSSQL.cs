/*
 * Sets up the master-data mask for vouchers in kagssql, with the database prefix
 * help.DB_NameEX_GS. It is the only one of these masks with a two-part key, gsnr plus gssort, and
 * those two key columns are also the only columns it shows.
 */
using System.Windows.Forms;
using kahelp;
using kalock;
using kalog;
using Masken.Gemeinsam;
using Pervasive.Data.SqlClient;

namespace KAGSSQL
{
    /// <summary>Gutscheine (kagssql).</summary>
    public class formKAGSSQL : StammdatenMaske
    {
        public formKAGSSQL(PsqlConnection con, string DataPath, string PRSTART, clsKahelp kahelp, string WSNR, Form formParent)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent)
        {
            Text = "Gutscheine";
            sTabelle = "kagssql";
            sDBPraefix = help.DB_NameEX_GS;
            sSchluessel = new string[] { "gsnr", "gssort" };
            Spalten.Add(new StammdatenSpalte("gsnr", "GutscheinNr"));
            Spalten.Add(new StammdatenSpalte("gssort", "Sort"));
            BtrvTabelle = clsKahelp.Table.Kags;
            LogTabelle = clsKalog.enumTabellen.Gutscheine;
            SperrTabelle = clsKalock.enumTabellen.Gutscheine;
        }
    }
}
