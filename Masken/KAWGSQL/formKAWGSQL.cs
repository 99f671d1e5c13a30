using System.Windows.Forms;
using kahelp;
using kalock;
using kalog;
using Masken.Gemeinsam;
using Pervasive.Data.SqlClient;

namespace KAWGSQL
{
    /// <summary>Warengruppen (kawgsql).</summary>
    public class formKAWGSQL : StammdatenMaske
    {
        /// <summary>In dieser Anzeige wurde gespeichert oder gelöscht: der Aufrufer liest die Artikeldaten neu.</summary>
        public bool bArtikeldatei2 { get { return bGeaendert; } }

        public formKAWGSQL(PsqlConnection con, string DataPath, string PRSTART, clsKahelp kahelp, string WSNR, Form formParent)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent)
        {
            Text = "Warengruppen";
            sTabelle = "kawgsql";
            sDBPraefix = help.DB_NameEX_AR;
            sSchluessel = new string[] { "wgnr" };
            Spalten.Add(new StammdatenSpalte("wgnr", "Nr"));
            Spalten.Add(new StammdatenSpalte("wgbez", "Bezeichnung"));
            Spalten.Add(new StammdatenSpalte("wgmwkz", "MwStKz"));
            Spalten.Add(new StammdatenSpalte("wghauptgruppe", "Hauptgruppe"));
            Spalten.Add(new StammdatenSpalte("wgkonto", "Konto"));
            Spalten.Add(new StammdatenSpalte("wgexportmarketing", "ExportMarketing", true));
            BtrvTabelle = clsKahelp.Table.Kawg;
            LogTabelle = clsKalog.enumTabellen.Warengruppen;
            SperrTabelle = clsKalock.enumTabellen.Warengruppen;
            Checkfile = clsKahelp.CheckfileModus.Warengruppen;
        }
    }
}
