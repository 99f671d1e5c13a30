/*
 * Sets up the shared master-data mask for the businesses table kabesql. The constructor sets the
 * window caption, the single key column besqlnr and two displayed columns (number and
 * description). It also sets the table values from the kahelp, kalog and kalock enums, and leaves
 * all other behaviour to StammdatenMaske.
 */
using System.Windows.Forms;
using kahelp;
using kalock;
using kalog;
using Masken.Gemeinsam;
using Pervasive.Data.SqlClient;

namespace KABESQL
{
    /// <summary>Betriebe (kabesql).</summary>
    public class formKABESQL : StammdatenMaske
    {
        public formKABESQL(PsqlConnection con, string DataPath, string PRSTART, clsKahelp kahelp, string WSNR, Form formParent)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent)
        {
            Text = "Betriebe";
            sTabelle = "kabesql";
            sSchluessel = new string[] { "besqlnr" };
            Spalten.Add(new StammdatenSpalte("besqlnr", "Nr"));
            Spalten.Add(new StammdatenSpalte("besqlbez", "Bezeichnung"));
            BtrvTabelle = clsKahelp.Table.Kabe;
            LogTabelle = clsKalog.enumTabellen.Betriebe;
            SperrTabelle = clsKalock.enumTabellen.Betriebe;
        }
    }
}
