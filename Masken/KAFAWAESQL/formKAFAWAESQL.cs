/*
 * Shows the single currency row of kafawaesql, keyed by fawaekey. A loop adds four columns for
 * each of the eight currencies. The key is preset to "FAWAE" and deleting is switched off, while
 * creating keeps the base default.
 */
using System.Windows.Forms;
using kahelp;
using kalock;
using kalog;
using Masken.Gemeinsam;
using Pervasive.Data.SqlClient;

namespace KAFAWAESQL
{
    /// <summary>Währungen: die eine Zeile "FAWAE" von kafawaesql mit acht Währungen (Kürzel, Bezeichnung, Kurs, kleinstes Zahlungsmittel).</summary>
    public class formKAFAWAESQL : StammdatenMaske
    {
        public formKAFAWAESQL(PsqlConnection con, string DataPath, string PRSTART, clsKahelp kahelp, string WSNR, Form formParent)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent)
        {
            Text = "Währungen";
            sTabelle = "kafawaesql";
            sSchluessel = new string[] { "fawaekey" };
            Spalten.Add(new StammdatenSpalte("fawaekey", "Schlüssel"));
            // Each pass adds the columns in the order code, name, rate, smallest unit, giving 32
            // columns after the key. For example, i = 3 adds fawaekurz3, fawaebez3, fawaegeldkurs3
            // and fawaekleinsteszm3.
            for (int i = 1; i <= 8; i++)
            {
                Spalten.Add(new StammdatenSpalte("fawaekurz" + i, "Kurz" + i));
                Spalten.Add(new StammdatenSpalte("fawaebez" + i, "Bezeichnung" + i));
                Spalten.Add(new StammdatenSpalte("fawaegeldkurs" + i, "Kurs" + i));
                Spalten.Add(new StammdatenSpalte("fawaekleinsteszm" + i, "KleinstesZM" + i));
            }
            BtrvTabelle = clsKahelp.Table.KafaWae;
            LogTabelle = clsKalog.enumTabellen.Waehrungen;
            SperrTabelle = clsKalock.enumTabellen.Waehrungen;
            // Die Zeile wird nur angelegt, wenn sie fehlt, und nie gelöscht.
            Vorgaben["fawaekey"] = "FAWAE";
            bLoeschenErlaubt = false;
        }
    }
}
