/*
 * Shows the one document-number row of kafanrsql in the shared master-data mask, keyed by fanrkey.
 * The columns hold the running bon, table-bon, invoice and sequence numbers, the invoice-number
 * settings and the start of the fiscal year. The constructor presets the key value and switches
 * off deleting, but leaves creating at the base default.
 */
using System.Windows.Forms;
using kahelp;
using kalock;
using kalog;
using Masken.Gemeinsam;
using Pervasive.Data.SqlClient;

namespace KAFANRSQL
{
    /// <summary>Belegnummern: die eine Zeile "FANR" von kafanrsql mit den laufenden Nummern.</summary>
    public class formKAFANRSQL : StammdatenMaske
    {
        public formKAFANRSQL(PsqlConnection con, string DataPath, string PRSTART, clsKahelp kahelp, string WSNR, Form formParent)
            : base(con, DataPath, PRSTART, kahelp, WSNR, formParent)
        {
            Text = "Belegnummern";
            sTabelle = "kafanrsql";
            sSchluessel = new string[] { "fanrkey" };
            Spalten.Add(new StammdatenSpalte("fanrkey", "Schlüssel"));
            Spalten.Add(new StammdatenSpalte("fanrbonr", "BonNr"));
            Spalten.Add(new StammdatenSpalte("fanrbontinr", "BonTischNr"));
            Spalten.Add(new StammdatenSpalte("fanrrenrstandard", "RechnungsNr"));
            Spalten.Add(new StammdatenSpalte("fanrrenrfassung", "RechnungsNrFassung"));
            Spalten.Add(new StammdatenSpalte("fanrrenrabbetrag", "RechnungsNrAbBetrag"));
            Spalten.Add(new StammdatenSpalte("fanrrenrbetrag", "Betrag"));
            Spalten.Add(new StammdatenSpalte("fanrlfnr", "LaufendeNr"));
            Spalten.Add(new StammdatenSpalte("fanrbeginnwirt_jahr", "BeginnWirtschaftsjahr"));
            BtrvTabelle = clsKahelp.Table.KafaNr;
            LogTabelle = clsKalog.enumTabellen.BelegNummern;
            SperrTabelle = clsKalock.enumTabellen.BelegNummern;
            // Die Zeile wird nur angelegt, wenn sie fehlt, und nie gelöscht.
            Vorgaben["fanrkey"] = "FANR";
            // Only deleting is switched off; bNeuErlaubt is not touched, unlike in the settings
            // and password masks.
            bLoeschenErlaubt = false;
        }
    }
}
