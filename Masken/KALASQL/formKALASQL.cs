/*
 * Sets up the mask for storage locations in kalasql, keyed by lasqlnr, with a description column.
 * The database prefix is taken from help.DB_NameEX_AR, and logging and locking both use the Lager
 * values.
 */
using System.Windows.Forms;
using kahelp;
using kalock;
using kalog;
using Masken.Gemeinsam;
using Pervasive.Data.SqlClient;

namespace KALASQL
{
    /// <summary>Lager (kalasql).</summary>
    public class formKALASQL : StammdatenMaske
    {
        public formKALASQL(PsqlConnection con, string DataPath, string PRSTART, clsKahelp kahelp, string WSNR, Form formParent)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent)
        {
            Text = "Lager";
            sTabelle = "kalasql";
            sDBPraefix = help.DB_NameEX_AR;
            sSchluessel = new string[] { "lasqlnr" };
            Spalten.Add(new StammdatenSpalte("lasqlnr", "Nr"));
            Spalten.Add(new StammdatenSpalte("lasqlbez", "Bezeichnung"));
            BtrvTabelle = clsKahelp.Table.Kala;
            LogTabelle = clsKalog.enumTabellen.Lager;
            SperrTabelle = clsKalock.enumTabellen.Lager;
        }
    }
}
