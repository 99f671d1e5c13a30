/*
 * Sets up the master-data mask for internal accounts in kakisql, using the database prefix
 * help.DB_NameEX_KI. Unlike most masks here, the key kikurz is a short text rather than a number,
 * and a description column follows it.
 */
using System.Windows.Forms;
using kahelp;
using kalock;
using kalog;
using Masken.Gemeinsam;
using Pervasive.Data.SqlClient;

namespace KAKISQL
{
    /// <summary>Interne Konten (kakisql).</summary>
    public class formKAKISQL : StammdatenMaske
    {
        public formKAKISQL(PsqlConnection con, string DataPath, string PRSTART, clsKahelp kahelp, string WSNR, Form formParent)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent)
        {
            Text = "Interne Konten";
            sTabelle = "kakisql";
            sDBPraefix = help.DB_NameEX_KI;
            sSchluessel = new string[] { "kikurz" };
            Spalten.Add(new StammdatenSpalte("kikurz", "Kurzbez"));
            Spalten.Add(new StammdatenSpalte("kibez", "Bezeichnung"));
            BtrvTabelle = clsKahelp.Table.Kaki;
            LogTabelle = clsKalog.enumTabellen.InterneKonten;
            SperrTabelle = clsKalock.enumTabellen.InterneKonten;
        }
    }
}
