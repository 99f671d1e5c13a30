/*
 * Sets up the shared master-data mask for the single tax row of kafastsql. It adds the key column,
 * then four plain rate columns, then the switch columns for the internal accounts, each passed the
 * third argument true. Logging and locking both use the Steuertabelle values, the key is preset to
 * "FAST", and deleting is switched off, following the same pattern as the FANR and FAWAE masks.
 */
using System.Windows.Forms;
using kahelp;
using kalock;
using kalog;
using Masken.Gemeinsam;
using Pervasive.Data.SqlClient;

namespace KAFASTSQL
{
    /// <summary>
    /// Steuertabelle: die eine Zeile "FAST" von kafastsql mit den Steuersätzen 1 bis 4 (wgmwkz der
    /// Warengruppen) und den Schaltern, ob die internen Konten Steuer (mw) und Bedienungsentgelt (bd) tragen.
    /// </summary>
    public class formKAFASTSQL : StammdatenMaske
    {
        public formKAFASTSQL(PsqlConnection con, string DataPath, string PRSTART, clsKahelp kahelp, string WSNR, Form formParent)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent)
        {
            Text = "Steuertabelle";
            sTabelle = "kafastsql";
            sSchluessel = new string[] { "fastkey" };
            Spalten.Add(new StammdatenSpalte("fastkey", "Schlüssel"));
            // The four rate columns carry no third argument, so they are entered as values rather
            // than switches.
            Spalten.Add(new StammdatenSpalte("fastmwpr1", "MwSt1"));
            Spalten.Add(new StammdatenSpalte("fastmwpr2", "MwSt2"));
            Spalten.Add(new StammdatenSpalte("fastmwpr3", "MwSt3"));
            Spalten.Add(new StammdatenSpalte("fastmwpr4", "MwSt4"));
            // Besprechung, Personal, Eigenverbrauch, Küche and AllIncl each get a mw and a bd
            // switch. Bruch, Schwund and VerdWaren (br, sc, vw) get only the mw switch.
            Spalten.Add(new StammdatenSpalte("fastbsmw", "BesprechungMwSt", true));
            Spalten.Add(new StammdatenSpalte("fastbsbd", "BesprechungBedEntgelt", true));
            Spalten.Add(new StammdatenSpalte("fastpemw", "PersonalMwSt", true));
            Spalten.Add(new StammdatenSpalte("fastpebd", "PersonalBedEntgelt", true));
            Spalten.Add(new StammdatenSpalte("fastevmw", "EigenverbrauchMwSt", true));
            Spalten.Add(new StammdatenSpalte("fastevbd", "EigenverbrauchBedEntgelt", true));
            Spalten.Add(new StammdatenSpalte("fastkumw", "KücheMwSt", true));
            Spalten.Add(new StammdatenSpalte("fastkubd", "KücheBedEntgelt", true));
            Spalten.Add(new StammdatenSpalte("fastaimw", "AllInclMwSt", true));
            Spalten.Add(new StammdatenSpalte("fastaibd", "AllInclBedEntgelt", true));
            Spalten.Add(new StammdatenSpalte("fastbrmw", "BruchMwSt", true));
            Spalten.Add(new StammdatenSpalte("fastscmw", "SchwundMwSt", true));
            Spalten.Add(new StammdatenSpalte("fastvwmw", "VerdWarenMwSt", true));
            BtrvTabelle = clsKahelp.Table.KafaSt;
            LogTabelle = clsKalog.enumTabellen.Steuertabelle;
            SperrTabelle = clsKalock.enumTabellen.Steuertabelle;
            // Die Zeile wird nur angelegt, wenn sie fehlt, und nie gelöscht.
            Vorgaben["fastkey"] = "FAST";
            bLoeschenErlaubt = false;
        }
    }
}
