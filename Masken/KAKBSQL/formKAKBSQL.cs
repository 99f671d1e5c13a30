/*
 * Sets up the cash-book mask for kakbsql and attaches a sub-mask for the accounts in kakbkosql.
 * Parent and child both use the DB_NameEX_KB prefix, and each shows only its key column. The child
 * gets a BtrvTabelle but no log or lock table.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using kahelp;
using kalock;
using kalog;
using Masken.Gemeinsam;
using Pervasive.Data.SqlClient;

namespace KAKBSQL
{
    /// <summary>Kassabuch: die Kassabücher (kakbsql) und die Konten, auf die gebucht wird (kakbkosql).</summary>
    public class formKAKBSQL : StammdatenMaske
    {
        public formKAKBSQL(PsqlConnection con, string DataPath, string PRSTART, clsKahelp kahelp, string WSNR, Form formParent)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent)
        {
            Text = "Kassabuch";
            sTabelle = "kakbsql";
            sDBPraefix = help.DB_NameEX_KB;
            sSchluessel = new string[] { "kbnr" };
            Spalten.Add(new StammdatenSpalte("kbnr", "Nr"));
            BtrvTabelle = clsKahelp.Table.Kakb;
            LogTabelle = clsKalog.enumTabellen.Kassabuch;
            SperrTabelle = clsKalock.enumTabellen.Kassabuch;

            // The delegate ignores its kassabuch argument. The child key is kbkonr alone, so
            // accounts are not keyed by the selected kbnr.
            UntermaskeHinzufuegen("Konten", false, delegate (Dictionary<string, object> kassabuch)
            {
                StammdatenMaske unter = Untermaske("Kassabuch Konten");
                unter.sTabelle = "kakbkosql";
                // The child mask needs its own prefix assignment; here it is given the same value
                // as the parent's.
                unter.sDBPraefix = help.DB_NameEX_KB;
                unter.sSchluessel = new string[] { "kbkonr" };
                unter.Spalten.Add(new StammdatenSpalte("kbkonr", "Nr"));
                unter.BtrvTabelle = clsKahelp.Table.KakbKo;
                return unter;
            });
        }
    }
}
