/*
 * Sets up the supplier mask for kalisql under the prefix help.DB_NameEX_LI. After the key lisqlnr
 * it adds two name columns, address and contact fields, a customer number, payment terms, a
 * minimum order value, one switch and a remark. Like the chip-group mask, it also sets a Checkfile
 * mode.
 */
using System.Windows.Forms;
using kahelp;
using kalock;
using kalog;
using Masken.Gemeinsam;
using Pervasive.Data.SqlClient;

namespace KALISQL
{
    /// <summary>Lieferanten (kalisql).</summary>
    public class formKALISQL : StammdatenMaske
    {
        public formKALISQL(PsqlConnection con, string DataPath, string PRSTART, clsKahelp kahelp, string WSNR, Form formParent)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent)
        {
            Text = "Lieferanten";
            sTabelle = "kalisql";
            sDBPraefix = help.DB_NameEX_LI;
            sSchluessel = new string[] { "lisqlnr" };
            Spalten.Add(new StammdatenSpalte("lisqlnr", "Nr"));
            Spalten.Add(new StammdatenSpalte("lisqlname", "Name"));
            Spalten.Add(new StammdatenSpalte("lisqlname2", "Name2"));
            Spalten.Add(new StammdatenSpalte("lisqlstr", "Straße"));
            Spalten.Add(new StammdatenSpalte("lisqlort", "Ort"));
            Spalten.Add(new StammdatenSpalte("lisqltel", "Telefon"));
            Spalten.Add(new StammdatenSpalte("lisqlfax", "Fax"));
            Spalten.Add(new StammdatenSpalte("lisqlemail", "EMail"));
            Spalten.Add(new StammdatenSpalte("lisqlkunr", "KundenNr"));
            Spalten.Add(new StammdatenSpalte("lisqlziel", "Zahlungsziel"));
            Spalten.Add(new StammdatenSpalte("lisqlminbest", "Mindestbestellwert"));
            // lisqldrnetto is the only column of this mask passed the third argument true.
            Spalten.Add(new StammdatenSpalte("lisqldrnetto", "NettoDrucken", true));
            Spalten.Add(new StammdatenSpalte("lisqlbem", "Bemerkung"));
            BtrvTabelle = clsKahelp.Table.Kali;
            LogTabelle = clsKalog.enumTabellen.Lieferanten;
            SperrTabelle = clsKalock.enumTabellen.Lieferanten;
            // The Checkfile mode is Lieferanten, the supplier value of clsKahelp.CheckfileModus.
            Checkfile = clsKahelp.CheckfileModus.Lieferanten;
        }
    }
}
