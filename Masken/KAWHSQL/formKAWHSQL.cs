using System.Windows.Forms;
using kahelp;
using kalock;
using kalog;
using Masken.Gemeinsam;
using Pervasive.Data.SqlClient;

namespace KAWHSQL
{
    /// <summary>Warenhauptgruppen (kawhsql).</summary>
    public class formKAWHSQL : StammdatenMaske
    {
        public formKAWHSQL(PsqlConnection con, string DataPath, string PRSTART, clsKahelp kahelp, string WSNR, Form formParent)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent)
        {
            Text = "Warenhauptgruppen";
            sTabelle = "kawhsql";
            sDBPraefix = help.DB_NameEX_AR;
            sSchluessel = new string[] { "whnr" };
            Spalten.Add(new StammdatenSpalte("whnr", "Nr"));
            Spalten.Add(new StammdatenSpalte("whbez", "Bezeichnung"));
            BtrvTabelle = clsKahelp.Table.Kawh;
            LogTabelle = clsKalog.enumTabellen.Warenhauptgruppen;
            SperrTabelle = clsKalock.enumTabellen.Warenhauptgruppen;
            Checkfile = clsKahelp.CheckfileModus.Warenhauptgruppen;
        }
    }
}
