/*
 * Sets up the shared master-data mask for the chip groups table kacgsql, keyed by cgnr, with a
 * number column and a name column. Unlike the businesses mask, it also sets a database prefix and
 * a Checkfile mode.
 */
using System.Windows.Forms;
using kahelp;
using kalock;
using kalog;
using Masken.Gemeinsam;
using Pervasive.Data.SqlClient;

namespace KACGSQL
{
    /// <summary>Chipgruppen (kacgsql).</summary>
    public class formKACGSQL : StammdatenMaske
    {
        public formKACGSQL(PsqlConnection con, string DataPath, string PRSTART, clsKahelp kahelp, string WSNR, Form formParent)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent)
        {
            Text = "Chipgruppen";
            sTabelle = "kacgsql";
            // The database prefix is read from help.DB_NameEX_CD, not written as a literal.
            sDBPraefix = help.DB_NameEX_CD;
            sSchluessel = new string[] { "cgnr" };
            Spalten.Add(new StammdatenSpalte("cgnr", "Nr"));
            Spalten.Add(new StammdatenSpalte("cgname", "Bezeichnung"));
            BtrvTabelle = clsKahelp.Table.Kacg;
            LogTabelle = clsKalog.enumTabellen.Chipgruppen;
            SperrTabelle = clsKalock.enumTabellen.Chipgruppen;
            // Of the masks set up here, only this one and the supplier mask assign a Checkfile
            // mode; the others keep whatever value the base class gives it.
            Checkfile = clsKahelp.CheckfileModus.ChipGruppen;
        }
    }
}
